' Keeps the program's registration state in a fixed-size text file and reads it back at startup.
' The constructor fills the accepted key hashes and calls Read, which rejects a file of the wrong
' length and lets set_p pull three fields from fixed offsets: a status marker, a hashed
' registration count and a hashed adapter identifier. regist_proc, and setting p_1st_proc_flg to
' False, rebuild the area through edit_p and write it with Save. Typed keys, counts and adapter
' identifiers pass through makekey before being stored or compared.
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class Kankyo

    ''' <summary>
    ''' Eleven accepted key hashes, indices 0 to 10, filled in New; regist_proc accepts a key only
    ''' when its makekey result equals one of them.
    ''' </summary>
    Private ckey2(10) As String
    Private Const c_1st_mac2 As String = "1761611822488719398191814271312002335062475212114071381402"

    Private cfname As String = "numplaaide.dll"
    ''' <summary>
    ''' Required character count of the file; Read rejects any other length.
    ''' </summary>
    Private Const cfsize As Integer = 262260
    ''' <summary>
    ''' Field boundaries: the marker follows character 64, the count hash 264 and the adapter hash
    ''' 456, matching the 1-based Mid positions 65, 265 and 457 used by set_p and chk_macaddress.
    ''' </summary>
    Private Const cfsize_000 As Integer = 64
    Private Const cfsize_001 As Integer = 264
    Private Const cfsize_002 As Integer = 456
    Private Const cfsize_003 As Integer = 610

    ''' <summary>
    ''' 0 when fine, 1 once the registration count reaches 3, 2 when the file cannot be read or has
    ''' the wrong length.
    ''' </summary>
    Private gerror As Integer
    Private wupdate As Boolean = False
    Private gregistry_key As Boolean
    Private gregist_cnt As Integer

    Private gmac As String

    Private Const c_regist_cnt_max As Integer = 3

    Private g1st_proc_flg As Boolean

    ''' <summary>
    ''' Status markers written at position 65; set_p treats only an exact match of
    ''' c_registry000_data as registered.
    ''' </summary>
    Private Const c_registry000_data As String = "...  :・8[[4[ .. .. ..0.6.00"
    Private Const c_registrynot_data As String = ".. e:・8[[4[ .[ .. @..4.6.00"
    Private Const c_registry001_data As String = "..~  :ま8[[4[ .. .. ..0.6.11"
    Private Const c_registryno2_data As String = "~. e:ま8[[4[ .[ .. @..4.6.11"


    Private gr_area As String = ""
    Private gw_area As String = ""

    Private Const c_S As String = "SELECT * FROM Win32_NetworkAdapter WHERE MACAddress IS NOT NULL"
    Private Const c_Obj As String = "winmgmts:"
    Private Const c_noexist As String = "mac address no exist."
    Private Const c_1st As String = "1761611822488719398191814271312002335062475212114071381402"

    Public Property registkey() As Boolean
        Get
            Return gregistry_key
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Public Property fileError() As Integer
        Get
            Return gerror
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Setting False hashes the current adapter and rewrites the file, replacing the first-run
    ''' placeholder that chk_macaddress detected.
    ''' </summary>
    Public Property p_1st_proc_flg() As Boolean
        Get
            Return g1st_proc_flg
        End Get
        Set(ByVal Value As Boolean)
            g1st_proc_flg = Value
            If Value = False Then
                gmac = get_macaddress()
                gw_area = edit_p()
                Save(gw_area)
            End If
        End Set
    End Property
   
    Private Sub Save(ByVal iarea As String)
        ' FileMode.Open does not create the file, so a missing file makes this throw.
        Dim wFileStream As New System.IO.FileStream(cfname, System.IO.FileMode.Open, System.IO.FileAccess.Write, System.IO.FileShare.Write)
        Dim wStreamWriter As New System.IO.StreamWriter(wFileStream)
        Dim wch As String

        If gw_area.Length < cfsize Then
            wch = Space(cfsize - gw_area.Length)
            gw_area = gw_area + wch
        End If
        wStreamWriter.Write(iarea)
        wStreamWriter.Flush()
        wStreamWriter.Close()
        wupdate = False
    End Sub
    Private Function Read() As Boolean
        gerror = 0
        Try
            Dim sr As New StreamReader(cfname)

            gr_area = sr.ReadToEnd()
            sr.Close()

            ' On a wrong length End terminates the whole process after the message.
            If gr_area.Length <> cfsize Then
                gerror = 2
                MsgBox("プログラム環境異常を検出しました。", vbExclamation)
                End
            End If
            set_p(gr_area)
        Catch ex As Exception
            gerror = 2
            MsgBox(ex.Message, vbExclamation)
            End
        End Try
    End Function
    Private Function edit_p() As String
        ' Builds the area over gw_area: each field is appended at its boundary and the gaps are
        ' copied from gw_area at the same positions, so the surrounding filler keeps its place. If
        ' a field runs past the next boundary, no gap is copied and later fields start late, where
        ' set_p would not find them.
        Dim warea As String = ""
        warea = Left(gw_area, cfsize_000)
        If gregistry_key Then
            warea += c_registry000_data
        Else
            warea += c_registrynot_data
        End If

        If warea.Length < cfsize_001 Then
            warea += Mid(gw_area, warea.Length + 1, cfsize_001 - warea.Length)
        End If
        warea += makekey(gregist_cnt.ToString)

        If warea.Length < cfsize_002 Then
            warea += Mid(gw_area, warea.Length + 1, cfsize_002 - warea.Length)
        End If
        warea += gmac

        If warea.Length < cfsize_003 Then
            warea += Mid(gw_area, warea.Length + 1, cfsize_003 - warea.Length)
        End If
        If warea.Length < cfsize Then
            warea += Mid(gw_area, warea.Length + 1, cfsize - warea.Length)
        End If
        Return warea
    End Function
    Private Sub set_p(ByVal iarea As String)
        Dim wi As Integer
        Dim wcnt As Integer = 10
        Dim wmac As String
        gw_area = iarea


        Dim wrkey As String = Mid(iarea, 65, c_registry000_data.Length)
        If wrkey = c_registry000_data Then
            gregistry_key = True
        Else
            gregistry_key = False
        End If
        ' Tries the hashed counts 0 to 3; if none matches, the count stays 10. After a fourth
        ' registration regist_proc stores the hash of 10, so nothing matches here and gerror
        ' becomes 1.
        For wi = 0 To 3
            wmac = makekey(wi.ToString)
            If wmac = Mid(iarea, 265, wmac.Length) Then
                wcnt = wi
                Exit For
            End If
        Next
        gregist_cnt = wcnt

        If gregist_cnt >= 3 Then
            gerror = 1
        End If

        gmac = chk_macaddress(iarea)
    End Sub
    
    Private Sub p_1st_file_make_proc()
        Dim wnum As Object
        Dim wnumstr As String
        Dim wstr As String
        Dim wi As Integer

        gregistry_key = False
        gregist_cnt = 0

        ' Stored unhashed; chk_macaddress recognises it by exact comparison and flags first-run
        ' processing.
        gmac = c_1st_mac2

        wnum = New Random()
        wstr = ""

        '' 高速スピードで乱数を取得する。
        For wi = 0 To cfsize
            wnumstr = wnum.nextdouble().ToString
            wstr += Microsoft.VisualBasic.Right(wnumstr, wnumstr.Length - 2)
            If wstr.Length >= cfsize Then
                Exit For
            End If
        Next
        gw_area = Left(gw_area + wstr, cfsize)
        gw_area = edit_p()
        Save(gw_area)
    End Sub
    Public Sub regist_proc(ByVal ikey As String)
        Dim ii As Integer
        Dim wkey As String = makekey(ikey)
        Dim wchk As Boolean = False
        For ii = 0 To ckey2.Length - 1
            If wkey = ckey2(ii) Then
                wchk = True
                Exit For
            End If
        Next
        ' An unknown key returns without changing state, so registkey keeps its previous value for
        ' the caller.
        If wchk = False Then
            Exit Sub
        End If

        gregistry_key = True
        gregist_cnt += 1
        ' The fourth successful registration exceeds c_regist_cnt_max; the count becomes 10, a
        ' value set_p never recognises, so the file stays flagged.
        If gregist_cnt > c_regist_cnt_max Then
            gerror = 1
            gregist_cnt = 10
        End If
        gw_area = edit_p()
        Save(gw_area)
    End Sub
    ''' <summary>
    ''' Derives a 192-bit TripleDES key from the UTF-16 bytes of ikey and returns its 24 bytes as
    ''' unseparated decimal numbers of 1 to 3 digits each, so the result is 24 to 72 characters. If
    ''' the derivation throws, the message is shown and an empty string returned.
    ''' </summary>
    Private Function makekey(ByVal ikey As String) As String
        Dim ii As Integer
        Dim wtdes As TripleDESCryptoServiceProvider
        Dim but As Byte() = Encoding.Unicode.GetBytes(ikey.ToCharArray())
        ' CreateRandomSalt(7) yields 8 bytes, since New Byte(7) declares indices 0 to 7.
        Dim wrandomsalt As Byte() = CreateRandomSalt(7)
        Dim wkey As String

        wkey = ""
        wtdes = New TripleDESCryptoServiceProvider
        Try
            Dim pdb As New PasswordDeriveBytes(but, wrandomsalt)


            '''' 暗号キーを作成する。
            wtdes.Key = pdb.CryptDeriveKey("TripleDES", "SHA1", 192, wtdes.IV)
            For ii = 0 To wtdes.Key.Length - 1
                wkey += CStr(wtdes.Key(ii))
            Next
            wtdes.Clear()
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
        Finally
        End Try
        Return wkey
    End Function
    Private Function CreateRandomSalt(ByVal length As Integer) As Byte()
        Dim salt As Byte()
        If length >= 1 Then
            salt = New Byte(length) {}
        Else
            ReDim salt(0)
        End If
        Dim rng As New RNGCryptoServiceProvider
        rng.GetBytes(salt)
        Return salt
    End Function
    ''' <summary>
    ''' Takes the first adapter from the WMI query and joins its MAC address and name; with no
    ''' adapter it hashes c_noexist instead.
    ''' </summary>
    Private Function get_macaddress() As String
        Dim wMacaddressobj
        Dim wmacaddress As String = ""

        For Each wMacaddressobj In GetObject(c_Obj).ExecQuery(c_S)
            wmacaddress = (wMacaddressobj.MACAddress & wMacaddressobj.Name)
            Exit For
        Next
        '' ネットワークボードがない場合にはこの処理を行う。
        If wmacaddress = "" Then
            wmacaddress = c_noexist
        End If

        Return makekey(wmacaddress)
    End Function
    ''' <summary>
    ''' Compares the identifier at position 457 with every adapter's hash, then the no-adapter hash,
    ''' then the raw placeholder, which also sets g1st_proc_flg; returns an empty string when
    ''' nothing matches.
    ''' </summary>
    Private Function chk_macaddress(ByVal iarea As String) As String
        Dim wMacaddressobj
        Dim wmacaddress As String = ""
        Dim wkey As String

        For Each wMacaddressobj In GetObject(c_Obj).ExecQuery(c_S)
            wmacaddress = (wMacaddressobj.MACAddress & wMacaddressobj.Name)
            wkey = makekey(wmacaddress)
            If wkey = Mid(iarea, 457, wkey.Length) Then
                Return wkey
            End If
        Next

        wkey = makekey(c_noexist)
        If wkey = Mid(iarea, 457, wkey.Length) Then
            Return wkey
        End If

        wkey = c_1st_mac2
        If wkey = Mid(iarea, 457, wkey.Length) Then
            g1st_proc_flg = True
            Return wkey
        End If

        Return ""
    End Function

    Public Sub New()
        ckey2(0) = "3119456732062531852111242035914382152230208881792610918141251199"
        ckey2(1) = "104281711461862511811733224455200311117692472511242445915824493"
        ckey2(2) = "2131995245074134254131882474297253100132531456941331572187"
        ckey2(3) = "2296993133218821314379911852544419311721387492341311686414094"
        ckey2(4) = "1711881158591461282363811591742487182131863222137444452168"
        ckey2(5) = "23316218814615813117917169491203291502511818261220082294"
        ckey2(6) = "200234140233122164100145134128117223913113147151182218841034219"
        ckey2(7) = "22200382202821320620614522019142100217941791218218121592272897"
        ckey2(8) = "2294174621345562448220618521311148173239832709417337236223"
        ckey2(9) = "218732115205171720517669109253127111171764104415222423012850"
        ckey2(10) = "24210711811516815210755164221933831554488982361032411223123656"

        ' Read runs during construction, so a missing or wrong-sized file ends the program before
        ' the object is used.
        Dim xx As Boolean = Read()

    End Sub
End Class

' Serializes the puzzle state held in shared globals such as dsu, gmensuu and gcurmen to
' comma-separated text, and loads it back. Save writes a full type "1" record with every number
' and cell state. Export writes a type "10" record that keeps only numbers whose cell state is
' c_cellstatus_mondai. Read loads a file and hands the text to setf_suuji, which parses either
' type into local arrays and copies them into the globals only after every check passes. Errors
' are shown with MsgBox and appended to a log through ErrorLog.
Imports System.IO

Public Class eFile
    Private cext As String = "npd"
    Private gdefname As String = "default"
    Private c_delimiter As String = ","
    Private cext_m As String = "npm"
    Private c_delimiter_m As String = ","
    ''' <summary>
    ''' This is a relative path, so the log is written in the process's current working directory.
    ''' </summary>
    Private werrorfilename As String = "Error.log"
    Private Const c_msg_fileread_error As String = "ファイル読込に失敗しました。"
    Private Const c_msg_import_error As String = "インポートに失敗しました。"

    Public Property filename() As String
        Get
            filename = gdefname
        End Get
        Set(ByVal value As String)
            gdefname = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a file-dialog filter whose description and pattern are both "*.npd". This setter
    ''' discards the assigned value, and so does the setter of ext.
    ''' </summary>
    Public Property filter() As String
        Set(ByVal value As String)
        End Set
        Get
            filter = "*." & cext & "|*." & cext
        End Get
    End Property
    Public Property ext() As String
        Get
            ext = cext
        End Get
        Set(ByVal value As String)
        End Set
    End Property


    ''' <summary>
    ''' FileMode.Create truncates an existing file, so each save replaces the whole file rather than
    ''' appending to it.
    ''' </summary>
    Private Sub save_proc(ByVal ifname As String, ByVal idata As String)
        Dim fs As New FileStream(ifname, FileMode.Create, FileAccess.Write, FileShare.Write)
        Dim ws As New StreamWriter(fs)
        ws.Write(idata)
        ws.Flush()
        ws.Close()
    End Sub

    ''' <summary>
    ''' An empty name falls back to the filename property, used as it is with no extension added.
    ''' The serialized state is appended after idata.
    ''' </summary>
    Public Sub Save(ByVal ifname As String, ByVal idata As String)
        Dim wfname As String
        If ifname = "" Then
            wfname = gdefname
        Else
            wfname = ifname
        End If
        Dim odata As String = idata & editf_suuji()
        save_proc(wfname, odata)
    End Sub

    ''' <summary>
    ''' Unlike Save, an empty ifname gets no fallback and is passed straight to save_proc.
    ''' </summary>
    Public Sub Export(ByVal ifname As String, ByVal idata As String)
        Dim odata As String = idata & editf_export()
        save_proc(ifname, odata)
    End Sub

    ''' <summary>
    ''' Returns the raw file text, or "" for an empty name or any exception. Exceptions raised while
    ''' parsing in setf_suuji also land here, for example a non-numeric field that fails the
    ''' implicit Integer conversion. The text is returned even when setf_suuji rejected it.
    ''' </summary>
    Public Function Read(ByVal ifname As String) As String
        Dim ret As String = ""
        Try
            If ifname = "" Then
                Read = ret
                Exit Function
            End If
            ret = read_proc(ifname)
            setf_suuji(ret)
            Read = ret
        Catch ex As Exception
            MsgBox(c_msg_fileread_error + vbNewLine & ex.Message)
            ErrorLog(c_msg_fileread_error)
            ErrorLog(ex.Message)
            Read = ret
        End Try
    End Function

    ''' <summary>
    ''' Reports and logs its own errors and returns "" instead of throwing.
    ''' </summary>
    Private Function read_proc(ByVal ifname As String) As String
        Dim ret As String = ""
        Try
            Dim rs As New StreamReader(ifname)
            ret = rs.ReadToEnd
            rs.Close()
        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Exclamation)
            ErrorLog(ex.Message)
            ErrorLog("file name =" & ifname)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Builds the type "1" record. Fields 0 to 5 are the type, display mode, current face, source
    ''' face and the cumulative offset X and Y, and 6 to 9 are zero padding. Field 10 is status, 11
    ''' and 12 are the two jisuu values, and 13 is the face count. Then come an X,Y pair per face,
    ''' maxsuu by maxsuu numbers per face, and the same grid of cell states.
    ''' </summary>
    Private Function editf_suuji() As String
        Dim omsg As String = ""
        Dim fi, di, fj, nmen As Integer
        ' The face count is written as one more than the highest face index gmensuu, and
        ' setf_suuji subtracts one again.
        nmen = gmensuu + 1
        omsg = "1" & c_delimiter
        omsg &= G_zenmen_hyoji & c_delimiter
        omsg &= gcurmen & c_delimiter
        omsg &= gidomotomen & c_delimiter
        omsg &= gruiseki_idoryo.X & c_delimiter
        omsg &= gruiseki_idoryo.Y & c_delimiter
        omsg &= "0,0,0,0,"
        omsg &= dsu.status & c_delimiter
        omsg &= dsu.jisuu(0) & c_delimiter
        omsg &= dsu.jisuu(1) & c_delimiter
        omsg &= nmen & c_delimiter
        For fi = 0 To gmensuu
            omsg &= dsu.menpos(fi).X & c_delimiter
            omsg &= dsu.menpos(fi).Y & c_delimiter
        Next

        For fi = 0 To gmensuu
            For fj = 0 To dsu.maxsuu - 1
                For di = 0 To dsu.maxsuu - 1
                    omsg &= dsu.suuji(fi, fj, di) & c_delimiter
                Next
            Next
        Next

        For fi = 0 To gmensuu
            For fj = 0 To dsu.maxsuu - 1
                For di = 0 To dsu.maxsuu - 1
                    omsg &= dsu.cellstatus(fi, fj, di) & c_delimiter
                Next
            Next
        Next
        ' The trailing field is the character length of everything before it, including the last
        ' delimiter; setf_suuji neither reads nor verifies it.
        omsg &= omsg.Length
        Return omsg
    End Function

    ''' <summary>
    ''' Parses either record type into local arrays. Each failed check exits before any global is
    ''' touched, so a rejected file leaves the current state as it was.
    ''' </summary>
    Private Sub setf_suuji(ByVal istr As String)
        Dim piky As Point
        Dim fi, di, fj, findex, nmen As Integer
        Dim dj() As Integer
        Dim sts As Integer
        Dim ary() As String = Split(istr, c_delimiter)
        ReDim dj(2)
        Dim suuji_tmp(,,) As Integer
        Dim cellstatus_tmp(,,) As Integer
        Dim pos_tmp() As Point
        Dim zenmen_hyoji_tmp As Integer
        Dim curmen_tmp As Integer
        Dim idomoto_tmp As Integer
        ' Staging arrays are sized to indices 0 to 81 in each grid dimension, whatever dimensions
        ' the file declares.
        ReDim suuji_tmp(Cmen_maxsuu, 81, 81)
        ReDim cellstatus_tmp(Cmen_maxsuu, 81, 81)
        ReDim pos_tmp(Cmen_maxsuu)
        'file type
        findex = 0
        Dim ftype As String = ary(findex)
        findex += 1
        'Zenmen_hyoji
        If ary(findex) = "0" Then
            ' A field of "0" maps to c_zenmen_hyoji_zenmen and any other value to
            ' c_zenmen_hyoji_1men; an Export record always holds "0" here.
            zenmen_hyoji_tmp = c_zenmen_hyoji_zenmen
        Else
            zenmen_hyoji_tmp = c_zenmen_hyoji_1men
        End If
        findex += 1
        'gcurmen
        curmen_tmp = ary(findex)
        findex += 1
        'idomotomen
        idomoto_tmp = ary(findex)
        ' A negative source face is clamped to 0 here, and later capped at nmen.
        If idomoto_tmp < 0 Then
            idomoto_tmp = 0
        End If
        findex += 1
        ' The offset fields 4 and 5 convert implicitly from text into the Point.
        piky.X = ary(findex)
        findex += 1
        piky.Y = ary(findex)

        ' Skips the four zero padding fields, 6 to 9, that both writers emit.
        findex = 10
        'status
        sts = ary(findex)
        findex += 1
        'jisuu
        dj(0) = ary(findex)
        findex += 1
        dj(1) = ary(findex)

        Dim suujisize As Integer
        ' The grid side per face is the product of the two jisuu values. For example, 3 and 3 give
        ' suujisize 9, so each face reads 9 by 9 values and accepts numbers 0 to 9.
        suujisize = dj(0) * dj(1)
        'mensuu
        findex += 1
        nmen = ary(findex)
        ' Turns the stored count back into a highest index: a count of 3 gives nmen 2, and counts
        ' of 0 or 1 give 0.
        nmen -= 1
        If nmen <= 0 Then
            nmen = 0
        End If
        If idomoto_tmp > nmen Then idomoto_tmp = nmen

        findex += 1
        'menpos
        For fj = 0 To nmen
            pos_tmp(fj).X = ary(findex)
            findex += 1
            pos_tmp(fj).Y = ary(findex)
            findex += 1
        Next

        Select Case ftype
            ' In an Export record, an empty field means no number and is stored as 0 with
            ' c_cellstatus_mikakutei. A non-empty field passes the range check and becomes
            ' c_cellstatus_mondai.
            Case "10"
                For fi = 0 To nmen
                    For fj = 0 To suujisize - 1
                        For di = 0 To suujisize - 1
                            If ary(findex) = "" Then
                                suuji_tmp(fi, fj, di) = 0
                                cellstatus_tmp(fi, fj, di) = c_cellstatus_mikakutei
                            Else
                                suuji_tmp(fi, fj, di) = ary(findex)
                                If suuji_tmp(fi, fj, di) < 0 Or suuji_tmp(fi, fj, di) > suujisize Then
                                    MsgBox(c_msg_import_error & vbNewLine & "妥当性チェックエラー 数字 " & fi & "," & fj & "," & di & "," & suuji_tmp(fi, fj, di))
                                    ErrorLog(c_msg_import_error &
                                        " 妥当性チェックエラー 数字 " & fi & "," & fj & "," & di & "," & suuji_tmp(fi, fj, di))
                                    Exit Sub
                                End If
                                cellstatus_tmp(fi, fj, di) = c_cellstatus_mondai
                            End If
                            findex += 1
                            ' Stops the column loop once the split fields run out, and the check
                            ' after it stops the row loop.
                            If findex >= ary.Length Then
                                Exit For
                            End If
                        Next

                        If findex >= ary.Length Then
                            Exit For
                        End If
                    Next
                Next
            ' In a full save record, the numbers for all faces come first and then all cell
            ' states, in the face, row, column order that editf_suuji writes them.
            Case "1"
                For fi = 0 To nmen
                    For fj = 0 To suujisize - 1
                        For di = 0 To suujisize - 1
                            suuji_tmp(fi, fj, di) = ary(findex)
                            If suuji_tmp(fi, fj, di) < 0 Or suuji_tmp(fi, fj, di) > suujisize Then
                                MsgBox(c_msg_fileread_error & vbNewLine & "妥当性チェックエラー 数字 " & fi & "," & fj & "," & di & "," & suuji_tmp(fi, fj, di))
                                ErrorLog(c_msg_fileread_error &
                                    " 妥当性チェックエラー 数字 " & fi & "," & fj & "," & di & "," & suuji_tmp(fi, fj, di))
                                Exit Sub
                            End If
                            findex += 1
                            If findex >= ary.Length Then
                                Exit For
                            End If
                        Next

                        If findex >= ary.Length Then
                            Exit For
                        End If
                    Next
                Next

                For fi = 0 To nmen
                    For fj = 0 To suujisize - 1
                        For di = 0 To suujisize - 1
                            cellstatus_tmp(fi, fj, di) = ary(findex)
                            ' Each stored cell state must pass dsu.check_cellstatus, or the whole
                            ' load is abandoned.
                            If Not dsu.check_cellstatus(cellstatus_tmp(fi, fj, di)) Then
                                MsgBox(c_msg_fileread_error & vbNewLine & _
                                    "妥当性チェックエラー セル状態 " & fi & "," & fj & "," & di & "," & cellstatus_tmp(fi, fj, di))
                                ErrorLog(c_msg_fileread_error &
                                    " 妥当性チェックエラー セル状態 " & fi & "," & fj & "," & di & "," & cellstatus_tmp(fi, fj, di))
                                Exit Sub
                            End If
                            findex += 1
                            If findex >= ary.Length Then
                                Exit For
                            End If
                        Next

                        If findex >= ary.Length Then
                            Exit For
                        End If
                    Next
                Next
            ' Any other type field rejects the file before anything is staged into the globals.
            Case Else
                MsgBox(c_msg_fileread_error & vbNewLine & "ファイル種別 " & ftype)
                ErrorLog(c_msg_fileread_error & " ファイル種別 " & ftype)
                Exit Sub
        End Select
        ' Status, jisuu and face count are validated only after the grid data is parsed. A failure
        ' here still exits before any assignment.
        If Not dsu.check_status(sts) Then
            MsgBox(c_msg_fileread_error & vbNewLine & "妥当性チェックエラー 状態 " & sts)
            ErrorLog(c_msg_fileread_error & " 妥当性チェックエラー 状態 " & sts)
            Exit Sub
        End If
        If Not dsu.check_jisuu(dj) Then
            MsgBox(c_msg_fileread_error & vbNewLine & "妥当性チェックエラー 次数 " & dj(0) & "," & dj(1))
            ErrorLog(c_msg_fileread_error & " 妥当性チェックエラー 次数 " & dj(0) & "," & dj(1))
            Exit Sub
        End If
        If Not dsu.check_mensuu(nmen) Then
            MsgBox(c_msg_fileread_error & vbNewLine & "妥当性チェックエラー 面 " & nmen)
            ErrorLog(c_msg_fileread_error & " 妥当性チェックエラー 面 " & nmen)
            Exit Sub
        End If

        ' All checks have passed, so the staged values now replace the shared state in one pass.
        dsu.status = sts
        dsu.jisuu = dj
        gmensuu = nmen
        For fj = 0 To nmen
            dsu.menpos(fj) = pos_tmp(fj)
        Next
        dsu.suuji = suuji_tmp
        dsu.cellstatus = cellstatus_tmp
        G_zenmen_hyoji = zenmen_hyoji_tmp
        gcurmen = curmen_tmp
        gidomotomen = idomoto_tmp
        gruiseki_idoryo = piky
    End Sub

    ''' <summary>
    ''' The header is "10" followed by nine zeros, so re-reading an export resets the current face,
    ''' source face and offset to 0 and selects c_zenmen_hyoji_zenmen. Status is always written as
    ''' c_status_now, not dsu.status.
    ''' </summary>
    Private Function editf_export() As String
        Dim omsg As String = "10,0,0,0,0,0,0,0,0,0,"
        Dim fi, di, fj, nmen As Integer
        nmen = gmensuu + 1
        omsg &= c_status_now & c_delimiter
        omsg &= dsu.jisuu(0) & c_delimiter
        omsg &= dsu.jisuu(1) & c_delimiter
        omsg &= nmen & c_delimiter

        For fi = 0 To gmensuu
            omsg &= dsu.menpos(fi).X & c_delimiter
            omsg &= dsu.menpos(fi).Y & c_delimiter
        Next

        For fi = 0 To gmensuu
            For fj = 0 To dsu.maxsuu - 1
                For di = 0 To dsu.maxsuu - 1
                    ' Only numbers in c_cellstatus_mondai cells are written. Every other cell
                    ' becomes an empty field, which the type "10" branch reads back as 0 with
                    ' c_cellstatus_mikakutei.
                    If dsu.cellstatus(fi, fj, di) = c_cellstatus_mondai Then
                        omsg &= dsu.suuji(fi, fj, di) & c_delimiter
                    Else
                        omsg &= c_delimiter
                    End If
                Next
            Next
        Next
        omsg &= omsg.Length
        Return omsg
    End Function

    ''' <summary>
    ''' Appends one line per call, prefixed with the current date and time; FileMode.Append creates
    ''' the file if it does not exist.
    ''' </summary>
    Public Sub ErrorLog(ByVal idata As String)
        Dim fs As New FileStream(werrorfilename, FileMode.Append, FileAccess.Write, FileShare.Write)
        Dim ws As New StreamWriter(fs)
        Dim curdt As Date = Now()

        ws.Write(curdt & " " & idata & vbNewLine)
        ws.Flush()
        ws.Close()
    End Sub
End Class

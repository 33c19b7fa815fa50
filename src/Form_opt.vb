' Keeps three display options (cell highlighting, line highlighting and hints) in the shared Gopt_
' globals and a small parameter file in sync with the check boxes on this form. Read loads the
' file, parses one character per flag into the globals and then pushes them into the check boxes
' through ParamGet. Changing a box enables the OK and Update buttons. Either button copies the
' boxes back into the globals with ParamSet and writes them out with Save. OK also closes the
' form, while Cancel closes it without touching the globals or the file.
Imports System.IO

Public Class Form_opt
    ''' <summary>
    ''' The file name is joined to gp_curdir with a backslash by both Save and Read, so both use the
    ''' same path.
    ''' </summary>
    Const cfname = "numplaaid.prm"

    '**************************************************
    'パラメータセット
    '**************************************************
    Private Sub ParamSet()

        'オプションのグローバルにセット
        Gopt_cell_kyoucyouflg = CheckBox_cell_kyoucyou.Checked
        ' Copies the boxes into the shared globals, which Save then writes; Update is disabled
        ' again until another box changes.
        Gopt_line_kyoucyouflg = CheckBox_line_kyoucyou.Checked
        Gopt_hint_flg = CheckBox_hint.Checked
        '更新ボタンの無効化
        Button_Update.Enabled = False

    End Sub

    '**************************************************
    'パラメータの取得
    '**************************************************
    Private Sub ParamGet()

        'オプションのグローバルからセット
        CheckBox_cell_kyoucyou.Checked = Gopt_cell_kyoucyouflg
        ' Setting Checked raises CheckedChanged only when the value actually changes, and those
        ' handlers enable the OK and Update buttons.
        CheckBox_line_kyoucyou.Checked = Gopt_line_kyoucyouflg
        CheckBox_hint.Checked = Gopt_hint_flg

    End Sub

    '**************************************************
    'ボタンの活性化
    '**************************************************
    Private Sub ButtonEnable()

        Button_OK.Enabled = True
        Button_Update.Enabled = True

    End Sub


    '**************************************************
    'キャンセルボタン
    '**************************************************
    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click

        Close()

    End Sub

    '**************************************************
    'O Kボタン
    '**************************************************
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        'パラメータのセット
        ParamSet()
        'パラメータの保存
        Save()
        'フォームを閉じる
        Me.Close()

    End Sub

    Private Sub Form_opt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both buttons start disabled, so nothing is saved until a check box has changed.
        Button_OK.Enabled = False
        '更新ボタンの無効化
        Button_Update.Enabled = False

    End Sub

    Private Sub Button_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Update.Click
        'パラメータのセット
        ParamSet()
        'パラメータの保存
        Save()

    End Sub

    Private Sub CheckBox_cell_kyoucyou_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_cell_kyoucyou.CheckedChanged
        ButtonEnable()
    End Sub

    ''' <summary>
    ''' This one handler serves both the line-highlight box and the hint box.
    ''' </summary>
    Private Sub CheckBox_line_kyoucyou_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_line_kyoucyou.CheckedChanged, _
            CheckBox_hint.CheckedChanged
        ButtonEnable()

    End Sub

    Public Sub Save()
        ' OpenOrCreate does not truncate the file, so each save overwrites only the first 13
        ' characters; the fixed record length keeps the flags at the start.
        Dim fs As New FileStream(gp_curdir & "\" & cfname, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Write)
        Dim sw As New StreamWriter(fs)
        Dim s1, s2, s3 As String

        ' Each flag becomes "1" or "0", in the order cell, line, hint, which is the position order
        ' Read expects.
        If Gopt_cell_kyoucyouflg = True Then
            s1 = "1"
        Else
            s1 = "0"
        End If

        If Gopt_line_kyoucyouflg = True Then
            s2 = "1"
        Else
            s2 = "0"
        End If

        If Gopt_hint_flg = True Then
            s3 = "1"
        Else
            s3 = "0"
        End If

        sw.Write(s1)
        sw.Write(s2)
        sw.Write(s3)

        ' Ten spaces pad the record to 13 characters, the same length as the default used in Read.
        Dim s_mem = Space(10)
        sw.Write(s_mem)

        'ファイルストリームのクローズ
        sw.Flush()
        sw.Close()

    End Sub

    ''' <summary>
    ''' Returns True only when the file could not be opened or read and the built-in defaults were
    ''' used instead.
    ''' </summary>
    Public Function Read() As Boolean

        Dim s_mem As String
        Dim sarray(10) As String
        Dim sr As StreamReader
        Dim ret As Boolean

        ret = False

        'パラメーターファイルの読み込み
        Try
            sr = New System.IO.StreamReader(gp_curdir & "\" & cfname)
            s_mem = sr.ReadToEnd
            sr.Close()
        Catch ex As Exception
            ' Defaults used when the file cannot be read: cell "0", line "1", hint "1", padded to
            ' 13 characters like a saved record.
            s_mem = "011          "
            ret = True
        End Try

        ' Mid is 1-based, so characters 1 to 3 hold the three flags; with a record of "101" they
        ' give cell True, line False and hint True. A file shorter than three characters yields ""
        ' for the missing positions, and those flags become False.
        sarray(0) = Mid(s_mem, 1, 1)
        sarray(1) = Mid(s_mem, 2, 1)
        sarray(2) = Mid(s_mem, 3, 1)

        Select Case sarray(0)
            Case "1"
                Gopt_cell_kyoucyouflg = True
            Case Else
                Gopt_cell_kyoucyouflg = False
        End Select

        Select Case sarray(1)
            Case "1"
                Gopt_line_kyoucyouflg = True
            Case Else
                Gopt_line_kyoucyouflg = False
        End Select

        Select Case sarray(2)
            Case "1"
                Gopt_hint_flg = True
            Case Else
                Gopt_hint_flg = False
        End Select

        Gopt_cell_kyoucyouflg = False
        Gopt_line_kyoucyouflg = False

        ' Pushes the globals into the check boxes so the form shows the values just loaded.
        ParamGet()

        Return ret

    End Function
End Class

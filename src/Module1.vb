''' <summary>
''' Holds the state, settings and constants that the rest of the program shares: the current face
''' and face count, the hint and highlight options, status codes, key codes, and three object
''' instances. ErrorLog appends a timestamped line to a log file.
''' </summary>
Module Module1
    Public dbg As Boolean
    Public knk As Kankyo
    Public dsu As suukanri
    Public dgr As DrawSikaku

    'マックス面数
    Public Const Cmen_maxsuu As Integer = 9 * 6 - 3

    Public gcurmen As Integer 'カレントの面番号
    Public gmensuu As Integer       '全面数

    Public gp_curdir As String     'プロジェクトの作業を行うフォルダー

    Public Gopt_line_kyoucyouflg As Boolean    'ラインの強調表示をするか？
    Public Gopt_hint_flg As Boolean            'ヒントを表示する
    Public Gopt_cell_kyoucyouflg As Boolean    'セル単位でのヒントを表示する

    ''' <summary>
    ''' Expected to hold one of the two c_zenmen_hyoji_ constants that follow.
    ''' </summary>
    Public G_zenmen_hyoji As Integer
    Public Const c_zenmen_hyoji_zenmen As Integer = 0
    Public Const c_zenmen_hyoji_1men As Integer = 1
    Public gidomotomen As Integer
    Public gruiseki_idoryo As Point

    ''' <summary>
    ''' The codes are not in sequence (init is 8, complete is 9), so test them for equality rather
    ''' than by order.
    ''' </summary>
    Public Const c_status_mondai As Integer = 0
    Public Const c_status_now As Integer = 1
    Public Const c_status_kansei As Integer = 9
    Public Const c_status_init As Integer = 8

    Public Const c_cellstatus_mikakutei As Integer = 0 '未確定
    Public Const c_cellstatus_kari As Integer = 1 '仮決定
    Public Const c_cellstatus_kakutei As Integer = 8 '確定
    Public Const c_cellstatus_mondai As Integer = 9 '問題



    'キーイベントのキーコード
    Public Const CkeyCode_Esc As Integer = Keys.Escape

    Public Const CkeyCode_Shift As Integer = Keys.ShiftKey

    Public Const CkeyCode_Left As Integer = Keys.Left
    Public Const CkeyCode_Up As Integer = Keys.Up
    Public Const CkeyCode_Right As Integer = Keys.Right
    Public Const CkeyCode_Down As Integer = Keys.Down

    Public Const CkeyCode_Del As Integer = Keys.Delete
    Public Const CkeyCode_BS As Integer = Keys.Back
    Public Const CkeyCode_Insert As Integer = Keys.Insert
    Public Const CkeyCode_PgUp As Integer = Keys.PageUp
    ''' <summary>
    ''' Keys.Next has the same value as Keys.PageDown.
    ''' </summary>
    Public Const CkeyCode_PdDn As Integer = Keys.Next
    Public Const CkeyCode_space As Integer = Keys.Space

    Public Const CkeyCode_Enter As Integer = Keys.Enter
    ''' <summary>
    ''' The index equals the digit, so element i is the top-row key for digit i; the elements are
    ''' boxed as Object.
    ''' </summary>
    Public CkeyCode_suuji() As Object = {Keys.D0, Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9}
    Public CkeyCode_NumPad() As Object = {Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, _
                                          Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9}


    ''' <summary>
    ''' This is a relative path, so it resolves against the process's current directory when
    ''' ErrorLog runs.
    ''' </summary>
    Private gerrorlogfilename As String = "Error.log"
    Public Sub ErrorLog(ByVal idata As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Dim fs As System.IO.FileStream = Nothing

        ' Append mode creates the file if it is absent and positions writes at its end.
        fs = New System.IO.FileStream(gerrorlogfilename, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Write)
        sw = New System.IO.StreamWriter(fs)
        Dim dt As Date = Now()
        sw.Write(dt & " " & idata & vbCrLf)
        sw.Flush()
        ' Closing the writer also closes the FileStream beneath it.
        sw.Close()
    End Sub

End Module

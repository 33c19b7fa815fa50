''' <summary>
''' Runs the main window of a number-place puzzle program, linking keyboard, mouse and menu events
''' to the puzzle data object dsu, the drawing object dgr and the number panel U_key1. Form1_Load
''' builds dsu and dgr, seeds a solved grid and puts the menus in their initial layout; from then
''' on, dsu.status selects the menu layout through menu_ctrl_proc. A mouse click goes MouseDown,
''' then MouseMove, then MouseUp, then display_ukey_proc. Key presses go through Form1_KeyDown into
''' suuji_from_KB, which holds a pending first digit so that two-digit numbers can be typed.
''' g_kousin records unsaved changes and decides whether a save prompt appears before closing,
''' recreating or starting a new puzzle.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Form1_Load sets the pen widths: 1 for wpen1 and 3 for wpen2.
    ''' </summary>
    Dim wpen1 As New Pen(Color.Black)         '                                 細
    Dim wpen2 As New Pen(Color.Black)         '                                 太
    Dim wBrushcolor As New SolidBrush(Color.Blue)

    ''' <summary>
    ''' Form1_Load clears it. When it is set, Form1_MouseMove clears it on the next move event and
    ''' returns without passing that move on to dgr.
    ''' </summary>
    Public mousemove_1kaiyasumi_flg As Boolean          'マウスダウン時の直後のマウスの座標は無視する（マウスダウンしたときにマウスが動いてフォーカス外になるため）
    Private gareanai_mae_flg As Boolean                 '無いフラグの前回値

    ''''''''''''''''''''''''''''''''''''''''''''
    'ファイル保存
    Private gfilename As String = cfilename
    ''' <summary>
    ''' These default names are offered when the matching current name is empty. 再作成 and 作成 clear
    ''' gfilename, so the next npd save proposes default.npd.
    ''' </summary>
    Private Const cfilename As String = "default.npd"
    Private Const cext As String = "npd"
    Private Const cext_m As String = "npm"
    ''' <summary>
    ''' 問題保存 is the only code that uses this name, with its own dialog and the npm filter. It is
    ''' kept apart from gfilename, so exporting a problem does not change the npd name offered by
    ''' save.
    ''' </summary>
    Private gfilename_mo As String = cfilename_mo
    Private Const cfilename_mo As String = "default.npm"


    Private g_1st_status As Boolean = True
    ''' <summary>
    ''' Tracks unsaved changes. Saving, opening, 再作成 and 作成 set it to False. 問題確定 and 確定処理_ set it
    ''' to True, and other code can change it through kousinflg_set_proc. When it is True, 終了,
    ''' FormClosing, 再作成 and 作成 ask whether to save.
    ''' </summary>
    Private g_kousin As Boolean


    'キー制御変数
    Private gcyuukan_suuji As Integer             'キーが押されていない 0   キーが押されていれば押されているキーの数字。２つ目などはその番号として１０を掛けていく
    ''' <summary>
    ''' Holds the cell that was current when a pending first digit was stored. Form1_MouseMove drops
    ''' the pending digit once the current cell is different from this one.
    ''' </summary>
    Private gcyuukan_curcell As Point

    ''' <summary>
    ''' The 作成 handler is attached here with AddHandler because its Sub has no Handles clause. It
    ''' has to follow InitializeComponent, which creates the menu item.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler 作成ToolStripMenuItem1.Click, AddressOf 作成ToolStripMenuItem1_Click
    End Sub

    ''' <summary>
    ''' Offers only Yes/No, so the close cannot be stopped from here. Cancelling the save dialog
    ''' inside savefile still lets the window close with the changes unsaved.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim flg As Integer

        If g_kousin = True Then
            flg = MsgBox("現在の状態を保存しますか？", MsgBoxStyle.YesNo)

            If flg = MsgBoxResult.Yes Then
                savefile("", "")
            End If
        End If

        '   旧バージョンのデータは削除されるとのこと。これは関係ないところで実施することと。
        Form_opt.Save()


    End Sub

    ''' <summary>
    ''' The order matters. knk must exist before the file and registration checks. Form_opt.Read has
    ''' to run before Gopt_hint_flg is copied to the menu. dsu must exist before its grid is seeded
    ''' and before any paint handler uses dgr.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fy As Integer
        Dim fx As Integer
        Dim fj(2) As Integer
        Dim fi As Integer

        wpen1.Width = 1
        wpen2.Width = 3


        gp_curdir = System.IO.Directory.GetCurrentDirectory()  '現在のカレントディレクトリ

        'フォーム表示
        knk = New Kankyo
        ' A fileError of -1 ends the program at once, before anything is drawn.
        If knk.fileError = -1 Then
            End
        End If
        ' Registration is checked twice. The dialog gets one chance to set knk.registkey, and if
        ' it is still False afterwards the program ends.
        If Not knk.registkey Then
            Form_regi.ShowDialog()
        End If
        If Not knk.registkey Then
            End
        End If

        If knk.p_1st_proc_flg Then
            Form_doui.ShowDialog()
        End If

        Form_opt.Read()

        'メニュー　一覧表示モード
        全画面表示ToolStripMenuItem.Checked = True
        'メニュー ヒント表示モード
        ヒント表示ToolStripMenuItem.Checked = Gopt_hint_flg

        dsu = New suukanri
        ' c_status_init makes the menus start in the initial layout.
        dsu.status = c_status_init
        dgr = New DrawSikaku(CreateGraphics, 0)

        mousemove_1kaiyasumi_flg = False
        For fy = 0 To 8 'フォームロード時に成立する数字を格納
            For fx = 0 To 8
                ' Rows are shifted by 3 and each band of three rows by 1 more, so the seed grid is
                ' complete and valid. Example: fy=0, fx=0 gives 1 and fx=8 gives 9 Mod 9 = 0,
                ' which becomes 9. fy=1, fx=0 gives 4. fy=3, fx=0 gives (1+9+1) Mod 9 = 2.
                fi = (fx + 1 + (fy * 3) + Int(fy / 3)) Mod 9
                If fi = 0 Then
                    fi = 9
                End If
                dsu.suuji(0, fx, fy) = fi
            Next
        Next

        gmensuu = 0 '面数

        ' fj has three elements (indexes 0 to 2), so the third stays 0. dsu and U_key1 are given
        ' the same array.
        fj(0) = 3
        fj(1) = 3
        dsu.jisuu = fj

        ' The panel starts hidden. display_ukey1 places it and shows it later.
        U_key1.Hide()
        U_key1.jisuu = fj
        U_key1.Cursor = Cursors.Default

        menu_ctrl_init()
        g_kousin = False
        ' Only from here on does Form1_SizeChanged pass resizes to dgr. Resize events raised
        ' earlier, while the form is being built and before dgr exists, are ignored.
        g_1st_sw = False


    End Sub

    ''' <summary>
    ''' Maps keys to actions. Both the main-row codes in CkeyCode_suuji and the keypad codes in
    ''' CkeyCode_NumPad send digits 0 to 9 to suuji_from_KB. Arrow keys move the current cell, and
    ''' Esc, Enter and Space manage the panel and the pending digit.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        Dim fi As Keys = e.KeyCode

        ' Esc toggles the panel. It also drops any pending digit, and the digit already written to
        ' the cell stays there.
        If fi = Keys.Escape Then
            If U_key1.hyouji Then
                U_key1.MeHide()
            Else
                display_ukey1()
            End If
            gcyuukan_suuji = 0
        ElseIf fi = Keys.Enter Then
            ' Enter closes an open panel. Otherwise it opens the panel when no digit is pending,
            ' or writes the pending digit again and clears it, which ends two-digit entry.
            If U_key1.hyouji Then
                U_key1.MeHide()
            Else
                If gcyuukan_suuji = 0 Then
                    display_ukey1()
                Else
                    suuji_set_from_KB(gcyuukan_suuji)
                    gcyuukan_suuji = 0
                End If
            End If
        ElseIf fi = CkeyCode_suuji(0) Then
            suuji_from_KB(0)
        ElseIf fi = CkeyCode_suuji(1) Then
            suuji_from_KB(1)
        ElseIf fi = CkeyCode_suuji(2) Then
            suuji_from_KB(2)
        ElseIf fi = CkeyCode_suuji(3) Then
            suuji_from_KB(3)
        ElseIf fi = CkeyCode_suuji(4) Then
            suuji_from_KB(4)
        ElseIf fi = CkeyCode_suuji(5) Then
            suuji_from_KB(5)
        ElseIf fi = CkeyCode_suuji(6) Then
            suuji_from_KB(6)
        ElseIf fi = CkeyCode_suuji(7) Then
            suuji_from_KB(7)
        ElseIf fi = CkeyCode_suuji(8) Then
            suuji_from_KB(8)
        ElseIf fi = CkeyCode_suuji(9) Then
            suuji_from_KB(9)

        ElseIf fi = Keys.Space Then
            ' Space writes the pending digit and clears it. With nothing pending it writes 0 to
            ' the current cell.
            suuji_set_from_KB(gcyuukan_suuji)
            gcyuukan_suuji = 0
        ElseIf fi = CkeyCode_NumPad(0) Then
            suuji_from_KB(0)
        ElseIf fi = CkeyCode_NumPad(1) Then
            suuji_from_KB(1)
        ElseIf fi = CkeyCode_NumPad(2) Then
            suuji_from_KB(2)
        ElseIf fi = CkeyCode_NumPad(3) Then
            suuji_from_KB(3)
        ElseIf fi = CkeyCode_NumPad(4) Then
            suuji_from_KB(4)
        ElseIf fi = CkeyCode_NumPad(5) Then
            suuji_from_KB(5)
        ElseIf fi = CkeyCode_NumPad(6) Then
            suuji_from_KB(6)
        ElseIf fi = CkeyCode_NumPad(7) Then
            suuji_from_KB(7)
        ElseIf fi = CkeyCode_NumPad(8) Then
            suuji_from_KB(8)
        ElseIf fi = CkeyCode_NumPad(9) Then
            suuji_from_KB(9)
        ElseIf fi = Keys.Left Then
            cur_cell_set_proc(Keys.Left)
        ElseIf fi = Keys.Right Then
            cur_cell_set_proc(Keys.Right)
        ElseIf fi = Keys.Up Then
            cur_cell_set_proc(Keys.Up)
        ElseIf fi = Keys.Down Then
            cur_cell_set_proc(Keys.Down)
        End If
    End Sub

    ''' <summary>
    ''' Moves the current cell one step with wraparound at the dsu.maxsuu edge. Example with maxsuu
    ''' 9: Left from X=0 goes to X=8. Any arrow key also drops a pending digit.
    ''' </summary>
    Private Sub cur_cell_set_proc(ByVal ikeycode As Integer)
        Dim fp As Point
        fp = dgr.currentcell
        gcyuukan_suuji = 0
        If dgr.curcell_yuukou Then
            Select Case ikeycode
                Case Keys.Left
                    fp.X = fp.X - 1
                    If fp.X < 0 Then
                        fp.X = dsu.maxsuu - 1
                    End If
                Case Keys.Right
                    fp.X = fp.X + 1
                    If fp.X >= dsu.maxsuu Then
                        fp.X = 0
                    End If
                Case Keys.Up
                    fp.Y = fp.Y - 1
                    If fp.Y < 0 Then
                        fp.Y = dsu.maxsuu - 1
                    End If
                Case Keys.Down
                    fp.Y = fp.Y + 1
                    If fp.Y >= dsu.maxsuu Then
                        fp.Y = 0
                    End If
            End Select
        Else
            ' With no valid current cell, the arrows pick a starting cell instead of moving. Left
            ' goes to the top-right cell, Up to the bottom-left cell, and Right and Down to (0,0).
            ' The cell is then marked valid.
            Select Case ikeycode
                Case Keys.Left
                    fp.X = dsu.maxsuu - 1
                    fp.Y = 0
                Case Keys.Right
                    fp.X = 0
                    fp.Y = 0
                Case Keys.Up
                    fp.X = 0
                    fp.Y = dsu.maxsuu - 1
                Case Keys.Down
                    fp.X = 0
                    fp.Y = 0
            End Select
            dgr.curcell_yuukou = True
        End If
        dgr.currentcell = fp
    End Sub


    ''' <summary>
    ''' Supports two-digit numbers up to dsu.maxsuu. A digit is written to the cell right away, and
    ''' it is kept pending when a second digit could still form a number that fits. Example with
    ''' maxsuu 16: 1 writes 1 and keeps it pending, then 6 writes 16. Example with maxsuu 16: 2
    ''' writes 2 and leaves nothing pending because 20 &gt; 16. Example with maxsuu 9: no digit
    ''' stays pending. 0 is never kept pending.
    ''' </summary>
    Private Sub suuji_from_KB(ByVal isuu As Integer)
        Dim fn As Integer

        If gcyuukan_suuji = 0 Then
            If dsu.maxsuu >= isuu * 10 Then
                suuji_set_from_KB(isuu)
                If isuu <> 0 Then
                    gcyuukan_suuji = isuu
                    gcyuukan_curcell = dgr.currentcell
                End If
            Else
                suuji_set_from_KB(isuu)
            End If
        Else
            ' When the combined number is too large, only the new digit is written. Example with
            ' maxsuu 16: 1 and then 7 gives 17 > 16, so the cell becomes 7. The pending digit is
            ' cleared in both cases.
            fn = gcyuukan_suuji * 10 + isuu
            If dsu.maxsuu >= fn Then
                suuji_set_from_KB(fn)
            Else
                suuji_set_from_KB(isuu)
            End If
            gcyuukan_suuji = 0
        End If
    End Sub

    ''' <summary>
    ''' Writes into the current cell's two-index suuji entry, closes the panel if it is open, and
    ''' redraws all numbers.
    ''' </summary>
    Private Sub suuji_set_from_KB(ByVal isuu As Integer)
        Dim fc As Point

        fc = dgr.currentcell
        dsu.suuji(fc.X, fc.Y) = isuu
        If U_key1.hyouji Then
            U_key1.MeHide()
        End If
        dgr.drawsuujiall()
    End Sub

    ''' <summary>
    ''' Any status other than mondai, now and kansei, including c_status_init, gets the initial
    ''' layout.
    ''' </summary>
    Sub menu_ctrl_proc(ByVal istatus As Integer)
        Select Case istatus
            Case c_status_mondai
                menu_ctrl_mondai()
            Case c_status_now
                menu_ctrl_now()
            Case c_status_kansei
                menu_ctrl_kansei()
            Case Else
                menu_ctrl_init()
        End Select
    End Sub

    ''' <summary>
    ''' Shows both next buttons and hides the status label, and it resets the label colour so an
    ''' earlier blink does not remain. Only 開く is enabled in the menu.
    ''' </summary>
    Private Sub menu_ctrl_init()
        Button_next.Visible = True
        Button_nextall.Visible = True
        Label_hyouji.Visible = False
        Label_hyouji.Text = ""
        Label_hyouji.BorderStyle = BorderStyle.None
        Label_hyouji.BackColor = Me.BackColor
        Timer_blink.Enabled = False

        'メニュー
        再作成ToolStripMenuItem.Enabled = False
        面追加ToolStripMenuItem.Enabled = False
        面削除ToolStripMenuItem.Enabled = False
        問題確定ToolStripMenuItem.Enabled = False
        最初からToolStripMenuItem.Enabled = False
        編集確定ToolStripMenuItem.Enabled = False
        入力クリアToolStripMenuItem.Enabled = False
        確定数字配置ToolStripMenuItem.Enabled = False
        一括数字配置ToolStripMenuItem.Enabled = False
        開くToolStripMenuItem.Enabled = True
        保存ToolStripMenuItem.Enabled = False
        問題保存ToolStripMenuItem.Enabled = False

    End Sub

    ''' <summary>
    ''' Problem-editing layout. The next buttons are hidden, and the label reads 設定中 and blinks
    ''' through Timer_blink.
    ''' </summary>
    Private Sub menu_ctrl_mondai()
        Button_next.Visible = False
        Button_nextall.Visible = False
        Label_hyouji.Text = "設定中"
        Label_hyouji.BorderStyle = BorderStyle.Fixed3D
        Label_hyouji.Visible = True
        Timer_blink.Enabled = True

        'メニュー
        再作成ToolStripMenuItem.Enabled = False
        面追加ToolStripMenuItem.Enabled = True
        ' Board deletion can only be used once at least one extra board exists.
        If gmensuu = 0 Then
            面削除ToolStripMenuItem.Enabled = False
        Else
            面削除ToolStripMenuItem.Enabled = True
        End If
        問題確定ToolStripMenuItem.Enabled = True
        最初からToolStripMenuItem.Enabled = True
        編集確定ToolStripMenuItem.Enabled = False
        入力クリアToolStripMenuItem.Enabled = False
        確定数字配置ToolStripMenuItem.Enabled = False
        一括数字配置ToolStripMenuItem.Enabled = False
        開くToolStripMenuItem.Enabled = True
        保存ToolStripMenuItem.Enabled = True
        問題保存ToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Solving layout. It does not set 確定数字配置 or 一括数字配置, so those two items keep whatever state the
    ''' previous layout left them in.
    ''' </summary>
    Private Sub menu_ctrl_now()
        Button_next.Visible = True
        Button_nextall.Visible = True
        Label_hyouji.Visible = False
        Label_hyouji.Text = ""
        Label_hyouji.BorderStyle = BorderStyle.None
        Label_hyouji.BackColor = Me.BackColor
        Timer_blink.Enabled = False

        'メニュー
        再作成ToolStripMenuItem.Enabled = True
        面追加ToolStripMenuItem.Enabled = False
        面削除ToolStripMenuItem.Enabled = False
        問題確定ToolStripMenuItem.Enabled = False
        最初からToolStripMenuItem.Enabled = True
        編集確定ToolStripMenuItem.Enabled = True
        入力クリアToolStripMenuItem.Enabled = True
        開くToolStripMenuItem.Enabled = True
        保存ToolStripMenuItem.Enabled = True
        問題保存ToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Completed layout. The next buttons stay visible but are disabled. Recreating and saving are
    ''' still available.
    ''' </summary>
    Private Sub menu_ctrl_kansei()
        Button_next.Visible = True
        Button_nextall.Visible = True
        Button_next.Enabled = False
        Button_nextall.Enabled = False
        Label_hyouji.Visible = False
        Label_hyouji.Text = ""
        Label_hyouji.BorderStyle = BorderStyle.None
        Label_hyouji.BackColor = Me.BackColor
        Timer_blink.Enabled = False

        'メニュー
        再作成ToolStripMenuItem.Enabled = True
        面追加ToolStripMenuItem.Enabled = False
        面削除ToolStripMenuItem.Enabled = False
        問題確定ToolStripMenuItem.Enabled = False
        最初からToolStripMenuItem.Enabled = False
        編集確定ToolStripMenuItem.Enabled = False
        入力クリアToolStripMenuItem.Enabled = False
        確定数字配置ToolStripMenuItem.Enabled = False
        一括数字配置ToolStripMenuItem.Enabled = False
        開くToolStripMenuItem.Enabled = True
        保存ToolStripMenuItem.Enabled = True
        問題保存ToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Closes the panel first. Outside board-adding mode, a double-click switches between the whole
    ''' view and the single board under the pointer.
    ''' </summary>
    Private Sub Form1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Dim fpos As New Point(e.X, e.Y)


        keycontrol_close()
        ' While 面追加 is checked, a double-click does nothing more, so board placement clicks are
        ' not mistaken for view changes.
        If 面追加ToolStripMenuItem.Checked Then

        Else
            If G_zenmen_hyoji = c_zenmen_hyoji_zenmen Then
                全画面表示ToolStripMenuItem.Checked = False
                G_zenmen_hyoji = c_zenmen_hyoji_1men
                dgr.Menhyoji(fpos)                            'n面
            Else
                全画面表示ToolStripMenuItem.Checked = True
                G_zenmen_hyoji = c_zenmen_hyoji_zenmen
            End If

            dgr.Draw()
            ' Starting the timer makes Form1_MouseUp ignore the mouse-up that follows the
            ' double-click until Timer_DblClick_Tick turns it off, so the view switch does not
            ' also open the panel.
            Timer_DblClick.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles a plain click, which Form1_MouseUp detects. In board-adding mode it runs a two-click
    ''' placement; otherwise it toggles the number panel for the clicked cell.
    ''' </summary>
    Private Sub display_ukey_proc(ByVal ipos As Point)
        Dim fbl As Boolean

        gcyuukan_suuji = 0
        fbl = dgr.checkcellpos(G_zenmen_hyoji, ipos)
        '                                     [通常]                           [下の追加面まで表示しているときは]
        If dsu.status = c_status_mondai And 面追加ToolStripMenuItem.Checked Then
            If fbl Then
                ' The first click inside the grid area draws a candidate board and moves to step 1
                ' only if dgr accepts it. The second click fixes it there, and the overlap table
                ' is rebuilt with kasanari_tbl_sakuei_proc.
                If gmentsukuri_step = 0 Then
                    If dgr.TsuikaMenDraw(ipos) Then
                        gmentsukuri_step = 1
                    End If
                Else
                    dgr.TsuikaMenSet(ipos)
                    dsu.kasanari_tbl_sakuei_proc()
                    gmentsukuri_step = 0
                End If

                If gmensuu > 0 Then
                    面削除ToolStripMenuItem.Enabled = True
                End If
            Else
                ' A click outside the grid area during step 1 discards the candidate and rebuilds
                ' the overlap table. Board deletion is disabled again when no extra boards remain.
                If gmentsukuri_step = 1 Then
                    dgr.MenDeleteTsuika()
                    dsu.kasanari_tbl_sakuei_proc()
                    gmentsukuri_step = 0

                    If gmensuu = 0 Then
                        面削除ToolStripMenuItem.Enabled = False
                    End If
                End If
            End If
        Else
            If fbl Then                                   'クリックによる数字入力開始
                ' Clicking the cell the panel already belongs to closes the panel, so a second
                ' click acts as a toggle.
                If U_key1.hyouji And (U_key1.proccell = dgr.currentcell) Then
                    U_key1.MeHide()
                Else
                    ' In the whole view with the minimum-cell-size flag set, clicks do not open
                    ' the panel; Form1_Paint also skips the numbers in that case.
                    If G_zenmen_hyoji = c_zenmen_hyoji_zenmen And dgr.CellSizeMminFlg Then
                    Else
                        display_ukey1()
                    End If
                End If
            Else
                If U_key1.hyouji Then
                    U_key1.MeHide()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the panel at the current cell. The 25 panel controls are reset to LightGray and then
    ''' some are darkened as hints or to mark the current value.
    ''' </summary>
    Private Sub display_ukey1()
        Dim fyobisuu As Integer
        Dim fsuu As Integer
        Dim fi As Integer

        fyobisuu = dsu.suuji(dgr.currentcell.X, dgr.currentcell.Y)
        gcyuukan_suuji = 0
        U_key1.Location = dgr.keylocation(dgr.currentcell.X, dgr.currentcell.Y)
        U_key1.proccell = dgr.currentcell
        U_key1.hyouji = True
        ' The loops reach Controls.Item(24), so U_key1 needs at least 25 child controls.
        For fi = 0 To 24
            U_key1.Controls.Item(fi).BackColor = Color.LightGray
        Next
        fsuu = fyobisuu
        ' Hints are shown only for an empty cell (0), with the hint option on and the status set
        ' to now. A control is darkened when dsu's default indexer returns False for that index.
        If fsuu = 0 Then
            If Gopt_hint_flg Then
                If dsu.status = c_status_now Then
                    For fi = 0 To 24
                        If Not dsu(gcurmen, dgr.currentcell.X, dgr.currentcell.Y, fi) Then
                            U_key1.Controls.Item(fi).BackColor = Color.DarkGray
                        End If
                    Next
                End If
            End If
            U_key1.Button26.Focus()
        Else
            ' For a filled cell, control number value-1 is highlighted. Example: a cell holding 5
            ' highlights Controls.Item(4). The final Button26.Focus after Show leaves focus on
            ' Button26 in either case.
            U_key1.Controls.Item(fsuu - 1).BackColor = Color.DarkGray
            U_key1.Controls.Item(fsuu - 1).Focus()
        End If
        U_key1.Show()
        U_key1.Button26.Focus()
    End Sub

    ''' <summary>
    ''' While the panel is visible, moves are ignored here, and gmousemoveeventflg keeps the value
    ''' MouseDown gave it.
    ''' </summary>
    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim fpos As New Point(e.X, e.Y)

        If U_key1.hyouji Then         '数字選択画面表示時は数字選択画面のマウスの動作
        Else
            ' Any move between MouseDown and MouseUp marks the gesture as a drag, so Form1_MouseUp
            ' does not treat it as a click.
            gmousemoveeventflg = True


            ' During step 1 of board adding, the candidate board follows the pointer and nothing
            ' else is done.
            If gmentsukuri_step = 1 Then
                dgr.TsuikaMenMove(fpos)
                Return
            End If

            If mousemove_1kaiyasumi_flg Then
                mousemove_1kaiyasumi_flg = False
                Return
            End If
            ' gstartpos is moved to the current point after each move while the button is down.
            ' Each call then gets the movement since the previous event, not since MouseDown.
            dgr.MouseMove(fpos, gstartpos, gmousedowncyu)
            If gmousedowncyu Then
                gstartpos = fpos
            End If
            gareanai_mae_flg = dgr.curcell_yuukou

            ' Moving to another cell drops a pending first digit, so a later key press starts a
            ' new number.
            If dgr.currentcell <> gcyuukan_curcell Then
                gcyuukan_suuji = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cell numbers are skipped when the whole view is too small for them (whole view with
    ''' CellSizeMminFlg set), but grid lines are drawn every time.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If G_zenmen_hyoji = c_zenmen_hyoji_zenmen And dgr.CellSizeMminFlg Then
        Else
            dgr.drawsuujiall()
        End If
        dgr.drawkeisenall(G_zenmen_hyoji)
    End Sub

    ''' <summary>
    ''' Unlike FormClosing, this prompt offers Cancel and stops the exit. The End statement stops
    ''' the process without raising FormClosing, so Form_opt.Save is called here as well.
    ''' </summary>
    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click
        Dim fstr As String
        Dim flg As Integer

        keycontrol_close()                          'キー操作時の数字入力画面を消去
        If g_kousin = True Then
            fstr = ""
            flg = MsgBox("現在の状態を保存しますか？", MsgBoxStyle.YesNoCancel)

            Select Case flg
                Case MsgBoxResult.Yes
                    savefile("", fstr)
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Return
                Case Else
                    Return
            End Select
        End If
        '   旧バージョンのデータは削除されるとのこと。これは関係ないところで実施することと。
        Form_opt.Save()

        End
    End Sub

    ''' <summary>
    ''' Opens an npd or npm file and rebuilds the UI from whatever was loaded: panel value, menu
    ''' layout for the loaded status, and a full redraw. Afterwards the file counts as unchanged.
    ''' </summary>
    Private Sub 開くToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 開くToolStripMenuItem.Click
        Dim fopen As OpenFileDialog = OpenFileDialog1
        Dim freturn As String = ""
        Dim fr As Object
        Dim ffile As New eFile
        Dim ffname As String

        keycontrol_close()
        fopen.Filter = "ナンプレファイル(npd,npmファイル)|*.npd;*.npm|ナンプレ問題(npmファイル)|*.npm|全て(*.*)|*.*"
        If gfilename = "" Then
            ffname = cfilename
        Else
            ffname = gfilename
        End If
        fopen.FileName = ffname
        fr = fopen.ShowDialog
        ' The dialog result is held in an Object and compared with MsgBoxResult.Cancel, whose
        ' value is the same as DialogResult.Cancel.
        If fr = MsgBoxResult.Cancel Then
            Return
        End If

        ' CheckFileExists is the dialog's option, not a check on the file, and it is True by
        ' default, so this return happens only if the option is turned off.
        If Not fopen.CheckFileExists Then          'ファイル存在確認
            Return
        End If

        If fopen.FileName = "" Then
            Return
        End If
        gfilename = fopen.FileName



        Label_keikoku.Visible = False             'もともと警告は消す

        ' The U_key1.jisuu and menu_ctrl_proc lines after this read state that ffile.Read has just
        ' loaded into dsu, so they have to stay after it.
        freturn = ffile.Read(gfilename)
        U_key1.jisuu = dsu.jisuu
        menu_ctrl_proc(dsu.status)
        dgr.DrawFileOpen()

        g_kousin = False
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click

        keycontrol_close()                          'キー操作時の数字入力画面を消去
        savefile("", "")
    End Sub

    ''' <summary>
    ''' With an empty ifname a save dialog is shown, offering the current name or default.npd.
    ''' Cancelling it leaves gfilename and g_kousin as they were. With a non-empty ifname the file
    ''' is saved directly, with no dialog.
    ''' </summary>
    Private Sub savefile(ByVal ifname As String, ByVal istr As String)
        Dim ffile As New eFile
        Dim fsfname As String
        Dim fsvfile As SaveFileDialog = SaveFileDialog1


        If ifname = "" Then
            If gfilename = "" Then
                fsvfile.FileName = cfilename
            Else
                fsvfile.FileName = gfilename
            End If
            fsvfile.Filter = "ナンプレファイル(npdファイル)|*.npd"
            Dim fr As Object = fsvfile.ShowDialog
            fsfname = fsvfile.FileName
            ' gfilename changes only after a confirmed save, so a cancelled dialog does not change
            ' the name used later.
            If fr = DialogResult.OK Then
                gfilename = fsfname
                ffile.Save(fsfname, istr)
                g_kousin = False
            End If
        Else
            ffile.Save(ifname, istr)
            g_kousin = False
        End If
    End Sub

    ''' <summary>
    ''' Asks dsu for one placement as an array and writes fp(3) into the three-index suuji entry at
    ''' fp(0), fp(1), fp(2).
    ''' </summary>
    Private Sub kakuteisuujinyuuryoku_proc()
        Dim fp(4) As Integer

        keycontrol_close()
        fp = dsu.kakutei_suu_set_proc()
        dsu.suuji(fp(0), fp(1), fp(2)) = fp(3)
    End Sub


    ''' <summary>
    ''' The two colours alternate on each tick while Timer_blink is enabled. Layouts that stop the
    ''' timer set the label's colour back to the form's.
    ''' </summary>
    Private Sub Timer_blink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_blink.Tick
        If Label_hyouji.BackColor = Color.Blue Then
            Label_hyouji.BackColor = Color.LightGray
        Else
            Label_hyouji.BackColor = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Confirms the current input through dsu and redraws it.
    ''' </summary>
    Private Sub 編集確定ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 編集確定ToolStripMenuItem.Click
        keycontrol_close()                          'キー操作時の数字入力画面を消去

        dsu.Kkakutei_proc()
        dgr.Draw()
    End Sub


    Private Sub 確定数字配置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 確定数字配置ToolStripMenuItem.Click
        kakuteisuujinyuuryoku_proc()
    End Sub

    ''' <summary>
    ''' The reset is chosen by status: in problem editing it resets the problem, otherwise the
    ''' entries. The warning label then follows dsu.warning.
    ''' </summary>
    Private Sub 最初からToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最初からToolStripMenuItem.Click
        keycontrol_close()                          'キー操作時の数字入力画面を消去

        If dsu.status = c_status_mondai Then
            dsu.Qclear1st_proc()
        Else
            dsu.Kclear1st_proc()
        End If

        If dsu.warning Then
            Label_keikoku.Visible = True
        Else
            Label_keikoku.Visible = False
        End If

        dgr.Draw()
    End Sub

    ''' <summary>
    ''' Clears entries through dsu and then updates the warning label and the view, as 最初から does.
    ''' </summary>
    Private Sub 入力クリアToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 入力クリアToolStripMenuItem.Click
        keycontrol_close()                          'キー操作時の数字入力画面を消去

        dsu.Kclear_proc()

        If dsu.warning Then
            Label_keikoku.Visible = True
        Else
            Label_keikoku.Visible = False
        End If

        dgr.Draw()
    End Sub

    ''' <summary>
    ''' Form_Ver is given the current registration state and an empty registration text box before
    ''' it is shown modally.
    ''' </summary>
    Private Sub バージョンToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles バージョンToolStripMenuItem.Click

        ' 問題なのは、このフォームで呼び出しそのフォームを持って、かつ登録すると、
        ' そのフォームを制御するためにそちらにとばないことで、親フォームから制御できるようにするのが正しいコーディング

        keycontrol_close()                          'キー操作時の数字入力画面を消去
        Form_Ver.regist_change_proc(knk.registkey)
        Form_Ver.Text_regist.Text = ""
        Form_Ver.ShowDialog()
    End Sub

    ''' <summary>
    ''' Many handlers call this first, so a menu action or redraw never leaves the panel open over a
    ''' cell.
    ''' </summary>
    Private Sub keycontrol_close()
        If U_key1.hyouji Then
            U_key1.MeHide()
        End If
    End Sub


    ''' <summary>
    ''' Lets other forms or controls mark the document as changed or unchanged, which controls the
    ''' save prompts.
    ''' </summary>
    Public Sub kousinflg_set_proc(ByVal ikousin As Boolean)
        g_kousin = ikousin
    End Sub

    ''' <summary>
    ''' Does the same work as 問題確定 for the problem-editing status. It does not cancel a half-placed
    ''' board first, and for the solving status it only confirms the entries.
    ''' </summary>
    Private Sub 確定処理_()
        keycontrol_close()

        Select Case dsu.status
            Case c_status_mondai                          '編集中で確定押下
                dsu.Qkakutei_proc()
                g_kousin = True
                menu_ctrl_proc(dsu.status)
                面追加ToolStripMenuItem.Checked = False
                If dsu.warning Then               '（おそらくあってはならない）警告
                    Label_keikoku.Visible = True
                Else
                    Label_keikoku.Visible = False
                End If
            Case c_status_now                          '入力中で確定押下
                dsu.Kkakutei_proc()
        End Select
        dgr.Draw()
    End Sub

    ''' <summary>
    ''' Exports only the problem to an npm file chosen in a separate dialog. g_kousin is left
    ''' unchanged, so the npd save prompt still appears later.
    ''' </summary>
    Private Sub 問題保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 問題保存ToolStripMenuItem.Click
        Dim fsub As New eFile
        Dim fsvfile As SaveFileDialog
        Dim fr As Object
        Dim fsfname As String
        Dim ffname As String

        keycontrol_close()                          'キー操作時の数字入力画面を消去
        fsvfile = SaveFileDialog2
        fsvfile.Filter = "ナンプレ問題(npmファイル)|*.npm"
        If gfilename_mo = "" Then
            ffname = cfilename_mo
        Else
            ffname = gfilename_mo
        End If
        fsvfile.FileName = ffname

        fr = fsvfile.ShowDialog

        If fr = DialogResult.OK Then
            fsfname = fsvfile.FileName
            gfilename_mo = fsfname
            fsub.Export(gfilename_mo, "")
        End If
    End Sub

    ''' <summary>
    ''' Starts True, so resize events before Form1_Load finishes are ignored.
    ''' </summary>
    Dim g_1st_sw As Boolean = True

    ''' <summary>
    ''' Resizing closes the panel, because its position was computed for the old layout, and then
    ''' dgr recalculates sizes with a new Graphics.
    ''' </summary>
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        If g_1st_sw Then
            Return
        End If
        keycontrol_close()                          'キー操作時の数字入力画面を消去
        dgr.SizeChange(CreateGraphics)
    End Sub

    ''' <summary>
    ''' Uses the directory captured in Form1_Load, so later changes of the current directory do not
    ''' affect where the help file is looked for.
    ''' </summary>
    Private Sub ヘルプToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ヘルプToolStripMenuItem.Click
        Form_help.WebBrowser1.Navigate(New Uri(gp_curdir + "\docnumplaaid.htm"))
        Form_help.Show()
    End Sub

    Private Sub Button_next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_next.Click
        kakuteisuujinyuuryoku_proc()
    End Sub

    Private Sub Button_nextall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_nextall.Click
        kakuteisuuji_ikkatsu_proc()
    End Sub

    ''' <summary>
    ''' Asks dsu to place every placeable number in one call, after closing the panel.
    ''' </summary>
    Private Sub kakuteisuuji_ikkatsu_proc()
        keycontrol_close()                          'キー操作時の数字入力画面を消去
        dsu.kakutei_suu_setall_proc()
    End Sub

    Private Sub 一括数字配置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 一括数字配置ToolStripMenuItem.Click
        kakuteisuuji_ikkatsu_proc()
    End Sub

    ''' <summary>
    ''' Checking the item enters board-adding mode and switches to the whole view. Unchecking it
    ''' discards a half-placed board and rebuilds the overlap table.
    ''' </summary>
    Private Sub 面追加ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 面追加ToolStripMenuItem.Click

        If 面追加ToolStripMenuItem.Checked Then
            面追加ToolStripMenuItem.Checked = False
            If gmentsukuri_step = 1 Then
                dgr.MenDeleteTsuika()
                dsu.kasanari_tbl_sakuei_proc()
                gmentsukuri_step = 0
            End If
            dsu.kasanari_tbl_sakuei_proc()
        Else
            面追加ToolStripMenuItem.Checked = True

            ' The whole view is forced because placement clicks are handled in whole-view
            ' coordinates by dgr.checkcellpos with G_zenmen_hyoji.
            If G_zenmen_hyoji <> c_zenmen_hyoji_zenmen Then
                G_zenmen_hyoji = c_zenmen_hyoji_zenmen
                dgr.Draw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before confirming, a half-placed board is discarded so it does not become part of the
    ''' problem. The menus then follow the status that Qkakutei_proc sets, and board-adding mode is
    ''' turned off.
    ''' </summary>
    Private Sub 問題確定ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 問題確定ToolStripMenuItem.Click

        keycontrol_close()

        If gmentsukuri_step = 1 Then
            dgr.MenDeleteTsuika()
            dsu.kasanari_tbl_sakuei_proc()
            gmentsukuri_step = 0
        End If

        dsu.Qkakutei_proc()
        g_kousin = True
        menu_ctrl_proc(dsu.status)

        面追加ToolStripMenuItem.Checked = False
        If dsu.warning Then               '（おそらくあってはならない）警告
            Label_keikoku.Visible = True
        Else
            Label_keikoku.Visible = False
        End If

        dgr.Draw()
    End Sub

    ''' <summary>
    ''' Offers a save only when the status is neither init nor kansei and there are unsaved changes;
    ''' Cancel aborts. It then clears entries, drops the file name and returns to problem editing.
    ''' </summary>
    Private Sub 再作成ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 再作成ToolStripMenuItem.Click
        Dim frreturn As Object
        Dim fstr As String

        fstr = ""

        keycontrol_close()

        If dsu.status <> c_status_init And dsu.status <> c_status_kansei Then
            If g_kousin = True Then
                frreturn = MsgBox("現在の状態を保存しますか？", MsgBoxStyle.YesNoCancel)

                Select Case frreturn
                    Case MsgBoxResult.Yes
                        savefile("", fstr)
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        Return
                End Select
            End If
        End If

        ' dsu.status is set to mondai after Kclear1st_proc, so it is the status that holds from
        ' here on.
        dsu.Kclear1st_proc()
        gfilename = ""
        dsu.status = c_status_mondai

        menu_ctrl_proc(c_status_mondai)
        Label_keikoku.Visible = False
        dgr.Draw()
        g_kousin = False
    End Sub

    ''' <summary>
    ''' Starts a new puzzle: one empty board of the current size in the whole view, status 0.
    ''' </summary>
    Private Sub 作成ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frreturn As Object

        keycontrol_close()

        If g_kousin = True Then
            frreturn = MsgBox("現在の状態を保存しますか？", MsgBoxStyle.YesNoCancel)

            Select Case frreturn
                Case MsgBoxResult.Yes
                    savefile("", "")
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Return
            End Select
        End If

        '追加途中の面は取り消す
        If gmentsukuri_step = 1 Then
            ' The board-count and position variables are reset below, so a half-placed board is
            ' removed first while dgr can still find it.
            dgr.MenDeleteTsuika()
            gmentsukuri_step = 0
        End If
        面追加ToolStripMenuItem.Checked = False

        ' Resets the model, the board counters (gmensuu, gcurmen, gidomotomen), the accumulated
        ' offset and the view mode together. Leaving any of them out would leave dgr drawing with
        ' stale positions.
        dsu.init()
        gmensuu = 0
        gcurmen = 0
        gidomotomen = 0
        gruiseki_idoryo = New Point(0, 0)
        G_zenmen_hyoji = c_zenmen_hyoji_zenmen
        全画面表示ToolStripMenuItem.Checked = True
        gfilename = ""
        dsu.status = c_status_mondai

        menu_ctrl_proc(c_status_mondai)
        Label_keikoku.Visible = False
        dgr.DrawFileOpen()
        g_kousin = False
    End Sub

    ''' <summary>
    ''' Deletes a board through dgr.MenDeleteTsuika in the whole view, rebuilds the overlap table
    ''' and disables the item once gmensuu reaches 0.
    ''' </summary>
    Private Sub 面削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 面削除ToolStripMenuItem.Click

        gmentsukuri_step = 0
        全画面表示ToolStripMenuItem.Checked = True
        G_zenmen_hyoji = c_zenmen_hyoji_zenmen
        dgr.MenDeleteTsuika()
        dsu.kasanari_tbl_sakuei_proc()

        If gmensuu = 0 Then
            面削除ToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This item only switches the whole view on. A click while it is checked does nothing; the
    ''' switch back to a single board happens on double-click.
    ''' </summary>
    Private Sub 全画面表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全画面表示ToolStripMenuItem.Click
        If 全画面表示ToolStripMenuItem.Checked Then
        Else
            keycontrol_close()
            全画面表示ToolStripMenuItem.Checked = True
            If G_zenmen_hyoji = c_zenmen_hyoji_1men Then
                G_zenmen_hyoji = c_zenmen_hyoji_zenmen
                dgr.Draw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The menu check state is copied into Gopt_hint_flg, which display_ukey1 reads when it shades
    ''' hint buttons.
    ''' </summary>
    Private Sub ヒント表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ヒント表示ToolStripMenuItem.Click
        keycontrol_close()
        If ヒント表示ToolStripMenuItem.Checked Then
            ヒント表示ToolStripMenuItem.Checked = False
        Else
            ヒント表示ToolStripMenuItem.Checked = True
        End If
        Gopt_hint_flg = ヒント表示ToolStripMenuItem.Checked
    End Sub

    ''' <summary>
    ''' Mouse-gesture state: the last drag point, whether the button is down, and whether a move
    ''' happened since MouseDown.
    ''' </summary>
    Private gstartpos As Point
    Private gmousedowncyu As Boolean
    ''' <summary>
    ''' Board-adding progress: 0 means no candidate board and 1 means a candidate has been drawn and
    ''' waits for its second click.
    ''' </summary>
    Dim gmentsukuri_step As Integer
    Private gmousemoveeventflg As Boolean = False

    ''' <summary>
    ''' Starts a gesture. Resetting gmousemoveeventflg makes any moves before the press count for
    ''' nothing.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim fpos As New Point(e.X, e.Y)


        gstartpos = fpos
        gmousedowncyu = True
        gmousemoveeventflg = False
    End Sub

    ''' <summary>
    ''' A release counts as a click only if no move event arrived since MouseDown and Timer_DblClick
    ''' is not running.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        gmousedowncyu = False
        If gmousemoveeventflg = False Then
            If Timer_DblClick.Enabled = False Then
                Dim fpos As New Point(e.X, e.Y)
                display_ukey_proc(fpos)
            End If
        Else
            gmousemoveeventflg = False
        End If
    End Sub

    Private Sub Timer_DblClick_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_DblClick.Tick
        Timer_DblClick.Enabled = False
    End Sub

    ''' <summary>
    ''' Draws once after the form first appears, when its Graphics surface is visible.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        dgr.Draw()
    End Sub

End Class

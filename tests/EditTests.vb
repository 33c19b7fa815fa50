''' <summary>
''' Exercises puzzle creation, entry and editing through Form1's menus, keypad, keys and mouse, and
''' reads the results from the shared dsu and dgr objects. Each test starts from NewPuzzle, which
''' resets the single loaded Form1 to an empty board with nothing unsaved. Tests that switch block
''' size put the 3 × 3 board back in Finally, because later tests assume nine numbers. A message box
''' that a click will raise is answered by calling AnswerNextBox before that click.
''' </summary>
Public Class EditTests

    ''' <summary>
    ''' Reads Form1's private g_kousin field by reflection; it is the unsaved-changes flag that
    ''' NewPuzzle clears.
    ''' </summary>
    Private Shared Function Changed(ByVal iform As Form1) As Boolean
        Return Field(iform, "g_kousin")
    End Function

    ''' <summary>
    ''' gmensuu holds the highest board index, so 0 means only board 0; a new puzzle is in status 0
    ''' with nine numbers and every cell empty.
    ''' </summary>
    <Fact>
    Public Sub J3_CreateGivesOneEmptyBoardInEditing()
        LoadedForm()
        Dim wf As Form1 = NewPuzzle()
        Assert.Equal(0, gmensuu)
        Assert.Equal(0, dsu.status)
        Assert.Equal(9, dsu.maxsuu)
        For wx As Integer = 0 To 8
            For wy As Integer = 0 To 8
                Assert.Equal(0, dsu.suuji(0, wx, wy))
            Next
        Next
        Assert.True(wf.問題確定ToolStripMenuItem.Enabled)
        Assert.True(wf.Timer_blink.Enabled)
        Assert.False(Changed(wf))
        ' A direct write to dsu.suuji is enough to set the flag, so board writes reach Form1's
        ' change tracking without any UI event.
        dsu.suuji(0, 4, 4) = 5
        Assert.True(Changed(wf))
    End Sub

    <Fact>
    Public Sub J4_KeypadSetsClearsAndClosesBeside()
        Dim wf As Form1 = NewPuzzle()
        ClickCell(wf, 0, 2, 5)
        Assert.True(wf.U_key1.hyouji)
        Assert.Equal(New Point(2, 5), wf.U_key1.proccell)
        ' Choosing a number stores it and hides the keypad; choosing the number a cell already
        ' holds clears it to 0.
        wf.U_key1.Button7.PerformClick()
        Assert.Equal(7, dsu.suuji(0, 2, 5))
        Assert.False(wf.U_key1.hyouji)
        ClickCell(wf, 0, 2, 5)
        wf.U_key1.Button7.PerformClick()
        Assert.Equal(0, dsu.suuji(0, 2, 5))
        ClickCell(wf, 0, 2, 5)
        ' A press and release near the bottom-left corner of the client area, off the board,
        ' closes an open keypad.
        Invoke(wf, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, wf.ClientSize.Height - 2, 0))
        Invoke(wf, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 2, wf.ClientSize.Height - 2, 0))
        Assert.False(wf.U_key1.hyouji)
        Try
            For Each wblock As Integer In {3, 5}
                wf = NewPuzzleOfSize(wblock)
                ClickCell(wf, 0, 0, 0)
                Assert.True(wf.U_key1.hyouji)
                ' The keypad is 21 pixels tall per block, so 63 for 3 × 3 and 105 for 5 × 5, and
                ' it must still fit inside the form below the menu strip.
                Assert.Equal(wblock * 21, wf.U_key1.Height)
                Assert.True(wf.ClientRectangle.Contains(wf.U_key1.Bounds), wf.U_key1.Bounds.ToString())
                Assert.True(wf.U_key1.Top >= wf.MenuStrip1.Bottom, wf.U_key1.Bounds.ToString())
                wf.U_key1.MeHide()
            Next
        Finally
            NewPuzzleOfSize(3)
        End Try
    End Sub

    <Fact>
    Public Sub J5_DigitAndArrowKeysFillAndMoveWrapping()
        Dim wf As Form1 = NewPuzzle()
        ' The current cell is set directly rather than by a click, so no keypad opens to take the
        ' keys.
        dgr.currentcell = New Point(0, 0)
        dgr.curcell_yuukou = True
        PressKey(wf, Keys.D7)
        Assert.Equal(7, dsu.suuji(0, 0, 0))
        PressKey(wf, Keys.Left)
        Assert.Equal(New Point(8, 0), dgr.currentcell)
        PressKey(wf, Keys.NumPad3)
        Assert.Equal(3, dsu.suuji(0, 8, 0))
        PressKey(wf, Keys.Down)
        Assert.Equal(New Point(8, 1), dgr.currentcell)
    End Sub

    <Fact>
    Public Sub J5_TwoDigitsOnSixteenNumberBoard()
        Try
            Dim wf As Form1 = NewPuzzleOfSize(4)
            dgr.currentcell = New Point(3, 3)
            dgr.curcell_yuukou = True
            ' On a 16-number board a 1 is stored at once and a following 6 turns it into 16; 16
            ' then 2 gives 2, and 2 then 9 gives 9, because 162 and 29 exceed 16.
            PressKey(wf, Keys.D1)
            Assert.Equal(1, dsu.suuji(0, 3, 3))
            PressKey(wf, Keys.D6)
            Assert.Equal(16, dsu.suuji(0, 3, 3))
            PressKey(wf, Keys.D2)
            Assert.Equal(2, dsu.suuji(0, 3, 3))
            PressKey(wf, Keys.D9)
            Assert.Equal(9, dsu.suuji(0, 3, 3))
            ' Enter commits a pending 1, so the next digit stands alone.
            PressKey(wf, Keys.D1)
            PressKey(wf, Keys.Enter)
            PressKey(wf, Keys.D2)
            Assert.Equal(2, dsu.suuji(0, 3, 3))
        Finally
            NewPuzzleOfSize(3)
        End Try
    End Sub

    <Fact>
    Public Sub J6_AddedBoardIsLinkedAndDeleted()
        Dim wf As Form1 = NewPuzzle()
        AddBoard(wf)
        Assert.Equal(1, gmensuu)
        ' The added board sits 1 to 8 columns right of board 0 on the same rows, so the two
        ' overlap. With an offset of 6, board 0's column 8 is board 1's column 2, and a write on
        ' either side shows on both.
        Dim wdx As Integer = dsu.menpos(1).X - dsu.menpos(0).X
        Assert.True(wdx > 0 And wdx < 9)
        Assert.Equal(0, dsu.menpos(1).Y)
        Assert.True(wf.面削除ToolStripMenuItem.Enabled)
        dsu.suuji(0, 8, 4) = 6
        Assert.Equal(6, dsu.suuji(1, 8 - wdx, 4))
        dsu.suuji(1, 8 - wdx, 4) = 2
        Assert.Equal(2, dsu.suuji(0, 8, 4))
        wf.面削除ToolStripMenuItem.PerformClick()
        Assert.Equal(0, gmensuu)
        Assert.False(wf.面削除ToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub J7_ConfirmLocksGivensAndStartsSolving()
        Dim wf As Form1 = NewPuzzle()
        dsu.suuji(0, 0, 0) = 1
        dsu.suuji(0, 4, 4) = 5
        wf.問題確定ToolStripMenuItem.PerformClick()
        ' Confirming moves to status 1, gives givens cell status 9 and leaves empty cells at 0;
        ' later writes to a given are ignored.
        Assert.Equal(1, dsu.status)
        Assert.Equal(9, dsu.cellstatus(0, 0, 0))
        Assert.Equal(0, dsu.cellstatus(0, 1, 1))
        Assert.True(wf.Button_next.Visible)
        Assert.False(wf.問題確定ToolStripMenuItem.Enabled)
        dsu.suuji(0, 0, 0) = 2
        Assert.Equal(1, dsu.suuji(0, 0, 0))
    End Sub

    <Fact>
    Public Sub J7_DuplicateGivensAreRefused()
        Dim wf As Form1 = NewPuzzle()
        dsu.suuji(0, 0, 0) = 3
        dsu.suuji(0, 5, 0) = 3
        ' Two 3s in row 0 make confirmation refuse with a message, so the board stays in status 0
        ' and the givens never get status 9.
        AnswerNextBox(DialogResult.OK)
        wf.問題確定ToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.status)
        Assert.Equal(1, dsu.cellstatus(0, 0, 0))
    End Sub

    ''' <summary>
    ''' Confirmed puzzle with a given 1 at (0, 0) and an entered 2 at (1, 1), used by the edit-menu
    ''' tests.
    ''' </summary>
    Private Shared Function SolvingPuzzle() As Form1
        Dim wf As Form1 = NewPuzzle()
        dsu.suuji(0, 0, 0) = 1
        wf.問題確定ToolStripMenuItem.PerformClick()
        dsu.suuji(0, 1, 1) = 2
        Return wf
    End Function

    <Fact>
    Public Sub J9_EditMenuFixesClearsAndRestarts()
        Dim wf As Form1 = SolvingPuzzle()
        ' 編集確定 turns entered numbers into status 8. 入力クリア then clears only entries that were not
        ' fixed, and 最初から clears fixed entries too while keeping the givens.
        wf.編集確定ToolStripMenuItem.PerformClick()
        Assert.Equal(8, dsu.cellstatus(0, 1, 1))
        dsu.suuji(0, 2, 2) = 3
        wf.入力クリアToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.suuji(0, 2, 2))
        Assert.Equal(2, dsu.suuji(0, 1, 1))
        wf.最初からToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.suuji(0, 1, 1))
        Assert.Equal(1, dsu.suuji(0, 0, 0))
    End Sub

    <Fact>
    Public Sub J9_FromTheStartWhileEditingClearsEverything()
        Dim wf As Form1 = NewPuzzle()
        dsu.suuji(0, 0, 0) = 1
        ' While still editing there are no givens yet, so 最初から empties even the numbers typed as
        ' the puzzle.
        wf.最初からToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.suuji(0, 0, 0))
    End Sub

    <Fact>
    Public Sub J10_ReEditKeepsGivensOnly()
        Dim wf As Form1 = SolvingPuzzle()
        AnswerNextBox(DialogResult.No)
        ' With its message answered No, 再作成 returns to editing with the givens kept, the entries
        ' dropped and nothing marked unsaved.
        wf.再作成ToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.status)
        Assert.Equal(1, dsu.suuji(0, 0, 0))
        Assert.Equal(0, dsu.suuji(0, 1, 1))
        Assert.True(wf.問題確定ToolStripMenuItem.Enabled)
        Assert.False(Changed(wf))
    End Sub

End Class

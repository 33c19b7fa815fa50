''' <summary>
''' Checks the number elimination behind hints, the next buttons and the keypad colours, and also
''' the duplicate check. Givens writes (x, y, value) triples to board 0, and Candidates reads back
''' the numbers still possible at a cell. Some tests call dsu's steps directly and read its private
''' gkakutei_suuji array, whose last index is the number minus one, the same as the default
''' indexer's.
''' </summary>
Public Class HintTests

    ''' <summary>
    ''' Takes triples of x, y and value; Givens(4, 1, 1) puts 1 at (4, 1).
    ''' </summary>
    Private Shared Sub Givens(ByVal ParamArray ixyv() As Integer)
        For wi As Integer = 0 To ixyv.Length - 1 Step 3
            dsu.suuji(0, ixyv(wi), ixyv(wi + 1)) = ixyv(wi + 2)
        Next
    End Sub

    ''' <summary>
    ''' Joins the still-possible numbers in ascending order; with 1 and 2 left it returns "12".
    ''' </summary>
    Private Shared Function Candidates(ByVal ix As Integer, ByVal iy As Integer) As String
        Dim wstr As String = ""
        For wi As Integer = 0 To dsu.maxsuu - 1
            If dsu(0, ix, iy, wi) Then wstr &= (wi + 1).ToString()
        Next
        Return wstr
    End Function

    <Fact>
    Public Sub J8_NextButtonsPlaceTheForcedNumbers()
        Dim wf As Form1 = NewPuzzle()
        Gopt_hint_flg = True
        ' Row 0 lacks only 9 at (8, 0), row 8 only 2 at (0, 8).
        Givens(0, 0, 1, 1, 0, 2, 2, 0, 3, 3, 0, 4, 4, 0, 5, 5, 0, 6, 6, 0, 7, 7, 0, 8)
        Givens(1, 8, 3, 2, 8, 4, 3, 8, 5, 4, 8, 6, 5, 8, 7, 6, 8, 8, 7, 8, 9, 8, 8, 1)
        wf.問題確定ToolStripMenuItem.PerformClick()
        Assert.True(wf.Button_next.Enabled)
        Assert.True(wf.確定数字配置ToolStripMenuItem.Enabled)
        ' One press places only the 2 missing from row 8, as an entry with status 1; the gap in
        ' row 0 is left for Button_nextall.
        wf.Button_next.PerformClick()
        Assert.Equal(2, dsu.suuji(0, 0, 8))
        Assert.Equal(1, dsu.cellstatus(0, 0, 8))
        Assert.Equal(0, dsu.suuji(0, 8, 0))
        wf.Button_nextall.PerformClick()
        Assert.Equal(9, dsu.suuji(0, 8, 0))
    End Sub

    <Fact>
    Public Sub J8_KeypadDarkensNumbersRuledOut()
        Dim wf As Form1 = NewPuzzle()
        Gopt_hint_flg = True
        ' Cell (1, 1) sees 1 in its block, 2 in row 1 and 3 in column 1, so those keys darken
        ' while 4 stays light.
        Givens(0, 0, 1, 4, 1, 2, 1, 4, 3)
        wf.問題確定ToolStripMenuItem.PerformClick()
        ClickCell(wf, 0, 1, 1)
        Assert.Equal(Color.DarkGray, wf.U_key1.Button1.BackColor)
        Assert.Equal(Color.DarkGray, wf.U_key1.Button2.BackColor)
        Assert.Equal(Color.DarkGray, wf.U_key1.Button3.BackColor)
        Assert.Equal(Color.LightGray, wf.U_key1.Button4.BackColor)
        wf.U_key1.MeHide()
    End Sub

    <Fact>
    Public Sub J8_FullCorrectGridCompletesThePuzzle()
        Dim wf As Form1 = NewPuzzle()
        For wy As Integer = 0 To 8
            For wx As Integer = 0 To 8
                ' (x + 3y + y \ 3) mod 9 + 1 gives a valid full grid, e.g. row 1 starts at 4 and
                ' row 3 at 2. (0, 0) is left empty so that confirming does not finish the puzzle.
                If wx + wy > 0 Then dsu.suuji(0, wx, wy) = (wx + wy * 3 + wy \ 3) Mod 9 + 1
            Next
        Next
        wf.問題確定ToolStripMenuItem.PerformClick()
        ' The completion message appears during the write to (0, 0), so its answer is set up
        ' beforehand.
        AnswerNextBox(DialogResult.OK)
        dsu.suuji(0, 0, 0) = 1
        Assert.Equal(9, dsu.status)
        Assert.False(wf.Button_next.Enabled)
        Assert.True(wf.再作成ToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub J7_ContradictoryGivensAreWarnedAbout()
        Dim wf As Form1 = NewPuzzle()
        ' (0, 0) has no number left: 1 to 4 in its row, 5 to 8 in its column, 9 in its block.
        Givens(3, 0, 1, 4, 0, 2, 5, 0, 3, 6, 0, 4, 0, 3, 5, 0, 4, 6, 0, 5, 7, 0, 6, 8, 1, 1, 9)
        ' Answered No, confirmation is abandoned; answered Yes, it goes ahead and shows the
        ' warning label.
        AnswerNextBox(DialogResult.No)
        wf.問題確定ToolStripMenuItem.PerformClick()
        Assert.Equal(0, dsu.status)
        AnswerNextBox(DialogResult.Yes)
        wf.問題確定ToolStripMenuItem.PerformClick()
        Assert.Equal(1, dsu.status)
        Assert.True(wf.Label_keikoku.Visible)
    End Sub

    <Fact>
    Public Sub ConfinedPairNarrowsColumnAndBlockCells()
        ' Column 0: 1 and 2 fit only at rows 0 and 3.
        NewPuzzle()
        Givens(4, 1, 1, 7, 1, 2, 5, 2, 2, 7, 2, 1, 3, 4, 1, 6, 4, 2, 3, 5, 2, 6, 5, 1, 1, 7, 1, 2, 8, 2)
        ' Other numbers make the rest of the column differ, so no equal-set step narrows it.
        Givens(3, 1, 3, 6, 2, 4, 5, 4, 5, 7, 5, 6, 4, 6, 7, 5, 7, 8, 6, 8, 9)
        dsu.kakutei_edit_proc()
        Assert.Equal("12", Candidates(0, 0))
        Assert.Equal("12", Candidates(0, 3))

        ' Block 0: 1 and 2 fit only at (0, 0) and (1, 1).
        NewPuzzle()
        Givens(1, 0, 5, 0, 1, 6, 4, 2, 1, 7, 2, 2, 2, 4, 1, 2, 7, 2)
        Givens(6, 0, 3, 7, 1, 4, 0, 5, 7, 1, 6, 8)
        dsu.kakutei_edit_proc()
        Assert.Equal("12", Candidates(0, 0))
        Assert.Equal("12", Candidates(1, 1))
    End Sub

    <Fact>
    Public Sub NumberConfinedToARowOfABlockIsReportedAsAChange()
        ' 9 fits in block 2 only on row 0, so it leaves row 0 in blocks 0 and 1; no column changes.
        NewPuzzle()
        dsu.kakutei_edit_proc()
        Dim wsuuji As Boolean(,,,) = Field(dsu, "gkakutei_suuji")
        For wx As Integer = 6 To 8
            ' Clears 9 from rows 1 and 2 of block 2, leaving row 0 as its only place in that
            ' block.
            wsuuji(0, wx, 1, 8) = False
            wsuuji(0, wx, 2, 8) = False
        Next
        ' kakutei_edit4 for board 0 returns True because it removed 9 from row 0 outside block 2,
        ' for example at (0, 0).
        Assert.True(Invoke(dsu, "kakutei_edit4", 0))
        Assert.False(wsuuji(0, 0, 0, 8))
        Assert.True(wsuuji(0, 6, 0, 8))
    End Sub

    <Fact>
    Public Sub DuplicatesAreFoundInRowColumnAndBlock()
        NewPuzzle()
        Givens(0, 0, 4, 7, 0, 4)
        Assert.True(dsu.juufuku_check_proc())
        Assert.True(dsu.juufuku(0, 0, 0) And dsu.juufuku(0, 7, 0))
        NewPuzzle()
        ' The later cases read juufuku without calling juufuku_check_proc, so the flags follow
        ' each write to a cell.
        Givens(3, 1, 6, 3, 8, 6)
        Assert.True(dsu.juufuku(0, 3, 8))
        NewPuzzle()
        ' (3, 3) and (5, 5) share block 4 but no row or column; (8, 8) holds 8 and lies in another
        ' block.
        Givens(3, 3, 9, 5, 5, 9, 8, 8, 8)
        Assert.True(dsu.juufuku(0, 5, 5))
        Assert.False(dsu.juufuku(0, 8, 8))
        dsu.suuji(0, 5, 5) = 0
        Assert.False(dsu.juufuku_check_proc())
    End Sub

    <Fact>
    Public Sub DuplicateAcrossLinkedBoardsIsFound()
        Dim wf As Form1 = NewPuzzle()
        AddBoard(wf)
        Dim wdx As Integer = dsu.menpos(1).X
        ' A 7 on board 1's row 0, outside the overlap, clashes with a 7 placed in the overlap.
        dsu.suuji(1, 8, 0) = 7
        dsu.suuji(0, 8, 0) = 7
        Assert.Equal(7, dsu.suuji(1, 8 - wdx, 0))
        Assert.True(dsu.juufuku(1, 8 - wdx, 0))
        Assert.True(dsu.juufuku(1, 8, 0))
        Assert.True(dsu.juufuku_check_proc())
        ' Deleting the added board leaves a single board for the tests that follow.
        wf.面削除ToolStripMenuItem.PerformClick()
    End Sub

End Class

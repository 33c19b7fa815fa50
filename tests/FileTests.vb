''' <summary>
''' Round-trips puzzles through eFile's save, export and read in the working folder, then checks dsu
''' and the menus. TwoBoardPuzzle builds two linked boards with givens 1 and 4 and an entered 2.
''' OpenFile repeats what opening does, so each test can save, start an empty puzzle and read the
''' file back. The last test corrupts one field of a good save at a time and expects every such file
''' to be refused.
''' </summary>
Public Class FileTests

    ''' <summary>Two linked boards, confirmed with givens 1 and 4, and an entered 2.</summary>
    Private Shared Function TwoBoardPuzzle() As Form1
        Dim wf As Form1 = NewPuzzle()
        AddBoard(wf)
        dsu.suuji(0, 0, 0) = 1
        dsu.suuji(1, 8, 8) = 4
        wf.問題確定ToolStripMenuItem.PerformClick()
        dsu.suuji(0, 1, 1) = 2
        Return wf
    End Function

    ''' <summary>What 開く does behind its file dialog.</summary>
    Private Shared Sub OpenFile(ByVal iform As Form1, ByVal ifname As String)
        Call New eFile().Read(ifname)
        ' The keypad's block counts are taken from the read data so that its size matches the
        ' opened board.
        iform.U_key1.jisuu = dsu.jisuu
        iform.menu_ctrl_proc(dsu.status)
        dgr.DrawFileOpen()
    End Sub

    <Fact>
    Public Sub J12_SavedProgressReadsBackToTheSameState()
        Dim wf As Form1 = TwoBoardPuzzle()
        Dim wpos As Point = dsu.menpos(1)
        Call New eFile().Save("progress.npd", "")
        ' Starting an empty puzzle first means every value asserted after opening must come from
        ' the file.
        NewPuzzle()
        OpenFile(wf, "progress.npd")
        Assert.Equal(1, gmensuu)
        Assert.Equal(wpos, dsu.menpos(1))
        Assert.Equal(1, dsu.status)
        Assert.Equal(1, dsu.suuji(0, 0, 0))
        Assert.Equal(9, dsu.cellstatus(0, 0, 0))
        Assert.Equal(4, dsu.suuji(1, 8, 8))
        Assert.Equal(2, dsu.suuji(0, 1, 1))
        Assert.Equal(1, dsu.cellstatus(0, 1, 1))
        Assert.True(wf.再作成ToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub J13_ExportedPuzzleHoldsOnlyTheGivens()
        Dim wf As Form1 = TwoBoardPuzzle()
        ' An exported file keeps the status, the boards and the givens, but not the entered 2.
        Call New eFile().Export("puzzle.npm", "")
        NewPuzzle()
        OpenFile(wf, "puzzle.npm")
        Assert.Equal(1, gmensuu)
        Assert.Equal(1, dsu.status)
        Assert.Equal(1, dsu.suuji(0, 0, 0))
        Assert.Equal(9, dsu.cellstatus(0, 0, 0))
        Assert.Equal(4, dsu.suuji(1, 8, 8))
        Assert.Equal(0, dsu.suuji(0, 1, 1))
    End Sub

    <Fact>
    Public Sub J11_SixteenNumberPuzzleOpensWithHints()
        Try
            Dim wf As Form1 = NewPuzzleOfSize(4)
            Gopt_hint_flg = True
            dsu.suuji(0, 0, 0) = 16
            dsu.suuji(0, 15, 15) = 10
            wf.問題確定ToolStripMenuItem.PerformClick()
            Call New eFile().Save("sixteen.npd", "")
            ' Switching back to 3 × 3 before opening shows that the 16-number size comes from the
            ' file.
            NewPuzzleOfSize(3)
            OpenFile(wf, "sixteen.npd")
            Assert.Equal(16, dsu.maxsuu)
            Assert.Equal(1, dsu.status)
            Assert.Equal(16, dsu.suuji(0, 0, 0))
            Assert.Equal(10, dsu.suuji(0, 15, 15))
            ' The default indexer takes the number minus one, so index 15 is 16, which the given
            ' 16 in row 0 rules out at (1, 0).
            Assert.False(dsu(0, 1, 0, 15))
        Finally
            NewPuzzleOfSize(3)
        End Try
    End Sub

    <Fact>
    Public Sub BadFilesAreRefusedAndLeaveThePuzzle()
        Dim wf As Form1 = TwoBoardPuzzle()
        Call New eFile().Save("good.npd", "")
        ' The save is comma-separated, so each case replaces one field in a copy and writes the
        ' result as bad.npd.
        Dim wgood As String() = File.ReadAllText("good.npd").Split(","c)
        ' field: 0 file type, 10 status, 11 and 12 block size, 18 first number; the cell
        ' statuses follow the 2 × 81 numbers.
        Dim wcases As New List(Of KeyValuePair(Of Integer, String)) From {
            New KeyValuePair(Of Integer, String)(0, "7"),
            New KeyValuePair(Of Integer, String)(18, "12"),
            New KeyValuePair(Of Integer, String)(18 + 2 * 81, "5"),
            New KeyValuePair(Of Integer, String)(11, "6"),
            New KeyValuePair(Of Integer, String)(10, "4")}
        For Each wcase In wcases
            Dim wbad As String() = CType(wgood.Clone(), String())
            wbad(wcase.Key) = wcase.Value
            File.WriteAllText("bad.npd", String.Join(",", wbad))
            ' Counts the existing log lines, or 0 when there is no log, so a new line proves this
            ' file was refused.
            Dim wlines As Integer = If(File.Exists("Error.log"), File.ReadAllLines("Error.log").Length, 0)
            AnswerNextBox(DialogResult.OK)
            OpenFile(wf, "bad.npd")
            Assert.True(File.ReadAllLines("Error.log").Length > wlines, "no Error.log line for field " & wcase.Key)
            ' After each refusal the earlier two-board puzzle is still loaded unchanged.
            Assert.Equal(1, gmensuu)
            Assert.Equal(1, dsu.status)
            Assert.Equal(9, dsu.maxsuu)
            Assert.Equal(1, dsu.suuji(0, 0, 0))
            Assert.Equal(2, dsu.suuji(0, 1, 1))
        Next
    End Sub

End Class

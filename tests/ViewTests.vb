''' <summary>
''' Checks quitting with unsaved changes, double-click and drag on the board, resizing, and the help
''' window, all on the shared loaded Form1.
''' </summary>
Public Class ViewTests

    <Fact>
    Public Sub J14_QuitWithChangesCancelKeepsTheProgram()
        Dim wf As Form1 = NewPuzzle()
        dsu.suuji(0, 3, 3) = 4
        ' Cancel at the unsaved-changes prompt keeps the form open and the changes still flagged.
        AnswerNextBox(DialogResult.Cancel)
        wf.終了ToolStripMenuItem.PerformClick()
        Assert.True(wf.Visible)
        Assert.True(Field(wf, "g_kousin"))
    End Sub

    <Fact>
    Public Sub J15_DoubleClickDragAndResize()
        Dim wf As Form1 = NewPuzzle()
        Dim wp As Point = CellCenter(0, 4, 4)
        ' A double-click on a cell switches G_zenmen_hyoji to 1 and unchecks 全画面表示; a second
        ' double-click switches back.
        Invoke(wf, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, wp.X, wp.Y, 0))
        Assert.Equal(1, G_zenmen_hyoji)
        Assert.False(wf.全画面表示ToolStripMenuItem.Checked)
        Dim wkey As Point = dgr.keylocation(0, 0)
        Invoke(wf, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, wp.X, wp.Y, 0))
        ' Dragging with the left button moves key location (0, 0) by the same 30 and 10 pixels as
        ' the pointer.
        Invoke(wf, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, wp.X, wp.Y, 0))
        Invoke(wf, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, wp.X + 30, wp.Y + 10, 0))
        Invoke(wf, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, wp.X + 30, wp.Y + 10, 0))
        Assert.Equal(New Point(wkey.X + 30, wkey.Y + 10), dgr.keylocation(0, 0))
        Invoke(wf, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, wp.X, wp.Y, 0))
        Assert.Equal(0, G_zenmen_hyoji)
        Assert.True(wf.全画面表示ToolStripMenuItem.Checked)
        ' Clicks count again once the double-click timer has run out.
        Dim wwait As Date = Now.AddSeconds(2)
        ' Messages are pumped for up to 2 seconds so the double-click timer can tick and stop
        ' before the resize.
        While wf.Timer_DblClick.Enabled And Now < wwait
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.False(wf.Timer_DblClick.Enabled)

        Dim wsize As Size = wf.Size
        Dim wbefore As Point = dgr.keylocation(8, 8)
        Try
            ' Enlarging the form by 180 pixels must move cell (8, 8) to the right; the old size is
            ' restored either way.
            wf.Size = New Size(wsize.Width + 180, wsize.Height + 180)
            Assert.True(dgr.keylocation(8, 8).X > wbefore.X)
        Finally
            wf.Size = wsize
        End Try
    End Sub

    <Fact>
    Public Sub J16_HelpOpensThePageInTheProgramFolder()
        Dim wf As Form1 = LoadedForm()
        wf.ヘルプToolStripMenuItem.PerformClick()
        ' Mono's WebBrowser has no engine, so where it was sent cannot be read back here.
        Dim whelp As Form_help = Global.Numplaaid.My.MyProject.Forms.Form_help
        Assert.True(whelp.Visible)
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "docnumplaaid.htm")))
        whelp.Hide()
    End Sub

End Class

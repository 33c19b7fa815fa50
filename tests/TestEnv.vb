''' <summary>
''' Every test runs behind the licence check: the working folder gets the shipped data file,
''' marked registered by Kankyo's own save, before Form1 is loaded once as the program loads it.
''' </summary>
Module TestEnv
    Private gform As Form1
    ''' <summary>Status and first row right after Form1_Load, before any test changes them.</summary>
    Public LoadedStatus As Integer
    Public LoadedRow As New List(Of Integer)

    Public Function PrepareFolder() As String
        Dim wdir As String = Path.Combine(Path.GetTempPath(), "numplaaid_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(wdir)
        For Each wname As String In {"numplaaide.dll", "docnumplaaid.htm"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, wname), Path.Combine(wdir, wname))
        Next
        Directory.SetCurrentDirectory(wdir)
        Return wdir
    End Function

    Public Sub MarkRegistered()
        Dim wk As New Kankyo
        GetType(Kankyo).GetField("gregistry_key", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(wk, True)
        wk.p_1st_proc_flg = False
    End Sub

    Public Function LoadedForm() As Form1
        If gform Is Nothing Then
            PrepareFolder()
            MarkRegistered()
            gform = Global.Numplaaid.My.MyProject.Forms.Form1
            gform.Show()
            LoadedStatus = dsu.status
            For wx As Integer = 0 To 8
                LoadedRow.Add(dsu.suuji(0, wx, 0))
            Next
        End If
        Directory.SetCurrentDirectory(gp_curdir)
        Return gform
    End Function

    ''' <summary>Starts a new empty puzzle through 問題 > 作成 with nothing unsaved.</summary>
    Public Function NewPuzzle() As Form1
        Dim wf As Form1 = LoadedForm()
        wf.kousinflg_set_proc(False)
        wf.作成ToolStripMenuItem1.PerformClick()
        Return wf
    End Function

    ''' <summary>Starts a new puzzle on a board of iblock × iblock blocks, its keypad sized as 開く sizes it.</summary>
    Public Function NewPuzzleOfSize(ByVal iblock As Integer) As Form1
        LoadedForm().U_key1.jisuu = New Integer() {iblock, iblock}
        dsu.jisuu = New Integer() {iblock, iblock}
        Return NewPuzzle()
    End Function

    ''' <summary>Adds a board beside board 0 through 問題 > 面追加 and two clicks at its right edge.</summary>
    Public Sub AddBoard(ByVal iform As Form1)
        iform.面追加ToolStripMenuItem.PerformClick()
        ClickCell(iform, 0, 8, 4)
        ClickCell(iform, 0, 8, 4)
        iform.面追加ToolStripMenuItem.PerformClick()
    End Sub

    Public Sub PressKey(ByVal iform As Form, ByVal ikey As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(iform, New Object() {New KeyEventArgs(ikey)})
    End Sub

    ''' <summary>Clicks a cell of the whole view as a user does: the mouse goes down and up on it.</summary>
    Public Sub ClickCell(ByVal iform As Form1, ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer)
        Dim wpos As Point = CellCenter(imen, ix, iy)
        Invoke(iform, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, wpos.X, wpos.Y, 0))
        Invoke(iform, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, wpos.X, wpos.Y, 0))
    End Sub

    Public Function CellCenter(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Point
        Dim wcellpos As Point(,,,) = Field(dgr, "cellpos")
        Dim wsize As Size() = Field(dgr, "cellsize")
        Dim wp As Point = wcellpos(G_zenmen_hyoji, imen, ix, iy)
        Return New Point(wp.X + wsize(G_zenmen_hyoji).Width \ 2, wp.Y + wsize(G_zenmen_hyoji).Height \ 2)
    End Function

    Public Function Field(ByVal iobj As Object, ByVal iname As String) As Object
        Return iobj.GetType().GetField(iname, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(iobj)
    End Function

    ''' <summary>
    ''' Answers the next message box from the test itself: a timer of the box's own message loop
    ''' gives it the result, as a click on that button would.
    ''' </summary>
    Public Function AnswerNextBox(ByVal iresult As DialogResult) As Timer
        Dim wtimer As New Timer With {.Interval = 50}
        AddHandler wtimer.Tick, Sub()
                                    For Each wform As Form In Application.OpenForms
                                        If wform.GetType().Name = "MessageBoxForm" Then
                                            wtimer.Stop()
                                            wform.DialogResult = iresult
                                            Exit For
                                        End If
                                    Next
                                End Sub
        wtimer.Start()
        Return wtimer
    End Function

    Public Function Invoke(ByVal iobj As Object, ByVal iname As String, ParamArray ByVal iargs() As Object) As Object
        Return iobj.GetType().GetMethod(iname, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(iobj, iargs)
    End Function
End Module

''' <summary>
''' Every test runs behind the licence check: the working folder gets the shipped data file,
''' marked registered by Kankyo's own save, before Form1 is loaded once as the program loads it.
''' </summary>
Module TestEnv
    Private gform As Form1

    Public Function PrepareFolder() As String
        Dim wdir As String = Path.Combine(Path.GetTempPath(), "numplaaid_test_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(wdir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "numplaaide.dll"), Path.Combine(wdir, "numplaaide.dll"))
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

    Public Sub PressKey(ByVal iform As Form, ByVal ikey As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(iform, New Object() {New KeyEventArgs(ikey)})
    End Sub

    Public Function Invoke(ByVal iobj As Object, ByVal iname As String, ParamArray ByVal iargs() As Object) As Object
        Return iobj.GetType().GetMethod(iname, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(iobj, iargs)
    End Function
End Module

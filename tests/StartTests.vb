''' <summary>
''' Covers start-up, registration, first-run consent and the option file. Tests that need a fresh
''' environment call PrepareFolder for a new copy of the shipped files and build a new Kankyo from
''' it. Each of them puts the shared knk back in Finally, so the registered state that TestEnv made
''' for the loaded form survives.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub J1_RegisteredStartShowsSampleGrid()
        Dim wf As Form1 = LoadedForm()
        Assert.True(knk.registkey)
        Assert.False(knk.p_1st_proc_flg)
        Assert.Equal(8, LoadedStatus)
        Assert.Equal({1, 2, 3, 4, 5, 6, 7, 8, 9}, LoadedRow)
    End Sub

    <Fact>
    Public Sub J1_ShippedDataFileIsUnregisteredFirstRunAndRefusesWrongKey()
        LoadedForm()
        Dim wsave As Kankyo = knk
        Try
            Dim wdir As String = PrepareFolder()
            ' The data file's bytes are kept so the test can show that a wrong key leaves the file
            ' untouched.
            Dim wbefore As Byte() = File.ReadAllBytes("numplaaide.dll")
            Dim wk As New Kankyo
            Assert.Equal(0, wk.fileError)
            Assert.False(wk.registkey)
            Assert.True(wk.p_1st_proc_flg)
            knk = wk
            Dim wregi As New Form_regi
            wregi.Show()
            Assert.False(wregi.Button_OK.Enabled)
            wregi.TextBox1.Text = "ABCD-1234"
            Assert.True(wregi.Button_OK.Enabled)
            ' The wrong-key message is answered OK; afterwards the box is cleared and OK is
            ' disabled again.
            AnswerNextBox(DialogResult.OK)
            wregi.Button_OK.PerformClick()
            Assert.Equal("", wregi.TextBox1.Text)
            Assert.False(wregi.Button_OK.Enabled)
            Assert.False(wk.registkey)
            Assert.Equal(wbefore, File.ReadAllBytes(Path.Combine(wdir, "numplaaide.dll")))
            wregi.Dispose()
        Finally
            knk = wsave
        End Try
    End Sub

    <Fact>
    Public Sub J1_AgreeingInFormDouiEndsTheFirstRun()
        LoadedForm()
        Dim wsave As Kankyo = knk
        Try
            PrepareFolder()
            knk = New Kankyo
            Assert.True(knk.p_1st_proc_flg)
            Dim wdoui As New Form_doui
            wdoui.Show()
            wdoui.Button_OK.PerformClick()
            ' A second Kankyo reads the rewritten file, which shows the flag was stored and not
            ' only changed in memory.
            Assert.False(New Kankyo().p_1st_proc_flg)
        Finally
            knk = wsave
        End Try
    End Sub

    <Fact>
    Public Sub J2_WrongKeyInVersionDialogClearsTheBox()
        LoadedForm()
        Dim wsave As Kankyo = knk
        Try
            PrepareFolder()
            knk = New Kankyo
            Dim wver As New Form_Ver
            ' Passing false, the unregistered state, shows the key box.
            wver.regist_change_proc(knk.registkey)
            wver.Show()
            Assert.True(wver.Text_regist.Visible)
            wver.Text_regist.Text = "WRONG-KEY"
            Assert.True(wver.Button_regist.Enabled)
            wver.Button_regist.PerformClick()
            Assert.Equal("", wver.Text_regist.Text)
            Assert.False(wver.Button_regist.Enabled)
            Assert.False(knk.registkey)
            wver.Dispose()
        Finally
            knk = wsave
        End Try
    End Sub

    <Fact>
    Public Sub J17_HintOptionWrittenAtExitIsReadAtStart()
        LoadedForm()
        Dim wsavedir As String = gp_curdir
        Dim wsavehint As Boolean = Gopt_hint_flg
        Try
            ' In the fresh folder Read returns True with hints on; after saving with hints off it
            ' returns False, matching the flag it sets.
            gp_curdir = PrepareFolder()
            Dim wopt As New Form_opt
            Assert.True(wopt.Read())
            Assert.True(Gopt_hint_flg)
            Gopt_hint_flg = False
            wopt.Save()
            Gopt_hint_flg = True
            Assert.False(wopt.Read())
            Assert.False(Gopt_hint_flg)
        Finally
            gp_curdir = wsavedir
            Gopt_hint_flg = wsavehint
        End Try
    End Sub

End Class

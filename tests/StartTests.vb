Public Class StartTests

    <Fact>
    Public Sub J1_RegisteredStartShowsSampleGrid()
        Dim wf As Form1 = LoadedForm()
        Assert.True(knk.registkey)
        Assert.Equal(8, dsu.status)
        Assert.Equal(1, dsu.suuji(0, 0, 0))
        Assert.Equal(9, dsu.suuji(0, 8, 0))
        Assert.Equal(4, dsu.suuji(0, 0, 1))
        Assert.False(dsu.juufuku_check_proc())
    End Sub

End Class

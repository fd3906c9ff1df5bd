Public Class SmokeTest
    <Fact>
    Public Sub AutoFormatDateReformats()
        Assert.Equal("12/18/2026", SolraLix.modMain.AutoFormatDate("12182026"))
    End Sub
End Class

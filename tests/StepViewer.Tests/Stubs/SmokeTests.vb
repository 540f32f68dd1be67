Public Class SmokeTests
    <Fact>
    Public Sub TempDirIsMade()
        Assert.True(Directory.Exists(NewTempDir()))
    End Sub
End Class

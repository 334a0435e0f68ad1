Public Class SmokeTests
    <Xunit.Fact>
    Public Sub Runs()
        Xunit.Assert.Equal(2, 1 + 1)
    End Sub
End Class

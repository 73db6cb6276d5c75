Public Class SmokeTests
    <Fact>
    Public Sub Delimiter()
        Assert.Equal("/", New WELNONO.clsUIFunctions().FnGetDelimiter("GetIt"))
    End Sub
End Class

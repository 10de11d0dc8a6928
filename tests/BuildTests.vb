Public Class BuildTests
    <Fact>
    Public Sub StubsLoad()
        Assert.NotNull(New Microsoft.Office.Interop.Excel.Application())
    End Sub
End Class

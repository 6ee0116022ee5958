Public Class StubTests
    <Fact>
    Public Sub CopyArrayGivesAnIndependentCopy()
        Dim tSrc() As Double = {1.0, 2.0}
        Dim tCopy() As Double = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(tSrc)
        tSrc(0) = 5.0
        Assert.Equal(1.0, tCopy(0))
    End Sub
End Class

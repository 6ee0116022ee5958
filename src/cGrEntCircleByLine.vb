Option Compare Text

''' <summary>
''' A circle centred on the first point of the reference line, through its second point.
''' </summary>
Public Class cGrEntCircleByLine
    Inherits cGrEntEllipseInRect

    Public Sub New()
        MyBase.New()
        ClassCode = "Circle"
        ClassName = "GrEntCircleByLine"
        XMLTag = "CircleByLine"
    End Sub

    Protected Overrides Sub AddOutline(ByVal inPath As Drawing2D.GraphicsPath, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)
        Dim tR As Double = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        inPath.AddEllipse(CSng(X1 - tR), CSng(Y1 - tR), CSng(2 * tR), CSng(2 * tR))
    End Sub

End Class

Option Compare Text

''' <summary>
''' The largest circle in the middle of the rectangle whose diagonal is the reference line.
''' </summary>
Public Class cGrEntCircleInRect
    Inherits cGrEntEllipseInRect

    Public Sub New()
        MyBase.New()
        ClassCode = "Circle"
        ClassName = "GrEntCircleInRect"
        XMLTag = "CircleInRect"
    End Sub

    Protected Overrides Sub AddOutline(ByVal inPath As Drawing2D.GraphicsPath, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)
        Dim tD As Double = Math.Min(Math.Abs(X2 - X1), Math.Abs(Y2 - Y1))
        inPath.AddEllipse(CSng((X1 + X2 - tD) / 2), CSng((Y1 + Y2 - tD) / 2), CSng(tD), CSng(tD))
    End Sub

End Class

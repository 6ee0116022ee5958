Option Compare Text

''' <summary>
''' Half an ellipse cut along the line Y = Y1 of the reference line: the flat side spans the
''' rectangle's width at Y1 and the arch reaches Y2.
''' </summary>
Public Class cGrEntEllipseCutY
    Inherits cGrEntEllipseInRect

    Public Sub New()
        MyBase.New()
        ClassName = "GrEntEllipseCutY"
        XMLTag = "EllipseCutY"
    End Sub

    Protected Overrides Sub AddOutline(ByVal inPath As Drawing2D.GraphicsPath, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)
        Dim tA As Double = Math.Abs(X2 - X1) / 2
        Dim tB As Double = Math.Abs(Y2 - Y1)
        Dim tCx As Double = (X1 + X2) / 2
        ' The arc point at angle t is (Cx + A cos t, Y1 + B sin t): 0 to 180 degrees is the half
        ' above Y1, 180 to 360 the half below.
        Dim tStart As Single = 0
        If Y2 < Y1 Then tStart = 180
        If tA <= 0 Or tB <= 0 Then Exit Sub
        inPath.AddArc(CSng(tCx - tA), CSng(Y1 - tB), CSng(2 * tA), CSng(2 * tB), tStart, 180)
        inPath.CloseFigure()
    End Sub

End Class

Option Compare Text

''' <summary>
''' A four-point Bezier curve: start point, two control points and end point.
''' </summary>
Public Class cGrEntCurveBezier4
    Inherits cGrEntCurveGeneral

    Public Sub New()
        MyBase.New()
        ClassName = "GrEntCurveBezier4"
        XMLTag = "FourPointBezier"
        myCurveType = CurveTypes.Bezier4Pt
    End Sub

    ''' <summary>
    ''' From the first to the second point of the line, leaving along X and arriving along X, so
    ''' the curve makes an S across the rectangle the line spans.
    ''' </summary>
    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        Dim tPts(4) As sPoint2D
        tPts(1) = New sPoint2D(inX1, inY1)
        tPts(2) = New sPoint2D((inX1 + inX2) / 2, inY1)
        tPts(3) = New sPoint2D((inX1 + inX2) / 2, inY2)
        tPts(4) = New sPoint2D(inX2, inY2)
        Me.PLine = New sPolyLine2D(tPts)
    End Sub

End Class

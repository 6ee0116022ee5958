Option Compare Text

''' <summary>
''' An ellipse filling the rectangle whose diagonal is the reference line. The outline is built as
''' a polygon (flattened GDI+ path), which is the entity's polygon from then on; the other round
''' shapes derive from it and only change the outline.
''' </summary>
Public Class cGrEntEllipseInRect
    Inherits cGrEntPolygon

    Public Sub New()
        MyBase.New()
        ClassCode = "Ellipse"
        ClassName = "GrEntEllipseInRect"
        XMLTag = "EllipseInRect"
        Call Initialize()
    End Sub

    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        ' GDI+ paths are single precision, so coordinates are scaled up while in the path.
        Dim tF As Double = cApp.Tol.GDIShapeFactor
        Using tPath As New Drawing2D.GraphicsPath
            Call AddOutline(tPath, inX1 * tF, inY1 * tF, inX2 * tF, inY2 * tF)
            ' A line with no width or height gives no outline; the shape keeps the last one.
            If tPath.PointCount > 0 Then Me.Polygon = New sPolygon2D(tPath, tF)
        End Using
        Call myPgs.SetDrawProps(myDrawProps)
    End Sub

    ''' <summary>
    ''' Adds the outline for the reference line X1, Y1 - X2, Y2 to inPath.
    ''' </summary>
    Protected Overridable Sub AddOutline(ByVal inPath As Drawing2D.GraphicsPath, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)
        inPath.AddEllipse(CSng(Math.Min(X1, X2)), CSng(Math.Min(Y1, Y2)), CSng(Math.Abs(X2 - X1)), CSng(Math.Abs(Y2 - Y1)))
    End Sub

End Class

Option Compare Text

''' <summary>
''' A closed curve (closed cardinal spline) through the points of its polygon. The points are the
''' polygon of the entity, so transforms and bounds come from cGraphicEntity; the curve is drawn by
''' the viewer's DrawClosedCurve and picked on its flattened outline (inside it when filled).
''' </summary>
Public Class cGrEntCurveClosed
    Inherits cGrEntPolygon

    Public Sub New()
        MyBase.New()
        ClassCode = "ClosedCurve"
        ClassName = "GrEntCurveClosed"
        XMLTag = "ClosedCurve"
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Through the points of a 1-based point array (slot 0 unused).
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Me.New()
        Me.Polygon = New sPolygon2D(inPts)
    End Sub

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tPg As sPolygon2D = Me.Polygon
        If Me.Ghost Then
            tPg.DrawProps = New sDrawProperties(Color.LightGray, 1, Color.LightGray, True, False)
        Else
            tPg.DrawProps = Me.DrawProperties
        End If
        Call inViewer.DrawClosedCurve(inPaper, tPg)
        Return True
    End Function

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim tCurve As sPolygon2D = GetCurve()
        Dim tHit As Boolean = False
        If Me.Filled Then
            tHit = tCurve.CheckPointInside(New sPoint2D(inX, inY))
        End If
        For j As Integer = 1 To tCurve.Points.Count - 1
            If tHit Then Exit For
            tHit = New sLine2D(tCurve.Points(j), tCurve.Points(j + 1)).SelectAtPoint(inX, inY)
        Next
        If tHit Then Me.Selected = True
        Return tHit
    End Function

    ''' <summary>
    ''' The closed curve as drawn, flattened into a polygon (scaled by GDIShapeFactor while in the
    ''' single precision GDI+ path).
    ''' </summary>
    Private Function GetCurve() As sPolygon2D
        Dim tPg As sPolygon2D = Me.Polygon
        Dim tN As Integer = tPg.Points.Count
        If tN < 3 Then Return tPg
        Dim tF As Double = cApp.Tol.GDIShapeFactor
        Dim tPF(tN - 1) As PointF
        For i As Integer = 1 To tN
            tPF(i - 1) = New PointF(CSng(tPg.Points(i).X * tF), CSng(tPg.Points(i).Y * tF))
        Next
        Using tPath As New Drawing2D.GraphicsPath
            tPath.AddClosedCurve(tPF)
            Return New sPolygon2D(tPath, tF)
        End Using
    End Function

End Class

Option Compare Text

''' <summary>
''' An open curve through (cardinal spline) or controlled by (four-point Bezier) the points of its
''' polyline. The points are the polyline of the entity, so transforms and bounds come from
''' cGraphicEntity; the curve is drawn by the viewer's DrawCurve and picked along its flattened
''' path.
''' </summary>
Public Class cGrEntCurveGeneral
    Inherits cGrEntPolyLine

    Protected myCurveType As CurveTypes = CurveTypes.Cardinal

    Public Sub New()
        MyBase.New()
        ClassCode = "Curve"
        ClassName = "GrEntCurveGeneral"
        XMLTag = "GeneralCurve"
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Through the points of a 1-based point array (slot 0 unused).
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D, ByVal inType As CurveTypes)
        Me.New()
        Me.PLine = New sPolyLine2D(inPts)
        myCurveType = inType
    End Sub

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tPL As sPolyLine2D = Me.PLine
        If Me.Ghost Then
            tPL.DrawProps = New sDrawProperties(Color.LightGray, 1, Color.LightGray, True, False)
        Else
            tPL.DrawProps = Me.DrawProperties
        End If
        Call inViewer.DrawCurve(inPaper, tPL, myCurveType)
        Return True
    End Function

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        If GetCurve().SelectAtPoint(inX, inY) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The curve as drawn, flattened into a polyline. As in DrawCurve, a Bezier needs exactly four
    ''' points; anything else is a cardinal spline. Coordinates are scaled by GDIShapeFactor while
    ''' in the (single precision) GDI+ path.
    ''' </summary>
    Protected Function GetCurve() As sPolyLine2D
        Dim tPL As sPolyLine2D = Me.PLine
        Dim tN As Integer = tPL.Points.Count
        If tN < 2 Then Return tPL
        Dim tF As Double = cApp.Tol.GDIShapeFactor
        Dim tPF(tN - 1) As PointF
        For i As Integer = 1 To tN
            tPF(i - 1) = New PointF(CSng(tPL.Points(i).X * tF), CSng(tPL.Points(i).Y * tF))
        Next
        Using tPath As New Drawing2D.GraphicsPath
            If myCurveType = CurveTypes.Bezier4Pt And tN = 4 Then
                tPath.AddBezier(tPF(0), tPF(1), tPF(2), tPF(3))
            Else
                tPath.AddCurve(tPF)
            End If
            tPath.Flatten()
            Dim tPath2D() As PointF = tPath.PathPoints
            Dim tPts(tPath2D.Length) As sPoint2D
            For i As Integer = 0 To tPath2D.Length - 1
                tPts(i + 1) = New sPoint2D(tPath2D(i).X / tF, tPath2D(i).Y / tF)
            Next
            Return New sPolyLine2D(tPts)
        End Using
    End Function

    Protected Overrides Sub WriteLocalDataToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
        inFile.WriteValueLine("CurveType", myCurveType.ToString, inTabs)
    End Sub

    Protected Overrides Sub ReadLocalDataFromXML(ByRef inFile As cXMLFile)
        If inFile.TagText = "CurveType" Then
            myCurveType = CType([Enum].Parse(GetType(CurveTypes), inFile.ValString), CurveTypes)
        End If
    End Sub

End Class

Option Compare Text

Imports System.Drawing

''' <summary>
''' A closed outline, the element of sPolygons2D. Points are 1-based; a closed ring repeats its first
''' point at the end (ClosePolygon), and every routine here works whether or not it does. The made
''' shapes (rectangles, bands, strips) run counter-clockwise, so ComputeArea is positive for them;
''' CheckAndFix turns any outline that way. IsHole marks an opening. Clipping, subtracting and
''' offsetting go through the Clipper2 library.
''' </summary>
Public Structure sPolygon2D
    Implements iGraphicEntity2D

    Public IDName As String
    Public Points As sPoints2D
    Public DrawProps As sDrawProperties
    Public TextProps As sTextProperties
    Public Alive As Boolean
    Public Selected As Boolean
    Public Edited As Boolean
    Public IsHole As Boolean
    Public DispTag As String
    Public Tag As String
    Public XMLTag As String
    Public ParentID As String
    Public TopOrder As Integer
    Public LevelZ As Double
    Public ShapeType As BasicShapeTypes

    ' Decimal places Clipper2 keeps when it rounds coordinates to whole numbers internally.
    Friend Const ClipPrecision As Integer = 6

#Region "Instancing"
    ''' <summary>
    ''' inCount default points, filled by index (or by one of the Make routines).
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        Points = New sPoints2D(inCount)
        Alive = True
    End Sub

    ''' <summary>
    ''' A 1-based point array, taken as it is.
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Points = New sPoints2D(inPts)
        Alive = True
    End Sub

    ''' <summary>
    ''' The rectangle as a closed counter-clockwise ring of five points starting at its top-left
    ''' corner, with the rectangle's draw properties.
    ''' </summary>
    Public Sub New(ByVal inRect As sRectangle2D)
        Me.New(0)
        SetBox(inRect.X1, inRect.Y1, inRect.GetX2, inRect.GetY2)
        DrawProps = inRect.DrawProps
        ShapeType = BasicShapeTypes.Rectangle
    End Sub

    ''' <summary>
    ''' The flattened outline of a GDI+ path whose coordinates were multiplied by inFactor (so
    ''' they are divided by it here), closed.
    ''' </summary>
    Public Sub New(ByVal inPath As System.Drawing.Drawing2D.GraphicsPath, ByVal inFactor As Double)
        Me.New(0)
        If inFactor = 0 Then inFactor = 1
        Using tPath As System.Drawing.Drawing2D.GraphicsPath = CType(inPath.Clone, System.Drawing.Drawing2D.GraphicsPath)
            tPath.Flatten()
            If tPath.PointCount > 0 Then
                For Each tPF As PointF In tPath.PathPoints
                    Points.Add(New sPoint2D(tPF.X / inFactor, tPF.Y / inFactor))
                Next
            End If
        End Using
        Points.RemoveDuplicates()
        ClosePolygon()
    End Sub

    ''' <summary>
    ''' The copy has its own point array.
    ''' </summary>
    Public Function Duplicate() As sPolygon2D
        Dim tPg As sPolygon2D = Me
        tPg.Points = Points.Duplicate
        Return tPg
    End Function

    ''' <summary>
    ''' Counter-clockwise box, top-left first, closed: the corner order the strip routines use
    ''' (points 1 and 4 on the top edge, 2 and 3 on the bottom).
    ''' </summary>
    Private Sub SetBox(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)
        Dim tXl As Double = Math.Min(inX1, inX2)
        Dim tXr As Double = Math.Max(inX1, inX2)
        Dim tYb As Double = Math.Min(inY1, inY2)
        Dim tYt As Double = Math.Max(inY1, inY2)
        Points = New sPoints2D(5)
        Points.Points(1) = New sPoint2D(tXl, tYt)
        Points.Points(2) = New sPoint2D(tXl, tYb)
        Points.Points(3) = New sPoint2D(tXr, tYb)
        Points.Points(4) = New sPoint2D(tXr, tYt)
        Points.Points(5) = Points.Points(1)
    End Sub

    ''' <summary>
    ''' A box spanning the X range of the line and the Y range inZ1..inZ2 (an elevation panel).
    ''' </summary>
    Public Sub MakeFromLineAlongX(ByVal inLine As sLine2D, ByVal inZ1 As Double, ByVal inZ2 As Double, ByVal inIsHole As Boolean)
        SetBox(inLine.Pt1.X, inZ1, inLine.Pt2.X, inZ2)
        IsHole = inIsHole
        Alive = True
        ShapeType = BasicShapeTypes.Rectangle
    End Sub

    ''' <summary>
    ''' A band along the line between the offsets inD1 and inD2 across it (positive to the left of
    ''' Pt1 to Pt2), closed and counter-clockwise.
    ''' </summary>
    Public Sub MakeFromLine(ByVal inLine As sLine2D, ByVal inD1 As Double, ByVal inD2 As Double, ByVal inIsHole As Boolean)
        Points = New sPoints2D(5)
        Points.Points(1) = inLine.GetNomalPoint(0, inD1)
        Points.Points(2) = inLine.GetNomalPoint(1, inD1)
        Points.Points(3) = inLine.GetNomalPoint(1, inD2)
        Points.Points(4) = inLine.GetNomalPoint(0, inD2)
        Points.Points(5) = Points.Points(1)
        If ComputeArea() < 0 Then Points.Points = ReversedPoints()
        IsHole = inIsHole
        Alive = True
        ShapeType = BasicShapeTypes.Rectangle
    End Sub
#End Region

#Region "Measures and checks"
    ''' <summary>
    ''' The points without a closing repeat of the first, 1-based.
    ''' </summary>
    Private Function RingPoints() As sPoint2D()
        Dim n As Integer = Points.Count
        If n > 1 AndAlso Points.Points(1).CheckOnPoint(Points.Points(n)) Then n -= 1
        Dim tPts(n) As sPoint2D
        For i As Integer = 1 To n
            tPts(i) = Points.Points(i)
        Next
        Return tPts
    End Function

    Private Function ReversedPoints() As sPoint2D()
        Dim n As Integer = Points.Count
        Dim tPts(n) As sPoint2D
        For i As Integer = 1 To n
            tPts(i) = Points.Points(n - i + 1)
        Next
        Return tPts
    End Function

    ''' <summary>
    ''' Signed area: positive when the points run counter-clockwise.
    ''' </summary>
    Public Function ComputeArea() As Double
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n < 3 Then Return 0
        Dim tSum As Double = 0
        For i As Integer = 1 To n
            Dim j As Integer = i + 1
            If i = n Then j = 1
            tSum += tPts(i).X * tPts(j).Y - tPts(j).X * tPts(i).Y
        Next
        Return tSum / 2
    End Function

    ''' <summary>
    ''' The centre of area; for an outline without area, the mean of its points.
    ''' </summary>
    Public Function Centroid() As sPoint2D
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n = 0 Then Return New sPoint2D(0, 0)
        Dim tA As Double = ComputeArea()
        Dim tX, tY As Double
        If Math.Abs(tA) > 1.0E-12 Then
            For i As Integer = 1 To n
                Dim j As Integer = i + 1
                If i = n Then j = 1
                Dim tC As Double = tPts(i).X * tPts(j).Y - tPts(j).X * tPts(i).Y
                tX += (tPts(i).X + tPts(j).X) * tC
                tY += (tPts(i).Y + tPts(j).Y) * tC
            Next
            Return New sPoint2D(tX / (6 * tA), tY / (6 * tA))
        End If
        For i As Integer = 1 To n
            tX += tPts(i).X
            tY += tPts(i).Y
        Next
        Return New sPoint2D(tX / n, tY / n)
    End Function

    ''' <summary>
    ''' True for a point inside or on the outline (within Tol.PointMerge of an edge); the inside is
    ''' found by counting edge crossings of a ray along +X.
    ''' </summary>
    Public Function CheckPointInside(ByVal inPt As sPoint2D) As Boolean
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n < 3 Then Return False
        Dim tIn As Boolean = False
        For i As Integer = 1 To n
            Dim j As Integer = i + 1
            If i = n Then j = 1
            Dim a As sPoint2D = tPts(i)
            Dim b As sPoint2D = tPts(j)
            If inPt.CheckOnPoint(a) Then Return True
            If mVectors.PointDistFromLineSegment2D(inPt, a, b) <= cApp.Tol.PointMerge Then Return True
            If (a.Y > inPt.Y) <> (b.Y > inPt.Y) Then
                Dim tX As Double = a.X + (inPt.Y - a.Y) * (b.X - a.X) / (b.Y - a.Y)
                If inPt.X < tX Then tIn = Not tIn
            End If
        Next
        Return tIn
    End Function

    ''' <summary>
    ''' True when inPg lies within this outline (touching the outline is allowed): nothing of inPg
    ''' is left once this outline is taken away from it.
    ''' </summary>
    Public Function CheckInside(ByVal inPg As sPolygon2D) As Boolean
        Dim tPts() As sPoint2D = inPg.RingPoints()
        If tPts.GetUpperBound(0) < 3 Or RingPoints.GetUpperBound(0) < 3 Then Return False
        For i As Integer = 1 To tPts.GetUpperBound(0)
            If Not CheckPointInside(tPts(i)) Then Return False
        Next
        Dim tLeft As Clipper2Lib.PathsD = Clipper2Lib.Clipper.Difference(inPg.ToClipperPaths, ToClipperPaths, Clipper2Lib.FillRule.NonZero, ClipPrecision)
        Return Math.Abs(Clipper2Lib.Clipper.Area(tLeft)) <= AreaTolerance(inPg)
    End Function

    ''' <summary>
    ''' True when the outlines cross or touch, or one holds a point of the other.
    ''' </summary>
    Public Function CheckIntersection(ByVal inPg As sPolygon2D) As Boolean
        Dim tMine As sLines2D = GetLines()
        Dim tOther As sLines2D = inPg.GetLines()
        For i As Integer = 1 To tMine.Count
            For j As Integer = 1 To tOther.Count
                Select Case tMine(i).CheckIntersectionWithLine(tOther(j))
                    Case LineLineChecks.Intersect, LineLineChecks.SameRay
                        Return True
                End Select
            Next
        Next
        If inPg.Points.Count > 0 AndAlso CheckPointInside(inPg.Points.Points(1)) Then Return True
        If Points.Count > 0 AndAlso inPg.CheckPointInside(Points.Points(1)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' At least three distinct finite points enclosing some area.
    ''' </summary>
    Public Function IsValid() As Boolean
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n < 3 Then Return False
        For i As Integer = 1 To n
            If Not tPts(i).IsValid Then Return False
        Next
        Return Math.Abs(ComputeArea()) > 0
    End Function

    ''' <summary>
    ''' A little area that still counts as nothing: the outline length times Tol.PointMerge.
    ''' </summary>
    Private Shared Function AreaTolerance(ByVal inPg As sPolygon2D) As Double
        Dim tLen As Double = 0
        Dim tLins As sLines2D = inPg.GetLines
        For i As Integer = 1 To tLins.Count
            tLen += tLins(i).Length
        Next
        Return Math.Max(tLen * cApp.Tol.PointMerge, 1.0E-09)
    End Function
#End Region

#Region "Point list upkeep"
    ''' <summary>
    ''' Repeats the first point at the end unless the last already lies on it.
    ''' </summary>
    Public Sub ClosePolygon()
        Dim n As Integer = Points.Count
        If n < 2 Then Exit Sub
        If Not Points.Points(1).CheckOnPoint(Points.Points(n)) Then Points.Add(Points.Points(1))
    End Sub

    ''' <summary>
    ''' Drops repeated neighbours and invalid points, closes the ring and turns it
    ''' counter-clockwise.
    ''' </summary>
    Public Sub CheckAndFix()
        If Points.Count = 0 Then Exit Sub
        Points.RemoveInvalid()
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        Dim tKeep(n) As sPoint2D
        Dim k As Integer = 0
        For i As Integer = 1 To n
            If k = 0 OrElse Not tKeep(k).CheckOnPoint(tPts(i)) Then
                k += 1
                tKeep(k) = tPts(i)
            End If
        Next
        ReDim Preserve tKeep(k)
        Points.Points = tKeep
        ClosePolygon()
        If ComputeArea() < 0 Then Points.Points = ReversedPoints()
        Alive = True
    End Sub

    ''' <summary>
    ''' Drops points where the outline goes straight on, the first point included; a closed ring
    ''' stays closed.
    ''' </summary>
    Public Sub RemoveIntermediatePoints()
        Dim tWasClosed As Boolean = Points.Count > 1 AndAlso Points.Points(1).CheckOnPoint(Points.Points(Points.Count))
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n < 4 Then Exit Sub
        Dim tChanged As Boolean = True
        Do While tChanged And n > 3
            tChanged = False
            For i As Integer = 1 To n
                Dim tPrev As sPoint2D = tPts((i + n - 2) Mod n + 1)
                Dim tNext As sPoint2D = tPts(i Mod n + 1)
                If tPts(i).CheckOnPoint(tNext) OrElse sPolyLine2D.IsStraightThrough(tPrev, tPts(i), tNext) Then
                    For k As Integer = i To n - 1
                        tPts(k) = tPts(k + 1)
                    Next
                    n -= 1
                    ReDim Preserve tPts(n)
                    tChanged = True
                    Exit For
                End If
            Next
        Loop
        Points.Points = tPts
        If tWasClosed Then ClosePolygon()
    End Sub

    ''' <summary>
    ''' The unique X values of the corners, sorted, as points on the X axis: where the outline,
    ''' looked at along Y, shows an edge.
    ''' </summary>
    Public Function GetVisiblePointsOnXAxis() As sPoints2D
        Dim tXs() As Double = Points.GetUniqueOrdinates(cApp.Tol.PointMerge, "X", True)
        Dim tPts As New sPoints2D(tXs.GetUpperBound(0))
        For i As Integer = 1 To tXs.GetUpperBound(0)
            tPts.Points(i) = New sPoint2D(tXs(i), 0)
        Next
        Return tPts
    End Function
#End Region

#Region "Lines"
    ''' <summary>
    ''' The edges, the closing one included, with this outline's draw properties, tags and level.
    ''' </summary>
    Public Function GetLines() As sLines2D
        Dim tPts() As sPoint2D = RingPoints()
        Dim n As Integer = tPts.GetUpperBound(0)
        If n < 2 Then Return New sLines2D(0)
        Dim tCount As Integer = n
        If n = 2 Then tCount = 1
        Dim tLins As New sLines2D(tCount)
        For i As Integer = 1 To tCount
            Dim j As Integer = i + 1
            If i = n Then j = 1
            Dim tLin As New sLine2D(tPts(i), tPts(j))
            tLin.DrawProps = DrawProps
            tLin.DisplayTag = DispTag
            tLin.LevelZ = LevelZ
            tLin.Tag = Tag
            tLins.Lines(i) = tLin
        Next
        Return tLins
    End Function

    ''' <summary>
    ''' The parts of the line inside the outline (edges count as inside), in order from Pt1, each
    ''' carrying the line's properties.
    ''' </summary>
    Public Function ClipLine(ByVal inLine As sLine2D) As sLines2D
        Dim tOut As New sLines2D(0)
        Dim tLen As Double = inLine.Length
        If tLen <= 0 Then Return tOut
        Dim tCuts() As Double = {0, 1}
        Dim tEdges As sLines2D = GetLines()
        For i As Integer = 1 To tEdges.Count
            Dim tPts(0) As sPoint2D
            Select Case mVectors.SegmentIntersection2D(inLine, tEdges(i), tPts)
                Case LineLineChecks.Intersect, LineLineChecks.SameRay
                    For k As Integer = 1 To tPts.GetUpperBound(0)
                        ReDim Preserve tCuts(tCuts.Length)
                        tCuts(tCuts.Length - 1) = inLine.Pt1.DistanceFromPoint(tPts(k)) / tLen
                    Next
            End Select
        Next
        Array.Sort(tCuts)

        Dim tStart As Double = -1
        Dim tEnd As Double = -1
        For i As Integer = 0 To tCuts.Length - 2
            Dim t0 As Double = tCuts(i)
            Dim t1 As Double = tCuts(i + 1)
            If (t1 - t0) * tLen <= cApp.Tol.PointMerge Then Continue For
            If CheckPointInside(inLine.GetPointAtXFraction((t0 + t1) / 2)) Then
                If tStart < 0 Then tStart = t0
                tEnd = t1
            ElseIf tStart >= 0 Then
                tOut.Add(PartOfLine(inLine, tStart, tEnd))
                tStart = -1
            End If
        Next
        If tStart >= 0 Then tOut.Add(PartOfLine(inLine, tStart, tEnd))
        Return tOut
    End Function

    ''' <summary>
    ''' Adds inVal at the end of a list held in slots 1..n.
    ''' </summary>
    Private Shared Sub AddToList(ByRef inList() As Double, ByVal inVal As Double)
        Dim tN As Integer = inList.GetUpperBound(0) + 1
        ReDim Preserve inList(tN)
        inList(tN) = inVal
    End Sub

    Private Shared Function PartOfLine(ByVal inLine As sLine2D, ByVal inT0 As Double, ByVal inT1 As Double) As sLine2D
        Dim tLin As sLine2D = inLine.Duplicate
        tLin.Pt1 = inLine.GetPointAtXFraction(inT0)
        tLin.Pt2 = inLine.GetPointAtXFraction(inT1)
        Return tLin
    End Function

    ''' <summary>
    ''' The parts of one line that lie inside the outline (as ClipLine).
    ''' </summary>
    Public Function GetLinesInside(ByVal inLine As sLine2D) As sLines2D
        Return ClipLine(inLine)
    End Function

    ''' <summary>
    ''' The parts of the given lines that lie inside the outline.
    ''' </summary>
    Public Function GetLinesInside(ByVal inLins As sLines2D) As sLines2D
        Dim tOut As New sLines2D(0)
        For i As Integer = 1 To inLins.Count
            tOut.Add(ClipLine(inLins(i)))
        Next
        Return tOut
    End Function
#End Region

#Region "Strip mesh"
    ''' <summary>
    ''' Cuts the outline into horizontal strips (four-cornered, triangles included), one band
    ''' between each pair of neighbouring corner levels, and no band taller than inStripHeight.
    ''' </summary>
    Public Function GetStripMesh(Optional ByVal inStripHeight As Double = Double.MaxValue) As sPolygons2D
        Dim tBnd As sBounds2D = GetBounds()
        Dim tYs() As Double = {0}
        If tBnd.IsValid AndAlso inStripHeight > 0 AndAlso inStripHeight < tBnd.Height Then
            Dim n As Integer = CInt(Math.Ceiling(tBnd.Height / inStripHeight))
            ReDim tYs(n - 1)
            For i As Integer = 1 To n - 1
                tYs(i) = tBnd.MinY + i * tBnd.Height / n
            Next
        End If
        Return GetStripMesh(New sLines2D(0), tYs)
    End Function

    ''' <summary>
    ''' Cuts the outline into strips at its own corner levels and at the levels inYCuts (1-based),
    ''' and splits each band further where the lines inLines cross it (the parts of other outlines'
    ''' edges inside this one), so every strip is wholly inside or wholly outside each of those
    ''' outlines. Each strip runs counter-clockwise from its top-left corner: points 1 and 4 on the
    ''' top edge, 2 and 3 on the bottom, 5 closing; a strip narrowing to a point is a QuadTriangle.
    ''' </summary>
    Public Function GetStripMesh(ByVal inLines As sLines2D, ByVal inYCuts() As Double) As sPolygons2D
        Dim tMesh As New sPolygons2D(0)
        Dim tEdges As sLines2D = GetLines()
        If tEdges.Count < 3 Then Return tMesh
        Dim tBnd As sBounds2D = GetBounds()
        Dim tTol As Double = cApp.Tol.PointMerge

        ' All the lines that bound strips: the outline's edges and the inside lines.
        Dim tAll As New sLines2D(0)
        tAll.Add(tEdges)
        tAll.Add(GetLinesInside(inLines))

        ' The band levels: corners, line ends, given cuts, and where lines cross each other.
        Dim tYs(0) As Double
        For i As Integer = 1 To tAll.Count
            AddToList(tYs, tAll(i).Pt1.Y)
            AddToList(tYs, tAll(i).Pt2.Y)
        Next
        If inYCuts IsNot Nothing Then
            For i As Integer = 1 To inYCuts.GetUpperBound(0)
                If inYCuts(i) > tBnd.MinY And inYCuts(i) < tBnd.MaxY Then AddToList(tYs, inYCuts(i))
            Next
        End If
        For i As Integer = 1 To tAll.Count
            For j As Integer = i + 1 To tAll.Count
                Dim tPts(0) As sPoint2D
                If mVectors.SegmentIntersection2D(tAll(i), tAll(j), tPts) = LineLineChecks.Intersect Then AddToList(tYs, tPts(1).Y)
            Next
        Next
        Array.Sort(tYs, 1, tYs.GetUpperBound(0))
        Dim tLevels(0) As Double
        For i As Integer = 1 To tYs.GetUpperBound(0)
            If tLevels.GetUpperBound(0) = 0 OrElse tYs(i) - tLevels(tLevels.GetUpperBound(0)) > tTol Then AddToList(tLevels, tYs(i))
        Next

        For b As Integer = 1 To tLevels.GetUpperBound(0) - 1
            Dim y0 As Double = tLevels(b)
            Dim y1 As Double = tLevels(b + 1)
            Dim yMid As Double = (y0 + y1) / 2
            ' The X of every line crossing the band, at the bottom, middle and top.
            ' Slots 1..tNC, sorted by the middle X (tMids).
            Dim tCross(tAll.Count)() As Double
            Dim tMids(tAll.Count) As Double
            Dim tNC As Integer = 0
            For i As Integer = 1 To tAll.Count
                Dim tLin As sLine2D = tAll(i)
                If Math.Abs(tLin.Pt2.Y - tLin.Pt1.Y) <= tTol Then Continue For
                If tLin.LowerY > y0 + tTol Or tLin.HigherY < y1 - tTol Then Continue For
                tNC += 1
                tCross(tNC) = New Double() {tLin.GetXForY(y0), tLin.GetXForY(yMid), tLin.GetXForY(y1)}
                tMids(tNC) = tCross(tNC)(1)
            Next
            Array.Sort(tMids, tCross, 1, tNC)
            For k As Integer = 1 To tNC - 1
                Dim tL() As Double = tCross(k)
                Dim tR() As Double = tCross(k + 1)
                If tR(1) - tL(1) <= tTol Then Continue For
                If Not CheckPointInside(New sPoint2D((tL(1) + tR(1)) / 2, yMid)) Then Continue For
                Dim tStrip As New sPolygon2D(5)
                tStrip.Points.Points(1) = New sPoint2D(tL(2), y1)
                tStrip.Points.Points(2) = New sPoint2D(tL(0), y0)
                tStrip.Points.Points(3) = New sPoint2D(tR(0), y0)
                tStrip.Points.Points(4) = New sPoint2D(tR(2), y1)
                tStrip.Points.Points(5) = tStrip.Points.Points(1)
                If Math.Abs(tR(0) - tL(0)) <= tTol Or Math.Abs(tR(2) - tL(2)) <= tTol Then
                    tStrip.ShapeType = BasicShapeTypes.QuadTriangle
                ElseIf Math.Abs(tL(0) - tL(2)) <= tTol And Math.Abs(tR(0) - tR(2)) <= tTol Then
                    tStrip.ShapeType = BasicShapeTypes.Rectangle
                Else
                    tStrip.ShapeType = BasicShapeTypes.Trapezoid
                End If
                tStrip.DrawProps = DrawProps
                tStrip.DispTag = DispTag
                tStrip.Tag = Tag
                tStrip.IDName = IDName
                tStrip.ParentID = ParentID
                tStrip.TopOrder = TopOrder
                tStrip.LevelZ = LevelZ
                tStrip.IsHole = IsHole
                tMesh.Add(tStrip)
            Next
        Next
        Return tMesh
    End Function
#End Region

#Region "Clipping and offsetting"
    Friend Function ToClipperPaths() As Clipper2Lib.PathsD
        Dim tPath As New Clipper2Lib.PathD
        Dim tPts() As sPoint2D = RingPoints()
        For i As Integer = 1 To tPts.GetUpperBound(0)
            tPath.Add(New Clipper2Lib.PointD(tPts(i).X, tPts(i).Y))
        Next
        Dim tPaths As New Clipper2Lib.PathsD
        tPaths.Add(tPath)
        Return tPaths
    End Function

    ''' <summary>
    ''' Each result path as a closed counter-clockwise outline with the properties of inFrom; paths
    ''' that Clipper gives clockwise are openings, so they get IsHole.
    ''' </summary>
    Friend Shared Function FromClipperPaths(ByVal inPaths As Clipper2Lib.PathsD, ByVal inFrom As sPolygon2D) As sPolygons2D
        Dim tOut As New sPolygons2D(0)
        For Each tPath As Clipper2Lib.PathD In inPaths
            If tPath.Count < 3 Then Continue For
            Dim tPg As sPolygon2D = inFrom.Duplicate
            tPg.Points = New sPoints2D(tPath.Count)
            For i As Integer = 0 To tPath.Count - 1
                tPg.Points.Points(i + 1) = New sPoint2D(tPath(i).x, tPath(i).y)
            Next
            If Not Clipper2Lib.Clipper.IsPositive(tPath) Then
                tPg.IsHole = Not inFrom.IsHole
                tPg.Points.Points = tPg.ReversedPoints()
            End If
            tPg.ClosePolygon()
            tPg.Alive = True
            tPg.ShapeType = BasicShapeTypes.None
            tOut.Add(tPg)
        Next
        Return tOut
    End Function

    ''' <summary>
    ''' The parts of inPg inside this outline (this one is the window), each with inPg's
    ''' properties. Empty when they do not overlap.
    ''' </summary>
    Public Function ClipPolygon(ByVal inPg As sPolygon2D) As sPolygons2D
        Dim tRes As Clipper2Lib.PathsD = Clipper2Lib.Clipper.Intersect(inPg.ToClipperPaths, ToClipperPaths, Clipper2Lib.FillRule.NonZero, ClipPrecision)
        Return FromClipperPaths(tRes, inPg)
    End Function

    ''' <summary>
    ''' What is left of this outline once inPg is taken out, with this outline's properties; a cut
    ''' wholly inside comes back as a second outline marked IsHole.
    ''' </summary>
    Public Function Subtract(ByVal inPg As sPolygon2D) As sPolygons2D
        Dim tRes As Clipper2Lib.PathsD = Clipper2Lib.Clipper.Difference(ToClipperPaths, inPg.ToClipperPaths, Clipper2Lib.FillRule.NonZero, ClipPrecision)
        Return FromClipperPaths(tRes, Me)
    End Function

    ''' <summary>
    ''' Moves every edge out by inDist (in when negative), keeping sharp corners; an outline that
    ''' shrinks away is left with no points. The result is closed and counter-clockwise.
    ''' </summary>
    Public Sub Expand(ByVal inDist As Double)
        If RingPoints.GetUpperBound(0) < 3 Then Exit Sub
        Dim tPaths As Clipper2Lib.PathsD = ToClipperPaths()
        If Not Clipper2Lib.Clipper.IsPositive(tPaths(0)) Then tPaths(0).Reverse()
        Dim tRes As Clipper2Lib.PathsD = Clipper2Lib.Clipper.InflatePaths(tPaths, inDist, Clipper2Lib.JoinType.Miter, Clipper2Lib.EndType.Polygon, 10.0, ClipPrecision)
        Dim tBest As Integer = -1
        Dim tArea As Double = 0
        For i As Integer = 0 To tRes.Count - 1
            Dim a As Double = Clipper2Lib.Clipper.Area(tRes(i))
            If a > tArea Then
                tArea = a
                tBest = i
            End If
        Next
        If tBest < 0 Then
            Points = New sPoints2D(0)
            Exit Sub
        End If
        Points = New sPoints2D(tRes(tBest).Count)
        For i As Integer = 0 To tRes(tBest).Count - 1
            Points.Points(i + 1) = New sPoint2D(tRes(tBest)(i).x, tRes(tBest)(i).y)
        Next
        ClosePolygon()
    End Sub

    ''' <summary>
    ''' Inside keeps the part in the box, Outside the rest (the first piece when it falls apart),
    ''' None empties the outline.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Clip(inBounds.ToRectangle, inRetain)
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Dim tRes As sPolygons2D
        Select Case inRetain
            Case ClipReturnTypes.Inside
                tRes = inPg.ClipPolygon(Me)
            Case ClipReturnTypes.Outside
                tRes = Subtract(inPg)
            Case ClipReturnTypes.None
                Points = New sPoints2D(0)
                Exit Sub
            Case Else
                Exit Sub
        End Select
        If tRes.Count > 0 Then
            Points = tRes(1).Points
        Else
            Points = New sPoints2D(0)
        End If
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        Clip(New sPolygon2D(inRect), inRetain)
    End Sub
#End Region

#Region "Transforms"
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        Points.Move(inDx, inDy)
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntity2D.Rotate
        Points.Rotate(inCx, inCy)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        Points.Scale(inDx, inDy)
    End Sub

    ''' <summary>
    ''' Global axes flip about the origin; local axes about the middle of the outline's bounds.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis
        Points.FlipAboutAxis(inAxis, True)
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine
        Points.FlipAboutLine(inLine, True)
    End Sub

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        Points.UpdateBounds(inBound)
    End Sub

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        Dim tBnd As New sBounds2D(0)
        UpdateBounds(tBnd)
        Return tBnd
    End Function

    ''' <summary>
    ''' Scales about the lower-left corner of the bounds and moves it onto the rectangle's corner.
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle
        Dim tBnd As sBounds2D = GetBounds()
        If Not tBnd.IsValid Then Exit Sub
        Dim tSx As Double = 1
        Dim tSy As Double = 1
        If tBnd.Width > 0 Then tSx = inRect.Width / tBnd.Width
        If tBnd.Height > 0 Then tSy = inRect.Height / tBnd.Height
        If inKeepAspect Then
            tSx = Math.Min(tSx, tSy)
            tSy = tSx
        End If
        Move(-tBnd.MinX, -tBnd.MinY)
        Scale(tSx, tSy)
        Move(inRect.X1, inRect.Y1)
    End Sub
#End Region

#Region "Selection"
    ''' <summary>
    ''' Inside, or within Tol.MousePickModel of an edge.
    ''' </summary>
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint
        Dim tPt As New sPoint2D(inX, inY)
        Dim tHit As Boolean = CheckPointInside(tPt)
        If Not tHit Then
            Dim tLins As sLines2D = GetLines()
            For i As Integer = 1 To tLins.Count
                If mVectors.PointDistFromLineSegment2D(tPt, tLins(i).Pt1, tLins(i).Pt2) <= cApp.Tol.MousePickModel Then tHit = True : Exit For
            Next
        End If
        If tHit Then Selected = True
        Return tHit
    End Function

    ''' <summary>
    ''' True when every point is inside the rectangle.
    ''' </summary>
    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle
        If Points.Count = 0 Then Return False
        For i As Integer = 1 To Points.Count
            If Not inRect.CheckPointInside(Points.Points(i)) Then Return False
        Next
        Selected = True
        Return True
    End Function
#End Region

#Region "Conversions, drawing and files"
    Public Function ToGMArea() As sGMArea
        Dim tArea As New sGMArea
        tArea.FromPolygon2D(Me)
        Return tArea
    End Function

    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        Dim n As Integer = Points.Count
        If n < 2 Or Not DrawProps.Visible Then Return False
        Dim tPF(n - 1) As PointF
        For i As Integer = 1 To n
            tPF(i - 1) = inViewer.ProjectedToDevice(Points.Points(i))
        Next
        If DrawProps.Filled And n > 2 Then
            Dim tBrush As Brush = DrawProps.GetBrush
            inPaper.FillPolygon(tBrush, tPF)
            tBrush.Dispose()
        End If
        If DrawProps.Outlined Then
            Dim tPen As Pen = DrawProps.GetPen
            inPaper.DrawPolygon(tPen, tPF)
            tPen.Dispose()
        End If
        Return True
    End Function

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        Return inGRF.WritePolygon2D(Me)
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile
        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' As sLine2D: the display tag when there is one, otherwise the draw properties; then the
    ''' points. ReadFromXML reads it back.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        If XMLTag = "" Then XMLTag = "Polygon2D"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            If ParentID <> "" Then .WriteValueLine("ParentID", ParentID, inTabs + 1)
            If IsHole Then .WriteValueLine("IsHole", IsHole, inTabs + 1)
            If LevelZ <> 0 Then .WriteValueLine("LevelZ", cApp.DblToStr(LevelZ), inTabs + 1)
            If TopOrder <> 0 Then .WriteValueLine("TopOrder", TopOrder, inTabs + 1)
            If ShapeType <> BasicShapeTypes.None Then .WriteValueLine("ShapeType", ShapeType.ToString, inTabs + 1)
            If DispTag <> "" Then
                .WriteValueLine("DispTag", DispTag, inTabs + 1)
            Else
                DrawProps.WriteToXML(inFile, inTabs + 1)
            End If
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            Points.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Alive = True
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "ParentID" : ParentID = inFile.ValString
                Case "IsHole" : IsHole = inFile.ValBool
                Case "LevelZ" : LevelZ = inFile.ValDouble
                Case "TopOrder" : TopOrder = inFile.ValInteger
                Case "ShapeType" : ShapeType = CType([Enum].Parse(GetType(BasicShapeTypes), inFile.ValString), BasicShapeTypes)
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "DrawProperties" : DrawProps = New sDrawProperties(inFile.AttributesString(","))
                Case "Points2D"
                    Points.ReadFromXML(inFile, "/Points2D")
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#End Region

#Region "iGraphicEntity2D"
    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            Return DrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            DrawProps = Value
        End Set
    End Property

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            Return TextProps
        End Get
        Set(ByVal Value As sTextProperties)
            TextProps = Value
        End Set
    End Property

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return DispTag
        End Get
        Set(ByVal Value As String)
            DispTag = Value
        End Set
    End Property

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(ByVal Value As Boolean)
            Alive = Value
        End Set
    End Property

    Private Property iGraphicEntity2D_Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal Value As String)
            Tag = Value
        End Set
    End Property

    Private Property iGraphicEntity2D_Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Return Edited
        End Get
        Set(ByVal Value As Boolean)
            Edited = Value
        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get
            Return Nothing
        End Get
        Set(ByVal Value As sArrowHead)
        End Set
    End Property

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get
            Return Nothing
        End Get
        Set(ByVal Value As sArrowHead)
        End Set
    End Property

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        Return GrEntityTypes.sPolygon2D.ToString
    End Function

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious
    End Sub

    ''' <summary>
    ''' PartailMatch when both outlines have the same corners (within Tol.PointMerge), in any
    ''' order or starting point; otherwise None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Try
            Dim tPg As sPolygon2D = CType(obj, sPolygon2D)
            Dim tMine() As sPoint2D = RingPoints()
            Dim tOther() As sPoint2D = tPg.RingPoints()
            Dim n As Integer = tMine.GetUpperBound(0)
            If n = 0 Or n <> tOther.GetUpperBound(0) Then Return ObjectCompareResults.None
            For i As Integer = 1 To n
                Dim tFound As Boolean = False
                For j As Integer = 1 To n
                    If tMine(i).CheckOnPoint(tOther(j)) Then tFound = True : Exit For
                Next
                If Not tFound Then Return ObjectCompareResults.None
            Next
            Return ObjectCompareResults.PartailMatch
        Catch ex As Exception
        End Try
        Return ObjectCompareResults.None
    End Function
#End Region

End Structure

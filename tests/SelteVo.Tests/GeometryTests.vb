''' <summary>
''' Unit tests for the program's 2D geometry: line and point checks, angles, planarity, in-line
''' checks under rounding, polygon area, containment, clipping, offsetting and meshing, grid system
''' and tee polygon XML reading, and B-spline point generation. xUnit builds a new instance for each
''' test, so the constructor starts the "Detailer" app before every one of them. The Rect and Pg
''' helpers build the polygons the tests use, with points held from index 1 up. The XML tests write
''' a temporary file, read it back with cXMLFile and delete it.
''' </summary>
Public Class GeometryTests

    Public Sub New()
        StartApp("Detailer")
    End Sub

    ''' <summary>
    ''' Takes two opposite corners and turns them into origin, width and height, so Rect(15, 5, 30,
    ''' 30) is a rectangle at 15,5 that is 15 wide and 25 high.
    ''' </summary>
    Private Shared Function Rect(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As sPolygon2D
        Return New sPolygon2D(New sRectangle2D(inX1, inY1, inX2 - inX1, inY2 - inY1))
    End Function

    Private Shared Function Pg(ByVal ParamArray inXY() As Double) As sPolygon2D
        ' The upper bound is half the value count, and slot 0 stays empty so points sit from 1 up:
        ' 12 values give points 1 to 6, and point i takes values 2i-2 and 2i-1. An odd last value
        ' is dropped.
        Dim tPts(inXY.Length \ 2) As sPoint2D
        For i As Integer = 1 To tPts.GetUpperBound(0)
            tPts(i) = New sPoint2D(inXY(2 * i - 2), inXY(2 * i - 1))
        Next
        Return New sPolygon2D(tPts)
    End Function

    ' The points expected back, as "x,y x,y" (empty for none). An end within Tol.PointMerge of the
    ' other line is the point, as it is.
    <Theory>
    <InlineData(0, 0, 10, 10, 0, 10, 10, 0, LineLineChecks.Intersect, "5,5")>
    <InlineData(0, 0, 10, 0, 4, 0.00005, 4, 8, LineLineChecks.Intersect, "4,0.00005")>
    <InlineData(0, 0, 10, 0, 12, -5, 12, 5, LineLineChecks.OutofSegment, "12,0")>
    <InlineData(0, 0, 10, 0, 4, 0, 15, 0, LineLineChecks.SameRay, "4,0 10,0")>
    <InlineData(0, 0, 10, 0, 15, 0, 10, 0, LineLineChecks.SameRay, "10,0")>
    <InlineData(0, 0, 10, 0, 11, 0, 15, 0, LineLineChecks.OutofSegment, "")>
    <InlineData(0, 0, 10, 0, 0, 1, 10, 1, LineLineChecks.Parallel, "")>
    <InlineData(0, 0, 10, 0, 3, 0, 3, 0, LineLineChecks.Intersect, "3,0")>
    Public Sub LineLineIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                    ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                    ByVal inCheck As LineLineChecks, ByVal inPts As String)
        ' The test reads the found points from slot 1 up after the call.
        Dim tPts(0) As sPoint2D
        Assert.Equal(inCheck, New sLine2D(x1, y1, x2, y2).CheckIntersectionWithLine(New sLine2D(x3, y3, x4, y4), tPts))
        ' RemoveEmptyEntries makes an empty string mean no expected points.
        Dim tWant() As String = inPts.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        ' Because slot 0 is unused, the upper bound is the number of points found.
        Assert.Equal(tWant.Length, tPts.GetUpperBound(0))
        For i As Integer = 1 To tWant.Length
            Dim tXY() As String = tWant(i - 1).Split(","c)
            ' Val parses each expected coordinate, which is compared to nine decimal places.
            Assert.Equal(Val(tXY(0)), tPts(i).X, 9)
            Assert.Equal(Val(tXY(1)), tPts(i).Y, 9)
        Next
    End Sub

    ''' <summary>
    ''' The line runs from 0,0 to 10,10. A point 0.00005 off its start still counts as on Pt1. The
    ''' point 2,6 lies above y = x, which is to the left when walking from 0,0 towards 10,10.
    ''' </summary>
    <Theory>
    <InlineData(0, 0.00005, PointLineChecks.OnPt1)>
    <InlineData(10, 10, PointLineChecks.OnPt2)>
    <InlineData(4, 4, PointLineChecks.OnLine)>
    <InlineData(15, 15, PointLineChecks.OnRay)>
    <InlineData(-3, -3, PointLineChecks.OnRay)>
    <InlineData(2, 6, PointLineChecks.LeftOfRay)>
    <InlineData(6, 2, PointLineChecks.RightOfRay)>
    Public Sub PointAgainstLine(ByVal inX As Double, ByVal inY As Double, ByVal inCheck As PointLineChecks)
        Assert.Equal(inCheck, New sLine2D(0, 0, 10, 10).CheckPointStatus(New sPoint2D(inX, inY)))
    End Sub

    ' The deflection between a line at 30 degrees and one at 300 is 90 either way round, never negative.
    <Theory>
    <InlineData(30, 300, 90)>
    <InlineData(300, 30, 90)>
    <InlineData(0, 45, 45)>
    Public Sub DeflectedAngleBetweenLines(ByVal inAng1 As Double, ByVal inAng2 As Double, ByVal inWant As Double)
        ' Both lines are unit long from the origin. For 30 and 300 degrees the raw difference is
        ' 270, and the expected deflection is 90.
        Dim tL1 As New sLine2D(0, 0, Math.Cos(inAng1 * Math.PI / 180), Math.Sin(inAng1 * Math.PI / 180))
        Dim tL2 As New sLine2D(0, 0, Math.Cos(inAng2 * Math.PI / 180), Math.Sin(inAng2 * Math.PI / 180))
        Assert.Equal(inWant, tL1.AngleToLineDeflected(tL2), 6)
    End Sub

    ' A flat square at Z 3 is planar; lifting one corner makes it not.
    <Fact>
    Public Sub FlatAreaIsPlanar()
        Dim tA As New sGMArea
        ' The points start empty. AddNew appends, so the fourth corner is Points(4), the one
        ' raised from Z 3 to 8.
        tA.Points = New sGMPoints(0)
        tA.Points.AddNew(0, 0, 3) : tA.Points.AddNew(10, 0, 3) : tA.Points.AddNew(10, 10, 3) : tA.Points.AddNew(0, 10, 3)
        Assert.True(tA.IsPlaner())
        tA.Points.Points(4).Model.Z = 8
        Assert.False(tA.IsPlaner())
    End Sub

    ' Points and lines in line, where rounding puts the cosine just past 1 or -1, or the squared
    ' distance just below 0: no NaN, so they are found in line.
    <Fact>
    Public Sub InLineChecksUnderRounding()
        Dim tOrg As New sGMPoint(0, 0, 0)
        ' 0.1,0,0.3 and 0.3,0,0.9 are the same direction scaled by 3. The next case has opposite
        ' directions, so its cosine is -1.
        Assert.True(mVectors.CheckThreePointsInLine(tOrg, New sGMPoint(0.1, 0, 0.3), New sGMPoint(0.3, 0, 0.9)))
        Assert.True(mVectors.CheckThreePointsInLine(tOrg, New sGMPoint(0, 0, 0.3), New sGMPoint(0, 0, -0.9)))
        ' 0.2,1.2 is twice 0.1,0.6, so the angle must come out exactly 0.
        Assert.Equal(0.0, mVectors.AngleBetweenLinesIn2D(New sLine2D(0, 0, 0.1, 0.6), New sLine2D(0, 0, 0.2, 1.2)))
        ' 0.1,0.9 is the midpoint of the line to 0.2,1.8.
        Assert.True(New sGMPoint(0.1, 0.9, 0).CheckOnLineXY(New sGMLine(tOrg, New sGMPoint(0.2, 1.8, 0), ""), cApp.Tol.PointMerge))
    End Sub

    <Fact>
    Public Sub PolygonAreaInsideAndBounds()
        ' An L, drawn clockwise: the notch at the top right is outside.
        Dim tL As sPolygon2D = Pg(0, 0, 0, 10, 4, 10, 4, 4, 10, 4, 10, 0)
        ' The full 10 by 10 square less the 6 by 6 notch gives 64, and it is negative because the
        ' outline runs clockwise.
        Assert.Equal(-64.0, tL.ComputeArea, 9)
        Assert.True(tL.CheckPointInside(New sPoint2D(2, 8)))
        ' 7,4 lies on the edge from 4,4 to 10,4 and is expected to count as inside.
        Assert.True(tL.CheckPointInside(New sPoint2D(7, 4)))
        Assert.False(tL.CheckPointInside(New sPoint2D(7, 7)))
        Assert.False(tL.CheckPointInside(New sPoint2D(-1, 4)))
        ' 1..3 by 1..9 sits in the left leg (x 0 to 4). 1..6 by 1..6 reaches into the notch above
        ' y 4 and right of x 4.
        Assert.True(tL.CheckInside(Rect(1, 1, 3, 9)))
        Assert.False(tL.CheckInside(Rect(1, 1, 6, 6)))
        tL.CheckAndFix()
        ' CheckAndFix reverses the winding, so the same area comes back positive.
        Assert.Equal(64.0, tL.ComputeArea, 9)

        Dim tB As sBounds2D = tL.GetBounds
        Assert.Equal(New Double() {0, 0, 10, 10}, New Double() {tB.MinX, tB.MinY, tB.MaxX, tB.MaxY})
        ' Merging two empty bounds leaves them invalid. Merging the L's bounds then gives width
        ' 10.
        Dim tEmpty As New sBounds2D(0)
        tEmpty.Update(New sBounds2D(0))
        Assert.False(tEmpty.IsValid)
        tEmpty.Update(tB)
        Assert.Equal(10.0, tEmpty.Width)
        ' The horizontal line at y 5 crosses the 0..10 box. The second line starts at y 11 and
        ' only rises.
        Assert.True(tB.CheckLineIntersectsOrInside(New sLine2D(-5, 5, 15, 5)))
        Assert.False(tB.CheckLineIntersectsOrInside(New sLine2D(-5, 11, 15, 30)))
    End Sub

    <Fact>
    Public Sub PolygonClipSubtractAndExpand()
        Dim tSlab As sPolygon2D = Rect(0, 0, 20, 10)
        ' The overlap is x 15 to 20 by y 5 to 10, so 5 by 5 gives 25.
        Dim tPart As sPolygons2D = tSlab.ClipPolygon(Rect(15, 5, 30, 30))
        Assert.Equal(1, tPart.Count)
        Assert.Equal(25.0, tPart(1).ComputeArea, 6)

        ' A cut wholly inside leaves the outline and an opening.
        Dim tLeft As sPolygons2D = tSlab.Subtract(Rect(5, 2, 8, 6))
        Assert.Equal(2, tLeft.Count)
        Assert.Equal(1, Enumerable.Range(1, 2).Count(Function(i) tLeft(i).IsHole))
        ' Holes count negative and outlines positive. Abs makes the sum independent of each
        ' piece's winding: 200 less the 3 by 4 opening.
        Assert.Equal(200.0 - 12.0, Enumerable.Range(1, 2).Sum(Function(i) If(tLeft(i).IsHole, -1, 1) * Math.Abs(tLeft(i).ComputeArea)), 6)

        ' A clip that takes away a corner.
        Dim tCut As sPolygons2D = tSlab.Subtract(Rect(15, 5, 30, 30))
        ' 200 less the 5 by 5 corner.
        Assert.Equal(1, tCut.Count)
        Assert.Equal(175.0, tCut(1).ComputeArea, 6)

        ' Offsetting in (as detailing does for cover) and out keeps square corners.
        Dim tIn As sPolygon2D = Pg(0, 0, 0, 10, 4, 10, 4, 4, 10, 4, 10, 0)
        tIn.Expand(-1)
        ' Inset by 1, the L has a left leg 2 wide and 8 high and a bottom leg 6 long and 2 high,
        ' giving 16 + 12 = 28.
        Assert.Equal(2 * 8 + 6 * 2, tIn.ComputeArea, 6)
        ' 1,9 is a corner of the inset outline. 0.5,5 lies in the strip the inset removed.
        Assert.True(tIn.CheckPointInside(New sPoint2D(1, 9)))
        Assert.False(tIn.CheckPointInside(New sPoint2D(0.5, 5)))
        Dim tOut As sPolygon2D = tSlab.Duplicate
        tOut.Expand(2)
        ' Grown by 2 on each side, 20 by 10 becomes 24 by 14, starting at -2.
        Assert.Equal(24.0 * 14.0, tOut.ComputeArea, 6)
        Assert.Equal(-2.0, tOut.GetBounds.MinX, 6)
        Dim tGone As sPolygon2D = Rect(0, 0, 2, 2)
        ' Insetting a 2 wide square by 1.5 on both sides needs 3, so no outline is left.
        tGone.Expand(-1.5)
        Assert.Equal(0, tGone.Points.Count)
    End Sub

    <Fact>
    Public Sub MeshOfAnOutlineWithAnOpening()
        ' A wall in elevation with a door-like opening, as sEDWallPanel.GenerateTrepMesh meshes it.
        Dim tPgs As New sPolygons2D(0)
        tPgs.Add(Rect(0, 0, 10, 8))
        Dim tHole As sPolygon2D = Rect(4, 2, 6, 5)
        tHole.IsHole = True
        tPgs.Add(tHole)
        ' The outline is 80 and the opening is 2 by 3, or 6. The strips must cover 74, none may be
        ' a hole, and none may hold the opening's centre 5,3.5.
        Dim tMesh As sPolygons2D = tPgs.GetNetStripMesh()

        Assert.True(tMesh.Count >= 4)
        Dim tArea As Double = 0
        For i As Integer = 1 To tMesh.Count
            tArea += Math.Abs(tMesh(i).ComputeArea)
            Assert.False(tMesh(i).IsHole)
            Assert.False(tMesh(i).CheckPointInside(New sPoint2D(5, 3.5)))
        Next
        Assert.Equal(80.0 - 6.0, tArea, 6)
    End Sub

    <Theory>
    <InlineData(GridSystemTypes.Ortho)>
    <InlineData(GridSystemTypes.Cylindrical)>
    Public Sub GridSystemXMLRoundTrip(ByVal inType As GridSystemTypes)
        Dim tGLs As New sGridLines2D(0)
        ' Two X lines at 0 and 90 and two Y lines at 100 and 240.
        tGLs.AddNew("A", GridLineDirections.X, 0)
        tGLs.AddNew("B", GridLineDirections.X, 90)
        tGLs.AddNew("1", GridLineDirections.Y, 100)
        tGLs.AddNew("2", GridLineDirections.Y, 240)
        Dim tGS As New sGridSystem2D(tGLs, New sMargins2D(1, 2, 3, 4, True), inType, 1)
        ' The asserts below read these values back as origin point X 100 and Z rotation 30.
        tGS.Origin = New sOriginPoint(100, 50, 0, 0, 0, 30)
        tGS.AddDimesions = True
        tGS.AddDimMargin = True
        tGS.GenerateLinesForGridLines()
        Dim tGSs As New sGridSystems2D(1)
        tGSs.GridSys(1) = tGS

        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tOut.WriteHeaderLine()
        tGSs.WriteToXML(tOut, 0)
        tOut.CloseFile()
        Dim tIn As New cXMLFile(tName, OpenMode.Input)
        Dim tBack As New sGridSystems2D(0)
        ' Lines are scanned until the GridSystems2D tag. The reader is then handed to ReadFromXML,
        ' which reads up to the matching end tag.
        Do Until tIn.EOF
            tIn.ReadNextLine()
            If tIn.TagText = "GridSystems2D" Then tBack.ReadFromXML(tIn, tIn.TagTextEnd)
        Loop
        tIn.CloseFile()
        File.Delete(tName)

        Assert.Equal(1, tBack.Count)
        Dim tRead As sGridSystem2D = tBack.GridSys(1)
        Assert.Equal(inType, tRead.SystemType)
        Assert.True(tRead.AddDimesions And tRead.AddDimMargin)
        Assert.Equal(30.0, tRead.Origin.Rot.Z)
        Assert.Equal(100.0, tRead.Origin.Point.X)
        Assert.Equal(4, tRead.GridLines.Count)
        Assert.Equal(If(inType = GridSystemTypes.Ortho, 2, 0), tRead.DimLines.Count)
        For i As Integer = 1 To 4
            Dim tWas As sGridLine2D = tGS.GridLines(i)
            Dim tNow As sGridLine2D = tRead.GridLines(i)
            Assert.Equal(tWas.Caption, tNow.Caption)
            Assert.Equal(tWas.Direction, tNow.Direction)
            Assert.Equal(tWas.Cord, tNow.Cord)
            Assert.Equal(tWas.CLGlobal.Pt2.X, tNow.CLGlobal.Pt2.X, 3)
            Assert.Equal(tWas.CLLocal.Pt1.Y, tNow.CLLocal.Pt1.Y, 3)
            Assert.Equal(tWas.CLGlobal.HasCurve, tNow.CLGlobal.HasCurve)
            ' The curve's second base point is compared only when the original line has a curve.
            If tWas.CLGlobal.HasCurve Then
                Assert.Equal(tWas.CLGlobal.CurveSegment.GetBasePoints.Points(2).Y, tNow.CLGlobal.CurveSegment.GetBasePoints.Points(2).Y, 3)
            End If
        Next
        ' What was read (scale, margins, origin) places the lines as the original does.
        tRead.GenerateLinesForGridLines()
        Dim tB1 As New sBounds2D(0)
        Dim tB2 As New sBounds2D(0)
        tGS.UpdateBounds(tB1)
        tRead.UpdateBounds(tB2)
        Assert.Equal(New Double() {tB1.MinX, tB1.MaxY}, New Double() {tB2.MinX, tB2.MaxY})
    End Sub

    ' A tee read from its shape parameters: flange 300 wide and 100 deep on a web 100 wide, 500 deep
    ' in all, centred on the origin as the I is.
    <Fact>
    Public Sub TeePolygonIsReadFromItsShapeParameters()
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        ' The polygon node is written by hand with only the shape name and its four dimensions.
        tOut.WriteNodeStart("Polygon", 0)
        tOut.WriteValueLine("Shape", "Tee", 1)
        tOut.WriteValueLine("B1", "300", 1)
        tOut.WriteValueLine("B3", "100", 1)
        tOut.WriteValueLine("H1", "500", 1)
        tOut.WriteValueLine("H2", "100", 1)
        tOut.WriteNodeEnd("Polygon", 0)
        tOut.CloseFile()
        Dim tIn As New cXMLFile(tName, OpenMode.Input)
        ' The first polygon of the collection is read back.
        Dim tPg As sGMArea = mGeomModel.ReadPolygonFromXML(tIn, "/Polygon")(1)
        tIn.CloseFile()
        File.Delete(tName)
        Assert.Equal(9, tPg.Points.Count)
        ' Skip(1) leaves out slot 0, since points sit from index 1. Flange width 300 gives ±150
        ' and total depth 500 gives ±250.
        Assert.Equal({-150.0, 150.0, -250.0, 250.0}, {tPg.Points.Points.Skip(1).Min(Function(p) p.Model.X), tPg.Points.Points.Skip(1).Max(Function(p) p.Model.X),
                                                      tPg.Points.Points.Skip(1).Min(Function(p) p.Model.Y), tPg.Points.Points.Skip(1).Max(Function(p) p.Model.Y)})
    End Sub

    <Fact>
    Public Sub BSplineOfFourPointsIsMeshed()
        ' A B-spline through four base points, as a curved wall's centre line is cut into chords.
        Dim tSeg As New sCurveSegment(New sPoint2D() {New sPoint2D(0, 0), New sPoint2D(0, 0), New sPoint2D(10, 5),
                                                      New sPoint2D(20, 5), New sPoint2D(30, 0)}, CurveTypes.BSpline)
        Dim tPts As sPoints2D = tSeg.GetGeneratedPoints(2)
        Assert.True(tPts.Count > 10)
        For i As Integer = 2 To tPts.Count
            ' The generated points must run strictly left to right.
            Assert.True(tPts.Points(i).X > tPts.Points(i - 1).X)
        Next
        ' The ends are expected near the curve's 0 and 30 extremes.
        Assert.True(tPts.Points(1).X < 5 And tPts.Points(tPts.Count).X > 25)
    End Sub

End Class

' Holds a polygonal area as a 1-based array of points plus naming, display and flag fields, and
' forwards most geometric work point by point, so each point's Model, Proj and Device coordinate
' sets carry the state that later calls read. The area converts to a 2D polygon, a GDI+ path, a
' plane or a list of edge lines, and back from a 2D polygon, copying the same metadata both ways.
' Draw2D stores freshly computed device coordinates on each point before filling and outlining.
' Other routines test planarity, find where the outline crosses Y = 0, split it at X = 0 into
' pieces padded or split toward four points, and write the names and model coordinates to XML.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Math
''' <summary>
''' As a Structure, assigning an sGMArea copies its fields; Duplicate is the route to a copy whose
''' point array is rebuilt and whose points are each duplicated.
''' </summary>
Public Structure sGMArea
    Public IDName As String
    Public Points As sGMPoints
    ''' <summary>
    ''' Carried into and out of a 2D polygon as its ParentID, and written to XML under the name
    ''' MemberTag.
    ''' </summary>
    Public MembTag As String
    Public DispTag As String
    Public Thickness As Double
    Public TopOrder As Integer
    Public Alive As Boolean
    Public Selected As Boolean
    Public DrawProps As sDrawProperties
    Dim Factor As Double
    Public Weight As Double
    ''' <summary>
    ''' Maps to IsHole when converting to or from a 2D polygon.
    ''' </summary>
    Public IsVoid As Boolean
    Public IsTextureMapped As Boolean
    Public TextureID As Integer
    Public TexturePg As sPolygon2D
    Public Tag As String 'set to help with indentifiers
    ''' <summary>
    ''' WriteToXML stores the default GMArea here when it finds it empty, so later writes on the
    ''' same instance reuse it.
    ''' </summary>
    Public XMLTag As String 'set as desired
    ''' <summary>
    ''' Starts from a field-for-field copy of Me, then, when there are points, gives the copy a
    ''' fresh array sized 0..NP and fills slots 1..NP with each point's own Duplicate; slot 0 stays
    ''' default, matching the 1-based indexing used throughout. With no points the copied Points
    ''' field is kept as is.
    ''' </summary>
    Public Function Duplicate() As sGMArea
        Dim PtID As Integer
        Duplicate = Me
        Dim NP As Integer = Points.Count
        If NP > 0 Then
            ReDim Duplicate.Points.Points(NP)
            For PtID = 1 To NP
                Duplicate.Points(PtID) = Points(PtID).Duplicate
            Next PtID
        End If
    End Function
    ''' <summary>
    ''' Returns the plain average of the model coordinates, not an area-weighted centroid: the
    ''' square (0,0),(2,0),(2,2),(0,2) gives (1,1,0). A repeated closing point is counted twice and
    ''' pulls the result toward it. With no points the result is the origin.
    ''' </summary>
    Public Function MidPoint() As sGMPoint
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        Dim xSum, ySum, zSum As Double
        If n > 0 Then
            For ICount = 1 To n
                xSum += Points(ICount).Model.X
                ySum += Points(ICount).Model.Y
                zSum += Points(ICount).Model.Z
            Next ICount
            MidPoint = New sGMPoint(xSum / n, ySum / n, zSum / n)
        Else
            MidPoint = New sGMPoint(0, 0, 0)
        End If
    End Function
    ''' <summary>
    ''' Applies inMat to every point in place through the point array and returns True without
    ''' looking at the points' results; with no points it still returns True.
    ''' </summary>
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).TransformByMatrix(inMat)
        Next ICount
        TransformByMatrix = True
    End Function
    ''' <summary>
    ''' Passes the same three per-axis factors to every point, in index order 1..Count; the area
    ''' supplies no centre of its own.
    ''' </summary>
    Public Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).Scale(inDX, inDy, inDz)
        Next ICount
    End Sub
    ''' <summary>
    ''' Each point receives the same three offsets, so all vertices are shifted by identical
    ''' amounts.
    ''' </summary>
    Public Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim _i As Integer
        Dim _n As Integer = Points.Count
        For _i = 1 To _n
            Points.Points(_i).Move(inDX, inDy, inDz)
        Next _i
    End Sub
    ''' <summary>
    ''' CX and CY are handed ByRef to each point in turn. Declared without a return type, under
    ''' Option Strict Off it returns Object, and as nothing is assigned the caller receives Nothing.
    ''' </summary>
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).RotateAboutZ(CX, CY)
        Next ICount
    End Function
    Public Sub CopyModelToProj()
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).CopyModelToProj()
        Next ICount
    End Sub
    ''' <summary>
    ''' Each point is projected through inMat by its own ProjectByMatrix; the loop keeps no per-area
    ''' result.
    ''' </summary>
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).ProjectByMatrix(inMat)
        Next ICount
    End Function
    Public Function ProjectOnPlane(ByVal inPlane As sPlane) As sGMArea

    End Function
    ''' <summary>
    ''' inBound is passed ByRef down to every point, so each point's call works on the same bound
    ''' the caller supplied and the caller sees the combined effect.
    ''' </summary>
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).UpdateBounds3D(inBound, CoordType)
        Next ICount
    End Sub
    ''' <summary>
    ''' Same pattern as UpdateBounds3D but with a 2D bound; CoordType chooses which coordinate set
    ''' each point reports.
    ''' </summary>
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        For ICount = 1 To n
            Points.Points(ICount).UpdateBounds2D(inBound, CoordType)
        Next ICount
    End Sub
    ''' <summary>
    ''' Builds an n-point polygon from either the Model or the Proj coordinates of each point via
    ''' ToPoint2D, then copies the shared metadata, with IsVoid becoming IsHole and MembTag becoming
    ''' ParentID.
    ''' </summary>
    Public Function ToPolygon2D(Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model) As sPolygon2D
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        If n > 0 Then
            ToPolygon2D = New sPolygon2D(n)
            Select Case CoordType
                Case CoordinateTypes.Model
                    For ICount = 1 To n
                        ToPolygon2D.Points(ICount) = Points(ICount).Model.ToPoint2D
                    Next ICount
                Case CoordinateTypes.Projected
                    For ICount = 1 To n
                        ToPolygon2D.Points(ICount) = Points(ICount).Proj.ToPoint2D
                    Next ICount
                ' Device leaves the n polygon points as the constructor made them.
                Case CoordinateTypes.Device
            End Select
        Else
            n = 0
            ToPolygon2D = New sPolygon2D(n)
        End If
        ' Metadata is copied whether or not there were points, so an empty area still yields a
        ' zero-point polygon carrying its names and flags; FromPolygon2D reads the same nine
        ' fields back.
        ToPolygon2D.Alive = Me.Alive
        ToPolygon2D.DispTag = Me.DispTag
        ToPolygon2D.DrawProps = Me.DrawProps
        ToPolygon2D.IDName = Me.IDName
        ToPolygon2D.IsHole = Me.IsVoid
        ToPolygon2D.ParentID = Me.MembTag
        ToPolygon2D.Selected = Me.Selected
        ToPolygon2D.Tag = Me.Tag
        ToPolygon2D.TopOrder = Me.TopOrder
    End Function
    ''' <summary>
    ''' ReDim without Preserve replaces the point array, so existing points are discarded and only
    ''' the chosen coordinate set of each new point is filled from inPg; with Device the new points
    ''' stay default. Thickness, Weight and the texture fields have no polygon counterpart and are
    ''' left untouched.
    ''' </summary>
    Public Sub FromPolygon2D(ByVal inPg As sPolygon2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim ICount As Integer
        Dim n As Integer = inPg.Points.Count
        ReDim Points.Points(n)
        Select Case CoordType
            Case CoordinateTypes.Model
                For ICount = 1 To n
                    Points.Points(ICount).Model.FromPoint2D(inPg.Points(ICount))
                Next ICount
            Case CoordinateTypes.Projected
                For ICount = 1 To n
                    Points.Points(ICount).Proj.FromPoint2D(inPg.Points(ICount))
                Next ICount
            Case CoordinateTypes.Device
        End Select
        Me.Alive = inPg.Alive
        Me.DispTag = inPg.DispTag
        Me.DrawProps = inPg.DrawProps
        Me.IDName = inPg.IDName
        Me.IsVoid = inPg.IsHole
        Me.MembTag = inPg.ParentID
        Me.Selected = inPg.Selected
        Me.Tag = inPg.Tag
        Me.TopOrder = inPg.TopOrder
    End Sub
    ''' <summary>
    ''' Uses only Model X and Y, narrowed to Single, in a 0-based PointF array; Z is ignored. With
    ''' no points no path is created and the result is Nothing.
    ''' </summary>
    Public Function ToGDIPathXY() As GraphicsPath
        Dim ICount As Integer
        Dim n As Integer = Points.Count
        Dim Pts() As PointF
        If n > 0 Then
            'populate the array of points
            ReDim Pts(0 To n - 1)
            For ICount = 1 To n
                Pts(ICount - 1).X = CSng(Points(ICount).Model.X)
                Pts(ICount - 1).Y = CSng(Points(ICount).Model.Y)
            Next ICount
            'create a new path
            ToGDIPathXY = New GraphicsPath
            ' AddPolygon closes the figure, so the last point need not repeat the first.
            ToGDIPathXY.AddPolygon(Pts)
        End If
    End Function
    Public Function ToPlane() As sPlane
        'creates a sPlane object defining this area
        'returns an uninitialized plane if invalid input
        If Not Me.IsValid Then Return ToPlane
        'got here
        Dim P1 As sGMPoint = Points(1)
        ' Only the first three points fix the plane; points after them are not checked here,
        ' whereas IsPlaner checks them.
        Dim P2 As sGMPoint = Points(2)
        Dim P3 As sGMPoint = Points(3)
        Return New sPlane(P1.Model, P2.Model, P3.Model)
    End Function
    ''' <summary>
    ''' For each own point i, List(i) becomes the index of the first point in inPts within
    ''' PointMerge tolerance. If any point has no match the result shrinks to a single zero element,
    ''' which is also what an area with no points returns. Example: own points A,B and inPts {X,A,B}
    ''' give {0,2,3}; with B absent the result is {0}, so callers can detect failure by UBound being
    ''' 0.
    ''' </summary>
    Public Function GetValidPointIDList(ByVal inPts As sGMPoints) As Integer()
        Dim NP1 As Integer
        Dim NP2 As Integer
        Dim i, j, k As Integer
        NP1 = inPts.Count
        NP2 = Points.Count
        Dim List(0 To NP2) As Integer
        For i = 1 To NP2
            For j = 1 To NP1
                If Points(i).CheckOnPoint(inPts(j), cApp.Tol.PointMerge) Then
                    List(i) = j
                    ' First match wins, so when inPts holds duplicates the lower index is used.
                    Exit For
                End If
            Next j
            If List(i) = 0 Then
                ReDim List(0 To 0)
                Return List
            End If
        Next i
        Return List
    End Function
    ''' <summary>
    ''' Hands this area and its own draw properties to the OpenGL viewer.
    ''' </summary>
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        inViewer.RenderArea(Me, DrawProps)
    End Function
    ''' <summary>
    ''' Every point's device coordinates are recomputed from the viewer and stored back in the point
    ''' array before any drawing, even when DrawInvisible is True, so the call can be used just to
    ''' refresh Device values. With SetDrawProps False no pen or brush is obtained, so nothing is
    ''' painted.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        'draws the area on the device
        'make sure you have set the device
        'also sets the device coordinates of the points if flag set
        Dim i As Integer
        Dim NP As Integer = Points.Count
        Dim ptt() As PointF
        Dim BR As Drawing.Brush
        Dim p As Drawing.Pen
        If NP > 0 Then
            'set the properties
            If SetDrawProps Then
                p = DrawProps.GetPen
                BR = DrawProps.GetBrush
            End If
            ReDim ptt(0 To NP - 1)
            For i = 1 To NP
                ' Written through Points.Points so the Device value stays on the stored point; the
                ' PointF array is then filled from it.
                Points.Points(i).Device = inViewer.ProjectedToDevice(Points(i))
                ptt(i - 1) = Points(i).Device
            Next i
            If Not DrawInvisible Then
                ' Fill goes first so the outline is drawn over it.
                If DrawProps.Filled AndAlso BR IsNot Nothing Then inPaper.FillPolygon(BR, ptt)
                If DrawProps.Outlined AndAlso p IsNot Nothing Then inPaper.DrawPolygon(p, ptt)
            End If
        End If
    End Function
    ''' <summary>
    ''' Makes this a live rectangle in the XY plane (Z 0) with its corner at (inX, inY), inW wide
    ''' and inH high, its four corners running counter-clockwise when inCCW, else clockwise.
    ''' </summary>
    Public Sub MakeRectangleXY(ByVal inX As Double, ByVal inY As Double, ByVal inW As Double, ByVal inH As Double, Optional ByVal inCCW As Boolean = True)
        ' Example: inX 0, inY 0, inW 2, inH 1 gives (0,0),(2,0),(2,1),(0,1); with inCCW False
        ' points 2 and 4 swap to give (0,0),(0,1),(2,1),(2,0). The stated direction holds for
        ' positive width and height; a negative inW or inH flips it. Only Points and Alive change.
        Points = New sGMPoints(4)
        Points.Points(1) = New sGMPoint(inX, inY, 0)
        If inCCW Then
            Points.Points(2) = New sGMPoint(inX + inW, inY, 0)
            Points.Points(4) = New sGMPoint(inX, inY + inH, 0)
        Else
            Points.Points(2) = New sGMPoint(inX, inY + inH, 0)
            Points.Points(4) = New sGMPoint(inX + inW, inY, 0)
        End If
        Points.Points(3) = New sGMPoint(inX + inW, inY + inH, 0)
        Alive = True
    End Sub

    ''' <summary>
    ''' The edges, from each point to the next and from the last back to the first, with this
    ''' area's display tag and draw properties.
    ''' </summary>
    Public Function GetLines() As sGMLines
        Dim n As Integer = Points.Count
        GetLines = New sGMLines(0)
        ' Fewer than two points give an empty list.
        If n < 2 Then Exit Function
        Dim nLins As Integer = n
        ' Two points make a single segment rather than a there-and-back pair.
        If n = 2 Then nLins = 1
        If n > 2 AndAlso Points(1).CheckOnPoint(Points(n), cApp.Tol.PointMerge) Then nLins = n - 1
        GetLines = New sGMLines(nLins)
        For i As Integer = 1 To nLins
            Dim j As Integer = i + 1
            If i = n Then j = 1
            GetLines.Lines(i) = New sGMLine(Points(i), Points(j), DispTag)
            GetLines.Lines(i).DrawProps = DrawProps
        Next
    End Function

    Public Sub ReversOrder()

    End Sub
    ''' <summary>
    ''' True only with more than two points whose first three are not in line; with two or fewer the
    ''' function falls through to the default False. Later points are not examined.
    ''' </summary>
    Public Function IsValid() As Boolean
        Dim NumPoints As Integer = Points.Count
        If NumPoints > 2 Then
            If CheckThreePointsInLine(Points(1), Points(2), Points(3)) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    Public Function IsOrderClockwiseXY() As Boolean

    End Function
    Public Function IsPlaner() As Boolean
        Dim Normals As Integer
        Dim R() As sPoint3D
        Dim I1 As Integer
        Dim p As New sPoint3D
        Dim p1 As New sPoint3D
        Dim P0 As New sPoint3D
        Dim m As Integer
        Dim ncross As Integer
        Dim j As Integer
        Dim s0(3, 2) As Double
        Dim s1(3, 2) As Double

        IsPlaner = False
        Normals = 0
        I1 = Points.Count
        ReDim R(0 To I1 + 2)
        For Ipt As Integer = 1 To I1
            R(Ipt) = Points(Ipt).Model
        Next
        R(I1 + 2) = R(1)
        R(I1 + 1) = R(2)
        ' p starts at the last point, so the first pass compares the Z span of last-to-third with
        ' that of second-to-last.
        p = R(I1)

        For m = 1 To I1 - 2
            p1 = R(m + 1)
            P0 = R(m + 2)
            ncross = 0
            If p.Z > P0.Z Then
                s0(1, 1) = p.Z
                s0(2, 1) = P0.Z
            Else
                s0(1, 1) = P0.Z
                s0(2, 1) = p.Z
            End If
            If p1.Z > p.Z Then
                s1(1, 1) = p1.Z
                s1(2, 1) = p.Z
            Else
                s1(1, 1) = p.Z
                s1(2, 1) = p1.Z
            End If
            ' After these two swaps s0(1,2) and s1(1,2) hold the larger and smaller maximum, and
            ' s0(2,2) and s1(2,2) the larger and smaller minimum.
            If s1(1, 1) > s0(1, 1) Then
                s0(1, 2) = s1(1, 1)
                s1(1, 2) = s0(1, 1)
            Else
                s0(1, 2) = s0(1, 1)
                s1(1, 2) = s1(1, 1)
            End If
            If s1(2, 1) > s0(2, 1) Then
                s0(2, 2) = s1(2, 1)
                s1(2, 2) = s0(2, 1)
            Else
                s0(2, 2) = s0(2, 1)
                s1(2, 2) = s1(2, 1)
            End If
            ' The first jump happens only when all four Z values are equal, the second when the
            ' spans do not overlap or merely touch; otherwise ncross is set. Example: p.Z 0, P0.Z
            ' 2, p1.Z 1 gives spans 0..2 and 0..1, neither jump fires and ncross becomes 1; with
            ' every Z at 0 the first jump fires.
            If s0(1, 2) <= s1(2, 2) Then GoTo p60
            If s1(1, 2) <= s0(2, 2) Then GoTo p60
            ncross = 1
p60:
            p = p1
        Next m
        ' ncross is reset at the top of each pass, so only the last pass, m = I1-2, decides
        ' whether the plane test runs; if that pass set ncross the result stays False.
        If ncross <> 1 Then
            'exit for
            Dim PlConst As Double
            Dim ioutPt As Integer
            Dim tN As sVector3

            PlConst = GetPlaneConstant(R(1), R(2), R(3), True, ioutPt)
            ' The normal of the first three points, scaled to unit length, so each residual below
            ' is measured along a unit normal.
            tN = sVector3.Cross(sVector3.Subtract(R(2).ToVector3, R(1).ToVector3), sVector3.Subtract(R(3).ToVector3, R(1).ToVector3))
            tN.Normalize()
            ' Planar when the first three points span a plane and every point lies on it.
            IsPlaner = (ioutPt = 0)
            For Ipt As Integer = 4 To I1
                ' Every later point is checked and any residual above PointMerge clears the flag;
                ' the loop does not stop at the first one.
                If Abs(tN.X * R(Ipt).X + tN.Y * R(Ipt).Y + tN.Z * R(Ipt).Z + PlConst) > cApp.Tol.PointMerge Then IsPlaner = False
            Next
        End If
    End Function
    Public Function OffsetXY(ByVal inOffset As Double)
        Dim intersection1 As Double
        Dim intersection2 As Double
        Dim denominator As Double
        Dim tx As Double
        Dim ty As Double
        Dim NewPointz() As sGMPoint

        Dim n As Integer = Points.Count

        ReDim NewPointz(0 To n + 1)
        GetLineIntersection(New sGMLine(Points(n - 1), Points(0)), New sGMLine(Points(0), Points(1)), NewPointz(n))

        For i As Integer = 1 To n
            NewPointz(i - 1) = NewPointz(i)
        Next i
    End Function
    Public Function IntersectionLinesOnXZPlane() As sGMLines
        'cuts the area with plane normal to Y axis at y=0
        'returns the intersection segments in a list
        Dim Pts As sGMPoints = IntersectionPointsOnXZPlane()
        ' Pairs the sorted crossings left to right: crossings at X 5, 1, 3, 7 sort to 1, 3, 5, 7
        ' and give segments 1-3 and 5-7. An odd last crossing is dropped by the integer division,
        ' and the Up/Dn tags are not consulted, so the pairing depends on crossings alternating in
        ' and out along X.
        Dim N As Integer = Pts.Count \ 2
        IntersectionLinesOnXZPlane = New sGMLines(N)
        Dim n1 As Integer
        Dim n2 As Integer
        Pts.SortByCordinate("X")
        For Iz As Integer = 1 To N
            n1 = Iz * 2 - 1
            n2 = n1 + 1
            IntersectionLinesOnXZPlane.Lines(Iz).Pt1 = Pts(n1)
            IntersectionLinesOnXZPlane.Lines(Iz).Pt2 = Pts(n2)
        Next Iz
    End Function
    Public Function IntersectionPointsOnXZPlane() As sGMPoints
        'get intersection points of a plane normal to Y axis at Y=0
        Dim InLine As New sGMLine
        Dim ICount As Integer
        Dim s As Double
        Dim x As Double
        Dim z As Double
        Dim outIntPts As New sGMPoints(0)
        Dim nIntPt As Integer
        Dim nPointz As Integer
        Dim nExtrude As Integer
        Dim IsCoplanar As Boolean
        Dim y0 As Double = 0
        'get the points on model
        nPointz = Points.Count
        ' ReDim Preserve below allocates a new array, so this reference still points at the
        ' caller's unchanged array when it is restored.
        Dim OrigPts() As sGMPoint = Points.Points
        ' This appends a closing point to the area's own array for the loop. The original array
        ' is put back before returning.
        If Points.Points(1).DistanceFromPoint(Points.Points(nPointz)) > cApp.Tol.PointMerge Then
            'first and last point are different so add a dup point
            nPointz = nPointz + 1
            ReDim Preserve Points.Points(0 To nPointz)
            Points.Points(nPointz) = Points.Points(1)
        End If
        ' An edge is used when its ends lie on opposite sides of Y = 0 or touch it, and edges
        ' whose Y rise is within PointMerge are skipped, so an edge lying in the plane adds
        ' nothing. Example: corners (X,Y) (-1,-1),(1,-1),(1,1),(-1,1) give a crossing at X 1
        ' tagged Up on edge 2-3 and one at X -1 tagged Dn on the added closing edge.
        For ICount = 1 To nPointz - 1
            'get an intersection segment
            If (Points.Points(ICount).Y >= y0 And Points.Points(ICount + 1).Y <= y0) _
            Or (Points.Points(ICount + 1).Y >= y0 And Points.Points(ICount).Y <= y0) Then
                InLine.Pt1 = Points.Points(ICount)
                InLine.Pt2 = Points.Points(ICount + 1)
                s = (InLine.Pt2.Y - InLine.Pt1.Y)
                If Abs(s) > cApp.Tol.PointMerge Then
                    'add intersection to list
                    x = InLine.GetXForY(0)
                    z = InLine.GetZForY(0)
                    nIntPt = nIntPt + 1
                    ReDim Preserve outIntPts.Points(0 To nIntPt)
                    outIntPts.Points(nIntPt) = New sGMPoint(x, 0, z)
                    'mark it as up if the line direction is up
                    If Points.Points(ICount).Y < Points.Points(ICount + 1).Y Then
                        outIntPts.Points(nIntPt).Tag = "Up"
                    Else
                        outIntPts.Points(nIntPt).Tag = "Dn"
                    End If
                End If
            End If
        Next ICount
        'remove duplicate points
        outIntPts.RemoveDuplicates(cApp.Tol.PointMerge)
        Points.Points = OrigPts
        Return outIntPts
    End Function
    Public Function ClipByPlane(ByVal inPlane As sPlane, ByVal outAreas As sGMAreas, Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Public Function ClipByRayXY(ByVal inLine As sGMLine, ByVal outAreas As sGMAreas, Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Public Function ClipByXAxis(ByVal outAreas As sGMAreas, Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    ''' <summary>
    ''' Splits the outline at the X = 0 plane: each vertex with model X of zero or more joins PU,
    ''' later tagged Out, the rest join PD, tagged In, and each edge crossing X = 0 strictly adds
    ''' its crossing point to both lists in edge order. A vertex exactly at X = 0 goes to PU only,
    ''' and a touching edge adds no crossing.
    ''' </summary>
    Public Function ClipByYAxis(Optional ByVal inGetUpper As Boolean = True) As sGMArea()
        Dim i1, n1 As Integer
        Dim i2, n2 As Double
        'Returns a list of split areas
        i2 = 0
        Dim PU(), PD() As sGMPoint

        n1 = Points.Count
        For i1 = 1 To n1
            Dim AL As New sGMLine
            Dim P As New sGMPoint
            Dim IP0 As Double
            Dim IP1 As Double
            'gets the edge
            If i1 = n1 Then
                AL.Pt1 = Points(i1)
                AL.Pt2 = Points(0 + 1)
            Else
                AL.Pt1 = Points(i1)
                AL.Pt2 = Points(i1 + 1)
            End If
            ' Y0 and Y1 hold the edge's model X values here, and are reused for distances further
            ' down.
            Dim Y0 = AL.Pt1.Model.X
            Dim Y1 = AL.Pt2.Model.X
            If Y0 >= 0 Then
                'upper point
                i2 = i2 + 1
                ReDim Preserve PU(0 To i2)
                PU(i2) = Points(i1)
            Else
                'lower point
                n2 = n2 + 1
                ReDim Preserve PD(0 To n2)
                PD(n2) = Points(i1)
            End If
            'handles intersections
            If Y0 > 0 And Y1 < 0 Or Y1 > 0 And Y0 < 0 Then
                'find X=0 point
                P.Model.X = 0
                ' Z at X = 0 by linear interpolation: from X -1, Z 0 to X 1, Z 2 it gives 0 -
                ' (-1/2)*2 = 1.
                P.Model.Z = AL.Pt1.Model.Z - (Y0 / (Y1 - Y0)) * (AL.Pt2.Model.Z - AL.Pt1.Model.Z)
                ' Y is interpolated by the fraction of the edge's XZ length reached at the
                ' crossing; in the example that is sqrt 2 over 2 sqrt 2, so Y lands midway.
                Y0 = Sqrt((P.Model.X - AL.Pt1.Model.X) ^ 2 + (P.Model.Z - AL.Pt1.Model.Z) ^ 2)
                Y1 = Sqrt((AL.Pt2.Model.X - AL.Pt1.Model.X) ^ 2 + (AL.Pt2.Model.Z - AL.Pt1.Model.Z) ^ 2)
                If Y1 > 0 Then
                    'this is the fraction of the line of intersection
                    Y0 = Y0 / Y1
                    P.Model.Y = AL.Pt1.Model.Y + Y0 * (AL.Pt2.Model.Y - AL.Pt1.Model.Y)
                Else
                    P.Model.Y = AL.Pt1.Model.Y
                End If
                'add the point to both areas
                i2 = i2 + 1
                ReDim Preserve PU(0 To i2)
                PU(i2) = P
                n2 = n2 + 1
                ReDim Preserve PD(0 To n2)
                PD(n2) = P
            End If
        Next i1
        'create the Meshes
        Dim Meshes() As sGMArea
        Dim i As Integer
        i = 0
        ' Trace: model (X,Z) corners (-1,0),(1,0),(1,2),(-1,2) give PU = crossing at Z 0, (1,0),
        ' (1,2), crossing at Z 2, and PD = (-1,0), crossing at Z 0, crossing at Z 2, (-1,2), so
        ' two four-point areas result. Meshes starts at index 1, leaving slot 0 default.
        If i2 > 0 Then
            i = i + 1
            ReDim Preserve Meshes(0 To i)
            Meshes(i).Points.Points = PU
            Meshes(i).Tag = "Out"
        End If
        If n2 > 0 Then
            i = i + 1
            ReDim Preserve Meshes(0 To i)
            Meshes(i).Points.Points = PD
            Meshes(i).Tag = "In"
        End If
        Return FixMeshToMakeQuads(Meshes)
    End Function

    ''' <summary>
    ''' Pads or splits areas toward four point slots: fewer than three points are tagged Delete and
    ''' padded with copies of point 2, three points gain a repeat of point 3, and five or six points
    ''' keep their first four while a new area appended at the end takes point 1, point 4 and the
    ''' rest. Four points, or seven and more, pass unchanged. Index 0 of inMesh is skipped.
    ''' </summary>
    Private Function FixMeshToMakeQuads(ByVal inMesh() As sGMArea) As sGMArea()
        Dim TempA As sGMArea
        Dim TempQ() As sGMPoint
        Dim NT As String
        Dim i1, i2 As Long
        Dim N1 As Long = UBound(inMesh)
        Dim NQ As Long = 4
        ' The For limit is read once, so areas appended inside the loop are not revisited.
        For i1 = 1 To N1
            i2 = inMesh(i1).Points.Count
            Select Case i2
                Case Is < 3
                    'this is invalid; delete this
                    'create an invalid item
                    inMesh(i1).Tag = "Delete"
                    ReDim Preserve inMesh(i1).Points.Points(0 To NQ)
                    inMesh(i1).Points.Points(3) = inMesh(i1).Points.Points(2)
                    inMesh(i1).Points.Points(4) = inMesh(i1).Points.Points(2)

                Case Is = 3
                    'stay it is fine, just resize to 4
                    ReDim Preserve inMesh(i1).Points.Points(0 To NQ)
                    inMesh(i1).Points.Points(NQ) = inMesh(i1).Points.Points(3)

                Case Is = 5
                    ' TempQ keeps the full point list because ReDim Preserve below allocates a
                    ' shorter array for the area.
                    TempQ = inMesh(i1).Points.Points
                    ReDim Preserve inMesh(i1).Points.Points(0 To NQ)
                    NT = inMesh(i1).Tag
                    N1 = N1 + 1
                    ReDim Preserve inMesh(0 To N1)
                    ' Five points give the extra area (1,4,5,5), a triangle stored with a repeated
                    ' last slot.
                    With inMesh(N1)
                        ReDim .Points.Points(0 To NQ)
                        .Points.Points(1) = TempQ(1)
                        .Points.Points(2) = TempQ(4)
                        .Points.Points(3) = TempQ(5)
                        .Points.Points(4) = TempQ(5)
                        .Tag = inMesh(i1).Tag
                    End With
                Case Is = 6
                    'save the Q
                    TempQ = inMesh(i1).Points.Points
                    ReDim Preserve inMesh(i1).Points.Points(0 To NQ)
                    NT = inMesh(i1).Tag
                    N1 = N1 + 1
                    ReDim Preserve inMesh(0 To N1)
                    ' Fan split: a hexagon 1..6 becomes areas 1-2-3-4 and 1-4-5-6 sharing the
                    ' diagonal 1-4.
                    With inMesh(N1)
                        ReDim .Points.Points(0 To NQ)
                        .Points.Points(1) = TempQ(1)
                        .Points.Points(2) = TempQ(4)
                        .Points.Points(3) = TempQ(5)
                        .Points.Points(4) = TempQ(6)
                        .Tag = inMesh(i1).Tag
                    End With
            End Select
        Next i1
        Return inMesh
    End Function
    Public Function ClipByZAxis(ByVal outAreas As sGMAreas, Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Public Function ClipByAreaXY(ByVal inArea As sGMArea, ByVal outAreas As sGMAreas, Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        'writes this object to XML file
        'returns true on success, false on failures
        Dim N2 As Integer
        ' Writes nothing when the area has no points. Only the names, the point count and each
        ' point's model coordinates go out; flags, Thickness, Weight, draw and texture data are
        ' not written.
        Dim N1 As Integer = Points.Count
        If N1 > 0 Then
            With inFile
                ' VB's = treats a Nothing string as equal to an empty one, so an unset tag also
                ' falls back to GMArea.
                If XMLTag = "" Then XMLTag = "GMArea"
                .WriteNodeStart(XMLTag, inTabs)
                .WriteValueLine("IDName", IDName, inTabs + 1)
                .WriteValueLine("DispTag", DispTag, inTabs + 1)
                .WriteValueLine("MemberTag", MembTag, inTabs + 1)
                .WriteValueLine("PointCount", N1.ToString, inTabs + 1)
                For N2 = 1 To N1
                    Points(N2).Model.WriteToXML(inFile, inTabs + 1)
                Next N2
                .WriteNodeEnd(XMLTag, inTabs)
            End With
        End If
    End Function

End Structure

' Holds value-type collections of geometry and passes each operation down a chain of containers:
' prism lists, prisms, solid lists, solids, face lists and finally each sGMArea. A prism holds a
' centre line CLine, two faces and solids. A solid holds one face list. Every array is sized with
' ReDim X(n) and used from index 1, so slot 0 is unused and Count is the upper bound. Because
' these are structures, the loops change elements in place through array slots, while the Item
' getters hand out copies. SelectAtPoint2D reads each point's Proj coordinates, so those must be
' filled before it is called.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
''' <summary>
''' A growable list of areas with its own name, tag and params; Areas is Nothing until the
''' constructor, AddAreas or MergeTogetherInXY gives it an array.
''' </summary>
Public Structure sGMAreas
	Dim IDName As String
	Dim Areas() As sGMArea
	Dim Tag As String
	Dim Params As sObjParams
	Dim XMLTag As String
	Public Sub New(ByVal inCount As Integer) 'this is constructor
		' ReDim Areas(inCount) makes inCount + 1 slots, so New sGMAreas(6) gives indices 0 to 6
		' with six usable areas; XMLTag, the node name WriteToXML uses, is set only here.
		ReDim Areas(inCount)
        XMLTag = "GMAreas"
	End Sub
	''' <summary>Count the number of areas in this collection</summary>
    Public Function Count() As Integer
		If Areas Is Nothing Then
			Count = 0
        Else
            ' Slot 0 is unused, so the upper bound is the count: an array from New sGMAreas(3) has
            ' upper bound 3 and Count 3.
            Count = Areas.GetUpperBound(0)
        End If
    End Function
    ''' <summary>
    ''' Get returns a copy of the stored structure, so changing a member on the result does not
    ''' touch Areas; the changed copy has to be assigned back through Set.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sGMArea
        Get
            Item = Areas(Index)
        End Get
        Set(ByVal value As sGMArea)
            Areas(Index) = value
        End Set
    End Property
    Public Function Duplicate() As sGMAreas
        ' Copying Me copies the fields but leaves Duplicate.Areas pointing at the same array,
        ' which is why it is ReDimmed to a new one before each area is duplicated into it; slot 0
        ' of the copy stays default.
        Duplicate = Me
        If Areas IsNot Nothing Then
            Dim cnt = Areas.GetUpperBound(0)
            ReDim Duplicate.Areas(cnt)
            For i As Integer = 1 To cnt
                Duplicate.Areas(i) = Areas(i).Duplicate
            Next
        End If
    End Function
    Public Sub AddAreas(ByVal inAr() As sGMArea)
        Dim c As Integer
        Dim i1 As Integer, i2 As Integer
        ' The upper bound of inAr is read as its count because inAr is taken to be 1-based like
        ' Areas; inAr(0) is never copied.
        c = inAr.GetUpperBound(0)
        If Areas Is Nothing Then
            ReDim Areas(c)
            i1 = 0
        Else
            i1 = Areas.GetUpperBound(0)
            ' Example: with upper bound 3 here and c = 2, Areas grows to 5 keeping entries 1 to 3,
            ' and the loop puts inAr(1) and inAr(2) into slots 4 and 5.
            ReDim Preserve Areas(i1 + c)
        End If
        For i2 = 1 To c
            Areas(i1 + i2) = inAr(i2)
        Next
    End Sub
    Public Sub AddAreas(ByVal inArs As sGMAreas)
        Dim c As Integer
        Dim i1 As Integer, i2 As Integer
        c = inArs.Count
        ' An empty source leaves Areas as it is, even when it is Nothing.
        If c > 0 Then
            If Areas Is Nothing Then
                ReDim Areas(c)
                i1 = 0
            Else
                i1 = Areas.GetUpperBound(0)
                ReDim Preserve Areas(i1 + c)
            End If
            For i2 = 1 To c
                ' inArs(i2) goes through the default Item property, so each area is copied by
                ' value without a Duplicate call.
                Areas(i1 + i2) = inArs(i2)
            Next
        End If
    End Sub
    Public Sub AssignDispTag(ByVal inTag As String)
        Dim i As Integer
        For i = 1 To Count()
            Areas(i).DispTag = inTag
        Next
    End Sub
    Public Function ToPolygon2D(Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model) As sPolygons2D
        Dim i As Integer
        ' The polygon list gets the same size and 1-based layout, so polygon i comes from area i,
        ' and areas that are not Alive are converted too.
        ToPolygon2D = New sPolygons2D(Count)
        For i = 1 To Count()
            ToPolygon2D.Polygons(i) = Areas(i).ToPolygon2D
        Next i
    End Function
	'plus translate all points in the collection
	Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                ' Calling Move on the array element changes the stored area in place; a Nothing
                ' array makes the call a no-op.
                Areas(i).Move(inDx, inDy, inDz)
            Next i
        End If
    End Sub
	'plus scale the nodes and degree of each
	Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                Areas(i).Scale(inDx, inDy, inDz)
            Next i
        End If
    End Sub
	'Rotates in XY about the Z axis
    Public Function RotateAboutZ(ByRef inAng As Double)
        Dim vc, vs As Double
        ' The angle is taken in degrees and converted; cos and sin are computed once and the same
        ' pair goes to every area, so inAng = 90 gives vc near 0 and vs = 1.
        vc = System.Math.Cos(cApp.DegToRadDouble(inAng))
        vs = Math.Sin(cApp.DegToRadDouble(inAng))
        For i As Integer = 1 To Count()
            Areas(i).RotateAboutZ(vc, vs)
        Next i
    End Function
	'rotate about a correctly LEFT HANDED positive Z axis at point
	Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        ' CX and CY are forwarded unchanged to each area's two-argument RotateAboutZ; no
        ' trigonometry is done at this level.
        For i As Integer = 1 To Count()
            Areas(i).RotateAboutZ(CX, CY)
        Next i
    End Function
	Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                ' Areas with Alive False are skipped, so they never affect inBound; inBound is
                ' ByRef and passed to each live area, so one bound can be carried through several
                ' collections.
                If Areas(i).Alive Then
                    Areas(i).UpdateBounds3D(inBound, CoordType)
                End If
            Next i
        End If
    End Sub
	''' <summary>
	''' CoordType defaults to Projected here but to Model in UpdateBounds3D.
	''' </summary>
	Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected) 'Model or Projected
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                If Areas(i).Alive Then
                    Areas(i).UpdateBounds2D(inBound, CoordType)
                End If
            Next i
        End If
    End Sub
	Public Sub CopyModelToProj()
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                Areas(i).CopyModelToProj()
            Next i
        End If
    End Sub
	Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer, c As Integer
        If Areas IsNot Nothing Then
            c = Areas.GetUpperBound(0)
            For i = 1 To c
                Areas(i).TransformByMatrix(inMat)
            Next
        End If
    End Function
	Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer, c As Integer
        If Areas IsNot Nothing Then
            c = Areas.GetUpperBound(0)
            For i = 1 To c
                Areas(i).ProjectByMatrix(inMat)
            Next i
        End If
    End Function
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        For i As Integer = 1 To Count()
            Areas(i).RenderOnOGL(inViewer)
        Next i
    End Function
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        Dim i As Integer, c As Integer
        If Areas IsNot Nothing Then
            c = Areas.GetUpperBound(0)
            For i = 1 To c
                ' An area is drawn only when both Alive and DrawProps.Visible are true, and And
                ' evaluates both operands; DrawInvisible is passed on but does not bypass this
                ' check.
                If Areas(i).Alive And Areas(i).DrawProps.Visible Then
                    Areas(i).Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
                End If
            Next i
        End If
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMAreas
        Dim RetVal As Boolean
        Dim i1 As Integer, c As Integer
        Dim i2 As Integer, l As Integer
        Dim pc As Integer = 0
        ' pr starts with only slot 0 and grows by one per hit, so its Count equals the number of
        ' areas that contain the point.
        Dim pr As New sGMAreas
        Dim gp As PointF()
        Dim gx As New GraphicsPath
        ' The polygon and the test point are multiplied by the same factor of 20 before conversion
        ' to Single, so the geometry of the test is unchanged: a point (1.5, 2) is tested as (30,
        ' 40) against corners scaled the same way.
        Dim ts As Double = 20.0
        ReDim pr.Areas(pc)
        If Areas IsNot Nothing Then
            c = Areas.GetUpperBound(0)
            For i1 = 1 To c
                ' One GraphicsPath is reused, and Reset clears the previous area's polygon so each
                ' test sees only one area.
                gx.Reset()
                l = Areas(i1).Points.Count()
                ReDim gp(l - 1)
                For i2 = 1 To l
                    ' Points are 1-based but PointF arrays are 0-based, hence the i2 - 1 shift;
                    ' only Proj coordinates are read, never Model.
                    gp(i2 - 1).X = Areas(i1).Points(i2).Proj.X * ts
                    gp(i2 - 1).Y = Areas(i1).Points(i2).Proj.Y * ts
                Next i2
                gx.AddPolygon(gp)
                ' IsVisible tests the point against the filled interior of the path under the
                ' path's fill mode.
                RetVal = gx.IsVisible(CSng(inXp * ts), CSng(inYp * ts))
                If RetVal Then
                    ' Selected is set on this collection's own element in place before the element
                    ' is copied into pr, so both the stored area and the returned copy carry the
                    ' mark.
                    Areas(i1).Selected = True
                    pc += 1
                    ReDim Preserve pr.Areas(pc)
                    pr.Areas(pc) = Areas(i1)
                End If
            Next i1
        End If
        ' Dispose releases the GDI+ path; it is reached only when the loop completes without an
        ' exception.
        gx.Dispose()
        SelectAtPoint2D = pr
    End Function
	Public Sub ClearSelection()
        Dim i As Integer
        If Areas IsNot Nothing Then
            For i = 1 To Areas.GetUpperBound(0)
                Areas(i).Selected = False
            Next i
        End If
    End Sub
    Public Function GetUniquePoints() As sGMPoints
        Dim c As Integer
        c = Count()
        For i As Integer = 1 To c
            ' Every area's points are appended in area order, then RemoveDuplicates runs once over
            ' the whole list with cApp.Tol.PointMerge as its tolerance.
            GetUniquePoints.Add(Areas(i).Points)
        Next
        GetUniquePoints.RemoveDuplicates(cApp.Tol.PointMerge)
    End Function
    Public Function GetLines() As sGMLines
        GetLines = New sGMLines
        Dim c As Integer = Count()
        For i1 As Integer = 1 To c
            ' Each area's lines are appended in area order onto one new list.
            GetLines.AddLines(Areas(i1).GetLines.Lines)
        Next i1
    End Function
    Public Function MergeTogetherInXY() As sGMAreas
        ' Works on the XY polygons of the areas: the merged polygons replace this collection's own
        ' Areas, while the returned collection holds only the boundary paths of the merged result.
        Dim pns As sPolygons2D = ToPolygon2D()
        pns.Merge()
        Dim bpns As sPolygons2D = pns.GetBoundaryPaths()
        Dim al As Integer = pns.Count()
        ' ReDim without Preserve drops the old areas; the new elements start at default values and
        ' get only what FromPolygon2D sets.
        ReDim Areas(al)
        For i As Integer = 1 To al
            Areas(i).FromPolygon2D(pns(i))
        Next
        al = bpns.Count
        ' The result is a new collection sized to the boundary count and does not share its array
        ' with Areas.
        MergeTogetherInXY = New sGMAreas(al)
        For i As Integer = 1 To al
            MergeTogetherInXY.Areas(i).FromPolygon2D(bpns(i))
        Next

    End Function
	Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer, c As Integer
        c = Count()
        With inFile
            ' With inTabs = 1 the start and end tags sit at tab 1 while AreaCount and each area
            ' start at tab 2; AreaCount is the Count value taken before the loop.
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("AreaCount", c.ToString, inTabs + 1)
            For i = 1 To c
                Areas(i).WriteToXML(inFile, inTabs + 1)
            Next i
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
End Structure
''' <summary>
''' A solid is one face collection plus display, weighting and selection fields; most geometry calls
''' pass straight through to Faces.
''' </summary>
Public Structure sGMSolid
	Dim IDName As String
	Dim Faces As sGMAreas
	Dim MembTag As String
	Dim DispTag As String
	Dim TopOrder As Integer
	Dim Alive As Boolean
	Dim Selected As Boolean
	Dim DrawProps As sDrawProperties
	Dim Factor As Double
	Dim Weight As Double
	Dim Tag As String
	Public Function Duplicate() As sGMSolid
		Duplicate = Me
		' Copying Me leaves Faces sharing its array with the original, so Faces is replaced by its
		' own deep duplicate.
		Duplicate.Faces = Faces.Duplicate()
	End Function
	'plus translate all points in the collection
	Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Faces.Move(inDx, inDy, inDz)
    End Sub
	'plus scale the nodes and degree of each
	Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Faces.Scale(inDx, inDy, inDz)
    End Sub
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        Faces.RotateAboutZ(CX, CY)
    End Function
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Faces.UpdateBounds3D(inBound, CoordType)
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected) 'Model or Projected
        Faces.UpdateBounds2D(inBound, CoordType)
    End Sub
    Public Sub CopyModelToProj()
        Faces.CopyModelToProj()
    End Sub
	Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Faces.TransformByMatrix(inMat)
    End Function
	Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Faces.ProjectByMatrix(inMat)
    End Function
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        ' The whole solid and its DrawProps go to the viewer in one call rather than face by face.
        inViewer.RenderSolid(Me, DrawProps)
    End Function
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        ' Each face is still checked against its own Alive and Visible flags inside
        ' sGMAreas.Draw2D, while the solid's own flags are checked by sGMSolids.Draw2D.
        Faces.Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMAreas
        ' The hit test runs on the faces, so it marks faces as Selected rather than this solid's
        ' own Selected field.
        SelectAtPoint2D = Faces.SelectAtPoint2D(inXp, inYp)
    End Function
	Public Sub ClearSelection()
        Faces.ClearSelection()
    End Sub
    ''' <summary>
    ''' A face through the given model points (x, y, z triples), alive.
    ''' </summary>
    Private Shared Function MakeFace(ByVal ParamArray inXYZ() As Double) As sGMArea
        ' n counts whole triples by integer division: 12 values give upper bound 11, so n = (11 +
        ' 1) \ 3 = 4, and one or two trailing values would be ignored.
        Dim n As Integer = (inXYZ.GetUpperBound(0) + 1) \ 3
        Dim oFace As New sGMArea
        oFace.Points = New sGMPoints(n)
        For i As Integer = 1 To n
            ' Point i takes values 3i - 3 to 3i - 1, so i = 1 reads indices 0, 1 and 2 and i = 4
            ' reads 9, 10 and 11; points fill slots 1 to n to match the 1-based lists.
            oFace.Points.Points(i) = New sGMPoint(inXYZ(3 * i - 3), inXYZ(3 * i - 2), inXYZ(3 * i - 1))
        Next
        oFace.Alive = True
        Return oFace
    End Function

    ''' <summary>
    ''' The unit cube about the origin (-0.5 to 0.5 on each axis), six faces each running
    ''' counter-clockwise seen from outside.
    ''' </summary>
    Public Sub MakeCube()
        Dim h As Double = 0.5
        ' Faces is replaced, not added to, and the slots are filled in this order: Z = -h, Z = +h,
        ' Y = -h, X = +h, Y = +h, X = -h.
        Faces = New sGMAreas(6)
        Faces.Areas(1) = MakeFace(-h, -h, -h, -h, h, -h, h, h, -h, h, -h, -h)
        Faces.Areas(2) = MakeFace(-h, -h, h, h, -h, h, h, h, h, -h, h, h)
        Faces.Areas(3) = MakeFace(-h, -h, -h, h, -h, -h, h, -h, h, -h, -h, h)
        Faces.Areas(4) = MakeFace(h, -h, -h, h, h, -h, h, h, h, h, -h, h)
        Faces.Areas(5) = MakeFace(h, h, -h, -h, h, -h, -h, h, h, h, h, h)
        Faces.Areas(6) = MakeFace(-h, h, -h, -h, -h, -h, -h, -h, h, -h, h, h)
        Alive = True
    End Sub

    ''' <summary>
    ''' A cone cut square to its axis: radius 1 at Z = -0.5 and inTopRadius at Z = 0.5, its round
    ''' made of inSides flat sides (3 at least), with both end faces.
    ''' </summary>
    Public Sub MakeCone(ByVal inTopRadius As Double, ByVal inSides As Integer)
        ' Values below 3 are raised to 3, and the list then holds inSides + 2 faces: sides first,
        ' then bottom, then top.
        If inSides < 3 Then inSides = 3
        Faces = New sGMAreas(inSides + 2)
        Dim oBot As New sGMArea
        Dim oTop As New sGMArea
        oBot.Points = New sGMPoints(inSides)
        oTop.Points = New sGMPoints(inSides)
        For i As Integer = 1 To inSides
            ' Side i runs from angle a1 to a2. With inSides = 4 and i = 1, a1 = 0 and a2 = π/2,
            ' giving bottom corners (1, 0, -0.5) and (0, 1, -0.5) and top corners (0, r, 0.5) and
            ' (r, 0, 0.5) for r = inTopRadius.
            Dim a1 As Double = 2 * Math.PI * (i - 1) / inSides
            Dim a2 As Double = 2 * Math.PI * i / inSides
            Faces.Areas(i) = MakeFace(Math.Cos(a1), Math.Sin(a1), -0.5, Math.Cos(a2), Math.Sin(a2), -0.5, _
                                      inTopRadius * Math.Cos(a2), inTopRadius * Math.Sin(a2), 0.5, _
                                      inTopRadius * Math.Cos(a1), inTopRadius * Math.Sin(a1), 0.5)
            ' The bottom ring is filled back to front, so the point at angle 0 lands in slot
            ' inSides and its order runs opposite to the top ring. With inTopRadius = 0, every top
            ' point lies at (0, 0, 0.5).
            oBot.Points.Points(inSides - i + 1) = New sGMPoint(Math.Cos(a1), Math.Sin(a1), -0.5)
            oTop.Points.Points(i) = New sGMPoint(inTopRadius * Math.Cos(a1), inTopRadius * Math.Sin(a1), 0.5)
        Next
        oBot.Alive = True
        oTop.Alive = True
        Faces.Areas(inSides + 1) = oBot
        Faces.Areas(inSides + 2) = oTop
        Alive = True
    End Sub

    ''' <summary>
    ''' A pyramid on a unit square base about the origin in the XY plane, its tip at (0, 0, 1):
    ''' the base and four triangles.
    ''' </summary>
    Public Sub MakePyramid()
        Dim h As Double = 0.5
        ' Faces is replaced with five slots: the square base at Z = 0 first, then one triangle per
        ' base edge.
        Faces = New sGMAreas(5)
        Faces.Areas(1) = MakeFace(-h, -h, 0, -h, h, 0, h, h, 0, h, -h, 0)
        ' Each triangle walks its base edge opposite to the base face's direction: the base runs
        ' (-h, -h), (-h, h), (h, h), (h, -h), so its edge from (h, -h) to (-h, -h) appears here as
        ' (-h, -h) to (h, -h), followed by the tip.
        Faces.Areas(2) = MakeFace(-h, -h, 0, h, -h, 0, 0, 0, 1)
        Faces.Areas(3) = MakeFace(h, -h, 0, h, h, 0, 0, 0, 1)
        Faces.Areas(4) = MakeFace(h, h, 0, -h, h, 0, 0, 0, 1)
        Faces.Areas(5) = MakeFace(-h, h, 0, -h, -h, 0, 0, 0, 1)
        Alive = True
    End Sub

    Public Function WriteToXML(ByVal inFileNo As Integer, ByVal inIndent As String) As Boolean
    End Function
End Structure
''' <summary>
''' A growable list of solids with the same 1-based slot layout as sGMAreas.
''' </summary>
Public Structure sGMSolids
	Dim IDName As String
	Dim Solids() As sGMSolid
	Public Sub New(ByVal inCount As Integer) 'this is constructor
		ReDim Solids(inCount)
	End Sub
	Public Function Count() As Integer
		If Not (Solids Is Nothing) Then
			Count = Solids.GetUpperBound(0)
		Else
			Count = 0
		End If
    End Function
    Default Public Property Item(ByVal Index As Integer) As sGMSolid
        Get
            Item = Solids(Index)
        End Get
        Set(ByVal value As sGMSolid)
            Solids(Index) = value
        End Set
    End Property
    Public Function Duplicate() As sGMSolids
        Duplicate = Me
        ' When Solids is Nothing, Count is 0 and the copy gets a new array holding only slot 0, so
        ' the copy's array is no longer Nothing.
        Dim cnt = Count()
        ReDim Duplicate.Solids(cnt)
        For i As Integer = 1 To cnt
            Duplicate.Solids(i) = Solids(i).Duplicate
        Next
    End Function
    Public Sub AddSolids(ByVal inAr() As sGMSolid)
        Dim c As Integer
        Dim i1 As Integer, i2 As Integer
        c = inAr.GetUpperBound(0)
        ' Count is 0 when Solids is Nothing, and ReDim Preserve on a Nothing array makes a new
        ' one, so appending works without the constructor; adding 2 solids to 3 gives upper bound
        ' 5.
        i1 = Count()
        ReDim Preserve Solids(i1 + c)
        For i2 = 1 To c
            Solids(i1 + i2) = inAr(i2)
        Next
    End Sub
	'plus translate all points in the collection
	Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Solids(i).Move(inDx, inDy, inDz)
        Next i
    End Sub
	'plus scale the nodes and degree of each
	Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Solids(i).Scale(inDx, inDy, inDz)
        Next i
    End Sub
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        For i As Integer = 1 To Count()
            Solids(i).RotateAboutZ(CX, CY)
        Next i
    End Function
	Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            ' Solids with Alive False are skipped, and inBound is passed on ByRef so it
            ' accumulates across them.
            If Solids(i).Alive Then
                Solids(i).UpdateBounds3D(inBound, CoordType)
            End If
        Next i
    End Sub
	Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected) 'Model or Projected
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            If Solids(i).Alive Then
                Solids(i).UpdateBounds2D(inBound, CoordType)
            End If
        Next i
    End Sub
	Public Sub CopyModelToProj()
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Solids(i).CopyModelToProj()
        Next i
    End Sub
	Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Solids(i).TransformByMatrix(inMat)
        Next i
    End Function
	Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Solids(i).ProjectByMatrix(inMat)
        Next i
    End Function
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        For i As Integer = 1 To Count()
            Solids(i).RenderOnOGL(inViewer)
        Next i
    End Function
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Solids.GetUpperBound(0)
        For i = 1 To c
            ' A solid is drawn only when both Alive and DrawProps.Visible are true.
            If Solids(i).Alive And Solids(i).DrawProps.Visible Then
                Solids(i).Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
            End If
        Next i
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMAreas
    End Function
    Public Sub ClearSelection()
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            ' Only each solid's own Selected field is cleared here; face flags are reset through
            ' sGMSolid.ClearSelection.
            Solids(i).Selected = False
        Next i
    End Sub
End Structure
''' <summary>
''' A prism is a centre line CLine, two faces and a list of solids. Move, Scale, RotateAboutZ, the
''' bounds, copy, transform and project calls go to CLine and Solids.
''' </summary>
Public Structure sGMPrism
    Dim IDName As String
    Dim CLine As sGMLine
    Dim Face1 As sGMAreas
    Dim Face2 As sGMAreas
    Dim Solids As sGMSolids
    Dim Factor As Double
    Dim DrawProps As sDrawProperties
    Dim MembTag As String
    Dim DispTag As String
    Dim Alive As Boolean
    Dim Selected As Boolean
    Dim Tag As String
    ''' <summary>
    ''' Face1, Face2, CLine and Solids are deep-copied. The remaining fields come from
    ''' the assignment above as they stand.
    ''' </summary>
    Public Function Duplicate() As sGMPrism
        Duplicate = Me
        Duplicate.Face1 = Face1.Duplicate()
        Duplicate.Face2 = Face2.Duplicate()
        Duplicate.CLine = CLine.Duplicate()
        Duplicate.Solids = Solids.Duplicate()
    End Function
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        CLine.Move(inDx, inDy, inDz)
        Solids.Move(inDx, inDy, inDz)
    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        CLine.Scale(inDx, inDy, inDz)
        Solids.Scale(inDx, inDy, inDz)
    End Sub
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        CLine.RotateAboutZ(CX, CY)
        Solids.RotateAboutZ(CX, CY)
    End Function
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        CLine.UpdateBounds3D(inBound, CoordType)
        Solids.UpdateBounds3D(inBound, CoordType)
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected) 'Model or Projected
        CLine.UpdateBounds2D(inBound, CoordType)
        Solids.UpdateBounds2D(inBound, CoordType)
    End Sub
    Public Sub CopyModelToProj()
        CLine.CopyModelToProj()
        Solids.CopyModelToProj()
    End Sub
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        CLine.TransformByMatrix(inMat)
        Solids.TransformByMatrix(inMat)
    End Function
	Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        CLine.ProjectByMatrix(inMat)
        Solids.ProjectByMatrix(inMat)
    End Function
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        ' Only the solids are rendered through OpenGL; CLine appears only in Draw2D.
        Solids.RenderOnOGL(inViewer)
    End Function
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        ' The centre line is drawn before the solids, so the solids are painted over it;
        ' DrawInvisible is not passed to it.
        CLine.Draw2D(inPaper, inViewer, SetDrawProps)
        Solids.Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMAreas
        SelectAtPoint2D = Solids.SelectAtPoint2D(inXp, inYp)
    End Function
    Public Sub ClearSelection()
        Solids.ClearSelection()
    End Sub
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            ' With inTabs = 0, Face1 and Face2 sit at tab 1 and their Polygon nodes at tab 2,
            ' while Pt1 and Pt2 sit at tab 2 inside CLine at tab 1; the end points come from Model
            ' coordinates.
            .WriteNodeStart("Prism", inTabs)
            WriteFaceToXML(Face1, "Face1", inFile, inTabs + 1)
            WriteFaceToXML(Face2, "Face2", inFile, inTabs + 1)
            .WriteNodeStart("CLine", inTabs + 1)
            .WriteAttributeLine("Pt1", inTabs + 2, "X", CLine.Pt1.Model.X, "Y", CLine.Pt1.Model.Y, "Z", CLine.Pt1.Model.Z)
            .WriteAttributeLine("Pt2", inTabs + 2, "X", CLine.Pt2.Model.X, "Y", CLine.Pt2.Model.Y, "Z", CLine.Pt2.Model.Z)
            .WriteNodeEnd("CLine", inTabs + 1)
            .WriteNodeEnd("Prism", inTabs)
        End With
    End Function
    Private Function ReadFaceFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sGMAreas
        With inFile
            ' Reads line by line until end of file or a closing face tag; Option Compare Text
            ' makes these Select Case matches case-insensitive, so /face1 also ends the loop.
            While Not .EOF
                .ReadNextLine()
                Select Case .TagText
                    Case Is = "Polygon"
                        ' A Polygon node goes to mGeomModel.ReadPolygonFromXML, which reads
                        ' through /Polygon. If several appear, the last is returned; if none does,
                        ' the result is a default sGMAreas whose Areas is Nothing.
                        ReadFaceFromXML = mGeomModel.ReadPolygonFromXML(inFile, "/Polygon")
                    Case Is = "Position"
                    ' Position, Rotation and Normal lines are read past and discarded.
                    Case Is = "Rotation"
                    Case Is = "Normal"
                    ' Any of the three face end tags stops the read, so one reader serves Face1,
                    ' Face2 and plain Face blocks.
                    Case Is = "/Face1"
                        Exit While
                    Case Is = "/Face2"
                        Exit While
                    Case Is = "/Face"
                        Exit While
                End Select
            End While
        End With
    End Function
    Public Function WriteFaceToXML(ByVal inFace As sGMAreas, ByVal inTag As String, ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            ' The face collection is written as one Polygon node inside inTag, one tab deeper,
            ' which is the layout ReadFaceFromXML reads back.
            .WriteNodeStart(inTag, inTabs)
            mGeomModel.WritePolygonToXML(inFace, "Polygon", inFile, inTabs + 1)
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure
''' <summary>
''' A growable list of prisms with the same 1-based slot layout as the other lists; its array field
''' is Prisims.
''' </summary>
Public Structure sGMPrisms
    Dim IDName As String
    Dim Prisims() As sGMPrism
    Public Sub New(ByVal inCount As Integer) 'this is constructor
        ReDim Prisims(inCount)
    End Sub
    Public Function Count() As Integer
        If Prisims IsNot Nothing Then
            Count = Prisims.GetUpperBound(0)
        Else
            Count = 0
        End If
    End Function
    Default Public Property Item(ByVal Index As Integer) As sGMPrism
        Get
            Item = Prisims(Index)
        End Get
        Set(ByVal value As sGMPrism)
            Prisims(Index) = value
        End Set
    End Property
    Public Function Duplicate() As sGMPrisms
        Duplicate = Me
        Dim cnt = Count()
        ReDim Duplicate.Prisims(cnt)
        For i As Integer = 1 To cnt
            Duplicate.Prisims(i) = Prisims(i).Duplicate
        Next
    End Function
    Public Sub AddSolids(ByVal inAr() As sGMPrism)
        Dim c As Integer
        Dim i1 As Integer, i2 As Integer
        c = inAr.GetUpperBound(0)
        i1 = Count()
        ' Count is 0 when Prisims is Nothing, so the first append creates the array; inAr(0) is
        ' never copied.
        ReDim Preserve Prisims(i1 + c)
        For i2 = 1 To c
            Prisims(i1 + i2) = inAr(i2)
        Next
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Prisims(i).Move(inDx, inDy, inDz)
        Next i
    End Sub
    'plus scale the nodes and degree of each
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Prisims(i).Scale(inDx, inDy, inDz)
        Next i
    End Sub
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        For i As Integer = 1 To Count()
            Prisims(i).RotateAboutZ(CX, CY)
        Next i
    End Function
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            ' Prisms with Alive False are skipped, and inBound is passed on ByRef so it
            ' accumulates across them.
            If Prisims(i).Alive Then
                Prisims(i).UpdateBounds3D(inBound, CoordType)
            End If
        Next i
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected) 'Model or Projected
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            If Prisims(i).Alive Then
                Prisims(i).UpdateBounds2D(inBound, CoordType)
            End If
        Next i
    End Sub
    Public Sub CopyModelToProj()
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Prisims(i).CopyModelToProj()
        Next i
    End Sub
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Prisims(i).TransformByMatrix(inMat)
        Next i
    End Function
	Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            Prisims(i).ProjectByMatrix(inMat)
        Next i
    End Function
    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        For i As Integer = 1 To Count()
            Prisims(i).RenderOnOGL(inViewer)
        Next i
    End Function
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        Dim i As Integer
        Dim c As Integer
        c = Prisims.GetUpperBound(0)
        For i = 1 To c
            ' A prism is drawn only when both Alive and DrawProps.Visible are true.
            If Prisims(i).Alive And Prisims(i).DrawProps.Visible Then
                Prisims(i).Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
            End If
        Next i
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMAreas
    End Function
    Public Sub ClearSelection()
        Dim i As Integer
        Dim c As Integer
        c = Count()
        For i = 1 To c
            ' Only each prism's own Selected field is cleared; its solids are not visited.
            Prisims(i).Selected = False
        Next i
    End Sub
End Structure

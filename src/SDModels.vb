' Holds plan-view wall, column, slab-thickness and bar-slot data, and derives drawing geometry
' from it. Walls and columns first build a shape in their own local frame and then rotate and move
' it into plan. The elevation, section and support queries reuse those plan polygons after moving
' the query line's Pt1 to the origin and rotating the line onto +X, so X is distance along the
' line and Y is distance off it. The wall and column collections keep items from index 1, report
' the array's upper bound as Count and grow with ReDim Preserve. Each item writes itself as a
' tagged XML node and reads tags until its end tag; the collections write and read child nodes
' named RCWall or RCColumn, and Option Compare Text makes that string tag matching
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports XStorageDLL
Imports ZENLELIXGeometryDLL
Imports CSIVBFramesDLL
Imports CSINAControls

''' <summary>
''' Keeps slab outline polygons and thickness lines side by side; each transform is applied to both
''' parts so the lines stay on their polygons.
''' </summary>
Public Structure sSDSlabThicknessProfile
    Public IDName As String
    Public Polygons As sPolygons2D
    Public ThiknessLines As sLines2D
    Public Sub Move(ByVal inX As Double, ByVal inY As Double)
        Polygons.Move(inX, inY)
        ThiknessLines.Move(inX, inY)
    End Sub
    ''' <summary>
    ''' Appends the other profile's polygons and lines; IDName keeps its current value.
    ''' </summary>
    Public Sub Add(ByVal inProf As sSDSlabThicknessProfile)
        Polygons.Add(inProf.Polygons)
        ThiknessLines.Add(inProf.ThiknessLines)
    End Sub
    Public Sub Scale(ByVal inSx As Double, ByVal inSy As Double)
        Polygons.Scale(inSx, inSy)
        ThiknessLines.Scale(inSx, inSy)
    End Sub

End Structure







'**************************************
'columns/walls/beams/slabs and other SD objects
#Region "RC Columns and Walls"

''' <summary>
''' A wall described by its plan centerline, thickness and height; Location decides whether the
''' height runs down from ZOffset (Below) or up from it.
''' </summary>
Public Structure sSDRCWall
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public GroupID As Integer
    Public SectionID As String 'cardinal section name, like C10x30, text big caption
    Public Location As WallColLocationTypes
    Public CLine As sLine2D  'in plan
    Public Height As Double 'length in plan
    Public Thickness As Double
    Public ZOffset As Double 'as needed when plotting walls in a side/front elevation on top of beams at different elevations (varying top/bot elevations for same gridline override)
    Public Tag As String
    '***************************
    Public Sub New(ByVal inPnl As sEDWallPanel)
        CLine = inPnl.CLine
        Height = inPnl.Height
        Thickness = inPnl.MaxThickness
        ZOffset = inPnl.ZOffset
    End Sub
    ''' <summary>
    ''' Assigning Me copies each field of the structure; a field of reference type would be shared
    ''' by both copies.
    ''' </summary>
    Public Function Duplicate() As sSDRCWall
        Duplicate = Me
    End Function
    '***************************
    Public Function GetPolygonsInPlan() As sPolygons2D
        ' Builds one rectangle in a local frame, X from 0 to the centerline length and Y from
        ' -Thickness/2 to +Thickness/2, then turns it by the negated line angle and moves it to
        ' Pt1, the inverse of the move-then-Rotate(angle) step the elevation and section views use
        ' to bring a line onto X. Example: length 120 and thickness 8 give 0..120 by -4..4 before
        ' placement. Only the length and AngleDeg of CLine are used, so a curved centerline still
        ' gives one straight rectangle.
        Dim aPs As New sPolygons2D()
        Dim aThL As Double, aTh As Double
        Dim aAng As Double

        aThL = CLine.Length()
        aTh = Thickness

        aPs = New sPolygons2D(1)
        aPs(1) = New sPolygon2D(New sRectangle2D(0.0, -aTh / 2.0, aThL, aTh))
        aPs(1).CheckAndFix()

        ' LevelZ marks the far end of the wall's height: ZOffset 0 and Height 144 give -144 below
        ' and 144 above.
        If Location = WallColLocationTypes.Below Then
            aPs.Polygons(1).LevelZ = ZOffset - Height
        Else
            aPs.Polygons(1).LevelZ = ZOffset + Height
        End If

        aAng = CLine.AngleDeg()
        aPs.Rotate(-aAng)
        aPs.Move(CLine.Pt1.X, CLine.Pt1.Y)

        GetPolygonsInPlan = aPs
    End Function
    ''' <summary>
    ''' Returns the wall's elevation outline seen from inLine. The centerline is moved and rotated
    ''' into the line frame and must overlap X from 0 to the line length and have an end strictly
    ''' between 0 and inViewDepth in Y; otherwise the result is empty. The plan rectangle is then
    ''' put in the same frame, and consecutive points from GetVisiblePointsOnXAxis become X spans,
    ''' one rectangle per pair. Y runs from -Height to 0 for a Below wall and from 0 to Height
    ''' otherwise; ZOffset is not applied here.
    ''' </summary>
    Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolygons2D
        Dim aAng As Double, aLen As Double
        Dim aSLn As sLine2D
        Dim aPs As sPolygons2D

        aAng = inLine.AngleDeg()
        aLen = inLine.Length()
        aSLn = CLine.Duplicate()
        aPs = New sPolygons2D(0)

        aSLn.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aSLn.Rotate(aAng)

        'see if it is in the given direction and within the view depth
        If (aSLn.Pt1.X < aLen And aSLn.Pt2.X > 0) OrElse (aSLn.Pt2.X < aLen And aSLn.Pt1.X > 0) Then
            If (aSLn.Pt1.Y > 0 And aSLn.Pt1.Y < inViewDepth) OrElse (aSLn.Pt2.Y > 0 And aSLn.Pt2.Y < inViewDepth) Then

                aPs = GetPolygonsInPlan()
                If aPs.Count() > 0 Then
                    aPs.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                    aPs.Rotate(aAng)

                    Dim aCount As Integer
                    Dim bPts As sPoints2D = aPs(1).GetVisiblePointsOnXAxis()
                    aCount = bPts.Count()
                    ' The polygon array is resized to aCount-1 so polygon i spans visible points i
                    ' and i+1; points at X 10 and 30 give one rectangle from 10 to 30.
                    ReDim aPs.Polygons(aCount - 1)
                    For i As Integer = 1 To aCount - 1
                        With aPs.Polygons(i)
                            Dim bln As New sLine2D(bPts(i), bPts(i + 1))
                            ' Each rectangle is built centred on Y = 0 and then shifted by half
                            ' the height, so its final range lies wholly below or above the view
                            ' line.
                            .MakeFromLineAlongX(bln, -Height / 2, Height / 2.0, False)
                        End With
                    Next
                    If Location = WallColLocationTypes.Below Then
                        aPs.Move(0, -Height / 2)
                    Else
                        aPs.Move(0, Height / 2)
                    End If
                End If
            End If
        End If
        GetPolygonsInElevation = aPs
    End Function
    ''' <summary>
    ''' The wall cut by a vertical section along inLine: one polygon per piece of the line inside the
    ''' wall in plan, with X measured along inLine from Pt1 and Y the wall's height range (below or
    ''' above ZOffset, as in GetPolygonsInPlan). A line that misses the wall gives an empty set.
    ''' </summary>
    Public Function GetPolygonsInSection(ByVal inLine As sLine2D) As sPolygons2D
        Dim aAng As Double = inLine.AngleDeg()
        Dim aPs As sPolygons2D = GetPolygonsInPlan()
        Dim aB As New sBounds2D(0.0)
        Dim aZ1 As Double, aZ2 As Double
        aPs.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aPs.Rotate(aAng)
        aPs.UpdateBounds(aB)
        GetPolygonsInSection = New sPolygons2D(0)
        ' The wall is cut only when its bounds in the line frame straddle Y = 0 and overlap X from
        ' 0 to the line length. Unlike GetPolygonsInElevation, the Y range of the result includes
        ' ZOffset.
        If aB.MaxX > 0 And aB.MinX < inLine.Length() And aB.MinY < 0 And aB.MaxY > 0 Then
            If Location = WallColLocationTypes.Below Then
                aZ1 = ZOffset - Height
                aZ2 = ZOffset
            Else
                aZ1 = ZOffset
                aZ2 = ZOffset + Height
            End If
            ' The cutting line lies on Y = 0 and reaches 10 past the polygon's bounds at each end,
            ' so ClipLine returns each piece of Y = 0 inside the wall; the pieces are not trimmed
            ' to the ends of inLine.
            Dim aCut As sLines2D = aPs(1).ClipLine(New sLine2D(aB.MinX - 10.0, 0, aB.MaxX + 10.0, 0))
            GetPolygonsInSection = New sPolygons2D(aCut.Count)
            For i As Integer = 1 To aCut.Count
                GetPolygonsInSection.Polygons(i).MakeFromLineAlongX(aCut(i), aZ1, aZ2, False)
            Next i
        End If
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Field tags may come in any order and unknown tags are skipped; the loop ends at inEndTag
        ' or at end of file. Location must be a WallColLocationTypes name, as Enum.Parse throws on
        ' other text. SectionID and ZOffset are neither read nor written, and reading Pt2 also
        ' marks CLine as Alive.
        Dim aList() As String
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID" : ModelID = inFile.ValString
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "GroupID" : GroupID = inFile.ValInteger
                Case "Tag" : Tag = inFile.ValString
                Case "Height" : Height = inFile.ValDouble
                Case "Thickness" : Thickness = inFile.ValDouble
                Case "Location" : Location = [Enum].Parse(GetType(WallColLocationTypes), inFile.ValString)
                Case "Pt1"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt1.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt1.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "Pt2"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt2.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt2.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                    CLine.Alive = True
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    '***************************
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        ' Value lines sit at inTabs and the two point nodes at inTabs + 1, carrying X and Y as
        ' attributes that ReadFromXML picks out by name.
        With inFile
            .WriteNodeStart(inTag, inTabs)
            .WriteValueLine("ModelID", ModelID, inTabs)
            .WriteValueLine("IDName", IDName, inTabs)
            .WriteValueLine("Caption", Caption, inTabs)
            .WriteValueLine("GroupID", GroupID, inTabs)
            .WriteValueLine("Tag", Tag, inTabs)
            .WriteValueLine("Height", cApp.DblToStr(Height), inTabs)
            .WriteValueLine("Thickness", cApp.DblToStr(Thickness), inTabs)
            .WriteValueLine("Location", Location.ToString, inTabs)
            .WriteAttributeLine("Pt1", inTabs + 1, "X", cApp.DblToStr(CLine.Pt1.X), "Y", cApp.DblToStr(CLine.Pt1.Y))
            .WriteAttributeLine("Pt2", inTabs + 1, "X", cApp.DblToStr(CLine.Pt2.X), "Y", cApp.DblToStr(CLine.Pt2.Y))
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure

''' <summary>
''' Collection of walls stored from index 1; Add and ReadFromXML never fill slot 0, and Count, the
''' loops and WriteToXML skip it.
''' </summary>
Public Structure sSDRCWalls
    Public IDName As String
    Public Items() As sSDRCWall
    '***************************
    Public Sub New(ByVal inCount As Integer)
        ' Allocates slots 0..inCount, so Count reports inCount slots ready to be filled by index.
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        ' An unallocated array gives 0, so loops over 1..Count run no times.
        If Items IsNot Nothing Then
            Count = Items.GetUpperBound(0)
        End If
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDRCWall
        Get
            ' Index 0 is accepted; an index beyond Count returns a default wall on get and is
            ' ignored on set.
            If Index >= 0 And Index <= Count() Then
                Item = Items(Index)
            End If
        End Get
        Set(ByVal Value As sSDRCWall)
            If Index >= 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    Public Sub Add(ByVal inObj As sSDRCWall)
        Dim aCount As Integer
        aCount = Count()
        ' Grows by one and stores at the new last index; on an unallocated array this creates
        ' slots 0 and 1.
        ReDim Preserve Items(aCount + 1)
        Items(aCount + 1) = inObj
    End Sub
    Public Sub Add(ByVal inObjs As sSDRCWalls)
        Dim aCount As Integer, i As Integer
        aCount = inObjs.Count()
        Dim aC As Integer = Count()
        ' Appends inObjs items 1..Count after the current last item; slot 0 of inObjs is not
        ' copied.
        ReDim Preserve Items(aC + aCount)
        For i = 1 To aCount
            Items(aC + i) = inObjs(i)
        Next
    End Sub
    '***************************
    Public Function GetCombinedOutlinesInPlan(ByVal inLocation As WallColLocationTypes) As sLines2D
        ' Only Below outlines get their LevelZ overwritten, with the fixed value below; other
        ' locations keep the LevelZ the polylines carry.
        GetCombinedOutlinesInPlan = GenerateOutlinePolylines(inLocation).GetLines()
        If inLocation = WallColLocationTypes.Below Then
            For i As Integer = 1 To GetCombinedOutlinesInPlan.Count()
                GetCombinedOutlinesInPlan.Lines(i).LevelZ = -10000
            Next
        End If
    End Function
    Public Function GetCombinedPolygonsInPlan(ByVal inLocation As WallColLocationTypes) As sPolygons2D
        ' Each outline polyline's points become one polygon, so the polygon count equals the
        ' outline count.
        Dim aOutLines As New sPolyLines2D
        aOutLines = GenerateOutlinePolylines(inLocation)
        Dim i As Integer
        Dim aC As Integer = aOutLines.Count()
        GetCombinedPolygonsInPlan = New sPolygons2D(aC)
        For i = 1 To aC
            With GetCombinedPolygonsInPlan.Polygons(i)
                .Points = aOutLines(i).Points
            End With
        Next
    End Function

    ''' <summary>
    ''' Merges the centerlines of walls at inLocation into outline polylines. Each centerline, or
    ''' its chords if curved, is tagged with the wall thickness as text; the lines are split where
    ''' they cross, chained into paths and, when there is more than one path, joined into connected
    ''' polylines. Each path is offset on both sides by per-segment thicknesses, and
    ''' CombineWallBeamOutlines combines paths and offsets into the final outlines.
    ''' </summary>
    Private Function GenerateOutlinePolylines(ByVal inLocation As WallColLocationTypes) As sPolyLines2D
        Dim aWs As Integer, aCNTWs As Integer, i As Integer, j As Integer, aSeg As Integer
        Dim aPL As sPolyLine2D, aPt As sPoint2D
        Dim aLines As sLines2D
        Dim aPLs As New sPolyLines2D(), bPLs As sPolyLines2D, aPts As sPoints2D
        Dim aLens() As Double
        aWs = Count()
        aLines = New sLines2D(aWs)
        Dim aCrvSegmentLen As Double = cApp.Tol.MeshLength
        ' Curved centerlines are split into chords of the mesh length, or 24 when that tolerance
        ' is zero.
        If aCrvSegmentLen = 0.0 Then aCrvSegmentLen = 2 * 12

        aCNTWs = 0
        For i = 1 To aWs
            If Items(i).Location = inLocation Then
                If Items(i).CLine.HasCurve Then
                    aPts = Items(i).CLine.CurveSegment.GetGeneratedPoints(aCrvSegmentLen) 'In the global coordinate system
                    aSeg = aPts.Count() - 1
                    ' Leaves two spare slots beyond the chords just added; spare slots are trimmed
                    ' once all walls are collected.
                    ReDim Preserve aLines.Lines(aCNTWs + aSeg + 2)
                    For j = 1 To aSeg
                        aCNTWs = aCNTWs + 1
                        aLines(aCNTWs) = New sLine2D(aPts.Points(j), aPts.Points(j + 1))
                        aLines.Lines(aCNTWs).Tag = Items(i).Thickness.ToString()
                    Next
                Else
                    aCNTWs = aCNTWs + 1
                    If aCNTWs > aLines.Count() Then
                        ' Straight lines grow the array ten slots at a time when it is full.
                        ReDim Preserve aLines.Lines(aCNTWs + 10)
                    End If

                    aLines(aCNTWs) = Items(i).CLine
                    aLines.Lines(aCNTWs).Tag = Items(i).Thickness.ToString()
                End If
            End If
        Next i
        ' Trims to the exact count so the splitting and chaining steps see no empty lines.
        ReDim Preserve aLines.Lines(aCNTWs)

        'assume they are in the same plane (z=0); align them in the developing direction and collect points into polyline
        aLines.DevideForSelfIntersections(True)

        aPLs = aLines.GetPolylinePaths(True, True, True)
        aWs = aPLs.Count()
        If aWs > 1 Then
            aPLs = aPLs.GetConnectedPlines()
        End If

        aWs = aPLs.Count()
        bPLs = New sPolyLines2D(aWs)
        For i = 1 To aWs
            aPL = aPLs(i)
            aCNTWs = aPL.Points.Count() - 1
            ReDim aLens(aCNTWs)
            For j = 1 To aCNTWs
                aPL = aPLs(i)
                aPt = aPL.Points(j + 1)
                ' Segment j takes its thickness from the Tag of its end point j+1; an untagged
                ' point reuses the previous segment's value, and aLens(0) stays 0, so an untagged
                ' first segment gets 0. Example: end tags "8", "", "12" give thicknesses 8, 8, 12
                ' and the polyline Tag "8|8|12". ToString and Double.Parse both use the current
                ' culture, so the text round-trips.
                If (aPt.Tag <> "") Then
                    aLens(j) = Double.Parse(aPLs(i).Points(j + 1).Tag)
                Else
                    aLens(j) = aLens(j - 1)
                End If
                If j = 1 Then
                    aPLs.PLines(i).Tag = aLens(j).ToString()
                Else
                    aPLs.PLines(i).Tag = aPLs.PLines(i).Tag & "|" & aLens(j).ToString()
                End If
            Next j
            bPLs(i) = aPLs(i).GetDoubleOffsetPLine(aLens)
        Next i

        bPLs = CombineWallBeamOutlines(aPLs, bPLs)
        GenerateOutlinePolylines = bPLs
    End Function
    '***************************
    Public Function GetSupportsAlongLine(ByVal inLine As sLine2D, ByVal inMaxSupWid As Double) As sSDBeamSupports
        ' Gives one wall support per wall that has a plan polygon, whatever its Location and
        ' however far it lies from inLine: the polygon is put in the line frame and its X bounds
        ' become the support's start, middle and end.
        Dim aLen As Double
        Dim aAng As Double
        Dim aPs As sPolygons2D
        Dim i As Integer
        Dim aCount As Integer, bCount As Integer

        aAng = inLine.AngleDeg()
        aPs = New sPolygons2D(Count())
        bCount = 0
        For i = 1 To Count()
            Dim aP As sPolygons2D = Items(i).GetPolygonsInPlan()
            Dim aPC As Integer = aP.Count()
            If aPC > 0 Then
                bCount += 1
                aPs(bCount) = aP(1)
            End If
        Next i
        ReDim Preserve aPs.Polygons(bCount)
        aPs.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aPs.Rotate(aAng)
        aCount = aPs.Count()
        GetSupportsAlongLine = New sSDBeamSupports(aCount)
        aLen = inLine.Length()
        For i = 1 To aCount
            Dim aP As New sBounds2D(0.0)
            aPs(i).UpdateBounds(aP)
            ' Supports are clamped to inMaxSupWid beyond either end of the line; with a 240 line
            ' and inMaxSupWid 12, a wall spanning X 230 to 270 ends at 252, and the middle is
            ' taken after clamping.
            If aP.MinX < -inMaxSupWid Then aP.MinX = -inMaxSupWid
            If aP.MaxX > aLen + inMaxSupWid Then aP.MaxX = aLen + inMaxSupWid
            GetSupportsAlongLine.Item(i) = New sSDBeamSupport(aP.MinX, aP.MidX(), aP.MaxX, BeamSupportTypes.Wall)
        Next i
    End Function
    '***************************
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aCount As Integer, aTag As String

        aCount = 10
        ' Reading discards any existing items. Slots grow ten at a time and are trimmed to the
        ' read count.
        ReDim Items(aCount)
        aCount = 0
        With inFile
            Do While Not .EOF
                .ReadNextLine()
                aTag = .TagText
                ' Each RCWall node is read by a wall that stops at that node's own end tag, so the
                ' outer loop resumes after it.
                If aTag = "RCWall" Then
                    aCount += 1
                    If aCount > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(aCount + 10)
                    End If
                    Items(aCount).ReadFromXML(inFile, .TagTextEnd)
                ElseIf aTag = inEndTag Then
                    'resize
                    ReDim Preserve Items(aCount)
                    Exit Do
                End If
            Loop
        End With
        ' This trim also covers a file that ends before inEndTag.
        ReDim Preserve Items(aCount)
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        Dim i As Integer
        With inFile
            .WriteNodeStart(inTag, inTabs)
            ' Children are tagged RCWall, the only tag the collection's reader picks up.
            For i = 1 To Count()
                Items(i).WriteToXML(inFile, inTabs + 1, "RCWall")
            Next
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure

''' <summary>
''' A column placed by Center, section, cardinal point, local offsets, mirror and angle.
''' </summary>
Public Structure sSDRCColumn
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public GroupID As Integer
    Public SectionID As String 'cardinal section name, like C10x30, text big caption
    Public Location As WallColLocationTypes
    Public Center As sPoint2D  'in plan
    Public Height As Double 'length in plan
    Public XSection As sSDBeamXS  'XS (angle,T,box,pipe,channel,C,...) uses lables and W and t1 to t3 ..
    Public Angle As Double  'local angle from global x
    Public CardinalPoint As SectionCardinalPoints  '10 cardinal
    Public Offset2 As Double 'local 2 in plan offset 10.5"
    Public Offset3 As Double 'local 3 in plan offset 10.5"
    Public Mirror2 As Boolean 'flip x to -x  'in addition to angle and offset
    Public Mirror3 As Boolean 'not used in ETABS (not applicable)
    Public Tag As String
    '***************************
    Public Function Duplicate() As sSDRCColumn
        Duplicate = Me
    End Function
    ''' <summary>
    ''' Places the section in order: its polygons are turned 90 degrees, shifted by the
    ''' cardinal-point offset, mirrored about local X when Mirror2 is set, moved by Offset2 and
    ''' Offset3, turned by the negated Angle and moved to Center. Offsets and mirroring come before
    ''' the rotation so they act in the column's local axes; Mirror3 is not applied.
    ''' </summary>
    Public Function GetPolygonsInPlan() As sPolygons2D
        Dim aBnds As sBounds2D  'in local coordinate system
        Dim ctr As sPoint2D
        GetPolygonsInPlan = XSection.GetPolygons(True)
        GetPolygonsInPlan.Rotate(90)

        aBnds = New sBounds2D(0.0)
        GetPolygonsInPlan.UpdateBounds(aBnds)
        ctr = GetXsOffsetPoint(CardinalPoint, aBnds)
        GetPolygonsInPlan.Move(ctr.X, ctr.Y)

        If Mirror2 Then
            GetPolygonsInPlan.FlipAboutAxis(FlipAxisTypes.LocalX, True)
        End If

        GetPolygonsInPlan.Move(Offset2, Offset3)

        If Angle <> 0 Then
            GetPolygonsInPlan.Rotate(-Angle)
        End If
        GetPolygonsInPlan.Move(Center.X, Center.Y)
    End Function
    ''' <summary>
    ''' Returns the shift that carries the chosen cardinal point onto the middle of inB. Centroid,
    ''' MidCenter and ShearCenter use 0 for both coordinates and the centre cases use 0 for X, so
    ''' for those the shift is measured from the origin rather than a bounds edge. Example: bounds X
    ''' -6..6, Y -10..10 with BotLeft give (-6, -10) and a shift of (6, 10), carrying the
    ''' bottom-left corner to the origin.
    ''' </summary>
    Private Function GetXsOffsetPoint(ByVal inCD As SectionCardinalPoints, ByVal inB As sBounds2D) As sPoint2D
        Dim ActualX As Double
        Dim ActualY As Double
        ActualX = 0
        ActualY = 0

        Select Case inCD
            Case SectionCardinalPoints.AxesIntersection
                ' Only L and Tee sections get an axes intersection here, set in from the bounds by
                ' half of TopT (and, for L, half of WebT); other section types keep 0, 0.
                Select Case XSection.SectionType
                    Case ADIBeamSectionTypes.LSection
                        ActualX = inB.MaxX - XSection.TopT / 2.0
                        ActualY = inB.MinY + XSection.WebT / 2.0
                    Case ADIBeamSectionTypes.Tee
                        ActualX = inB.MaxX - XSection.TopT / 2.0
                End Select
            Case SectionCardinalPoints.BotCenter
                ActualX = 0
                ActualY = inB.MinY
            Case SectionCardinalPoints.BotLeft
                ActualX = inB.MinX
                ActualY = inB.MinY
            Case SectionCardinalPoints.BotRight
                ActualX = inB.MaxX
                ActualY = inB.MinY
            Case SectionCardinalPoints.Centroid
                ActualX = 0
                ActualY = 0
            Case SectionCardinalPoints.MidCenter
                ActualX = 0
                ActualY = 0
            Case SectionCardinalPoints.MidLeft
                ActualX = inB.MinX
                ActualY = 0
            Case SectionCardinalPoints.MidRight
                ActualX = inB.MaxX
                ActualY = 0
            Case SectionCardinalPoints.ShearCenter
                ActualX = 0
                ActualY = 0
            Case SectionCardinalPoints.TopCenter
                ActualX = 0
                ActualY = inB.MaxY
            Case SectionCardinalPoints.TopLeft
                ActualX = inB.MinX
                ActualY = inB.MaxY
            Case SectionCardinalPoints.TopRight
                ActualX = inB.MaxX
                ActualY = inB.MaxY
        End Select

        'apply the opposite mapping
        ActualX = inB.MidX() - ActualX
        ActualY = inB.MidY() - ActualY

        GetXsOffsetPoint = New sPoint2D(ActualX, ActualY)
    End Function
    ''' <summary>
    ''' The column seen in elevation along inLine, when it stands in front of the line within
    ''' inViewDepth: X along inLine from Pt1, Y from -Height to 0 for a column below the plan and 0
    ''' to Height for one above.
    ''' </summary>
    Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolygons2D
        ' The shared routine works from the plan polygons and the given Y range; a column carries
        ' no ZOffset to add.
        If Location = WallColLocationTypes.Below Then
            Return mDetailingETABS.GetPolygonsInElevationFromPlan(GetPolygonsInPlan(), inLine, inViewDepth, -Height, 0)
        Else
            Return mDetailingETABS.GetPolygonsInElevationFromPlan(GetPolygonsInPlan(), inLine, inViewDepth, 0, Height)
        End If
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' As with the wall reader, field order is free and unknown tags are skipped; SectionID is
        ' neither read nor written.
        Dim aList() As String
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID" : ModelID = inFile.ValString
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "GroupID" : GroupID = inFile.ValInteger
                Case "Tag" : Tag = inFile.ValString
                Case "Height" : Height = inFile.ValDouble
                Case "Location" : Location = [Enum].Parse(GetType(WallColLocationTypes), inFile.ValString)
                Case "Center"
                    aList = inFile.AttributesPairString(",")
                    Center.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    Center.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "Angle" : Angle = inFile.ValDouble
                Case "CardinalPoint" : CardinalPoint = [Enum].Parse(GetType(SectionCardinalPoints), inFile.ValString)
                Case "Offset2" : Offset2 = inFile.ValDouble
                Case "Offset3" : Offset3 = inFile.ValDouble
                Case "Mirror2" : Mirror2 = inFile.ValBool
                Case "Mirror3" : Mirror3 = inFile.ValBool
                ' The section reads its own nested node up to its end tag, so the section's inner
                ' tags never reach the column's cases.
                Case "SDBeamXS" : XSection.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    '***************************
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            .WriteValueLine("ModelID", ModelID, inTabs)
            .WriteValueLine("IDName", IDName, inTabs)
            .WriteValueLine("Caption", Caption, inTabs)
            .WriteValueLine("GroupID", GroupID, inTabs)
            .WriteValueLine("Tag", Tag, inTabs)
            .WriteValueLine("Height", cApp.DblToStr(Height), inTabs)
            .WriteValueLine("Location", Location.ToString, inTabs)
            .WriteAttributeLine("Center", inTabs + 1, "X", cApp.DblToStr(Center.X), "Y", cApp.DblToStr(Center.Y))
            .WriteValueLine("Angle", cApp.DblToStr(Angle), inTabs)
            .WriteValueLine("CardinalPoint", CardinalPoint.ToString, inTabs)
            .WriteValueLine("Offset2", cApp.DblToStr(Offset2), inTabs)
            .WriteValueLine("Offset3", cApp.DblToStr(Offset3), inTabs)
            .WriteValueLine("Mirror2", Mirror2.ToString, inTabs)
            .WriteValueLine("Mirror3", Mirror3.ToString, inTabs)
            ' The section is written as a nested SDBeamXS node, the tag ReadFromXML hands to
            ' XSection.
            XSection.WriteToXML(inFile, inTabs + 1, "SDBeamXS")
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure

''' <summary>
''' Collection of columns with the same index-1 layout and growth as the wall collection.
''' </summary>
Public Structure sSDRCColumns
    Public IDName As String
    Public Items() As sSDRCColumn

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Count = Items.GetUpperBound(0)
        End If
    End Function

    ''' <summary>
    ''' Appends one column and returns its index, which is also the new Count.
    ''' </summary>
    Public Function Add(ByVal inPg As sSDRCColumn) As Integer
        Dim aCount As Integer

        aCount = Count() + 1
        ReDim Preserve Items(aCount)
        Items(aCount) = inPg

        Add = aCount
    End Function

    Default Public Property Item(ByVal Index As Integer) As sSDRCColumn
        Get
            If Index >= 0 And Index <= Count() Then
                Item = Items(Index)
            End If
        End Get
        Set(ByVal Value As sSDRCColumn)
            If Index >= 0 And Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only centers move; plan polygons are rebuilt from Center, so the columns follow.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        For i As Integer = 1 To Count()
            Items(i).Center.Move(inDx, inDy)
        Next i
    End Sub

    ''' <summary>
    ''' inVal is in degrees and is converted through cApp.PI180; each center is rotated with the
    ''' cosine and sine while each column's Angle stays the same, so sections keep their
    ''' orientation.
    ''' </summary>
    Public Sub Rotate(ByVal inVal As Double)
        Dim aC As Double, [aS] As Double
        aC = Math.Cos(inVal / cApp.PI180)
        [aS] = Math.Sin(inVal / cApp.PI180)
        For i As Integer = 1 To Count()
            Items(i).Center.Rotate(aC, [aS])
        Next i
    End Sub

    Public Function GetPolygonsInPlan() As sPolygons2D
        Dim aTmps As sPolygons2D
        Dim i As Integer, j As Integer, aC As Integer

        ' Room for four polygons per column is reserved, and the array is trimmed to the real
        ' count at the end.
        aC = Count() * 4
        GetPolygonsInPlan = New sPolygons2D(aC)
        aC = 0
        For i = 1 To Count()
            aTmps = Items(i).GetPolygonsInPlan()
            For j = 1 To aTmps.Count()
                aC = aC + 1
                GetPolygonsInPlan.Polygons(aC) = aTmps(j)
                ' ParentID records the index of the column the polygon came from.
                GetPolygonsInPlan.Polygons(aC).ParentID = i
            Next j
        Next i
        ReDim Preserve GetPolygonsInPlan.Polygons(aC)
    End Function

    Public Function GetCenterPoints() As sPoints2D
        Dim i As Integer, aC As Integer
        aC = Count()
        GetCenterPoints = New sPoints2D(aC)
        For i = 1 To aC
            GetCenterPoints.Points(i) = Items(i).Center
            ' Each point's IDName is set to the column index.
            GetCenterPoints.Points(i).IDName = i
        Next i
    End Function

    ''' <summary>
    ''' Like the wall version but without clamping: each column with a plan polygon gives one
    ''' support from its first polygon's X bounds in the line frame, with no check of its distance
    ''' from inLine.
    ''' </summary>
    Public Function GetSupportsAlongLine(ByVal inLine As sLine2D) As sSDBeamSupports
        Dim i As Integer, aCount As Integer, bCount As Integer
        Dim aAng As Double
        Dim aPs As sPolygons2D

        aAng = inLine.AngleDeg()
        aPs = New sPolygons2D(Count())
        bCount = 0
        For i = 1 To Count()
            Dim aP As sPolygons2D = Items(i).GetPolygonsInPlan()
            Dim aPC As Integer = aP.Count()
            If aPC > 0 Then
                bCount += 1
                aPs(bCount) = aP(1)
            End If
        Next i
        ReDim Preserve aPs.Polygons(bCount)
        aPs.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aPs.Rotate(aAng)
        aCount = aPs.Count()
        GetSupportsAlongLine = New sSDBeamSupports(aCount)
        For i = 1 To aCount
            Dim aP As New sBounds2D(0.0)
            aPs(i).UpdateBounds(aP)
            GetSupportsAlongLine.Item(i) = New sSDBeamSupport(aP.MinX, aP.MidX(), aP.MaxX, BeamSupportTypes.Column)
        Next i
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aCount As Integer, aTag As String

        aCount = 10
        ' Reading discards any existing columns; slots grow ten at a time and are trimmed to the
        ' count read, also when the file ends before inEndTag.
        ReDim Items(aCount)
        aCount = 0
        With inFile
            Do While Not .EOF
                .ReadNextLine()
                aTag = .TagText
                If aTag = "RCColumn" Then
                    aCount += 1
                    If aCount > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(aCount + 10)
                    End If
                    Items(aCount).ReadFromXML(inFile, .TagTextEnd)
                ElseIf aTag = inEndTag Then
                    'resize
                    ReDim Preserve Items(aCount)
                    Exit Do
                End If
            Loop
        End With
        ReDim Preserve Items(aCount)
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        Dim i As Integer
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For i = 1 To Count()
                Items(i).WriteToXML(inFile, inTabs + 1, "RCColumn")
            Next
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure
#End Region

#Region "SteelDeck Objects"
''' <summary>
''' Bar positions for a cross-section; each point's W gives its row or layer, and Rows and Cols
''' record the grid size the constructor chose.
''' </summary>
Public Structure sSDXSBarSlots
    Public Slots As sPoints2D
    Private myNRow As Integer, myNCol As Integer

    ''' <summary>
    ''' Bar slots in inNCol rows along X, over a length inL centred on the origin and no farther
    ''' apart than inMaxSpc. The rows are as far apart as the slots in a row; a slot's W is its
    ''' row (1, 2, ...), its layer, as in the constructor below.
    ''' </summary>
    Public Sub New(ByVal inL As Double, ByVal inNCol As Integer, ByVal inMaxSpc As Double)
        Dim aSp As Double
        Dim k As Integer = 0
        ' Slots along X number one more than the length over the spacing, rounded up, and never
        ' fewer than 2. Example: inL 30 and inMaxSpc 12 give 4 slots with spacing 10, at X -15,
        ' -5, 5 and 15. With a positive inL, a zero inMaxSpc makes CInt throw.
        myNRow = Math.Max(2, CInt(Math.Ceiling(inL / inMaxSpc)) + 1)
        myNCol = Math.Max(1, inNCol)
        aSp = inL / (myNRow - 1)
        Slots = New sPoints2D(myNRow * myNCol)
        For j As Integer = 1 To myNCol
            For i As Integer = 1 To myNRow
                k += 1
                ' Rows are centred on Y = 0: two rows with spacing 10 sit at Y -5 and 5.
                Slots.Points(k) = New sPoint2D(-inL / 2 + (i - 1) * aSp, (j - (myNCol + 1) / 2) * aSp)
                Slots.Points(k).W = j
            Next i
        Next j
    End Sub
    ''' <summary>
    ''' inNBars slots across a width inW centred on the origin, in as few layers as the least
    ''' spacing inMinSp allows; layers are inMinSp apart and a slot's W is its layer (1, 2, ...),
    ''' which groups the bars of one call. The call's line length and tolerance don't move the slots.
    ''' </summary>
    Public Sub New(ByVal inW As Double, ByVal inCallLine As Double, ByVal inTolCall As Double, ByVal inNBars As Integer, ByVal inMinSp As Double)
        ' Slots per layer are capped by how many fit at inMinSp across inW and by the bar count.
        ' Example: inW 20, inMinSp 6 and 7 bars give min(7, 3 + 1) = 4 per layer and 2 layers;
        ' bars 1 to 4 sit at X -10, -3.33, 3.33, 10 and bars 5 to 7 at -10, -3.33, 3.33 one layer
        ' up.
        myNRow = Math.Max(1, Math.Min(inNBars, CInt(Math.Floor(inW / inMinSp)) + 1))
        myNCol = CInt(Math.Ceiling(inNBars / myNRow))
        Slots = New sPoints2D(inNBars)
        For k As Integer = 1 To inNBars
            Dim tAlong As Integer = (k - 1) Mod myNRow
            Dim tLayer As Integer = (k - 1) \ myNRow
            Dim tX As Double = 0
            ' A single slot per layer stays at X 0, which also avoids dividing by zero.
            If myNRow > 1 Then tX = -inW / 2 + tAlong * inW / (myNRow - 1)
            ' Layers start at Y 0 and rise by inMinSp, unlike the first constructor's rows centred
            ' on 0.
            Slots.Points(k) = New sPoint2D(tX, tLayer * inMinSp)
            Slots.Points(k).W = tLayer + 1
        Next k
    End Sub
    ''' <summary>
    ''' Transforms move only the slot points; Rows and Cols stay as built.
    ''' </summary>
    Public Sub FlipAboutX()
        Slots.FlipAboutX()
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        Slots.Move(inDx, inDy)
    End Sub
    Public Sub Rotate(ByVal inAng As Double)
        Slots.Rotate(inAng)
    End Sub
    ''' <summary>
    ''' Slot count along X in the first constructor, slots per layer in the second.
    ''' </summary>
    Public ReadOnly Property Rows() As Integer
        Get
            Return myNRow
        End Get
    End Property
    ''' <summary>
    ''' Number of rows across in the first constructor, layer count in the second.
    ''' </summary>
    Public ReadOnly Property Cols() As Integer
        Get
            Return myNCol
        End Get
    End Property
End Structure

#End Region

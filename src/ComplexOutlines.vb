' Describes ribbed slab outlines and opening outlines. Each outline holds a plan polygon
' (MidPlane) and the dimensions used to derive plan lines, cross-section polygons and clipped
' copies, and it reads and writes itself through cXMLFile. The rib methods rotate a copy of the
' polygon by Angle and lay an axis-aligned grid over its bounds. They then rotate the lines back
' by -Angle and keep only the parts inside the polygon. The section methods move and rotate the
' polygon so the cut line runs from the origin along +X, then build slab strips and rib trapezoids
' in that frame. Collections are 1-based arrays whose slot 0 is unused, and Option Compare Text
' makes every Select Case on tag text case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic.Compatibility

Partial Public Structure sSDWaffleOutline
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public SectionID As String
    Public GroupID As Integer
    ''' <summary>
    ''' Rib depth below OffsetZ: rib lines get LevelZ OffsetZ - Depth, and section trapezoids are
    ''' this tall and centred at OffsetZ - Depth/2.
    ''' </summary>
    Public Depth As Double
    ''' <summary>
    ''' Slab thickness: section strips span OffsetZ - TopSlab up to OffsetZ.
    ''' </summary>
    Public TopSlab As Double
    ''' <summary>
    ''' Trapezoid widths in sections; RibBotB is also the rib width used for the face lines in
    ''' GenerateRibOutLineSegmentsInPlan.
    ''' </summary>
    Public RibTopB As Double
    Public RibBotB As Double
    ''' <summary>
    ''' Grid spacing of direction-1 ribs (X positions in the rotated frame); RibSpacing2 is the same
    ''' for direction 2 (Y positions). A spacing of zero or less yields no ribs in that direction
    ''' (see GetRibPositions).
    ''' </summary>
    Public RibSpacing1 As Double
    Public RibSpacing2 As Double
    ''' <summary>
    ''' The flags choose which directions are generated; with both False the rib-line methods return
    ''' an empty collection.
    ''' </summary>
    Public HaveRib1 As Boolean
    Public HaveRib2 As Boolean
    ''' <summary>
    ''' Top surface level; all Z values below are measured down from it.
    ''' </summary>
    Public OffsetZ As Double
    Public SectionType As ADISlabSectionTypes
    Public MatProps As sMatPropRC

    ''' <summary>
    ''' Plan outline; every geometry method works on MidPlane.Duplicate, so building lines or
    ''' sections leaves it unchanged.
    ''' </summary>
    Public MidPlane As sPolygon2D
    ''' <summary>
    ''' Rotation of the rib grid: the polygon is rotated by Angle before the grid is laid, and the
    ''' lines are rotated back by -Angle.
    ''' </summary>
    Public Angle As Double

    Public Tag As String

    ''' <summary>
    ''' The structure copy takes every field, then MidPlane is replaced by its own Duplicate so the
    ''' copy's polygon comes from that call, not from the field assignment.
    ''' </summary>
    Public Function Duplicate() As sSDWaffleOutline
        Duplicate = Me
        Duplicate.MidPlane = MidPlane.Duplicate
    End Function

    ''' <summary>
    ''' inBounds is ByRef, so the caller's bounds are widened in place by the polygon and can be
    ''' accumulated over many outlines.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBounds As sBounds2D)
        MidPlane.UpdateBounds(inBounds)
    End Sub


    ''' <summary>
    ''' Returns a collection with one polygon at index 1: a fixed copy of MidPlane placed at LevelZ
    ''' 0.
    ''' </summary>
    Public Function GetPolygonsInPlan() As sPolygons2D
        GetPolygonsInPlan = New sPolygons2D
        GetPolygonsInPlan = New sPolygons2D(1)
        GetPolygonsInPlan.Polygons(1) = MidPlane.Duplicate
        With GetPolygonsInPlan
            Dim i As Integer = 1
            .Polygons(i).CheckAndFix()
            .Polygons(i).LevelZ = 0
        End With
    End Function

    ''' <summary>
    ''' Builds full-length rib centre lines in both active directions. Crossing ribs are not split
    ''' here; GenerateRibCenterLinesSegmentsInPlan does that. The lines are clipped to the outline
    ''' and set at the rib bottom level.
    ''' </summary>
    Public Function GenerateRibCenterLinesInPlan() As sLines2D

        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        mainPG.CheckAndFix()

        ' Rotating into the rib frame makes the ribs axis-parallel, so the bounds below are the
        ' extent the grid must cover. For example, with Angle 30 the lines are built square to the
        ' rotated polygon and then turned back by -30.
        If Angle <> 0 Then
            mainPG.Rotate(Angle)
        End If

        Dim bounds = New sBounds2D
        mainPG.UpdateBounds(bounds)

        GenerateRibCenterLinesInPlan = New sLines2D(0)

        With GenerateRibCenterLinesInPlan
            If HaveRib1 And HaveRib2 Then

                ' Direction-1 and direction-2 lines are appended to one collection; offset 0 and
                ' width 0 give centre lines.
                .Add(GenXRibLinesInPlan(bounds, 0, RibSpacing1, 0))

                .Add(GenYRibLinesInPlan(bounds, 0, RibSpacing2, 0))

            ElseIf HaveRib1 Then
                GenerateRibCenterLinesInPlan = GenXRibLinesInPlan(bounds, 0, RibSpacing1, 0)

            ElseIf HaveRib2 Then
                GenerateRibCenterLinesInPlan = GenYRibLinesInPlan(bounds, 0, RibSpacing2, 0)
            End If

            ' The lines and the polygon must both be back in the original frame before clipping,
            ' or the clip would test lines against the wrong shape.
            .Rotate(-Angle)
            mainPG.Rotate(-Angle)
            ' GetLinesInside keeps only the parts of the bounds-wide lines that fall inside the
            ' outline.
            GenerateRibCenterLinesInPlan = mainPG.GetLinesInside(GenerateRibCenterLinesInPlan)

            Dim i As Integer

            For i = 1 To .Count
                .Lines(i).LevelZ = OffsetZ - Depth
            Next
        End With
    End Function

    ''' <summary>
    ''' Same as GenerateRibCenterLinesInPlan, except that with both directions each line is cut into
    ''' pieces that end at the crossings. The section methods use these pieces to find where a cut
    ''' line crosses a rib.
    ''' </summary>
    Public Function GenerateRibCenterLinesSegmentsInPlan() As sLines2D

        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        mainPG.CheckAndFix()

        If Angle <> 0 Then
            mainPG.Rotate(Angle)
        End If

        Dim bounds = New sBounds2D
        mainPG.UpdateBounds(bounds)

        GenerateRibCenterLinesSegmentsInPlan = New sLines2D(0)

        With GenerateRibCenterLinesSegmentsInPlan
            If HaveRib1 And HaveRib2 Then


                ' Zero widths make GetRibGaps split each range exactly at the rib centres, so the
                ' pieces of one direction meet at the centre lines of the other.
                GenerateRibCenterLinesSegmentsInPlan = GenXYRibSegmentLinesInPlan(bounds, _
                                                  0, 0, RibSpacing1, RibSpacing2, 0, 0)


            ElseIf HaveRib1 Then
                GenerateRibCenterLinesSegmentsInPlan = GenXRibLinesInPlan(bounds, 0, RibSpacing1, 0)

            ElseIf HaveRib2 Then
                GenerateRibCenterLinesSegmentsInPlan = GenYRibLinesInPlan(bounds, 0, RibSpacing2, 0)

            End If
            ' RemoveDuplicate runs before rotating back, while coincident lines still have
            ' identical axis-aligned coordinates.
            GenerateRibCenterLinesSegmentsInPlan.RemoveDuplicate()
            GenerateRibCenterLinesSegmentsInPlan.Rotate(-Angle)

            mainPG.Rotate(-Angle)
            GenerateRibCenterLinesSegmentsInPlan = mainPG.GetLinesInside(GenerateRibCenterLinesSegmentsInPlan)

            Dim i As Integer

            For i = 1 To .Count
                .Lines(i).LevelZ = OffsetZ - Depth
            Next
        End With
    End Function

    ''' <summary>
    ''' Builds the two face lines of each rib (centre ± RibBotB/2) instead of centre lines. With
    ''' both directions, each face stops at the faces of the crossing ribs, outlining the voids
    ''' between ribs in plan.
    ''' </summary>
    Public Function GenerateRibOutLineSegmentsInPlan() As sLines2D

        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        mainPG.CheckAndFix()

        If Angle <> 0 Then
            mainPG.Rotate(Angle)
        End If

        Dim bounds = New sBounds2D
        mainPG.UpdateBounds(bounds)

        GenerateRibOutLineSegmentsInPlan = New sLines2D(0)

        With GenerateRibOutLineSegmentsInPlan
            If HaveRib1 And HaveRib2 Then


                ' RibBotB as both widths means a direction-1 face runs only through the Y gaps
                ' left between direction-2 rib faces, and the other way round.
                GenerateRibOutLineSegmentsInPlan = GenXYRibSegmentLinesInPlan(bounds, _
                                                  0, 0, RibSpacing1, RibSpacing2, RibBotB, RibBotB)

            ElseIf HaveRib1 Then

                GenerateRibOutLineSegmentsInPlan = GenXRibLinesInPlan(bounds, _
                                                  0, RibSpacing1, RibBotB)

            ElseIf HaveRib2 Then


                GenerateRibOutLineSegmentsInPlan = GenYRibLinesInPlan(bounds, _
                                                  0, RibSpacing2, RibBotB)

            End If

            GenerateRibOutLineSegmentsInPlan.Rotate(-Angle)

            mainPG.Rotate(-Angle)
            GenerateRibOutLineSegmentsInPlan = mainPG.GetLinesInside(GenerateRibOutLineSegmentsInPlan)

            Dim i As Integer

            For i = 1 To .Count
                .Lines(i).LevelZ = OffsetZ - Depth
            Next
        End With
    End Function


    ''' <summary>
    ''' Rib centre positions over inMin to inMax, inSp apart and centred in that range, then
    ''' shifted by inOff. Index 1 on; none when inSp is 0.
    ''' </summary>
    Private Function GetRibPositions(ByVal inMin As Double, ByVal inMax As Double, ByVal inOff As Double, ByVal inSp As Double) As Double()
        ' Slot 0 is never filled, so a spacing of zero or less returns an array with upper bound
        ' 0, which callers read as no ribs.
        Dim aPos(0) As Double
        If inSp > 0 Then
            ' aN whole spacings fit in the span, and the leftover is split evenly at both ends.
            ' For example, span 0..1000 with spacing 300 gives aN 3 and leftover 100. The start is
            ' 50, so the positions are 50, 350, 650 and 950.
            Dim aN As Integer = CInt(Math.Floor((inMax - inMin) / inSp))
            Dim aStart As Double = inMin + ((inMax - inMin) - aN * inSp) / 2 + inOff
            ' aN + 1 positions are filled in slots 1..aN+1. A span shorter than the spacing gives
            ' aN 0 and one rib at the middle: 0..200 with spacing 300 puts it at 100.
            ReDim aPos(aN + 1)
            For k As Integer = 0 To aN
                aPos(k + 1) = aStart + k * inSp
            Next k
        End If
        Return aPos
    End Function

    ''' <summary>
    ''' The lines of the ribs at inPos: the centre line of each, or both faces when inW is given.
    ''' </summary>
    Private Function GetRibFaces(ByVal inPos() As Double, ByVal inW As Double) As Double()
        ' The positions use slots 1..aN, as GetRibPositions returns them.
        Dim aN As Integer = inPos.GetUpperBound(0)
        Dim aFaces(0) As Double
        If inW > 0 Then
            ' Each rib gives two faces in slots 2k-1 and 2k. For example, positions 50 and 350
            ' with width 200 give -50, 150, 250 and 450.
            ReDim aFaces(2 * aN)
            For k As Integer = 1 To aN
                aFaces(2 * k - 1) = inPos(k) - inW / 2
                aFaces(2 * k) = inPos(k) + inW / 2
            Next k
        Else
            ' With no width the position array itself is returned, so centre lines sit at the rib
            ' positions.
            aFaces = inPos
        End If
        Return aFaces
    End Function

    ''' <summary>
    ''' The stretches of inMin to inMax between the ribs at inPos, each rib taking inW of it, as
    ''' start and end pairs from index 1. With no width the ribs just split the range.
    ''' </summary>
    Private Function GetRibGaps(ByVal inMin As Double, ByVal inMax As Double, ByVal inPos() As Double, ByVal inW As Double) As Double()
        ' aPrev is the end of the part of the range already covered, either by a gap or by a rib.
        ' Gaps are stored as start/end pairs in slots 1-2, 3-4 and so on.
        Dim aGaps(0) As Double
        Dim aN As Integer = 0
        Dim aPrev As Double = inMin
        ' The extra pass at k = count + 1 uses inMax as both rib edges, which closes the last gap
        ' at the range end.
        For k As Integer = 1 To inPos.GetUpperBound(0) + 1
            Dim aFrom As Double = inMax, aTo As Double = inMax
            If k <= inPos.GetUpperBound(0) Then
                aFrom = inPos(k) - inW / 2
                aTo = inPos(k) + inW / 2
            End If
            ' Only gaps of positive length are kept, so ribs that touch or overlap, or that start
            ' before inMin, add no empty pair. For example, 0..1000 with ribs at 50, 350, 650 and
            ' 950 and width 100 gives (100,300), (400,600) and (700,900). With width 0 the same
            ' ribs give five gaps from 0 to 1000 split at each rib. With no ribs the one gap is
            ' (inMin, inMax).
            If aFrom > aPrev Then
                aN += 2
                ReDim Preserve aGaps(aN)
                aGaps(aN - 1) = aPrev
                ' A rib face that reaches past inMax is clamped so no gap extends beyond the
                ' range.
                aGaps(aN) = Math.Min(aFrom, inMax)
            End If
            ' Max keeps aPrev from moving backwards when ribs overlap.
            aPrev = Math.Max(aPrev, aTo)
        Next k
        Return aGaps
    End Function

    ''' <summary>
    ''' Ribs of direction 1: lines along Y across inB, at X positions inSp apart (see
    ''' GetRibPositions); their centre lines, or both faces when inW is given.
    ''' </summary>
    Private Function GenXRibLinesInPlan(ByVal inB As sBounds2D, ByVal inOff As Double, ByVal inSp As Double, ByVal inW As Double) As sLines2D
        ' Each rib line spans the full Y range of inB; clipping to the outline is left to the
        ' callers.
        Dim aX() As Double = GetRibFaces(GetRibPositions(inB.MinX, inB.MaxX, inOff, inSp), inW)
        Dim aLines As New sLines2D(0)
        For k As Integer = 1 To aX.GetUpperBound(0)
            aLines.Add(New sLine2D(aX(k), inB.MinY, aX(k), inB.MaxY))
        Next k
        Return aLines
    End Function

    ''' <summary>
    ''' Ribs of direction 2: lines along X across inB, at Y positions inSp apart.
    ''' </summary>
    Private Function GenYRibLinesInPlan(ByVal inB As sBounds2D, ByVal inOff As Double, ByVal inSp As Double, ByVal inW As Double) As sLines2D
        ' Each line spans the full X range of inB at its Y value.
        Dim aY() As Double = GetRibFaces(GetRibPositions(inB.MinY, inB.MaxY, inOff, inSp), inW)
        Dim aLines As New sLines2D(0)
        For k As Integer = 1 To aY.GetUpperBound(0)
            aLines.Add(New sLine2D(inB.MinX, aY(k), inB.MaxX, aY(k)))
        Next k
        Return aLines
    End Function

    ''' <summary>
    ''' Both rib directions, each line broken where it meets a rib of the other direction: between
    ''' the crossings for centre lines, between the other ribs' faces when widths are given.
    ''' </summary>
    Private Function GenXYRibSegmentLinesInPlan(ByVal inB As sBounds2D, ByVal inOffX As Double, ByVal inOffY As Double, _
                                                ByVal inSpX As Double, ByVal inSpY As Double, _
                                                ByVal inWX As Double, ByVal inWY As Double) As sLines2D
        ' Positions feed both the line coordinates and the gaps: the faces give where a line is
        ' drawn, and the other direction's gaps give where it is broken.
        Dim aXPos() As Double = GetRibPositions(inB.MinX, inB.MaxX, inOffX, inSpX)
        Dim aYPos() As Double = GetRibPositions(inB.MinY, inB.MaxY, inOffY, inSpY)
        Dim aX() As Double = GetRibFaces(aXPos, inWX)
        Dim aY() As Double = GetRibFaces(aYPos, inWY)
        Dim aXGaps() As Double = GetRibGaps(inB.MinX, inB.MaxX, aXPos, inWX)
        Dim aYGaps() As Double = GetRibGaps(inB.MinY, inB.MaxY, aYPos, inWY)
        Dim aLines As New sLines2D(0)
        For k As Integer = 1 To aX.GetUpperBound(0)
            ' Each direction-1 line is emitted once per Y gap, so it is interrupted wherever a
            ' direction-2 rib (or its width) crosses it. When one spacing is zero, that direction
            ' has no lines and the other gets one full-length piece per line.
            For g As Integer = 1 To aYGaps.GetUpperBound(0) Step 2
                aLines.Add(New sLine2D(aX(k), aYGaps(g), aX(k), aYGaps(g + 1)))
            Next g
        Next k
        For k As Integer = 1 To aY.GetUpperBound(0)
            For g As Integer = 1 To aXGaps.GetUpperBound(0) Step 2
                aLines.Add(New sLine2D(aXGaps(g), aY(k), aXGaps(g + 1), aY(k)))
            Next g
        Next k
        Return aLines
    End Function

    ''' <summary>
    ''' Cuts the slab along inLine and returns section polygons in a frame where X is the distance
    ''' along the line from Pt1 and Y is the level. Slab strips come first; when inIncludeRibs is
    ''' set, rib trapezoids follow and everything is merged.
    ''' </summary>
    Public Function GetPolygonsInSection(ByVal inLine As sLine2D, _
                                         ByVal inIncludeRibs As Boolean) As sPolygons2D
        'get inline angle
        Dim ptAngle As Double = inLine.AngleDeg
        Dim bounds = New sBounds2D
        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        Dim leng As Double = inLine.Length

        mainPG.CheckAndFix()

        'move polygon as inLine first pt is at 00.
        mainPG.Move(-inLine.Pt1.X, -inLine.Pt1.Y)

        'rotate  polygon so the inline lays along the X 
        mainPG.Rotate(ptAngle)

        'get bounds
        mainPG.UpdateBounds(bounds)

        GetPolygonsInSection = New sPolygons2D
        'check if wall is within inline clipping
        If bounds.MaxX > 0 And bounds.MinX < leng Then

            If bounds.MinY < 0 And bounds.MaxY > 0 Then

                ' The cut line runs past the polygon on both sides so that ClipLine returns every
                ' piece where the line is inside the outline.
                Dim inPgLine As New sLine2D(bounds.MinX - 10, 0, bounds.MaxX + 100, 0)

                'clip the line to BB
                Dim intLines As sLines2D
                intLines = mainPG.ClipLine(inPgLine)

                Dim i As Integer
                Dim ii As Integer
                Dim Cnt As Integer = intLines.Count

                GetPolygonsInSection = New sPolygons2D(Cnt)

                Dim botSF As Double = OffsetZ - TopSlab
                Dim topSF As Double = OffsetZ


                With GetPolygonsInSection
                    For i = 1 To Cnt
                        .Polygons(i) = New sPolygon2D
                        ' Each inside piece becomes a rectangle over its X extent, from the slab
                        ' bottom (OffsetZ - TopSlab) up to OffsetZ.
                        .Polygons(i).MakeFromLineAlongX(intLines(i), botSF, topSF, False)


                    Next


                    If inIncludeRibs Then
                        ' Rib segments are used so each crossing with the cut line is found once
                        ' per rib piece; they are moved and rotated into the same section frame as
                        ' the polygon.
                        Dim ribLines As sLines2D = GenerateRibCenterLinesSegmentsInPlan()

                        ribLines.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                        ribLines.Rotate(ptAngle)
                        Dim rCount As Integer = ribLines.Count

                        ' The array is sized for the worst case of every rib piece crossing, then
                        ' trimmed to the actual hits after the loop.
                        ReDim Preserve .Polygons(Cnt + rCount)

                        Dim intPt(0) As sPoint2D
                        Dim x As Double
                        Dim ptX As Double
                        Dim d As Integer = 0

                        For ii = 1 To rCount
                            If mVectors.SegmentIntersection2D(inPgLine, _
                                                              ribLines.Item(ii), intPt) _
                                                        = LineLineChecks.Intersect Then

                                'get angle 
                                ptAngle = mVectors.AngleBetweenLinesIn2D(inPgLine, _
                                                                         ribLines.Item(ii), True)

                                ' The angle helper's value is converted with RadToDegDouble, and
                                ' the absolute value is taken so only the size of the angle
                                ' matters.
                                ptAngle = Math.Abs(RadToDegDouble(ptAngle))
                                x = inPgLine.Pt1.DistanceFromPoint(intPt(1))

                                d += 1

                                .Polygons(Cnt + d) = New sTrapezoid(Depth, RibTopB, RibBotB).ToPolygon

                                ' An oblique cut shows a rib wider than it is, so the trapezoid is
                                ' stretched by 1/cos of the deviation from square. For example, a
                                ' 60° crossing gives 90 - 60 = 30 and a factor of about 1.155. At
                                ' 10° or less the cut is nearly along the rib and a fixed factor
                                ' of 5 is used.
                                If ptAngle > 10 Then
                                    ptAngle = Math.Abs(90 - ptAngle)
                                    ptX = 1 / Math.Cos(DegToRadDouble(ptAngle))
                                Else
                                    ptX = 5
                                End If

                                ' The trapezoid is placed at the crossing's X and at mid-depth,
                                ' OffsetZ - Depth/2.
                                botSF = OffsetZ - (0.5 * Depth)

                                .Polygons(Cnt + d).Scale(ptX, 1)
                                .Polygons(Cnt + d).Move(intPt(1).X, botSF)

                            End If

                        Next

                        ReDim Preserve .Polygons(Cnt + d)
                        ' MergeOneByOne combines the slab strips and the rib trapezoids into the
                        ' final outline.
                        .MergeOneByOne()

                    End If



                End With

            Else
                'the inline is not in contact with wall
                GetPolygonsInSection = New sPolygons2D(0)
            End If

        Else
            'the inline is not in contact with wall
            GetPolygonsInSection = New sPolygons2D(0)
        End If


    End Function

    ''' <summary>
    ''' Adds rib notches to section polygons already in inPgs, which must be in the section frame
    ''' built from the same inLine. Each rib trapezoid found here (one unit shorter than Depth) is
    ''' stitched into the horizontal edge of the enclosing polygon by inserting four points.
    ''' </summary>
    Public Sub AddRibSectionsToSection(ByVal inLine As sLine2D, _
                                    ByRef inPgs As sPolygons2D)

        Dim ptAngle As Double = inLine.AngleDeg
        Dim bounds = New sBounds2D
        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        Dim leng As Double = inLine.Length

        mainPG.CheckAndFix()

        'move polygon as inLine first pt is at 00.
        mainPG.Move(-inLine.Pt1.X, -inLine.Pt1.Y)

        'rotate  polygon so the inline lays along the X 
        mainPG.Rotate(ptAngle)

        'get bounds
        mainPG.UpdateBounds(bounds)

        ' Same reach test as GetPolygonsInSection; if it fails, inPgs is left unchanged.
        If bounds.MaxX > 0 And bounds.MinX < leng Then

            If bounds.MinY < 0 And bounds.MaxY > 0 Then

                Dim inPgLine As New sLine2D(bounds.MinX - 10, 0, bounds.MaxX + 100, 0)

                'clip the line to BB
                Dim intLines As sLines2D
                intLines = mainPG.ClipLine(inPgLine)


                Dim botSF As Double = OffsetZ - TopSlab
                Dim topSF As Double = OffsetZ

                Dim ribLines As sLines2D = GenerateRibCenterLinesSegmentsInPlan()

                ribLines.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                ribLines.Rotate(ptAngle)
                Dim rCount As Integer = ribLines.Count

                Dim d As Integer
                Dim ii As Integer

                Dim pgs As sPolygons2D = New sPolygons2D(rCount)
                Dim rSpacing(rCount) As Double

                'create transitional polygons in a temp variable
                Dim intPt(0) As sPoint2D
                Dim x As Double
                Dim ptX As Double


                d = 0

                For ii = 1 To rCount
                    If mVectors.SegmentIntersection2D(inPgLine, _
                                                      ribLines.Item(ii), intPt) _
                                                = LineLineChecks.Intersect Then

                        'get angle 
                        ptAngle = mVectors.AngleBetweenLinesIn2D(inPgLine, _
                                                                 ribLines.Item(ii), True)

                        ptAngle = Math.Abs(RadToDegDouble(ptAngle))
                        x = inPgLine.Pt1.DistanceFromPoint(intPt(1))

                        d += 1

                        ' The trapezoids are built, scaled and placed exactly as in
                        ' GetPolygonsInSection, but are kept in pgs instead of being merged.
                        pgs.Polygons(d) = New sTrapezoid(Depth - 1, RibTopB, RibBotB).ToPolygon

                        If ptAngle > 10 Then
                            ptAngle = Math.Abs(90 - ptAngle)
                            ptX = 1 / Math.Cos(DegToRadDouble(ptAngle))
                        Else
                            ptX = 5
                        End If

                        botSF = OffsetZ - (0.5 * Depth)

                        pgs.Polygons(d).Scale(ptX, 1)
                        pgs.Polygons(d).Move(intPt(1).X, botSF)
                        rSpacing(d) = intPt(1).X

                    End If

                Next

                ' pgs and rSpacing are trimmed to the d ribs that crossed the cut line.
                ReDim Preserve pgs.Polygons(d)
                ReDim Preserve rSpacing(d)


                'Go throu the final polygons and divide them in two if needed

                Dim outPG As sBounds2D
                Dim leftSideLine As sLine2D
                Dim rightSideLine As sLine2D

                Dim newIntPoints() As sPoint2D
                Dim pgIntPts() As sPoint2D
                Dim i As Integer
                Dim ii2 As Integer
                Dim sCount As Integer
                Dim i2 As Integer
                Dim inPG As sBounds2D

                For i = 1 To d


                    outPG = New sBounds2D
                    pgs(i).UpdateBounds(outPG)
                    ' Points 1-2 and 3-4 of the trapezoid polygon are taken as its two slanted
                    ' sides; they are used to find where the sides meet the host edge.
                    leftSideLine = New sLine2D(pgs(i).Points(1), pgs(i).Points(2))
                    rightSideLine = New sLine2D(pgs(i).Points(3), pgs(i).Points(4))

                    For i2 = 1 To inPgs.Count

                        inPG = New sBounds2D
                        inPgs.Polygons(i2).UpdateBounds(inPG)

                        'check if inPG is around outPG
                        If outPG.MinX > inPG.MinX And outPG.MaxX < inPG.MaxX Then
                            'and find edge line to insert new points.

                            sCount = inPgs.Polygons(i2).Points.Count

                            For ii2 = 1 To sCount - 1

                                Dim line2D As New sLine2D(inPgs.Polygons(i2).Points.Points(ii2), _
                                        inPgs.Polygons(i2).Points.Points(ii2 + 1))

                                'line2D is along x and out polygon intersects it
                                If line2D.IsAlongX AndAlso (outPG.MinY < line2D.Pt1.Y And outPG.MaxY > line2D.Pt1.Y) Then

                                    'pg out is enclosed by line2D 
                                    If line2D.Pt1.X < outPG.MinX And line2D.Pt2.X > outPG.MaxX Then

                                        'under new side we insert new points

                                        line2D.CheckIntersectionWithLine(leftSideLine, newIntPoints)

                                        line2D.CheckIntersectionWithLine(rightSideLine, pgIntPts)

                                        ' For an edge running left to right, the points go in the
                                        ' order left-side hit, left corner, right corner,
                                        ' right-side hit. The boundary thus turns down into the
                                        ' rib and back up without crossing itself.
                                        inPgs.Polygons(i2).Points.InsertPoint(newIntPoints(1), ii2)
                                        inPgs.Polygons(i2).Points.InsertPoint(leftSideLine.Pt1, ii2 + 1)
                                        inPgs.Polygons(i2).Points.InsertPoint(rightSideLine.Pt2, ii2 + 2)
                                        inPgs.Polygons(i2).Points.InsertPoint(pgIntPts(1), ii2 + 3)
                                        ' ii2 advances past the four points just inserted so the
                                        ' new notch edges are not tested again.
                                        ii2 = ii2 + 4
                                        sCount = sCount + 4

                                    ElseIf line2D.Pt2.X < outPG.MinX And line2D.Pt1.X > outPG.MaxX Then

                                        line2D.CheckIntersectionWithLine(leftSideLine, newIntPoints)

                                        line2D.CheckIntersectionWithLine(rightSideLine, pgIntPts)

                                        inPgs.Polygons(i2).Points.InsertPoint(pgIntPts(1), ii2)
                                        inPgs.Polygons(i2).Points.InsertPoint(rightSideLine.Pt2, ii2 + 1)
                                        inPgs.Polygons(i2).Points.InsertPoint(leftSideLine.Pt1, ii2 + 2)
                                        inPgs.Polygons(i2).Points.InsertPoint(newIntPoints(1), ii2 + 3)
                                        ii2 = ii2 + 4
                                        sCount = sCount + 4

                                    End If

                                End If


                            Next


                        End If

                    Next

                Next


            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns one copy of this outline per piece produced by inPG.ClipPolygon(MidPlane), each copy
    ''' with MidPlane replaced by its piece. No pieces gives an empty collection.
    ''' </summary>
    Public Function ClipByPolygon(ByVal inPG As sPolygon2D) As sSDWaffleOutlines
        Dim pgs As sPolygons2D = inPG.ClipPolygon(MidPlane)
        Dim i, Cnt As Integer

        Cnt = pgs.Count
        ClipByPolygon = New sSDWaffleOutlines(Cnt)

        With ClipByPolygon
            For i = 1 To Cnt
                .Item(i) = Me.Duplicate
                .Items(i).MidPlane = pgs(i)
            Next
        End With

    End Function


    ''' <summary>
    ''' Reads child lines until inEndTag or end of file. Each recognised tag sets one field and
    ''' unknown tags are skipped, so the order of tags in the file does not matter.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                                ByVal inEndTag As String) As Boolean
        Dim Error1 As Exception
        While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"
                    Caption = inFile.ValString
                Case "ModelID"
                    ModelID = inFile.ValString
                Case "Depth"
                    Depth = inFile.ValDouble
                Case "TopSlab"
                    TopSlab = inFile.ValDouble
                Case "RibTopB"
                    RibTopB = inFile.ValDouble
                Case "RibBotB"
                    RibBotB = inFile.ValDouble
                Case "RibSpacing1"
                    RibSpacing1 = inFile.ValDouble
                Case "RibSpacing2"
                    RibSpacing2 = inFile.ValDouble
                Case "HaveRib1"
                    HaveRib1 = inFile.ValBool
                Case "HaveRib2"
                    HaveRib2 = inFile.ValBool
                Case "OffsetZ"
                    OffsetZ = inFile.ValDouble
                Case "SectionType"
                    Try
                        ' Enum.Parse needs the text to name a member of ADISlabSectionTypes; any
                        ' text that fails to parse falls back to Regular instead of stopping the
                        ' read.
                        SectionType = CType(System.Enum.Parse(GetType(ADISlabSectionTypes), inFile.ValString), _
                                                ADISlabSectionTypes)
                    Catch Error1
                        SectionType = ADISlabSectionTypes.Regular
                    End Try
                Case "RCMaterialProps"
                    ' Nested blocks are read by their own ReadFromXML, which consumes lines up to
                    ' the block's closing tag before this loop continues.
                    MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "MidPlane"
                    MidPlane.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SectionID"
                    SectionID = inFile.ValString
                Case inEndTag
                    Exit While
            End Select
        End While
    End Function

    ''' <summary>
    ''' Writes the values one indent level deeper than the node tags. Doubles go through DblToStr,
    ''' and the tag names match the cases in ReadFromXML.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, _
                                ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)

            .WriteValueLine("ModelID", ModelID, inTabs + 1)
            .WriteValueLine("GroupID", GroupID, inTabs + 1)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteValueLine("Depth", DblToStr(Depth), inTabs + 1)
            .WriteValueLine("TopSlab", DblToStr(TopSlab), inTabs + 1)
            .WriteValueLine("RibTopB", DblToStr(RibTopB), inTabs + 1)
            .WriteValueLine("RibBotB", DblToStr(RibBotB), inTabs + 1)
            .WriteValueLine("RibSpacing1", DblToStr(RibSpacing1), inTabs + 1)
            .WriteValueLine("RibSpacing2", DblToStr(RibSpacing2), inTabs + 1)
            .WriteValueLine("HaveRib1", HaveRib1.ToString, inTabs + 1)
            .WriteValueLine("HaveRib2", HaveRib2.ToString, inTabs + 1)
            .WriteValueLine("SectionType", SectionType.ToString, inTabs + 1)
            .WriteValueLine("SectionID", SectionID, inTabs + 1)
            .WriteValueLine("OffsetZ", DblToStr(OffsetZ), inTabs + 1)

            ' The tag is set here so the written block opens with "MidPlane", which ReadFromXML
            ' looks for.
            MidPlane.XMLTag = "MidPlane"
            MidPlane.WriteToXML(inFile, inTabs + 1)

            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function


End Structure

''' <summary>
''' A 1-based growable list of outlines; slot 0 exists but is not counted.
''' </summary>
Public Structure sSDWaffleOutlines
    Public IDName As String
    Public Items() As sSDWaffleOutline

    Public Sub New(ByVal inCount As Integer)
        ' inCount usable slots, 1..inCount; New(0) gives an empty list with Count 0.
        ReDim Items(inCount)
    End Sub

    Public Sub Add(ByVal inObj As sSDWaffleOutline)
        Dim Cnt As Integer = Count() + 1
        ' ReDim Preserve also works when Items is still Nothing, so the first Add creates the
        ' array with slot 1.
        ReDim Preserve Items(Cnt)

        Items(Cnt) = inObj
    End Sub

    Public Sub Add(ByVal inObjs As sSDWaffleOutlines)
        Dim i As Integer
        Dim Cnt1 As Integer = inObjs.Count
        Dim Cnt As Integer = Count()

        ' The array is grown once, and the incoming items are copied after the current last item.
        ReDim Preserve Items(Cnt + Cnt1)
        For i = 1 To Cnt1
            Items(Cnt + i) = inObjs(i)
        Next
    End Sub

    Public Function Count() As Integer
        If Not Items Is Nothing Then
            ' The upper bound is the count because slot 0 is not used.
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    Default Public Property Item(ByVal Index As Integer) As sSDWaffleOutline
        Get
            ' Out-of-range reads return a default outline rather than throwing, and out-of-range
            ' writes are ignored. Index 0 is accepted by both.
            If Index >= 0 AndAlso Index <= Count() Then
                Return Items(Index)
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal Value As sSDWaffleOutline)
            If Index >= 0 AndAlso Index <= Count() Then
                Items(Index) = Value
            End If
        End Set
    End Property

    Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                                ByVal inEndTag As String) As Boolean
        ' Starts with 10 slots and grows by 10 past the needed index. The array is trimmed to the
        ' items read.
        Dim ii As Integer = 10

        ReDim Items(ii)
        Dim i As Integer = 0


        While Not inFile.EOF()
            inFile.ReadNextLine()

            Select Case inFile.TagText
                Case "WaffleOutline"
                    i = i + 1
                    ' For example, the 11th outline finds the upper bound at 10 and grows the
                    ' array to 21, so the next ten items need no resize.
                    If i > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(i + 10)
                    End If

                    ' Each block fills its slot in place up to the block's own closing tag.
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)

                Case inEndTag
                    ReDim Preserve Items(i)
                    Exit While
            End Select

        End While
        ' Trims again so a file that ends before inEndTag still leaves Count equal to the number
        ' of outlines read.
        ReDim Preserve Items(i)
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, _
                                ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        Dim i As Integer
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For i = 1 To Count()
                ' Each item is written under "WaffleOutline", the tag the reader counts items by.
                Items(i).WriteToXML(inFile, inTabs + 1, "WaffleOutline")
            Next i
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function

End Structure

''' <summary>
''' Plan outline of an opening: a polygon with thickness and grouping data, used for section cuts,
''' clipping and offset perimeter lines.
''' </summary>
Public Structure sSDOpeningOutline
    Public ModelID As String
    Public IDName As String
    Public GroupID As Integer
    Public Thickness As Double


    Public MidPlane As sPolygon2D
    Public SectionType As ADISlabSectionTypes

    Public Tag As String

    Public Function Duplicate() As sSDOpeningOutline
        Duplicate = Me
        Duplicate.MidPlane = MidPlane.Duplicate
    End Function

    Public Sub UpdateBounds(ByRef inBounds As sBounds2D)
        MidPlane.UpdateBounds(inBounds)
    End Sub

    ''' <summary>
    ''' Uses the same transform and reach tests as the slab section. Each inside piece of the cut
    ''' line becomes a rectangle from -200 to 200 in level, so the opening spans the full slab
    ''' height.
    ''' </summary>
    Public Function GetPolygonsInSection(ByVal inLine As sLine2D) As sPolygons2D
        'get inline angle
        Dim ptAngle As Double = inLine.AngleDeg
        Dim bounds = New sBounds2D
        Dim mainPG As sPolygon2D = MidPlane.Duplicate
        Dim leng As Double = inLine.Length

        mainPG.CheckAndFix()

        'move polygon as inLine first pt is at 00.
        mainPG.Move(-inLine.Pt1.X, -inLine.Pt1.Y)

        'rotate  polygon so the inline lays along the X 
        mainPG.Rotate(ptAngle)

        'get bounds
        mainPG.UpdateBounds(bounds)

        GetPolygonsInSection = New sPolygons2D
        'check if wall is within inline clipping
        If bounds.MaxX > 0 And bounds.MinX < leng Then

            If bounds.MinY < 0 And bounds.MaxY > 0 Then

                Dim inPgLine As New sLine2D(bounds.MinX - 10, 0, bounds.MaxX + 100, 0)

                'clip the line to BB
                Dim intLines As sLines2D
                intLines = mainPG.ClipLine(inPgLine)

                Dim i As Integer
                Dim Cnt As Integer = intLines.Count

                GetPolygonsInSection = New sPolygons2D(Cnt)

                Dim botSF As Double = -200
                Dim topSF As Double = 200

                With GetPolygonsInSection
                    For i = 1 To Cnt
                        .Polygons(i).MakeFromLineAlongX(intLines(i), botSF, topSF, False)
                    Next

                End With

            Else
                'the inline is not in contact with wall
                GetPolygonsInSection = New sPolygons2D(0)
            End If

        Else
            'the inline is not in contact with wall
            GetPolygonsInSection = New sPolygons2D(0)
        End If


    End Function

    ''' <summary>
    ''' One copy of the opening per clipped piece, as in the slab version; an empty clip gives an
    ''' empty collection.
    ''' </summary>
    Public Function ClipByPolygon(ByVal inPG As sPolygon2D) As sSDOpeningOutlines
        Dim pgs As sPolygons2D = inPG.ClipPolygon(MidPlane)
        Dim i, Cnt As Integer

        Cnt = pgs.Count
        ClipByPolygon = New sSDOpeningOutlines(Cnt)

        With ClipByPolygon
            For i = 1 To Cnt
                .Item(i) = Me.Duplicate
                .Items(i).MidPlane = pgs(i)
            Next
        End With

    End Function


    ''' <summary>
    ''' Only the MidPlane block is read; every other tag up to inEndTag is skipped.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, _
                                ByVal inEndTag As String) As Boolean
        While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "MidPlane"
                    MidPlane.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit While
            End Select
        End While
    End Function

    ''' <summary>
    ''' Returns the edges of MidPlane offset by inOffset, each edge then lengthened by inLExtension
    ''' at both ends.
    ''' </summary>
    Public Function GetPerimeterLines(ByVal inOffset As Double, _
                                        ByVal inLExtension As Double) As sLines2D
        Dim bounds As New sBounds2D
        Dim ix As Integer
        Dim pgMin As Double = 24

        MidPlane.UpdateBounds(bounds)
        ' Both the width and the height must exceed 24. For example, a 20 by 100 opening returns
        ' no lines.
        If bounds.Width > pgMin And bounds.Height > pgMin Then
            'Expand area by inx

            Dim pgOut As sPolygon2D = MidPlane.Duplicate

            pgOut.CheckAndFix()
            ' Expand runs on the fixed copy, so MidPlane itself keeps its shape.
            pgOut.Expand(inOffset)

            GetPerimeterLines = pgOut.GetLines

            For ix = 1 To GetPerimeterLines.Count
                GetPerimeterLines.Lines(ix).ExpandShrink(inLExtension, inLExtension, False)
            Next

        Else
            GetPerimeterLines = New sLines2D(0)
        End If


    End Function

    ''' <summary>
    ''' Writes the opening's values and MidPlane two indent levels below the node tags.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, _
                                ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)

            .WriteValueLine("ModelID", ModelID, inTabs + 2)
            .WriteValueLine("GroupID", GroupID, inTabs + 2)
            .WriteValueLine("Thickness", DblToStr(Thickness), inTabs + 2)

            MidPlane.XMLTag = "MidPlane"
            MidPlane.WriteToXML(inFile, inTabs + 2)

            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function

End Structure

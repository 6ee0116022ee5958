' Holds one continuous concrete beam run: a centre line CLine, its beam pieces, the columns and
' walls it meets above and below, and XSRange, a 1-based list of cross-section spans measured
' along CLine from Pt1 (slot 0 is never read). The Find methods fill the support lists by
' geometric tests against CLine. UpdateXSRangeForSlabs then splits each span into slab-covered
' pieces that GetPolygonsInSection later reads, so it must run first for sections to reflect the
' slabs. The polygon methods work in a local frame with Pt1 at the origin and X along the line,
' then rotate by minus the line angle and move by Pt1 back to plan coordinates;
' GetPolygonsInElevation builds on GetPolygonsInPlan. WriteToXML and ReadFromXML round-trip the
' written fields by tag name, and Option Compare Text makes those tag matches and the other string
' comparisons here case-insensitive.
Option Compare Text

Partial Public Structure sSDRCContBeam
    Implements IComparable

#Region " Variable Declarations "

    'required to find its shape in the model
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public StoryID As Integer
    Public GroupID As Integer  'hard attached at detailer start
    ''' <summary>
    ''' Reference line for the whole run: every local frame below starts at Pt1 with X running
    ''' toward Pt2, so changing either end moves every derived polygon and every span station.
    ''' </summary>
    Public CLine As sLine2D
    'Number of beams and design sections are same as here
    Public Beams As sSDRCBeams
    'above the cline only
    Public UpperCols As sSDRCColumns
    'below the cline only
    Public LowerCols As sSDRCColumns
    'above the cline only
    Public UpperWalls As sSDRCWalls
    'below the cline only
    Public LowerWalls As sSDRCWalls
    ''' <summary>
    ''' Slot 0 is left unused; entries 1 to the upper bound each cover X1 to X2 along CLine, hold
    ''' their section in XS, and hold the slab pieces found by UpdateXSRangeForSlabs in InSlabLins.
    ''' </summary>
    Public XSRange() As sSDXSRange	   'Unwinds the XSections for end offsets and itersections
    Public DesignPts As sSDBeamDesignPoints
    'the z offset needs to reference from the slab level which may change if moved
    Public OffsetZ As Double
    Public Offset1 As Double
    Public Offset2 As Double
    'start and end offsets reference the CLine
    Public StartOffset As Double
    ''' <summary>
    ''' StartOffset lengthens only the first span backward and EndOffset only the last span forward
    ''' in the plan polygons; with a single span both apply to it.
    ''' </summary>
    Public EndOffset As Double
    Public MatProps As sMatPropRC
    Public IsMaster As Boolean
    Public MasterID As String
    Public SimilarList As String
    'a list of lines with in the line to which the dims can be applied (which lines the dimensions ( 'similar' dims) can be apped to)  
    Public SimilarCLines As sLines2D
    Public Alive As Boolean

    Public Tag As String
    Public XMLTag As String
#End Region

    ''' <summary>
    ''' Returns an array with upper bound Beams.Count, where slot i holds beam i's ModelID as an
    ''' integer; slot 0 and any beam whose ModelID is empty stay 0, and a non-numeric ModelID makes
    ''' CInt throw.
    ''' </summary>
    Public Function GetModelIDs() As Integer()
        Dim i As Integer
        Dim aIDs() As Integer
        Dim aCount As Integer
        Dim aBmBs As sSDRCBeam
        aCount = Beams.Count()
        ReDim aIDs(aCount)
        For i = 1 To aCount
            aBmBs = Beams(i)
            If aBmBs.ModelID = "" Then
            Else
                aIDs(i) = CInt(Beams(i).ModelID)
            End If
        Next i
        GetModelIDs = aIDs
    End Function

    ''' <summary>
    ''' Replaces both column lists with copies of the input columns whose Center lies on CLine
    ''' within inTol; a Location of Above sends a column to UpperCols and any other location sends
    ''' it to LowerCols.
    ''' </summary>
    Public Sub FindAndAddColumns(ByVal inCols As sSDRCColumns, ByVal inTol As Double)
        Dim i As Integer, aCount As Integer
        Dim aPt As sPoint2D
        Dim aCountTop As Integer, aCountBot As Integer
        aCount = inCols.Count()
        ' Sized to the largest possible match count so the two counters can fill from slot 1
        ' without growing the arrays; whatever the lists held before is dropped here.
        ReDim UpperCols.Items(aCount), LowerCols.Items(aCount)
        aCountBot = 0
        aCountTop = 0
        For i = 1 To aCount
            aPt = inCols.Item(i).Center
            If CLine.IsPointOnLine(aPt, inTol) Then
                'found one
                If inCols.Item(i).Location = WallColLocationTypes.Above Then
                    aCountTop += 1
                    UpperCols.Item(aCountTop) = inCols.Item(i).Duplicate
                Else
                    aCountBot += 1
                    LowerCols.Item(aCountBot) = inCols.Item(i).Duplicate
                End If
            End If
        Next i
        ' Trims each list to the number found; when nothing matches, only the unused slot 0
        ' remains.
        ReDim Preserve LowerCols.Items(aCountBot)
        ReDim Preserve UpperCols.Items(aCountTop)
    End Sub

    ''' <summary>
    ''' Replaces both wall lists with copies of the input walls whose centre line crosses CLine,
    ''' reported as Intersect. Every other result, a collinear wall included, is skipped, and unlike
    ''' the column search no tolerance is applied.
    ''' </summary>
    Public Sub FindAndAddWalls(ByVal inWalls As sSDRCWalls)
        Dim i As Integer, aCount As Integer
        Dim aILine As sLine2D, aPts() As sPoint2D
        Dim aRay As LineLineChecks
        Dim aCountTop As Integer, aCountBot As Integer
        aCount = inWalls.Count()
        ReDim UpperWalls.Items(aCount), LowerWalls.Items(aCount)
        aCountBot = 0
        aCountTop = 0
        For i = 1 To aCount
            aILine = inWalls.Item(i).CLine
            ' The crossing point is written into aPts by the check; it is reset for each wall and
            ' only the returned check result is used.
            ReDim aPts(0)
            aRay = CLine.CheckIntersectionWithLine(aILine, aPts)
            If aRay = LineLineChecks.Intersect Then
                'found one
                If inWalls.Item(i).Location = WallColLocationTypes.Above Then
                    aCountTop += 1
                    UpperWalls.Item(aCountTop) = inWalls.Item(i).Duplicate
                Else
                    aCountBot += 1
                    LowerWalls.Item(aCountBot) = inWalls.Item(i).Duplicate
                End If
            End If
        Next i
        ReDim Preserve LowerWalls.Items(aCountBot)
        ReDim Preserve UpperWalls.Items(aCountTop)
    End Sub

    ''' <summary>
    ''' Appends to LowerWalls without clearing it, whatever the panel's location, and considers only
    ''' panels on this beam's StoryID. A crossing panel is always added, while a collinear one
    ''' (SameRay) is added only when either of its end points lies on CLine within inTol.
    ''' </summary>
    Public Sub FindAndAddWallPanelsAsWalls(ByVal inPnls As sEDWallPanels, ByVal inTol As Double)
        Dim i As Integer, aCount As Integer, aAngle As Double
        Dim aLine As sLine2D
        Dim aZOffs As Double, aZHT As Double
        Dim aRay As LineLineChecks
        Dim aWall As sSDRCWall, aIWall As sSDRCWall
        Dim aCount2 As Integer
        aCount = inPnls.Count()
        aCount2 = LowerWalls.Count
        For i = 1 To aCount
            If inPnls.Item(i).StoryID = StoryID Then
                aLine = inPnls.Item(i).CLine
                aZOffs = inPnls.Item(i).ZOffset
                aZHT = aZOffs + inPnls.Item(i).Height
                aAngle = CLine.AngleToLineDeflected(aLine)
                aRay = CLine.CheckIntersectionWithLine(aLine)
                Select Case aRay
                    Case LineLineChecks.Intersect
                        aWall = New sSDRCWall(inPnls.Item(i))
                        LowerWalls.Add(aWall)
                    Case LineLineChecks.SameRay
                        If CLine.IsPointOnLine(aLine.Pt1, inTol) Or CLine.IsPointOnLine(aLine.Pt2, inTol) Then
                            aIWall = New sSDRCWall(inPnls.Item(i))
                            LowerWalls.Add(aIWall)
                        End If
                    Case Else
                End Select
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Gives the elevation extent in the local frame: X from 0 to the line length, Y from OffsetZ
    ''' less Depth up to OffsetZ plus Depth for an upturn, or plus Depth2 otherwise. Near and Far
    ''' are the negative and positive half of the narrowest width found, so for BotB 12 and TopB 48
    ''' they are -6 and 6.
    ''' </summary>
    Public Function ComputeEleBounds() As sBounds2D
        Dim aBounds As sBounds2D, i As Integer, aCount As Integer
        Dim aNear As Double, aFar As Double
        aBounds = New sBounds2D(0)
        ' These Single limits seed the search; with no spans they are returned unchanged, Near at
        ' Single.MinValue and Far at Single.MaxValue.
        aNear = Single.MinValue : aFar = Single.MaxValue
        aBounds.MinX = 0.0
        aBounds.MaxX = CLine.Length()
        aCount = XSRange.GetUpperBound(0)
        For i = 1 To aCount
            If XSRange(i).XS.SectionType = ADIBeamSectionTypes.Upturn Then
                aBounds.MaxY = System.Math.Max(aBounds.MaxY, OffsetZ + XSRange(i).XS.Depth)
                aBounds.MinY = System.Math.Min(aBounds.MinY, OffsetZ - XSRange(i).XS.Depth)
            Else
                aBounds.MaxY = System.Math.Max(aBounds.MaxY, OffsetZ + XSRange(i).XS.Depth2)
                aBounds.MinY = System.Math.Min(aBounds.MinY, OffsetZ - XSRange(i).XS.Depth)
            End If
            aNear = System.Math.Max(aNear, -XSRange(i).XS.BotB / 2)
            aNear = System.Math.Max(aNear, -XSRange(i).XS.TopB / 2)
            aFar = -aNear
        Next i
        aBounds.Far = aFar
        aBounds.Near = aNear
        Return aBounds
    End Function

    ''' <summary>
    ''' Builds the plan outline of each span, one polygon per span, or two for an upturn. It works
    ''' in the local frame and ends with one inverse transform for the whole set.
    ''' </summary>
    Public Function GetWebPolygonsInPlan() As sPolygons2D
        Dim aB As Double, aT As Double, aCount As Integer
        Dim aMeshLen As Double, aAng As Double
        Dim aPolys As sPolygons2D, aPoly As sPolygon2D
        Dim aSBt As Double, aEBt As Double, ai As Integer, aPolys2 As sPolygons2D
        aPolys = New sPolygons2D
        aPolys2 = New sPolygons2D
        aMeshLen = cApp.Tol.MeshLength
        ' Falls back to a 24 spacing when the tolerance holds 0.
        If aMeshLen = 0 Then aMeshLen = 24.0#
        aAng = CLine.AngleDeg
        aCount = XSRange.GetUpperBound(0)
        For ai = 1 To aCount
            ' Example: a single span with X1 0, Length 120, StartOffset 6 and EndOffset 9 gives a
            ' rectangle from -6 with length 135.
            If ai = 1 Then
                aSBt = Me.StartOffset
            Else
                aSBt = 0
            End If

            If ai = aCount Then
                aEBt = Me.EndOffset
            Else
                aEBt = 0
            End If
            With XSRange(ai)
                Select Case XSRange(ai).XS.SectionType
                    Case ADIBeamSectionTypes.Rectangular
                        aPolys = New sPolygons2D(1)
                        aB = XSRange(ai).XS.BotB
                        ' A zero bottom width falls back to the top width so the rectangle keeps a
                        ' size.
                        If aB = 0 Then aB = XSRange(ai).XS.TopB
                        ' A single curved beam is outlined from its whole curve, offset both ways
                        ' by the width in plan coordinates. That outline is then moved and rotated
                        ' into the local frame so the transform at the end brings it back, which
                        ' means every span gets the full curve outline and not only its X1 to X2
                        ' part.
                        If Beams.Count() = 1 And Beams(1).CLine.HasCurve Then
                            Dim aPoints As sPoints2D = Beams(1).CLine.CurveSegment.GetGeneratedPoints(aMeshLen)
                            Dim aPL2D As New sPolyLine2D(aPoints.Points)
                            aPL2D = aPL2D.GetDoubleOffsetPLine(aB)
                            aPolys(1) = New sPolygon2D(aPL2D.Points.Points)
                            aPolys.Polygons(1).Move(-CLine.Pt1.X, -CLine.Pt1.Y)
                            aPolys.Polygons(1).Rotate(aAng)
                        Else
                            ' The rectangle is centred on the line, from -B/2 across with width B,
                            ' and runs from the extended start over the extended length.
                            aPoly = New sPolygon2D(New sRectangle2D(.X1 - aSBt, -aB / 2, .Length + aSBt + aEBt, aB))
                            aPolys(1) = aPoly
                        End If
                        ' Set at the soffit, Depth below OffsetZ.
                        aPolys.Polygons(1).LevelZ = OffsetZ - .XS.Depth
                    Case ADIBeamSectionTypes.Tee, ADIBeamSectionTypes.LSection
                        aPolys = New sPolygons2D(1)
                        aB = XSRange(ai).XS.BotB
                        aT = XSRange(ai).XS.BotB

                        If Beams.Count() = 1 And Beams(1).CLine.HasCurve Then
                            Dim aPoints As sPoints2D = Beams(1).CLine.CurveSegment.GetGeneratedPoints(aMeshLen)
                            Dim aPL2D As New sPolyLine2D(aPoints.Points)
                            aPL2D = aPL2D.GetDoubleOffsetPLine(aB)
                            aPolys(1) = New sPolygon2D(aPL2D.Points.Points)
                            aPolys.Polygons(1).Move(-CLine.Pt1.X, -CLine.Pt1.Y)
                            aPolys.Polygons(1).Rotate(aAng)
                        Else
                            aPoly = New sPolygon2D(New sRectangle2D(.X1 - aSBt, -aB / 2, .Length + aSBt + aEBt, aB))
                            aPolys(1) = aPoly
                        End If

                        aPolys.Polygons(1).LevelZ = OffsetZ - .XS.Depth
                    Case ADIBeamSectionTypes.Upturn
                        ' An upturn gets two outlines: the top width at OffsetZ, and the bottom
                        ' width raised by Depth less TopT.
                        aPolys = New sPolygons2D(2)
                        aT = XSRange(ai).XS.TopB
                        aB = XSRange(ai).XS.BotB
                        If Beams.Count() = 1 And Beams(1).CLine.HasCurve Then
                            Dim aPoints As sPoints2D = Beams(1).CLine.CurveSegment.GetGeneratedPoints(aMeshLen)
                            Dim aPL2D As New sPolyLine2D(aPoints.Points)
                            aPL2D = aPL2D.GetDoubleOffsetPLine(aT)
                            aPolys(1) = New sPolygon2D(aPL2D.Points.Points)
                            aPolys.Polygons(1).Move(-CLine.Pt1.X, -CLine.Pt1.Y)
                            aPolys.Polygons(1).Rotate(aAng)
                        Else
                            aPoly = New sPolygon2D(New sRectangle2D(.X1 - aSBt, -aT / 2, .Length + aSBt + aEBt, aT))
                            aPolys(1) = aPoly
                            aPoly = New sPolygon2D(New sRectangle2D(.X1 - aSBt, -aB / 2, .Length + aSBt + aEBt, aB))
                            aPolys(2) = aPoly
                        End If
                        aPolys.Polygons(1).LevelZ = OffsetZ
                        aPolys.Polygons(2).LevelZ = OffsetZ + .XS.Depth - .XS.TopT
                End Select
            End With
            ' Collects this span's outlines; aPolys is created again in every handled case, so a
            ' section type with no case adds whatever the previous span produced.
            aPolys2.Add(aPolys)
        Next ai
        ' Rotating by minus the angle and then moving by Pt1 undoes the local transform, in that
        ' order.
        aPolys2.Rotate(-aAng)
        aPolys2.Move(CLine.Pt1.X, CLine.Pt1.Y)
        Return aPolys2
    End Function

    ''' <summary>
    ''' Plan faces of the beam, one pair per section range, built like GetWebPolygonsInPlan: the
    ''' soffit, BotB wide at OffsetZ - Depth, and the top, the wider of TopB and BotB at OffsetZ
    ''' (an upturn gives its top width at OffsetZ and its web at OffsetZ + Depth - TopT). A top face
    ''' whose middle lies inside one of inSlabOls is left out, as the slab covers it there.
    ''' </summary>
    Public Function GetPolygonsInPlan(ByVal inSlabOls As sSDSlabOutlines) As sPolygons2D
        Dim aPolys As New sPolygons2D(0)
        Dim aAng As Double = CLine.AngleDeg
        Dim aCount As Integer = 0
        ' When XSRange is Nothing, no spans are walked and an empty set is returned.
        If XSRange IsNot Nothing Then aCount = XSRange.GetUpperBound(0)
        For ai As Integer = 1 To aCount
            Dim aSBt As Double = 0, aEBt As Double = 0
            If ai = 1 Then aSBt = StartOffset
            If ai = aCount Then aEBt = EndOffset
            With XSRange(ai)
                Dim aX1 As Double = .X1 - aSBt
                Dim aL As Double = .Length + aSBt + aEBt
                Dim aB As Double = .XS.BotB
                Dim aT As Double = Math.Max(.XS.TopB, aB)
                Dim aZBot As Double = OffsetZ - .XS.Depth
                If .XS.SectionType = ADIBeamSectionTypes.Upturn Then
                    aT = .XS.TopB
                    aZBot = OffsetZ + .XS.Depth - .XS.TopT
                End If
                Dim aFace As New sPolygon2D(New sRectangle2D(aX1, -aB / 2, aL, aB))
                aFace.LevelZ = aZBot
                aPolys.Add(aFace)
                ' The test line runs along the span's centre in the local frame, then goes through
                ' the same inverse transform as the faces, because slab outlines are in plan
                ' coordinates.
                Dim aMid As New sLine2D(aX1, 0, aX1 + aL, 0)
                aMid.Rotate(-aAng)
                aMid.Move(CLine.Pt1.X, CLine.Pt1.Y)
                ' Only the midpoint is tested, so a slab covering part of the span removes the top
                ' face only when it also covers that span's middle.
                If Not inSlabOls.CheckPointInsideAny(aMid.GetMidPoint) Then
                    aFace = New sPolygon2D(New sRectangle2D(aX1, -aT / 2, aL, aT))
                    aFace.LevelZ = OffsetZ
                    aPolys.Add(aFace)
                End If
            End With
        Next ai
        ' Every face is built in the local frame, so one inverse transform places all of them.
        aPolys.Rotate(-aAng)
        aPolys.Move(CLine.Pt1.X, CLine.Pt1.Y)
        Return aPolys
    End Function

    ''' <summary>
    ''' Cuts the beam with inLine and returns the cross-section outline or outlines at the crossing.
    ''' X is the distance along inLine from its Pt1, and Y is level.
    ''' </summary>
    Public Function GetPolygonsInSection(ByVal inLine As sLine2D, ByVal inSlabOls As sSDSlabOutlines) As sPolygons2D
        Dim aPts2D(0) As sPoint2D, aNLine As sLine2D
        Dim aAng As Double, aPolys As sPolygons2D
        aAng = inLine.AngleDeg
        aPolys = New sPolygons2D(0)

        Dim aCLine As sLine2D
        Dim aCReqd As Boolean, aCpScl As Double, aSDist As Double
        ' first find where the new line intersects the current misc cline
        aNLine = inLine.Duplicate
        ' Moves inLine's Pt1 to the origin and rotates by its angle so the cut lies on +X; every
        ' other line is put through the same transform before intersecting.
        aNLine.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aNLine.Rotate(aAng)
        'now check for imtersection
        If Beams.Count() = 1 And Beams(1).CLine.HasCurve Then
            'for now using first xs as all similar
            If XSRange IsNot Nothing AndAlso XSRange.GetUpperBound(0) > 0 Then
                ' A single curved beam is cut one mesh segment at a time, and every segment the
                ' cut crosses adds a section built from the first span's XS.
                Dim aMeshLen As Double = cApp.Tol.MeshLength
                If aMeshLen = 0 Then aMeshLen = 24.0#
                Dim aPoints As sPoints2D = Beams(1).CLine.CurveSegment.GetGeneratedPoints(aMeshLen)
                Dim aPL2D As New sPolyLine2D(aPoints.Points)
                aPL2D.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                aPL2D.Rotate(aAng)

                For i As Integer = 1 To aPL2D.Points.Count - 1
                    Dim aLn As New sLine2D(aPL2D.Points(i), aPL2D.Points(i + 1))
                    ' aPts2D(1) receives the crossing point, whose X is the station along the cut.
                    Dim aRay As LineLineChecks = mVectors.SegmentIntersection2D(aLn, aNLine, aPts2D)
                    If aRay = LineLineChecks.Intersect Then
                        Dim aCReqd2 As Boolean

                        ' On a curve the slab pieces are not consulted, so GetPolygons is always
                        ' called with False here.
                        aCReqd2 = True
                        Dim aPolys2 As sPolygons2D = XSRange(1).XS.GetPolygons(Not aCReqd2)

                        aAng = mVectors.AngleBetweenLinesIn2D(aNLine, aLn, True)
                        aAng = Math.Abs(cApp.RadToDegDouble(aAng))
                        ' An oblique cut sees a wider section, so the outline is stretched across
                        ' by 1 over the cosine of the cut's deviation from square. A cut at 60
                        ' degrees to the beam gives a deviation of 30 and a factor of about 1.155,
                        ' while a square cut gives 1.
                        If Math.Abs(aAng) > 10 Then
                            aAng = Math.Abs(90 - aAng)
                            aCpScl = 1 / Math.Cos(cApp.DegToRadDouble(aAng))
                        Else
                            ' At 10 degrees or less the cut runs nearly along the beam and the
                            ' cosine rule would blow up, so a fixed factor of 5 is used.
                            aCpScl = 5
                        End If
                        aPolys2.Scale(aCpScl, 1)

                        Dim aSDist2 As Double = OffsetZ - XSRange(1).XS.Depth / 2
                        ' The section goes to the crossing station and is shifted by OffsetZ less
                        ' half the depth, so with OffsetZ 0 and Depth 24 it drops by 12.
                        aPolys2.Move(aPts2D(1).X, aSDist2)
                        ' A copy is added so that later changes to aPolys2 cannot alter the stored
                        ' outline.
                        aPolys.Add(aPolys2.Duplicate) 'it accepts by value
                    End If
                Next i
            End If

        Else
            'straight line
            aCLine = CLine.Duplicate
            ' The beam line goes into the cut's frame; the distance from its moved Pt1 to the
            ' crossing is then the station along the beam.
            aCLine.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
            aCLine.Rotate(aAng)
            'now check for imtersection
            If mVectors.SegmentIntersection2D(aCLine, aNLine, aPts2D) = LineLineChecks.Intersect Then
                'drop a line to see if it is in the slab
                Dim aDist As Double = aCLine.Pt1.DistanceFromPoint(aPts2D(1))
                ' The first span whose X1 to X2 holds the station is used, and the loop stops
                ' there; a station in no span returns the empty set.
                For i As Integer = 1 To XSRange.GetUpperBound(0)
                    If aDist >= XSRange(i).X1 And aDist <= XSRange(i).X2 Then
                        aCReqd = True ' default to slab bot is required
                        'search through all of the slab lines
                        For j As Integer = 1 To XSRange(i).InSlabLins.Count
                            ' InSlabLins is held in the local beam frame, so its X values compare
                            ' directly with the station; the first piece covering the station
                            ' decides.
                            If aDist >= XSRange(i).InSlabLins(j).Pt1.X And aDist <= XSRange(i).InSlabLins(j).Pt2.X Then
                                'this should be the line
                                aCReqd = XSRange(i).InSlabLins(j).IsAlive
                                Exit For
                            End If
                        Next

                        'use the misc Xsection outline
                        aPolys = XSRange(i).XS.GetPolygons(Not aCReqd) 'it accepts by value

                        'assume beam will be the same size correct by angle ratios
                        aAng = mVectors.AngleBetweenLinesIn2D(inLine, CLine, True)
                        aAng = System.Math.Abs(cApp.RadToDegDouble(aAng))
                        If System.Math.Abs(aAng) > 10 Then
                            aAng = System.Math.Abs(90 - aAng)
                            ' For example, a 45 degree cut stretches the width by about 1.414.
                            aCpScl = 1 / Math.Cos(cApp.DegToRadDouble(aAng))
                        Else
                            aCpScl = 5
                        End If
                        aPolys.Scale(aCpScl, 1)
                        aSDist = OffsetZ - XSRange(i).XS.Depth / 2
                        aPolys.Move(aPts2D(1).X, aSDist)
                        Exit For
                    End If
                Next i
            End If
        End If
        ' Returns an empty set when the cut misses the beam.
        Return aPolys
    End Function

    ''' <summary>
    ''' Runs the two-argument version with StartOffset and EndOffset replaced by the extensions,
    ''' which reach the result through GetPolygonsInPlan. The original values are put back only
    ''' after a normal return.
    ''' </summary>
    Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double, ByVal inExtL As Double, ByVal inExtR As Double) As sPolygons2D
        Dim aOSBt As Double = Me.StartOffset
        Dim aOEBt As Double = Me.EndOffset
        Dim aPolys As sPolygons2D = New sPolygons2D(0)
        'with extensions
        Me.StartOffset = inExtL
        Me.EndOffset = inExtR
        aPolys = Me.GetPolygonsInElevation(inLine, inViewDepth)
        'restore
        Me.StartOffset = aOSBt
        Me.EndOffset = aOEBt
        Return aPolys
    End Function

    Public Function GetPolygonsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolygons2D
        'in progress not functional yet
        Dim aAng As Double = inLine.AngleDeg, aLnL As Double = inLine.Length
        'assume the first XS for the length
        Dim aILine As sLine2D, aSBt As Double, aSBtZ As Double, aSTtZ As Double
        Dim aPolys As sPolygons2D, aPts2D As sPoints2D
        Dim aUT As Boolean
        ' The beam line is taken into the view line's frame, Pt1 at the origin and the view along
        ' +X, so the filters below read X as position along the view and Y as distance in front of
        ' it.
        aILine = CLine.Duplicate
        aPolys = New sPolygons2D(0)
        aUT = False
        Try
            aSBt = -Me.XSRange(1).XS.BotB / 2
            aSBtZ = -Me.XSRange(1).XS.Depth
            aSTtZ = -Me.XSRange(1).XS.TopT

            If XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
                aUT = True
            End If
        Catch ex As System.Exception
            'shouldnt ever but jus in case the xranges were not updated
            aSBt = 0
            aSBtZ = -12
        End Try

        aILine.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
        aILine.Rotate(aAng)

        ' Passes when the beam's X span overlaps the open range from 0 to the view line's length.
        If System.Math.Min(aILine.Pt1.X, aILine.Pt2.X) < aLnL And System.Math.Max(aILine.Pt1.X, aILine.Pt2.X) > 0.0# OrElse aILine.Pt1.X <= 0.0# And aILine.Pt2.X > 0.0# Then
            'then in the domain
            If aILine.Pt1.Y > aSBt And aILine.Pt1.Y < inViewDepth OrElse aILine.Pt2.Y > aSBt And aILine.Pt2.Y < inViewDepth Then
                ' An empty slab outline set keeps every top face, so all the plan faces give
                ' points.
                aPolys = Me.GetPolygonsInPlan(New sSDSlabOutlines(0))
                If aPolys.Count() > 0 Then
                    'Get all visible points on the x-axis and sort them
                    aPolys.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                    aPolys.Rotate(aAng)
                    For i As Integer = 1 To aPolys.Count()
                        ' Collects the X-axis points of every plan face in the view frame; after
                        ' duplicates go, consecutive points bound the strips built below.
                        aPts2D.Add(aPolys(i).GetVisiblePointsOnXAxis)
                    Next 'i

                    aPts2D.RemoveDuplicates()
                    Dim aPoints As Integer = aPts2D.Count()
                    If aPoints > 0 Then
                        ' Drops the plan faces and sizes the set for one strip between each pair
                        ' of neighbouring points, so n points give n - 1 strips from slot 1.
                        ReDim aPolys.Polygons(aPoints - 1)
                        For i As Integer = 1 To aPoints - 1
                            'for now let the maesh devide the poly lines
                            aPolys.Polygons(i).MakeFromLineAlongX(New sLine2D(aPts2D(i), aPts2D(i + 1)), aSBtZ, 0, False)
                            If aUT Then
                                ' An upturn is raised by the gap between Depth and TopT.
                                aPolys.Polygons(i).Move(0, Math.Abs(aSBtZ - aSTtZ))
                            End If
                            If OffsetZ <> 0 Then
                                aPolys.Polygons(i).Move(0, OffsetZ)
                            End If
                        Next i
                    End If
                End If
            End If
        End If
        Return aPolys
    End Function

    ''' <summary>
    ''' Marks, for each span, which parts of it lie under slab. Slab and waffle mid-planes are taken
    ''' as solid areas and openings as holes, and the result is stored in InSlabLins for
    ''' GetPolygonsInSection.
    ''' </summary>
    Public Sub UpdateXSRangeForSlabs(ByVal inMod As sSDModel)
        Dim aCount As Integer, aSLins As sLines2D, aAng As Double
        'from first beam XS range update the InSlabboolean
        aCount = XSRange.GetUpperBound(0)
        aAng = CLine.AngleDeg
        Dim aPolys As sPolygons2D = New sPolygons2D
        For i As Integer = 1 To inMod.Slabs.Count
            Dim aSlabO As sSDSlabOutline = inMod.Slabs.Item(i)
            Dim aPoly As sPolygon2D = aSlabO.MidPlane.Duplicate
            aPoly.IsHole = False
            aPolys.Add(aPoly)
        Next i
        For i As Integer = 1 To inMod.Waffles.Count
            Dim aSlabO As sSDWaffleOutline = inMod.Waffles.Item(i)
            Dim aPoly As sPolygon2D = aSlabO.MidPlane.Duplicate
            aPoly.IsHole = False
            aPolys.Add(aPoly)
        Next i
        For i As Integer = 1 To inMod.Openings.Count
            Dim aSlabO As sSDOpeningOutline = inMod.Openings.Item(i)
            Dim aPoly As sPolygon2D = aSlabO.MidPlane.Duplicate
            aPoly.IsHole = True
            aPolys.Add(aPoly)
        Next i
        ' Every edge of every outline splits each span, so no piece crosses an edge and its
        ' midpoint decides for the whole piece.
        aSLins = aPolys.GetLines
        For j As Integer = 1 To aCount
            ' The span is built in the local frame and then taken to plan coordinates to meet the
            ' outlines.
            Dim aLine As New sLine2D(XSRange(j).X1, 0, XSRange(j).X2, 0)
            aLine.Rotate(-aAng)
            aLine.Move(CLine.Pt1.X, CLine.Pt1.Y)
            Dim aLins As sLines2D = aLine.DevideByLines(aSLins)
            For k As Integer = 1 To aLins.Count
                ' A piece starts as not in slab. Any solid outline holding its midpoint marks it
                ' alive, and a hole holding it marks it not alive and ends the search; since holes
                ' are added after all solids, an opening always wins.
                aLins.Lines(k).Alive = False
                For m As Integer = 1 To aPolys.Count
                    Dim aPoly As sPolygon2D = aPolys(m)
                    If aPoly.IsHole Then 'probably not an op in misc
                        If aPolys(m).CheckPointInside(aLins(k).GetMidPoint) Then
                            aLins.Lines(k).Alive = False
                            Exit For
                        End If
                    Else
                        If aPolys(m).CheckPointInside(aLins(k).GetMidPoint) Then
                            aLins.Lines(k).Alive = True
                        End If
                    End If
                Next
            Next
            ' Taken back into the local frame so that X values are stations along CLine.
            aLins.Move(-CLine.Pt1.X, -CLine.Pt1.Y)
            aLins.Rotate(aAng)
            aLins.SortByStartPOint("X", False)
            XSRange(j).InSlabLins = aLins
        Next j
    End Sub

    ''' <summary>
    ''' Returns the top width at station inX. A station before the first span or after the last
    ''' takes that end span; otherwise the first span whose range, widened on both sides by 100
    ''' times the point-merge tolerance, holds inX is used.
    ''' </summary>
    Public Function XSTopWidthForDist(ByVal inX As Double) As Double
        ' Example: with a tolerance of 0.001 the slack is 0.1, so for spans 0 to 120 and 120 to
        ' 240, a station of 120.05 still returns the first span.
        Dim aCount As Integer, aXT As Double = cApp.Tol.PointMerge * 100
        aCount = XSRange.GetUpperBound(0)
        ' With no spans, or a station in a gap wider than the slack, the function ends without
        ' Return and gives 0.
        If aCount > 0 Then
            If inX < XSRange(1).X1 Then
                Return XSRange(1).XS.TopB
            ElseIf inX > XSRange(aCount).X2 Then
                Return XSRange(aCount).XS.TopB
            End If
            For i As Integer = 1 To aCount
                If inX + aXT >= XSRange(i).X1 And inX - aXT <= XSRange(i).X2 Then
                    Return XSRange(i).XS.TopB
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Same lookup as XSTopWidthForDist, returning the bottom width.
    ''' </summary>
    Public Function XSBotWidthForDist(ByVal inX As Double) As Double
        Dim aCount As Integer, aXT As Double = cApp.Tol.PointMerge * 100
        aCount = XSRange.GetUpperBound(0)
        If aCount > 0 Then
            If inX < XSRange(1).X1 Then
                Return XSRange(1).XS.BotB
            ElseIf inX > XSRange(aCount).X2 Then
                Return XSRange(aCount).XS.BotB
            End If
            For i As Integer = 1 To aCount
                If inX + aXT >= XSRange(i).X1 And inX - aXT <= XSRange(i).X2 Then
                    Return XSRange(i).XS.BotB
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Same lookup, returning the smaller of WebT and BotB; WebT 14 with BotB 12 gives 12.
    ''' </summary>
    Public Function XSWebWidthForDist(ByVal inX As Double) As Double
        Dim aCount As Integer, aXT As Double = cApp.Tol.PointMerge * 100
        aCount = XSRange.GetUpperBound(0)
        If aCount > 0 Then
            If inX < XSRange(1).X1 Then
                Return Math.Min(XSRange(1).XS.WebT, XSRange(1).XS.BotB)
            ElseIf inX > XSRange(aCount).X2 Then
                Return Math.Min(XSRange(aCount).XS.WebT, XSRange(aCount).XS.BotB)
            End If
            For i As Integer = 1 To aCount
                If inX + aXT >= XSRange(i).X1 And inX - aXT <= XSRange(i).X2 Then
                    Return Math.Min(XSRange(i).XS.WebT, XSRange(i).XS.BotB)
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Same lookup, returning Depth.
    ''' </summary>
    Public Function XSDepthForDist(ByVal inX As Double) As Double
        Dim aCount As Integer, aXT As Double = cApp.Tol.PointMerge * 100
        aCount = XSRange.GetUpperBound(0)
        If aCount > 0 Then
            If inX < XSRange(1).X1 Then
                Return XSRange(1).XS.Depth
            ElseIf inX > XSRange(aCount).X2 Then
                Return XSRange(aCount).XS.Depth
            End If
            For i As Integer = 1 To aCount
                If inX + aXT >= XSRange(i).X1 And inX - aXT <= XSRange(i).X2 Then
                    Return XSRange(i).XS.Depth
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Same lookup, returning the whole section; with no match the result is the type's default
    ''' value.
    ''' </summary>
    Public Function XSForDist(ByVal inX As Double) As sSDBeamXS
        Dim aCount As Integer, aXT As Double = cApp.Tol.PointMerge * 100

        aCount = XSRange.GetUpperBound(0)
        If aCount > 0 Then
            If inX < XSRange(1).X1 Then
                Return XSRange(1).XS
            ElseIf inX > XSRange(aCount).X2 Then
                Return XSRange(aCount).XS
            End If
            For i As Integer = 1 To aCount
                If inX + aXT >= XSRange(i).X1 And inX - aXT <= XSRange(i).X2 Then
                    Return XSRange(i).XS
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Feeds Depth plus Depth2 of every span into the bounds, so it spans the smallest and largest
    ''' total depths; with no spans it stays as sBounds1D(0) built it.
    ''' </summary>
    Public Function XSDepthRange() As sBounds1D
        Dim aCount As Integer, aBnds As sBounds1D
        Dim i As Integer
        aBnds = New sBounds1D(0)
        aCount = XSRange.GetUpperBound(0)
        For i = 1 To aCount
            aBnds.UpdateFromValue(XSRange(i).XS.Depth + XSRange(i).XS.Depth2)
        Next i
        Return aBnds
    End Function

    ''' <summary>
    ''' Same as XSDepthRange, over the bottom widths.
    ''' </summary>
    Public Function XSBotWidthRange() As sBounds1D
        Dim aCount As Integer, aBnds As sBounds1D
        Dim i As Integer
        aBnds = New sBounds1D(0)
        aCount = XSRange.GetUpperBound(0)
        For i = 1 To aCount
            aBnds.UpdateFromValue(XSRange(i).XS.BotB)
        Next i
        Return aBnds
    End Function

    ''' <summary>
    ''' inBound is passed ByRef, so the caller's bounds grow to take in CLine.
    ''' </summary>
    Public Sub UpdatePlanBounds(ByRef inBound As sBounds2D)
        Dim n As Integer
        CLine.UpdateBounds(inBound)
        n = XSRange.GetUpperBound(0)
        For i As Integer = 1 To n
            With XSRange(i)
                Dim aYMin As Double = -.XS.Depth2 - Me.OffsetZ
                Dim aYMax As Double = .XS.Depth - Me.OffsetZ
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Writes one node named by inTag, which is kept in XMLTag so the closing node matches. Scalar
    ''' fields come first, then the line ends as PT1 and PT2 attributes, then each owned list under
    ''' its own tag; ReadFromXML dispatches on these exact names.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        XMLTag = inTag
        With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("IDName", Me.IDName, inTabs + 1)
            .WriteValueLine("Caption", Me.Caption, inTabs + 1)
            .WriteValueLine("StoryID", Me.StoryID, inTabs + 1)
            .WriteValueLine("GroupID", Me.GroupID, inTabs + 1)
            .WriteValueLine("OffsetZ", cApp.DblToStr(Me.OffsetZ), inTabs + 1)
            .WriteValueLine("Offset1", cApp.DblToStr(Me.Offset1), inTabs + 1)
            .WriteValueLine("Offset2", cApp.DblToStr(Me.Offset2), inTabs + 1)
            .WriteValueLine("StartOffset", cApp.DblToStr(Me.StartOffset), inTabs + 1)
            .WriteValueLine("EndOffset", cApp.DblToStr(Me.EndOffset), inTabs + 1)
            .WriteValueLine("IsMaster", Me.IsMaster, inTabs + 1)
            .WriteValueLine("MasterID", Me.MasterID, inTabs + 1)
            .WriteValueLine("SimilarList", Me.SimilarList, inTabs + 1)
            .WriteAttributeLine("PT1", inTabs + 1, "X", cApp.DblToStr(Me.CLine.Pt1.X), "Y", cApp.DblToStr(Me.CLine.Pt1.Y))
            .WriteAttributeLine("PT2", inTabs + 1, "X", cApp.DblToStr(Me.CLine.Pt2.X), "Y", cApp.DblToStr(Me.CLine.Pt2.Y))
            Me.MatProps.WriteToXML(inFile, inTabs + 1, "MatProps")
            Me.DesignPts.WriteToXML(inFile, inTabs + 1, "DsnPoints")
            Me.Beams.WriteToXML(inFile, inTabs + 1, "SDRCBeams")
            Me.UpperCols.WriteToXML(inFile, inTabs + 1, "ColsUpper")
            Me.LowerCols.WriteToXML(inFile, inTabs + 1, "ColsLower")
            Me.UpperWalls.WriteToXML(inFile, inTabs + 1, "WallsUpper")
            Me.LowerWalls.WriteToXML(inFile, inTabs + 1, "WallsLower")
            Me.WriteXSRangeToXML(inFile, inTabs + 1, "XSRange")
            ' The tag is set here because this WriteToXML takes no tag argument, and ReadFromXML
            ' looks for "SimilarCLines".
            SimilarCLines.XMLTag = "SimilarCLines"
            SimilarCLines.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(Me.XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aList() As String
        ' Reads until inEndTag or end of file. Unknown tags are skipped, and each nested reader is
        ' given its closing tag so it consumes its own block before control returns here.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "StoryID" : StoryID = inFile.ValInteger
                Case "GroupID" : GroupID = inFile.ValInteger
                Case "OffsetZ" : OffsetZ = inFile.ValDouble
                Case "Offset1" : Offset1 = inFile.ValDouble
                Case "Offset2" : Offset2 = inFile.ValDouble
                Case "StartOffset" : StartOffset = inFile.ValDouble
                Case "EndOffset" : EndOffset = inFile.ValDouble
                Case "IsMaster" : IsMaster = inFile.ValBool
                Case "MasterID" : MasterID = inFile.ValString
                Case "SimilarList" : SimilarList = inFile.ValString
                ' Each end point is rebuilt from its X and Y attributes, and a missing attribute
                ' gives 0.
                Case "PT1"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt1.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt1.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "PT2"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt2.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt2.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "MatProps" : MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "DsnPoints" : DesignPts.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDRCBeams" : Beams.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "ColsUpper" : UpperCols.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "ColsLower" : LowerCols.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "WallsUpper" : UpperWalls.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "WallsLower" : LowerWalls.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "XSRange" : ReadXSRangeFromXML(inFile, inFile.TagTextEnd)
                Case "SimilarCLines" : SimilarCLines.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Reads back what WriteXSRangeToXML writes: Count, then for each range X1 (which starts it),
    ''' X2, its slab pieces with their alive flags, and its section.
    ''' </summary>
    Private Function ReadXSRangeFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aRange As Integer = 0, aLine As Integer = 0
        Dim aVals() As Double
        ' Starts from an empty array so spans from an earlier state cannot survive the read.
        ReDim XSRange(0)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                ' Count presizes the array, and each X1 then starts the next span.
                Case "Count" : ReDim XSRange(inFile.ValInteger)
                Case "X1"
                    aRange += 1
                    ' Grows the array when more X1 entries arrive than Count announced.
                    If aRange > XSRange.GetUpperBound(0) Then ReDim Preserve XSRange(aRange)
                    XSRange(aRange).X1 = inFile.ValDouble
                Case "X2" : XSRange(aRange).X2 = inFile.ValDouble
                Case "InSlabCount"
                    ' Presizes the span's slab pieces and restarts their counter, so the lines
                    ' that follow fill slots from 1.
                    XSRange(aRange).InSlabLins = New sLines2D(inFile.ValInteger)
                    aLine = 0
                Case "InSlabLine"
                    aLine += 1
                    aVals = inFile.AttributesDouble(",")
                    ' Slots 1 to 4 are read as the two end points, in the order P1X, P1y, P2X, P2y
                    ' that the writer uses.
                    XSRange(aRange).InSlabLins.Lines(aLine) = New sLine2D(aVals(1), aVals(2), aVals(3), aVals(4))
                ' Applies to the line read just before it, so each LinIsAlive must follow its own
                ' InSlabLine.
                Case "LinIsAlive" : XSRange(aRange).InSlabLins.Lines(aLine).Alive = inFile.ValBool
                Case "XSection" : XSRange(aRange).XS.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Writes nothing when XSRange is Nothing; on read no XSRange node is then met, and the array
    ''' keeps whatever it held.
    ''' </summary>
    Private Function WriteXSRangeToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        Dim aCount As Integer, aLCount As Integer, aLine As sLine2D
        If Me.XSRange IsNot Nothing Then
            With inFile
                .WriteNodeStart("XSRange", inTabs)
                aCount = Me.XSRange.GetUpperBound(0)
                ' Count is the upper bound, which is the number of spans because slot 0 is unused.
                .WriteValueLine("Count", aCount.ToString, inTabs + 1)
                For i As Integer = 1 To aCount
                    .WriteValueLine("X1", cApp.DblToStr(Me.XSRange(i).X1), inTabs + 2)
                    .WriteValueLine("X2", cApp.DblToStr(Me.XSRange(i).X2), inTabs + 2)
                    aLCount = Me.XSRange(i).InSlabLins.Count
                    .WriteValueLine("InSlabCount", cApp.DblToStr(aLCount), inTabs + 2)
                    For j As Integer = 1 To aLCount
                        aLine = Me.XSRange(i).InSlabLins.Item(j)
                        .WriteAttributeLine("InSlabLine", inTabs + 2, "P1X", cApp.DblToStr(aLine.Pt1.X), "P1y", cApp.DblToStr(aLine.Pt1.Y), "P2X", cApp.DblToStr(aLine.Pt2.X), "P2y", cApp.DblToStr(aLine.Pt2.Y))
                        .WriteValueLine("LinIsAlive", aLine.IsAlive.ToString, inTabs + 2)
                    Next
                    Me.XSRange(i).XS.WriteToXML(inFile, inTabs + 2, "XSection")
                Next i
                .WriteNodeEnd("XSRange", inTabs)
            End With
        End If
    End Function
    ''' <summary>
    ''' Returns None unless both centre lines have equal length and the design point counts agree.
    ''' After that it returns NoMatch unless the span counts are equal and CompareObjectsMatch
    ''' accepts every pair of spans in order, in which case it returns PartailMatch. Any exception
    ''' during the checks leaves None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim aOthercContBeam As sSDRCContBeam, aTolPtMerge As Double
        Dim aCompareType As ObjectCompareResults = ObjectCompareResults.None
        Try
            aOthercContBeam = CType(obj, sSDRCContBeam)
            aTolPtMerge = cApp.Tol.PointMerge

            'compare line properties
            If cApp.IsEqual(CLine.Length, aOthercContBeam.CLine.Length) AndAlso Me.DesignPts.Count = aOthercContBeam.DesignPts.Count() Then
                'now check xsrange
                Dim aNoMatch As Boolean = False
                If Me.XSRange.GetUpperBound(0) = aOthercContBeam.XSRange.GetUpperBound(0) Then
                    For i As Integer = 1 To Me.XSRange.GetUpperBound(0)
                        If Not cApp.CompareObjectsMatch(Me.XSRange(i), aOthercContBeam.XSRange(i), False) Then
                            aNoMatch = True
                            Exit For
                        End If
                    Next   'i
                Else
                    aNoMatch = True
                End If
                ' The result is the enum value converted to Integer.
                If aNoMatch Then aCompareType = ObjectCompareResults.NoMatch Else aCompareType = ObjectCompareResults.PartailMatch
            End If
        Catch ex As Exception

        End Try
        Return aCompareType
    End Function
End Structure

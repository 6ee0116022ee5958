' Turns one slab strip region into top and bottom detail trapezoids that carry rebar extents, and
' later feeds the provided bar area back into the required-steel profiles. GenerateDetQuads runs
' first: it builds the quads from the top and bottom polygons and marks how each quad end meets
' the neighbouring Z planes. GenerateRebars then shifts both profiles, works out supports and
' spans, copies a slice of each profile into each quad, scales it by an effective width ratio,
' lets each quad lay out its bars and merges matching extents between quads. ClipAllBarsInside,
' RemoveShortBars and the two UpdateProvidedProfile methods work on those results, and every loop
' here indexes collections from 1. With Option Compare Text, string equality and Select Case on
' XML tags ignore case.
Option Compare Text
Option Strict On
Option Explicit On

''' <summary>
''' Implements IComparable only to report whether two regions share the same original centre line.
''' Being a Structure, assigning it copies its fields, so changes that must last are made through Me
''' or through indexed Items elements.
''' </summary>
Public Structure sDetailRegionSlab
    Implements IComparable


    ''' <summary>
    ''' Set by the constructor, written to XML and read back from it.
    ''' </summary>
    Public IDName As String
    Public Caption As String
    Public StripID As Integer
    ''' <summary>
    ''' Supplies the detailing tolerances read by GenerateRebars and its helpers, and is handed to
    ''' every quad before that quad generates bars, so it has to be set before GenerateRebars is
    ''' called.
    ''' </summary>
    Public DetObj As cDetObjSlabRC

    ''' <summary>
    ''' Left alone by Move and Rotate. It is the frame into which waffle ribs are transformed, the
    ''' only member CompareTo looks at, and one of the few members saved to XML.
    ''' </summary>
    Public CLOrginal As sLine2D
    ''' <summary>
    ''' Working centre line, moved and rotated with the region; its Pt1.X and Pt2.X bound the strip
    ''' in DetermineSpansAndSupports, and columns are turned into supports along it.
    ''' </summary>
    Public CLine As sLine2D
    ''' <summary>
    ''' Region outline; its bounds decide which waffle ribs count, and ComputeEffectiveQuadLyRatio
    ''' clips a vertical line against it.
    ''' </summary>
    Public OLine As sPolygon2D
    ''' <summary>
    ''' Holds the slabs whose OffsetZ is copied into a quad when that quad's polygon has a ParentID
    ''' naming a slab index.
    ''' </summary>
    Public SlabPart As sSDSlabPortion


    ''' <summary>
    ''' The column count picks the region type when none is set, and the columns give the first
    ''' supports.
    ''' </summary>
    Public Cols As sSDRCColumns
    Public SupDistModel() As Double

    ''' <summary>
    ''' Required-steel profiles along the strip, with points from index 1; GenerateRebars shifts
    ''' both, quads copy slices of them, and UpdateProvidedProfile rewrites their Prov values.
    ''' </summary>
    Public TopProf As sSDAstProfile
    Public BotProf As sSDAstProfile

    ''' <summary>
    ''' Source polygons; each one big enough becomes one quad in GenerateDetQuads.
    ''' </summary>
    Public TopPgs As sPolygons2D
    Public BotPgs As sPolygons2D

    ''' <summary>
    ''' Output of GenerateDetQuads, filled with bars by GenerateRebars; quads only clip, merge and
    ''' sum against quads of the same layer.
    ''' </summary>
    Public TopQuads As sDetailTrapezoids
    Public BotQuads As sDetailTrapezoids

    ''' <summary>
    ''' Rebuilt by DetermineSpansAndSupports each time GenerateRebars gets past its profile check.
    ''' </summary>
    Public Supports As sSDBeamSupports
    Public Spans As sSDBeamSpans

    ''' <summary>
    ''' Kept as given unless it is None or Genral when GenerateRebars runs; then the column count
    ''' decides it.
    ''' </summary>
    Public RegionType As SlabRegionTypes

    ''' <summary>
    ''' Copied into every quad and saved to XML as its integer value.
    ''' </summary>
    Public LayerID As RebarStripLayerTypes
    Public StripModelID As Integer
    Public SegmentID As Integer

    ''' <summary>
    ''' XML element name; WriteToXML fills in a default when it is empty, and ReadFromXML stops at
    ''' its closing tag.
    ''' </summary>
    Public XMLTag As String


    ''' <summary>
    ''' Sets only the name, region type and layer; every other member keeps its default until the
    ''' caller, GenerateDetQuads or GenerateRebars fills it.
    ''' </summary>
    Sub New(ByVal inID As String, ByVal inRegType As SlabRegionTypes, _
       ByVal inLayer As RebarStripLayerTypes)

        Me.IDName = inID
        Me.RegionType = inRegType
        Me.LayerID = inLayer
    End Sub

    ''' <summary>
    ''' Translates the working geometry: centre line, outline, polygons, columns and slab parts.
    ''' CLOrginal, the quads and the profiles are not moved, so moving after quads exist leaves them
    ''' out of step with the polygons they were built from.
    ''' </summary>
    Public Sub Move(ByVal Dx As Double, ByVal Dy As Double)
        Me.CLine.Move(Dx, Dy)
        Me.OLine.Move(Dx, Dy)
        Me.TopPgs.Move(Dx, Dy)
        Me.BotPgs.Move(Dx, Dy)
        Me.Cols.Move(Dx, Dy)
        Me.SlabPart.Move(Dx, Dy)
    End Sub

    ''' <summary>
    ''' Rotates the same members that Move translates; a zero angle skips all work. CLOrginal, the
    ''' quads and the profiles keep their orientation.
    ''' </summary>
    Public Sub Rotate(ByVal Rz As Double)
        If Rz <> 0 Then
            Me.CLine.Rotate(Rz)
            Me.OLine.Rotate(Rz)
            Me.TopPgs.Rotate(Rz)
            Me.BotPgs.Rotate(Rz)
            Me.Cols.Rotate(Rz)
            Me.SlabPart.Rotate(Rz)
        End If
    End Sub

    ''' <summary>
    ''' Two or more columns make a column strip; zero or one give a mid strip, so a strip holding a
    ''' single column is classed MidStrip.
    ''' </summary>
    Private Sub DetermineRegionType()
        Dim L As Integer
        'If columns exists then region is a col Strip
        'else it is a mid strip

        L = Me.Cols.Count
        If L > 1 Then
            Me.RegionType = SlabRegionTypes.ColStrip
        Else
            Me.RegionType = SlabRegionTypes.MidStrip
        End If
    End Sub

    ''' <summary>
    ''' For each layer, walks the polygons, keeps those whose bounds are strictly wider than inMinW
    ''' and strictly taller than inMinH, and makes one trapezoid from each, numbered over kept quads
    ''' only. Each quad centre line is then pushed 24 past both ends to read the highest and lowest
    ''' Z plane levels there, which set ContAtStart and ContAtEnd, and pulled 24 inside both ends to
    ''' record the slab thickness at each end. The covers feed the trapezoid constructor, the bar
    ''' offsets and the bottom tolerance.
    ''' </summary>
    Public Function GenerateDetQuads(ByVal inStripId As Integer, ByVal inSegID As Integer, _
        ByVal inMinW As Double, _
        ByVal inMinH As Double, _
        ByVal inCovT As Double, _
        ByVal inCovB As Double, _
        ByVal inZPlanes() As sObjectsAtZPlane _
      ) As FunctionResponse

        Dim i As Integer
        Dim iCount As Integer
        Dim iInside As Integer
        Dim B As sBounds2D
        Dim iDepth As Integer
        Dim ZPlanes As sObjectsAtZPlanes
        Dim Line As sLine2D
        Dim lTopStart, lTopEnd, lBotStart, lBotEnd As Double
        Dim lTopStart0, lBotStart0 As Double

        Dim dTolZDiff As Double
        ' Distance by which probe lines are lengthened or shortened at each end when sampling Z
        ' planes; despite its prefix it is a Double.
        Dim iConicalDepth As Double = 24.0#


        ZPlanes = New sObjectsAtZPlanes
        ZPlanes.Items = inZPlanes

        ' Used only for bottom quads: an end whose highest neighbouring plane lies more than this
        ' above the quad level is marked QuadBelow. A bottom cover of 1.5 gives 4.5.
        dTolZDiff = inCovB * 3

        'do for top quads
        'make quads for each top polygon
        iCount = Me.TopPgs.Count
        ' One slot per polygon plus slot 0, so every polygon could be kept; the array is trimmed
        ' to the kept count after the loop.
        Me.TopQuads.Items = New sDetailTrapezoid(iCount) {}
        iInside = 0
        For i = 1 To iCount
            B = Me.TopPgs(i).GetBounds
            ' Both limits are strict, so with inMinW 12 a polygon exactly 12 wide is dropped; only
            ' a kept polygon advances iInside.
            If B.Width > inMinW And B.Height > inMinH Then
                iInside = iInside + 1
                ' Format "00#" pads to three digits: the 1st kept quad is Top001 and the 12th
                ' Top012. Numbering follows kept quads, so a skipped polygon leaves no gap.
                Me.TopQuads(iInside) = New sDetailTrapezoid("Top" _
                  & Format(iInside, "00#"), Me.TopPgs(i), B, SurfaceLocations.Top, _
                  Me.LayerID, inCovT, inCovB)

                ' Top bars sit at minus the top cover and bottom bars at plus the bottom cover;
                ' only top quads set CombineCalls.
                Me.TopQuads.Items(iInside).BarOffset = -inCovT
                Me.TopQuads.Items(iInside).CombineCalls = True
                Me.TopQuads.Items(iInside).StripID = inStripId
                Me.TopQuads.Items(iInside).SegID = inSegID
                Me.TopQuads.Items(iInside).QuadID = iInside


                ' The first character of ParentID is dropped and the rest is parsed as the slab
                ' index, so a ParentID such as "P3" reads SlabPart.Slabs(3); CInt throws when the
                ' rest is not numeric. An empty ParentID leaves SlabZLevel as the constructor set
                ' it.
                If Me.TopPgs(i).ParentID <> "" Then
                    iDepth = CInt(Me.TopPgs(i).ParentID.Substring(1))
                    Me.TopQuads.Items(iInside).SlabZLevel = Me.SlabPart.Slabs(iDepth).OffsetZ
                End If
                ' The polygon level becomes the quad level that every continuity and thickness
                ' test below compares against.
                Me.TopQuads.Items(iInside).Quad.LevelZ = Me.TopPgs(i).LevelZ


                'save side bar extents
                'left side
                With Me.TopQuads(iInside)
                    Line = .CLine
                End With

                ' Lengthens the probe by 24 at both ends so Pt1 and Pt2 fall on whatever lies just
                ' past the quad.
                Line.ExpandShrink(iConicalDepth, iConicalDepth, False)

                lTopStart0 = Me.TopQuads.Items(iInside).Quad.LevelZ
                lTopStart = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt1)
                lBotStart = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt1)
                lTopEnd = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt2)
                lBotEnd = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt2)

                ' Levels at the Single range limits count as no plane found. Otherwise a quad
                ' level between the lowest and highest planes gives QuadSame when it equals the
                ' highest, else Expand when the absolute SlabZLevel exceeds 1, else QuadAbove; a
                ' highest plane below the quad gives Expand or QuadBelow by the same SlabZLevel
                ' test; any other combination leaves ContAtStart unchanged. Example: quad at 0
                ' with highest 0 and lowest -10 gives QuadSame; highest 6 with SlabZLevel 0 gives
                ' QuadAbove.
                If lTopStart > -3.4028234663852886E+38 And lBotStart < 3.4028234663852886E+38 Then
                    If lTopStart0 <= lTopStart And lTopStart0 >= lBotStart Then
                        If cApp.IsEqual(lTopStart0, lTopStart) = True Then
                            Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadSame
                        ElseIf Math.Abs(Me.TopQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Expand
                        Else
                            Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadAbove
                        End If
                    ElseIf lTopStart < lTopStart0 Then
                        If Math.Abs(Me.TopQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Expand
                        Else
                            Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadBelow
                        End If
                    End If
                Else
                    ' No plane was found at Pt1; the end becomes Opening only when the point lies
                    ' in an opening, otherwise ContAtStart stays as constructed.
                    If ZPlanes.CheckPointInOpening(Line.Pt1) Then
                        Me.TopQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Opening
                    End If
                End If

                ' The same rules at Pt2 set ContAtEnd, still measured against the quad level
                ' lTopStart0.
                If lTopEnd > -3.4028234663852886E+38 And lBotEnd < 3.4028234663852886E+38 Then
                    If lTopStart0 <= lTopEnd And lTopStart0 >= lBotEnd Then
                        If cApp.IsEqual(lTopStart0, lTopEnd) = True Then
                            Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadSame
                        ElseIf Math.Abs(Me.TopQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Expand
                        Else
                            Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                        End If
                    ElseIf lTopEnd < lTopStart0 Then
                        If Math.Abs(Me.TopQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Expand
                        Else
                            Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadBelow
                        End If
                    End If
                Else
                    If ZPlanes.CheckPointInOpening(Line.Pt2) Then
                        Me.TopQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Opening
                    End If
                End If

                'also save slab thicknes change. It will be used for arranging 
                'rebars etc. Save the info for bot rebars
                With Me.TopQuads(iInside)
                    Line = .CLine
                End With

                ' A negative amount shortens the probe by 24 at each end, so both points fall
                ' inside the quad.
                Line.ExpandShrink(-iConicalDepth, -iConicalDepth, False)

                lTopStart0 = Me.TopQuads.Items(iInside).Quad.LevelZ
                lBotStart = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt1)
                lBotEnd = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt2)
                ' Top thickness is the quad level minus the lowest plane at each inner point, so
                ' level 0 over a lowest plane at -8 gives SlabTStart 8; if either point finds no
                ' plane, neither thickness is written.
                If lBotStart < 3.4028234663852886E+38 And lBotEnd < 3.4028234663852886E+38 Then
                    Me.TopQuads.Items(iInside).SlabTStart = lTopStart0 - lBotStart
                    Me.TopQuads.Items(iInside).SlabTEnd = lTopStart0 - lBotEnd
                End If
            End If
        Next i
        ' Keeps slots 0 to iInside; when no polygon passed the size test only slot 0 remains.
        ReDim Preserve Me.TopQuads.Items(iInside)

        'do for bot quads
        'make quads for each bot polygon
        iCount = Me.BotPgs.Count
        Me.BotQuads.Items = New sDetailTrapezoid(iCount) {}
        iInside = 0
        For i = 1 To iCount
            B = Me.BotPgs(i).GetBounds
            ' Same size filter as for top polygons; bottom IDs run Bot001, Bot002 and so on.
            If B.Width > inMinW And B.Height > inMinH Then
                iInside = iInside + 1
                Me.BotQuads(iInside) = New sDetailTrapezoid("Bot" _
                  & Format(iInside, "00#"), Me.BotPgs(i), B, SurfaceLocations.Bottom, _
                  Me.LayerID, inCovT, inCovB)

                Me.BotQuads.Items(iInside).BarOffset = inCovB
                Me.BotQuads.Items(iInside).StripID = inStripId
                Me.BotQuads.Items(iInside).SegID = inSegID
                Me.BotQuads.Items(iInside).QuadID = iInside


                ' Same ParentID parsing as for top quads.
                If Me.BotPgs(i).ParentID <> "" Then
                    iDepth = CInt(Me.BotPgs(i).ParentID.Substring(1))
                    Me.BotQuads.Items(iInside).SlabZLevel = Me.SlabPart.Slabs(iDepth).OffsetZ
                End If
                Me.BotQuads.Items(iInside).Quad.LevelZ = Me.BotPgs(i).LevelZ

                With Me.BotQuads(iInside)
                    Line = .CLine
                End With

                Line.ExpandShrink(iConicalDepth, iConicalDepth, False)

                lBotStart0 = Me.BotQuads.Items(iInside).Quad.LevelZ
                lTopStart = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt1)
                lBotStart = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt1)
                lTopEnd = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt2)
                lBotEnd = ZPlanes.FindLowestZPlaneLevelForPoint(Line.Pt2)

                ' Bottom ends compare with the lowest plane: a quad level between lowest and
                ' highest is QuadSame when it equals the lowest, QuadBelow when the highest lies
                ' more than dTolZDiff above it, else Expand or QuadAbove by the SlabZLevel test; a
                ' lowest plane above the quad gives Expand or QuadAbove; any other combination
                ' leaves it unchanged. Example with bottom cover 1.5: quad at -10, lowest -14,
                ' highest 0 gives 10 > 4.5, so QuadBelow; a lowest plane at -10 gives QuadSame.
                If lTopStart > -3.4028234663852886E+38 And lBotStart < 3.4028234663852886E+38 Then
                    If lBotStart0 <= lTopStart And lBotStart0 >= lBotStart Then
                        If cApp.IsEqual(lBotStart0, lBotStart) = True Then
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadSame
                        ElseIf lTopStart - lBotStart0 > dTolZDiff Then
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadBelow
                        ElseIf Math.Abs(Me.BotQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Expand
                        Else
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadAbove
                        End If
                    ElseIf lBotStart > lBotStart0 Then
                        If Math.Abs(Me.BotQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Expand
                        Else
                            Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.QuadAbove
                        End If
                    End If
                Else
                    ' As for top quads, an end with no plane found can only become Opening.
                    If ZPlanes.CheckPointInOpening(Line.Pt1) Then
                        Me.BotQuads.Items(iInside).ContAtStart = DetQuadEdgeTypes.Opening
                    End If
                End If

                ' The same bottom rules at Pt2 set ContAtEnd.
                If lTopEnd > -3.4028234663852886E+38 And lBotEnd < 3.4028234663852886E+38 Then
                    If lBotStart0 <= lTopEnd And lBotStart0 >= lBotEnd Then
                        If cApp.IsEqual(lBotStart0, lBotEnd) = True Then
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadSame
                        ElseIf lTopEnd - lBotStart0 > dTolZDiff Then
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadBelow
                        ElseIf Math.Abs(Me.BotQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Expand
                        Else
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                        End If
                    ElseIf lBotEnd > lBotStart0 Then
                        If Math.Abs(Me.BotQuads.Items(iInside).SlabZLevel) > 1.0# Then
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Expand
                        Else
                            Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                        End If
                    End If
                Else
                    If ZPlanes.CheckPointInOpening(Line.Pt2) Then
                        Me.BotQuads.Items(iInside).ContAtEnd = DetQuadEdgeTypes.Opening
                    End If
                End If

                'also save slab thicknes change. It will be used for arranging 
                'rebars etc. Save the info for bot rebars
                With Me.BotQuads(iInside)
                    Line = .CLine
                End With

                Line.ExpandShrink(-iConicalDepth, -iConicalDepth, False)

                lBotStart0 = Me.BotQuads.Items(iInside).Quad.LevelZ
                lTopStart = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt1)
                lTopEnd = ZPlanes.FindHeighestZPlaneLevelForPoint(Line.Pt2)
                ' Bottom thickness is the highest plane at each inner point minus the quad level,
                ' so a highest plane at 0 over a quad at -10 gives 10; written only when both
                ' points find a plane.
                If lTopStart > -3.4028234663852886E+38 And lTopEnd > -3.4028234663852886E+38 Then
                    Me.BotQuads.Items(iInside).SlabTStart = lTopStart - lBotStart0
                    Me.BotQuads.Items(iInside).SlabTEnd = lTopEnd - lBotStart0
                End If
            End If
        Next i
        ' Trims the bottom array the same way as the top one.
        ReDim Preserve Me.BotQuads.Items(iInside)


    End Function


    ''' <summary>
    ''' Runs only when both profiles have a point at index 1 and at least one has a point past it,
    ''' so upper bounds of 1 and 3 run while 1 and 1 return NotOK with nothing changed. The steps
    ''' keep this order: supports are read from the shifted top profile and the centre line, peaks
    ''' need supports and spans, quads need their profile slices before generating bars, and merging
    ''' works on the generated extents. It works on the quads made by GenerateDetQuads.
    ''' </summary>
    Public Function GenerateRebars() As FunctionResponse
        Dim iTopPts As Integer
        Dim iBotPts As Integer
        Dim dDx As Double

        iTopPts = Me.TopProf.Points.GetUpperBound(0)
        iBotPts = Me.BotProf.Points.GetUpperBound(0)

        If ((iTopPts > 1) Or (iBotPts > 1)) And iTopPts > 0 And iBotPts > 0 Then
            ' Both profiles hold a point at index 1 here, even when only one of them passes
            ' the count test. Both are shifted by the mean of their first distances. For example,
            ' bottom 10 and top 14 give dDx 12, so the first points move to -2 and 2.
            dDx = (Me.BotProf.Points(1).Dist + Me.TopProf.Points(1).Dist) / 2
            Me.TopProf.Move(-dDx)
            Me.BotProf.Move(-dDx)

            Me.DetermineSpansAndSupports()

            ' An explicitly set region type is kept; only None or Genral is replaced from the
            ' column count.
            If Me.RegionType = SlabRegionTypes.None Or Me.RegionType = SlabRegionTypes.Genral Then
                Me.DetermineRegionType()
            End If

            Me.GenerateTopAstPeaks()
            Me.GenerateBotAstPeaks()

            'generate ast profiles for top and bot quads
            Me.GenerateAstProfilesForQuads()

            'distribute strips for top and bot quads
            Me.DistributeRebarExtsIntoQuads()

            'combine ADJACANT quads first
            Me.BotQuads = CombineAdjacantRebarExtentsInQuads(Me.BotQuads, 6)
            ' Both layers merge with tolerance 6, which needs callout X values within 6 and every
            ' bar end within 3; the returned collection replaces the layer's quads.
            Me.TopQuads = CombineAdjacantRebarExtentsInQuads(Me.TopQuads, 6)

            Return FunctionResponse.OK
        End If

        Return FunctionResponse.NotOK

    End Function

    ''' <summary>
    ''' Each bar line of a quad passes in turn through every quad of the same layer, itself
    ''' included, and each call receives the previous call's result; Purge then runs once for that
    ''' quad. Top and bottom bars never clip each other, and the work grows with the square of the
    ''' quad count times the bars per quad.
    ''' </summary>
    Public Sub ClipAllBarsInside()
        Dim iCount As Integer
        Dim i, j, k, iCount1 As Integer

        'create the top barlines
        'all lines
        iCount = Me.TopQuads.Count
        For i = 1 To iCount
            iCount1 = Me.TopQuads.Items(i).BarLines.Count
            For j = 1 To iCount1
                For k = 1 To iCount
                    Me.TopQuads.Items(i).BarLines.Items(j) = _
                      Me.TopQuads.Items(k).ClipBarLineIfInside(Me.TopQuads.Items(i).BarLines.Items(j))
                Next k
            Next j
            Me.TopQuads.Items(i).BarLines.Purge()
        Next i

        iCount = Me.BotQuads.Count
        For i = 1 To iCount
            iCount1 = Me.BotQuads.Items(i).BarLines.Count
            For j = 1 To iCount1
                For k = 1 To iCount
                    Me.BotQuads.Items(i).BarLines.Items(j) = _
                      Me.BotQuads.Items(k).ClipBarLineIfInside(Me.BotQuads.Items(i).BarLines.Items(j))
                Next k
            Next j
            Me.BotQuads.Items(i).BarLines.Purge()
        Next i

    End Sub

    ''' <summary>
    ''' A line strictly shorter than inTol is marked not alive before Purge runs for its quad: with
    ''' inTol 12 a length of 11.9 is marked and 12 is kept.
    ''' </summary>
    Public Sub RemoveShortBars(ByVal inTol As Double)
        Dim iCount As Integer
        Dim i, j, iCount1 As Integer

        'create the top barlines
        'all lines
        iCount = Me.TopQuads.Count
        For i = 1 To iCount
            iCount1 = Me.TopQuads.Items(i).BarLines.Count
            For j = 1 To iCount1
                If Me.TopQuads.Items(i).BarLines.Items(j).CLine.Length < inTol Then
                    Me.TopQuads.Items(i).BarLines.Items(j).CLine.Alive = False
                End If
            Next j
            Me.TopQuads.Items(i).BarLines.Purge()
        Next i

        iCount = Me.BotQuads.Count
        For i = 1 To iCount
            iCount1 = Me.BotQuads.Items(i).BarLines.Count
            For j = 1 To iCount1
                If Me.BotQuads.Items(i).BarLines.Items(j).CLine.Length < inTol Then
                    Me.BotQuads.Items(i).BarLines.Items(j).CLine.Alive = False
                End If
            Next j
            Me.BotQuads.Items(i).BarLines.Purge()
        Next i

    End Sub

    ''' <summary>
    ''' For each pair of different quads in one layer, looks at peaks holding exactly one extent
    ''' that is not hidden. Two such extents merge when their callout X values lie within inTol, all
    ''' four bar end X values lie within inTol/2, and the facing Y edges meet within inTol/2. The
    ''' taller extent absorbs the other: its bar count becomes the ceiling of the combined area over
    ''' its own bar area plus one, it grows by the other's full height toward it, and the other is
    ''' hidden. Any exception skips the rest of that peak.
    ''' </summary>
    Private Function CombineAdjacantRebarExtentsInQuads(ByVal inQuads As sDetailTrapezoids, _
      ByVal inTol As Double) As sDetailTrapezoids

        Dim iCount As Integer
        Dim i, j, k, l As Integer
        Dim L0 As sLine2D
        Dim EST0 As sRebarExtentStrip
        Dim D0 As sPoint2D
        Dim X01, X02, X03, X04 As Double
        Dim Y01, Y02 As Double
        Dim L1 As sLine2D
        Dim EST1 As sRebarExtentStrip
        Dim D1 As sPoint2D
        Dim X11, X12, X13, X14 As Double
        Dim Y11, Y12 As Double
        Dim A1, A2, AT As Double

        iCount = inQuads.Count

        If iCount > 1 Then

            'two peaks with one extents each are present only if steel bars are overlapping
            'so check that there is no BarAreaHeight 
            For i = 1 To iCount


                For j = 1 To inQuads.Items(i).AstProf.Peaks.Count
                    Try

                        If inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Count = 1 Then

                            If inQuads.Items(i).AstProf.Peaks.Items(j).BarExts(1).HideInExtents = False Then

                                'get the estrip for ith trapz and its start and end pts
                                EST0 = CType(inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Items(1), sRebarExtentStrip)
                                ' The callout location and bar ends are local to the quad, so
                                ' adding its centre line start puts extents from different quads
                                ' into one frame.
                                D0 = EST0.GetCallOutPlanLocationLocal
                                L0 = inQuads.Items(i).CLine
                                D0.Move(L0.Pt1.X, L0.Pt1.Y)

                                X01 = EST0.Bar1X1 + L0.Pt1.X
                                X02 = EST0.Bar1X2 + L0.Pt1.X
                                X03 = EST0.Bar2X1 + L0.Pt1.X
                                X04 = EST0.Bar2X2 + L0.Pt1.X

                                ' The strip spans from Y01 to Y02. These edges are worked out once
                                ' per peak, so later partners are tested against EST0's first
                                ' edges even after it has grown.
                                Y01 = L0.Pt1.Y - EST0.YRight
                                Y02 = L0.Pt1.Y + EST0.YLeft

                                For k = 1 To iCount

                                    If i <> k Then

                                        For l = 1 To inQuads.Items(k).AstProf.Peaks.Count

                                            If inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Count = 1 Then

                                                If inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1).HideInExtents = False Then

                                                    'get the estrip for kth trapz and its start and end pts
                                                    EST1 = CType(inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1), sRebarExtentStrip)
                                                    D1 = EST1.GetCallOutPlanLocationLocal
                                                    L1 = inQuads.Items(k).CLine
                                                    D1.Move(L1.Pt1.X, L1.Pt1.Y)

                                                    X11 = EST1.Bar1X1 + L1.Pt1.X
                                                    X12 = EST1.Bar1X2 + L1.Pt1.X
                                                    X13 = EST1.Bar2X1 + L1.Pt1.X
                                                    X14 = EST1.Bar2X2 + L1.Pt1.X

                                                    Y11 = L1.Pt1.Y - EST1.YRight
                                                    Y12 = L1.Pt1.Y + EST1.YLeft

                                                    'if x are touching then y must also be touching, which is not possible
                                                    If Math.Abs(D0.X - D1.X) < inTol Then

                                                        ' With inTol 6, callouts must lie within 6 and each
                                                        ' of the four bar ends within 3.
                                                        If Math.Abs(X01 - X11) < inTol * 0.5 And Math.Abs(X02 - X12) < inTol * 0.5 And _
                                                            Math.Abs(X03 - X13) < inTol * 0.5 And Math.Abs(X04 - X14) < inTol * 0.5 Then

                                                            'add the area
                                                            A1 = cApp.RebarSet.Area(EST0.BarDesig) * EST0.NumbBarsTot
                                                            A2 = cApp.RebarSet.Area(EST1.BarDesig) * EST1.NumbBarsTot
                                                            AT = A1 + A2

                                                            ' The test is strict, so equal heights go to the
                                                            ' Else branch, where EST1 absorbs EST0.
                                                            If (EST0.YLeft + EST0.YRight) > (EST1.YLeft + EST1.YRight) Then

                                                                'if before the above condition EST0 was not the largest then 
                                                                'there is no need to check of this is to be included
                                                                If D1.Y > D0.Y Then
                                                                    'check if both are touching
                                                                    If Math.Abs(Y11 - Y02) < 0.5 * inTol Then
                                                                        'both ests are continuous 
                                                                        'first add the area
                                                                        EST0.NumbBarsTot = CInt(Math.Ceiling(AT / cApp.RebarSet.Area(EST0.BarDesig))) + 1
                                                                        'new size fot top est1 is the sum of both height
                                                                        EST0.YLeft = EST0.YLeft + (EST1.YRight + EST1.YLeft)

                                                                        ' Reached when EST0 is taller and EST1 lies above
                                                                        ' with its lower edge Y11 meeting Y02: EST0 has
                                                                        ' grown through YLeft by EST1's full height, is
                                                                        ' stored back, and EST1 is hidden.
                                                                        inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Items(1) = EST0

                                                                        inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1).HideInExtents = True
                                                                    End If
                                                                Else
                                                                    ' EST1 lies at or below EST0 here: its upper edge
                                                                    ' Y12 must meet EST0's lower edge Y01, and EST0
                                                                    ' grows through YRight instead.
                                                                    If Math.Abs(Y12 - Y01) < 0.5 * inTol Then
                                                                        'both ests are continuous 
                                                                        'new size fot top est1 is the sum of both height
                                                                        EST0.NumbBarsTot = CInt(Math.Ceiling(AT / cApp.RebarSet.Area(EST0.BarDesig))) + 1
                                                                        EST0.YRight = EST0.YRight + (EST1.YRight + EST1.YLeft)

                                                                        inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Items(1) = EST0
                                                                        inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1).HideInExtents = True
                                                                    End If
                                                                End If

                                                            Else

                                                                ' EST1 is the taller or equal one and absorbs EST0
                                                                ' with the same area rule, growing through YLeft
                                                                ' when EST0 lies above it and through YRight
                                                                ' otherwise; EST0 is then hidden.
                                                                If D0.Y > D1.Y Then
                                                                    If Math.Abs(Y01 - Y12) < 0.5 * inTol Then

                                                                        EST1.NumbBarsTot = CInt(Math.Ceiling(AT / cApp.RebarSet.Area(EST1.BarDesig))) + 1
                                                                        EST1.YLeft = EST1.YLeft + (EST0.YRight + EST0.YLeft)

                                                                        inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Items(1).HideInExtents = True
                                                                        inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1) = EST1
                                                                    End If
                                                                Else
                                                                    If Math.Abs(Y11 - Y02) < 0.5 * inTol Then
                                                                        'both ests are continuous 
                                                                        EST1.NumbBarsTot = CInt(Math.Ceiling(AT / cApp.RebarSet.Area(EST1.BarDesig))) + 1
                                                                        EST1.YRight = EST1.YRight + (EST0.YRight + EST0.YLeft)

                                                                        inQuads.Items(i).AstProf.Peaks.Items(j).BarExts.Items(1).HideInExtents = True
                                                                        inQuads.Items(k).AstProf.Peaks.Items(l).BarExts.Items(1) = EST1

                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next l
                                    End If
                                Next k
                            End If
                        End If
                    Catch ex As Exception

                    End Try


                Next j
            Next i
        End If

        ' Returns the updated collection, which GenerateRebars assigns back to the layer.
        Return inQuads
    End Function

    ''' <summary>
    ''' Top peaks of the strip profile, one per support (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateTopAstPeaks() As sSDAstPeaks
        ' Both peak sets depend on Supports and Spans, so they only make sense after
        ' DetermineSpansAndSupports has run.
        Return GetStripTopAstPeaks(Me.TopProf, Me.Supports, Me.Spans, Me.DetObj.DetailingTol.Rebars.AstValTol)
    End Function

    ''' <summary>
    ''' Bottom peaks of the strip profile, one per span (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateBotAstPeaks() As sSDAstPeaks
        Return GetStripBotAstPeaks(Me.BotProf, Me.Supports, Me.Spans, Me.DetObj.DetailingTol.Rebars.AstValTol)
    End Function

    ''' <summary>
    ''' Starts from the columns met along CLine, offers distances taken from the top profile as
    ''' extra supports, sorts the list, adds end supports up to the strip end at CLine.Pt2.X, merges
    ''' supports overlapping within 24 and derives the spans from the result. Sorting precedes the
    ''' end supports and merging comes last, after every support has been added.
    ''' </summary>
    Private Function DetermineSpansAndSupports() As Boolean

        Dim iSpans As Integer
        Dim MinDistTop As Double
        Dim MaxDistTop As Double
        Dim SupDistTop() As Double
        Dim slabL As Double
        Dim B As sBounds2D
        Dim i, iCount As Integer
        Dim MeanDist As Double

        'get the supports
        Me.Supports = Me.Cols.GetSupportsAlongLine(Me.CLine)

        slabL = CLine.Length
        MinDistTop = TopProf.GetMinDistance
        MaxDistTop = TopProf.GetMaxDistance

        B = New sBounds2D(0.0#)
        iCount = Me.TopQuads.Count
        For i = 1 To iCount
            With Me.TopQuads(i)
                .Quad.UpdateBounds(B)
            End With
        Next i
        iCount = Me.BotQuads.Count
        For i = 1 To iCount
            With Me.BotQuads(i)
                .Quad.UpdateBounds(B)
            End With
        Next i

        'replaced with slab bounds
        MinDistTop = CLine.Pt1.X
        MaxDistTop = CLine.Pt2.X

        ' GetHighDistances receives 20.0 and the support distance tolerance; the distances it
        ' returns are offered to the supports as extra lines.
        SupDistTop = Me.TopProf.GetHighDistances(20.0#, Me.DetObj.DetailingTol.SuppDistTol)

        'get additional lines and add them to supports
        Me.Supports.CheckAndAdditionalLines(SupDistTop, Me.DetObj.DetailingTol.SuppDistTol)

        'get extreme col support lines and add them to supports
        Me.Supports.Sort()
        ' Only MaxDistTop, now the X of the strip end, is passed for placing end supports.
        Me.Supports.CheckAndAddEndSupportsForStrips(Me.DetObj.DetailingTol.SuppDistTol, _
                                                     MaxDistTop)



        'combine overlapping or continuous supports into one
        Me.Supports.CombineOverlapingSupports(24.0#)

        'create the spans
        Me.Spans = Me.Supports.GenerateSpans
        iSpans = Me.Spans.Count

        For i = 1 To iSpans

            '**********get the mid span extent for both top and bot steel
            MeanDist = Me.Spans.Items(i).MidSpanDist()

        Next i

    End Function


    ''' <summary>
    ''' Peak n is treated as lying between span n-1 and span n: peak 1 uses span 1, peak Count+1
    ''' uses the last span, and an inner peak takes the longer of its two spans, with an empty span
    ''' counted as 0. Example: spans of 300 and 400 give 400 for peak 2, or 300 if span 2 is empty.
    ''' A peak ID more than one past the span count returns the default 0.
    ''' </summary>
    Private Function GetSpanLengthForTopPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
        Dim iCSpans As Integer
        Dim lenL, lenR As Double

        iCSpans = Me.Spans.Count
        If inPeakID - 1 <= iCSpans Then
            If inPeakID = 1 Then
                If inUseClearL Then
                    GetSpanLengthForTopPeakID = Me.Spans(1).ClearLength
                Else
                    GetSpanLengthForTopPeakID = Me.Spans(1).Length
                End If
                If IsSpanEmpty(1) = True Then
                    GetSpanLengthForTopPeakID = 0.0R
                End If
            ElseIf inPeakID = (iCSpans + 1) Then
                If inUseClearL Then
                    GetSpanLengthForTopPeakID = Me.Spans(iCSpans).ClearLength
                Else
                    GetSpanLengthForTopPeakID = Me.Spans(iCSpans).Length
                End If
                If IsSpanEmpty(iCSpans) = True Then
                    GetSpanLengthForTopPeakID = 0.0R
                End If
            Else
                lenL = 0.0R
                lenR = 0.0R
                If inUseClearL Then
                    lenL = Me.Spans(inPeakID - 1).ClearLength
                    lenR = Me.Spans(inPeakID).ClearLength
                Else
                    lenL = Me.Spans(inPeakID - 1).Length
                    lenR = Me.Spans(inPeakID).Length
                End If

                If IsSpanEmpty(inPeakID - 1) = True Then
                    lenL = 0.0R
                End If

                If IsSpanEmpty(inPeakID) = True Then
                    lenR = 0.0R
                End If

                GetSpanLengthForTopPeakID = Math.Max(lenL, lenR)
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks the middle 80% of the span, trimming a tenth of its length from each end, so a span
    ''' from 0 to 500 is checked between 50 and 450. A largest required bottom Ast below 0.1 makes
    ''' it empty; otherwise the function falls through to the default False.
    ''' </summary>
    Private Function IsSpanEmpty(ByVal inId As Integer) As Boolean
        Dim dX, maxAst As Double

        'get maxAst in the middle part of the span
        With Me.Spans(inId)
            dX = .Length * 0.1
            maxAst = Me.BotProf.GetMaxReqAstForDistRange(.X1 + dX, Me.Spans(inId).X2 - dX)
        End With

        If maxAst < 0.1 Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Bottom peak n maps straight to span n; an ID past the last span returns the default 0.
    ''' </summary>
    Private Function GetSpanLengthForBotPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
        Dim iCSpans As Integer

        iCSpans = Me.Spans.Count
        If inPeakID <= iCSpans Then
            If inUseClearL Then
                GetSpanLengthForBotPeakID = Me.Spans(inPeakID).ClearLength
            Else
                GetSpanLengthForBotPeakID = Me.Spans(inPeakID).Length
            End If
        End If
    End Function


    ''' <summary>
    ''' Copies the region type, layer and detailing object into each quad before that quad generates
    ''' its own bars, so every quad works with the region's current settings. GenerateRebars calls
    ''' it after the quad profiles are filled.
    ''' </summary>
    Private Function DistributeRebarExtsIntoQuads() As FunctionResponse
        Dim iCount, i As Integer

        'add extents into quads

        iCount = TopQuads.Count
        For i = 1 To iCount
            TopQuads.Items(i).RegionType = Me.RegionType
            TopQuads.Items(i).LayerID = Me.LayerID
            TopQuads.Items(i).DetObj = Me.DetObj

            'now add rebar strips to quad
            TopQuads(i).GenerateRebars()
        Next i
        iCount = BotQuads.Count
        For i = 1 To iCount
            BotQuads.Items(i).RegionType = Me.RegionType
            BotQuads.Items(i).LayerID = Me.LayerID
            BotQuads.Items(i).DetObj = Me.DetObj

            'now add rebar strips to quad
            BotQuads(i).GenerateRebars()
        Next i


    End Function


    ''' <summary>
    ''' For each quad, copies the profile points and peaks lying between its centre line ends, with
    ''' a peak tolerance of a quarter of the support distance tolerance (48 gives 12). A quad with
    ''' no peak gets one made up from the largest required Ast in its range, placed where that value
    ''' occurs but no earlier than x1, and reaching across the quad bounds. All points and peaks are
    ''' then scaled by ComputeEffectiveQuadLyRatio.
    ''' </summary>
    Private Function GenerateAstProfilesForQuads() As FunctionResponse
        Dim kt As Double
        Dim i, iCount, j As Integer
        Dim x1, x2 As Double
        Dim iPeaks As Integer
        Dim x, wi As Double
        Dim effAR As Double

        kt = Me.DetObj.DetailingTol.SuppDistTol / 4.0#
        iCount = Me.TopQuads.Count
        For i = 1 To iCount

            x1 = Me.TopQuads(i).CLine.Pt1.X
            x2 = Me.TopQuads(i).CLine.Pt2.X
            'add top profiles
            With Me.TopQuads.Items(i)
                .AstProf.Points = Me.TopProf.ExtractProfilePoints(x1, x2)
                .AstProf.Peaks = Me.TopProf.ExtractProfilePeaks(x1, x2, kt)

                iPeaks = .AstProf.Peaks.Count
                If iPeaks = 0 Then
                    iPeaks = 1
                    .AstProf.Peaks.Items = New sSDAstPeak(iPeaks) {}


                    .AstProf.Peaks.Items(iPeaks).High.Req = Me.TopQuads.Items(i).AstProf.GetMaxReqAstForDistRange(x1, x2)
                    .AstProf.Peaks.Items(iPeaks).High.Dist = _
                      Me.TopQuads.Items(i).AstProf.GetDistForReqAst(x1, x2, _
                                                                    .AstProf.Peaks.Items(iPeaks).High.Req, _
                                                                    Me.DetObj.DetailingTol.Rebars.AstValTol)

                    .AstProf.Peaks.Items(iPeaks).AtStart.Dist = .Bounds.MinX
                    .AstProf.Peaks.Items(iPeaks).AtEnd.Dist = .Bounds.MaxX

                    'but sometimes he distance could be outside
                    If .AstProf.Peaks.Items(iPeaks).High.Dist < x1 Then
                        .AstProf.Peaks.Items(iPeaks).High.Dist = x1
                    End If

                End If
            End With
        Next i

        'enhance the Ast in the top steel
        For i = 1 To iCount

            iPeaks = Me.TopQuads(i).AstProf.Points.GetUpperBound(0)
            For j = 1 To iPeaks
                ' Top points pass the quad width at that distance; top peaks and all bottom values
                ' pass the quad bounds height instead.
                x = Me.TopQuads.Items(i).AstProf.Points(j).Dist
                wi = Me.TopQuads.Items(i).GetWidthAtDist(x)
                effAR = Me.ComputeEffectiveQuadLyRatio(x, wi, SurfaceLocations.Top)
                Me.TopQuads(i).AstProf.Points(j).Scale(effAR)
            Next j

            iPeaks = Me.TopQuads(i).AstProf.Peaks.Count
            For j = 1 To iPeaks
                wi = Me.TopQuads.Items(i).AstProf.Peaks.Items(j).High.Dist
                effAR = Me.ComputeEffectiveQuadLyRatio(wi, Me.TopQuads.Items(i).Bounds.Height, SurfaceLocations.Top)
                Me.TopQuads(i).AstProf.Peaks.Items(j).ScaleAstVals(effAR)
            Next j
        Next i


        'enhance bot Ast
        iCount = Me.BotQuads.Count
        For i = 1 To iCount
            x1 = Me.BotQuads(i).CLine.Pt1.X
            x2 = Me.BotQuads(i).CLine.Pt2.X

            'add bot profiles
            With Me.BotQuads.Items(i)
                .AstProf.Points = Me.BotProf.ExtractProfilePoints(x1, x2)
                .AstProf.Peaks = Me.BotProf.ExtractProfilePeaks(x1, x2, kt)

                iPeaks = .AstProf.Peaks.Count
                If iPeaks = 0 Then
                    iPeaks = 1
                    .AstProf.Peaks.Items = New sSDAstPeak(iPeaks) {}
                    .AstProf.Peaks.Items(iPeaks).High.Req = _
                      .AstProf.GetMaxReqAstForDistRange(x1, x2)
                    .AstProf.Peaks.Items(iPeaks).High.Dist = _
                      .AstProf.GetDistForReqAst(x1, x2, _
                                                .AstProf.Peaks.Items(iPeaks).High.Req, _
                                                Me.DetObj.DetailingTol.Rebars.AstValTol)

                    .AstProf.Peaks.Items(iPeaks).AtStart.Dist = .Bounds.MinX
                    .AstProf.Peaks.Items(iPeaks).AtEnd.Dist = .Bounds.MaxX

                    'but sometimes he distance could be outside
                    If .AstProf.Peaks.Items(iPeaks).High.Dist < x1 Then
                        .AstProf.Peaks.Items(iPeaks).High.Dist = x1
                    End If
                End If
            End With
        Next i

        'enhance the Ast in the bot steel
        For i = 1 To iCount

            iPeaks = Me.BotQuads(i).AstProf.Points.GetUpperBound(0)
            For j = 1 To iPeaks
                ' wi holds a distance here and is passed as the position, with the quad bounds
                ' height as the width.
                wi = Me.BotQuads.Items(i).AstProf.Points(j).Dist
                effAR = Me.ComputeEffectiveQuadLyRatio(wi, Me.BotQuads.Items(i).Bounds.Height, SurfaceLocations.Bottom)
                Me.BotQuads(i).AstProf.Points(j).Scale(effAR)
            Next j

            iPeaks = Me.BotQuads(i).AstProf.Peaks.Count
            For j = 1 To iPeaks
                x = Me.BotQuads.Items(i).AstProf.Peaks.Items(j).High.Dist
                effAR = Me.ComputeEffectiveQuadLyRatio(x, Me.BotQuads.Items(i).Bounds.Height, SurfaceLocations.Bottom)
                Me.BotQuads(i).AstProf.Peaks.Items(j).ScaleAstVals(effAR)
            Next j
        Next i


    End Function

    ''' <summary>
    ''' Divides the given width by the summed heights of the layer's quads at inX and caps the ratio
    ''' at 1, so 60 over 120 gives 0.5 and 150 over 120 gives 1. A sum of 12 or less returns 0,
    ''' which zeroes the scaled Ast. The outline clip only sets L; the result is the same whether or
    ''' not the vertical line at inX crosses the outline.
    ''' </summary>
    Private Function ComputeEffectiveQuadLyRatio(ByVal inX As Double, ByVal inWi As Double, ByVal inLoc As SurfaceLocations) As Double
        Dim effDepth As Double
        Dim L As Integer
        Dim Line As sLine2D
        Dim M As sLines2D

        effDepth = Me.ComputeEffectiveLyOfQuads(inX, inLoc)
        If effDepth > 12.0# Then

            'new version uses olines to clip  and sees if it has points
            'without clipping the value of really wide short slabs are exagerated
            'by this statement
            'buy this has eliminated showing 1.0 ratios from within the quads
            Line = New sLine2D(inX, -10000.0#, inX, 10000.0#)
            M = OLine.ClipLine(Line)
            L = M.Count
            If L > 0 Then
                Return Math.Min(inWi / effDepth, 1.0#)
            Else
                Return Math.Min(inWi / effDepth, 1.0#)
            End If
        Else
            Return 0.0#
        End If
    End Function

    ''' <summary>
    ''' Sums Bounds.Height of every quad in the chosen layer whose X range contains inX, ends
    ''' included: quads over 0 to 100 with height 50 and over 100 to 200 with height 40 give 90 at x
    ''' = 100, and 0 where no quad reaches.
    ''' </summary>
    Private Function ComputeEffectiveLyOfQuads(ByVal inX As Double, _
      ByVal inLoc As SurfaceLocations) As Double
        Dim i As Integer
        Dim iQ As Integer
        Dim h As Double
        Dim B As sBounds2D

        If inLoc = SurfaceLocations.Top Then
            iQ = Me.TopQuads.Count
            For i = 1 To iQ
                With Me.TopQuads(i)
                    B = .Bounds
                End With
                If inX >= B.MinX And inX <= B.MaxX Then
                    h = h + B.Height
                End If
            Next i
        Else
            iQ = Me.BotQuads.Count
            For i = 1 To iQ
                With Me.BotQuads(i)
                    B = .Bounds
                End With
                If inX >= B.MinX And inX <= B.MaxX Then
                    h = h + B.Height
                End If
            Next i
        End If

        Return h

    End Function

    ''' <summary>
    ''' For each profile point at x, every bar extent of the same layer adds bar area times
    ''' NumbBars1 when its first bar range covers x, and bar area times NumbBars2 when its second
    ''' range does. The four OR terms reduce to: start at most x + 12 and end at least x - 12, so
    ''' bars from 100 to 200 count at x = 210 but not at x = 213. Strip profile points are reset to
    ''' 0 first; quad profile points are added to without a reset.
    ''' </summary>
    Public Function UpdateProvidedProfile() As FunctionResponse
        Dim iCount, i, j, k As Integer
        Dim x, didiff As Double
        Dim iBars, ir As Integer
        Dim EST As sRebarExtentStrip


        Dim kx As Double
        Dim x111, x112, x121, x122, x211, x212, x221, x222 As Double
        Dim prov1, prov2 As Double

        Dim iv As Integer
        Dim L As Integer
        Dim n As Integer

        ' Slack allowed on each side of a bar range in every coverage test below.
        didiff = 12.0#

        If Me.TopProf.Points Is Nothing = False Then
            iCount = Me.TopProf.Points.GetUpperBound(0)
            iBars = Me.TopQuads.Count

            For i = 1 To iCount
                x = Me.TopProf.Points(i).Dist
                Me.TopProf.Points(i).Prov = 0.0#
                For j = 1 To iBars
                    ' iCount is reused for the peak count; the outer For bound was fixed when that
                    ' loop began, so the number of profile points visited does not change.
                    iCount = Me.TopQuads(j).AstProf.Peaks.Count
                    For k = 1 To iCount

                        With Me.TopQuads(j).AstProf.Peaks(k)
                            ir = .BarExts.Count
                            For L = 1 To ir


                                EST = CType(Me.TopQuads(j).AstProf.Peaks(k).BarExts(L), sRebarExtentStrip)

                                kx = cApp.RebarSet.Area(EST.BarDesig)

                                ' Extent X values are local to the quad and become strip distances
                                ' by adding its centre line start.
                                x111 = EST.Bar1X1 + Me.TopQuads(j).CLine.Pt1.X
                                x112 = EST.Bar1X2 + Me.TopQuads(j).CLine.Pt1.X
                                x121 = EST.Bar2X1 + Me.TopQuads(j).CLine.Pt1.X
                                x122 = EST.Bar2X2 + Me.TopQuads(j).CLine.Pt1.X

                                'do the ext1 is to right of x
                                If EST.NumbBars1 > 0 Then
                                    If (Math.Abs(x111 - x) <= didiff And Math.Abs(x112 - x) <= didiff) Or _
                                      (Math.Abs(x111 - x) <= didiff And x112 >= x) Or _
                                      (x111 <= x And Math.Abs(x112 - x) <= didiff) Or _
                                      (x111 <= x And x112 >= x) Then
                                        prov1 = kx * EST.NumbBars1
                                        Me.TopProf.Points(i).Prov = Me.TopProf.Points(i).Prov + prov1
                                    End If
                                End If
                                If EST.NumbBars2 > 0 Then
                                    If (Math.Abs(x121 - x) <= didiff And Math.Abs(x122 - x) <= didiff) Or _
                                      (Math.Abs(x121 - x) <= didiff And x122 >= x) Or _
                                      (x121 <= x And Math.Abs(x122 - x) <= didiff) Or _
                                      (x121 <= x And x122 >= x) Then
                                        prov2 = kx * EST.NumbBars2
                                        Me.TopProf.Points(i).Prov = Me.TopProf.Points(i).Prov + prov2
                                    End If
                                End If
                            Next L

                        End With
                    Next k
                Next j
            Next i
        End If

        If Me.BotProf.Points Is Nothing = False Then
            iCount = Me.BotProf.Points.GetUpperBound(0)
            iBars = Me.BotQuads.Count

            For i = 1 To iCount
                x = Me.BotProf.Points(i).Dist

                Me.BotProf.Points(i).Prov = 0.0#
                For j = 1 To iBars
                    iCount = Me.BotQuads.Items(j).AstProf.Peaks.Count

                    For k = 1 To iCount
                        With Me.BotQuads.Items(j).AstProf.Peaks.Items(k)
                            ir = .BarExts.Count
                            For L = 1 To ir
                                EST = CType(Me.BotQuads.Items(j).AstProf.Peaks.Items(k).BarExts(L), sRebarExtentStrip)

                                kx = cApp.RebarSet.Area(EST.BarDesig)

                                x211 = EST.Bar1X1 + Me.BotQuads(j).CLine.Pt1.X
                                x212 = EST.Bar1X2 + Me.BotQuads(j).CLine.Pt1.X
                                x221 = EST.Bar2X1 + Me.BotQuads(j).CLine.Pt1.X
                                x222 = EST.Bar2X2 + Me.BotQuads(j).CLine.Pt1.X

                                'do the ext1 is to right of x
                                If EST.NumbBars1 > 0 Then
                                    If (Math.Abs(x211 - x) <= didiff And Math.Abs(x212 - x) <= didiff) Or _
                                      (Math.Abs(x211 - x) <= didiff And x212 >= x) Or _
                                      (x211 <= x And Math.Abs(x212 - x) <= didiff) Or _
                                      (x211 <= x And x212 >= x) Then
                                        prov1 = kx * EST.NumbBars1
                                        Me.BotProf.Points(i).Prov = Me.BotProf.Points(i).Prov + prov1
                                    End If
                                End If
                                If EST.NumbBars2 > 0 Then
                                    If (Math.Abs(x221 - x) <= didiff And Math.Abs(x222 - x) <= didiff) Or _
                                      (Math.Abs(x221 - x) <= didiff And x222 >= x) Or _
                                      (x221 <= x And Math.Abs(x222 - x) <= didiff) Or _
                                      (x221 <= x And x222 >= x) Then
                                        prov2 = kx * EST.NumbBars2
                                        Me.BotProf.Points(i).Prov = Me.BotProf.Points(i).Prov + prov2
                                    End If
                                End If
                            Next L

                        End With
                    Next k
                Next j
            Next i
        End If

        ' Repeats the sum per quad against that quad's own profile points, adding to whatever Prov
        ' they already hold.
        If Me.TopQuads.Count > 0 Then
            iCount = Me.TopQuads.Count
            For i = 1 To iCount
                iv = Me.TopQuads.Items(i).AstProf.Points.GetUpperBound(0)
                For iBars = 1 To iv
                    With Me.TopQuads(i).AstProf.Points(iBars)
                        x = .Dist
                    End With

                    j = Me.TopQuads.Items(i).AstProf.Peaks.Count


                    For k = 1 To j
                        With Me.TopQuads.Items(i).AstProf.Peaks.Items(k)
                            ir = .BarExts.Count
                            For L = 1 To ir
                                EST = CType(Me.TopQuads.Items(i).AstProf.Peaks.Items(k).BarExts(L), sRebarExtentStrip)

                                kx = cApp.RebarSet.Area(EST.BarDesig)

                                x111 = EST.Bar1X1 + Me.TopQuads(i).CLine.Pt1.X
                                x112 = EST.Bar1X2 + Me.TopQuads(i).CLine.Pt1.X
                                x121 = EST.Bar2X1 + Me.TopQuads(i).CLine.Pt1.X
                                x122 = EST.Bar2X2 + Me.TopQuads(i).CLine.Pt1.X

                                'do the ext1 is to right of x
                                If EST.NumbBars1 > 0 Then
                                    If (Math.Abs(x111 - x) <= didiff And Math.Abs(x112 - x) <= didiff) Or _
                                      (Math.Abs(x111 - x) <= didiff And x112 >= x) Or _
                                      (x111 <= x And Math.Abs(x112 - x) <= didiff) Or _
                                      (x111 <= x And x112 >= x) Then
                                        prov1 = kx * EST.NumbBars1
                                        Me.TopQuads(i).AstProf.Points(iBars).Prov = Me.TopQuads(i).AstProf.Points(iBars).Prov + prov1
                                    End If
                                End If
                                If EST.NumbBars2 > 0 Then
                                    If (Math.Abs(x121 - x) <= didiff And Math.Abs(x122 - x) <= didiff) Or _
                                      (Math.Abs(x121 - x) <= didiff And x122 >= x) Or _
                                      (x121 <= x And Math.Abs(x122 - x) <= didiff) Or _
                                      (x121 <= x And x122 >= x) Then
                                        prov2 = kx * EST.NumbBars2
                                        Me.TopQuads(i).AstProf.Points(iBars).Prov = Me.TopQuads(i).AstProf.Points(iBars).Prov + prov2
                                    End If
                                End If
                            Next L

                        End With
                    Next k
                Next iBars
            Next i
        End If

        ' Same per-quad sum for bottom quads.
        If Me.BotQuads.Count > 0 Then
            iBars = Me.BotQuads.Count
            For i = 1 To iBars
                iv = Me.BotQuads.Items(i).AstProf.Points.GetUpperBound(0)
                For j = 1 To iv
                    With Me.BotQuads(i).AstProf.Points(j)
                        x = .Dist
                    End With

                    k = Me.BotQuads.Items(i).AstProf.Peaks.Count

                    For L = 1 To k
                        With Me.BotQuads.Items(i).AstProf.Peaks.Items(L)
                            ir = .BarExts.Count
                            For n = 1 To ir

                                EST = CType(Me.BotQuads(i).AstProf.Peaks(L).BarExts(n), sRebarExtentStrip)

                                kx = cApp.RebarSet.Area(EST.BarDesig)

                                x211 = EST.Bar1X1 + Me.BotQuads(i).CLine.Pt1.X
                                x212 = EST.Bar1X2 + Me.BotQuads(i).CLine.Pt1.X
                                x221 = EST.Bar2X1 + Me.BotQuads(i).CLine.Pt1.X
                                x222 = EST.Bar2X2 + Me.BotQuads(i).CLine.Pt1.X

                                'do the ext1 is to right of x
                                If EST.NumbBars1 > 0 Then
                                    If (Math.Abs(x211 - x) <= didiff And Math.Abs(x212 - x) <= didiff) Or _
                                      (Math.Abs(x211 - x) <= didiff And x212 >= x) Or _
                                      (x211 <= x And Math.Abs(x212 - x) <= didiff) Or _
                                      (x211 <= x And x212 >= x) Then
                                        prov1 = kx * EST.NumbBars1
                                        Me.BotQuads(i).AstProf.Points(j).Prov = Me.BotQuads(i).AstProf.Points(j).Prov + prov1
                                    End If
                                End If
                                If EST.NumbBars2 > 0 Then
                                    If (Math.Abs(x221 - x) <= didiff And Math.Abs(x222 - x) <= didiff) Or _
                                      (Math.Abs(x221 - x) <= didiff And x222 >= x) Or _
                                      (x221 <= x And Math.Abs(x222 - x) <= didiff) Or _
                                      (x221 <= x And x222 >= x) Then
                                        prov2 = kx * EST.NumbBars2
                                        Me.BotQuads(i).AstProf.Points(j).Prov = Me.BotQuads(i).AstProf.Points(j).Prov + prov2
                                    End If
                                End If
                            Next n

                        End With
                    Next L
                Next j
            Next i

        End If


        Return FunctionResponse.OK

    End Function

    ''' <summary>
    ''' Adds the bar area of waffle ribs to the strip profiles' Prov without resetting it, so after
    ''' UpdateProvidedProfile it raises those sums. Each rib line is moved by minus CLOrginal.Pt1
    ''' and rotated by the original line's angle; a rib counts only if its direction lies within 40
    ''' degrees of the strip axis, its Pt1.Y lies in the outline's Y range widened by 12, and its X
    ''' range overlaps the outline's. Rib extents use the same 12-slack coverage test, with X1 to X4
    ''' offset by the rib's Pt1.X.
    ''' </summary>
    Public Function UpdateProvidedProfileFromWaffles(ByVal inWaffle As sDetailRegionWaffle) As FunctionResponse
        Dim CLA As Double
        Dim B As sBounds2D
        Dim i, j, k, iCount, jCount, kCount As Integer
        Dim P0 As sPoint2D
        Dim didiff As Double
        Dim iBars, ir As Integer
        Dim ER As sRebarExtentRib
        Dim DID As Double
        Dim Line As sLine2D
        Dim CLAB As Double
        Dim x As Double

        Dim kx As Double
        Dim x111, x112, x113, x114, x211, x212, x213, x214 As Double
        Dim prov1, prov2 As Double
        Dim OL As sPolygon2D


        didiff = 12.0#

        'this sub is called to update rebar effectiviness when adding ribs  and waffles to a slab is made
        iCount = inWaffle.Ribs.Count
        'get waffle info

        CLA = Me.CLOrginal.AngleDeg
        P0 = Me.CLOrginal.Pt1
        B = New sBounds2D(0.0#)

        OL = Me.OLine.Duplicate
        OL.UpdateBounds(B)

        For i = 1 To iCount
            With inWaffle.Ribs(i)
                'get ribline
                Line = .CLine

                'get its translation from first part of slaabline
                Line.Move(-P0.X, -P0.Y)
                Line.Rotate(CLA)

                DID = Line.AngleDeg

                ' An angle below 40 or above 320 keeps ribs running roughly along the strip: 350
                ' passes, 90 does not.
                If DID < 40.0# Or DID > 320.0# Then
                    If Line.Pt1.Y >= B.MinY - didiff And Line.Pt1.Y <= B.MaxY + didiff Then
                        If Line.Pt1.X <= B.MaxX And Line.Pt2.X >= B.MinX Then

                            If Me.TopProf.Points Is Nothing = False Then
                                jCount = Me.TopProf.Points.GetUpperBound(0)

                                For j = 1 To jCount
                                    x = Me.TopProf.Points(j).Dist

                                    kCount = .TopAstProf.Peaks.Count
                                    For k = 1 To kCount
                                        iBars = .TopAstProf.Peaks(k).BarExts.Count

                                        For ir = 1 To iBars
                                            ER = CType(.TopAstProf.Peaks(k).BarExts(ir), sRebarExtentRib)

                                            kx = cApp.RebarSet.Area(ER.BarDesig)

                                            x111 = ER.X1 + Line.Pt1.X
                                            x112 = ER.X2 + Line.Pt1.X
                                            x113 = ER.X3 + Line.Pt1.X
                                            x114 = ER.X4 + Line.Pt1.X

                                            'do the ext1 is to right of x
                                            If ER.NBars1 > 0 Then
                                                If (Math.Abs(x111 - x) <= didiff And Math.Abs(x112 - x) <= didiff) Or _
                                                  (Math.Abs(x111 - x) <= didiff And x112 >= x) Or _
                                                  (x111 <= x And Math.Abs(x112 - x) <= didiff) Or _
                                                  (x111 <= x And x112 >= x) Then
                                                    prov1 = kx * ER.NBars1
                                                    Me.TopProf.Points(j).Prov = Me.TopProf.Points(j).Prov + prov1
                                                End If
                                            End If
                                            If ER.NBars2 > 0 Then
                                                If (Math.Abs(x113 - x) <= didiff And Math.Abs(x114 - x) <= didiff) Or _
                                                  (Math.Abs(x113 - x) <= didiff And x114 >= x) Or _
                                                  (x113 <= x And Math.Abs(x114 - x) <= didiff) Or _
                                                  (x113 <= x And x114 >= x) Then
                                                    prov2 = kx * ER.NBars2
                                                    Me.TopProf.Points(j).Prov = Me.TopProf.Points(j).Prov + prov2
                                                End If
                                            End If

                                        Next ir
                                    Next k
                                Next j

                            End If
                            If Me.BotProf.Points Is Nothing = False Then
                                kCount = Me.BotProf.Points.GetUpperBound(0)

                                For j = 1 To kCount
                                    x = Me.BotProf.Points(j).Dist


                                    ' iCount is reused for the bottom peak count; the For i bound
                                    ' over the ribs was fixed when that loop began, so every rib
                                    ' is still visited.
                                    iCount = .BotAstProf.Peaks.Count
                                    For k = 1 To iCount
                                        iBars = .BotAstProf.Peaks(k).BarExts.Count

                                        For ir = 1 To iBars
                                            ER = CType(.BotAstProf.Peaks(k).BarExts(ir), sRebarExtentRib)

                                            CLAB = cApp.RebarSet.Area(ER.BarDesig)

                                            x211 = ER.X1 + Line.Pt1.X
                                            x212 = ER.X2 + Line.Pt1.X
                                            x213 = ER.X3 + Line.Pt1.X
                                            x214 = ER.X4 + Line.Pt1.X

                                            'do the ext1 is to right of x
                                            If ER.NBars1 > 0 Then
                                                If (Math.Abs(x211 - x) <= didiff And Math.Abs(x212 - x) <= didiff) Or _
                                                  (Math.Abs(x211 - x) <= didiff And x212 >= x) Or _
                                                  (x211 <= x And Math.Abs(x212 - x) <= didiff) Or _
                                                  (x211 <= x And x212 >= x) Then
                                                    prov1 = CLAB * ER.NBars1
                                                    Me.BotProf.Points(j).Prov = Me.BotProf.Points(j).Prov + prov1
                                                End If
                                            End If
                                            If ER.NBars2 > 0 Then
                                                If (Math.Abs(x213 - x) <= didiff And Math.Abs(x214 - x) <= didiff) Or _
                                                  (Math.Abs(x213 - x) <= didiff And x214 >= x) Or _
                                                  (x213 <= x And Math.Abs(x214 - x) <= didiff) Or _
                                                  (x213 <= x And x214 >= x) Then
                                                    prov2 = CLAB * ER.NBars2
                                                    Me.BotProf.Points(j).Prov = Me.BotProf.Points(j).Prov + prov2
                                                End If
                                            End If

                                        Next ir

                                    Next k

                                Next j

                            End If

                        End If

                    End If
                End If

            End With


        Next i

        Return FunctionResponse.OK

    End Function


    Public Function WriteToXML(ByRef inFile As cXMLFile, _
   ByVal inTabs As Integer) As Boolean
        '+++++++++++++++++++++DOCUMENTATION++++++++++++++++++++++++
        'INTENT:this function:Only a few items are stored, and
        'then just enough to recreate the polyline
        'ASSUMPTIONS:
        'args:
        'REFERENCE:
        'REQD BY:main form in file menu to save sets to file in XML format
        'INPUT     : inFile as Filestream
        'inTab as integer
        'RETURN    :success/failure
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        If Me.XMLTag = "" Then
            ' The same tag closes the element, and ReadFromXML also stops on "/" followed by it.
            Me.XMLTag = "DetailRegionSlab"
        End If
        ' Only the ID, layer, original centre line, outline and quads are written. Profiles,
        ' supports, spans and columns are not saved and must be rebuilt after loading.
        With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("IDName", Me.IDName, inTabs)
            .WriteValueLine("LayerID", CInt(Me.LayerID), inTabs + 1)

            ' These child tag names are the Case labels ReadFromXML dispatches on; changing one
            ' side alone stops that part from loading.
            Me.CLOrginal.XMLTag = "CLOriginal"
            Me.CLOrginal.WriteToXML(inFile, inTabs + 1)
            Me.OLine.XMLTag = "Outline"
            Me.OLine.WriteToXML(inFile, inTabs + 1)

            'Write the stuff
            Me.BotQuads.XMLTag = "BotQuads"
            Me.BotQuads.WriteToXML(inFile, inTabs + 1)
            Me.TopQuads.XMLTag = "TopQuads"
            Me.TopQuads.WriteToXML(inFile, inTabs + 1)

            .WriteNodeEnd(Me.XMLTag, inTabs)

        End With

    End Function

    ''' <summary>
    ''' Reads line by line until end of file, hands each known child element to its own reader along
    ''' with its end tag, skips unknown tags, and stops at inEndTag or at the closing tag of XMLTag.
    ''' Only the name, layer, original centre line, outline and quads come back; region type,
    ''' profiles, supports and spans keep their current values.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        'PURPOSE: This sub reads this object  from XML file
        'INPUT: The File pointer
        'ASSUMPTIONS: file is open
        'EFFECTS: cols string are read from current line to last line of this part of XML File
        'RETURNS: Success or failure

        Dim sTag As String

        With inFile
            Do While .EOF = False
                .ReadNextLine()
                sTag = .TagText
                'find which tag we have hit
                Select Case sTag

                    Case "IDName"
                        Me.IDName = .ValString
                    Case "LayerID"
                        ' Stored as an integer and cast back to the layer enum.
                        Me.LayerID = CType(.ValInteger, RebarStripLayerTypes)
                    Case "CLOriginal"
                        Me.CLOrginal.ReadFromXML(inFile, .TagTextEnd)
                    Case "Outline"
                        Me.OLine.ReadFromXML(inFile, .TagTextEnd)
                    Case "BotQuads"
                        Me.BotQuads.ReadFromXML(inFile, .TagTextEnd)
                    Case "TopQuads"
                        Me.TopQuads.ReadFromXML(inFile, .TagTextEnd)
                    Case Else
                        'what if the wrong tag
                        'This message actruall occurs after the last of the tags is read before we hit a (/)
                        If sTag = inEndTag Then
                            Exit Do
                        Else
                            If sTag = "/" & Me.XMLTag Then
                                Exit Do
                            End If
                        End If
                End Select


            Loop
        End With


    End Function

    ''' <summary>
    ''' Gives ExactMatch when the original centre lines match and NoMatch otherwise, cast to
    ''' Integer, so the result signals equality rather than an order. Only CLOrginal is compared,
    ''' and CType raises an exception when obj is of another type.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim eResult As ObjectCompareResults
        Dim ds2 As sDetailRegionSlab

        eResult = ObjectCompareResults.None

        ds2 = CType(obj, sDetailRegionSlab)
        If cApp.CompareObjectsMatch(Me.CLOrginal, ds2.CLOrginal, False) Then
            eResult = ObjectCompareResults.ExactMatch
        Else
            eResult = ObjectCompareResults.NoMatch
        End If

        Return CType(eResult, Integer)


    End Function

    ''' <summary>
    ''' Pairs quads by index, one layer at a time, and only when that layer has the same count in
    ''' both regions; a layer whose count differs is left as it is while the other layer may still
    ''' be synchronised.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As sDetailRegionSlab) As FunctionResponse
        Dim i As Integer

        'synchoriese
        If Me.BotQuads.Count = inPrev.BotQuads.Count() Then
            For i = 1 To Me.BotQuads.Count
                Me.BotQuads(i).SynchoriseWithPrevious(inPrev.BotQuads(i))
            Next i
        End If

        If Me.TopQuads.Count = inPrev.TopQuads.Count() Then
            For i = 1 To Me.TopQuads.Count
                Me.TopQuads(i).SynchoriseWithPrevious(inPrev.TopQuads(i))
            Next i
        End If

    End Function

End Structure

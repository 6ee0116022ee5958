' Turns one four-sided region of a slab face (top or bottom) into reinforcement. It takes the
' required-area peaks in AstProf and writes rebar extents into each peak's BarExts, then serves
' bar lines, section dots, elevations and callouts from those extents. The constructor sets the
' geometry and covers, but DetObj, AstProf, the slab depths, ContAtStart/ContAtEnd and RegionType
' must also be set before GenerateRebars runs. GenerateAllBarsAsLines then fills BarLines, and
' GetBarsInSection and GetBarCallsInSection read only BarLines, so they follow it. Option Compare
' Text makes every string comparison here ignore case, including the XML tag checks and the IDName
' match in ClipBarLineIfInside.
Option Compare Text

Public Structure sDetailTrapezoid
    ''' <summary>
    ''' Prefix of every extent name (IDName|AspNNN|Ext001) and stamped on each generated bar line,
    ''' which is how ClipBarLineIfInside recognises its own lines.
    ''' </summary>
    Dim IDName As String
    Dim StripID As Integer
    Dim SegID As Integer
    Dim QuadID As Integer
    ''' <summary>
    ''' Chooses the top or bottom generation routine, and is passed into every callout text.
    ''' </summary>
    Dim Location As SurfaceLocations  'Top or bottom
    ''' <summary>
    ''' Used to measure widths, clip bar lines, test callout positions, and give the base level
    ''' (LevelZ) of all bar output.
    ''' </summary>
    Dim Quad As sPolygon2D
    ''' <summary>
    ''' Height is the strip width across which bars are spread and counted; MinX and MaxX decide
    ''' when a top bar end has reached an edge of the quad.
    ''' </summary>
    Dim Bounds As sBounds2D
    ''' <summary>
    ''' Pt1.X is the origin subtracted from every bar limit, so extent X values are distances from
    ''' the start of this line, not quad coordinates.
    ''' </summary>
    Dim CLine As sLine2D 'Centre line of quad, with direction towards End
    Dim Exts As sRebarExtents 'list of rebar Extents at this level

    ''' <summary>
    ''' Each peak's AtStart, High and AtEnd distances drive bar lengths, and its BarExts slot
    ''' receives the extents built for it.
    ''' </summary>
    Dim AstProf As sSDAstProfile 'The calculated proile that reps the required Ast moving down the bay
    Dim SlabZLevel As Double
    ''' <summary>
    ''' SlabTStart and SlabTEnd are averaged as the depth in the minimum-area formula. At each end,
    ''' that end's value is compared against 15 bar diameters plus bottom cover to choose between
    ''' Bend90 and Bend180.
    ''' </summary>
    Dim SlabTStart As Double
    Dim SlabTEnd As Double
    ''' <summary>
    ''' Added to Quad.LevelZ to give the level of bar lines, section dots and elevations; also
    ''' written to and read from XML.
    ''' </summary>
    Dim BarOffset As Double 'distance above or below the mid depth of the slab
    ''' <summary>
    ''' Filled by GenerateAllBarsAsLines; the section methods read nothing else, so it is empty
    ''' until that call.
    ''' </summary>
    Dim BarLines As sRebarShapeClines
    Dim ParentPath As String
    ''' <summary>
    ''' Source of bar selection rules, callout offsets, end codes and length tolerances; must be set
    ''' before GenerateRebars.
    ''' </summary>
    Dim DetObj As cDetObjectSlab 'the slab detail part

    ''' <summary>
    ''' ColStrip selects the column-strip bar size, and any other value selects the middle-strip
    ''' size.
    ''' </summary>
    Dim RegionType As SlabRegionTypes
    ''' <summary>
    ''' Passed unchanged into the callout text.
    ''' </summary>
    Dim LayerID As RebarStripLayerTypes

    ''' <summary>
    ''' What lies beyond each end of the quad. For top bars, QuadSame and QuadAbove run the bar on
    ''' past the edge; for bottom bars, QuadSame and QuadBelow do. The other cases stop the bar at
    ''' cover with a hook or give it a fixed overhang.
    ''' </summary>
    Dim ContAtStart As DetQuadEdgeTypes
    Dim ContAtEnd As DetQuadEdgeTypes
    ''' <summary>
    ''' When True, neighbouring peaks whose extents touch or overlap are merged by
    ''' CombineOverlapingCalls after generation.
    ''' </summary>
    Dim CombineCalls As Boolean
    ''' <summary>
    ''' Set by the constructor to the cover of this quad's own face; it is the set-back used at
    ''' every quad edge.
    ''' </summary>
    Dim CoverSide As Double
    Dim CoverTop As Double
    Dim CoverBot As Double

    ''' <summary>
    ''' Node name for XML; defaults to DetailTrapezoid when first written, and ReadFromXML also
    ''' stops at its closing tag.
    ''' </summary>
    Dim XMLTag As String

    ''' <summary>
    ''' A quad named inID over inQuad at surface inLoc, with inBounds its bounds. Its centre line
    ''' runs along X through the middle of the bounds, from MinX to MaxX. Side cover is the cover of
    ''' its surface.
    ''' </summary>
    Public Sub New(ByVal inID As String, ByVal inQuad As sPolygon2D, ByVal inBounds As sBounds2D, _
                   ByVal inLoc As SurfaceLocations, ByVal inLayer As RebarStripLayerTypes, _
                   ByVal inCovT As Double, ByVal inCovB As Double)
        ' Mid-height of the bounds, e.g. MinY 0 and MaxY 1200 put the centre line at Y = 600.
        Dim lY As Double = (inBounds.MinY + inBounds.MaxY) / 2
        IDName = inID
        Quad = inQuad.Duplicate
        Bounds = inBounds
        CLine = New sLine2D(inBounds.MinX, lY, inBounds.MaxX, lY)
        ' The centre line takes the quad's level, so bar lines built along it start at the slab
        ' face level.
        CLine.LevelZ = inQuad.LevelZ
        Location = inLoc
        LayerID = inLayer
        CoverTop = inCovT
        CoverBot = inCovB
        If inLoc = SurfaceLocations.Top Then
            CoverSide = inCovT
        Else
            CoverSide = inCovB
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on Location; Middle builds nothing, so peaks of a middle quad keep whatever
    ''' BarExts they already hold.
    ''' </summary>
    Function GenerateRebars() As FunctionResponse

        Select Case Me.Location

            Case SurfaceLocations.Bottom
                GenerateBarsForBotAstPeaks()

            Case SurfaceLocations.Middle

            Case SurfaceLocations.Top
                GenerateBarsForTopAstPeaks()

        End Select

    End Function
    Public Function GetWidthAtDist(inX As Double) As Double
        Dim bLine As sLine2D
        Dim cLines As sLines2D
        ' A vertical probe from Y = -10000 to 10000 at inX; parts of the quad beyond that range
        ' are not measured.
        bLine = New sLine2D(inX, -10000.0, inX, 10000.0)
        cLines = Quad.ClipLine(bLine)

        If cLines.Count > 0 Then
            ' Only the first clipped piece counts, so where the probe crosses the quad more than
            ' once, the width is that of one piece; outside the quad the result is 0.
            Return cLines(1).Length
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Builds one extent per top peak. The target area is 110% of the peak requirement, reduced by
    ''' typical bars or raised to the minimum. Bars are chosen for it and the peak limits are pushed
    ''' out by 30 diameters. The span is then widened to the rule limits, a shorter second bar is
    ''' derived where only part of the bars must run full length, and each end is settled against
    ''' what lies beyond the quad edge. Limits are made relative to CLine, the bar count is fixed
    ''' from spacing and area, and the extent is stored. A final pass drops extents whose callout
    ''' falls outside the quad.
    ''' </summary>
    Private Function GenerateBarsForTopAstPeaks() As FunctionResponse
        Dim sN As Integer
        Dim i As Integer
        Dim RecA As Double

        Dim TWidth As Double
        sN = AstProf.Peaks.Count

        Dim j, ib As Integer
        Dim DC As Double
        Dim TRecPerc As Double
        Dim LimP1x, LimP2x As Double

        Dim LapLen As Double
        Dim CurtOver As Double

        Dim MinDistBetnBars As Double

        Dim XcurtMid, Xcurt As Double
        Dim TopCover As Double

        Dim BarCode As RebarEndCodes
        Dim CurtCode As RebarEndCodes
        Dim CutCode As RebarEndCodes
        Dim BarSize As String

        Dim BarOverHang As Double
        Dim SlabBarTol As Double
        Dim MinBarlen As Double
        Dim STIFFOVERHANG As Double

        Dim Ext As sRebarExtentStrip
        Dim xtPr As iRebarExtent
        Dim bBarRules As sDOTypicalBarRule

        Dim BarCalls As sDOBarCallOffsets
        Dim RuleLim As sSDAstRuleLimits

        ' Fixed overhang beyond the quad for Expand ends.
        BarOverHang = 6.0
        TRecPerc = 1.0

        BarCode = RebarEndCodes.Bend90
        CutCode = RebarEndCodes.Cut
        CurtCode = RebarEndCodes.Curtail
        ' Ends of the two bars closer than 9 are snapped together further down.
        STIFFOVERHANG = 9

        ' The preference values replace the three end codes assigned above, so those assignments
        ' have no effect here.
        With Me.DetObj.DetPref
            bBarRules = .BarSelect.GetTypicalBarRules
            BarCalls = .TopCallOffsets
            BarCode = .RebarEndCode
            CutCode = .RebarCutCode
            CurtCode = .RebarCurtailCode
        End With

        ' Handed to the bar choice and later copied onto the placeholder extent built when no bars
        ' are chosen.
        Dim AstLimit As RebarAstSelectionChecks

        If RegionType = SlabRegionTypes.ColStrip Then
            BarSize = bBarRules.ColStripTopSize
        Else
            BarSize = bBarRules.MidStripTopSize
        End If
        ' SpacingWidth and PrefBarSize are shared state on the application rebar set and must be
        ' set before GetSlabBarChoiceForAst; the bottom routine overwrites them with its own size.
        cApp.RebarSet.SpacingWidth = Bounds.Height
        cApp.RebarSet.PrefBarSize = cApp.RebarSet(BarSize)

        ' The largest allowed spacing; it caps the spacing further down and so sets a floor on the
        ' number of bars.
        MinDistBetnBars = cApp.RebarSet.MaxSlabBarSpacing

        ' Spans no longer than SlabBarTol give no bars; spans between SlabBarTol and MinBarlen are
        ' lengthened to MinBarlen.
        SlabBarTol = Me.DetObj.DetailingTol.Rebars.MinBarLength
        MinBarlen = Me.DetObj.DetPref.BarSelect.MinBarLen

        'Curt from start
        Dim ChangedSplit As Boolean
        ChangedSplit = False

        ' Peaks are numbered from 1; each pass resets the split state so a second bar from one
        ' peak never carries into the next.
        For i = 1 To sN
            LimP1x = AstProf.Peaks.Items(i).AtStart.Dist
            LimP2x = AstProf.Peaks.Items(i).AtEnd.Dist
            ' LapLen holds the distance of the peak's highest requirement; it divides the left
            ' curtailment search from the right one.
            LapLen = AstProf.Peaks.Items(i).High.Dist

            Xcurt = 0
            XcurtMid = 0
            ChangedSplit = False
            ' Top bars carry a 10% margin on the requirement, e.g. a peak needing 900 is given
            ' 990.
            TWidth = AstProf.Peaks.Items(i).High.Req * 1.1

            ' With typical bars, only the excess over Height × TypicalAstPerL is detailed, e.g.
            ' 990 − 1000 × 0.5 = 490. A peak fully covered by typical bars gets 0 and no extent.
            If AstProf.Peaks.Items(i).RuleLimits.UseTypical Then
                Dim PerL, TypAstRat As Double
                PerL = AstProf.Peaks.Items(i).RuleLimits.TypicalAstPerL
                TypAstRat = Me.Bounds.Height * PerL
                If TWidth > TypAstRat Then
                    TWidth -= TypAstRat
                Else
                    TWidth = 0
                End If
            ElseIf bBarRules.EnforceMinAst Then
                If TWidth > 0.1 Then
                    Dim MinAstRat, MinAst, D As Double
                    D = Me.Bounds.Height
                    DC = (SlabTStart + SlabTEnd) / 2
                    MinAstRat = AstProf.Peaks.Items(i).RuleLimits.MinAstRatio
                    ' The minimum is a percentage of width × average depth, e.g. 0.18 × 1000 × 200
                    ' / 100 = 360. It applies only when the target is already above 0.1, so a zero
                    ' peak stays zero.
                    MinAst = MinAstRat * D * DC / 100
                    If TWidth < MinAst Then TWidth = MinAst
                End If
            End If

            ' Targets of 0.1 or less are treated as no requirement.
            If TWidth > 0.1 Then
                Dim ChoiceStr As String
                Dim SplitBars() As String
                Dim NoBars As Integer
                Dim StartKey As Double
                NoBars = 0
                ChoiceStr = cApp.RebarSet.GetSlabBarChoiceForAst(TWidth, AstLimit)
                SplitBars = cApp.RebarSet.ExpandBarListToArray(ChoiceStr)
                ' The upper bound of the expanded list is taken as the bar count, and only entry 1
                ' sets size and area, so every bar of the extent takes that designation.
                NoBars = SplitBars.GetUpperBound(0)

                If NoBars > 0 Then
                    j = 1
                    ' Resets this peak's extents to a single slot, discarding any from an earlier
                    ' run.
                    ReDim AstProf.Peaks.Items(i).BarExts.Items(j)
                    StartKey = cApp.RebarSet.Dia(SplitBars(1))
                    RecA = cApp.RebarSet.Area(SplitBars(1))

                    TopCover = Me.CoverTop
                    ' Curtailment run-on of 30 diameters, e.g. a 16 bar extends 480 beyond each
                    ' peak limit.
                    CurtOver = StartKey * 30.0
                    LimP1x -= CurtOver
                    LimP2x += CurtOver

                    j = 2
                    Dim SEnd() As RebarEndCodes
                    Dim EEnd() As RebarEndCodes

                    ReDim SEnd(j)
                    ReDim EEnd(j)

                    Dim PlaceType1, PlaceType2 As RebarPlacementCodes
                    PlaceType1 = RebarPlacementCodes.None
                    PlaceType2 = RebarPlacementCodes.None

                    ' Both bars start with curtailed ends at both sides; only the edge handling
                    ' below replaces them with hooks, cuts or overhangs.
                    For ib = 1 To j
                        SEnd(ib) = CurtCode
                        EEnd(ib) = CurtCode
                    Next

                    ' RuleLim is read again at the quad edges for the bend codes, so those codes
                    ' come from the same rule limits as the curtailment.
                    RuleLim = AstProf.Peaks.Items(i).RuleLimits
                    With RuleLim
                        If .UseRules Then
                            'get the number of truncated bars
                            Dim LT1Bars, LT2Bars As Integer
                            Dim RB1, RB2 As Double
                            Dim RX1, rx2 As Double

                            ' With CheckCurt set, X1L and X1R only widen the full bar: it starts
                            ' no later than X1L and ends no earlier than X1R.
                            .CheckCurt = True
                            ' Counts are percentages of the chosen bars rounded to Integer, e.g.
                            ' PercL 50 of 7 bars gives 3.5, which rounds to even, 4.
                            LT1Bars = .PercL * NoBars / 100
                            LT2Bars = .PercR * NoBars / 100
                            If .CheckCurt Then
                                If LimP1x > .X1L Then
                                    LimP1x = .X1L
                                End If
                            Else
                                LimP1x = .X1L
                            End If
                            If .CheckCurt Then
                                If LimP2x < .X1R Then
                                    LimP2x = .X1R
                                End If
                            Else
                                LimP2x = .X1R
                            End If

                            ' A second, shorter bar set is only needed when fewer than all bars
                            ' continue on at least one side.
                            If LT1Bars < NoBars Or LT2Bars < NoBars Then
                                RB1 = RecA * LT1Bars
                                RB2 = RecA * LT2Bars
                                ' The full bars alone carry area RB1 (e.g. 4 × 201 = 804). The
                                ' left cut-off is found between LimP1x and LapLen for that area
                                ' and moved CurtOver further out; the right one is found between
                                ' LapLen and LimP2x and moved out likewise.
                                rx2 = AstProf.GetDistForReqAst(LimP1x, LapLen, RB1, TWidth * 0.1) - CurtOver
                                RX1 = AstProf.GetDistForReqAst(LapLen, LimP2x, RB2, TWidth * 0.1) + CurtOver
                                ' The left cut-off may not pass the full bar's start, and the
                                ' right one may not fall before the peak.
                                If rx2 < LimP1x Then rx2 = LimP1x
                                If RX1 < LapLen Then RX1 = LapLen
                                ' The short bar spans at least X2L to X2R: Xcurt is the smaller of
                                ' rx2 and X2L, XcurtMid the larger of RX1 and X2R.
                                If .CheckCurt Then
                                    If rx2 > .X2L Then
                                        Xcurt = .X2L : Else : Xcurt = rx2
                                    End If
                                Else
                                    Xcurt = .X2L : End If

                                If .CheckCurt Then
                                    If RX1 < .X2R Then
                                        XcurtMid = .X2R : Else : XcurtMid = RX1
                                    End If
                                Else
                                    XcurtMid = .X2R : End If
                                ChangedSplit = True
                            Else
                                ChangedSplit = False
                            End If
                            ' Placement codes from the rules go to the full bar and the short bar
                            ' respectively; without rules both stay None.
                            PlaceType1 = .BarPlaceType1
                            PlaceType2 = .BarPlaceType2
                        Else
                            ' Without rules, only the left bend codes on the local copy fall back
                            ' to the preferred end code; the right codes stay as the peak gives
                            ' them.
                            .BarBend1L = BarCode : .BarBend2L = BarCode
                        End If
                    End With

                    'make sure bar ends after peak
                    If Xcurt < LimP1x Then Xcurt = LimP1x
                    ' Together with the clamp above, this keeps the short bar inside the full
                    ' bar's span.
                    If XcurtMid > LimP2x Then XcurtMid = LimP2x

                    Dim BarDy As Double
                    Ext = New sRebarExtentStrip
                    ' A hook 15 diameters long; at a hooked end, if it plus bottom cover exceeds
                    ' the slab depth there (e.g. 15 × 12 + 25 = 205 > 200), Bend90 becomes
                    ' Bend180.
                    BarDy = StartKey * 15
                    ' Spans within SlabBarTol skip all detailing, and the empty strip created
                    ' above is still stored for the peak.
                    If LimP2x - LimP1x > SlabBarTol Then
                        ' Short spans grow equally at both ends, e.g. 800 against a minimum of
                        ' 1000 moves each end out by 100.
                        If LimP2x - LimP1x < MinBarlen Then
                            DC = MinBarlen - (LimP2x - LimP1x)
                            LimP2x += DC / 2
                            LimP1x -= DC / 2
                        End If

                        ' Edge handling applies only when the bar reaches within side cover of the
                        ' quad's start.
                        If LimP1x <= Bounds.MinX + Me.CoverSide Then
                            Select Case Me.ContAtStart
                                ' A neighbouring quad at the same level or above lets top bars run
                                ' CurtOver past the edge, keeping their curtailed end.
                                Case Is = DetQuadEdgeTypes.QuadSame, DetQuadEdgeTypes.QuadAbove
                                    LimP1x = Bounds.MinX - CurtOver
                                ' Below or at an opening, the bar stops at cover with the
                                ' preferred end code, which may be upgraded to Bend180.
                                Case Is = DetQuadEdgeTypes.QuadBelow, DetQuadEdgeTypes.Opening
                                    LimP1x = Bounds.MinX + Me.CoverSide
                                    SEnd(1) = BarCode
                                    If BarCode = RebarEndCodes.Bend90 Then
                                        If BarDy + Me.CoverBot > Me.SlabTStart Then
                                            SEnd(1) = RebarEndCodes.Bend180
                                        End If
                                    End If
                                ' Expand gives a fixed overhang of BarOverHang past the edge with
                                ' the preferred end code.
                                Case Is = DetQuadEdgeTypes.Expand
                                    LimP1x = Bounds.MinX - BarOverHang
                                    SEnd(1) = BarCode

                                ' Any other edge type stops the bar at cover with the rule's left
                                ' bend for the full bar.
                                Case Else
                                    LimP1x = Bounds.MinX + Me.CoverSide
                                    SEnd(1) = RuleLim.BarBend1L
                                    If RuleLim.BarBend1L = RebarEndCodes.Bend90 Then
                                        If BarDy + Me.CoverBot > Me.SlabTStart Then
                                            SEnd(1) = RebarEndCodes.Bend180
                                        End If
                                    End If
                            End Select

                        End If
                        ' Mirror of the start-edge handling for the end of the full bar, using
                        ' SlabTEnd for the hook check.
                        If LimP2x >= Bounds.MaxX - Me.CoverSide Then
                            Select Case ContAtEnd
                                Case Is = DetQuadEdgeTypes.QuadSame, DetQuadEdgeTypes.QuadAbove
                                    LimP2x = Bounds.MaxX + CurtOver
                                Case Is = DetQuadEdgeTypes.QuadBelow, DetQuadEdgeTypes.Opening
                                    LimP2x = Bounds.MaxX - Me.CoverSide

                                    EEnd(1) = BarCode
                                    If BarCode = RebarEndCodes.Bend90 Then
                                        If BarDy + Me.CoverBot > Me.SlabTEnd Then
                                            EEnd(1) = RebarEndCodes.Bend180
                                        End If
                                    End If

                                Case Is = DetQuadEdgeTypes.Expand
                                    LimP2x = Bounds.MaxX + BarOverHang
                                    EEnd(1) = BarCode

                                Case Else
                                    LimP2x = Bounds.MaxX - Me.CoverSide
                                    EEnd(1) = RuleLim.BarBend1R
                                    If RuleLim.BarBend1R = RebarEndCodes.Bend90 Then
                                        If BarDy + Me.CoverBot > Me.SlabTEnd Then
                                            EEnd(1) = RebarEndCodes.Bend180
                                        End If
                                    End If

                            End Select
                        End If
                        ' A short-bar end within 9 of the full bar's end is snapped onto it.
                        If Math.Abs(LimP1x - Xcurt) <= STIFFOVERHANG Then Xcurt = LimP1x
                        If Math.Abs(LimP2x - XcurtMid) <= STIFFOVERHANG Then XcurtMid = LimP2x
                        ' When both ends coincide the second bar adds nothing, so the split is
                        ' dropped and Bar1Perc becomes 100.
                        If Math.Abs(LimP1x - Xcurt) <= STIFFOVERHANG And Math.Abs(LimP2x - XcurtMid) <= STIFFOVERHANG Then ChangedSplit = False

                        ' From here on limits are distances from the centre line start, e.g. MinX
                        ' 1000 and LimP1x 1200 become 200.
                        LimP1x -= Me.CLine.Pt1.X
                        LimP2x -= Me.CLine.Pt1.X

                        'Do Stuff For Extension.bar 1
                        If NoBars < cApp.RebarSet.MinNoBars Then NoBars = cApp.RebarSet.MinNoBars

                        Dim rbShape As sRebarShape
                        Dim cc As Integer
                        Dim DBD As Double

                        ' Bars are spread half the strip width to each side of the centre line.
                        DBD = Bounds.Height / 2

                        ' cc is an Integer, so the spacing is rounded up, e.g. width 1000 with 7
                        ' bars gives 143.
                        cc = Math.Ceiling(DBD * 2 / NoBars)
                        ' Outside typical mode, spacing is capped at the maximum and the count
                        ' recomputed, e.g. width 1000 and 3 bars give 334, capped to 300, then
                        ' Ceiling(3.33) = 4 bars.
                        If AstProf.Peaks.Items(i).RuleLimits.UseTypical = False Then
                            If cc > MinDistBetnBars Then cc = MinDistBetnBars
                            NoBars = Math.Ceiling(DBD * 2 / cc)
                        End If

                        ' The full bar is straight, with the end codes settled above and a length
                        ' equal to the span.
                        rbShape = New sRebarShape(SplitBars(1), StartKey)
                        rbShape.MakeStraight(SEnd(1), EEnd(1), LimP2x - LimP1x)
                        rbShape.PlaceCode = PlaceType1

                        Dim xCallout, StartX As Double

                        ' Callout position is a fraction along the bar. If it would fall within 12
                        ' of the centre line start, the fraction is reset so it lands at 12, e.g.
                        ' span 0 to 100 with CallX 0.1 becomes 0.12.
                        xCallout = BarCalls.CallX
                        StartX = LimP1x + ((LimP2x - LimP1x) * xCallout)
                        If StartX < 12 Then
                            xCallout = (12 - LimP1x) / (LimP2x - LimP1x)
                        End If

                        Dim LenDist As Double
                        ' Keeps the supplied area between 105% and 110% of TWidth. For example, 7
                        ' × 201 = 1407 against a target of 1500 gives max(8, 7.84) = 8 bars.
                        ' Against 1000 it gives min(7, 5.47) = 5, but never fewer than the
                        ' count the maximum spacing set.
                        LenDist = NoBars * cApp.RebarSet.Area(SplitBars(1))
                        If LenDist < TWidth * 1.05 Then
                            NoBars = Math.Max(NoBars + 1, NoBars * (TWidth * 1.05) / LenDist)
                        ElseIf LenDist > TWidth * 1.1 Then
                            NoBars = Math.Min(NoBars, NoBars * (TWidth * 1.1) / LenDist)
                            If AstProf.Peaks.Items(i).RuleLimits.UseTypical = False Then NoBars = Math.Max(NoBars, Math.Ceiling(DBD * 2 / MinDistBetnBars))
                        End If

                        ' Format 00# pads the peak number to three digits, e.g. peak 7 gives
                        ' Asp007.
                        Dim nmTr As String = IDName & "|Asp" & Format(i, "00#") & "|Ext001"
                        Ext = New sRebarExtentStrip(nmTr, rbShape, NoBars, CLine, DBD, DBD, LimP1x, LimP2x, xCallout, BarCalls.BarY, BarCalls.BarDy)

                        ' Top extents are flipped in X; the elevation methods mirror the bar's
                        ' polyline about X when this is set.
                        Ext.FlipX = True
                        ' The share of full-length bars is the smaller of the left and right
                        ' percentages; it becomes 100 when there is no split.
                        Ext.Bar1Perc = Math.Min(AstProf.Peaks.Items(i).RuleLimits.PercL, AstProf.Peaks.Items(i).RuleLimits.PercR)

                        'Do Bar 2
                        If ChangedSplit Then

                            ' The short bar follows the same length, edge and hook rules as the
                            ' full bar, with cover scaled by TRecPerc (here 1).
                            If XcurtMid - Xcurt > SlabBarTol Then
                                If XcurtMid - Xcurt < MinBarlen Then
                                    DC = MinBarlen - (XcurtMid - Xcurt)
                                    XcurtMid += DC / 2
                                    Xcurt -= DC / 2
                                End If

                                ' Start-edge handling for the short bar, using the rule's
                                ' BarBend2L in the default case.
                                If Xcurt <= Bounds.MinX + Me.CoverSide Then
                                    Select Case Me.ContAtStart
                                        Case Is = DetQuadEdgeTypes.QuadSame, DetQuadEdgeTypes.QuadAbove
                                            Xcurt = Bounds.MinX - CurtOver
                                        Case Is = DetQuadEdgeTypes.QuadBelow, DetQuadEdgeTypes.Opening
                                            Xcurt = Bounds.MinX + Me.CoverSide * TRecPerc
                                            SEnd(2) = BarCode
                                            If BarCode = RebarEndCodes.Bend90 Then
                                                If BarDy + Me.CoverBot > Me.SlabTStart Then
                                                    SEnd(2) = RebarEndCodes.Bend180
                                                End If
                                            End If

                                        Case Is = DetQuadEdgeTypes.Expand
                                            Xcurt = Bounds.MinX - BarOverHang
                                            SEnd(2) = BarCode

                                        Case Else
                                            Xcurt = Bounds.MinX + Me.CoverSide * TRecPerc
                                            SEnd(2) = RuleLim.BarBend2L
                                            If RuleLim.BarBend2L = RebarEndCodes.Bend90 Then
                                                If BarDy + Me.CoverBot > Me.SlabTStart Then
                                                    SEnd(2) = RebarEndCodes.Bend180
                                                End If
                                            End If
                                    End Select
                                End If
                                If XcurtMid >= Bounds.MaxX - Me.CoverSide Then
                                    Select Case ContAtEnd
                                        ' At the end edge, only QuadSame lets the short bar run
                                        ' on; QuadAbove falls into the default case and stops at
                                        ' cover.
                                        Case Is = DetQuadEdgeTypes.QuadSame
                                            XcurtMid = Bounds.MaxX + CurtOver
                                        Case Is = DetQuadEdgeTypes.QuadBelow, DetQuadEdgeTypes.Opening
                                            XcurtMid = Bounds.MaxX - Me.CoverSide * TRecPerc
                                            EEnd(2) = BarCode
                                            If BarCode = RebarEndCodes.Bend90 Then
                                                If BarDy + Me.CoverBot > Me.SlabTEnd Then
                                                    EEnd(2) = RebarEndCodes.Bend180
                                                End If
                                            End If

                                        Case Is = DetQuadEdgeTypes.Expand
                                            XcurtMid = Bounds.MaxX + BarOverHang
                                            EEnd(2) = BarCode

                                        Case Else
                                            XcurtMid = Bounds.MaxX - Me.CoverSide * TRecPerc
                                            EEnd(2) = RuleLim.BarBend2R
                                            If RuleLim.BarBend2R = RebarEndCodes.Bend90 Then
                                                If BarDy + Me.CoverBot > Me.SlabTEnd Then
                                                    EEnd(2) = RebarEndCodes.Bend180
                                                End If
                                            End If
                                    End Select

                                End If

                                ' Short bar limits are made relative to the centre line start,
                                ' like the full bar's.
                                Xcurt -= Me.CLine.Pt1.X
                                XcurtMid -= Me.CLine.Pt1.X

                                rbShape = New sRebarShape(SplitBars(1), StartKey)
                                rbShape.MakeStraight(SEnd(2), EEnd(2), XcurtMid - Xcurt)
                                rbShape.PlaceCode = PlaceType2

                                ' Only the short bar's span and shape are put on the extent; its
                                ' bar count is not set here.
                                Ext.Bar2X1 = Xcurt
                                Ext.Bar2X2 = XcurtMid
                                Ext.Rebar2 = rbShape

                            End If
                        Else
                            ' No split means all bars run the full length.
                            Ext.Bar1Perc = 100
                        End If

                    End If

                    ' Stored even when the span was too short, in which case it is the empty strip
                    ' made before the span check.
                    AstProf.Peaks.Items(i).BarExts.Items(1) = Ext

                ElseIf TWidth > 0.1 And LimP2x - LimP1x > SlabBarTol Then

                    Dim nmTr As String = IDName & "|Asp" & Format(i, "00#") & "|Ext001"
                    Dim BarLen As Double
                    Dim N As Integer

                    BarLen = Bounds.Height / 2
                    N = 1
                    Ext = New sRebarExtentStrip
                    Dim rbShape As sRebarShape
                    ' Placeholder bar: designation A, diameter 1, one bar, cut at both ends. Its
                    ' limits are the peak's own AtStart/AtEnd, with no run-on, edge handling or
                    ' shift to the centre line start.
                    rbShape = New sRebarShape("A", 1.0)
                    rbShape.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, LimP2x - LimP1x)
                    rbShape.PlaceCode = RebarPlacementCodes.None

                    Dim AstLim As String
                    AstLim = ""
                    Select Case AstLimit
                        Case RebarAstSelectionChecks.AstTooLarge
                            AstLim = "<Over>"

                        Case RebarAstSelectionChecks.AstTooSmall
                            AstLim = "<Under>"

                        Case RebarAstSelectionChecks.None
                            AstLim = "<N/A>"

                    End Select

                    Ext = New sRebarExtentStrip(nmTr, rbShape, N, CLine, BarLen, BarLen, LimP1x, LimP2x, BarCalls.CallX, BarCalls.BarY, BarCalls.BarDy)

                    Ext.FlipX = True

                    Ext.Bar1Perc = Math.Min(AstProf.Peaks.Items(i).RuleLimits.PercL, AstProf.Peaks.Items(i).RuleLimits.PercR)
                    ' Records the outcome of the bar choice on the placeholder.
                    Ext.AstLimitCheck = AstLimit

                    j = 1

                    ReDim AstProf.Peaks.Items(i).BarExts.Items(j)
                    AstProf.Peaks.Items(i).BarExts.Items(j) = Ext

                End If
            End If
        Next

        ' Merging runs before the callout check so the check sees the merged extents.
        If CombineCalls Then
            CombineOverlapingCalls()
        End If

        ' Final pass: each peak's callout point is moved from centre-line frame into quad
        ' coordinates. If it lies outside the quad, the peak's extents are emptied.
        For i = 1 To sN
            Try
                Dim Calls As sRebarExtentStrip
                Dim Pt As sPoint2D
                xtPr = AstProf.Peaks.Items(i).BarExts.Items(1)
                Calls = xtPr
                Pt = Calls.GetCallOutPlanLocationLocal
                Pt.Move(CLine.Pt1.X, CLine.Pt1.Y)
                If Quad.CheckPointInside(Pt) = False Then
                    ' Peaks already emptied by merging or with no extent fail the reads above, and
                    ' the Try skips them.
                    ReDim AstProf.Peaks.Items(i).BarExts.Items(0)
                End If
            Catch ex As Exception
            End Try
        Next

    End Function

    ''' <summary>
    ''' Builds one extent per bottom peak in the same way as the top routine, with these
    ''' differences: a 5% margin, and a minimum-area check that first zeroes tiny peaks. Ends are
    ''' joggles by default, and the span is widened where the requirement falls to 20%. End peaks
    ''' run to the centre line ends, limits are widened by 6, and ends that stop at an edge sit two
    ''' diameters further in. Edges are tested against the centre line's X extent, ends within 12
    ''' are snapped, and alternate peaks get a raised callout offset.
    ''' </summary>
    Private Function GenerateBarsForBotAstPeaks() As FunctionResponse

        Dim sN As Integer
        Dim i As Integer
        Dim RecA As Double

        Dim TWidth As Double
        sN = AstProf.Peaks.Count

        Dim j, ib As Integer
        Dim DC As Double

        Dim LapLen As Double
        Dim CurtOver As Double

        Dim LimP1x, LimP2x As Double
        Dim MinDistBetnBars As Double

        Dim Xcurt, XcurtMid As Double

        Dim BarCode As RebarEndCodes
        Dim CurtCode As RebarEndCodes
        Dim CutCode As RebarEndCodes
        Dim JoggleCode As RebarEndCodes
        Dim BarSize As String

        Dim BarOverHang As Double
        Dim MinSeperation As Double
        Dim SlabBarTol As Double
        Dim MinBarlen As Double
        Dim AstLimit As RebarAstSelectionChecks

        ' Both bars are later widened by MinSeperation at each end before any clamping.
        BarOverHang = 6.0
        MinSeperation = 6.0

        Dim ChangedSplit As Boolean
        ChangedSplit = False
        Dim TRecPerc As Double
        TRecPerc = 1.0

        Dim VertDepth As Double
        ' Bar ends within 12 of each other are snapped together.
        VertDepth = 12

        Dim MinPeakOverHangLen As Double
        ' Peaks whose limit span (LimitP2 − LimitP1) is shorter than 66 and whose target is under
        ' 0.1 are set to zero.
        MinPeakOverHangLen = 66

        Dim BarCalls As sDOBarCallOffsets
        Dim bBarRules As sDOTypicalBarRule
        Dim RuleLim As sSDAstRuleLimits
        Dim CLBounds As sBounds2D
        Dim BarY As Double

        BarCode = RebarEndCodes.Bend90
        CutCode = RebarEndCodes.Cut
        JoggleCode = RebarEndCodes.Joggle
        CurtCode = RebarEndCodes.Curtail

        'check whether we are to use typical or the AST
        With Me.DetObj.DetPref
            bBarRules = .BarSelect.GetTypicalBarRules
            BarCalls = .BotCallOffsets
            BarCode = .RebarEndCode
            CurtCode = .RebarCurtailCode
            ' The lap code from preferences becomes the default end code; the cut code is not read
            ' in this routine.
            JoggleCode = .RebarLapCode
        End With

        If RegionType = SlabRegionTypes.ColStrip Then
            BarSize = bBarRules.ColStripBotSize
        Else
            BarSize = bBarRules.MidStripBotSize
        End If

        cApp.RebarSet.SpacingWidth = Bounds.Height
        cApp.RebarSet.PrefBarSize = cApp.RebarSet(BarSize)

        MinDistBetnBars = cApp.RebarSet.MaxSlabBarSpacing
        SlabBarTol = Me.DetObj.DetailingTol.Rebars.MinBarLength
        MinBarlen = Me.DetObj.DetPref.BarSelect.MinBarLen

        ' Edge tests below use the centre line's X extent rather than the quad bounds.
        CLBounds = New sBounds2D(0.0)
        CLine.UpdateBounds(CLBounds)

        Dim xtPr As iRebarExtent
        Dim Ext As sRebarExtentStrip

        For i = 1 To sN

            LimP1x = AstProf.Peaks.Items(i).AtStart.Dist
            LimP2x = AstProf.Peaks.Items(i).AtEnd.Dist
            LapLen = AstProf.Peaks.Items(i).High.Dist
            Xcurt = 0
            XcurtMid = 0
            ChangedSplit = False

            ' Even-numbered peaks get their callout Y offset raised by 0.05, so neighbouring
            ' peaks' callouts sit at different offsets.
            If cApp.IsEven(i) Then
                BarY = BarCalls.BarY + 0.05
            Else
                BarY = BarCalls.BarY
            End If

            ' Bottom bars carry a 5% margin, e.g. a peak needing 900 is given 945.
            TWidth = AstProf.Peaks.Items(i).High.Req * 1.05
            If AstProf.Peaks.Items(i).RuleLimits.UseTypical Then
                Dim PerL, TypAstRat As Double
                PerL = AstProf.Peaks.Items(i).RuleLimits.TypicalAstPerL
                TypAstRat = Me.Bounds.Height * PerL
                If TWidth > TypAstRat Then
                    TWidth -= TypAstRat
                Else
                    TWidth = 0
                End If
            ElseIf bBarRules.EnforceMinAst Then
                If AstProf.Peaks.Items(i).LimitP2.Dist - AstProf.Peaks.Items(i).LimitP1.Dist < MinPeakOverHangLen And TWidth < 0.1 Then
                    TWidth = 0
                End If

                ' Minimum area as in the top routine: ratio × width × average depth / 100, applied
                ' only above 0.1.
                If TWidth > 0.1 Then

                    Dim MinAstRat, MinAst, D As Double
                    D = Me.Bounds.Height
                    DC = (SlabTStart + SlabTEnd) / 2
                    MinAstRat = AstProf.Peaks.Items(i).RuleLimits.MinAstRatio
                    MinAst = MinAstRat * D * DC / 100
                    If TWidth < MinAst Then TWidth = MinAst
                End If

            End If

            If TWidth > 0.1 Then
                Dim ChoiceStr As String
                Dim SplitBars() As String
                Dim NoBars As Integer

                ChoiceStr = cApp.RebarSet.GetSlabBarChoiceForAst(TWidth, AstLimit)
                SplitBars = cApp.RebarSet.ExpandBarListToArray(ChoiceStr)

                NoBars = SplitBars.GetUpperBound(0)

                ' When no bar is chosen, the ElseIf below stores a placeholder instead.
                If NoBars > 0 Then

                    j = 1
                    ReDim AstProf.Peaks.Items(i).BarExts.Items(j)
                    Dim StartKey As Double
                    StartKey = cApp.RebarSet.Dia(SplitBars(1))
                    RecA = cApp.RebarSet.Area(SplitBars(1))
                    Dim CoverLeft As Double
                    Dim EndOffset As Double

                    CoverLeft = CoverBot
                    ' Ends that stop at an edge sit two diameters further in than the side cover,
                    ' e.g. 24 for a 12 bar.
                    EndOffset = 2 * StartKey
                    ' Curtailment run-on of 30 diameters, as for top bars.
                    CurtOver = StartKey * 30.0

                    j = 2
                    Dim SStart() As RebarEndCodes
                    Dim EEnd() As RebarEndCodes

                    ReDim SStart(j)
                    ReDim EEnd(j)

                    ' Every end starts as a joggle (the lap code); edges, peak position and rules
                    ' replace some of them below.
                    For ib = 1 To j
                        SStart(ib) = JoggleCode
                        EEnd(ib) = JoggleCode
                    Next

                    Dim PlaceType1, PlaceType2 As RebarPlacementCodes
                    PlaceType1 = RebarPlacementCodes.None
                    PlaceType2 = RebarPlacementCodes.None

                    'Split the change point / limit by checking if the rest of the bay will work
                    Dim TestDist As Double

                    ' Looks between the start and the peak for the point where the requirement
                    ' falls to 20% of the target. If that point is strictly inside, the start
                    ' moves out to at least CurtOver before it, e.g. min(1000, 1300 − 360) = 940.
                    TestDist = AstProf.GetDistForReqAst(LimP1x, LapLen, 0.2 * TWidth, TWidth * 0.05)
                    If TestDist > LimP1x And TestDist < LapLen Then

                        LimP1x = Math.Min(LimP1x, TestDist - CurtOver)
                    End If

                    ' Same test on the right: the end moves out to at least CurtOver past the 20%
                    ' point.
                    TestDist = AstProf.GetDistForReqAst(LapLen, LimP2x, 0.2 * TWidth, TWidth * 0.05)
                    If TestDist > LapLen And TestDist < LimP2x Then

                        LimP2x = Math.Max(LimP2x, TestDist + CurtOver)
                    End If

                    ' When the lap code is Joggle, the full bar of an intermediate or last peak
                    ' starts with a cut end instead.
                    Select Case AstProf.Peaks.Items(i).Location
                        Case AstPeakLocationTypes.Intermediate, AstPeakLocationTypes.Last
                            If JoggleCode = RebarEndCodes.Joggle Then SStart(1) = RebarEndCodes.Cut
                    End Select

                    ' The short bar is always curtailed at both ends unless an edge changes it.
                    SStart(2) = CurtCode
                    EEnd(2) = CurtCode

                    RuleLim = AstProf.Peaks.Items(i).RuleLimits
                    With RuleLim
                        If .UseRules Then
                            .CheckCurt = True
                            ' First and single-span peaks extend X1L to the centre line start, and
                            ' last and single-span peaks extend X1R to its end. With the min/max
                            ' rule below, end-span bars therefore reach the quad ends.
                            Select Case AstProf.Peaks.Items(i).Location
                                Case AstPeakLocationTypes.First
                                    If CLBounds.MinX < .X1L Then .X1L = CLBounds.MinX
                                Case AstPeakLocationTypes.SingleSpan
                                    If CLBounds.MinX < .X1L Then .X1L = CLBounds.MinX
                                    If CLBounds.MaxX > .X1R Then .X1R = CLBounds.MaxX

                                ' Intermediate peaks take their limits directly from the peak's
                                ' LimitP1 and LimitP2.
                                Case AstPeakLocationTypes.Intermediate
                                    .X1L = AstProf.Peaks.Items(i).LimitP1.Dist
                                    .X1R = AstProf.Peaks.Items(i).LimitP2.Dist
                                Case AstPeakLocationTypes.Last
                                    If CLBounds.MaxX > .X1R Then .X1R = CLBounds.MaxX
                            End Select

                            'get the number of truncated bars
                            Dim LT1Bars, LT2Bars As Integer
                            Dim RB1, RB2 As Double
                            Dim RX1, rx2 As Double

                            ' Percent of chosen bars that run full length, rounded to Integer, as
                            ' in the top routine.
                            LT1Bars = .PercL * NoBars / 100
                            LT2Bars = .PercR * NoBars / 100
                            If .CheckCurt Then
                                If LimP1x > .X1L Then
                                    LimP1x = .X1L
                                End If
                            Else
                                LimP1x = .X1L
                            End If
                            If .CheckCurt Then
                                If LimP2x < .X1R Then
                                    LimP2x = .X1R
                                End If
                            Else
                                LimP2x = .X1R
                            End If

                            If LT1Bars < NoBars Or LT2Bars < NoBars Then
                                RB1 = RecA * LT1Bars
                                RB2 = RecA * LT2Bars
                                rx2 = AstProf.GetDistForReqAst(LimP1x, LapLen, RB1, TWidth * 0.1) - CurtOver
                                RX1 = AstProf.GetDistForReqAst(LapLen, LimP2x, RB2, TWidth * 0.1) + CurtOver
                                If rx2 < LimP1x Then rx2 = LimP1x
                                If RX1 < LapLen Then RX1 = LapLen

                                If .CheckCurt Then
                                    If rx2 > .X2L Then
                                        Xcurt = .X2L : Else : Xcurt = rx2
                                    End If
                                Else
                                    Xcurt = .X2L : End If

                                If .CheckCurt Then
                                    If RX1 < .X2R Then
                                        XcurtMid = .X2R : Else : XcurtMid = RX1
                                    End If
                                Else
                                    XcurtMid = .X2R : End If
                                ChangedSplit = True

                            Else
                                ChangedSplit = False
                            End If

                            ' Placement codes from the rules; without rules both stay None.
                            PlaceType1 = .BarPlaceType1
                            PlaceType2 = .BarPlaceType2

                        Else
                            ' Without rules, only the left bend codes on the local copy take the
                            ' preferred end code.
                            .BarBend1L = BarCode : .BarBend2L = BarCode : End If
                    End With

                    'make sure bar ends after peak
                    Xcurt -= MinSeperation
                    ' Every limit moves 6 outward, e.g. 1000 to 2000 becomes 994 to 2006, before
                    ' the short bar is clamped inside the full bar.
                    XcurtMid += MinSeperation

                    LimP1x -= MinSeperation
                    LimP2x += MinSeperation

                    ' Keeps the short bar within the widened full bar.
                    If Xcurt < LimP1x Then Xcurt = LimP1x
                    If XcurtMid > LimP2x Then XcurtMid = LimP2x

                    Ext = New sRebarExtentStrip()
                    ' Spans within SlabBarTol leave the peak's slot as the ReDim above made it.
                    If LimP2x - LimP1x > SlabBarTol Then

                        If LimP2x - LimP1x < MinBarlen Then
                            DC = MinBarlen - (LimP2x - LimP1x)
                            LimP2x += DC / 2
                            LimP1x -= DC / 2
                        End If

                        Dim rlen As Double
                        ' Same 15-diameter hook test as the top routine.
                        rlen = StartKey * 15
                        ' Bottom bars continue past the start edge into a quad at the same level
                        ' or below, stop at cover plus EndOffset for a quad above or an opening,
                        ' overhang for Expand, and otherwise take the rule bend.
                        If LimP1x <= CLBounds.MinX + Me.CoverSide Then
                            Select Case Me.ContAtStart
                                Case Is = DetQuadEdgeTypes.QuadSame
                                    LimP1x = CLBounds.MinX - CurtOver
                                ' Into a quad below, the bar runs on CurtOver with a cut end
                                ' instead of its joggle.
                                Case Is = DetQuadEdgeTypes.QuadBelow
                                    LimP1x = CLBounds.MinX - CurtOver : SStart(1) = RebarEndCodes.Cut
                                ' A quad above or an opening stops the bar short, e.g. MinX 0,
                                ' cover 25 and a 12 bar give a start at 49.
                                Case Is = DetQuadEdgeTypes.QuadAbove, DetQuadEdgeTypes.Opening
                                    LimP1x = CLBounds.MinX + Me.CoverSide + EndOffset
                                    SStart(1) = BarCode
                                    If BarCode = RebarEndCodes.Bend90 Then
                                        If rlen + Me.CoverBot > Me.SlabTStart Then
                                            SStart(1) = RebarEndCodes.Bend180
                                        End If
                                    End If

                                Case Is = DetQuadEdgeTypes.Expand
                                    LimP1x = CLBounds.MinX - BarOverHang
                                    SStart(1) = BarCode

                                Case Else
                                    LimP1x = CLBounds.MinX + Me.CoverSide + EndOffset
                                    SStart(1) = RuleLim.BarBend1L
                                    If RuleLim.BarBend1L = RebarEndCodes.Bend90 Then
                                        If rlen + Me.CoverBot > Me.SlabTStart Then
                                            SStart(1) = RebarEndCodes.Bend180
                                        End If
                                    End If

                            End Select
                        End If
                        ' Mirror of the start-edge handling for the end, using SlabTEnd for the
                        ' hook check.
                        If LimP2x >= CLBounds.MaxX - Me.CoverSide Then
                            Select Case Me.ContAtEnd
                                Case Is = DetQuadEdgeTypes.QuadSame
                                    LimP2x = CLBounds.MaxX + CurtOver
                                Case Is = DetQuadEdgeTypes.QuadBelow
                                    LimP2x = CLBounds.MaxX + CurtOver : EEnd(1) = RebarEndCodes.Cut
                                Case Is = DetQuadEdgeTypes.QuadAbove, DetQuadEdgeTypes.Opening
                                    LimP2x = CLBounds.MaxX - Me.CoverSide - EndOffset
                                    EEnd(1) = BarCode
                                    If BarCode = RebarEndCodes.Bend90 Then
                                        If rlen + Me.CoverBot > Me.SlabTEnd Then
                                            EEnd(1) = RebarEndCodes.Bend180
                                        End If
                                    End If

                                Case Is = DetQuadEdgeTypes.Expand
                                    LimP2x = CLBounds.MaxX + BarOverHang
                                    EEnd(1) = BarCode

                                Case Else
                                    LimP2x = CLBounds.MaxX - Me.CoverSide - EndOffset
                                    EEnd(1) = RuleLim.BarBend1R
                                    If RuleLim.BarBend1R = RebarEndCodes.Bend90 Then

                                        If rlen + Me.CoverBot > Me.SlabTEnd Then
                                            EEnd(1) = RebarEndCodes.Bend180
                                        End If

                                    End If

                            End Select
                        End If
                        ' Short-bar ends within 12 of the full bar's ends are snapped onto them.
                        If Math.Abs(LimP1x - Xcurt) <= VertDepth Then Xcurt = LimP1x
                        If Math.Abs(LimP2x - XcurtMid) <= VertDepth Then XcurtMid = LimP2x

                        ' Both ends snapped means the short bar duplicates the full one, so the
                        ' split is dropped.
                        If Math.Abs(LimP1x - Xcurt) <= VertDepth And Math.Abs(LimP2x - XcurtMid) <= VertDepth Then ChangedSplit = False

                        ' Limits become distances from the centre line start.
                        LimP1x -= Me.CLine.Pt1.X
                        LimP2x -= Me.CLine.Pt1.X

                        'Do Stuff For Extension.bar 1
                        If NoBars < cApp.RebarSet.MinNoBars Then NoBars = cApp.RebarSet.MinNoBars

                        Dim rbShape As sRebarShape
                        ' cc is a Double here, so the spacing is not rounded, e.g. width 1000 with
                        ' 7 bars gives 142.86.
                        Dim cc As Double

                        Dim BarLen As Double

                        BarLen = Bounds.Height / 2
                        ' Capped at the maximum spacing outside typical mode, e.g. 1000 / 3 =
                        ' 333.3 capped to 300 gives Ceiling(3.33) = 4 bars.
                        cc = BarLen * 2 / NoBars
                        If AstProf.Peaks.Items(i).RuleLimits.UseTypical = False Then
                            If cc > MinDistBetnBars Then cc = MinDistBetnBars
                            NoBars = Math.Ceiling(BarLen * 2 / cc)
                        End If

                        ' The full bar is straight between the settled limits, with the settled
                        ' end codes.
                        rbShape = New sRebarShape(SplitBars(1), StartKey)

                        rbShape.MakeStraight(SStart(1), EEnd(1), LimP2x - LimP1x)
                        rbShape.PlaceCode = PlaceType1

                        Dim LenDist As Double
                        LenDist = NoBars * cApp.RebarSet.Area(SplitBars(1))
                        If LenDist < TWidth * 1.05 Then
                            NoBars = Math.Max(NoBars + 1, NoBars * (TWidth * 1.05) / LenDist)
                        ElseIf LenDist > TWidth * 1.1 Then
                            NoBars = Math.Min(NoBars, NoBars * (TWidth * 1.1) / LenDist)
                            If AstProf.Peaks.Items(i).RuleLimits.UseTypical = False Then NoBars = Math.Max(NoBars, Math.Ceiling(BarLen * 2 / MinDistBetnBars))
                        End If

                        Dim nmTr As String = IDName & "|Asp" & Format(i, "00#") & "|Ext001"

                        ' Uses the alternated BarY and the preferred CallX unchanged; unlike the
                        ' top routine, the callout position is not adjusted here.
                        Ext = New sRebarExtentStrip(nmTr, rbShape, NoBars, CLine, BarLen, BarLen, LimP1x, LimP2x, BarCalls.CallX, BarY, BarCalls.BarDy)

                        Ext.Bar1Perc = Math.Min(AstProf.Peaks.Items(i).RuleLimits.PercL, AstProf.Peaks.Items(i).RuleLimits.PercR)

                        'Do Bar 2
                        If ChangedSplit Then

                            ' The short bar repeats the length, edge and hook rules with the
                            ' short-bar bend codes.
                            If XcurtMid - Xcurt > SlabBarTol Then

                                If XcurtMid - Xcurt < MinBarlen Then
                                    DC = MinBarlen - (XcurtMid - Xcurt)
                                    XcurtMid += DC / 2
                                    Xcurt -= DC / 2
                                End If

                                ' Start-edge handling for the short bar, using the same cases as
                                ' the full bar.
                                If Xcurt <= CLBounds.MinX + Me.CoverSide Then
                                    Select Case Me.ContAtStart
                                        Case Is = DetQuadEdgeTypes.QuadSame
                                            Xcurt = CLBounds.MinX - CurtOver
                                        Case Is = DetQuadEdgeTypes.QuadBelow
                                            Xcurt = CLBounds.MinX - CurtOver : SStart(2) = RebarEndCodes.Cut
                                        Case Is = DetQuadEdgeTypes.QuadAbove, DetQuadEdgeTypes.Opening
                                            Xcurt = CLBounds.MinX + TRecPerc * Me.CoverSide + EndOffset
                                            SStart(2) = BarCode
                                            If BarCode = RebarEndCodes.Bend90 Then
                                                If rlen + Me.CoverBot > Me.SlabTStart Then
                                                    SStart(2) = RebarEndCodes.Bend180
                                                End If
                                            End If
                                        Case Is = DetQuadEdgeTypes.Expand
                                            Xcurt = CLBounds.MinX - BarOverHang
                                            SStart(2) = BarCode

                                        Case Else
                                            Xcurt = CLBounds.MinX + TRecPerc * Me.CoverSide + EndOffset
                                            SStart(2) = RuleLim.BarBend2L
                                            If RuleLim.BarBend2L = RebarEndCodes.Bend90 Then
                                                If rlen + Me.CoverBot > Me.SlabTStart Then
                                                    SStart(2) = RebarEndCodes.Bend180
                                                End If

                                            End If
                                    End Select

                                End If
                                If XcurtMid >= CLBounds.MaxX - Me.CoverSide Then
                                    Select Case Me.ContAtEnd
                                        Case Is = DetQuadEdgeTypes.QuadSame
                                            XcurtMid = CLBounds.MaxX + CurtOver
                                        Case Is = DetQuadEdgeTypes.QuadBelow
                                            XcurtMid = CLBounds.MaxX + CurtOver : EEnd(2) = RebarEndCodes.Cut
                                        Case Is = DetQuadEdgeTypes.QuadAbove, DetQuadEdgeTypes.Opening

                                            XcurtMid = CLBounds.MaxX - TRecPerc * Me.CoverSide - EndOffset
                                            EEnd(2) = BarCode
                                            If BarCode = RebarEndCodes.Bend90 Then
                                                If rlen + Me.CoverBot > Me.SlabTEnd Then
                                                    EEnd(2) = RebarEndCodes.Bend180
                                                End If

                                            End If
                                        Case Is = DetQuadEdgeTypes.Expand
                                            XcurtMid = CLBounds.MaxX + BarOverHang
                                            EEnd(2) = BarCode

                                        Case Else
                                            XcurtMid = CLBounds.MaxX - TRecPerc * Me.CoverSide - EndOffset
                                            EEnd(2) = RuleLim.BarBend2R
                                            If RuleLim.BarBend2R = RebarEndCodes.Bend90 Then
                                                If rlen + Me.CoverBot > Me.SlabTEnd Then
                                                    EEnd(2) = RebarEndCodes.Bend180
                                                End If
                                            End If
                                    End Select

                                End If

                                ' Short bar limits are made relative to the centre line start.
                                Xcurt -= Me.CLine.Pt1.X
                                XcurtMid -= Me.CLine.Pt1.X

                                rbShape = New sRebarShape(SplitBars(1), StartKey)
                                rbShape.MakeStraight(SStart(2), EEnd(2), XcurtMid - Xcurt)
                                rbShape.PlaceCode = PlaceType2

                                Ext.Bar2X1 = Xcurt
                                Ext.Bar2X2 = XcurtMid
                                Ext.Rebar2 = rbShape

                            End If
                        Else
                            Ext.Bar1Perc = 100
                        End If
                        ' Stored only inside the span check, so short spans leave the slot as
                        ' reset above.
                        AstProf.Peaks.Items(i).BarExts.Items(1) = Ext
                    End If

                ElseIf TWidth > 0.1 And LimP2x - LimP1x > SlabBarTol Then
                    ' Placeholder when no bar was chosen: the rebar set's first designation,
                    ' diameter 1, two bars, cut ends, not flipped.
                    Ext = New sRebarExtentStrip()

                    Dim nmTr As String = IDName & "|Asp" & Format(i, "00#") & "|Ext001"
                    Dim BarLen As Double

                    BarLen = Bounds.Height / 2
                    Dim rbShape As sRebarShape
                    rbShape = New sRebarShape(cApp.RebarSet.Desig(1), 1.0)
                    rbShape.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, LimP2x - LimP1x)
                    rbShape.PlaceCode = RebarPlacementCodes.None
                    ' Limits are the peak's own AtStart/AtEnd, with no run-on, edge handling or
                    ' shift to the centre line start.
                    Ext = New sRebarExtentStrip(nmTr, rbShape, 2, CLine, BarLen, BarLen, LimP1x, LimP2x, BarCalls.CallX, BarCalls.BarY, BarCalls.BarDy)

                    Ext.FlipX = False
                    Ext.Bar1Perc = Math.Min(AstProf.Peaks.Items(i).RuleLimits.PercL, AstProf.Peaks.Items(i).RuleLimits.PercR)
                    Ext.AstLimitCheck = AstLimit

                    j = 1
                    ReDim AstProf.Peaks.Items(i).BarExts.Items(j)
                    AstProf.Peaks.Items(i).BarExts.Items(j) = Ext

                End If
            End If
        Next

        If CombineCalls Then
            CombineOverlapingCalls()
        End If

        For i = 1 To sN
            Try
                Dim Calls As sRebarExtentStrip
                Dim Pt As sPoint2D
                xtPr = AstProf.Peaks.Items(i).BarExts.Items(1)
                Calls = xtPr
                Pt = Calls.GetCallOutPlanLocationLocal
                Pt.Move(CLine.Pt1.X, CLine.Pt1.Y)
                If Quad.CheckPointInside(Pt) = False Then
                    ReDim AstProf.Peaks.Items(i).BarExts.Items(0)
                End If
            Catch ex As Exception
            End Try
        Next

    End Function
    ''' <summary>
    ''' Walks neighbouring peaks in order and merges a pair into one extent when their full bars
    ''' meet or overlap and the merged run stays under 400. Merging can chain, since a surviving
    ''' peak i+1 is compared with peak i+2 next. When peak i+1 is the one emptied, reading it on the
    ''' next pass fails and the Try skips that pair.
    ''' </summary>
    Private Sub CombineOverlapingCalls()
        Dim MaxPeak As Integer
        Dim DistChkCall As Double
        ' Gap tolerance: starts within 12 of the previous end count as touching.
        DistChkCall = 12

        MaxPeak = AstProf.Peaks.Count

        Dim Peak1, Peak2 As sRebarExtentStrip

        Dim Cord, CORD2 As Double
        Dim R1, R2 As sRebarShape
        ' Each pair is read from slot 1 of BarExts; an emptied slot throws and is skipped.
        For i = 1 To MaxPeak - 1
            Try
                Peak1 = AstProf.Peaks.Items(i).BarExts.Items(1)
                Peak2 = AstProf.Peaks.Items(i + 1).BarExts.Items(1)

                ' Example: bars 0–250 and 255–350 have a gap of 5, within 12, so they are
                ' candidates.
                If Peak1.Bar1X2 > Peak2.Bar1X1 Or Math.Abs(Peak1.Bar1X2 - Peak2.Bar1X1) <= DistChkCall Then
                    ' Merged run 350 − 0 = 350 is under 400, so the pair merges; a run of 400 or
                    ' more is left alone.
                    If Peak2.Bar1X2 - Peak1.Bar1X1 < 400 Then
                        R1 = Peak1.Rebar1
                        R2 = Peak2.Rebar1
                        ' Compares provided area, bar area times total bar count, to decide whose
                        ' bars survive.
                        Cord = cApp.RebarSet.Area(Peak1.BarDesig) * Peak1.NumbBarsTot
                        CORD2 = cApp.RebarSet.Area(Peak2.BarDesig) * Peak2.NumbBarsTot

                        ' The first pair always survives in peak 2's slot, taking peak 1's bars
                        ' when peak 1 provides more area.
                        If i = 1 Then
                            If CORD2 < Cord Then
                                Peak2.BarDesig = Peak1.BarDesig
                                Peak2.NumbBarsTot = Peak1.NumbBarsTot
                                Peak2.Bar1Perc = Peak1.Bar1Perc
                            End If
                            ' The surviving bar now starts at peak 1's start, keeping peak 1's
                            ' start code and its own end code.
                            Peak2.Bar1X1 = Peak1.Bar1X1
                            Peak2.Rebar1.MakeStraight(Peak1.Rebar1.StartCode, Peak2.Rebar1.EndCode, Peak2.Bar1X2 - Peak2.Bar1X1)
                            ' Short bars are joined only when both extents have one with a
                            ' positive span.
                            If Peak2.Bar2X2 - Peak2.Bar2X1 > 0 Then
                                If Peak1.Bar2X2 - Peak1.Bar2X1 > 0 Then
                                    Peak2.Bar2X1 = Peak1.Bar2X1
                                    Peak2.Rebar2.MakeStraight(Peak1.Rebar2.StartCode, Peak2.Rebar2.EndCode, Peak2.Bar2X2 - Peak2.Bar2X1)
                                End If
                            End If
                            AstProf.Peaks.Items(i + 1).BarExts.Items(1) = Peak2
                            Peak1.Alive = False

                            ReDim AstProf.Peaks.Items(i).BarExts.Items(0)
                        ElseIf Cord > CORD2 Then
                            Peak1.Bar1X2 = Peak2.Bar1X2
                            Peak1.Rebar1.MakeStraight(Peak1.Rebar1.StartCode, Peak2.Rebar1.EndCode, Peak1.Bar1X2 - Peak1.Bar1X1)
                            If Peak1.Bar2X2 - Peak1.Bar2X1 > 0 Then
                                If Peak2.Bar2X2 - Peak2.Bar2X1 > 0 Then
                                    Peak1.Bar2X2 = Peak2.Bar2X2
                                    Peak1.Rebar2.MakeStraight(Peak1.Rebar2.StartCode, Peak2.Rebar2.EndCode, Peak1.Bar2X2 - Peak1.Bar2X1)
                                End If
                            End If

                            ' Written back, then the absorbed peak's extents are emptied.
                            AstProf.Peaks.Items(i).BarExts.Items(1) = Peak1
                            Peak2.Alive = False
                            ReDim AstProf.Peaks.Items(i + 1).BarExts.Items(0)
                        Else
                            ' On equal or smaller area, peak 2 survives stretched back to peak 1's
                            ' start.
                            Peak2.Bar1X1 = Peak1.Bar1X1
                            Peak2.Rebar1.MakeStraight(Peak1.Rebar1.StartCode, Peak2.Rebar1.EndCode, Peak2.Bar1X2 - Peak2.Bar1X1)
                            If Peak2.Bar2X2 - Peak2.Bar2X1 > 0 Then
                                If Peak1.Bar2X2 - Peak1.Bar2X1 > 0 Then
                                    Peak2.Bar2X1 = Peak1.Bar2X1
                                    Peak2.Rebar2.MakeStraight(Peak1.Rebar2.StartCode, Peak2.Rebar2.EndCode, Peak2.Bar2X2 - Peak2.Bar2X1)
                                End If
                            End If
                            AstProf.Peaks.Items(i + 1).BarExts.Items(1) = Peak2
                            Peak1.Alive = False
                            ReDim AstProf.Peaks.Items(i).BarExts.Items(0)
                        End If
                    End If
                End If

            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Converts every extent of every peak into bar centre lines and keeps them in BarLines. Each
    ''' line is tagged PeakNNN\ExtNNN, which GetBarCallsInSection parses at fixed positions, so the
    ''' format must not change.
    ''' </summary>
    Public Function GenerateAllBarsAsLines() As sRebarShapeClines
        Dim LinesX As sRebarShapeClines

        Dim AstCon, BarCon As Integer
        Dim Rext As sRebarExtentStrip
        Dim Csolns As sRebarShapeClines
        Dim AP As sSDAstPeak
        Dim X As sRebarExtentStrip

        Dim MaxAstPeaks, MaxExts As Integer
        ' Peaks and extents are both numbered from 1.
        MaxAstPeaks = AstProf.Peaks.Count
        For AstCon = 1 To MaxAstPeaks
            AP = AstProf.Peaks(AstCon)
            MaxExts = AP.BarExts.Count
            For BarCon = 1 To MaxExts
                AP = AstProf.Peaks(AstCon)
                X = AP.BarExts(BarCon)
                Rext = X
                ' The extent builds its lines using this quad for geometry.
                Csolns = Rext.GenerateAllBarsAsLines(Me)
                For k = 1 To Csolns.Count
                    ' Format 00# gives three-digit numbers, e.g. Peak003\Ext001.
                    Csolns.Items(k).CLine.Tag = "Peak" & Format(AstCon, "00#") & "\" & "Ext" & Format(BarCon, "00#")
                    ' Lines sit at the quad level plus BarOffset, the same level the section and
                    ' elevation methods use.
                    Csolns.Items(k).CLine.LevelZ = Me.Quad.LevelZ + Me.BarOffset
                    ' Stamps the owner, so ClipBarLineIfInside trims only lines from this quad.
                    Csolns.Items(k).CLine.IDName = Me.IDName
                Next
                LinesX.Add(Csolns)
            Next
        Next
        ' Replaces any earlier BarLines.
        Me.BarLines = LinesX
        Return LinesX
    End Function
    Public Function ClipBarLineIfInside(inLine As sRebarShapeCline) As sRebarShapeCline
        Dim CheckOK As Boolean
        CheckOK = False
        ' Lines belonging to another quad are returned alive and unchanged.
        If inLine.CLine.IDName = Me.IDName Then CheckOK = True
        If CheckOK Then
            Dim QL, tQc As sLines2D
            Dim i As Integer
            Dim MP As sPoint2D
            QL = Quad.GetLines
            tQc = inLine.CLine.DevideByLines(QL)
            ' More than one piece means the line crosses a quad edge; a single piece is kept
            ' whole.
            If tQc.Count > 1 Then
                For i = 1 To tQc.Count
                    tQc.Lines(i).Alive = False
                Next
                For i = 1 To tQc.Count
                    MP = tQc(i).GetMidPoint
                    ' A piece counts as inside when its midpoint lies inside the quad.
                    If Quad.CheckPointInside(MP) Then tQc.Lines(i).Alive = True
                Next
                tQc.Purge()

                ' One inside piece replaces the line; none marks the line dead.
                If tQc.Count = 1 Then
                    inLine.CLine = tQc(1)
                    inLine.CLine.Alive = True
                    Return inLine
                ElseIf tQc.Count = 0 Then
                    inLine.CLine.Alive = False
                    Return inLine
                End If
            Else
                inLine.CLine.Alive = True
                Return inLine
            End If
        Else
            inLine.CLine.Alive = True
            Return inLine
        End If
    End Function
    Private Function GetBarLinesInsideQuad(ByVal inLins As sRebarShapeClines) As sRebarShapeClines

        Dim QL As sLines2D
        Dim ACLines As sLines2D
        Dim NewData As sRebarShapeClines
        Dim MP As New sPoint2D
        Dim i As Integer

        Dim ipT As Integer

        QL = Quad.GetLines

        For i = 1 To inLins.Count
            ' The index of each source line is stored in its Pt1 tag, so each piece can be traced
            ' back to its bar shape after division.
            inLins.Items(i).CLine.Pt1.Tag = CStr(i)
        Next

        ACLines = inLins.GetLines()
        ' Splits the lines wherever they cross a quad edge.
        ACLines.DevideForLineIntersections(QL, False)

        ' The first inLins.Count pieces are marked dead; then each piece whose midpoint lies
        ' inside the quad is marked alive, and Purge keeps the alive ones.
        For i = 1 To inLins.Count
            ACLines.Lines(i).Alive = False
        Next

        For i = 1 To ACLines.Count
            MP = ACLines(i).GetMidPoint
            If Quad.CheckPointInside(MP) Then ACLines.Lines(i).Alive = True
        Next
        ACLines.Purge()

        NewData = New sRebarShapeClines(ACLines.Count)
        For i = 1 To ACLines.Count
            NewData.Items(i).CLine = ACLines(i)
            ' The tag read back from the piece's Pt1 selects the bar shape of the line it came
            ' from.
            ipT = CInt(ACLines.Lines(i).Pt1.Tag)
            NewData.Items(i).BarShape = inLins.Items(ipT).BarShape
        Next i

        Return NewData

    End Function
    Public Function GetBarsInSection(inLine As sLine2D) As sPoints2D

        Dim MaxLines, N As Integer
        MaxLines = Me.BarLines.Count
        Dim p1() As sPoint2D
        Dim pt1 As New sPoint2D
        Dim Pnts As New sPoints2D(MaxLines)

        N = 0
        ' One-element buffer that receives each intersection point.
        p1 = New sPoint2D() {pt1}
        For k = 1 To MaxLines
            'Intersect knuckles
            If inLine.CheckIntersectionWithLine(BarLines(k).CLine, p1) = LineLineChecks.Intersect Then
                N += 1
                Pnts(N) = p1(1)
                Pnts.Points(N).Dia = BarLines(k).CLine.Pt1.Dia
                ' Dot size comes from the bar line's diameter, capped at 1.
                If Pnts.Points(N).Dia > 1 Then Pnts.Points(N).Dia = 1
            End If
        Next
        ' Shrinks the list from one slot per bar line to the N bars actually crossed.
        ReDim Preserve Pnts.Points(N)

        If N > 0 Then
            Dim TorgAngle, Dy As Double
            TorgAngle = inLine.AngleDeg

            ' Puts the section start at the origin and rotates by the line's angle, so X becomes
            ' distance along the section.
            Pnts.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
            Pnts.Rotate(TorgAngle)
            ' Lifts the dots by the bar level, quad level plus BarOffset.
            Dy = Quad.LevelZ + Me.BarOffset
            Pnts.Move(0, Dy)
        End If

        Return Pnts

    End Function

    ''' <summary>
    ''' Draws, in elevation along inLine, the full bar of each extent whose plan line runs within 10
    ''' degrees of it and whose strip width covers the section. Each bar is placed at the extent's
    ''' start offset along the section plus Bar1X1, at bar level.
    ''' </summary>
    Public Function GetBarsInElevation(ByVal inLine As sLine2D, ByVal inViewDepth As Double) As sPolyLines2D
        'we have to define a quad from inLine in the same dorection as the original quad

        Dim pL As sPolyLine2D
        Dim Pll As sPolyLines2D
        Dim TorgAngle, Dy As Double
        Dim BarAngle As Double
        Dim BarCLine As sLine2D
        Dim Newln As sLine2D
        Dim BarShape As sRebarShape
        Dim Ext As sRebarExtentStrip
        TorgAngle = inLine.AngleDeg
        Dim qx As sPolygon2D
        Dim POffsetX As Double
        Newln = inLine.Duplicate
        Dim xtPr As iRebarExtent

        ' Offset of the section start; reset per extent below.
        POffsetX = -inLine.Pt1.X
        Newln.Move(-inLine.Pt1.X, -inLine.Pt1.Y)

        If cApp.IsEqual(TorgAngle, 0) = False Then Newln.Rotate(TorgAngle)
        For i = 1 To AstProf.Peaks.Count()
            For j = 1 To AstProf.Peaks(i).BarExts.Count
                xtPr = AstProf.Peaks(i).BarExts(j)
                Ext = xtPr
                BarCLine = Ext.GetPlanCLine
                ' Taken before the move, so it is the extent line's start X minus the section's
                ' start X.
                POffsetX = -inLine.Pt1.X + BarCLine.Pt1.X
                BarCLine.Move(-inLine.Pt1.X, -inLine.Pt1.Y)

                If cApp.IsEqual(TorgAngle, 0) = False Then BarCLine.Rotate(TorgAngle)
                BarAngle = BarCLine.AngleDeg()

                ' Bars more than 10 degrees off the section direction are skipped.
                If BarAngle <= 10 Then
                    ' The side of the section the extent line starts on picks the half-width
                    ' compared, YLeft for negative Y and YRight otherwise.
                    If (BarCLine.Pt1.Y < 0 AndAlso Math.Abs(BarCLine.Pt1.Y) <= Ext.YLeft) Or (BarCLine.Pt1.Y >= 0 AndAlso Math.Abs(BarCLine.Pt1.Y) <= Ext.YRight) Then
                        qx = Quad.Duplicate
                        qx.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                        If cApp.IsEqual(TorgAngle, 0) = False Then qx.Rotate(TorgAngle)
                        Dim Lines As sLines2D
                        Dim rx1, rx2 As Double
                        Lines = qx.GetLinesInside(BarCLine)
                        rx1 = Lines(1).Pt1.X
                        rx2 = Lines(1).Pt2.X
                        rx1 = Ext.Bar1X1
                        rx2 = Ext.Bar1X2

                        ' The bar is redrawn straight from Bar1X1 to Bar1X2 with its own end
                        ' codes.
                        BarShape = New sRebarShape(Ext.Rebar1.Desig, Ext.Rebar1.Dia)
                        BarShape.MakeStraight(Ext.Rebar1.StartCode, Ext.Rebar1.EndCode, rx2 - rx1)
                        pL = BarShape.GetElevationViewPline()
                        ' Mirroring follows the extent's flip flags, so top extents (FlipX) are
                        ' drawn mirrored about X.
                        If Ext.FlipX = True Then pL.MirrorAboutX()
                        If Ext.FlipY = True Then pL.MirrorAboutY()
                        Dy = Quad.LevelZ + Me.BarOffset
                        ' Placed at the extent start offset plus Bar1X1 along the section, at quad
                        ' level plus BarOffset.
                        pL.Move(POffsetX + Ext.Bar1X1, Dy)
                        Pll.Add(pL)

                    End If
                End If
            Next
        Next

        Return Pll

    End Function
    ''' <summary>
    ''' Callouts of the bars seen along a section line inLine (plan) that runs with this quad's
    ''' strip: each extent gives its bar (and, with inShowTwoLayers, its second bar) as an elevation
    ''' at bar level, with a callout at inCallX along the bar, leader inDx across and inDy up. X is
    ''' the distance along inLine from its start. inCLOrg is the strip's plan centre line, which maps
    ''' inLine into the frame of the quads. Extents whose width inLine misses are left out, as are
    ''' all when inLine is more than 10 degrees off the strip.
    ''' </summary>
    Public Function GetBarCallsInElevation(ByVal inLine As sLine2D, ByVal inVDepth As Double, ByVal inCallX As Double, _
                                           ByVal inDx As Double, ByVal inDy As Double, _
                                           ByVal inCLOrg As sLine2D, ByVal inShowTwoLayers As Boolean) As sLineDotCalls
        ' Empty when the section line is degenerate, off-direction or misses every extent.
        Dim lCalls As New sLineDotCalls(0)
        Dim lLine As sLine2D = inLine.Duplicate
        ' Moves and rotates the section line into the strip frame defined by inCLOrg.
        lLine.Move(-inCLOrg.Pt1.X, -inCLOrg.Pt1.Y)
        If cApp.IsEqual(inCLOrg.AngleDeg, 0) = False Then lLine.Rotate(inCLOrg.AngleDeg)
        Dim lAng As Double = lLine.AngleDeg
        Dim lLen As Double = lLine.Length
        ' A zero-length line has no direction, so no callouts are made.
        If lLen <= 0 Then Return lCalls
        ' Direction cosines of the section line in the quad frame.
        Dim lCos As Double = (lLine.Pt2.X - lLine.Pt1.X) / lLen
        Dim lSin As Double = (lLine.Pt2.Y - lLine.Pt1.Y) / lLen
        ' Accepts lines within 10 degrees of the strip in either direction, e.g. 175 or 355 pass
        ' and 45 fails.
        If Not (lAng <= 10 Or lAng >= 350 Or (lAng >= 170 And lAng <= 190)) Then Return lCalls
        ' The mid-point's Y is taken as the section's offset across the strip.
        Dim lY As Double = lLine.GetMidPoint.Y
        Dim lLevel As Double = Quad.LevelZ + BarOffset
        Dim xtPr As iRebarExtent
        Dim Ext As sRebarExtentStrip
        For i As Integer = 1 To AstProf.Peaks.Count
            For j As Integer = 1 To AstProf.Peaks(i).BarExts.Count
                xtPr = AstProf.Peaks(i).BarExts(j)
                If xtPr Is Nothing Then Continue For
                Ext = xtPr
                ' Hidden extents, extents without bars and extents without a designation give no
                ' callout.
                If Ext.HideInExtents Or Ext.NumbBarsTot <= 0 Or Ext.BarDesig = "" Then Continue For
                ' The section line must lie within the strip width, widened by the view depth.
                Dim lYRel As Double = lY - Ext.CLine.Pt1.Y
                ' Example: YLeft and YRight 500 with view depth 100 accept offsets from −600 to
                ' 600 about the extent line.
                If lYRel < -Ext.YLeft - inVDepth Or lYRel > Ext.YRight + inVDepth Then Continue For

                Dim lPlines As New sPolyLines2D(0)
                Dim lS1, lS2 As Double
                ' Bar ends in the quad frame are the extent line's start X plus the bar offsets;
                ' extents whose bar misses the section are skipped.
                If Not AddBarInElevation(lPlines, Ext.Rebar1, Ext.CLine.Pt1.X + Ext.Bar1X1, Ext.CLine.Pt1.X + Ext.Bar1X2, _
                                         Ext.CLine.Pt1.Y, lLine, lCos, lSin, lLen, lLevel, Ext.FlipX, Ext.FlipY, lS1, lS2) Then Continue For
                Dim lText As String
                ' The second bar is shown only when requested and it has both bars and a positive
                ' span.
                Dim lHasBar2 As Boolean = inShowTwoLayers And Ext.NumbBars2 > 0 And Ext.Bar2X2 > Ext.Bar2X1
                If lHasBar2 Then
                    Dim lT1, lT2 As Double
                    lHasBar2 = AddBarInElevation(lPlines, Ext.Rebar2, Ext.CLine.Pt1.X + Ext.Bar2X1, Ext.CLine.Pt1.X + Ext.Bar2X2, _
                                                 Ext.CLine.Pt1.Y, lLine, lCos, lSin, lLen, lLevel, Ext.FlipX, Ext.FlipY, lT1, lT2)
                End If
                ' Falls back to the single-bar text when the second bar misses the section.
                If lHasBar2 Then
                    lText = cAppDet.GenerateRebarCall(Ext.Rebar1.Mark, Ext.Rebar1.Desig, Ext.NumbBars1, Ext.Rebar2.Mark, Ext.Rebar2.Desig, _
                                                      Ext.NumbBars2, Ext.Spacing, Location, LayerID, Ext.Rebar1.PlaceCode, Ext.Rebar2.PlaceCode)
                Else
                    lText = cAppDet.GenerateRebarCall(Ext.Rebar1.Mark, Ext.Rebar1.Desig, Ext.NumbBarsTot, Ext.Spacing, _
                                                      Location, LayerID, Ext.Rebar1.PlaceCode)
                End If
                ' The callout sits at inCallX along the visible part of the full bar, e.g. 200 to
                ' 1200 at 0.5 gives 700.
                Dim lCallX As Double = lS1 + (lS2 - lS1) * inCallX
                Dim lCall As New sLineDotCall(New sCallOut2D(lText, lCallX, lLevel, inDx, inDy), lPlines)
                ' Links the callout to the extent by name.
                lCall.ParentTag = Ext.IDName
                lCalls.Add(lCall)
            Next
        Next
        Return lCalls
    End Function

    ''' <summary>
    ''' Adds the elevation of one bar running from inX1 to inX2 (quad frame, at inY) to ioPlines, at
    ''' inLevel and placed by its distance along the section line inLine (direction inCos, inSin,
    ''' length inLen). The bar is cut to the section line; False when nothing of it is left.
    ''' outS1 and outS2 are its ends along the section line.
    ''' </summary>
    Private Function AddBarInElevation(ByRef ioPlines As sPolyLines2D, ByVal inRebar As sRebarShape, _
                                       ByVal inX1 As Double, ByVal inX2 As Double, ByVal inY As Double, _
                                       ByVal inLine As sLine2D, ByVal inCos As Double, ByVal inSin As Double, _
                                       ByVal inLen As Double, ByVal inLevel As Double, _
                                       ByVal inFlipX As Boolean, ByVal inFlipY As Boolean, _
                                       ByRef outS1 As Double, ByRef outS2 As Double) As Boolean
        ' Projects both bar ends onto the section direction, s = (x − x0)·cos + (y − y0)·sin,
        ' giving their distances along the line.
        Dim lA As Double = (inX1 - inLine.Pt1.X) * inCos + (inY - inLine.Pt1.Y) * inSin
        Dim lB As Double = (inX2 - inLine.Pt1.X) * inCos + (inY - inLine.Pt1.Y) * inSin
        ' Clamps to the line, e.g. ends at 300 and 900 on a line of length 600 give 300 to 600.
        outS1 = Math.Max(0, Math.Min(lA, lB))
        outS2 = Math.Min(inLen, Math.Max(lA, lB))
        ' Nothing visible when the clamped range is empty, e.g. a bar wholly behind the line
        ' start.
        If outS2 - outS1 <= 0 Then Return False
        Dim lShape As New sRebarShape(inRebar.Desig, inRebar.Dia)
        ' A bar cut by the section line ends there without its end hook.
        Dim lStart As RebarEndCodes = inRebar.StartCode
        Dim lEnd As RebarEndCodes = inRebar.EndCode
        ' When the section runs against the bar, its end codes swap so each code stays with its
        ' end of the bar.
        If lB < lA Then
            lStart = inRebar.EndCode
            lEnd = inRebar.StartCode
        End If
        ' A clamped end is where the section cuts the bar, so it is drawn as a plain cut instead
        ' of a hook.
        If outS1 > Math.Min(lA, lB) Then lStart = RebarEndCodes.Cut
        If outS2 < Math.Max(lA, lB) Then lEnd = RebarEndCodes.Cut
        ' The drawn length is only the part within the line, e.g. 300 for ends clamped to 300 and
        ' 600.
        lShape.MakeStraight(lStart, lEnd, outS2 - outS1)
        Dim pL As sPolyLine2D = lShape.GetElevationViewPline()
        If inFlipX Then pL.MirrorAboutX()
        If inFlipY Then pL.MirrorAboutY()
        ' Placed at its distance along the section and at bar level.
        pL.Move(outS1, inLevel)
        ioPlines.Add(pL)
        Return True
    End Function

    ''' <summary>
    ''' Callouts of the bars crossing the section line inLine (plan): one dot per crossing bar
    ''' line, at bar level, grouped by the extent the bars come from, each group called out inDy
    ''' above (below for a negative inDy) its middle dot. BarLines must be in plan position, as
    ''' GetBarsInSection needs.
    ''' </summary>
    Public Function GetBarCallsInSection(ByVal inLine As sLine2D, ByVal inDy As Double) As sLineDotCalls
        Dim lCalls As New sLineDotCalls(0)
        ' Index 0 is a placeholder so groups are numbered from 1, and IndexOf searching from 1
        ' never matches it.
        Dim lTags() As String = New String() {""}
        Dim lDots() As sPoints2D = New sPoints2D() {New sPoints2D(0)}
        Dim p1() As sPoint2D
        Dim lAng As Double = inLine.AngleDeg
        ' Every dot is set to this level regardless of the intersection's plan Y.
        Dim lLevel As Double = Quad.LevelZ + Me.BarOffset
        For k As Integer = 1 To Me.BarLines.Count
            p1 = New sPoint2D() {New sPoint2D}
            ' A fresh buffer per bar line keeps one intersection from overwriting an earlier dot.
            If inLine.CheckIntersectionWithLine(BarLines(k).CLine, p1) = LineLineChecks.Intersect Then
                Dim lPt As sPoint2D = p1(1)
                lPt.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
                If cApp.IsEqual(lAng, 0) = False Then lPt.Rotate(lAng)
                ' After moving and rotating into the section frame, X is the distance along the
                ' section; Y is replaced by the bar level.
                lPt.Y = lLevel
                lPt.Dia = Math.Min(BarLines(k).CLine.Pt1.Dia, 1)
                ' BarLines are tagged Peak001\Ext001 by GenerateAllBarsAsLines.
                Dim lTag As String = BarLines(k).CLine.Tag
                ' A tag not yet seen starts a new group, growing both arrays together so tag and
                ' dots share an index.
                Dim lIdx As Integer = Array.IndexOf(lTags, lTag, 1)
                If lIdx < 1 Then
                    lIdx = lTags.Length
                    ReDim Preserve lTags(lIdx)
                    ReDim Preserve lDots(lIdx)
                    lTags(lIdx) = lTag
                    lDots(lIdx) = New sPoints2D(0)
                End If
                lDots(lIdx).Add(lPt)
            End If
        Next
        ' One callout per extent that has at least one crossing.
        For lIdx As Integer = 1 To lTags.GetUpperBound(0)
            Dim lN As Integer = lDots(lIdx).Count
            If lN = 0 Then Continue For
            Dim lPeak, lExt As Integer
            Try
                ' Reads the three-digit peak number after Peak and the extent number after \Ext; a
                ' tag of any other form fails and its group is skipped.
                lPeak = CInt(lTags(lIdx).Substring(4, 3))
                lExt = CInt(lTags(lIdx).Substring(11, 3))
            Catch ex As Exception
                Continue For
            End Try
            ' The extent must still be where it was when BarLines were generated.
            Dim Ext As sRebarExtentStrip = AstProf.Peaks(lPeak).BarExts(lExt)
            ' Dots are sorted by X so the middle one can be picked.
            lDots(lIdx).SortByCordinate("X", False)
            ' Middle dot by integer division, e.g. 5 dots give the 3rd and 4 dots give the 2nd.
            Dim lMid As sPoint2D = lDots(lIdx).Points((lN + 1) \ 2)
            ' The count in the text is the number of bars crossing the section, not the extent's
            ' total.
            Dim lText As String = cAppDet.GenerateRebarCall(Ext.Rebar1.Mark, Ext.Rebar1.Desig, lN, Ext.Spacing, _
                                                            Location, LayerID, Ext.Rebar1.PlaceCode)
            ' The leader runs |inDy| across and inDy up, so a negative inDy puts the text below.
            Dim lCall As New sLineDotCall(New sCallOut2D(lText, lMid.X, lMid.Y, Math.Abs(inDy), inDy), lDots(lIdx))
            lCall.ParentTag = Ext.IDName
            lCalls.Add(lCall)
        Next
        Return lCalls
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' Sets the default tag so ReadFromXML can later stop at its closing tag.
        If Me.XMLTag = "" Then Me.XMLTag = "DetailTrapezoid"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("BarOffset", cApp.DblToStr(BarOffset), inTabs + 1)
            ' The profile writes itself inside this node, one level deeper; only IDName, BarOffset
            ' and the profile are saved.
            Me.AstProf.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)

        End With

    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim Ln As String
        ' Lines are read until the end tag, the closing XMLTag or end of file; unrecognised tags
        ' are skipped.
        While inFile.EOF = False
            inFile.ReadNextLine()
            Ln = inFile.TagText
            If Ln = "IDName" Then
                IDName = inFile.ValString
            ElseIf Ln = "BarOffset" Then
                BarOffset = inFile.ValDouble
            ElseIf Ln = "SDAstProfile" Then
                ' The profile reads its own lines up to its closing tag.
                Me.AstProf.ReadFromXML(inFile, inFile.TagTextEnd)
            ElseIf Ln = inEndTag Then
                ' Either end marker stops reading; both tests ignore case.
                Exit While
            ElseIf Ln = "/" & XMLTag Then
                Exit While
            End If
        End While
    End Function
    ''' <summary>
    ''' Synchronising passes straight through to the profile; nothing else is matched with the
    ''' previous quad.
    ''' </summary>
    Public Function SynchoriseWithPrevious(inPrev As sDetailTrapezoid) As FunctionResponse
        Me.AstProf.SynchoriseWithPrevious(inPrev.AstProf)
    End Function
End Structure

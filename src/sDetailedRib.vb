' Details the reinforcement of one slab rib: the rib's trapezoidal section lies along a
' centreline, and each face has its own required-steel profile. GenerateRebars finds the supports
' and spans, then fills each profile's peaks with one straight bar extent measured along the
' centreline, working through the bottom peaks first and then the top peaks. The section and
' elevation routines read those stored extents, so they show bars only after generation has run.
' Bar selection changes the preferred size and bar-count limits on the shared cApp.RebarSet, and
' those settings stay in place for later callers. Only the name and the two profiles are saved to
' XML and read back.
Option Compare Text


Imports Microsoft.DirectX

Partial Public Structure sDetailedRib
    '===========================================================================================
    Dim IDName As String
    ''' <summary>
    ''' Distances X1 and X2 on every bar extent are measured along this centreline from pt1. Its
    ''' length sets the far slab end that bar ends are clamped against, and its pt1 and AngleDeg
    ''' place each extent in plan.
    ''' </summary>
    Dim Location As SurfaceLocations
    Dim CLine As sLine2D

    ''' <summary>
    ''' TopW and BotW are the top and bottom widths of the rib's trapezoid. The section view uses
    ''' them both for the notch shape and for spreading the top and bottom bars across the width.
    ''' </summary>
    Dim TopW As Double
    Dim BotW As Double
    ''' <summary>
    ''' Sets the trapezoid height, and places the bottom bars at SlabZLevel minus Depth plus the
    ''' bottom cover.
    ''' </summary>
    Dim Depth As Double
    ''' <summary>
    ''' The elevation view shows callouts only when the view line overlaps the rib by more than this
    ''' value.
    ''' </summary>
    Dim Spacing As Double
    Dim Direction As Int32
    ''' <summary>
    ''' Each profile's Peaks collection is where the bar generators store the extent for each peak,
    ''' at BarExts index 1, and where the callout routines read it back.
    ''' </summary>
    Dim TopAstProf As sSDAstProfile
    Dim BotAstProf As sSDAstProfile
    '---------------------------------------
    Dim SlabZLevel As Double
    ''' <summary>
    ''' When a bar end reaches a rib end, it is clamped to CoverSide from that end.
    ''' </summary>
    Dim BarLines As sRebarShapeClines
    Dim ParentPath As String
    ''' <summary>
    ''' Supplies every tolerance and bar preference used by generation, so it must be set before
    ''' GenerateRebars is called.
    ''' </summary>
    Dim DetObj As cDetObjectSlab
    Dim LayerID As RebarStripLayerTypes
    '---------------------------------------
    'for computation
    Dim Supports As sSDBeamSupports
    ''' <summary>
    ''' Filled by DetermineSpansAndSupports from the sorted and merged supports, then read by the
    ''' peak builders and the span-length lookups.
    ''' </summary>
    Dim Spans As sSDBeamSpans
    Dim RegionType As SlabRegionTypes
    '-----------------------------------
    Dim CoverSide As Double
    ''' <summary>
    ''' Top bars sit CoverTop below SlabZLevel. Bottom bars sit CoverBot above the rib soffit.
    ''' </summary>
    Dim CoverTop As Double
    Dim CoverBot As Double
    ''' <summary>
    ''' WriteToXML sets this to "DetailTrapezoid" when it is empty. ReadFromXML stops when it
    ''' reaches the matching closing tag.
    ''' </summary>
    Dim XMLTag As String
    '===========================================================================================

    'internal rebar generation
    '---------------------------------------------------------------------------------------------------
    Public Function GenerateRebars() As FunctionResponse
        ' Nothing is built unless at least one of the two profiles has a Points upper bound above
        ' 1; otherwise the result is NotOK and supports, spans and bars are left as they were.
        ' Both Points arrays must exist here, because GetUpperBound on a null array throws.
        Dim xTopPeaks As Int32
        Dim xBotPeaks As Int32

        xTopPeaks = TopAstProf.Points.GetUpperBound(0)
        xBotPeaks = BotAstProf.Points.GetUpperBound(0)

        If xTopPeaks > 1 Or xBotPeaks > 1 Then
            ' The spans must be found first, because the peak builders split each profile by these
            ' supports and spans.
            Call DetermineSpansAndSupports()
            Me.RegionType = SlabRegionTypes.ColStrip
            Call GenerateTopAstPeaks()
            Call GenerateBotAstPeaks()

            ' The bar generators read TopAstProf.Peaks and BotAstProf.Peaks directly and replace
            ' each peak's BarExts list with a single extent.
            Call GenerateBarsForBotAstPeaks()
            Call GenerateBarsForTopAstPeaks()

            Return FunctionResponse.OK
        Else
            Return FunctionResponse.NotOK
        End If
    End Function

    ''' <summary>
    ''' A rib runs from its start to its end with supports where the top steel peaks (the crossing
    ''' beams and ribs) and at both ends; supports closer than 24 are one.
    ''' </summary>
    Private Function DetermineSpansAndSupports() As Boolean
        ' The same support-distance tolerance is used both to pick the high points of the top
        ' profile and to merge them into support lines.
        Dim xTol As Double = DetObj.DetailingTol.SuppDistTol
        Dim xHighDists() As Double

        ' Starting from a new empty set means a second call rebuilds the supports instead of
        ' adding to the old ones.
        Me.Supports = New sSDBeamSupports(0)
        If Me.TopAstProf.Points IsNot Nothing Then
            xHighDists = Me.TopAstProf.GetHighDistances(20.0, xTol)
            Me.Supports.CheckAndAdditionalLines(xHighDists, xTol)
        End If
        ' The supports are put in order along the rib before the end supports at 0 and at the
        ' centreline length are checked and near neighbours are combined.
        Me.Supports.Sort()
        Me.Supports.CheckAndAddEndSupportsForStrips(xTol, Me.CLine.Length)
        Me.Supports.CombineOverlapingSupports(24.0)
        Me.Spans = Me.Supports.GenerateSpans
        Return True
    End Function

    ''' <summary>
    ''' Top peaks of the rib profile, one per support (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateTopAstPeaks() As sSDAstPeaks
        ' The value tolerance sets how small a difference in required area still counts as a
        ' change between peaks.
        Return GetStripTopAstPeaks(Me.TopAstProf, Me.Supports, Me.Spans, DetObj.DetailingTol.Rebars.AstValTol)
    End Function

    ''' <summary>
    ''' Bottom peaks of the rib profile, one per span (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateBotAstPeaks() As sSDAstPeaks
        Return GetStripBotAstPeaks(Me.BotAstProf, Me.Supports, Me.Spans, DetObj.DetailingTol.Rebars.AstValTol)
    End Function

    ''' <summary>
    ''' Gives the span length that governs a top (support) peak when peaks are numbered from support
    ''' 1 to Count+1. The first peak uses span 1, the last uses the final span, and an inner peak
    ''' uses the longer of its two neighbouring spans. Example with spans of 10, 14 and 12: peak 1
    ''' gives 10, peak 2 gives max(10,14) = 14, peak 3 gives max(14,12) = 14, and peak 4 gives 12. A
    ''' peak number above Count+1 skips every branch and returns 0. The flag picks clear length
    ''' instead of full length.
    ''' </summary>
    Private Function GetSpanLengthForTopPeakID(ByVal inPeakID As Int32, ByVal inUseClearL As Boolean) As Double
        Dim xSpans As Integer
        Dim xLen As Double
        xSpans = Me.Spans.Count
        If inPeakID - 1 <= xSpans Then
            If inPeakID = 1 Then
                If inUseClearL Then
                    xLen = Me.Spans(1).ClearLength
                Else
                    xLen = Me.Spans(1).Length
                End If
            ElseIf inPeakID = xSpans + 1 Then
                If inUseClearL Then
                    xLen = Me.Spans(xSpans).ClearLength
                Else
                    xLen = Me.Spans(xSpans).Length
                End If
            Else
                If inUseClearL Then
                    xLen = System.Math.Max(Me.Spans(inPeakID - 1).ClearLength, Me.Spans(inPeakID).ClearLength)
                Else
                    xLen = System.Math.Max(Me.Spans(inPeakID - 1).Length, Me.Spans(inPeakID).Length)
                End If
            End If
        End If
        Return xLen
    End Function

    ''' <summary>
    ''' Bottom peak i lies in span i, so it takes that span's clear length or full length. Example
    ''' with spans of 10 and 14: peak 2 gives 14, and peak 3 is above Count and returns 0.
    ''' </summary>
    Private Function GetSpanLengthForBotPeakID(ByVal inPeakID As Int32, ByVal inUseClearL As Boolean) As Double
        Dim xSpans As Integer
        Dim xLen As Double

        xSpans = Me.Spans.Count
        If inPeakID <= xSpans Then
            If inUseClearL Then
                xLen = Me.Spans(inPeakID).ClearLength
            Else
                xLen = Me.Spans(inPeakID).Length
            End If
        End If
        Return xLen
    End Function

    ''' <summary>
    ''' Gives each top peak one straight bar extent. The peak's required area is raised 10 percent
    ''' and matched to a bar list, but the bar count never drops below the preferred top bar number.
    ''' The peak's start and end are pushed out 30 bar diameters and limited by the peak's
    ''' curtailment rules. A short extent is stretched to the minimum bar length, and an end that
    ''' reaches a slab end is clamped to the side cover. The extent is stored flipped in X as
    ''' BarExts item 1.
    ''' </summary>
    Private Function GenerateBarsForTopAstPeaks() As FunctionResponse
        Dim xPeaks As Int32
        Dim I As Int32
        Dim J As Int32
        'default data from preferences
        Dim xNBar As Int32
        Dim xCOverTopBar As Double
        Dim xOverTolBar As Double
        Dim xOffsetCallBar As sDOBarCallOffsets
        Dim xMinBarL As Double
        Dim xMinExtent As Double
        Dim xMergeBarL As Double
        Dim xMergeDist As Double
        Dim xEndCode As RebarEndCodes = RebarEndCodes.Bend90
        Dim xLapCode As RebarEndCodes
        Dim xCutCode As RebarEndCodes = RebarEndCodes.Cut
        Dim xCurtailCode As RebarEndCodes
        Dim xBendCodes() As RebarEndCodes
        '+++++++++++++++++++++++++++++++++++++++++++++++
        Dim xClineL As Double
        Dim xX1 As Double
        Dim xX2 As Double
        Dim xXpk As Double
        Dim xReqAst As Double
        Dim xDesigBar As String
        Dim xBarGrade As String
        Dim xXD1 As Double
        Dim xXD2 As Double
        Dim xNBarsTop As Int32
        Dim xNBarsBot As Int32
        Dim xDesigGen As String
        Dim xBarGen() As String
        Dim xNApplied As Int32
        Dim xBarDia As Double
        Dim xSpacing As Double
        Dim xApplAst As Double
        Dim xReqAstGen As Double
        Dim xBars As Double
        Dim xExt As iRebarExtent
        Dim xCover As Double
        Dim xExtL As Double
        Dim xBendCodesLR(,) As RebarEndCodes
        Dim xDistLimitL As Double
        Dim xDistLimitR As Double
        Dim xStartRuleBarBool As Boolean
        Dim xDist1 As Double
        Dim xDist2 As Double
        Dim xDist3 As Double
        Dim xAreaChange As Double
        Dim xRuleLimits As sSDAstRuleLimits
        Dim xPercL As Double
        Dim xPercR As Double
        Dim xBarNoL As Int32
        Dim xBarNoR As Int32
        Dim xStatus As FunctionResponse
        Dim xX1Temp As Double
        Dim xX2Temp As Double

        '+++++++++++++++++++++++++++++++++++++++++++++++
        Dim xMinR As Double
        Dim xTol As Double
        Dim xTypicalBar As sDOTypicalBarRule
        Dim xRebarDia As Double
        Dim xCOverSideBar As Double
        Dim xSlabCLine As sLine2D
        Dim xBars2 As Int32
        Dim xDesigGen2 As String
        Dim xBarGen2() As String
        Dim xNApplied2 As Int32
        Dim xBarDia2 As Double
        Dim xApplAst2 As Double
        Dim xBend1L As RebarEndCodes
        Dim xBend2L As RebarEndCodes
        Dim xStartRuleBar2Bool As Boolean
        Dim xDist21 As Double
        Dim xBendCodesLR2(,) As RebarEndCodes
        Dim xDistLimit2L As Double
        Dim xDistLimit2R As Double
        Dim xx1Temp2 As Double
        Dim xx2Temp2 As Double
        Dim xMoveDist As Double
        Dim xMaxII As Int32
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim xDSide2 As Double
        Dim xBarSize As String
        Dim xBarSize1 As String
        Dim xBarSize2 As String
        Dim xBarNo2 As Int32
        Dim xDistTol As Double
        Dim xMaxSpacing As Double
        Dim xMergeProp As Double
        Dim xRibExt As sRebarExtentRib
        Dim xRebarShape As sRebarShape
        Dim xTag As String

        ' The peak count is taken from Peaks.Count, and the loop below indexes Peaks.Items from 1
        ' up to that count.
        xPeaks = TopAstProf.Peaks.Count

        With DetObj.DetPref.BarSelect
            xTypicalBar = .GetTypicalBarRules
        End With

        With DetObj.DetPref
            xOffsetCallBar = .TopCallOffsets
            xEndCode = .RebarEndCode
            xCutCode = .RebarCutCode
            xCurtailCode = .RebarCurtailCode
            xBarSize1 = .BarSelect.RibTopBarSize
            xBarSize2 = .BarSelect.RibBotBarSize
        End With

        ' Rebar returns the number for a size name. The larger of the rib top and bottom sizes
        ' becomes the preferred size for GetBarChoiceForAst, with 2 to 20 bars allowed. These
        ' values are written to the shared RebarSet and stay there after this method ends.
        xBars = cApp.RebarSet.Rebar(xBarSize1)
        xBars2 = cApp.RebarSet.Rebar(xBarSize2)
        cApp.RebarSet.PrefBarSize = System.Math.Max(xBars, xBars2)
        cApp.RebarSet.MinNoBars = 2
        cApp.RebarSet.MaxNoBars = 20

        With DetObj.DetPref
            xNBar = .BarSelect.RibTopBarNo
        End With

        xMaxSpacing = cApp.RebarSet.MaxSlabBarSpacing
        '____________________________________________________________________________
        'internal settings to this procedure
        xDist1 = 0.5 'as multiple of Depth
        ' The Depth multiples, the 6 inch mid-span space and the second-bar width set up here are
        ' not read again later in this method.
        xDist2 = 0.1 'as multiple of Depth
        xDist3 = 6 '6" minimum space at mid span
        xAreaChange = 1.0 ' diameter factor
        xDSide2 = 9 '9 inch if exceed then a second bar must be added
        '____________________________________________________________________________

        With DetObj.DetailingTol
            ' An extent must be longer than this minimum bar length to produce a bar. The same
            ' length is used as the extra reach added past each rule cutoff point.
            xMinBarL = .Rebars.MinBarLength
            xMinExtent = xMinBarL 'notional min distance of bar extent
        End With
        With DetObj.DetPref
            xMergeBarL = .BarSelect.MinBarLen 'if this much no extra merge
        End With

        xClineL = CLine.Length
        xStartRuleBarBool = False

        '_____________________________________________________________
        'top bar INTERNAL WAY
        '_____________________________________________________________
        For I = 1 To xPeaks
            ' AtStart, High and AtEnd give the peak's start, its highest point and its end as
            ' distances along the centreline. xX1Temp and xX2Temp start at 0 for every peak.
            xX2 = TopAstProf.Peaks.Items(I).AtEnd.Dist
            xXpk = TopAstProf.Peaks.Items(I).High.Dist
            xX1 = TopAstProf.Peaks.Items(I).AtStart.Dist
            xX1Temp = 0
            xX2Temp = 0

            ' Example: a peak requiring 2.0 gives a target of 2.2. The minimum area below is
            ' RibTopBarNo bars of the RibTopBarSize area.
            xReqAst = TopAstProf.Peaks.Items(I).High.Req * 1.1
            xApplAst = (xNBar * cApp.RebarSet.Area(xBarSize1))
            ' ExpandBarListToArray turns the designation into one entry per bar, starting at index
            ' 1, so the upper bound is the number of bars chosen.
            xDesigGen = cApp.RebarSet.GetBarChoiceForAst(xReqAst, CInt(System.Math.Max(xBars, xBars2)))
            xBarGen = cApp.RebarSet.ExpandBarListToArray(xDesigGen)
            xNApplied = xBarGen.GetUpperBound(0)

            ' A peak with no positive requirement gets no extent here and keeps whatever BarExts
            ' it had. When the choice falls short of the preferred minimum area, the rib gets the
            ' preference count of the top size instead.
            If xReqAst > 0 Then
                If xReqAst < xApplAst Then
                    xReqAst = xApplAst
                    xDesigGen = xNBar & "-" & xBarSize1
                    xBarGen = cApp.RebarSet.ExpandBarListToArray(xDesigGen)
                    xNApplied = xNBar
                End If
                ' The 0.1 threshold skips tiny residual requirements. xNApplied must be at least 1
                ' for index 1 of the bar list to exist.
                If xReqAst > 0.1 Then
                    If xNApplied > 0 Then
                        xExtL = 1
                        ' ReDim without Preserve throws away any earlier extents, so running
                        ' generation again replaces the stored extent and does not add another.
                        ReDim TopAstProf.Peaks.Items(I).BarExts.Items(xExtL)
                        xBarDia = cApp.RebarSet.Dia(xBarGen(1))
                        ' From here on xAreaChange holds the area of one bar, so multiplying it by
                        ' a bar count gives the steel area of those bars.
                        xAreaChange = cApp.RebarSet.Area(xBarGen(1))
                        xCover = CoverTop
                        xOverTolBar = xBarDia * 30
                        xX1 -= xOverTolBar
                        xX2 += xOverTolBar

                        '---------------------------------------------------------------
                        xExtL = 2
                        ' The first index is the bar end (0 for left, 1 for right) and the second
                        ' index is the bar (1 or 2). Every end starts with the curtail code and
                        ' takes a rule end code only when it reaches a slab end.
                        ReDim xBendCodesLR(1, xExtL)
                        For J = 1 To xExtL 'set defaults
                            xBendCodesLR(0, J) = xCurtailCode
                            xBendCodesLR(1, J) = xCurtailCode
                        Next J
                        ' The rule limits come with each peak. X1L and X1R bound the full bar, X2L
                        ' and X2R bound the curtailed bars, and PercL and PercR give the share of
                        ' bars that continue on each side.
                        xRuleLimits = TopAstProf.Peaks.Items(I).RuleLimits
                        '-------------------------------------------------------------
                        If xRuleLimits.UseRules Then
                            'start by checking the left hand side for the end bar
                            '--------------------------------------------------------------
                            xRuleLimits.CheckCurt = True
                            ' Assigning a Double to an Int32 rounds to the nearest even number on
                            ' ties. Example: 5 bars at 50 percent gives 2.5, which becomes 2, and
                            ' 3 bars at 50 percent gives 1.5, which becomes 2.
                            xBarNoL = xNApplied * xRuleLimits.PercL / 100
                            xBarNoR = xNApplied * xRuleLimits.PercR / 100

                            'limit the end distance for this rule
                            If xRuleLimits.CheckCurt Then
                                ' Because CheckCurt was just set to True, the rule only widens the
                                ' bar: X1 moves left to at least X1L, and on the right X2 moves
                                ' out to at least X1R.
                                If xX1 > xRuleLimits.X1L Then xX1 = xRuleLimits.X1L
                            Else
                                xX1 = xRuleLimits.X1L
                            End If
                            If xRuleLimits.CheckCurt Then
                                If xX2 < xRuleLimits.X1R Then xX2 = xRuleLimits.X1R
                            Else
                                xX2 = xRuleLimits.X1R
                            End If
                            '----------------------------------------------------------
                            If xBarNoL < xNApplied Or xBarNoR < xNApplied Then
                                ' This is the area still carried by the continuing bars on each
                                ' side. The profile is searched between the ends and the peak for
                                ' where that area is still enough, within 10 percent of the
                                ' target. The point found is then moved outward by the minimum
                                ' extent.
                                xReqAstGen = xAreaChange * xBarNoL
                                xApplAst = xAreaChange * xBarNoR
                                xDistLimitL = TopAstProf.GetDistForReqAst(xX1, xXpk, xReqAstGen, xReqAst * 0.1) - xMinExtent
                                xDistLimitR = TopAstProf.GetDistForReqAst(xXpk, xX2, xApplAst, xReqAst * 0.1) + xMinExtent
                                ' On the left the cutoff may not lie before X1. On the right it
                                ' may not lie before the peak.
                                If xDistLimitL < xX1 Then xDistLimitL = xX1
                                If xDistLimitR < xXpk Then xDistLimitR = xXpk

                                If xRuleLimits.CheckCurt Then
                                    ' The curtailed bars then reach at least to the rule's X2L and
                                    ' X2R points, but no further than the cutoff just found.
                                    If xDistLimitL > xRuleLimits.X2L Then
                                        xX1Temp = xRuleLimits.X2L
                                    Else
                                        xX1Temp = xDistLimitL
                                    End If
                                Else
                                    xX1Temp = xRuleLimits.X2L
                                End If
                                If xRuleLimits.CheckCurt Then
                                    If xDistLimitR < xRuleLimits.X2R Then
                                        xX2Temp = xRuleLimits.X2R
                                    Else
                                        xX2Temp = xDistLimitR
                                    End If
                                Else
                                    xX2Temp = xRuleLimits.X2R
                                End If
                                xStartRuleBarBool = True
                            Else
                                xStartRuleBarBool = False
                            End If
                        Else
                            'no rules then avoid null errors
                            xRuleLimits.BarBend1L = xEndCode
                            ' Without rules, the slab-end codes fall back to the preferred end
                            ' code, so the clamp below still has a code to apply.
                            xRuleLimits.BarBend2L = xEndCode
                            xRuleLimits.BarBend1R = xEndCode
                            xRuleLimits.BarBend2R = xEndCode
                        End If

                        ' The inner (curtailed) extent is always clipped to lie inside the outer
                        ' bar's extent.
                        If xX1Temp < xX1 Then xX1Temp = xX1
                        If xX2Temp > xX2 Then xX2Temp = xX2

                        ' Results are written through With onto the stored peak item, so BarExts
                        ' changes the profile's own peak.
                        With TopAstProf.Peaks.Items(I)
                            xRibExt = Nothing
                            'first bar
                            If xX2 - xX1 > xMinBarL Then
                                'check if exceed minimum bar size
                                If xX2 - xX1 < xMergeBarL Then
                                    ' Example: with a minimum bar length of 120 and an extent of
                                    ' 100, 10 is added to each end, so the bar keeps its centre
                                    ' and becomes exactly 120 long.
                                    xMergeDist = xMergeBarL - (xX2 - xX1)
                                    xX2 += xMergeDist / 2
                                    xX1 -= xMergeDist / 2
                                End If
                                'now check if at the end of slab
                                If xX1 <= CoverSide Then
                                    ' A bar reaching either rib end is clamped to the side cover
                                    ' and takes the rule's first-bar end code. An end inside the
                                    ' rib keeps the curtail code.
                                    xX1 = CoverSide
                                    xBendCodesLR(0, 1) = xRuleLimits.BarBend1L
                                End If
                                If xX2 >= xClineL - CoverSide Then
                                    xX2 = xClineL - CoverSide
                                    xBendCodesLR(1, 1) = xRuleLimits.BarBend1R
                                End If
                                'First do the long bar check for merge or no merge
                                If System.Math.Abs(xX1 - xX1Temp) <= xMergeBarL Then
                                    ' When an inner end lies within the merge length of the outer
                                    ' end, the two ends are made the same.
                                    xX1Temp = xX1
                                End If
                                If System.Math.Abs(xX2 - xX2Temp) <= xMergeBarL Then
                                    xX2Temp = xX2
                                End If
                                If System.Math.Abs(xX1 - xX1Temp) <= xMinExtent And _
                                    System.Math.Abs(xX1 - xX1Temp) <= xMinExtent Then
                                    xStartRuleBarBool = False
                                Else
                                    xStartRuleBarBool = False
                                End If

                                ' The shape uses the first designation in the bar list and its
                                ' diameter. It is made straight with the chosen left and right end
                                ' codes, and its length is X2 minus X1.
                                xRebarShape = New sRebarShape(xBarGen(1), xBarDia)
                                xRebarShape.MakeStraight(xBendCodesLR(0, 1), xBendCodesLR(1, 1), xX2 - xX1)
                                xTag = IDName & "|Asp" & Format(I, "00#") & "|Ext" & Format(1, "00#")
                                ' The extent sits at the centreline start and angle. X1 and X2
                                ' give its span along the rib, NBars1 holds the number of bars,
                                ' and FlipX marks it as a top extent.
                                xRibExt = New sRebarExtentRib(xRebarShape, CLine.pt1.X, CLine.pt1.Y, CLine.AngleDeg)
                                xRibExt.X1 = xX1
                                xRibExt.X2 = xX2
                                xRibExt.NBars1 = xNApplied
                                xRibExt.FlipX = True

                                'now generate the 2nd bar
                                If xStartRuleBarBool Then
                                    If xX2Temp - xX1Temp > xMinBarL Then
                                        'check if exceed minimum bar size
                                        If xX2Temp - xX1Temp < xMergeBarL Then
                                            xMergeProp = xMergeBarL - (xX2Temp - xX1Temp)
                                            xX2Temp += xMergeProp / 2
                                            xX1Temp -= xMergeProp / 2
                                        End If
                                        'now check if at the end of slab
                                        If xX1Temp <= CoverSide Then
                                            xX1Temp = CoverSide * xAreaChange
                                            xBendCodesLR(0, 2) = xRuleLimits.BarBend2L
                                        End If
                                        If xX2Temp >= xClineL - CoverSide Then
                                            xX2Temp = xClineL - CoverSide * xAreaChange
                                            xBendCodesLR(1, 2) = xRuleLimits.BarBend2R
                                        End If

                                        'now make it
                                        xRebarShape = New sRebarShape(xBarGen(1), xBarDia)
                                        xRebarShape.MakeStraight(xBendCodesLR(0, 2), xBendCodesLR(1, 2), xX2Temp - xX1Temp)

                                        xRibExt.X1 = xX1
                                        xRibExt.X2 = xX2
                                        xRibExt.FlipX = True

                                    End If


                                End If
                                ' Only extents longer than the minimum bar length are stored. A
                                ' shorter peak keeps the empty slot that ReDim left at index 1.
                                .BarExts.Items(1) = xRibExt
                            End If
                        End With
                    End If
                End If
            End If
        Next I
    End Function

    ''' <summary>
    ''' Builds one straight bottom bar extent for each bottom peak, following the same steps as the
    ''' top method. Here the target is the required area plus 5 percent, the minimum bar count is
    ''' RibBotBarNo of the bottom size, and the ends start as joggles. The reach is set by where the
    ''' profile falls to 20 percent of the target, plus a call length of 30 bar diameters. The ends
    ''' then grow by 2 diameters, and a slab-end clamp leaves 2 diameters past the side cover.
    ''' </summary>
    Private Function GenerateBarsForBotAstPeaks() As FunctionResponse
        Dim xPeaks As Int32
        Dim I As Int32
        Dim J As Int32
        Dim xNBar As Int32
        Dim xCOverTopBar As Double
        Dim xOverTolBar As Double
        Dim xOffsetCallBar As sDOBarCallOffsets
        Dim xMinBarL As Double
        Dim xMinExtent As Double
        Dim xMergeBarL As Double
        Dim xEndCode As RebarEndCodes = RebarEndCodes.Bend90
        Dim xLapCode As RebarEndCodes
        Dim xCutCode As RebarEndCodes = RebarEndCodes.Cut
        Dim xJogCode As RebarEndCodes = RebarEndCodes.Joggle
        Dim xCurtailCode As RebarEndCodes
        Dim xX2 As Double
        Dim xX1 As Double
        Dim xXpk As Double
        Dim xDistTol As Double
        Dim xBars As Double
        Dim xBars2 As Double
        Dim xReqAst As Double
        Dim xDesigBar As String
        Dim xBarGrade As String
        Dim xDesigGen As String
        Dim xDesigGen2 As String
        Dim xBarGen() As String
        Dim xBarGen2() As String
        Dim xNApplied As Int32
        Dim xNApplied2 As Int32
        Dim xBarDia As Double
        Dim xY As Double
        Dim xSpacing As Double
        Dim xApplAst As Double
        Dim xReqAstGen As Double
        Dim xBars3 As Double
        Dim xExtL As Double
        Dim xExt As iRebarExtent
        Dim xMinR As Double
        Dim xTol As Double
        Dim xTempX1 As Double
        Dim xTempX2 As Double
        Dim xAreaChange As Double
        Dim xBendCodesLR(,) As RebarEndCodes
        Dim xDistLimit1L As Double
        Dim xDistLimit1R As Double
        Dim xStartRuleBarBool As Boolean
        Dim xDistLimit2L As Double
        Dim xDistLimit2R As Double
        Dim xDist2 As Double
        Dim xX1Temp As Double
        Dim xX2Temp As Double
        Dim xDist3 As Double
        Dim xClineL As Double
        Dim xOverTolCall As Double
        Dim xMinOvTol As Double
        Dim xRuleLimits As sSDAstRuleLimits
        Dim xPercL As Double
        Dim xPercR As Double
        Dim xBarNoL As Int32
        Dim xBarNoR As Int32
        Dim xMergeProp As Double
        Dim xX1Temp2 As Double
        Dim xX2Temp2 As Double
        Dim xMergeDist As Double
        Dim xLimitDist As Double
        Dim xStatus As FunctionResponse
        Dim xIncLap As Boolean
        Dim xCover As Double
        Dim xTag As String
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim xDSide2 As Double
        Dim xTypicalBar As sDOTypicalBarRule
        Dim xBarSize As String
        Dim xBar2 As Double
        Dim xBarNo2 As Int32
        Dim xBarSize1 As String
        Dim xBarSize2 As String
        Dim xBarGen3() As String
        Dim xRibExt As sRebarExtentRib
        Dim xNApplied3 As Int32
        Dim xBarDia3 As Double
        Dim xApplAst3 As Double
        Dim xBend1L As RebarEndCodes
        Dim xBend2L As RebarEndCodes
        Dim xStartRuleBar2Bool As Boolean
        Dim xDist21 As Double
        Dim xBar1 As iRebarExtent
        Dim xX23 As Double
        Dim xMaxSpacing As Double
        Dim xRebarShape As sRebarShape
        Dim xBotRebarShape As sRebarShape
        Dim xSlabBarSpacing As Double
        Dim xSpacing2 As Double
        Dim xOverTolRatio As Double
        Dim xBotStagger As Double
        Dim xOverTolBotBar As Double
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        xPeaks = BotAstProf.Peaks.Count

        ' The preferences are read twice further down, and the later values replace these. Within
        ' each peak, xOverTolBar and xOverTolCall are worked out again from the bar diameter
        ' before they are used.
        With DetObj.DetPref.BarSelect
            xTypicalBar = .GetTypicalBarRules
        End With

        With DetObj.DetPref
            xOffsetCallBar = .BotCallOffsets
            xEndCode = .RebarEndCode
            xCutCode = .RebarCutCode
            xLapCode = .RebarLapCode
        End With

        xOverTolBar = 6
        xOverTolBotBar = 6
        xAreaChange = 1.0 ' diameter factor
        xOverTolCall = 12
        xDSide2 = 66.0#

        With DetObj.DetPref
            ' The preferred minimum comes from the bottom bar number and the bottom size.
            ' PrefBarSize still uses the larger of the top and bottom sizes.
            xNBar = .BarSelect.RibBotBarNo
            xBarSize1 = .BarSelect.RibTopBarSize
            xBarSize2 = .BarSelect.RibBotBarSize
        End With

        xBars = cApp.RebarSet.Rebar(xBarSize1)
        xBars2 = cApp.RebarSet.Rebar(xBarSize2)
        cApp.RebarSet.PrefBarSize = System.Math.Max(xBars, xBars2)
        cApp.RebarSet.MinNoBars = 2
        cApp.RebarSet.MaxNoBars = 20


        xClineL = CLine.Length


        xMaxSpacing = cApp.RebarSet.MaxSlabBarSpacing
        '--------------------------------------------
        'make the bott bar layer between top bars
        'if more than one
        '-------------------------------------------
        With DetObj.DetPref.BarSelect
            xTypicalBar = .GetTypicalBarRules
        End With

        With DetObj.DetPref
            xOffsetCallBar = .BotCallOffsets
            xEndCode = .RebarEndCode
            xCurtailCode = .RebarCurtailCode
        End With

        ' xMinExtent is fixed at 6 here. The top method instead takes the minimum bar length for
        ' this value.
        xIncLap = False
        xAreaChange = 1.0 ' diameter factor
        xOverTolBar = 6
        xDistTol = 6 ' 6" minimum tolereance to trigge requirement for extra bar
        xDist3 = 12 ' minimum space between bars

        With DetObj.DetPref
            xNBar = .BarSelect.RibBotBarNo
            xBarSize1 = .BarSelect.RibTopBarSize
            xBarSize2 = .BarSelect.RibBotBarSize
        End With
        xBars = cApp.RebarSet.Rebar(xBarSize1)
        xBars2 = cApp.RebarSet.Rebar(xBarSize2)
        cApp.RebarSet.PrefBarSize = System.Math.Max(xBars, xBars2)
        cApp.RebarSet.MinNoBars = 2
        cApp.RebarSet.MaxNoBars = 20


        xClineL = CLine.Length
        xMaxSpacing = cApp.RebarSet.MaxSlabBarSpacing
        With DetObj.DetailingTol
            xMinBarL = .Rebars.MinBarLength
            xMinExtent = 6 'notional min distance of bar extent
        End With
        With DetObj.DetPref
            xMergeBarL = .BarSelect.MinBarLen 'if this much no extra merge
        End With
        xStartRuleBarBool = False
        xSpacing2 = 12 'minimum spacing

        '-----------------------------------------------------------
        'BOTTOM ASTPROFILE DETAILING
        'this is to avoid using too many bar extents
        '-----------------------------------------------------------
        For I = 1 To xPeaks
            ' Peak start, high point and end are given as distances along the centreline, the same
            ' as for the top peaks.
            xX2 = BotAstProf.Peaks.Items(I).AtEnd.Dist
            xXpk = BotAstProf.Peaks.Items(I).High.Dist
            xX1 = BotAstProf.Peaks.Items(I).AtStart.Dist
            'in a multipeak case each bar can be extended move alternatively up and down
            If cApp.IsEven(I) Then
                xY = xOffsetCallBar.BarY + 0.05
            Else
                xY = xOffsetCallBar.BarY
            End If

            ' There is no test for a positive requirement here. A zero requirement is raised to
            ' the preferred minimum, so every bottom peak whose minimum area is above 0.1 gets an
            ' extent.
            xReqAst = BotAstProf.Peaks.Items(I).High.Req * 1.05
            xApplAst = (xNBar * cApp.RebarSet.Area(xBarSize2))
            xDesigGen = cApp.RebarSet.GetBarChoiceForAst(xReqAst, CInt(System.Math.Max(xBars, xBars2)))
            xBarGen = cApp.RebarSet.ExpandBarListToArray(xDesigGen)

            xNApplied = xBarGen.GetUpperBound(0)

            ' Example: with 2 bars of area 0.31 as the preference, anything needing less than 0.62
            ' is detailed as exactly those 2 bars.
            If xReqAst < xApplAst Then
                xReqAst = xApplAst
                xDesigGen = xNBar & "-" & xBarSize2
                xBarGen = cApp.RebarSet.ExpandBarListToArray(xDesigGen)
                xNApplied = xNBar
            End If
            If xReqAst > 0.1 Then
                If xNApplied > 0 Then
                    xExtL = 1
                    ReDim BotAstProf.Peaks.Items(I).BarExts.Items(xExtL)
                    xBarDia = cApp.RebarSet.Dia(xBarGen(1))
                    xAreaChange = cApp.RebarSet.Area(xBarGen(1))
                    xCover = CoverBot

                    ' Each end is extended by 2 bar diameters. Past the 20-percent point the reach
                    ' is 30 diameters.
                    xOverTolBar = 2 * xBarDia
                    xOverTolCall = xBarDia * 30
                    '---------------------------------------------------------------
                    xExtL = 2
                    ' The first bar starts with joggles at both ends, and its left end may become
                    ' a cut below. The curtailed second bar uses the curtail code.
                    ReDim xBendCodesLR(1, xExtL)
                    xBendCodesLR(0, 1) = xJogCode
                    xBendCodesLR(1, 1) = xJogCode


                    ' This finds where the profile drops to 20 percent of the target, within a 5
                    ' percent tolerance. If that point lies strictly between the start and the
                    ' peak, X1 becomes the smaller of X1 and the point minus 30 diameters.
                    ' Example: X1 = 100 and diameter 1. A point at 110 gives 80, so X1 becomes 80.
                    ' A point at 140 gives 110, so X1 stays 100.
                    xDistLimit1L = BotAstProf.GetDistForReqAst(xX1, xXpk, 0.2 * xReqAst, xReqAst * 0.05)
                    xDistLimit1R = BotAstProf.GetDistForReqAst(xXpk, xX2, 0.2 * xReqAst, xReqAst * 0.05)
                    If xDistLimit1L > xX1 And xDistLimit1L < xXpk Then
                        xX1 = System.Math.Min(xX1, xDistLimit1L - xOverTolCall)
                    End If
                    If xDistLimit1R > xXpk And xDistLimit1R < xX2 Then
                        xX2 = System.Math.Max(xX2, xDistLimit1R + xOverTolCall)
                    End If

                    'end codes
                    Select Case BotAstProf.Peaks.Items(I).Location
                        ' Every peak after the first gets a cut left end in place of the joggle.
                        ' xJogCode stays Joggle in this method, so the inner test always passes.
                        Case AstPeakLocationTypes.Intermediate, AstPeakLocationTypes.Last
                            If xJogCode = RebarEndCodes.Joggle Then
                                xBendCodesLR(0, 1) = RebarEndCodes.Cut
                            End If
                    End Select

                    xBendCodesLR(0, 2) = xCurtailCode
                    xBendCodesLR(1, 2) = xCurtailCode
                    '-------------------------------------------------------------
                    xRuleLimits = BotAstProf.Peaks.Items(I).RuleLimits
                    '-------------------------------------------------------------
                    If xRuleLimits.UseRules Then
                        'start by checking the left hand side for the end bar
                        '--------------------------------------------------------------
                        xRuleLimits.CheckCurt = True
                        ' The continuing bar counts are rounded the same way as for the top bars:
                        ' 1.5 becomes 2 and 2.5 becomes 2.
                        xBarNoL = xNApplied * xRuleLimits.PercL / 100
                        xBarNoR = xNApplied * xRuleLimits.PercR / 100

                        If xRuleLimits.CheckCurt Then
                            If xX1 > xRuleLimits.X1L Then xX1 = xRuleLimits.X1L
                        Else
                            xX1 = xRuleLimits.X1L
                        End If
                        If xRuleLimits.CheckCurt Then
                            If xX2 < xRuleLimits.X1R Then xX2 = xRuleLimits.X1R
                        Else
                            xX2 = xRuleLimits.X1R
                        End If
                        ' The cutoffs are found as for the top bars, but are moved outward by the
                        ' 30-diameter call length instead of the minimum extent.
                        If xBarNoL < xNApplied Or xBarNoR < xNApplied Then
                            xReqAstGen = xAreaChange * xBarNoL
                            xApplAst = xAreaChange * xBarNoR
                            xDistLimit1L = BotAstProf.GetDistForReqAst(xX1, xXpk, xReqAstGen, xReqAst * 0.1) - xOverTolCall
                            xDistLimit1R = BotAstProf.GetDistForReqAst(xXpk, xX2, xApplAst, xReqAst * 0.1) + xOverTolCall
                            'apply the fudge factors
                            If xDistLimit1L < xX1 Then xDistLimit1L = xX1
                            If xDistLimit1R < xXpk Then xDistLimit1R = xXpk
                            'Now check if the cutoffs at 75% of rule bar cutoff distance
                            If xRuleLimits.CheckCurt Then
                                ' The curtailed bars reach at least to the rule's X2L and X2R
                                ' points, but no further than the cutoff just found.
                                If xDistLimit1L > xRuleLimits.X2L Then
                                    xX1Temp = xRuleLimits.X2L
                                Else
                                    xX1Temp = xDistLimit1L
                                End If
                            Else
                                xX1Temp = xRuleLimits.X2L
                            End If
                            If xRuleLimits.CheckCurt Then
                                If xDistLimit1R < xRuleLimits.X2R Then
                                    xX2Temp = xRuleLimits.X2R
                                Else
                                    xX2Temp = xDistLimit1R
                                End If
                            Else
                                xX2Temp = xRuleLimits.X2R
                            End If
                            xStartRuleBarBool = True
                        Else
                            xStartRuleBarBool = False
                        End If
                    Else
                        'no rules then avoid null errors
                        xRuleLimits.BarBend1L = xEndCode
                        xRuleLimits.BarBend2L = xEndCode
                        xRuleLimits.BarBend1R = xEndCode
                        xRuleLimits.BarBend2R = xEndCode
                    End If

                    ' The inner and outer extents each grow by 2 diameters at both ends. The inner
                    ' one is then clipped so it stays inside the outer one.
                    xX1Temp -= xOverTolBar
                    xX2Temp += xOverTolBar
                    xX1 -= xOverTolBar
                    xX2 += xOverTolBar
                    If xX1Temp < xX1 Then xX1Temp = xX1
                    If xX2Temp > xX2 Then xX2Temp = xX2

                    ' With writes straight onto the stored peak. Only an extent longer than the
                    ' minimum bar length is kept.
                    With BotAstProf.Peaks.Items(I)
                        xRibExt = Nothing
                        If xX2 - xX1 > xMinBarL Then
                            If xX2 - xX1 < xMergeBarL Then
                                xMergeDist = xMergeBarL - (xX2 - xX1)
                                xX2 += xMergeDist / 2
                                xX1 -= xMergeDist / 2
                            End If
                            'Now confirm no clash with the end of slab
                            If xX1 <= CoverSide Then
                                ' At a rib end the bar stops 2 diameters inside the side cover and
                                ' takes the rule end code. Example: cover 1.5 and diameter 0.75
                                ' put X1 at 3.0.
                                xX1 = CoverSide + 2 * xBarDia
                                xBendCodesLR(0, 1) = xRuleLimits.BarBend1L
                            End If
                            If xX2 >= xClineL - CoverSide Then
                                xX2 = xClineL - CoverSide - 2 * xBarDia
                                xBendCodesLR(1, 1) = xRuleLimits.BarBend1R
                            End If
                            'First do the long bar check for merge or no merge
                            If System.Math.Abs(xX1 - xX1Temp) <= xMinOvTol Then
                                xX1Temp = xX1
                            End If
                            If System.Math.Abs(xX2 - xX2Temp) <= xMinOvTol Then
                                xX2Temp = xX2
                            End If
                            If System.Math.Abs(xX1 - xX1Temp) <= xMinOvTol And System.Math.Abs(xX1 - xX1Temp) <= xMinOvTol Then
                                xStartRuleBarBool = False
                            Else
                                xStartRuleBarBool = False
                            End If
                            ' The shape and extent are built as for the top bars, but FlipX is
                            ' left unset, so the extent stays on the bottom face.
                            xRebarShape = New sRebarShape(xBarGen(1), xBarDia)
                            xRebarShape.MakeStraight(xBendCodesLR(0, 1), xBendCodesLR(1, 1), xX2 - xX1)
                            xTag = IDName & "|Asp" & Format(I, "00#") & "|Ext" & Format(1, "00#")
                            xRibExt = New sRebarExtentRib(xRebarShape, CLine.pt1.X, CLine.pt1.Y, CLine.AngleDeg)
                            xRibExt.X1 = xX1
                            xRibExt.X2 = xX2
                            xRibExt.NBars1 = xNApplied
                            'now generate the 2nd bar
                            If xStartRuleBarBool Then
                                If xX2Temp - xX1Temp > xMinBarL Then
                                    If xX2Temp - xX1Temp < xMergeBarL Then
                                        xMergeProp = xMergeBarL - (xX2Temp - xX1Temp)
                                        xX2Temp += xMergeProp / 2
                                        xX1Temp -= xMergeProp / 2
                                    End If
                                    'Now confirm no clash with the end of slab
                                    If xX1Temp <= CoverSide Then
                                        xX1Temp = xAreaChange * CoverSide + 2 * xBarDia
                                        xBendCodesLR(0, 2) = xRuleLimits.BarBend1L
                                    End If
                                    If xX2Temp >= xClineL - CoverSide Then
                                        xX2Temp = xClineL - xAreaChange * CoverSide + 2 * xBarDia
                                        xBendCodesLR(1, 2) = xRuleLimits.BarBend2R
                                    End If
                                    xBotRebarShape = New sRebarShape(xBarGen(1), xBarDia)
                                    xBotRebarShape.MakeStraight(xBendCodesLR(0, 2), xBendCodesLR(1, 2), xX2Temp - xX1Temp)
                                End If
                            End If
                            ' The extent goes into slot 1, which ReDim emptied for this peak. The
                            ' section and elevation callouts read it from there.
                            .BarExts.Items(1) = xRibExt
                        End If
                    End With
                End If
            End If
        Next I
    End Function

    ''' <summary>
    ''' Cuts the rib's trapezoid into the section polygons where the section line crosses the
    ''' centreline. The trapezoid is widened for skew, placed at the crossing and centred half a
    ''' depth below the slab level. Four points are then inserted into every horizontal polygon edge
    ''' that spans the whole trapezoid at a height within its vertical range. If the lines do not
    ''' cross, the polygons are left as they were.
    ''' </summary>
    Public Sub AddSectionToPolygons(ByVal inLine As sLine2D, ByRef inPgs As sPolygons2D)
        Dim xCallDots As New sLineDotCalls(0)
        Dim xPts() As sPoint2D
        Dim xDist As Double
        Dim xAng As Double
        Dim xXFact As Double
        Dim xYZero As Double
        Dim xZLev As Double
        Dim xDepth As Double
        Dim xCalllen As Double
        Dim xCalVertDepth As Double
        Dim xCall2Len As Double
        Dim xDimVDepth As Double
        Dim xBarLayer As RebarStripLayerTypes
        Dim xBarDim As sDODimBarsRib
        Dim xSide As Int32
        Dim xBox As sBounds2D
        Dim xTrap As sTrapezoid
        Dim xPg As sPolygon2D
        Dim xFact As Double
        Dim xI As Int32
        Dim xBBox As sBounds2D
        Dim xLine1 As sLine2D
        Dim xLine2 As sLine2D
        Dim xNP As Int32
        Dim xJ As Int32
        Dim xLine3 As sLine2D
        Dim xPts1() As sPoint2D
        Dim xPts2() As sPoint2D

        'i need to generate a flared trapezoid and move this on th line
        If mVectors.SegmentIntersection2D(inLine, Me.CLine, xPts) = LineLineChecks.Intersect Then
            ' The angle between the lines is taken in degrees. Above 10 degrees the width is
            ' scaled by 1/cos(90 − angle). Example: a 60 degree crossing gives 1/cos(30°) ≈ 1.155,
            ' and a square crossing gives 1. At 10 degrees or less, where the lines are nearly
            ' parallel, a fixed factor of 5 is used.
            xAng = mVectors.AngleBetweenLinesIn2D(inLine, Me.CLine, True)
            xAng = System.Math.Abs(cApp.RadToDegDouble(xAng))
            xDist = inLine.Pt1.DistanceFromPoint(xPts(1))
            xFact = 1.0
            If xAng > 10 Then
                xAng = System.Math.Abs(90 - xAng)
                xFact = 1 / System.Math.Cos(cApp.DegToRadDouble(xAng))
            Else
                xFact = 5
            End If
            ' xDist is the distance from the section line's start to the crossing point, so it
            ' becomes the horizontal position within the section.
            xZLev = Me.SlabZLevel - 0.5 * Me.Depth
            xTrap = New sTrapezoid(Me.Depth - 1.0, Me.TopW, Me.BotW)
            'now convert to polygon and do extension
            xPg = xTrap.ToPolygon
            ' Only the X direction is scaled, so the depth stays true while the widths follow the
            ' skew.
            xPg.Scale(xFact, 1)
            xPg.Move(xDist, xZLev)
            xBox = New sBounds2D(0)
            xPg.UpdateBounds(xBox)
            ' These two trapezoid edges are the lines that the polygon edge is cut against. The
            ' bounding box below decides which polygons and edges are affected.
            xLine1 = New sLine2D(xPg.Points(1), xPg.Points(2))
            xLine2 = New sLine2D(xPg.Points(3), xPg.Points(4))
            For xI = 1 To inPgs.Count
                xBBox = New sBounds2D(0)
                inPgs.Polygons(xI).UpdateBounds(xBBox)
                ' A polygon is changed only if its bounds enclose the trapezoid strictly on both
                ' sides in X.
                If xBox.MinX > xBBox.MinX And xBox.MaxX < xBBox.MaxX Then
                    xNP = inPgs.Polygons(xI).Points.Count
                    For xJ = 1 To xNP - 1
                        xLine3 = New sLine2D(inPgs.Polygons(xI).Points.Points(xJ), inPgs.Polygons(xI).Points.Points(xJ + 1))
                        'is the line going in +x
                        If xLine3.IsAlongX Then
                            'check for intersection
                            If xBox.MinY < xLine3.Pt1.Y And xBox.MaxY > xLine3.Pt1.Y Then
                                ' The order of the inserted points depends on which way the edge
                                ' runs, so the outline goes into the notch and out again in the
                                ' same sense. xJ skips over the four new points so they are not
                                ' checked as edges.
                                If xLine3.Pt1.X < xBox.MinX And xLine3.Pt2.X > xBox.MaxX Then
                                    xLine3.CheckIntersectionWithLine(xLine1, xPts1)
                                    xLine3.CheckIntersectionWithLine(xLine2, xPts2)
                                    inPgs.Polygons(xI).Points.InsertPoint(xPts1(1), xJ)
                                    inPgs.Polygons(xI).Points.InsertPoint(xLine1.Pt1, xJ + 1)
                                    inPgs.Polygons(xI).Points.InsertPoint(xLine2.Pt2, xJ + 2)
                                    inPgs.Polygons(xI).Points.InsertPoint(xPts2(1), xJ + 3)
                                    xJ += 4
                                    xNP += 4
                                ElseIf xLine3.Pt2.X < xBox.MinX And xLine3.Pt1.X > xBox.MaxX Then
                                    xLine3.CheckIntersectionWithLine(xLine1, xPts1)
                                    xLine3.CheckIntersectionWithLine(xLine2, xPts2)
                                    inPgs.Polygons(xI).Points.InsertPoint(xPts2(1), xJ)
                                    inPgs.Polygons(xI).Points.InsertPoint(xLine2.Pt2, xJ + 1)
                                    inPgs.Polygons(xI).Points.InsertPoint(xLine1.Pt1, xJ + 2)
                                    inPgs.Polygons(xI).Points.InsertPoint(xPts1(1), xJ + 3)
                                    xJ += 4
                                    xNP += 4
                                End If
                            End If
                        End If
                    Next xJ
                End If
            Next xI
        End If
    End Sub

    ''' <summary>
    ''' Builds the bar dot and callout set for a section cut across the rib. For each face, the
    ''' first peak whose single extent spans the crossing distance is drawn. Its bars go into slots
    ''' across the face width, widened for skew, at the cover level. They are grouped into callouts
    ''' by slot level and shifted to the crossing. An error on one peak is logged and the loop moves
    ''' on to the next peak.
    ''' </summary>
    Public Function GetRebarCallOutsInSection(ByVal inLin As sLine2D, ByVal inDispTag As String) As sLineDotCalls
        'make the top and bottom call outs
        Dim xCallDots As New sLineDotCalls(0)
        Dim xBarGroup As sLineDotCalls
        Dim xPts() As sPoint2D
        Dim xDist As Double
        Dim xAng As Double
        Dim xXFact As Double
        Dim xFact As Double
        Dim xYZero As Double
        Dim xZLev As Double
        Dim xDepth As Double
        Dim xCalllen As Double
        Dim xCalVertDepth As Double
        Dim xCall2Len As Double
        Dim xDimVDepth As Double
        Dim xCallLine As Double
        Dim xTolCall As Double
        Dim xBarLayer As RebarStripLayerTypes
        Dim xBarDim As sDODimBarsRib
        Dim xSide As Int32
        Dim xSecLoc As SurfaceLocations
        Dim xBarSpacing As Double
        Dim xBarsAvailable As Double
        Dim xSwitch As Int32 = 1
        Dim xI As Int32
        Dim xRibExt As sRebarExtentRib
        Dim xOverTolCall As Double
        Dim xBarGroupNo As Int32
        Dim xX1 As Double
        Dim xX2 As Double
        Dim xCalLoc As Double
        Dim xBarDia As Double
        Dim xBarSpacing2 As Double
        Dim xBarNoCalls As sLineDotCalls
        Dim xBarSizes(0) As String
        Dim xBarDias(0) As Double
        Dim xBarIDs(0) As Int32
        Dim xBarLoc(0) As sPoint3D
        Dim xBarSec As sSDXSBarSlots
        Dim xBarDepth As Double
        Dim xJ As Int32
        Dim xNoBars As Int32
        Dim ex As Exception
        Dim xK As Int32 'for extent
        Dim xRibExt2 As sRebarExtentRib
        Dim xBarGroup2 As sLineDotCalls
        Dim xBarSizes2(0) As String
        Dim xBarDias2(0) As Double
        Dim xBarIDs2(0) As Int32
        Dim xBarLoc2(0) As sPoint3D
        Dim xBarSec2 As sSDXSBarSlots
        Dim xBarDepth2 As Double
        Dim xJ2 As Int32
        Dim xNoBars2 As Int32
        Dim xRibExt1 As sRebarExtentRib
        Dim xPeak As sSDAstPeak

        'i need to generate a flared trapezoid and move this on th line
        If mVectors.SegmentIntersection2D(inLin, Me.CLine, xPts) = LineLineChecks.Intersect Then
            xAng = mVectors.AngleBetweenLinesIn2D(inLin, Me.CLine, True)
            xAng = System.Math.Abs(cApp.RadToDegDouble(xAng))
            xDist = inLin.Pt1.DistanceFromPoint(xPts(1))
            xFact = 1.0
            ' The skew factor is worked out the same way as in AddSectionToPolygons, so the bars
            ' line up with the widened notch.
            If xAng > 10 Then
                xAng = System.Math.Abs(90 - xAng)
                xFact = 1 / System.Math.Cos(cApp.DegToRadDouble(xAng))
            Else
                xFact = 5
            End If
            '---------------------------------------------------------------
            xCallLine = 12
            ' Both the callout line length and the callout tolerance passed to the top bar slots
            ' are fixed at 12.
            xTolCall = 12
            '---------------------------------------------------------------
            'get the top bars first
            '------------------------------------------------
            For xBarGroupNo = 1 To TopAstProf.Peaks.Count
                xPeak = Me.TopAstProf.Peaks(xBarGroupNo)
                ' Only peaks holding exactly one extent are drawn. A peak whose extent does not
                ' span the section is passed over, and after the first match the loop stops.
                If xPeak.BarExts.Count = 1 Then
                    Try
                        xPeak = Me.TopAstProf.Peaks(xBarGroupNo)
                        xRibExt = xPeak.BarExts(1)
                        'check if midpoint of the final bar is within specified offset
                        If xDist > xRibExt.X1 And xDist < xRibExt.X2 Then
                            'if within then make the bar arrangement
                            'assumme this extent has all the bars
                            'get the slab depth and show the bars
                            xZLev = Me.SlabZLevel - Me.CoverTop
                            ' The width available for bars is the top width less the side cover
                            ' and half a bar on each side, times the skew factor. Example: TopW
                            ' 12, cover 1.5 and diameter 1 give 12 − 2×2 = 8 at a square crossing.
                            xBarSpacing = xFact * (Me.TopW - 2 * (Me.CoverSide + xRibExt.BarDia * 0.5))
                            xNoBars = xRibExt.BarsTotal
                            xBarDia = xRibExt.BarDia
                            xBarSpacing2 = (1 + xBarDia) * xFact
                            ' The second spacing is one plus the bar diameter, scaled for skew.
                            ' The slots are flipped about X and then moved down to one top cover
                            ' below the slab level.
                            xBarSec = New sSDXSBarSlots(xBarSpacing, xCallLine, xTolCall, xNoBars, xBarSpacing2)
                            xBarSec.FlipAboutX()
                            xBarSec.Move(0, xZLev)
                            'generate the bar locations
                            ReDim xBarSizes(xNoBars)
                            ' The arrays run from 1 to the bar count, to match the 1-based loop
                            ' that GetCombinedCalloustInSection uses. Index 0 stays empty.
                            ReDim xBarDias(xNoBars)
                            ReDim xBarIDs(xNoBars)
                            ReDim xBarLoc(xNoBars)
                            For xI = 1 To xNoBars
                                xBarSizes(xI) = xRibExt.BarDesig
                                xBarDias(xI) = xRibExt.BarDia
                                xBarLoc(xI).X = xBarSec.Slots(xI).X
                                xBarLoc(xI).Y = xBarSec.Slots(xI).Y
                                ' The slot's W value is used as the bar's level number, and bars
                                ' that share a level end up in one callout.
                                xBarIDs(xI) = xBarSec.Slots(xI).W
                            Next xI
                            ' The callouts are built around 0 and then moved to xDist, which
                            ' places them at the crossing in section coordinates.
                            xBarNoCalls = GetCombinedCalloustInSection(xBarSizes, xBarDias, xBarIDs, xBarLoc, RebarLocations.Top, RCDetViewItems.RebarBeamBot.ToString)
                            'now translate the co-ordinates
                            xBarNoCalls.Move(xDist, 0)
                            xCallDots.Add(xBarNoCalls)
                            'exit the bar group checking
                            Exit For
                        End If
                    Catch ex
                        ' The error is logged and the loop goes on to the next peak, so one bad
                        ' extent does not stop the other face being drawn.
                        Call cApp.HandleException(ex, "A", "Error in generating Rib Section", ExceptionActions.AddToLog)
                    End Try
                End If
            Next xBarGroupNo

            '-----------------------------------------------------------------------
            'Now do the bottom bar case
            '----------------------------------------------------------------------
            For xBarGroupNo = 1 To BotAstProf.Peaks.Count
                xPeak = Me.BotAstProf.Peaks(xBarGroupNo)
                If xPeak.BarExts.Count = 1 Then
                    Try
                        xPeak = Me.BotAstProf.Peaks(xBarGroupNo)
                        xRibExt = xPeak.BarExts(1)
                        'check if midpoint of the final bar is within specified offset
                        If xDist > xRibExt.X1 And xDist < xRibExt.X2 Then
                            'if within then make the bar arrangement
                            'get the slab depth and show the bars
                            xZLev = Me.SlabZLevel - Me.Depth + Me.CoverBot
                            ' Bottom bars use the bottom width and sit one bottom cover above the
                            ' rib soffit. Their slots use the simpler constructor and are not
                            ' flipped.
                            xBarSpacing = xFact * (Me.BotW - 2 * (Me.CoverSide + xRibExt.BarDia * 0.5))
                            xNoBars = xRibExt.BarsTotal
                            xBarSpacing2 = xFact
                            xBarSec = New sSDXSBarSlots(xBarSpacing, xNoBars, xBarSpacing2)
                            xBarSec.Move(0, xZLev)
                            'generate the bar locations
                            ReDim xBarSizes(xNoBars)
                            ReDim xBarDias(xNoBars)
                            ReDim xBarIDs(xNoBars)
                            ReDim xBarLoc(xNoBars)
                            For xI = 1 To xNoBars
                                xBarSizes(xI) = xRibExt.BarDesig
                                xBarDias(xI) = xRibExt.BarDia
                                xBarLoc(xI).X = xBarSec.Slots(xI).X
                                xBarLoc(xI).Y = xBarSec.Slots(xI).Y
                                xBarIDs(xI) = xBarSec.Slots(xI).W
                            Next xI
                            xBarNoCalls = GetCombinedCalloustInSection(xBarSizes, xBarDias, xBarIDs, xBarLoc, RebarLocations.Bottom, RCDetViewItems.RebarBeamBot.ToString)
                            'now translate the co-ordinates
                            xBarNoCalls.Move(xDist, 0)
                            xCallDots.Add(xBarNoCalls)
                            'exit the bar group checking
                            Exit For
                        End If
                    Catch ex
                        Call cApp.HandleException(ex, "A", "Error in generating Rib Section", ExceptionActions.AddToLog)
                    End Try
                End If
            Next xBarGroupNo
        End If

        Return xCallDots
    End Function

    'Generate rebar callouts
    Public Function GetRebarCallOutsInElevation(ByVal inLin As sLine2D, ByVal inVDepth As Double, _
    ByVal inDispTag As String, ByVal inCallXFact As Double, ByVal inDx As Double, _
    ByVal inDy As Double) As sLineDotCalls

        ' Builds the elevation callouts for a view line that runs along the rib. The line is moved
        ' and rotated into the rib's frame, where its mid-point must lie above 0 and no more than
        ' inVDepth across. Its direction must be within 10 degrees of the rib's, and its overlap
        ' with the rib must be longer than Spacing. Every top and then bottom peak extent
        ' overlapping that window gives one callout, placed relative to the view line's start.
        Dim xAng As Double
        Dim xAng2 As Double
        Dim xCallDots As New sLineDotCalls(0)
        Dim xBarGroup As sLineDotCalls
        Dim xLen As Double
        Dim xDist As Double
        Dim xBarSpacingTol As Double
        Dim xLin2 As sLine2D
        Dim xLen2 As Double
        Dim xY1 As Double
        Dim xX1 As Double
        Dim xX2 As Double
        Dim xI As Int32
        Dim xRibExt As sRebarExtentRib
        Dim xBarCallOut As sLineDotCall
        Dim xPeak As sSDAstPeak
        Dim ex As Exception
        Dim xJ As Int32
        Dim xRibExt2 As sRebarExtentRib

        ' Moving the line by the negative of the rib's start point and rotating it by the rib
        ' angle turns its X into distance along the rib and its Y into the offset from the
        ' centreline.
        xAng = Me.CLine.AngleDeg
        xLin2 = inLin.Duplicate
        xBarSpacingTol = Me.Spacing
        xLin2.Move(-Me.CLine.pt1.X, -Me.CLine.pt1.Y)
        xLin2.Rotate(xAng)
        xAng2 = xLin2.AngleDeg
        xLen2 = Me.CLine.Length
        xY1 = xLin2.GetMidPoint.Y
        'check if parallel to the clinelen
        If xY1 > 0 And xY1 <= inVDepth Then
            ' An angle under 10 or over 350 degrees means the line runs the same way as the rib
            ' within 10 degrees. A reversed or crossing line gets no callouts.
            If xAng2 < 10 Or xAng2 > 350 Then
                ' The window is clipped to the rib, between 0 and the centreline length. Example:
                ' a line from −5 to 80 on a 60-long rib gives a window of 0 to 60.
                xX1 = System.Math.Max(0, xLin2.pt1.X)
                xX2 = System.Math.Min(xLen2, xLin2.pt2.X)
                If xX2 - xX1 > xBarSpacingTol Then
                    For xI = 1 To TopAstProf.Peaks.Count
                        Try
                            xPeak = Me.TopAstProf.Peaks(xI)
                            xRibExt = xPeak.BarExts(1)
                            ' A peak with no stored extent, or one whose callout throws, is
                            ' skipped silently by the empty Catch below.
                            xBarCallOut = Me.GetCallOutForExtentInEleveation(xRibExt, xX1, xX2, xY1, RebarLocations.Top, inCallXFact, inDx, inDy)
                            If xBarCallOut.CallOut.TextPt.Text <> "" Then
                                ' Moving the callout by the line's start X puts it in coordinates
                                ' measured from the view line's own start.
                                xBarCallOut.Move(-xLin2.pt1.X, 0)
                                xCallDots.Add(xBarCallOut)
                            End If
                        Catch ex
                        End Try
                    Next xI

                    For xI = 1 To BotAstProf.Peaks.Count
                        Try
                            xPeak = Me.BotAstProf.Peaks(xI)
                            xRibExt = xPeak.BarExts(1)
                            xBarCallOut = Me.GetCallOutForExtentInEleveation(xRibExt, xX1, xX2, xY1, RebarLocations.Bottom, inCallXFact, inDx, inDy)
                            If xBarCallOut.CallOut.TextPt.Text <> "" Then
                                xBarCallOut.Move(-xLin2.pt1.X, 0)
                                xCallDots.Add(xBarCallOut)
                            End If
                        Catch ex
                        End Try
                    Next xI
                End If
            Else
            End If
        End If


        Return xCallDots
    End Function

    ''' <summary>
    ''' The elevation callout of one rib extent for a view line that overlaps the rib from inX1 to
    ''' inX2 (rib frame) at offset inY: the bar at its level, top bars a top cover below the slab
    ''' level and bottom bars a bottom cover above the rib bottom, the leader rising inDy for top
    ''' bars and falling for bottom ones. An extent outside the overlap gives an empty callout.
    ''' </summary>
    Private Function GetCallOutForExtentInEleveation(ByVal inExt As sRebarExtentRib, ByVal inX1 As Double, ByVal inX2 As Double, _
                                                     ByVal inY As Double, ByVal inLoc As RebarLocations, ByVal inCallXFact As Double, _
                                                     ByVal inDx As Double, ByVal inDy As Double) As sLineDotCall
        Dim xCall As sLineDotCall
        Dim xLevel As Double
        ' Touching counts as outside. An extent from 10 to 20 gives nothing for a window from 20
        ' to 40, and the caller drops the empty callout by its blank text.
        If inExt.X2 <= inX1 Or inExt.X1 >= inX2 Then Return xCall
        If inLoc = RebarLocations.Bottom Then
            ' The bar centre is half a diameter inside the cover. Bottom bars are measured up from
            ' the soffit, top bars down from the slab level.
            xLevel = Me.SlabZLevel - Me.Depth + Me.CoverBot + inExt.BarDia / 2
            xCall = inExt.GetCalloutInElevation(inCallXFact, inDx, -inDy, SurfaceLocations.Bottom)
        Else
            xLevel = Me.SlabZLevel - Me.CoverTop - inExt.BarDia / 2
            xCall = inExt.GetCalloutInElevation(inCallXFact, inDx, inDy, SurfaceLocations.Top)
        End If
        ' The callout is built at zero height and then raised to the bar's level.
        xCall.Move(0, xLevel)
        Return xCall
    End Function

    'this code is used to combine all the calls in one section at one datum
    Private Function GetCombinedCalloustInSection(ByVal inDesig() As String, ByVal inDia() As Double, _
                ByVal inLevel() As Int32, ByVal inOrigins() As sPoint3D, ByVal inlocation As RebarLocations, _
                ByVal inBarDispTag As String) As sLineDotCalls
        ' Groups section bars by level number into one callout per level, for levels 1 to 25. Each
        ' callout has a two-point leader, followed by the bar points, and joined caption text. The
        ' leader starts one callout size past the rightmost bar and runs to the leftmost, at a
        ' height set from the lowest bar. Level 1 is raised by the Y offset, the level whose
        ' number equals the count of used levels sits half an offset below, and other levels sit
        ' level with the bars.
        Dim xNoLevels As Int32
        ' Index i holds a string such as "|2|5" listing the bar indices on level i. Levels above
        ' 25 are dropped.
        Dim xStrList(25) As String
        Dim xSepChar As Char
        Dim xI As Int32
        Dim xTxt As String
        Dim xPts As sPoints2D
        Dim xMinX As Double
        Dim xMaxX As Double
        Dim xMinY As Double
        Dim xLev As Int32
        Dim xPts1() As String
        Dim xDots As sLineDotCalls
        Dim xNo As Int32
        Dim xBarPt As sPoint3D
        Dim xCalLine As sLineDotCall
        Dim xXOff As Double
        Dim xYOff As Double
        Dim xZ As Double
        Dim xCalloutPts As sPoints2D
        Dim xJ As Int32
        Dim xK As Int32
        Dim xTol As Double

        ' The X offset is one callout size and the Y offset is three quarters of it. The Y
        ' offset's sign is then chosen so top callouts rise, bottom callouts fall and middle
        ' callouts stay at bar height.
        xXOff = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        xYOff = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits * 0.75

        xDots = New sLineDotCalls(0)

        Select Case inlocation
            Case RebarLocations.Bottom
                xYOff = -xYOff
            Case RebarLocations.Middle
                xYOff = 0
            Case RebarLocations.Top
                xYOff = xYOff
        End Select


        'now go through and make the list
        'the strings are separated by '|' characters
        'in xstrlist the zero item stores the no of actual levels
        xSepChar = "|"

        For xI = 1 To inDesig.GetUpperBound(0)
            xLev = inLevel(xI)
            If xLev <= 25 Then
                xStrList(xLev) = xStrList(xLev) & "|" & xI
            End If
        Next xI
        'now go through and make the call out line
        xMinX = 10000
        xMaxX = -10000
        xMinY = 10000
        xTxt = ""
        xPts = New sPoints2D
        'get no of levels
        For xI = 1 To 25
            ' The number of used levels decides which level takes the last-level leader position.
            ' It is compared with the level number itself, so with levels 1 and 3 in use, level 3
            ' falls to the default case.
            If xStrList(xI) <> "" Then xNoLevels += 1
        Next xI
        'now generate lines for each string and apply distinguishing number
        For xI = 1 To 25
            If xStrList(xI) <> "" Then
                xMinX = 10000
                xMaxX = -10000
                xMinY = 10000
                xTxt = ""
                'now generate the call strings
                xPts1 = xStrList(xI).Split(xSepChar)
                ' The leading "|" makes element 0 empty, so the upper bound is the bar count.
                ' Example: "|2|5" splits into "", "2" and "5", giving xNo = 2.
                xNo = xPts1.GetUpperBound(0)
                xPts = New sPoints2D(xNo)
                For xJ = 1 To xNo
                    ' Each bar index text is turned into an integer and used to look up the bar's
                    ' origin and designation in the input arrays.
                    xK = xPts1(xJ)
                    xBarPt = inOrigins(xK)
                    xMinX = System.Math.Min(xMinX, xBarPt.X)
                    xMaxX = System.Math.Max(xMaxX, xBarPt.X)
                    xMinY = System.Math.Min(xMinY, xBarPt.Y)
                    xTxt &= "|" & inDesig(xK)
                    xPts(xJ) = New sPoint2D(xBarPt.X, xBarPt.Y)
                    ' The dots are drawn 20 percent larger than the bar diameter.
                    xPts.Points(xJ).Dia = inDia(xK) * 1.2 '20 percent larger for clarity
                    xPts.Points(xJ).DispTag = inBarDispTag
                Next xJ
                'no sort them by the x coordinate
                xPts.SortByCordinate("X", False)
                '----------------------------------------------------------------------------------
                'generate the call out and distinguishing line
                'without distinguishing lines
                '----------------------------------------------------------------------------------
                xCalloutPts = New sPoints2D(4)
                ' Example: with two levels in use and a lowest bar Y of 0, level 1's leader sits
                ' at +Y offset and level 2's sits at −0.5 × Y offset.
                Select Case xI
                    Case 1 'first call then the distance should be maximum value
                        xCalloutPts(1) = New sPoint2D(xMaxX + xXOff, xMinY + xYOff)
                        xCalloutPts(2) = New sPoint2D(xMinX, xMinY + xYOff)
                    Case Is = xNoLevels 'last call then the distance should be  value
                        xCalloutPts(1) = New sPoint2D(xMaxX + xXOff, xMinY - 0.5 * xYOff)
                        xCalloutPts(2) = New sPoint2D(xMinX, xMinY - 0.5 * xYOff)
                    Case Else
                        xCalloutPts(1) = New sPoint2D(xMaxX + xXOff, xMinY)
                        xCalloutPts(2) = New sPoint2D(xMinX, xMinY)
                End Select

                If xNo > 0 Then
                    ' ReDim Preserve keeps the two leader points and makes room for the bar points
                    ' after them. The sPoints2D was created with 4 slots, and this resizes it to
                    ' exactly xNo + 2.
                    ReDim Preserve xCalloutPts.Points(xNo + 2)
                    For xJ = 1 To xNo
                        xCalloutPts.Points(xJ + 2) = xPts(xJ)
                    Next xJ
                End If

                'create the call out
                xTxt = cAppDet.CombineBarCaptions(xTxt, "|", "+")
                ' CombineBarCaptions joins the "|"-separated designations with "+" to form one
                ' caption. Each callout is tagged as a beam callout and carries its bar points as
                ' dots.
                xCalLine = New sLineDotCall(New sCallOut2D(xTxt, xCalloutPts) With {.DisplayTag = RCDetViewItems.RebarBeamCall.ToString}, xPts)
                xDots.Add(xCalLine)
            End If
        Next xI

        Return xDots
    End Function

    ''' <summary>
    ''' Writes a node holding the name, the top profile and then the bottom profile. ReadFromXML
    ''' relies on this order. Widths, depth, covers, levels and the centreline are not part of the
    ''' node.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Int32) As Boolean
        Dim xFile As cXMLFile
        xFile = inFile

        ' A rib with no tag set is saved under "DetailTrapezoid". That becomes its tag, which is
        ' also the closing tag the reader looks for.
        If Me.XMLTag = "" Then Me.XMLTag = "DetailTrapezoid"

        xFile.WriteNodeStart(Me.XMLTag, inTabs)

        'now its name 
        xFile.WriteValueLine("IDName", Me.IDName, inTabs + 1)

        'write the profiles
        Me.TopAstProf.WriteToXML(inFile, inTabs + 1)
        Me.BotAstProf.WriteToXML(inFile, inTabs + 1)
        '---------------------
        xFile.WriteNodeEnd(Me.XMLTag, inTabs)
        xFile = Nothing
    End Function


    ''' <summary>
    ''' Reads lines until end of file, the given end tag, or the closing tag for XMLTag. With Option
    ''' Compare Text in force, Select Case matches tag names without regard to case. The first
    ''' SDAstProfile node goes to the top profile, and every later one goes to the bottom profile.
    ''' The method changes this structure in place, so the caller's variable holds the result.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim xText As String
        Dim xEndTag As String
        Dim xProfNo As Int32
        'to read the astprofs

        Do Until inFile.EOF
            inFile.ReadNextLine()
            xText = inFile.TagText
            Select Case xText
                Case "IDName"
                    Me.IDName = inFile.ValString
                ' The count only goes up for profile nodes, so their order in the file decides
                ' which face each one fills.
                Case "SDAstProfile"
                    xProfNo += 1
                    If xProfNo = 1 Then
                        Me.TopAstProf.ReadFromXML(inFile, inFile.TagTextEnd)
                    Else
                        Me.BotAstProf.ReadFromXML(inFile, inFile.TagTextEnd)
                    End If
                Case inEndTag
                    Exit Do
                Case "/" & Me.XMLTag
                    Exit Do
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Each profile's synchronising with the previous object works on its peaks. Both faces are
    ''' handed inPrev.AstProf, the profile held by the previous sDetailTrapezoid.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As sDetailTrapezoid) As FunctionResponse
        'check the peaks
        'ends must match
        'just to make sure , then extract from the old object
        Me.TopAstProf.SynchoriseWithPrevious(inPrev.AstProf)
        Me.BotAstProf.SynchoriseWithPrevious(inPrev.AstProf)
    End Function

End Structure

Option Compare Text
#Region " General Rebar Structures and Classes "
'=============================================================================
'Structure sDetailRegionMat
'
'Revision    Date            Comments
'   0       18-Feb-2008    created
'
'=============================================================================
Partial Public Structure sDetailRegionMat
	Implements IComparable
    ''' <summary>
    ''' Holds one rebar strip of a slab: its centre line and outline, the top and bottom surface
    ''' polygons cut into trapezoids, the steel profiles for each surface, and the supports and
    ''' spans found along the strip.
    ''' </summary>
    Public IDName As String
    Public Caption As String
	Public DetObj As cDetObjectSlab				'reference back to slab
	Public CLOrginal As sLine2D                 'original centerline of zone
	Public CLine As sLine2D						'center line of the region - resolved
	Public OLine As sPolygon2D					'outline boundary the region
    Public SlabPart As sSDSlabPortion
    Public Cols As sSDRCColumns                 'supports for the strip

	Public TopProf As sSDAstProfile				'top provided profile 
	Public BotProf As sSDAstProfile				'bot provided profile
	Public TopPgs As sPolygons2D				'top polygons of surfaces for region
	Public BotPgs As sPolygons2D				'bot surface polygons for region
	Public TopQuads As sDetailTrapezoids		'top quad trapezoids for peeks
	Public BotQuads As sDetailTrapezoids		'bot quad trapezoids for peaks

    Public RegionType As SlabRegionTypes		'colstrip or midstrip
    Public LayerID As RebarStripLayerTypes		'layer 1 or 2
    Public Supports As sSDBeamSupports          'supports for the span
    Public Spans As sSDBeamSpans                'spans for flexure rebar
    Public StripModelID As Integer
    Public SegmentID As Integer
    Public StripID As Integer
    Public XMLTag As String


	''' <summary>
	''' Move and Rotate shift the centre line, outline, surface polygons, columns and slab portion,
	''' but not CLOrginal or the quads, which keep their previous coordinates.
	''' </summary>
	Public Sub Move(ByVal Dx As Double, ByVal Dy As Double)
		'called to move an item
		CLine.Move(Dx, Dy)
		OLine.Move(Dx, Dy)
		TopPgs.Move(Dx, Dy)
		BotPgs.Move(Dx, Dy)
        Cols.Move(Dx, Dy)
        SlabPart.Move(Dx, Dy)
    End Sub
	Public Sub Rotate(ByVal Rz As Double)
		'called to rotate an item
		'******************************************************************
		'**** Not like others --- checking here if anything to rotate - 
		'******************************************************************
		If Rz <> 0 Then
			CLine.Rotate(Rz)
			OLine.Rotate(Rz)
			TopPgs.Rotate(Rz)
			BotPgs.Rotate(Rz)
            Cols.Rotate(Rz)
            SlabPart.Rotate(Rz)
        End If
    End Sub

#Region " Functions to Create the Rebar "
	Public Function GenerateDetQuads( _
	ByVal inMinW As Double, _
	ByVal inMinH As Double, _
	ByVal inCovT As Double, _
	ByVal inCovB As Double, _
	ByVal inZPlanes() As sObjectsAtZPlane _
	) As FunctionResponse
		'creates, sizes and assigns the Providedprofile
		Dim aZPlanes As New sObjectsAtZPlanes
        Dim i As Integer
        Dim index As Integer
        Dim qBounds As sBounds2D
        Dim d0 As Double
        Dim dd As Double
        Dim aDQ As sDetailTrapezoid

		aZPlanes.Items = inZPlanes
		' dd is three bottom covers, so a cover of 1.5 gives 4.5. For a bottom quad, a highest
		' plane more than dd above the quad level marks the edge QuadBelow rather than Expand or
		' QuadAbove.
		dd = inCovB * 3

		'this code assumes all regions are just trapezoids
		'assign the trapezoids for top pgs
		i = TopPgs.Count
		' Items is sized to the polygon count up front with slot 0 unused, then trimmed by ReDim
		' Preserve to the number of quads actually kept.
		ReDim TopQuads.Items(i)
		index = 0
		' d0 is the probe distance passed to ExpandShrink at both ends of the centre line: +d0 for
		' the connection check and -d0 for the slab thickness check.
		d0 = 24
		For j As Integer = 1 To i
			qBounds = TopPgs.Items(j).GetBounds

			' Both tests are strict, so a polygon exactly at the minimum width or height is
			' dropped.
			If qBounds.Width > inMinW And qBounds.Height > inMinH Then
				'create the trapezoid
                index += 1
                ' Format "00#" pads the running number to three digits, e.g. Top007; from 1000 on
                ' the name just grows.
                TopQuads(index) = New sDetailTrapezoid("Top" & Format(index, "00#"), TopPgs.Items(j), qBounds, SurfaceLocations.Top, LayerID, inCovT, inCovB)
				' The top offset is the negated top cover and the bottom offset the positive
				' bottom cover, so the two move in opposite directions from their surfaces.
				TopQuads.Items(index).BarOffset = -inCovT

				'get the parent slab for the top trapezoid
                Dim depIndex As Integer = CInt(TopPgs.Items(j).ParentID.Substring(1))
                TopQuads.Items(index).SlabZLevel = Me.SlabPart.Slabs(depIndex).OffsetZ
                TopQuads.Items(index).CombineCalls = True

				'analyze and set the connections
				'go thru quad and modify base levels

                'Check at START of Trapezoid
                aDQ = Me.TopQuads(index)
                With aDQ
                    Dim Pg1 As sLine2D = .CLine
                    Pg1.ExpandShrink(d0, d0, False)

                    Dim tZ As Double = TopQuads.Items(index).Quad.LevelZ
                    Dim wHi As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt1)    'ENH
                    Dim wLo As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt1)
                    Dim wHi2 As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt2)  'ENH
                    Dim wLo2 As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt2)
                    ' Levels at or beyond plus or minus Single.MaxValue are treated as no plane at
                    ' the probe point; only then is the point tested for an opening.
                    If (wHi > -Single.MaxValue And wLo < Single.MaxValue) Then
                        ' Top quads compare against the highest plane. Level with it gives
                        ' QuadSame; inside the range but lower, or above every plane, gives Expand
                        ' when the parent slab is offset by more than 1 from zero, otherwise
                        ' QuadAbove or QuadBelow. A quad below every plane keeps the edge type it
                        ' was constructed with.
                        If tZ <= wHi And tZ >= wLo Then
                            If IsEqual(tZ, wHi) Then
                                TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadSame
                            ElseIf Math.Abs(TopQuads.Items(index).SlabZLevel) > 1 Then
                                TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Expand
                            Else
                                TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadAbove
                            End If
                        Else
                            If wHi < tZ Then
                                If Math.Abs(TopQuads.Items(index).SlabZLevel) > 1 Then
                                    TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Expand
                                Else
                                    TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadBelow
                                End If
                            End If
                        End If
                    Else
                        If aZPlanes.CheckPointInOpening(Pg1.Pt1) Then
                            TopQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Opening
                        End If
                    End If

                    'repeat for the end
                    If (wHi2 > -Single.MaxValue And wLo2 < Single.MaxValue) Then
                        If tZ <= wHi2 And tZ >= wLo2 Then
                            If IsEqual(tZ, wHi2) Then
                                TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadSame
                            ElseIf Math.Abs(TopQuads.Items(index).SlabZLevel) > 1 Then
                                TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Expand
                            Else
                                TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                            End If
                        Else
                            If wHi2 < tZ Then
                                If Math.Abs(TopQuads.Items(index).SlabZLevel) > 1 Then
                                    TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Expand
                                Else
                                    TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadBelow
                                End If
                            End If
                        End If
                    Else
                        If aZPlanes.CheckPointInOpening(Pg1.Pt2) Then
                            TopQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Opening
                        End If
                    End If

                End With

                'set the slabt Values
                aDQ = Me.TopQuads(index)
                With aDQ
                    Dim Pg1 As sLine2D = .CLine
                    Pg1.ExpandShrink(-d0, -d0, False)
                    Dim tZ As Double = TopQuads.Items(index).Quad.LevelZ
                    Dim wHi As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt1)
                    Dim wHi2 As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt2)
                    ' Thickness is only set when both ends find a plane; otherwise SlabTStart and
                    ' SlabTEnd keep their earlier values. Top thickness runs down from the quad
                    ' level to the lowest plane, so tZ 0 and a lowest plane at -8 give 8.
                    If wHi < Single.MaxValue And wHi2 < Single.MaxValue Then
                        TopQuads.Items(index).SlabTStart = tZ - wHi
                        TopQuads.Items(index).SlabTEnd = tZ - wHi2
                    End If
                End With


			End If

		Next j
		'****************************************************************************************
		'**** ReSIZE 
		'****************************************************************************************
        ReDim Preserve TopQuads.Items(index)

		'assign the trapezoids for bot pgs
        i = BotPgs.Count
        ReDim BotQuads.Items(i)
		index = 0
		For j As Integer = 1 To i
            qBounds = BotPgs.Items(j).GetBounds
			If qBounds.Width > inMinW And qBounds.Height > inMinH Then
				'create the trapezoid
				index += 1
                BotQuads(index) = New sDetailTrapezoid("Bot" & Format(index, "00#"), BotPgs.Items(j), qBounds, SurfaceLocations.Bottom, LayerID, inCovT, inCovB)
                BotQuads.Items(index).BarOffset = inCovB
				
				'get the parent slab for the bot trapezoid
                Dim depIndex As Integer = CInt(BotPgs.Items(j).ParentID.Substring(1))
                BotQuads.Items(index).SlabZLevel = SlabPart.Slabs(depIndex).OffsetZ
                BotQuads.Items(index).CombineCalls = True

				'analyze and set the connections
                aDQ = Me.BotQuads(index)
                With aDQ
                    Dim Pg1 As sLine2D = .CLine
                    Pg1.ExpandShrink(d0, d0, False)
                    Dim tZ As Double = BotQuads.Items(index).Quad.LevelZ
                    Dim wHi As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt1)    'ENH
                    Dim wLo As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt1)
                    Dim wHi2 As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt2)  'ENH
                    Dim wLo2 As Double = aZPlanes.FindLowestZPlaneLevelForPoint(Pg1.Pt2)
                    If (wHi > -Single.MaxValue And wLo < Single.MaxValue) Then
                        ' Bottom quads compare against the lowest plane instead, and a quad below
                        ' every plane gets Expand or QuadAbove. A quad above every plane keeps the
                        ' edge type it was constructed with.
                        If tZ <= wHi And tZ >= wLo Then
                            If IsEqual(tZ, wLo) Then
                                BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadSame
                            ElseIf wHi - tZ > dd Then
                                BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadBelow
                            ElseIf Math.Abs(BotQuads.Items(index).SlabZLevel) > 1 Then
                                BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Expand
                            Else
                                BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadAbove
                            End If
                        Else
                            If wLo > tZ Then
                                If Math.Abs(BotQuads.Items(index).SlabZLevel) > 1 Then
                                    BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Expand
                                Else
                                    BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.QuadAbove
                                End If
                            End If
                        End If
                    Else
                        If aZPlanes.CheckPointInOpening(Pg1.Pt1) Then
                            BotQuads.Items(index).ContAtStart = DetQuadEdgeTypes.Opening
                        End If
                    End If

                    'repeat for the end
                    If (wHi2 > -Single.MaxValue And wLo2 < Single.MaxValue) Then
                        If tZ <= wHi2 And tZ >= wLo2 Then
                            If IsEqual(tZ, wLo2) Then
                                BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadSame
                            ElseIf wHi2 - tZ > dd Then
                                BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadBelow
                            ElseIf Math.Abs(BotQuads.Items(index).SlabZLevel) > 1 Then
                                BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Expand
                            Else
                                BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                            End If
                        Else
                            If wLo2 > tZ Then
                                If Math.Abs(BotQuads.Items(index).SlabZLevel) > 1 Then
                                    BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Expand
                                Else
                                    BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.QuadAbove
                                End If
                            End If
                        End If
                    Else
                        If aZPlanes.CheckPointInOpening(Pg1.Pt2) Then
                            BotQuads.Items(index).ContAtEnd = DetQuadEdgeTypes.Opening
                        End If
                    End If


                End With

				'set the slabt Values
                aDQ = Me.BotQuads(index)
                With aDQ
                    Dim Pg1 As sLine2D = .CLine
                    Pg1.ExpandShrink(-d0, -d0, False)
                    Dim tZ As Double = BotQuads.Items(index).Quad.LevelZ
                    Dim wHi As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt1)
                    Dim wHi2 As Double = aZPlanes.FindHeighestZPlaneLevelForPoint(Pg1.Pt2)
                    ' Bottom thickness runs up from the quad level to the highest plane, so tZ -8
                    ' and a highest plane at 0 give 8.
                    If wHi > -Single.MaxValue And wHi2 > -Single.MaxValue Then
                        BotQuads.Items(index).SlabTStart = wHi - tZ
                        BotQuads.Items(index).SlabTEnd = wHi2 - tZ
                    End If
                End With

			End If

		Next j
		'****************************************************************************************
		'**** ReSIZE 
		'****************************************************************************************
        ReDim Preserve BotQuads.Items(index)

    End Function
	''' <summary>
	''' Order matters: spans must exist before the span lookups read them, and each quad's profile
	''' must be extracted before its bars are distributed.
	''' </summary>
	Public Function GenerateRebars() As FunctionResponse
		'evaluates all the data structres and creates valid rebar fip
        DetermineSpansAndSupports()
		DetermineRegionType()
		GenerateTopAstPeaks()
		GenerateBotAstPeaks()
		GenerateAstProfilesForQuads()
		DistributeRebarExtsIntoQuads()
	End Function
	Private Function DetermineSpansAndSupports() As Boolean
		Dim IsOK As Boolean

		Supports = Cols.GetSupportsAlongLine(CLine)

        Dim dLength As Double = Me.CLine.Length
        Dim botDists() As Double = BotProf.GetHighDistances(10, DetObj.DetailingTol.SuppDistTol)
        Dim topDists() As Double = TopProf.GetHighDistances(10, DetObj.DetailingTol.SuppDistTol)
        ' Extra supports come from the bottom profile's high points.
        Supports.CheckAndAdditionalLines(botDists, DetObj.DetailingTol.SuppDistTol)

        ' Supports are sorted before overlaps are combined and end supports added, and spans are
        ' built from the final list.
        Supports.Sort()
        Supports.CombineOverlapingSupports(DetObj.DetailingTol.SuppDistTol)
        ' End supports use half the support distance tolerance.
        Supports.CheckAndAddEndSupportsForStrips(DetObj.DetailingTol.SuppDistTol / 2, dLength)
        Spans = Supports.GenerateSpans

        Dim n As Integer = Spans.Count
        Dim midDist As Double
        For i As Integer = 1 To n
            midDist = Spans.Items(i).MidSpanDist
        Next i
        Return IsOK

	End Function


    ''' <summary>
    ''' Top peaks of the strip profile, one per support (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateTopAstPeaks() As sSDAstPeaks
        Return GetStripTopAstPeaks(Me.TopProf, Me.Supports, Me.Spans, Me.DetObj.DetailingTol.Rebars.AstValTol)
    End Function

    ''' <summary>
    ''' Bottom peaks of the strip profile, one per span (see mStripAstPeaks).
    ''' </summary>
    Private Function GenerateBotAstPeaks() As sSDAstPeaks
        Return GetStripBotAstPeaks(Me.BotProf, Me.Supports, Me.Spans, Me.DetObj.DetailingTol.Rebars.AstValTol)
    End Function

	Private Sub DetermineRegionType()
		'based on number and types of contentns - determine colstrip or midstrip
		'crude implementation --- check for columns within the line
		Dim num As Integer = Cols.Count
		' Any column on the strip makes it a column strip; none makes it a middle strip.
		If num > 0 Then
			Me.RegionType = SlabRegionTypes.ColStrip
		Else
			Me.RegionType = SlabRegionTypes.MidStrip
		End If
	End Sub
	''' <summary>
	''' Top peaks sit between spans: with n spans there are n + 1 peaks, peak k lying between span k
	''' - 1 and span k. End peaks take their one adjacent span and interior peaks the longer
	''' neighbour, e.g. spans of 20 and 25 give 25 for peak 2. An ID above n + 1 falls through and
	''' returns 0.
	''' </summary>
	Private Function GetSpanLengthForTopPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
		Dim n As Integer = Me.Spans.Count
		If inPeakID - 1 <= n Then
			If inPeakID = 1 Then
				If inUseClearL Then
					GetSpanLengthForTopPeakID = Me.Spans(1).ClearLength
				Else
					GetSpanLengthForTopPeakID = Me.Spans(1).Length
				End If
			ElseIf inPeakID = n + 1 Then
				If inUseClearL Then
					GetSpanLengthForTopPeakID = Me.Spans(n).ClearLength
				Else
					GetSpanLengthForTopPeakID = Me.Spans(n).Length
				End If
			Else
				If inUseClearL Then
					GetSpanLengthForTopPeakID = Math.Max(Me.Spans(inPeakID - 1).ClearLength, Me.Spans(inPeakID).ClearLength)
				Else
					GetSpanLengthForTopPeakID = Math.Max(Me.Spans(inPeakID - 1).Length, Me.Spans(inPeakID).Length)
				End If
			End If
		End If

	End Function
	''' <summary>
	''' Bottom peak k maps straight to span k; an ID above the span count returns 0.
	''' </summary>
	Private Function GetSpanLengthForBotPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
		Dim n As Integer = Me.Spans.Count
		If inPeakID <= n Then
			If inUseClearL Then
				GetSpanLengthForBotPeakID = Me.Spans(inPeakID).ClearLength
			Else
				GetSpanLengthForBotPeakID = Me.Spans(inPeakID).Length
			End If
		End If

	End Function
	Private Function DistributeRebarExtsIntoQuads() As FunctionResponse
        Dim i As Integer

        ' Each quad gets the slab reference before its own GenerateRebars runs.
        i = Me.TopQuads.Count
        For j As Integer = 1 To i
            TopQuads.Items(j).DetObj = DetObj
            TopQuads(j).GenerateRebars()
        Next j

		'do same for botQuads
        i = Me.BotQuads.Count
        For j As Integer = 1 To i
            BotQuads.Items(j).DetObj = DetObj
            BotQuads(j).GenerateRebars()
        Next j

	End Function
	Private Function GenerateAstProfilesForQuads() As FunctionResponse
		'take the existing profiles - break them into quads
        Dim numb As Integer
        ' Quarter of the support distance tolerance, e.g. 24 gives 6, passed as the minimum peak
        ' length when peaks are extracted.
        Dim minProfLen As Double = DetObj.DetailingTol.SuppDistTol / 4

        'first do top quad

        numb = TopQuads.Count
        For i As Integer = 1 To numb
            Dim d0 As Double = TopQuads(i).Bounds.MinX
            Dim dD As Double = TopQuads(i).Bounds.MaxX

            'get new points and peaks
            TopQuads.Items(i).AstProf.Points = TopProf.ExtractProfilePoints(d0, dD)
            ' Points go in before any synthetic peak is built, because GetMaxReqAstForDistRange
            ' and GetDistForReqAst read the quad's own profile.
            TopQuads.Items(i).AstProf.Peaks = TopProf.ExtractProfilePeaks(d0, dD, minProfLen)

            Dim n As Integer = TopQuads.Items(i).AstProf.Peaks.Count   'should always have at least 1 profile peak
            ' With no peak in range, one peak spanning the whole quad is built at the largest
            ' required steel inside it.
            If n = 0 Then
                'there are no peaks --- build one
                n = 1       'there should always be 1
                ReDim TopQuads.Items(i).AstProf.Peaks.Items(n)
                TopQuads.Items(i).AstProf.Peaks.Items(n).High.Req = TopQuads.Items(i).AstProf.GetMaxReqAstForDistRange(d0, dD)
                TopQuads.Items(i).AstProf.Peaks.Items(n).High.Dist = TopQuads.Items(i).AstProf.GetDistForReqAst(d0, dD, TopQuads.Items(i).AstProf.Peaks.Items(n).High.Req, DetObj.DetailingTol.Rebars.AstValTol)
                TopQuads.Items(i).AstProf.Peaks.Items(n).AtStart.Dist = TopQuads.Items(i).Bounds.MinX
                TopQuads.Items(i).AstProf.Peaks.Items(n).AtEnd.Dist = TopQuads.Items(i).Bounds.MaxX

                'it can happen if at a midstrip with a supported peak to left side -- just checking at first and last points for bad data
                'which will make the quad smaller than the peak does
                If TopQuads.Items(i).AstProf.Peaks.Items(n).High.Dist < d0 Then
                    TopQuads.Items(i).AstProf.Peaks.Items(n).High.Dist = d0
                End If
            End If
        Next i
        '=================================================================================================
        'now PHASE 2 - scale the provided rebar to account for contributions from other strips --------------
        '=================================================================================================
        For i As Integer = 1 To numb
            Dim numbPts As Integer = TopQuads(i).AstProf.Points.GetUpperBound(0)
            For j As Integer = 1 To numbPts
                Dim d0 As Double = TopQuads.Items(i).AstProf.Points(j).Dist
                ' Top points scale by the quad width at each point's distance, bottom points by
                ' the quad's full bounds height, both against the summed quad height at that
                ' station.
                Dim topWi As Double = TopQuads.Items(i).GetWidthAtDist(d0)
                Dim effLyRatio As Double = Me.ComputeEffectiveQuadLyRatio(d0, topWi, SurfaceLocations.Top)
                TopQuads(i).AstProf.Points(j).Scale(effLyRatio)
            Next j

        Next i

        'do same for bot SET of quads
        numb = BotQuads.Count
        For i As Integer = 1 To numb
            Dim d0 As Double = BotQuads(i).Bounds.MinX
            Dim dD As Double = BotQuads(i).Bounds.MaxX

            'get new points and peaks
            BotQuads.Items(i).AstProf.Points = BotProf.ExtractProfilePoints(d0, dD)
            BotQuads.Items(i).AstProf.Peaks = BotProf.ExtractProfilePeaks(d0, dD, minProfLen)

            Dim n As Integer = BotQuads.Items(i).AstProf.Peaks.Count   'should always have at least 1 profile peak
            If n = 0 Then
                'there are no peaks --- build one
                n = 1       'there should always be 1
                ReDim BotQuads.Items(i).AstProf.Peaks.Items(n)
                BotQuads.Items(i).AstProf.Peaks.Items(n).High.Req = BotQuads.Items(i).AstProf.GetMaxReqAstForDistRange(d0, dD)
                BotQuads.Items(i).AstProf.Peaks.Items(n).High.Dist = BotQuads.Items(i).AstProf.GetDistForReqAst(d0, dD, BotQuads.Items(i).AstProf.Peaks.Items(n).High.Req, DetObj.DetailingTol.Rebars.AstValTol)
                BotQuads.Items(i).AstProf.Peaks.Items(n).AtStart.Dist = BotQuads.Items(i).Bounds.MinX
                BotQuads.Items(i).AstProf.Peaks.Items(n).AtEnd.Dist = BotQuads.Items(i).Bounds.MaxX

                'as above -it can happen if at a midstrip with a supported peak to left side -- just checking at first and last points for bad data
                'which will make the quad smaller than the peak does
                If BotQuads.Items(i).AstProf.Peaks.Items(n).High.Dist < d0 Then
                    BotQuads.Items(i).AstProf.Peaks.Items(n).High.Dist = d0
                End If
            End If
        Next i

        '=================================================================================================
        'now PHASE #2 - scale the BOT provided rebar to account for contributions from other strips --------------
        '=================================================================================================
        For i As Integer = 1 To numb
            Dim nPts As Integer = BotQuads(i).AstProf.Points.GetUpperBound(0)
            For j As Integer = 1 To nPts
                Dim d0 As Double = BotQuads.Items(i).AstProf.Points(j).Dist
                Dim effLyRatio As Double = Me.ComputeEffectiveQuadLyRatio(d0, BotQuads.Items(i).Bounds.Height, SurfaceLocations.Bottom)
                BotQuads(i).AstProf.Points(j).Scale(effLyRatio)
            Next j
        Next i

    End Function
    Private Function ComputeEffectiveQuadLyRatio(ByVal inX As Double, ByVal inWi As Double, ByVal inLoc As SurfaceLocations) As Double
        'determines the effective amount of deck depth to use for a provided rebar caluclation.
        'ASSUMES have coordinates reversed top and height if at bottom surface

        'get all the vertical line lengths.. and add them up
        Dim Ly As Double = ComputeEffectiveLyOfQuads(inX, inLoc)
        ' Ly is the summed quad height at this station; at 12 or less the ratio is 0, so every
        ' profile point there is scaled to nothing.
        If Ly > 12 Then
            'get the value of boundary for PerP - use this call for now later can make a special call
            Dim line1 As New sLine2D(inX, -10000, inX, 10000)
            Dim lns As sLines2D = OLine.ClipLine(line1)
            'Ensure that we do not see two "nearby" sections (flanged sections) in a single slab
            If lns.Count > 0 Then
                Dim dp As Double = lns(1).Length
                ' Example: inWi 10, dp 2, Ly 40 gives 0.5. The result is capped at 1.
                ComputeEffectiveQuadLyRatio = Math.Min(inWi * dp / Ly, 1)
            Else
                ComputeEffectiveQuadLyRatio = Math.Min(inWi / Ly, 1)	 'realy should not happen
            End If
        Else
            'hacky - assume Ly is as small as it will get
            Return 0
        End If


    End Function
    ''' <summary>
    ''' Returns 0 when no quad covers inX.
    ''' </summary>
    Private Function ComputeEffectiveLyOfQuads(ByVal inX As Double, ByVal inLoc As SurfaceLocations) As Double
        'Essentially sums up the height of all Trap (units of "height" here are the non-horizontal direction)
        'ASSUMES have coordinates reversed top and height if at bottom surface

        Dim numb As Integer
        If inLoc = SurfaceLocations.Top Then
            numb = TopQuads.Count
            For i As Integer = 1 To numb
                Dim aDQ As sDetailTrapezoid = TopQuads(i)
                Dim tQb As sBounds2D = aDQ.Bounds
                ' Bounds are inclusive, so at an x shared by two adjacent quads both heights are
                ' added.
                If inX >= tQb.MinX And inX <= tQb.MaxX Then
                    'found one that is partly or all above the x-station
                    ComputeEffectiveLyOfQuads += tQb.Height()
                End If
            Next i
        Else
            numb = BotQuads.Count
            For i As Integer = 1 To numb
                Dim aDQ As sDetailTrapezoid = BotQuads(i)
                Dim tQb As sBounds2D = aDQ.Bounds
                If inX >= tQb.MinX And inX <= tQb.MaxX Then
                    'found one that is partly or all above the x-station
                    ComputeEffectiveLyOfQuads += tQb.Height()
                End If
            Next i
        End If
        Return ComputeEffectiveLyOfQuads
    End Function
    Public Function UpdateProvidedProfile() As FunctionResponse
        'sets the prvided rebar values into the provided rebar profiles
        Dim tol As Double = 6

        'now do the blockouts intersect the top rebar
        If Me.TopProf.Points IsNot Nothing Then
            'need to evaluate with bubbles
            Dim m As Integer = Me.TopProf.Points.GetUpperBound(0)
            Dim n As Integer = Me.TopQuads.Count
            For i As Integer = 1 To m
                Dim d0 As Double = Me.TopProf.Points(i).Dist
                ' Prov is rebuilt from zero on each call and summed over every quad, peak and bar
                ' extent, so bar sets from overlapping quads add together at the same point.
                Me.TopProf.Points(i).Prov = 0
                For j As Integer = 1 To n
                    Dim o As Integer = TopQuads(j).AstProf.Peaks.Count
                    For k As Integer = 1 To o
                        Dim p As Integer = TopQuads(j).AstProf.Peaks(k).BarExts.Count
                        For l As Integer = 1 To p
                            Dim tR As sRebarExtentStrip = TopQuads(j).AstProf.Peaks(k).BarExts(l)
                            If tR.BarDesig <> "" Then
                                'get the is of the rebar
                                Dim tAst As Double = RebarSet.Area(tR.BarDesig)

                                'get coords of the extents
                                Dim d1 As Double = tR.Bar1X1 + TopQuads(j).CLine.Pt1.X     'x start of bar1
                                Dim d2 As Double = tR.Bar1X2 + TopQuads(j).CLine.Pt1.X     'x end of bar1
                                Dim d3 As Double = tR.Bar2X1 + TopQuads(j).CLine.Pt1.X     'x start of bar2
                                Dim d4 As Double = tR.Bar2X2 + TopQuads(j).CLine.Pt1.X     'x end of bar2
                                'this code allows 1 or 2 mat of bars to overlay one rebar set
                                If tR.NumbBars1 > 0 Then
                                    Dim dA1 As Double = tAst * tR.NumbBars1
                                    ' A bar set counts at this point when it starts no more than
                                    ' tol past d0 and ends no more than tol before it; the four
                                    ' clauses reduce to that. With tol 6 and a bar from 100 to
                                    ' 200, points from 94 to 206 pick it up.
                                    If (Math.Abs(d1 - d0) <= tol And Math.Abs(d2 - d0) <= tol) Or _
                                    (Math.Abs(d1 - d0) <= tol And d2 >= d0) Or _
                                    (d1 <= d0 And Math.Abs(d2 - d0) <= tol) Or _
                                    (d1 <= d0 And d2 >= d0) Then TopProf.Points(i).Prov += dA1
                                End If
                                'second profile - I guess there an not be a second if there were not a first?
                                If tR.NumbBars2 > 0 Then
                                    Dim dA2 As Double = tAst * tR.NumbBars2
                                    If (Math.Abs(d3 - d0) <= tol And Math.Abs(d4 - d0) <= tol) Or _
                                        (Math.Abs(d3 - d0) <= tol And d4 >= d0) Or _
                                        (d3 <= d0 And Math.Abs(d4 - d0) <= tol) Or _
                                        (d3 <= d0 And d4 >= d0) Then TopProf.Points(i).Prov += dA2
                                End If
                            End If
                        Next l
                    Next k
                Next j
            Next i
        End If

        'now do the blockouts intersect the bot rebar
        If Me.BotProf.Points IsNot Nothing Then
            'need to evaluate with bubbles
            Dim m As Integer = Me.BotProf.Points.GetUpperBound(0)
            Dim n As Integer = Me.BotQuads.Count
            For i As Integer = 1 To m
                Dim d0 As Double = BotProf.Points(i).Dist
                Me.BotProf.Points(i).Prov = 0
                'now cycle thru reinforcing
                For j As Integer = 1 To n
                    Dim o As Integer = Me.BotQuads(j).AstProf.Peaks.Count
                    For k As Integer = 1 To o
                        Dim p As Integer = Me.BotQuads(j).AstProf.Peaks(k).BarExts.Count
                        For l As Integer = 1 To p
                            Dim tR As sRebarExtentStrip = Me.BotQuads(j).AstProf.Peaks(k).BarExts(l)
                            Dim tAst As Double = 0
                            If tR.BarDesig <> "" Then
                                'get the is of the rebar
                                tAst = RebarSet.Area(tR.BarDesig)

                                'get coords of the extents
                                Dim d1 As Double = tR.Bar1X1 + BotQuads(j).CLine.Pt1.X     'x start of bar1
                                Dim d2 As Double = tR.Bar1X2 + BotQuads(j).CLine.Pt1.X     'x end of bar1
                                Dim d3 As Double = tR.Bar2X1 + BotQuads(j).CLine.Pt1.X     'x start of bar2
                                Dim d4 As Double = tR.Bar2X2 + BotQuads(j).CLine.Pt1.X     'x end of bar2

                                'this code allows 1 or 2 mat of bars to overlay one rebar set
                                If tR.NumbBars1 > 0 Then
                                    Dim dA3 As Double = tAst * tR.NumbBars1
                                    If (Math.Abs(d1 - d0) <= tol And Math.Abs(d2 - d0) <= tol) Or _
                                        (Math.Abs(d1 - d0) <= tol And d2 >= d0) Or _
                                        (d1 <= d0 And Math.Abs(d2 - d0) <= tol) Or _
                                        (d1 <= d0 And d2 >= d0) Then BotProf.Points(i).Prov += dA3
                                End If
                                'second profile - I guess there can not be a second if there were not a first?
                                If tR.NumbBars2 > 0 Then
                                    Dim dA4 As Double = tAst * tR.NumbBars2
                                    If (Math.Abs(d3 - d0) <= tol And Math.Abs(d4 - d0) <= tol) Or _
                                            (Math.Abs(d3 - d0) <= tol And d4 >= d0) Or _
                                            (d3 <= d0 And Math.Abs(d4 - d0) <= tol) Or _
                                            (d3 <= d0 And d4 >= d0) Then BotProf.Points(i).Prov += dA4
                                End If
                            End If
                        Next l
                    Next k
                Next j
            Next i
        End If


        Return FunctionResponse.OK
    End Function

#End Region

	Public Function WriteToXML( _
	ByRef inFile As cXMLFile, _
	ByVal inTabs As Integer _
	) As Boolean
		'used to save information to the save file.
		Dim IsOk As Boolean

		' Default tag when none is set. Only the ID name, layer, original centre line, outline and
		' both quad sets are saved, bottom quads before top.
		If Me.XMLTag = "" Then Me.XMLTag = "DetailRegionMat"

		With inFile
			.WriteNodeStart(Me.XMLTag, inTabs)
			.WriteValueLine("IDName", Me.IDName, inTabs)
			.WriteValueLine("LayerID", CInt(Me.LayerID), inTabs + 1)
			Me.CLOrginal.XMLTag = "CLOriginal"
			Me.CLOrginal.WriteToXML(inFile, inTabs + 1)
			Me.OLine.XMLTag = "Outline"
			Me.OLine.WriteToXML(inFile, inTabs + 1)

			Me.BotQuads.XMLTag = "BotQuads"
			Me.BotQuads.WriteToXML(inFile, inTabs + 1)
			Me.TopQuads.XMLTag = "TopQuads"
			Me.TopQuads.WriteToXML(inFile, inTabs + 1)

			.WriteNodeEnd(Me.XMLTag, inTabs)

		End With
		IsOk = True
		WriteToXML = IsOk

	End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes: the ID name, layer, original centre line, outline and both
    ''' quad sets, up to inEndTag or this region's closing tag.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        With inFile
            Do While Not .EOF
                .ReadNextLine()
                Select Case .TagText
                    Case "IDName" : Me.IDName = .ValString
                    Case "LayerID" : Me.LayerID = .ValInteger
                    Case "CLOriginal" : Me.CLOrginal.ReadFromXML(inFile, .TagTextEnd)
                    Case "Outline" : Me.OLine.ReadFromXML(inFile, .TagTextEnd)
                    Case "BotQuads" : Me.BotQuads.ReadFromXML(inFile, .TagTextEnd)
                    Case "TopQuads" : Me.TopQuads.ReadFromXML(inFile, .TagTextEnd)
                    Case inEndTag : Exit Do
                    Case "/" & Me.XMLTag : Exit Do
                End Select
            Loop
        End With
        Return True
    End Function

	Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
		'used to compare if an item being added agress with a sort on the collectiocn
		'Set the default
		Dim retval As SelteVo.ObjectCompareResults = ObjectCompareResults.None

		Dim otherMat As sDetailRegionMat
		' CType throws InvalidCastException if obj is not an sDetailRegionMat.
		otherMat = CType(obj, SelteVo.sDetailRegionMat)
		'need to evaluate the defaults here ----------------------------------
		cApp.CompareObjectsMatch(CLOrginal, otherMat.CLOrginal, False)
		'--------------------------------------------------------------
		Return retval
	End Function

    Public Function SynchoriseWithPrevious(ByVal inPrev As sDetailRegionMat) As FunctionResponse
        'optionally sets the current data with the previous data
        'Ideally this exist so that data for the rebar mat will remain, even though the design
        'is being recalled.  Will avoid needing to regenerate it again and validating it.
        'Specifcially reviewed data

        'add the potential fields and call appropriate objecg sycnh withprevious here
        If Me.BotQuads.Count = inPrev.BotQuads.Count Then
            For i As Integer = 1 To Me.BotQuads.Count
                BotQuads(i).SynchoriseWithPrevious(inPrev.BotQuads(i))
            Next i
        End If
        If Me.TopQuads.Count = inPrev.TopQuads.Count Then
            For i As Integer = 1 To Me.TopQuads.Count
                TopQuads(i).SynchoriseWithPrevious(inPrev.TopQuads(i))
            Next i
        End If
    End Function

End Structure


#End Region

''' <summary>
''' Peaks of the required steel along a slab strip, a mat strip or a rib, shared by
''' sDetailRegionSlab, sDetailRegionMat and sDetailedRib. Distances are along the strip; supports
''' and spans must be sorted and built (one span fewer than supports).
''' </summary>
Public Module mStripAstPeaks

    ''' <summary>
    ''' One top peak per support. Peak i reaches from the middle of the span before support i to the
    ''' middle of the span after it (the end peaks from the end support's face); its high point is
    ''' the support centre and carries the largest requirement over that reach. Start and end are
    ''' where the profile has fallen to nothing, kept within the reach, so the bars cover every
    ''' requirement of the reach. The peaks are stored in ioProf.Peaks and returned.
    ''' </summary>
    Public Function GetStripTopAstPeaks(ByRef ioProf As sSDAstProfile, ByVal inSupports As sSDBeamSupports, _
                                        ByVal inSpans As sSDBeamSpans, ByVal inAstTol As Double) As sSDAstPeaks
        Dim i As Integer
        Dim lCount As Integer = inSupports.Count
        Dim lPeaks As New sSDAstPeaks(lCount)
        If ioProf.Points Is Nothing Then ReDim ioProf.Points(0)
        For i = 1 To lCount
            If i = 1 Or inSpans.Count < i - 1 Then
                lPeaks.Items(i).LimitP1.Dist = inSupports(i).X1
            Else
                lPeaks.Items(i).LimitP1.Dist = inSpans(i - 1).MidSpanDist
            End If
            If i = lCount Or inSpans.Count < i Then
                lPeaks.Items(i).LimitP2.Dist = inSupports(i).X2
            Else
                lPeaks.Items(i).LimitP2.Dist = inSpans(i).MidSpanDist
            End If
            lPeaks.Items(i).High.Dist = inSupports(i).X0
        Next i
        For i = 1 To lCount
            With lPeaks.Items(i)
                .LimitP1.Req = ioProf.GetReqAstForDist(.LimitP1.Dist)
                .LimitP2.Req = ioProf.GetReqAstForDist(.LimitP2.Dist)
                .High.Req = ioProf.GetMaxReqAstForDistRange(.LimitP1.Dist, .LimitP2.Dist)
                .AtStart = ioProf.GetPeakSartPoint(.LimitP1.Dist, .High.Dist, inAstTol, inAstTol)
                .AtEnd = ioProf.GetPeakEndPoint(.High.Dist, .LimitP2.Dist, inAstTol, inAstTol)
            End With
        Next i
        Call ClampPeaks(lPeaks)
        ioProf.Peaks = lPeaks
        Return lPeaks
    End Function

    ''' <summary>
    ''' One bottom peak per span, reaching from the near face of its first support to the far face
    ''' of its second. Its requirement is the largest over that reach, placed where the profile
    ''' reaches it (at midspan when it is nowhere reached). Start and end are found as for the top
    ''' peaks. The peaks are stored in ioProf.Peaks and returned.
    ''' </summary>
    Public Function GetStripBotAstPeaks(ByRef ioProf As sSDAstProfile, ByVal inSupports As sSDBeamSupports, _
                                        ByVal inSpans As sSDBeamSpans, ByVal inAstTol As Double) As sSDAstPeaks
        Dim i As Integer
        Dim lCount As Integer = inSpans.Count
        Dim lPeaks As New sSDAstPeaks(lCount)
        If ioProf.Points Is Nothing Then ReDim ioProf.Points(0)
        For i = 1 To lCount
            With lPeaks.Items(i)
                .LimitP1.Dist = inSupports(inSpans(i).SupID1).X1
                .LimitP2.Dist = inSupports(inSpans(i).SupID2).X2
                .LimitP1.Req = ioProf.GetReqAstForDist(.LimitP1.Dist)
                .LimitP2.Req = ioProf.GetReqAstForDist(.LimitP2.Dist)
                .High.Req = ioProf.GetMaxReqAstForDistRange(.LimitP1.Dist, .LimitP2.Dist)
                .High.Dist = ioProf.GetDistForReqAst(.LimitP1.Dist, .LimitP2.Dist, .High.Req, inAstTol)
                If .High.Dist <= .LimitP1.Dist Or .High.Dist >= .LimitP2.Dist Then
                    .High.Dist = inSpans(i).MidSpanDist
                End If
                .AtStart = ioProf.GetPeakSartPoint(.LimitP1.Dist, .High.Dist, inAstTol, inAstTol)
                .AtEnd = ioProf.GetPeakEndPoint(.High.Dist, .LimitP2.Dist, inAstTol, inAstTol)
            End With
        Next i
        Call ClampPeaks(lPeaks)
        ioProf.Peaks = lPeaks
        Return lPeaks
    End Function

    ''' <summary>
    ''' A start before the lower limit, or not found, goes to the lower limit; an end before the
    ''' high point (not found) goes to the upper limit. Locations run First, Intermediate, Last
    ''' (SingleSpan for a lone peak).
    ''' </summary>
    Private Sub ClampPeaks(ByRef ioPeaks As sSDAstPeaks)
        Dim lCount As Integer = ioPeaks.Count
        For i As Integer = 1 To lCount
            With ioPeaks.Items(i)
                If .AtStart.Dist < .LimitP1.Dist Or .AtStart.Dist > .High.Dist Then
                    .AtStart.Dist = .LimitP1.Dist
                    .AtStart.Req = .LimitP1.Req
                End If
                If .AtEnd.Dist < .High.Dist Or .AtEnd.Dist > .LimitP2.Dist Then
                    .AtEnd.Dist = .LimitP2.Dist
                    .AtEnd.Req = .LimitP2.Req
                End If
                If lCount = 1 Then
                    .Location = AstPeakLocationTypes.SingleSpan
                ElseIf i = 1 Then
                    .Location = AstPeakLocationTypes.First
                ElseIf i = lCount Then
                    .Location = AstPeakLocationTypes.Last
                Else
                    .Location = AstPeakLocationTypes.Intermediate
                End If
            End With
        Next i
    End Sub

End Module

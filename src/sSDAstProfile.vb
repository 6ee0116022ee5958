' Keeps a profile of points along a distance axis, each with Req, Prov and Min values, plus a set
' of peaks, and provides editing, lookup, export and drawing helpers over them. Points is used as
' a 1-based array with slot 0 left unused. The lookups stop at the first point past the requested
' distance, so they assume Points is sorted by Dist; the appending methods do not sort, so Sort
' must follow them. Deletion has two steps: methods clear the Alive flag and Purge then compacts
' the array. Range extraction returns sub-profiles and cut peaks, the dimension builders turn peak
' bar extents into drawing dimensions, and only Peaks passes through the XML reader and writer.
Option Compare Text
Imports VB = Microsoft.VisualBasic

Public Structure sSDAstProfile
    Public ProfileType As String
    ''' <summary>
    ''' Every loop here runs from 1 to GetUpperBound(0), so slot 0 holds no profile point and an
    ''' upper bound of 0 means an empty profile.
    ''' </summary>
    Public Points() As sSDAstPoint
    ''' <summary>
    ''' The range extraction, dimension-line and XML methods use these peaks; each item carries the
    ''' LimitP1, AtStart, High, AtEnd and LimitP2 points that are used when peaks are cut.
    ''' </summary>
    Public Peaks As sSDAstPeaks
    ''' <summary>
    ''' WriteToXML uses this as the element name and ReadFromXML stops on its closing tag;
    ''' WriteToXML sets it to SDAstProfile when it is empty.
    ''' </summary>
    Public XMLTag As String


    ''' <summary>
    ''' Shifts the Dist of every point by inDx and leaves Req, Prov and Min unchanged; a Nothing
    ''' array is ignored.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double)
        Dim i As Integer
        If Not Points Is Nothing Then
            For i = 1 To Points.GetUpperBound(0)
                Points(i).Dist = Points(i).Dist + inDx
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Shifts the profile so the first point sits at distance zero; for example, a first Dist of
    ''' -350 moves every point by +350. An upper bound above 1, that is at least two points, is
    ''' required, otherwise nothing moves.
    ''' </summary>
    Public Sub AlignWithOrigin()
        If Not Points Is Nothing Then
            If Points.GetUpperBound(0) > 1 Then
                Dim d As Double
                d = -Points(1).Dist
                Move(d)
            End If
        End If
    End Sub

    Public Sub Scale(ByVal inS As Double)

    End Sub

    ''' <summary>
    ''' Thins out flat runs. Starting from anchor j, each following point whose Req equals the Req
    ''' of the point after it (judged by IsEqual) is marked dead, and the first point where Req
    ''' changes becomes the new anchor. Example: Req 0, 5, 5, 5, 8 kills points 2 and 3, point 4
    ''' becomes the anchor, and Purge leaves 0, 5, 8, so a flat run keeps only its last point. The
    ''' inner loop starts at j + 1 and ends at UB - 1, so the first and last points always survive.
    ''' </summary>
    Public Sub RemovePointsOnFlat(ByVal inTol As Double)
        'delete any pts not on ast require change
        Dim i, j, mxItts As Integer
        Dim dFirstPtReqde, dNextPtReqDiff As Double
        Dim UB As Integer
        ' Unlike Move, there is no Nothing check here, so the profile must already hold an array.
        UB = Points.GetUpperBound(0)
        For i = 1 To UB
            Points(i).Alive = True
        Next i
        j = 1
        Do
            For i = j + 1 To UB - 1
                ' Both differences subtract the same Points(j).Req, so the comparison really tests
                ' whether Points(i) and Points(i + 1) share the same Req.
                dFirstPtReqde = Points(i).Req - Points(j).Req
                dNextPtReqDiff = Points(i + 1).Req - Points(j).Req
                If IsEqual(dFirstPtReqde, dNextPtReqDiff) Then
                    Points(i).Alive = False
                Else
                    j = i
                    Exit For
                End If
            Next i
            mxItts = mxItts + 1
            ' If the inner loop finishes without finding a change, j stays where it is and later
            ' passes do nothing; in that case the mxItts cap ends the loop after UB + 1 passes.
            If mxItts > UB Or j > UB - 1 Then Exit Do
        Loop

        'now delete all the points marked for deletion
        Purge()
    End Sub

    ''' <summary>
    ''' Returns the distances of local highs in Req, filled from slot 1. AstTol is inAstTolPercent
    ''' of the largest Req. With a top Req of 200 and 10 percent, AstTol is 20, so an interior point
    ''' counts only if Req rises into it and falls after it, one of those two steps exceeds 3 (15
    ''' percent of AstTol), and its own Req is at least 20. Highs closer together than inDistTol are
    ''' then merged. Profiles of three points or fewer give an empty result.
    ''' </summary>
    Public Function GetHighDistances(ByVal inAstTolPercent As Double, ByVal inDistTol As Double) As Double()
        'get x values near a local peak in the gross ast profile
        Dim UB As Integer = Points.GetUpperBound(0)
        Dim Hi As Integer = 0
        ' Scratch list sized for every point; Hi counts the slots in use, and the ReDim below
        ' trims the list to that count.
        Dim Temp As New sPoints2D(UB)
        Dim AstTol As Double = 0
        Dim dRgt, dLft As Double
        Dim iDists() As Double
        Dim i, j, k As Integer
        If UB > 3 Then
            For i = 1 To UB
                AstTol = System.Math.Max(Points(i).Req, AstTol)
            Next i
            AstTol = AstTol * inAstTolPercent / 100
            'first pt always a max if higher than second
            If Points(1).Req > Points(2).Req Then
                Hi = Hi + 1
                Temp.Points(Hi).X = Points(1).Dist
                Temp.Points(Hi).Y = Points(1).Req
            End If
            'search thru interior pts
            For i = 2 To UB - 1
                dLft = Points(i).Req - Points(i - 1).Req
                dRgt = Points(i + 1).Req - Points(i).Req
                ' A rise of zero on the left is accepted but the fall on the right must be strict,
                ' so only the last point of a flat top can qualify.
                If dLft >= 0.0# And dRgt < 0.0# Then
                    If (System.Math.Abs(dLft) > AstTol * 0.15) Or System.Math.Abs(dRgt) > AstTol * 0.15 Then
                        If (Points(i).Req >= AstTol) Then
                            Hi = Hi + 1
                            Temp.Points(Hi).X = Points(i).Dist
                            Temp.Points(Hi).Y = Points(i).Req
                        End If
                    End If
                End If
            Next i
            'last pt always a max if higher than second last
            If Points(UB).Req > Points(UB - 1).Req Then
                Hi = Hi + 1
                Temp.Points(Hi).X = Points(UB).Dist
                Temp.Points(Hi).Y = Points(UB).Req
            End If
            'get rid of unused pts
            ReDim Preserve Temp.Points(Hi)
        Else
            ReDim Temp.Points(Hi)
        End If
        'now clean up ...
            'set all pts alive
            For i = 1 To Hi
                Temp.Points(i).Alive = True
            Next i
            'delete nearby pts
            For i = 1 To Hi
                ' Merge pass: each surviving high absorbs the later highs within inDistTol of its
                ' X and keeps the larger of the two heights.
                If Temp.Points(i).Alive Then
                    For j = i + 1 To Hi
                        If System.Math.Abs(Temp.Points(j).X - Temp.Points(i).X) <= inDistTol Then
                            Temp.Points(j).Alive = False
                            Temp.Points(i).Y = System.Math.Max(Temp.Points(j).Y, Temp.Points(i).Y)
                            ' Y(i) has already been raised to the larger height. A later high
                            ' within AstTol of that maximum therefore moves X to the midpoint of
                            ' the two, and one more than AstTol lower leaves X unchanged.
                            If System.Math.Abs(Temp.Points(j).Y - Temp.Points(i).Y) <= AstTol Then
                                Temp.Points(i).X = (Temp.Points(j).X + Temp.Points(i).X) / 2.0#
                            ElseIf Temp.Points(j).Y > Temp.Points(i).Y Then
                                Temp.Points(i).X = Temp.Points(j).X
                            End If
                        End If
                    Next j
                End If
            Next i
            ' Removes the highs marked dead before the X values of the survivors are copied out.
            Temp.Purge()
            'set dists
            Hi = Temp.Count
            ' Uses the same 1-based layout as Points, with slot 0 left at zero.
            ReDim iDists(Hi)
            For k = 1 To Hi
                iDists(k) = Temp(k).X
            Next k
        Return iDists

    End Function

    ''' <summary>
    ''' Appends inPts after the existing points without sorting. inPts is read from slot 1, so its
    ''' slot 0 is ignored. When Points is Nothing, the array is created at the size of inPts; a
    ''' Nothing inPts leaves the profile untouched.
    ''' </summary>
    Public Sub AddPointsAtEnd(ByVal inPts() As sSDAstPoint)
        Dim UBn, UBo, i, j As Integer
        If Not inPts Is Nothing Then
            UBn = inPts.GetUpperBound(0)
            'check for initialization
            If Points Is Nothing Then
                'just copy entry
                ReDim Points(UBn)
                For i = 1 To UBn
                    Points(i) = inPts(i)
                Next i
            Else
                'set room
                UBo = Points.GetUpperBound(0)
                ReDim Preserve Points(UBo + UBn)
                For j = 1 To UBn
                    Points(UBo + j) = inPts(j)
                Next j
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends three points per support, at X1, X0 and X2, with values interpolated by
    ''' GetAstPointForDist. All the new points are computed before any is appended, so the
    ''' interpolation sees only the original sorted points. The result stays unsorted until Sort
    ''' runs, and Points must not be Nothing.
    ''' </summary>
    Public Sub AddPointsForSupports(ByVal inSup As sSDBeamSupports)
        Dim UBOrig As Integer = Points.GetUpperBound(0)
        Dim SupCnt As Integer = inSup.Count
        Dim i As Integer
        Dim CurrPt As Integer
        ' Three slots per support. CurrPt is the last slot filled, so slots CurrPt - 2 to CurrPt
        ' take one support's X1, X0 and X2.
        Dim NewPts(SupCnt * 3) As sSDAstPoint
        'set up new points at start of spans and end of span
        For i = 1 To SupCnt
            CurrPt += 3
            NewPts(CurrPt - 2) = GetAstPointForDist(inSup(i).X1)
            NewPts(CurrPt - 1) = GetAstPointForDist(inSup(i).X0)
            NewPts(CurrPt - 0) = GetAstPointForDist(inSup(i).X2)
        Next i
        'now copy points in
        ReDim Preserve Points(UBOrig + CurrPt)
        For i = 1 To CurrPt
            Points(UBOrig + i) = NewPts(i)
        Next i
    End Sub
    ''' <summary>
    ''' For each span, adds a point one span Depth in from the face of each end support that is a
    ''' column or a wall. After the start support the point is at X2 + Depth, and before the end
    ''' support it is at X1 - Depth. Example: a start support with X2 = 300 and Depth = 500 gives a
    ''' point at 800. Other support types add nothing, and zero spans leave the profile unchanged.
    ''' </summary>
    Public Sub AddPointsForDistFromSupport(ByVal inSup As sSDBeamSupports, ByVal inSpans As sSDBeamSpans)
        Dim UBOrig As Integer = Points.GetUpperBound(0)
        Dim SpanCnt As Integer = inSpans.Count
        Dim i As Integer
        Dim dist As Double
        Dim CurrPt As Integer
        Dim sID1, sID2 As Integer
        If SpanCnt > 0 Then
            ' At most two points per span; CurrPt counts the points actually made, and only those
            ' are appended.
            Dim NewPts(SpanCnt * 2) As sSDAstPoint
            'set up new points at start of spans and end of span
            For i = 1 To SpanCnt
                sID1 = inSpans(i).SupID1
                sID2 = inSpans(i).SupID2
                If inSup(sID1).SupType = BeamSupportTypes.Column Or _
                        inSup(sID1).SupType = BeamSupportTypes.Wall Then
                    CurrPt += 1
                    dist = inSup(sID1).X2 + inSpans(i).Depth
                    NewPts(CurrPt) = GetAstPointForDist(dist)
                End If
                If inSup(sID2).SupType = BeamSupportTypes.Column Or _
                        inSup(sID2).SupType = BeamSupportTypes.Wall Then
                    CurrPt += 1
                    dist = inSup(sID2).X1 - inSpans(i).Depth
                    NewPts(CurrPt) = GetAstPointForDist(dist)
                End If
            Next i
            ReDim Preserve Points(UBOrig + CurrPt)
            For i = 1 To CurrPt
                Points(UBOrig + i) = NewPts(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Builds a point at inX with Req and Prov taken from the sorted profile. An exact Dist match
    ''' (by IsEqual) copies that point's values. An inX before the first point takes the first
    ''' point's values. Otherwise the first point beyond inX and the point before it are
    ''' interpolated linearly. Example: points at 1000 (Req 100) and 2000 (Req 300) with inX 1250
    ''' give dF 0.25 and Req 150. Past the last point no Return is reached, so the function's
    ''' default result is returned.
    ''' </summary>
    Public Function GetAstPointForDist(ByVal inX As Double) As sSDAstPoint
        Dim Ast1d As Double
        Dim Ast0d As Double
        Dim i, UB As Integer
        Dim dF, dD As Double
        UB = Points.GetUpperBound(0)
        For i = 1 To UB
            If IsEqual(Points(i).Dist, inX) Then
                Return New sSDAstPoint(inX, Points(i).Req, Points(i).Prov)
            ElseIf inX < Points(1).Dist Then
                Return New sSDAstPoint(inX, Points(1).Req, Points(1).Prov)
            ElseIf Points(i).Dist > inX Then
                dD = Points(i).Dist - Points(i - 1).Dist
                ' Two points within the merge tolerance would give a near-zero divisor; replacing
                ' it with 1 makes dF the raw offset from the earlier point.
                If System.Math.Abs(dD) <= cApp.Tol.PointMerge Then dD = 1.0#
                dF = (inX - Points(i - 1).Dist) / dD
                Ast0d = Points(i - 1).Req + dF * (Points(i).Req - Points(i - 1).Req)
                Ast1d = Points(i - 1).Prov + dF * (Points(i).Prov - Points(i - 1).Prov)
                Return New sSDAstPoint(inX, Ast0d, Ast1d)
            End If
        Next i
    End Function

    ''' <summary>
    ''' Linear interpolation of Req alone, using the same forward scan as GetAstPointForDist but
    ''' without its before-start branch or gap guard. Returns 0 when inX lies beyond the last point.
    ''' </summary>
    Public Function GetReqAstForDist(ByVal inX As Double) As Double
        'find the required ast for the required distance
        Dim Ast0, UB As Integer
        Dim d, Ast0d As Double
        UB = Points.GetUpperBound(0)
        For Ast0 = 1 To UB
            If IsEqual(Points(Ast0).Dist, inX) Then
                Return Points(Ast0).Req
            ElseIf Points(Ast0).Dist > inX Then
                d = (inX - Points(Ast0 - 1).Dist) / (Points(Ast0).Dist - Points(Ast0 - 1).Dist)
                Ast0d = Points(Ast0 - 1).Req + d * (Points(Ast0).Req - Points(Ast0 - 1).Req)
                Return Ast0d
            End If
        Next Ast0
    End Function

    ''' <summary>
    ''' Finds the distance within inX1..inX2 where Req reaches inAst, starting from each point whose
    ''' Dist is in the range. It returns that point if its Req matches within inAstTol, or the next
    ''' point if its Req matches under IsEqual's own tolerance. Otherwise it returns the linear
    ''' crossing on a rising or falling segment, clamped into the range. Example: Req 100 at 1000
    ''' and Req 300 at 2000 with inAst 200 give fraction 0.5 and x 1500. Returns 0 when no segment
    ''' qualifies.
    ''' </summary>
    Public Function GetDistForReqAst(ByVal inX1 As Double, ByVal inX2 As Double, ByVal inAst As Double, ByVal inAstTol As Double) As Double
        Dim i As Integer
        Dim UB As Integer
        Dim x As Double
        Dim d1, d2 As Double
        Dim fraction As Double
        UB = Points.GetUpperBound(0)
        For i = 1 To UB - 1
            If Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                If IsEqual(Points(i).Req, inAst, inAstTol) Then
                    Return Points(i).Dist
                ElseIf IsEqual(Points(i + 1).Req, inAst) Then
                    Return Points(i + 1).Dist
                ElseIf inAst > Points(i).Req And inAst < Points(i + 1).Req Then
                    fraction = (inAst - Points(i).Req) / (Points(i + 1).Req - Points(i).Req)
                    x = Points(i).Dist + fraction * (Points(i + 1).Dist - Points(i).Dist)
                    x = System.Math.Max(x, inX1)
                    x = System.Math.Min(x, inX2)
                    Return x
                ElseIf inAst > Points(i + 1).Req And inAst < Points(i).Req Then
                    d1 = (Points(i).Req - inAst)
                    d2 = (Points(i).Req - Points(i + 1).Req)
                    fraction = d1 / d2
                    x = Points(i).Dist + fraction * (Points(i + 1).Dist - Points(i).Dist)
                    x = System.Math.Max(x, inX1)
                    x = System.Math.Min(x, inX2)
                    Return x
                End If
            End If
        Next i
    End Function

    ''' <summary>
    ''' Largest Req among points whose Dist lies in inX1..inX2 inclusive. Ast starts at 0, so an
    ''' empty range or all-negative values give 0.
    ''' </summary>
    Public Function GetMaxReqAstForDistRange(ByVal inX1 As Double, ByVal inX2 As Double) As Double
        Dim UB As Integer
        Dim i As Integer
        Dim Ast As Double
        UB = Points.GetUpperBound(0)
        For i = 1 To UB
            If Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                Ast = System.Math.Max(Points(i).Req, Ast)
            End If
        Next i
        Return Ast
    End Function
    ''' <summary>
    ''' Smallest Req in the inclusive range. Single.MaxValue acts as a sentinel, and when no point
    ''' falls in the range the function returns 0 instead of the sentinel.
    ''' </summary>
    Public Function GetMinReqAstForDistRange(ByVal inX1 As Double, ByVal inX2 As Double) As Double
        Dim UB As Integer
        Dim i As Integer
        Dim Ast As Double = Single.MaxValue
        UB = Points.GetUpperBound(0)
        For i = 1 To UB
            If Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                Ast = System.Math.Min(Points(i).Req, Ast)
            End If
        Next i
        If Ast < Single.MaxValue Then Return Ast Else Return 0
    End Function
    ''' <summary>
    ''' Distance of the lowest Req in the inclusive range. The strict &lt; keeps the earliest point
    ''' on ties, and 0 is returned when no point is in range.
    ''' </summary>
    Public Function GetDistForMinReqAst(ByVal inX1 As Double, ByVal inX2 As Double) As Double
        Dim UB As Integer
        Dim i As Integer
        Dim Ast As Double = Single.MaxValue
        Dim x As Double
        UB = Points.GetUpperBound(0)
        For i = 1 To UB
            If Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                If Points(i).Req < Ast Then
                    Ast = Points(i).Req
                    x = Points(i).Dist
                End If
            End If
        Next i
        Return x
    End Function

    ''' <summary>
    ''' Scans backward from the last point to find where a peak inside inX1..inX2 starts, and
    ''' returns the first point met at or before inX1 as it stands. Inside the range, a point that
    ''' climbs to the next point from a zero-Req predecessor gives a start projected down to Req 0
    ''' along that climb. A point whose Req is within inTol of its predecessor, with the predecessor
    ''' below inMaxVal, is returned as it is. An empty design point means nothing matched or there
    ''' are fewer than two points.
    ''' </summary>
    Public Function GetPeakSartPoint(ByVal inX1 As Double, ByVal inX2 As Double, ByVal inTol As Double, ByVal inMaxVal As Double) As sSDAstPointDesign
        Dim sx, sy, sg As Double
        Dim x As Double
        Dim i As Integer
        Dim UB As Integer
        UB = Points.GetUpperBound(0)
        If UB > 1 Then
            ' Stopping at 2 keeps i - 1 inside the 1-based range.
            For i = UB To 2 Step -1
                If Points(i).Dist <= inX1 Then
                    Return New sSDAstPointDesign(Points(i).Dist, Points(i).Req)
                ElseIf Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                    If i < UB Then
                        If IsEqual(Points(i - 1).Req, 0.0#) And Points(i + 1).Req > Points(i).Req Then
                            ' Takes the inverse slope of the climb from i to i + 1 and extends it
                            ' back to zero Req. Example: Req 50 at 1000 and Req 150 at 1200 give
                            ' sg 2 and x = 1000 - 50 * 2 = 900; if the zero point sits at 950, x
                            ' is clamped to 950. The next Req is larger here, so sy is never zero.
                            sx = Points(i + 1).Dist - Points(i).Dist
                            sy = Points(i + 1).Req - Points(i).Req
                            sg = sx / sy
                            x = Points(i).Dist - Points(i).Req * sg
                            If x < Points(i - 1).Dist Then x = Points(i - 1).Dist
                            Return New sSDAstPointDesign(x, 0)
                        End If
                    End If
                    If System.Math.Abs(Points(i).Req - Points(i - 1).Req) <= inTol And Points(i - 1).Req < inMaxVal Then
                        Return New sSDAstPointDesign(Points(i).Dist, Points(i).Req)
                    End If
                End If
            Next i
        End If
        Return New sSDAstPointDesign
    End Function

    ''' <summary>
    ''' Forward mirror of GetPeakSartPoint. The first point at or beyond inX2 is returned. A point
    ''' inside the range that falls from a higher predecessor to a zero-Req successor gives an end
    ''' projected forward to Req 0. A point whose drop to the next point is at most inTol, with the
    ''' next Req below inMaxVal, is returned as it is. The drop test is signed, so any rise toward
    ''' the next point also passes.
    ''' </summary>
    Public Function GetPeakEndPoint(ByVal inX1 As Double, ByVal inX2 As Double, ByVal inTol As Double, ByVal inMaxVal As Double) As sSDAstPointDesign
        Dim sx, sy, sg As Double
        Dim x As Double
        Dim i As Integer
        Dim UB As Integer
        UB = Points.GetUpperBound(0)
        For i = 1 To UB - 1
            If Points(i).Dist >= inX2 Then
                Return New sSDAstPointDesign(Points(i).Dist, Points(i).Req)
            ElseIf Points(i).Dist >= inX1 And Points(i).Dist <= inX2 Then
                If i < UB Then
                    If IsEqual(Points(i + 1).Req, 0.0#) And Points(i - 1).Req > Points(i).Req Then
                        sx = Points(i).Dist - Points(i - 1).Dist
                        sy = Points(i - 1).Req - Points(i).Req
                        sg = sx / sy
                        ' Example: Req 150 at 800 and Req 50 at 1000 give sg 2 and x = 1000 + 50 *
                        ' 2 = 1100, pulled back to the zero point's Dist if that lies nearer.
                        x = Points(i).Dist + Points(i).Req * sg
                        If x > Points(i + 1).Dist Then x = Points(i + 1).Dist
                        Return New sSDAstPointDesign(x, 0)
                    End If
                End If
                If Points(i).Req - Points(i + 1).Req <= inTol And Points(i + 1).Req < inMaxVal Then
                    Return New sSDAstPointDesign(Points(i).Dist, Points(i).Req)
                End If
            End If
        Next i
        Return New sSDAstPointDesign
    End Function

    ''' <summary>
    ''' Returns 0 for an empty or Nothing profile, because no Return is reached in that case.
    ''' </summary>
    Public Function GetMinDistance() As Double
        'get the dist at the first pt (normally a neg dist at a cant point of support
        Dim UB As Integer
        If Not Points Is Nothing Then
            UB = Points.GetUpperBound(0)
            If UB > 0 Then
                Return Points(1).Dist
            End If
        End If
    End Function
    ''' <summary>
    ''' Scans from the end, so the result is the Dist of the last point in array order whose Req
    ''' exceeds 0.001; a profile with no such point gives 0.
    ''' </summary>
    Public Function GetMaxDistance() As Double
        'find the max dist where the req is not zero
        Dim i, UB As Integer
        If Not Points Is Nothing Then
            UB = Points.GetUpperBound(0)
            For i = UB To 1 Step -1
                If Points(i).Req > 0.001 Then
                    Return Points(i).Dist
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' One vertex per point: x is Dist and y is the chosen quantity times inSy. For example,
    ''' ProvOverReq with Prov 400, Req 250 and inSy 0.01 plots at 1.5.
    ''' </summary>
    Public Function ToPolyline(ByVal inSy As Double, Optional ByVal inType As AstProfileTypes = AstProfileTypes.Required) As sPolyLine2D
        Dim i, UB As Integer
        Dim y As Double
        Dim Temp As sPolyLine2D
        UB = Points.GetUpperBound(0)
        Temp = New sPolyLine2D(UB)
        For i = 1 To UB
            Select Case inType
                Case AstProfileTypes.Minimum : y = Points(i).Min
                Case AstProfileTypes.Provided : y = Points(i).Prov
                Case AstProfileTypes.Required : y = Points(i).Req
                Case AstProfileTypes.ProvOverMin : y = Points(i).Prov - Points(i).Min
                Case AstProfileTypes.ProvOverReq : y = Points(i).Prov - Points(i).Req
                Case AstProfileTypes.ReqOverMin : y = Points(i).Req - Points(i).Min
            End Select
            Temp.Points(i) = New sPoint2D(Points(i).Dist, y * inSy)
        Next i
        Return Temp
    End Function

    ''' <summary>
    ''' Uses the same quantities as ToPolyline but closes the shape down to the zero line so it can
    ''' be filled. Vertices 1 and UB + 2 sit at y = 0 under the first and last points, and vertex i
    ''' + 1 carries point i. An empty profile gives an empty polygon.
    ''' </summary>
    Public Function ToPolygon(ByVal inSy As Double, Optional ByVal inType As AstProfileTypes = AstProfileTypes.Required) As sPolygon2D
        Dim i, UB As Integer
        Dim y As Double
        Dim Temp As sPolygon2D
        UB = Points.GetUpperBound(0)
        If UB > 0 Then
            Temp = New sPolygon2D(UB + 2)
            Temp.Points(1) = New sPoint2D(Points(1).Dist, 0)
            For i = 1 To UB
                Select Case inType
                    Case AstProfileTypes.Minimum : y = Points(i).Min
                    Case AstProfileTypes.Provided : y = Points(i).Prov
                    Case AstProfileTypes.Required : y = Points(i).Req
                    Case AstProfileTypes.ProvOverMin : y = Points(i).Prov - Points(i).Min
                    Case AstProfileTypes.ProvOverReq : y = Points(i).Prov - Points(i).Req
                    Case AstProfileTypes.ReqOverMin : y = Points(i).Req - Points(i).Min
                End Select
                Temp.Points(i + 1) = New sPoint2D(Points(i).Dist, y * inSy)
            Next i
            Temp.Points(UB + 2) = New sPoint2D(Points(UB).Dist, 0)
            Return Temp
        Else
            Return New sPolygon2D(0)
        End If
    End Function

    ''' <summary>
    ''' Passes each point's chosen quantity through UpdateFromValue, starting from sBounds1D(0), to
    ''' get the spread of that quantity over the profile.
    ''' </summary>
    Public Function GetMaxMinAst(ByVal inType As AstProfileTypes) As sBounds1D
        Dim Temp As sBounds1D
        Dim UB As Integer
        Dim i As Integer
        Dim v As Double
        UB = Points.GetUpperBound(0)
        Temp = New sBounds1D(0)
        For i = 1 To UB
            Select Case inType
                Case AstProfileTypes.Minimum : v = Points(i).Min
                Case AstProfileTypes.Provided : v = Points(i).Prov
                Case AstProfileTypes.Required : v = Points(i).Req
                Case AstProfileTypes.ProvOverMin : v = Points(i).Prov - Points(i).Min
                Case AstProfileTypes.ProvOverReq : v = Points(i).Prov - Points(i).Req
                Case AstProfileTypes.ReqOverMin : v = Points(i).Req - Points(i).Min
            End Select
            Temp.UpdateFromValue(v)
        Next i
        Return Temp
    End Function

    ''' <summary>
    ''' Merges points that lie within inTol of a surviving point i. Point j is marked dead, Req,
    ''' Prov and Min keep the larger of the two values, and Dist moves to the midpoint. Because
    ''' Dist(i) moves after each merge, later candidates are measured from the new position and the
    ''' average leans toward later points: Dists 0, 2 and 4 with inTol 5 give 1 after the first
    ''' merge and 2.5 after the second.
    ''' </summary>
    Public Sub RemoveDuplicates(ByVal inTol As Double)
        'objs at the same place are deleted
        Dim i, j, UB As Integer
        Dim dD As Double
        UB = Points.GetUpperBound(0)
        'set points to alive (0)
        For i = 1 To UB
            Points(i).Alive = True
        Next i
        'set all but first of present duplicates to dead (1)
        For i = 1 To UB
            If Points(i).Alive = True Then
                For j = i + 1 To UB
                    If Points(j).Alive = True Then
                        dD = System.Math.Abs(Points(j).Dist - Points(i).Dist)
                        If dD <= inTol Then
                            Points(j).Alive = False
                            'update values at i to the value at the cf
                            Points(i).Dist = (Points(i).Dist + Points(j).Dist) / 2.0#
                            Points(i).Req = System.Math.Max(Points(i).Req, Points(j).Req)
                            Points(i).Prov = System.Math.Max(Points(i).Prov, Points(j).Prov)
                            Points(i).Min = System.Math.Max(Points(i).Min, Points(j).Min)
                        End If
                    End If
                Next j
            End If
        Next i
        'remove dead points
        Purge()
    End Sub

    ''' <summary>
    ''' Compacts the points whose Alive flag is set into a new 1-based array in their original
    ''' order; if no point is alive, the upper bound becomes 0. Every method here that marks points
    ''' dead calls this to remove them.
    ''' </summary>
    Public Sub Purge()
        'delete points marked as dead
        Dim i, UB, UBn As Integer
        Dim D() As sSDAstPoint
        UB = Points.GetUpperBound(0)
        UBn = 0
        ReDim D(UB)
        For i = 1 To UB
            If Points(i).Alive Then
                UBn = UBn + 1
                D(UBn) = Points(i)
            End If
        Next i
        ReDim Preserve D(UBn)
        Points = D
    End Sub

    ''' <summary>
    ''' Orders the points by ascending Dist. Array.Sort sorts the Dist keys in slots 1..UB and
    ''' carries the original indices with them, and the points are then gathered in that order.
    ''' Array.Sort is not stable, so points with equal Dist may swap places.
    ''' </summary>
    Public Sub Sort()
        'sort into order
        Dim UB As Integer
        Dim i As Integer
        Dim j As Integer
        Dim P() As sSDAstPoint
        Dim SrtIDs() As Integer
        Dim RefVs() As Double
        UB = Points.GetUpperBound(0)
        ReDim SrtIDs(UB)
        ReDim RefVs(UB)
        For i = 1 To UB
            SrtIDs(i) = i
            RefVs(i) = Points(i).Dist
        Next i
        Array.Sort(RefVs, SrtIDs, 1, UB)
        ReDim P(UB)
        For j = 1 To UB
            P(j) = Points(SrtIDs(j))
        Next j
        Points = P
    End Sub

    ''' <summary>
    ''' Returns the points between inX1 and inX2. When the range covers the whole profile, the first
    ''' and last Dist values are stretched out to the bounds and the array is cloned; these
    ''' assignments go through Points, so the profile's own end points move as well. Otherwise the
    ''' result is an interpolated point at inX1, each point strictly inside the range, and an
    ''' interpolated point at inX2; points at 0, 1000, 2000 and 3000 with range 500..2500 give 500,
    ''' 1000, 2000, 2500. Two points or fewer give an empty array.
    ''' </summary>
    Function ExtractProfilePoints(ByVal inX1 As Double, ByVal inX2 As Double) As sSDAstPoint()
        Dim UB, i, Answer As Integer
        Dim Temp() As sSDAstPoint
        ReDim Temp(0)
        If Not Points Is Nothing Then
            UB = Points.GetUpperBound(0)
            If UB > 2 Then
                'simple case that for I have mainly tried
                If inX1 <= Points(1).Dist And inX2 >= Points(UB).Dist Then
                    If inX1 <= Points(1).Dist Then Points(1).Dist = inX1
                    If inX2 > Points(UB).Dist Then Points(UB).Dist = inX2
                    Temp = Points.Clone
                Else
                    ' Two extra slots leave room for the interpolated end points around all UB
                    ' possible interior points.
                    ReDim Temp(UB + 2)
                    Temp(1) = GetAstPointForDist(inX1)
                    Answer = 1
                    For i = 1 To UB
                        If Points(i).Dist > inX1 And Points(i).Dist < inX2 Then
                            Answer = Answer + 1
                            Temp(Answer) = Points(i)
                        End If
                    Next i
                    Answer = Answer + 1
                    If Answer >= UB Then Answer = Answer
                    Temp(Answer) = GetAstPointForDist(inX2)
                    ReDim Preserve Temp(Answer)
                End If
            End If
        Else
            ReDim Temp(0)
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Returns the peaks lying within inX1..inX2 and cuts those that straddle a bound. If the range
    ''' reaches both ends of the profile to within inTol, the peaks are duplicated unchanged.
    ''' Otherwise three passes fill the result: first the first peak cut by inX1, truncated; then
    ''' every peak whose High lies inside the range, plus pinned copies of peaks that cross a bound;
    ''' and last the first peak cut by inX2. One original peak can appear in more than one pass.
    ''' </summary>
    Public Function ExtractProfilePeaks(ByVal inX1 As Double, ByVal inX2 As Double, ByVal inTol As Double) As sSDAstPeaks
        Dim UBOrig, UBExt As Integer
        Dim i As Integer
        Dim P1 As Double
        Dim P2 As Double
        Dim HD As Double
        Dim Temp As sSDAstPeaks
        Temp = New sSDAstPeaks
        UBOrig = 0
        If Peaks.Count > 0 Then
            UBOrig = Peaks.Count
            ' The profile's end distances feed the whole-range test that follows. Its four clauses
            ' together amount to inX1 <= first Dist + inTol and inX2 >= last Dist - inTol.
            UBExt = Points.GetUpperBound(0)
            'get simple stuff out the way
            ' no cut original has same x1 and x2 as profile
            If (System.Math.Abs(inX1 - Points(1).Dist) <= inTol And System.Math.Abs(inX2 - Points(UBExt).Dist) <= inTol) _
                Or (System.Math.Abs(inX1 - Points(1).Dist) <= inTol And inX2 >= Points(UBExt).Dist) _
                Or (inX1 <= Points(1).Dist And System.Math.Abs(inX2 - Points(UBExt).Dist) <= inTol) _
                Or (inX1 <= Points(1).Dist And inX2 >= Points(UBExt).Dist) Then
                'return existing
                Temp = Peaks.Duplicate()
            Else
                'build it
                ReDim Temp.Items(UBOrig * 3)
                ' Index counts the filled slots in Temp.Items, which is sized at three per
                ' original peak; the final ReDim trims it.
                Dim Index As Integer = 0
                Dim p1org, p2org As Double
                For i = 1 To UBOrig
                    p2org = Peaks.Items(i).High.Dist
                    p1org = Peaks.Items(i).LimitP2.Dist
                    'ok we cut p1
                    If inX1 - p2org > inTol And (p1org - inX1 > 2 * inTol) Then
                        ' Reached for the first peak whose High lies more than inTol before inX1
                        ' while its LimitP2 (held in p1org) lies more than 2 * inTol after it.
                        ' That peak is rebuilt to start at inX1.
                        Dim NewPeak1 As sSDAstPeak = Peaks(i)
                        NewPeak1.LimitP1.Dist = inX1
                        NewPeak1.LimitP1.Req = GetReqAstForDist(inX1)
                        ' High becomes the largest Req between inX1 and p1org. Its location comes
                        ' from GetDistForReqAst with a tolerance of 10 percent of that Req and is
                        ' then clamped into the interval.
                        NewPeak1.High.Req = GetMaxReqAstForDistRange(inX1, p1org)
                        NewPeak1.High.Dist = GetDistForReqAst(inX1, p1org, NewPeak1.High.Req, NewPeak1.High.Req * 0.1)
                        If NewPeak1.High.Dist < inX1 Then NewPeak1.High.Dist = inX1
                        If NewPeak1.High.Dist > p1org Then NewPeak1.High.Dist = p1org
                        Index = Index + 1
                        Temp.Items(Index) = NewPeak1
                        Exit For
                    End If
                Next i

                For i = 1 To UBOrig
                    HD = Peaks.Items(i).High.Dist
                    ' The four clauses reduce to HD lying between inX1 - inTol and inX2 + inTol;
                    ' such peaks are kept whole.
                    If (System.Math.Abs(inX1 - HD) <= inTol And System.Math.Abs(inX2 - HD) <= inTol) _
                        Or (System.Math.Abs(inX1 - HD) <= inTol And inX2 >= HD) _
                        Or (inX1 <= HD And System.Math.Abs(inX2 - HD) <= inTol) _
                        Or (inX1 <= HD And inX2 >= HD) Then
                        Index = Index + 1
                        Temp.Items(Index) = Peaks.Items(i)
                    Else
                        'cut distances ?
                        P1 = Peaks.Items(i).AtStart.Dist
                        P2 = Peaks.Items(i).AtEnd.Dist
                        'is the crossing between p1 and p2
                        If inX1 - HD > inTol And P2 > inX1 Then
                            ' High lies more than inTol before inX1 while AtEnd passes inX1. The
                            ' copy is pinned at inX1: High and AtStart both move there, with Req
                            ' set to the largest Req within inTol of inX1.
                            Dim NewPeak As sSDAstPeak = Peaks(i)
                            NewPeak.High.Req = GetMaxReqAstForDistRange(inX1 - inTol, inX1 + inTol)
                            NewPeak.High.Dist = inX1
                            NewPeak.AtStart.Dist = inX1
                            NewPeak.AtStart.Req = NewPeak.High.Req
                            NewPeak.LimitP1.Dist = inX1
                            Index = Index + 1
                            Temp.Items(Index) = NewPeak
                        End If
                        If HD - inX2 > inTol And P1 < inX2 Then
                            ' Mirror case at inX2: High lies more than inTol beyond it while
                            ' AtStart lies before it, so High and AtEnd are pinned at inX2.
                            Dim NewPeak As sSDAstPeak = Peaks(i)
                            NewPeak.High.Req = GetMaxReqAstForDistRange(inX2 - inTol, inX2 + inTol)
                            NewPeak.High.Dist = inX2
                            NewPeak.AtEnd.Dist = inX2
                            NewPeak.AtEnd.Req = NewPeak.High.Req
                            NewPeak.LimitP2.Dist = inX2
                            Index = Index + 1
                            Temp.Items(Index) = NewPeak
                        End If
                    End If
                Next i
                'last one eh?
                For i = 1 To UBOrig
                    P1 = Peaks.Items(i).LimitP1.Dist
                    HD = Peaks.Items(i).High.Dist
                    If inX2 - P1 > inTol And (HD - inX2 > 2 * inTol) Then
                        ' The first peak whose LimitP1 lies more than inTol before inX2 and whose
                        ' High lies more than 2 * inTol beyond it is truncated to end at inX2. Its
                        ' High is recomputed over LimitP1..inX2 in the same way as in the first
                        ' pass.
                        Dim NewPeak As sSDAstPeak = Peaks(i)
                        NewPeak.LimitP2.Dist = inX2
                        NewPeak.LimitP2.Req = GetReqAstForDist(inX2)
                        NewPeak.High.Req = GetMaxReqAstForDistRange(P1, inX2)
                        NewPeak.High.Dist = GetDistForReqAst(P1, inX2, NewPeak.High.Req, NewPeak.High.Req * 0.1)
                        If NewPeak.High.Dist > inX2 Then NewPeak.High.Dist = inX2
                        If NewPeak.High.Dist < P1 Then NewPeak.High.Dist = P1
                        Index = Index + 1
                        Temp.Items(Index) = NewPeak
                        Exit For
                    End If
                Next i
                'get rid of unused points
                ReDim Preserve Temp.Items(Index)
            End If
        Else
            ' With no peaks, the result gets an empty Items array.
            ReDim Temp.Items(0)
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Builds dimension lines above the bars of each peak in an elevation. For each peak, bar-end
    ''' ordinates left of the peak's High go to XPts and those at or right of it go to XGapPts. When
    ''' there is one peak per support, the support faces are added to both sets, except X1 of the
    ''' first support and X2 of the last. Each set is sorted, de-duplicated and chained into
    ''' consecutive dimensions, with the length text formatted in the work units.
    ''' </summary>
    Function GetTopDimLinesInElevations(ByVal inSups As sSDBeamSupports, ByVal inY1 As Double, ByVal inDy As Double, ByVal inMinDim As Double) As sDimLines2D
        Dim PkCnt, SupCnt, PkID, i, j, k, n As Integer
        Dim Peak As sSDAstPeak
        Dim PkExts As sRebarExtents
        Dim PkBnds As sBounds2D
        Dim HD, YCrd As Double
        Dim rbXBnd As sBounds2D
        Dim rbX As sRebarExtentSingle
        Dim XPts, XGapPts As sPoints2D
        Dim PtXs() As Double
        Dim Pt1 As sPoint2D
        Dim XPt1 As sPoint2D
        Dim Dx As Double
        Dim TextX As String
        Dim LnX As sDimLine2D
        'insert horzional dim lines
        Dim Lines As New sDimLines2D(0)
        PkCnt = Peaks.Count
        SupCnt = inSups.Count
        For PkID = 1 To PkCnt
            Peak = Peaks(PkID)
            PkExts = Peak.BarExts
            XPts = New sPoints2D(0)
            XGapPts = New sPoints2D(0)
            Peak = Peaks(PkID)
            HD = Peak.High.Dist
            'add lines from points over beams
            If PkCnt = SupCnt Then
                If PkID <> 1 Then
                    XPt1 = New sPoint2D(inSups(PkID).X1, 0)
                    XPts.Add(XPt1)
                    XPt1 = New sPoint2D(inSups(PkID).X1, 0)
                    XGapPts.Add(XPt1)
                End If
                If PkID <> PkCnt Then
                    XPt1 = New sPoint2D(inSups(PkID).X2, 0)
                    XPts.Add(XPt1)
                    XPt1 = New sPoint2D(inSups(PkID).X2, 0)
                    XGapPts.Add(XPt1)
                End If
            End If
            'get bounds of bars at this peak
            PkBnds = New sBounds2D(0.0#)
            ' PkBnds gathers the bounds of all bars at this peak, and its MaxY sets the height of
            ' the dimension row.
            j = PkExts.Count
            For n = 1 To j
                rbX = PkExts(n)
                PkBnds.Update(rbX.Bounds.ToBounds2D)
            Next n
            'add from end of bars
            For n = 1 To j
                rbX = PkExts(n)
                rbXBnd = rbX.Bounds.ToBounds2D
                ' Each bar end is sorted by which side of HD it falls on, so one chain of
                ' dimensions runs left of the peak high and another runs from it rightward.
                If rbXBnd.MinX < HD Then
                    Pt1 = New sPoint2D(rbXBnd.MinX, 0)
                    XPts.Add(Pt1)
                Else
                    Pt1 = New sPoint2D(rbXBnd.MinX, 0)
                    XGapPts.Add(Pt1)
                End If
                If rbXBnd.MaxX < HD Then
                    Pt1 = New sPoint2D(rbXBnd.MaxX, 0)
                    XPts.Add(Pt1)
                Else
                    Pt1 = New sPoint2D(rbXBnd.MaxX, 0)
                    XGapPts.Add(Pt1)
                End If
            Next n
            XPts.SortByCordinate("X", False)
            XPts.RemoveDuplicates()
            XGapPts.SortByCordinate("X", False)
            XGapPts.RemoveDuplicates()
            'GEN PT AND FIND DX STARTS AT -ive coord
            If IsEven(PkID) Then
                ' Rows for even-numbered peaks sit a further inDy higher, so neighbouring rows are
                ' staggered. For example, MaxY 400, inY1 100 and inDy 150 give 500 for odd peaks
                ' and 650 for even ones.
                YCrd = PkBnds.MaxY + inY1 + inDy
            Else
                YCrd = PkBnds.MaxY + inY1
            End If
            'main points first
            PtXs = XPts.GetUniqueOrdinates(inMinDim, "X", True)
            k = PtXs.GetUpperBound(0)
            ' Each pair of consecutive ordinates becomes one dimension, and a gap of inMinDim or
            ' less gets no line. For example, ordinates 0, 40 and 1200 with inMinDim 50 give only
            ' the 40-to-1200 dimension, labelled 1160 in work units.
            For i = 1 To k - 1
                Dx = PtXs(i + 1) - PtXs(i)
                If Dx > inMinDim Then
                    TextX = cApp.WorkUnits.ConvertUnitAndFormatBarLength(Dx)
                    LnX = New sDimLine2D(TextX, PtXs(i), YCrd, PtXs(i + 1), YCrd)
                    Lines.Add(LnX)
                End If
            Next i
            'gap points first
            PtXs = XGapPts.GetUniqueOrdinates(inMinDim, "X", True)
            k = PtXs.GetUpperBound(0)
            For i = 1 To k - 1
                Dx = PtXs(i + 1) - PtXs(i)
                If Dx > inMinDim Then
                    TextX = cApp.WorkUnits.ConvertUnitAndFormatBarLength(Dx)
                    LnX = New sDimLine2D(TextX, PtXs(i), YCrd, PtXs(i + 1), YCrd)
                    Lines.Add(LnX)
                End If
            Next i
        Next PkID
        Return Lines
    End Function

    ''' <summary>
    ''' Bottom counterpart of GetTopDimLinesInElevations. Rows go below the lowest bar bound of each
    ''' peak and move a further inDy down for even peaks. Support faces are added only when there is
    ''' one peak fewer than supports: the right face of the support before the span goes to XPts and
    ''' the left face of the support after it goes to XGapPts. XGapPts is dimensioned before XPts.
    ''' </summary>
    Function GetBotDimLinesInElevations(ByVal inSups As sSDBeamSupports, ByVal inY1 As Double, ByVal inDy As Double, ByVal inMinDim As Double) As sDimLines2D
        Dim PkCnt, SupCnt, PkID, i, j, k, n As Integer
        Dim Peak As sSDAstPeak
        Dim PkExts As sRebarExtents
        Dim PkBnds As sBounds2D
        Dim HD, YCrd As Double
        Dim rbXBnd As sBounds2D
        Dim rbX As sRebarExtentSingle
        Dim XPts, XGapPts As sPoints2D
        Dim PtXs() As Double
        Dim Pt1 As sPoint2D
        Dim XPt1 As sPoint2D
        Dim Dx As Double
        Dim TextX As String
        Dim LnX As sDimLine2D
        'insert horzional dim lines
        Dim Lines As New sDimLines2D(0)
        PkCnt = Peaks.Count
        SupCnt = inSups.Count
        For PkID = 1 To PkCnt
            Peak = Peaks(PkID)
            PkExts = Peak.BarExts
            XPts = New sPoints2D(0)
            XGapPts = New sPoints2D(0)
            Peak = Peaks(PkID)
            HD = Peak.High.Dist
            'add lines from points over beams
            If PkCnt = SupCnt - 1 Then
                XPt1 = New sPoint2D(inSups(PkID).X2, 0)
                XPts.Add(XPt1)
                XPt1 = New sPoint2D(inSups(PkID + 1).X1, 0)
                XGapPts.Add(XPt1)
            End If
            'get bounds of bars at this peak
            PkBnds = New sBounds2D(0.0#)
            j = PkExts.Count
            For n = 1 To j
                rbX = PkExts(n)
                PkBnds.Update(rbX.Bounds.ToBounds2D)
            Next n
            'add from end of bars
            For n = 1 To j
                rbX = PkExts(n)
                rbXBnd = rbX.Bounds.ToBounds2D
                If rbXBnd.MinX < HD Then
                    Pt1 = New sPoint2D(rbXBnd.MinX, 0)
                    XPts.Add(Pt1)
                Else
                    Pt1 = New sPoint2D(rbXBnd.MinX, 0)
                    XGapPts.Add(Pt1)
                End If
                If rbXBnd.MaxX < HD Then
                    Pt1 = New sPoint2D(rbXBnd.MaxX, 0)
                    XPts.Add(Pt1)
                Else
                    Pt1 = New sPoint2D(rbXBnd.MaxX, 0)
                    XGapPts.Add(Pt1)
                End If
            Next n
            XPts.SortByCordinate("X", False)
            XPts.RemoveDuplicates()
            XGapPts.SortByCordinate("X", False)
            XGapPts.RemoveDuplicates()
            'GEN PT AND FIND DX STARTS AT -ive coord
            If IsEven(PkID) Then
                ' Example: MinY -400, inY1 100 and inDy 150 give -650 for even peaks and -500 for
                ' odd ones.
                YCrd = PkBnds.MinY - inY1 - inDy
            Else
                YCrd = PkBnds.MinY - inY1
            End If
            'main points first
            PtXs = XGapPts.GetUniqueOrdinates(inMinDim, "X", True)
            k = PtXs.GetUpperBound(0)
            For i = 1 To k - 1
                Dx = PtXs(i + 1) - PtXs(i)
                If Dx > inMinDim Then
                    TextX = cApp.WorkUnits.ConvertUnitAndFormatBarLength(Dx)
                    LnX = New sDimLine2D(TextX, PtXs(i), YCrd, PtXs(i + 1), YCrd)
                    Lines.Add(LnX)
                End If
            Next i
            'gap points first
            PtXs = XPts.GetUniqueOrdinates(inMinDim, "X", True)
            k = PtXs.GetUpperBound(0)
            For i = 1 To k - 1
                Dx = PtXs(i + 1) - PtXs(i)
                If Dx > inMinDim Then
                    TextX = cApp.WorkUnits.ConvertUnitAndFormatBarLength(Dx)
                    LnX = New sDimLine2D(TextX, PtXs(i), YCrd, PtXs(i + 1), YCrd)
                    Lines.Add(LnX)
                End If
            Next i
        Next PkID
        Return Lines
    End Function

    ''' <summary>
    ''' Only Peaks is written inside the profile element; Points and ProfileType are not saved, so a
    ''' profile read back holds peaks alone.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        If XMLTag = "" Then XMLTag = "SDAstProfile"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            Peaks.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads lines until the end of the file, the caller's end tag or this profile's closing tag,
    ''' and hands any SDAstPeaks element to Peaks. Option Compare Text makes these tag matches
    ''' case-insensitive.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do
            If inFile.EOF Then Exit Do
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "SDAstPeaks" : Peaks.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag : Exit Do
                Case "/" & XMLTag : Exit Do
            End Select
        Loop
    End Function
    ''' <summary>
    ''' Synchronises each peak with the peak at the same index in inPrev, but only when both
    ''' profiles have the same number of peaks; otherwise nothing changes.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As sSDAstProfile) As FunctionResponse
        If Peaks.Count = inPrev.Peaks.Count Then
            Dim Co As Integer
            For Co = 1 To Peaks.Count
                Peaks(Co).SynchoriseWithPrevious(inPrev.Peaks(Co))
            Next Co
        End If
    End Function
End Structure

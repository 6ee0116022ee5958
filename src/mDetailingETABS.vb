Option Compare Text
Option Strict Off
Option Explicit On

Imports CSConcrete12
Imports System.Math
Module mDetailingETABS

    ''' <summary>
    ''' Works in three passes: joints of a centre line with itself, ends of one centre line on
    ''' interior points of another, then marking hidden joint segments. inOLs(K) must be the
    ''' outline of inPLs(K), so both collections must keep the same order and count. Points are
    ''' numbered from 1.
    ''' </summary>
    Public Function CombineWallBeamOutlines(ByVal inPLs As sPolyLines2D, ByVal inOLs As sPolyLines2D) As sPolyLines2D

        Dim N, I, J, K As Integer
        Dim A As sPoint2D
        Dim B As sPoint2D
        Dim skipPt1 As sPoint2D, skipPt2 As sPoint2D, pt0 As sPoint2D, idx As Integer
        'Modify the Outlines based on Wall:
        N = inPLs.Count()

        'First modifying inolution Points:
        For I = 1 To N
            J = inPLs(I).Points.Count()
            pt0 = inPLs(I).Points(1)
            B = inPLs(I).Points(J)
            ' Only interior points 2 to J-1 count as self joints.
            For K = 2 To J - 1
                ' ElseIf makes the first-point check win: if both ends sit on the same
                ' interior point, only the 1-to-K joint is handled. A first point matching
                ' several interior points makes one call per match.
                If pt0.CheckOnPoint(inPLs(I).Points(K)) = True Then
                    ModifySelfOutlineFor1ToKJoint(I, K, inPLs, inOLs)
                ElseIf B.CheckOnPoint(inPLs(I).Points(K)) = True Then
                    ModifySelfOutlineForNToKJoint(I, K, inPLs, inOLs)
                End If
            Next K
        Next I

        'Modifying the Outlines based on Wall
        For I = 1 To N
            J = inPLs(I).Points.Count()
            skipPt1 = inPLs(I).Points(1)
            skipPt2 = inPLs(I).Points(J)
            For K = 1 To N
                If I <> K Then
                    J = inPLs(K).Points.Count()
                    Dim L, M As Integer, ptM As sPoint2D
                    For M = 2 To J - 1
                        If skipPt1.CheckOnPoint(inPLs(K).Points(M)) Then
                            ModifyOutlineJForPLI1ToKJoint(K, I, M, inPLs, inOLs)
                        ElseIf skipPt2.CheckOnPoint(inPLs(K).Points(M)) Then
                            ModifyOutlineJForPLINToKJoint(K, I, M, inPLs, inOLs)
                        End If

                        'If OL Pt is on Wall's Pt:
                    Next M
                End If
            Next K
        Next I

        Dim O, P, ctr, poiD1, poiD2 As Integer

        'Identify OutlinePts which are on the Wall:
        For K = 1 To N
            J = inPLs(K).Points.Count()
            O = inOLs(K).Points.Count()
            'Check All Points of the Outline:
            For P = 1 To O
                Dim ptO As sPoint2D, K0 As Integer
                ptO = inOLs(K).Points(P)
                'Check for the Point ON any Line:
                For L = 1 To J
                    If ptO.CheckOnPoint(inPLs(K).Points(L)) Then
                        ' Runs after every splice because each ptOdd inserted into an outline
                        ' is a point of its own centre line. An outline point equal to a
                        ' centre-line point marks two segments as hidden joint lines: the one
                        ' ending at it (P-1) and the one starting at it (P). For P = 1 the
                        ' first entry is 0. A point matching two centre-line points adds its
                        ' pair twice.
                        poiD1 = inOLs(K).DummyLineID.GetUpperBound(0)
                        ReDim Preserve inOLs.PLines(K).DummyLineID(poiD1 + 2)
                        inOLs.PLines(K).DummyLineID(poiD1 + 1) = P - 1
                        inOLs.PLines(K).DummyLineID(poiD1 + 2) = P
                    End If
                Next L
            Next P
        Next K

        'Send It Back:
        Return inOLs


    End Function

    ''' <summary>
    ''' Handles a centre line whose first point returns onto its own interior point inK. The
    ''' first and second-to-last outline edges are run onto the outline, and ptOdd is spliced in
    ''' between the two hits.
    ''' </summary>
    Private Function ModifySelfOutlineFor1ToKJoint(ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim L, M, J, W1, W2, W1ID, W2ID As Integer, FR As New FunctionResponse, LF, LB, L1, L2 As sLine2D, ptV As sPoint2D
        Dim pt0, pt1, pt2, pt3(), ptLF, ptRB, ptV1, ptV2, ptOdd As sPoint2D
        Dim BL As sPolyLine2D
        'Get First Point on the Plane:
        With inPls(inI)
        End With
        'Get the Outline:
        With inOLs(inI)
            M = .Points.Count()
            LF = New sLine2D(.Points(M - 1), .Points(M))
            LB = New sLine2D(.Points(1), .Points(2))
            L2 = New sLine2D(.Points(M - 1), .Points(M - 2))

            'Find Intersection Points:
            Dim LP As sLine2D
            ReDim pt3(0)
            For L = 3 To M - 4
                With LP
                    .Pt1 = inOLs(inI).Points(L)
                    .Pt2 = inOLs(inI).Points(L + 1)
                End With
                If SegmentIntersection2D(LF, LP, pt3) = LineLineChecks.Intersect Then
                    ptV = pt3(1)
                    ptV.Tag = "Valid"
                End If
            Next L

            ' Segments sharing a point with LB or L2 (1, 2 and M-3 to M-1) are left out, so a
            ' common corner cannot be picked as a hit. With fewer than 7 points the range 3 to
            ' M-4 is empty, both searches find nothing and the outline is left unchanged.
            ptV1 = FindNearestIntersectionPointWithPline(LB, inOLs(inI), 3, M - 4)
            ptV2 = FindNearestIntersectionPointWithPline(L2, inOLs(inI), 3, M - 4)

        End With

        If ptV1.Tag = "" Or ptV2.Tag = "" Then
            'Do Nothing, No Intersection Point:
        Else
            'Point is Intersecting on a line on this Outline
            'Add the Point:
            ptOdd = inPls(inI).Points(inK)
            ' Tags reaching here are segment numbers written by
            ' FindNearestIntersectionPointWithPline, since empty Tags were filtered above.
            W1 = Int32.Parse(ptV1.Tag)
            W2 = Int32.Parse(ptV2.Tag)
            ' W1 and W2 are the segment numbers hit by the two edge lines. With a gap of 1 the
            ' segments are neighbours and point W1+1 is their shared corner, so it is
            ' overwritten, not kept. With a gap of 2, points W1+1 and W1+2 bound the one
            ' segment between and both are replaced. Otherwise nothing is overwritten and the
            ' points between the hits stay.
            Select Case Abs(W2 - W1)
                Case 1
                    'Relation: ABCDEFG
                    'New Relation: 
                    '      A  C D  B  F G     ' A(1) C(2) D(3) B(4) E(5) F(6) G(7)
                    'Step 1: Update Point Next to ptLF
                    'Step 2: Update ptOdd
                    'Step 3: Add pt0 elsewhere    
                    inOLs.PLines(inI).Points(W1 + 1) = ptV1
                    inOLs.PLines(inI).Points.InsertPoint(ptOdd, W1 + 1)
                    inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)

                Case 2
                    'Relation: ABCDEFG
                    'New Relation: 
                    '      A  C D  E  B F G   'A(1) C(2) D(3) E(4) B(5) F(6) G(7) 
                    'Step 1: Update Point Next to ptLF
                    'Step 2: Update ptOdd
                    'Step 3: Add pt0 elsewhere    
                    inOLs.PLines(inI).Points(W1 + 1) = ptV1
                    inOLs.PLines(inI).Points(W1 + 2) = ptOdd
                    inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)

                Case Else

                    'Relation AB INDICES ARE INCREMENTED:
                    inOLs.PLines(inI).Points.InsertPoint(ptV1, W1)
                    inOLs.PLines(inI).Points.InsertPoint(ptOdd, W1 + 1)
                    inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)

            End Select

            ' Count is read again after the splice so the last two slots are addressed from
            ' the new end.
            M = inOLs.PLines(inI).Points.Count()

            ' LB started at point 1 and L2 at point M-1, so these slots move to where those
            ' edges met the outline, and the last point becomes the centre-line point ptOdd.
            inOLs.PLines(inI).Points(1) = ptV1
            inOLs.PLines(inI).Points(M - 1) = ptV2
            inOLs.PLines(inI).Points(M) = ptOdd
        End If

    End Function

    ''' <summary>
    ''' Handles a centre line whose last point returns onto its own interior point inK. The
    ''' outline segment holding that point gives the edge lines instead of the outline ends.
    ''' </summary>
    Private Function ModifySelfOutlineForNToKJoint(ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim L, M, J, W1, W2, W1ID, W2ID As Integer, FR As New FunctionResponse, LF, LB, L1, L2 As sLine2D, ptV As sPoint2D
        Dim pt0, pt1, pt2, pt3(), ptLF, ptRB, ptV1, ptV2, ptOdd As sPoint2D
        Dim BL As sPolyLine2D
        'Get First Point on the Plane:
        With inPls(inI)

        End With
        'Get the Outline:
        With inOLs(inI)
            J = .Points.Count()

            ptOdd = inPls(inI).Points(inK)
            L = inOLs(inI).GetLineIDContainingPoint(ptOdd)
            ' L2 reads point L-1 and L1 reads point L+2, so a containing segment of 1 or past
            ' J-2, or none at all (0), leaves the outline as is.
            If L <= 1 Or L > J - 2 Then
                'Do Nothing;
            Else
                LB = New sLine2D(.Points(L), .Points(L + 1))
                L2 = New sLine2D(.Points(L), .Points(L - 1))

                L1 = New sLine2D(.Points(L + 1), .Points(L + 2))
                'Find Intersection Points:
                Dim LP As sLine2D
                ReDim pt3(0)
                For M = 1 To J - 1
                    If M <> L And M <> L - 1 And M <> L + 1 Then
                        LP.Pt1 = .Points(M)
                        LP.Pt2 = .Points(M + 1)
                        If SegmentIntersection2D(LB, LP, pt3) = LineLineChecks.Intersect Then
                            ptV = pt3(1)
                            ptV.Tag = "Valid"
                        End If
                    End If
                Next M

                ' Segments L-2 to L+2 are skipped because each is L2, LB or L1 or shares a
                ' point with one of them.
                ptV1 = FindNearestIntersectionPointWithPline(L1, inOLs(inI), 1, J - 1, L - 2, L + 2)
                ptV2 = FindNearestIntersectionPointWithPline(L2, inOLs(inI), 1, J - 1, L - 2, L + 2)

                If ptV1.Tag = "" Or ptV2.Tag = "" Then
                    'Do Nothing, No Intersection Point:
                    Return FR
                End If
                'Point is Intersecting on a line on this Outline
                'Add the Point:

                W1 = Int32.Parse(ptV1.Tag)
                W2 = Int32.Parse(ptV2.Tag)
                Select Case Abs(W2 - W1)
                    Case 1
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  B  F G     ' A(1) C(2) D(3) B(4) E(5) F(6) G(7)
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere 
                        inOLs.PLines(inI).Points(W1 + 1) = ptV1
                        inOLs.PLines(inI).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)

                    Case 2
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  E  B F G   'A(1) C(2) D(3) E(4) B(5) F(6) G(7) 
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere 
                        inOLs.PLines(inI).Points(W1 + 1) = ptV1
                        inOLs.PLines(inI).Points(W1 + 2) = ptOdd
                        inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)
                    Case Else
                        'Relation AB INDICES ARE INCREMENTED:
                        inOLs.PLines(inI).Points.InsertPoint(ptV1, W1)
                        inOLs.PLines(inI).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inI).Points.InsertPoint(ptV2, W1 + 2)

                End Select

                ' The splice shifted the indices, so the segment holding ptOdd is looked up
                ' again before the points around it are set.
                L = inOLs(inI).GetLineIDContainingPoint(ptOdd)

                inOLs.PLines(inI).Points(L) = ptV2
                inOLs.PLines(inI).Points.InsertPoint(ptOdd, L)
                inOLs.PLines(inI).Points(L + 2) = ptV1
            End If



        End With

    End Function

    ''' <summary>
    ''' Handles the end of centre line inI on interior point inK of centre line inJ. Edges from
    ''' the ends of outline inI are met with outline inJ, which takes the splice.
    ''' </summary>
    Private Function ModifyOutlineJForPLI1ToKJoint(ByVal inJ As Integer, ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim L, M, J, W1, W2, W1ID, W2ID As Integer, FR As New FunctionResponse, LF, LB, L1, L2 As sLine2D, ptV As sPoint2D
        Dim pt0, pt1, pt2, pt3(), ptLF, ptRB, ptV1, ptV2, ptOdd As sPoint2D
        Dim BL As sPolyLine2D, K As Integer
        'Get First Point on the Plane:
        With inPls(inI)
        End With
        'Get the Outline:
        With inOLs(inJ)
            M = .Points.Count()

            'Check the Joint and IF the PLI is 1st, then add this on Other OL:
            With inOLs(inI)
                J = .Points.Count()
                ' The edge lines come from outline inI while the search covers every segment
                ' of outline inJ, so no segments are skipped here.
                LF = New sLine2D(.Points(J - 1), .Points(J))
                LB = New sLine2D(.Points(1), .Points(2))
                L2 = New sLine2D(.Points(J - 1), .Points(J - 2))

                'Find Intersection Points:
                Dim LP As sLine2D
                ReDim pt3(0)
                For L = 1 To M - 1
                    LP.Pt1 = inOLs(inJ).Points(L)
                    LP.Pt2 = inOLs(inJ).Points(L + 1)
                    If SegmentIntersection2D(LF, LP, pt3) = LineLineChecks.Intersect Then
                        ptV = pt3(1)
                        ptV.Tag = "Valid"
                    End If
                Next L

                ptV1 = FindNearestIntersectionPointWithPline(LB, inOLs(inJ), 1, M - 1)
                ptV2 = FindNearestIntersectionPointWithPline(L2, inOLs(inJ), 1, M - 1)

            End With

            If ptV1.Tag = "" Or ptV2.Tag = "" Then
                'Do Nothing, No Intersection Point:
            Else
                'Point is Intersecting on a line on this Outline
                'Add the Point:
                With inPls(inJ)
                    ptOdd = .Points(inK)
                End With

                W1 = Int32.Parse(ptV1.Tag)
                W2 = Int32.Parse(ptV2.Tag)
                ' Same splice rules as in ModifySelfOutlineFor1ToKJoint, applied to outline
                ' inJ.
                Select Case Abs(W2 - W1)
                    Case 1
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  B  F G     ' A(1) C(2) D(3) B(4) E(5) F(6) G(7)
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere
                        inOLs.PLines(inJ).Points(W1 + 1) = ptV1
                        inOLs.PLines(inJ).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)

                    Case 2
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  E  B F G   'A(1) C(2) D(3) E(4) B(5) F(6) G(7) 
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere
                        inOLs.PLines(inJ).Points(W1 + 1) = ptV1
                        inOLs.PLines(inJ).Points(W1 + 2) = ptOdd
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)
                    Case Else
                        'Relation AB INDICES ARE INCREMENTED:
                        inOLs.PLines(inJ).Points.InsertPoint(ptV1, W1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)

                End Select

                J = inOLs.PLines(inI).Points.Count()

                inOLs.PLines(inI).Points(1) = ptV1
                inOLs.PLines(inI).Points(J - 1) = ptV2
                inOLs.PLines(inI).Points(J) = ptOdd
            End If
        End With

    End Function

    ''' <summary>
    ''' Last-point counterpart of the above. The edge lines come from the segment of outline inI
    ''' that holds the joint point.
    ''' </summary>
    Private Function ModifyOutlineJForPLINToKJoint(ByVal inJ As Integer, ByVal inI As Integer, ByVal inK As Integer, ByRef inPls As sPolyLines2D, ByVal inOLs As sPolyLines2D) As FunctionResponse
        Dim L, M, J, W1, W2, W1ID, W2ID As Integer, FR As New FunctionResponse, LF, LB, L1, L2 As sLine2D, ptV As sPoint2D
        Dim pt0, pt1, pt2, pt3(), ptLF, ptRB, ptV1, ptV2, ptOdd As sPoint2D
        Dim BL As sPolyLine2D, K As Integer
        'Get First Point on the Plane:
        With inPls(inI)
        End With
        'Get the Outline:
        With inOLs(inJ)
            M = .Points.Count()

            'Check the Joint and IF the PLI is 1st, then add this on Other OL:
            With inOLs(inI)
                J = inOLs(inI).Points.Count()

                'Find Intersection Points:
                Dim LP As sLine2D
                With inPls(inJ)
                    ptOdd = .Points(inK)
                End With

                ' The joint point belongs to centre line inJ but is located on outline inI,
                ' whose segment K gives the three edge lines.
                K = inOLs(inI).GetLineIDContainingPoint(ptOdd)
                If K <= 1 Or K > J - 2 Then
                    Return FR
                End If

                LB = New sLine2D(.Points(K), .Points(K + 1))
                L2 = New sLine2D(.Points(K), .Points(K - 1))

                L1 = New sLine2D(.Points(K + 1), .Points(K + 2))
                'Find Intersection Points:
                ReDim pt3(0)
                For L = 1 To M - 1
                    LP.Pt1 = inOLs(inJ).Points(L)
                    LP.Pt2 = inOLs(inJ).Points(L + 1)
                    If SegmentIntersection2D(LB, LP, pt3) = LineLineChecks.Intersect Then
                        ptV = pt3(1)
                        ptV.Tag = "Valid"
                    End If
                Next L

                ptV1 = FindNearestIntersectionPointWithPline(L1, inOLs(inJ), 1, M - 1)
                ptV2 = FindNearestIntersectionPointWithPline(L2, inOLs(inJ), 1, M - 1)

            End With

            If ptV1.Tag = "" Or ptV2.Tag = "" Then
                'Do Nothing, No Intersection Point:
            Else
                'Point is Intersecting on a line on this Outline
                'Add the Point:
                W1 = Int32.Parse(ptV1.Tag)
                W2 = Int32.Parse(ptV2.Tag)
                Select Case Abs(W2 - W1)
                    Case 1
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  B  F G     ' A(1) C(2) D(3) B(4) E(5) F(6) G(7)
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere
                        inOLs.PLines(inJ).Points(W1 + 1) = ptV1
                        inOLs.PLines(inJ).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)

                    Case 2
                        'Relation: ABCDEFG
                        'New Relation: 
                        '      A  C D  E  B F G   'A(1) C(2) D(3) E(4) B(5) F(6) G(7) 
                        'Step 1: Update Point Next to ptLF
                        'Step 2: Update ptOdd
                        'Step 3: Add pt0 elsewhere
                        inOLs.PLines(inJ).Points(W1 + 1) = ptV1
                        inOLs.PLines(inJ).Points(W1 + 2) = ptOdd
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)
                    Case Else
                        'Relation AB INDICES ARE INCREMENTED:
                        inOLs.PLines(inJ).Points.InsertPoint(ptV1, W1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptOdd, W1 + 1)
                        inOLs.PLines(inJ).Points.InsertPoint(ptV2, W1 + 2)

                End Select

                K = inOLs(inI).GetLineIDContainingPoint(ptOdd)

                inOLs.PLines(inI).Points(K) = ptV2

                inOLs.PLines(inI).Points.InsertPoint(ptOdd, K)

                inOLs.PLines(inI).Points(K + 2) = ptV1
            End If
        End With

    End Function

    ''' <summary>
    ''' Returns the crossing of inLine with segments inK1 to inK2 that lies nearest to
    ''' inLine.Pt2, with Tag set to the segment number. With no segment crossing it returns the
    ''' nearest ray hit, and with neither a point whose Tag is empty.
    ''' </summary>
    Private Function FindNearestIntersectionPointWithPline(ByVal inLine As sLine2D, ByVal inOL As sPolyLine2D, ByVal inK1 As Integer, ByVal inK2 As Integer) As sPoint2D
        Dim FR As New FunctionResponse, TPtObtainedLF As String, TCTPt As Integer = 0, C, M As Integer, D As sDistance
        M = inOL.Points.Count()

        Dim LP As sLine2D, SPt() As sPoint2D, VBool As Boolean = False
        ' SPt is filled from index 1 with slot 0 left empty. inK2 must stay at most M-1 so
        ' that Points(L+1) exists and every hit fits.
        ReDim SPt(M)

        For L = inK1 To inK2
            Dim pt2(0) As sPoint2D
            LP.Pt1 = inOL.Points(L)
            LP.Pt2 = inOL.Points(L + 1)
            If SegmentIntersection2D(inLine, LP, pt2) = LineLineChecks.Intersect Then
                TCTPt = TCTPt + 1
                SPt(TCTPt) = pt2(1)
                SPt(TCTPt).Tag = L.ToString()
                ' W is reused as the sort key, the distance from inLine.Pt2, so the direction
                ' each caller builds its line in decides which hit counts as nearest.
                SPt(TCTPt).W = pt2(1).DistanceFromPoint(inLine.Pt2)


                VBool = True
            End If
        Next L

        If VBool = True Then
            ReDim Preserve SPt(TCTPt)
            Return FindLeastDistancePoint(SPt)
        Else
            'Find Nearest Ray Casted Point:
            TCTPt = 0
            For L = inK1 To inK2
                Dim ptX As sPoint2D = Nothing
                LP.Pt1 = inOL.Points(L)
                LP.Pt2 = inOL.Points(L + 1)
                If RayIntersection2D(inLine, LP, ptX) = LineLineChecks.Intersect Then
                    TCTPt = TCTPt + 1
                    SPt(TCTPt) = ptX

                    SPt(TCTPt).W = ptX.DistanceFromPoint(inLine.Pt2)
                    SPt(TCTPt).Tag = L.ToString()
                End If
            Next L
            ReDim Preserve SPt(TCTPt)
            Return FindLeastDistancePoint(SPt)
        End If

    End Function

    ''' <summary>
    ''' Same search as the overload above, ignoring segments inSkip1 to inSkip2 inclusive in
    ''' both passes.
    ''' </summary>
    Private Function FindNearestIntersectionPointWithPline(ByVal inLine As sLine2D, ByVal inOL As sPolyLine2D, ByVal inK1 As Integer, ByVal inK2 As Integer, ByVal inSkip1 As Integer, ByVal inSkip2 As Integer) As sPoint2D
        Dim FR As New FunctionResponse, TPtObtainedLF As String, TCTPt As Integer = 0, C, M As Integer, D As sDistance
        M = inOL.Points.Count()

        Dim LP As sLine2D, SPt() As sPoint2D, VBool As Boolean = False
        ReDim SPt(M)

        For L = inK1 To inK2
            Dim pt2(0) As sPoint2D
            If L < inSkip1 Or L > inSkip2 Then
                LP.Pt1 = inOL.Points(L)
                LP.Pt2 = inOL.Points(L + 1)
                If SegmentIntersection2D(inLine, LP, pt2) = LineLineChecks.Intersect Then
                    TCTPt = TCTPt + 1
                    SPt(TCTPt) = pt2(1)
                    SPt(TCTPt).Tag = L.ToString()
                    SPt(TCTPt).W = pt2(1).DistanceFromPoint(inLine.Pt2)
                    VBool = True
                End If
            End If
        Next L

        If VBool = True Then
            ReDim Preserve SPt(TCTPt)
            Return FindLeastDistancePoint(SPt)
        Else
            'Find Nearest Ray Casted Point:
            For L = inK1 To inK2
                If L < inSkip1 Or L > inSkip2 Then
                    Dim ptX As sPoint2D = Nothing
                    LP.Pt1 = inOL.Points(L)
                    LP.Pt2 = inOL.Points(L + 1)
                    If RayIntersection2D(inLine, LP, ptX) = LineLineChecks.Intersect Then
                        TCTPt = TCTPt + 1
                        SPt(TCTPt) = ptX
                        SPt(TCTPt).W = ptX.DistanceFromPoint(inLine.Pt2)
                        SPt(TCTPt).Tag = L.ToString()
                    End If
                End If

            Next L
            ReDim Preserve SPt(TCTPt)
            Return FindLeastDistancePoint(SPt)
        End If

    End Function

    Private Function FindLeastDistancePoint(ByVal inPt() As sPoint2D) As sPoint2D
        Dim U, I As Integer, M, N, A As Double

        'Find the least distance point:

        U = inPt.GetUpperBound(0)
        Dim J As Integer, K As Integer
        ' N starts at Single.MaxValue, so a point whose W is not below it is never chosen.
        N = Single.MaxValue

        For J = 1 To U
            If inPt(J).W < N Then
                N = inPt(J).W
                K = J
            End If
        Next J
        ' If no entry was filled, K stays 0 and slot 0 is returned. Callers never fill that
        ' slot and test its Tag against an empty string to detect no hit. Ties keep the lower
        ' index, which is the lower segment number.
        Return inPt(K)
    End Function

    ''' <summary>
    ''' Reads an area's mid-plane as sGMArea.WriteToXML writes it: IDName, DispTag, MemberTag,
    ''' PointCount and one attribute line per point (X, Y, Z in order), until inEndTag.
    ''' </summary>
    Public Function ReadMidPlaneFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sGMArea
        Dim outArea As sGMArea
        Dim PtCount As Integer = 0
        outArea.Points = New sGMPoints(0)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : outArea.IDName = inFile.ValString
                Case "DispTag" : outArea.DispTag = inFile.ValString
                Case "MemberTag" : outArea.MembTag = inFile.ValString
                Case "PointCount"
                Case inEndTag
                    Exit Do
                Case Else
                    If inFile.GetLineType = XMLLineTypes.Attributes Then
                        PtCount += 1
                        ReDim Preserve outArea.Points.Points(PtCount)
                        outArea.Points.Points(PtCount) = New sGMPoint(inFile.AttributesDouble(","))
                    End If
            End Select
        Loop
        Return outArea
    End Function

    ''' <summary>
    ''' True when inPt lies on a segment of inPL within inTol.
    ''' </summary>
    Friend Function CheckPointOnPolyline(ByVal inPL As sPolyLine2D, ByVal inPt As sPoint2D, ByVal inTol As Double) As Boolean
        For i As Integer = 1 To inPL.Points.Count - 1
            Dim aSeg As New sLine2D(inPL.Points(i), inPL.Points(i + 1))
            If aSeg.IsPointOnLine(inPt, inTol) Then Return True
        Next i
        Return False
    End Function

    ''' <summary>
    ''' Elevation of a member seen along inLine, from its plan polygons (which this moves). X is
    ''' measured along inLine from Pt1 and Y runs from inZ1 to inZ2, one strip between each pair of
    ''' visible X points of the first polygon. The member must reach over the line's length and lie
    ''' partly in front of it, within inViewDepth; otherwise the set is empty.
    ''' </summary>
    Friend Function GetPolygonsInElevationFromPlan(ByVal inPlan As sPolygons2D, ByVal inLine As sLine2D, ByVal inViewDepth As Double, _
                                                   ByVal inZ1 As Double, ByVal inZ2 As Double) As sPolygons2D
        Dim aB As New sBounds2D(0.0)
        Dim outPgs As New sPolygons2D(0)
        If inPlan.Count() > 0 Then
            inPlan.Move(-inLine.Pt1.X, -inLine.Pt1.Y)
            inPlan.Rotate(inLine.AngleDeg())
            inPlan.UpdateBounds(aB)
            If aB.MaxX > 0 And aB.MinX < inLine.Length() And aB.MaxY > 0 And aB.MinY < inViewDepth Then
                Dim aPts As sPoints2D = inPlan(1).GetVisiblePointsOnXAxis()
                Dim aCount As Integer = aPts.Count()
                If aCount > 1 Then
                    outPgs = New sPolygons2D(aCount - 1)
                    For i As Integer = 1 To aCount - 1
                        outPgs.Polygons(i).MakeFromLineAlongX(New sLine2D(aPts(i), aPts(i + 1)), inZ1, inZ2, False)
                    Next i
                End If
            End If
        End If
        Return outPgs
    End Function
End Module

Option Compare Text
Option Explicit On
Imports Microsoft.DirectX
Module modPlaneCylinderSphere
    ''' <summary>
    ''' Builds a new mesh holding the areas whose tag matches inReturn, in input order.
    ''' </summary>
    Public Function ExtractClippedMesh(ByVal inMesh As sGMAreas, ByVal inReturn As ClipReturnTypes) As sGMAreas
        'Given a clipped mesh with AREA.TAGS as IN/On/OUT.
        'Extracts and returns the requested area based on inReturn.Possible values:
        'All/Inside/OnBoundary/Outside 
        '
        Dim AreaLp As Integer, mAreaTot As Integer, mRetAreas As Integer
        Dim mOutMesh As sGMAreas
        '
        mAreaTot = inMesh.Count
        ' Sized for the worst case, then trimmed to the matches found.
        mOutMesh = New sGMAreas(mAreaTot)
        '
        For AreaLp = 1 To mAreaTot
            Select Case inReturn
                ' None returns an empty mesh.
                Case ClipReturnTypes.None
                    'Skip
                Case ClipReturnTypes.All
                    ' All returns every area whatever its tag, including "Delete" or none.
                    mRetAreas += 1
                    mOutMesh(mRetAreas) = inMesh(AreaLp)

                Case ClipReturnTypes.Inside 'Return Only Inside Areas
                    ' Option Compare Text makes the tag tests case-insensitive.
                    If inMesh(AreaLp).Tag <> "In" Then Continue For
                    mRetAreas += 1
                    mOutMesh(mRetAreas) = inMesh(AreaLp)

                Case ClipReturnTypes.Outside 'Return Only Outside Areas
                    If inMesh(AreaLp).Tag <> "Out" Then Continue For
                    mRetAreas += 1
                    mOutMesh(mRetAreas) = inMesh(AreaLp)

                Case ClipReturnTypes.OnBoudary 'Return Only OnBoudary Areas
                    If (inMesh(AreaLp).Tag = "On") Then
                        mRetAreas += 1
                        mOutMesh(mRetAreas) = inMesh(AreaLp)
                    End If
            End Select
        Next
        ReDim Preserve mOutMesh.Areas(mRetAreas)
        ExtractClippedMesh = mOutMesh
        '
    End Function
    ''' <summary>
    ''' Circle centred at the XY origin. Returns True and sets only outP1, and only its X and Y,
    ''' when a root lies on the segment within PointMerge. Otherwise returns False and leaves outP1
    ''' unchanged.
    ''' </summary>
    Public Function CheckCircleLineIntersection(ByVal inR As Double, ByVal inLine As sGMLine, ByRef outP1 As sGMPoint, ByRef outP2 As sGMPoint) As Boolean


        ' Intersection of a line and a circle. 
        ' Uses the ratio of the distance of the point to the distance between the 2 points defining the line segment.


        'Determine the intersection points of line segment and circle. 
        'If the intesection exists - return the intersection point in outP1
        Dim dx, dy, disc As Double
        Dim dr As Double, cross As Double
        Dim sgn As Double, sqrtDisc As Double, drSq As Double
        With inLine
            dx = .Pt2.Model.X - .Pt1.Model.X
            dy = .Pt2.Model.Y - .Pt1.Model.Y
            dr = Math.Sqrt(dx * dx + dy * dy)
            ' Cross term x1*y2 - x2*y1, so disc = r^2*dr^2 - cross^2.
            cross = .Pt1.Model.X * .Pt2.Model.Y - .Pt2.Model.X * .Pt1.Model.Y
            disc = Math.Pow(inR, 2) * Math.Pow(dr, 2) - Math.Pow(cross, 2)
        End With
        ' A tangent or near-tangent line, with disc within tolerance, gives no point.
        If disc > cApp.Tol.PointMerge Then
            ' When dy is zero the sign is taken as +1.
            If dy < 0 Then
                sgn = -1
            Else
                sgn = 1
            End If
            drSq = Math.Pow(dr, 2)
            sqrtDisc = Math.Sqrt(Math.Pow(inR, 2) * drSq - Math.Pow(cross, 2))
            Dim defpt As New sGMPoint
            Dim DefPtx1 As Double
            Dim DefPtx2 As Double
            Dim DefPty1 As Double
            Dim DefPty2 As Double
            '             assign the points of intersection for both the roots of the quadratic equation
            DefPtx1 = (cross * dy + sgn * dx * sqrtDisc) / drSq
            DefPtx2 = (cross * dy - sgn * dx * sqrtDisc) / drSq
            DefPty1 = (-cross * dx + Math.Abs(dy) * sqrtDisc) / drSq
            DefPty2 = (-cross * dx - Math.Abs(dy) * sqrtDisc) / drSq

            ' Asssigning the Different combination of the roots and checking which ones are on the line 
            defpt.Model.X = DefPtx1
            defpt.Model.Y = DefPty1
            ' Candidates are tried in a fixed order and the first on the segment wins. In the
            ' example above, that is (0,1).
            If defpt.CheckOnLineXY(inLine, cApp.Tol.PointMerge) Then
                outP1 = defpt
                CheckCircleLineIntersection = True
                Exit Function
            End If

            defpt.Model.X = DefPtx2
            defpt.Model.Y = DefPty2
            If defpt.CheckOnLineXY(inLine, cApp.Tol.PointMerge) Then
                outP1 = defpt
                CheckCircleLineIntersection = True
                Exit Function
            End If

            defpt.Model.X = DefPtx1
            defpt.Model.Y = DefPty2
            If defpt.CheckOnLineXY(inLine, cApp.Tol.PointMerge) Then
                outP1 = defpt
                CheckCircleLineIntersection = True
                Exit Function
            End If

            defpt.Model.X = DefPtx2
            defpt.Model.Y = DefPty1
            If defpt.CheckOnLineXY(inLine, cApp.Tol.PointMerge) Then
                outP1 = defpt
                CheckCircleLineIntersection = True
                Exit Function
            End If


        End If

    End Function


    ''' <summary>
    ''' Tests an infinite line through inLine against a circle at inC0 of radius inR.
    ''' </summary>
    Public Function CheckCircleSegmentIntersection2D(ByVal inC0 As sPoint2D, ByVal inR As Double, ByVal inLine As sLine2D, ByRef outPt() As sPoint2D) As LineLineChecks


        Dim Lambda1 As Double
        Dim Lambda2 As Double
        Dim Lp As Integer
        'Find the intersection of an infitite LINE that is represented by inLine and a 
        'Circle that has a center inC0 and radius Inr
        'Algorithm: t^2.dot(d,d)+ 2t.Dot((P0-C0),d) + Dot(P0-C0,P0-C0)-r^2=0
        ' with line L=P0+td
        Dim d As Vector2
        Dim f As Vector2
        Dim T1 As Double
        '
        f = Vector2.Subtract(inLine.Pt1.ToVector2, inC0.ToVector2)
        d = inLine.ToVector
        ' Quarter discriminant of the quadratic in t.
        T1 = Math.Pow(Vector2.Dot(d, f), 2) - d.LengthSq * (f.LengthSq - Math.Pow(inR, 2))
        ' Negative: the line misses the circle.
        If T1 < 0 Then Return LineLineChecks.OutofSegment
        '
        Lambda1 = (-Vector2.Dot(d, f) + Math.Sqrt(T1)) / d.LengthSq
        Lambda2 = (-Vector2.Dot(d, f) - Math.Sqrt(T1)) / d.LengthSq
        '
        ReDim outPt(Lp)
        If ((Lambda1 > 0) And (Lambda1 < 1)) Then
            Lp += 1
            ReDim Preserve outPt(Lp)

        End If


        ' Intersect is returned whenever T1 >= 0, including tangency.
        Return LineLineChecks.Intersect
    End Function

End Module

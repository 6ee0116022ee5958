' Defines plane, cylinder and sphere value types; the plane and cylinder clip a mesh of quads.
' Each clip moves the mesh so Pt1 sits at the origin, rotates it so the plane normal lies on +X or
' the cylinder axis on +Z, tags areas In, Out, On or Delete, undoes the rotation and the move in
' reverse order, and passes the mesh to ExtractClippedMesh to keep the areas the ClipReturnTypes
' value asks for. UnitNormal and DirVector are set by the constructors. Option Compare Text makes
' the tag comparisons case-insensitive.
Option Compare Text
Option Explicit On
Public Structure sPlane
    Implements IComparable
    '
    Dim Pt1 As sPoint3D
    Dim Pt2 As sPoint3D
    Dim Pt3 As sPoint3D
    ''' <summary>
    ''' Cached by New; ClipQuads and CompareTo read this field instead of recomputing it.
    ''' </summary>
    Dim UnitNormal As sVector3
    '
    Public Sub New(ByVal inPt1 As sPoint3D, ByVal inPt2 As sPoint3D, ByVal inPt3 As sPoint3D)
        '
        Pt1 = inPt1
        Pt2 = inPt2
        Pt3 = inPt3
        UnitNormal = ComputeNormal()
        '
    End Sub
    ''' <summary>
    ''' Crosses Pt1-Pt2 with Pt2-Pt3 and normalizes, so the winding of the points decides which side
    ''' the normal faces: Pt1 (0,0,0), Pt2 (1,0,0), Pt3 (1,1,0) give (-1,0,0) x (0,-1,0) = (0,0,1).
    ''' </summary>
    Public Function ComputeNormal() As sVector3
        'Compute the normal vector of a plane, given three points.
        '
        Dim Vector1 As sVector3
        Dim Vector2 As sVector3
        Dim Norm As sVector3
        '
        Vector1 = sVector3.Subtract(Pt1.ToVector3, Pt2.ToVector3)
        Vector2 = sVector3.Subtract(Pt2.ToVector3, Pt3.ToVector3)
        '
        Norm = sVector3.Cross(Vector1, Vector2)
        Norm.Normalize()
        ComputeNormal = Norm
        '
    End Function

    ''' <summary>
    ''' inQuads is translated so Pt1 is the origin and rotated so the normal lies on +X, which makes
    ''' the plane X = 0 in that frame. Areas straddling it are split by ClipByYAxis and the pieces
    ''' appended, then the mesh is rotated and translated back before the tagged areas are filtered.
    ''' </summary>
    Public Function ClipQuads(ByVal inQuads As sGMAreas, ByVal inReturn As ClipReturnTypes) As sGMAreas
        'Clips a mesh of QUADS with this plane.
        'Uses a CLIP ABOUT Y axis 
        '
        Dim AreaLp As Integer, PtLp As Integer, mAreas As Integer, mPts As Integer
        Dim mXpos As Integer, mXneg As Integer
        Dim mTmpAreas As sGMAreas
        Dim mNewAreas() As sGMArea
        '
        Dim DatAngle As sVector3
        '
        inQuads.Move(-Pt1.X, -Pt1.Y, -Pt1.Z)
        'Rotate Mesh so that Plane NORMAL Axis is along X 
        DatAngle = UnitNormal
        '
        inQuads.TransformByMatrix(mVectors.GetMatrixForVectorAToVectorB(DatAngle, New sVector3(1, 0, 0)))
        'Classify Each AREA as (this plane is the Y0 plane)
        mAreas = inQuads.Count
        mTmpAreas = New sGMAreas(0)
        For AreaLp = 1 To mAreas
            mXneg = 0 : mXpos = 0
            With inQuads(AreaLp)
                mPts = .Points.Count
                For PtLp = 1 To mPts
                    With .Points(PtLp).Model
                        ' Points within PointMerge of X = 0 count on neither side, so a quad lying
                        ' in the plane ends up On.
                        If (.X >= cApp.Tol.PointMerge) Then mXpos += 1
                        If (.X <= -cApp.Tol.PointMerge) Then mXneg += 1
                    End With
                Next
            End With
            ' An area is Out or In only when at least four of its points lie clearly on that side,
            ' so a three-point area is always tagged On and sent to ClipByYAxis.
            If (mXpos >= 4) Then
                inQuads.Areas(AreaLp).Tag = "Out"
            ElseIf (mXneg >= 4) Then
                inQuads.Areas(AreaLp).Tag = "In"
            Else
                inQuads.Areas(AreaLp).Tag = "On"
            End If
            If (inQuads(AreaLp).Tag = "On") Then
                mNewAreas = inQuads(AreaLp).ClipByYAxis(True)
                mTmpAreas.AddAreas(mNewAreas)
            End If

        Next
        ' Appending after the loop, with mAreas fixed beforehand, keeps the new pieces out of the
        ' classification pass.
        inQuads.AddAreas(mTmpAreas.Areas)
        'Rotate MESH So that plane is Y=0 which is back to the original Plane.
        DatAngle = New sVector3(1, 0, 0)
        ' The rotation back runs before the move back, reversing the forward order.
        inQuads.TransformByMatrix(mVectors.GetMatrixForVectorAToVectorB(DatAngle, Me.UnitNormal))
        inQuads.Move(Pt1.X, Pt1.Y, Pt1.Z)
        '
        ClipQuads = ExtractClippedMesh(inQuads, inReturn)
        '
    End Function
    ''' <summary>
    ''' Returns ExactMatch when all three normal components agree within cApp.IsEqual and None
    ''' otherwise. Only the normals are compared, so parallel planes through different points with
    ''' the same normal match, while planes with opposite normals do not.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        '
        Dim Result As ObjectCompareResults = ObjectCompareResults.None
        Dim ComparePlane As sPlane
        ' If obj cannot be converted to sPlane, the exception is caught and None is returned.
        Try
            ComparePlane = CType(obj, sPlane)
            With ComparePlane
                If cApp.IsEqual(UnitNormal.X, .UnitNormal.X) AndAlso
                cApp.IsEqual(UnitNormal.Y, .UnitNormal.Y) AndAlso
                cApp.IsEqual(UnitNormal.Z, .UnitNormal.Z) Then
                    Result = ObjectCompareResults.ExactMatch
                End If
            End With
        Catch ex As Exception
        End Try
        '
        CompareTo = Result
        '
    End Function

End Structure
Public Structure sCylinder
    Dim Radius As Double
    Dim Pt1 As sPoint3D
    Dim Pt2 As sPoint3D
    Dim DirVector As sVector3
    '
    Public Sub New(ByVal inRad As Double, ByVal inPt1 As sPoint3D, ByVal inPt2 As sPoint3D)
        '
        Radius = inRad
        Pt1 = inPt1
        Pt2 = inPt2
        '
        DirVector = sVector3.Subtract(Pt2.ToVector3, Pt1.ToVector3)
        DirVector.Normalize()
        '
    End Sub
    Public Function Length() As Double
        '
        Dim OutVal As Double
        '
        OutVal = sVector3.Subtract(Pt2.ToVector3, Pt1.ToVector3).Length
        Length = OutVal
        '
    End Function
    ''' <summary>
    ''' Works on a duplicate of inQuads in the cylinder's frame. Each area whose mean Z lies between
    ''' the end caps is split along the circle by ReMeshQuadForCylinderIntersection, others are kept
    ''' whole as Out. Every piece not already Out or Delete is then tagged by its mean distance from
    ''' the axis before the mesh goes back to world coordinates.
    ''' </summary>
    Public Function ClipQuads(ByVal inQuads As sGMAreas, ByVal inReturn As ClipReturnTypes) As sGMAreas
        'This function should clip a mesh of QUADS w/ the cylinder
        '
        Dim AreaLp As Integer, Na As Integer
        Dim CurrOff As Integer, i As Integer
        Dim TmpDatM As sGMAreas
        Dim tmpTotArea As sGMAreas
        Dim ReMeshArEach() As sGMArea
        '
        Dim CylLength As Double
        Dim DistSegd As Double, Lp As Integer
        Dim RadCur As Double, ZPts As Integer
        Dim Radius As Double
        '
        TmpDatM = inQuads.Duplicate 'Must work on a copy of the Local Mesh
        Na = TmpDatM.Count
        tmpTotArea = New sGMAreas(Na * 2)
        '
        TmpDatM.Move(-Pt1.X, -Pt1.Y, -Pt1.Z)
        TmpDatM.TransformByMatrix(mVectors.GetMatrixForVectorToGlobalZ(DirVector))
        '
        CylLength = Length()
        CurrOff = 0
        For AreaLp = 1 To Na
            'ExplodeRemesh (POINT METHOD)
            DistSegd = 0
            With TmpDatM(AreaLp)
                ZPts = .Points.Count
                For Lp = 1 To ZPts
                    With .Points(Lp).Model
                        DistSegd += .Z
                    End With
                Next
            End With
            DistSegd /= ZPts
            '
            If (DistSegd > 0 And DistSegd < CylLength) Then
                ' The bounds are strict: with CylLength 5, a quad at Z 1, 2, 3, 2 averages 2 and
                ' is split, while one averaging 0 or 6 is kept whole.
                ReMeshArEach = ReMeshQuadForCylinderIntersection(TmpDatM(AreaLp))

            Else
                ' Wraps the unsplit area as element 1 of a one-slot array so the 1-based copy loop
                ' below treats both branches alike.
                ZPts = 1
                ReDim ReMeshArEach(ZPts)
                ReMeshArEach(ZPts) = TmpDatM(AreaLp)
                ReMeshArEach(ZPts).Tag = "Out"
                '
            End If
            'Transfer DataInto a TOTAL mesh
            ZPts = UBound(ReMeshArEach)
            If (CurrOff + ZPts > UBound(tmpTotArea.Areas)) Then ReDim Preserve tmpTotArea.Areas(CurrOff + ZPts)
            For i = 1 To ZPts
                CurrOff += 1
                tmpTotArea(CurrOff) = ReMeshArEach(i)
            Next
        Next
        ReDim Preserve tmpTotArea.Areas(CurrOff)
        '
        'Classify each AREA as Inside Cylinder/Outside
        '
        Na = tmpTotArea.Count()
        For AreaLp = 1 To Na
            With tmpTotArea(AreaLp)
                ' Out pieces, from outside the caps or from the remesh, and Delete pieces keep
                ' their tags; only the rest are reclassified.
                If (.Tag = "Out" OrElse .Tag = "Delete") Then Continue For
            End With
            With tmpTotArea(AreaLp)
                ZPts = .Points.Count
                Radius = 0
                For i = 1 To ZPts
                    With .Points(i).Model
                        ' Radial distance from the Z axis; points at radii 1, 1, 3 and 3 average
                        ' 2, which is In for a radius of 2.5 and Out for 1.5.
                        RadCur = Math.Sqrt((.X * .X) + (.Y * .Y))
                        Radius += RadCur
                    End With
                Next
            End With
            Radius /= ZPts
            '
            If (Radius > Me.Radius) Then
                tmpTotArea.Areas(AreaLp).Tag = "Out"
            Else
                tmpTotArea.Areas(AreaLp).Tag = "In"
            End If
        Next
        '
        tmpTotArea.TransformByMatrix(mVectors.GetMatrixForGlobalZToVector(DirVector))
        tmpTotArea.Move(Pt1.X, Pt1.Y, Pt1.Z)
        '
        ClipQuads = ExtractClippedMesh(tmpTotArea, inReturn)
        '
    End Function

    ''' <summary>
    ''' Walks the polygon's edges in the cylinder frame and builds one outside and one inside
    ''' polygon from the vertices and from the edge crossings with the circle of this Radius in XY,
    ''' then pads or fans each into four-point areas.
    ''' </summary>
    Public Function ReMeshQuadForCylinderIntersection(ByVal inAr As sGMArea) As sGMArea()

        'Takes a Quad mesh and Returns a bunch of Quad or Tri Meshes 
        'inAr is an array of 4(or more) points, that define plane VertexCount should be >=4 
        'radius represents the cylinder radius, with the cylinder cordinates in view   
        'On Return, the areas tagged "In" lie inside the cylinder,
        'the areas tagged "Out" lie outside.
        Dim i As Integer
        Dim k As Integer
        Dim ptCount As Integer
        Dim InsideVertexCount As Integer
        Dim Radius1 As Double
        Dim Radius2 As Double
        Dim OutsideVertexCount As Integer
        Dim OutArrOut() As sGMArea
        Dim DefPtR As Double
        Dim VertexCount As Integer
        Dim TotOutAreas As Integer
        Dim OutPoints() As sGMPoint
        Dim ThreeDPoints() As sGMPoint
        Dim TmpDefPt1 As sGMPoint
        Dim TmpDefPt2 As sGMPoint
        Dim TmpLineSeg As sGMLine
        '
        VertexCount = inAr.Points.Count

        For i = 1 To VertexCount
            If (i = VertexCount) Then
                TmpLineSeg.Pt1 = inAr.Points(i)
                TmpLineSeg.Pt2 = inAr.Points(1)
            Else
                TmpLineSeg.Pt1 = inAr.Points(i)
                TmpLineSeg.Pt2 = inAr.Points(i + 1)
            End If

            Radius1 = Math.Sqrt(TmpLineSeg.Pt1.Model.X * TmpLineSeg.Pt1.Model.X + TmpLineSeg.Pt1.Model.Y * TmpLineSeg.Pt1.Model.Y)

            Radius2 = Math.Sqrt(TmpLineSeg.Pt2.Model.X * TmpLineSeg.Pt2.Model.X + TmpLineSeg.Pt2.Model.Y * TmpLineSeg.Pt2.Model.Y)


            ' Each edge's start vertex goes to one list; a vertex exactly on the circle counts as
            ' outside.
            If Radius1 >= Radius Then
                OutsideVertexCount += 1
                ReDim Preserve OutPoints(OutsideVertexCount)
                OutPoints(OutsideVertexCount) = inAr.Points(i)
            Else
                InsideVertexCount += 1
                ReDim Preserve ThreeDPoints(InsideVertexCount)
                ThreeDPoints(InsideVertexCount) = inAr.Points(i)
            End If


            ' Only edges whose ends lie strictly on opposite sides are cut; an end exactly on the
            ' circle adds no crossing point.
            If (((Radius1 > Radius) And (Radius2 < Radius)) Or ((Radius2 > Radius) And (Radius1 < Radius))) Then    ' if only one point is inside the circle 
                If (CheckCircleLineIntersection(Radius, TmpLineSeg, TmpDefPt1, TmpDefPt2)) Then  'Determines if the Intersection exists and returns the intersection point as TmpDefPt1


                    With TmpDefPt1
                        DefPtR = Math.Sqrt(Math.Pow(.Model.X, 2) + Math.Pow(.Model.Y, 2))
                        If DefPtR > 0 Then
                            Radius1 = Math.Sqrt(Math.Pow(.Model.X - TmpLineSeg.Pt1.Model.X, 2) + Math.Pow(.Model.Y - TmpLineSeg.Pt1.Model.Y, 2))
                            Radius2 = Math.Sqrt(Math.Pow(TmpLineSeg.Pt2.Model.X - TmpLineSeg.Pt1.Model.X, 2) + Math.Pow(TmpLineSeg.Pt2.Model.Y - TmpLineSeg.Pt1.Model.Y, 2))
                            If Radius2 > 0 Then
                                Radius1 = Radius1 / Radius2
                                ' Z at the XY crossing is interpolated by how far along the edge's
                                ' XY length it lies: from (1,0,0) to (3,0,4) with radius 2 the
                                ' crossing (2,0) is half way, so Z is 2. A zero-length XY edge
                                ' takes Pt1's Z.
                                .Model.Z = TmpLineSeg.Pt1.Model.Z + Radius1 * (TmpLineSeg.Pt2.Model.Z - TmpLineSeg.Pt1.Model.Z)
                            Else
                                .Model.Z = TmpLineSeg.Pt1.Model.Z
                            End If

                            ' The crossing goes into both lists, so the two polygons share the cut
                            ' points along the circle.
                            OutsideVertexCount += 1
                            ReDim Preserve OutPoints(OutsideVertexCount)
                            OutPoints(OutsideVertexCount) = TmpDefPt1


                            InsideVertexCount += 1
                            ReDim Preserve ThreeDPoints(InsideVertexCount)
                            ThreeDPoints(InsideVertexCount) = TmpDefPt1

                        End If
                    End With


                End If

            End If

        Next
        '
        TotOutAreas = 0
        If (OutsideVertexCount > 0) Then
            TotOutAreas += 1
            ReDim Preserve OutArrOut(TotOutAreas)
            OutArrOut(TotOutAreas).Points.Points = OutPoints
            OutArrOut(TotOutAreas).Tag = "Out"
        End If
        '
        If InsideVertexCount > 0 Then
            TotOutAreas += 1
            ReDim Preserve OutArrOut(TotOutAreas)
            OutArrOut(TotOutAreas).Points.Points = ThreeDPoints
            OutArrOut(TotOutAreas).Tag = "In"
        End If
        ptCount = 4
        For i = 1 To TotOutAreas
            OutsideVertexCount = OutArrOut(i).Points.Count

            ' Translating the PLANES at Least to Trianlges and Above 
            Select Case OutsideVertexCount
                ' Fewer than three points cannot form a face: the area is tagged Delete and padded
                ' to four points with point 2 repeated.
                Case Is < 3
                    OutArrOut(i).Tag = "Delete"
                    ReDim Preserve OutArrOut(i).Points.Points(ptCount)
                    OutArrOut(i).Points(3) = OutArrOut(i).Points(2)
                    OutArrOut(i).Points(4) = OutArrOut(i).Points(2)
                Case 3
                    ' A triangle is stored as a four-point area by repeating point 3 as point 4;
                    ' areas with exactly four points pass through unchanged.
                    ReDim Preserve OutArrOut(i).Points.Points(ptCount)
                    OutArrOut(i).Points(ptCount) = OutArrOut(i).Points(3)
                ' Points 1 to 4 stay in this area. Further areas are built as triangles 1-4-5,
                ' 1-5-6 and so on, each with its last point repeated, and keep the same tag.
                Case Is > 4
                    OutPoints = OutArrOut(i).Points.Points
                    ReDim Preserve OutArrOut(i).Points.Points(ptCount)

                    For k = 4 To OutsideVertexCount - 1
                        TotOutAreas += 1
                        ReDim Preserve OutArrOut(TotOutAreas)
                        ReDim OutArrOut(TotOutAreas).Points.Points(ptCount)
                        OutArrOut(TotOutAreas).Points(1) = OutPoints(1)
                        OutArrOut(TotOutAreas).Points(2) = OutPoints(k)
                        OutArrOut(TotOutAreas).Points(3) = OutPoints(k + 1)
                        OutArrOut(TotOutAreas).Points(4) = OutPoints(k + 1)
                        OutArrOut(TotOutAreas).Tag = OutArrOut(i).Tag
                    Next
            End Select
        Next
        '
        ReMeshQuadForCylinderIntersection = OutArrOut
        '
    End Function
End Structure
''' <summary>
''' A sphere given by radius and centre; it only stores the values.
''' </summary>
Public Structure sSphere
    Dim Radius As Double
    Dim Pt1 As sPoint3D
    '
    Public Sub New(ByVal inRad As Double, ByVal inPt1 As sPoint3D)
        '
        Radius = inRad
        Pt1 = inPt1
        '
    End Sub
End Structure

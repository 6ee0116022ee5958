' Groups 2D polygons and lines by Z level so that point queries can find which level covers a plan
' position. The collection constructor finds the distinct levels among the input polygons and
' sorts them highest first. Each level gets its own copies of the polygons at that level, plus
' every opening. In the point queries, openings take priority: a point inside any opening counts
' as lying on no plane. Merging fuses the polygons of each level and carries ParentID and Tag over
' from the originals. Arrays are 1-based with slot 0 unused.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Math

Public Structure sObjectsAtZPlane
    Public ZLevel As Double 'objects with same Z level rounded to nearest 0.1 unit
    Public Pgs As sPolygons2D
    Public Lins As sLines2D
    Public Tag As String

    ''' <summary>
    ''' Holes are checked before the level, so a point in an opening gives False even when inZ
    ''' differs from ZLevel. Otherwise the result is True only when the levels match under
    ''' cApp.IsEqual and a solid polygon contains the point.
    ''' </summary>
    Public Function CheckPointOnPlane(ByVal inPt As sPoint2D, ByVal inZ As Double) As Boolean
        Dim k As Integer
        'check if the point is inOpening
        For k = 1 To Pgs.Count
            If Pgs(k).IsHole = True Then
                If Pgs(k).CheckPointInside(inPt) = True Then Return False
            End If
        Next k
        'check if the point is inside any object in this plane
        If cApp.IsEqual(ZLevel, inZ) Then
            For k = 1 To Pgs.Count
                If Pgs(k).IsHole = False Then
                    If Pgs(k).CheckPointInside(inPt) = True Then Return True
                End If
            Next k
        End If
        Return False
    End Function

    Public Sub Move(ByVal Dx As Double, ByVal Dy As Double)
        Pgs.Move(Dx, Dy)
        Lins.Move(Dx, Dy)
    End Sub

    ''' <summary>
    ''' A zero angle skips both rotations.
    ''' </summary>
    Public Sub Rotate(ByVal Rz As Double)
        If Rz <> 0 Then
            Pgs.Rotate(Rz)
            Lins.Rotate(Rz)
        End If
    End Sub

    ''' <summary>
    ''' Polygons and lines are duplicated, so changes to the copy do not reach this plane.
    ''' </summary>
    Public Function Duplicate() As sObjectsAtZPlane
        Dim mPls As New sObjectsAtZPlane
        mPls.ZLevel = ZLevel
        mPls.Pgs = Pgs.Duplicate()
        mPls.Lins = Lins.Duplicate()
        mPls.Tag = Tag
        Return mPls
    End Function
End Structure

Public Structure sObjectsAtZPlanes
    Public Items() As sObjectsAtZPlane

    Public Sub New(ByVal inPgs As sPolygons2D)
        Dim i As Integer
        ' mDefCount counts the distinct levels found so far; mLevels(0) stays unused.
        Dim mCount As Integer = inPgs.Count, mDefCount As Integer = 0
        ReDim Items(mDefCount)
        Dim mLevels As Double()
        Dim mLnPgXY() As sPolygons2D
        ReDim mLevels(mDefCount)
        If mCount > 0 Then
            'find various ZLevels
            Dim j As Integer
            Dim mExists As Boolean
            Dim mZ As Double
            For i = 1 To mCount
                mExists = False
                mZ = inPgs(i).LevelZ
                For j = 1 To mDefCount
                    ' Levels are compared with cApp.IsEqual rather than =, so near-equal Z values
                    ' share one level, which keeps the first value met.
                    If cApp.IsEqual(mZ, mLevels(j)) Then mExists = True : Exit For
                Next j
                If mExists = False Then
                    mDefCount = mDefCount + 1
                    ReDim Preserve mLevels(mDefCount)
                    mLevels(mDefCount) = mZ
                End If
            Next i
            'sort the Z levels
            System.Array.Sort(mLevels, 1, mDefCount)
            System.Array.Reverse(mLevels, 1, mDefCount)
            'collect Lines, Polygons at each level
            ReDim mLnPgXY(mDefCount)
            ReDim Items(mDefCount)
            For i = 1 To mDefCount
                Items(i).ZLevel = mLevels(i)
                For j = 1 To mCount
                    ' Openings are copied into every level whatever their own Z, which lets each
                    ' plane's hole checks see all openings.
                    If cApp.IsEqual(mLevels(i), inPgs(j).LevelZ) Or _
                    inPgs(j).IsHole = True Then
                        mLnPgXY(i).Add(inPgs(j).Duplicate())
                        Items(i).Pgs.Add(inPgs(j).Duplicate())
                    End If
                Next j
            Next i
        End If
    End Sub

    ''' <summary>
    ''' For each plane, copies its polygons, runs CheckAndFix on each, merges them with
    ''' MergeOneByOneNew, then stamps each merged polygon with the plane's Z. Each merged polygon
    ''' takes ParentID and Tag from the first original polygon that contains its centroid. If none
    ''' contains it, the polygon keeps whatever the merge produced. Lines are copied unchanged.
    ''' </summary>
    Public Function GetMergedObjectOnZPlanes(ByVal inZLevels As Double()) As sObjectsAtZPlanes
        Dim mPolys As sPolygons2D, i As Integer, j As Integer, k As Integer, mCentroid As sPoint2D, m As Integer
        Dim mPCount As Integer
        Dim mCount As Integer = Me.Count
        Dim mPlanes As New sObjectsAtZPlanes(mCount)
        For i = 1 To mCount
            mPolys = Items(i).Pgs.Duplicate()
            mPCount = mPolys.Count
            If mPCount > 0 Then
                For j = 1 To mPCount
                    mPolys.Polygons(j).CheckAndFix()
                Next j
                mPolys.MergeOneByOneNew()
                mPCount = mPolys.Count
                For j = 1 To mPCount
                    mPolys.Polygons(j).LevelZ = Items(i).ZLevel
                    k = Items(i).Pgs.Count
                    mCentroid = mPolys.Polygons(j).Centroid()
                    For m = 1 To k
                        If Items(i).Pgs(m).CheckPointInside(mCentroid) Then
                            mPolys.Polygons(j).ParentID = Items(i).Pgs(m).ParentID
                            mPolys.Polygons(j).Tag = Items(i).Pgs(m).Tag
                            Exit For
                        End If
                    Next m
                Next j
            End If
            mPlanes.Items(i).Pgs = mPolys
            mPlanes.Items(i).Lins = Items(i).Lins.Duplicate()
            mPlanes.Items(i).ZLevel = Items(i).ZLevel
        Next i
        Return mPlanes
    End Function

    Public Function GetMergedPolygonsByZLevel(ByVal inZLevels As Double()) As sPolygons2D
        Dim mPlanes As sObjectsAtZPlanes
        mPlanes = Me.GetMergedObjectOnZPlanes(inZLevels)

        Dim i As Integer
        Dim mCount As Integer = mPlanes.Count

        Dim mPolys As New sPolygons2D
        ' Planes come highest first, so the flat list is ordered by descending Z.
        For i = 1 To mCount
            mPolys.Add(mPlanes(i).Pgs)
        Next i
        Return mPolys
    End Function

    ''' <summary>
    ''' Returns Single.MaxValue when the point lies in any opening or inside no solid polygon, so
    ''' callers must treat that value as "not found". Example: a point covered at levels 6 and 3
    ''' returns 3.
    ''' </summary>
    Public Function FindLowestZPlaneLevelForPoint(ByVal inPt As sPoint2D) As Double
        Dim i As Integer, j As Integer, mZ As Double = Single.MaxValue
        Dim k As Integer
        'check if the point is inOpening
        For i = 1 To Count()
            For k = 1 To Items(i).Pgs.Count
                If Items(i).Pgs(k).IsHole = True Then
                    If Items(i).Pgs(k).CheckPointInside(inPt) = True Then Return mZ
                End If
            Next k
        Next i

        'check if the point is inside any object in this plane
        For i = 1 To Count()
            For j = 1 To Items(i).Pgs.Count
                If Items(i).Pgs(j).IsHole = False Then
                    If Items(i).Pgs(j).CheckPointInside(inPt) = True Then
                        If Items(i).ZLevel < mZ Then mZ = Items(i).ZLevel
                    End If
                End If
            Next j
        Next i
        Return mZ
    End Function

    ''' <summary>
    ''' Mirrors the lowest-level search, with Single.MinValue as the "not found" value; a point
    ''' covered at levels 6 and 3 returns 6.
    ''' </summary>
    Public Function FindHeighestZPlaneLevelForPoint(ByVal inPt As sPoint2D) As Double
        Dim i As Integer, j As Integer, mZ As Double = Single.MinValue
        Dim k As Integer
        'check if the point is inOpening
        For i = 1 To Count()
            For k = 1 To Items(i).Pgs.Count
                If Items(i).Pgs(k).IsHole = True Then
                    If Items(i).Pgs(k).CheckPointInside(inPt) = True Then Return mZ
                End If
            Next k
        Next i

        'check if the point is inside any object in this plane
        For i = 1 To Count()
            For j = 1 To Items(i).Pgs.Count
                If Items(i).Pgs(j).IsHole = False Then
                    If Items(i).Pgs(j).CheckPointInside(inPt) = True Then
                        If Items(i).ZLevel > mZ Then mZ = Items(i).ZLevel
                    End If
                End If
            Next j
        Next i
        Return mZ
    End Function

    ''' <summary>
    ''' Searches every plane and falls through to False when no opening contains the point.
    ''' </summary>
    Public Function CheckPointInOpening(ByVal inPt As sPoint2D) As Boolean
        Dim i As Integer, j As Integer, mPg As sPolygon2D

        For i = 1 To Count()
            For j = 1 To Items(i).Pgs.Count
                mPg = Items(i).Pgs(j)
                If mPg.IsHole = True Then
                    If Items(i).Pgs(j).CheckPointInside(inPt) = True Then
                        Return True
                    End If
                End If
            Next j
        Next i
    End Function

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing = False Then Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sObjectsAtZPlane
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal Value As sObjectsAtZPlane)
            If Index > 0 And Index <= Count() Then
                Items(Index) = Value
            ElseIf Index > Count() Then
                ReDim Preserve Items(Index)
                Items(Index) = Value
            End If
        End Set
    End Property
End Structure

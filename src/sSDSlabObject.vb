Option Compare Text

Imports System.Windows.Forms
Imports CDBNA
Imports CSIDBPrefs
Imports CSIDComponents
Imports CSINAControls
Imports CSIDMathNA

''' <summary>
''' As a Structure this is copied on assignment and on ByVal passing; field changes made through
''' a copy do not reach the original.
''' </summary>
Public Structure sSDSlabObject
    Implements IComparable

    Dim IDName As String
    Dim Caption As String
    Dim GroupID As Integer
    Dim StoryID As Integer

    Dim GridSystems As sGridSystems2D
    Dim Slabs As sSDSlabOutlines
    Dim Openings As sSDOpeningOutlines
    Dim Waffles As sSDWaffleOutlines
    Dim ContBeams As sSDRCContBeams
    Dim Columns As sSDRCColumns
    Dim Walls As sSDRCWalls
    Dim RebarStrips As sSDRebarStrips
    Dim Tendons As sSDTendons
    Dim XMLTag As String
    Dim MasterID As String
    Dim IsMaster As Boolean
    Dim SimilarList As String


    ' function to return the total bounds of the slabs
#Region " Public "

    ' functions
    Function ComputeBounds() As sBounds2D
        ' dcl
        Dim zBnds As sBounds2D = New sBounds2D(0.0#)

        ' set up for deep thin slabs
        ' will get deepest near pln offset must assign Far
        For i As Integer = 1 To Slabs.Count
            Slabs(i).MidPlane.UpdateBounds(zBnds)
        Next
        ' set Z extents
        Dim deepNear As Double = Single.MinValue
        Dim thinFar As Double = Single.MaxValue
        For i As Integer = 1 To Slabs.Count
            deepNear = Math.Max(deepNear, Slabs(i).OffsetZ)
            thinFar = Math.Min(thinFar, (Slabs(i).OffsetZ - Slabs(i).Thickness))
        Next i
        ' set up for deep thin Waffles
        For i As Integer = 1 To Waffles.Count
            deepNear = Math.Max(deepNear, Waffles(i).OffsetZ)
            thinFar = Math.Min(thinFar, (Waffles(i).OffsetZ - Waffles(i).Depth))
        Next i
        ' Far is the lowest underside and Near the highest top offset. Example: a slab at
        ' OffsetZ 0 and 200 thick, plus a waffle at OffsetZ -50 and 400 deep, give Near 0 and
        ' Far -450.
        zBnds.Far = thinFar
        zBnds.Near = deepNear


        ' set xy from objects // extents only (top-bot view)
        For i As Integer = 1 To ContBeams.Count
            ' Beams widen only the plan extent; Z comes from slabs and waffles alone.
            ContBeams(i).UpdatePlanBounds(zBnds)
        Next

        Return zBnds
    End Function
    ''' <summary>
    ''' The Ifs run in sequence and the last one that matches wins, so a drop slab always gets
    ''' 500 whatever its offset. Slabs get 100 when flush, 200 when raised and 300 when lowered.
    ''' The order of the checks matters.
    ''' </summary>
    Sub AssignTopOrder()
        For i As Integer = 1 To Slabs.Count
            Slabs.Items(i).MidPlane.TopOrder = 100
            If Slabs.Item(i).OffsetZ > 0.0 Then Slabs.Items(i).MidPlane.TopOrder = 200
            If Slabs.Item(i).OffsetZ < 0.0 Then Slabs.Items(i).MidPlane.TopOrder = 300
            If Slabs.Item(i).SectionType = ADISlabSectionTypes.Drop Then Slabs.Items(i).MidPlane.TopOrder = 500
        Next i
        For i As Integer = 1 To Waffles.Count
            ' Waffle values (1000-1200) always rank above every slab value (100-500).
            Waffles.Items(i).MidPlane.TopOrder = 1000
            If Waffles.Item(i).OffsetZ > 0.0 Then Waffles.Items(i).MidPlane.TopOrder = 1100
            If Waffles.Item(i).OffsetZ < 0.0 Then Waffles.Items(i).MidPlane.TopOrder = 1200
        Next i
    End Sub
    ''' <summary>
    ''' Only slabs, waffles and openings are copied into the portion. Slabs are skipped when
    ''' their plan bounds miss the outline's bounds or when Thickness is 1 or less. Waffles and
    ''' openings are clipped with no bounds pre-check.
    ''' </summary>
    Function ExtractPortion(inOutline As sPolygon2D) As sSDSlabPortion
        ' creates a new slabobject with no columns and the defined slabs and waffles
        ' assumes that the slabs, waffles, and openings have been trimmed.
        ' since we are taking subsets of the Slabs, Waffles, and Openings, have to manage arrays ourselves

        ' dcl
        Dim zPrt As sSDSlabPortion
        Dim zCnt As Integer
        Dim zBnds As sBounds2D
        Dim zSlbs As sSDSlabOutlines
        Dim zWfls As sSDWaffleOutlines
        Dim zOpns As sSDOpeningOutlines

        ' init
        ReDim zPrt.Slabs.Items(Slabs.Count * 2)   ' large to avoid reallocating times
        zBnds = New sBounds2D(0.0#)
        inOutline.UpdateBounds(zBnds)
        zCnt = 0

        ' do the slabs
        ' extract portions of existing slabs unless slab is contained by the new slab
        For i As Integer = 1 To Slabs.Count
            ' bounds of original curr slab
            Dim zSBnds As New sBounds2D(0.0#)
            Slabs(i).MidPlane.UpdateBounds(zSBnds)
            ' if the slabs bnds do not overlap the new object bnds, then can ignore this slab
            If zSBnds.CheckOverlap(zBnds) Then  ' currslab possibly inside object
                ' slab inside object
                If Slabs(i).Thickness > 1 Then      ' show slabs withness>=2
                    ' get the new slabs divided into portions by the outline of this slab
                    zSlbs = Slabs(i).ClipByPolygon(inOutline)
                    For j As Integer = 1 To zSlbs.Count
                        zCnt += 1
                        ' set up the return slabs that will hold the the cut slab and the slabs clipped from the existing slabs
                        If zCnt > zPrt.Slabs.Count Then   ' get more room in resized (as needed) return array
                            ' Growing 10 past the slot just filled means a run of pieces does
                            ' not ReDim on every add.
                            ReDim Preserve zPrt.Slabs.Items(zCnt + 10)
                        End If
                        zPrt.Slabs.Items(zCnt) = zSlbs(j)
                    Next j
                End If
            End If

        Next i
        ' The array is trimmed to upper bound zCnt, so the portion holds only the pieces
        ' added; with none, only index 0 remains.
        ReDim Preserve zPrt.Slabs.Items(zCnt)

        ' do the waffles
        ReDim zPrt.Waffles.Items(Waffles.Count * 2)
        zCnt = 0

        ' extract portions of existing dropslabs unless dropslab is contained by the new slab
        For i As Integer = 1 To Waffles.Count
            zWfls = Waffles(i).ClipByPolygon(inOutline)
            For j As Integer = 1 To zWfls.Count
                zCnt += 1
                If zCnt > zPrt.Waffles.Count Then
                    ReDim Preserve zPrt.Waffles.Items(zCnt + 10)
                End If
                zPrt.Waffles.Items(zCnt) = zWfls(j)
            Next j
        Next i
        ReDim Preserve zPrt.Waffles.Items(zCnt)

        ' extract portions of existing openings unless opening is contained by the new slab
        ReDim zPrt.Openings.Items(Openings.Count * 2)
        zCnt = 0

        For i As Integer = 1 To Openings.Count
            zOpns = Openings(i).ClipByPolygon(inOutline)
            For j As Integer = 1 To zOpns.Count
                zCnt += 1
                If zCnt > zPrt.Openings.Count Then
                    ReDim Preserve zPrt.Openings.Items(zCnt + 10)
                End If
                zPrt.Openings.Items(zCnt) = zOpns(j)
            Next j
        Next i
        ReDim Preserve zPrt.Openings.Items(zCnt)
        ' NOTE: will orphan the Beams, Columns, Walls, and RebarStrips <BUT NOT TENDONS> that are no longer in the portion
        Return zPrt   ' and that is all (for now)
    End Function
    ''' <summary>
    ''' This overload runs the same steps as the single-argument one; keep the two in step when
    ''' changing either.
    ''' </summary>
    Function ExtractPortion(inOutline As sPolygon2D, inCL As sLine2D) As sSDSlabPortion
        ' creates a new slabobject with no columns and the defined slabs and waffles
        ' assumes that the slabs, waffles, and openings have been trimmed.
        ' since we are taking subsets of the Slabs, Waffles, and Openings, have to manage arrays ourselves

        ' dcl
        Dim zPrt As sSDSlabPortion
        Dim zCnt As Integer
        Dim zBnds As sBounds2D
        Dim zSlbs As sSDSlabOutlines
        Dim zWfls As sSDWaffleOutlines
        Dim zOpns As sSDOpeningOutlines

        ' init
        ReDim zPrt.Slabs.Items(Slabs.Count * 2)   ' large to avoid reallocating times
        zBnds = New sBounds2D(0.0#)
        inOutline.UpdateBounds(zBnds)
        zCnt = 0

        ' do the slabs
        ' extract portions of existing slabs unless slab is contained by the new slab
        For i As Integer = 1 To Slabs.Count
            ' bounds of original curr slab
            Dim zSBnds As New sBounds2D(0.0#)
            Slabs(i).MidPlane.UpdateBounds(zSBnds)
            ' if the slabs bnds do not overlap the new object bnds, then can ignore this slab
            If zSBnds.CheckOverlap(zBnds) Then  ' currslab possibly inside object
                ' slab inside object
                If Slabs(i).Thickness > 1 Then      ' show slabs withness>=2
                    ' get the new slabs divided into portions by the outline of this slab
                    zSlbs = Slabs(i).ClipByPolygon(inOutline)
                    For j As Integer = 1 To zSlbs.Count
                        zCnt += 1
                        ' set up the return slabs that will hold the the cut slab and the slabs clipped from the existing slabs
                        If zCnt > zPrt.Slabs.Count Then   ' get more room in resized (as needed) return array
                            ReDim Preserve zPrt.Slabs.Items(zCnt + 10)
                        End If
                        zPrt.Slabs.Items(zCnt) = zSlbs(j)
                    Next j
                End If
            End If

        Next i
        ReDim Preserve zPrt.Slabs.Items(zCnt)

        ' do the waffles
        ReDim zPrt.Waffles.Items(Waffles.Count * 2)
        zCnt = 0

        ' extract portions of existing dropslabs unless dropslab is contained by the new slab
        For i As Integer = 1 To Waffles.Count
            zWfls = Waffles(i).ClipByPolygon(inOutline)
            For j As Integer = 1 To zWfls.Count
                zCnt += 1
                If zCnt > zPrt.Waffles.Count Then
                    ReDim Preserve zPrt.Waffles.Items(zCnt + 10)
                End If
                zPrt.Waffles.Items(zCnt) = zWfls(j)
            Next j
        Next i
        ReDim Preserve zPrt.Waffles.Items(zCnt)

        ' extract portions of existing openings unless opening is contained by the new slab
        ReDim zPrt.Openings.Items(Openings.Count * 2)
        zCnt = 0

        For i As Integer = 1 To Openings.Count
            zOpns = Openings(i).ClipByPolygon(inOutline)
            For j As Integer = 1 To zOpns.Count
                zCnt += 1
                If zCnt > zPrt.Openings.Count Then
                    ReDim Preserve zPrt.Openings.Items(zCnt + 10)
                End If
                zPrt.Openings.Items(zCnt) = zOpns(j)
            Next j
        Next i
        ReDim Preserve zPrt.Openings.Items(zCnt)
        ' NOTE: will orphan the Beams, Columns, Walls, and RebarStrips <BUT NOT TENDONS> that are no longer in the portion
        Return zPrt   ' and that is all (for now)
    End Function
    Function GetSlabSectionThicknessProfile(inLine As sLine2D, Optional inAddSlabs As Boolean = True, Optional inAddWaffles As Boolean = True, Optional inAddBeams As Boolean = True, Optional inAddWalls As Boolean = True) As sSDSlabThicknessProfile
        ' get the polygons in section
        Dim zBnds = ComputeBounds()
        Dim zSlabPgs As sPolygons2D = GetSectionPolygons(inLine, inAddSlabs, inAddWaffles, inAddBeams, inAddWalls)

        ' create line segments that will hold the bounding lines of the profile
        Dim zMaxCnt As Integer = zSlabPgs.Count * 10  '10 potential points per object (5 lines that will have a unique point at either end)
        Dim zLsT As New sLines2D(zMaxCnt), zLsB As New sLines2D(zMaxCnt)
        Dim zKT As Integer = 0, zKB As Integer = 0
        For i As Integer = 1 To zMaxCnt
            ' get along y sides of the pg lines
            Dim zPg As sPolygon2D
            zPg = zSlabPgs(i)
            Dim zBnd As sBounds2D = zPg.GetBounds
            Dim zMidPt As sPoint2D = zBnd.GetMidPoint
            Dim zMidPtY As Double = zMidPt.Y
            Dim zLs As sLines2D
            zLs = zPg.GetLines
            For j As Integer = 1 To zLs.Count
                If zLs(j).IsAlongX Then
                    ' An edge is treated as top when its Y lies above the middle of its own
                    ' polygon's bounds. Example: a polygon from Y -200 to 0 has its middle at
                    ' -100, so the edge at 0 is top and the edge at -200 is bottom.
                    If zLs(j).Pt1.Y > zMidPtY Then
                        zKT += 1
                        zLsT(zKT) = zLs(j)
                    Else
                        zKB += 1
                        zLsB(zKB) = zLs(j)
                    End If
                End If
            Next j
            ' update bounds
            zBnds.Update(zBnd)   ' need the total bounds to know when at end of outline lines
        Next i
        ReDim Preserve zLsT.Lines(zKT)
        ReDim Preserve zLsB.Lines(zKB)


        ' assume all lines have +x direction and get the extreme points
        Dim zI As Integer, zJ As Integer

        ' top first
        Dim zToler As Double = cApp.Tol.PointMerge
        For zI = 1 To zLsT.Count
            ' After this every top line runs with Pt1.X <= Pt2.X, which the containment tests
            ' below rely on.
            If zLsT.Lines(zI).IsAlongPositiveX = False Then zLsT.Lines(zI).Reverse()
        Next
        zLsT.SortByStartPOint("X", False)

        ' now merge overlaps no need to worry about slope as the lines should be defined from left to right
        ' following code insures three things: a) the long overlapping lines i.e. that spans in both directions is not shortened
        '                                      b) the  short lines are not overlapping or touching
        '                                      c) the short line is loaded inside the longer one as often the begin and end points of overlaps actually 
        '                                      overlap as well, but these points are not common.

        For zI = 1 To zLsT.Count
            If zLsT(zI).Alive = True Then
                For zJ = zI + 1 To zLsT.Count
                    ' if the curr line one is not alive then find another for this one
                    If zLsT(zJ).Alive = True Then
                        If Math.Abs(zLsT(zI).Pt1.Y - zLsT(zJ).Pt1.Y) <= zToler Then
                            If zLsT(zJ).Pt1.X >= zLsT(zI).Pt1.X And zLsT(zJ).Pt2.X <= zLsT(zI).Pt2.X Then
                                zLsT.Lines(zJ).Alive = False
                            End If
                        End If
                    End If
                Next zJ
            End If
        Next zI
        zLsT.Purge()

        ' get all points at y of the object find all coorresponding points and place in points obj
        Dim zPtsT As New sPoints2D(zLsT.Count * 5)
        zKT = 0
        For zI = 1 To zLsT.Count
            ' store current line's pts
            zKT += 2                '2 new  at the 
            zPtsT(zKT - 1) = zLsT(zI).Pt1
            zPtsT(zKT) = zLsT(zI).Pt2
            ' check if any other line has a point in between currline point within same elev
            For zJ = zI + 1 To zLsT.Count
                ' An end of a later line that falls inside the current line's X span adds a
                ' point at that X on the current line's level, so a step gets a vertex on both
                ' levels. Example: A runs 0-1000 at Y 0 and B runs 600-1200 at Y -50, which
                ' adds (600, 0).
                If zLsT(zJ).Pt1.X >= zLsT(zI).Pt1.X And zLsT(zJ).Pt1.X <= zLsT(zI).Pt2.X Then
                    zKT += 1
                    zPtsT(zKT) = New sPoint2D(zLsT(zJ).Pt1.X, zLsT(zI).Pt1.Y)
                End If
                If zLsT(zJ).Pt2.X >= zLsT(zI).Pt1.X And zLsT(zJ).Pt2.X <= zLsT(zI).Pt2.X Then
                    zKT += 1
                    zPtsT(zKT) = New sPoint2D(zLsT(zJ).Pt2.X, zLsT(zI).Pt1.Y)
                End If
            Next zJ
        Next zI
        ReDim Preserve zPtsT.Points(zKT)
        zPtsT.SortByCordinate("X", False)
        zPtsT.RemoveDuplicates(zToler)

        ' now do the same for bottom
        ' assume all lines have +x direction and get the extreme points
        For zI = 1 To zLsB.Count
            If zLsB.Lines(zI).IsAlongPositiveX = False Then zLsB.Lines(zI).Reverse()
        Next
        zLsB.SortByStartPOint("X", False)


        Dim zPtsB As New sPoints2D(zLsB.Count * 5)
        zKB = 0
        For zI = 1 To zLsB.Count
            ' store current line's pts
            zKB += 2          '2 new  at the 
            zPtsB(zKB - 1) = zLsB(zI).Pt1
            zPtsB(zKB) = zLsB(zI).Pt2
            ' check if any other line has a point in current line extent within same elev
            For zJ = zI + 1 To zLsB.Count
                If zLsB(zJ).Pt1.X >= zLsB(zI).Pt1.X And zLsB(zJ).Pt1.X <= zLsB(zI).Pt2.X Then
                    zKB += 1
                    zPtsB(zKB) = New sPoint2D(zLsB(zJ).Pt1.X, zLsB(zI).Pt1.Y)
                End If
                If zLsB(zJ).Pt2.X >= zLsB(zI).Pt1.X And zLsB(zJ).Pt2.X <= zLsB(zI).Pt2.X Then
                    zKB += 1
                    zPtsB(zKB) = New sPoint2D(zLsB(zJ).Pt2.X, zLsB(zI).Pt1.Y)
                End If
            Next zJ

        Next zI
        ReDim Preserve zPtsB.Points(zKB)
        zPtsB.SortByCordinate("X", False)
        zPtsB.RemoveDuplicates(zToler)

        ' merge the arrays into the envelope
        Dim zPlsNew As New sPolygons2D(0), zPlNew As sPolygon2D
        Dim zPts As sPoints2D
        Dim zY As Double
        zPlNew = New sPolygon2D(0)
        For i As Integer = 1 To zPtsT.Count
            zY = zPtsT(i).Y
            ' Until the polygon has more than one point, the current point's own Y is the
            ' reference for ordering a pair.
            If zPlNew.Points.Count > 1 Then
                zY = zPlNew.Points.Item(zPlNew.Points.Count).Y
            End If
            Dim zFirst As Integer = i
            For j As Integer = i + 1 To zPtsT.Count
                ' get all y values of the points at zx and choose the lowest one
                If Math.Abs(zPtsT(j).X - zPtsT(i).X) <= zToler * 2 Then
                    zFirst = j
                Else
                    Exit For
                End If
            Next
            ' load points to the returning object // use first if lower or equal or else the second // so the last point remains zero
            Select Case zFirst - i
                Case Is = 0
                    zPlNew.Points.Add(zPtsT(i))
                Case Is = 1
                    ' When two points share one X (within twice the tolerance), the one nearer
                    ' in Y to the last added point goes first, so the outline steps rather
                    ' than crosses. Example: last Y 0 and a pair at X 600 with Y 0 and -50
                    ' give (600, 0) then (600, -50). A group of three or more points at one X
                    ' adds nothing here.
                    If Math.Abs(zPtsT(i).Y - zY) < Math.Abs(zPtsT(zFirst).Y - zY) Then
                        zPlNew.Points.Add(zPtsT(i))
                        zPlNew.Points.Add(zPtsT(zFirst))
                    Else
                        zPlNew.Points.Add(zPtsT(zFirst))
                        zPlNew.Points.Add(zPtsT(i))
                    End If
                    ' assign i to first
                    i = zFirst
                Case Else
                    ' nothing to do
            End Select

        Next i

        ' The bottom is walked from high X back to low, so the polygon closes by returning
        ' along the underside after the top.
        For i As Integer = zPtsB.Count To 1 Step -1
            zY = zPtsB(i).Y
            If zPlNew.Points.Count > 1 And i < zPtsB.Count Then
                zY = zPlNew.Points.Item(zPlNew.Points.Count).Y
            End If
            Dim zFirst As Integer = i
            For j As Integer = i - 1 To 1 Step -1
                ' get all y values of the points at zx and choose the lowest one
                If Math.Abs(zPtsB(j).X - zPtsB(i).X) <= zToler * 2 Then
                    zFirst = j
                Else
                    Exit For
                End If
            Next
            ' load points to the returning object // use first if lower or equal or else the second // so the last point remains zero
            Select Case i - zFirst
                Case Is = 0
                    zPlNew.Points.Add(zPtsB(i))
                Case Is = 1
                    If Math.Abs(zPtsB(i).Y - zY) < Math.Abs(zPtsB(zFirst).Y - zY) Then
                        zPlNew.Points.Add(zPtsB(i))
                        zPlNew.Points.Add(zPtsB(zFirst))
                    Else
                        zPlNew.Points.Add(zPtsB(zFirst))
                        zPlNew.Points.Add(zPtsB(i))
                    End If
                    ' assign i to first
                    i = zFirst
                Case Else
                    ' nothing to do
            End Select
        Next i

        ' in case one of the sections was not closed at the ends, there may be near duplicated points for at the end
        zPts = zPlNew.Points.Duplicate
        zPts.SortByCordinate("X", False)
        For i As Integer = 1 To zPts.Count
            zPts.Points(i).Y = 0   ' set all y to zero
        Next
        ' Breakpoints are the distinct X values within twice the merge tolerance, and each
        ' neighbouring pair becomes one thickness span on Y = 0. Example: X values 0, 600,
        ' 1000 give spans 0-600 and 600-1000. The array is read from index 1, so index 0 is
        ' not used.
        Dim zX0() As Double = zPts.GetUniqueOrdinates(zToler * 2, "X", True)   ' some very thin slab sections can have an extremely small length
        ' X lines considered theoretically defined along the -ve y to be shown left above the ground line
        Dim zMaxK As Integer = zX0.GetUpperBound(0)

        Dim zLZ As sLines2D, zLsOld As sLines2D
        zLZ = New sLines2D(zMaxK - 1)
        For i As Integer = 1 To zMaxK - 1
            zLZ(i) = New sLine2D(zX0(i), 0, zX0(i + 1), 0)
        Next

        ' now get the thickness for each line for all slabs
        zLsOld = zPlNew.GetLines
        For i As Integer = 1 To zLZ.Count
            Dim zPt0 As sPoint2D = zLZ(i).GetMidPoint
            For j As Integer = 1 To zLsOld.Count
                ' Only edges that strictly span the midpoint's X count, so vertical edges of
                ' the envelope (both ends at one X) never set a level here. The first spanning
                ' edge fills Pt1 and the second fills Pt2; any further ones are ignored.
                If zPt0.X > zLsOld(j).Pt1.X And zPt0.X < zLsOld(j).Pt2.X Or _
                    zPt0.X > zLsOld(j).Pt2.X And zPt0.X < zLsOld(j).Pt1.X Then
                    ' check which end needs to be set // if one end is set the other by the looking at the line ends at the theory level
                    ' one end should be set 
                    If zLZ(i).Pt1.Tag <> "Done" Then
                        zLZ.Lines(i).Pt1.Y = zLsOld(j).Pt1.Y   ' set pt1 y
                        zLZ.Lines(i).Pt1.Tag = "Done"
                    ElseIf zLZ(i).Pt2.Tag <> "Done" Then
                        zLZ.Lines(i).Pt2.Y = zLsOld(j).Pt1.Y   ' set pt2 y
                        zLZ.Lines(i).Pt2.Tag = "Done"
                    End If

                End If
            Next j
        Next i

        ' now load y cordinate with the difference
        For i As Integer = 1 To zLZ.Count
            ' Thickness is the gap between the two levels found, and both ends then sit at
            ' their mean. Example: top 0 and bottom -200 give LevelZ 200 and Y -100. If only
            ' one edge was found, the other end keeps Y 0, so the thickness is measured from
            ' 0.
            zLZ.Lines(i).LevelZ = Math.Abs(zLZ.Lines(i).Pt1.Y - zLZ.Lines(i).Pt2.Y)
            ' assign mid of the y to both ends
            zLZ.Lines(i).Pt1.Y = (zLZ.Lines(i).Pt1.Y + zLZ.Lines(i).Pt2.Y) / 2.0#
            zLZ.Lines(i).Pt2.Y = zLZ.Lines(i).Pt1.Y
        Next i

        ' return the object
        Dim zNewProfile As sSDSlabThicknessProfile
        zPlsNew.Add(zPlNew)
        zNewProfile.Polygons = zPlsNew
        zNewProfile.ThiknessLines = zLZ
        Return zNewProfile
    End Function

    ''' <summary>
    ''' The cut region is a strip SlabWidthForXS/2 to each side of the line; for example, a
    ''' width of 300 gives ±150. Slabs and waffles come from the clipped portion, but beams and
    ''' walls come from the whole assembly because the portion holds none.
    ''' </summary>
    Function GetSectionPolygons(inLine As sLine2D, Optional inAddSlabs As Boolean = True, Optional inAddWaffles As Boolean = True, Optional inAddBeams As Boolean = True, Optional inAddWalls As Boolean = True) As sPolygons2D
        ' get all the obj pgs that cros the array
        Dim zMaxCnt As Integer = 100, zK As Integer = 0
        Dim zCutRgn As sPolygon2D, zPgs As New sPolygons2D(zMaxCnt), zDs As Double = cAppDet.PrefMain.Tol.Gen.SlabWidthForXS / 2
        Dim zObjCL As sSDSlabPortion, i As Integer, j As Integer
        zCutRgn.MakeFromLine(inLine, -zDs, zDs, False)
        zObjCL = ExtractPortion(zCutRgn, inLine)  ' now get that portion

        ' search for more points define the thickness profile
        zObjCL.CleanForOverlaps()

        If inAddSlabs = True Then
            For i = 1 To zObjCL.Slabs.Count
                Dim zSL As sSDSlabOutline = zObjCL.Slabs(i)
                Dim zCutPgs As sPolygons2D = zSL.GetPolygonsInSection(inLine)
                For j = 1 To zCutPgs.Count
                    AddPolygonFace(zPgs, zK, zCutPgs(j), zCutPgs(j).LevelZ, zSL.SectionType.ToString)
                Next
            Next i
        End If

        If inAddSlabs = True Then
            For i = 1 To zObjCL.Waffles.Count
                Dim zWFL As sSDWaffleOutline = zObjCL.Waffles(i)
                Dim zCutPgs As sPolygons2D = zWFL.GetPolygonsInSection(inLine, inAddWaffles)
                For j = 1 To zCutPgs.Count
                    AddPolygonFace(zPgs, zK, zCutPgs(j), zCutPgs(j).LevelZ, zWFL.SectionType.ToString)
                Next
            Next i
        End If

        If inAddBeams = True Then
            For i = 1 To ContBeams.Count
                Dim zCutPgs As sPolygons2D = ContBeams(i).GetPolygonsInSection(inLine, Slabs)
                For j = 1 To zCutPgs.Count
                    AddPolygonFace(zPgs, zK, zCutPgs(j), zCutPgs(j).LevelZ, "Beam")
                Next
            Next i
        End If

        If inAddWalls = True Then
            For i = 1 To Walls.Count
                Dim zCutPgs As sPolygons2D = Walls(i).GetPolygonsInSection(inLine)
                For j = 1 To zCutPgs.Count
                    AddPolygonFace(zPgs, zK, zCutPgs(j), zCutPgs(j).LevelZ, "Beam")
                Next
            Next i
        End If

        ReDim Preserve zPgs.Polygons(zK)
        Return zPgs

    End Function
    ''' <summary>
    ''' Both arguments are ByRef: the list grows by 100 spare slots and the counter advances
    ''' here, so the caller must trim to the final count. Each face is stamped with its level in
    ''' LevelZ and in every point's W, and with its section type text in ParentID.
    ''' </summary>
    Private Sub AddPolygonFace(ByRef inPgs As sPolygons2D, ByRef inK1 As Integer, inPg As sPolygon2D, inZ As Double, inXSType As String)
        ' routine not to be used outside GetSectionPolygons
        inK1 += 1       ' add a pg
        If inK1 > inPgs.Count Then
            ReDim Preserve inPgs.Polygons(inK1 + 100)
        End If
        inPgs.Polygons(inK1) = inPg
        inPgs.Polygons(inK1).LevelZ = inZ
        inPgs.Polygons(inK1).ParentID = inXSType
        inPgs.Polygons(inK1).Points.AssignW(inZ)
    End Sub
    ''' <summary>
    ''' Edges come from every slab whose area exceeds a quarter of the largest one's. Example:
    ''' with the largest at 100, a slab of 30 contributes and a slab of 20 does not. The result
    ''' is the first edge, in slab then edge order, that the extended line crosses.
    ''' </summary>
    Function GetNearestMainSlabEdgeAlongLine(inLine As sLine2D, inSearchDist As Double) As sLine2D
        ' only gets from the 1st (biggest) slab
        Dim zSlab As sPolygon2D = GetLargestSlab()
        ' Fewer than three points means there is no usable slab outline, so the result is
        ' Nothing.
        If zSlab.Points.Count > 2 Then
            Dim zCountS As Integer = Slabs.Count
            Dim zAreaMax As Double = Math.Abs(zSlab.ComputeArea)  ' maximum area
            Dim zLns As New sLines2D(0), zPts() As sPoint2D
            For i As Integer = 1 To zCountS
                Dim zArea = Math.Abs(Slabs(i).MidPlane.ComputeArea)
                If zArea > 0.25 * zAreaMax Then
                    zLns.Add(Slabs(i).MidPlane.GetLines)
                End If
            Next
            ' The point merge tolerance is changed for the whole application, so every exit
            ' from the loop must call ReSetPointMerge, as both exits here do.
            cApp.Tol.SetPointMerge(0.001)

            For i As Integer = 1 To zLns.Count
                ' The search runs on copies, so neither inLine nor the slab edges are changed.
                Dim zLn As sLine2D = inLine.Duplicate
                zLn.ExpandShrink(0, inSearchDist, False)
                Dim zLNew As sLine2D = zLns(i).Duplicate
                ' A failing intersection test skips that edge instead of ending the search.
                Try
                    If mVectors.SegmentIntersection2D(zLn, zLNew, zPts) = LineLineChecks.Intersect Then
                        cApp.Tol.ReSetPointMerge()
                        Return zLNew
                    End If
                Catch ex As Exception
                End Try
            Next
            cApp.Tol.ReSetPointMerge()

        End If
        Return Nothing
    End Function

    Private Function GetLargestSlab() As sPolygon2D
        ' gets the larges area slab outline
        Dim zCount As Integer = Slabs.Count, zLargeIndex As Integer = 1, zArea As Double
        Dim zLargeArea As Double

        For i As Integer = 1 To zCount
            zArea = Slabs(i).MidPlane.ComputeArea
            zArea = Math.Abs(zArea)
            ' The strict comparison means ties keep the earlier slab.
            If zArea > zLargeArea Then
                zLargeArea = zArea
                zLargeIndex = i
            End If
        Next
        If zLargeIndex > 0 Then
            Return Slabs(zLargeIndex).MidPlane.Duplicate
        End If
        Return New sPolygon2D(0)
    End Function


#Region " Read/Write "

    ' read/write routines
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        While inFile.EOF = False
            inFile.ReadNextLine()
            ' Under Option Compare Text this Select Case matches tags case-insensitively. Tags
            ' may come in any order, and unknown tags are skipped. Each child collection reads
            ' up to its own end tag.
            Select Case inFile.TagText()
                Case Is = "IDName" : IDName = inFile.ValString
                Case Is = "Caption" : Caption = inFile.ValString
                Case Is = "StoryID" : StoryID = inFile.ValInteger
                Case Is = "GroupID" : GroupID = inFile.ValInteger

                Case Is = "IsMaster" : IsMaster = inFile.ValBool
                Case Is = "MasterID" : MasterID = inFile.ValString
                Case Is = "SimilarList" : SimilarList = inFile.ValString

                Case Is = "GridSystems2D" : GridSystems.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "SlabOutlines" : Slabs.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "OpeningOutlines" : Openings.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "WaffleOutlines" : Waffles.ReadFromXML(inFile, inFile.TagTextEnd)

                Case Is = "RCBeamsCont" : ContBeams.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "RCColumns" : Columns.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "RCWalls" : Walls.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "Tendons" : Tendons.ReadFromXML(inFile, inFile.TagTextEnd)
                Case Is = "RebarStrips" : RebarStrips.ReadFromXML(inFile, inFile.TagTextEnd)

                ' The end tag is tested last, so a child tag of the same name would be taken
                ' as that child first.
                Case Is = inEndTag         ' any reading is complete
                    Exit While
            End Select
        End While
    End Function
    ''' <summary>
    ''' The tag names written here must match the Case labels in ReadFromXML, or the section is
    ''' skipped on reading. GridSystems writes its own tag.
    ''' </summary>
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, inTag As String) As Boolean
        ' XMLTag is set on this instance only; being a structure, a copy keeps its old value.
        XMLTag = inTag
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs)
            .WriteValueLine("Caption", Caption, inTabs)
            .WriteValueLine("StoryID", StoryID, inTabs)
            .WriteValueLine("GroupID", GroupID, inTabs)

            .WriteValueLine("IsMaster", IsMaster, inTabs)
            .WriteValueLine("MasterID", MasterID, inTabs)
            .WriteValueLine("SimilarList", SimilarList, inTabs)

            GridSystems.WriteToXML(inFile, inTabs + 1)
            Slabs.WriteToXML(inFile, inTabs + 1, "SlabOutlines")
            Openings.WriteToXML(inFile, inTabs + 1, "OpeningOutlines")
            Waffles.WriteToXML(inFile, inTabs + 1, "WaffleOutlines")
            ContBeams.WriteToXML(inFile, inTabs + 1, "RCBeamsCont")
            Columns.WriteToXML(inFile, inTabs + 1, "RCColumns")
            Walls.WriteToXML(inFile, inTabs + 1, "RCWalls")

            Tendons.WriteToXML(inFile, inTabs + 1, "Tendons")
            RebarStrips.WriteToXML(inFile, inTabs + 1, "RebarStrips")


            .WriteNodeEnd(XMLTag, inTabs)
        End With

    End Function

#End Region

    ''' <summary>
    ''' This returns an ObjectCompareResults value, not a sort order. Equal counts of slabs,
    ''' waffles, openings, walls, rebar strips and beams are required, but columns and tendons
    ''' are not counted. Slabs are matched by position, so the same slabs in a different order
    ''' give NoMatch. Unequal counts or a failed cast leave None.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim icr As ObjectCompareResults = ObjectCompareResults.None
        Try
            Dim zObj As sSDSlabObject = CType(obj, sSDSlabObject)
            ' check critical aspects to see if none, partial or complete match in Similar lists
            If zObj.Slabs.Count = Slabs.Count And _
                    zObj.Waffles.Count = Waffles.Count And _
                    zObj.Openings.Count = Openings.Count And _
                    zObj.Walls.Count = Walls.Count And _
                    zObj.RebarStrips.Count = RebarStrips.Count And _
                    zObj.ContBeams.Count = ContBeams.Count Then

                Dim zPartialMatch As Boolean = False
                For i As Integer = 1 To Slabs.Count
                    If Not cApp.CompareObjectsMatch(Slabs(i), zObj.Slabs(i), False) Then
                        zPartialMatch = True
                        Exit For
                    End If
                Next i
                ' now if all slabs have match
                If zPartialMatch = True Then
                    icr = ObjectCompareResults.NoMatch
                Else
                    ' All slabs matching still yields only a partial match.
                    icr = ObjectCompareResults.PartailMatch ' as the obj name were not tested
                    ' additional routine needed to check concrete properties
                End If
            End If

        Catch ex As Exception
        End Try
        Return CInt(icr)
    End Function

#End Region

End Structure

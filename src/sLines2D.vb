' Keeps a 1-based array of 2D line segments, with slot 0 unused so that Count is the upper bound.
' Around it are edits, cleanup passes, geometry queries, path tracing, splitting, clipping and
' iGraphicEntities2D members that mostly forward to each line. Cleanup passes clear the Alive flag
' on unwanted lines and then call Purge, which rebuilds the array from the survivors in their old
' order. Tracing routines snap endpoints to a unique point list, store each point's index as text
' in the endpoint Tag, then follow those indexes with recursive helpers that append to a ByRef
' string list. As a Structure, a plain copy shares the Lines array until one side reassigns or
' resizes it; Duplicate clones it.
Option Compare Text
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
'''////////////////////////////////////////////////////////////////////
'''
''' Purpose:
''' This is an array collection of 2D Lines sLine2D.
'''
'''/////////////////////////////////////////////////////////////////////
#Region "Line2D"
''' <summary>Array collection of 2D line2D objects ( array of sLine2Ds )</summary>
''' <remarks>Implements iGraphicEntities2D</remarks>
Partial Public Structure sLines2D
	Implements iGraphicEntities2D
	''' <summary> List of sLine2D </summary>
	Public Lines() As sLine2D
	''' <summary> A tag </summary>
    Public XMLTag As String

	' ***************************************************************
	'	 Sub New()
	''' <summary>
	''' '''	Sub New is always a constructor of an inctance of sLines2D.
	''' It sets the initial array limit
	''' </summary>
	''' <param name="inCount">Initial array size</param>
	''' <remarks></remarks>
	' ***************************************************************
    Sub New(ByVal inCount As Int32)
		' ReDim gives slots 0 to inCount and slot 0 is never read, so New sLines2D(5) reports
		' Count 5 of default lines and New sLines2D(0) reports an empty collection.
		ReDim Lines(inCount)
	End Sub

	''' <summary>Returns number of entries in the array</summary>
	''' <value><c>Integer</c> Count of entries in the array</value>
	Function Count() As Integer
		' The upper bound, not Length, is the number of entries because slot 0 is skipped; an
		' array with upper bound 3 holds entries 1, 2 and 3. A collection whose array was never
		' created reports 0, which lets Add and the setter grow it from nothing.
		If Not Lines Is Nothing Then
			Return Lines.GetUpperBound(0)
		Else
			Return 0
		End If
	End Function
	Default Property Line(ByVal Index As Integer) As sLine2D
		Get
			' Indexes outside 1 to Count, including 0, return Nothing instead of raising an error,
			' so callers cannot rely on an exception to detect a bad index.
			If Index > 0 And Index <= Count() Then
				Return Lines(Index)
			Else
				Return Nothing
			End If
		End Get
		Set(ByVal Value As sLine2D)
			' An index inside 1 to Count overwrites in place. Any other index from 0 upward
			' resizes the array to that upper bound with ReDim Preserve and stores the value
			' there; e.g. with Count 3, setting item 6 leaves items 4 and 5 at their default and
			' Count becomes 6. Negative indexes are ignored.
			If Index > 0 And Index <= Count() Then
				Lines(Index) = Value
			ElseIf Index >= 0 Then
				ReDim Preserve Lines(Index)
				Lines(Index) = Value
			End If
		End Set
	End Property
	''' <summary>Returns a duplicate copy of the collection</summary>
	''' <returns>sLines2D structure copy</returns>
	''' <remarks></remarks>
	Function Duplicate() As sLines2D
		Dim aLines As sLines2D = Nothing
		' Assigning Me copies XMLTag and the reference to the same Lines array; the Clone below
		' gives the result its own array, so resizing or replacing entries in one collection does
		' not touch the other. An empty collection is returned still sharing its array.
		aLines = Me
		If Me.Count > 0 Then
			aLines.Lines = CType(Lines.Clone(), sLine2D())
		End If
		Return aLines
	End Function
	''' <summary>
	''' Appends entries 1 to Count of inLins after this collection's last entry. The array grows
	''' once to prevCount + aTotCount, e.g. 3 existing lines plus 2 new give upper bound 5 with the
	''' new lines at 4 and 5. Any exception is caught and dropped, leaving whatever had been copied
	''' so far.
	''' </summary>
	Sub Add(ByVal inLins As sLines2D)
		Dim aTotCount As Integer = inLins.Count
		Dim I As Integer
		If aTotCount > 0 Then
			Dim prevCount As Integer = Me.Count
			Try
				ReDim Preserve Lines(prevCount + aTotCount)
				For I = 1 To aTotCount
                    Lines(I + prevCount) = inLins(I)
                Next
            Catch ex As Exception
            End Try

		End If
	End Sub
	''' <summary>
	''' Grows the array by exactly one slot and stores inLin at the new last index; on a collection
	''' with no array, Count is 0 and ReDim Preserve creates slots 0 and 1. MakeGridLines builds its
	''' grid through this method one line at a time.
	''' </summary>
	Sub Add(ByVal inLin As sLine2D)
		Dim aCount As Integer = Me.Count
		ReDim Preserve Lines(aCount + 1)
		Lines(aCount + 1) = inLin
	End Sub
	''' <summary>
	''' Builds X1,Y1,X2,Y2 for every line in order, each number formatted by cApp.DblToStr and
	''' followed by a comma, so two lines give eight numbers with a trailing comma and an empty
	''' collection gives an empty string. Dead lines are included.
	''' </summary>
	ReadOnly Property PointCordList() As String
		Get
			Dim I As Integer
			Dim aList As String = ""
			For I = 1 To Me.Count()
                aList = aList & cApp.DblToStr(Me.Lines(I).Pt1.X) & "," & cApp.DblToStr(Me.Lines(I).Pt1.Y) & "," & cApp.DblToStr(Me.Lines(I).Pt2.X) & "," & cApp.DblToStr(Me.Lines(I).Pt2.Y) & ","
			Next
            Return aList
        End Get
    End Property
    ''' <summary>
    ''' Marks every line whose Length is at or below inTol as not alive, then Purge drops them.
    ''' Purge also removes any line whose Alive is already false, so marks left by other passes take
    ''' effect here as well.
    ''' </summary>
    Sub RemoveSmallLines(ByVal inTol As Double)
        Dim I As Integer
        For I = 1 To Count()
            If Me.Lines(I).Length <= inTol Then
                Me.Lines(I).Alive = False
            End If
        Next
        Purge()
	End Sub
	Sub RemoveIdenticals()
        Dim I As Integer
        Dim J As Integer
        For I = 1 To Me.Count()
            If Me.Lines(I).Alive Then
                For J = I + 1 To Me.Count()
                    If Me.Lines(J).Alive Then
                        If Me.Lines(I).IsSameAsLine(Me.Lines(J), cApp.Tol.PointMerge * 10) Then
                            Me.Lines(J).Alive = False
                            Me.Lines(I).Alive = False
                        End If
                    End If
                Next
            End If
        Next
        Me.Purge()
    End Sub
	Sub RemoveDuplicate()
        Dim I As Integer
        Dim J As Integer
        For I = 1 To Me.Count()
            If Me.Lines(I).Alive Then
                For J = I + 1 To Me.Count()
                    If Me.Lines(J).Alive Then
                        If Me.Lines(I).IsSameAsLine(Me.Lines(J), cApp.Tol.PointMerge) Then
                            Me.Lines(J).Alive = False
                        End If
                    End If
                Next
            End If
        Next
        Me.Purge()
    End Sub

    Function RemoveInvalid() As FunctionResponse
        Dim I As Integer
        Dim aTot As Integer = Count()
        Dim aCount As Integer = 0

        For I = 1 To aTot
            ' Every line is first set alive, so marks left by earlier passes are cleared and only
            ' lines whose IsValid is False are removed.
            Lines(I).Alive = True
        Next

        For I = 1 To aTot
            If Lines(I).IsValid = False Then
                Lines(I).Alive = False
                aCount = aCount + 1
            End If
        Next I
        ' Purge runs only when at least one invalid line was found, leaving the array untouched
        ' otherwise.
        If aCount > 0 Then
            Purge()
        End If
	End Function
	Sub Purge()
		Dim I As Integer
        Dim J As Integer
        ' aLines starts as a one-slot array so that an empty collection ends with an array of
        ' upper bound 0, Count 0, rather than Nothing.
        Dim aLines(0) As sLine2D
		Try
			If Count() > 0 Then
                ReDim aLines(Count())
                For I = 1 To Me.Count()
                    If Me.Lines(I).Alive = True Then
                        J = J + 1
                        aLines(J) = Me.Lines(I)
                    End If
                Next
                If J > 0 Then
                    ' Trims to the survivors; when none are alive the array is reset to the single
                    ' unused slot, so Count becomes 0.
                    ReDim Preserve aLines(J)
                Else
                    ReDim aLines(J)
                End If
            End If
        Catch ex As Exception
            If cApp.ForTesting Then
                cApp.HandleException(ex, "For Testing", "DevideForSelfIntersections", ExceptionActions.AddToLog)
            End If
        End Try
        ' This assignment runs even after a caught exception, so the collection then holds
        ' whatever survivors were copied before the failure.
        Me.Lines = aLines
    End Sub
	Function GetUniqueOrdinates(ByVal inTol As Double, Optional ByVal inOrdinate As String = "X", Optional ByVal isSort As Boolean = True) As Double()
        ' Gathers both endpoint values of the chosen ordinate for every line, optionally sorts
        ' them, and compacts them in place into values more than inTol apart. Under Option Compare
        ' Text the ordinate letter matches in either case; any other letter leaves every slot 0,
        ' so a non-empty collection returns the single value 0. The result is 1-based with its
        ' upper bound equal to the number of distinct values.
        Dim I As Integer
        Dim aTot As Integer = Me.Count
        Dim J As Integer
        Dim aOrds(aTot * 2) As Double
        Dim aOrd As Double
        Dim aInd As Integer
		Select Case inOrdinate
			Case "X"
                For I = 1 To aTot
                    aInd = (I - 1) * 2
                    aOrds(aInd + 1) = Me.Lines(I).Pt1.X
                    aOrds(aInd + 2) = Lines(I).Pt2.X
                Next
			Case "Y"
                For I = 1 To aTot
                    aInd = (I - 1) * 2
                    aOrds(aInd + 1) = Lines(I).Pt1.Y
                    aOrds(aInd + 2) = Lines(I).Pt2.Y
                Next
			Case "W"
                For I = 1 To aTot
                    aInd = (I - 1) * 2
                    aOrds(aInd + 1) = Lines(I).Pt1.W
                    aOrds(aInd + 2) = Lines(I).Pt2.W
                Next
        End Select
        aTot = aOrds.GetUpperBound(0)
        If isSort Then
            ' Sorting starts at index 1 and covers aTot values, leaving the unused slot 0 out.
            Array.Sort(aOrds, 1, aTot)
        End If
        Dim aCount As Integer = 0
        Dim isDup As Boolean
        For I = 1 To aTot
            aOrd = aOrds(I)
            isDup = False
            ' A value is a duplicate when it lies within inTol of any value already kept.
            ' Comparison is against kept values only, so nearby values do not chain: with inTol
            ' 0.01, sorted 0, 0.006, 0.012 keep 0 and 0.012 and drop 0.006. Writing at aCount
            ' never overwrites an unread value because aCount never exceeds I.
            For J = 1 To aCount
                If Math.Abs(aOrds(J) - aOrd) <= inTol Then
                    isDup = True
                    Exit For
                End If
            Next
            If Not isDup Then
                aCount = aCount + 1
                aOrds(aCount) = aOrd
            End If
        Next
        ' Trims to the kept values; e.g. 0, 0.005, 2, 2 with inTol 0.01 return 0 and 2 at slots 1
        ' and 2.
        ReDim Preserve aOrds(aCount)
        Return aOrds
    End Function
    ''' <summary>Returns a unique array of sPoint2D of all endpoints</summary>
    ''' <returns>Returns an array of existing points only</returns>
    ''' <remarks></remarks>
    Function GetUniquePoints() As sPoints2D
        Dim I As Integer
        Dim J As Integer
        Dim aTot As Integer = Me.Count
        Dim K As Integer
        Dim aPts As New sPoints2D(aTot * 2)
        For I = 1 To aTot
            K = K + 2
            aPts.Points(K - 1) = Me.Lines(I).Pt1
            aPts.Points(K) = Me.Lines(I).Pt2
        Next
        aPts.RemoveDuplicates()
        Return aPts
    End Function
    Function GetStraightLines(Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As sLines2D
        ' Chains the lines into polylines, lets each polyline drop the points its
        ' RemoveIntermediatePoints removes, and splits them back into lines. Because
        ' GetPolylinePaths turns lines round in place while chaining, this collection's own line
        ' directions can change as a side effect.
        Dim I As Integer
        Dim aPls As sPolyLines2D = GetPolylinePaths(CheckTag, CheckHidden, CheckDispTag)
        For I = 1 To aPls.Count
            aPls.PLines(I).RemoveIntermediatePoints()
        Next
        Return aPls.GetLines
    End Function
	Function GetClosedLinePaths(Optional ByVal inCheckLineProps As Boolean = False) As sPolygons2D
        ' Traces closed paths in three stages. First, endpoints are snapped and lines whose two
        ' ends fall on the same unique point are removed. Next, each unique point gets the list of
        ' lines that touch it. Last, repeated walks start from the first unvisited line through
        ' GetClosedPathConnectivityList, and each walk's point-index list becomes one polygon.
        ' This collection is changed along the way: directions are set, collapsed lines are
        ' dropped and endpoint Tags are overwritten with point indexes.
        Dim I As Integer
        Dim J_Pt As Integer
        Dim K_Pln As Integer
        Dim totPtCount As Integer
        Dim totLineCount As Integer
        Dim iCount As Integer
        Dim iSubPhCount As Integer
        Dim aConList() As String
        Dim aPgs As New sPolygons2D(0)
        Dim lastArraySize As Integer
        Dim aDone() As Boolean
        Dim aPt As Integer
      
        Dim aPgInd() As Integer
        Dim aLine2D As sLine2D
        Dim aLines As New sLines2D(0)
        Dim aPts As sPoints2D
        totLineCount = Me.Count
       
        For I = 1 To totLineCount
            ' Every line gets the same direction setting before tracing; what True selects is
            ' decided by SetLineDirection.
            Me.Lines(I).SetLineDirection(True)
        Next


        
        ' Snapping can make a line's ends coincide, and dropping such lines changes the unique
        ' point list, so the pass repeats on the reduced set until a pass drops nothing or more
        ' than 100 passes have run.
        Do
            iCount = iCount + 1
            aPts = GetUniquePoints()
            totLineCount = Me.Count
            totPtCount = aPts.Count

            For I = 1 To totLineCount
                For J_Pt = 1 To totPtCount
                    If Me.Lines(I).Pt1.CheckOnPoint(aPts(J_Pt)) Then
                        ' Str$ stores the index with a leading space, e.g. " 3"; the same form on
                        ' both ends lets the text comparison below detect a collapsed line, and
                        ' CInt or CShort read it back later.
                        Me.Lines(I).Pt1.Tag = Str$(J_Pt)
                        Exit For
                    End If
                Next
                For J_Pt = 1 To totPtCount
                    If Me.Lines(I).Pt2.CheckOnPoint(aPts(J_Pt)) Then
                        Me.Lines(I).Pt2.Tag = Str$(J_Pt)
                        Exit For
                    End If
                Next
                ' Only lines whose ends snap to different points survive into aLines.
                If Me.Lines(I).Pt1.Tag <> Me.Lines(I).Pt2.Tag Then
                    iSubPhCount = iSubPhCount + 1
                    ReDim Preserve aLines.Lines(iSubPhCount)
                    aLines(iSubPhCount) = Me.Lines(I)
                End If
            Next
            ' A pass that keeps every line ends the loop with aLines holding the final set;
            ' otherwise Me.Lines takes the survivors so the next GetUniquePoints sees only them.
            If aLines.Count >= Me.Count Or iCount > 100 Then Exit Do
            Me.Lines = aLines.Duplicate.Lines
            iSubPhCount = 0
            ' aLines is emptied for the next pass and iSubPhCount restarts the fill at slot 1.
            ReDim aLines.Lines(iSubPhCount)
        Loop
        totPtCount = aPts.Count
        totLineCount = aLines.Count
        '//////////////////////////////////////////////////////////
        ' This portion will change sub-Phicycle line1 .Pt1Tag into
        ' a list of all points attached to that point (e.g pt1,pt12,pt7)
        '//////////////////////////////////////////////////////////
        For I = 1 To totPtCount
            aPts.Points(I).Tag = ""
            For J_Pt = 1 To totLineCount
                If CInt(aLines(J_Pt).Pt1.Tag) = I Or CInt(aLines(J_Pt).Pt2.Tag) = I Then
                    aPts.Points(I).Tag = aPts(I).Tag & " " & Str$(J_Pt)
                End If
            Next J_Pt
        Next I

        '''''''''''''''''''''''''''''''''''''''
        ' now find polygons
        '''''''''''''''''''''''''''''''''''''''
        totLineCount = aLines.Count
        ' aDone has one flag per traced line and is filled by the walk helper, which marks each
        ' line it enters.
        ReDim aDone(totLineCount)
        iCount = 0
        iSubPhCount = 0
        Dim J As Integer = 1
        ' Each round counts the visited lines and stops once all are done; otherwise it starts a
        ' new path at the first unvisited line. J caps the rounds at 100, so at most 100 paths are
        ' produced even if lines remain.
        Do
            aPt = 0
            For I = 1 To totLineCount
                If aDone(I) = True Then aPt = aPt + 1
            Next
            If aPt >= totLineCount Then Exit Do
            For I = 1 To totLineCount
                If aDone(I) = False Then
                    ' A path begins with the Pt1 point index of its first line; the helper then
                    ' appends the indexes of the points it reaches.
                    aPt = CShort(aLines(I).Pt1.Tag)
                    iSubPhCount = iSubPhCount + 1
                    ReDim Preserve aConList(iSubPhCount)
                    aConList(iSubPhCount) = Str$(aPt)
                    ' The list is passed ByRef, so the helper's appended indexes land in
                    ' aConList(iSubPhCount); its return value is not used.
                    GetClosedPathConnectivityList(aConList(iSubPhCount), I, aLines, aDone, aPts)
                    Exit For
                End If
            Next I
            J = J + 1
            If J > 100 Then Exit Do
        Loop


        If iSubPhCount > 0 Then

            iSubPhCount = UBound(aConList)

            ReDim aPgs.Polygons(iSubPhCount)
            For I = 1 To iSubPhCount
                ' Each path's text becomes an integer array read from index 1, and each index is
                ' replaced by the matching unique point, so the polygon's vertices follow the walk
                ' order. No closing point is added here.
                aPgInd = ParseListToArray(aConList(I))
                K_Pln = UBound(aPgInd)
                ReDim aPgs.Polygons(I).Points.Points(K_Pln)
                For J_Pt = 1 To K_Pln
                    aPt = aPgInd(J_Pt)
                    aPgs.Polygons(I).Points(J_Pt) = aPts(aPt)
                Next
            Next
        Else
            ' With no paths the result holds only the unused slot 0, that is, no polygons.
            ReDim aPgs.Polygons(iSubPhCount)
        End If

        Return aPgs
    End Function

    ''' <summary>Returns a list of connected lines to the same line</summary>
    ''' <param name="inLins"></param>
    ''' <returns>A list of connected line numbers as in inLins</returns>
    ''' <remarks>The input list is scanned for connected lines. The function will call itself until no more connected lines found</remarks>
    Private Function GetClosedPathConnectivityList(ByRef inStartList As String, ByRef inLineId As Integer, ByRef inLins As sLines2D, ByRef inFlag() As Boolean, ByRef inPts As sPoints2D) As String
        ' Walks one step along line inLineId, appends the point it reaches to inStartList and
        ' recurses into the chosen next line, so the whole path is built in the ByRef list. The
        ' walk ends at any of four conditions: both of the line's points are already in the list,
        ' the reached point lists no lines, it lists 200 or more, or a deeper call throws. Every
        ' line entered is flagged in inFlag so the caller does not start from it again.
        Dim aSt As Integer
        Dim aEn As Integer
        Dim aPrevAngle As Double
        Dim aC As Double
        Dim aLn As sLine2D
        Dim aAngle As Double
        Dim aMax As Double
        Dim aMaxInd As Integer
        Dim aC2 As Double
        If inStartList = "" AndAlso inStartList.Length > 300 Then
            Return inStartList
        ElseIf inLineId = 0 Then
            ' inLineId is 0 when the previous step found no other line at its point, which ends
            ' the walk there.
            Return inStartList
        End If
        ' The flag is set before any early return below, so a line that closes the path still
        ' counts as visited.
        inFlag(inLineId) = True
        Dim aLnSt As Integer = CShort(inLins(inLineId).Pt1.Tag)
        Dim aLnEn As Integer = CShort(inLins(inLineId).Pt2.Tag)
        Dim aParsList() As Integer = ParseListToArray(inStartList)
        Dim I As Integer
        For I = 1 To UBound(aParsList)
            If aParsList(I) = aLnSt Then aSt = I
            If aParsList(I) = aLnEn Then aEn = I
        Next
        ' Both ends already on the path means it has come back to a visited point; e.g. list " 1 2
        ' 3" and a line joining points 3 and 1 closes the loop without appending.
        If aSt > 0 And aEn > 0 Then
            Return inStartList
        End If

        Dim aNewStPt As Integer
        Dim aNewEnPt As Integer
        ' The new point is whichever end is not yet on the path; on the first call the list holds
        ' the starting line's Pt1, so Pt2 is taken.
        If aSt = 0 Then
            aNewStPt = aLnSt
            aNewEnPt = aLnEn
        Else
            aNewStPt = aLnEn
            aNewEnPt = aLnSt
        End If

        inStartList = inStartList & " " & aNewStPt
        ' The reference line runs from the point already on the path to the new point, so
        ' aPrevAngle is the heading of the arriving step.
        aLn = New sLine2D(inPts(aNewEnPt), inPts(aNewStPt))
        aPrevAngle = aLn.AngleDeg
        Dim aTxt As String = Trim$(inPts(aNewStPt).Tag)
        If aTxt <> "" Then
            Dim aAllLinesList() As Integer = ParseListToArray(aTxt)
            If aAllLinesList.GetUpperBound(0) < 200 Then
                For I = 1 To UBound(aAllLinesList)
                    If aAllLinesList(I) <> inLineId Then
                        ' The first other line is kept as a fallback, so the walk continues even
                        ' when no candidate yields a non-negative angle difference.
                        If aMaxInd = 0 Then aMaxInd = aAllLinesList(I)
                        aLnSt = CShort(inLins(aAllLinesList(I)).Pt1.Tag)
                        aLnEn = CShort(inLins(aAllLinesList(I)).Pt2.Tag)
                        ' Each candidate is oriented to leave the new point so its AngleDeg is a
                        ' departing heading comparable with aPrevAngle.
                        If aLnSt = aNewStPt Then
                            aSt = aLnSt
                            aEn = aLnEn
                        Else
                            aSt = aLnEn
                            aEn = aLnSt
                        End If
                        aLn = New sLine2D(inPts(aSt), inPts(aEn))
                        aAngle = aLn.AngleDeg
                        ' The raw difference is compared without wrapping, and ties go to the
                        ' later candidate. With an arriving heading of 90 and candidates at 180
                        ' and 0, the differences are 90 and -90, so the 180 line is taken.
                        aC = aAngle - aPrevAngle
                        If aC >= aMax Then
                            aMax = aC
                            aMaxInd = aAllLinesList(I)
                        End If
                    End If
                Next
                Try
                    ' The recursive call extends the same ByRef list; an exception from deeper
                    ' calls returns the list as built so far.
                    GetClosedPathConnectivityList(inStartList, aMaxInd, inLins, inFlag, inPts)
                Catch ex As Exception
                    Return inStartList
                End Try

            Else
                'too many lines limit is 200
                Return inStartList
            End If
        Else
            Return inStartList
        End If

        ' Callers read the path from the ByRef list, not from this return value.
        Return ""
    End Function


    ''' <summary>
    ''' Returns an array of sPoint2D structures with a list of connected lines index in their Tag values
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' The array of points will start from 1 to the highest number
    ''' </remarks>
    Function GetConnectivityPoints(Optional ByRef inFixDirection As Boolean = True, Optional ByRef inIsCw As Boolean = True) As sPoint2D()
        ' Prepares the lines as GetClosedLinePaths does, optionally setting each line's direction
        ' with inIsCw, and returns the unique points with each point's Tag holding the indexes of
        ' lines that touch it. This collection is replaced by the filtered lines, whose endpoint
        ' Tags hold unique-point indexes, so the two index spaces refer to each other.
        Dim I As Integer
        Dim totLineCOunt As Integer
        Dim totPtCount As Integer
        Dim J_Pt As Integer
        Dim aLines As sLines2D
        Dim aCount As Integer
        Dim tot As Integer
        Dim aPts As sPoints2D
        aPts = New sPoints2D
        aLines = New sLines2D
        If inFixDirection = True Then
            For I = 1 To Lines.GetUpperBound(0)
                Lines(I).SetLineDirection(inIsCw)
            Next
        End If
        ' The same snapping loop as in GetClosedLinePaths: repeat until a pass drops no line whose
        ' ends snap to one point, or after more than 100 passes.
        Do
            tot = tot + 1
            aPts = GetUniquePoints()
            totLineCOunt = Me.Count
            totPtCount = aPts.Count

            For I = 1 To totLineCOunt
                For J_Pt = 1 To totPtCount
                    If Lines(I).Pt1.CheckOnPoint(aPts(J_Pt)) Then
                        Lines(I).Pt1.Tag = Str$(J_Pt)
                        Exit For
                    End If
                Next
                For J_Pt = 1 To totPtCount
                    If Lines(I).Pt2.CheckOnPoint(aPts(J_Pt)) Then
                        Lines(I).Pt2.Tag = Str$(J_Pt)
                        Exit For
                    End If
                Next
                If Lines(I).Pt1.Tag <> Lines(I).Pt2.Tag Then
                    aCount = aCount + 1
                    ReDim Preserve aLines.Lines(aCount)
                    aLines(aCount) = Lines(I)
                End If
            Next
            If aLines.Count >= Me.Count Or tot > 100 Then Exit Do
            Me.Lines = aLines.Duplicate.Lines
            aCount = 0
            ReDim aLines.Lines(aCount)
        Loop
        totLineCOunt = aLines.Count
        totPtCount = aPts.Count

        '//////////////////////////////////////////////////////////
        ' This portion will change sub-Phicycle line1 .Pt1Tag into
        ' a list of all points attached to that point (e.g pt1,pt12,pt7)
        '//////////////////////////////////////////////////////////
        For I = 1 To totPtCount
            aPts.Points(I).Tag = ""
            For J_Pt = 1 To totLineCOunt
                ' CShort reads back the index text written by Str$; a line is listed at a point
                ' when either end's Tag names that point.
                If CShort(aLines(J_Pt).Pt1.Tag) = I Or CShort(aLines(J_Pt).Pt2.Tag) = I Then
                    aPts.Points(I).Tag = aPts(I).Tag & " " & Str$(J_Pt)
                End If
            Next J_Pt
        Next I
        ' Replacing the lines here keeps the line indexes written into the point Tags aligned with
        ' positions in this collection.
        Lines = aLines.Duplicate.Lines
        For I = 1 To Count()
            Lines(I).Pt1.Tag = Lines(I).Pt1.Tag
        Next
        Return aPts.Points
    End Function

	''' <summary>
	''' GetPathLines creates a graph of connected lines.
    ''' this function starts from line1 and try line2, line3, line4 until line1 end is same as linen end. 
    ''' It is called by GetLines().
	''' </summary>
	''' <param name="oldConList">list of lineindex that similar to start linenumber</param>
    ''' <param name="curIndex">current lineindex</param>
    ''' <param name="isJoined"> flag to indicate that this line has been processed before</param>
	''' <param name="CheckTag"></param>
	''' <param name="CheckHidden"></param>
	''' <param name="CheckDispTag"></param>
	''' <remarks>
	''' <para>
    ''' Each line should have a point[0] then any other 
    ''' The array aConList contain the line indexes that should be conected as a polyline.
    ''' </para>
    ''' <para>
    ''' to search for next line. look for vertix of the same line. ignore the joined lines store lines with same endpoint index.
    ''' if number of lines is >= 1 then take the first line.  
    ''' the second point of this line will became the first point of the second line
    ''' </para>
    ''' </remarks>
    Private Function FindContLineOnRight(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
		' Extends a chain forward from the Pt2 end of curIndex. The first unjoined line, in index
		' order, with either end on that point is taken, turned round in place when needed so its
		' Pt1 meets the chain, appended, flagged and used as the next current line. The recursion
		' stops at the first point no unjoined line touches, so at a branch the lower index wins.
		' The upper bound of isJoined sets how many lines are scanned, so it must equal Count.
		Dim aTot As Integer = UBound(isJoined)
        Dim J As Integer
        Dim K As Integer
        Dim aCount As Integer

		Dim aPt1 As sPoint2D = Lines(curIndex).Pt1
		Dim aPt2 As sPoint2D = Lines(curIndex).Pt2

		Dim aTempPt1 As sPoint2D
        Dim aTempPt2 As sPoint2D

		For J = 1 To aTot
			If Not isJoined(J) Then
				aTempPt1 = Lines(J).Pt1
				aTempPt2 = Lines(J).Pt2
				If aPt2.CheckOnPoint(aTempPt1) OrElse aPt2.CheckOnPoint(aTempPt2) Then
					aCount = 0
					For K = 1 To aTot
						If K <> curIndex Then
							If aPt2.CheckOnPoint(Lines(K).Pt1) Or aPt2.CheckOnPoint(Lines(K).Pt2) Then aCount = aCount + 1
						End If
                    Next
                    If aCount >= 1 Then
                        ' Reversal changes the stored line, so the chain's lines all run Pt1 to
                        ' Pt2 in list order, which GetPolylinePaths relies on when it reads Pt2 of
                        ' each.
                        If aPt2.CheckOnPoint(aTempPt2) Then Lines(J).Reverse()

                        oldConList = oldConList & " " & Str$(J)
                        isJoined(J) = True
                        ' seek for more lines at the other side
                        FindContLineOnRight(oldConList, J, isJoined, True, True, True)
                        GoTo ExitFunction
                    End If
                End If
            End If
        Next J
ExitFunction:
    End Function

    Private Function FindContLineOnLeft(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
        ' Mirror of the forward search at the Pt1 end. A line touching Pt1 is turned round when
        ' its own Pt1 is the touching end, so its Pt2 meets the chain, and its index goes in front
        ' of the list. With both searches done, the list reads from the chain's start to its end.
        Dim aTot As Integer = UBound(isJoined)
        Dim J As Integer
        Dim K As Integer
        Dim aCount As Integer

        Dim aPt1 As sPoint2D = Lines(curIndex).Pt1
        Dim aPt2 As sPoint2D = Lines(curIndex).Pt2

        Dim aTempPt1 As sPoint2D
        Dim aTempPt2 As sPoint2D

        For J = 1 To aTot
            If Not isJoined(J) Then
                aTempPt1 = Lines(J).Pt1
                aTempPt2 = Lines(J).Pt2
                If aPt1.CheckOnPoint(aTempPt1) OrElse aPt1.CheckOnPoint(aTempPt2) Then
                    aCount = 0
                    For K = 1 To aTot
                        If K <> curIndex Then
                            If aPt1.CheckOnPoint(Lines(K).Pt2) Or aPt1.CheckOnPoint(Lines(K).Pt1) Then aCount = aCount + 1
                        End If
                    Next
                    If aCount >= 1 Then
                        If aPt1.CheckOnPoint(aTempPt1) Then Lines(J).Reverse()

                        oldConList = Str$(J) & " " & oldConList
                        isJoined(J) = True
                        ' seek for more lines at the other side
                        FindContLineOnLeft(oldConList, J, isJoined, True, True, True)
                        GoTo ExitFunction
                    End If
                End If
            End If
        Next J
ExitFunction:
    End Function

    Private Function FindPathLineOnRightNov2008(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, ByRef inTotCount As Integer, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
        ' Walks forward only onto lines whose Pt1 sits on the current line's Pt2, without turning
        ' lines round, and joins entries with "|" for the closed-path tracing below to split.
        ' inTotCount is shared ByRef by the whole recursion and counts steps, so a walk stops once
        ' more than 1000 steps have been taken.
        Dim aTot As Integer = UBound(isJoined)
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim aCount As Integer

        Dim aPt1 As sPoint2D = Lines(curIndex).Pt1
        Dim aPt2 As sPoint2D = Lines(curIndex).Pt2

        Dim aTempPt1 As sPoint2D

        Dim aHangList(), aLineCount As Integer

        Dim aAngle, aCorr As Double
        Dim aMinInd As Integer
        Dim aAngleList() As Double
        Dim aIndList() As Integer


        If inTotCount > 1000 Then Exit Function
        For J = 1 To aTot
            If Not isJoined(J) Then
                ' For a candidate J, every other line with either end on the current Pt2 is
                ' gathered, already joined ones included; their number decides between following J
                ' directly and choosing by angle.
                ReDim aHangList(aTot)
                aTempPt1 = Lines(J).Pt1

                If aPt2.CheckOnPoint(aTempPt1) Then
                    aCount = 0
                    For K = 1 To aTot
                        If K <> curIndex Then
                            If aPt2.CheckOnPoint(Lines(K).Pt1) Or aPt2.CheckOnPoint(Lines(K).Pt2) Then
                                aCount = aCount + 1
                                aHangList(aCount) = K
                            End If
                        End If
                    Next

                    ' A single line at the point must be J, so it is followed directly.
                    If aCount = 1 Then
                        oldConList = oldConList & "|" & Str$(J)
                        isJoined(J) = True
                        inTotCount = inTotCount + 1
                        ' seek for more lines at the other side
                        FindPathLineOnRightNov2008(oldConList, J, isJoined, inTotCount, True, True, True)
                        GoTo ExitFunction
                    ElseIf aCount > 1 Then
                        'find the line and add it
                        aAngle = Me.Lines(curIndex).AngleDeg
                        ReDim aAngleList(aCount)
                        ReDim aIndList(aCount)
                        For L = 1 To aCount
                            ' Each candidate's heading is taken relative to the current line's and
                            ' moved into 0 to 360 when negative; after sorting, the last entry,
                            ' the largest relative angle, is followed. With the current line at 90
                            ' and candidates at 180 and 0, the relative angles are 90 and 270, so
                            ' the 0 line is chosen.
                            aAngleList(L) = Lines(aHangList(L)).AngleDeg - aAngle
                            aIndList(L) = aHangList(L)
                            If aAngleList(L) < 0 Then aAngleList(L) = 360 + aAngleList(L)
                        Next

                        inTotCount = inTotCount + 1
                        ' Array.Sort with keys and items from index 1 reorders the line indexes
                        ' along with their angles.
                        Array.Sort(aAngleList, aIndList, 1, aCount)
                        aMinInd = aIndList(aCount)
                        oldConList = oldConList & "|" & Str$(aMinInd)
                        isJoined(aMinInd) = True
                        FindPathLineOnRightNov2008(oldConList, aMinInd, isJoined, inTotCount, True, True, True)
                        GoTo ExitFunction
                    End If
                End If
            End If
        Next J
ExitFunction:
    End Function

    Private Function FindPathLineOnRight(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
        ' Follows the first unjoined line whose Pt1 sits on the current Pt2, appends it
        ' space-separated and recurses; no lines are reversed, no branch choice is made and there
        ' is no step limit, so recursion depth equals chain length.
        Dim aTot As Integer = UBound(isJoined)
        Dim J As Integer

        Dim aPt1 As sPoint2D = Lines(curIndex).Pt1
        Dim aPt2 As sPoint2D = Lines(curIndex).Pt2

        Dim aTempPt1 As sPoint2D

        For J = 1 To aTot
            If Not isJoined(J) Then

                aTempPt1 = Lines(J).Pt1
                ' if the first vertix touches the curvertix the take it
                If aPt2.CheckOnPoint(aTempPt1) Then
                    oldConList = oldConList & " " & Str$(J)
                    isJoined(J) = True
                    ' seek for more lines at the other side
                    FindPathLineOnRight(oldConList, J, isJoined, True, True, True)
                    GoTo ExitFunction
                End If
            End If
        Next J
ExitFunction:
    End Function


    ''' <summary>
    ''' Function that returns X ordinates where the line(s) get across the X-Axix. 
    ''' </summary>
    ''' <param name="inSort">Indicates wether to sort the result points or not.</param>
    ''' <returns>Returns a double array of X ordniates</returns>
    ''' <remarks>
    ''' Each of the crossing lines contribute only once to the result array 
    ''' </remarks>
    ''' <history>
    ''' <para>3/21/2008 Revised in order to fix the case when the line ends in the plane of X-Axis</para>.
    ''' </history>
    Function GetIntersectionsWithXAxis(Optional ByVal inSort As Boolean = True) As Double()
        Dim I As Integer
        ' The result holds one X per crossing line in slots 1 to aCount, sorted when inSort is
        ' set; aOrds is sized to Count because each line adds at most one value.
        Dim aTot As Integer = Count()
        Dim aCount As Integer
        Dim aOrds(aTot) As Double

        aCount = 0
        For I = 1 To aTot
            ' Lines along X are skipped, so GetXForY is never asked for a horizontal line.
            If Not Lines(I).IsAlongX Then
                ' check if one end up and other down
                'only one line should add one point
                If (Me.Lines(I).Pt1.Y <= 0.0# And Me.Lines(I).Pt2.Y > 0) Or (Me.Lines(I).Pt2.Y <= 0.0# And Me.Lines(I).Pt1.Y > 0.0#) Then

                        ' The half-open test counts an end at Y = 0 as below, so a vertex on the
                        ' axis is counted once: lines (2,0)-(3,1) and (1,-1)-(2,0) meeting there
                        ' yield one X of 2, while (2,0)-(3,-1) yields none.
                        aCount = aCount + 1
                        aOrds(aCount) = Me.Lines(I).GetXForY(0.0#)
                    End If
            End If
        Next
        ReDim Preserve aOrds(aCount)
        If inSort Then
            ' Sorting starts at index 1 so slot 0 stays out.
            Array.Sort(aOrds, 1, aCount)
        End If
        Return aOrds
    End Function


    ''' <summary>Devides a line into more sub lines so that no two lines share a single point</summary>
    ''' <param name="inLines"></param>
    ''' <param name="inCheckZLevel"></param>
    ''' <remarks>This is a hard function that may be used with small number of lines.
    ''' This function devides the lines into all possible smaller lines and checks if these 
    ''' smaller lines touch other points. This function will take sufficient time on larger sets.
    ''' </remarks>
    Sub DevideForLineIntersections(ByVal inLines As sLines2D, Optional ByVal inCheckZLevel As Boolean = False)
        ' Splits each line of this collection wherever a line of inLines crosses, overlaps or ends
        ' on it, leaving inLines as it was. Split points come from SegmentIntersection2D (aPts(1)
        ' for Intersect, aPts(1) to its upper bound for SameRay) plus inLines endpoints lying on
        ' the line within PointMerge, and DivideByPointsOnLine cuts the line at them. With
        ' inCheckZLevel set, only lines whose LevelZ match by cApp.IsEqual interact.
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim aSplitLines() As sLine2D
        Dim aPts(0) As sPoint2D
        Dim aSourcePts As Integer
        Dim aDestPts As Integer
        Dim aPrevCount As Integer
        Dim aPts2() As sPoint2D
        Dim aDivPts() As sPoint2D
        Dim aLinsArr() As sLine2D
        Dim aNewCount As Integer
        aSourcePts = Me.Count
        aDestPts = inLines.Count

        ' sometime if the point is float pat or what ever.. this function gives
        ' two or more adjacent line that might produce two lines but they are actually one

        If aDestPts > 0 And aSourcePts > 0 Then
            Try

                ' Buffers are fixed up front: aPts2 holds up to three times the combined line
                ' count of split points per line, and aLinsArr twelve times that of pieces. An
                ' exception, such as an index beyond these sizes, is caught before Me.Lines is
                ' replaced, so the lines are then left unchanged.
                aPrevCount = (aSourcePts + aDestPts) * 3
                ReDim aPts2(aPrevCount)
                ReDim aLinsArr(aPrevCount * 12)
                For I = 1 To aSourcePts
                    aPrevCount = 0
                    For J = 1 To aDestPts
                        If (inCheckZLevel AndAlso cApp.IsEqual(Me.Lines(I).LevelZ, inLines(J).LevelZ)) Or Not inCheckZLevel Then
                            Select Case mVectors.SegmentIntersection2D(Me.Lines(I), inLines(J), aPts)
                                Case LineLineChecks.Intersect
                                    aPrevCount = aPrevCount + 1
                                    aPts2(aPrevCount) = aPts(1)
                                Case LineLineChecks.SameRay
                                    For K = 1 To UBound(aPts)
                                        aPrevCount = aPrevCount + 1
                                        aPts2(aPrevCount) = aPts(K)
                                    Next
                            End Select
                        End If
                    Next
                    'check if this contains starts or end of other lines
                    'that are not listed
                    For J = 1 To aDestPts
                        If (inCheckZLevel AndAlso cApp.IsEqual(Me.Lines(I).LevelZ, inLines(J).LevelZ)) Or Not inCheckZLevel Then
                            If Me.Lines(I).IsPointOnLine(inLines(J).Pt1, cApp.Tol.PointMerge) Then
                                aPrevCount = aPrevCount + 1
                                aPts2(aPrevCount) = inLines(J).Pt1
                            End If
                            If Me.Lines(I).IsPointOnLine(inLines(J).Pt2, cApp.Tol.PointMerge) Then
                                aPrevCount = aPrevCount + 1
                                aPts2(aPrevCount) = inLines(J).Pt2
                            End If
                        End If
                    Next

                    If aPrevCount > 0 Then
                        ReDim aDivPts(aPrevCount)
                        For K = 1 To aPrevCount
                            aDivPts(K) = aPts2(K)
                        Next

                        aSplitLines = Me.Lines(I).DivideByPointsOnLine(aDivPts)
                        For K = 1 To aSplitLines.GetUpperBound(0)
                            aNewCount = aNewCount + 1
                            aLinsArr(aNewCount) = aSplitLines(K)
                            ' Each piece inherits line I's Pt1 Dia and Tag, its Tag and its
                            ' LevelZ, so these properties survive the split.
                            aLinsArr(aNewCount).Pt1.Dia = Me.Lines(I).Pt1.Dia
                            aLinsArr(aNewCount).Pt1.Tag = Me.Lines(I).Pt1.Tag
                            aLinsArr(aNewCount).Tag = Me.Lines(I).Tag
                            aLinsArr(aNewCount).LevelZ = Me.Lines(I).LevelZ
                        Next
                    Else
                        aNewCount = aNewCount + 1
                        ' A line with no split points is copied whole.
                        aLinsArr(aNewCount) = Me.Lines(I)
                    End If
                Next
                ReDim Preserve aLinsArr(aNewCount)
                Me.Lines = aLinsArr
                ' Pieces no longer than PointMerge, as left by nearly coincident split points, are
                ' dropped here.
                RemoveSmallLines(cApp.Tol.PointMerge)

            Catch ex As Exception
                Dim aJ As Integer = 0
            End Try
        End If
    End Sub

    Sub DevideForSelfIntersections(Optional ByVal inCheckZLevel As Boolean = False)
        ' Works like DevideForLineIntersections but against the collection itself, skipping a line
        ' paired with itself, so every line is cut where any other line crosses, overlaps or ends
        ' on it. Pieces that fail IsValid are left out, and piece properties are not copied from
        ' the source line. Buffers hold 6 times Count split points and 72 times Count pieces;
        ' failure to allocate them returns with the lines unchanged, and later exceptions are
        ' logged only when cApp.ForTesting is set.
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim aSplitLines() As sLine2D
        Dim aPts(0) As sPoint2D
        Dim aSourcePts As Integer
        Dim aPrevCount As Integer
        Dim aPts2() As sPoint2D
        Dim aDivPts() As sPoint2D
        Dim aLinsArr() As sLine2D
        Dim aNewCount As Integer
        aSourcePts = Me.Count
        aPrevCount = aSourcePts * 6
        Try
            ReDim aPts2(aPrevCount)
            ReDim aLinsArr(aPrevCount * 12)
        Catch ex As Exception
            If cApp.ForTesting Then
                cApp.HandleException(ex, "For Testing", "DevideForSelfIntersections", ExceptionActions.AddToLog)
            End If
            Return
        End Try

        Try
            For I = 1 To aSourcePts
                aPrevCount = 0
                For J = 1 To aSourcePts
                    If I <> J Then
                        If (inCheckZLevel AndAlso cApp.IsEqual(Me.Lines(I).LevelZ, Me.Lines(J).LevelZ)) Or Not inCheckZLevel Then
                            Select Case mVectors.SegmentIntersection2D(Me.Lines(I), Me.Lines(J), aPts)
                                Case LineLineChecks.Intersect
                                    aPrevCount = aPrevCount + 1
                                    aPts2(aPrevCount) = aPts(1)
                                Case LineLineChecks.SameRay
                                    For K = 1 To UBound(aPts)
                                        aPrevCount = aPrevCount + 1
                                        aPts2(aPrevCount) = aPts(K)
                                    Next
                            End Select
                        End If
                    End If
                Next
                'check if this contains starts or end of other lines
                'that are not listed
                For J = 1 To aSourcePts
                    If I <> J Then
                        If (inCheckZLevel AndAlso cApp.IsEqual(Me.Lines(I).LevelZ, Me.Lines(J).LevelZ)) Or Not inCheckZLevel Then
                            If Me.Lines(I).IsPointOnLine(Me.Lines(J).Pt1, cApp.Tol.PointMerge) Then
                                aPrevCount = aPrevCount + 1
                                aPts2(aPrevCount) = Me.Lines(J).Pt1
                            End If
                            If Me.Lines(I).IsPointOnLine(Me.Lines(J).Pt2, cApp.Tol.PointMerge) Then
                                aPrevCount = aPrevCount + 1
                                aPts2(aPrevCount) = Me.Lines(J).Pt2
                            End If
                        End If
                    End If
                Next

                If aPrevCount > 0 Then
                    ReDim aDivPts(aPrevCount)
                    For K = 1 To aPrevCount
                        aDivPts(K) = aPts2(K)
                    Next

                    aSplitLines = Me.Lines(I).DivideByPointsOnLine(aDivPts)
                    For K = 1 To aSplitLines.GetUpperBound(0)
                        If aSplitLines(K).IsValid Then
                            aNewCount = aNewCount + 1
                            aLinsArr(aNewCount) = aSplitLines(K)
                        End If
                    Next
                Else
                    aNewCount = aNewCount + 1
                    aLinsArr(aNewCount) = Me.Lines(I)
                End If
            Next
            ReDim Preserve aLinsArr(aNewCount)
            Me.Lines = aLinsArr
            RemoveSmallLines(cApp.Tol.PointMerge)

        Catch ex As Exception
            If cApp.ForTesting Then
                cApp.HandleException(ex, "For Testing", "DevideForSelfIntersections", ExceptionActions.AddToLog)
            End If
        End Try

    End Sub
    Function GetSelfIntersectionPoints(Optional ByVal inCheckZLevel As Boolean = False) As sPoints2D
        ' Tests every ordered pair of distinct lines, so each pair is checked twice, once from
        ' each side, and only the Intersect outcome is recorded; overlaps reported as SameRay add
        ' nothing. Found points are not merged, so a crossing can appear twice. The buffer of
        ' Count squared points covers the Count times (Count - 1) ordered pairs.
        Dim I As Integer
        Dim J As Integer
        Dim aTot As Integer = Me.Count
        Dim K As Integer
        Dim aPrevCount As Integer = aTot * aTot
        Dim aPts(0) As sPoint2D
        Dim aPoints As New sPoints2D(aPrevCount)
        aPrevCount = 0
        For I = 1 To aTot
            For J = 1 To aTot
                If I <> J Then
                    If (inCheckZLevel AndAlso cApp.IsEqual(Me.Lines(I).LevelZ, Me.Lines(J).LevelZ)) Or Not inCheckZLevel Then
                        Dim aRes As LineLineChecks = mVectors.SegmentIntersection2D(Me.Lines(I), Me.Lines(J), aPts)
                        Select Case aRes
                            Case LineLineChecks.Intersect
                                aPrevCount = aPrevCount + 1
                                aPoints.Points(aPrevCount) = aPts(1)
                        End Select
                    End If
                End If
            Next
        Next
        ReDim Preserve aPoints.Points(aPrevCount)
        Return aPoints
    End Function

    ''' <summary>Devides the line and returns only the portions that are after or ON the Y offset.
    '''  Array of lines is returned</summary>
    ''' <param name="inY">Array of Y offsets ofa form 1...N</param>
    ''' <returns>Returns a list of lines sLines2D</returns>
    ''' <remarks>The array of lines that correspond to input Y offsets will be placed in the output array in the same order
    ''' If there is no line then no line will be placed in the output</remarks>
    Function DevideByYOffsets(ByVal inY() As Double) As sLines2D
        ' Splits each line at the Y offsets in order. At each offset, a line fully below or on the
        ' level goes to the result whole and is finished; a crossing line gives its aLn1 piece to
        ' the result and keeps aLn2 in this collection for later offsets. After the last offset,
        ' unfinished lines fully above or on it are added whole. This collection is therefore
        ' changed, with crossing lines cut down to their remaining pieces; inY is read from index
        ' 1.
        Dim I As Integer
        Dim J As Integer
        Dim aTotY As Integer = inY.GetUpperBound(0)
        Dim K As Integer
        Dim aTotLines As Integer = Me.Count
        Dim aLnCount As Integer
        Dim aDone(aTotLines) As Boolean
        ' Output is pre-sized to one more than the offsets, times lines, and trimmed at the end to
        ' the pieces actually produced.
        Dim aRes As New sLines2D((aTotY + 1) * aTotLines)
        Dim aLn1 As New sLine2D
        Dim aLn2 As New sLine2D
        Dim aLn As New sLine2D
        For I = 1 To aTotY
            For J = 1 To aTotLines

                If Not aDone(J) Then
                    Select Case Me.Lines(J).SplitByYOffset(inY(I), aLn1, aLn2)
                        Case LineOffsetChecks.FullyBelow, LineOffsetChecks.OnLevel
                            aLnCount = aLnCount + 1
                            aRes(aLnCount) = Me.Lines(J).Duplicate
                            ' aDone keeps a finished line from being split again or added twice at
                            ' later offsets.
                            aDone(J) = True
                        Case LineOffsetChecks.Intersect
                            aLnCount = aLnCount + 1
                            aRes(aLnCount) = aLn1
                            Me.Lines(J) = aLn2
                    End Select
                End If
            Next
        Next

        For J = 1 To aTotLines
            If Not aDone(J) Then
                ' The final pass tests each unfinished line against the last offset only.
                Select Case Me.Lines(J).SplitByYOffset(inY(aTotY), aLn1, aLn2)
                    Case LineOffsetChecks.FullyAbove, LineOffsetChecks.OnLevel
                        aLnCount = aLnCount + 1
                        aRes(aLnCount) = Me.Lines(J).Duplicate
                        aDone(J) = True
                End Select
            End If
        Next

        ' Trims the pre-sized output to the pieces produced.
        ReDim Preserve aRes.Lines(aLnCount)
        Return aRes
    End Function
    ''' <summary>
    ''' Updates the bounds by all lines contained within
    ''' </summary>
    ''' <param name="inBound"></param>
    ''' <remarks>
    ''' This call ensures all the lines should be placed inside the window
    ''' </remarks>
    Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).UpdateBounds(inBound)
        Next
    End Sub
    ''' <summary>Rotates each line by the given angle</summary>
    ''' <param name="inAngle">in degrees</param>
    Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        ' This and the transforms below apply the operation to every entry, dead lines included,
        ' through each line's own method.
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).Rotate(inAngle)
        Next
    End Sub
    Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntities2D.Rotate
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).Rotate(inCx, inCy)
        Next
    End Sub
    Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).Move(inDx, inDy)
        Next
    End Sub
    Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).Scale(inDx, inDy)
        Next
    End Sub
    Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        ' Lines matching within PointMerge are removed keeping the first of each group, and OK is
        ' returned in every case.
        Me.RemoveDuplicate()
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Bubble sort of the lines by the chosen midpoint ordinate. After each pass aTot holds the
    ''' index of the last swap, so the next pass stops short of it, and a pass with no swap ends the
    ''' sort. Descending flips the comparison with Xor, which then also swaps equal neighbours, so
    ''' ties do not keep their order. E.g. midpoint X 3, 1, 2 ascending: pass one gives 1, 3, 2 then
    ''' 1, 2, 3 with aTot 2; pass two covers I = 1 only, swaps nothing and ends.
    ''' </summary>
    Function SortByMidPOint(Optional ByVal inSortBy As String = "X", Optional ByRef Descending As Boolean = False) As Boolean

        'sorts lines using bubble method by the midpoint order based on the order letter 
        Dim I As Integer
        Dim aTot As Integer
        Dim aPtList As sPoints2D
        Dim aExch As Boolean
        Dim aOrdList As sDoubles
        Dim aTotLines As Integer = Count()
        Dim J As Integer
        Dim aLim As Integer
        Dim aLn1 As sPoint2D
        Dim aLn2 As sPoint2D
        Dim aVal1 As Double
        Dim aVal2 As Double
        Dim aLnTmp As sLine2D
        aTot = aTotLines
        aLim = 1
        Do
            J = aTot - 1
            aTot = 0
            For I = aLim To J
                aLn1 = Me.Lines(I).GetMidPoint
                aLn2 = Me.Lines(I + 1).GetMidPoint

                aLnTmp = Me.Lines(I).Duplicate
                Select Case inSortBy
                    Case "X"
                        aVal1 = aLn1.X
                        aVal2 = aLn2.X
                    Case "Y"
                        aVal1 = aLn1.Y
                        aVal2 = aLn2.Y
                    Case "W"
                        aVal1 = aLn1.W
                        aVal2 = aLn2.W
                End Select
                If aVal1 > aVal2 Xor Descending Then
                    Me.Lines(I) = Me.Lines(I + 1).Duplicate
                    Me.Lines(I + 1) = aLnTmp
                    aTot = I
                End If
            Next
        Loop Until aTot = 0
    End Function
    ''' <summary>
    ''' The same last-swap bubble sort as SortByMidPOint, keyed on each line's Pt1 ordinate; whole
    ''' lines are swapped, never reversed.
    ''' </summary>
    Function SortByStartPOint(Optional ByVal inSortBy As String = "X", Optional ByRef Descending As Boolean = False) As Boolean

        'sorts lines using bubble method by the start point order based on the order letter 
        Dim I As Integer
        Dim aTot As Integer
        Dim aPtList As sPoints2D
        Dim aExch As Boolean
        Dim aOrdList As sDoubles
        Dim aTotLines As Integer = Count()
        Dim J As Integer
        Dim aLim As Integer
        Dim aLn1 As sPoint2D
        Dim aLn2 As sPoint2D
        Dim aVal1 As Double
        Dim aVal2 As Double
        Dim aLnTmp As sLine2D
        aTot = aTotLines
        aLim = 1
        Do
            J = aTot - 1
            aTot = 0
            For I = aLim To J
                aLn1 = Me.Lines(I).Pt1
                aLn2 = Me.Lines(I + 1).Pt1

                aLnTmp = Me.Lines(I).Duplicate
                Select Case inSortBy
                    Case "X"
                        aVal1 = aLn1.X
                        aVal2 = aLn2.X
                    Case "Y"
                        aVal1 = aLn1.Y
                        aVal2 = aLn2.Y
                    Case "W"
                        aVal1 = aLn1.W
                        aVal2 = aLn2.W
                End Select
                If aVal1 > aVal2 Xor Descending Then
                    Me.Lines(I) = Me.Lines(I + 1).Duplicate
                    Me.Lines(I + 1) = aLnTmp
                    aTot = I
                End If
            Next
        Loop Until aTot = 0
    End Function

    Sub SetDrawProps(ByVal inVal As sDrawProperties)
        Dim I As Integer
        For I = 1 To Me.Count
            ' Every entry receives the same sDrawProperties value, dead lines included.
            Me.Lines(I).DrawProps = inVal
        Next
    End Sub
    Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        Dim I As Integer
        For I = 1 To Me.Count
            ' Dead lines are skipped, so lines marked but not yet purged stay off the drawing.
            If Me.Lines(I).Alive Then
                Me.Lines(I).Draw2D(inPaper, inViewer)
            End If
        Next
    End Function
    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        With inFile
            ' An empty XMLTag is replaced with "Lines2D" and kept in the structure.
            If Me.XMLTag = "" Then
                Me.XMLTag = "Lines2D"
            End If
            Dim I As Integer
            Dim aTot As Integer = Me.Count
            .WriteNodeStart(XMLTag, inTabs)
            ' The Count written includes dead lines while only live lines are written below, so
            ' the file can list fewer Line2D nodes than its Count; ReadFromXML trims to the nodes
            ' it actually reads.
            .WriteValueLine("Count", aTot, inTabs + 1)
            For I = 1 To aTot
                If Me.Lines(I).Alive Then
                    Me.Lines(I).WriteToXML(inFile, inTabs + 1)
                End If
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads nodes until the end tag or end of file. Count sizes the array, discarding current
    ''' lines; each Line2D fills the next slot from 1, with 10 more slots added whenever lines
    ''' outnumber the size, and at the end tag the array is trimmed to the lines read. Under Option
    ''' Compare Text tag names match in any case. E.g. Count 5 with 3 lines ends at Count 3; 12
    ''' lines with Count 10 grow to 20 and trim to 12.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim aTxt As String
        Dim aInd As Integer
        Dim aTot As Integer
        With inFile
            Do While .EOF = False
                .ReadNextLine()
                aTxt = .TagText
                Select Case aTxt
                    Case "Caption"
                    Case "Count"
                        aTot = .ValInteger
                        ReDim Me.Lines(aTot)
                    Case "Line2D"
                        aInd = aInd + 1
                        If aInd > aTot Then
                            aTot = aTot + 10
                            ReDim Preserve Me.Lines(aTot)
                        End If
                        Me.Lines(aInd).ReadFromXML(inFile, "/Line2D")

                    Case inEndTag, "/Lines2D"
                        If aInd < aTot Then
                            ReDim Preserve Me.Lines(aInd)
                        End If
                        Exit Do
                End Select
            Loop
        End With
    End Function

    ''' <summary>
    ''' The same as the default property Line, under the name some callers use.
    ''' </summary>
    Property Coordinates(ByVal Index As Integer) As sLine2D
        Get
            ' Forwarding to Line gives the same range handling: out-of-range reads return Nothing
            ' and writes may grow the array.
            Return Line(Index)
        End Get
        Set(ByVal Value As sLine2D)
            Line(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the lines with a grid over the rectangle from (0, 0) to (inW, inH): lines across X
    ''' every inSx and across Y every inSy, the far edges included. A spacing of 0 or less gives
    ''' only the edges of that direction.
    ''' </summary>
    Sub MakeGridLines(ByVal inW As Double, ByVal inH As Double, ByVal inSx As Double, ByVal inSy As Double)
        ' Starting from an empty array makes the grid replace any earlier lines. GridOrdinates
        ' always puts 0 in slot 0, which For Each visits, so the near edges are drawn too;
        ' vertical lines run from Y 0 to inH and horizontal ones from X 0 to inW, each appended
        ' through Add.
        Me.Lines = New sLine2D(0) {}
        For Each aX As Double In GridOrdinates(inW, inSx)
            Me.Add(New sLine2D(aX, 0, aX, inH))
        Next
        For Each aY As Double In GridOrdinates(inH, inSy)
            Me.Add(New sLine2D(0, aY, inW, aY))
        Next
    End Sub

    Private Shared Function GridOrdinates(ByVal inLen As Double, ByVal inStep As Double) As Double()
        Dim aOrds(0) As Double
        If inStep > 0 Then
            ' The small nudge keeps floating-point rounding from losing the last step: 0.3 / 0.1
            ' evaluates just below 3, and without it the floor would be 2.
            Dim aN As Integer = CInt(Math.Floor(inLen / inStep + 0.000001))
            For I As Integer = 1 To aN
                ' Steps closer to the far edge than PointMerge are dropped because the edge itself
                ' is added below. With inLen 10 and inStep 4 the ordinates are 0, 4, 8, 10; with
                ' inLen 8 and inStep 4 they are 0, 4, 8, with 8 only once.
                If I * inStep < inLen - cApp.Tol.PointMerge Then
                    ' ReDim Preserve to the old Length adds exactly one slot at the end.
                    ReDim Preserve aOrds(aOrds.Length)
                    aOrds(aOrds.Length - 1) = I * inStep
                End If
            Next
        End If
        ' A length within PointMerge adds no far edge, leaving only 0.
        If inLen > cApp.Tol.PointMerge Then
            ReDim Preserve aOrds(aOrds.Length)
            aOrds(aOrds.Length - 1) = inLen
        End If
        Return aOrds
    End Function

    ''' <summary>
    ''' Chains the lines that meet end to end into polylines. Each chain starts from the first line
    ''' not yet used and grows at both ends (the lines are turned round in place as needed), and
    ''' takes the draw properties and tags of that first line; each later point takes the Tag of the
    ''' line ending on it (a wall's thickness for the outline offsets). The Check flags are handed on
    ''' to the chain search.
    ''' </summary>
    Function GetPolylinePaths(Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As sPolyLines2D
        Dim aTot As Integer = Me.Count
        Dim aJoined(aTot) As Boolean
        Dim aPls As New sPolyLines2D(0)
        Dim I As Integer
        For I = 1 To aTot
            If Not aJoined(I) Then
                aJoined(I) = True
                Dim aList As String = Str$(I)
                FindContLineOnRight(aList, I, aJoined, CheckTag, CheckHidden, CheckDispTag)
                FindContLineOnLeft(aList, I, aJoined, CheckTag, CheckHidden, CheckDispTag)
                Dim aIds() As Integer = ParseListToArray(aList)
                Dim aPl As New sPolyLine2D(0)
                aPl.Points.Add(Me.Lines(aIds(1)).Pt1)
                For J As Integer = 1 To aIds.GetUpperBound(0)
                    aPl.Points.Add(Me.Lines(aIds(J)).Pt2)
                    aPl.Points.Points(aPl.Points.Count).Tag = Me.Lines(aIds(J)).Tag
                Next
                aPl.DrawProps = Me.Lines(I).DrawProps
                aPl.DispTag = Me.Lines(I).DispTag
                aPl.Tag = Me.Lines(I).Tag
                aPl.LevelZ = Me.Lines(I).LevelZ
                aPls.Add(aPl)
            End If
        Next
        Return aPls
    End Function

    ''' <summary>
    ''' Traces closed outlines along lines that run head to tail (Pt2 of one on Pt1 of the next),
    ''' taking the sharpest turn where several meet, and returns each loop as a closed polygon, at
    ''' most inMaxPaths of them. Chains that do not close are left out.
    ''' </summary>
    Function GetClosedPathsNov2008(ByVal inMaxPaths As Integer) As sPolygons2D
        ' Each unused line seeds one walk with its own step counter, so the 1000-step cap applies
        ' per walk. inMaxPaths is checked before each seed, so a value of 0 returns no polygons.
        Dim aTot As Integer = Me.Count
        Dim aJoined(aTot) As Boolean
        Dim aPgs As New sPolygons2D(0)
        Dim I As Integer
        For I = 1 To aTot
            If aPgs.Count >= inMaxPaths Then Exit For
            If aJoined(I) Then Continue For
            aJoined(I) = True
            Dim aList As String = Str$(I)
            Dim aWalked As Integer = 0
            FindPathLineOnRightNov2008(aList, I, aJoined, aWalked, True, True, True)
            ' The walk joins indexes with "|"; each piece carries the leading space from Str$,
            ' which Trim removes before CInt. The ids here are 0-based.
            Dim aParts() As String = aList.Split("|"c)
            Dim aIds(aParts.GetUpperBound(0)) As Integer
            For J As Integer = 0 To aParts.GetUpperBound(0)
                aIds(J) = CInt(aParts(J).Trim)
            Next
            ' The loop closes where the last line ends on the start of a line of the chain.
            Dim aLast As sPoint2D = Me.Lines(aIds(aIds.GetUpperBound(0))).Pt2
            Dim aFrom As Integer = -1
            For J As Integer = 0 To aIds.GetUpperBound(0)
                If Me.Lines(aIds(J)).Pt1.CheckOnPoint(aLast) Then aFrom = J : Exit For
            Next
            If aFrom >= 0 AndAlso aIds.GetUpperBound(0) - aFrom >= 2 Then
                Dim aPg As New sPolygon2D(0)
                For J As Integer = aFrom To aIds.GetUpperBound(0)
                    aPg.Points.Add(Me.Lines(aIds(J)).Pt1)
                Next
                aPg.ClosePolygon()
                aPg.DrawProps = Me.Lines(aIds(aFrom)).DrawProps
                aPg.DispTag = Me.Lines(aIds(aFrom)).DispTag
                aPg.LevelZ = Me.Lines(aIds(aFrom)).LevelZ
                aPgs.Add(aPg)
            End If
        Next
        Return aPgs
    End Function

#Region "Interface Procedures"
    ''' <summary>
    ''' Returns number of  graphic entities stored in the collection
    ''' </summary>
    ''' <returns>
    ''' Returns the number of graphic entities
    ''' </returns>
    ''' <remarks></remarks>
    Function Count1() As Integer Implements iGraphicEntities2D.Count
        ' The interface Count forwards to the upper-bound count.
        Return Me.Count
    End Function
    Private Function iGraphicEntities2D_Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        ' Goes through the default property, so an out-of-range index returns Nothing instead of
        ' raising.
        Return Me(Index)
    End Function
    ''' <summary>
    ''' The line at Index, as the default property Line.
    ''' </summary>
    Property Item(ByVal Index As Integer) As sLine2D
        Get
            Return Line(Index)
        End Get
        Set(ByVal Value As sLine2D)
            Line(Index) = Value
        End Set
    End Property
    Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle

    End Sub
    Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        ' Writes the array directly, so Index must lie within the array's bounds; unlike the
        ' default property it neither checks nor grows.
        Me.Lines(Index).DrawProps = inProps
    End Sub
    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile

    End Function

    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        Dim I As Integer
        For I = 1 To Me.Count
            ' Only live lines are written, each by its own WriteToGraphicFile.
            If Me.Lines(I).Alive Then
                Me.Lines(I).WriteToGraphicFile(inGRF)
            End If
        Next
    End Function
    Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties

    End Sub
    Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        Dim I As Integer
        Dim aTot As Integer = Me.Count
        For I = 1 To aTot
            ' Sets DisplayTag on every line, dead ones included.
            Me.Lines(I).DisplayTag = inTag
        Next
    End Sub
    Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        ' Bounds become a rectangle and then a polygon, so all three Clip overloads end in the
        ' polygon version.
        Dim aRect As sRectangle2D = inBounds.ToRectangle
        Clip(aRect, inRetain)
    End Sub
    Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

        ' All leaves the lines alone, OnBoudary makes no change, and None empties the collection
        ' to an array with only the unused slot.
        Select Case inRetain
            Case ClipReturnTypes.All
                ' nothing
            Case ClipReturnTypes.Inside, ClipReturnTypes.Outside
                Dim I As Integer
                Dim aPs As New sPoint2D
                Dim aLns As sLines2D = inPg.GetLines
                ' Splitting at the polygon's edges first leaves each piece on one side of the
                ' boundary, so its midpoint decides for the whole piece. E.g. clipping
                ' (-5,5)-(5,5) to the square from (0,0) to (10,10) with Inside splits at (0,5);
                ' the midpoints (-2.5,5) and (2.5,5) fall outside and inside, so only the second
                ' piece stays.
                Me.DevideForLineIntersections(aLns)
                Dim aTot As Integer = Me.Count
                For I = 1 To aTot
                    aPs = Lines(I).GetMidPoint
                    Dim aInside As Boolean = inPg.CheckPointInside(aPs)
                    ' Every piece's Alive is overwritten here, so lines marked dead before the
                    ' clip are kept or dropped by position alone.
                    Lines(I).Alive = (aInside And inRetain = ClipReturnTypes.Inside) Or (Not aInside And inRetain = ClipReturnTypes.Outside)
                Next
                Me.Purge()
            Case ClipReturnTypes.OnBoudary
            Case ClipReturnTypes.None
                Me.Lines = New sLine2D(0) {}
        End Select
    End Sub
    Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Dim aPg As New sPolygon2D(inRect)
        Clip(aPg, inRetain)
    End Sub
    Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).FlipAboutAxis(inAxis)
        Next
    End Sub
    Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine
        Dim I As Integer
        For I = 1 To Me.Count
            Me.Lines(I).FlipAboutLine(inLine)
        Next
    End Sub
    Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        ' The value goes through the default property, so it must hold an sLine2D for the
        ' conversion, and an index past Count grows the array.
        Me(Index) = inVal
    End Sub
    Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious
    End Sub
    Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

    End Sub
#End Region
End Structure
#End Region

' Holds a 1-based array of sGMLine values and applies collection-wide operations by looping over
' it and handing each step to the individual line: moving, scaling, rotating, transforming,
' projecting, bounds accumulation and drawing. Selection methods return a new sGMLines holding
' copies of the hit lines, and they also set Selected on the originals. The build routines reshape
' the array itself: Purge compacts out dead lines, RemoveSmallLines and DevideForSelfIntersections
' kill or split lines before purging, and GetConnectivityPoints tags endpoints with point indices
' and drops collapsed lines. Copying this structure copies only the array reference, which is why
' Duplicate rebuilds the array element by element. Option Compare Text makes the string
' comparisons here case-insensitive, including the MembTag filter, the endpoint Tag check and the
' XML tag matching.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' The Lines Class manages a list of 2D or 3D Lines
''' </summary>
Public Structure sGMLines
    ''' <summary>
    ''' Free text that the collection never reads.
    ''' </summary>
    Public IDName As String ' used for communicating to external user
    ''' <summary>
    ''' Index = 0 is blank and not used
    ''' </summary>
    Public Lines() As sGMLine
    Public Tag As String ' used by the applicaion for any purpose
    ''' <summary>
    ''' Node name written by WriteToXML. It is filled in with "GMLines" when it is blank at write
    ''' time.
    ''' </summary>
    Public XMLTag As String


    ''' <summary>
    ''' ReDim creates inCount + 1 default slots, so Count() equals inCount right away.
    ''' SelectInRect2D relies on this to preallocate before trimming.
    ''' </summary>
    Sub New(ByVal inCount As Int32)
        ReDim Lines(inCount)
    End Sub

    ''' <summary>
    ''' Because slot 0 is unused, the upper bound equals the number of lines. Both Nothing and an
    ''' array holding only slot 0 give 0.
    ''' </summary>
    Public Function Count() As Int32
        Count = 0
        If Lines Is Nothing Then Exit Function
        Count = Lines.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Int32) As sGMLine
        Get
            ' An index above Count falls through and returns the default sGMLine instead of
            ' raising.
            If Index <= Count() Then
                Return Lines(Index)
            End If
        End Get
        Set(ByVal value As sGMLine)
            ' There is no bounds check and no growth here, so Index must already lie within the
            ' array. Use AddLine to extend it.
            Lines(Index) = value
        End Set
    End Property

#Region " Duplicate "
    'what you need is a function to copy an array of objects off the heap, one object at a time to another
    'which normal array copy doesn't do

    ''' <summary>
    ''' This method copies an array and returns a duplicate
    ''' </summary>
    Public Function Duplicate() As sGMLines
        Dim numberItems As Int32
        Dim i As Int32

        ' Copying Me copies the fields but shares the Lines array reference. The ReDim below gives
        ' the copy its own array, so changes to the copy do not reach this instance.
        Duplicate = Me
        If Lines Is Nothing Then Exit Function
        numberItems = Lines.GetUpperBound(0)
        ReDim Duplicate.Lines(numberItems)
        For i = 1 To numberItems
            ' Slot 0 stays default because the loop starts at 1.
            Duplicate.Lines(i) = Lines(i).Duplicate()
        Next i
    End Function
#End Region

#Region " Lines Add Insert Or Delete Lines "

    Public Function AddNew(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inZ1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ2 As Double, Optional ByVal inDispTag As String = "") As sGMLine
        AddNew = New sGMLine
    End Function

    Public Function AddNew(ByVal inP1 As sGMPoint, ByVal inP2 As sGMPoint, Optional ByVal inDispTag As String = "")
    End Function

    ''' <summary>
    ''' inLins is treated as 1-based too, so its element 0 is ignored. Example: with 3 current lines
    ''' and inLins upper bound 2, the array grows to 5 and the new lines land in slots 4 and 5.
    ''' </summary>
    Public Sub AddLines(ByVal inLins() As sGMLine)
        Dim NumberCurrent As Int32
        Dim NumberToAdd As Int32
        Dim i As Int32

        If inLins Is Nothing Then Exit Sub
        NumberToAdd = inLins.GetUpperBound(0)

        If Lines Is Nothing Then
            ' On an empty collection, NumberCurrent of 0 makes the copy loop fill slots
            ' 1..NumberToAdd directly.
            ReDim Lines(NumberToAdd)
            NumberCurrent = 0
        Else
            NumberCurrent = Lines.GetUpperBound(0)
            ReDim Preserve Lines(NumberCurrent + NumberToAdd)
        End If

        For i = 1 To NumberToAdd
            Lines(NumberCurrent + i) = inLins(i)
        Next i
    End Sub

    ''' <summary>
    ''' Grows the array by one slot per call. Adding n lines this way performs n ReDim Preserve
    ''' copies. The first call creates slots 0 and 1 and leaves slot 0 blank.
    ''' </summary>
    Public Sub AddLine(ByVal inLin As sGMLine)
        Dim Index As Int32

        If Lines Is Nothing Then
            Index = 1
            ReDim Lines(Index)
        Else
            Index = Lines.GetUpperBound(0) + 1
            ReDim Preserve Lines(Index)
        End If
        Lines(Index) = inLin
    End Sub
#End Region

#Region " Scale and Rotate Routines "
    ''' <summary>
    ''' Applies to every line, including ones whose Alive flag is False. Those lines stay
    ''' transformed if they are later revived.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub
        For Index = 1 To Lines.GetUpperBound(0)
            Lines(Index).Move(inDx, inDy, inDz)
        Next Index

    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub
        For Index = 1 To Lines.GetUpperBound(0)
            Lines(Index).Scale(inDx, inDy, inDz)
        Next Index

    End Sub

    ''' <summary>
    ''' Uses Count(), so an empty collection skips the loop. CX and CY are passed ByRef straight
    ''' through to each line's own rotation.
    ''' </summary>
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        Dim i As Int32

        For i = 1 To Count()
            Lines(i).RotateAboutZ(CX, CY)
        Next i

    End Function
#End Region

#Region " Bounds and Rendering Routines "
    ''' <summary>
    ''' inBound accumulates across calls, so the caller must initialise it. Only lines with Alive
    ''' set contribute.
    ''' </summary>
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub
        For Index = 1 To Lines.GetUpperBound(0)
            If Lines(Index).Alive Then Lines(Index).UpdateBounds3D(inBound, CoordType)
        Next Index
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected)
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub
        For Index = 1 To Lines.GetUpperBound(0)
            If Lines(Index).Alive Then Lines(Index).UpdateBounds2D(inBound, CoordType)
        Next Index

    End Sub

    ''' <summary>
    ''' Copies model coordinates into projected coordinates for every line, dead or alive. The 2D
    ''' drawing, picking and bounds that default to projected coordinates read the values set here.
    ''' </summary>
    Public Sub CopyModelToProj()
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub
        For Index = 1 To Lines.GetUpperBound(0)
            Lines(Index).CopyModelToProj()
        Next Index

    End Sub
    'transforms the lines by matrix
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim NumberItems As Int32
        Dim i As Int32

        If Lines Is Nothing Then Exit Function
        NumberItems = Lines.GetUpperBound(0)
        For i = 1 To NumberItems
            Lines(i).TransformByMatrix(inMat)
        Next i
    End Function

    'projects the lines by matrix
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim NumberItems As Int32
        Dim i As Int32

        If Lines Is Nothing Then Exit Function
        NumberItems = Lines.GetUpperBound(0)
        For i = 1 To NumberItems
            Lines(i).ProjectByMatrix(inMat)
        Next i
    End Function

    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        Dim Index As Int32

        For Index = 1 To Count()
            Lines(Index).RenderOnOGL(inViewer)
        Next Index

    End Function

    ''' <summary>
    ''' Both conditions use And, so Visible is read even for dead lines. Only lines that are both
    ''' alive and visible are drawn.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True) As Boolean
        Dim Index As Int32

        If Lines Is Nothing Then Exit Function
        For Index = 1 To Lines.GetUpperBound(0)
            If Lines(Index).Alive And Lines(Index).DrawProps.Visible Then
                Lines(Index).Draw2D(inPaper, inViewer, SetDrawProps)
            End If
        Next Index
    End Function
#End Region

#Region " Select Routines "
    Public Function SelectInRect2D(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As sGMLines
        Dim Index As Int32
        ' This local shadows the Count() method inside this function and counts hits.
        Dim Count As Int32
        Dim NumberOfLines As Int32

        If Lines Is Nothing Then
            NumberOfLines = 0
            ' With no lines the result still has one blank slot, so its Count() is 0 rather than
            ' its Lines being Nothing.
            SelectInRect2D = New sGMLines(NumberOfLines)
            Exit Function
        End If
        NumberOfLines = Lines.GetUpperBound(0)
        SelectInRect2D = New sGMLines(NumberOfLines)
        For Index = 1 To NumberOfLines
            If Lines(Index).Alive And Lines(Index).DrawProps.Visible Then
                If Lines(Index).CheckWithinRectangle2D(inX1, inY1, inX2, inY2, CoordType) Then
                    Count += 1
                    ' Selected is set on this collection's element before the copy is taken, so
                    ' both the original and the returned copy carry the flag.
                    Lines(Index).Selected = True
                    SelectInRect2D.Lines(Count) = Lines(Index)
                End If
            End If
        Next Index

        ' Trims the preallocated result to the hits. Example: 5 lines with 2 inside the rectangle
        ' give an array sized 5 and trimmed to upper bound 2.
        ReDim Preserve SelectInRect2D.Lines(Count)

    End Function

    ''' <summary>
    ''' Picks by distance from the point to each segment in projected coordinates. Unlike
    ''' SelectInRect2D, it does not test Alive or Visible.
    ''' </summary>
    Public Function SelectAtPoint2D(ByVal inX As Double, ByVal inY As Double) As sGMLines
        Dim Index As Int32
        Dim NumberOfLines As Int32
        Dim inPoint As sPoint2D
        Dim Dist As Double

        SelectAtPoint2D = New sGMLines(0)

        inPoint.X = inX
        inPoint.Y = inY

        If Lines Is Nothing Then Exit Function

        NumberOfLines = Lines.GetUpperBound(0)

        For Index = 1 To NumberOfLines
            Dist = PointDistFromLineSegment2D(inPoint, Lines(Index).Pt1.Proj.ToPoint2D, Lines(Index).Pt2.Proj.ToPoint2D)
            ' A distance exactly equal to the tolerance still counts as a hit.
            If Dist <= cApp.Tol.MousePickModel Then
                Lines(Index).Selected = True
                SelectAtPoint2D.AddLine(Lines(Index))
            End If
        Next Index
    End Function

    Public Sub ClearSelection()
        Dim Index As Int32

        If Lines Is Nothing Then Exit Sub

        For Index = 1 To Lines.GetUpperBound(0)
            Lines(Index).Selected = False
        Next Index
    End Sub

#End Region

    ''' <summary>
    ''' Line i is kept only when no later line matches it, so among duplicates the last occurrence
    ''' survives. Example: lines A, B, A2 where A2 matches A keep B and A2. The cost is quadratic in
    ''' the line count.
    ''' </summary>
    Public Sub RemoveDuplicates()
        Dim AddItem As Boolean
        Dim i As Int32
        Dim k As Int32
        Dim j As Int32
        Dim HighCount As Int32
        Dim NewlinesCount As Int32
        Dim NewLines() As sGMLine

        If Lines Is Nothing Then Exit Sub
        HighCount = Lines.GetUpperBound(0)

        NewlinesCount = 0
        ReDim NewLines(NewlinesCount)

        For i = 1 To HighCount
            AddItem = False
            For j = i + 1 To HighCount
                ' AddItem here means a later duplicate was found, so line i is skipped.
                AddItem = CheckTwoLinesSame(Lines(i), Lines(j))
                If AddItem Then
                    Exit For
                End If

            Next j
            If AddItem Then
                Continue For
            End If
            NewlinesCount += 1
            ReDim Preserve NewLines(NewlinesCount)
            NewLines(NewlinesCount) = Lines(i)
        Next i

        Lines = CopyArray(NewLines)

    End Sub

#Region " Build Routines "

    ''' <summary>
    ''' Should only be used to purge this
    ''' </summary>
    Public Sub Purge()
        Dim i As Int32
        Dim Count As Int32
        Dim Index As Int32
        Dim NewLines() As sGMLine

        ' On a Nothing array Count() is 0, so Purge leaves Lines as a one-slot array rather than
        ' Nothing.
        Count = Me.Count()
        ReDim NewLines(Count)
        Index = 0
        For i = 1 To Count
            If Lines(i).Alive Then
                Index += 1
                ' The surviving lines are duplicated, so the compacted array shares no line data
                ' with the old one.
                NewLines(Index) = Lines(i).Duplicate
            End If
        Next i
        ReDim Preserve NewLines(Index)
        Lines = NewLines

    End Sub
    ''' <summary>
    ''' Returns the unique endpoints, each tagged with the indices of the lines that touch it. As
    ''' side effects it may reorient every line, writes point indices into each endpoint Tag, and
    ''' replaces Lines with the lines that did not collapse. Returns Nothing when there are no
    ''' lines.
    ''' </summary>
    Public Function GetConnectivityPoints(Optional ByRef inFixDirection As Boolean = True, Optional ByRef inIsCw As Boolean = True) As sGMPoint()
        Dim i As Int32
        Dim j As Int32
        Dim k As Int32
        Dim l As Int32
        Dim outID As Int32
        Dim outPointl As Int32
        Dim Loop1 As Int32
        Dim CountLines As Int32
        Dim CountPoints As Int32
        Dim OutCount As Int32
        Dim NewLines() As sGMLine
        Dim Points() As sGMPoint
        Dim tol As Double

        If Lines Is Nothing Then Exit Function

        If inFixDirection Then
            For i = 1 To Lines.GetUpperBound(0)
                Lines(i).SetLineDirection(inIsCw)
            Next i
        End If

        ReDim NewLines(OutCount)
        Do
            Loop1 += 1

            'Get unique points no checking
            Points = GetUniquePoints()

            ' Points is rebuilt on each pass from the current Lines, because dropping a line can
            ' change which points remain unique.
            CountLines = UBound(Lines)
            CountPoints = UBound(Points)

            For i = 1 To CountLines
                k = i
                Lines(i).MembTag = Lines(i).MembTag

                For j = 1 To CountPoints
                    tol = 0
                    If CheckTwoPointsSame(Lines(k).Pt1, Points(j), tol) Then
                        ' Str puts a leading space before positive numbers, so tags look like "
                        ' 3". The later CShort calls parse them back.
                        Lines(k).Pt1.Tag = Str(j)
                        Exit For
                    End If
                Next j

                For j = 1 To CountPoints
                    tol = 0
                    If CheckTwoPointsSame(Lines(k).Pt2, Points(j), tol) Then
                        Lines(k).Pt2.Tag = Str(j)
                        Exit For
                    End If
                Next j

                'remove the lines where both point tags point to
                'the same point
                If Lines(k).Pt1.Tag <> Lines(k).Pt2.Tag Then
                    OutCount += 1
                    ReDim Preserve NewLines(OutCount)
                    NewLines(OutCount) = Lines(i)
                End If

            Next i

            'keeps the loop from running forever
            If UBound(NewLines) >= UBound(Lines) Or Loop1 > 100 Then
                Exit Do
            Else
                Lines = CopyArray(NewLines)
                OutCount = 0
                ReDim NewLines(OutCount)
            End If
        Loop

        CountLines = UBound(NewLines)
        CountPoints = UBound(Points)

        'Load the Line and Point connectivity info
        For j = 1 To CountPoints

            'init the tags to zero
            Points(j).Tag = ""
            For i = 1 To CountLines
                'look for point tag matches. It is possible for a point to appear
                'more than once in the list of connecting points
                If CShort(NewLines(i).Pt1.Tag) = j Or CShort(NewLines(i).Pt2.Tag) = j Then
                    Points(j).Tag = Points(j).Tag & " " & Str(i)
                End If
            Next i

        Next j

        ' The line indices written into the point tags refer to this final array, so it must
        ' replace Lines before the points are returned.
        Lines = CopyArray(NewLines)

        For i = 1 To UBound(Lines)
            Lines(i).MembTag = Lines(i).MembTag
            Lines(i).Pt1.Tag = Lines(i).Pt1.Tag
        Next i

        GetConnectivityPoints = CopyArray(Points)

    End Function

    ''' <summary>
    ''' Returns all of the points from all of the open and closed paths or by the name of the membtag
    ''' started from index = 1
    ''' </summary>
    ''' <param name="inMembTag">the membtag value of the lines to get the points for</param>
    Public Function GetPoints(Optional ByVal inMembTag As String = "") As sGMPoint()
        Dim i As Int32
        Dim UpperBound As Int32
        Dim Index As Int32
        Dim NoOfFields As Int32
        Dim NoOfPoints As Int32
        Dim lnRecord() As String
        Dim MembTag As String
        Dim ReadString As String
        Dim Points() As sGMPoint
        Dim outValue As Int32
        Dim intValue As Integer

        If Lines IsNot Nothing Then
            UpperBound = Lines.GetUpperBound(0)
            ' Two slots are reserved per line. Pt1 goes to an odd index and Pt2 to the following
            ' even index, so the result reads as consecutive endpoint pairs.
            ReDim Points(UpperBound * 2)

            For i = 1 To UpperBound
                If Lines(i).Alive Then
                    ' An empty inMembTag means no filter. Because of Option Compare Text, the
                    ' match ignores case.
                    If inMembTag <> "" Then     'return only the memberTagValues which equal the MembTat
                        If inMembTag = Lines(i).MembTag Then
                            NoOfPoints += 2
                            Points(NoOfPoints - 1) = Lines(i).Pt1
                            Points(NoOfPoints) = Lines(i).Pt2
                        End If
                    Else                        'return all of the Lines
                        NoOfPoints += 2
                        Points(NoOfPoints - 1) = Lines(i).Pt1
                        Points(NoOfPoints) = Lines(i).Pt2
                    End If
                End If
            Next i

            ' Example: 3 alive lines with 1 matching the tag give Points(1) = Pt1, Points(2) =
            ' Pt2, trimmed to upper bound 2.
            ReDim Preserve Points(NoOfPoints)
        Else
            ' With no lines, UpperBound is still 0, so the caller gets one blank slot rather than
            ' Nothing.
            ReDim Points(UpperBound)
        End If
        Return Points

    End Function

    ''' <summary>
    ''' Collects each distinct endpoint in order of first appearance, using CheckTwoPointsSame with
    ''' its default tolerance. Example: lines (A,B) and (B,C) give A, B, C. It does not test Alive.
    ''' </summary>
    Public Function GetUniquePoints() As sGMPoint()
        Dim LineCount As Int32
        Dim i As Int32
        Dim j As Int32
        Dim PointCount As Int32
        Dim AddItem As Boolean
        Dim Points() As sGMPoint
        Dim NewLines() As sGMLine

        LineCount = Me.Count()
        PointCount = 2 * LineCount
        ReDim Points(PointCount)
        PointCount = 0

        For i = 1 To LineCount

            'Add the Pt1
            AddItem = False
            For j = 1 To PointCount
                ' AddItem here means the point is already present, so it is not appended.
                If CheckTwoPointsSame(Lines(i).Pt1, Points(j)) Then
                    AddItem = True
                    Exit For
                End If
            Next j
            If Not AddItem Then
                PointCount += 1
                Points(PointCount) = Lines(i).Pt1
            End If

            'Add the Pt2
            AddItem = False
            For j = 1 To PointCount
                If CheckTwoPointsSame(Lines(i).Pt2, Points(j)) Then
                    AddItem = True
                    Exit For
                End If
            Next j
            If Not AddItem Then
                PointCount += 1
                Points(PointCount) = Lines(i).Pt2
            End If

        Next i

        ReDim Preserve Points(PointCount)

        Return CopyArray(Points)

    End Function
    Public Function GetClosedPaths() As sGMAreas

    End Function

    ''' <summary>
    ''' This routine checks each line for every other line, if they intersect or touch
    ''' then the this is broken into separate line that do not self intersect
    ''' </summary>
    Public Sub DevideForSelfIntersections()
        Dim i As Int32
        Dim j As Int32
        Dim k As Int32
        Dim CheckResult As LineLineChecks
        Dim PointDivides() As sGMPoint
        Dim IntersectPoints() As sGMPoint
        Dim DividePoints() As sGMPoint
        Dim NewLines() As sGMLine
        Dim OutLineCounts As Int32
        Dim OutPointsCount As Int32
        Dim LineCount As Int32
        Dim TempLines() As sGMLine


        ' Purging tiny and dead lines first keeps degenerate segments from producing spurious
        ' intersection and touch points.
        RemoveSmallLines(cApp.Tol.PointMerge)

        LineCount = Me.Count()
        ' Sized at four divide points per line for each line i, allowing two overlap points and
        ' two touching endpoints. NewLines allows twelve pieces per divide point slot.
        OutPointsCount = LineCount * 4
        ReDim PointDivides(OutPointsCount)
        ReDim NewLines(OutPointsCount * 12)

        For i = 1 To LineCount
            OutPointsCount = 0
            'calculate the True intersections i.e. crossing each other
            For j = 1 To LineCount
                If i <> j Then
                    CheckResult = SegmentIntersection(Lines(i), Lines(j), IntersectPoints)

                    Select Case CheckResult
                        Case LineLineChecks.Intersect
                            OutPointsCount += 1
                            PointDivides(OutPointsCount) = IntersectPoints(1)
                        Case LineLineChecks.SameRay
                            ' For overlapping collinear segments, SegmentIntersection supplies
                            ' every overlap point found, and each one becomes a divide point.
                            For k = 1 To UBound(IntersectPoints)
                                OutPointsCount += 1
                                PointDivides(OutPointsCount) = IntersectPoints(k)
                            Next k
                    End Select
                End If
            Next j

            'Then check for any points which are touching each other
            For j = 1 To LineCount
                If i <> j Then
                    ' An endpoint of another line that lies on line i within the merge tolerance
                    ' also splits line i, producing T-junctions.
                    If Lines(j).Pt1.CheckOnLine(Lines(i), cApp.Tol.PointMerge) Then
                        OutPointsCount += 1
                        PointDivides(OutPointsCount) = Lines(j).Pt1
                    End If

                    If Lines(j).Pt2.CheckOnLine(Lines(i), cApp.Tol.PointMerge) Then
                        OutPointsCount += 1
                        PointDivides(OutPointsCount) = Lines(j).Pt2
                    End If
                End If
            Next j

            'now break up the lines to compensate for reference lines that cross each other
            If OutPointsCount > 0 Then
                ReDim DividePoints(OutPointsCount)

                For j = 1 To OutPointsCount
                    DividePoints(j) = PointDivides(j)

                Next j

                ' DivideByPointsOnLine returns a 1-based array of pieces, and the pieces are
                ' appended in order.
                TempLines = Lines(i).DivideByPointsOnLine(DividePoints)

                'add the broken lines to the new lines array, else just add the original line
                For j = 1 To TempLines.GetUpperBound(0)
                    OutLineCounts += 1
                    NewLines(OutLineCounts) = TempLines(j)
                Next j

            Else
                OutLineCounts += 1
                NewLines(OutLineCounts) = Lines(i)
            End If

        Next i

        'replace the lines array with the new lines array
        ReDim Preserve NewLines(OutLineCounts)
        Lines = NewLines
        ' A divide point that coincides with an endpoint of line i leaves a piece of near-zero
        ' length, and this second pass removes such pieces.
        RemoveSmallLines(cApp.Tol.PointMerge)

    End Sub

    ''' <summary>
    ''' Remove all lines smaller then this tolerance
    ''' </summary>
    Public Sub RemoveSmallLines(ByVal inTol As Double)
        Dim i As Int32

        ' Length is measured in model coordinates, and a length equal to inTol is also removed.
        ' Example: with inTol 0, only zero-length lines go.
        For i = 1 To Count()
            If Me.Lines(i).Length(CoordinateTypes.Model) <= inTol Then
                Me.Lines(i).Alive = False
            End If
        Next i

        ' Purge also drops lines that were already dead before this call, not just the ones marked
        ' here.
        Purge()

    End Sub

#End Region

#Region " File IO Routines "

    ''' <summary>
    ''' Read the Lines that start at the passed node
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim ReadString As String
        Dim Lcount As Int32
        Dim LinCount As Int32

        Do While Not inFile.EOF
            inFile.ReadNextLine()
            ReadString = inFile.TagText

            Select Case ReadString
                Case "Caption"
                Case "Count"
                    LinCount = inFile.ValInteger
                    ' A Count entry presizes the array, so a matching number of GMLine entries
                    ' needs no growth. WriteToXML writes Count before the lines for this reason.
                    ReDim Lines(LinCount)
                Case "GMLine"
                    Lcount = Lcount + 1
                    'dynamically add new lines if required
                    If Lcount > LinCount Then
                        ' Grows in steps of ten when there are more lines than the count declared.
                        ' Example: Count 2 followed by 3 GMLine entries grows the array to 12 and
                        ' trims it back to 3 at the end tag.
                        LinCount += 10
                        ReDim Preserve Lines(LinCount)
                    End If
                    Lines(Lcount).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag, inFile.TagTextEnd
                    ' The trim happens only here. If the file ends first, the loop stops with the
                    ' array still at its grown size.
                    ReDim Preserve Lines(Lcount)
                    Exit Do
            End Select
        Loop

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Int32) As Boolean
        Dim i As Int32
        Dim Count As Int32

        ' Assigning the default writes into this instance's own XMLTag field.
        If XMLTag = "" Then
            XMLTag = "GMLines"
        End If

        ' Count is written before the lines so ReadFromXML can size its array. Every slot is
        ' written, including lines whose Alive flag is False.
        Count = Me.Count

        With inFile
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("Count", Count, inTabs + 1)
            For i = 1 To Count
                Me.Lines(i).WriteToXML(inFile, inTabs + 1)
            Next i
            .WriteNodeEnd(Me.XMLTag, inTabs)
        End With

    End Function

#End Region

End Structure

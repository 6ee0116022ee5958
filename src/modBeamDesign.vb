' Holds 1-based collections for beam design: opening outlines on a plan, supports along a beam
' line, spans between supports, and design points that carry required steel areas. Every
' collection leaves slot 0 unused and reports its upper bound as Count, growing with ReDim
' Preserve. Supports and design points use an Alive flag that Purge compacts away, keeping order.
' Supports must be sorted by X0 (Sort) before GenerateSpans pairs consecutive items into spans,
' and before the end-support checks put new supports first or last. Outlines and design points are
' written to and read back from a cXMLFile.
Option Compare Text
Imports System.Math
Imports ZENLELIX.MathUtilities
Public Structure sSDOpeningOutlines
    Public IDName As String
    ''' <summary>
    ''' Add, ReadFromXML and the loops all start at index 1, although Item also accepts index 0.
    ''' </summary>
    Public Items() As sSDOpeningOutline
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        ' Count is the upper bound, not the length, so the single-slot array from New(0) counts as
        ' 0 outlines.
        If Items IsNot Nothing Then Return Items.GetUpperBound(0)
        Return 0
    End Function
    Public Function Add(ByVal inPg As sSDOpeningOutline) As Integer
        ' Each Add resizes and copies the array, so adding n outlines one at a time costs n ReDim
        ' Preserve calls.
        Dim NewCount As Integer = Count() + 1
        ReDim Preserve Items(NewCount)
        Items(NewCount) = inPg
        Return NewCount
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDOpeningOutline
        Get
            If Index >= 0 AndAlso Index <= Count() Then Return Items(Index)
            Return Nothing
        End Get
        Set(value As sSDOpeningOutline)
            If Index >= 0 AndAlso Index <= Count() Then Items(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a cross of two lines over each outline, optionally shrunk at both ends, and flags
    ''' each line Alive by whether its midpoint lies inside that outline before Purge.
    ''' </summary>
    Public Function GetMarkLines(inShrink As Double, Optional isRelative As Boolean = False) As sLines2D
        Dim Cnt As Integer = Count()
        Dim LlCnt As Integer, i As Integer, ThickX As Double
        GetMarkLines = New sLines2D(Cnt * 2)
        ThickX = inShrink * 2
        For i = 1 To Cnt
            Dim Bnds As New sBounds2D(0)
            Items(i).MidPlane.UpdateBounds(Bnds)
            ' An outline gets no cross unless its width or its height exceeds twice inShrink; e.g.
            ' with inShrink 50, an 80 by 90 outline is skipped but an 80 by 120 one is marked.
            If Bnds.Width > ThickX Or Bnds.Height > ThickX Then
                Dim PtCnt As Integer, P1Ix As Integer, P2Ix As Integer, P3Ix As Integer, p4Ix As Integer
                PtCnt = Items(i).MidPlane.Points.Count
                ' Outlines with three or fewer points get no cross.
                If PtCnt > 3 Then
                    If PtCnt = 4 Or PtCnt = 5 Then
                        ' With 4 or 5 points the cross joins points 1 to 3 and 2 to 4, the
                        ' diagonals of a four-cornered outline.
                        P1Ix = 1 : P2Ix = 3 : P3Ix = 2 : p4Ix = 4
                    Else
                        Dim [Step] As Integer
                        [Step] = (PtCnt - 1) / 4
                        P1Ix = 1 : P2Ix = 3 * [Step] : P3Ix = 2 * [Step] : p4Ix = 4 * [Step]
                        If p4Ix > PtCnt Then p4Ix = PtCnt
                    End If
                    With GetMarkLines
                        ' LlCnt only advances for outlines that produce a cross, so skipped
                        ' outlines leave no gaps in Lines.
                        LlCnt += 2
                        .Lines(LlCnt - 1) = New sLine2D(Items(i).MidPlane.Points(P1Ix), Items(i).MidPlane.Points(P2Ix))
                        .Lines(LlCnt) = New sLine2D(Items(i).MidPlane.Points(P3Ix), Items(i).MidPlane.Points(p4Ix))
                        If inShrink <> 0 Then
                            .Lines(LlCnt - 1).ExpandShrink(inShrink, inShrink, isRelative)
                            .Lines(LlCnt).ExpandShrink(inShrink, inShrink, isRelative)
                        End If
                        ' On a concave outline a diagonal can run outside the shape; its midpoint
                        ' test then flags it dead.
                        .Lines(LlCnt - 1).Alive = Items(i).MidPlane.CheckPointInside(.Lines(LlCnt - 1).GetMidPoint)
                        .Lines(LlCnt).Alive = Items(i).MidPlane.CheckPointInside(.Lines(LlCnt).GetMidPoint)
                    End With
                End If
            End If
        Next i
        ' Trims the Cnt*2 slots reserved above down to the lines actually made.
        ReDim Preserve GetMarkLines.Lines(LlCnt)
        GetMarkLines.Purge()
    End Function
    Public Function GetOutLines() As sLines2D
        Dim Cnt As Integer = Count()
        GetOutLines = New sLines2D(0)
        ' Both width and height must exceed MinDim, unlike the Or test in GetMarkLines; e.g. a 10
        ' by 500 slot is left out.
        Dim i As Integer, MinDim As Double = 12
        For i = 1 To Cnt
            Dim Bnds As New sBounds2D(0)
            Items(i).MidPlane.UpdateBounds(Bnds)
            If Bnds.Width > MinDim And Bnds.Height > MinDim Then GetOutLines.Add(Items(i).MidPlane.GetLines)
        Next i
    End Function
    ''' <summary>
    ''' Splits inLine at the outline edges and keeps only the pieces lying outside every outline.
    ''' </summary>
    Public Function ClipAndGetLinesOutside(ByVal inLine As sLine2D) As sLines2D
        ClipAndGetLinesOutside = GetOutLines()
        ' inLine is divided against the edges gathered by GetOutLines, so only outlines larger
        ' than 12 in both directions split it.
        ClipAndGetLinesOutside = inLine.DevideByLines(ClipAndGetLinesOutside)
        Dim i As Integer, j As Integer, TestPt As sPoint2D
        For i = 1 To ClipAndGetLinesOutside.Count
            ClipAndGetLinesOutside.Lines(i).Alive = True
            TestPt = ClipAndGetLinesOutside.Lines(i).GetMidPoint
            ' Every outline is tested here, including those too small for GetOutLines, so a piece
            ' whose midpoint is inside a small outline is still dropped.
            For j = 1 To Count()
                If Items(j).MidPlane.CheckPointInside(TestPt) = True Then
                    ClipAndGetLinesOutside.Lines(i).Alive = False : Exit For
                End If
            Next j
        Next i
        ClipAndGetLinesOutside.Purge()
    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Reserves 10 slots up front; the array is trimmed to the count read when the loop ends.
        Dim ExpC As Integer = 10 : ReDim Items(ExpC)
        Dim i As Integer = 0
        Do While inFile.EOF = False
            inFile.ReadNextLine()
            ' Option Compare Text makes these tag matches ignore case.
            Select Case inFile.TagText
                Case "OpeningOutline"
                    i += 1
                    ' Grows in steps of 10 to avoid a ReDim per outline.
                    If i > Items.GetUpperBound(0) Then ReDim Preserve Items(i + 10)
                    ' Each outline reads its own content, stopping at the closing tag reported by
                    ' TagTextEnd.
                    Items(i).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ReDim Preserve Items(i) : Exit Do
            End Select
        Loop
        ' Also trims when EOF is reached without inEndTag, keeping the outlines read so far.
        ReDim Preserve Items(i)
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For i As Integer = 1 To Count()
                ' The child tag must stay "OpeningOutline" so ReadFromXML recognises it.
                Items(i).WriteToXML(inFile, inTabs + 1, "OpeningOutline")
            Next i
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
End Structure
Public Structure sSDBeamSupport  'vertical (Z) coordinate is always 0.0 (level). All written to XML with attributes.
    Public IDName As String
    Public X1 As Double 'Dist to left face of support
    Public X0 As Double 'Dist to support center  location 
    Public X2 As Double 'Dist to right face
    Public SupType As BeamSupportTypes
    ''' <summary>
    ''' The constructor leaves Alive False, so Purge drops a support unless Alive has been set, as
    ''' CombineOverlapingSupports does for all items first.
    ''' </summary>
    Public Alive As Boolean
    Public Sub New(ByVal inX1 As Double, ByVal inX0 As Double, ByVal inX2 As Double, ByVal inType As BeamSupportTypes)
        X1 = inX1 : X0 = inX0 : X2 = inX2 : SupType = inType
    End Sub
    Public Function Width() As Double
        ' Zero for the supports of no width added by the Check methods, where X1, X0 and X2 are
        ' equal.
        Return (X2 - X1)
    End Function
End Structure
Public Structure sSDBeamSupports
    Public Items() As sSDBeamSupport
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        ' When Items is Nothing the function falls through and returns 0.
        If Items IsNot Nothing Then Return (Items.GetUpperBound(0))
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDBeamSupport
        Get
            ' Index 0 or an index past Count returns a default support, with all distances 0.
            If Index > 0 And Index <= Count() Then Return Items(Index)
        End Get
        Set(ByVal value As sSDBeamSupport)
            If Index > 0 And Index <= Count() Then Items(Index) = value
        End Set
    End Property
    Public Sub Add(ByVal inVal As sSDBeamSupport)
        Dim NewCount As Integer = (Count() + 1)
        ReDim Preserve Items(NewCount)
        Items(NewCount) = inVal
    End Sub
    ''' <summary>
    ''' Appends a copy of each item of inVal after the existing ones, with one resize.
    ''' </summary>
    Public Sub Add(ByVal inVal As sSDBeamSupports)
        Dim InCount As Integer = inVal.Count
        Dim OldCount As Integer = Count()
        ReDim Preserve Items(OldCount + InCount)
        Dim i As Integer
        For i = 1 To InCount
            Items(OldCount + i) = inVal.Item(i)
        Next i
    End Sub
    ''' <summary>
    ''' Adds a support line at each distance of inDists (1-based, e.g. the peaks of the top steel)
    ''' that no support already covers within inTol. The added supports have no width and are
    ''' typed FromAst; they are appended, so Sort afterwards.
    ''' </summary>
    Public Sub CheckAndAdditionalLines(ByVal inDists() As Double, ByVal inTol As Double)
        If inDists Is Nothing Then Exit Sub
        For i As Integer = 1 To inDists.GetUpperBound(0)
            Dim aCovered As Boolean = False
            ' Count() is read again for each distance, so a support just added covers later
            ' distances: with inTol 10, distances 500 and 505 add only one support, at 500.
            For j As Integer = 1 To Count()
                ' The support's face-to-face range is widened by inTol on both sides; e.g. X1 100,
                ' X2 300, inTol 10 covers 90 to 310, so 305 is covered and 315 is added.
                If inDists(i) >= Items(j).X1 - inTol And inDists(i) <= Items(j).X2 + inTol Then
                    aCovered = True
                    Exit For
                End If
            Next j
            If Not aCovered Then Add(New sSDBeamSupport(inDists(i), inDists(i), inDists(i), BeamSupportTypes.FromAst))
        Next i
    End Sub
    ''' <summary>
    ''' Expects supports sorted by X0. When no support face reaches within inTol of the start (0)
    ''' or of the end (inLength), a support of no width is put there, first or last, so the spans
    ''' run the full length.
    ''' </summary>
    Public Sub CheckAndAddEndSupports(ByVal inTol As Double, ByVal inLength As Double)
        Dim aAtStart As Boolean = False, aAtEnd As Boolean = False
        ' Detection checks every support, so order does not matter here; it only matters for where
        ' InsertFirst and Add place the new supports.
        For i As Integer = 1 To Count()
            If Items(i).X1 <= inTol Then aAtStart = True
            If Items(i).X2 >= inLength - inTol Then aAtEnd = True
        Next i
        ' E.g. inLength 6000 and inTol 50: a first support with X1 20 counts as the start, but a
        ' last support with X2 5900 falls short of 5950, so a support at 6000 is appended.
        If Not aAtStart Then InsertFirst(New sSDBeamSupport(0, 0, 0, BeamSupportTypes.None))
        If Not aAtEnd Then Add(New sSDBeamSupport(inLength, inLength, inLength, BeamSupportTypes.None))
    End Sub
    ''' <summary>
    ''' As CheckAndAddEndSupports, but for strips the support centres decide: a strip end with no
    ''' support centre within inTol gets an end support of no width.
    ''' </summary>
    Public Sub CheckAndAddEndSupportsForStrips(ByVal inTol As Double, ByVal inLength As Double)
        Dim aAtStart As Boolean = False, aAtEnd As Boolean = False
        For i As Integer = 1 To Count()
            If Items(i).X0 <= inTol Then aAtStart = True
            If Items(i).X0 >= inLength - inTol Then aAtEnd = True
        Next i
        If Not aAtStart Then InsertFirst(New sSDBeamSupport(0, 0, 0, BeamSupportTypes.None))
        If Not aAtEnd Then Add(New sSDBeamSupport(inLength, inLength, inLength, BeamSupportTypes.None))
    End Sub
    Private Sub InsertFirst(ByVal inVal As sSDBeamSupport)
        Dim Cnt As Integer = Count()
        ' Builds a new array one longer, puts inVal in slot 1 and shifts the others up by one;
        ' slot 0 stays empty.
        Dim ts(Cnt + 1) As sSDBeamSupport
        ts(1) = inVal
        For i As Integer = 1 To Cnt
            ts(i + 1) = Items(i)
        Next i
        Items = ts
    End Sub
    ''' <summary>
    ''' Returns just past the right face of the first support, in stored order, that has a face
    ''' within inTol of inDist or strictly contains it; returns 0 when none does.
    ''' </summary>
    Public Function GetClearDistRightSideOfSupport(ByVal inDist As Double, inTol As Double) As Double
        Dim Cnt As Integer = Count()
        Dim i As Integer
        For i = 1 To Cnt
            ' E.g. X1 1000, X2 1300, inTol 25: inDist 990 is within 25 of X1, so the result is
            ' 1325.
            If Abs(Items(i).X1 - inDist) < inTol Or Abs(Items(i).X2 - inDist) < inTol Or (inDist > Items(i).X1 And inDist < Items(i).X2) Then Return Items(i).X2 + inTol
        Next i
    End Function
    Public Function GetClearDistLeftSideOfSupport(ByVal inDist As Double, inTol As Double) As Double
        Dim Cnt As Integer = Count()
        Dim i As Integer
        For i = 1 To Cnt
            ' Same test as the right side; for the example above the result is 1000 - 25 = 975.
            If Abs(Items(i).X1 - inDist) < inTol Or Abs(Items(i).X2 - inDist) < inTol Or (inDist > Items(i).X1 And inDist < Items(i).X2) Then Return Items(i).X1 - inTol
        Next i
    End Function
    Public Sub Sort()   'this will sort based on X0 location
        Dim Cnt As Integer = Count()
        ' Arr holds the X0 keys and Inds the original positions; both are sorted together and
        ' Items is rebuilt from Inds.
        Dim Inds(Cnt) As Integer, ts() As sSDBeamSupport, Arr(Cnt) As Double
        Dim i As Integer, j As Integer
        For i = 1 To Cnt
            Inds(i) = i
            Arr(i) = Items(i).X0
        Next i
        ' Sorting from index 1 for Cnt items leaves slot 0 out; Array.Sort is not stable, so
        ' supports with equal X0 may change order.
        System.Array.Sort(Arr, Inds, 1, Cnt)
        ReDim ts(Cnt)
        For j = 1 To Cnt
            ts(j) = Items(Inds(j))
        Next j
        Items = ts
    End Sub
    Public Sub CombineOverlapingSupports(inTol As Double) 'combines supports with same X0 value; within tolerance
        Dim Cnt As Integer = Count()
        Dim i As Integer, j As Integer, DistX0 As Double
        ' All supports start Alive so that Purge only removes the ones merged away below.
        For i = 1 To Cnt : Items(i).Alive = True
        Next i
        For i = 1 To Cnt
            If Items(i).Alive = True Then
                For j = i + 1 To Cnt
                    If Items(j).Alive = True Then
                        DistX0 = Abs(Items(j).X0 - Items(i).X0)
                        ' Later supports are compared with the already merged X0, so the merged
                        ' centre drifts: X0 values 0, 10 and 20 with inTol 15 give 5, then
                        ' (5+20)/2 = 12.5, not the mean of 10.
                        If DistX0 <= inTol Then  'same support
                            Items(j).Alive = False
                            Items(i).X0 = (Items(i).X0 + Items(j).X0) / 2
                            Items(i).X1 = (Items(i).X1 + Items(j).X1) / 2
                            Items(i).X2 = (Items(i).X2 + Items(j).X2) / 2
                        End If
                    End If
                Next j
            End If
        Next i
        Purge()
    End Sub
    Public Sub Purge()  'removes "dead" supports
        ' Copies Alive supports, in order, into a new array starting at slot 1.
        Dim Cnt As Integer = Count(), i As Integer, NewCnt As Integer, ts(Cnt) As sSDBeamSupport
        For i = 1 To Cnt
            If Items(i).Alive = True Then
                NewCnt += 1 : ts(NewCnt) = Items(i)
            End If
        Next i
        ' Trims the copy to the supports kept; if none are kept only slot 0 remains and Count is
        ' 0.
        ReDim Preserve ts(NewCnt)
        Items = ts
    End Sub
    Public Function GenerateSpans() As sSDBeamSpans
        ' Supports must be sorted by X0; n supports give n-1 spans, and a single support gives
        ' none.
        Dim Cnt As Integer = Count() - 1
        GenerateSpans = New sSDBeamSpans(Cnt)
        For i As Integer = 1 To Cnt
            ' Span i runs centre to centre from support i to support i+1 and face to face from X2
            ' of i to X1 of i+1; e.g. supports (0,0,0) and (5800,6000,6200) give Length 6000 and
            ' ClearLength 5800.
            GenerateSpans.Item(i) = New sSDBeamSpan(Items(i).X0, Items(i).X2, Items(i + 1).X1, Items(i + 1).X0, i, i + 1)
        Next i
    End Function
    Public Function ToLines2D(ByVal inY1 As Double, ByVal inY2 As Double) As sLines2D
        Dim Cnt As Integer = Count()
        Dim LCnt As Integer
        ' Four lines per support fill exactly the Cnt*4 slots.
        ToLines2D = New sLines2D(Cnt * 4)
        For i As Integer = 1 To Cnt
            ' Vertical lines at the left and right faces, from inY1 to inY2.
            LCnt += 2 : ToLines2D.Lines(LCnt - 1) = New sLine2D(Items(i).X1, inY1, Items(i).X1, inY2)
            ToLines2D.Lines(LCnt) = New sLine2D(Items(i).X2, inY1, Items(i).X2, inY2)
            ' The two diagonals across the face-to-face width, drawing a crossed box over each
            ' support.
            LCnt += 2 : ToLines2D.Lines(LCnt - 1) = New sLine2D(Items(i).X1, inY1, Items(i).X2, inY2)
            ToLines2D.Lines(LCnt) = New sLine2D(Items(i).X2, inY1, Items(i).X1, inY2)
        Next i
    End Function
End Structure
Public Structure sSDBeamSpan  'vertical (Z) coordinate is always 0.0 (level). All written to XML with attributes.
    Public IDName As String
    Public SupID1 As Integer
    Public X01 As Double    'used for spans in beam program this will be the support distance at the start of the span X2 support
    Public X1 As Double     'Dist to clear length face of 1st support
    Public X2 As Double     'dist to clear length face of 2nd support
    Public X02 As Double    'used for spans in beam program this will be the support distance at the end of the span to the X1 support
    Public SupID2 As Integer
    Public Depth As Double      'Depth of beam, if varying this is the max depth (used for deflection calcs in SDB only)
    Public WebWidth As Double   'Web width, used to adjust shear ast (effective depth) for ductility rules
    Public Sub New(ByVal inX01 As Double, ByVal inX1 As Double, ByVal inX2 As Double, ByVal inX02 As Double, ByVal inSupID1 As Integer, ByVal inSupID2 As Integer)
        X1 = inX1 : X01 = inX01 : X2 = inX2 : X02 = inX02 : SupID1 = inSupID1 : SupID2 = inSupID2
    End Sub
    Public Function MidSpanDist() As Double     'from center to center of supports
        ' E.g. X01 0 and X02 6000 give 3000.
        Return (X01 + X02) / 2
    End Function
    Public Function QuarterSpanDist() As Double
        ' Measured from the first support centre along the full span; e.g. X01 0 and X02 6000 give
        ' 1500.
        Return X01 + (Length() / 4)
    End Function
    Public Function Length() As Double  'full span
        Return X02 - X01
    End Function
    Public Function ClearLength() As Double 'Clear length of span
        Return X2 - X1
    End Function
End Structure
Public Structure sSDBeamSpans
    Public Items() As sSDBeamSpan
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        ' When Items is Nothing the function falls through and returns 0.
        If Items IsNot Nothing Then Return (Items.GetUpperBound(0))
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDBeamSpan
        Get
            ' Index 0 or an index past Count returns a default span.
            If Index > 0 And Index <= Count() Then Return Items(Index)
        End Get
        Set(ByVal value As sSDBeamSpan)
            If Index > 0 And Index <= Count() Then Items(Index) = value
        End Set
    End Property
    Public Sub Add(ByVal inVal As sSDBeamSpan)
        Dim NewCount As Integer = (Count() + 1)
        ReDim Preserve Items(NewCount)
        Items(NewCount) = inVal
    End Sub
    ''' <summary>
    ''' Appends a copy of each span of inVal after the existing ones, with one resize.
    ''' </summary>
    Public Sub Add(ByVal inVal As sSDBeamSpans)
        Dim InCount As Integer = inVal.Count
        Dim OldCount As Integer = Count()
        ReDim Preserve Items(OldCount + InCount)
        Dim i As Integer
        For i = 1 To InCount
            Items(OldCount + i) = inVal.Item(i)
        Next i
    End Sub
    ''' <summary>
    ''' One horizontal line per span at height inY0, running centre to centre from X01 to X02.
    ''' </summary>
    Public Function ToLines2D(ByVal inY0 As Double) As sLines2D
        Dim Cnt As Integer = Count()
        ToLines2D = New sLines2D(Cnt)
        For i As Integer = 1 To Cnt
            ToLines2D.Lines(i) = New sLine2D(Items(i).X01, inY0, Items(i).X02, inY0)
        Next i
    End Function
    Public Function ToLines2D(ByVal inY0 As Double, ByVal inShrink As Double, ByVal isRelative As Boolean) As sLines2D
        Dim Cnt As Integer = Count()
        ToLines2D = New sLines2D(Cnt)
        For i As Integer = 1 To Cnt
            ToLines2D.Lines(i) = New sLine2D(Items(i).X01, inY0, Items(i).X02, inY0)
            ' The same inShrink is passed for both ends; isRelative is passed on unchanged to
            ' ExpandShrink.
            ToLines2D.Lines(i).ExpandShrink(inShrink, inShrink, isRelative)
        Next i
    End Function
End Structure
Public Structure sSDBeamDesignPoint     'used for getting correct area of steel for flexure, shear, torsion for L, between beams
    Public X As Double
    Public Y As Double
    Public AstB As Double           '(+M in 'Y' dir) steel at bot
    Public AstT As Double           '(-M in 'Y' dir) steel at top
    Public AstV As Double           'steel for shear on bottom/side of beam
    Public AstVT As Double          'Steel for shear on top face of beam; in addition to Top steel and Bot steel
    Public AstAL As Double          'additional longi steel for shear yield in concrete after shear steel yields.
    Public Dist As Double           'distance from beam support
    Public Alive As Boolean
    Public Sub New(ByVal inAttrPairs() As String)
        ' Any attribute missing from the pair list is read as 0.
        X = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "X", 0)
        Y = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "Y", 0)
        AstB = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AstB", 0)
        AstT = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AstT", 0)
        AstV = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "AstV", 0)
        Dist = cXMLFile.FindDblAttrFromPairList(inAttrPairs, "Dist", 0)
        ' AstVT is not among the written attributes, so it is seeded from AstV; AstAL stays 0 and
        ' Alive stays False.
        AstVT = AstV
    End Sub
    Public Sub ComputeDistance(ByVal inX0 As Double, ByVal inY0 As Double)
        ' Straight-line distance in the XY plane; e.g. a point at (3, 4) measured from (0, 0) gets
        ' Dist 5.
        Dist = Math.Sqrt((X - inX0) ^ 2 + (Y - inY0) ^ 2)
    End Sub
End Structure
Public Structure sSDBeamDesignPoints
    ''' <summary>
    ''' Items is Nothing until Clear or ReadFromXML runs; Count then returns 0.
    ''' </summary>
    Public Items() As sSDBeamDesignPoint
    Public Function Count() As Integer
        If Items IsNot Nothing Then Return (Items.GetUpperBound(0))
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDBeamDesignPoint
        Get
            If Index > 0 And Index <= Count() Then Return Items(Index)
        End Get
        Set(ByVal value As sSDBeamDesignPoint)
            If Index > 0 And Index <= Count() Then Items(Index) = value
        End Set
    End Property
    Public Sub Clear()
        ' Leaves only the unused slot 0, so Count is 0.
        ReDim Items(0)
    End Sub
    ''' <summary>
    ''' Keeps the larger of each steel area, matching points by index, so both sets must list the
    ''' same points in the same order; X, Y and Dist are left as they are.
    ''' </summary>
    Public Sub UpdateMaxValues(inPts As sSDBeamDesignPoints)
        Dim Cnt As Integer = Count(), inCnt As Integer = inPts.Count()
        ' Sets of different size are left unchanged, with no error.
        If Cnt <> inCnt Then Exit Sub
        Dim i As Integer
        For i = 1 To Cnt
            Items(i).AstAL = Max(Items(i).AstAL, inPts.Item(i).AstAL)
            Items(i).AstB = Max(Items(i).AstB, inPts.Item(i).AstB)
            Items(i).AstT = Max(Items(i).AstT, inPts.Item(i).AstT)
            Items(i).AstV = Max(Items(i).AstV, inPts.Item(i).AstV)
            Items(i).AstVT = Max(Items(i).AstVT, inPts.Item(i).AstVT)
        Next i
    End Sub
    ''' <summary>
    ''' Merges points whose Dist lies within inTol of a kept point, keeping the largest of each
    ''' steel area; X and Y of the kept point stay as they are.
    ''' </summary>
    Public Sub RemoveDuplicates(ByVal inTol As Double) 'combines supports with sdistance from support within tolerance
        Dim Cnt As Integer = Count()
        Dim i As Integer, j As Integer, DistX0 As Double
        For i = 1 To Cnt
            Items(i).Alive = True
        Next i
        For i = 1 To Cnt
            If Items(i).Alive = True Then
                For j = i + 1 To Cnt
                    If Items(j).Alive = True Then
                        DistX0 = Abs(Items(j).Dist - Items(i).Dist)
                        If DistX0 <= inTol Then  'same support
                            Items(j).Alive = False
                            ' Dist is a running average like CombineOverlapingSupports, so the
                            ' kept Dist drifts as more points merge into it.
                            Items(i).Dist = (Items(i).Dist + Items(j).Dist) / 2
                            Items(i).AstB = Max(Items(i).AstB, Items(j).AstB)
                            Items(i).AstT = Max(Items(i).AstT, Items(j).AstT)
                            Items(i).AstV = Max(Items(i).AstV, Items(j).AstV)
                            Items(i).AstVT = Max(Items(i).AstVT, Items(j).AstVT)
                            Items(i).AstAL = Max(Items(i).AstAL, Items(j).AstAL)
                        End If
                    End If
                Next j
            End If
        Next i
        Purge()
    End Sub
    Public Sub Purge()  'removes "dead" supports
        Dim Cnt As Integer = Count(), i As Integer, NewCnt As Integer, ts(Cnt) As sSDBeamDesignPoint
        For i = 1 To Cnt
            If Items(i).Alive = True Then
                NewCnt += 1 : ts(NewCnt) = Items(i)
            End If
        Next i
        ReDim Preserve ts(NewCnt)
        Items = ts
    End Sub
    Public Function GetTopAstProfile(ByVal inMinVal As Double) As sSDAstProfile
        Dim Cnt As Integer = Count()
        ' Points gets Cnt+1 slots so that the profile is also 1-based, with slot 0 left at its
        ' default.
        GetTopAstProfile = Nothing : GetTopAstProfile.Points = New sSDAstPoint(Cnt) {}
        For i As Integer = 1 To Cnt
            GetTopAstProfile.Points(i).Dist = Items(i).Dist
            ' The test is strict, so a value equal to inMinVal is zeroed; e.g. with inMinVal 0.5,
            ' AstT 0.5 gives Req 0 and 0.6 gives 0.6.
            If Items(i).AstT > inMinVal Then
                GetTopAstProfile.Points(i).Req = Items(i).AstT
            Else
                GetTopAstProfile.Points(i).Req = 0
            End If
        Next i
    End Function
    Public Function GetBotAstProfile(ByVal inMinVal As Double) As sSDAstProfile
        Dim Cnt As Integer = Count()
        GetBotAstProfile = Nothing : GetBotAstProfile.Points = New sSDAstPoint(Cnt) {}
        For i As Integer = 1 To Cnt
            GetBotAstProfile.Points(i).Dist = Items(i).Dist
            If Items(i).AstB > inMinVal Then
                GetBotAstProfile.Points(i).Req = Items(i).AstB
            Else
                GetBotAstProfile.Points(i).Req = 0
            End If
        Next i
    End Function
    Public Function GetAvProfile(ByVal inMinVal As Double) As sSDAstProfile
        Dim Cnt As Integer = Count()
        GetAvProfile = Nothing : GetAvProfile.Points = New sSDAstPoint(Cnt) {}
        For i As Integer = 1 To Cnt
            GetAvProfile.Points(i).Dist = Items(i).Dist
            If Items(i).AstV > inMinVal Then
                GetAvProfile.Points(i).Req = Items(i).AstV
            Else
                GetAvProfile.Points(i).Req = 0
            End If
        Next i
    End Function
    Public Function GetAvtProfile(ByVal inMinVal As Double) As sSDAstProfile
        Dim Cnt As Integer = Count()
        GetAvtProfile = Nothing : GetAvtProfile.Points = New sSDAstPoint(Cnt) {}
        For i As Integer = 1 To Cnt
            GetAvtProfile.Points(i).Dist = Items(i).Dist
            GetAvtProfile.Points(i).Req = Items(i).AstVT
        Next i
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For i As Integer = 1 To Count()
                Dim tDp As sSDBeamDesignPoint = Item(i)
                ' Only X, Y, AstB, AstT, AstV and Dist are written, so AstVT and AstAL do not
                ' survive a save and read back.
                inFile.WriteAttributeLine("DesignPoint", inTabs + 1, "X", cApp.DblToStr(tDp.X), "Y", cApp.DblToStr(tDp.Y), _
                                          "AstB", cApp.DblToStr(tDp.AstB), "AstT", cApp.DblToStr(tDp.AstT), _
                                          "AstV", cApp.DblToStr(tDp.AstV), "Dist", cApp.DblToStr(tDp.Dist))
            Next i
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads back the DesignPoint lines WriteToXML writes, until inEndTag.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim Cnt As Integer = 0
        ' Any existing points are discarded before reading.
        ReDim Items(0)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DesignPoint"
                    Cnt += 1
                    ' The array grows by one slot for each point read.
                    ReDim Preserve Items(Cnt)
                    Items(Cnt) = New sSDBeamDesignPoint(inFile.AttributesPairString(","))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        ' Returns True whether inEndTag or EOF ended the loop.
        Return True
    End Function
End Structure

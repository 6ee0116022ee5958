' Holds a 1-based collection of 2D polylines and passes bounds, transforms, drawing and
' persistence on to each polyline in turn. Slot 0 is never filled, so Count is the array's upper
' bound. The constructor, the indexer, both Add overloads and ReadFromXML resize the array with
' ReDim so that the last filled slot stays equal to Count. As a structure with an array field, a
' plain copy shares the same PLines array, and Duplicate is what gives separate polylines.
' GetConnectedPlines chains polylines whose ends meet, using two recursive searches that reverse
' stored polylines in place; Option Compare Text makes every string test here, XML tags included,
' case-insensitive.
Option Compare Text

Imports System.Drawing

Public Structure sPolyLines2D
    Implements iGraphicEntities2D, iTransform2D
    Public IDName As String
    Public PLines() As sPolyLine2D
    Public XMLTag As String
    Public Tag As String

    ''' <summary>
    ''' inCount is the upper bound, so New(3) gives usable slots 1 to 3 plus an unused slot 0.
    ''' </summary>
    Sub New(ByVal inCount As Integer)
        ReDim PLines(inCount)
    End Sub
    Public Function Count() As Integer
        If PLines Is Nothing Then
            Return 0
        End If
        ' The upper bound equals the count because slot 0 is never used; an array made with ReDim
        ' PLines(0) counts as empty.
        Return PLines.GetUpperBound(0)
    End Function
    Public Function Duplicate() As sPolyLines2D
        Dim i As Integer
        Dim iCount As Integer
        iCount = Me.Count()
        Dim tPLines As New sPolyLines2D(iCount)
        ' Each polyline is copied with its own Duplicate into a new array of the same size, so the
        ' result does not share this PLines array.
        For i = 1 To iCount
            tPLines.PLines(i) = PLines(i).Duplicate
        Next
        Return tPLines
    End Function
    Default Public Property Pline(ByVal Index As Integer) As sPolyLine2D
        Get
            ' Out-of-range reads, index 0 included, return a default sPolyLine2D instead of
            ' throwing.
            If Index > 0 And Index <= Count() Then
                Return PLines(Index)
            End If
            Return Nothing
        End Get
        Set(ByVal inPline As sPolyLine2D)
            If Index > 0 And Index <= Count() Then
                PLines(Index) = inPline
            ElseIf Index >= 0 Then
                ReDim Preserve PLines(Index)
                PLines(Index) = inPline
            End If
        End Set
    End Property
    ''' <summary>
    ''' The same as the default property Pline, under the name some callers use.
    ''' </summary>
    Public Property Coordinates(ByVal Index As Integer) As sPolyLine2D
        Get
            Return Pline(Index)
        End Get
        Set(ByVal inPline As sPolyLine2D)
            Pline(Index) = inPline
        End Set
    End Property
    Public Sub Add(ByVal inPg As sPolyLine2D)
        Dim iCount As Integer
        ' Grows by exactly one slot: with 3 items the array is resized to 4 and inPg lands at
        ' index 4.
        iCount = Count() + 1
        ReDim Preserve PLines(iCount)
        PLines(iCount) = inPg
    End Sub
    Public Sub Add(ByVal inPLs As sPolyLines2D)
        Dim i As Integer, iCount As Integer
        Dim ipCount As Integer
        ipCount = inPLs.Count()
        iCount = Count()
        ' One resize serves the whole batch: appending 2 items to 3 resizes to 5 and fills slots 4
        ' and 5 from inPLs(1) and inPLs(2).
        ReDim Preserve PLines(iCount + ipCount)
        For i = 1 To ipCount
            PLines(iCount + i) = inPLs(i)
        Next
    End Sub
    Public Sub SetDrawProps(ByVal inVal As sDrawProperties)
        Dim i As Integer
        For i = 1 To Me.Count()
            ' Assigning through the array element changes the stored polyline itself, because
            ' array elements of a structure type are variables, not copies.
            PLines(i).DrawProps = inVal
        Next
    End Sub
    Public Function GetLines() As sLines2D
        Dim i As Integer, iCount As Integer
        Dim tLn As sLines2D
        Dim tLns As New sLines2D()
        iCount = Count()
        For i = 1 To iCount
            ' Each polyline is broken into its segments, and all segments are gathered into one
            ' sLines2D in polyline order.
            tLn = PLines(i).GetLines()
            tLns.Add(tLn)
        Next
        Return tLns
    End Function

    Public Function GetConnectedPlines() As sPolyLines2D
        Dim iCount As Integer, pCount As Integer
        Dim i As Integer, j As Integer, pi As Integer
        Dim pl As Integer, np As Integer
        Dim oList(0) As String, nList As String
        Dim vList() As Integer
        Dim conCount As Integer
        Dim done() As Boolean

        iCount = Me.Count()
        ' done(j) marks a polyline already placed in some chain, so each polyline ends up in
        ' exactly one chain.
        ReDim done(iCount)
        conCount = 0
        For i = 1 To iCount
            If done(i) = True Then GoTo skipCont1
            done(i) = True
            conCount = conCount + 1
            ReDim Preserve oList(conCount)
            ' A chain is kept as a space-separated list of indices. Str puts a leading space
            ' before positive numbers, so Str(3) is " 3".
            nList = Str(i)
            ' Extending right first and then left grows the chain from both ends of polyline i,
            ' and the finished list reads in drawing order.
            Call FindContLineOnRight(nList, i, done)
            Call FindContLineOnLeft(nList, i, done)
            oList(conCount) = nList
skipCont1:
        Next

        Dim con As New sPolyLines2D(conCount)
        For i = 1 To conCount
            nList = oList(i)
            ' The list is turned back into indices; np is the upper bound, so chain members sit at
            ' 1 through np.
            vList = ParseListToArray(nList)
            np = UBound(vList)
            If np > 0 Then
                pl = vList(1)
                ' The first polyline supplies all its points. Later ones start at their second
                ' point because the reversals made while chaining leave each one's first point on
                ' the previous one's last. Example: (0,0)-(5,0) followed by (5,0)-(5,5) yields
                ' (0,0),(5,0),(5,5).
                con.PLines(i).Points = PLines(pl).Points
                For j = 2 To np
                    pl = vList(j)
                    pCount = PLines(pl).Points.Count()
                    'skip the point in common
                    For pi = 2 To pCount
                        con.PLines(i).Points.Add(PLines(pl).Points(pi))
                    Next pi
                Next j
            End If
        Next i
        Return con
    End Function
    ''' <summary>
    ''' Follows the chain forward from the last point of curIndex. The first unjoined polyline with
    ''' an end on that point is turned to start there, appended to oldConList and marked joined, and
    ''' the search then continues from it. Results come back through oldConList and isJoined. Only
    ''' the first match is taken at each step, so where three polylines meet, the extra one is left
    ''' for another chain.
    ''' </summary>
    Private Function FindContLineOnRight(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
        Dim j As Integer, pi As Integer
        Dim pCount As Integer
        Dim p1 As sPoint2D, p2 As sPoint2D
        Dim pj1 As sPoint2D, pj2 As sPoint2D
        Dim ijLine As Integer

        pCount = PLines(curIndex).Points.Count()
        ' isJoined was sized to Count, so its upper bound doubles as the number of polylines to
        ' scan.
        ijLine = UBound(isJoined)
        p1 = PLines(curIndex).Points(1)
        p2 = PLines(curIndex).Points(pCount)
        For j = 1 To ijLine
            If isJoined(j) = True Then GoTo skipPl1
            pi = PLines(j).Points.Count()
            pj1 = PLines(j).Points(1)
            pj2 = PLines(j).Points(pi)
            If p2.CheckOnPoint(pj1) = True OrElse p2.CheckOnPoint(pj2) = True Then
                'it connects so reverse it if necessary
                If p2.CheckOnPoint(pj2) = True Then Call PLines(j).Reverse()
                oldConList = oldConList & " " & Str(j)
                isJoined(j) = True
                ' Recursion goes one level deeper per polyline added on this side of the chain.
                Call FindContLineOnRight(oldConList, j, isJoined)
                Exit For
            End If
skipPl1:
        Next j
    End Function
    ''' <summary>
    ''' Mirror of FindContLineOnRight that works from the first point of curIndex. A match is turned
    ''' to end on that point and is put at the front of the list.
    ''' </summary>
    Private Function FindContLineOnLeft(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean, Optional ByVal CheckTag As Boolean = True, Optional ByVal CheckHidden As Boolean = True, Optional ByVal CheckDispTag As Boolean = True) As String
        Dim j As Integer, pi As Integer
        Dim pCount As Integer
        Dim p1 As sPoint2D, p2 As sPoint2D
        Dim pj1 As sPoint2D, pj2 As sPoint2D
        Dim ijLine As Integer

        pCount = PLines(curIndex).Points.Count()
        ijLine = UBound(isJoined)
        p1 = PLines(curIndex).Points(1)
        p2 = PLines(curIndex).Points(pCount)
        For j = 1 To ijLine
            If isJoined(j) = True Then GoTo skipPl2
            pi = PLines(j).Points.Count()
            pj1 = PLines(j).Points(1)
            pj2 = PLines(j).Points(pi)
            If p1.CheckOnPoint(pj1) = True OrElse p1.CheckOnPoint(pj2) = True Then
                'it connects so reverse it if necessary
                If p1.CheckOnPoint(pj1) = True Then Call PLines(j).Reverse()
                ' Prepending keeps drawing order: a chain 2,1 becomes 4,2,1 when polyline 4 is
                ' found on the left.
                oldConList = Str(j) & " " & oldConList
                isJoined(j) = True
                Call FindContLineOnLeft(oldConList, j, isJoined)
                Exit For
            End If
skipPl2:
        Next j
    End Function
    Public Function GetUniqueOrdinates(Optional ByVal inOrdinate As String = "X", Optional ByVal isSort As Boolean = True) As Double()
    End Function
    Public Function GetUniquePoints() As sPoints2D
        Dim iCount As Integer, i As Integer
        Dim tPts As New sPoints2D
        iCount = Me.Count()
        For i = 1 To iCount
            ' Points from all polylines, alive or not, are pooled first, and the pooled set then
            ' goes to RemoveDuplicates.
            tPts.Add(PLines(i).Points)
        Next
        Call tPts.RemoveDuplicates()
        Return tPts
    End Function
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        Dim i As Integer, iCount As Integer
        iCount = Me.Count()
        For i = 1 To iCount
            ' inBound is passed ByRef and every polyline updates the same bounds, so the caller
            ' gets one result covering them all.
            PLines(i).UpdateBounds(inBound)
        Next i
    End Sub
    Public Sub Rotate(ByVal inAngle As Double) Implements iTransform2D.Rotate, iGraphicEntities2D.Rotate
        Dim i As Integer
        For i = 1 To Me.Count
            ' Each transform is applied to every polyline on its own, including those with Alive
            ' False.
            PLines(i).Rotate(inAngle)
        Next i
    End Sub
    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iTransform2D.Rotate, iGraphicEntities2D.Rotate
        Dim i As Integer
        For i = 1 To Me.Count
            PLines(i).Rotate(inCx, inCy)
        Next i
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iTransform2D.Move, iGraphicEntities2D.Move
        Dim i As Integer
        For i = 1 To Me.Count
            PLines(i).Move(inDx, inDy)
        Next i
    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iTransform2D.Scale, iGraphicEntities2D.Scale
        Dim i As Integer
        For i = 1 To Me.Count
            PLines(i).Scale(inDx, inDy)
        Next i
    End Sub
    Public Sub MirrorAboutX() Implements iTransform2D.MirrorAboutX
        Dim i As Integer
        For i = 1 To Me.Count
            PLines(i).MirrorAboutX()
        Next i
    End Sub
    Public Sub MirrorAboutY() Implements iTransform2D.MirrorAboutY
        Dim i As Integer
        For i = 1 To Me.Count
            PLines(i).MirrorAboutY()
        Next i
    End Sub
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iDrawable2D.Draw2D
        Dim iCount As Integer, i As Integer

        iCount = Me.Count()
        For i = 1 To iCount
            ' Polylines with Alive False stay in the array but are not drawn.
            If PLines(i).Alive = False Then GoTo skipPl
            PLines(i).Draw2D(inPaper, inViewer)
skipPl:
        Next i
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iPersistence.WriteToXML
        Dim cnt As Integer
        Dim i As Integer
        ' The fallback name is stored back in XMLTag so the end node written below uses the same
        ' name.
        If XMLTag = "" Then XMLTag = "Polylines2D"
        cnt = Me.Count
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            ' Count holds every slot, while only Alive polylines are written; ReadFromXML trims
            ' the array to the number it actually reads.
            .WriteValueLine("Count", cnt, inTabs + 1)
            For i = 1 To cnt
                If PLines(i).Alive = False Then GoTo skipPl
                PLines(i).WriteToXML(inFile, inTabs + 1)
skipPl:
            Next i
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iPersistence.ReadFromXML
        Dim iCount As Integer, i As Integer
        Do While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Count"
                    iCount = inFile.ValInteger
                    ' Count sizes the array up front; an element seen before any Count starts from
                    ' no slots and grows in steps of 10.
                    ReDim PLines(iCount)
                Case "Polyline2D", "Pline2D"
                    i = i + 1
                    ' If more polylines arrive than Count promised, the array grows 10 slots at a
                    ' time. For example, Count 2 with a third polyline resizes to 12, which is
                    ' trimmed back to 3 at the end tag.
                    If i > iCount Then
                        iCount = iCount + 10
                        ReDim Preserve PLines(iCount)
                    End If
                    ' The child reads up to a closing tag built from whichever opening name was
                    ' seen, so both Polyline2D and Pline2D elements load.
                    PLines(i).ReadFromXML(inFile, "/" & inFile.TagText)
                Case inEndTag, "/Polylines2D"
                    ' Trims unused slots so that Count again equals the number of polylines read.
                    If i < iCount Then
                        ReDim Preserve PLines(i)
                    End If
                    Exit Do
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Serves iGraphicEntities2D.Count by returning Count.
    ''' </summary>
    Function Count1() As Integer Implements iGraphicEntities2D.Count
        Return Me.Count
    End Function

    Private Function iGraphicEntities2D_Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        ' The structure is boxed into the interface type, so changes made through the returned
        ' value do not reach the stored polyline.
        Return Me.Pline(Index)
    End Function

    ''' <summary>
    ''' The polyline at Index, as the default property Pline.
    ''' </summary>
    Property Item(ByVal Index As Integer) As sPolyLine2D
        Get
            Return Pline(Index)
        End Get
        Set(ByVal Value As sPolyLine2D)
            Pline(Index) = Value
        End Set
    End Property

    Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle

    End Sub

    Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        ' There is no range check here: Index must lie within 0 to Count, or the array access
        ' throws.
        Me.PLines(Index).DrawProps = inProps
    End Sub

    Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
    End Function

    Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        Dim i As Integer, iCount As Integer
        iCount = Me.Count()
        For i = 1 To iCount
            If Me.PLines(i).Alive = False Then GoTo skipPL
            Me.PLines(i).WriteToGraphicFile(inGRF)
skipPL:
        Next i
    End Function

    Function RemoveInvalid() As FunctionResponse
        Dim iCount As Integer, i As Integer

        iCount = Me.Count()
        For i = 1 To iCount
            ' Invalid points are removed inside each polyline's own point list; the set of
            ' polylines is not changed.
            Me.PLines(i).Points.RemoveInvalid()
        Next i
    End Function

    Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        Return FunctionResponse.OK
    End Function

    Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties

    End Sub

    Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        Dim iCount As Integer, i As Integer

        iCount = Me.Count
        For i = 1 To iCount
            ' Every polyline, alive or not, gets the same display tag.
            PLines(i).DisplayTag = inTag
        Next i
    End Sub

    Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        'assumes inPg is a rectangle
        Dim tBnds As New sBounds2D(0)
        inPg.UpdateBounds(tBnds)

        Dim i As Integer, iCount As Integer
        Dim tpBnds As sBounds2D
        iCount = Me.Count
        For i = 1 To iCount
            ' Fresh bounds for each polyline keep each overlap test to that polyline's own extent
            ' rather than a running total.
            tpBnds = New sBounds2D(0)
            PLines(i).UpdateBounds(tpBnds)
            tpBnds.CheckOverlap(tBnds)
        Next i
    End Sub

    Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iTransform2D.FlipAboutAxis, iGraphicEntities2D.FlipAboutAxis
        'flip plines individually but parent container will use the value as the group
        Dim i As Integer, iCount As Integer
        iCount = Me.Count
        For i = 1 To iCount
            PLines(i).FlipAboutAxis(inAxis)
        Next i
    End Sub
    Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iTransform2D.FlipAboutLine, iGraphicEntities2D.FlipAboutLine
        Dim i As Integer, iCount As Integer
        iCount = Me.Count
        For i = 1 To iCount
            ' Each polyline is mirrored about inLine independently of the others.
            PLines(i).FlipAboutLine(inLine)
        Next i
    End Sub

    Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        ' inVal is converted to sPolyLine2D when assigned, so passing any other entity type fails
        ' with an invalid cast at run time.
        Pline(Index) = inVal
    End Sub

    Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious

    End Sub

    Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

    End Sub
End Structure

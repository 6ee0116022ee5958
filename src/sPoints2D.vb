Option Compare Text

''' <summary>
''' A list of sPoint2D, 1-based like the other collections: slot 0 is never used, so the upper bound
''' of Points is the count. New(n) gives n default points, filled by index.
''' </summary>
Public Structure sPoints2D
    Implements iGraphicEntities2D, IComparable

    Public Points() As sPoint2D
    Public XMLTag As String

    Public Sub New(ByVal inCount As Integer)
        ReDim Points(inCount)
    End Sub

    ''' <summary>
    ''' Takes the array as it is, so it must be 1-based too.
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Points = inPts
    End Sub

    Public Function Count() As Integer
        If Points Is Nothing Then Return 0
        Return Points.GetUpperBound(0)
    End Function

    ''' <summary>
    ''' Out of 1..Count a read gives a default point; a write past Count grows the list.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sPoint2D
        Get
            If Index > 0 And Index <= Count() Then Return Points(Index)
            Return Nothing
        End Get
        Set(ByVal Value As sPoint2D)
            If Index > 0 And Index <= Count() Then
                Points(Index) = Value
            ElseIf Index > 0 Then
                ReDim Preserve Points(Index)
                Points(Index) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same as Item, under the name some callers use.
    ''' </summary>
    Public Property Coordinates(ByVal Index As Integer) As sPoint2D
        Get
            Return Item(Index)
        End Get
        Set(ByVal Value As sPoint2D)
            Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' The copy has its own array.
    ''' </summary>
    Public Function Duplicate() As sPoints2D
        Dim tPts As sPoints2D = Me
        If Points IsNot Nothing Then tPts.Points = CType(Points.Clone, sPoint2D())
        Return tPts
    End Function

    Public Sub Add(ByVal inPt As sPoint2D)
        Dim tCount As Integer = Count() + 1
        ReDim Preserve Points(tCount)
        Points(tCount) = inPt
    End Sub

    Public Sub Add(ByVal inPts As sPoints2D)
        Dim tOld As Integer = Count()
        Dim tNew As Integer = inPts.Count
        If tNew = 0 Then Exit Sub
        ReDim Preserve Points(tOld + tNew)
        For i As Integer = 1 To tNew
            Points(tOld + i) = inPts.Points(i)
        Next
    End Sub

    ''' <summary>
    ''' Puts inPt at inIndex and moves that point and the ones after it up by one. An index past
    ''' the end appends.
    ''' </summary>
    Public Sub InsertPoint(ByVal inPt As sPoint2D, ByVal inIndex As Integer)
        Dim tCount As Integer = Count()
        If inIndex < 1 Then inIndex = 1
        If inIndex > tCount Then
            Add(inPt)
            Exit Sub
        End If
        ReDim Preserve Points(tCount + 1)
        For i As Integer = tCount To inIndex Step -1
            Points(i + 1) = Points(i)
        Next
        Points(inIndex) = inPt
    End Sub

    ''' <summary>
    ''' Text "x1,y1,x2,y2,..." with a trailing comma, as sLine2D.PointCordList.
    ''' </summary>
    Public ReadOnly Property PointCordList() As String
        Get
            Dim tStr As String = ""
            For i As Integer = 1 To Count()
                tStr &= cApp.DblToStr(Points(i).X) & "," & cApp.DblToStr(Points(i).Y) & ","
            Next
            Return tStr
        End Get
    End Property

    Public Function PointsF() As System.Drawing.PointF()
        Dim tPts(Math.Max(Count() - 1, 0)) As System.Drawing.PointF
        If Count() = 0 Then Return New System.Drawing.PointF() {}
        For i As Integer = 1 To Count()
            tPts(i - 1) = Points(i).PtF
        Next
        Return tPts
    End Function

    Public Sub AssignW(ByVal inW As Double)
        For i As Integer = 1 To Count()
            Points(i).W = inW
        Next
    End Sub

    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        For i As Integer = 1 To Count()
            Points(i).DispTag = inTag
        Next
    End Sub

    Public Sub SetDrawProps(ByVal inProps As sDrawProperties)
        For i As Integer = 1 To Count()
            Points(i).DrawProps = inProps
        Next
    End Sub

#Region "Cleaning"
    ''' <summary>
    ''' Keeps the first of each group of points within inTol (Tol.PointMerge with no argument) and
    ''' drops the later ones; the order of the rest is kept.
    ''' </summary>
    Public Sub RemoveDuplicates(ByVal inTol As Double)
        Dim tCount As Integer = Count()
        For i As Integer = 1 To tCount
            Points(i).Alive = True
        Next
        For i As Integer = 1 To tCount
            If Points(i).Alive Then
                For j As Integer = i + 1 To tCount
                    If Points(j).Alive Then
                        If Points(i).DistanceFromPoint(Points(j)) <= inTol Then Points(j).Alive = False
                    End If
                Next
            End If
        Next
        Purge()
    End Sub

    ''' <summary>
    ''' Drops points that are not finite numbers.
    ''' </summary>
    Public Function RemoveInvalid() As FunctionResponse
        For i As Integer = 1 To Count()
            Points(i).Alive = Points(i).IsValid
        Next
        Purge()
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Keeps only the points whose Alive is set, in order.
    ''' </summary>
    Public Sub Purge()
        Dim tCount As Integer = Count()
        Dim tPts(tCount) As sPoint2D
        Dim tKeep As Integer = 0
        For i As Integer = 1 To tCount
            If Points(i).Alive Then
                tKeep += 1
                tPts(tKeep) = Points(i)
            End If
        Next
        ReDim Preserve tPts(tKeep)
        Points = tPts
    End Sub
#End Region

#Region "Sorting and ordinates"
    ''' <summary>
    ''' Sorts in place by "X", "Y" or "W", ascending unless Descending; equal values keep their order.
    ''' </summary>
    Public Sub SortByCordinate(Optional ByVal inSortBy As String = "X", Optional ByVal Descending As Boolean = False)
        Dim tCount As Integer = Count()
        If tCount < 2 Then Exit Sub
        Dim tKeys(tCount - 1) As Double
        Dim tPts(tCount - 1) As sPoint2D
        For i As Integer = 1 To tCount
            tPts(i - 1) = Points(i)
            Select Case inSortBy
                Case "Y" : tKeys(i - 1) = Points(i).Y
                Case "W" : tKeys(i - 1) = Points(i).W
                Case Else : tKeys(i - 1) = Points(i).X
            End Select
        Next
        ' A stable insertion sort: a point moves down only past strictly greater (or, Descending,
        ' smaller) keys, so ties keep their original order.
        For i As Integer = 1 To tCount - 1
            Dim tKey As Double = tKeys(i)
            Dim tPt As sPoint2D = tPts(i)
            Dim j As Integer = i - 1
            Do While j >= 0
                If Descending Then
                    If tKeys(j) >= tKey Then Exit Do
                Else
                    If tKeys(j) <= tKey Then Exit Do
                End If
                tKeys(j + 1) = tKeys(j)
                tPts(j + 1) = tPts(j)
                j -= 1
            Loop
            tKeys(j + 1) = tKey
            tPts(j + 1) = tPt
        Next
        For i As Integer = 0 To tCount - 1
            Points(i + 1) = tPts(i)
        Next
    End Sub

    ''' <summary>
    ''' The distinct "X", "Y" or "W" values in slots 1..n (slot 0 unused), values within inTol of a
    ''' kept one dropped; sorted ascending when isSort.
    ''' </summary>
    Public Function GetUniqueOrdinates(ByVal inTol As Double, Optional ByVal inOrdinate As String = "X", Optional ByVal isSort As Boolean = True) As Double()
        Dim tCount As Integer = Count()
        Dim tVals(tCount) As Double
        For i As Integer = 1 To tCount
            Select Case inOrdinate
                Case "Y" : tVals(i) = Points(i).Y
                Case "W" : tVals(i) = Points(i).W
                Case Else : tVals(i) = Points(i).X
            End Select
        Next
        If isSort And tCount > 1 Then Array.Sort(tVals, 1, tCount)

        Dim tOut(tCount) As Double
        Dim tKeep As Integer = 0
        For i As Integer = 1 To tCount
            Dim tFound As Boolean = False
            For j As Integer = 1 To tKeep
                If Math.Abs(tOut(j) - tVals(i)) <= inTol Then tFound = True : Exit For
            Next
            If Not tFound Then
                tKeep += 1
                tOut(tKeep) = tVals(i)
            End If
        Next
        ReDim Preserve tOut(tKeep)
        Return tOut
    End Function
#End Region

#Region "Transforms"
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        For i As Integer = 1 To Count()
            Points(i).Move(inDx, inDy)
        Next
    End Sub

    ''' <summary>
    ''' In degrees, as sPoint2D.Rotate.
    ''' </summary>
    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            Points(i).Rotate(inAngle)
        Next
    End Sub

    Public Sub Rotate(ByVal inCx As Double, ByVal inCy As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            Points(i).Rotate(inCx, inCy)
        Next
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        For i As Integer = 1 To Count()
            Points(i).Scale(inDx, inDy)
        Next
    End Sub

    Public Sub FlipAboutX()
        For i As Integer = 1 To Count()
            Points(i).FlipAboutX()
        Next
    End Sub

    ''' <summary>
    ''' With inFlipAsGroup a local axis goes through the middle of the whole set, otherwise each
    ''' point flips on its own (a point has no local frame, so that is the global axis).
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis
        Dim tBnd As New sBounds2D(0)
        Dim tLocal As Boolean = inFlipAsGroup And (inAxis = FlipAxisTypes.LocalX Or inAxis = FlipAxisTypes.LocalY)
        If tLocal Then
            UpdateBounds(tBnd)
            Move(-tBnd.MidX, -tBnd.MidY)
        End If
        For i As Integer = 1 To Count()
            Points(i).FlipAboutAxis(inAxis)
        Next
        If tLocal Then Move(tBnd.MidX, tBnd.MidY)
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine
        For i As Integer = 1 To Count()
            Points(i).FlipAboutLine(inLine)
        Next
    End Sub

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        For i As Integer = 1 To Count()
            Points(i).UpdateBounds(inBound)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Draws the points that are Alive.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        For i As Integer = 1 To Count()
            If Points(i).Alive Then Points(i).Draw2D(inPaper, inViewer)
        Next
        Return True
    End Function

    ''' <summary>
    ''' A Count line, then each point as a Point2DFull node.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        If XMLTag = "" Then XMLTag = "Points2D"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Count", Count(), inTabs + 1)
            For i As Integer = 1 To Count()
                Points(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim tCount As Integer = 0
        Dim tInd As Integer = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Count"
                    tCount = inFile.ValInteger
                    ReDim Points(tCount)
                Case "Point2DFull"
                    tInd += 1
                    If tInd > tCount Then
                        tCount = tInd
                        ReDim Preserve Points(tCount)
                    End If
                    Points(tInd).ReadFromXML(inFile, "/Point2DFull")
                    Points(tInd).Alive = True
                Case inEndTag, "/Points2D"
                    Exit Do
            End Select
        Loop
        If tInd < tCount Then ReDim Preserve Points(tInd)
        Return True
    End Function

#Region "iGraphicEntities2D and IComparable"
    Private Function iGraphicEntities2D_Count() As Integer Implements iGraphicEntities2D.Count
        Return Count()
    End Function

    Private Function iGraphicEntities2D_Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        Return Item(Index)
    End Function

    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        Item(Index) = CType(inVal, sPoint2D)
    End Sub

    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        Points(Index).DrawProps = inProps
    End Sub

    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
    End Sub

    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties
    End Sub

    Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        RemoveDuplicates(cApp.Tol.PointMerge)
        Return FunctionResponse.OK
    End Function

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious
    End Sub

    ''' <summary>
    ''' Scales about the lower-left corner of the bounds and moves it onto the rectangle's corner.
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle
        Dim tBnd As New sBounds2D(0)
        UpdateBounds(tBnd)
        If Not tBnd.IsValid Then Exit Sub
        Dim tSx As Double = 1
        Dim tSy As Double = 1
        If tBnd.Width > 0 Then tSx = inRect.Width / tBnd.Width
        If tBnd.Height > 0 Then tSy = inRect.Height / tBnd.Height
        If inKeepAspect Then
            tSx = Math.Min(tSx, tSy)
            tSy = tSx
        End If
        Move(-tBnd.MinX, -tBnd.MinY)
        Scale(tSx, tSy)
        Move(inRect.X1, inRect.Y1)
    End Sub

    ''' <summary>
    ''' Inside keeps the points in the bounds (edges included), Outside the others, None drops all.
    ''' </summary>
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Select Case inRetain
            Case ClipReturnTypes.Inside, ClipReturnTypes.Outside
                For i As Integer = 1 To Count()
                    Points(i).Alive = (inBounds.CheckPointInside(Points(i)) = (inRetain = ClipReturnTypes.Inside))
                Next
                Purge()
            Case ClipReturnTypes.None
                ReDim Points(0)
        End Select
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Select Case inRetain
            Case ClipReturnTypes.Inside, ClipReturnTypes.Outside
                For i As Integer = 1 To Count()
                    Points(i).Alive = (inPg.CheckPointInside(Points(i)) = (inRetain = ClipReturnTypes.Inside))
                Next
                Purge()
            Case ClipReturnTypes.None
                ReDim Points(0)
        End Select
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        Clip(New sPolygon2D(inRect), inRetain)
    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
        Return FunctionResponse.NotOK
    End Function

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        For i As Integer = 1 To Count()
            If Points(i).Alive Then inGRF.WritePoint2D(Points(i))
        Next
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' PartailMatch when the other list has as many points, each on the point at the same place
    ''' (within Tol.PointMerge); otherwise None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Try
            Dim tPts As sPoints2D = CType(obj, sPoints2D)
            If tPts.Count <> Count() Then Return ObjectCompareResults.None
            For i As Integer = 1 To Count()
                If Not Points(i).CheckOnPoint(tPts.Points(i)) Then Return ObjectCompareResults.None
            Next
            Return ObjectCompareResults.PartailMatch
        Catch ex As Exception
        End Try
        Return ObjectCompareResults.None
    End Function
#End Region

End Structure

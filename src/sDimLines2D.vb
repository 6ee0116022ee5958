Option Compare Text

''' <summary>
''' The dimension lines of a view, held 1-based in DimLines (slot 0 unused); Items is the same
''' array.
''' </summary>
Public Structure sDimLines2D
    Implements iGraphicEntities2D

    ''' <summary>
    ''' Slot 0 is never used, so the upper bound equals the number of dimension lines; Nothing and a
    ''' one-slot array both mean an empty set.
    ''' </summary>
    Public DimLines() As sDimLine2D

    ''' <summary>
    ''' inCount default dimension lines in slots 1 to inCount.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ' ReDim with inCount gives inCount + 1 slots, so slots 1 to inCount hold lines and slot 0
        ' stays unused.
        ReDim DimLines(inCount)
    End Sub

    Public ReadOnly Property Items() As sDimLine2D()
        Get
            ' Callers always get an array, never Nothing, and the empty set is turned into the
            ' one-slot form here.
            If DimLines Is Nothing Then ReDim DimLines(0)
            Return DimLines
        End Get
    End Property

    Public Function Count() As Integer Implements iGraphicEntities2D.Count
        If DimLines Is Nothing Then Return 0
        ' The upper bound is the count because of the unused slot 0, so an array of 4 slots holds
        ' 3 lines.
        Return DimLines.GetUpperBound(0)
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As sDimLine2D
        Get
            ' No range check is made, so index 0 returns the unused slot, and an index above Count
            ' throws.
            Return DimLines(Index)
        End Get
    End Property

    Private Function iGraphicEntities2D_Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        Return DimLines(Index)
    End Function

    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        ' CType throws InvalidCastException when inVal is not an sDimLine2D.
        DimLines(Index) = CType(inVal, sDimLine2D)
    End Sub

    Public Sub Add(ByVal inDim As sDimLine2D)
        Dim tN As Integer = Count() + 1
        ' ReDim Preserve also creates the array when DimLines is Nothing, since Count then gives 0
        ' and tN is 1.
        ReDim Preserve DimLines(tN)
        DimLines(tN) = inDim
    End Sub

    Public Sub Add(ByVal inDims As sDimLines2D)
        ' Lines are appended in the order of inDims, and each one grows the array by one slot.
        For i As Integer = 1 To inDims.Count
            Call Add(inDims.DimLines(i))
        Next
    End Sub

    Public Function Duplicate() As sDimLines2D
        Dim tD As sDimLines2D = Me
        ' Arrays are reference types, so without Clone the copy would share its slots with Me, and
        ' a change to one set would show in the other.
        If DimLines IsNot Nothing Then tD.DimLines = CType(DimLines.Clone, sDimLine2D())
        Return tD
    End Function

    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        For i As Integer = 1 To Count()
            DimLines(i).DispTag = inTag
        Next
    End Sub

    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        DimLines(Index).DrawProps = inProps
    End Sub

    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
        DimLines(Index).TextProps = inProps
    End Sub

    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties
        DimLines(Index).Arrow1 = inAr1
        DimLines(Index).Arrow2 = inAr2
    End Sub

    ''' <summary>
    ''' Drops dimension lines whose ends repeat an earlier one's.
    ''' </summary>
    Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        ' tKeep has as many slots as DimLines, enough for the case where nothing repeats.
        Dim tKeep(Count()) As sDimLine2D
        Dim tN As Integer = 0
        For i As Integer = 1 To Count()
            Dim tDup As Boolean = False
            For k As Integer = 1 To tN
                ' Only lines already kept are compared, so the first of each group of equal lines
                ' stays. For lines A, B and A2 that equal A, the kept lines are A and B, and tN
                ' ends at 2.
                If tKeep(k).CompareTo(DimLines(i)) = 0 Then tDup = True : Exit For
            Next
            If Not tDup Then
                tN += 1
                tKeep(tN) = DimLines(i)
            End If
        Next
        ' This trims tKeep to the kept lines. An empty set leaves the one-slot form, with a count
        ' of 0.
        ReDim Preserve tKeep(tN)
        DimLines = tKeep
        Return FunctionResponse.OK
    End Function

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        For i As Integer = 1 To Count()
            ' Lines that are not Alive are skipped here, but UpdateBounds and the transform
            ' methods still apply to them.
            If DimLines(i).Alive Then DimLines(i).Draw2D(inPaper, inViewer)
        Next
        Return True
    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        For i As Integer = 1 To Count()
            DimLines(i).UpdateBounds(inBound)
        Next
    End Sub

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        For i As Integer = 1 To Count()
            DimLines(i).Move(inDx, inDy)
        Next
    End Sub

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            DimLines(i).Rotate(inAngle)
        Next
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            DimLines(i).Rotate(inCX, inCY)
        Next
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        For i As Integer = 1 To Count()
            DimLines(i).Scale(inDx, inDy)
        Next
    End Sub

    ''' <summary>
    ''' Scales and moves all dimension lines together so their joint bounds fill inRect.
    ''' </summary>
    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle
        If Count() = 0 Then Exit Sub
        ' The joint bounds start from the first line's own bounds, so no default bounds value is
        ' merged in.
        Dim tB As sBounds2D = DimLines(1).GetBounds
        Call UpdateBounds(tB)
        Dim tW As Double = tB.MaxX - tB.MinX, tH As Double = tB.MaxY - tB.MinY
        Dim tSx As Double = 1, tSy As Double = 1
        ' A width or height of zero keeps a factor of 1 on that axis, which avoids dividing by
        ' zero.
        If tW > 0 Then tSx = inRect.Width / tW
        If tH > 0 Then tSy = inRect.Height / tH
        If inKeepAspect Then
            ' The smaller factor is used for both axes. With bounds 4 wide and 2 high and a
            ' rectangle 10 by 4, the factors are 2.5 and 2, so both become 2 and the group ends up
            ' 8 by 4.
            tSx = Math.Min(tSx, tSy) : tSy = tSx
        End If
        ' The group's lower-left corner is moved to the origin first, then the group is scaled,
        ' then it is moved to the rectangle's X1, Y1 corner. This puts the scaled group at that
        ' corner.
        Call Move(-tB.MinX, -tB.MinY)
        Call Scale(tSx, tSy)
        Call Move(inRect.X1, inRect.Y1)
    End Sub

    ''' <summary>
    ''' Each dimension line is flipped on its own; the group flag changes nothing for global axes.
    ''' </summary>
    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis
        For i As Integer = 1 To Count()
            DimLines(i).FlipAboutAxis(inAxis)
        Next
    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine
        ' inFlipAsGroup is not used, and each line is mirrored about inLine by itself.
        For i As Integer = 1 To Count()
            DimLines(i).FlipAboutLine(inLine)
        Next
    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious
        For i As Integer = 1 To Count()
            DimLines(i).CopyCurrentToPrevious(inDx, inDy)
        Next
    End Sub

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        For i As Integer = 1 To Count()
            DimLines(i).Clip(inBounds, inRetain)
        Next
    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        For i As Integer = 1 To Count()
            DimLines(i).Clip(inPg, inRetain)
        Next
    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip
        For i As Integer = 1 To Count()
            DimLines(i).Clip(inRect, inRetain)
        Next
    End Sub

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        For i As Integer = 1 To Count()
            ' Only lines that are Alive are written, while WriteToXML writes every line.
            If DimLines(i).Alive Then DimLines(i).WriteToGraphicFile(inGRF)
        Next
        Return FunctionResponse.OK
    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
        ' This reads nothing and reports None, so the set is left unchanged.
        Return FunctionResponse.None
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        With inFile
            .WriteNodeStart("DimLines2D", inTabs)
            ' ReadFromXML has no case for this Count line and skips it, taking the count from the
            ' DimLine2D nodes instead.
            .WriteValueLine("Count", Count(), inTabs + 1)
            For i As Integer = 1 To Count()
                ' Each item's tag is set before it is written, so the node name matches the
                ' "DimLine2D" case that ReadFromXML looks for. The tag stays changed on the stored
                ' lines.
                DimLines(i).XMLTag = "DimLine2D"
                DimLines(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd("DimLines2D", inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Reads what WriteToXML writes, after the opening tag has been read.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim tN As Integer = 0
        ' Any lines already held are dropped, so reading replaces the set instead of adding to it.
        ReDim DimLines(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DimLine2D"
                    tN += 1
                    ReDim Preserve DimLines(tN)
                    ' Each slot is given a fresh line before reading, so no values carry over from
                    ' an earlier read.
                    DimLines(tN) = New sDimLine2D("", 0, 0, 0, 0)
                    DimLines(tN).ReadFromXML(inFile, "/DimLine2D")
                ' Option Compare Text makes these tag matches case-insensitive. Reading also stops
                ' at the end of the file, and True is returned either way.
                Case inEndTag, "/DimLines2D"
                    Exit Do
            End Select
        Loop
        Return True
    End Function

End Structure

' Holds grid systems in a 1-based array whose slot 0 is unused, and forwards drawing, moving,
' scaling, bounds, graphic-file output and XML to each system in array order. Count is the array's
' upper bound, so every slot from 1 upward counts as a system, including empty ones made by
' New(n). Item returns a boxed copy of a structure, so changes go through SetItem or the GridSys
' array directly. WriteToXML and ReadFromXML round-trip the systems inside a GridSystems2D node.
Imports System.Drawing


Public Structure sGridSystems2D
    Implements iGraphicEntities2D

    ''' <summary>
    ''' Slots 1..Count hold the systems; slot 0 is never read by the loops here.
    ''' </summary>
    Public GridSys() As sGridSystem2D

    ''' <summary>
    ''' Creates inCount default systems that Count reports at once.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ReDim GridSys(inCount)
    End Sub

    ''' <summary>
    ''' A missing array counts as 0; otherwise the upper bound is the count because slot 0 is
    ''' unused.
    ''' </summary>
    Public Function Count() As Integer Implements iGraphicEntities2D.Count
        If GridSys Is Nothing Then Return 0
        Count = GridSys.GetUpperBound(0)
    End Function

    ''' <summary>
    ''' Appends inGS's systems after the existing ones, keeping their order; an empty inGS leaves
    ''' the array size unchanged.
    ''' </summary>
    Public Sub Add(ByVal inGS As sGridSystems2D)
        Dim iCountNow As Integer
        Dim iCount As Integer

        iCountNow = Me.Count
        iCount = inGS.Count

        ReDim Preserve GridSys(iCountNow + iCount)

        For lCount As Integer = 1 To iCount
            GridSys(iCountNow + lCount) = inGS.GridSys(lCount)
        Next lCount

    End Sub

    ''' <summary>
    ''' Gathers the crossing grid lines of every system, in system order, into one list through
    ''' sGridLines2D.Add.
    ''' </summary>
    Public Function GetPlanGridLinesAccrossLine(ByVal inLine As sLine2D) As sGridLines2D
        Dim iCount As Integer

        iCount = Count()
        For lCount As Integer = 1 To iCount
            GetPlanGridLinesAccrossLine.Add(GridSys(lCount).GetPlanGridLinesAccrossLine(inLine))
        Next lCount


    End Function

    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        Dim iCount As Integer

        iCount = Count()
        For lCount As Integer = 1 To iCount
            GridSys(lCount).Draw2D(inPaper, inViewer)
        Next lCount

    End Function

    ''' <summary>
    ''' An index outside 1..Count returns a new empty system instead of failing; in range, the
    ''' system is boxed, so edits to the result do not reach the array.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        If Index <= Count() And Index > 0 Then
            Item = GridSys(Index)
        Else
            Item = New sGridSystem2D
        End If

    End Function

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        Dim lCount As Integer

        ' GridSys(lCount) is an array element, so Move changes the stored system in place.
        For lCount = 1 To Count()
            Me.GridSys(lCount).Move(inDx, inDy)
        Next
    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile

    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate

    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntities2D.Rotate

    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        Dim lCount As Integer

        For lCount = 1 To Count()
            Me.GridSys(lCount).Scale(inDx, inDy)
        Next
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle

    End Sub

    ''' <summary>
    ''' No range check: an index above Count raises IndexOutOfRangeException.
    ''' </summary>
    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        GridSys(Index).DrawProperties = inProps
    End Sub

    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
        GridSys(Index).TextProperties = inProps
    End Sub

    ''' <summary>
    ''' Reports OK without changing the array.
    ''' </summary>
    Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        RemoveDuplicates = FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Each system merges its own box into inBound; systems with no grid lines leave it unchanged.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        Dim iCount As Integer

        iCount = Me.Count
        For lCount As Integer = 1 To iCount
            GridSys(lCount).UpdateBounds(inBound)
        Next lCount

    End Sub

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile
        Dim iCount As Integer

        iCount = Me.Count
        For lCount As Integer = 1 To iCount
            GridSys(lCount).WriteToGraphicFile(inGRF)
        Next lCount

    End Function

    ''' <summary>
    ''' Each system writes its own node, named by its XMLTag or GridSystem2D when that is empty.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        Dim iCount As Integer

        inFile.WriteNodeStart("GridSystems2D", inTabs)

        iCount = Me.Count
        For lCount As Integer = 1 To iCount
            GridSys(lCount).WriteToXML(inFile, inTabs + 1)
        Next lCount

        inFile.WriteNodeEnd("GridSystems2D", inTabs)

    End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes: each GridSystem2D node is added as a new system.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim iCount As Integer = 0
        ' Any existing systems are dropped before reading.
        ReDim GridSys(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "GridSystem2D"
                    ' Each system starts as an empty orthogonal system with scale 1, and its
                    ' ReadFromXML then overwrites the stored fields.
                    Dim oGS As New sGridSystem2D(New sGridLines2D(0), New sMargins2D, GridSystemTypes.Ortho, 1)
                    oGS.ReadFromXML(inFile, "/GridSystem2D")
                    iCount += 1
                    ReDim Preserve GridSys(iCount)
                    GridSys(iCount) = oGS
                ' Reading stops at the caller's end tag or at the collection's own closing tag,
                ' whichever comes first.
                Case inEndTag, "/GridSystems2D"
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        For lCount As Integer = 1 To Count()
            GridSys(lCount).DisplayTag = inTag
        Next lCount
    End Sub

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine

    End Sub

    ''' <summary>
    ''' inVal must hold an sGridSystem2D, because it is unboxed into the array.
    ''' </summary>
    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        GridSys(Index) = inVal
    End Sub


    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious

    End Sub

    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties

    End Sub


End Structure

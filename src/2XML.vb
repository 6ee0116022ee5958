' Reads a simple line-based XML format into nested structures, compares two such trees, and keeps
' a history of model versions as a list of differences. sXMLRoot opens a file through cXMLFile and
' passes each nested start line to sXMLNode. Each sXMLNode constructor reads lines up to its own
' end line, so the nesting of the file follows the recursion; value pairs go to sXMLTagVals and
' attribute lines to sXMLTagAttrs. FindTotalChange at each level builds a tree that holds only
' deleted, new or modified entries, and WriteToXML writes any tree back with one more tab per
' level. The lists keep their items at indexes 1 to Count and leave slot 0 empty, and Option
' Compare Text makes every tag and value comparison here case-insensitive.
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Name/value pairs of one element, stored at indexes 1 to Count. RevCode holds the result of the
''' last Compare.
''' </summary>
Public Structure sXMLTagVals
    Public Items() As sXMLTagVal
    Public RevCode As RevisionCodes

    ''' <summary>
    ''' New(n) creates slots 0 to n, which gives n usable items. New(0) is therefore an empty list
    ''' whose Count is 0.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    ''' <summary>
    ''' Returns the upper bound, which equals the item count because slot 0 never holds data. On a
    ''' list that was never filled, it allocates slot 0 and returns 0.
    ''' </summary>
    Public Function Count() As Integer
        If Items Is Nothing Then ReDim Items(0)
        Count = Items.GetUpperBound(0)
    End Function

    Public Sub AddNew(ByVal inTag As String, ByVal inVal As String)
        Dim aNode As sXMLTagVal
        aNode.Tag = inTag
        aNode.Value = inVal
        Add(aNode)
    End Sub

    Public Sub Add(ByVal inItem As sXMLTagVal)
        ' The first Add allocates the unused slot 0, so the first item lands at index 1.
        If Items Is Nothing Then ReDim Items(0)
        Dim aIndex As Integer = Items.GetUpperBound(0) + 1
        ReDim Preserve Items(aIndex)
        Items(aIndex) = inItem
    End Sub

    ''' <summary>
    ''' Appends the incoming items after the existing ones. For example, 2 existing items plus 3
    ''' incoming ones resize the array to upper bound 5 and copy incoming items 1 to 3 into slots 3
    ''' to 5.
    ''' </summary>
    Public Sub Add(ByVal inItems As sXMLTagVals)
        Dim aCount = inItems.Count
        Dim aIndex As Integer = Count()
        ReDim Preserve Items(aIndex + aCount)
        Dim i As Integer
        For i = 1 To aCount
            Items(aIndex + i) = inItems.Items(i)
        Next
    End Sub

    ''' <summary>
    ''' Compares by position. The result is Modified when the counts differ or when the pair at the
    ''' same index has a different tag or value, so the same pairs in a different order count as
    ''' Modified. When everything matches, RevCode is not reset and the prior value is returned.
    ''' </summary>
    Public Function Compare(ByVal inVals As sXMLTagVals) As RevisionCodes
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        If a = b Then
            Dim i As Integer
            For i = 1 To a
                If Items(i).Tag = inVals.Items(i).Tag Then
                    If Items(i).Value <> inVals.Items(i).Value Then
                        Me.RevCode = RevisionCodes.Modified
                        Exit For
                    End If
                Else
                    Me.RevCode = RevisionCodes.Modified
                    Exit For
                End If
            Next
        Else
            Me.RevCode = RevisionCodes.Modified
        End If
        Return Me.RevCode
    End Function

    ''' <summary>
    ''' Diffs against the newer set inVals in three steps. Own tags missing from inVals become
    ''' Deleted, inVals tags missing here become NewItem (Subtract is called on inVals, which swaps
    ''' the direction), and shared tags with different values become Modified using the inVals copy.
    ''' For example, Me {A=1,B=2} and inVals {B=3,C=4} give A Deleted, C NewItem and B=3 Modified.
    ''' </summary>
    Public Function FindTotalChange(ByVal inVals As sXMLTagVals) As sXMLTagVals
        FindTotalChange = New sXMLTagVals(0)
        FindTotalChange.Add(Subtract(inVals, RevisionCodes.Deleted))
        FindTotalChange.Add(inVals.Subtract(Me, RevisionCodes.NewItem))
        FindTotalChange.Add(FindModified(inVals))
    End Function

    ''' <summary>
    ''' Returns copies of the own items whose tag appears nowhere in inVals, each stamped with
    ''' inRevCode; values are ignored. The result is presized to Count so every unmatched item fits,
    ''' then trimmed to the number found, which is 0 (an empty list) when all tags match.
    ''' </summary>
    Public Function Subtract(ByVal inVals As sXMLTagVals, ByVal inRevCode As RevisionCodes) As sXMLTagVals
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount As Integer
        Subtract = New sXMLTagVals(a)
        aCount = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            Dim j As Integer
            For j = 1 To b
                If Items(i).Tag = inVals.Items(j).Tag Then
                    aFound = True
                    Exit For
                End If
            Next
            If aFound = False Then
                aCount += 1
                Subtract.Items(aCount) = Items(i)
                Subtract.Items(aCount).RevCode = inRevCode
            End If
        Next
        ReDim Preserve Subtract.Items(aCount)
    End Function

    ''' <summary>
    ''' For each own item, only the first inVals item with the same tag is checked. An equal value
    ''' skips the item; a different value keeps a copy of the inVals item marked Modified. Tags
    ''' absent from inVals are left to Subtract.
    ''' </summary>
    Public Function FindModified(ByVal inVals As sXMLTagVals) As sXMLTagVals
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount, aIndex As Integer
        FindModified = New sXMLTagVals(a)
        aCount = 0
        aIndex = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            aIndex = 0
            Dim j As Integer
            For j = 1 To b
                If Items(i).Tag = inVals.Items(j).Tag Then
                    If Items(i).Value = inVals.Items(j).Value Then
                        Exit For
                    Else
                        aFound = True
                        aIndex = j
                        Exit For
                    End If
                End If
            Next
            If aFound = True Then
                aCount += 1
                FindModified.Items(aCount) = inVals.Items(aIndex)
                FindModified.Items(aCount).RevCode = RevisionCodes.Modified
            End If
        Next
        ReDim Preserve FindModified.Items(aCount)
    End Function

    ''' <summary>
    ''' Writes each pair as a value line at the same indent, in index order.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer
        Dim a As Integer = Count()
        For i = 1 To a
            Items(i).WriteToXML(inFile, inTabs)
        Next
    End Function

End Structure

''' <summary>
''' One tag with its text value. RevCode is set only on the copies made by Subtract and
''' FindModified.
''' </summary>
Public Structure sXMLTagVal
    Public Tag As String
    Public Value As String
    Public RevCode As RevisionCodes

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteValueLine(Tag, Value, inTabs)
    End Function

End Structure

''' <summary>
''' One tag whose attribute text is kept as a single unparsed string and written back through
''' WriteAttributeLine.
''' </summary>
Public Structure sXMLTagAttr
    Public Tag As String
    Public Attrs As String
    Public RevCode As RevisionCodes

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteAttributeLine(Tag, inTabs, Attrs)
    End Function

End Structure

''' <summary>
''' Works the same way as sXMLTagVals but for attribute lines, comparing Attrs text where that list
''' compares Value. The 1-based layout, the positional Compare and the Deleted/NewItem/Modified diff
''' all apply unchanged.
''' </summary>
Public Structure sXMLTagAttrs
    Public Items() As sXMLTagAttr
    Public RevCode As RevisionCodes

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing Then ReDim Items(0)
        Count = Items.GetUpperBound(0)
    End Function

    Public Sub AddNew(ByVal inTag As String, ByVal inVal As String)
        Dim aNode As sXMLTagAttr
        aNode.Tag = inTag
        aNode.Attrs = inVal
        Add(aNode)
    End Sub

    Public Sub Add(ByVal inItem As sXMLTagAttr)
        If Items Is Nothing Then ReDim Items(0)
        Dim aIndex As Integer = Items.GetUpperBound(0) + 1
        ReDim Preserve Items(aIndex)
        Items(aIndex) = inItem
    End Sub

    Public Sub Add(ByVal inItems As sXMLTagAttrs)
        Dim aCount = inItems.Count
        Dim aIndex As Integer = Count()
        ReDim Preserve Items(aIndex + aCount)
        Dim i As Integer
        For i = 1 To aCount
            Items(aIndex + i) = inItems.Items(i)
        Next
    End Sub

    Public Function Compare(ByVal inVals As sXMLTagAttrs) As RevisionCodes
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        If a = b Then
            Dim i As Integer
            For i = 1 To a
                If Items(i).Tag = inVals.Items(i).Tag Then
                    If Items(i).Attrs <> inVals.Items(i).Attrs Then
                        Me.RevCode = RevisionCodes.Modified
                        Exit For
                    End If
                Else
                    Me.RevCode = RevisionCodes.Modified
                    Exit For
                End If
            Next
        Else
            Me.RevCode = RevisionCodes.Modified
        End If
        Return Me.RevCode
    End Function

    Public Function FindTotalChange(ByVal inVals As sXMLTagAttrs) As sXMLTagAttrs
        FindTotalChange = New sXMLTagAttrs(0)
        FindTotalChange.Add(Subtract(inVals, RevisionCodes.Deleted))
        FindTotalChange.Add(inVals.Subtract(Me, RevisionCodes.NewItem))
        FindTotalChange.Add(FindModified(inVals))
    End Function

    Public Function Subtract(ByVal inVals As sXMLTagAttrs, ByVal inRevCode As RevisionCodes) As sXMLTagAttrs
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount As Integer
        Subtract = New sXMLTagAttrs(a)
        aCount = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            Dim j As Integer
            For j = 1 To b
                If Items(i).Tag = inVals.Items(j).Tag Then
                    aFound = True
                    Exit For
                End If
            Next
            If aFound = False Then
                aCount += 1
                Subtract.Items(aCount) = Items(i)
                Subtract.Items(aCount).RevCode = inRevCode
            End If
        Next
        ReDim Preserve Subtract.Items(aCount)
    End Function

    Public Function FindModified(ByVal inVals As sXMLTagAttrs) As sXMLTagAttrs
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount, aIndex As Integer
        FindModified = New sXMLTagAttrs(a)
        aCount = 0
        aIndex = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            aIndex = 0
            Dim j As Integer
            For j = 1 To b
                If Items(i).Tag = inVals.Items(j).Tag Then
                    If Items(i).Attrs = inVals.Items(j).Attrs Then
                        Exit For
                    Else
                        aFound = True
                        aIndex = j
                        Exit For
                    End If
                End If
            Next
            If aFound = True Then
                aCount += 1
                FindModified.Items(aCount) = inVals.Items(aIndex)
                FindModified.Items(aCount).RevCode = RevisionCodes.Modified
            End If
        Next
        ReDim Preserve FindModified.Items(aCount)
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer
        Dim a As Integer = Count()
        For i = 1 To a
            Items(i).WriteToXML(inFile, inTabs)
        Next
    End Function

End Structure

''' <summary>
''' One nested element: its value pairs, attribute lines and child elements, plus NodeID and
''' SubNodeCeiling, which are kept outside Vals.
''' </summary>
Public Structure sXMLNode
    Public NodeID As Integer
    Public XMLTag As String
    Public Vals As sXMLTagVals
    Public Attrs As sXMLTagAttrs
    Public Nodes As sXMLNodes
    Public RevCode As RevisionCodes
    ''' <summary>
    ''' The highest NodeID given to a direct child so far; AssignNodeIDs continues counting from it.
    ''' </summary>
    Public SubNodeCeiling As Integer

    ''' <summary>
    ''' The caller must already have read this node's start line. The constructor then reads from
    ''' the shared cXMLFile position until its own end line. A child start line calls Nodes.AddNew,
    ''' which builds the child from the same reader. The child consumes lines through its own end
    ''' line, so this loop resumes after the child. Line types not listed here are skipped.
    ''' </summary>
    Public Sub New(ByVal inXML As cXMLFile, ByVal inTag As String)
        XMLTag = inTag
        Do Until inXML.EOF
            inXML.ReadNextLine()
            Select Case inXML.GetLineType
                Case XMLLineTypes.NodeStart
                    Nodes.AddNew(inXML, inXML.TagText)
                Case XMLLineTypes.ValPair
                    Select Case inXML.TagText
                        ' These two pairs are stored in fields rather than Vals, so WriteToXML
                        ' writes each of them once, on its own line.
                        Case "SubNodeCeiling"
                            SubNodeCeiling = inXML.ValInteger
                        Case "NodeID"
                            NodeID = inXML.ValInteger
                        Case Else
                            Vals.AddNew(inXML.TagText, inXML.ValString)
                    End Select
                Case XMLLineTypes.Attributes
                    Attrs.AddNew(inXML.TagText, inXML.ValString)
                Case XMLLineTypes.NodeEnd
                    Exit Do
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Numbers children that still have NodeID 0, counting up from SubNodeCeiling, and recurses
    ''' only into those children, so each parent numbers its own children. For example, ceiling 3
    ''' and child IDs 0, 2, 0 become 4, 2, 5 with ceiling 5, and the subtree under ID 2 is not
    ''' visited. The calls act on the array elements in place, so the changes stay in Nodes.Items.
    ''' </summary>
    Public Function AssignNodeIDs() As FunctionResponse
        Dim i As Integer
        Dim a As Integer = Nodes.Count
        For i = 1 To a
            If Nodes.Items(i).NodeID = 0 Then
                SubNodeCeiling += 1
                Nodes.Items(i).NodeID = SubNodeCeiling
                Nodes.Items(i).AssignNodeIDs()
            End If
        Next
    End Function

    ''' <summary>
    ''' Checks value pairs, then attributes, then children, and stops at the first Modified. If none
    ''' differs, the result is what Nodes.Compare reports, which is None rather than UnChanged.
    ''' </summary>
    Public Function Compare(ByVal inNode As sXMLNode) As RevisionCodes
        RevCode = RevisionCodes.UnChanged
        RevCode = Vals.Compare(inNode.Vals)
        If Me.RevCode = RevisionCodes.Modified Then
            Return Me.RevCode
        End If
        RevCode = Attrs.Compare(inNode.Attrs)
        If Me.RevCode = RevisionCodes.Modified Then
            Return Me.RevCode
        End If
        RevCode = Nodes.Compare(inNode.Nodes)
        If Me.RevCode = RevisionCodes.Modified Then
            Return Me.RevCode
        End If
        Compare = Me.RevCode
    End Function

    ''' <summary>
    ''' Builds a node that keeps this node's ID and tag but holds only what changed against the
    ''' newer inNode. Its child list carries modified children only, because
    ''' sXMLNodes.FindTotalChange reports no added or removed nodes. RevCode is UnChanged exactly
    ''' when all three diff lists are empty, and sXMLNodes relies on that to tell matching pairs
    ''' apart.
    ''' </summary>
    Public Function FindTotalChange(ByVal inNode As sXMLNode) As sXMLNode
        FindTotalChange = New sXMLNode
        FindTotalChange.NodeID = NodeID
        FindTotalChange.XMLTag = XMLTag
        FindTotalChange.Vals = Vals.FindTotalChange(inNode.Vals)
        FindTotalChange.Attrs = Attrs.FindTotalChange(inNode.Attrs)
        FindTotalChange.Nodes = Nodes.FindTotalChange(inNode.Nodes)
        Dim a As Integer = FindTotalChange.Vals.Count + _
                           FindTotalChange.Attrs.Count + _
                           FindTotalChange.Nodes.Count()
        If a = 0 Then
            FindTotalChange.RevCode = RevisionCodes.UnChanged
        Else
            FindTotalChange.RevCode = RevisionCodes.Modified
        End If
    End Function

    ''' <summary>
    ''' Writes the start line, then SubNodeCeiling (only when positive), NodeID, pairs, attributes
    ''' and children one tab deeper, then the end line, which matches what the constructor reads.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteNodeStart(XMLTag, inTabs)
        If SubNodeCeiling > 0 Then inFile.WriteValueLine("SubNodeCeiling", SubNodeCeiling, inTabs + 1)
        inFile.WriteValueLine("NodeID", NodeID, inTabs + 1)
        Vals.WriteToXML(inFile, inTabs + 1)
        Attrs.WriteToXML(inFile, inTabs + 1)
        Nodes.WriteToXML(inFile, inTabs + 1)
        inFile.WriteNodeEnd(XMLTag, inTabs)
    End Function
End Structure

''' <summary>
''' A list of child nodes with the same 1-based layout. Unlike the other lists, Count returns 0 on
''' an empty list without allocating.
''' </summary>
Public Structure sXMLNodes
    Public RevCode As RevisionCodes
    Public Items() As sXMLNode

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        Count = Items.GetUpperBound(0)
    End Function

    Public Sub AddNew(ByVal inXML As cXMLFile, ByVal inTag As String)
        Dim aNode As New sXMLNode(inXML, inTag)
        Add(aNode)
    End Sub

    Public Sub Add(ByVal inItem As sXMLNode)
        If Items Is Nothing Then ReDim Items(0)
        Dim aIndex As Integer = Items.GetUpperBound(0) + 1
        ReDim Preserve Items(aIndex)
        Items(aIndex) = inItem
    End Sub

    Public Sub Add(ByVal inItems As sXMLNodes)
        Dim aCount = inItems.Count()
        Dim aIndex As Integer = Count()
        ReDim Preserve Items(aIndex + aCount)
        Dim i As Integer
        For i = 1 To aCount
            Items(aIndex + i) = inItems.Items(i)
        Next
    End Sub

    ''' <summary>
    ''' Only modified children reach this diff; a node present on just one side is not added.
    ''' </summary>
    Public Function FindTotalChange(ByVal inVals As sXMLNodes) As sXMLNodes
        FindTotalChange = New sXMLNodes(0)
        FindTotalChange.Add(FindModified(inVals))
    End Function

    ''' <summary>
    ''' Keeps own nodes that have no partner in inVals, where a partner is a node with the same tag
    ''' whose full diff is UnChanged, and stamps each kept copy with inRevCode. Every tag match runs
    ''' a recursive FindTotalChange, so the cost grows with the size of both trees.
    ''' </summary>
    Public Function Subtract(ByVal inVals As sXMLNodes, _
                             ByVal inRevCode As RevisionCodes) As sXMLNodes
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount As Integer
        Subtract = New sXMLNodes(a)
        aCount = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            Dim j As Integer
            Dim aTest As sXMLNode
            For j = 1 To b
                If Me.Items(i).XMLTag = inVals.Items(j).XMLTag Then
                    aTest = Me.Items(i).FindTotalChange(inVals.Items(j))
                    If aTest.RevCode = RevisionCodes.UnChanged Then
                        aFound = True
                        Exit For
                    End If
                End If
            Next
            If aFound = False Then
                aCount += 1
                Subtract.Items(aCount) = Items(i)
                Subtract.Items(aCount).RevCode = inRevCode
            End If
        Next
        ReDim Preserve Subtract.Items(aCount)
    End Function

    ''' <summary>
    ''' Compares by position. The result is Modified when the child counts differ or when any child
    ''' compares Modified against the child at the same index; otherwise it is None.
    ''' </summary>
    Public Function Compare(ByVal inVals As sXMLNodes) As RevisionCodes
        Dim aCount As Integer = Count()
        Dim b As Integer = inVals.Count
        RevCode = RevisionCodes.None
        If aCount = b Then
            Dim i As Integer
            For i = 1 To aCount
                If Items(i).Compare(inVals.Items(i)) = RevisionCodes.Modified Then
                    RevCode = RevisionCodes.Modified
                    Exit For
                End If
            Next
        Else
            RevCode = RevisionCodes.Modified
        End If
        Return RevCode
    End Function

    ''' <summary>
    ''' Pairs each own child with the first inVals child that has the same tag. If their diff is not
    ''' UnChanged, the stored item is that diff node, holding only changed content rather than the
    ''' full child, marked Modified. Children whose tag is absent from inVals are not reported.
    ''' </summary>
    Public Function FindModified(ByVal inVals As sXMLNodes) As sXMLNodes
        Dim a As Integer = Count()
        Dim b As Integer = inVals.Count
        Dim aCount As Integer
        FindModified = New sXMLNodes(a)
        aCount = 0
        Dim i As Integer
        For i = 1 To a
            Dim aFound As Boolean = False
            Dim j As Integer
            Dim aTest As sXMLNode
            For j = 1 To b
                If Me.Items(i).XMLTag = inVals.Items(j).XMLTag Then
                    aTest = Me.Items(i).FindTotalChange(inVals.Items(j))
                    If aTest.RevCode = RevisionCodes.UnChanged Then
                        Exit For
                    Else
                        aFound = True
                        Exit For
                    End If
                End If
            Next
            If aFound = True Then
                aCount += 1
                FindModified.Items(aCount) = aTest
                FindModified.Items(aCount).RevCode = RevisionCodes.Modified
            End If
        Next
        ReDim Preserve FindModified.Items(aCount)
    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer
        Dim a As Integer = Count()
        For i = 1 To a
            Items(i).WriteToXML(inFile, inTabs)
        Next
    End Function

End Structure

''' <summary>
''' The top of a tree read from a file. It has the fields of sXMLNode without NodeID; IDName is only
''' copied across by FindTotalChange in this code.
''' </summary>
Public Structure sXMLRoot
    Public IDName As String
    Public XMLTag As String
    Public Vals As sXMLTagVals
    Public Attrs As sXMLTagAttrs
    Public Nodes As sXMLNodes
    Public RevCode As RevisionCodes
    Public SubNodeCeiling As Integer

    ''' <summary>
    ''' Scans for a line whose tag equals inStartTag, then reads its body the way sXMLNode does,
    ''' except that every value pair, SubNodeCeiling included, goes into Vals. The outer loop keeps
    ''' reading to end of file, so a later line with the same tag starts another body that is
    ''' appended to the same root.
    ''' </summary>
    Public Sub New(ByVal inFileName As String, ByVal inStartTag As String)
        Dim aXMLFile As cXMLFile = New cXMLFile(inFileName, OpenMode.Input)
        XMLTag = inStartTag
        Do Until aXMLFile.EOF
            aXMLFile.ReadNextLine()
            If aXMLFile.TagText = inStartTag Then
                Do Until aXMLFile.EOF
                    aXMLFile.ReadNextLine()
                    Select Case aXMLFile.GetLineType
                        Case XMLLineTypes.NodeStart
                            Nodes.AddNew(aXMLFile, aXMLFile.TagText)
                        Case XMLLineTypes.ValPair
                            Vals.AddNew(aXMLFile.TagText, aXMLFile.ValString)
                        Case XMLLineTypes.Attributes
                            Attrs.AddNew(aXMLFile.TagText, aXMLFile.ValString)
                        Case XMLLineTypes.NodeEnd
                            Exit Do
                    End Select
                Loop
            End If
        Loop
        aXMLFile.CloseFile()
    End Sub

    ''' <summary>
    ''' Applies the same per-parent numbering as sXMLNode.AssignNodeIDs to the top-level children.
    ''' </summary>
    Public Function AssignNodeIDs() As FunctionResponse
        Dim i As Integer
        Dim a As Integer = Nodes.Count
        For i = 1 To a
            If Nodes.Items(i).NodeID = 0 Then
                SubNodeCeiling += 1
                Nodes.Items(i).NodeID = SubNodeCeiling
                Nodes.Items(i).AssignNodeIDs()
            End If
        Next
    End Function

    ''' <summary>
    ''' Only child nodes are considered; Vals and Attrs take no part. The result is Modified when
    ''' the counts differ or Nodes.Compare flags Modified; otherwise the RevCode already stored is
    ''' returned.
    ''' </summary>
    Public Function Compare(ByVal inNode As sXMLRoot) As RevisionCodes
        Dim a As Integer = Nodes.Count
        Dim b As Integer = inNode.Nodes.Count
        If a = b Then
            Nodes.Compare(inNode.Nodes)
            Dim i As Integer
            For i = 1 To a
                If Nodes.RevCode = RevisionCodes.Modified Then
                    Me.RevCode = RevisionCodes.Modified
                    Exit For
                End If
            Next
            Return Me.RevCode
        End If
        Return RevisionCodes.Modified
    End Function

    ''' <summary>
    ''' Applies the same diff as sXMLNode.FindTotalChange at the top level, and the result is meant
    ''' to be written with WriteToXMLFile.
    ''' </summary>
    Public Function FindTotalChange(ByVal inNode As sXMLRoot) As sXMLRoot
        FindTotalChange = New sXMLRoot
        FindTotalChange.IDName = IDName
        FindTotalChange.XMLTag = XMLTag
        FindTotalChange.Vals = Vals.FindTotalChange(inNode.Vals)
        FindTotalChange.Attrs = Attrs.FindTotalChange(inNode.Attrs)
        FindTotalChange.Nodes = Nodes.FindTotalChange(inNode.Nodes)
        Dim a As Integer = FindTotalChange.Vals.Count + _
                           FindTotalChange.Attrs.Count + _
                           FindTotalChange.Nodes.Count()
        If a = 0 Then
            FindTotalChange.RevCode = RevisionCodes.UnChanged
        Else
            FindTotalChange.RevCode = RevisionCodes.Modified
        End If
    End Function

    ''' <summary>
    ''' Creates or overwrites inFileName, writes the tree from indent 0 in the order sXMLNode uses,
    ''' then closes the file.
    ''' </summary>
    Public Function WriteToXMLFile(ByVal inFileName As String) As FunctionResponse
        Dim aXMLFile As cXMLFile = New cXMLFile(inFileName, OpenMode.Output)
        Dim i As Integer = 0
        aXMLFile.WriteNodeStart(XMLTag, i)
        aXMLFile.WriteValueLine("SubNodeCeiling", SubNodeCeiling, i + 1)
        Vals.WriteToXML(aXMLFile, i + 1)
        Attrs.WriteToXML(aXMLFile, i + 1)
        Nodes.WriteToXML(aXMLFile, i + 1)
        aXMLFile.WriteNodeEnd(XMLTag, i)
        aXMLFile.CloseFile()
    End Function

End Structure

''' <summary>
''' A change history kept in a random-access file: the latest full model text, followed by one diff
''' text per update.
''' </summary>
Public Structure sXMLChange
    Public BaseModel As String
    Public ChangeCount As Integer
    Public Changes() As String

    ''' <summary>
    ''' Reads the history, diffs the stored model against inNewFile, appends that diff, makes
    ''' inNewFile's text the new base and rewrites the whole history. The write at the end must keep
    ''' the read order used here: base text, then count, then Changes 1 to count.
    ''' </summary>
    Public Function UppdateChangeFile(ByVal inChangeFile As String, ByVal inNewFile As String) As FunctionResponse
        Dim i, j As Integer
        Dim aTempModel As String
        Dim aFile As Integer = FreeFile()
        Dim aChangeCount As Integer = 0
        Dim aBaseRead As Boolean = False
        Try
            ' Each record holds up to Short.MaxValue bytes, and False stores strings with their
            ' length instead of a fixed width. Any failure here, such as a missing file on first
            ' use, goes to Catch and leaves aBaseRead False.
            FileOpen(aFile, inChangeFile, OpenMode.Random, , , Short.MaxValue)
            FileGet(aFile, BaseModel, , False)
            FileGet(aFile, aChangeCount)
            ReDim Changes(aChangeCount)
            For i = 1 To aChangeCount
                FileGet(aFile, Changes(i), , False)
            Next
            FileClose(aFile)
            aBaseRead = True
        Catch ex As Exception
            ' FileClose with no argument closes every file opened through FileOpen, so aFile is
            ' closed whichever step failed.
            FileClose()
        End Try
        If aBaseRead = True Then
            ' The stored model is written to a temp file because the sXMLRoot constructor takes a
            ' file name. Both versions are then parsed under the same fixed start tag.
            Dim aOldFile As String = cApp.TempPath + "\TempXML1.tmp"
            Dim aNew As String
            Dim bFile As Integer = FreeFile()
            FileOpen(bFile, aOldFile, OpenMode.Output)
            Write(bFile, BaseModel)
            FileClose(bFile)
            aNew = inNewFile
            Dim aOldRoot As New sXMLRoot(aOldFile, "ETABSDetailingModel")
            Dim aNewRoot As New sXMLRoot(aNew, "ETABSDetailingModel")
            ' The old root is diffed against the new one, so Deleted and NewItem are relative to
            ' the newer file. The diff goes to a second temp file, and that file's text becomes
            ' the change entry.
            Dim aCompRoot As sXMLRoot = aOldRoot.FindTotalChange(aNewRoot)
            Dim aChangeFile As String = cApp.TempPath + "\TempXML2.tmp"
            Call aCompRoot.WriteToXMLFile(aChangeFile)
            Dim aTextFile As New cXMLFile(aChangeFile, OpenMode.Input)
            aTempModel = aTextFile.ToString()
            aTextFile.CloseFile()
        Else
            ' Without a readable history there is nothing to diff, so the entry is a single space.
            ' For example, a first call on a missing file sets Changes(1) to a space, makes the
            ' new file's text the base, and stores count 1.
            aTempModel = " "
        End If
        aChangeCount += 1
        ReDim Preserve Changes(aChangeCount)
        Changes(aChangeCount) = aTempModel
        Dim aTextNew As New cXMLFile(inNewFile, OpenMode.Input)
        aTempModel = aTextNew.ToString()
        aTextNew.CloseFile()
        ' If the new file reads back empty, the previous base is kept, although the change entry
        ' has already been appended.
        If aTempModel <> "" Then
            BaseModel = aTempModel
        End If
        ' Reopens the same file in Random mode and writes records from the first one, in the read
        ' order, with the updated count.
        Dim bFile1 As Integer = FreeFile()
        FileOpen(bFile1, inChangeFile, OpenMode.Random, , , Short.MaxValue)
        FilePut(bFile1, BaseModel, , False)
        FilePut(bFile1, aChangeCount)
        For j = 1 To aChangeCount
            FilePut(bFile1, Changes(j), , False)
        Next
        FileClose(bFile1)
    End Function
End Structure

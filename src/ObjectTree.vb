Option Compare Text
Option Explicit On 
Option Strict On
''' <summary>
''' Entries added through Add are cTreeNodes, while child trees read from XML are stored in Nodes
''' instead, so the two lists hold different types.
''' </summary>
Public Class cObjectTree
    Inherits cBaseCollection
    'this class will be designed to keep objects in a tree structure, so these objects are basically collections of other objects,
    'be carefull ,this class inherits from cbasecollection so it is a collecion object itself, and has all neccessary properties,
    'since each object which is added to this list is of type cObjectTree , in add method only one parameter of object type is present
    Private myNodes As New cTreeNodes
    Private myImages As New cGrEntImages
    Private myClassCat, myDesc As String
    Public Property ClassCategory() As String
        Get
            Return myClassCat
        End Get
        Set(ByVal Value As String)
            myClassCat = Value
        End Set
    End Property
    Public Property Nodes() As cTreeNodes
        Get
            Return myNodes
        End Get
        Set(ByVal Value As cTreeNodes)
            myNodes = Value
        End Set
    End Property
    Public Property Images() As cGrEntImages
        Get
            Return myImages
        End Get
        Set(ByVal Value As cGrEntImages)
            myImages = Value
        End Set
    End Property
    Public Function Add(ByVal inObj As cTreeNodes, Optional ByVal inKey As String = "") As cTreeNodes
        If inKey = "" Then
            inKey = inObj.IDName
        End If
        List.Add(inObj)
        ' An unnamed entry is named after the count once it is in the list, so the third entry
        ' added gets "3"; the name follows the count, not a stored counter.
        If inObj.IDName = "" Then
            inObj.IDName = CStr(List.Count)
        End If
        Return inObj
    End Function
    Public Shadows Sub Remove(ByVal Index As Integer)
        ' An out-of-range index is ignored without error.
        If Index > Count - 1 Or Index < 0 Then
            Exit Sub
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cTreeNodes
        Get
            ' Throws if the stored entry is not a cTreeNodes.
            Item = CType(List.Item(Index), cTreeNodes)
        End Get
    End Property
    ''' <summary>
    ''' Reads lines until EOF, inEndTag or "/Root"; unlisted tags are skipped, and Option Compare
    ''' Text makes tag matching case-insensitive.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim inImg As cGrEntImage
        Dim inTree As cObjectTree
        While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName"
                    IDName = inFile.ValString
                Case "Caption"
                    Caption = inFile.ValString
                Case "Alive"
                    ' CBool throws on text that is neither a boolean nor a number.
                    Alive = CBool(inFile.ValString)
                ' The tag must be spelled as in the files, "Discription" included.
                Case "Discription"
                    Description = inFile.ValString
                Case "ClassCategory"
                    ClassCategory = inFile.ValString
                Case "ClassName"
                    ClassName = inFile.ValString
                Case "Image"
                    inImg = New cGrEntImage
                    inImg.FileName = inFile.ValString
                    myImages.Add(inImg, "")
                Case "Child"
                    ' Read Nodes
                    inTree = New cObjectTree
                    ' The nested read consumes lines up to "/Child", so this loop resumes after
                    ' the child's block.
                    inTree.ReadFromXML(inFile, "/Child")
                    myNodes.Add(inTree, "")
                Case inEndTag
                    ReadFromXML = True
                    Exit While
                ' This tag ends the read even when another end tag was requested.
                Case "/Root"
                    ReadFromXML = True
                    Exit While
            End Select
        End While
    End Function
End Class
'this class is basically a collection of objects of class cObjTree with no sub collection
Public Class cTreeNodes
    Inherits cBaseCollection
    Private myImages As cGrEntImages
    Public Function Add(ByVal inObj As cObjectTree, Optional ByVal inKey As String = "") As cObjectTree
        If inKey = "" Then
            inKey = inObj.IDName
        End If
        List.Add(inObj)
        If inObj.IDName = "" Then
            inObj.IDName = CStr(List.Count)
        End If
        Return inObj
    End Function
    Public Shadows Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then
            Exit Sub
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cObjectTree
        Get
            Item = CType(List.Item(Index), cObjectTree)
        End Get
    End Property
End Class

Option Compare Text
#Region "Imports"
Imports System.Math
#End Region

''' <summary>
''' Items is 1-based: slot 0 is never filled and Count is the upper bound, so New(5) makes slots
''' 1..5. Items = Nothing and a one-slot array both count as empty.
''' </summary>
Public Structure sEDColumnStacksHRS
#Region "Variables and Properties"
  Public Items() As sEDColumnStackHRS
#End Region

#Region "Constructors"
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub
#End Region

#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ' <*******************************************************************************> 
  ' Function   :  Item 
  ' Purpose    :  Get/Let Array Item
  ' <******************************************************************************* >
  Default Public Property Item(ByVal Index As Integer) As sEDColumnStackHRS
    Get
      ' An out-of-range read returns a zeroed structure instead of throwing. Index 0 is accepted
      ' and reads the unused slot.
      If Index >= 0 AndAlso Index <= Count() Then
        Return Items(Index)
      End If
    End Get
    Set(ByVal Value As sEDColumnStackHRS)
      ' Out-of-range writes are silently dropped.
      If Index >= 0 AndAlso Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property

  ' <*******************************************************************************> 
  ' Function   :  Add
  ' Purpose    :  Add a new item at the end of the array
  ' <******************************************************************************* >
  Public Sub Add(ByVal inObj As sEDColumnStackHRS)
    Dim n As Integer = Count() + 1
    ' On an empty collection this creates slots 0 and 1, keeping slot 0 unused.
    ReDim Preserve Items(n)
    Items(n) = inObj
  End Sub
  Public Sub Add(ByVal inObjs As sEDColumnStacksHRS)
    Dim cnt As Integer = inObjs.Count()
    Dim ub As Integer = Count()
    ReDim Preserve Items(ub + cnt)
    ' Copies inObjs(1..cnt) into the slots after the current last one.
    For i As Integer = 1 To cnt
      Items(ub + i) = inObjs(i)
    Next

  End Sub
  ' <*******************************************************************************> 
  ' Function   :  GroupSimilarStacks
  ' Purpose    :  Group similar stacks assigning mutual ids
  ' <******************************************************************************* >
  Public Function GroupSimilarStacks() As sEDColumnStacksHRS
    Dim cnt As Integer = Count()
    Dim gCount As Integer
    Dim gStacks As New sEDColumnStacksHRS(cnt)
    Dim gFlag(cnt) As Boolean
    Dim IdStr As String
    Dim i As Integer
    Dim j As Integer
    Dim k As Integer

    IdStr = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainColumnHRS.MemberIDPrefix)
    gCount = 0
    For i = 1 To cnt
      ' IDNames are numbered before grouping because SimilarList is built from them.
      Items(i).IDName = cApp.FormatSeqNumber("", i, cnt)
    Next
    For i = 1 To cnt
      ' gFlag marks stacks already placed in a group, so each stack joins only the first master
      ' it matches. Stack i is flagged before the inner loop, so it never matches itself.
      If Not gFlag(i) Then
        gCount += 1
        ' The master is copied into gStacks by value here, so later changes to Items(i) do not
        ' reach this copy. Fields of the copy are set through gStacks.Items because the default
        ' property returns a copy of the structure.
        gStacks(gCount) = Items(i)
        gFlag(i) = True
        gStacks.Items(gCount).IsMaster = True
        ' MasterID is the master's 1-based position in Items, as text. Group members receive the
        ' same value at the MasterID assignment in the inner loop.
        gStacks.Items(gCount).MasterID = i.ToString
        Items(i).IsMaster = True
        Items(i).MasterID = i.ToString
        Items(i).SimilarList = Items(i).IDName
        gStacks.Items(gCount).SimilarList = Items(i).IDName
        ' Caption is the preference prefix plus the group number, so with prefix P the third
        ' group is P3.
        Items(i).Caption = IdStr & gCount.ToString
        For j = 1 To cnt
          If Not gFlag(j) Then
            If cApp.CompareObjectsMatch(Items(i), Items(j), False) = True Then
              gStacks.Items(gCount).SimilarList &= "," & Items(j).IDName
              Items(i).SimilarList = gStacks.Items(gCount).SimilarList
              Items(j).MasterID = gStacks.Items(gCount).MasterID
              Items(j).Caption = Items(i).Caption
              gFlag(j) = True
            End If
          End If
        Next
      End If
    Next
    ' Trims gStacks from one slot per stack down to one slot per group.
    ReDim Preserve gStacks.Items(gCount)
    GroupSimilarStacks = gStacks
  End Function

  Public Sub AssignIDNameFromPrefs()
    Dim idStr As String
    Dim cnt As Integer
    Dim cnt1 As Integer = 0
    Dim i As Integer

    idStr = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainColumnHRS.MemberIDPrefix)
    cnt = Count()
    For i = 1 To cnt
      ' Group numbers are recounted in master order, and every stack sharing the master's
      ' MasterID gets the same caption.
      If Items(i).IsMaster = True Then
        cnt1 += 1
        Items(i).Caption = idStr & cnt1.ToString
        For j As Integer = 1 To cnt
          If Items(j).MasterID = Items(i).MasterID Then
            Items(j).Caption = idStr & cnt1.ToString
          End If
        Next
      End If
    Next

  End Sub
#End Region

End Structure
Public Structure sEDBraceHRS : Implements IComparable
#Region "Shared Methods"

#End Region

#Region "Variables and Properties"
  Public ModelID As Integer
  Public IDName As String
  Public Caption As String
  Public StoryID As Integer
  Public CLine As sLine3D
  Public XSection As sSDBeamXS

  ' <*******************************************************************************> 
  ' Function   : ZOffset
  ' Purpose    : Returns Z offset
  ' <******************************************************************************* >
  Public Function ZOffset() As Double
    Return CLine.Pt1.Z
  End Function

  ' <*******************************************************************************> 
  ' Function   : Height
  ' Purpose    : Returns Height
  ' <******************************************************************************* >
  Public Function Height() As Double
    ' Abs keeps the height positive whichever end point is higher.
    Return Abs(CLine.Pt2.Z - CLine.Pt1.Z)
  End Function
#End Region

#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   : IsValid 
  ' Purpose    : Member Type declared?
  ' <******************************************************************************* >
  Public Function IsValid() As Boolean
    ' Valid only for a vertical member pointing up: nonzero length, X and Y equal within
    ' tolerance, and Pt2 above Pt1. Anything else falls through to False.
    If CLine.Length() > 0 AndAlso _
            (cApp.IsEqual(CLine.Pt1.X, CLine.Pt2.X) And cApp.IsEqual(CLine.Pt1.Y, CLine.Pt2.Y) And CLine.Pt2.Z > CLine.Pt1.Z) Then
      Return True
    End If
  End Function

  ' <*******************************************************************************> 
  ' Function   : ReadFromXML
  ' Purpose    : Reads the brace until inEndTag: ids, story, centre line and section
  ' <******************************************************************************* >
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    While Not inFile.EOF()
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "ModelID", "ObjectID" : ModelID = inFile.ValInteger
        Case "IDName" : IDName = inFile.ValString
        Case "Caption" : Caption = inFile.ValString
        Case "StoryID" : StoryID = inFile.ValInteger
        Case "CLine" : CLine = New sLine3D(inFile.AttributesDouble(","))
        Case "SDBeamXS" : XSection.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          Exit While
      End Select
    End While
    Return True
  End Function

  ' <*******************************************************************************> 
  ' Function   : GetPolygonsInPlan 
  ' Purpose    : Returns section polygons moved to the brace location
  ' <******************************************************************************* >
  Public Function GetPolygonsInPlan() As sPolygons2D
    Dim gPolys As sPolygons2D = XSection.GetPolygons(True)
    ' Only the start point's X and Y are applied; Z plays no part in plan.
    gPolys.Move(CLine.Pt1.X, CLine.Pt1.Y)
    Return gPolys
  End Function

  ' <*******************************************************************************> 
  ' Function   : CompareTo (used in Sort)
  ' Purpose    : Compares sections of braces of equal length
  ' <******************************************************************************* >
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    Dim gResult As ObjectCompareResults = ObjectCompareResults.None
    Try
      Dim objBrace As sEDBraceHRS = obj
      Dim sTol As Double = cApp.Tol.PointMerge
      Dim sequenceMatch As Boolean

      ' The result is PartailMatch only when lengths are equal within tolerance and the sections
      ' match. Otherwise it is None, and that includes the case where obj is not a brace and the
      ' cast throws.
      If cApp.IsEqual(CLine.Length(), objBrace.CLine.Length()) Then
        sequenceMatch = False
        If cApp.CompareObjectsMatch(XSection, objBrace.XSection, False) Then
          gResult = ObjectCompareResults.PartailMatch
        End If
      End If
    Catch ex As Exception
      'nada
    End Try

    Return gResult

  End Function
#End Region

End Structure
Public Structure sEDBracesHRS
#Region "Variables and Properties"
  Public Items() As sEDBraceHRS
#End Region
#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ' <*******************************************************************************> 
  ' Function   :  Item 
  ' Purpose    :  Get/Let Array Item
  ' <******************************************************************************* >
  Default Public Property Item(ByVal Index As Integer) As sEDBraceHRS
    Get
      If Index >= 0 AndAlso Index <= Count() Then
        Return Items(Index)
      End If
    End Get
    Set(ByVal Value As sEDBraceHRS)
      If Index >= 0 AndAlso Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property

  ' <*******************************************************************************> 
  ' Function   :  Add
  ' Purpose    :  Add a new item at the end of the array
  ' <******************************************************************************* >
  Public Sub Add(ByVal inObj As sEDBraceHRS)
    Dim n As Integer = Count() + 1
    ReDim Preserve Items(n)
    Items(n) = inObj
  End Sub
  Public Sub Add(ByVal inObjs As sEDBracesHRS)
    Dim cnt As Integer = inObjs.Count()
    Dim ub As Integer = Count()

    ReDim Preserve Items(ub + cnt)
    For i As Integer = 1 To cnt
      Items(ub + i) = inObjs(i)
    Next
  End Sub
  ' <*******************************************************************************> 
  ' Function   : GetMembIDsAlongPolyline
  ' Purpose    : Braces lying along inPL in plan (both ends on it), as member ids from 1
  ' <******************************************************************************* >
  Public Function GetMembIDsAlongPolyline(ByVal inPL As sPolyLine2D) As sEDMemberID()
    Dim gIDs(0) As sEDMemberID
    Dim cnt As Integer = 0
    Dim sTol As Double = cApp.Tol.PointMerge * 100
    For i As Integer = 1 To Count()
      Dim gLine As sLine2D = Items(i).CLine.ToLine2D
      If mDetailingETABS.CheckPointOnPolyline(inPL, gLine.Pt1, sTol) And mDetailingETABS.CheckPointOnPolyline(inPL, gLine.Pt2, sTol) Then
        cnt += 1
        ReDim Preserve gIDs(cnt)
        gIDs(cnt) = New sEDMemberID(i, MemberTypes.Frame, DetMaterialTypes.HRS, Items(i).StoryID)
      End If
    Next
    Return gIDs
  End Function

  ' <*******************************************************************************> 
  ' Function   : ReadFromXML
  ' Purpose    : Reads data 
  ' <******************************************************************************* >
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim Expand As Integer = 10
    Dim cnt As Integer

    ' Slots are preallocated in steps to avoid a ReDim Preserve per element. The end tag trims
    ' the array to cnt, so Count is exact.
    ReDim Items(Expand)
    cnt = 0
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        ' Option Compare Text makes these tag matches case-insensitive.
        Select Case .TagText
          Case "EDBraceHRS"
            cnt += 1
            If cnt > Items.GetUpperBound(0) Then
              ReDim Preserve Items(cnt + Expand)
            End If
            ' The element reads from the shared file position up to its own end tag, so this
            ' loop resumes after that element.
            Items(cnt).ReadFromXML(inFile, inFile.TagTextEnd)
          Case inEndTag
            ' If the file ends before inEndTag, this trim never runs and Count includes the
            ' unused padded slots.
            ReDim Preserve Items(cnt)
            Exit While
        End Select
      End With
    End While
  End Function
#End Region

End Structure

Public Structure sEDMemberID
  Public IDNo As Integer
  Public MembType As MemberTypes
  Public MatType As DetMaterialTypes
  Public StoryID As Integer

  Public Sub New(ByVal inID As Integer, _
                  ByVal inMemb As MemberTypes, _
                  ByVal inMat As DetMaterialTypes, _
                  ByVal inStoryID As Integer)
    IDNo = inID
    MembType = inMemb
    MatType = inMat
    StoryID = inStoryID
  End Sub
End Structure
Public Structure sEDFrame : Implements IComparable
#Region "Shared Methods"

#End Region

#Region "Variables and Properties"
  Public IDName As String
  Public GridID As String
  Public Caption As String
  Public StoryID As Integer
  Public PLine As sPolyLine2D
  Public Membs() As sEDMemberID
#End Region

#Region "Constructors"
  Public Sub New(ByVal inCount As Integer)
    ReDim Membs(inCount)
  End Sub

  Public Sub New(ByVal inCap As String, _
                 ByVal inGridID As String, _
                 ByVal inPline As sPolyLine2D)
  End Sub
#End Region

#Region "Methods"
  Public Function MembCount() As Integer
    If Membs Is Nothing Then Return 0
    Return Membs.GetUpperBound(0)
  End Function
  ''' <summary>
  ''' inIds is 1-based like Membs. Its members are appended after the existing ones, starting at
  ''' slot 1 when Membs is Nothing.
  ''' </summary>
  Public Sub AddIds(ByVal inIds() As sEDMemberID)
    Dim c As Integer = inIds.GetUpperBound(0)
    Dim cCnt As Integer
    If Membs Is Nothing Then
      ReDim Membs(c)
    Else
      cCnt = Membs.GetUpperBound(0)
      ReDim Preserve Membs(c + cCnt)
    End If
    For i As Integer = 1 To c
      Membs(cCnt + i) = inIds(i)
    Next

  End Sub
  Public Function GetMinStoryID() As Integer
    ' With no members 1000 is returned, and the result is never above 1000.
    Dim gID As Integer = 1000
    For i As Integer = 1 To MembCount()
      gID = Min(Membs(i).StoryID, gID)
    Next
    Return gID
  End Function
  Public Function GetMaxStoryID() As Integer
    ' With no members -1000 is returned, and the result is never below -1000.
    Dim gID As Integer = -1000
    For i As Integer = 1 To MembCount()
      gID = Max(Membs(i).StoryID, gID)
    Next
    Return gID
  End Function
  ' <*******************************************************************************> 
  ' Function   : Height
  ' Purpose    : Placeholder, returns 0
  ' <******************************************************************************* >
  Public Function Height() As Double

  End Function

  ' <*******************************************************************************> 
  ' Function   : IsValid 
  ' Purpose    : Placeholder, returns False
  ' <******************************************************************************* >
  Public Function IsValid() As Boolean

  End Function

  ' <*******************************************************************************> 
  ' Function   : CompareTo (used in Sort)
  ' Purpose    : Placeholder, returns 0
  ' <******************************************************************************* >
  Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

  End Function
#End Region

End Structure
Public Structure sEDFrames
#Region "Variables and Properties"
  Public Items() As sEDFrame
#End Region
#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ' <*******************************************************************************> 
  ' Function   :  Item 
  ' Purpose    :  Get/Let Array Item
  ' <******************************************************************************* >
  Default Public Property Item(ByVal Index As Integer) As sEDFrame
    Get
      If Index >= 0 AndAlso Index <= Count() Then
        Return Items(Index)
      End If
    End Get
    Set(ByVal Value As sEDFrame)
      If Index >= 0 AndAlso Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property

  ' <*******************************************************************************> 
  ' Function   :  Add
  ' Purpose    :  Add a new item at the end of the array
  ' <******************************************************************************* >
  Public Sub Add(ByVal inObj As sEDFrame)
    Dim n As Integer = Count() + 1
    ReDim Preserve Items(n)
    Items(n) = inObj
  End Sub
  Public Sub Add(ByVal inObjs As sEDFrames)
    Dim cnt As Integer = inObjs.Count()
    Dim ub As Integer = Count()

    ReDim Preserve Items(ub + cnt)
    For i As Integer = 1 To cnt
      Items(ub + i) = inObjs(i)
    Next
  End Sub
#End Region

End Structure
Public Structure sTextItem
  Public Caption As String
  Public Selected As Boolean
  Public Tag As String
  Public Sub New(ByVal inCap As String, ByVal inSelected As Boolean)
    Caption = inCap
    Selected = inSelected
  End Sub
End Structure

Public Structure sTextItemList
#Region "Variables and Properties"
  Public Items() As sTextItem
#End Region

#Region "Constructors"
  ''' <summary>
  ''' inCount goes through CInt, so numeric strings are accepted and non-numeric text throws.
  ''' </summary>
  Public Sub New(ByVal inCount As Object)
    ReDim Items(CInt(inCount))
  End Sub
  Public Sub New(ByVal inList() As String, ByVal inSelected As Boolean)
    ' inList is taken as 1-based and element 0 is ignored; Nothing leaves the list empty.
    If inList IsNot Nothing Then
      Dim c As Integer = inList.GetUpperBound(0)

      ReDim Items(c)
      For i As Integer = 1 To c
        Items(i).Caption = inList(i)
        Items(i).Selected = inSelected
      Next
    End If
  End Sub
#End Region

#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ' <*******************************************************************************> 
  ' Function   :  Item 
  ' Purpose    :  Get/Let Array Item
  ' <******************************************************************************* >
  Default Public Property Item(ByVal Index As Integer) As sTextItem
    Get
      ' Unlike the other collections, index 0 is rejected here.
      If Index > 0 And Index <= Count() Then
        Return Items(Index)
      End If
    End Get
    Set(ByVal Value As sTextItem)
      If Index > 0 And Index <= Count() Then Items(Index) = Value
    End Set
  End Property

#End Region

End Structure

Public Structure sTMItem
#Region "Variables and Properties"
  Public IDName As String
  Public Caption As String
  Public Desc As String
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Elements 1, 2 and 3 fill IDName, Caption and Desc. A shorter list leaves the rest Nothing,
  ''' and element 0 is ignored.
  ''' </summary>
  Public Sub New(ByVal inList() As String)
    Dim c As Integer
    If inList IsNot Nothing Then
      c = inList.GetUpperBound(0)
      If c > 0 Then
        IDName = inList(1)
      End If
      If c > 1 Then
        Caption = inList(2)
      End If
      If c > 2 Then
        Desc = inList(3)
      End If

    End If

  End Sub
#End Region

End Structure
Public Structure sTMCommands
  Public Items() As sTMItem
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ''' <summary>
  ''' Reads one item per inItemTag attribute line (ID, caption, description) until inEndTag.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inItemTag As String, ByVal inEndTag As String) As Boolean
    Dim cnt As Integer

    ReDim Items(0)
    cnt = 0
    While Not inFile.EOF()
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case inItemTag
          cnt += 1
          ReDim Preserve Items(cnt)
          Items(cnt) = New sTMItem(inFile.AttributesString(","))
        Case inEndTag
          Exit While
      End Select
    End While
    Return True
  End Function
End Structure
''' <summary>
''' A tool band: its name, caption and the commands it holds, in order.
''' </summary>
Public Structure sTMBand
  Public IDName As String
  Public Caption As String
  Public Commands As sTMCommands

  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim cnt As Integer = 0
    ReDim Commands.Items(0)
    While Not inFile.EOF()
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "IDName"
          IDName = inFile.ValString
        Case "Caption"
          Caption = inFile.ValString
        Case "TmCommand"
          cnt += 1
          ReDim Preserve Commands.Items(cnt)
          Commands.Items(cnt) = New sTMItem(inFile.AttributesString(","))
        Case inEndTag
          Exit While
      End Select
    End While
    Return True
  End Function
End Structure
Public Structure sTMBands
  Public Items() As sTMBand
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    ' 500 slots are reserved up front, then growth goes 100 past the current count.
    Dim Expand As Integer = 500
    Dim cnt As Integer

    ReDim Items(Expand)
    cnt = 0
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        Select Case .TagText
          Case "TmBand"
            cnt += 1
            If cnt > Items.GetUpperBound(0) Then
              ReDim Preserve Items(cnt + 100)
            End If
            Items(cnt) = New sTMBand
            Items(cnt).ReadFromXML(inFile, inFile.TagTextEnd)
          Case inEndTag
            ReDim Preserve Items(cnt)
            Exit While
        End Select
      End With
    End While
  End Function

End Structure
Public Structure sToolManager
#Region "Variables and Properties"
  Public Commands As sTMCommands
  Public Bands As sTMBands
#End Region

#Region "Methods"

  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        Select Case .TagText
          Case "TMCommands"
            Commands.ReadFromXML(inFile, "TmCommand", inFile.TagTextEnd)
          Case "TMBands"
            Bands.ReadFromXML(inFile, inFile.TagTextEnd)
          Case inEndTag
            Exit While
        End Select
      End With
    End While
  End Function
#End Region

End Structure

Public Structure sErrorMessage
  Public IDName As String
  Public Caption As String
  Public Action As ExceptionActions
  Public Level As ExceptionLevels
  Public HelpURL As String
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        Select Case .TagText
          Case "IDName"
            IDName = .ValString
          Case "Caption"
            Caption = .ValString
          Case "Action"
            ' An unparsable Action or Level is ignored, and the field keeps its default.
            ' Enum.Parse here is case-sensitive and also accepts numeric text.
            Try
              Action = System.Enum.Parse(GetType(ExceptionActions), .ValString)
            Catch ex As Exception
              'nada
            End Try
          Case "Level"
            Try
              Level = System.Enum.Parse(GetType(ExceptionLevels), .ValString)
            Catch ex As Exception
              'nada
            End Try
          Case inEndTag
            Exit While
        End Select
      End With
    End While
  End Function
End Structure
Public Structure sErrorMessages
  Public IDName As String
  Public Items() As sErrorMessage

#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function

  ' <*******************************************************************************> 
  ' Function   : ReadFromXML
  ' Purpose    : Reads data 
  ' <******************************************************************************* >
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim Expand As Integer = 600
    Dim cnt As Integer

    ReDim Items(Expand)
    cnt = 0
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        Select Case .TagText
          ' IDName tags inside a Message element are consumed by the nested reader, so only the
          ' group-level IDName reaches this case.
          Case "IDName"
            IDName = .ValString
          Case "Message"
            cnt += 1
            If cnt > Items.GetUpperBound(0) Then
              ReDim Preserve Items(cnt + 100)
            End If
            Items(cnt) = New sErrorMessage
            Items(cnt).ReadFromXML(inFile, inFile.TagTextEnd)
          Case inEndTag
            ReDim Preserve Items(cnt)
            Exit While
        End Select
      End With
    End While
  End Function
#End Region

End Structure
Public Structure sErrMsgGroups
  Public Items() As sErrorMessages

#Region "Methods"
  ' <*******************************************************************************> 
  ' Function   :  Count
  ' Purpose    :  Returns array item count
  ' <******************************************************************************* >
  Public Function Count() As Integer
    If Items Is Nothing Then Return 0
    Return Items.GetUpperBound(0)
  End Function
  Public Function GetMessage(ByVal inID As String) As sErrorMessage
    ' inID has the form Group.Message, so "Io.Open" finds message Open in group Io, and segments
    ' after the second are ignored. Split runs outside the Try, so a Nothing argument throws to
    ' the caller.
    Dim ArrPath() As String = inID.Split(".".ToCharArray())
    Dim gMsg As sErrorMessage = Nothing
    Try
      ' Without a dot ArrPath(1) throws, which is caught and returns an empty message.
      Dim MsgGrp As String = ArrPath(0)
      Dim MsgID As String = ArrPath(1)

      For i As Integer = 1 To Count()
        ' Option Compare Text makes these matches case-insensitive. The first matching group and
        ' message win.
        If Items(i).IDName = MsgGrp Then
          For j As Integer = 1 To Items(i).Count()
            If Items(i).Items(j).IDName = MsgID Then
              gMsg = Items(i).Items(j)
              Return gMsg
            End If
          Next
        End If
      Next
      Return gMsg
    Catch ex As Exception
      Return gMsg
    End Try
  End Function
  Public Sub OpenFromXML(ByVal inFile As String)
    Dim gFile As New cXMLFile(inFile, OpenMode.Input)

    ' The file is closed on both paths, and the exception is raised only after closing. Any
    ' loaded groups are replaced because ReadFromXML redimensions Items.
    If gFile.IsFileOpen Then
      ReadFromXML(gFile, "/MessageGroups")
      gFile.CloseFile()
    Else
      gFile.CloseFile()
      Throw New Exception("Could not open Error Message File")
    End If

  End Sub
  ' <*******************************************************************************> 
  ' Function   : ReadFromXML
  ' Purpose    : Reads data 
  ' <******************************************************************************* >
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim Expand As Integer = 600
    Dim cnt As Integer

    ReDim Items(Expand)
    cnt = 0
    While Not inFile.EOF()
      inFile.ReadNextLine()
      With inFile
        Select Case .TagText
          Case "Messages"
            cnt += 1
            If cnt > Items.GetUpperBound(0) Then
              ReDim Preserve Items(cnt + 100)
            End If
            Items(cnt) = New sErrorMessages
            Items(cnt).ReadFromXML(inFile, inFile.TagTextEnd)
          Case inEndTag
            ReDim Preserve Items(cnt)
            Exit While
        End Select
      End With
    End While
  End Function
#End Region

End Structure


' <summary>
' Defines a fraction
' </summary>
Public Structure sFraction
#Region "Variables and Properties"
  Private num As Long ' Numerator
  Private den As Long ' Denominator
  'To obtain Double from Fraction divide num by den


#End Region

#Region "Constructors"
  ' <summary>
  ' The constructor
  ' </summary>
  ' <param name="num">Numerator</param>
  ' <param name="den">Denominator</param>
  Public Sub New(ByVal num As Long, ByVal den As Long)
    Me.num = num
    Me.den = den

    Normalize()
  End Sub
#End Region

#Region "Base class methods"
  ' <summary>
  ' Converts a Fraction to a String
  ' </summary>
  ' <returns>String corresponding to the numerator and denominator of the Fraction</returns>
  Public Overrides Function ToString() As String
    ' A whole number prints without "/1", so 6/2 prints as 3. A zero denominator prints as
    ' Infinity, -Infinity or NaN depending on the sign of the numerator.
    If den = 1 Then
      Return num.ToString()
    ElseIf den <> 0 Then
      Return String.Format("{0}/{1}", num, den)
    ElseIf num > 0 Then
      Return "Infinity"
    ElseIf num < 0 Then
      Return "-Infinity"
    Else
      Return "NaN"
    End If
  End Function
  ' <summary>
  ' Fractions are equal if both their numerator and denominators are equal.
  ' </summary>
  ' <param name="obj">The object to compare with</param>
  ' <returns>True if equal</returns>
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    Dim frac As sFraction = DirectCast(obj, sFraction)

    ' Comparing the fields tests the value only because every constructor path normalizes, so
    ' 2/4 and 1/2 both hold 1/2. A zero-initialized structure is 0/0 and equals only another
    ' NaN.
    If num <> frac.num OrElse den <> frac.den Then
      Return False
    End If

    Return True
  End Function
  ' <summary>
  ' Summary of GetHashCode
  ' </summary>
  ' <returns>The hash code for the Fraction</returns>
  Public Overrides Function GetHashCode() As Integer
    ' Equal fractions hash alike because their stored terms are identical after normalization.
    Return (num Xor den).GetHashCode()
  End Function
#End Region

#Region "Properties"
  ' <summary>
  ' The property Numerator
  ' </summary>
  Public ReadOnly Property Numerator() As Long
    Get
      Return num
    End Get
  End Property
  ' <summary>
  ' The property Denominator
  ' </summary>
  Public ReadOnly Property Denominator() As Long
    Get
      Return den
    End Get
  End Property
#End Region

#Region "Methods"
  ' <summary>
  ' Adds a fraction to this fraction. 
  ' </summary>
  ' <param name="op">The fraction to add</param>
  ' <returns>The sum of the two Fractiones</returns>
  Public Function Add(ByVal op As sFraction) As sFraction
    ' Find common denominator
    Dim newDen As Long = den * op.den

    ' Put both fractions to the common denominator, and add
    Dim newNum As Long = num * op.den + op.num * den

    ' Example: 1/2 + 1/3 gives 5/6; 1/4 + 1/4 gives 8/16, reduced to 1/2.
    Dim ret As New sFraction(newNum, newDen)

    Return ret
  End Function
  ' <summary>
  ' Subtracts a fraction from this fraction.
  ' </summary>
  ' <param name="op">The fraction to subtract</param>
  ' <returns>The difference between this fraction and the subtracted one</returns>
  Public Function Subtract(ByVal op As sFraction) As sFraction
    ' Find common denominator
    Dim newDen As Long = den * op.den

    ' Put both fractions to the common denominator, and subtract
    Dim newNum As Long = num * op.den - op.num * den

    Dim ret As New sFraction(newNum, newDen)

    Return ret
  End Function
  ' <summary>
  ' Multiply the fraction by another fraction
  ' </summary>
  ' <param name="op">The fraction to multiply with</param>
  ' <returns>The multiplied fraction</returns>
  Public Function Multiply(ByVal op As sFraction) As sFraction
    Dim ret As sFraction = New sFraction(num * op.num, den * op.den)

    Return ret
  End Function
  ' <summary>
  ' Divide the fraction by another fraction
  ' </summary>
  ' <param name="op">The fraction to divide with</param>
  ' <returns>The divided fraction</returns>
  Public Function Divide(ByVal op As sFraction) As sFraction
    ' Dividing by a zero fraction leaves a zero denominator, so 1/2 divided by 0/1 becomes 1/0,
    ' positive infinity.
    Dim ret As sFraction = New sFraction(num * op.den, den * op.num)

    Return ret
  End Function
  ' <summary>
  ' Test for inequality
  ' </summary>
  ' <param name="op">Fraction to compare with</param>
  ' <returns>True if op != this, false otherwise</returns>
  Public Function NotEqual(ByVal op As sFraction) As Boolean
    Return Not Equals(op)
  End Function
  ' <summary>
  ' Test for lesser than
  ' </summary>
  ' <param name="op">Fraction to compare with</param>
  ' <returns>True if this < op, false otherwise</returns>
  Public Function LessThan(ByVal op As sFraction) As Boolean
    ' Cross-multiplying keeps the order only because Normalize never leaves a negative
    ' denominator. For 0/0 both products are zero, so LessOrEqual and GreaterOrEqual give True
    ' and the strict tests give False.
    Return (num * op.den < op.num * den)
  End Function
  ' <summary>
  ' Test for lesser or equal to
  ' </summary>
  ' <param name="op">Fraction to compare with</param>
  ' <returns>True if this <= op, false otherwise</returns>
  Public Function LessOrEqual(ByVal op As sFraction) As Boolean
    Return (num * op.den <= op.num * den)
  End Function
  ' <summary>
  ' Test for greater than
  ' </summary>
  ' <param name="op">Fraction to compare with</param>
  ' <returns>True if this > op, false otherwise</returns>
  Public Function GreaterThan(ByVal op As sFraction) As Boolean
    Return (num * op.den > op.num * den)
  End Function
  ' <summary>
  ' Test for greater or equal to
  ' </summary>
  ' <param name="op">Fraction to compare with</param>
  ' <returns>True if this >= op, false otherwise</returns>
  Public Function GreaterOrEqual(ByVal op As sFraction) As Boolean
    Return (num * op.den >= op.num * den)
  End Function
  ' <summary>
  ' Is Fraction undefined?
  ' </summary>
  ' <returns>True if this Fraction is undefined, false otherwise</returns>
  Public Function IsNaN() As Boolean
    Return (num = 0 AndAlso den = 0)
  End Function
  ' <summary>
  ' Is Fraction infinity?
  ' </summary>
  ' <returns>True if this Fraction is infinity, false otherwise</returns>
  Public Function IsInfinity() As Boolean
    Return (den = 0 AndAlso num <> 0)
  End Function
  ' <summary>
  ' Is Fraction positive infinity?
  ' </summary>
  ' <returns>True if positive infinity</returns>
  Public Function IsPositiveInfinity() As Boolean
    Return (den = 0 AndAlso num > 0)
  End Function
  ' <summary>
  ' Is Fraction negative infinity?
  ' </summary>
  ' <returns>True if negative infinity</returns>
  Public Function IsNegativeInfinity() As Boolean
    Return (den = 0 AndAlso num < 0)
  End Function
  ' <summary>
  ' Return the sign of the Fraction
  ' </summary>
  ' <returns>-1 if value of Fraction is less that 0, 0 if zero, 1 if value is greater than 0</returns>
  Public Function Sign() As Integer
    ' The numerator alone carries the sign because the denominator is kept non-negative; NaN
    ' gives 0.
    Return Math.Sign(num)
  End Function
  ' <summary>
  ' Return the absole value of the Fraction
  ' </summary>
  ' <returns>The absolute value of the fraction</returns>
  Public Function Abs() As sFraction
    ' Math is qualified because this structure's own Abs hides the imported System.Math.Abs.
    Return New sFraction(Math.Abs(num), den)
  End Function
#End Region

#Region "Private methods"
  ' <summary>
  ' Calculate greatest common divisor
  ' </summary>
  ' <param name="n1">First number</param>
  ' <param name="n2">Second number</param>
  ' <returns>Greatest common divisor of the two numbers</returns>
  Private Shared Function GCD(ByVal n1 As Long, ByVal n2 As Long) As Long
    If n1 < 0 Then n1 = -n1
    If n2 < 0 Then n2 = -n2
    ' GCD(0, n) is n, so zero terms collapse to 0/1 or ±1/0; GCD(0, 0) is 0, which Normalize
    ' skips.
    If n1 = 0 OrElse n2 = 0 Then Return Math.Max(n1, n2)

    ' Euclid's algorithm with the larger value kept in n1. For GCD(12, 18) it swaps to get 18
    ' mod 12 = 6, then 12 mod 6 = 0, and returns 6.
    Do
      If n1 < n2 Then
        Dim tmp As Long = n1
        n1 = n2
        n2 = tmp
      End If

      n1 = n1 Mod n2
    Loop While n1 <> 0

    Return n2
  End Function
  ' <summary>
  ' Normalize the fraction
  ' </summary>
  Private Sub Normalize()
    ' Denominator cannot be negative, so transfer it to the numerator
    If den < 0 Then
      num = -num
      den = -den
    End If

    ' Reduce to the lowest term
    Dim commonDiv As Long = GCD(num, den)

    ' A zero numerator or denominator collapses to its sign: 0/5 becomes 0/1 and 3/0 becomes
    ' 1/0, while 0/0 has a divisor of 0 and stays 0/0. With the sign moved up first, 6/-4 ends
    ' as -3/2.
    If commonDiv > 1 Then
      num \= commonDiv
      den \= commonDiv
    End If
  End Sub
#End Region

End Structure

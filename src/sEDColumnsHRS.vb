Option Compare Text
' ******************************************************************************
' ******************************************************************************
' ***
' *** Class: sEDColumnsHRS
' ***
Option Explicit On

Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel

#Region " sEDColumnsHRS Structure "


'''<summary>
'''Columns of EDColumnHRS
'''</summary>
'''<remarks>
'''This structure includes functions for reading to and writing from external sources.
'''</remarks>
Public Structure sEDColumnsHRS
  ''' <summary>
  ''' Slot 0 is never filled by Add or ReadFromXML. Items live at 1 to Count.
  ''' </summary>
  Public Items() As sEDColumnHRS

#Region " Create -- Init -- Refresh "
  ''' <summary>
  ''' New(3) allocates slots 0 to 3, so Count is 3 and every item starts as a default value.
  ''' </summary>
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub

#End Region 'Create -- Init -- Refresh 

#Region " Methods"


  ''' <summary>
  ''' Returns the upper bound, not the length, because slot 0 is unused. An unallocated array
  ''' counts as 0.
  ''' </summary>
  Public Function Count() As Integer
    If Not (Items Is Nothing) Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function 'Count

  ''' <summary>
  ''' Index 0 passes the check and reads the unused slot. Out-of-range reads return a default
  ''' column, and out-of-range writes are dropped.
  ''' </summary>
  Default Public Property Item(ByVal Index As Integer) As sEDColumnHRS
    Get
      If Index >= 0 AndAlso Index <= Me.Count Then
        Return Items(Index)
      End If
      '--- if you get to here, then it's invalid
      Return Nothing
    End Get
    Set(ByVal Value As sEDColumnHRS)
      If Index >= 0 AndAlso Index <= Me.Count Then
        Items(Index) = Value
      End If
    End Set
  End Property 'Item

  Public Sub Add(ByVal inObj As sEDColumnHRS)
    ' On an empty collection this allocates slots 0 and 1, which keeps the 1-based layout.
    Dim tInt As Integer = Me.Count + 1
    ReDim Preserve Items(tInt)
    Items(tInt) = inObj
  End Sub '(inDec)

  Public Sub Add(ByVal inObjs As sEDColumnsHRS)
    Dim tNewCnt As Integer = inObjs.Count
    Dim tOldCnt As Integer = Me.Count
    '---
    ReDim Preserve Items(tOldCnt + tNewCnt)
    ' Copies items 1 to Count of inObjs after the existing ones. Slot 0 of inObjs is not copied.
    For i As Integer = 1 To tNewCnt
      Items(tOldCnt + i) = inObjs(i)
    Next i
  End Sub '(inDec)

  ''' <summary>
  ''' The columns standing on inPL in plan (within a hundred point-merge tolerances), as member
  ''' ids numbered from 1; the id is the column's index here.
  ''' </summary>
  Public Function GetMembIDsAlongPolyline(ByVal inPL As sPolyLine2D) As sEDMemberID()
    Dim tIDs(0) As sEDMemberID
    Dim tCnt As Integer = 0
    Dim tTol As Double = cApp.Tol.PointMerge * 100
    For i As Integer = 1 To Me.Count
      If mDetailingETABS.CheckPointOnPolyline(inPL, Me.Items(i).CLine.Pt1.ToPoint2D, tTol) Then
        tCnt += 1
        ReDim Preserve tIDs(tCnt)
        tIDs(tCnt) = New sEDMemberID(i, MemberTypes.Column, DetMaterialTypes.HRS, Me.Items(i).StoryID)
      End If
    Next i
    Return tIDs
  End Function 'GetMembIDsAlongPolyline

#Region " Read From XML "
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim tInitCnt As Integer = 10
    ' Grows in steps of 10 and trims to the real count only when inEndTag is met.
    ReDim Items(tInitCnt)
    tInitCnt = 0
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Dim tTagText As String = inFile.TagText
      ' Under Option Compare Text this tag match ignores case.
      Select Case tTagText
        Case "EDColumnHRS"
          tInitCnt += 1
          If tInitCnt > Items.GetUpperBound(0) Then
            ReDim Preserve Items(tInitCnt + 10)
          End If
          ' Each column reads up to its own end tag, so this loop resumes after it.
          Items(tInitCnt).ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          ReDim Preserve Items(tInitCnt)
          ReadFromXML = True
          Exit Do
        Case Else
          '--- ignore all other data that does not belong in this structure
      End Select
    Loop
  End Function 'ReadFromXML

#End Region 'Read from XML

#Region " Generate stacks says of columns"

  ''' <summary>
  ''' Builds one stack per chain of end-to-end collinear columns. Each column lands in exactly one
  ''' stack, and a lone column forms a stack of one.
  ''' </summary>
  Public Function GenerateColumnStacks() As sEDColumnStacksHRS
    Dim tArray(0) As String
    Dim tNewList() As Integer
    Dim tCount As Integer
    Dim i, tConstCount As Integer
    Dim jj As Integer
    Dim tConCol As String
    '---- the below will keep track of the join columns
    Dim isJoinedTag(0) As Boolean
    Dim tReturn As sEDColumnStacksHRS
    '-- init
    tCount = Me.Count
    ReDim isJoinedTag(tCount)
    '--- step through all the columns
    For i = 1 To tCount
      ' Marked before searching so neither search can join the start column to itself.
      If Not isJoinedTag(i) Then
        isJoinedTag(i) = True
        tConstCount += 1
        ReDim Preserve tArray(tConstCount)
        ' Stack lists are space-separated indices ordered bottom to top. Starting at 5 with 7
        ' above and 2 below, the list grows from 5 to 5 7 to 2 5 7.
        tConCol = Str(i)
        '--- recursive search for joining columns
        FindContColumnAbove(tConCol, i, isJoinedTag)
        FindContColumnsBelow(tConCol, i, isJoinedTag)
        tArray(tConstCount) = tConCol
      End If
    Next i
    '--- now generate the columns from what we determined above to be joints
    tReturn = New sEDColumnStacksHRS(tConstCount)
    For jj = 1 To tConstCount
      tConCol = tArray(jj)
      tNewList = modGeneral.ParseListToArray(tConCol)
      tCount = UBound(tNewList)
      ' A list that parses to no entries leaves this stack item at its default.
      If tCount > 0 Then
        Dim tInd As Integer = jj
        Dim tIndex As Integer
        tReturn.Items(tInd).IDName = cApp.FormatSeqNumber("", jj, tConstCount)
        tReturn.Items(tInd).Caption = cApp.FormatSeqNumber("CS-", jj, tConstCount)
        '--- now set the Column list
        ReDim tReturn.Items(tInd).Columns.Items(tCount)
        For i = 1 To tCount
          tIndex = tNewList(i)
          tReturn.Items(tInd).Columns(i) = Me.Items(tIndex)
        Next i

        '--- set the continuous semgnet end points
        tReturn.Items(tInd).CLine.Pt1 = Me.Items(tNewList(1)).CLine.Pt1
        tReturn.Items(tInd).CLine.Pt2 = Me.Items(tNewList(tCount)).CLine.Pt2
      End If
    Next jj
    '-- finally
    Return tReturn
  End Function 'GenerateColumnStacks

#Region "    recursive search for joining columns"

  ''' <summary>
  ''' Looks for an unjoined column whose Pt1 coincides with the current Pt2 and whose far end
  ''' stays collinear, then appends it. Only the first match per end is taken, so a branching
  ''' chain splits into separate stacks. Recursion depth equals the chain length.
  ''' </summary>
  Private Sub FindContColumnAbove(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean)
    '--- This daisychains the columns into bigger stacks
    '--- This function uses recursion to find other columns
    Dim tLen As Integer = UBound(isJoined)
    Dim i As Integer
    Dim tP1_2 As sPoint3D
    Dim tP2_2 As sPoint3D
    Dim tPCol2, tPColInt As sPoint3D
    '---
    tPColInt = Me.Items(curIndex).CLine.Pt1
    tPCol2 = Me.Items(curIndex).CLine.Pt2

    '--- now go through all the columns and look for ones that share this end
    For i = 1 To tLen
      If Not (isJoined(i)) Then
        '--- check any column that is not already part of the join
        tP1_2 = Me.Items(i).CLine.Pt1
        '--- check to see if this point is on curPt2
        If tPCol2.CheckOnPoint(tP1_2) Then
          '--- see if the three points are colinear
          tP2_2 = Me.Items(i).CLine.Pt2
          If mVectors.CheckThreePointsColinear2D(tPColInt, tPCol2, tP2_2) Then
            '--- colinear so join
            oldConList = oldConList & " " & Str(i)
            isJoined(i) = True
            FindContColumnAbove(oldConList, i, isJoined)
            Exit For
          End If
        End If
      End If
    Next i
  End Sub 'FindContColumnAbove

  ''' <summary>
  ''' Mirror of the upward search: it matches a candidate's Pt2 to the current Pt1 and prepends
  ''' it, keeping the list bottom to top.
  ''' </summary>
  Private Sub FindContColumnsBelow(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean)
    '--- This daisychains the columns into bigger stacks
    '--- This function uses recursion to find other columns
    Dim tLen As Integer = CType(UBound(isJoined), Integer)
    Dim i As Integer
    Dim tP1_2 As sPoint3D
    Dim tP2_2 As sPoint3D
    Dim tPCol2, tPColInt As sPoint3D
    '---
    tPColInt = Me.Items(curIndex).CLine.Pt1
    tPCol2 = Me.Items(curIndex).CLine.Pt2

    '--- now go through all the columns and look for ones that share this end
    For i = 1 To tLen
      If Not (isJoined(i)) Then
        '--- check any column that is not already part of the join
        tP2_2 = Me.Items(i).CLine.Pt2
        '--- check to see if this point is on curPt1
        If tPColInt.CheckOnPoint(tP2_2) Then
          '--- see if the three points are colinear
          tP1_2 = Me.Items(i).CLine.Pt1
          If mVectors.CheckThreePointsColinear2D(tP1_2, tPColInt, tPCol2) Then
            '--- colinear so join
            oldConList = Str(i) & " " & oldConList
            isJoined(i) = True
            FindContColumnsBelow(oldConList, i, isJoined)
            Exit For
          End If
        End If
      End If
    Next i
  End Sub 'FindContColumnsBelow

#End Region '   recursive search for joining columns

#End Region 'Generate stacks says of columns

#End Region 'Methods

End Structure 'sEDColumnsHRS

#End Region 'sEDColumnsHRS Structure

' Holds beams in a 1-based array where slot 0 is unused and Count is the upper bound. The array is
' filled by Add or by ReadFromXML, which hands each EDBeamHRS node to the beam's own reader.
' GroupSimilarBeams renumbers the beams, marks masters and ties matched beams to a master through
' MasterID and Caption. AssignIDNameFromPrefs later recaptions beams from that MasterID link, so
' grouping must run first. GetMembIDsAlongPolyline turns beams lying on a plan polyline into
' member ids that point back at their index here.
Option Compare Text
' ******************************************************************************
' ******************************************************************************
' ***
' *** Structure: sEDBeamsHRS
' ***
Option Explicit On

Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel

#Region " sEDBeamsHRS Structures "

Public Structure sEDBeamsHRS
  Public Items() As sEDBeamHRS

#Region " Create -- Init "

  Public Sub New(ByVal inCount As Integer)
    ' ReDim to inCount gives slots 1 to inCount for beams, plus the unused slot 0.
    ReDim Items(inCount)
  End Sub 'New

#End Region 'Create -- Init 

#Region " Methods "

  Public Function Count() As Integer
    If Not (Items Is Nothing) Then
      ' The upper bound, not the length, since slot 0 holds no beam; bounds 0 to 3 count as 3.
      Return Items.GetUpperBound(0)
    Else
      Return 0
    End If
  End Function 'Count

  Default Public Property Item(ByVal Index As Integer) As sEDBeamHRS
    Get
      ' Slot 0 is readable too; an index outside 0 to Count yields an empty beam instead of
      ' raising an error.
      If Index >= 0 AndAlso Index <= Me.Count Then
        Return Items(Index)
      End If
      '--- if you get to here, then it's invalid
      Return Nothing
    End Get
    Set(ByVal Value As sEDBeamHRS)
      ' Writes outside 0 to Count are dropped without notice.
      If Index >= 0 AndAlso Index <= Me.Count Then
        Items(Index) = Value
      End If
    End Set
  End Property 'Item


  Public Sub Add(ByVal inObj As sEDBeamHRS)
    ' With no array yet Count is 0, so the first beam lands in slot 1.
    Dim tInt As Integer = Me.Count + 1
    ReDim Preserve Items(tInt)
    Items(tInt) = inObj
  End Sub 'Add

  Public Sub Add(ByVal inObjs As sEDBeamsHRS)
    Dim tNewCnt As Integer = inObjs.Count
    Dim tOldCnt As Integer = Me.Count
    '---
    ReDim Preserve Items(tOldCnt + tNewCnt)
    ' Copies inObjs slots 1 to its Count behind the existing beams; with 3 here and 2 incoming,
    ' they go to slots 4 and 5.
    For i As Integer = 1 To tNewCnt
      Items(tOldCnt + i) = inObjs(i)
    Next i
  End Sub 'Add

  Public Function GroupSimilarBeams() As sEDBeamsHRS
    Dim tLen As Integer = Me.Count
    Dim tReturn As New sEDBeamsHRS(tLen)
    Dim isJoined(tLen) As Boolean
    Dim tCnt As Integer = 0
    Dim tPrefix As String = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeamHRS.MemberIDPrefix))
    Dim i, j As Integer
    '--- init the ID's
    For i = 1 To tLen
      ' IDNames are rewritten as sequence numbers before matching, so SimilarList entries use the
      ' new numbering.
      Me.Items(i).IDName = cApp.FormatSeqNumber("", i, tLen)
    Next i

    '--- now step through all the beams
    For i = 1 To tLen
      ' A beam not yet joined starts a new group; its MasterID is its own index and its Caption is
      ' the prefix plus the group count.
      If Not isJoined(i) Then
        tCnt += 1
        isJoined(i) = True
        tReturn.Items(tCnt).IsMaster = True
        Me.Items(i).IsMaster = True
        Me.Items(i).MasterID = i.ToString
        Me.Items(i).Caption = tPrefix & tCnt.ToString
        Me.Items(i).SimilarList = Me.Items(i).IDName
        ' Copied after the master fields are set on Me, so the returned master carries them.
        tReturn(tCnt) = Me.Items(i)
        For j = 1 To tLen
          If Not isJoined(j) Then
            ' Only beams still unjoined are compared, so each beam joins the first master it
            ' matches. If beams 1 and 3 match among four, the groups start at 1, 2 and 4, and beam
            ' 3 takes beam 1's caption.
            If cApp.CompareObjectsMatch(Me.Items(i), Me.Items(j), False) Then
              tReturn.Items(tCnt).SimilarList &= "," & Me.Items(j).IDName
              Me.Items(i).SimilarList &= "," & Me.Items(j).IDName
              Me.Items(j).MasterID = Me.Items(i).MasterID
              Me.Items(j).Caption = Me.Items(i).Caption
              isJoined(j) = True
            End If
          End If
        Next j
      End If 'IsJoined
    Next i

    '--- finally
    ReDim Preserve tReturn.Items(tCnt)
    ' Trimmed to one master per group, numbered 1 to the group count.
    Return tReturn
  End Function 'GroupSimilarBeams

  Public Sub AssignIDNameFromPrefs()
    Dim tPrefix As String = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeamHRS.MemberIDPrefix))
    Dim i, j, tLen As Integer
    tLen = Me.Count
    Dim tCnt As Integer = 0
    For i = 1 To tLen
      ' The nth master and every beam sharing its MasterID get the prefix plus n.
      If Me.Items(i).IsMaster Then
        tCnt += 1
        Me.Items(i).Caption = tPrefix & tCnt.ToString
        For j = 1 To tLen
          If Me.Items(j).MasterID = Me.Items(i).MasterID Then
            Me.Items(j).Caption = tPrefix & tCnt.ToString
          End If
        Next j
      End If
    Next i
  End Sub ' AssignIDName

  ''' <summary>
  ''' The beams lying along inPL in plan (both ends on it, within a hundred point-merge
  ''' tolerances), as member ids numbered from 1; the id is the beam's index here.
  ''' </summary>
  Public Function GetMembIDsAlongPolyline(ByVal inPL As sPolyLine2D) As sEDMemberID()
    Dim tIDs(0) As sEDMemberID
    Dim tCnt As Integer = 0
    Dim tTol As Double = cApp.Tol.PointMerge * 100
    For i As Integer = 1 To Me.Count
      Dim tLine As sLine2D = Me.Items(i).CLine.ToLine2D
      If mDetailingETABS.CheckPointOnPolyline(inPL, tLine.Pt1, tTol) And mDetailingETABS.CheckPointOnPolyline(inPL, tLine.Pt2, tTol) Then
        tCnt += 1
        ReDim Preserve tIDs(tCnt)
        tIDs(tCnt) = New sEDMemberID(i, MemberTypes.Beam, DetMaterialTypes.HRS, Me.Items(i).StoryID)
      End If
    Next i
    ' Slot 0 stays empty; with no beam on the polyline, the upper bound is 0.
    Return tIDs
  End Function 'GetMembIDsAlongPolyline

#Region " Read From XML "
  Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    ' Starts with ten slots and grows to ten past the current count when full, which limits ReDim
    ' Preserve copies.
    Dim tInitCnt As Integer = 10
    ReDim Items(tInitCnt)
    tInitCnt = 0
    Do While Not inFile.EOF
      inFile.ReadNextLine()
      Dim tTagText As String = inFile.TagText
      Select Case tTagText
        Case "EDBeamHRS"
          tInitCnt += 1
          If tInitCnt > Items.GetUpperBound(0) Then
            ReDim Preserve Items(tInitCnt + 10)
          End If
          Items(tInitCnt).ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag
          ' Only the end tag trims the array to the beams actually read, so that Count matches
          ' them.
          ReDim Preserve Items(tInitCnt)
          Exit Do
        Case Else
          '--- ignore all other data that does not belong in this structure
      End Select
    Loop
  End Function 'ReadFromXML


#End Region 'Read from XML

#End Region 'Methods for sEDBeamsHRS structure

End Structure 'sEDBeamsHRS

#End Region 'sEDBeamsHRS Structures

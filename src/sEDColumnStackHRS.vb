Option Compare Text
Option Strict On
Option Explicit On

Imports ZENLELIX.Main
Imports ZENLELIX.Geometry
Imports ZENLELIX.Database
Imports ZENLELIX.DXF
Imports ZENLELIX.Excel


#Region " sEDColumnStackHRS Structure "
''' <summary>
''' An ordered chain of columns. In stacks built by GenerateColumnStacks the columns run bottom to
''' top and CLine spans the whole chain.
''' </summary>
Public Structure sEDColumnStackHRS : Implements IComparable
  Public IDName As String
  Public Caption As String
  Public MasterID As String
  Public IsMaster As Boolean
  Public SimilarList As String
  Public CLine As sLine3D
  Public Columns As sEDColumnsHRS

#Region "    methods "
  ''' <summary>
  ''' Sum of member heights. An empty stack gives 0.
  ''' </summary>
  Public Function Height() As Double
    Dim tLen As Integer = Me.Columns.Count
    Dim tReturn As Double
    '---
    For i As Integer = 1 To tLen
      tReturn += Me.Columns.Item(i).Height
    Next i
    Return tReturn
  End Function 'Height


  '''<summary>
  ''' the "LowestStoryID" = highest number
  '''</summary>
  '''<returns>
  '''the StoryID
  '''</returns>
  '''<remarks></remarks>
  Public Function LowestStoryID() As Integer
    ' A higher StoryID means a lower story, so the base is the maximum. The search starts at 0,
    ' so an empty stack returns 0.
    Dim tLen As Integer = Me.Columns.Count
    Dim tBotStoryID As Integer
    '--- init
    '---
    For i As Integer = 1 To tLen
      tBotStoryID = Math.Max(tBotStoryID, Me.Columns.Item(i).StoryID)
    Next i
    Return tBotStoryID
  End Function 'BotStoryID

  '''<summary>
  ''' returns the rotation of the column on the lowest story
  ''' - use "TopStoryID" -- highest = 0, bot = lowest
  ''' - use "LowestStoryID" highest = highest
  '''</summary>
  '''<returns>
  '''the rotation angle is returned
  ''' - in degrees -- POSIVIE MEANS CCW 
  '''</returns>
  '''<remarks></remarks>
  Public Function GetBaseAngle() As Double
    ' Returns XSAngle of the first column on the base story, or 0 when the stack is empty.
    Dim tLen As Integer = Me.Columns.Count
    Dim tStoryID As Integer = Me.LowestStoryID
    Dim i As Integer
    Dim tCol As sEDColumnHRS
    '--- init
    If tLen > 0 Then
      For i = 1 To tLen
        tCol = Me.Columns.Item(i)
        If tCol.StoryID = tStoryID Then
          Return Me.Columns.Item(i).XSAngle
        End If
      Next i
    Else
      Return 0
    End If
  End Function 'GetBaseAngle

  '''<summary>
  ''' the "TopStoryID" = lowest number
  '''</summary>
  '''<returns>
  '''the StoryID
  '''</returns>
  '''<remarks></remarks>
  Public Function TopStoryID() As Integer
    Dim tLen As Integer = Me.Columns.Count
    ' Sentinel for the minimum search. An empty stack returns 100000.
    Dim tTopStoryID As Integer = 100000
    '--- init
    For i As Integer = 1 To tLen
      tTopStoryID = Math.Min(tTopStoryID, Me.Columns.Item(i).StoryID)
    Next i
    Return tTopStoryID
  End Function 'TopStoryID

  '''<summary>
  ''' Determines if this sEDColumnStackHRS is valid
  ''' all we check here is does it really exist and is it vertical
  '''</summary>
  '''<return>True if valid</return>
  Public Function IsValid() As Boolean
    ' Same vertical test as for a single column, applied to the stack line.
    If (Me.CLine.Length > 0) AndAlso _
    ((cApp.IsEqual(Me.CLine.Pt1.X, Me.CLine.Pt2.X)) And _
    (cApp.IsEqual(Me.CLine.Pt1.Y, Me.CLine.Pt2.Y)) And _
    (Me.CLine.Pt2.Z > Me.CLine.Pt1.Z)) Then
      Return True
    End If
  End Function


  ''' <summary>
  ''' Ranges of consecutive columns sharing a section IDName. X1 and X2 take the Min and Max of Z,
  ''' so line direction does not matter. The result is 1-based and trimmed to the range count. An
  ''' empty stack returns only the unused slot 0.
  ''' </summary>
  Public Function GenerateXSRange() As sSDXSRange()
    Dim tLen As Integer = Me.Columns.Count
    Dim j As Integer
    Dim tCnt As Integer
    Dim i As Integer
    Dim tReturn(tLen) As sSDXSRange
    '---
    If tLen > 0 Then
      ' The first column always opens a range.
      tCnt += 1
      tReturn(tCnt).XS = Me.Columns.Item(1).XSection
      tReturn(tCnt).X1 = Math.Min(Me.Columns.Item(1).CLine.Pt1.Z, Me.Columns.Item(1).CLine.Pt2.Z)
      tReturn(tCnt).X2 = Math.Max(Me.Columns.Item(1).CLine.Pt1.Z, Me.Columns.Item(1).CLine.Pt2.Z)
      j = 2
      Do While j <= tLen
        For i = j To tLen
          If Me.Columns.Item(i).XSection.IDName = tReturn(tCnt).XS.IDName Then
            tReturn(tCnt).X1 = Math.Min(tReturn(tCnt).X1, Math.Min(Me.Columns.Item(i).CLine.Pt1.Z, Me.Columns.Item(i).CLine.Pt2.Z))
            tReturn(tCnt).X2 = Math.Max(Me.Columns.Item(i).CLine.Pt1.Z, Me.Columns.Item(i).CLine.Pt2.Z)
          Else
            ' A new section opens a new range, and the scan resumes after this column.
            j = i + 1
            tCnt += 1
            tReturn(tCnt).XS = Me.Columns.Item(i).XSection
            tReturn(tCnt).X1 = Math.Min(Me.Columns.Item(i).CLine.Pt1.Z, Me.Columns.Item(i).CLine.Pt2.Z)
            tReturn(tCnt).X2 = Math.Max(Me.Columns.Item(i).CLine.Pt1.Z, Me.Columns.Item(i).CLine.Pt2.Z)
            Exit For
          End If
        Next i
        '--- all the remaining columns share this section
        If i > tLen Then Exit Do
      Loop
      ReDim Preserve tReturn(tCnt)
    End If
    Return tReturn
  End Function 'GenerateXSRange

  ''' <summary>
  ''' Groups this stack's columns by CompareObjectsMatch into masters, each with a comma-joined
  ''' SimilarList of IDNames. The result is trimmed to the group count. Captions use the main-beam
  ''' member prefix preference.
  ''' </summary>
  Public Function GetSimilarColumns() As sEDColumnsHRS
    Dim tLen As Integer = Me.Columns.Count
    Dim tReturn As New sEDColumnsHRS(tLen)
    Dim isJoined(tLen) As Boolean
    Dim tCnt As Integer = 0
    Dim tPrefix As String = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeamHRS.MemberIDPrefix))
    Dim i, j As Integer
    '--- init the ID's
    For i = 1 To tLen
      tReturn.Items(i).IDName = cApp.FormatSeqNumber("", i, tLen)
    Next i

    '--- now step through all the columns
    For i = 1 To tLen
      If Not isJoined(i) Then
        tCnt += 1
        ' Copies the whole column into the result, replacing the IDName preset above with the
        ' column's own.
        tReturn(tCnt) = Me.Columns.Item(i)
        isJoined(i) = True
        tReturn.Items(tCnt).IsMaster = True
        tReturn.Items(tCnt).MasterID = i.ToString
        tReturn.Items(tCnt).Caption = tPrefix & tCnt.ToString
        tReturn.Items(tCnt).SimilarList = Me.Columns.Item(i).IDName
        For j = 1 To tLen
          If Not isJoined(j) Then
            If cApp.CompareObjectsMatch(Me.Columns.Item(i), Me.Columns.Item(j), False) Then
              tReturn.Items(tCnt).SimilarList &= "," & Me.Columns.Item(j).IDName
              tReturn.Items(tCnt).MasterID = i.ToString
              isJoined(j) = True
            End If
          End If
        Next j
      End If 'IsJoined
    Next i

    '--- finally
    ReDim Preserve tReturn.Items(tCnt)
    Return tReturn
  End Function 'GetSimilarColumns

  Public Function GeneratePlanPolygons() As sPolygons2D
    Dim tColumn As sEDColumnHRS
    '--- get the polys
    tColumn = Me.Columns.Item(1)
    Dim tReturn As sPolygons2D = tColumn.XSection.GetPolygons(True)

    '--- finally
    Return tReturn
  End Function 'GeneratePlanPolygons

  '''<summary>
  ''' Compares the length and the columns of this stack with another stack
  '''</summary>
  '''<param name="obj">the Other sEDColumnStackHRS object</param>
  '''<returns>the ObjectCompareResults value as an Integer</returns>
  '''<remarks></remarks>
  Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
    ' Returns None when lengths differ. Otherwise columns are compared by position: any mismatch
    ' gives NoMatch, else PartailMatch.
    Dim tRtnVal As ObjectCompareResults = ObjectCompareResults.None
    Dim tFromObj As sEDColumnStackHRS
    Dim tBool As Boolean
    Try
      tFromObj = CType(obj, sEDColumnStackHRS)
      If cApp.IsEqual(Me.CLine.Length, tFromObj.CLine.Length) Then
        '--- check the xsection
        tBool = (tFromObj.Columns.Count <> Me.Columns.Count)
        If tFromObj.Columns.Count = Me.Columns.Count Then
          For i As Integer = 1 To Me.Columns.Count
            If Not cApp.CompareObjectsMatch(Me.Columns.Item(i), tFromObj.Columns.Item(i), False) Then
              tBool = True
              Exit For
            End If
          Next i
        End If
        If tBool Then
          tRtnVal = ObjectCompareResults.NoMatch ' complete new base angle and have to create a new XS
        Else
          tRtnVal = ObjectCompareResults.PartailMatch
        End If
      End If
    Catch ex As Exception
      '--- if bad object type then just fall through
    End Try
    Return tRtnVal

  End Function 'CompareTo

#End Region 'methods

End Structure ' sEDColumnStack base


#End Region 'sEDColumnStackHRS Structure

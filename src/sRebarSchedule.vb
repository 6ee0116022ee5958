' Keeps a list of rebar schedule items in slots 1 to Count, with slot 0 left unused. Bars with
' matching shapes are merged by adding to their numbers, and each new shape gets a mark in the
' preferred style. The list can be drawn as a seven-column table, split into side-by-side tables
' when too tall. Count returns the array's upper bound, so Add, Purge and every loop treat slots
' 1..Count as the live items. Option Compare Text makes string comparisons, including the
' mark-style Select Case, ignore case.
Option Compare Text

Imports System.Drawing

Partial Public Structure sRebarSchedule

  Public IDName As String
  Public Items() As sRebarSchedItem

  ''' <summary>
  ''' ReDim makes inCount+1 slots, so New(3) gives Count 3 with default items in slots 1 to 3.
  ''' </summary>
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub

  Public Function Count() As Integer
    ' The upper bound serves as the item count because slot 0 is never filled, so a schedule reset
    ' by Clear reports 0.
    If Items IsNot Nothing Then Return Items.GetUpperBound(0)
    Return 0
  End Function
  Default Public Property Item(ByVal Index As Integer) As sRebarSchedItem
    Get
      ' Only the upper limit is checked: an index above Count returns Nothing and the setter
      ' ignores it, while a negative index still raises an array error.
      If Index <= Count() Then Return Items(Index)
      Return Nothing
    End Get
    Set(ByVal value As sRebarSchedItem)
      If Index <= Count() Then Items(Index) = value
    End Set
  End Property

  ''' <summary>
  ''' Keeps a single unused slot 0, so Count becomes 0 and the next Add writes to slot 1.
  ''' </summary>
  Public Sub Clear()
    ReDim Items(0)
  End Sub

  Public Function AssignBarMark(ByVal inBS As sRebarShape, ByVal inCount As Integer) As String
    Dim MatchFound As Boolean = False
    Dim MatchIndex As Integer
    Dim Count As Integer = Me.Count()

    Dim Sep As String = cAppDet.GetNetBarMarkSep(cAppDet.PrefMain.Gen.BarMarkSepMark)

    ' Straight bars with Curtail or Joggle ends are compared as if both ends were Cut, so such
    ' bars match a stored bar with cut ends and share its mark.
    Dim tBS As sRebarShape = inBS
    With tBS
      Select Case .ShapeCode
        Case RebarShapeCodes.Straight
          Select Case .StartCode
            Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
              .StartCode = RebarEndCodes.Cut
          End Select
          Select Case .EndCode
            Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
              .EndCode = RebarEndCodes.Cut
          End Select
      End Select
    End With

    Dim bs As sRebarShape
    For cnt As Integer = 1 To Count
      bs = Items(cnt).BarShape
      With bs
        Select Case .ShapeCode
          Case RebarShapeCodes.Straight
            Select Case .StartCode
              Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
                .StartCode = RebarEndCodes.Cut
            End Select
            Select Case .EndCode
              Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
                .EndCode = RebarEndCodes.Cut
            End Select
        End Select
      End With
      ' The search stops at the first matching item, so earlier items take priority.
      If cApp.CompareObjectsMatch(tBS, bs, False) Then
        MatchFound = True
        MatchIndex = cnt
        Exit For
      End If
    Next cnt

    ' On a match, the existing item absorbs inCount bars and keeps its mark, and no item is added.
    If MatchFound And (MatchIndex <= Count) Then
      Items(MatchIndex).Numbers += inCount
      AssignBarMark = Items(MatchIndex).BarShape.Mark
    Else
      ' The new item is built from the caller's inBS, not the normalised copy, so it keeps its
      ' original end codes.
      Dim RBS As New sRebarSchedItem(inBS, inCount)
      Dim NewIndex As Integer = Count + 1
      Select Case cAppDet.PrefMain.Gen.BarMarkStyle
        Case "MK-01, MK02..."
          ' The new mark uses the next index: with 2 items it is "MK" & Sep & "3".
          AssignBarMark = "MK" & Sep & NewIndex.ToString
        Case "801, T16-01..."
          ' Desig must be non-empty, because Substring(0, 1) raises an error on an empty string.
          Dim Str As String = inBS.Desig.Substring(0, 1).ToUpper
          Dim MarkDesig As String = inBS.Desig
          Select Case Str
            Case "T", "M"
            Case Else
              MarkDesig = cApp.RebarSet.GetDesigWithoutSymbol(inBS.Desig)
          End Select
          ' The "0#" format pads the index to two digits, so 7 gives "07" and 12 gives "12".
          AssignBarMark = MarkDesig & Sep & Format(NewIndex, "0#")
        Case "A, B, AB..."
          AssignBarMark = cApp.IntegerToAlpabet(NewIndex)
        Case Else
          ' Unrecognised styles always use a hyphen and ignore Sep.
          AssignBarMark = "MK-" & (Count + 1).ToString
      End Select
      RBS.BarShape.Mark = AssignBarMark
      Add(RBS)
    End If

  End Function

  ' adds structure to existing one
  Public Sub Add(ByVal inAns As sRebarSchedule)
    Dim cnt2 As Integer
    Dim Count2 As Integer = inAns.Count()
    Dim Count As Integer = Me.Count()
    ' Preserve keeps the existing slots, and the incoming items 1..Count2 follow them in order. An
    ' empty inAns leaves the list unchanged.
    ReDim Preserve Items(Count + Count2)
    For cnt2 = 1 To Count2
      Items(Count + cnt2) = inAns.Item(cnt2)
    Next cnt2
  End Sub

  ' adds structure to existing one
  Public Sub Add(ByVal inAns As sRebarSchedItem)
    Dim Count As Integer = Me.Count()
    ReDim Preserve Items(Count + 1)
    Items(Count + 1) = inAns
  End Sub

  ' removes remaining Items whose Alive flag is false
  Public Sub Purge()
    Dim cnt, cnt2 As Integer
    Dim Count As Integer = Me.Count()
    cnt2 = 0
    ' Live items are packed into slots 1..cnt2 in their original order.
    Dim ans(Count) As sRebarSchedItem
    For cnt = 1 To Count
      If Items(cnt).Alive Then
        cnt2 += 1
        ans(cnt2) = Items(cnt)
      End If
    Next cnt

    ' Items is replaced only when something was dropped. If every item is dead, one slot remains
    ' and Count becomes 0.
    If cnt2 <> Count Then
      ReDim Preserve ans(cnt2)
      Items = ans
    End If
  End Sub

  Public Function RebarTableView(ByVal inCap As String) As sView2D

    Dim Ans As New sView2D(inCap)

    Dim NItems As Integer = Count()
    Dim Nlines As Integer = NItems + 1
    ' There is one header line plus one line per item, so an empty schedule still gets a two-line
    ' table.
    If Nlines = 1 Then Nlines = 2
    Dim Ncols As Integer = 7

    ' Each line is 0.25 tall, plus 0.5. For example, 10 items give 11 lines and h = 3.25.
    Dim h As Double = Nlines * 0.25 + 0.5
    Dim maxH As Double = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 3
    Dim w As Double = 6.5
    Dim LenUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, True)
    Dim WUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWPerL, True)
    Dim WtUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWeight, True)

    Dim gt As New cGrEntTable(0, 0, w, h, Nlines, Ncols, True, True, True, "1111", False)
    With gt
      .HeaderLines = 1
      Dim NextLine As Integer = 1
      .UseAllCapText = False
      .Caption = inCap
      .BorderFormat = New sDrawProperties(Color.Black, 2)

      .DefineColumn(1, 0.7, "Sr. No", HorAlignTypes.Mid)
      .DefineColumn(2, 1.0, "Bar Mark", HorAlignTypes.Left)
      .DefineColumn(3, 0.5, "Dia.", HorAlignTypes.Mid)
      .DefineColumn(4, 0.5, "Shape Code", HorAlignTypes.Mid)
      .DefineColumn(5, 1.0, "Cut Length", HorAlignTypes.Mid)
      .DefineColumn(6, 0.75, "Numbers", HorAlignTypes.Mid)
      .DefineColumn(7, 1.0, "Total Length", HorAlignTypes.Mid)

      .DefineRow(NextLine, 1.25, VerAlignTypes.Low, "Sr. No.", "Bar Mark", "Dia.", "Shape Code", "Cut Length " & LenUnit, "Numbers", "Total Length " & LenUnit)
      .SetRowFormat(NextLine, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)

      Dim CL, TL As String
      Dim BM, BS, NB As String
      Dim std As DetStandards
      std = cAppDet.DetActivation.DetStandards
      For cnt As Integer = 1 To NItems
        CL = cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(Items(cnt).BarShape.CutLength)
        BM = Items(cnt).BarShape.Mark
        BS = Items(cnt).BarShape.Desig
        NB = Items(cnt).BarShape.GetCodeBasedShapeID(std)
        ' Total length is Numbers times CutLength before conversion, so 12 bars of 2.5 give 30.
        TL = cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(Items(cnt).Numbers * Items(cnt).BarShape.CutLength)
        .DefineRow(cnt + 1, 0.5, VerAlignTypes.Low, cnt.ToString, BM, BS, NB, CL, Items(cnt).Numbers.ToString, TL)
      Next
    End With
    Ans.Caption.Visible = False

    ' split the table

    If h > maxH Then
      Dim tt As sTextTable = gt.TextTable
      ' For example, h = 9.5 with maxH = 4 gives 3 tables, placed at X offsets 0, 7 and 14 when w
      ' is 6.5.
      Dim NTables As Integer = Math.Ceiling(h / maxH)
      With tt
        Dim lst As sTextTables = .SplitEqually(NTables)
        For cnt2 As Integer = 1 To lst.Count
          lst.Tables(cnt2).TransGlobal.Dx = (cnt2 - 1) * (w + 0.5)
          lst.Tables(cnt2).Border.X1 = (cnt2 - 1) * (w + 0.5)
          Ans.Tables.Add(lst.Tables(cnt2))
        Next
      End With
    Else
      Ans.Tables.Add(gt.TextTable)
    End If

    Ans.UpdateEntitiesList()
    Ans.ComputeBounds()
    Return Ans

  End Function

  Public Function RebarScheduleView(ByVal inCap As String) As sView2D
    ' Indian detailing reuses the BS 8666 layout, and any other standard falls back to ACI 315.
    Select Case cAppDet.DetActivation.DetStandards
      Case DetStandards.ACI_315_05
        Return RebarScheduleView_ACI_315(inCap)
      Case DetStandards.BS_8666_05
        Return RebarScheduleView_BS_8666_05(inCap)
      Case DetStandards.Indian
        Return RebarScheduleView_BS_8666_05(inCap)
      Case Else
        Return RebarScheduleView_ACI_315(inCap)
    End Select
  End Function

  Private Function RoundedBarLength(ByVal inL As Double) As String
    ' A zero or negative length is shown as "-" instead of a formatted value.
    If inL > 0 Then Return cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(inL) Else Return "-"
  End Function

End Structure

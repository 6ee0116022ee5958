Option Compare Text

Imports System.Drawing

Partial Public Structure sRebarSchedule

  ''' <summary>
  ''' Weight of steel per unit volume: 490 lb per cubic foot is 0.2836 lb per cubic inch.
  ''' GenerateRebarBOQ turns it into the model weight unit (BOQWeight) per model length cubed.
  ''' </summary>
  Private Const mySteelUnitWt As Double = 490.0# / 1728.0#

  ''' <summary>
  ''' The bar bending schedule in the ACI 315 layout: mark, size, number, cut length, bend type and
  ''' the bend dimensions A to E of ACI 315.
  ''' </summary>
  Private Function RebarScheduleView_ACI_315(ByVal inCap As String) As sView2D
    Return RebarScheduleTableView(inCap, DetStandards.ACI_315_05, _
        New String() {"Mark", "Size", "No.", "Length", "Type", "A", "B", "C", "D", "E"})
  End Function

  ''' <summary>
  ''' The bar bending schedule in the BS 8666 layout: bar mark, type and size, number, length of
  ''' each bar, shape code and the shape dimensions A to E of BS 8666. The lengths are the cut
  ''' lengths BS 8666 gives for the shape codes it lists.
  ''' </summary>
  Private Function RebarScheduleView_BS_8666_05(ByVal inCap As String) As sView2D
    Return RebarScheduleTableView(inCap, DetStandards.BS_8666_05, _
        New String() {"Bar Mark", "Type and Size", "No. of Bars", "Length of Each Bar", "Shape Code", "A", "B", "C", "D", "E/R"})
  End Function

  ''' <summary>
  ''' One line per schedule item under the ten headings. The shape code and dimensions come from
  ''' the bar for the standard, which also stores that standard's cut length in the bar, so the
  ''' rebar table and the bill of quantities then show the same length. Zero dimensions show as
  ''' "-". A table taller than the sheet is split into tables side by side, as RebarTableView does.
  ''' </summary>
  Private Function RebarScheduleTableView(ByVal inCap As String, ByVal inStd As DetStandards, ByVal inHeads() As String) As sView2D

    Dim Ans As New sView2D(inCap)

    Dim NItems As Integer = Count()
    Dim Nlines As Integer = NItems + 1
    If Nlines = 1 Then Nlines = 2
    Dim Ncols As Integer = 10

    Dim h As Double = Nlines * 0.25 + 0.5
    Dim maxH As Double = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 3
    Dim w As Double = 8.0
    Dim LenUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, True)

    Dim gt As New cGrEntTable(0, 0, w, h, Nlines, Ncols, True, True, True, "1111", False)
    With gt
      .HeaderLines = 1
      .UseAllCapText = False
      .Caption = inCap
      .BorderFormat = New sDrawProperties(Color.Black, 2)

      .DefineColumn(1, 1.0, inHeads(0), HorAlignTypes.Left)
      .DefineColumn(2, 0.7, inHeads(1), HorAlignTypes.Mid)
      .DefineColumn(3, 0.7, inHeads(2), HorAlignTypes.Mid)
      .DefineColumn(4, 1.0, inHeads(3), HorAlignTypes.Mid)
      .DefineColumn(5, 0.6, inHeads(4), HorAlignTypes.Mid)
      For cnt As Integer = 6 To 10
        .DefineColumn(cnt, 0.8, inHeads(cnt - 1), HorAlignTypes.Mid)
      Next

      .DefineRow(1, 1.25, VerAlignTypes.Low, inHeads(0), inHeads(1), inHeads(2), inHeads(3) & " " & LenUnit, inHeads(4), _
                 inHeads(5), inHeads(6), inHeads(7), inHeads(8), inHeads(9))
      .SetRowFormat(1, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)

      For cnt As Integer = 1 To NItems
        Dim dims() As Double = Items(cnt).BarShape.GetCodeBasedDims(inStd)
        Dim NB As String = Items(cnt).BarShape.GetCodeBasedShapeID(inStd)
        .DefineRow(cnt + 1, 0.5, VerAlignTypes.Low, Items(cnt).BarShape.Mark, Items(cnt).BarShape.Desig, _
                   Items(cnt).Numbers.ToString, RoundedBarLength(Items(cnt).BarShape.CutLength), NB, _
                   RoundedBarLength(dims(1)), RoundedBarLength(dims(2)), RoundedBarLength(dims(3)), _
                   RoundedBarLength(dims(4)), RoundedBarLength(dims(5)))
      Next
    End With
    Ans.Caption.Visible = False

    If h > maxH Then
      Dim tt As sTextTable = gt.TextTable
      Dim NTables As Integer = Math.Ceiling(h / maxH)
      Dim lst As sTextTables = tt.SplitEqually(NTables)
      For cnt2 As Integer = 1 To lst.Count
        lst.Tables(cnt2).TransGlobal.Dx = (cnt2 - 1) * (w + 0.5)
        lst.Tables(cnt2).Border.X1 = (cnt2 - 1) * (w + 0.5)
        Ans.Tables.Add(lst.Tables(cnt2))
      Next
    Else
      Ans.Tables.Add(gt.TextTable)
    End If

    Ans.UpdateEntitiesList()
    Ans.ComputeBounds()
    Return Ans

  End Function

  ''' <summary>
  ''' Bill of quantities of the schedule: one line per bar designation, in the order the
  ''' designations first appear, with the number of bars, their total cut length, the weight per
  ''' length (bar area times the steel unit weight) and the total weight, and a last line with the
  ''' totals. The cut lengths are those of the current detailing standard, as in the schedule.
  ''' </summary>
  Public Function GenerateRebarBOQ(ByVal inCap As String) As sView2D

    Dim Ans As New sView2D(inCap)
    Dim std As DetStandards = cAppDet.DetActivation.DetStandards

    Dim NItems As Integer = Count()
    Dim desigs(NItems) As String
    Dim nums(NItems) As Integer
    Dim lens(NItems) As Double
    Dim NDesigs As Integer = 0
    For cnt As Integer = 1 To NItems
      Items(cnt).BarShape.GetCodeBasedDims(std)
      Dim found As Integer = 0
      For d As Integer = 1 To NDesigs
        If desigs(d) = Items(cnt).BarShape.Desig Then found = d : Exit For
      Next
      If found = 0 Then
        NDesigs += 1
        found = NDesigs
        desigs(found) = Items(cnt).BarShape.Desig
      End If
      nums(found) += Items(cnt).Numbers
      lens(found) += Items(cnt).Numbers * Items(cnt).BarShape.CutLength
    Next

    Dim Nlines As Integer = NDesigs + 2
    Dim Ncols As Integer = 6
    Dim h As Double = Nlines * 0.25 + 0.5
    Dim w As Double = 6.0
    Dim LenUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQLength, True)
    Dim WUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWPerL, True)
    Dim WtUnit As String = cApp.WorkUnits.UnitLabel(DataTypes.BOQWeight, True)

    Dim gt As New cGrEntTable(0, 0, w, h, Nlines, Ncols, True, True, True, "1111", False)
    With gt
      .HeaderLines = 1
      .UseAllCapText = False
      .Caption = inCap
      .BorderFormat = New sDrawProperties(Color.Black, 2)

      .DefineColumn(1, 0.6, "Sr. No", HorAlignTypes.Mid)
      .DefineColumn(2, 0.8, "Bar Size", HorAlignTypes.Mid)
      .DefineColumn(3, 0.8, "Numbers", HorAlignTypes.Mid)
      .DefineColumn(4, 1.2, "Total Length", HorAlignTypes.Mid)
      .DefineColumn(5, 1.2, "Unit Weight", HorAlignTypes.Mid)
      .DefineColumn(6, 1.4, "Total Weight", HorAlignTypes.Mid)

      .DefineRow(1, 1.25, VerAlignTypes.Low, "Sr. No.", "Bar Size", "Numbers", "Total Length " & LenUnit, "Unit Weight " & WUnit, "Total Weight " & WtUnit)
      .SetRowFormat(1, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)

      Dim totNums As Integer = 0
      Dim totLen As Double = 0
      Dim totWt As Double = 0
      ' Weights are in the model weight unit and lengths in the model length unit; the unit weight
      ' is shown per model BOQ length, as its display factor takes it.
      Dim mu As sDOItemUnits = cAppDet.PrefMain.Units.ModelItemUnits
      Dim wu As cWorkUnitsZENLELIX = cApp.WorkUnits
      Dim dens As Double = mySteelUnitWt * wu.ComputeForceConverionFactor(BasicUnitTypes.Pound, mu.BOQWeight) / _
                           wu.ComputeLengthConverionFactor(BasicUnitTypes.Inch, mu.Length) ^ 3
      Dim perBOQLen As Double = 1 / wu.ComputeLengthConverionFactor(mu.Length, mu.BOQLength)
      For d As Integer = 1 To NDesigs
        Dim unitWt As Double = cApp.RebarSet.Area(desigs(d)) * dens
        .DefineRow(d + 1, 0.5, VerAlignTypes.Low, d.ToString, desigs(d), nums(d).ToString, _
                   cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(lens(d)), _
                   cApp.WorkUnits.ConvertUnitAndFormatNumber(unitWt * perBOQLen, DataTypes.BOQWPerL), _
                   cApp.WorkUnits.ConvertUnitAndFormatNumber(unitWt * lens(d), DataTypes.BOQWeight))
        totNums += nums(d)
        totLen += lens(d)
        totWt += unitWt * lens(d)
      Next
      .DefineRow(NDesigs + 2, 0.5, VerAlignTypes.Low, "", "Total", totNums.ToString, _
                 cApp.WorkUnits.ConvertUnitAndFormatBarLengthForBOQ(totLen), "", _
                 cApp.WorkUnits.ConvertUnitAndFormatNumber(totWt, DataTypes.BOQWeight))
      .SetRowFormat(NDesigs + 2, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)
    End With
    Ans.Caption.Visible = False
    Ans.Tables.Add(gt.TextTable)

    Ans.UpdateEntitiesList()
    Ans.ComputeBounds()
    Return Ans

  End Function

End Structure

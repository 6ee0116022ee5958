' Builds two schematic 2D views for the detailing display: a cut-off diagram of top and bottom
' bars over an exterior span and the next interior span, and a table of bar shape codes chosen by
' the active detailing standard. The cut-off diagram works in fixed view units rather than real
' lengths, and places each bar from the fractional lengths held in the span rules. Private helpers
' create lines, text boxes, dimension lines and scaled bar polylines, each tagged with the name of
' an RCDetViewItems member. Row helpers fill an sTextTable row with a label and a finalized
' sub-view. Finished views are wrapped in cGrView2D and marked current.
Option Compare Text
Option Explicit On

Imports CSINAControls

Partial Friend Module mRebarShapeAndExtent
    ''' <summary>
    ''' Top bars come from inTop on two layers and are drawn only where their fractions are
    ''' positive; bottom bars come from inBot and are always drawn. The Ln or Lo labels and the span
    ''' dimension caption follow inTop.UseLn alone. Horizontal positions are in view units, while
    ''' bar lengths are multiplied by BarScale because GetRebarPline divides them back down.
    ''' </summary>
    Public Function RebarCurtailmentView(ByVal inCap As String, ByVal inTop As sDOBarCurtailRulesSpan, ByVal inBot As sDOBarCurtailRulesSpan) As cGrView2D
        'this function develops a view of the top and bottom bar cut-off lengths
        'over an exterior span and the adjacent interior span.
        Dim BarGap, SectorSpace, TXLG, TXSM, BotH, TopH, ViewH, ExtSpan, IntSpan As Double
        Dim ExtLapStr, IntLapStr As String
        Dim MB As sPolygon2D
        Dim BarScale As Double
        Dim SpanLbl As String
        Dim MyView As sView2D
        ' Exterior support centerline; the 1.5 units to its left hold the Top Bars and Bottom Bars
        ' row labels.
        Dim SuppX As Double = 1.5
        'set dimensions
        ExtSpan = 3
        IntSpan = 2
        ' With ExtSpan 3 this is 0.15, so each support band is drawn 0.3 wide.
        SectorSpace = 0.05 * ExtSpan 'half width of the support band
        ' 1.5 + 3 + 2 = 6.5; the interior span runs out to the right edge with no far support
        ' drawn.
        Dim ViewW As Double = SuppX + ExtSpan + IntSpan
        BotH = 2.25
        TopH = 1.75
        ' ViewH is 4, with the bottom-bar zone from y 0 to 2.25 and the top-bar zone from 2.25 to
        ' 4.
        ViewH = BotH + TopH
        TXSM = cApp.CurrentTextSizeInInch
        TXLG = cApp.CurrentTextSizeInInch
        ' BarGap is a quarter of the text size and insets bar ends from the support faces.
        BarGap = TXLG * 0.25

        MyView = New sView2D(inCap)
        Dim BarY As Double
        Dim MySize As New sRectangle2D(0.0#, 0.0#, ViewW, ViewH)
        MB = New sPolygon2D(MySize)
        MB.DisplayTag = RCDetViewItems.TableOutline.ToString
        MyView.Areas.Add(MB)
        ' The caption sits centered two text heights above the frame, which is why the view's own
        ' caption is hidden later.
        MyView.Annotations.Add(GetText(inCap, ViewW * 0.5, ViewH + TXSM * 2, RCDetViewItems.TableHeadText))
        'divider between top and bottom bars
        MyView.Lines.Add(GetLine(0.0#, BotH, ViewW, BotH, RCDetViewItems.TableLines))
        'exterior support
        MyView.Lines.Add(GetLine(SuppX - SectorSpace, TXSM, SuppX - SectorSpace, ViewH - TXSM, RCDetViewItems.BeamOL))
        ' Each support is three vertical lines: outline faces at plus and minus SectorSpace around
        ' a centerline, stopping one text height inside the top and bottom of the frame.
        MyView.Lines.Add(GetLine(SuppX, TXSM, SuppX, ViewH - TXSM, RCDetViewItems.BeamCL))
        MyView.Lines.Add(GetLine(SuppX + SectorSpace, TXSM, SuppX + SectorSpace, ViewH - TXSM, RCDetViewItems.BeamOL))
        'interior support
        MyView.Lines.Add(GetLine(SuppX + ExtSpan - SectorSpace, TXSM, SuppX + ExtSpan - SectorSpace, ViewH - TXSM, RCDetViewItems.BeamOL))
        MyView.Lines.Add(GetLine(SuppX + ExtSpan, TXSM, SuppX + ExtSpan, ViewH - TXSM, RCDetViewItems.BeamCL))
        MyView.Lines.Add(GetLine(SuppX + ExtSpan + SectorSpace, TXSM, SuppX + ExtSpan + SectorSpace, ViewH - TXSM, RCDetViewItems.BeamOL))

        ' GetRebarPline scales geometry by 1/BarScale, so lengths are passed in at 75 times view
        ' size; for example ExtL.FracLen1 of 0.3 gives (0.3*3 + 0.15)*75 = 78.75, which comes out
        ' as a 1.05-unit bar.
        BarScale = 75
        If inTop.UseLn Then
            SpanLbl = "Ln"
        Else
            SpanLbl = "Lo"
        End If

        'first layer of top bars
        BarY = BotH + TopH * 0.7
        ' The first top layer sits at y = 3.475 (2.25 + 0.7*1.75). The exterior bar starts BarGap
        ' inside the outer support face, and adding SectorSpace to its length puts the cut end
        ' FracLen1 of the span past the support centerline, shifted by BarGap.
        If inTop.ExtL.FracLen1 > 0 Then
            MyView.Plines.Add(GetRebarPline(inTop.ExtL.StartBend1, RebarEndCodes.Cut, inTop.ExtL.FracLen1 * ExtSpan * BarScale + SectorSpace * BarScale, BarScale, True, SuppX - SectorSpace + BarGap, BarY, RCDetViewItems.ColumnOL))
            MyView.Annotations.Add(GetText(CStr(inTop.ExtL.FracLen1) & "x" & SpanLbl, SuppX + SectorSpace + TXLG, BarY + TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText("'TF'", SuppX + SectorSpace + 2 * TXLG, BarY - 1.2 * TXSM, RCDetViewItems.TendonForceR))
        End If
        ' The interior bar straddles the interior support: it starts Int1.FracLen1*ExtSpan left of
        ' the centerline and is (Int1 + Int2) fractions long, both fractions measured against
        ' ExtSpan. With 0.3 on each side it runs from x 3.6 to 5.4. Either fraction being positive
        ' is enough to draw it.
        If inTop.Int1.FracLen1 + inTop.Int2.FracLen1 > 0 Then
            MyView.Plines.Add(GetRebarPline(RebarEndCodes.Cut, RebarEndCodes.Cut, (inTop.Int1.FracLen1 + inTop.Int2.FracLen1) * ExtSpan * BarScale, BarScale, True, SuppX + ExtSpan - inTop.Int1.FracLen1 * ExtSpan, BarY, RCDetViewItems.ColumnOL))
            MyView.Annotations.Add(GetText(CStr(inTop.Int1.FracLen1) & "x" & SpanLbl, SuppX + ExtSpan - SectorSpace - TXLG * 0.25, BarY + TXSM, Color.Black, 10, HorAlignTypes.Right, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText(CStr(inTop.Int2.FracLen1) & "x" & SpanLbl, SuppX + ExtSpan + SectorSpace + TXLG, BarY + TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText("'TC'", SuppX + ExtSpan - SectorSpace - TXLG * 0.25, BarY - 1.2 * TXSM, RCDetViewItems.TendonForceL))
        End If

        'second layer of top bars
        BarY = BotH + TopH * 0.3
        ' The second top layer sits at y = 2.775 (2.25 + 0.3*1.75), with the same placement rules
        ' driven by FracLen2 and StartBend2.
        If inTop.ExtL.FracLen2 > 0 Then
            MyView.Plines.Add(GetRebarPline(inTop.ExtL.StartBend2, RebarEndCodes.Cut, inTop.ExtL.FracLen2 * ExtSpan * BarScale + SectorSpace * BarScale, BarScale, True, SuppX - SectorSpace + BarGap, BarY, RCDetViewItems.ColumnOL))
            MyView.Annotations.Add(GetText(CStr(inTop.ExtL.FracLen2) & "x" & SpanLbl, SuppX + SectorSpace + TXLG, BarY + TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText("'TE'", SuppX + SectorSpace + TXLG, BarY - 1.2 * TXSM, RCDetViewItems.TendonForceR))
        End If
        If inTop.Int1.FracLen2 + inTop.Int2.FracLen2 > 0 Then
            MyView.Plines.Add(GetRebarPline(RebarEndCodes.Cut, RebarEndCodes.Cut, (inTop.Int1.FracLen2 + inTop.Int2.FracLen2) * ExtSpan * BarScale, BarScale, True, SuppX + ExtSpan - inTop.Int1.FracLen2 * ExtSpan, BarY, RCDetViewItems.ColumnOL))
            MyView.Annotations.Add(GetText(CStr(inTop.Int1.FracLen2) & "x" & SpanLbl, SuppX + ExtSpan - SectorSpace - TXLG * 0.25, BarY + TXSM, Color.Black, 10, HorAlignTypes.Right, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText(CStr(inTop.Int2.FracLen2) & "x" & SpanLbl, SuppX + ExtSpan + SectorSpace + TXLG, BarY + TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
            MyView.Annotations.Add(GetText("'T'", SuppX + ExtSpan - SectorSpace - TXLG * 0.25, BarY - 1.2 * TXSM, RCDetViewItems.TendonForceL))
        End If

        'first layer of bottom bars
        BarY = BotH * 0.5
        ' The first bottom layer at y = 1.125 ignores the fractions. The exterior bar runs from 2
        ' BarGaps inside the exterior outer face to 2 BarGaps short of the interior support's far
        ' face. The interior bar starts 2 BarGaps inside that support's near face, so the two
        ' overlap by 2*SectorSpace - 4*BarGap over it.
        MyView.Plines.Add(GetRebarPline(inBot.ExtL.StartBend1, RebarEndCodes.Cut, (ExtSpan + SectorSpace * 2 - 4 * BarGap) * BarScale, BarScale, False, SuppX - SectorSpace + 2 * BarGap, BarY, RCDetViewItems.ColumnOL))
        ' The interior bar is 0.95 of IntSpan long and raised half a text height, so the lapped
        ' bars are drawn apart rather than on top of each other.
        MyView.Plines.Add(GetRebarPline(RebarEndCodes.Cut, RebarEndCodes.Cut, 0.95 * IntSpan * BarScale, BarScale, False, SuppX + ExtSpan - SectorSpace + BarGap * 2, BarY + TXSM * 0.5, RCDetViewItems.ColumnOL))
        ' These dimension lines mark the exterior embedment, from the bar start to the support's
        ' inner face, and the interior lap overlap; each is labelled with its MinLap string.
        MyView.DimLines.Add(GetDimLine("-", SuppX - SectorSpace + BarGap * 2, BarY - 1.2 * TXSM, SuppX + SectorSpace, BarY - 1.2 * TXSM, Color.Black, 8, HorAlignTypes.Right, VerAlignTypes.Mid))
        MyView.DimLines.Add(GetDimLine("-", SuppX + ExtSpan - SectorSpace + BarGap * 2, BarY - 1.2 * TXSM, SuppX + ExtSpan + SectorSpace - BarGap * 2, BarY - 1.2 * TXSM, Color.Black, 8, HorAlignTypes.Right, VerAlignTypes.Mid))
        ' MinLap is converted and formatted in the current work units; the exterior label uses
        ' ExtL and the interior label uses Int1.
        ExtLapStr = cApp.WorkUnits.ConvertUnitAndFormatBarLength(inBot.ExtL.MinLap)
        IntLapStr = cApp.WorkUnits.ConvertUnitAndFormatBarLength(inBot.Int1.MinLap)
        MyView.Annotations.Add(GetText(ExtLapStr, SuppX + SectorSpace, BarY - 1.2 * TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
        MyView.Annotations.Add(GetText(IntLapStr, SuppX + ExtSpan + SectorSpace, BarY - 1.2 * TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
        MyView.Annotations.Add(GetText("'BF'", SuppX + SectorSpace + 2 * TXLG, BarY + TXSM, RCDetViewItems.TendonForceR))
        MyView.Annotations.Add(GetText("'BC'", SuppX + ExtSpan + SectorSpace + TXLG, BarY + 1.5 * TXSM, RCDetViewItems.TendonForceR))

        'second layer of bottom bars
        BarY = BotH * 0.75
        ' The second bottom layer sits at y = 1.6875. The exterior bar starts ExtL.FracLen2 of the
        ' span in from the exterior centerline, less SectorSpace and plus 2 BarGaps, and its
        ' length leaves Int1.FracLen2 of the span clear before the interior centerline. With both
        ' fractions at 0.1 it starts at 1.65 + 2*BarGap and is 2.55 long.
        MyView.Plines.Add(GetRebarPline(inBot.ExtL.StartBend2, RebarEndCodes.Cut, (1 - inBot.ExtL.FracLen2 - inBot.Int1.FracLen2) * ExtSpan * BarScale + SectorSpace * BarScale, BarScale, False, SuppX + inBot.ExtL.FracLen2 * ExtSpan - SectorSpace + BarGap * 2, BarY, RCDetViewItems.ColumnOL))
        ' The interior bar starts Int2.FracLen2*ExtSpan right of the interior centerline and is
        ' shortened by the same amount, so its far end stays at 0.95*IntSpan past the centerline
        ' (x 6.4). With 0.1 it starts at 4.8 and is 1.6 long.
        MyView.Plines.Add(GetRebarPline(RebarEndCodes.Cut, RebarEndCodes.Cut, (0.95 * IntSpan - inBot.Int2.FracLen2 * ExtSpan) * BarScale, BarScale, False, SuppX + ExtSpan + inBot.Int2.FracLen2 * ExtSpan, BarY + TXSM * 0.5, RCDetViewItems.ColumnOL))
        MyView.Annotations.Add(GetText(CStr(inBot.ExtL.FracLen2) & "x" & SpanLbl, SuppX + SectorSpace, BarY - 1.2 * TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
        MyView.Annotations.Add(GetText(CStr(inBot.Int1.FracLen2) & "x" & SpanLbl, SuppX + ExtSpan - SectorSpace, BarY - 1.2 * TXSM, Color.Black, 10, HorAlignTypes.Right, VerAlignTypes.Mid))
        MyView.Annotations.Add(GetText(CStr(inBot.Int2.FracLen2) & "x" & SpanLbl, SuppX + ExtSpan + SectorSpace, BarY - 1.2 * TXSM, Color.Black, 10, HorAlignTypes.Left, VerAlignTypes.Mid))
        MyView.Annotations.Add(GetText("'BE'", SuppX + SectorSpace + 2 * TXLG, BarY + TXSM, RCDetViewItems.TendonForceR))
        MyView.Annotations.Add(GetText("'B'", SuppX + ExtSpan + inBot.Int2.FracLen2 * ExtSpan + TXLG, BarY + 1.5 * TXSM, RCDetViewItems.TendonForceR))

        'span dimension and labels
        BarY = BotH * 0.3
        ' The span dimension at y = 0.675 runs between the inner faces of the exterior span's
        ' supports (x 1.65 to 4.35), and the span names sit two text heights below it.
        If inTop.UseLn Then
            MyView.DimLines.Add(GetDimLine("Clear Span, Ln", SuppX + SectorSpace, BarY, SuppX + ExtSpan - SectorSpace, BarY, RCDetViewItems.SlabXSDim))
        Else
            MyView.DimLines.Add(GetDimLine("C/C Span, L0", SuppX + SectorSpace, BarY, SuppX + ExtSpan - SectorSpace, BarY, RCDetViewItems.SlabXSDim))
        End If
        MyView.Annotations.Add(GetText("Exterior Span", SuppX + ExtSpan * 0.5, BarY - 2 * TXSM, RCDetViewItems.TableText))
        MyView.Annotations.Add(GetText("Interior Span", SuppX + ExtSpan + IntSpan * 0.5, BarY - 2 * TXSM, RCDetViewItems.TableText))
        ' The row labels sit one text height in from the left, level with the middle of the top
        ' zone and three quarters of the way up the bottom zone.
        MyView.Annotations.Add(GetText("Top Bars", TXLG, BotH + 0.5 * TopH, RCDetViewItems.TendonForceR))
        MyView.Annotations.Add(GetText("Bottom Bars", TXLG, 0.75 * BotH, RCDetViewItems.TendonForceR))

        MyView.Caption.Visible = False

        ' These are called once every entity has been added, so the entity list and bounds cover
        ' the whole drawing before it is wrapped.
        MyView.UpdateEntitiesList()
        MyView.ComputeBounds()
        RebarCurtailmentView = New cGrView2D
        RebarCurtailmentView.View2D = MyView
        RebarCurtailmentView.IsCurrent = True
        RebarCurtailmentView.AssignViewPropsFromViewOpts()

    End Function
    '---------------------------------------------------------------------------------
    Private Function GetLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, _
                             ByVal inDispTag As RCDetViewItems) As sLine2D
        'this function, assumes that parameters are defines and simply extracts a drawing line.
        GetLine = New sLine2D(inX1, inY1, inX2, inY2)
        GetLine.DisplayTag = inDispTag.ToString
    End Function
    '---------------------------------------------------------------------------------
    Private Function GetText(ByVal inCap As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inDispTag As RCDetViewItems) As sTextBox
        'this function, assumes that parameters are defines and simply extracts a text box.
        GetText = New sTextBox(inCap, New sPoint2D(inX1, inY1), 0.0#)
        GetText.DisplayTag = inDispTag.ToString
    End Function
    '---------------------------------------------------------------------------------
    Private Function GetDimLine(ByVal inCap As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, ByVal inDispTag As RCDetViewItems) As sDimLine2D
        'this function, assumes that parameters are defined and simply extracts a dimension line.
        GetDimLine = New sDimLine2D(inCap, inX1, inY1, inX2, inY2)
        GetDimLine.DisplayTag = inDispTag.ToString
    End Function
    '-----------------------------------------------------------------------------------
    Private Function GetRebarPline(ByVal inEnd1 As RebarEndCodes, ByVal inEnd2 As RebarEndCodes, ByVal inL As Double, _
         ByVal inScale As Double, ByVal inFlipX As Boolean, ByVal inDx As Double, ByVal inDy As Double, _
          ByVal inDispTag As RCDetViewItems) As sPolyLine2D
        'this function makes a straight bar with the requested ends.
        Dim S As sRebarShape
        ' The bar is built as a straight "#8" shape in bar units and outlined with
        ' GetDoubleOffsetPLine(1.25) to give it drawn width, then scaled by 1/inScale into view
        ' units.
        S = New sRebarShape("#8", 1)
        S.MakeStraight(inEnd1, inEnd2, inL)
        GetRebarPline = S.GetElevationViewPline()
        GetRebarPline = GetRebarPline.GetDoubleOffsetPLine(1.25)
        ' Scaling comes before the move, so inDx and inDy are used in view units as given.
        ' Mirroring also comes before the move and so acts on the bar before it is placed; top
        ' bars pass True and bottom bars pass False.
        GetRebarPline.Scale(1 / inScale, 1 / inScale)
        If inFlipX Then
            GetRebarPline.FlipAboutAxis(FlipAxisTypes.GlobalX)
        End If
        GetRebarPline.Move(inDx, inDy)
        GetRebarPline.DisplayTag = inDispTag.ToString
    End Function
    '----------------------------------------------------------------------
    Public Function RebarShapeTableView() As cGrView2D
        'this function simply calls the table generated to provide the 2d view.
        Dim MyView As sView2D

        Dim CodeView As New cGrView2D
        ' Each standard maps to a table builder. Indian and any unlisted standard use the BS 8666
        ' builder, and only BS 8666 and Indian get the BS 8666 caption. Unlike the cut-off view,
        ' no view properties are assigned from the view options here.
        Select Case cAppDet.DetActivation.DetStandards
            Case DetStandards.ACI_315_05
                MyView = RebarShapesTable_ACI_315_05("Rebar Shape Codes")
            Case DetStandards.BS_8666_05
                MyView = RebarShapesTable_BS_8666_05("Rebar Shape Codes (BS 8666)")
            Case DetStandards.Indian
                MyView = RebarShapesTable_BS_8666_05("Rebar Shape Codes (BS 8666)")
            Case Else
                MyView = RebarShapesTable_BS_8666_05("Rebar Shape Codes")
        End Select
        CodeView.View2D = MyView
        CodeView.IsCurrent = True
        Return CodeView

    End Function
    '--------------------------------------------------------------
    Private Sub AddRowToShapeTable(ByRef inTab As sTextTable, ByVal inRow As Integer, ByVal inCode As String, ByVal inShape As RebarShapeCodes, ByVal inEnd1 As RebarEndCodes, ByVal inEnd2 As RebarEndCodes, ByVal inMar As sMargins2D)
        'this function adds the prototype to each of the shapes in the list
        Dim V As sView2D
        Dim aRS As sRebarShape
        inTab.DefineRow(inRow, 0.8, 3, inCode, "")

        'transform the raw view into the view for the table.
        aRS = New sRebarShape("#4", 0.5)
        Select Case inShape
            Case RebarShapeCodes.Straight
                aRS.MakeStraight(inEnd1, inEnd2, 36)
            Case RebarShapeCodes.UunEqqual
            Case RebarShapeCodes.Rectangular
                If inEnd1 = RebarEndCodes.Bend135 Then
                    aRS.MakeTieRect45End(24, 18)
                Else
                    aRS.MakeTieRect90End(24, 18)
                End If
            Case RebarShapeCodes.RectangularLapped
                If inEnd1 = RebarEndCodes.Bend135 Then
                    aRS.MakeTieRectLap45End(24, 18)
                Else
                    aRS.MakeTieRectLap90End(24, 18)
                End If
        End Select
        V = aRS.GetElevationView(True, False)
        V.FinalizeView()
        inTab.AddCellView(inRow, inRow + 1, 2, 3, V, inMar)

    End Sub
    '---------------------------------------------------------------
    Private Sub AddRowToNotationTable(ByRef inTab As sTextTable, ByVal inRow As Integer, ByVal inCode As String, ByVal inMar As sMargins2D)
        'this function adds the sample bar callout for the notation in the list
        Dim B2, B1, Mk2, Mk1 As String
        Dim MyView As sView2D
        Dim aRC As String
        inTab.DefineRow(inRow, 0.8, 3, inCode, "")

        Mk2 = "MK-11"
        B1 = "#8"
        Mk1 = "MK-12"
        B2 = "#8"
        MyView = New sView2D("")
        ' Both branches build the same bottom-surface, strip A callout from fixed sample marks and
        ' sizes, so inCode changes only the row label.
        Select Case inCode
            Case "Slab/Mat Plan"
                aRC = cAppDet.GenerateRebarCall(Mk2, B1, 6, Mk1, B2, 8, 6.5, SurfaceLocations.Bottom, RebarStripLayerTypes.StripA, RebarPlacementCodes.None, RebarPlacementCodes.None)
                MyView.Annotations.Add(New sTextBox(aRC, New sPoint2D(0.0, 0.0), 0, RCDetViewItems.BeamNo.ToString))
            Case Else
                aRC = cAppDet.GenerateRebarCall(Mk2, B1, 6, Mk1, B2, 8, 6.5, SurfaceLocations.Bottom, RebarStripLayerTypes.StripA, RebarPlacementCodes.None, RebarPlacementCodes.None)
                MyView.Annotations.Add(New sTextBox(aRC, New sPoint2D(0.0, 0.0), 0, RCDetViewItems.BeamNo.ToString))

        End Select
        'transform the raw view into the view for the table.
        MyView.FinalizeView()
        inTab.AddCellView(inRow, inRow + 1, 2, 3, MyView, inMar)

    End Sub
End Module

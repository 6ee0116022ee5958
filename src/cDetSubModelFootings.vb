' Builds the drawing views of the footings sub-model. DefineDefaultViews registers a layout plan,
' a footings table and a bill-of-quantities view in myBaseViews. GenerateNewView later switches on
' each view's ViewType and hands it to a generator, which stores its drawing in inView.View2D. The
' table generator writes one row per master footing. Each row takes its sizes from the bounds of
' the footing's first slab outline and its bar text from bottom layers 1 and 2. The fixed typical
' section from TypicalFootingView is then added next to the table, while rebar table, schedule and
' BOQ drawings come from the shared myRebarSched.
Option Compare Text

Imports SelteVo.ZENLELIXLicense
Imports ZENLELIXUtilsLibrary

Partial Public Class cDetSubModelFootings
    Inherits cDetailedSubModel

    ''' <summary>
    ''' The parameterless constructor builds the XML tag from the enum name, giving
    ''' "DetSubModelFootings".
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MemberType = MemberTypes.SubModel
        XMLTag = "DetSubModel" & DetModelTypes.Footings.ToString
    End Sub
    ''' <summary>
    ''' Unlike the parameterless constructor, this one sets neither MemberType nor XMLTag here and
    ''' leaves everything to the base constructor.
    ''' </summary>
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New(inCap, inType)

    End Sub

    Public Overrides Sub DefineDefaultViews()
        Dim scaleX, scaleY As Double
        scaleX = cAppDet.PrefMain.Memb.Footing.DefScales.ScaleFraming
        scaleY = scaleX
        Dim defCutLine As New sLine3D
        Dim defLabelLoc As New sPoint3D
        Dim newView As cDetBaseView
        ' The plan view uses the footing framing scale on both axes, since scaleY is copied from
        ' scaleX.
        newView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Footing Layout Plan ", MemberDetViewTypes.Framing, scaleX, scaleY, Me)
        newView.DetModelType = ModelType

        myBaseViews.Add(newView, "")

        ' The table and BOQ views use unit scale, all-zero bounds, the default cut line and label
        ' point, and the labels "Rebar Table" and "BOQ".
        Dim blankBnds As New sBounds3D(0, 0, 0, 0, 0, 0)

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Footings Table", _
                                 MemberDetViewTypes.Table, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "Rebar Table")

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Footings Bill of Quantities", _
                                 MemberDetViewTypes.BOQ, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "BOQ")

        ' Binding to this sub-model and setting myIsDefViewDefined happen only after all three
        ' views exist.
        myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
    End Sub

    ''' <summary>
    ''' Dispatches on inView.ViewType; a type not listed leaves inView unchanged and returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.Table
                Return GenerateTableView(inView)
            Case MemberDetViewTypes.RebarTable
                GenerateRebarTableView(inView)
            Case MemberDetViewTypes.RebarSchedule
                GenerateRebarScheduleView(inView)
            Case MemberDetViewTypes.BOQ
                GenerateBOQView(inView)

        End Select
        Return FunctionResponse.NotOK
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Return GenerateFootingFramingView(inView)
    End Function
    ''' <summary>
    ''' These three helpers each replace inView.View2D with a drawing from myRebarSched titled by
    ''' the view caption: the rebar table, the rebar schedule and the bill of quantities.
    ''' </summary>
    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarTableView(inView.Caption)
    End Function
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)
    End Function
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)
    End Function
    ''' <summary>
    ''' A typical footing section drawn under the footings table, in the table's units: the
    ''' footing with a column stub on it, the layer-A bottom bars along the section with the
    ''' layer-B bars as dots on them, and labels for the table's Lx, T, Rebars-A and Rebars-B.
    ''' </summary>
    Private Function TypicalFootingView() As sView2D
        Dim tView As New sView2D("Typical Footing")
        Dim tW As Double = 4        ' footing width
        Dim tT As Double = 0.8      ' footing depth
        Dim tC As Double = 0.12     ' cover
        Dim tTop As Double = -2     ' top of the footing
        ' The depth hangs below the top, so a top of -2 and a depth of 0.8 put the bottom at -2.8.
        Dim tBot As Double = tTop - tT
        ' Index 0 stays unused, points 1 to 4 run anticlockwise from the bottom-left corner, and
        ' point 5 repeats point 1 to close the outline.
        Dim tPts(5) As sPoint2D
        tPts(1) = New sPoint2D(0, tBot)
        tPts(2) = New sPoint2D(tW, tBot)
        tPts(3) = New sPoint2D(tW, tTop)
        tPts(4) = New sPoint2D(0, tTop)
        tPts(5) = tPts(1)
        Dim tPg As New sPolygon2D(tPts)
        tPg.DispTag = RCDetViewItems.FootingOL.ToString
        tView.Areas.Add(tPg)

        Dim tLine As New sLine2D(tW / 2 - 0.4, tTop, tW / 2 - 0.4, tTop + 1)
        tLine.DispTag = RCDetViewItems.ColumnOL.ToString
        tView.Lines.Add(tLine)
        tLine = New sLine2D(tW / 2 + 0.4, tTop, tW / 2 + 0.4, tTop + 1)
        tLine.DispTag = RCDetViewItems.ColumnOL.ToString
        tView.Lines.Add(tLine)

        ' The layer-A bar lies one cover above the bottom and runs from x = 0.12 to 3.88.
        Dim tBarY As Double = tBot + tC
        tLine = New sLine2D(tC, tBarY, tW - tC, tBarY)
        tLine.DispTag = RCDetViewItems.RebarSlabXSEle.ToString
        tView.Lines.Add(tLine)
        Dim tNDots As Integer = 8
        For i As Integer = 0 To tNDots - 1
            ' The eight dots span x = 0.22 to 3.78 in 7 equal gaps of 3.56 / 7, about 0.51, and
            ' their centres sit 0.06 above the bar line.
            Dim tDot As New sPoint2D(tC + 0.1 + i * (tW - 2 * tC - 0.2) / (tNDots - 1), tBarY + 0.06)
            tDot.Dia = 0.08
            tDot.DispTag = RCDetViewItems.RebarSlabXSXs.ToString
            tView.Points.Add(tDot)
        Next

        ' Lx goes under the bottom, T to the right at mid-depth, and the two bar labels over the
        ' left and right quarters of the bar.
        tView.Annotations.Add(New sTextBox("Lx", New sPoint2D(tW / 2, tBot - 0.3), 0, RCDetViewItems.TableText.ToString))
        tView.Annotations.Add(New sTextBox("T", New sPoint2D(tW + 0.3, (tTop + tBot) / 2), 0, RCDetViewItems.TableText.ToString))
        tView.Annotations.Add(New sTextBox("Rebars-A", New sPoint2D(tW / 4, tBarY + 0.3), 0, RCDetViewItems.TableText.ToString))
        tView.Annotations.Add(New sTextBox("Rebars-B", New sPoint2D(3 * tW / 4, tBarY + 0.3), 0, RCDetViewItems.TableText.ToString))
        tView.Caption.MainText = "Typical Footing"
        tView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        Return tView
    End Function

    Private Function GenerateTableView(ByRef inView As cDetBaseView) As FunctionResponse

        Dim newView As New sView2D(inView.Caption)
        ' The first pass counts master footings, giving one row each plus the header row; with no
        ' masters nRows is raised to 2.
        Dim nObjs As Integer = DetObjects.Count
        Dim nRows As Integer = 1
        Dim detFooting As cDetObjFootingRC
        For i As Integer = 0 To nObjs - 1
            detFooting = CType(DetObjects.Item(i), cDetObjFootingRC)
            If detFooting.IsMaster Then nRows += 1
        Next
        If nRows = 1 Then nRows = 2 'for headers and widths
        Dim maxCols As Integer = 8
        ' tableWidth grows by half a unit per row plus half, so 4 masters give 5 rows and 3.0; the
        ' split test below compares it with maxTableHt, the drawing's net height less 3.
        Dim tableWidth As Double = nRows * 0.5 + 0.5
        Dim maxTableHt As Double = cAppDet.PrefMain.Drg.Setup.GetNetHeight - 3
        Dim colWidth As Double = 9
        Dim unitLabel As String = cApp.WorkUnits.UnitLabel(DataTypes.Length, True)

        Dim newTable As New cGrEntTable(0.0, 0.0, colWidth, tableWidth, nRows, maxCols, True, True, True, "1111", False)
        ' Row 1 is the header, so data rows start at row 2.
        newTable.HeaderLines = 1

        Dim cnt As Integer = 0

        With newTable
            .UseAllCapText = False
            .Caption = inView.Caption
            .BorderFormat = New sDrawProperties(Color.Black, 2)
            .DefineColumn(1, 0.7, "Sr. No", HorAlignTypes.Mid)
            .DefineColumn(2, 0.75, "Type", HorAlignTypes.Left)
            .DefineColumn(3, 0.75, "Nos", HorAlignTypes.Mid)
            .DefineColumn(4, 0.75, "Lx", HorAlignTypes.Mid)
            .DefineColumn(5, 0.75, "Ly", HorAlignTypes.Mid)
            .DefineColumn(6, 0.75, "T", HorAlignTypes.Mid)
            .DefineColumn(7, 1.25, "Rebars-A", HorAlignTypes.Mid)
            .DefineColumn(8, 1.25, "Rebars-B", HorAlignTypes.Mid)
            .DefineRow(1, 1.25, VerAlignTypes.Mid, "Sr. No.", "Type", "Nos", "Lx", "Ly", "T", "Rebars-A", "Rebars-B")

            .SetRowFormat(1, Color.Black, Color.White, 10, True, False, VerAlignTypes.Mid, False, 0)

            Dim detStds As DetStandards = cAppDet.DetActivation.DetStandards

            Dim sdObj As sSDSlabObject
            ' The second pass writes the cnt-th master into row cnt + 1 in DetObjects order; a
            ' footing that is not a master shows up only through its master's Nos count.
            For i As Integer = 0 To nObjs - 1
                detFooting = CType(DetObjects.Item(i), cDetObjFootingRC)
                If detFooting.IsMaster Then
                    cnt += 1
                    ' Nos is the length of the array of similar object IDs, e.g. an upper bound of
                    ' 2 gives "3".
                    Dim foot() As String = detFooting.GetSimilarDetObjIDs(False, False)
                    sdObj = detFooting.SDSlabObject
                    ' Lx and Ly are the X and Y extents of the first slab outline's mid-plane
                    ' bounds, and T is its thickness, each converted to working units and
                    ' formatted.
                    Dim sol As sSDSlabOutline = sdObj.Slabs.Item(1)
                    Dim owr As New sBounds2D(0)
                    sol.MidPlane.UpdateBounds(owr)
                    Dim slabNo As String = detFooting.Caption
                    Dim nos As String = CStr(foot.GetUpperBound(0) + 1)
                    Dim lx As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(owr.Width, DataTypes.Length)
                    Dim ly As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(owr.Height, DataTypes.Length)
                    Dim t As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(sol.Thickness, DataTypes.Length)
                    ' Rebars-A and Rebars-B take the bar text of bottom layers 1 and 2.
                    Dim botBarsA As String = detFooting.GetBotBarsInLayer(1)
                    Dim botBarsB As String = detFooting.GetBotBarsInLayer(2)
                    newTable.DefineRow(cnt + 1, 0.5, VerAlignTypes.Mid, cnt.ToString, slabNo, nos, lx, ly, t, botBarsA, botBarsB)
                End If
            Next
        End With

        Dim tfView As sView2D = TypicalFootingView()

        newView.Caption.Visible = False
        ' The table is split once tableWidth plus 5 exceeds maxTableHt, into ceil(tableWidth /
        ' maxTableHt) parts. With maxTableHt 20, a tableWidth of 18 gives one part and 30 gives
        ' two. Part j is shifted right by (j - 1) × 9.5, which is the column width plus a 0.5 gap.
        If tableWidth + 5 > maxTableHt Then
            Dim tt As sTextTable = newTable.TextTable
            Dim tableParts As Integer = CInt(Math.Ceiling(tableWidth / maxTableHt))
            Dim tabs As sTextTables = tt.SplitEqually(tableParts)
            For j As Integer = 1 To tabs.Count
                tabs.Tables(j).TransLocal.Dx = (j - 1) * (colWidth + 0.5)
                tabs.Tables(j).Border.X1 = (j - 1) * (colWidth + 0.5)
                newView.Tables.Add(tabs.Tables(j))
            Next
        Else
            newView.Tables.Add(newTable.TextTable)
            ' Only the unsplit table moves the typical section down 4 units; in the split case the
            ' section keeps the position TypicalFootingView gave it.
            tfView.Move(0, -4)
        End If

        ' The entity list and bounds are refreshed after the typical section is added, so they
        ' include it before the view goes to inView.
        newView.Add(tfView)
        newView.UpdateEntitiesList()
        newView.ComputeBounds()

        inView.View2D = newView

    End Function
End Class

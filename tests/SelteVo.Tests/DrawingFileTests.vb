Imports System.Globalization
Imports System.Drawing

''' <summary>
''' Drawing files: a drawing page exported to DXF (cDXFWriter) and read back (cDXFReader), to DWG
''' through the AutoCAD stand-in, and to XML and read back; and the export dialog.
''' </summary>
Public Class DrawingFileTests

    ''' <summary>
    ''' The SAFE start with the detailer's view options (layers and their AutoCAD colours), and a
    ''' page as the detailer lays one out: one view with two slab edges, a top bar, a column number,
    ''' a fitted caption and a dimension line with extension lines, each on its view-option layer.
    ''' </summary>
    Private Function MakePage(ByVal inCaption As String) As cDrawing
        Dim tView As New sView2D("S1")
        Dim tL As New sLine2D(1, 2, 11, 2) : tL.DispTag = "SlabOL" : tView.Lines.Add(tL)
        tL = New sLine2D(1, 2, 1, 8.35) : tL.DispTag = "SlabOL" : tView.Lines.Add(tL)
        Dim tPL As New sPolyLine2D(3)
        tPL.Points(1) = New sPoint2D(2, 3) : tPL.Points(2) = New sPoint2D(10, 3) : tPL.Points(3) = New sPoint2D(10, 7.25)
        tPL.DispTag = "RebarSlabPlanTop" : tView.Plines.Add(tPL)
        tView.Annotations.Add(New sTextBox("C1", New sPoint2D(5, 5), 0, "ColumnNo"))
        Dim tFit As New sTextBox("SLAB S1", New sPoint2D(2, 6))
        tFit.FitInRect = True : tFit.Rectangle = New sRectangle2D(2, 6, 6, 1)
        tFit.DrawProps = cApp.GetDrawPropertiesFromViewOpts("MemberDesc", OutputDevices.GDIPlus)
        tFit.TextProps.HAlign = HorAlignTypes.Mid : tFit.TextProps.VAlign = VerAlignTypes.Mid
        tView.Annotations.Add(tFit)
        Dim tDim As New sDimLine2D("10", New sPoint2D(1, 0.5), New sPoint2D(11, 0.5), New sPoint2D(11, 2))
        tDim.DispTag = "SlabDim" : tView.DimLines.Add(tDim)
        tView.FinalizeView()
        Dim tGrView As New cGrView2D
        tGrView.View2D = tView
        Dim tDrg As New cDrawing(inCaption, cAppDet.PrefMain.Drg.Setup)
        tDrg.GrViews.Add(tGrView, "")
        Return tDrg
    End Function

    Private Sub StartWithViewOptions()
        StartApp("SAFE")
        Call New cDetailerSAFE().InitializeViewProperties()
    End Sub

    Private Shared Function Pt(ByVal inPt As sPoint2D) As String
        Return inPt.X.ToString("0.##", CultureInfo.InvariantCulture) & "," & inPt.Y.ToString("0.##", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function NewFolder() As String
        Dim tDir As String = Path.Combine(Path.GetTempPath(), "SelteVoDrg" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(tDir)
        Return tDir
    End Function

    ''' <summary>
    ''' The page's own entities (not the border and title block, on "General") as the reader gives
    ''' them back: lines and polylines with their layer and points, and texts with their layer,
    ''' text and insertion point.
    ''' </summary>
    Private Shared Function ReadBack(ByVal inFile As String) As String()
        Dim tR As New cDXFReader
        Assert.Equal(FunctionResponse.OK, tR.ReadNativeModel(inFile))
        Dim tV As sView2D = tR.GetView2D().View2D
        Dim tOut As New List(Of String)
        For i As Integer = 1 To tV.Lines.Count
            If tV.Lines(i).Tag <> "General" Then tOut.Add("LINE " & tV.Lines(i).Tag & " " & Pt(tV.Lines(i).Pt1) & " " & Pt(tV.Lines(i).Pt2))
        Next
        For i As Integer = 1 To tV.Plines.Count
            If tV.Plines(i).Tag <> "General" Then
                tOut.Add("PLINE " & tV.Plines(i).Tag & " " & String.Join(" ", Enumerable.Range(1, tV.Plines(i).Points.Count).Select(Function(k) Pt(tV.Plines(i).Points(k)))))
            End If
        Next
        For i As Integer = 1 To tV.Annotations.Count
            Dim tT As sTextBox = tV.Annotations.Item(i)
            If tT.Tag <> "General" Then tOut.Add("TEXT " & tT.Tag & " " & tT.Text & " " & Pt(tT.RefPoint))
        Next
        Return tOut.ToArray()
    End Function

    <Fact>
    Public Sub PageWrittenToDXFReadsBackWithItsEntitiesLayersAndColours()
        StartWithViewOptions()
        Dim tDir As String = NewFolder()
        Dim tFile As String = Path.Combine(tDir, "Plan 1.dxf")
        ' 25.4 is the scale the export uses for sheets sized in millimetres.
        MakePage("Plan 1").SavetoDXF(tFile, 25.4)

        Dim tR As New cDXFReader
        Assert.Equal(FunctionResponse.OK, tR.ReadNativeModel(tFile))
        ' Layer "0" and then every layer of the view options, each once (both lists from index 1).
        Assert.Equal(New String() {"0"}.Concat(cApp.ViewOptions.Layers.SelectedValues.Skip(1)), tR.GetLayerNames().Skip(1))
        ' Layers in use, with the AutoCAD colour of their view option: 7 (drawn black), 5, 8.
        Dim tOpts As sViewOptions = tR.GetViewOptionsFromLayers()
        Dim tColors As New Dictionary(Of String, Integer)
        For i As Integer = 1 To tOpts.Count
            tColors(tOpts.Item(i).DispTag) = tOpts.Item(i).DrawProps.LineColor.ToArgb
        Next
        Assert.Equal(New String() {"ConcreteEdges", "DimLines", "General", "Rebars", "Text"}, tColors.Keys.OrderBy(Function(k) k))
        Assert.Equal(Color.Black.ToArgb, tColors("ConcreteEdges"))
        Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb, tColors("Rebars"))
        Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb, tColors("DimLines"))
        Dim tV As sView2D = tR.GetView2D().View2D
        For i As Integer = 1 To tV.Lines.Count
            Assert.Equal(tColors(tV.Lines(i).Tag), tV.Lines(i).DrawProps.LineColor.ToArgb)
        Next

        ' The dimension line comes back as its line and two extension lines, the fitted caption as
        ' MTEXT at the middle of its rectangle; plain text (TEXT) is not read.
        Assert.Equal(New String() {
            "LINE ConcreteEdges 25.4,50.8 279.4,50.8",
            "LINE ConcreteEdges 25.4,50.8 25.4,212.09",
            "LINE DimLines 25.4,50.8 25.4,12.7",
            "LINE DimLines 279.4,50.8 279.4,12.7",
            "LINE DimLines 25.4,12.7 279.4,12.7",
            "PLINE Rebars 50.8,76.2 254,76.2 254,184.15",
            "TEXT Text SLAB S1 127,165.1"}, ReadBack(tFile))
        Directory.Delete(tDir, True)
    End Sub

    ' Each record has its own handle (group 5), the view-option layers past the eleventh
    ' included, and a decimal comma in the user's culture leaves the file as it is.
    <Fact>
    Public Sub PageWrittenToDXFHasUniqueHandlesInAnyCulture()
        StartWithViewOptions()
        Dim tDir As String = NewFolder()
        MakePage("Plan 1").SavetoDXF(Path.Combine(tDir, "A.dxf"), 25.4)
        Dim tLines As String() = File.ReadAllLines(Path.Combine(tDir, "A.dxf"))
        Dim tHandles = Enumerable.Range(0, tLines.Length \ 2).Where(Function(k) tLines(2 * k).Trim = "5").Select(Function(k) tLines(2 * k + 1))
        Assert.Empty(tHandles.GroupBy(Function(h) h).Where(Function(g) g.Count > 1).Select(Function(g) g.Key))
        Dim tCulture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            MakePage("Plan 1").SavetoDXF(Path.Combine(tDir, "B.dxf"), 25.4)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = tCulture
        End Try
        Assert.Equal(tLines, File.ReadAllLines(Path.Combine(tDir, "B.dxf")))
        Directory.Delete(tDir, True)
    End Sub

    ' A title block's MTEXT keeps its height (group 40) and the place of its point on it (group
    ' 71; 9 is bottom right, so the text ends at the point and stands on it); a closed polyline
    ' whose flag also asks for linetype generation (1 + 128) comes back closed; a circle keeps its
    ' centre and radius. Read where the decimal separator is a comma, the file's dot decimals hold.
    <Fact>
    Public Sub MTextPolylineAndCircleReadWithTheirPlacesAndClosingInAnyCulture()
        StartWithViewOptions()
        Dim tFile As String = Path.Combine(NewFolder(), "title.dxf")
        File.WriteAllLines(tFile, New String() {"  0", "SECTION", "  2", "TABLES", "  0", "TABLE", "  2", "LAYER", " 70", "1", _
            "  0", "LAYER", "  2", "0", " 62", "7", "  0", "ENDTAB", "  0", "ENDSEC", "  0", "SECTION", "  2", "ENTITIES", _
            "  0", "MTEXT", "  8", "0", " 10", "2", " 20", "3", " 40", "0.5", " 71", "9", "  1", "NOTE", _
            "  0", "LWPOLYLINE", "  8", "0", " 90", "3", " 70", "129", " 10", "0.5", " 20", "1.25", " 10", "4.75", " 20", "1.25", " 10", "4.75", " 20", "3", _
            "  0", "CIRCLE", "  8", "0", " 10", "2.5", " 20", "1.5", " 30", "0.0", " 40", "0.75", _
            "  0", "ENDSEC", "  0", "EOF"})
        Dim tCulture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Dim tV As sView2D
        Try
            Dim tR As New cDXFReader
            Assert.Equal(FunctionResponse.OK, tR.ReadNativeModel(tFile))
            tV = tR.GetView2D().View2D
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = tCulture
        End Try
        Dim tRect As sRectangle2D = CType(tV.Annotations.Item(1), sTextBox).GetTextRectangle
        Assert.Equal(0.5, tRect.Height, 6)
        Assert.Equal(2.0, tRect.GetX2, 6)
        Assert.Equal(3.0, tRect.Y1, 6)
        Assert.Equal("0.5,1.25 4.75,1.25 4.75,3 0.5,1.25", String.Join(" ", Enumerable.Range(1, tV.Plines(1).Points.Count).Select(Function(k) Pt(tV.Plines(1).Points(k)))))
        Dim tB As sBounds2D = tV.Areas.Item(1).GetBounds()
        Assert.Equal("1.75,0.75 3.25,2.25", Pt(New sPoint2D(tB.MinX, tB.MinY)) & " " & Pt(New sPoint2D(tB.MaxX, tB.MaxY)))
        Directory.Delete(Path.GetDirectoryName(tFile), True)
    End Sub

    <Fact>
    Public Sub PageExportedToDWGListsItsLayersAndEntities()
        StartWithViewOptions()
        Dim tDir As String = NewFolder()
        Dim tFile As String = Path.Combine(tDir, "Plan 1.dwg")
        MakePage("Plan 1").SavetoDWG(tFile, 1.0)

        Dim tLines As String() = File.ReadAllLines(tFile)
        Assert.Contains("LAYER Rebars 5", tLines)
        Assert.Contains("LAYER DimLines 8", tLines)
        Assert.Contains("LAYER General 2", tLines)
        Assert.Contains("LINE ConcreteEdges CONTINUOUS 1,2,0,11,2,0", tLines)
        Assert.Contains("LINE ConcreteEdges CONTINUOUS 1,2,0,1,8.35,0", tLines)
        Assert.Contains("POLYLINE Rebars CONTINUOUS 2,3,0,10,3,0,10,7.25,0", tLines)
        Assert.Contains("LINE DimLines CONTINUOUS 1,2,0,1,0.5,0", tLines)
        Assert.Contains("LINE DimLines CONTINUOUS 1,0.5,0,11,0.5,0", tLines)
        Assert.Contains("MTEXT Text CONTINUOUS 5,6.5,0 size=6 text=SLAB S1", tLines)
        Assert.Single(tLines, Function(l) l.StartsWith("TEXT Text ") And l.EndsWith(" text=C1"))
        Assert.Single(tLines, Function(l) l.StartsWith("TEXT DimLines ") And l.EndsWith(" text=10"))
        Directory.Delete(tDir, True)
    End Sub

    ' A sheet made after a title block was imported writes the imported block, as it shows it.
    <Fact>
    Public Sub SheetWithImportedTitleBlockWritesItToDXFAndDWG()
        StartWithViewOptions()
        Dim tTitle As New sView2D("T")
        Dim tL As New sLine2D(1, 4, 21, 4) : tL.DispTag = "SlabOL" : tTitle.Lines.Add(tL)
        tTitle.FinalizeView()
        cAppDet.PrefMain.Drg.Setup.ImportedTitleView = tTitle
        cAppDet.PrefMain.Drg.Setup.ImportedTitle = True
        Dim tDir As String = NewFolder()
        MakePage("T").SavetoDXF(Path.Combine(tDir, "T.dxf"), 1)
        MakePage("T").SavetoDWG(Path.Combine(tDir, "T.dwg"), 1)
        Assert.Contains("LINE ConcreteEdges 1,4 21,4", ReadBack(Path.Combine(tDir, "T.dxf")))
        Assert.Contains("LINE ConcreteEdges CONTINUOUS 1,4,0,21,4,0", File.ReadAllLines(Path.Combine(tDir, "T.dwg")))
        Directory.Delete(tDir, True)
    End Sub

    <Fact>
    Public Sub PageSavedToXMLReadsBackWithTheSameViewsAndEntities()
        StartWithViewOptions()
        Dim tDir As String = NewFolder()
        Dim tFile As String = Path.Combine(tDir, "Plan 1.XML")
        Assert.Equal(FunctionResponse.OK, MakePage("Plan 1").SavetoXML(tFile))

        ' As cDrawings.ReadFromXML reads each drawing of a drawings file.
        Dim tIn As New cXMLFile(tFile, OpenMode.Input)
        Do Until tIn.EOF OrElse tIn.TagText = "Drawing"
            tIn.ReadNextLine()
        Loop
        Dim tBack As New cDrawing("New", cAppDet.PrefMain.Drg.Setup)
        tBack.ReadFromXML(tIn, "/Drawing")
        tIn.CloseFile()

        Assert.Equal("Plan 1", tBack.Caption)
        Assert.Equal(1, tBack.GrViews.Count)
        Dim tV As sView2D = tBack.GrViews(0).View2D
        Assert.Equal(New Integer() {2, 1, 2, 1}, New Integer() {tV.Lines.Count, tV.Plines.Count, tV.Annotations.Count, tV.DimLines.Count})
        Assert.Equal("1,2 1,8.35", Pt(tV.Lines(2).Pt1) & " " & Pt(tV.Lines(2).Pt2))
        ' Written again, the page read back gives the same file, title block cells included.
        Dim tAgain As String = Path.Combine(tDir, "Again.XML")
        tBack.SavetoXML(tAgain)
        Assert.Equal(File.ReadAllLines(tFile), File.ReadAllLines(tAgain))
        Directory.Delete(tDir, True)
    End Sub

    <Fact>
    Public Sub ExportDialogWritesEveryDrawingToDXF()
        StartWithViewOptions()
        Dim tDir As String = NewFolder()
        cAppDet.Drawings.Add(MakePage("Plan 1"))
        cAppDet.Drawings.Add(MakePage("Plan 2"))

        Dim tDlg As New fCDFileExportDrawings
        tDlg.ModelFile = Path.Combine(tDir, "Slab.fdb")
        tDlg.CurrentDrawing = cAppDet.Drawings(0)
        tDlg.Show()
        tDlg.optAllDrg.Checked = True
        tDlg.optExportDXF.Checked = True
        tDlg.cmdOK.PerformClick()
        tDlg.Close()

        Assert.Equal(UserResponseTypes.OK, tDlg.UserResponse)
        Assert.Equal(New String() {"Slab Plan 1.dxf", "Slab Plan 2.dxf"}, Directory.GetFiles(tDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Contains("PLINE Rebars 2,3 10,3 10,7.25", ReadBack(Path.Combine(tDir, "Slab Plan 2.dxf")))
        Directory.Delete(tDir, True)
    End Sub

End Class

Imports System.Drawing
Imports System.Windows.Forms

Public Class GraphicsTests

    Private Shared Function Pt(ByVal inX As Double, ByVal inY As Double) As sPoint2D
        Return New sPoint2D(inX, inY)
    End Function

    ''' <summary>
    ''' Details the SAFE example as the start does and returns its sheets.
    ''' </summary>
    Private Shared Function DetailSafe() As cDrawings
        StartApp("SAFE")
        cAppDet.Detailer = New cDetailerSAFE
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Return cAppDet.Drawings
    End Function

    <Fact>
    Public Sub ModelPicksEntityAtPointAndInRectangle()
        StartApp("Detailer")
        cApp.Tol.MousePickModel = 0.1
        Dim tModel As New cGraphicModel
        Dim tLine As New cGrEntLine(0, 0, 10, 0)
        Dim tPLine As New cGrEntPolyLine(New sPoint2D() {Nothing, Pt(0, 5), Pt(5, 8), Pt(10, 5)})
        Dim tDim As New cGrEntDimLine(Pt(0, -5), Pt(10, -5), "10'")
        Dim tText As New cGrEntTextInRect(20, 20, "NOTE")
        For Each tEnt As cGraphicObject In New cGraphicObject() {tLine, tPLine, tDim, tText}
            tModel.GrObjects.Add(tEnt, "")
        Next

        ' A click selects as the viewer does: the hit goes to NewSelection and is then merged.
        tModel.SelectAtPoint(2.5, 6.55)
        tModel.AddNewSelectionToSelection()
        Assert.Same(tPLine, tModel.SelectedObjects(0))
        tModel.ClearSelection()
        tModel.SelectAtPoint(5, -5.05)
        Assert.Same(tDim, tModel.NewSelection(0))
        tModel.SelectAtPoint(20, 20)
        Assert.Same(tText, tModel.NewSelection(0))
        tModel.SelectAtPoint(5, 2.5)
        Assert.Equal(0, tModel.NewSelection.Count)

        ' A drag selects what lies wholly inside the rectangle: the line and polyline, not the
        ' dimension below it nor the text far off.
        tModel.ClearSelection()
        tModel.SelectInRectangle(-1, -1, 11, 9)
        tModel.UpdateSelectionFromNewSelection()
        Assert.Equal(New cGraphicObject() {tLine, tPLine}, tModel.SelectedObjects.Cast(Of cGraphicObject).ToArray())

        ' A line picked near it is marked selected; one clicked far off is not.
        Dim tL2D As New sLine2D(0, 0, 10, 0)
        Assert.True(tL2D.SelectAtPoint(5, 0.05) And tL2D.Selected)
        Assert.False(tL2D.SelectAtPoint(5, 3) Or tL2D.Selected)
    End Sub

    ' A radial move turns the selection about the Z axis, then moves it out from the axis by Dr and
    ' up by Dz: a line from 10 to 20 on X moved out by 5 runs from 15 to 25, the axis object rises 4.
    <Fact>
    Public Sub RadialMoveTakesTheSelectionOutAndUp()
        StartApp("Detailer")
        Dim tModel As New cGeometricModel
        Dim tLine As New cGrEntLine(10, 0, 20, 0)
        tModel.GrObjects.Add(tLine, "")
        tLine.Selected = True
        tModel.GeomObjects.Item(0).Selected = True
        Dim tZ As Double = tModel.GeomObjects.Item(0).OriginPoint.Point.Z
        tModel.MoveSelectedRadial(0, 5, 4)
        Assert.Equal({15.0, 25.0}, {tLine.ProjectedBounds.MinX, tLine.ProjectedBounds.MaxX})
        Assert.Equal(tZ + 4, tModel.GeomObjects.Item(0).OriginPoint.Point.Z, 6)
    End Sub

    ' In the viewer a click where two lines cross selects one of them while multi-select is off;
    ' drawing a two-click object (the text editor's callout tools) ends at every second click.
    <Fact>
    Public Sub ViewerClicksSelectOneAndEndEachObjectDraw()
        StartApp("Detailer")
        cApp.Tol.MousePickModel = 0.1
        Using tPic As New PictureBox With {.Width = 400, .Height = 400}
            Dim tViewer As New cGraphicViewerGDI(tPic)
            tViewer.GraphicModel = New cGraphicModel
            tViewer.GraphicModel.GrObjects.Add(New cGrEntLine(0, 0, 10, 10), "")
            tViewer.GraphicModel.GrObjects.Add(New cGrEntLine(0, 10, 10, 0), "")
            tViewer.ResetView(True)
            tViewer.AllowMultiSelect = False
            Dim tDown As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim tAt As PointF = tViewer.DevicePointFromPoint2D(Pt(5, 5))
            tDown.Invoke(tPic, New Object() {New MouseEventArgs(MouseButtons.Left, 1, CInt(tAt.X), CInt(tAt.Y), 0)})
            Assert.Equal(1, tViewer.GraphicModel.SelectedObjects.Count)

            Dim tEnded As Integer
            AddHandler tViewer.DrawEnded, Sub(s, p) tEnded += 1
            tViewer.SetDrawObjectMode(New cGrEntCOExtentWithDots(New sCallOut2D(" Text", 0, 0, 0.1, 0.1)), GrDrawEndModes.TwoClick)
            For tX As Integer = 100 To 250 Step 50
                tDown.Invoke(tPic, New Object() {New MouseEventArgs(MouseButtons.Left, 1, tX, 50, 0)})
            Next
            Assert.Equal(2, tEnded)
        End Using
    End Sub

    ' Redo does again what Undo took back, a move or a handle drag, and a cut or paste is undone; the XY
    ' constraint keeps a move mostly to the left horizontal.
    <Fact>
    Public Sub ViewerRedoesWhatWasUndoneAndUndoesACut()
        StartApp("Detailer")
        cApp.Tol.MousePickModel = 0.1
        cApp.UndoList = New cOperations
        Using tPic As New PictureBox With {.Width = 400, .Height = 400}
            Dim tViewer As New cGraphicViewerGDI(tPic)
            Dim tLine As New cGrEntLine(0, 0, 10, 10)
            tViewer.GraphicModel = New cGraphicModel
            tViewer.GraphicModel.GrObjects.Add(tLine, "")
            tViewer.ResetView(True)
            tViewer.GraphicModel.SelectAll()
            tViewer.SelectionMove(1, 0)
            tViewer.UndoOperation()
            tViewer.RedoOperation()
            Assert.Equal("1,0 1", tLine.Line.Pt1.X & "," & tLine.Line.Pt1.Y & " " & cApp.UndoList.Count)
            tViewer.UndoOperation()
            tViewer.SelectionCut()
            tViewer.UndoOperation()
            Assert.True(tLine.Alive)
            Assert.Equal(0.0, tLine.Line.Pt1.X)
            tViewer.SelectionPaste()
            tViewer.UndoOperation()
            Assert.Equal(1, tViewer.GraphicModel.GrObjects.Cast(Of cGraphicObject).Count(Function(o) o.Alive))

            ' The line's end handle dragged from 10,10 to 12,10, undone and redone.
            Dim tDown As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim tMove As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim tUp As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            For Each tXY As Double() In {New Double() {10, 10}, New Double() {11, 10}, New Double() {12, 10}}
                Dim tAt As PointF = tViewer.DevicePointFromPoint2D(Pt(tXY(0), tXY(1)))
                Dim tArgs As New MouseEventArgs(MouseButtons.Left, 1, CInt(tAt.X), CInt(tAt.Y), 0)
                If tXY(0) = 10 Then tDown.Invoke(tPic, New Object() {tArgs}) Else tMove.Invoke(tPic, New Object() {tArgs})
                If tXY(0) = 12 Then tUp.Invoke(tPic, New Object() {tArgs})
            Next
            Dim tEnd As Double = Math.Round(tLine.Line.Pt2.X, 1)
            tViewer.UndoOperation()
            Dim tBack As Double = Math.Round(tLine.Line.Pt2.X, 1)
            tViewer.RedoOperation()
            Assert.Equal("12 10 " & tEnd & "," & 10, tEnd & " " & tBack & " " & Math.Round(tLine.Line.Pt2.X, 1) & "," & Math.Round(tLine.Line.Pt2.Y, 1))

            tViewer.DrawConstraint = GrDrawContraintTypes.XY
            Dim tPt As sPoint2D = tViewer.GetSnapedPoint(Pt(0, 0), Pt(-10, 2))
            Assert.Equal("-10,0", tPt.X & "," & tPt.Y)
        End Using
    End Sub

    ' A dot extent call-out whose mark and text may both move: a point handle dragged, or moved to a
    ' point (as Undo does), takes the call-out's point there and leaves the text's offset along the
    ' line; the text handle, after the point handles, sets the offset.
    <Fact>
    Public Sub DotExtentCalloutPointHandleMovesItsPoint()
        StartApp("Detailer")
        Dim tCO As New sCallOut2D("A", New sPoints2D(New sPoint2D() {Nothing, Pt(0, 0), Pt(10, 0)}))
        tCO.COType = CallOutTypes.ExtentWithDots
        Dim tEnt As New cGrEntCOExtentWithDots(tCO, False, True, True)
        tEnt.SizingHandles(0).Selected = True
        tEnt.OnMouseMove(New sMouseMovement With {.X = -5, .Y = 0, .Viewer = New cGraphicViewerGDI(New PictureBox)}, GrViewerModes.SelectGen)
        tEnt.MoveHandleTo(1, 15, 0)
        Assert.Equal("-5,0 15,0 0.5,0", tEnt.Callout2D.Points(1).X & "," & tEnt.Callout2D.Points(1).Y & " " &
                     tEnt.Callout2D.Points(2).X & "," & tEnt.Callout2D.Points(2).Y & " " & tEnt.Callout2D.TextOffset.X & "," & tEnt.Callout2D.TextOffset.Y)
        tEnt.MoveHandleTo(2, 0, 0)
        Assert.Equal(0.25, tEnt.Callout2D.TextOffset.X, 6)
    End Sub

    <Fact>
    Public Sub TableLaysOutCellsByColumnWidthsAndRowHeights()
        StartApp("Detailer")
        ' Built as the schedules build theirs.
        Dim tTab As New cGrEntTable(0, 0, 10, 4, 2, 3, True, True, True, "1111", False)
        tTab.DefineColumn(1, 1, "Mark", HorAlignTypes.Left)
        tTab.DefineColumn(2, 1, "Size", HorAlignTypes.Mid)
        tTab.DefineColumn(3, 2, "Length", HorAlignTypes.Right)
        tTab.DefineRow(1, 1, VerAlignTypes.Mid, "Mark", "Size", "Length")
        tTab.DefineRow(2, 3, VerAlignTypes.Mid, "B1", "#5", "12'-0""")
        tTab.Cell(3, 2) = "#4"
        tTab.Move(100, 50, 0)

        Dim tModel As New cGraphicModel
        tModel.GrObjects.Add(tTab, "")
        Using tPic As New PictureBox With {.Width = 400, .Height = 300}
            Dim tViewer As New cGrViewerDrawing(tPic)
            tViewer.GraphicModel = tModel
            tViewer.ResetView(True)
        End Using

        ' Cell(3, 2) added a third row of weight 1: heights 1, 3, 1 share the 4 units from the top.
        Dim tT As sTextTable = tTab.TextTable
        Assert.Equal(New Double() {100, 102.5, 105, 110}, tT.ColXCords.Skip(1).ToArray())
        Assert.Equal(New Double() {54, 53.2, 50.8, 50}, tT.RowYCords.Skip(1).Select(Function(y) Math.Round(y, 6)).ToArray())
        Dim tTB As sTextBox = tT.GetCellTextBox(2, 3)
        Assert.Equal("12'-0""", tTB.Text)
        Assert.True(tTB.RefPoint.X > 109 And tTB.RefPoint.X < 110)
        Assert.Equal(52, tTB.RefPoint.Y, 6)
        Assert.True(tTab.SelectAtPoint(104, 51))
        Assert.False(tTab.SelectAtPoint(111, 51))
    End Sub

    <Theory>
    <InlineData(StdTitleBlockStyles.DrawingTitleRightFull)>
    <InlineData(StdTitleBlockStyles.DrawingTitleRight)>
    <InlineData(StdTitleBlockStyles.DrawingTitleBottom)>
    Public Sub TitleBlockTablesLieSideBySideInTheBlock(ByVal inStyle As StdTitleBlockStyles)
        StartApp("SAFE")
        Dim tBlock As New cGrEntTitleBlock(17.5, 0.75, 4.5, 32.5, inStyle, True)
        Dim tTabs As sTextTables = tBlock.GetView2D().Tables
        Dim tB(tTabs.Count) As sBounds2D
        For i As Integer = 1 To tTabs.Count
            tB(i) = tTabs.Tables(i).GetBounds
            Assert.InRange(tB(i).MinX, 17.5 - 0.000001, 22)
            Assert.InRange(tB(i).MaxX, 17.5, 22 + 0.000001)
            Assert.InRange(tB(i).MinY, 0.75 - 0.000001, 33.25)
            Assert.InRange(tB(i).MaxY, 0.75, 33.25 + 0.000001)
        Next
        ' Apart from the frames with no field to fill (the overall border and the box for the
        ' user's initials, which the full style lays over the stamp), no two tables overlap.
        For i As Integer = 1 To tTabs.Count
            For j As Integer = i + 1 To tTabs.Count
                If tTabs.Tables(i).IDName <> "Border" And tTabs.Tables(i).IDName <> "User" Then
                    Dim tOverlap As Boolean = Math.Min(tB(i).MaxX, tB(j).MaxX) - Math.Max(tB(i).MinX, tB(j).MinX) > 0.000001 And _
                                              Math.Min(tB(i).MaxY, tB(j).MaxY) - Math.Max(tB(i).MinY, tB(j).MinY) > 0.000001
                    Assert.False(tOverlap, tTabs.Tables(i).IDName & " overlaps " & tTabs.Tables(j).IDName)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A view holding a line, a polyline, a dimension with extension lines and a text box.
    ''' </summary>
    Private Shared Function MakeView() As sView2D
        Dim tV As New sView2D("V1")
        tV.Caption.MainText = "B1:Elevation"
        tV.Lines.Add(New sLine2D(0, 0, 10, 0))
        tV.Plines.Add(New sPolyLine2D(New sPoint2D() {Nothing, Pt(0, 1), Pt(4, 3), Pt(9, 1)}))
        tV.DimLines.Add(New sDimLine2D("10'-0""", Pt(0, -2), Pt(10, -2), Pt(0, -0.5)))
        tV.Annotations.Add(New sTextBox("TOP BARS", Pt(3, 6)))
        tV.UpdateEntitiesList()
        Return tV
    End Function

    <Fact>
    Public Sub ViewBoundsCoverItsEntities()
        StartApp("Detailer")
        Dim tV As sView2D = MakeView()
        tV.ComputeBounds()
        Dim tTextTop As Double = 6 + New sTextProperties(Color.Black, "Arial", 8).GetTextHeight / 2
        Assert.Equal(0, tV.Bounds.MinX, 6)
        Assert.Equal(-2, tV.Bounds.MinY, 6)
        Assert.Equal(10, tV.Bounds.MaxX, 6)
        Assert.Equal(tTextTop, tV.Bounds.MaxY, 6)
        Assert.Equal(tTextTop + 2, tV.Outline.Height, 6)

        ' The view as drawing generation places it: moved, its bounds follow.
        Dim tGV As New cGrView2D
        tGV.View2D = tV
        tGV.Move(5, 7, 0)
        Assert.Equal(5, tGV.ProjectedBounds.MinX, 6)
        Assert.Equal(5, tGV.ProjectedBounds.MinY, 6)
        Assert.Equal(15, tGV.ProjectedBounds.MaxX, 6)
    End Sub

    <Fact>
    Public Sub ViewWithTextDimensionAndPolylineReadsBackFromXML()
        StartApp("Detailer")
        Dim tGV As New cGrView2D
        Dim tView As sView2D = MakeView()
        Dim tColumn As New sPolygon2D(New sRectangle2D(0, -1, 1, 1))
        tColumn.DispTag = "ColumnEle"
        tView.Areas.Add(tColumn)
        tGV.View2D = tView
        tGV.DrawnEntities.Add(New cGrEntTextInRect(1, 2, "EDITED NOTE"), "")
        tGV.DrawnEntities.Add(New cGrEntDimLine(Pt(0, -4), Pt(5, -4), "5'-0"""), "")
        tGV.DrawnEntities.Add(New cGrEntPolyLine(New sPoint2D() {Nothing, Pt(0, 9), Pt(2, 9.5)}), "")
        tGV.ComputeBounds()
        Dim tFile As String = Path.Combine(Path.GetTempPath(), "gfx-view.xml")
        Assert.Equal(FunctionResponse.OK, tGV.SavetoXML(tFile))

        Dim tIn As New cXMLFile(tFile, OpenMode.Input)
        tIn.ReadNextLine()
        Assert.Equal("GrView2D", tIn.TagText)
        Dim tBack As New cGrView2D
        tBack.ReadFromXML(tIn, "/GrView2D")
        tIn.CloseFile()

        Dim tV As sView2D = tBack.View2D
        Assert.Equal("B1:Elevation", tBack.Caption)
        Assert.Equal(1, tV.Plines.Count)
        Assert.Equal(9, tV.Plines.PLines(1).Points.Points(3).X)
        Assert.Equal("10'-0""", tV.DimLines.DimLines(1).Caption)
        Assert.Equal(-0.5, tV.DimLines.DimLines(1).Pt3.Y)
        Assert.Equal(1, tV.Annotations.Count)
        Assert.Equal("TOP BARS", CType(tV.Annotations.Items(1), sTextBox).Text)
        Assert.Equal(tGV.ProjectedBounds.MaxY, tBack.ProjectedBounds.MaxY, 6)
        ' The column area was written with its display tag alone; it is drawn as the view
        ' options draw that tag.
        Dim tLook As sDrawProperties = cApp.GetDrawPropertiesFromViewOpts("ColumnEle", cApp.OutputDevice)
        Assert.True(tV.Areas.Polygons(1).DrawProps.Visible)
        Assert.Equal(tLook.FillColor1.ToArgb, tV.Areas.Polygons(1).DrawProps.FillColor1.ToArgb)

        Dim tEnts As cGraphicEntities = tBack.DrawnEntities
        Assert.Equal(3, tEnts.Count)
        Assert.Equal("EDITED NOTE", CType(tEnts(0), cGrEntTextInRect).Caption)
        Assert.Equal(5, CType(tEnts(1), cGrEntDimLine).Line.Pt2.X)
        Assert.Equal(9.5, CType(tEnts(2), cGrEntPolyLine).PLine.Points.Points(2).Y)
        File.Delete(tFile)
    End Sub

    ' Arrow heads set for one annotation by its index leave the others as they were.
    <Fact>
    Public Sub ArrowHeadsSetForOneAnnotationOnly()
        Dim tAnns As New sAnnotations2D
        tAnns.Add(New sTextBox("A", New sPoint2D(0, 0)))
        tAnns.Add(New sTextBox("B", New sPoint2D(5, 0)))
        tAnns.SetItemArrowProperties(2, New sArrowHead(ArrowHeadTypes.Triangle), New sArrowHead(ArrowHeadTypes.Slash))
        Assert.Equal(ArrowHeadTypes.None, tAnns.Items(1).ArrowStart.HeadType)
        Assert.Equal(ArrowHeadTypes.Triangle, tAnns.Items(2).ArrowStart.HeadType)
        Assert.Equal(ArrowHeadTypes.Slash, tAnns.Items(2).ArrowEnd.HeadType)
    End Sub

    <Fact>
    Public Sub ViewerDrawsTheSheetWhereItsViewsAre()
        Dim tDrg As cDrawing = DetailSafe().Cast(Of cDrawing).First(Function(d) d.Caption = "Beam Rebar")
        Using tPic As New PictureBox With {.Width = 880, .Height = 1360, .BackColor = Color.White}
            Dim tViewer As New cGrViewerDrawing(tPic)
            tViewer.GraphicModel = tDrg
            tViewer.ResetView(True)
            Using tBM As Bitmap = tViewer.DrawnImage
                For Each tView As cGrView2D In tDrg.GrObjects
                    Dim tB As sBounds2D = tView.ProjectedBounds
                    Assert.True(InkRows(tBM, tViewer, tB) > 10, tView.Caption)
                Next
                ' Nothing lies on the empty lower half of the sheet's drawing area.
                Assert.Equal(0, InkRows(tBM, tViewer, New sBounds2D(2, 3, 15, 15)))
                ' The drawing number in the title block is drawn at its text size (30 in tenths of
                ' the basic text height), its letters at least half that high.
                Dim tNo As sTextTable = tDrg.TitleBlockView.View2D.Tables.Tables.First(Function(t) t.IDName = "DrgNo")
                Dim tTextH As Double = tNo.GetCellTextBox(1, 1).TextProps.GetTextHeight
                Assert.InRange(InkRows(tBM, tViewer, tNo.GetBounds), tViewer.ProjectedToDeviceH(tTextH) / 2, tViewer.ProjectedToDeviceH(tTextH) * 1.5)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GridLineWithNoBubbleDrawsItsLineAlone()
        StartApp("Detailer")
        Dim tGL As New sGridLine2D("A", GridLineDirections.X, 5)
        tGL.CLine = New sLine2D(5, 2, 5, 8)
        tGL.DrawProperties = New sDrawProperties(Color.Black, 1)
        tGL.TextProperties = New sTextProperties(Color.Black, "Arial", 8)
        tGL.BubbleLoc = GridBubleLocations.None
        Using tPic As New PictureBox With {.Width = 400, .Height = 400}, tBM As New Bitmap(400, 400)
            Dim tViewer As New cGrViewerDrawing(tPic)
            tViewer.GraphicModel = New cGraphicModel
            tViewer.GraphicModel.GrObjects.Add(New cGrEntLine(0, 0, 10, 10), "")
            tViewer.ResetView(True)
            Using tG As Graphics = Graphics.FromImage(tBM)
                tG.Clear(Color.White)
                tGL.Draw2D(tG, tViewer)
            End Using
            ' The line is drawn; nothing (no bubble nor caption) lies at the device origin.
            Assert.True(InkRows(tBM, tViewer, New sBounds2D(4, 2, 6, 8)) > 10)
            For x As Integer = 0 To 30
                For y As Integer = 0 To 30
                    Assert.Equal(Color.White.ToArgb, tBM.GetPixel(x, y).ToArgb)
                Next
            Next
        End Using
    End Sub

    ' A dimension marker drawn on a Graphics leaves it unmoved and unturned for what is drawn next.
    <Fact>
    Public Sub LineMarkerLeavesTheGraphicsUntransformed()
        StartApp("Detailer")
        Using tPic As New PictureBox With {.Width = 400, .Height = 400}, tBM As New Bitmap(400, 400)
            Dim tViewer As New cGraphicViewerGDI(tPic)
            Using tG As Graphics = Graphics.FromImage(tBM)
                tViewer.DrawLineMarker(tG, DimMarkerTypes.TickVerticle, New sGMPoint(5, 5, 0), 10, 10, False, 45, Color.Black)
                Assert.True(tG.Transform.IsIdentity)
            End Using
        End Using
    End Sub

    ' A polyline drawn without setting its draw properties (so with no pen) still places its points.
    <Fact>
    Public Sub PolylineDrawnWithoutItsDrawPropsPlacesItsPoints()
        StartApp("Detailer")
        Dim tPL As New sPolyLine2D(2)
        tPL.Points(1) = New sPoint2D(0, 0) : tPL.Points(2) = New sPoint2D(10, 10)
        tPL.DrawProps = New sDrawProperties(Color.Black, 1)
        Dim tGM As New sGMPline(tPL)
        Using tPic As New PictureBox With {.Width = 400, .Height = 400}, tBM As New Bitmap(400, 400), tG As Graphics = Graphics.FromImage(tBM)
            Dim tViewer As New cGrViewerDrawing(tPic)
            tViewer.GraphicModel = New cGraphicModel
            tViewer.GraphicModel.GrObjects.Add(New cGrEntLine(0, 0, 10, 10), "")
            tViewer.ResetView(True)
            tGM.Draw2D(tG, tViewer, False)
            Assert.Equal(tViewer.ProjectedToDevice(tGM.Points.Points(2)), tGM.Points.Points(2).Device)
        End Using
    End Sub

    ''' <summary>
    ''' The number of pixel rows with ink inside the bounds (less their edge lines).
    ''' </summary>
    Private Shared Function InkRows(ByVal inBM As Bitmap, ByVal inViewer As cGraphicViewerGDI, ByVal inB As sBounds2D) As Integer
        Dim tTL As PointF = inViewer.ProjectedToDevice(inB.MinX, inB.MaxY)
        Dim tBR As PointF = inViewer.ProjectedToDevice(inB.MaxX, inB.MinY)
        Dim tN As Integer
        For y As Integer = CInt(Math.Ceiling(tTL.Y)) + 3 To CInt(Math.Floor(tBR.Y)) - 3
            For x As Integer = CInt(Math.Ceiling(tTL.X)) + 3 To CInt(Math.Floor(tBR.X)) - 3
                If inBM.GetPixel(x, y).ToArgb <> Color.White.ToArgb Then tN += 1 : Exit For
            Next
        Next
        Return tN
    End Function

    <Fact>
    Public Sub PrintDialogPrintsTheCurrentSheetToThePdfPrinter()
        Dim tDrg As cDrawing = DetailSafe()(0)
        Dim tOut As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim tBefore As String() = If(Directory.Exists(tOut), Directory.GetFiles(tOut, "*.pdf"), New String() {})
        ' A print dialog closed without printing first; then 11x17 landscape is chosen.
        Dim tDlg As New fCDFilePrintDrawings
        tDlg.Show()
        ' It shows the paper it prints on (the queue's default at first).
        Assert.Equal(cApp.PrintDocDrg.PrinterSettings.DefaultPageSettings.PaperSize.PaperName, tDlg.cboPaperSize.Text)
        tDlg.Close()
        tDlg = New fCDFilePrintDrawings
        tDlg.CurrentDrawing = tDrg
        Dim tStatus As String = ""
        Dim tTimer As New Timer With {.Interval = 300}
        AddHandler tTimer.Tick, Sub()
                                    tTimer.Stop()
                                    tDlg.cboPaperSize.SelectedItem = "11x17"
                                    tDlg.optLandscape.PerformClick()
                                    tDlg.btnStartPrinting.PerformClick()
                                    tStatus = tDlg.lblStatus.Text
                                    tDlg.Close()
                                End Sub
        tTimer.Start()
        tDlg.ShowDialog()
        Assert.Equal("Ready", tStatus)

        ' cups-pdf writes the job's PDF a moment after the spooler takes it; it is done when its
        ' size stops growing. The page is then looked at with Ghostscript (which cups-pdf prints
        ' with) at 100 dots per inch.
        Dim tNew As String() = {}
        Dim tPng As String = ""
        Dim tWaitAndLook As Action = Sub()
                                         Dim tSize As Long = -1
                                         For i As Integer = 1 To 100
                                             Threading.Thread.Sleep(200)
                                             If Directory.Exists(tOut) Then tNew = Directory.GetFiles(tOut, "*.pdf").Except(tBefore).ToArray()
                                             If tNew.Length > 0 Then
                                                 If New FileInfo(tNew(0)).Length > 0 And New FileInfo(tNew(0)).Length = tSize Then Exit For
                                                 tSize = New FileInfo(tNew(0)).Length
                                             End If
                                         Next
                                         Assert.Single(tNew)
                                         tPng = Path.ChangeExtension(tNew(0), ".png")
                                         Dim tArgs As String = "-q -dNOPAUSE -dBATCH -sDEVICE=png16m -r100 -sOutputFile=""" & tPng & """ """ & tNew(0) & """"
                                         Using tGs As Process = Process.Start(New ProcessStartInfo("gs", tArgs) With {.UseShellExecute = False})
                                             tGs.WaitForExit()
                                         End Using
                                     End Sub
        tWaitAndLook()
        Dim tPdf As String = File.ReadAllText(tNew(0), System.Text.Encoding.ASCII)
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(tPdf, "/Type\s*/Page[^s]").Count)
        Assert.Contains("/MediaBox [0 0 1224 792]", tPdf)

        ' The title of the cover sheet is printed where the sheet, fitted to the paper, has it.
        Dim tCover As sTextTable = CType(tDrg.GrObjects(0), cGrView2D).View2D.Tables.Tables(1)
        Dim tRow As Integer = Enumerable.Range(1, tCover.NRows).First(Function(r) tCover.GetCellTextBox(r, 1).GetDisplayText = "SCHEMATIC DESIGN DRAWINGS")
        Dim tR As sRectangle2D = tCover.GetCellTextBox(tRow, 1).GetTextRectangle
        Using tBM As New Bitmap(tPng)
            Dim tScale As Double = Math.Min(tBM.Width / tDrg.PageSize.Width, tBM.Height / tDrg.PageSize.Height)
            Dim tX0 As Double = (tBM.Width - tDrg.PageSize.Width * tScale) / 2
            Dim tY0 As Double = (tBM.Height - tDrg.PageSize.Height * tScale) / 2
            Dim tInk As Integer
            For x As Integer = CInt(tX0 + tR.X1 * tScale) To CInt(tX0 + tR.GetX2 * tScale)
                For y As Integer = CInt(tBM.Height - tY0 - tR.GetY2 * tScale) To CInt(tBM.Height - tY0 - tR.Y1 * tScale)
                    If tBM.GetPixel(x, y).GetBrightness < 0.5 Then tInk += 1
                Next
            Next
            Assert.True(tInk > tR.Width * tR.Height * tScale * tScale / 10, "ink " & tInk)
        End Using
        File.Delete(tPng)
        File.Delete(tNew(0))

        ' Opened again, it shows the 11x17 landscape it prints on; Selected Drawings prints Beam
        ' Rebar in the print colours, as All and Current do: no bar or stirrup in the screen's blue
        ' (the sheets are first given the screen colours of the view options, as the start does),
        ' and no blue outline round a view selected on it.
        cAppDet.Detailer.InitializeViewProperties()
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            cAppDet.Drawings(i).AssignViewPropsFromViewOpts()
        Next
        cAppDet.Drawings.Cast(Of cDrawing).First(Function(d) d.Caption = "Beam Rebar").GrObjects(0).Selected = True
        tBefore = Directory.GetFiles(tOut, "*.pdf")
        Dim tDlg2 As New fCDFilePrintDrawings With {.CurrentDrawing = tDrg}
        Dim tShown As String = ""
        Dim tSelTimer As New Timer With {.Interval = 300}
        AddHandler tSelTimer.Tick, Sub()
                                       tSelTimer.Stop()
                                       Dim tSel As fCDGenListSelection = Application.OpenForms.OfType(Of fCDGenListSelection).First
                                       tSel.lstMain.SetItemChecked(tSel.lstMain.Items.IndexOf("Beam Rebar"), True)
                                       tSel.cmdOK.PerformClick()
                                   End Sub
        Dim tTimer2 As New Timer With {.Interval = 300}
        AddHandler tTimer2.Tick, Sub()
                                     tTimer2.Stop()
                                     tShown = tDlg2.cboPaperSize.Text & " " & tDlg2.optLandscape.Checked
                                     tSelTimer.Start()
                                     tDlg2.btnSelect.PerformClick()
                                     tDlg2.btnStartPrinting.PerformClick()
                                     tDlg2.Close()
                                 End Sub
        tTimer2.Start()
        tDlg2.ShowDialog()
        tWaitAndLook()
        Dim tBlue As Integer
        Using tBM As New Bitmap(tPng)
            For x As Integer = 0 To tBM.Width - 1 Step 2
                For y As Integer = 0 To tBM.Height - 1 Step 2
                    Dim tC As Color = tBM.GetPixel(x, y)
                    If CInt(tC.B) > tC.R + 60 And CInt(tC.B) > tC.G + 60 Then tBlue += 1
                Next
            Next
        End Using
        File.Delete(tPng)
        File.Delete(tNew(0))
        Assert.Equal("11x17 True", tShown)
        Assert.Equal(0, tBlue)
    End Sub

    <Fact>
    Public Sub PrintViewTellsTheUserWhenTheViewIsNotPrinted()
        Dim tView As cGrView2D = CType(DetailSafe()(0).GrObjects(0), cGrView2D)
        Dim tDlg As New fCDFilePrintView With {.GrView = tView}
        Dim tTold As Boolean
        Dim tErrTimer As New Timer With {.Interval = 100}
        AddHandler tErrTimer.Tick, Sub()
                                       For Each tForm As fCDGenErrorMessage In Application.OpenForms.OfType(Of fCDGenErrorMessage).ToList()
                                           tTold = True
                                           tForm.Close()
                                       Next
                                   End Sub
        Dim tTimer As New Timer With {.Interval = 300}
        AddHandler tTimer.Tick, Sub()
                                    tTimer.Stop()
                                    ' A margin box left empty: the view can't be printed.
                                    tDlg.txtLeft.Text = ""
                                    tErrTimer.Start()
                                    tDlg.btnStartPrinting.PerformClick()
                                    tErrTimer.Stop()
                                    tDlg.Close()
                                End Sub
        tTimer.Start()
        tDlg.ShowDialog()
        Assert.True(tTold)
    End Sub

End Class

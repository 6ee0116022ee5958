''' <summary>
''' The detailer cycle as a host runs it through cDetailerMain: InitializeDetailer on an activation,
''' RunDetailing on the model file, SaveDetailing, CloseApplication, and a re-run synchronized with
''' the drawings file CloseApplication wrote. The sample SAFE model is copied to a temp folder so
''' the files written beside it stay out of examples/.
''' </summary>
Public Class CycleTests

    Private Shared ReadOnly mySheets As String() = {"Cover Sheet", "General Notes - 1", "General Notes - 2", "Slab Framing Plan", _
        "Beam Framing Plans", "Slab Rebar Plan - Top Bars", "Slab Rebar Plan - Bottom Bars", "Slab Sections", "Beam Rebar"}

    Private Shared Function Detail(ByRef outModel As String) As cDetailerMain
        StartApp("SAFE")
        Dim tDir As String = Path.Combine(Path.GetTempPath(), "SelteVoCycle" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(tDir)
        outModel = Path.Combine(tDir, "model.xml")
        File.Copy(RepoPath("examples/safe/model.xml"), outModel)
        Dim tAct As sDetAppActivation = cAppDet.DetActivation
        tAct.GetFileNameModel = outModel
        Dim tMain As New cDetailerMain
        Assert.True(tMain.InitializeDetailer(tAct))
        tMain.RunDetailing(outModel, "")
        Return tMain
    End Function

    Private Shared Function Captions(ByVal inDrgs As cDrawings) As String()
        Return Enumerable.Range(0, inDrgs.Count).Select(Function(i) inDrgs(i).Caption).ToArray()
    End Function

    Private Shared Function ObjectIDs(ByVal inModel As cDetailedModel) As String()
        Return {DetModelTypes.Slabs, DetModelTypes.BeamsRC}.SelectMany( _
            Function(t) Enumerable.Range(0, inModel(t).DetObjects.Count).Select(Function(i) inModel(t).DetObjects(i).IDName)).ToArray()
    End Function

    Private Shared Function ViewIDs(ByVal inDrg As cDrawing) As String
        Return String.Join("|", Enumerable.Range(0, inDrg.GrViews.Count).Select(Function(k) inDrg.GrViews(k).BaseViewID))
    End Function

    Private Shared Function CellViewCount(ByVal inDrg As cDrawing) As Integer
        Return Enumerable.Range(0, inDrg.GrViews.Count).Sum(Function(k) inDrg.GrViews(k).View2D.Tables.Tables.Sum(Function(t) t.CellViews.Count))
    End Function

    <Fact>
    Public Sub RunDetailingGivesTheDefaultSheetsEachWithViews()
        Dim tModel As String = Nothing
        Detail(tModel)
        Assert.Equal(mySheets, Captions(cAppDet.Drawings))
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            Assert.True(cAppDet.Drawings(i).GrViews.Count > 0, cAppDet.Drawings(i).Caption)
        Next
        ' One cut each way across the slab ("Sections in each direction" is 1), and a line for
        ' each of the three beams on the beam framing plan.
        Assert.Equal(2, cAppDet.Drawings(7).GrViews.Count)
        Assert.Equal(3, cAppDet.Drawings(4).GrViews(0).View2D.Lines.Count)
        ' The plan's grid lines are drawn, the slab sections keep to the drawing area, and a beam
        ' section calls its top and bottom bars and its stirrup.
        Assert.True(cAppDet.Drawings(3).GrViews(0).View2D.GridSystems.GridSys(1).DrawProperties.Visible)
        Dim tNet As sRectangle2D = cAppDet.Drawings(7).GetNetArea
        Assert.All(Enumerable.Range(0, 2), Sub(k) Assert.True(cAppDet.Drawings(7).GrViews(k).ProjectedBounds.MaxX <= tNet.X1 + tNet.Width))
        Assert.Equal(3, cAppDet.Drawings(8).GrViews(1).View2D.RebarCalls.Count)
    End Sub

    <Fact>
    Public Sub EverySheetDrawsInTheViewer()
        Dim tModel As String = Nothing
        Detail(tModel)
        Dim tPic As New Windows.Forms.PictureBox With {.Width = 600, .Height = 400}
        Dim tViewer As New cGrViewerDrawing(tPic)
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            tViewer.GraphicModel = cAppDet.Drawings(i)
            tViewer.ResetView(True)
            tViewer.RefreshDisplay()
        Next
        Assert.NotNull(tViewer.DrawnImage)
    End Sub

    <Fact>
    Public Sub ProvidedBeamReinforcementIsWhatTheBarsGive()
        Dim tModel As String = Nothing
        Detail(tModel)
        ' Mid-span of the first span of B1 (y = 0), and a point on no beam.
        Dim tX() As Double = {0, 150, 150}
        Dim tY() As Double = {0, 0, 100}
        Dim tT(2), tB(2), tTc(2), tBc(2) As Double
        Assert.True(cAppDet.DetModel.GetProvidedReinforcementBeam(2, tX, tY, tT, tB, tTc, tBc))
        Assert.True(tT(1) > 0 And tB(1) > 0)
        Assert.Equal(0.0, tB(2))
    End Sub

    <Fact>
    Public Sub SavedDetailingOpensWithTheSameSheets()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        Dim tFile As String = Path.ChangeExtension(tModel, ".det.xml")
        Assert.Equal(FunctionResponse.OK, tMain.SaveDetailing(tFile, True, True, True))
        Dim tOpened As cDrawings = cAppDet.Detailer.OpenDrawingsFromFile(tFile)
        Assert.Equal(mySheets, Captions(tOpened))
        For i As Integer = 0 To tOpened.Count - 1
            Assert.Equal(ViewIDs(cAppDet.Drawings(i)), ViewIDs(tOpened(i)))
        Next
        ' The rebar shapes table on General Notes - 1 keeps its pictures.
        Assert.True(CellViewCount(tOpened(1)) > 0)
        Assert.Equal(CellViewCount(cAppDet.Drawings(1)), CellViewCount(tOpened(1)))
        ' Read into a model without slots, as ConnectDrawingsToModel reads a previous file: the
        ' types the file lacks leave their slots empty, and these pass over them.
        Dim tRead As New cDetailedModel
        Dim tIn As New cXMLFile(tFile, OpenMode.Input)
        Do Until tIn.EOF
            tIn.ReadNextLine()
            If tIn.TagText = cAppDet.DetActivation.GetModelXMLTag() Then tRead.ReadFromXML(tIn, tIn.TagTextEnd) : Exit Do
        Loop
        tIn.CloseFile()
        Assert.Null(tRead(DetModelTypes.ColumnsRC))
        Dim tNode As New Windows.Forms.TreeNode
        tRead.UpdateTreeNode(tNode)
        Assert.True(tNode.Nodes.Count > 0)
        tRead.GetRebarCage()
        tRead.GetConcreteSurfaces()
    End Sub

    <Fact>
    Public Sub CloseApplicationWritesTheThreeReturnFiles()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        tMain.CloseApplication(Nothing)
        Assert.Equal(mySheets, Captions(cAppDet.Detailer.OpenDrawingsFromFile(Path.ChangeExtension(tModel, ".csdb"))))
        Assert.Equal(File.ReadAllText(tModel), File.ReadAllText(Path.ChangeExtension(tModel, ".csbk")))
        Dim tMsg As New cXMLFile(Path.ChangeExtension(tModel, ".csdo"), OpenMode.Input)
        Dim tReturn As String = Nothing
        Do Until tMsg.EOF
            tMsg.ReadNextLine()
            If tMsg.TagText = "ReturnMessage" Then tReturn = tMsg.ValString
        Loop
        tMsg.CloseFile()
        Assert.Equal("OK", tReturn)
        ' A drawing that fails to write fails the save.
        cAppDet.Drawings.Add(New cUnwritableDrawing)
        tMain.CloseApplication(Nothing)
        Assert.Equal("NotOK", cAppDet.DetClosing.ReturnMessage)
    End Sub

    Private Class cUnwritableDrawing
        Inherits cDrawing
        Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
            Throw New IOException("No space left on device")
        End Function
    End Class

    <Fact>
    Public Sub ReRunSynchronizedWithThePreviousDetailingKeepsTheSlabIDAndMarksARevision()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        Dim tIDs As String() = ObjectIDs(cAppDet.DetModel)
        Dim tRevs As Integer() = Enumerable.Range(0, cAppDet.Drawings.Count).Select(Function(i) cAppDet.Drawings(i).Revisions.Count).ToArray()
        tMain.CloseApplication(Nothing)

        ' The re-run in the same session, as the main window's re-run does: the ID counters go on,
        ' so only the synchronization can give the slab its first ID back; beams carry over only
        ' views and rebar, so none keeps an ID a new beam may be given.
        UsePreviousDetailing(tModel)
        Dim tRerun As cDetailedModel = tMain.RunDetailing(tModel, "")

        Dim tNew As String() = ObjectIDs(tRerun)
        Assert.Equal(tIDs(0), tNew(0))
        Assert.Empty(tNew.Skip(1).Intersect(tIDs))
        Assert.Equal(mySheets, Captions(cAppDet.Drawings))
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            Dim tRev As sRevisions = cAppDet.Drawings(i).Revisions
            Assert.Equal(tRevs(i) + 1, tRev.Count)
            Assert.Equal("Drawing Updated and Synchronized", tRev.Items(tRev.Count).Desc)
        Next
        ' The beams keep their grouping: B1 on y = 0 and y = 480, B2 on x = 0.
        Assert.Equal({"B1", "B2"}, Masters(tRerun).Select(Function(o) o.Caption).ToArray())
    End Sub

    ' A run on a model named from the working folder, as the README's start names it, hands its
    ' drawings file back as "folder\model.csdb"; a re-run whose activation names that file finds it.
    <Fact>
    Public Sub ReRunFindsThePreviousDetailingUnderTheNameHandedBack()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        tMain.CloseApplication(Nothing)
        Dim tWorking As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(Path.GetDirectoryName(Path.GetDirectoryName(tModel)))
        Try
            cAppDet.DetActivation.GetFileNameModel = Path.GetFileName(Path.GetDirectoryName(tModel)) & "/model.xml"
            cAppDet.DetActivation.PreviousDetFile = cAppDet.DetActivation.GetFileNameDrawings()
            cAppDet.DetActivation.DetAvailable = True
            Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Finally
            Directory.SetCurrentDirectory(tWorking)
        End Try
    End Sub

    ' An ETABS re-run from the drawings file its exit wrote: each story's slab keeps its own name and views,
    ' and so does the wall stack, whose views the slab drawings made in the run left under its own member type.
    ' Column CA1 made 24x24 leaves the previous column group C1: the three column groups get three marks.
    <Fact>
    Public Sub ETABSReRunGivesEachStorysSlabItsOwnNameAndViews()
        StartApp("ETABS")
        Dim tModel As String = Path.Combine(Path.GetTempPath(), "SelteVoCycle" & Guid.NewGuid.ToString("N"), "model.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(tModel))
        File.Copy(RepoPath("examples/etabs/model.xml"), tModel)
        cAppDet.DetActivation.GetFileNameModel = tModel
        cAppDet.Detailer = New cDetailerETABS
        cAppDet.Detailer.InitializeViewProperties()
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Dim tViews As Func(Of DetModelTypes, String()) = Function(t) Enumerable.Range(0, cAppDet.DetModel(t).DetObjects.Count).Select( _
            Function(i) cAppDet.DetModel(t).DetObjects(i)).Select(Function(o) o.Caption & ":" & _
                String.Join("|", Enumerable.Range(0, o.BaseViews.Count).Select(Function(k) o.BaseViews(k).IDName))).ToArray()
        Dim tFirst As String() = tViews(DetModelTypes.Slabs).Concat(tViews(DetModelTypes.WallStack)).ToArray()
        Call New cDetailerMain().CloseApplication(Nothing)
        Dim tText As String = File.ReadAllText(tModel)
        Dim tAt As Integer = tText.IndexOf("<Caption>CA1</Caption>")
        Dim tEnd As Integer = tText.IndexOf("</SDBeamXS>", tAt)
        File.WriteAllText(tModel, tText.Substring(0, tAt) & tText.Substring(tAt, tEnd - tAt).Replace("18", "24") & tText.Substring(tEnd))
        cAppDet.DetActivation.PreviousDetFile = cAppDet.DetActivation.GetFileNameDrawings()
        cAppDet.DetActivation.DetAvailable = True
        Assert.Equal(FunctionResponse.OK, cAppDet.Detailer.RunDetailingFromFile())
        Assert.Equal(tFirst, tViews(DetModelTypes.Slabs).Concat(tViews(DetModelTypes.WallStack)).ToArray())
        Dim tCols As cDetailedObjects = cAppDet.DetModel(DetModelTypes.ColumnsRC).DetObjects
        Assert.Equal({"C1", "C2", "C3"}, Enumerable.Range(0, tCols.Count).Select(Function(i) tCols(i)).Where(Function(o) o.IsMaster).Select(Function(o) o.Caption).OrderBy(Function(c) c).ToArray())
    End Sub

    ''' <summary>The next run is a re-run synchronized with the detailing the model's run wrote.</summary>
    Private Shared Sub UsePreviousDetailing(ByVal inModel As String)
        cAppDet.DetActivation.PreviousDetFile = Path.ChangeExtension(inModel, ".csdb")
        cAppDet.DetActivation.DetAvailable = True
    End Sub

    ''' <summary>The beams from B3 on made 30 deep in place of 24.</summary>
    Private Shared Sub DeepenBeamsFromB3(ByVal inModel As String)
        Dim tText As String = File.ReadAllText(inModel)
        Dim tAt As Integer = tText.IndexOf("<Caption>B3</Caption>")
        File.WriteAllText(inModel, tText.Substring(0, tAt) & tText.Substring(tAt).Replace("<Depth>24</Depth>", "<Depth>30</Depth>"))
    End Sub

    Friend Shared Function BeamSchedule(ByVal inModel As cDetailedModel) As String
        Return String.Join(" ", inModel(DetModelTypes.BeamsRC).GetRebarSchedule().Items.Skip(1).Select(Function(r) r.BarShape.Mark & "x" & r.Numbers))
    End Function

    <Fact>
    Public Sub ReRunKeepsTheBeamScheduleTheTablesShow()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        Dim tFirst As String = BeamSchedule(cAppDet.DetModel)
        tMain.CloseApplication(Nothing)
        UsePreviousDetailing(tModel)
        ' The same bars, marks and numbers as the first run gave, with the model unchanged.
        Assert.NotEmpty(tFirst)
        Assert.Equal(tFirst, BeamSchedule(tMain.RunDetailing(tModel, "")))
    End Sub

    Private Shared Function Masters(ByVal inModel As cDetailedModel) As cDetailedObject()
        Dim tBeams As cDetailedObjects = inModel(DetModelTypes.BeamsRC).DetObjects
        Return Enumerable.Range(0, tBeams.Count).Select(Function(i) tBeams(i)).Where(Function(o) o.IsMaster).ToArray()
    End Function

    <Fact>
    Public Sub ReRunAfterABeamLeftItsGroupGivesEveryBeamItsOwnMarkAndViews()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        tMain.CloseApplication(Nothing)

        ' The beams from B3 on made deeper: the y = 480 line is no longer similar to B1 (y = 0)
        ' and becomes a master; the previous mark of x = 0, B2, is its new mark.
        DeepenBeamsFromB3(tModel)
        UsePreviousDetailing(tModel)
        Dim tMasters As cDetailedObject() = Masters(tMain.RunDetailing(tModel, ""))

        Assert.Equal(3, tMasters.Select(Function(o) o.Caption).Distinct().Count())
        Assert.All(tMasters, Sub(o) Assert.True(o.BaseViews.Count > 0, o.Caption))
    End Sub

    <Fact>
    Public Sub ReRunFromThePreviousFileInANewStartRepeatsNoViewID()
        Dim tModel As String = Nothing
        Dim tMain As cDetailerMain = Detail(tModel)
        tMain.CloseApplication(Nothing)

        ' A new start (the ID counters from zero), as an activation naming the previous file
        ' gives, after the beams from B3 on were made deeper: their views are new.
        StartApp("SAFE")
        DeepenBeamsFromB3(tModel)
        UsePreviousDetailing(tModel)
        Dim tRerun As cDetailedModel = tMain.RunDetailing(tModel, "")

        Dim tIDs As String() = {tRerun.BaseViews, tRerun.GetBaseViews()}.SelectMany(Function(v) Enumerable.Range(0, v.Count).Select(Function(i) v(i).IDName)).ToArray()
        Assert.Equal(tIDs.Length, tIDs.Distinct().Count())
    End Sub

End Class

' Builds a detailing model from a structural analysis model held in mySDModel, which is either
' read from an XML file and scaled or handed in already built. The file path reads and scales the
' model, logs object counts, then calls GenerateAdditionalSDObjets to set a merge tolerance and
' derive continuous beams. GenerateSubModels or UpdateForCurrentPrefs then fills six sub-models
' with detailed objects, making slab objects first because beams and tendons look up slab objects
' already held in the Slabs sub-model. The rebar, write and read loops turn each array index into
' a DetModelTypes value for Item, so they rely on the slot order set in InitializeSubModels. With
' Option Compare Text, every string comparison here, including XML tag matching and IDName
' matching, ignores case.
Option Compare Text
Option Explicit On

Public Class cDetModelSAFE
    Inherits cDetailedModel

    ''' <summary>
    ''' The source analysis model. Slab groups, beams, footings, tendons and grids all come from it,
    ''' and the sub-models hold its parts or duplicates of them.
    ''' </summary>
    Private mySDModel As sSDModel

    Public Sub New()
        MyBase.New()
        XMLTag = "SAFEDetailingModel"
        ' Sub-models are created in the constructor, so Item lookups already work before any model
        ' is read or generated.
        InitializeSubModels()
    End Sub
    ''' <summary>
    ''' Quick detailing is requested for large models: more than 100 continuous beams, more than 200
    ''' slabs, or more than one waffle area. For example, 101 continuous beams is enough on its own,
    ''' while exactly 100 is not. The operator is Or, not OrElse, so all three counts are always
    ''' read.
    ''' </summary>
    Public Overrides Function CheckQuickDetailingNeeded() As Boolean
        If mySDModel.ContBeams.Count > 100 Or mySDModel.Slabs.Count > 200 Or mySDModel.Waffles.Count > 1 Then
            CheckQuickDetailingNeeded = True
        Else
            CheckQuickDetailingNeeded = False
        End If
    End Function
    ''' <summary>
    ''' The result is the result of GenerateAdditionalSDObjets unless the user cancels. IsGenerated
    ''' is set True only when that result is OK, and False on cancel.
    ''' </summary>
    Public Overrides Function GenerateMainModelFromFile(ByVal inFile As String) As FunctionResponse
        Dim tCurrentActivity As cActivity
        Dim tStoredActivity As cActivity
        tCurrentActivity = cApp.ActivityLog.AddToCurrent("Reading Source File")
        Dim myXmlReader As New cXMLFile(inFile, OpenMode.Input)
        ' Lines are read one by one until EOF. Either model tag hands the reader to mySDModel,
        ' which reads up to the matching end tag that TagTextEnd supplies. Reading stops at the
        ' closing info tag, and any other tag is ignored.
        Do Until myXmlReader.EOF
            myXmlReader.ReadNextLine()
            Select Case myXmlReader.TagText
                Case "SAFEDetailingModel", "SDModel" : mySDModel.ReadFromXML(myXmlReader, myXmlReader.TagTextEnd())
                Case "/SAFEDetailingInfo" : Exit Do
            End Select
        Loop
        ' The file is closed before scaling because all reading is finished by this point.
        myXmlReader.CloseFile()
        ' The model file is in the activation's data base units; the detailer works in kip-inch.
        ' Computing the factors assigns unit names, so the present ones are kept.
        Dim tLenName As String = cApp.WorkUnits.LengthName
        Dim tForceName As String = cApp.WorkUnits.ForceName
        cApp.WorkUnits.ComputeUnitConversionFactorsAToB(cAppDet.DetActivation.DataBaseUnits, eDataBaseUnits.Eng_Kip_in, cAppDet.PrefMain.Units)
        cApp.WorkUnits.LengthName = tLenName
        cApp.WorkUnits.ForceName = tForceName
        ' Scale applies the FromAToB factors to the whole model before any bounds, tolerance or
        ' objects are derived from it.
        mySDModel.Scale(cAppDet.PrefMain.Units.UnitConvertors.FromAToB)
        ' Only the length factor is recorded on this path. GenerateMainModelDirectly takes both
        ' factors from the model, and WriteToXML saves both.
        FactorLength = cAppDet.PrefMain.Units.UnitConvertors.FromAToB.Length
        tCurrentActivity.ChangeStatus(FunctionResponse.OK)
        ' The previous current activity is kept so it can be restored on cancel or after the
        ' counts are logged.
        tStoredActivity = cApp.ActivityLog.CurrentActivity
        cApp.ActivityLog.CurrentActivity = tCurrentActivity

        ' DoEvents lets pending UI messages run, including one that sets cApp.UserAction to
        ' Cancel. On cancel, no additional objects are generated and the earlier current activity
        ' is restored.
        Application.DoEvents()
        If cApp.UserAction = UserResponseTypes.Cancel Then
            tCurrentActivity.ChangeStatus(FunctionResponse.Cancelled)
            cApp.ActivityLog.CurrentActivity = tStoredActivity
            IsGenerated = False
            Return FunctionResponse.Cancelled
        End If

        Dim tNewActivity As cActivity
        ' Each object type is listed only when its count is nonzero. GetSlabCount is called twice
        ' per section type, once for the test and once for the text.
        tNewActivity = cApp.ActivityLog.AddToCurrent("Objects in SAFE Model", " ")
        If mySDModel.Beams.Count > 0 Then tNewActivity.AddNew("Beams", mySDModel.Beams.Count.ToString)
        If mySDModel.GetSlabCount(ADISlabSectionTypes.Regular) > 0 Then tNewActivity.AddNew("Slab Areas", mySDModel.GetSlabCount(ADISlabSectionTypes.Regular).ToString)
        If mySDModel.GetSlabCount(ADISlabSectionTypes.Drop) > 0 Then tNewActivity.AddNew("Drop Areas", mySDModel.GetSlabCount(ADISlabSectionTypes.Drop).ToString)
        If mySDModel.GetSlabCount(ADISlabSectionTypes.Mat) > 0 Then tNewActivity.AddNew("Mat Areas", mySDModel.GetSlabCount(ADISlabSectionTypes.Mat).ToString)
        If mySDModel.GetSlabCount(ADISlabSectionTypes.Footing) > 0 Then tNewActivity.AddNew("Footing Areas", mySDModel.GetSlabCount(ADISlabSectionTypes.Footing).ToString)
        If mySDModel.GetSlabCount(ADISlabSectionTypes.Opening) > 0 Then tNewActivity.AddNew("Opening Areas", mySDModel.GetSlabCount(ADISlabSectionTypes.Opening).ToString)
        If mySDModel.Waffles.Count > 0 Then tNewActivity.AddNew("Waffle Areas", mySDModel.Waffles.Count.ToString)
        If mySDModel.Columns.Count > 0 Then tNewActivity.AddNew("Columns", mySDModel.Columns.Count.ToString)
        If mySDModel.Walls.Count > 0 Then tNewActivity.AddNew("Walls", mySDModel.Walls.Count.ToString)
        ' The earlier activity is restored before GenerateAdditionalSDObjets, which then adds its
        ' own entry at that level.
        cApp.ActivityLog.CurrentActivity = tStoredActivity
        Dim tResult As FunctionResponse
        tResult = GenerateAdditionalSDObjets()
        If tResult = FunctionResponse.OK Then
            IsGenerated = True
        End If
        Return tResult
    End Function
    Public Overrides Function GenerateMainModelDirectly(ByVal inModel As Object) As FunctionResponse
        Dim tResult As FunctionResponse
        Try
            mySDModel = inModel
            tResult = GenerateAdditionalSDObjets()
            ' The factors are read from the model after generation rather than being computed from
            ' units.
            FactorForce = mySDModel.FactForce
            FactorLength = mySDModel.FactLength
            Return tResult
        Catch ex As Exception
            Return FunctionResponse.NotOK
        End Try
    End Function
    ''' <summary>
    ''' Sets the point-merge tolerance from the model's size, then asks the model to order its
    ''' objects and derive extra ones. The result is always OK unless an exception escapes. The new
    ''' log entry is left as the current activity on return.
    ''' </summary>
    Public Overrides Function GenerateAdditionalSDObjets() As FunctionResponse
        Dim tCurrentActivity As cActivity
        tCurrentActivity = cApp.ActivityLog.AddToCurrent("Generating Objects for Detailing")
        cApp.ActivityLog.CurrentActivity = tCurrentActivity
        Dim tNewActivity As cActivity
        ' tB starts from sBounds2D(0) and is grown by the model to cover all of its objects.
        Dim tB As New sBounds2D(0)
        mySDModel.UpdateBounds(tB)
        Dim tSize As Double
        ' Size is width plus height, clamped to the range 10 to 100000, and the tolerance is size
        ' divided by 1,000,000. For example, a 300 by 200 plan gives 500 and a tolerance of
        ' 0.0005. A 2 by 3 plan gives 5, clamped to 10, and a tolerance of 0.00001. A plan of
        ' 80000 by 70000 is clamped to 100000 and gives 0.1.
        tSize = tB.Width + tB.Height
        tSize = Math.Max(tSize, 10)
        tSize = Math.Min(tSize, 100000)
        cApp.Tol.PointMerge = tSize / 1000000
        ' The application tolerance and the detailing preference get the same value, and both are
        ' set before the generation calls below run.
        cAppDet.PrefMain.Tol.Gen.PointMerge = tSize / 1000000

        ' AssignTopOrder runs before GenerateAdditionalObjets. The continuous beams and beam
        ' groups logged below exist only after the second call.
        mySDModel.AssignTopOrder()
        mySDModel.GenerateAdditionalObjets()
        tNewActivity = cApp.ActivityLog.AddToCurrent("Additional Generated Objects", " ")
        If mySDModel.ContBeams.Count > 0 Then tNewActivity.AddNew("Continuous Beams", mySDModel.ContBeams.Count.ToString)
        If mySDModel.CBGroups.Count > 0 Then tNewActivity.AddNew("Continuous Beam Groups", mySDModel.CBGroups.Count.ToString)

        tCurrentActivity.ChangeStatus(FunctionResponse.OK)
        Return FunctionResponse.OK
    End Function
    Public Overrides Sub InitializeSubModels()
        ' ReDim with upper bound 5 gives slots 0 to 5. Each slot holds a sub-model whose
        ' DetModelTypes value matches the slot, which the index-to-enum casts elsewhere depend on.
        ReDim mySubModels(5)
        mySubModels(0) = New cDetailedSubModel("Main", DetModelTypes.Main)
        mySubModels(1) = New cDetSubModelSlabs("Slabs", DetModelTypes.Slabs)
        mySubModels(2) = New cDetSubModelBeamsRC("Beams", DetModelTypes.BeamsRC)
        mySubModels(3) = New cDetSubModelMats("Mats", DetModelTypes.Mats)
        mySubModels(4) = New cDetSubModelFootings("Footings", DetModelTypes.Footings)
        mySubModels(5) = New cDetSubModelTendons("Tendons", DetModelTypes.Tendons)
    End Sub
    Public Overrides Sub GenerateSubModels()
        ' Slabs come first because GenerateBeamModel searches the Slabs sub-model for each beam's
        ' host, and GenerateTendonModel takes the first slab or mat object as host.
        GenerateSlabModel()
        GenerateBeamModel()
        GenerateFootingModel()
        GenerateTendonModel()
    End Sub
    Public Overrides Function UpdateForCurrentPrefs() As FunctionResponse
        ' The base update runs first. ID names are then reassigned from preferences so that the
        ' sub-models regenerated below copy the new IDName values into SequenceID and captions.
        MyBase.UpdateForCurrentPrefs()
        mySDModel.AssignIDNameFromPrefs()
        GenerateSlabModel()
        GenerateFootingModel()
        GenerateBeamModel()
        GenerateTendonModel()
    End Function
    ''' <summary>
    ''' A SAFE model is one storey at elevation 0: every object made here has StoryID 1.
    ''' </summary>
    Public Overrides Function Storys() As sEDStorys
        Dim tStorys As sEDStorys
        ' ReDim with upper bound 1 gives slots 0 and 1. Only slot 1 is filled, which matches the
        ' 1-based StoryID used throughout.
        ReDim tStorys.Items(1)
        tStorys.Items(1) = New sEDStory(1, "Story1", 0, 0)
        Return tStorys
    End Function
    Public Overrides Sub DefineDefaultViews()
        ' This model's tab views are added before the base class defines its defaults.
        DefineLocalDefaultViews()
        MyBase.DefineDefaultViews()
    End Sub
    Private Sub DefineLocalDefaultViews()
        ' Every tab view shares an empty 3D window, a default line and point, and a scale of 1.
        ' Their content comes from GenerateNewView rather than from model geometry.
        Dim tViewWin As New sBounds3D(0, 0, 0, 0, 0, 0)
        Dim [tO] As New sLine3D
        Dim tV As New sPoint3D
        Dim tSX As Double = 1
        Dim tSY As Double = tSX
        ' Each view gets a fresh identifier from GenerateDetItemID.
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Drawing List", MemberDetViewTypes.TabDrawingList, tSX, tSY, tViewWin, [tO], tV, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "General Notes", MemberDetViewTypes.TabGeneralNotes, tSX, tSY, tViewWin, [tO], tV, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Rebar Shapes", MemberDetViewTypes.TabRebarShapeSymbols, tSX, tSY, tViewWin, [tO], tV, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Beam Curtailment Rules", MemberDetViewTypes.TabBeamCurtailment, tSX, tSY, tViewWin, [tO], tV, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Slab/Mat Curtailment - Col Strip", MemberDetViewTypes.TabSlabCurtailmentCol, tSX, tSY, tViewWin, [tO], tV, "")
        AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Slab/Mat Curtailment - Mid Strip", MemberDetViewTypes.TabSlabCurtailmentMid, tSX, tSY, tViewWin, [tO], tV, "")
    End Sub
    ''' <summary>
    ''' Before dispatching, this sets the current detailed object's member type to Beam. A view type
    ''' with no case here draws nothing, and OK is returned either way.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        cAppDet.CurrentDetObj.MemberType = MemberTypes.Beam
        Select Case inView.ViewType
            Case MemberDetViewTypes.TabDisclaimer : TabDisclaimer(inView)
            Case MemberDetViewTypes.TabDrawingList : TabDrawingList(inView)
            Case MemberDetViewTypes.TabGeneralNotes : TabGeneralNotes(inView)
            Case MemberDetViewTypes.TabRebarShapeSymbols : TabRebarShapeSymbols(inView)
            Case MemberDetViewTypes.TabBeamCurtailment : TabBeamCurtailment(inView)
            Case MemberDetViewTypes.TabSlabCurtailmentCol : TabSlabCurtailmentCol(inView)
            Case MemberDetViewTypes.TabSlabCurtailmentMid : TabSlabCurtailmentMid(inView)
        End Select
        Return FunctionResponse.OK
    End Function
    Private Function TabDisclaimer(ByVal inView As cDetBaseView) As FunctionResponse
    End Function
    ''' <summary>
    ''' Each tab function builds a cGrView2D from a shared generator and copies its View2D into the
    ''' view that was passed in. Their return values are not set, and GenerateNewView ignores them.
    ''' </summary>
    Private Function TabDrawingList(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        tView = cAppDet.Drawings.GenerateListView
        inView.View2D = tView.View2D
    End Function
    Private Function TabGeneralNotes(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        tView = cAppDet.PrefMain.GenNotes.GenerateView
        inView.View2D = tView.View2D
    End Function
    Private Function TabRebarShapeSymbols(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        tView = mRebarShapeAndExtent.RebarShapeTableView
        inView.View2D = tView.View2D
    End Function
    ''' <summary>
    ''' Curtailment views are passed a caption, then the top-bar rules, then the bottom-bar rules,
    ''' all taken from the beam preferences.
    ''' </summary>
    Private Function TabBeamCurtailment(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        Dim tRules1 As sDOBarCurtailRulesSpan
        Dim tRules2 As sDOBarCurtailRulesSpan

        tRules1 = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.TopBars
        tRules2 = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.BotBars

        tView = mRebarShapeAndExtent.RebarCurtailmentView("Beam Rebars", tRules1, tRules2)
        inView.View2D = tView.View2D
    End Function
    ''' <summary>
    ''' Same layout as the beam view, using the slab preferences for the column strip.
    ''' </summary>
    Private Function TabSlabCurtailmentCol(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        Dim tRules1 As sDOBarCurtailRulesSpan
        Dim tRules2 As sDOBarCurtailRulesSpan

        tRules1 = cAppDet.PrefMain.Memb.Slab.BarCurtail.ColTop
        tRules2 = cAppDet.PrefMain.Memb.Slab.BarCurtail.ColBot

        tView = mRebarShapeAndExtent.RebarCurtailmentView("Slab Rebars: Column Strip", tRules1, tRules2)
        inView.View2D = tView.View2D
    End Function
    ''' <summary>
    ''' Same layout as the beam view, using the slab preferences for the middle strip.
    ''' </summary>
    Private Function TabSlabCurtailmentMid(ByVal inView As cDetBaseView) As FunctionResponse
        Dim tView As cGrView2D
        Dim tRules1 As sDOBarCurtailRulesSpan
        Dim tRules2 As sDOBarCurtailRulesSpan

        tRules1 = cAppDet.PrefMain.Memb.Slab.BarCurtail.MidTop
        tRules2 = cAppDet.PrefMain.Memb.Slab.BarCurtail.MidBot

        tView = mRebarShapeAndExtent.RebarCurtailmentView("Slab Rebars: Middle Strip", tRules1, tRules2)
        inView.View2D = tView.View2D
    End Function
    Public Overrides Function GetBaseViews() As cDetBaseViews
        Return MyBase.GetBaseViews
    End Function
    '---------------------------------------------------------------------------------------------------------
    'Detailed Object Generation
    '---------------------------------------------------------------------------------------------------------
    Private Function GenerateSlabModel() As FunctionResponse
        Dim tObj As cDetObjectSlab
        Dim tSDSlabObject As sSDSlabObject
        Dim tContBeamSize As Boolean = False
        Dim tNGroups As Integer = 0
        Dim i As Integer

        If Not mySDModel.Groups Is Nothing Then
            ' Groups are read from index 1 up to the upper bound, and index 0 is not examined.
            tNGroups = mySDModel.Groups.GetUpperBound(0)
            Dim n As Integer = 0
            For i = 1 To tNGroups
                If mySDModel.Groups(i).GroupFor = MemberTypes.Slab Or mySDModel.Groups(i).GroupFor = MemberTypes.Mat Then n += 1
            Next i
            If n > 0 Then tContBeamSize = True
        End If

        If tContBeamSize Then
            Dim tCount As Integer = 0
            For i = 1 To tNGroups
                If mySDModel.Groups(i).GroupFor = MemberTypes.Slab Or mySDModel.Groups(i).GroupFor = MemberTypes.Mat Then
                    tCount += 1
                    tSDSlabObject = New sSDSlabObject
                    ' MasterID is the running count of slab and mat groups, so the first such
                    ' group gets "1", the next "2", and so on, skipping groups made for other
                    ' member types.
                    tSDSlabObject.MasterID = tCount.ToString
                    tSDSlabObject.Caption = mySDModel.Groups(i).Name
                    ' Slabs, waffles and openings are chosen by the group's GroupID.
                    tSDSlabObject.Slabs = mySDModel.GetSlabs(mySDModel.Groups(i).GroupID)
                    tSDSlabObject.Waffles = mySDModel.GetWaffles(mySDModel.Groups(i).GroupID)
                    tSDSlabObject.Openings = mySDModel.GetOpenings(mySDModel.Groups(i).GroupID)

                    ' Their combined bounds are then used to choose grids, continuous beams,
                    ' columns, walls, rebar strips and tendons, which are chosen by this box
                    ' rather than by group.
                    Dim tSlabBounds As New sBounds2D(0)
                    Dim j As Integer
                    For j = 1 To tSDSlabObject.Slabs.Count
                        tSDSlabObject.Slabs(j).UpdateBounds(tSlabBounds)
                    Next j
                    For j = 1 To tSDSlabObject.Waffles.Count
                        tSDSlabObject.Waffles(j).UpdateBounds(tSlabBounds)
                    Next j
                    For j = 1 To tSDSlabObject.Openings.Count
                        tSDSlabObject.Openings(j).UpdateBounds(tSlabBounds)
                    Next j

                    tSDSlabObject.GridSystems = mySDModel.GetGridSystems(tSlabBounds)
                    tSDSlabObject.ContBeams = mySDModel.GetContBeams(tSlabBounds)
                    tSDSlabObject.Columns = mySDModel.GetColumns(tSlabBounds)
                    tSDSlabObject.Walls = mySDModel.GetWalls(tSlabBounds)
                    tSDSlabObject.RebarStrips = mySDModel.GetRebarStrips(tSlabBounds)
                    tSDSlabObject.Tendons = mySDModel.GetTendons(tSlabBounds)
                    tSDSlabObject.StoryID = 1
                    ' A Slab group makes a reinforced-concrete slab object and a Mat group makes a
                    ' reinforced-concrete mat object. The outer test allows only these two cases,
                    ' so tObj is always assigned before use.
                    If mySDModel.Groups(i).GroupFor = MemberTypes.Slab Then
                        tObj = New cDetObjSlabRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Slab)
                    ElseIf mySDModel.Groups(i).GroupFor = MemberTypes.Mat Then
                        tObj = New cDetObjMatRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Mat)
                    End If
                    ' A group becomes an object only if it has continuous beams, slabs or waffles,
                    ' so a group holding only openings is dropped. The bare Waffles.Count test
                    ' counts as True for any nonzero value.
                    If tSDSlabObject.ContBeams.Count > 0 Or tSDSlabObject.Slabs.Count > 0 Or tSDSlabObject.Waffles.Count Then
                        tSDSlabObject.Caption = mySDModel.Groups(i).Name
                        tObj.SDSlabObject = tSDSlabObject
                        With tObj
                            .Caption = mySDModel.Groups(i).Name
                            .ToBeDetailed = True
                            .MaterialType = DetMaterialTypes.RC
                            .Parent = Me.Item(DetModelTypes.Slabs)

                        End With
                        Me.Item(DetModelTypes.Slabs).DetObjects.Add(tObj)
                        Me.Item(DetModelTypes.Slabs).IsDetailed = True
                    End If
                End If
            Next i
        Else
            Dim tSDSlabOutline As sSDSlabOutlines
            Dim tSDMatOutline As sSDSlabOutlines
            ' GetSlabs and GetMats split the outlines by kind. Waffles, beams, openings, columns,
            ' walls, strips and tendons are given in full to both objects.
            tSDSlabOutline = mySDModel.GetSlabs
            tSDMatOutline = mySDModel.GetMats
            Dim tSDSlabObSlab As New sSDSlabObject
            Dim tSDSlabObMat As New sSDSlabObject

            If tSDSlabOutline.Count > 0 Or mySDModel.Waffles.Count > 0 Then
                tSDSlabObSlab.Caption = ""
                tSDSlabObSlab.GridSystems = mySDModel.GridSystems
                tSDSlabObSlab.Slabs = tSDSlabOutline
                tSDSlabObSlab.Waffles = mySDModel.Waffles
                tSDSlabObSlab.ContBeams = mySDModel.ContBeams
                tSDSlabObSlab.Openings = mySDModel.Openings
                tSDSlabObSlab.Columns = mySDModel.Columns
                tSDSlabObSlab.Walls = mySDModel.Walls
                tSDSlabObSlab.RebarStrips = mySDModel.RebarStrips
                tSDSlabObSlab.Tendons = mySDModel.Tendons
                tSDSlabObSlab.StoryID = 1
            End If
            If tSDMatOutline.Count > 0 Then
                tSDSlabObMat.Caption = ""
                tSDSlabObMat.GridSystems = mySDModel.GridSystems
                tSDSlabObMat.Slabs = tSDMatOutline
                tSDSlabObMat.Waffles = mySDModel.Waffles
                tSDSlabObMat.ContBeams = mySDModel.ContBeams
                tSDSlabObMat.Openings = mySDModel.Openings
                tSDSlabObMat.Columns = mySDModel.Columns
                tSDSlabObMat.Walls = mySDModel.Walls
                tSDSlabObMat.RebarStrips = mySDModel.RebarStrips
                tSDSlabObMat.Tendons = mySDModel.Tendons
                tSDSlabObMat.StoryID = 1
            End If
            If tSDSlabObSlab.ContBeams.Count > 0 Or tSDSlabObSlab.Slabs.Count > 0 Or tSDSlabObSlab.Waffles.Count > 0 Then
                Dim tNewObjSlab As New cDetObjSlabRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Slab)
                With tNewObjSlab
                    .SDSlabObject = tSDSlabObSlab
                    .ToBeDetailed = True
                    .MaterialType = DetMaterialTypes.RC
                    .Parent = Me.Item(DetModelTypes.Slabs)
                End With
                Me.Item(DetModelTypes.Slabs).DetObjects.Add(tNewObjSlab)
                Me.Item(DetModelTypes.Slabs).IsDetailed = True
            End If
            If tSDSlabObMat.Slabs.Count > 0 Or tSDSlabObMat.Waffles.Count > 0 Then
                Dim tNewObjMat As New cDetObjMatRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Mat)
                With tNewObjMat
                    .SDSlabObject = tSDSlabObMat
                    .ToBeDetailed = True
                    .MaterialType = DetMaterialTypes.RC
                    .Parent = Me.Item(DetModelTypes.Slabs)
                End With
                Me.Item(DetModelTypes.Slabs).DetObjects.Add(tNewObjMat)
                Me.Item(DetModelTypes.Slabs).IsDetailed = True
            End If
        End If
    End Function
    Private Function GenerateBeamModel() As FunctionResponse
        Dim tSlabModel As cDetailedSubModel
        Dim tMatModel As cDetailedSubModel
        tSlabModel = Me.Item(DetModelTypes.Slabs)
        tMatModel = Me.Item(DetModelTypes.Mats)

        Dim tContBeamSpan As Boolean = False

        If tContBeamSpan Then
            Dim tCountAll As Integer = 0
            Dim tNObjsCont As Integer
            Dim tSlab As cDetObjectSlab
            Dim tSDObjs As sSDSlabObject
            Dim i As Integer
            Dim tID As String
            For i = 0 To tSlabModel.DetObjects.Count - 1
                tSlab = tSlabModel.DetObjects.Item(i)
                tSDObjs = tSlab.SDSlabObject
                tNObjsCont = tSDObjs.ContBeams.Count
                '----------------------------------------------------------------------------------------

                tID = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix))

                '----------------------------------------------------------------------------------------
                Dim j As Integer
                Dim tNewID As String
                Dim tNewObj As cDetObjBeamRC
                For j = 1 To tNObjsCont
                    tCountAll += 1
                    tNewID = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
                    tNewObj = New cDetObjBeamRC(tNewID, MemberTypes.BeamCont, tSlab)
                    With tNewObj
                        .StoryID = 1
                        .MaterialType = DetMaterialTypes.RC
                        .SequenceID = mySDModel.ContBeams(j).IDName
                        If cAppDet.Detailer.GroupBeams Then
                            .IsMaster = mySDModel.ContBeams(j).IsMaster
                            .Caption = mySDModel.ContBeams(j).Caption
                            .ToBeDetailed = mySDModel.ContBeams(j).IsMaster
                        Else
                            .IsMaster = True
                            .ToBeDetailed = True
                            .Caption = tID & tCountAll.ToString
                        End If
                        .SDBeamObject = mySDModel.ContBeams(j)

                        .Parent = Me.Item(DetModelTypes.BeamsRC)

                    End With
                    Me.Item(DetModelTypes.BeamsRC).DetObjects.Add(tNewObj)
                Next j
            Next i
            Me.Item(DetModelTypes.BeamsRC).IsDetailed = True
        Else
            ' One reinforced-concrete beam object is made per continuous beam of the model, in the
            ' model's order from index 1.
            Dim j As Integer
            Dim tNewID As String
            Dim tNewObj As cDetObjBeamRC
            Dim tNContBms As Integer = mySDModel.ContBeams.Count
            ' The member ID prefix from preferences is read once here and is used for captions
            ' only when beam grouping is off.
            Dim tID As String = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix))
            Dim tSDObj As sSDRCContBeam
            For j = 1 To tNContBms
                tSDObj = mySDModel.ContBeams(j)
                '-------------------------------------------------
                tNewID = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
                ' The midpoint of the beam's centre line locates its host. Exit For leaves only
                ' the inner loop over slab or waffle pieces, so the scan continues over later slab
                ' objects and the last one containing the point becomes the host. If none contains
                ' it, the host stays Nothing.
                Dim tMidP As sPoint2D = tSDObj.CLine.GetMidPoint
                Dim tS As cDetailedObject = Nothing
                Dim tFound As Boolean = False
                For i = 0 To tSlabModel.DetObjects.Count - 1
                    Dim Slab As sSDSlabObject = CType(tSlabModel.DetObjects.Item(i), cDetObjectSlab).SDSlabObject
                    For iSlab = 1 To Slab.Slabs.Count
                        Dim tSlabPiece As sSDSlabOutline = Slab.Slabs(iSlab)
                        If tSlabPiece.MidPlane.CheckPointInside(tMidP) Then
                            tFound = True
                            tS = tSlabModel.DetObjects.Item(i)
                            Exit For
                        End If
                    Next iSlab
                    For iW = 1 To Slab.Waffles.Count
                        Dim tWafflePiece As sSDWaffleOutline = Slab.Waffles(iW)
                        If tWafflePiece.MidPlane.CheckPointInside(tMidP) Then
                            tFound = True
                            tS = tSlabModel.DetObjects.Item(i)
                            Exit For
                        End If
                    Next iW
                Next i
                '-------------------------------------------------
                tNewObj = New cDetObjBeamRC(tNewID, MemberTypes.BeamCont, tS)

                With tNewObj
                    .StoryID = 1
                    .MaterialType = DetMaterialTypes.RC
                    .SequenceID = tSDObj.IDName
                    ' With grouping on, the master flag and caption come from the beam's own
                    ' grouping data, and only masters are detailed. With grouping off, every beam
                    ' is its own master and is captioned prefix plus index; with prefix P, the
                    ' third beam is P3.
                    If cAppDet.Detailer.GroupBeams Then
                        .IsMaster = tSDObj.IsMaster
                        .Caption = tSDObj.Caption
                        .ToBeDetailed = tSDObj.IsMaster
                    Else

                        .IsMaster = True
                        .ToBeDetailed = True
                        .Caption = tID & j.ToString
                    End If
                    .SDBeamObject = mySDModel.ContBeams(j)
                    .Parent = Me.Item(DetModelTypes.BeamsRC)
                End With
                Me.Item(DetModelTypes.BeamsRC).DetObjects.Add(tNewObj)
            Next j
            Me.Item(DetModelTypes.BeamsRC).IsDetailed = True
        End If
    End Function
    ''' <summary>
    ''' Builds a single mat object in the Mats sub-model from all mat outlines plus the model-wide
    ''' grids, beams, openings, columns, walls, strips and tendons. The object is added only when at
    ''' least one mat outline exists.
    ''' </summary>
    Public Function GenerateMatModel() As FunctionResponse
        '--------------------------------------------------------------------------
        'Temporary
        Dim tNewObj As New cDetObjMatRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Mat)
        Dim tSDSlabObject As New sSDSlabObject
        tSDSlabObject.GridSystems = mySDModel.GridSystems
        tSDSlabObject.Slabs = mySDModel.GetMats
        tSDSlabObject.Waffles = mySDModel.Waffles
        tSDSlabObject.ContBeams = mySDModel.ContBeams
        tSDSlabObject.Openings = mySDModel.Openings
        tSDSlabObject.Columns = mySDModel.Columns
        tSDSlabObject.Walls = mySDModel.Walls
        tSDSlabObject.RebarStrips = mySDModel.RebarStrips
        tSDSlabObject.Tendons = mySDModel.Tendons
        tSDSlabObject.StoryID = 1
        If tSDSlabObject.Slabs.Count > 0 Then
            With tNewObj
                .SDSlabObject = tSDSlabObject
                .ToBeDetailed = True
                .MaterialType = DetMaterialTypes.RC

                .Parent = Me.Item(DetModelTypes.Mats)

            End With
            Me.Item(DetModelTypes.Mats).DetObjects.Add(tNewObj)
            Me.Item(DetModelTypes.Mats).IsDetailed = True
        End If
        '---------------------------------------------------------------------------------------------
    End Function
    ''' <summary>
    ''' Gathers footing outlines, either from groups made for footings (matched by GroupID) or, when
    ''' there are none, by section type Footing. Each outline is duplicated and wrapped by
    ''' GetSubSlabObject. GroupFootings then sets master flags and captions, and one footing object
    ''' is made per outline.
    ''' </summary>
    Public Function GenerateFootingModel() As FunctionResponse
        Dim tNewModel As cDetSubModelFootings
        Dim i As Integer

        tNewModel = Me.Item(DetModelTypes.Footings)

        Dim tFootingGrouping As Boolean = False
        If Not mySDModel.Groups Is Nothing Then
            Dim tNGroups As Integer = mySDModel.Groups.GetUpperBound(0)
            Dim n As Integer = 0
            For i = 1 To tNGroups
                If mySDModel.Groups(i).GroupFor = MemberTypes.Footing Then n += 1
            Next i
            If n > 0 Then tFootingGrouping = True
        End If
        ' The footing grouping flag is forced True before the loops, so each footing's master flag
        ' and caption come from the GroupFootings result.
        cAppDet.Detailer.GroupFootings = True
        If tFootingGrouping Then
            Dim tSlabOb As sSDSlabObjects
            Dim tSO As cDetObjFootingRC
            Dim tNGr As Integer
            Dim tCO As Integer = 0
            Dim tID As String
            Dim tSlabs As sSDSlabOutlines

            tNGr = mySDModel.Groups.GetUpperBound(0)
            Dim j As Integer
            Dim k As Integer
            Dim i2 As Integer
            tSlabs = New sSDSlabOutlines(mySDModel.Slabs.Count)
            For j = 1 To tNGr
                Select Case mySDModel.Groups(j).GroupFor
                    Case MemberTypes.Footing
                        For k = 1 To mySDModel.Slabs.Count
                            If mySDModel.Slabs(k).GroupID = mySDModel.Groups(j).GroupID Then
                                tCO += 1
                                tSlabs(tCO) = mySDModel.Slabs(k).Duplicate
                            End If
                        Next k
                End Select
            Next j
            Dim tCountSlabs As Integer
            tSlabOb = New sSDSlabObjects(tCO)
            For tCountSlabs = 1 To tCO
                tSlabOb(tCountSlabs) = mySDModel.GetSubSlabObject(tSlabs(tCountSlabs))
            Next tCountSlabs
            mySDModel.GroupFootings(tSlabOb)
            tID = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainFooting.MemberIDPrefix))
            For i2 = 1 To tCO
                tSO = New cDetObjFootingRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Footing)
                With tSO
                    .StoryID = 1
                    .MaterialType = DetMaterialTypes.RC
                    .SequenceID = tSlabOb(i2).IDName
                    If cAppDet.Detailer.GroupFootings Then
                        .IsMaster = tSlabOb(i2).IsMaster
                        .Caption = tSlabOb(i2).Caption
                        .ToBeDetailed = tSlabOb(i2).IsMaster
                        .IsDetailed = True
                    Else
                        .IsMaster = True
                        .ToBeDetailed = True
                        .IsDetailed = True
                        .Caption = tID & i2.ToString
                    End If
                    .SDSlabObject = tSlabOb(i2)
                    .Parent = Me.Item(DetModelTypes.Footings)
                    ' CurrentDetObj is set to each new footing in turn, so after the loop it is
                    ' the last footing made.
                    cAppDet.CurrentDetObj = tSO
                End With
                Me.Item(DetModelTypes.Footings).DetObjects.Add(tSO)
            Next i2
            Me.Item(DetModelTypes.Footings).IsDetailed = True
        Else
            Dim j As Integer
            Dim k As Integer
            Dim NObj As Integer
            Dim tCountFoot As Integer = 0
            Dim tSlabsList As sSDSlabOutlines
            Dim tSlabOb As sSDSlabObjects
            Dim SO As cDetObjFootingRC
            Dim ID As String

            NObj = mySDModel.Slabs.Count
            ' Same sizing as the grouped branch: room for every slab, with only the first
            ' tCountFoot entries used.
            tSlabsList = New sSDSlabOutlines(NObj)
            For j = 1 To NObj
                Select Case mySDModel.Slabs(j).SectionType
                    Case ADISlabSectionTypes.Footing
                        tCountFoot += 1
                        tSlabsList(tCountFoot) = mySDModel.Slabs(j).Duplicate
                End Select
            Next j
            tSlabOb = New sSDSlabObjects(tCountFoot)
            For k = 1 To tCountFoot
                tSlabOb(k) = mySDModel.GetSubSlabObject(tSlabsList(k))
            Next k
            mySDModel.GroupFootings(tSlabOb)
            ID = CStr(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainFooting.MemberIDPrefix))
            For k = 1 To tCountFoot
                SO = New cDetObjFootingRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Footing)
                With SO
                    .StoryID = 1
                    .MaterialType = DetMaterialTypes.RC
                    .SequenceID = tSlabOb(k).IDName
                    If cAppDet.Detailer.GroupFootings Then
                        .IsMaster = tSlabOb(k).IsMaster
                        .Caption = tSlabOb(k).Caption
                        .ToBeDetailed = tSlabOb(k).IsMaster
                        .IsDetailed = True
                    Else
                        .IsMaster = True
                        .ToBeDetailed = True
                        .IsDetailed = True
                        ' The caption is the footing prefix from preferences followed by the
                        ' 1-based position in the footing list.
                        .Caption = ID & k.ToString

                    End If

                    .SDSlabObject = tSlabOb(k)

                    .Parent = Me.Item(DetModelTypes.Footings)

                    cAppDet.CurrentDetObj = SO
                End With
                Me.Item(DetModelTypes.Footings).DetObjects.Add(SO)
            Next k
            Me.Item(DetModelTypes.Footings).IsDetailed = True
        End If
    End Function
    ''' <summary>
    ''' Makes one tendon object per model tendon. Every tendon object is a master, is detailed, and
    ''' is marked detailed.
    ''' </summary>
    Private Function GenerateTendonModel() As FunctionResponse
        Dim i As Integer
        Dim N As Integer
        Dim tSlab As cDetailedObject
        Dim tSO As cDetObjTendon
        Dim tID As String

        N = mySDModel.Tendons.Count
        ' The host for every tendon is the first slab object, or the first mat object if there are
        ' no slab objects, found through cAppDet.DetModel. If both are empty, the host is Nothing.
        If cAppDet.DetModel.Item(DetModelTypes.Slabs).DetObjects.Count > 0 Then
            tSlab = cAppDet.DetModel.Item(DetModelTypes.Slabs).DetObjects.Item(0)
        ElseIf cAppDet.DetModel.Item(DetModelTypes.Mats).DetObjects.Count > 0 Then
            tSlab = cAppDet.DetModel.Item(DetModelTypes.Mats).DetObjects.Item(0)
        End If
        tID = "Ten"
        For i = 1 To N
            Dim tNewID As String
            tNewID = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
            tSO = New cDetObjTendon(tNewID, MemberTypes.Tendon, tSlab)
            With tSO
                .StoryID = 1
                .MaterialType = DetMaterialTypes.RC
                .SequenceID = mySDModel.Tendons(i).IDName
                If cAppDet.Detailer.GroupBeams Then
                    .IsMaster = True
                    .Caption = mySDModel.Tendons(i).Caption
                    .ToBeDetailed = True
                Else
                    .IsMaster = True
                    .ToBeDetailed = True
                    .Caption = tID & i.ToString
                End If

                .IsMaster = True
                .ToBeDetailed = True
                .SDTendonObject = mySDModel.Tendons(i)
                .Parent = Me.Item(DetModelTypes.Tendons)
                .IsDetailed = True
            End With
            Me.Item(DetModelTypes.Tendons).DetObjects.Add(tSO)
        Next i
        Me.Item(DetModelTypes.Tendons).IsDetailed = True
    End Function
    Public Overrides Function GetSDModel() As Object
        Return mySDModel
    End Function
    Public Overrides Function GetPlanGridSystems() As sGridSystems2D
        Return mySDModel.GridSystems
    End Function
    ''' <summary>
    ''' Returns one duplicate per grid system, each holding only the lines GetPlanGridLinesInBounds
    ''' finds for the given bounds. Every system is kept even when it has no lines in the bounds.
    ''' </summary>
    Public Overrides Function GetPlabGridSystems(ByVal inB As sBounds2D) As sGridSystems2D
        Dim tNGrids As Integer
        Dim i As Integer

        tNGrids = mySDModel.GridSystems.Count
        Dim tGridSystems As New sGridSystems2D(tNGrids)
        For i = 1 To tNGrids
            tGridSystems.GridSys(i) = mySDModel.GridSystems.GridSys(i).Duplcate
            Dim tGrLines As New sGridLines2D(0)
            ' The duplicate's lines are first replaced by an empty set, then set to the lines
            ' inside the bounds, which are taken from the original rather than from the duplicate.
            tGridSystems.GridSys(i).SetGridLines(tGrLines)
            tGrLines = mySDModel.GridSystems.GridSys(i).GetPlanGridLinesInBounds(inB)
            tGridSystems.GridSys(i).SetGridLines(tGrLines)
        Next i
        Return tGridSystems
    End Function
    ''' <summary>
    ''' Each sub-model from slot 0 to the upper bound generates its rebars. A failure is shown and
    ''' logged, and the loop moves on to the next sub-model, so the result is always OK.
    ''' </summary>
    Public Overrides Function GenerateRebars() As FunctionResponse
        Dim tActivityGenRebars As cActivity
        Dim tN As Integer
        Dim ExcQ As Exception
        GenerateRebars = FunctionResponse.OK

        tActivityGenRebars = cApp.ActivityLog.AddToCurrent("Generating Rebars")
        tN = mySubModels.GetUpperBound(0)
        For i = 0 To tN
            Try
                ' The rebar activity is made current again before each sub-model, so each one logs
                ' under it whatever the previous sub-model left as current.
                cApp.ActivityLog.CurrentActivity = tActivityGenRebars
                Me.Item(CType(i, DetModelTypes)).GenerateRebars()
            Catch ExcQ
                cApp.HandleException(ExcQ, "Main Model", "Can not Generate Rebars, Model-" & i.ToString, ExceptionActions.ShowMessageAndLog)
            End Try
        Next i
        tActivityGenRebars.ChangeStatus(FunctionResponse.OK)
        Return GenerateRebars
    End Function
    ''' <summary>
    ''' Same loop as GenerateRebars, except that any sub-model failure makes the overall result
    ''' NotOK while the remaining sub-models are still processed.
    ''' </summary>
    Public Overrides Function ApplyEditedRebarsToCurrent() As FunctionResponse
        Dim i As Integer
        Dim tNOldModels As Integer
        Dim ExcQ As Exception
        Dim tResult As FunctionResponse = FunctionResponse.OK

        tNOldModels = mySubModels.GetUpperBound(0)
        For i = 0 To tNOldModels
            Try
                Me.Item(CType(i, DetModelTypes)).ApplyEditedRebarsToCurrent()
            Catch ExcQ
                cApp.HandleException(ExcQ, "Main Model", "Can not Synchronize Rebars, Model-" & i.ToString, ExceptionActions.ShowMessageAndLog)
                tResult = FunctionResponse.NotOK
            End Try
        Next i
        Return tResult
    End Function
    '-----------------------------------------------------------------------------------------
    Public Overrides Function GetPlanGridLinesAccrossLine(ByVal inLine As sLine2D) As sGridLines2D
        Return mySDModel.GridSystems.GetPlanGridLinesAccrossLine(inLine)
    End Function
    ''' <summary>
    ''' Only RC beams form groups. Mats, footings and other types are accepted but do nothing.
    ''' </summary>
    Public Overrides Function GenerateNewGroup(ByVal inModelType As DetModelTypes, ByVal inCap As String, ByVal inObjList() As String) As FunctionResponse
        Select Case inModelType
            Case DetModelTypes.BeamsRC : GenerateNewRCBeamGroup(inCap, inObjList)
            Case DetModelTypes.Mats
            Case DetModelTypes.Footings
        End Select
    End Function
    ''' <summary>
    ''' inObjList holds continuous-beam indices as strings, read from index 1, and empty entries are
    ''' skipped. CType raises an error for text that is not a number. The first listed beam becomes
    ''' master and takes the combined design points. Every matching detailed beam then gets caption
    ''' inCap, and only the master regenerates its rebars.
    ''' </summary>
    Private Function GenerateNewRCBeamGroup(ByVal inCap As String, ByVal inObjList() As String) As FunctionResponse
        If inObjList Is Nothing Then Return FunctionResponse.Aborted
        Dim tUB As Integer = inObjList.GetUpperBound(0)
        Dim tSDGroupContBeams As New sSDRCContBeams(tUB)
        Dim tCountGr As Integer = 0
        Dim tGroupStr As String
        tGroupStr = ""
        Dim i As Integer
        For i = 1 To tUB
            If inObjList(i) <> "" Then
                tCountGr += 1
                Dim tID As Integer = CType(inObjList(i), Integer)
                tSDGroupContBeams.Items(tCountGr) = mySDModel.ContBeams(tID)
                tSDGroupContBeams.Items(tCountGr).IsMaster = False
                tSDGroupContBeams.Items(tCountGr).SimilarList = ""
            End If
        Next i
        ' The list is trimmed to the beams actually collected. With no non-empty entries only slot
        ' 0 remains, and nothing below runs.
        ReDim Preserve tSDGroupContBeams.Items(tCountGr)
        Dim tNew As Integer
        Dim j As Integer
        If tCountGr > 0 Then
            tNew = 1
            ' SimilarList gets every member's IDName, each followed by a comma, master included.
            ' For example, members CB1 and CB4 give "CB1,CB4,".
            tGroupStr = tSDGroupContBeams.Items(tNew).IDName & ","
            For j = 2 To tCountGr
                tGroupStr = tGroupStr & tSDGroupContBeams.Items(j).IDName & ","
            Next j
            tSDGroupContBeams.Items(tNew).MasterID = tSDGroupContBeams.Items(tNew).IDName
            tSDGroupContBeams.Items(tNew).IsMaster = True
            tSDGroupContBeams.Items(tNew).SimilarList = tGroupStr
            For j = 2 To tCountGr
                ' The master's design points are combined with each other member's through
                ' UpdateMaxValues, and each member records the master's IDName as its MasterID.
                tSDGroupContBeams.Items(tNew).DesignPts.UpdateMaxValues(tSDGroupContBeams.Items(j).DesignPts)
                tSDGroupContBeams.Items(j).MasterID = tSDGroupContBeams.Item(tNew).IDName
            Next j
            '------------------------------------------------------------------------
            'Update Detailed Objects
            Dim iModel As Integer
            Dim NSubObj As Integer
            Dim tBeamsMod As cDetSubModelBeamsRC
            tBeamsMod = Me.Item(DetModelTypes.BeamsRC)
            NSubObj = tBeamsMod.DetObjects.Count - 1
            For iModel = 0 To NSubObj
                Dim iObj As Integer
                For iObj = 1 To tCountGr
                    ' A detailed beam is updated when its SequenceID equals a member's IDName. The
                    ' comparison ignores case under Option Compare Text.
                    If tSDGroupContBeams(iObj).IDName = tBeamsMod.DetObjects.Item(iModel).SequenceID Then
                        Dim tDetObj As cDetObjBeamRC
                        tDetObj = tBeamsMod.DetObjects.Item(iModel)
                        With tDetObj
                            .IsMaster = tSDGroupContBeams.Items(iObj).IsMaster
                            .ToBeDetailed = tSDGroupContBeams.Items(iObj).IsMaster
                            .Caption = inCap
                            .SDBeamObject = tSDGroupContBeams.Items(iObj)
                            If .ToBeDetailed Then .GenerateRebars()
                        End With
                    End If
                Next iObj
            Next iModel
        End If
    End Function
    ''' <summary>
    ''' Writes caption, IDName, both factors, the model's grid systems, the base views, then each
    ''' sub-model one tab deeper. A sub-model whose write throws is skipped and the rest are still
    ''' written. Only the grid systems of mySDModel are written; ReadFromXML rebuilds the tendons
    ''' from the tendon sub-model.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer
        inFile.WriteNodeStart(XMLTag, inTabs)
        inFile.WriteValueLine("Caption", Caption, inTabs + 1)
        inFile.WriteValueLine("IDName", IDName, inTabs + 1)
        inFile.WriteValueLine("FactLength", FactorLength, inTabs + 1)
        inFile.WriteValueLine("FactForce", FactorForce, inTabs + 1)
        mySDModel.GridSystems.WriteToXML(inFile, inTabs + 1)
        myBaseViews.WriteToXML(inFile, inTabs + 1)
        'For Sub Models
        If Not mySubModels Is Nothing Then
            Dim n As Integer
            n = mySubModels.GetUpperBound(0)
            For i = 0 To n
                Try
                    Me.Item(CType(i, DetModelTypes)).WriteToXML(inFile, inTabs + 1)
                Catch
                    Dim tTest As Integer
                    tTest = 3
                End Try
            Next i
        End If
        'End For Sub Models
        inFile.WriteNodeEnd(XMLTag, inTabs)
    End Function
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Reads until inEndTag. Each known tag is handled and any other tag is ignored.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "FactLength" : FactorLength = inFile.ValDouble
                Case "FactForce" : FactorForce = inFile.ValDouble
                Case "GridSystems2D" : mySDModel.GridSystems.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "DetBaseViews"
                    myBaseViews.ReadFromXML(inFile, inFile.TagTextEnd)
                    Dim j As Integer
                    ' Each loaded view's DetailedObject is pointed back at this model.
                    For j = 0 To myBaseViews.Count - 1 'For Backward Compatibility
                        myBaseViews.Item(j).DetailedObject = Me
                    Next j
                Case "DetailedSubModel"
                    Dim tDetailedSubModel As cDetailedSubModel
                    tDetailedSubModel = New cDetailedSubModel
                    tDetailedSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' The sub-model is stored under its own ModelType, replacing the one created
                    ' by InitializeSubModels. Both generic tags load a plain cDetailedSubModel.
                    Me.Item(tDetailedSubModel.ModelType) = tDetailedSubModel
                Case "DetSubModelMain"
                    Dim tDetSubModelMain As cDetailedSubModel
                    tDetSubModelMain = New cDetailedSubModel
                    tDetSubModelMain.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelMain.ModelType) = tDetSubModelMain
                Case "DetSubModelSlabs"
                    Dim tDetSubModelSlabs As cDetSubModelSlabs
                    tDetSubModelSlabs = New cDetSubModelSlabs
                    tDetSubModelSlabs.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelSlabs.ModelType) = tDetSubModelSlabs
                Case "DetSubModelBeamsRC"
                    Dim tDetSubModelBeamsRC As cDetSubModelBeamsRC
                    tDetSubModelBeamsRC = New cDetSubModelBeamsRC
                    tDetSubModelBeamsRC.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelBeamsRC.ModelType) = tDetSubModelBeamsRC
                Case "DetSubModelMats"
                    Dim tDetSubModelMats As cDetSubModelMats
                    tDetSubModelMats = New cDetSubModelMats
                    tDetSubModelMats.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelMats.ModelType) = tDetSubModelMats
                Case "DetSubModelFootings"
                    Dim tDetSubModelFootings As cDetSubModelFootings
                    tDetSubModelFootings = New cDetSubModelFootings
                    tDetSubModelFootings.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelFootings.ModelType) = tDetSubModelFootings
                Case "DetSubModelTendons"
                    Dim tDetSubModelTendons As cDetSubModelTendons
                    tDetSubModelTendons = New cDetSubModelTendons
                    tDetSubModelTendons.ReadFromXML(inFile, inFile.TagTextEnd)
                    Me.Item(tDetSubModelTendons.ModelType) = tDetSubModelTendons
                    ' The model's tendons are those of its tendon objects, one each, as
                    ' GenerateTendonModel made them; the tendon plans draw them.
                    mySDModel.Tendons = New sSDTendons(tDetSubModelTendons.DetObjects.Count)
                    ' Model tendons are 1-based while DetObjects is 0-based, hence j - 1. Each
                    ' object in the tendon sub-model must be a cDetObjTendon for the cast to
                    ' succeed.
                    For j As Integer = 1 To mySDModel.Tendons.Count
                        Dim tTendon As cDetObjTendon = tDetSubModelTendons.DetObjects.Item(j - 1)
                        mySDModel.Tendons(j) = tTendon.SDTendonObject
                    Next j

                Case inEndTag : Exit Do
            End Select
        Loop
    End Function
End Class

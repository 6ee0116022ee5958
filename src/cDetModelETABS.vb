' Turns an ETABS detailing export into detailing objects. GenerateMainModelFromFile parses the XML
' into mySDModel, shows progress and object counts in the activity log, and then calls
' GenerateAdditionalSDObjets to derive beams, stacks, panels and frames. GenerateSubModels and
' UpdateForCurrentPrefs then wrap those parsed items in detail objects, one sub-model slot per
' DetModelTypes value. Slabs must be built before beams, because each beam looks up its story's
' slab detail object. Option Compare Text makes every string comparison here case-insensitive,
' including XML tag matching and the match of IDName against SequenceID when groups are rebuilt.
Option Compare Text

Imports ZenleLixApp
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports ZenleLixDb

''' <summary>
''' Detailed model for ETABS sources. Every query and generation method reads from the shared
''' mySDModel, and the Generate* methods fill the slots in mySubModels that InitializeSubModels
''' creates.
''' </summary>
Public Class cDetModelETABS
    Inherits cDetailedModel

    ''' <summary>
    ''' Parsed model from the source file. The counts, stories, grids and items that every other
    ''' member of this class reads all come from here.
    ''' </summary>
    Private mySDModel As sEDModel
    ''' <summary>
    ''' Progress activity created only for large files; the FileReadProgress handler writes its
    ''' caption, so it must exist before progress events are switched on.
    ''' </summary>
    Private myCurrAct As cActivity
    ''' <summary>
    ''' Declared WithEvents so that myXMLReader_FileReadProgress is wired to the reader that
    ''' GenerateMainModelFromFile assigns here.
    ''' </summary>
    Private WithEvents myXMLReader As cXMLFile

    ''' <summary>
    ''' Sets the XML tag for this model type and builds the empty sub-model slots, so
    ''' DetailingSubModel lookups work before any file is read.
    ''' </summary>
    Public Sub New()
        XMLTag = "ETABSDetailingModel"
        Call InitializeSubModels()
    End Sub

    ''' <summary>
    ''' Returns True when the continuous RC beam, RC column stack or slab count passes 100, 50 or
    ''' 200, whichever comes first; otherwise it falls through and returns the Boolean default,
    ''' False. For example, 120 beams, 10 stacks and 5 slabs give True.
    ''' </summary>
    Public Overrides Function CheckQuickDetailingNeeded() As Boolean

        If mySDModel.ContBeamsRC.Count > 100 _
        Or mySDModel.ColStacksRC.Count > 50 _
        Or mySDModel.Slabs.Count > 200 Then Return True
    End Function
    ''' <summary>
    ''' Reads the file line by line until EOF or the closing SAFEDetailingInfo tag. Each model root
    ''' tag passes the reader to mySDModel.ReadFromXML, which consumes lines up to the matching end
    ''' tag. After parsing, it checks for a user cancel, logs object counts and derives the
    ''' additional objects. IsGenerated becomes True only when that last step returns OK.
    ''' </summary>
    Public Overrides Function GenerateMainModelFromFile(ByVal inFile As String) As cZentaTiaApp.FunctionResponse

        ' Saved so the log's current activity can be restored once the progress activity has been
        ' nested under the read activity.
        Dim myCurrentAct As cActivity = cApp.ActivityLog.CurrentActivity
        Dim mySourceReadAct As cActivity = cApp.ActivityLog.AddToCurrent("Reading Source File")
        Dim myXMLFile As New cXMLFile(inFile, OpenMode.Input)
        myXMLReader = myXMLFile
        '
        Dim myFileSize As Long = myXMLFile.FileSizeInBytes
        ' The line estimate picks the progress message. Select Case takes the first matching case,
        ' so exactly 100000 lines gets the seconds message. 250000 lines gets the minutes message,
        ' and anything under 10000 leaves the message empty.
        Dim myLineCount As Long = myXMLFile.EstimatedLines
        Dim myMsg As String = ""
        Select Case myLineCount
            Case 10000 To 100000
                myMsg = " May take a few seconds..."

            Case 100000 To 500000
                myMsg = " May take a few minutes..."

            Case Is > 500000
                myMsg = " May take several minutes..."
        End Select
        Dim mySubActivity As cActivity

        ' Progress events are enabled only here, together with the creation of myCurrAct. This
        ' keeps the event handler from running while myCurrAct is unset for small files.
        If myMsg <> "" Then
            myXMLFile.RaiseProgressEvents = True
            cApp.ActivityLog.CurrentActivity = mySourceReadAct
            myCurrAct = cApp.ActivityLog.AddToCurrent(myMsg)
        End If
        '
        Do Until myXMLFile.EOF
            Call myXMLFile.ReadNextLine()
            Select Case myXMLFile.TagText
                ' Either root tag name is accepted. Because of Option Compare Text, the match
                ' ignores letter case.
                Case "ETABSDetailingModel", "SDModel"
                    Call mySDModel.ReadFromXML(myXMLFile, myXMLFile.TagTextEnd)

                ' A closing tag of this name ends reading early, even if more lines remain before
                ' EOF.
                Case "/SAFEDetailingInfo"
                    Exit Do

            End Select
        Loop
        Call myXMLFile.CloseFile()
        '

        If myMsg <> "" Then
            myCurrAct.ChangeStatus(cZentaTiaApp.FunctionResponse.OK)
            cApp.ActivityLog.CurrentActivity = myCurrentAct
        End If

        mySourceReadAct.ChangeStatus(cZentaTiaApp.FunctionResponse.OK)

        ' The read activity is made current so the cancel status and the object summary are logged
        ' beneath it. The previous activity is put back on both the cancel path and the normal
        ' path.
        Dim myPrevAct As cActivity = cApp.ActivityLog.CurrentActivity
        cApp.ActivityLog.CurrentActivity = mySourceReadAct
        ' Lets the UI process pending input, so a Cancel pressed during parsing is visible in
        ' cApp.UserAction before further work starts.
        System.Windows.Forms.Application.DoEvents()
        If cApp.UserAction = UserResponseTypes.Cancel Then
            mySourceReadAct.ChangeStatus(cZentaTiaApp.FunctionResponse.Cancelled)
            cApp.ActivityLog.CurrentActivity = myPrevAct
            IsGenerated = False
            Return cZentaTiaApp.FunctionResponse.Cancelled
        End If

        'Objects Found Activity
        mySubActivity = cApp.ActivityLog.AddToCurrent("Objects in ETABS Model", " ")
        ' Only nonzero counts are listed, so an empty category leaves no line in the summary.
        If mySDModel.Storys.Count > 0 Then Call mySubActivity.AddNew("Stories", mySDModel.Storys.Count.ToString)
        If mySDModel.BeamsRC.Count > 0 Then Call mySubActivity.AddNew("Beams, RC", mySDModel.BeamsRC.Count.ToString)
        If mySDModel.BeamsHRS.Count > 0 Then Call mySubActivity.AddNew("Beams, Steel", mySDModel.BeamsHRS.Count.ToString)
        If mySDModel.ColumnsRC.Count > 0 Then Call mySubActivity.AddNew("Columns, RC", mySDModel.ColumnsRC.Count.ToString)
        If mySDModel.ColumnsHRS.Count > 0 Then Call mySubActivity.AddNew("Columns, Steel", mySDModel.ColumnsHRS.Count.ToString)
        If mySDModel.Slabs.Count > 0 Then Call mySubActivity.AddNew("Slab Areas", mySDModel.Slabs.Count.ToString)
        If mySDModel.WallObjs.Count > 0 Then Call mySubActivity.AddNew("Wall Areas", mySDModel.WallObjs.Count.ToString)
        If mySDModel.WallPiers.Count > 0 Then Call mySubActivity.AddNew("Wall Piers", mySDModel.WallPiers.Count.ToString)
        If mySDModel.WallSpands.Count > 0 Then Call mySubActivity.AddNew("Wall Spandrels", mySDModel.WallSpands.Count.ToString)
        If mySDModel.WallSections.Count > 0 Then Call mySubActivity.AddNew("Wall Sections", mySDModel.WallSections.Count.ToString)

        cApp.ActivityLog.CurrentActivity = myPrevAct
        ' Generation runs with the previous activity restored, so its own sub-activity is added at
        ' the same level as the read activity.
        Dim myRes As cZentaTiaApp.FunctionResponse = Me.GenerateAdditionalSDObjets
        If myRes = cZentaTiaApp.FunctionResponse.OK Then
            IsGenerated = True
        End If
        Return myRes
    End Function

    ''' <summary>
    ''' Runs only while RaiseProgressEvents is on. CInt rounds half to even, so 42.5 percent shows
    ''' as " - 42% Completed. " and 43.5 shows as 44. Setting the status to None refreshes the
    ''' activity without marking it finished.
    ''' </summary>
    Private Sub myXMLReader_FileReadProgress(ByVal TotLines As Long, ByVal CurrLineCount As Long, ByVal Percentage As Double, ByVal CurrLine As String) Handles myXMLReader.FileReadProgress

        myCurrAct.Caption = " - " & CInt(Percentage) & "% Completed. "
        Call myCurrAct.ChangeStatus(cZentaTiaApp.FunctionResponse.None)
    End Sub

    ''' <summary>
    ''' Sets the point merge tolerance from the plan extents, then asks mySDModel to derive
    ''' continuous beams, column stacks, wall panels, groups, stacks and frames. The counts are
    ''' logged only on OK, but the sub-activity always receives the result status.
    ''' </summary>
    Public Overrides Function GenerateAdditionalSDObjets() As cZentaTiaApp.FunctionResponse
        Dim mySubAct As cActivity = cApp.ActivityLog.AddToCurrent("Generating Objects for Detailing")
        cApp.ActivityLog.CurrentActivity = mySubAct

        'Get Plan Extents to compute Merge Tolerance
        Dim myPlanBnds As New sBounds2D(0)
        Call mySDModel.UpdateBounds(myPlanBnds)
        ' Width plus height is clamped to 10..100000 and then divided by one million. A 300 by 200
        ' plan gives 500, so the tolerance is 0.0005. A 5 by 3 plan gives 8, which is raised to 10
        ' and yields 0.00001. The largest possible tolerance is 0.1.
        Dim myTol As Double = myPlanBnds.Width + myPlanBnds.Height
        myTol = Math.Max(myTol, 10)
        myTol = Math.Min(myTol, 100000)
        cApp.Tol.PointMerge = myTol / 1000000

        'Generate Detailing Objects
        Dim myRes As FunctionResponse = mySDModel.GenerateAdditionalObjets
        If myRes = FunctionResponse.OK Then
            '
            'Additional Objects Generated 
            '
            cApp.ActivityLog.CurrentActivity = mySubAct
            Dim myActObjects As cActivity = cApp.ActivityLog.AddToCurrent("Additional Generated Objects", " ")
            If mySDModel.ContBeamsRC.Count > 0 Then Call myActObjects.AddNew("Continuous RC Beams", mySDModel.ContBeamsRC.Count.ToString)
            If mySDModel.ColStacksRC.Count > 0 Then Call myActObjects.AddNew("RC Column Stacks", mySDModel.ColStacksRC.Count.ToString)
            If mySDModel.ColStacksHRS.Count > 0 Then Call myActObjects.AddNew("Steel Column Stacks", mySDModel.ColStacksHRS.Count.ToString)
            If mySDModel.WallPanels.Count > 0 Then Call myActObjects.AddNew("Wall Panels", mySDModel.WallPanels.Count.ToString)
            If mySDModel.WallGroups.Count > 0 Then Call myActObjects.AddNew("Wall Panel Groups", mySDModel.WallGroups.Count.ToString)
            If mySDModel.WallStacks.Count > 0 Then Call myActObjects.AddNew("Wall Panel Stacks", mySDModel.WallStacks.Count.ToString)
            If mySDModel.Frames.Count > 0 Then Call myActObjects.AddNew("Steel Frames in Elevation", mySDModel.Frames.Count.ToString)
        End If

        Call mySubAct.ChangeStatus(myRes)
        Return myRes
    End Function

    ''' <summary>
    ''' Creates twelve slots indexed by DetModelTypes. Slabs, beams, columns, wall groups, wall
    ''' stacks and frames get specialised sub-model classes, while Main, Mats, Footings and Tendons
    ''' use the base class. Any slot not assigned here stays Nothing after the ReDim.
    ''' </summary>
    Public Overrides Sub InitializeSubModels()
        ReDim mySubModels(11)
        mySubModels(DetModelTypes.Main) = New cDetailedSubModel("Main", DetModelTypes.Main)
        mySubModels(DetModelTypes.Slabs) = New cDetSubModelSlabs("Slabs", DetModelTypes.Slabs)
        mySubModels(DetModelTypes.BeamsRC) = New cDetSubModelBeamsRC("RCBeams", DetModelTypes.BeamsRC)
        mySubModels(DetModelTypes.Mats) = New cDetailedSubModel("Mats", DetModelTypes.Mats)
        mySubModels(DetModelTypes.Footings) = New cDetailedSubModel("Footings", DetModelTypes.Footings)
        mySubModels(DetModelTypes.Tendons) = New cDetailedSubModel("Tendons", DetModelTypes.Tendons)

        mySubModels(DetModelTypes.WallGroup) = New cDetSubModelWallGroups("WallGroups", DetModelTypes.WallGroup)
        mySubModels(DetModelTypes.WallStack) = New cDetSubModelWallStacks("WallStacks", DetModelTypes.WallStack)

        mySubModels(DetModelTypes.ColumnsRC) = New cDetSubModelColumnsRC("RCColumns", DetModelTypes.ColumnsRC)
        mySubModels(DetModelTypes.Frame) = New cDetSubModelFrames("Frames", DetModelTypes.Frame)
        '

        mySubModels(DetModelTypes.BeamsHRS) = New cDetSubModelBeamsHRS("Steel Beams", DetModelTypes.BeamsHRS)
        mySubModels(DetModelTypes.ColumnsHRS) = New cDetSubModelColumnsHRS("Steel Columns", DetModelTypes.ColumnsHRS)
    End Sub

    ''' <summary>
    ''' The order matters: GenerateBeamModels searches the Slabs sub-model for each beam's story, so
    ''' slab objects must already exist when beams are created.
    ''' </summary>
    Public Overrides Sub GenerateSubModels()
        '
        'Generate Detailing Objects and Materials for the Elements
        '
        Call Me.GenerateSlabModels()
        Call Me.GenerateWallModels()
        Call Me.GenerateColumnModels()
        Call Me.GenerateBeamModels()
        Call Me.GenerateFrameModel()
    End Sub

    ''' <summary>
    ''' Lets the base class apply the preferences first. It then reassigns source names from the
    ''' preferences before rebuilding the detail objects, in the same order as GenerateSubModels, so
    ''' that new captions and prefixes take effect.
    ''' </summary>
    Public Overrides Function UpdateForCurrentPrefs() As cZentaTiaApp.FunctionResponse

        MyBase.UpdateForCurrentPrefs()
        mySDModel.AssignIDNameFromPrefs()
        Call Me.GenerateSlabModels()
        Call Me.GenerateWallModels()
        Call Me.GenerateColumnModels()
        Call Me.GenerateBeamModels()

        Call Me.GenerateFrameModel()


    End Function

    ''' <summary>
    ''' Creates one RC slab detail object per story. Story IDs run from 1 to the story count, and
    ''' FloorSystems is indexed by the same story number. The slab takes the story name as its
    ''' caption, and the Slabs sub-model is flagged detailed even when there are no stories.
    ''' </summary>
    Private Function GenerateSlabModels() As FunctionResponse

        Dim myTotCnt As Integer = mySDModel.Storys.Count
        Dim myCnt As Integer
        For myCnt = 1 To myTotCnt
            'Main Reiforced Concrete Slabs
            Dim mySlab As New cDetObjSlabRC(cAppDet.GenerateDetItemID(DetItemTypes.DetObject), MemberTypes.Slab)
            With mySlab
                .SDSlabObject = mySDModel.FloorSystems(myCnt)
                .StoryID = myCnt
                .Caption = StoryName(myCnt)
            End With
            Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Add(mySlab, "")
        Next
        'Assign the subModel detailed flag
        Me.DetailingSubModel(DetModelTypes.Slabs).IsDetailed = True
    End Function

    ''' <summary>
    ''' Continuous RC beams are wrapped first, then steel beams. Each beam is linked to the slab
    ''' detail object of its story; when several slabs share a story, the last one in the list wins.
    ''' With grouping on, the master flag and caption come from the source beam, and only masters
    ''' are detailed. With grouping off, every beam is its own master and is captioned with the
    ''' preference prefix and its source index.
    ''' </summary>
    Private Function GenerateBeamModels() As FunctionResponse
        '
        'RC Beams ***********************************************************************************************
        '
        Dim myTotCnt As Integer = mySDModel.ContBeamsRC.Count
        Dim myCnt As Integer
        Dim mySlab As cDetObjSlabRC
        ' RC beams whose centre line is not longer than 60 are skipped. Because captions use the
        ' source index myCnt, skipping leaves gaps: if beam 3 is skipped, the captions run
        ' prefix1, prefix2, prefix4.
        Dim mySDMinBeamLen As Double = 60
        Dim myPrefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix)
        For myCnt = 1 To myTotCnt
            If mySDModel.ContBeamsRC(myCnt).CLine.Length > mySDMinBeamLen Then
                '
                Dim mySDBeam As sSDRCContBeam
                mySDBeam = mySDModel.ContBeamsRC(myCnt)
                Dim myFlrRDLvl As Integer = mySDBeam.StoryID
                Dim myCntSlb As Integer
                For myCntSlb = 0 To Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Count - 1
                    If Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Item(myCntSlb).StoryID = myFlrRDLvl Then
                        mySlab = CType(Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Item(myCntSlb), cDetObjSlabRC)
                    End If
                Next

                '
                Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)

                '
                'Create the Member
                '
                Dim myBeam As New cDetObjBeamRC(myStr, MemberTypes.BeamCont, mySlab)
                With myBeam
                    .SequenceID = mySDModel.ContBeamsRC(myCnt).IDName
                    .StoryID = mySDModel.ContBeamsRC(myCnt).StoryID
                    .MaterialType = DetMaterialTypes.RC
                    If cAppDet.Detailer.GroupBeams Then
                        .IsMaster = mySDModel.ContBeamsRC(myCnt).IsMaster
                        .Caption = mySDModel.ContBeamsRC(myCnt).Caption
                        .ToBeDetailed = mySDModel.ContBeamsRC(myCnt).IsMaster
                    Else
                        .IsMaster = True
                        .ToBeDetailed = True
                        .Caption = myPrefix & myCnt.ToString
                    End If

                    .SDBeamObject = mySDModel.ContBeamsRC(myCnt)
                    .Parent = Me.DetailingSubModel(DetModelTypes.BeamsRC)
                End With

                Me.DetailingSubModel(DetModelTypes.BeamsRC).DetObjects.Add(myBeam, "")
            End If
        Next

        ' The flag depends on the source count, so it is set even when every beam was shorter than
        ' the minimum length.
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.BeamsRC).IsDetailed = True
        End If
        '
        'Structural Steel Beams ***********************************************************************************************
        '
        myTotCnt = mySDModel.BeamsHRS.Count
        myPrefix = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeamHRS.MemberIDPrefix)
        ' Steel beams go through no length filter; every source beam gets a detail object linked
        ' to its story's slab.
        For myCnt = 1 To myTotCnt
            '
            Dim myFlrRDLvl As Integer = mySDModel.BeamsHRS(myCnt).StoryID
            Dim myCntSlb As Integer
            For myCntSlb = 0 To Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Count - 1
                If Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Item(myCntSlb).StoryID = myFlrRDLvl Then
                    mySlab = CType(Me.DetailingSubModel(DetModelTypes.Slabs).DetObjects.Item(myCntSlb), cDetObjSlabRC)
                End If
            Next
            '
            'Create the Member
            '
            Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
            Dim myBeam As New cDetObjBeamHRS(myStr, MemberTypes.BeamCont, mySlab)
            With myBeam
                .StoryID = mySDModel.BeamsHRS(myCnt).StoryID
                .MaterialType = DetMaterialTypes.HRS
                .SequenceID = mySDModel.BeamsHRS(myCnt).IDName
                If cAppDet.Detailer.GroupBeams Then
                    .IsMaster = mySDModel.BeamsHRS(myCnt).IsMaster
                    .ToBeDetailed = mySDModel.BeamsHRS(myCnt).IsMaster
                    .Caption = mySDModel.BeamsHRS(myCnt).Caption
                Else
                    .IsMaster = True
                    .ToBeDetailed = True
                    .Caption = myPrefix & myCnt.ToString
                End If
                .SDBeamObject = mySDModel.BeamsHRS(myCnt)
            End With
            Me.DetailingSubModel(DetModelTypes.BeamsHRS).DetObjects.Add(myBeam, "")
        Next

        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.BeamsHRS).IsDetailed = True
        End If
    End Function

    ''' <summary>
    ''' Only stacks whose IsValid is True get detail objects. A stack's story is its lowest story.
    ''' The grouping preference decides whether master and caption come from the source or whether
    ''' every stack is a master captioned with the prefix and its source index. The RC and steel
    ''' passes differ only in source list, prefix, material and target sub-model.
    ''' </summary>
    Private Function GenerateColumnModels() As FunctionResponse
        '
        'RC Column Stacks  ***********************************************************************
        '
        Dim myPrefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainColumn.MemberIDPrefix)
        Dim myTotCnt As Integer = mySDModel.ColStacksRC.Count
        Dim myCnt As Integer
        For myCnt = 1 To myTotCnt
            If mySDModel.ColStacksRC(myCnt).IsValid Then
                Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
                Dim myStack As New cDetObjColumnStackRC(myStr, MemberTypes.ColStack)
                With myStack
                    .Caption = "CS-" & myCnt
                    .StoryID = mySDModel.ColStacksRC(myCnt).LowestStoryID
                    .MaterialType = DetMaterialTypes.RC
                    .Parent = Me.DetailingSubModel(DetModelTypes.ColumnsRC)
                    .SequenceID = mySDModel.ColStacksRC(myCnt).IDName
                    If cAppDet.Detailer.GroupColumns Then
                        .IsMaster = mySDModel.ColStacksRC(myCnt).IsMaster
                        .ToBeDetailed = mySDModel.ColStacksRC(myCnt).IsMaster
                        .Caption = mySDModel.ColStacksRC(myCnt).Caption
                    Else
                        .IsMaster = True
                        .ToBeDetailed = True
                        .Caption = myPrefix & myCnt.ToString
                    End If
                    .SDColumnObject = mySDModel.ColStacksRC(myCnt)
                End With
                Me.DetailingSubModel(DetModelTypes.ColumnsRC).DetObjects.Add(myStack, "")
            End If
        Next
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.ColumnsRC).IsDetailed = True
        End If
        '
        'Steel Column Stacks  ***********************************************************************
        '
        myPrefix = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainColumnHRS.MemberIDPrefix)
        myTotCnt = mySDModel.ColStacksHRS.Count
        For myCnt = 1 To myTotCnt
            If mySDModel.ColStacksHRS(myCnt).IsValid Then
                Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
                Dim myStack As New cDetObjColumnStackHRS(myStr, MemberTypes.ColStack)
                With myStack
                    .Caption = "CS-" & myCnt
                    .StoryID = mySDModel.ColStacksHRS(myCnt).LowestStoryID
                    .MaterialType = DetMaterialTypes.HRS
                    .Parent = Me.DetailingSubModel(DetModelTypes.ColumnsHRS)
                    .SequenceID = mySDModel.ColStacksHRS(myCnt).IDName
                    If cAppDet.Detailer.GroupColumns Then
                        .IsMaster = mySDModel.ColStacksHRS(myCnt).IsMaster
                        .ToBeDetailed = mySDModel.ColStacksHRS(myCnt).IsMaster
                        .Caption = mySDModel.ColStacksHRS(myCnt).Caption
                    Else
                        .IsMaster = True
                        .ToBeDetailed = True
                        .Caption = myPrefix & myCnt.ToString
                    End If
                    .SDColumnObject = mySDModel.ColStacksHRS(myCnt)
                End With
                Me.DetailingSubModel(DetModelTypes.ColumnsHRS).DetObjects.Add(myStack, "")
            End If
        Next
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.ColumnsHRS).IsDetailed = True
        End If
    End Function
    ''' <summary>
    ''' Wall groups follow the GroupWalls preference for master, detailing and caption, as beams and
    ''' columns do. Wall stacks ignore grouping: each one is always detailed, keeps its source
    ''' caption and is placed at its base story.
    ''' </summary>
    Private Function GenerateWallModels() As FunctionResponse

        '
        'RC Wall Panels or Groups/ Dual... ***********************************************************************
        '
        Dim myTotCnt As Integer = mySDModel.WallGroups.Count
        Dim myCnt As Integer
        Dim myPrefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainWall.MemberIDPrefix)
        For myCnt = 1 To myTotCnt
            Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
            Dim myGrp As New cDetObjWallGroupRC(myStr, MemberTypes.WallGroup)
            With myGrp
                .Caption = mySDModel.WallGroups(myCnt).Caption
                .StoryID = mySDModel.WallGroups(myCnt).StoryID
                .MaterialType = DetMaterialTypes.RC
                .Parent = Me.DetailingSubModel(DetModelTypes.WallGroup)
                .SequenceID = mySDModel.WallGroups(myCnt).IDName
                If cAppDet.Detailer.GroupWalls Then
                    .IsMaster = mySDModel.WallGroups(myCnt).IsMaster
                    .ToBeDetailed = mySDModel.WallGroups(myCnt).IsMaster
                    .Caption = mySDModel.WallGroups(myCnt).Caption
                Else
                    .IsMaster = True
                    .ToBeDetailed = True
                    .Caption = myPrefix & myCnt.ToString
                End If
                .SDWallObject = mySDModel.WallGroups(myCnt)
            End With
            Me.DetailingSubModel(DetModelTypes.WallGroup).DetObjects.Add(myGrp, "")
        Next
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.WallGroup).IsDetailed = True
        End If
        '
        'RC Wall Stacks ***********************************************************************
        '
        myTotCnt = mySDModel.WallStacks.Count
        For myCnt = 1 To myTotCnt
            Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
            Dim myStack As New cDetObjWallStackRC(myStr, MemberTypes.WallStack)
            With myStack
                .Caption = mySDModel.WallStacks(myCnt).Caption
                .SDWallObject = mySDModel.WallStacks(myCnt)
                .StoryID = mySDModel.WallStacks(myCnt).BaseStoryID
                .MaterialType = DetMaterialTypes.RC
                .ToBeDetailed = True
                .Parent = Me.DetailingSubModel(DetModelTypes.WallStack)
            End With
            Me.DetailingSubModel(DetModelTypes.WallStack).DetObjects.Add(myStack, "")
        Next
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.WallStack).IsDetailed = True
        End If
    End Function
    ''' <summary>
    ''' Every frame in elevation becomes a steel detail object that is always marked for detailing
    ''' and keeps its source caption.
    ''' </summary>
    Private Function GenerateFrameModel() As FunctionResponse
        '
        'Frames in Elevation ***********************************************************************
        '
        Dim myTotCnt As Integer = mySDModel.Frames.Count
        Dim myCnt As Integer
        For myCnt = 1 To myTotCnt
            Dim myStr As String = cAppDet.GenerateDetItemID(DetItemTypes.DetObject)
            Dim myFrameDetObject As New cDetObjFrame(myStr, MemberTypes.Frame)
            With myFrameDetObject
                .Caption = mySDModel.Frames(myCnt).Caption
                .SDFrameObject = mySDModel.Frames(myCnt)
                .MaterialType = DetMaterialTypes.HRS
                .ToBeDetailed = True
                .Parent = Me.DetailingSubModel(DetModelTypes.Frame)
            End With
            Me.DetailingSubModel(DetModelTypes.Frame).DetObjects.Add(myFrameDetObject, "")
        Next
        If myTotCnt > 0 Then
            'Assign the submodel detailed flag
            Me.DetailingSubModel(DetModelTypes.Frame).IsDetailed = True
        End If

    End Function
    ''' <summary>
    ''' Story IDs are 1-based. An ID of 0, a negative ID or one past the count returns the Double
    ''' default of 0, because the function then ends without a Return.
    ''' </summary>
    Public Overrides Function StoryElevation(ByVal inID As Integer) As Double
        Dim myLast As Integer = mySDModel.Storys.Count
        If inID > 0 And inID <= myLast Then
            Return mySDModel.Storys(inID).Elevation
        End If
    End Function
    ''' <summary>
    ''' Same 1-based range check as StoryElevation; an out-of-range ID returns Nothing.
    ''' </summary>
    Public Overrides Function StoryName(ByVal inID As Integer) As String
        Dim myLast As Integer = mySDModel.Storys.Count
        If inID > 0 And inID <= myLast Then
            Return mySDModel.Storys(inID).IDName
        End If
    End Function
    Public Overrides Function GetPlanGridSystems() As sGridSystems2D

        Return mySDModel.GridSystems
    End Function
    Public Overrides Function Storys() As sEDStorys
        Return mySDModel.Storys
    End Function
    ''' <summary>
    ''' Delegates to the parsed grid systems to find the plan grid lines that the given line
    ''' crosses.
    ''' </summary>
    Public Overrides Function GetPlanGridLinesAccrossLine(ByVal inLine As sLine2D) As sGridLines2D
        Return mySDModel.GridSystems.GetPlanGridLinesAccrossLine(inLine)
    End Function
    ''' <summary>
    ''' Loops over every sub-model slot from 0 to the array's upper bound. Before each call it
    ''' resets the current activity to the rebars activity, so whatever a sub-model logs is nested
    ''' under it rather than under the previous sub-model's activity.
    ''' </summary>
    Public Overrides Function GenerateRebars() As FunctionResponse
        Dim myRes As FunctionResponse = FunctionResponse.OK
        Dim mySubAct As cActivity = cApp.ActivityLog.AddToCurrent("Generating Rebars")
        Dim myLastMemberType As Integer = mySubModels.GetUpperBound(0)
        For myCntS As Integer = 0 To myLastMemberType
            cApp.ActivityLog.CurrentActivity = mySubAct
            DetailingSubModel(myCntS).GenerateRebars()
        Next
        mySubAct.ChangeStatus(FunctionResponse.OK)
        Return myRes
    End Function
    Public Overrides Function GetSDModel() As Object
        '
        'Returns the Main StructuralDetailingModel 
        '
        Return mySDModel
    End Function
    ''' <summary>
    ''' Dispatches to the grouping routine for the given member type. Types without a case fall
    ''' through and do nothing.
    ''' </summary>
    Public Overrides Function GenerateNewGroup(inModelType As DetModelTypes, inCap As String, inObjList() As String) As FunctionResponse
        Select Case inModelType
            Case DetModelTypes.BeamsHRS
                Call Me.GenerateNewHRSBeamGroup(inCap, inObjList)

            Case DetModelTypes.BeamsRC
                Call Me.GenerateNewRCBeamGroup(inCap, inObjList)

            Case DetModelTypes.ColumnsHRS
                Call Me.GenerateNewHRSColGroup(inCap, inObjList)

            Case DetModelTypes.ColumnsRC
                Call Me.GenerateNewRCColGroup(inCap, inObjList)

            Case DetModelTypes.Footings

            Case DetModelTypes.Frame

        End Select

    End Function
    ''' <summary>
    ''' Makes the listed continuous RC beams one group. inObjList is read from index 1, index 0 is
    ''' ignored, and blank entries are skipped. Each remaining entry is converted to an integer
    ''' index into ContBeamsRC, so a non-numeric entry raises a conversion error. A Nothing list
    ''' returns Aborted. The first selected beam becomes master, and the matching detail objects are
    ''' then updated and re-detailed.
    ''' </summary>
    Private Function GenerateNewRCBeamGroup(inCap As String, inObjList() As String) As FunctionResponse
        '******************************************************************************
        'Adjust the similar string so that the set 3 (IDName numbers) are not similar
        '******************************************************************************
        If inObjList Is Nothing Then Return FunctionResponse.Aborted

        Dim myCnt, myCntO As Integer
        Dim myLast As Integer = inObjList.GetUpperBound(0)
        ' Sized for the whole list, filled compactly from position 1, and then trimmed by ReDim
        ' Preserve to the number of non-blank entries actually used.
        Dim mySDBeams As New sSDRCContBeams(myLast)
        Dim myTot As Integer = 0
        Dim mySimList As String = ""
        For myCnt = 1 To myLast
            If inObjList(myCnt) <> "" Then
                myTot += 1
                Dim myInt As Integer = inObjList(myCnt)
                mySDBeams.Items(myTot) = mySDModel.ContBeamsRC(myInt)
                mySDBeams.Items(myTot).IsMaster = False
                mySDBeams.Items(myTot).SimilarList = ""
            End If
        Next
        ReDim Preserve mySDBeams.Items(myTot)

        If myTot > 0 Then
            Dim myMstIndx As Integer = 1
            ' The similar list holds every member, master included, and each name is followed by a
            ' comma. IDNames 12, 15 and 20 give "12,15,20,".
            mySimList = mySDBeams.Items(myMstIndx).IDName & ","
            For myCnt = 2 To myTot
                mySimList = mySimList & mySDBeams.Items(myCnt).IDName & ","
            Next
            With mySDBeams.Items(myMstIndx)
                .MasterID = .IDName
                .IsMaster = True
                .SimilarList = mySimList
            End With
            For myCnt = 2 To myTot
                ' The master's design points take the maxima of each non-master beam's through
                ' UpdateMaxValues. The steel version has no such step.
                mySDBeams.Items(myMstIndx).DesignPts.UpdateMaxValues(mySDBeams.Items(myCnt).DesignPts)
                mySDBeams.Items(myCnt).MasterID = mySDBeams(myMstIndx).IDName
            Next
            '******************************************************************************
            'adjust the similar string so that the set 3 (IDName numbers) are not similar
            '******************************************************************************
            Dim myBmsGrp As cDetSubModelBeamsRC = Me.DetailingSubModel(DetModelTypes.BeamsRC)
            ' Every detail object is checked against every group member, matching SequenceID to
            ' IDName. The match ignores case under Option Compare Text. Each matched object takes
            ' the group caption and the member's new master state. Only the master regenerates
            ' rebars, using its design points, which were raised to the group maxima above.
            Dim myLast1 As Integer = myBmsGrp.DetObjects.Count - 1
            For myCnt = 0 To myLast1
                For myCntO = 1 To myTot
                    If mySDBeams(myCntO).IDName = myBmsGrp.DetObjects(myCnt).SequenceID Then
                        With CType(myBmsGrp.DetObjects(myCnt), cDetObjBeamRC)
                            .IsMaster = mySDBeams(myCntO).IsMaster
                            .ToBeDetailed = mySDBeams(myCntO).IsMaster
                            .Caption = inCap
                            .SDBeamObject = mySDBeams(myCntO)
                            If .ToBeDetailed Then .GenerateRebars()
                        End With
                    End If
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Steel counterpart of GenerateNewRCBeamGroup. It has the same list rules, master choice,
    ''' similar-list format and detail-object matching, but works on BeamsHRS and the steel beam
    ''' sub-model. It does not regenerate rebars for the master.
    ''' </summary>
    Private Function GenerateNewHRSBeamGroup(inCap As String, inObjList() As String) As FunctionResponse
        '******************************************************************************
        'Adjust the similar string so that the set 3 (IDName numbers) are not similar
        '******************************************************************************
        If inObjList Is Nothing Then Return FunctionResponse.Aborted

        Dim myCnt, myCntO As Integer
        Dim myLast As Integer = inObjList.GetUpperBound(0)
        Dim mySDBeams As New sEDBeamsHRS(myLast)
        Dim myTot As Integer = 0
        Dim mySimList As String = ""
        For myCnt = 1 To myLast
            If inObjList(myCnt) <> "" Then
                myTot += 1
                Dim myInt As Integer = inObjList(myCnt)
                mySDBeams.Items(myTot) = mySDModel.BeamsHRS(myInt)
                mySDBeams.Items(myTot).IsMaster = False
                mySDBeams.Items(myTot).SimilarList = ""
            End If
        Next
        ReDim Preserve mySDBeams.Items(myTot)

        If myTot > 0 Then
            Dim myMstIndx As Integer = 1
            mySimList = mySDBeams.Items(myMstIndx).IDName & ","
            For myCnt = 2 To myTot
                mySimList = mySimList & mySDBeams.Items(myCnt).IDName & ","
            Next
            With mySDBeams.Items(myMstIndx)
                .MasterID = .IDName
                .IsMaster = True
                .SimilarList = mySimList
            End With
            For myCnt = 2 To myTot
                mySDBeams.Items(myCnt).MasterID = mySDBeams(myMstIndx).IDName
            Next
            '******************************************************************************
            'adjust the similar string so that the set 3 (IDName numbers) are not similar
            '******************************************************************************
            Dim myBmsGrp As cDetSubModelBeamsHRS = Me.DetailingSubModel(DetModelTypes.BeamsHRS)
            Dim myLast1 As Integer = myBmsGrp.DetObjects.Count - 1
            For myCnt = 0 To myLast1
                For myCntO = 1 To myTot
                    If mySDBeams(myCntO).IDName = myBmsGrp.DetObjects(myCnt).SequenceID Then
                        With CType(myBmsGrp.DetObjects(myCnt), cDetObjBeamHRS)
                            .IsMaster = mySDBeams(myCntO).IsMaster
                            .ToBeDetailed = mySDBeams(myCntO).IsMaster
                            .Caption = inCap
                            .SDBeamObject = mySDBeams(myCntO)
                        End With
                    End If
                Next
            Next
        End If
    End Function
    Private Function GenerateNewHRSColGroup(inCap As String, inObjList() As String) As FunctionResponse
    End Function
    Private Function GenerateNewRCColGroup(inCap As String, inObjList() As String) As FunctionResponse

    End Function
    ''' <summary>
    ''' The sequence ID is converted to an integer index for the lookup. An empty ID, or a member
    ''' type other than wall group, RC column or steel column, returns the Integer default of 0.
    ''' </summary>
    Public Overrides Function GetLowestStoryID(inMembType As DetModelTypes, inObjSeqID As String) As Integer
        Dim myIntID As Integer
        If inObjSeqID <> "" Then
            myIntID = inObjSeqID
            Select Case inMembType
                Case DetModelTypes.WallGroup
                    Return mySDModel.GetLowestStoryIDForWallGroup(myIntID)

                Case DetModelTypes.ColumnsRC
                    Return mySDModel.GetLowestStoryIDForRCColumnStack(myIntID)

                Case DetModelTypes.ColumnsHRS
                    Return mySDModel.GetLowestStoryIDForHRSColumnStack(myIntID)
            End Select
        End If
    End Function

End Class

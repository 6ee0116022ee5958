' Drives a detailing run and turns its result into drawing sheets, working on state held in
' cAppDet (activation, detailed model, preferences, drawings) and cApp (activity log, view
' options, user cancel). The file-driven path runs RunDetailingFromFile, then
' GenerateDetailingModel, then StartDetailingProcess. That step either details anew through
' RunNewDetailing or hands a previous model to ReRunAndSynchronizeDetailing, and the drawings are
' then shown. Several overridable steps here only return NotOK or Nothing, so a derived class
' supplies them. Option Compare Text makes every string = and Select Case in the file
' case-insensitive, including XML tag matching and base-view IDs.
Option Compare Text

Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports CSINAControls
Imports ZENLELIXDocumentDLL
Imports ZENLELIXLayoutDLL

''' <summary>
''' Its own fields are only option flags; the model, drawings, preferences and log live in cAppDet
''' and cApp, so methods on two instances act on the same shared state.
''' </summary>
Public Class cDetailer
    ''' <summary>
    ''' Each grouping flag starts True, so grouping is on unless a caller turns it off through its
    ''' property.
    ''' </summary>
    Private myGroupBeams As Boolean = True
    Private myGroupCols As Boolean = True
    Private myGroupWalls As Boolean = True
    Private myGroupFootings As Boolean = True
    Private myGroupTendons As Boolean = True
    Private myUseQuickDetailing As Boolean = False
    ''' <summary>
    ''' Left at the Boolean default False until ClearOldDrawingsFirst is set.
    ''' </summary>
    Private myClearDrawings As Boolean

#Region " Properties "
    Public Property GroupBeams() As Boolean
        Get
            Return myGroupBeams
        End Get
        Set(ByVal inValue As Boolean)
            myGroupBeams = inValue
        End Set
    End Property
    Public Property GroupColumns() As Boolean
        Get
            Return myGroupCols
        End Get
        Set(ByVal inValue As Boolean)
            myGroupCols = inValue
        End Set
    End Property
    Public Property GroupWalls() As Boolean
        Get
            Return myGroupWalls
        End Get
        Set(ByVal inValue As Boolean)
            myGroupWalls = inValue
        End Set
    End Property
    Public Property GroupFootings() As Boolean
        Get
            Return myGroupFootings
        End Get
        Set(ByVal inValue As Boolean)
            myGroupFootings = inValue
        End Set
    End Property
    Public Property GroupTendons() As Boolean
        Get
            Return myGroupTendons
        End Get
        Set(ByVal inValue As Boolean)
            myGroupTendons = inValue
        End Set
    End Property


    Public Property UseQuickDetailing() As Boolean
        Get
            Return myUseQuickDetailing
        End Get
        Set(ByVal inValue As Boolean)
            myUseQuickDetailing = inValue
        End Set
    End Property
    ''' <summary>
    ''' Derived rather than stored: it is always the opposite of UseQuickDetailing and has no
    ''' setter, so the two cannot disagree. Quick detailing starts off, so this starts True.
    ''' </summary>
    Public Function UseFineDetailing() As Boolean
        Return Not myUseQuickDetailing

    End Function
    Public Property ClearOldDrawingsFirst() As Boolean
        Get
            Return myClearDrawings
        End Get
        Set(ByVal inValue As Boolean)
            myClearDrawings = inValue
        End Set
    End Property


#End Region

#Region " Running program modes "

    ''' <summary>
    ''' The program's cycle for a model an analysis program hands over: the model file is read and
    ''' detailed (RunDetailingFromFile), and the drawings are shown.
    ''' </summary>
    Public Overridable Function StartApplication() As FunctionResponse
        Dim tResp As FunctionResponse

        tResp = RunDetailingFromFile()
        ' ShowDrawings is called whatever RunDetailingFromFile returned, and because it blocks in
        ' Application.Run, the detailing result comes back only after the main form closes.
        ShowDrawings()
        Return tResp
    End Function

    ''' <summary>
    ''' Reads the model file the activation names (GenerateDetailingModel) and details it. When the
    ''' activation names a previous detailing (DetAvailable, PreviousDetFile), its drawings are
    ''' opened and its model is read, and the new detailing is synchronized with them; otherwise it
    ''' is run new.
    ''' </summary>
    Public Function RunDetailingFromFile() As FunctionResponse
        Dim tResp As FunctionResponse
        Dim tFile As String = cAppDet.DetActivation.GetFileNameModel
        Dim tPrevFile As String = cAppDet.DetActivation.PreviousDetFile

        ' A model file, or a previous detailing file the activation names, that is not there ends
        ' the run with its name (the start reports it). The run hands its drawings file back as
        ' "folder\name", which Mono's File.Exists misses for a folder named from the working folder.
        If Not IO.File.Exists(tFile) Then Throw New IO.FileNotFoundException("The model file " & tFile & " was not found.", tFile)
        ' With And rather than AndAlso, File.Exists on the previous file is evaluated even when
        ' DetAvailable is False, but only a True DetAvailable can lead to the throw.
        If cAppDet.DetActivation.DetAvailable And Not IO.File.Exists(Replace(tPrevFile, "\", IO.Path.DirectorySeparatorChar)) Then Throw New IO.FileNotFoundException("The previous detailing file " & tPrevFile & " was not found.", tPrevFile)
        ' Generation runs before anything of the previous detailing is opened; any result other
        ' than OK returns here, before previous drawings or the previous model are read.
        tResp = GenerateDetailingModel()
        If tResp <> FunctionResponse.OK Then Return tResp

        If cAppDet.DetActivation.DetAvailable Then
            ' The previous drawings are in place in cAppDet.Drawings before the synchronize run
            ' starts, and ReadPreviousModel is evaluated as the argument, after that load. With no
            ' previous detailing, Nothing is passed as the previous model and the run details
            ' anew.
            cAppDet.Drawings = OpenDrawingsFromFile(cAppDet.DetActivation.PreviousDetFile)
            Return StartDetailingProcess(ReadPreviousModel(), DetailingRunOpts.OldModelSynchronize)
        End If
        Return StartDetailingProcess(Nothing, DetailingRunOpts.NewModelRunNew)
    End Function

    ''' <summary>
    ''' The detailed model saved in the previous detailing file (its model node), read into a new
    ''' model of the same kind as the current one. It stays empty when the file holds no model.
    ''' The object ID counters are first raised past every ID the file holds.
    ''' </summary>
    Public Function ReadPreviousModel() As cDetailedModel
        ' Activator builds an instance of the current model's runtime type, so a derived model
        ' class reads its own XML layout; that type needs a public parameterless constructor or
        ' CreateInstance throws.
        Dim tPrevM As cDetailedModel = CType(Activator.CreateInstance(cAppDet.DetModel.GetType), cDetailedModel)
        Dim tMXML As String = cAppDet.DetActivation.GetModelXMLTag()
        ' Done before the file is opened for reading, so the counters already stand past the
        ' file's IDs while the model is read.
        cAppDet.RaiseObjectIdCounts(cAppDet.DetActivation.PreviousDetFile)
        Dim tPrevFile As New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)

        ' Lines are read until the first tag equal to the model tag, compared without case;
        ' ReadFromXML then reads up to the closing tag and the scan stops. Later model nodes are
        ' ignored, and a file without one gives the empty model, still closed and returned.
        Do Until tPrevFile.EOF
            tPrevFile.ReadNextLine()
            If tPrevFile.TagText = tMXML Then
                tPrevM.ReadFromXML(tPrevFile, "/" & tMXML)
                Exit Do
            End If
        Loop
        tPrevFile.CloseFile()
        Return tPrevM
    End Function
    ''' <summary>
    ''' In this class the DLL start does no work and reports OK; a derived class overrides it.
    ''' </summary>
    Public Overridable Function StartApplicationAsDLL() As FunctionResponse

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Nothing here becomes FunctionResponse's default value; RunDetailingFromFile continues only
    ''' when the result equals OK.
    ''' </summary>
    Public Overridable Function GenerateDetailingModel() As FunctionResponse

        Return Nothing
    End Function

#End Region

#Region " - Detailing Process "


    ' This is called from the UI.  Detailing Tools
    Public Overridable Function StartDetailingProcess() As FunctionResponse

        ' The UI entry returns Nothing, the enum's default value, in this class; the overload
        ' below is the one the file-driven run calls.
        Return Nothing
    End Function

    ' This is called from SelteVo.DLL library by SAFE.  It is possible to run geometry only
    ' to update the model and keep old design and detailing
    Public Overridable Function StartDetailingProcess(ByVal inPrevModel As cDetailedModel,
                                                      ByVal inDetOpts As DetailingRunOpts) As FunctionResponse

        ' SAFE is running the detailing through DLL. The design code is set at the start
        ' (mDetailing.InitializeApplication), before a re-run reads its previous model.

        'Load default values from XML files
        cAppDet.PrefMain.UpdateFromDetPrefSets()
        'Convert the preferences to model units
        cAppDet.PrefMain.ConvertToModelUnits()
        'Update the model units to the current preferences
        cAppDet.DetModel.UpdateForCurrentPrefs()

        ' The main activity becomes the log's current activity, so entries that RunNewDetailing or
        ' the synchronize branch add with AddToCurrent nest under "Start Detailing".
        Dim actMain As cActivity = cApp.ActivityLog.ActivityStart("Start Detailing")
        cApp.ActivityLog.CurrentActivity = actMain

        Dim tResp As FunctionResponse = FunctionResponse.OK
        actMain.ChangeStatus(FunctionResponse.OK)

        ' NewModelRunNew and OldModelRunNew take the same path and ignore inPrevModel; only
        ' OldModelSynchronize uses it. An option not listed leaves tResp at OK without doing any
        ' detailing.
        Select Case inDetOpts
            Case DetailingRunOpts.NewModelRunNew
                tResp = RunNewDetailing()
            Case DetailingRunOpts.OldModelRunNew
                tResp = RunNewDetailing()
            Case DetailingRunOpts.OldModelSynchronize
                ' Two log entries are added one after the other; actTemp ends up holding the
                ' second, which is marked OK once ConnectToPreviousModel has mapped the previous
                ' model onto the current one.
                Dim actTemp As cActivity = cApp.ActivityLog.AddToCurrent("Synchronizing Detailing.")
                actTemp = cApp.ActivityLog.AddToCurrent("Comparing with Current Model")
                cAppDet.DetModel.ConnectToPreviousModel(inPrevModel)
                actTemp.ChangeStatus(FunctionResponse.OK)
                actMain.ChangeStatus(FunctionResponse.OK)
                ' The synchronize branch returns straight away, so its result is whatever
                ' ReRunAndSynchronizeDetailing gives; in this class that overload returns NotOK.
                Return ReRunAndSynchronizeDetailing(inPrevModel)
        End Select

        Return tResp
    End Function

    Public Overridable Function RunNewDetailing() As FunctionResponse

        Dim tResp As FunctionResponse = FunctionResponse.OK
        Dim actDetModel As cActivity = cApp.ActivityLog.AddToCurrent("Run New Detailing")
        cApp.ActivityLog.CurrentActivity = actDetModel

        ' Each later step is gated on the one before: views and general notes only after rebars
        ' come back OK, and drawings only while that still holds. The same result is written to
        ' the activity and returned, so a failed rebar step is logged as failed and no drawings
        ' are made.
        tResp = cAppDet.DetModel.GenerateRebars()
        If tResp = FunctionResponse.OK Then
            cAppDet.DetModel.DefineDefaultViews()
            cAppDet.PrefMain.GenNotes.GenerateFromModel()
        End If

        If tResp = FunctionResponse.OK Then
            ' The detailing activity is made current again before the drawing step, so entries
            ' that step adds with AddToCurrent attach under "Run New Detailing" even if the steps
            ' above moved the current activity.
            cApp.ActivityLog.CurrentActivity = actDetModel
            tResp = GenerateDefaultDrawings()
        End If

        actDetModel.ChangeStatus(tResp)
        Return tResp
    End Function

    ''' <summary>
    ''' The base versions from here on, but DisplayPreviousDrawings, return NotOK; derived classes
    ''' supply the work.
    ''' </summary>
    Public Overridable Function ReRunAndSynchronizeDetailing() As FunctionResponse

        Return FunctionResponse.NotOK
    End Function
    ''' <summary>
    ''' Receives the previous model from StartDetailingProcess; the base does no synchronizing and
    ''' reports NotOK.
    ''' </summary>
    Public Overridable Function ReRunAndSynchronizeDetailing(ByVal inPrefMod As cDetailedModel) As FunctionResponse

        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' Opens the previous detailing file the activation names: the application state saved in it
    ''' (InitializeStateFromXML) and its drawings, which are then shown.
    ''' </summary>
    Public Overridable Function DisplayPreviousDrawings() As FunctionResponse

        ' State is restored from the file before its drawings are read, and both read the same
        ' PreviousDetFile; ShowDrawings then blocks until the main form closes, and its OK becomes
        ' the result.
        cAppDet.InitializeStateFromXML(cAppDet.DetActivation.PreviousDetFile)
        cAppDet.Drawings = OpenDrawingsFromFile(cAppDet.DetActivation.PreviousDetFile)
        Return ShowDrawings()
    End Function
    Public Overridable Function ShowDrawings() As FunctionResponse

        ' Application.Run starts a message loop with fCDMain as main form and returns only after
        ' it closes; it cannot start on a thread that already runs a loop, and the DLL path uses
        ' ShowDrawingsAsDLL instead.
        Application.Run(New fCDMain)
        Return FunctionResponse.OK
    End Function
    Public Overridable Function ShowDrawingsAsDLL() As FunctionResponse

        ' ShowDialog shows the form modally inside the host's own message loop and returns when it
        ' closes; OK is returned whatever dialog result it gave.
        Dim tMain As New fCDMain
        tMain.ShowDialog()
        Return FunctionResponse.OK

    End Function

#End Region

#Region " - Drawing Generation "

    Public Overridable Function SynchronizeOldModelWithCurrent() As FunctionResponse

        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' No default drawings are made in this class, so RunNewDetailing reports NotOK for its drawing
    ''' step unless a derived class overrides this.
    ''' </summary>
    Public Overridable Function GenerateDefaultDrawings() As FunctionResponse


        Return FunctionResponse.NotOK
    End Function

    ''' <summary>
    ''' Builds the drawing set from three parallel arrays read from index 1 to the upper bound of
    ''' inList, giving each entry's drawing type, caption and material; index 0 is never read, and
    ''' inCaps and inMats must reach the same upper bound. Each entry's views are laid out onto as
    ''' many sheets as they need, then numbers, general notes pages and the cover sheet are filled
    ''' in.
    ''' </summary>
    Public Overridable Function GenerateNewDrawings(ByVal inList() As DrawingTypes,
                                                    ByVal inCaps() As String,
                                                    ByVal inMats() As DetMaterialTypes) As FunctionResponse
        Dim tResp As FunctionResponse = FunctionResponse.OK
        Dim actDrawings As cActivity = cApp.ActivityLog.AddToCurrent("Generate New Drawings")
        cApp.ActivityLog.CurrentActivity = actDrawings

        ' The shared drawing collection is emptied before anything is built, so a cancelled run
        ' leaves only the sheets made up to that point.
        cAppDet.Drawings.Clear()

        Dim i, j As Integer
        Dim newD As cDrawing
        Dim oldGVs As cGrViews2D
        Dim tGVs As cGrViews2D
        Dim tDraws As cDrawings
        Dim tDraw As cDrawing
        Dim tHt As Double
        Dim tWd As Double
        Dim tBt As Double
        Dim tMg As sMargins2D
        Dim cSub As cDetailedSubModel
        Dim tDM As cDetailedModel = cAppDet.DetModel

        tWd = cAppDet.PrefMain.Drg.Setup.GetWidth()
        tHt = cAppDet.PrefMain.Drg.Setup.GetHeight()
        tBt = cAppDet.PrefMain.Drg.Setup.TitleBlockHt
        tMg = cAppDet.PrefMain.Drg.Setup.Margins
        ' newD is only a template sheet with the current setup; GetDrawingsForViews takes its net
        ' area to size the layout, and newD itself never joins the drawing set.
        newD = New cDrawing("Temp", cAppDet.PrefMain.Drg.Setup)


        Dim tCount As Integer
        ' The upper bound is used as the count because the lists are read from index 1; arrays
        ' holding only index 0 yield no entries.
        tCount = inList.GetUpperBound(0)

        For i = 1 To tCount

            Dim pAct2 As cActivity = cApp.ActivityLog.AddToCurrent(" " & inCaps(i).ToString)

            ' Assign the Type of GVs to the drawing
            Select Case inList(i)
                ' Blank gets an empty view set, so no sheet is made for it; cover sheet and
                ' general notes get one placeholder view each so a sheet exists for them, to be
                ' filled in after numbering.
                Case DrawingTypes.Blank
                    tGVs = New cGrViews2D()
                Case DrawingTypes.CoverSheet
                    tGVs = New cGrViews2D()
                    tGVs.AddNew("Temp", "A")
                Case DrawingTypes.GeneralNotes
                    tGVs = New cGrViews2D
                    tGVs.AddNew("Temp", "A")
                    ' SLAB      ============================
                Case DrawingTypes.SlabFraming
                    ' Every member case follows one pattern: pick the sub-model by kind from the
                    ' detailed model, then ask it for views of this entry's material and one or
                    ' two view kinds; where two kinds are given, both come back in one view set.
                    cSub = tDM(DetModelTypes.Slabs)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.SlabPlan
                    cSub = tDM(DetModelTypes.Slabs)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Plan)
                Case DrawingTypes.SlabPlanTop
                    cSub = tDM(DetModelTypes.Slabs)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.PlanTop)
                Case DrawingTypes.SlabPlanBot
                    cSub = tDM(DetModelTypes.Slabs)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.PlanBot)
                Case DrawingTypes.SlabSections
                    cSub = tDM(DetModelTypes.Slabs)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Section)
                    ' TENDON       ============================
                Case DrawingTypes.TendonLayout
                    cSub = tDM(DetModelTypes.Tendons)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.PlanTendons)
                    ' BEAM, RC      ============================
                Case DrawingTypes.BeamFraming
                    cSub = tDM(DetModelTypes.BeamsRC)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.BeamElevations
                    cSub = tDM(DetModelTypes.BeamsRC)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Section)
                    ' BEAM, HRS     ============================
                Case DrawingTypes.BeamFramingHRS
                    cSub = tDM(DetModelTypes.BeamsHRS)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.BeamElevationsHRS
                    cSub = tDM(DetModelTypes.BeamsHRS)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Section)
                    ' COLUMN, RC      ============================
                Case DrawingTypes.ColumnFraming
                    cSub = tDM(DetModelTypes.ColumnsRC)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.ColElevations
                    cSub = tDM(DetModelTypes.ColumnsRC)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Section)
                Case DrawingTypes.ColEleTable
                    cSub = tDM(DetModelTypes.ColumnsRC)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Table)
                    ' COLUMN, HRS     ============================
                Case DrawingTypes.ColumnFramingHRS
                    cSub = tDM(DetModelTypes.ColumnsHRS)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.ColElevationsHRS
                    cSub = tDM(DetModelTypes.ColumnsHRS)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Section)
                Case DrawingTypes.ColEleTableHRS
                    cSub = tDM(DetModelTypes.ColumnsHRS)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Table)
                    ' MAT      ============================
                Case DrawingTypes.MatFraming
                    cSub = tDM(DetModelTypes.Mats)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.MatPlan
                    cSub = tDM(DetModelTypes.Mats)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Plan)
                Case DrawingTypes.MatPlanTop
                    cSub = tDM(DetModelTypes.Mats)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.PlanTop)
                Case DrawingTypes.MatPlanBot
                    cSub = tDM(DetModelTypes.Mats)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.PlanBot)
                Case DrawingTypes.MatSections
                    cSub = tDM(DetModelTypes.Mats)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Section)
                    ' FOOTING      ============================
                Case DrawingTypes.FootingFraming
                    cSub = tDM(DetModelTypes.Footings)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.FootingPlan
                    cSub = tDM(DetModelTypes.Footings)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Plan, MemberDetViewTypes.Section)
                Case DrawingTypes.FootingTable
                    cSub = tDM(DetModelTypes.Footings)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Table)
                    ' WALL GROUP            ============================
                Case DrawingTypes.WallGroupFraming
                    cSub = tDM(DetModelTypes.WallGroup)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.WallGroupPlans
                    cSub = tDM(DetModelTypes.WallGroup)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Plan)
                    ' WALL STACK  ============================
                Case DrawingTypes.WallStackFraming
                    cSub = tDM(DetModelTypes.WallStack)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Framing)
                Case DrawingTypes.WallStackElevations
                    cSub = tDM(DetModelTypes.WallStack)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation, MemberDetViewTypes.Section)
                    ' FRAME  ============================
                Case DrawingTypes.FrameFraming
                    cSub = tDM(DetModelTypes.Frame)
                    tGVs = cSub.GetViews(inMats(i), MemberDetViewTypes.Elevation)
                ' Any other drawing type gets an empty view set and so adds no sheet.
                Case Else
                    tGVs = New cGrViews2D()
            End Select

            ' Generate new drawings from views and orders
            If tGVs.Count > 0 Then
                ' GetDrawingsForViews moves these views in place and can spread one view set over
                ' several sheets.
                tDraws = GetDrawingsForViews(tGVs, inList(i), newD)

                ' Name them uniquely
                Dim tCnt2 As Integer
                tCnt2 = tDraws.Count
                For j = 0 To tCnt2 - 1

                    'Need to assign caption if cnt =1
                    If tCnt2 > 1 Then
                        ' Several sheets are told apart by position. Example: three sheets for
                        ' "Beam Elevations" become "Beam Elevations (1 of 3)", "(2 of 3)" and "(3
                        ' of 3)"; a single sheet keeps the plain caption.
                        tDraws(j).Caption = inCaps(i) & " (" & (j + 1).ToString & " of " & tCnt2.ToString & ")"
                    Else
                        tDraws(j).Caption = inCaps(i)
                    End If
                    ' Added with an empty key in list order, so sheet positions follow the order
                    ' of inList.
                    cAppDet.Drawings.Add(tDraws(j), "")
                Next

            End If
            pAct2.ChangeStatus(FunctionResponse.OK)
            ' DoEvents lets the form process a Cancel click between entries; cancelling stops the
            ' loop with Cancelled, but the numbering, general notes and cover sheet steps below
            ' still run on the sheets made so far.
            Application.DoEvents()

            If cApp.UserAction = UserResponseTypes.Cancel Then
                tResp = FunctionResponse.Cancelled
                Exit For
            End If
        Next

        'Assign a drawing nummber to everything
        For j = 0 To cAppDet.Drawings.Count - 1
            ' A first numbering pass by position, FormatDrawingNumber formatting the 0-based
            ' index; it runs before GetGeneralNotesViews, whose drawing list view is built from
            ' cAppDet.Drawings as it stands.
            cAppDet.Drawings(j).DrawingNo = cAppDet.PrefMain.Drg.Setup.FormatDrawingNumber(j)
        Next

        ' Put draw # on gen notes
        ' Note that this is put as first and only drawing
        oldGVs = GetGeneralNotesViews()
        ' The notes views are laid out as if for BeamEleTable, a type with no case of its own in
        ' GetDrawingsForViews, so they are packed in rows by width; newD again gives the sheet
        ' area.
        tDraws = GetDrawingsForViews(oldGVs, DrawingTypes.BeamEleTable, newD)

        ' Only the first GeneralNotes entry is handled. Its sheet is taken to sit at position i -
        ' 1, which holds when each entry before it made exactly one sheet; the first notes sheet
        ' replaces the placeholder there.
        For i = 1 To tCount
            If inList(i) = DrawingTypes.GeneralNotes Then

                If tDraws.Count > 0 Then
                    cAppDet.Drawings.SetItem(i - 1, tDraws(0))
                    cAppDet.Drawings(i - 1).Caption = "General Notes"
                End If

                ' Add any additional general notes
                If tDraws.Count > 1 Then

                    cAppDet.Drawings(i - 1).Caption = "General Notes - 1"
                    For j = 1 To tDraws.Count - 1
                        Dim tndx As Integer
                        ' This index puts each extra page right after the previous one. Example:
                        ' notes at i = 3 with three pages: the first replaces drawing 2 as
                        ' "General Notes - 1", j = 1 inserts after 2 (landing at 3), j = 2 inserts
                        ' after 3 (landing at 4).
                        tndx = i - 1 + j - 1
                        tDraw = tDraws(j)

                        tDraw.Caption = "General Notes - " & (j + 1).ToString
                        cAppDet.Drawings.InsertItemAfter(tndx, tDraws(j))
                    Next
                End If
                Exit For
            End If
        Next

        'Assign a drawing nummber to everything
        For j = 0 To cAppDet.Drawings.Count - 1
            ' Numbered again because each inserted notes page shifts every later sheet by one;
            ' after this pass positions and numbers match again.
            cAppDet.Drawings(j).DrawingNo = cAppDet.PrefMain.Drg.Setup.FormatDrawingNumber(j)
        Next

        ' Put the cover sheet viewname
        For i = 1 To tCount
            ' The cover sheet is rebuilt last, once all sheets and numbers are final: its
            ' placeholder view is cleared, a cover view is generated for that sheet and centred,
            ' and the title block is hidden. It uses the same i - 1 position rule as the notes.
            If inList(i) = DrawingTypes.CoverSheet Then
                cAppDet.Drawings(i - 1).GrViews.Clear()
                Dim tCoverView As cGrView2D = cAppDet.Drawings.GenerateCoverSheetView(cAppDet.Drawings(i - 1))
                cAppDet.Drawings(i - 1).CenterView(tCoverView)
                cAppDet.Drawings(i - 1).GrViews.Add(tCoverView, "")
                cAppDet.Drawings(i - 1).ShowTitleBlock = False
                Exit For
            End If
        Next

        actDrawings.ChangeStatus(tResp)

        Return tResp

    End Function

    ''' <summary>
    ''' Collects the notes views in the order they are placed: the drawing list, the general notes
    ''' text, the rebar shape table, then bar curtailment tables. The slab tables depend only on the
    ''' slab ShowPlacement preference; the beam table also needs at least one object in the RC beam
    ''' sub-model.
    ''' </summary>
    Private Function GetGeneralNotesViews() As cGrViews2D
        Dim tView As cGrView2D
        Dim oldGVs As New cGrViews2D

        ' This is added to the general notes drawing
        tView = cAppDet.Drawings.GenerateListView
        oldGVs.Add(tView, "")

        tView = cAppDet.PrefMain.GenNotes.GenerateView()
        oldGVs.Add(tView, "")

        tView = RebarShapeTableView()
        oldGVs.Add(tView, "")

        ' Only add curtailments for slab, beam for now
        If cAppDet.PrefMain.Memb.Slab.BarCall.ShowPlacement Then
            Dim tSpanA, tSpanB As sDOBarCurtailRulesSpan

            ' Column strip and middle strip each pair a top and a bottom span rule in one table.
            tSpanA = cAppDet.PrefMain.Memb.Slab.BarCurtail.ColTop
            tSpanB = cAppDet.PrefMain.Memb.Slab.BarCurtail.ColBot
            tView = RebarCurtailmentView("Slab Rebars: Column Strip", tSpanA, tSpanB)
            oldGVs.Add(tView, "")

            tSpanA = cAppDet.PrefMain.Memb.Slab.BarCurtail.MidTop
            tSpanB = cAppDet.PrefMain.Memb.Slab.BarCurtail.MidBot
            tView = RebarCurtailmentView("Slab Rebars: Middle Strip", tSpanA, tSpanB)
            oldGVs.Add(tView, "")
        End If

        ' The object count is checked first, so the beam preference alone adds no table to a model
        ' without RC beams.
        If cAppDet.DetModel(DetModelTypes.BeamsRC).DetObjects.Count > 0 Then
            If cAppDet.PrefMain.Memb.BeamRC.BarCall.ShowPlacement Then
                Dim tSpanA, tSpanB As sDOBarCurtailRulesSpan

                tSpanA = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.TopBars
                tSpanB = cAppDet.PrefMain.Memb.BeamRC.BarCurtail.BotBars
                tView = RebarCurtailmentView("Beam Rebars", tSpanA, tSpanB)
                oldGVs.Add(tView, "")
            End If
        End If

        Return oldGVs

    End Function

    ' This returns drawings with id names going from 0 in order they are to be placed on the drawing
    Public Shared Function GetDrawingsForViews(ByVal inVs As cGrViews2D,
                                   ByVal inDrgType As DrawingTypes,
                                   ByVal inDrg As cDrawing) As cDrawings

        ' Layout runs in four stages: shrink oversized views to the net area, cut the views into
        ' rows (groups), pack the rows into pages no taller than the net area, then move each view
        ' to its place and put it on one new sheet per page. It is Shared, yet it reads gap and
        ' placement preferences from cAppDet and moves the views of inVs in place.
        Dim i, j As Integer
        Dim tCount As Integer = inVs.Count
        Dim tGroups As Integer
        Dim tRects2D As sRectangles2D()
        Dim tDraws As cDrawings
        ' tVGap, read from ViewGapX, is the spacing added between widths when rows are filled
        ' below; hGap comes from ViewGapY and goes to the arrange calls.
        Dim tVGap As Double = cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapX
        Dim hGap As Double = cAppDet.PrefMain.Drg.ViewPlaceOpts.ViewGapY
        Dim tOutlines2D As sRectangles2D()


        ' REDUCE ALL VIEWS Based on what I want to do
        Dim rectNet As sRectangle2D = inDrg.GetNetArea
        ' The template's net area is shrunk by margins made from the gaps. Example: ViewGapX = 1
        ' and ViewGapY = 0.5 give the values 0.25, 0.75, 0.25 and 0.5 in constructor order.
        Dim tMG As New sMargins2D(0.5 * hGap, 0.75 * tVGap, 0.5 * hGap, 0.5 * tVGap, True)

        rectNet.AdjustByMargins(tMG)

        'REDUCE THE VIEWS TO FIT IN RECTANGLE
        Dim wdTemp, htTemp, wd, ht As Double
        Dim oSize2D As sRectangles2D
        Dim x As Double
        ' wd tracks the running row width and starts at one gap; wdTemp and htTemp are the usable
        ' width and height that rows and pages are fitted to.
        wd = tVGap
        wdTemp = rectNet.Width
        htTemp = rectNet.Height

        For i = 0 To tCount - 1
            ' Only views at least as wide or as tall as the net area are scaled. Elevations and
            ' sections, and plans, are scaled only when their placement option is ScaleToFit and
            ' otherwise keep their size; every other view kind is always scaled to fit.
            If inVs(i).View2D.Outline.Width >= wdTemp Or inVs(i).View2D.Outline.Height >= htTemp Then
                Select Case inVs(i).ViewType
                    Case MemberDetViewTypes.Elevation, MemberDetViewTypes.Section
                        If cAppDet.PrefMain.Drg.ViewPlaceOpts.Elevations <> DetViewPlaceOpts.ScaleToFit Then
                            Continue For
                        End If
                        inVs(i).FitInRectangle(rectNet, True)
                    Case MemberDetViewTypes.Plan
                        If cAppDet.PrefMain.Drg.ViewPlaceOpts.Plans <> DetViewPlaceOpts.ScaleToFit Then
                            Continue For
                        End If
                        inVs(i).FitInRectangle(rectNet, True)
                    Case Else
                        inVs(i).FitInRectangle(rectNet, True)
                End Select
            End If
        Next

        Dim rectVs() As sRectangle2D
        ' rectVs is 1-based: slot i + 1 holds the bounds of view i and its IDName records i, the
        ' 0-based index used later to move that exact view. Slot 0 stays unused.
        ReDim rectVs(tCount)

        For i = 0 To tCount - 1
            rectVs(i + 1) = inVs(i).ProjectedBounds.ToRectangle
            rectVs(i + 1).IDName = i.ToString
        Next

        ' MAKE GROUPS FROM THE VIEWS TO FIT IN RECTANGLE
        oSize2D = Nothing
        ' tRects2D is also 1-based: each slot from 1 is one group, a row of view bounds, and group
        ' 1 exists before any view is placed.
        tGroups = 1
        ReDim tRects2D(tGroups)

        For i = 1 To tCount
            Select Case inDrgType
                ' Beam and column elevation sheets start a new group at every elevation view, and
                ' the views that follow join it without any width check. Example: views E, S, S,
                ' E, S give groups {E, S, S} and {E, S} after group 1, which stays empty when the
                ' first view is an elevation.
                Case DrawingTypes.BeamElevations, DrawingTypes.ColElevations
                    If inVs(i - 1).ViewType = MemberDetViewTypes.Elevation Or inVs(i - 1).ViewType = MemberDetViewTypes.ElevationAllBars Then
                        tGroups = tGroups + 1
                        ReDim Preserve tRects2D(tGroups)
                        tRects2D(tGroups).Add(rectVs(i))
                        tRects2D(tGroups).IDName = inDrgType.ToString
                        wd = tVGap + rectVs(i).Width
                    Else
                        tRects2D(tGroups).Add(rectVs(i))
                        wd = tVGap + rectVs(i).Width
                    End If
                Case DrawingTypes.FootingPlan, DrawingTypes.WallGroupPlans
                    ' Footing plans and wall group plans start a new group at each plan; the views
                    ' after it are added by width as in Case Else.
                    If inVs(i - 1).ViewType = MemberDetViewTypes.Plan Then
                        tGroups = tGroups + 1
                        ReDim Preserve tRects2D(tGroups)
                        tRects2D(tGroups).Add(rectVs(i))
                        tRects2D(tGroups).IDName = inDrgType.ToString
                        wd = tVGap + rectVs(i).Width
                    Else

                        wd += rectVs(i).Width
                        If wd <= wdTemp Then
                            tRects2D(tGroups).Add(rectVs(i))
                            wd += tVGap
                        Else
                            tGroups = tGroups + 1
                            ReDim Preserve tRects2D(tGroups)
                            tRects2D(tGroups).Add(rectVs(i))
                            tRects2D(tGroups).IDName = inDrgType.ToString
                            wd = tVGap + rectVs(i).Width
                        End If
                    End If
                Case Else
                    ' Rows fill by width. Example with wdTemp = 30, gap 1 and widths 10, 12, 9: wd
                    ' goes 1, then 11 (fits, becomes 12), then 24 (fits, becomes 25), then 34 (too
                    ' wide), so the 9 opens group 2 with wd = 10 while group 1 holds 10 and 12.
                    wd += rectVs(i).Width
                    If wd <= wdTemp Then
                        tRects2D(tGroups).Add(rectVs(i))
                        wd += tVGap
                    Else
                        tGroups = tGroups + 1
                        ReDim Preserve tRects2D(tGroups)
                        tRects2D(tGroups).Add(rectVs(i))
                        tRects2D(tGroups).IDName = inDrgType.ToString
                        wd = tVGap + rectVs(i).Width
                    End If

            End Select

        Next

        'ARRANGE THE GROUPS AND MERGE
        For i = 1 To tGroups
            ' Each row is arranged along the width and measured; its outline's IDName records the
            ' group number, which is how a page item finds its row again below.
            tRects2D(i).ArrangeAlongWidth(tVGap, wdTemp, hGap, VerAlignTypes.Bot)
            tRects2D(i).Outline = tRects2D(i).ComputeSize()
            tRects2D(i).Outline.IDName = i.ToString
        Next

        For i = 1 To tGroups
            ' The row outlines are arranged the same way, then GetGroupsForHeight splits them into
            ' pages that fit htTemp; that result is used 1-based too, its upper bound being the
            ' page count.
            oSize2D.Add(tRects2D(i).Outline)
        Next
        oSize2D.ArrangeAlongWidth(tVGap, wdTemp, hGap, VerAlignTypes.Bot)

        tOutlines2D = oSize2D.GetGroupsForHeight(htTemp)

        tGroups = tOutlines2D.GetUpperBound(0)

        For i = 1 To tGroups
            tOutlines2D(i).Outline = tOutlines2D(i).ComputeSize()
            ' Each page is shifted vertically so its top edge (GetY2) lands at htTemp. Example:
            ' htTemp = 20 and a page reaching 14 moves up by 6.
            x = htTemp - tOutlines2D(i).Outline.GetY2
            tOutlines2D(i).Move(0, x)
        Next

        'Now have to create the group of views
        tDraws = New cDrawings
        tMG = cAppDet.PrefMain.Drg.Setup.Margins
        wd = cAppDet.PrefMain.Drg.Setup.GetWidth()
        ht = cAppDet.PrefMain.Drg.Setup.GetHeight()

        For i = 1 To tGroups    'Go thru each drawing
            Dim tDrawing As cDrawing
            Dim tCount2 As Integer
            tCount2 = tOutlines2D(i).Count()

            ' A page with no rows makes no sheet, so the returned collection can hold fewer sheets
            ' than there are pages.
            If tCount2 > 0 Then

                tDrawing = New cDrawing("New", cAppDet.PrefMain.Drg.Setup)
                tDrawing.DrawingType = inDrgType

                ' Assign a revision number
                Dim tRevs As sRevisions
                tRevs = New sRevisions
                ' Each new sheet takes the drawing type and starts with revision "0" dated today;
                ' project title data is copied only when the project preference asks for it on new
                ' drawings.
                tRevs.Add("0", "New Drawing Generated", Date.Today.ToShortDateString, "", "", "First")

                tDrawing.Revisions = tRevs

                ' Assign the default project information
                If cAppDet.PrefMain.Proj.GetForNewDrawings() Then
                    tDrawing.UpdateTitleFromProjInfo()
                End If

                For j = 1 To tCount2
                    Dim tView As Integer
                    Dim tGroup As Integer

                    ' The page item's IDName is the row number set above, which selects the row in
                    ' tRects2D.
                    tGroup = CInt(tOutlines2D(i).Items(j).IDName)

                    Dim tGRVGroup As sRectangles2D = tRects2D(tGroup)

                    ' ACTUAL MOVE OF VIEWS
                    Dim tCount3 As Integer
                    Dim x2, y2 As Double

                    ' The row is first moved so its outline's bottom (Y1) sits at 0, then moved by
                    ' the page item's X1 and Y1, putting every bound of the row where the page
                    ' packing placed it.
                    tGRVGroup.Move(0, -tGRVGroup.Outline.Y1)
                    tGRVGroup.Move(tOutlines2D(i).Items(j).X1, tOutlines2D(i).Items(j).Y1)

                    tCount3 = tGRVGroup.Count()
                    For k As Integer = 1 To tCount3
                        ' Each bound's IDName gives the view's 0-based index in inVs; its position
                        ' is offset by the net area's X1 and Y1 because the layout was worked out
                        ' relative to the net area.
                        tView = CInt(tGRVGroup.Items(k).IDName)
                        x2 = tGRVGroup(k).X1 + rectNet.X1
                        y2 = tGRVGroup(k).Y1 + rectNet.Y1

                        'Actual move of the views
                        inVs(tView).Move(x2, y2, 0)

                        tDrawing.GrViews.Add(inVs(tView), "")
                    Next ' Each view

                Next 'Each drawing

                tDraws.Add(tDrawing, "")

            End If

        Next ' Each group of drawings

        Return tDraws


    End Function


#End Region

#Region " - Drawing Update "

    ' Updates the information in file only
    Public Overridable Function ConnectDrawingsToModel() As FunctionResponse

        ' Unlike ReadPreviousModel, this reads into a base cDetailedModel rather than the current
        ' model's runtime type, and raises no ID counters before reading.
        Dim tPrevM As New cDetailedModel

        ' Dont read items, rather, replace everything

        Dim tMXML As String = cAppDet.DetActivation.GetModelXMLTag()
        ' initialize for reading the previous model
        Dim tPrevFile As New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)

        ' Locate the drawings array tag
        Do Until tPrevFile.EOF
            ' The scan stops at the first tag equal to the model tag, compared without case, and
            ' ReadFromXML reads up to the closing tag; a file without that tag leaves tPrevM
            ' empty, and it is still connected below.
            tPrevFile.ReadNextLine()
            Select Case tPrevFile.TagText
                Case tMXML
                    tPrevM.ReadFromXML(tPrevFile, "/" & tMXML)
                    Exit Do
            End Select
        Loop
        tPrevFile.CloseFile()

        ' Map the values from the previous model to the current model
        Dim pResp As FunctionResponse
        ' Maps the previous model's values onto cAppDet.DetModel.
        pResp = cAppDet.DetModel.ConnectToPreviousModel(tPrevM)

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Marks every sheet as revised and refreshes each model-based view from the current detailed
    ''' model. Views are matched by BaseViewID against the base views of cAppDet.DetModel; views
    ''' from a library, a file or user drawing keep their content and are marked current.
    ''' </summary>
    Public Function UpdateViewsOnDrawings() As FunctionResponse

        Dim i, j As Integer
        Dim Count As Integer
        Dim newD As cDrawing
        Dim pAct2 As cActivity
        Dim pAct As cActivity = cApp.ActivityLog.AddToCurrent("Updating Views on Drawings")
        Dim pResp As FunctionResponse = FunctionResponse.OK

        ' Fetched once and shared by every drawing in the loop.
        Dim dBase As cDetBaseViews = cAppDet.DetModel.GetBaseViews()

        ' One progress entry is reused for every drawing, its caption rewritten each pass, e.g. "
        ' Drawing 3 of 12".
        pAct2 = cApp.ActivityLog.AddToCurrent(" ")
        cApp.ActivityLog.CurrentActivity = pAct2

        Count = cAppDet.Drawings.Count - 1
        For i = 0 To Count

            ' Set the status
            pAct2.Caption = " Drawing " & i + 1 & " of " & Count + 1
            pAct2.ChangeStatus(FunctionResponse.None)

            newD = cAppDet.Drawings(i)

            ' Update the revision history
            Dim tRevs As sRevisions = newD.Revisions
            ' GenerateNewID picks the next revision ID from the existing ones; Revisions is
            ' assigned back after Add, so the change reaches the drawing even if sRevisions is a
            ' value type.
            Dim tID As String = tRevs.GenerateNewID
            tRevs.Add(tID, "Drawing Updated and Synchronized", Date.Today.ToShortDateString, "", "", "First")

            newD.Revisions = tRevs

            For j = 0 To newD.GrViews.Count - 1
                Dim gv As cGrView2D = newD.GrViews(j)
                Dim tBaseID As String = gv.BaseViewID
                ' Under Option Compare Text these IDs match regardless of case, e.g. "userdrawn"
                ' counts as "UserDrawn".
                Select Case tBaseID
                    Case "Library", "FromLibrary", "FromFile", "UserDrawn"
                        gv.IsCurrent = True
                    Case Else
                        Dim bv As cDetBaseView
                        ' Any other ID is looked up among the base views and the view is marked
                        ' not current. When a base view and its detailed object exist, the base
                        ' view is marked not generated and the object refreshes the view;
                        ' otherwise the view stays unchanged.
                        bv = dBase.GetBaseView(tBaseID, True)
                        gv.IsCurrent = False
                        If bv IsNot Nothing Then
                            bv.IsGenerated = False
                            Dim sub1 As cDetailedObject = bv.DetailedObject
                            If sub1 IsNot Nothing Then
                                ' A failure refreshing one view is logged and the loop goes on, so
                                ' one bad view does not stop the rest of the update.
                                Try
                                    sub1.GetUpdatedViewCopy(gv)
                                Catch ex As Exception
                                    cApp.HandleException(ex, "cDetailing.UpdateViewsOnDrawings", "View Could Not be Updated. " & tBaseID, ExceptionActions.AddToLog)
                                End Try
                            End If
                        End If
                End Select
            Next
        Next
        pAct2.ChangeStatus(FunctionResponse.OK)

        pAct.ChangeStatus(pResp)

        Return pResp

    End Function
#End Region

#Region " Open And Save "

    ''' <summary>
    ''' Reads every Drawing node of a detailing file into a new collection in file order; a file
    ''' with none gives an empty collection. DrawingCount only feeds the progress caption, so when
    ''' it is missing or comes after the drawings the caption reads " of 0".
    ''' </summary>
    Public Function OpenDrawingsFromFile(ByVal inFile As String) As cDrawings

        Dim tDraws As New cDrawings
        Dim tDraw As cDrawing
        Dim pAct2 As cActivity
        Dim tCurrent As Integer
        Dim tCount As Integer

        ' initialize for reading the model
        Dim tFile As New cXMLFile(inFile, OpenMode.Input)

        ' Locate the drawings array tag
        Dim pAct As cActivity = cApp.ActivityLog.AddToCurrent("Reading Drawings From File")
        pAct2 = cApp.ActivityLog.AddToCurrent(" ")
        cApp.ActivityLog.CurrentActivity = pAct2

        Dim tResp As FunctionResponse = FunctionResponse.OK
        Do Until tFile.EOF
            tFile.ReadNextLine()
            Select Case tFile.TagText
                Case "DrawingCount"
                    tCount = tFile.ValInteger
                Case "Drawing"
                    tCurrent += 1

                    'Set the title
                    pAct2.Caption = " Drawing " & tCurrent & " of " & tCount
                    pAct2.ChangeStatus(FunctionResponse.None)

                    ' Each drawing starts from the current sheet setup with a placeholder caption,
                    ' and ReadFromXML then reads its contents up to the closing /Drawing tag.
                    tDraw = New cDrawing("Slab Framing Plan", cAppDet.PrefMain.Drg.Setup)
                    tDraw.ReadFromXML(tFile, "/Drawing")
                    tDraws.Add(tDraw, "")

            End Select
        Loop

        tFile.CloseFile()
        pAct2.ChangeStatus(FunctionResponse.OK)
        pAct.ChangeStatus(tResp)
        Return tDraws

    End Function

#End Region

#Region " Save "
    ''' <summary>
    ''' Writes one settings file: a header with product version and company name, then an outer
    ''' information node holding the activation and a DetSettings node with preference sets, view
    ''' options and main preferences. tSpaces plus an offset sets each node's depth, and every start
    ''' is closed at the same depth. If the file cannot be opened nothing is written and NotOK is
    ''' returned.
    ''' </summary>
    Public Overridable Function SaveSettings(ByVal inFile As String) As FunctionResponse

        Dim xFile As New cXMLFile(inFile, OpenMode.Output)
        Dim tSpaces As Integer = 0
        If xFile.IsFileOpen Then
            xFile.WriteHeaderLine("SAFEDetailer-" & Application.ProductVersion & " (" & Application.CompanyName & ")")

            ' The main settings object
            xFile.WriteNodeStart("SAFEDetInformation", tSpaces)

            ' The activation information
            cAppDet.DetActivation.WriteToXML(xFile, tSpaces + 1)

            xFile.WriteNodeStart("DetSettings", tSpaces + 1)
            ' The preferences values
            cAppDet.PrefSets.WriteValuesToXML(xFile, tSpaces + 2)

            ' The view options information
            cApp.ViewOptions.WriteToXML(xFile, tSpaces + 2, True)

            cAppDet.PrefMain.WriteToXML(xFile, tSpaces + 2, "MainPrefOpts")

            xFile.WriteNodeEnd("DetSettings", tSpaces + 1)
            xFile.WriteNodeEnd("SAFEDetInformation", tSpaces)
            xFile.CloseFile()

            Return FunctionResponse.OK
        Else
            Return FunctionResponse.NotOK
        End If


    End Function

    Private Function SaveChangeInformation() As FunctionResponse

        Dim tOldF As String = cAppDet.DetActivation.GetFileNameModel
        Dim tNewF, fName As String
        ' The change file sits beside the model file with the same base name and extension .csdc.
        ' Example: models\tower.xyz gives models\tower.csdc.
        fName = IO.Path.GetDirectoryName(tOldF)
        tNewF = IO.Path.GetFileNameWithoutExtension(tOldF)

        tNewF = fName & "\" & tNewF & ".csdc"

        Dim cChNew As New sXMLChange

        'Creates a copy of change object to compare for changes to save to file
        cChNew.UppdateChangeFile(tNewF, tOldF)

    End Function
#End Region

#Region " Setup for Detailing "

    ''' <summary>
    ''' Builds the default screen and print styles for every kind of drawn item and installs them as
    ''' both the current and the default view options. Each item's slot in ObjectViewList matches
    ''' the position of its name in the RCDetViewItems enum, whose names become display tags, so the
    ''' slot index, not the order of the lines below, decides which item a style belongs to.
    ''' </summary>
    Public Overridable Function InitializeViewProperties() As Boolean
        ' An upper bound, so the array has 118 slots, 0 through 117.
        Const UBnd As Integer = 117
        Dim ObjectViewList(UBnd) As sViewOption
        Dim tList() As String
        Dim i As Integer

        ' Arguments follow MakeObjViewOption: caption, category, visible, line color code, layer,
        ' dash style, width, fill code, filled, outlined. An omitted color is code 0, and -1 turns
        ' the line or the fill off.
        ObjectViewList(117) = MakeObjViewOption("Inactive Views Items", ObjViewCategories.General, True, 12303291, _
        "GridLines", , 1, 14540253)

        'Grid Lines
        ObjectViewList(0) = MakeObjViewOption("Grid Lines", ObjViewCategories.General, True, 12303291, _
        "GridLines", DashStyle.DashDot, 0.5, -1)


        ObjectViewList(1) = MakeObjViewOption("Grid Line Dimensions", ObjViewCategories.General, True, 7829367, _
        "DimLines", , 1, -1)

        'Captions
        ObjectViewList(101) = MakeObjViewOption("View Captions", ObjViewCategories.General, True, , _
        "MainText", , 2, -1)

        ObjectViewList(102) = MakeObjViewOption("View Scale", ObjViewCategories.General, True, , _
        "SubText", , 1, -1)

        ObjectViewList(103) = MakeObjViewOption("View Cut Line", ObjViewCategories.General, True, , _
        "Symbols", , 2, -1)

        ObjectViewList(104) = MakeObjViewOption("North Symbol", ObjViewCategories.General, True, , _
        "Symbols", , 2, -1)


        ObjectViewList(113) = MakeObjViewOption("Story Elevation", ObjViewCategories.General, True, , _
        "SubText", , 2, -1)

        ObjectViewList(112) = MakeObjViewOption("Story Caption", ObjViewCategories.General, True, -1, _
        "SubText", , 1, -1)

        ObjectViewList(114) = MakeObjViewOption("Member Description", ObjViewCategories.General, True, -1, _
        "Text", , 1, -1)

        ObjectViewList(116) = MakeObjViewOption("Member Data1", ObjViewCategories.General, True, -1, _
        "SubText", , 1, -1)

        ObjectViewList(115) = MakeObjViewOption("Member Data2", ObjViewCategories.General, True, -1, _
        "SubText", , 1, -1)

        ObjectViewList(2) = MakeObjViewOption("Slab Outline", ObjViewCategories.SlabPlan, True, , _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(3) = MakeObjViewOption("Slab Dimensions", ObjViewCategories.SlabPlan, True, 7829367, _
        "DimLines", , 1, -1)

        'DROP PANELS
        ObjectViewList(10) = MakeObjViewOption("Drop Panel Outline", ObjViewCategories.SlabPlan, True, , _
        "ConcreteEdges", DashStyle.Dot, 1.5, -1)


        'SLAB AND BEAM OPENINGS
        ObjectViewList(7) = MakeObjViewOption("Opening Outline", ObjViewCategories.SlabPlan, True, , _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(8) = MakeObjViewOption("Opening Dimensions", ObjViewCategories.SlabPlan, False, 7829367, _
        "DimLines", , 1, -1)

        'RIBS
        ObjectViewList(27) = MakeObjViewOption("Rib Centerline", ObjViewCategories.SlabPlan, True, 7829367, _
        "CenterLines", DashStyle.DashDot, 1, -1)

        ObjectViewList(28) = MakeObjViewOption("Rib Outline", ObjViewCategories.SlabPlan, True, 12303291, _
        "ConcreteEdges", DashStyle.Dash, 1, -1)

        'SECTIONS
        ObjectViewList(4) = MakeObjViewOption("Slab Section", ObjViewCategories.SlabPlan, True, 7829367, _
        "ConcreteSection", , 2, 14540253, True)

        ' Settings made after MakeObjViewOption replace its values on the screen style only; the
        ' print style keeps the fill and line colors converted from the codes passed in.
        ObjectViewList(4).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)
        ObjectViewList(4).DrawProps.LineColor = Color.FromArgb(120, 120, 120)

        ObjectViewList(5) = MakeObjViewOption("Section Dimensions", ObjViewCategories.SlabPlan, True, , _
        "DimLines", , 1, -1)

        ObjectViewList(43) = MakeObjViewOption("Rebar Strip Outline", ObjViewCategories.SlabPlan, True, 12303291, _
        "HiddenLines1", DashStyle.Dash, 1, -1)

        ObjectViewList(44) = MakeObjViewOption("Rebar Strip Dimensions", ObjViewCategories.SlabPlan, True, 7829367, _
        "DimLines", , 1, -1)

        ObjectViewList(45) = MakeObjViewOption("Rebar Strip Number", ObjViewCategories.SlabPlan, False, 7829367, _
        "SubText", , 1, -1)

        ObjectViewList(55) = MakeObjViewOption("Rebar Strip Quad", ObjViewCategories.SlabPlan, True, 255, _
        "HiddenLines1", DashStyle.Dash, 1, -1)

        ObjectViewList(56) = MakeObjViewOption("Rebar Strip Quad Number", ObjViewCategories.SlabPlan, False, 7829367, _
        "SubText", , 1, -1)


        'REBARS
        ObjectViewList(47) = MakeObjViewOption("Top Rebars", ObjViewCategories.SlabPlan, True, 12517376, _
        "Rebars", DashStyle.Dash, 2.5, -1)

        ObjectViewList(48) = MakeObjViewOption("Bottom Rebars", ObjViewCategories.SlabPlan, True, 12517376, _
        "Rebars", , 2.5, -1)


        ObjectViewList(50) = MakeObjViewOption("Rebar Callouts", ObjViewCategories.SlabPlan, True, 7829367, _
        "RebarCalls", , 1, -1)

        ObjectViewList(49) = MakeObjViewOption("Rebar Dimensions", ObjViewCategories.SlabPlan, True, 7829367, _
        "DimLines", , 1, -1)

        '---------------------------------------------------------------------------
        ' REBARS IN SECTIONS
        ObjectViewList(92) = MakeObjViewOption("Section Mark", ObjViewCategories.SlabPlan, True, 0, _
           "Symbols", , 3, -1)

        ObjectViewList(51) = MakeObjViewOption("Rebars in Section", ObjViewCategories.SlabPlan, True, 12517376, _
        "Rebars", , 1, 12517376, True)

        ObjectViewList(52) = MakeObjViewOption("Rebars in Elevation", ObjViewCategories.SlabPlan, True, 12517376, _
        "Rebars", , 2.5, -1)

        ObjectViewList(54) = MakeObjViewOption("Rebar Callouts", ObjViewCategories.SlabPlan, True, 0, _
        "RebarCalls", , 1, -1)

        ObjectViewList(53) = MakeObjViewOption("Rebar Dimensions", ObjViewCategories.SlabPlan, True, 7829367, _
        "DimLines", , 1, -1)

        'BEAMS
        ObjectViewList(19) = MakeObjViewOption("Beam Centerline", ObjViewCategories.Beam, True, 7829367, _
        "CenterLines", DashStyle.DashDot, 1, -1)

        ObjectViewList(20) = MakeObjViewOption("Beam Outline", ObjViewCategories.Beam, True, 12303291, _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(25) = MakeObjViewOption("Beam Number", ObjViewCategories.Beam, True, -1, _
        "Text", , 1, -1)

        ObjectViewList(26) = MakeObjViewOption("Beam in Framing Plan", ObjViewCategories.Beam, True, 0, _
        "ConcreteEdges", , 3, -1)

        ObjectViewList(21) = MakeObjViewOption("Beam Elevation", ObjViewCategories.Beam, True, 12517376, _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(6) = MakeObjViewOption("Slab Section In Elevation", ObjViewCategories.Beam, True, 0, _
        "ConcreteSection", , 1.5, 14540253, True)

        ObjectViewList(22) = MakeObjViewOption("Beam Sections", ObjViewCategories.Beam, True, 7829367, _
        "ConcreteSection", , 2, 14540253, True)

        ObjectViewList(22).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)

        ObjectViewList(93) = MakeObjViewOption("Section Mark", ObjViewCategories.Beam, True, 0, _
        "Symbols", , 2, -1)

        ObjectViewList(24) = MakeObjViewOption("Beam Section Dimensions", ObjViewCategories.Beam, True, 7829367, _
        "DimLines", , 1, -1)

        ObjectViewList(23) = MakeObjViewOption("Beam Dimensions", ObjViewCategories.Beam, True, 7829367, _
        "DimLines", , 1, -1)

        ObjectViewList(59) = MakeObjViewOption("Bottom Rebars", ObjViewCategories.Beam, True, 12517376, _
        "Rebars", , 2.5, 12517376, True)

        ObjectViewList(57) = MakeObjViewOption("Top Rebars", ObjViewCategories.Beam, True, 12517376, _
        "Rebars", , 2.5, 12517376, True)

        ObjectViewList(62) = MakeObjViewOption("Rebar Callouts", ObjViewCategories.Beam, True, 0, _
        "RebarCalls", , 1, -1)

        ObjectViewList(60) = MakeObjViewOption("Mid Rebars", ObjViewCategories.Beam, True, 12517376, _
        "Rebars", , 2.5, 12517376, True)

        ObjectViewList(58) = MakeObjViewOption("Stirrups", ObjViewCategories.Beam, True, 12517376, _
        "Rebars", , 2.5, -1)

        ObjectViewList(61) = MakeObjViewOption("Rebar Dimensions", ObjViewCategories.Beam, True, 12303291, _
        "DimLines", , 1, -1)

        'COLUMNS
        ObjectViewList(15) = MakeObjViewOption("Column Number", ObjViewCategories.Column, True, -1, _
        "Text", , 1, -1)

        ObjectViewList(13) = MakeObjViewOption("Columns in Elevation", ObjViewCategories.Column, True, 0, _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(16) = MakeObjViewOption("Column Sections", ObjViewCategories.Column, True, 7829367, _
        "ConcreteSection", , 2, 14540253, True)

        ObjectViewList(16).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)

        ObjectViewList(94) = MakeObjViewOption("Section Mark", ObjViewCategories.Column, True, 0, _
        "Syambols", , 1, -1)

        ObjectViewList(18) = MakeObjViewOption("Section Dimensions", ObjViewCategories.Column, True, 0, _
        "DimLines", , 1, -1)

        ObjectViewList(14) = MakeObjViewOption("Column Dimensions", ObjViewCategories.Column, True, 7829367, _
        "DimLines", , 1, -1)

        ObjectViewList(63) = MakeObjViewOption("Main Rebars", ObjViewCategories.Column, True, 12517376, _
        "Rebars", , 2.5, 12517376, True)

        ObjectViewList(65) = MakeObjViewOption("Bars in Section", ObjViewCategories.Column, True, 12517376, _
        "Rebars", , 1, 12517376, True)

        ' A fill code of 1 is not -1, so this item gets HasFill True, unlike its neighbours that
        ' pass -1.
        ObjectViewList(64) = MakeObjViewOption("Stirrups/ Ties", ObjViewCategories.Column, True, 12517376, _
        "Rebars", , 2.5, 1)

        ObjectViewList(66) = MakeObjViewOption("Rebar Dimensions", ObjViewCategories.Column, True, 7829367, _
        "DimLines", , 1, -1)

        ObjectViewList(67) = MakeObjViewOption("Rebar Callouts", ObjViewCategories.Column, True, 0, _
        "RebarCalls", , 1, -1)

        'WALLS IN PLAN
        ObjectViewList(38) = MakeObjViewOption("Wall Centerline in Plan", ObjViewCategories.SlabPlan, True, 16760576, _
      "CenterLines", DashStyle.DashDot, 1, -1)

        ObjectViewList(35) = MakeObjViewOption("Outline in Section", ObjViewCategories.SlabPlan, True, , _
      "ConcreteEdges", , 1.5, 14540253)

        ObjectViewList(34) = MakeObjViewOption("Outline in Plan", ObjViewCategories.SlabPlan, True, , _
        "ConcreteEdges", , 2, -1)

        ' Line code -1 gives no line, and Outlined False is passed for both the screen and the
        ' print style.
        ObjectViewList(39) = MakeObjViewOption("Filled in Section", ObjViewCategories.Wall, True, -1, _
     "ConcreteSection", , 1, 14540253, True, False)

        ObjectViewList(39).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)

        ObjectViewList(41) = MakeObjViewOption("Elevation", ObjViewCategories.Wall, True, , _
     "ConcreteEdges", , 1.5, -1)

        ObjectViewList(42) = MakeObjViewOption("Wall Section in Elevation", ObjViewCategories.Wall, True, , _
      "ConcreteSection", , 1.5, 14540253, True)

        ObjectViewList(42).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)


        ObjectViewList(36) = MakeObjViewOption("Opening Dimensions", ObjViewCategories.Wall, False, , _
          "DimLines", , 1, -1)

        ObjectViewList(40) = MakeObjViewOption("Section Dimensions", ObjViewCategories.Wall, False, , _
        "DimLines", , 1, -1)

        ObjectViewList(37) = MakeObjViewOption("Number in Plan", ObjViewCategories.Wall, True, -1, "Text", , 1, -1)

        ObjectViewList(78) = MakeObjViewOption("Near Face Rebars", ObjViewCategories.Wall, True, 12517376, _
        "Rebars", DashStyle.Dash, 2.5, -1)

        ObjectViewList(79) = MakeObjViewOption("Far Face Rebars", ObjViewCategories.Wall, True, 12517376, _
        "Rebars", , 2.5, -1)


        ObjectViewList(81) = MakeObjViewOption("Rebar Callouts, Elevation", ObjViewCategories.Wall, True, 7829367, _
        "RebarCalls", , 1, -1)

        ObjectViewList(80) = MakeObjViewOption("Rebar Dimensions, Elevations", ObjViewCategories.Wall, True, 7829367, _
        "DimLines", , 1, -1)


        'SECTION
        ObjectViewList(82) = MakeObjViewOption("Rebars in Section", ObjViewCategories.Wall, True, 12517376, _
        "Rebars", , 1, 12517376, True)

        ObjectViewList(83) = MakeObjViewOption("Rebars in Elevation", ObjViewCategories.Wall, True, 12517376, _
        "Rebars", , 2.5, -1)

        ObjectViewList(85) = MakeObjViewOption("Rebar Callouts in Section", ObjViewCategories.Wall, True, 0, _
        "RebarCalls", , 1, -1)

        ObjectViewList(84) = MakeObjViewOption("Rebar Dimensions in Section", ObjViewCategories.Wall, True, 7829367, _
        "DimLines", , 1, -1)

        'FOOTING
        ObjectViewList(29) = MakeObjViewOption("Footing Outline", ObjViewCategories.Footing, True, 16711680, _
        "ConcreteEdges", , 1.5, -1)

        ObjectViewList(30) = MakeObjViewOption("Footing Sections", ObjViewCategories.Footing, True, 7829367, _
      "ConcreteSection", , 2, 14540253, True)

        ObjectViewList(30).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(230, 230, 230)

        ObjectViewList(95) = MakeObjViewOption("Section Mark", ObjViewCategories.Footing, True, 0, _
           "DimLines", , 2, -1)

        ObjectViewList(32) = MakeObjViewOption("Section Dimensions", ObjViewCategories.Footing, True, 0, _
        "DimLines", , 1, -1)

        ObjectViewList(31) = MakeObjViewOption("Plan Dimensions", ObjViewCategories.Footing, True, 0, _
        "DimLines", , 1, -1)

        ObjectViewList(68) = MakeObjViewOption("Top Rebars", ObjViewCategories.Footing, True, 12517376, _
        "Rebars", DashStyle.Dot, 2.5, -1)

        ObjectViewList(69) = MakeObjViewOption("Bottom Rebars", ObjViewCategories.Footing, True, 12517376, _
        "Rebars", , 2.5, -1)


        ObjectViewList(71) = MakeObjViewOption("Rebar Callouts in Plan", ObjViewCategories.Footing, True, 7829367, _
        "RebarCalls", , 1, -1)

        ObjectViewList(70) = MakeObjViewOption("Rebar Dimensions in Plan", ObjViewCategories.Footing, True, 7829367, _
        "DimLines", , 1, -1)

        'SECTIONS
        ObjectViewList(72) = MakeObjViewOption("Rebars in Section", ObjViewCategories.Footing, True, 12517376, _
        "Rebars", , 1, 12517376, True)

        ObjectViewList(73) = MakeObjViewOption("Rebars in Elevation", ObjViewCategories.Footing, True, 12517376, _
           "Rebars", , 2.5, -1)

        ObjectViewList(75) = MakeObjViewOption("Rebar Callouts in Section", ObjViewCategories.Footing, True, 0, _
        "RebarCalls", , 1, -1)

        ObjectViewList(74) = MakeObjViewOption("Rebar Dimensions in Section", ObjViewCategories.Footing, True, 7829367, _
        "DimLines", , 1, -1)

        'TENDONS
        ObjectViewList(86) = MakeObjViewOption("Tendons in Plan", ObjViewCategories.SlabPlan, True, 12517567, _
        "Tendons", , 3, -1)

        ObjectViewList(87) = MakeObjViewOption("Tendon End Symbol", ObjViewCategories.SlabPlan, True, 0, _
        "Syambols", , 1, 14540253, True)

        ObjectViewList(88) = MakeObjViewOption("Tendon Force - Left", ObjViewCategories.SlabPlan, True, 7829367, _
        "SubText", , 1, -1)

        ObjectViewList(89) = MakeObjViewOption("Tendon Force - Right", ObjViewCategories.SlabPlan, True, 7829367, _
        "SubText", , 1, -1)

        ObjectViewList(90) = MakeObjViewOption("Tendon Station, X", ObjViewCategories.SlabPlan, True, 7829367, _
        "SubText", , 1, -1)

        ObjectViewList(91) = MakeObjViewOption("Tendon Station, Z", ObjViewCategories.SlabPlan, True, 7829367, _
        "Subtext", , 1, -1)

        ' Table Objects
        ObjectViewList(96) = MakeObjViewOption("Table Border Lines", ObjViewCategories.Table, True, , _
           "TableBorder", , 2, 0)

        ObjectViewList(97) = MakeObjViewOption("Table Inside Lines", ObjViewCategories.Table, True, , _
           "TableGrid", , 0, 0)

        ObjectViewList(98) = MakeObjViewOption("Table Header Text", ObjViewCategories.Table, True, -1, _
           "TableText", , 1, -1)

        ObjectViewList(99) = MakeObjViewOption("Table Text", ObjViewCategories.Table, True, -1, _
           "TableText", , 1, -1)


        ObjectViewList(105) = MakeObjViewOption("Minimum Ast Profile", ObjViewCategories.General, True, 16711680, _
            "Diagram1", , 1, 49151, True)

        ObjectViewList(106) = MakeObjViewOption("Required Ast Profile", ObjViewCategories.General, True, 33023, _
            "Diagram2", , 1, 16711680, True)

        ObjectViewList(107) = MakeObjViewOption("Provided Ast Profile", ObjViewCategories.General, True, 32768, _
            "Diagram3", , 1, 48896, True)

        ObjectViewList(108) = MakeObjViewOption("Required-Provided Ast Profile", ObjViewCategories.General, True, 191, _
            "Diagram4", , 1, 255, True)
        ' The four-argument FromArgb takes alpha first, so these screen fills are partly
        ' transparent (alpha 100 and 200 of 255); the print fills keep the colors from the codes.
        ObjectViewList(106).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(100, 100, 0, 250)
        ObjectViewList(107).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(200, 100, 230, 100)


        ' Rebar Strips
        ObjectViewList(109) = MakeObjViewOption("Rebar Strips, Layer-A", ObjViewCategories.SlabPlan, True, 33023, _
            "HiddenLines", , 1, 49151, True)
        ObjectViewList(109).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(200, 220, 200, 150)


        ObjectViewList(110) = MakeObjViewOption("Rebar Strips, Layer-B", ObjViewCategories.SlabPlan, True, 33023, _
            "HiddenLines", , 1, 49151, True)

        ObjectViewList(110).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(200, 200, 220, 150)


        ' Detail Regions
        ObjectViewList(111) = MakeObjViewOption("Detail Regions, Angle", ObjViewCategories.None, True, 33023, _
          "HiddenLines", , 1, 49151, True)
        ObjectViewList(111).DrawProps.FillColor1 = System.Drawing.Color.FromArgb(200, 150, 200, 220)

        'INTIALIZE VISIBILITY AND TEXT PROPERTIES OF ALL ITEMS
        tList = System.Enum.GetNames(GetType(RCDetViewItems))
        ' Runs before the text settings below: it clears HasText on slots 0 to 116 and tags each
        ' slot with the enum name at the same position, and AssignObjTextProps later turns HasText
        ' back on for items that show text. The enum needs at least 117 names, and slot 117 lies
        ' outside this loop.
        For i = 0 To UBound(ObjectViewList) - 1
            ' FOR NOW, DONT SHOW TEXT ON THE OBJECT, SINCE THE
            ' NAME IS ON THE LEFT
            ObjectViewList(i).HasText = False
            ObjectViewList(i).DispTag = tList(i)
        Next

        ' NOW ASSIGN THE COMMON VALUES
        AssignObjTextProps(ObjectViewList(117), "Arial", 8, False, False, 12303291, True, False)
        AssignObjTextProps(ObjectViewList(0), "Arial", 14, False, False, 7829367, True, False)

        AssignObjTextProps(ObjectViewList(1), "Arial", 9, False, False, 7829367, True, False)
        ' Set after AssignObjTextProps on slot 0, which resets it; only the screen style changes,
        ' and the print style stays FullAuto.
        ObjectViewList(0).TextDraw.VAlign = VerAlignTypes.FullAuto


        AssignObjTextProps(ObjectViewList(112), "Arial", 9, False, False, 7829367, True, False)
        AssignObjTextProps(ObjectViewList(113), "Arial", 8, False, True, 7829367, True, False)

        'MAIN DRAWING TEXT PROPERTIES
        AssignObjTextProps(ObjectViewList(8), "Arial", 10, False, False, 0, True, False)


        AssignObjTextProps(ObjectViewList(5), "Arial", 9, False, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(15), "Arial", 9, True, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(25), "Arial", 9, True, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(37), "Arial", 9, True, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(33), "Arial", 9, True, False, 0, True, False)


        AssignObjTextProps(ObjectViewList(114), "Arial", 9, False, True, 0, False, False)
        AssignObjTextProps(ObjectViewList(115), "Arial", 8, False, True, 0, False, False)
        AssignObjTextProps(ObjectViewList(116), "Arial", 8, False, True, 0, False, False)

        AssignObjTextProps(ObjectViewList(88), "Arial", 9, True, False, 0, False, False)
        AssignObjTextProps(ObjectViewList(89), "Arial", 9, True, False, 0, False, False)
        AssignObjTextProps(ObjectViewList(90), "Arial", 8, False, False, 0, False, False)
        AssignObjTextProps(ObjectViewList(91), "Arial", 8, False, False, 0, False, False)

        ' Each call applies the same horizontal and vertical alignment to screen and print text,
        ' e.g. slot 90 aligns left and middle.
        AssignObjTextAlignment(ObjectViewList(25), HorAlignTypes.FullAuto, VerAlignTypes.Bot)
        AssignObjTextAlignment(ObjectViewList(15), HorAlignTypes.FullAuto, VerAlignTypes.Bot)
        AssignObjTextAlignment(ObjectViewList(37), HorAlignTypes.FullAuto, VerAlignTypes.Bot)
        AssignObjTextAlignment(ObjectViewList(114), HorAlignTypes.FullAuto, VerAlignTypes.Top)
        AssignObjTextAlignment(ObjectViewList(115), HorAlignTypes.FullAuto, VerAlignTypes.Top)
        AssignObjTextAlignment(ObjectViewList(116), HorAlignTypes.FullAuto, VerAlignTypes.Bot)
        AssignObjTextAlignment(ObjectViewList(112), HorAlignTypes.FullAuto, VerAlignTypes.Top)
        AssignObjTextAlignment(ObjectViewList(113), HorAlignTypes.FullAuto, VerAlignTypes.Bot)
        AssignObjTextAlignment(ObjectViewList(90), HorAlignTypes.Left, VerAlignTypes.Mid)
        AssignObjTextAlignment(ObjectViewList(91), HorAlignTypes.FullAuto, VerAlignTypes.Mid)
        AssignObjTextAlignment(ObjectViewList(88), HorAlignTypes.Right, VerAlignTypes.Mid)
        AssignObjTextAlignment(ObjectViewList(89), HorAlignTypes.Left, VerAlignTypes.Mid)

        AssignObjTextAlignment(ObjectViewList(101), HorAlignTypes.Left, VerAlignTypes.Mid)

        'BEAM RC
        AssignObjTextAlignment(ObjectViewList(61), HorAlignTypes.FullAuto, VerAlignTypes.Top) 'Arrow leader type alingments
        AssignObjTextAlignment(ObjectViewList(49), HorAlignTypes.FullAuto, VerAlignTypes.Top) 'Arrow leader type alingments
        AssignObjTextProps(ObjectViewList(18), "Arial", 8, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(14), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(24), "Arial", 8, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(23), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(36), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(32), "Arial", 8, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(31), "Arial", 9, False, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(92), "Arial", 12, True, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(95), "Arial", 12, True, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(93), "Arial", 10, True, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(94), "Arial", 10, True, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(103), "Arial", 15, True, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(104), "Arial", 15, True, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(101), "Arial", 12, True, False, 0, False, False)
        AssignObjTextProps(ObjectViewList(102), "Arial", 8, False, False, 0, False, False)

        AssignObjTextProps(ObjectViewList(62), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(61), "Arial", 8, False, False, 7829367, True, False)

        AssignObjTextProps(ObjectViewList(50), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(49), "Arial", 8, False, False, 7829367, True, False)

        AssignObjTextProps(ObjectViewList(53), "Arial", 8, False, False, 7829367, True, False)
        AssignObjTextProps(ObjectViewList(54), "Arial", 9, False, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(44), "Arial", 8, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(43), "Arial", 8, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(45), "Arial", 10, True, True, 7829367, True, False)
        AssignObjTextProps(ObjectViewList(56), "Arial", 10, True, True, 191, True, False)

        ' REBAR STRIPS Add on
        AssignObjTextProps(ObjectViewList(67), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(66), "Arial", 8, False, False, 7829367, True, False)

        AssignObjTextProps(ObjectViewList(81), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(85), "Arial", 9, False, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(71), "Arial", 9, False, False, 0, True, False)
        AssignObjTextProps(ObjectViewList(75), "Arial", 9, False, False, 0, True, False)

        AssignObjTextProps(ObjectViewList(70), "Arial", 8, False, False, 7829367, True, False)
        AssignObjTextProps(ObjectViewList(74), "Arial", 8, False, False, 7829367, True, False)

        ' TABLES
        AssignObjTextProps(ObjectViewList(98), "Arial", 12, True, False, 0, False, False)
        AssignObjTextProps(ObjectViewList(99), "Arial", 10, False, False, 7829367, True, False)

        ' MAKE ARROWS FOR SPECIFIC ITEMS
        AssignObjArrowProps(ObjectViewList(23), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(24), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(14), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(18), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(11), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(31), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(32), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(1), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(8), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(62), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(67), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(71), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(75), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(50), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(54), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(77), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(85), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(61), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(66), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(70), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(74), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(49), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(53), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(44), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(80), ArrowHeadTypes.Triangle, True, 0.75, True)
        AssignObjArrowProps(ObjectViewList(84), ArrowHeadTypes.Triangle, True, 0.75, True)

        AssignObjArrowProps(ObjectViewList(3), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(5), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(36), ArrowHeadTypes.Triangle, True, 1, True)
        AssignObjArrowProps(ObjectViewList(40), ArrowHeadTypes.Triangle, True, 1, True)


        '=======================================================================================
        ' ASSIGN TEXTURES
        Dim tStrL As String
        ' The texture path is built from the application folder, and each listed section style
        ' records it as its texture file.
        tStrL = cApp.AppPath & "ConcInXS.jpg"
        AssignObjTexture(ObjectViewList(4), tStrL)
        AssignObjTexture(ObjectViewList(39), tStrL)
        AssignObjTexture(ObjectViewList(22), tStrL)
        AssignObjTexture(ObjectViewList(16), tStrL)
        AssignObjTexture(ObjectViewList(30), tStrL)
        AssignObjTexture(ObjectViewList(30), tStrL)
        AssignObjTexture(ObjectViewList(30), tStrL)

        'NOW CREATE THE OBJECT ARRAY
        Dim tVO As New sViewOptions
        Dim count As Integer = 0
        ' Only slots marked Alive, as MakeObjViewOption marks every option it returns, are copied
        ' into tVO, numbered from 1 in slot order. Example: if only slots 0, 1 and 4 were built,
        ' they become items 1, 2 and 3.
        For i = 0 To UBound(ObjectViewList)
            If ObjectViewList(i).Alive Then
                count += 1
                tVO.Item(count) = ObjectViewList(i)
            End If
        Next

        'GENERATE THE LAYER LIST
        tVO.GenerateLayerList()

        'SET THE VIEW OPTIONS FINALLY
        cApp.ViewOptions = tVO

        'SAVE AS DEFAULT
        cApp.ViewOptionsDefault = tVO.Duplicate()

    End Function

    ''' <summary>
    ''' Builds one item style with a screen style (DrawProps) and a print style (PrintProps). Line
    ''' code -1 turns the line off; codes above 0 are converted with ColorFromColorTypes, and 0 or
    ''' other non-positive codes give black. Fill code -1 turns fill off, yet the fill color is
    ''' still converted from the code. ByRef literals passed by callers are copied into temporaries,
    ''' so no caller value changes.
    ''' </summary>
    Private Function MakeObjViewOption(ByRef Caption As String, ByRef ViewCode As ObjViewCategories, _
    ByRef Visible As Boolean, Optional ByRef tColor As Integer = 0, Optional ByRef Layer As String = "Layer1", _
    Optional ByRef LineType As DashStyle = DashStyle.Solid, Optional ByRef LineWidth As Double = 0, _
    Optional ByRef FillColor As Integer = 0, Optional ByRef Filled As Boolean = False, _
    Optional ByRef Outlined As Boolean = True) As sViewOption

        Dim vOpt As New sViewOption

        vOpt.Category = ViewCode
        vOpt.Caption = Caption
        vOpt.LayerName = Layer
        vOpt.Visible = Visible
        If tColor = -1 Then vOpt.HasLine = False Else vOpt.HasLine = True
        If FillColor = -1 Then vOpt.HasFill = False Else vOpt.HasFill = True
        If tColor > 0 Then
            vOpt.DrawProps.LineColor = ColorFromColorTypes(tColor)
        Else
            vOpt.DrawProps.LineColor = Color.Black
        End If
        vOpt.DrawProps.LineStyle = LineType
        vOpt.DrawProps.LineWidth = LineWidth
        vOpt.DrawProps.Filled = Filled
        vOpt.DrawProps.FillColor1 = ColorFromColorTypes(FillColor)
        vOpt.DrawProps.Outlined = Outlined
        vOpt.DrawProps.Visible = True

        ' Print lines keep the given color only for the three listed codes; every other code
        ' prints black. Example: 7829367 prints in its own color, 12517376 prints black.
        Select Case tColor
            Case 12303291, 14540253, 7829367       ' GREY COLORS
                vOpt.PrintProps.LineColor = ColorFromColorTypes(tColor)
            Case Else
                vOpt.PrintProps.LineColor = Color.Black
        End Select
        'Must set these in order or [this Object] is changed not just [PrintProps]
        vOpt.PrintProps.LineStyle = LineType
        vOpt.PrintProps.LineWidth = LineWidth
        vOpt.PrintProps.Filled = Filled
        vOpt.PrintProps.FillColor1 = ColorFromColorTypes(FillColor)
        vOpt.PrintProps.Outlined = Outlined

        vOpt.PrintProps.Visible = True

        'Now its alive
        vOpt.Alive = True

        Return vOpt

    End Function

    ''' <summary>
    ''' Turns text on and sets matching screen and print text. Screen text takes TextColor through
    ''' ColorFromColorTypes, but print text always takes code 0 whatever TextColor is.
    ''' </summary>
    Private Sub AssignObjTextProps(ByRef inOpt As sViewOption, Optional ByRef FontName As String = "Arial", Optional ByRef TextSize As Double = 10, _
     Optional ByRef IsBold As Boolean = False, Optional ByRef IsItalic As Boolean = False, Optional ByRef TextColor As Integer = 0, _
     Optional ByRef IsCaps As Boolean = True, Optional ByRef IsOnlyText As Boolean = False)

        inOpt.HasText = True
        inOpt.TextDraw.Size = TextSize
        inOpt.TextDraw.FontName = FontName
        inOpt.TextDraw.Bold = IsBold
        inOpt.TextDraw.Italic = IsItalic
        inOpt.TextDraw.AllCaps = IsCaps
        inOpt.TextDraw.Color = ColorFromColorTypes(TextColor)
        inOpt.TextDraw.Visible = True
        inOpt.TextDraw.VAlign = VerAlignTypes.FullAuto
        inOpt.TextDraw.HAlign = HorAlignTypes.FullAuto

        inOpt.TextPrint.Size = TextSize
        inOpt.TextPrint.FontName = FontName
        inOpt.TextPrint.Bold = IsBold
        inOpt.TextPrint.Italic = IsItalic
        inOpt.TextPrint.AllCaps = IsCaps
        inOpt.TextPrint.Color = ColorFromColorTypes(0)
        inOpt.TextPrint.VAlign = VerAlignTypes.FullAuto
        inOpt.TextPrint.HAlign = HorAlignTypes.FullAuto
        inOpt.TextPrint.Visible = True

    End Sub

    Private Sub AssignObjArrowProps(ByRef inOpt As sViewOption, ByVal inArHead As ArrowHeadTypes, ByVal inFilled As Boolean, ByVal inSize As Double, _
           ByVal inLeader As Boolean)

        ' Both arrows get identical head type, X and Y scale and fill, are marked Alive, and have
        ' ShowLeader set True.
        inOpt.HasArrows = True
        inOpt.Arrow1.HeadType = inArHead
        inOpt.Arrow1.ScaleX = inSize
        inOpt.Arrow1.ScaleY = inSize
        inOpt.Arrow1.Filled = inFilled
        inOpt.Arrow1.ShowLeader = True
        inOpt.Arrow1.Alive = True
        inOpt.Arrow2.HeadType = inArHead
        inOpt.Arrow2.ScaleX = inSize
        inOpt.Arrow2.ScaleY = inSize
        inOpt.Arrow2.Filled = inFilled
        inOpt.Arrow2.ShowLeader = True
        inOpt.Arrow2.Alive = True


    End Sub

    ''' <summary>
    ''' Records the texture file on the screen style only, with Textured set False, so the file is
    ''' stored while texturing stays off until Textured is set elsewhere.
    ''' </summary>
    Private Sub AssignObjTexture(ByRef inOpt As sViewOption, ByVal inTxtFile As String)

        inOpt.DrawProps.TextureFile = inTxtFile
        inOpt.DrawProps.Textured = False

    End Sub

    ''' <summary>
    ''' Sets the same alignment on screen and print text; it has to run after AssignObjTextProps for
    ''' the slot, since that call resets both to FullAuto.
    ''' </summary>
    Private Sub AssignObjTextAlignment(ByRef inOpt As sViewOption, ByVal inHAlign As HorAlignTypes, ByVal inVAlign As VerAlignTypes)
        inOpt.TextDraw.VAlign = inVAlign
        inOpt.TextDraw.HAlign = inHAlign
        inOpt.TextPrint.VAlign = inVAlign
        inOpt.TextPrint.HAlign = inHAlign
    End Sub


#End Region

End Class

' Specializes cDetailer for a program whose model arrives as a file on disk. It sets the help and
' logo paths before the base startup runs, builds the detailing model from the model file the
' activation names, and lists default drawings according to which sub-models are active or flagged
' to be detailed. On a rerun it reopens the previous detailing file the activation names, reads
' the stored model to reconnect drawings, and copies stored bars onto current master beams whose
' bounds match exactly. Most other overrides only forward to the base class. Every method works on
' the shared cAppDet.DetModel, so GenerateDetailingModel has to run before connection,
' synchronization or drawing generation.
Option Compare Text

Imports System.Math
Imports cSDModel

Partial Public Class cDetailerETABS
    Inherits cDetailer
    'ETABS specific part of the detailer.

    Public Overrides Function StartApplication() As FunctionResponse
        ' Help and logo paths are set before the base startup, so the base startup and the view
        ' setup inside SpecializeApplication both see the ETABS values.
        SpecializeApplication()
        Return MyBase.StartApplication()

    End Function
    Public Overrides Function StartDetailingProcess() As FunctionResponse
        Return MyBase.StartDetailingProcess()
    End Function
    Public Overrides Function RunNewDetailing() As FunctionResponse
        Return MyBase.RunNewDetailing()
    End Function
    ''' <summary>
    ''' Bars are synchronized before the drawing views are updated, so the views are refreshed from
    ''' the carried-over bars. The status logged and returned comes only from UpdateViewsOnDrawings.
    ''' </summary>
    Public Overrides Function ReRunAndSynchronizeDetailing() As FunctionResponse
        Dim lAct As cActivity
        Dim lStatus As FunctionResponse = FunctionResponse.OK

        lAct = cApp.ActivityLog.ActivityStart("Synchronizing Detailing with Current Model")
        cApp.ActivityLog.CurrentActivity = lAct

        SynchronizeOldModelWithCurrent()

        lStatus = UpdateViewsOnDrawings()
        lAct.ChangeStatus(lStatus)
        Return lStatus

    End Function
    ''' <summary>
    ''' StartDetailingProcess has connected the previous model's views to the current one; the bars
    ''' are carried over from the previous detailing file the activation names, and the drawings
    ''' updated, as in the version without a model.
    ''' </summary>
    Public Overrides Function ReRunAndSynchronizeDetailing(ByVal inPrefMod As cDetailedModel) As FunctionResponse
        Return ReRunAndSynchronizeDetailing()
    End Function
    Public Overrides Function DisplayPreviousDrawings() As FunctionResponse
        Return MyBase.DisplayPreviousDrawings()
    End Function


    ''' <summary>
    ''' Replaces whatever cAppDet.DetModel held with a new model. The main model is built from the
    ''' activation's model file, and the sub-models are then derived from it. Any exception becomes
    ''' NotOK, and the activity log records the outcome in every case.
    ''' </summary>
    Public Overrides Function GenerateDetailingModel() As FunctionResponse
        Dim lMsg As String
        Dim lAct As cActivity
        Dim lStatus As FunctionResponse
        Dim lFileNameModel As String = cAppDet.DetActivation.GetFileNameModel

        lAct = cApp.ActivityLog.ActivityStart("Initializing Detailing Model")
        cApp.ActivityLog.CurrentActivity = lAct
        Try
            cAppDet.DetModel = New cDetModelETABS
            cAppDet.DetModel.Caption = "ETABS Detailing Model"
            cAppDet.DetModel.IDName = cAppDet.GenerateDetItemID(DetItemTypes.Model)
            lStatus = cAppDet.DetModel.GenerateMainModelFromFile(lFileNameModel)
            ' Sub-models are generated even when reading the file returned NotOK. Only an
            ' exception skips this step.
            cAppDet.DetModel.GenerateSubModels()
        Catch lEx As System.Exception
            lStatus = FunctionResponse.NotOK
        End Try

        lAct.ChangeStatus(lStatus)
        Return lStatus

    End Function

    ''' <summary>
    ''' Reads the previous detailing file line by line until it reaches the model tag the activation
    ''' gives. That block is loaded into a scratch model, and the current model is then linked to
    ''' it. If the tag never appears, the scratch model is passed on exactly as it was constructed.
    ''' </summary>
    Public Overrides Function ConnectDrawingsToModel() As FunctionResponse
        Dim lModel As New cDetModelETABS
        Dim lStatus As FunctionResponse
        Dim lTag As String
        Dim lFileXML As cXMLFile
        Dim lReadTag As String

        lTag = cAppDet.DetActivation.GetModelXMLTag
        lFileXML = New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)

        Do Until lFileXML.EOF
            lFileXML.ReadNextLine()
            lReadTag = lFileXML.TagText
            If lReadTag = lTag Then
                ' The block runs up to the same tag with a leading slash: a tag T is read until
                ' /T.
                lModel.ReadFromXML(lFileXML, "/" & lTag)
                Exit Do
            End If
        Loop


        ' The file is closed before connecting, so ConnectToPreviousModel works only from the
        ' in-memory copy that was read.
        lFileXML.CloseFile()


        lStatus = cAppDet.DetModel.ConnectToPreviousModel(lModel)
        ConnectDrawingsToModel = FunctionResponse.OK

    End Function
    ''' <summary>
    ''' The previous file is opened only when the RC beam sub-model has objects. Each DetObjBeamRC
    ''' block found in the file is handed to the matcher in file order.
    ''' </summary>
    Public Overrides Function SynchronizeOldModelWithCurrent() As FunctionResponse
        Dim lBeamObjects As cDetailedObjects
        Dim lFileName As String = cAppDet.DetActivation.PreviousDetFile
        Dim lFileXML As cXMLFile
        Dim lReadTag As String

        Dim lDetSubModel As cDetailedSubModel = cAppDet.DetModel.DetailedSubModel(DetModelTypes.BeamsRC)
        lBeamObjects = lDetSubModel.DetObjects
        If lBeamObjects.Count > 0 Then
            lFileXML = New cXMLFile(lFileName, OpenMode.Input)
            Do Until lFileXML.EOF
                lFileXML.ReadNextLine()
                lReadTag = lFileXML.TagText
                Select Case lReadTag
                    Case "DetObjBeamRC"
                        ' TagTextEnd supplies the end tag at which the matcher stops, so this loop
                        ' resumes after that beam's block.
                        ReadAndSynchronizeOldBeamWithCurrent(lFileXML, lFileXML.TagTextEnd)
                End Select
            Loop

            lFileXML.CloseFile()
            ' As in a first run the sub-model's generation gives the other beams their bars, and the
            ' schedule the tables show is marked afresh from the synchronized bars.
            lDetSubModel.GenerateRebars()
            lDetSubModel.UpdateRebarsAfterEditing()
        End If

    End Function


    ''' <summary>
    ''' Scans one stored beam block. Each ObjectBounds entry is compared with the bounds of every
    ''' master object now in the RC beam sub-model. Each exact match gets bars generated if it has
    ''' none yet, and then takes the stored data from the reader. Partial matches and misses are
    ''' ignored. Reading stops at inEndTag or at the end of the file.
    ''' </summary>
    Private Function ReadAndSynchronizeOldBeamWithCurrent(ByVal inFile As cXMLFile, ByVal inEndTag As String) As FunctionResponse

        Dim lReadTag As String
        Dim lBounds As sBounds3D
        Dim i As Integer
        Dim lOtherBounds As sBounds3D
        Dim lCompare As ObjectCompareResults
        Dim lBeam As cDetObjBeamRC
        Dim lDetObjectsRC As cDetailedSubModel = cAppDet.DetModel.DetailedSubModel(DetModelTypes.BeamsRC)

        Do Until inFile.EOF
            inFile.ReadNextLine()
            lReadTag = inFile.TagText
            If lReadTag = "ObjectBounds" Then
                'Read teh attributes that describe the bounds
                lBounds = New sBounds3D(inFile.AttributesDouble(","))

                'for each of the objects in the current mode
                For i = 0 To lDetObjectsRC.DetObjects.Count - 1
                    ' Only master objects are compared; all others are passed over.
                    If lDetObjectsRC.DetObjects(i).IsMaster Then
                        lOtherBounds = lDetObjectsRC.DetObjects(i).Bounds()
                        lCompare = lBounds.CompareTo(lOtherBounds)

                        If lCompare = ObjectCompareResults.ExactMatch Then
                            lBeam = lDetObjectsRC.DetObjects(i)
                            ' Bars are generated first, so that synchronization runs on a beam
                            ' that already has its own generated bars.
                            If Not lBeam.IsRebarGenerated Then lBeam.GenerateRebars()
                            ' The matched beam receives the same reader, positioned just after
                            ' ObjectBounds. Whatever it consumes is no longer seen by this loop,
                            ' and a later match in this pass starts from wherever it stopped.
                            lBeam.SynchronizeWithPrevious(inFile)
                        Else
                            'no match: go to next one
                        End If
                    End If
                Next i
            ElseIf lReadTag = inEndTag Then
                Exit Do
            End If

        Loop
    End Function
    ''' <summary>
    ''' Builds three parallel arrays (drawing type, caption, material), aligned by index and in
    ''' creation order, and hands them to GenerateNewDrawings.
    ''' </summary>
    Public Overrides Function GenerateDefaultDrawings() As FunctionResponse

        'generate a drawing for each one of the main object/submodel types that are specified
        'as to be detailed
        Dim lNumDrawings As Integer
        Dim lListDrawings() As DrawingTypes
        Dim lListCaps() As String
        Dim lListMaterials() As DetMaterialTypes
        ' lNumDrawings stays 0, so the ReDims below leave one default entry at index 0.
        ' AddToDefDrawingList appends after it, so the listed drawings start at index 1.
        lNumDrawings = 0
        'need to know how many drawigns to autogenerate

        ReDim lListDrawings(lNumDrawings)
        ReDim lListCaps(lNumDrawings)
        ReDim lListMaterials(lNumDrawings)

        ' The cover sheet and the general notes are always listed, and the cover sheet carries no
        ' material.
        AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.CoverSheet, "Cover Sheet", DetMaterialTypes.None)

        AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.GeneralNotes, "General Notes", DetMaterialTypes.RC)

        ' Steel columns take precedence: when both column sub-models are active, only the steel
        ' layout plan is listed.
        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.ColumnsHRS) Then
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.ColumnFramingHRS, "Column Layout Plans", DetMaterialTypes.HRS)
        ElseIf cAppDet.DetModel.IsSubModelActive(DetModelTypes.ColumnsRC) Then
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.ColumnFraming, "Column Layout Plans", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.WallGroup) Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.WallGroupFraming, "Wall Group Layout Plans", DetMaterialTypes.RC)

        ' The wall stack layout is listed unconditionally, unlike the wall group layout above it.
        AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.WallStackFraming, "Wall Stack Layout Plans", DetMaterialTypes.RC)

        ' Steel beam framing is chosen when the steel beam sub-model holds any object. RC framing
        ' is listed only otherwise, and only if RC beams are to be detailed. The RC beam
        ' reinforcement drawing below depends only on its own flag.
        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.BeamsHRS).DetObjects.Count > 0 Then
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.BeamFramingHRS, "Beam Framing Plans", DetMaterialTypes.HRS)
        ElseIf cAppDet.DetModel.DetailedSubModel(DetModelTypes.BeamsRC).ToBeDetailed Then
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.BeamFraming, "Beam Framing Plans", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.BeamsRC).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.BeamElevations, "Beam Reinforcement", DetMaterialTypes.RC)

        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.ColumnsRC).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.ColElevations, "Column Reinforcement", DetMaterialTypes.RC)


        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.ColumnsHRS).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.ColEleTableHRS, "Column Elevation Table", DetMaterialTypes.HRS)

        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.WallGroup).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.WallGroupPlans, "Wall Group Reinforcement", DetMaterialTypes.RC)
        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.WallStack).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.WallStackElevations, "Wall Stack Reinforcement", DetMaterialTypes.RC)

        If cAppDet.DetModel.DetailedSubModel(DetModelTypes.Frame).ToBeDetailed Then _
            AddToDefDrawingList(lListDrawings, lListCaps, lListMaterials, DrawingTypes.FrameFraming, "Framing Elevations", DetMaterialTypes.HRS)

        ' For example, suppose RC beams are the only sub-model flagged, none is active and no
        ' steel beams exist. Then indices 1 to 5 hold cover sheet, general notes, wall stack
        ' layout, beam framing and beam reinforcement.
        Return GenerateNewDrawings(lListDrawings, lListCaps, lListMaterials)

    End Function



    ''' <summary>
    ''' Grows each array by one with ReDim Preserve and writes the new entry at the new last index.
    ''' Only inList's bound is read, so all three arrays must share one upper bound. For example,
    ''' arrays bounded at 0 become 0 to 1 and the entry lands at index 1; the next call writes at
    ''' index 2.
    ''' </summary>
    Private Sub AddToDefDrawingList(ByRef inList() As DrawingTypes, ByRef inCaps() As String, ByRef inMats() As DetMaterialTypes, _
                ByVal inType As DrawingTypes, ByVal inCap As String, ByVal inMat As DetMaterialTypes)
        Dim lCount As Integer

        lCount = inList.GetUpperBound(0) + 1

        ReDim Preserve inList(lCount)
        ReDim Preserve inCaps(lCount)
        ReDim Preserve inMats(lCount)

        inList(lCount) = inType
        inCaps(lCount) = inCap
        inMats(lCount) = inMat


    End Sub


    ''' <summary>
    ''' Each file name is appended directly to cApp.AppPath, with no separator added between them.
    ''' </summary>
    Private Function SpecializeApplication() As Boolean

        cApp.HelpFilePath = cApp.AppPath & "SAFEDetailer.chm"
        cAppDet.PrefMain.Drg.Setup.LogoFile = cApp.AppPath & "ETABSLogo.BMP"

        InitializeViewProperties()

    End Function

    ''' <summary>
    ''' Only forwards to the base. It is the call SpecializeApplication makes during startup.
    ''' </summary>
    Public Overrides Function InitializeViewProperties() As Boolean
        MyBase.InitializeViewProperties()
    End Function

End Class

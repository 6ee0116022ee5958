Option Compare Text
Option Explicit On

''' <summary>
''' This specializes the detailer for the slab and foundation product. It builds a cDetModelSAFE,
''' carries IDs, views and rebar over from the previous run, and lists default sheets for each
''' active sub-model.
''' </summary>
Public Class cDetailerSAFE
    Inherits cDetailer

    Public Overrides Function StartApplication() As FunctionResponse

        ' Help and logo paths are set before the base start-up runs, so the base code sees them.
        SpecializeApplication()
        Return MyBase.StartApplication()

    End Function

    Public Overrides Function StartDetailingProcess() As FunctionResponse
        Return MyBase.StartDetailingProcess
    End Function

    Public Overrides Function RunNewDetailing() As FunctionResponse

        Return MyBase.RunNewDetailing

    End Function

    Public Overrides Function ReRunAndSynchronizeDetailing(ByVal inPrevMod As cDetailedModel) As FunctionResponse
        ' this is the SAFE version
        ' start by synchronizing the slab sub-model, it allows for base views to be copied over
        Dim curSubMod As cDetailedSubModel
        Dim prevSubMod As cDetailedSubModel
        Dim ns1 As Integer, ns2 As Integer
        Dim prevBaseView As cDetBaseViews
        Dim curSlab As cDetObjectSlab
        Dim prevSlab As cDetObjectSlab
        Dim i As Integer

        Dim bn As Integer
        Dim bnp As Integer
        Dim bndsC As sBounds3D
        Dim cSlab As cDetObjectSlab
        Dim bndsP As sBounds3D
        Dim pSlab As cDetObjectSlab
        Dim compRes As ObjectCompareResults

        Dim prevSlabBaseView As cDetBaseViews

        Dim nb As Integer
        Dim nbp As Integer
        Dim bndbC As sBounds3D
        Dim cBeam As cDetObjBeamRC
        Dim bndbP As sBounds3D
        Dim pBeam As cDetObjBeamRC
        Dim compbeamRes As ObjectCompareResults

        Dim ii As Integer
        Dim prevBeamBaseView As cDetBaseViews

        ' Nothing is carried over unless both the new and the previous model have the Slabs
        ' sub-model active. Otherwise the new slabs keep whatever was generated for them this run.
        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Slabs) And _
            inPrevMod.IsSubModelActive(DetModelTypes.Slabs) = True Then

            curSubMod = cAppDet.DetModel.Item(DetModelTypes.Slabs)
            prevSubMod = inPrevMod.Item(DetModelTypes.Slabs)

            ' copy base views from the previous model to the new one
            prevBaseView = prevSubMod.BaseViews
            ' The list is cleared first, so the sub-model ends up with only the previous run's
            ' views and not new defaults mixed with old ones.
            curSubMod.BaseViews.Clear()
            For ns1 = 0 To prevBaseView.Count - 1
                ' Each view is pointed at the current sub-model before it is added, so views taken
                ' from the previous run refer to the new objects.
                prevBaseView(ns1).DetailedObject = curSubMod
                curSubMod.BaseViews.Add(prevBaseView(ns1))
            Next

            ' gather the previous details
            ' SAFE models can have more than one slab/mat object
            ns1 = curSubMod.DetObjects.Count
            ns2 = prevSubMod.DetObjects.Count
            ' With exactly one slab on each side, the slabs are paired by position and bounds are
            ' not compared. The ID name and views carry over even if the geometry changed.
            If ns1 = 1 And ns2 = 1 Then
                curSlab = curSubMod.DetObjects.Item(0)
                prevSlab = prevSubMod.DetObjects.Item(0)

                ' copy transfer the ID name to the new model
                curSlab.IDName = prevSlab.IDName

                ' add back the baseviews
                ' only supporting single slab/taper
                prevBaseView = prevSlab.BaseViews
                curSlab.BaseViews.Clear()
                For i = 0 To prevBaseView.Count - 1
                    prevBaseView(i).DetailedObject = curSlab
                    curSlab.BaseViews.Add(prevBaseView(i))
                Next

                ' synch the Rebar Regions
                ' Rebar may need to be generated
                If curSlab.IsRebarGenerated = False Then
                    ' Rebar must exist before SynchronizeWithPrevious runs, so this call has to
                    ' stay ahead of it.
                    curSlab.GenerateRebars()
                End If

                curSlab.SynchronizeWithPrevious(prevSlab)
            Else
                ' match up the slabs with the same bounds
                For bn = 0 To ns1 - 1
                    cSlab = curSubMod.DetObjects.Item(bn)
                    bndsC = cSlab.Bounds
                    For bnp = 0 To ns2 - 1
                        pSlab = prevSubMod.DetObjects.Item(bnp)
                        bndsP = pSlab.Bounds
                        compRes = bndsC.CompareTo(bndsP)
                        If compRes = ObjectCompareResults.ExactMatch Then
                            ' copy over details for the matching objects

                            ' copy transfer the ID name to the new model
                            cSlab.IDName = pSlab.IDName

                            ' add back the baseviews
                            prevSlabBaseView = pSlab.BaseViews
                            cSlab.BaseViews.Clear()
                            For i = 0 To prevSlabBaseView.Count - 1
                                prevSlabBaseView(i).DetailedObject = cSlab
                                cSlab.BaseViews.Add(prevSlabBaseView(i))
                            Next

                            ' synch the Rebar Regions
                            ' Rebar may need to be generated
                            If cSlab.IsRebarGenerated = False Then
                                cSlab.GenerateRebars()
                            End If
                            cSlab.SynchronizeWithPrevious(pSlab)
                        End If
                    Next

                Next
            End If
        End If

        ' Beams are handled after slabs, so slab synchronization is already done when beams are
        ' matched. Beams are always paired by bounds, even when there is only one. Only views and
        ' rebar carry over, not the ID name.
        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.BeamsRC) And _
            inPrevMod.IsSubModelActive(DetModelTypes.BeamsRC) = True Then

            Dim curBMSubMod As cDetailedSubModel
            Dim prevBMSubMod As cDetailedSubModel

            curBMSubMod = cAppDet.DetModel.Item(DetModelTypes.BeamsRC)
            prevBMSubMod = inPrevMod.Item(DetModelTypes.BeamsRC)

            ' copy some object group infor to be used for multi select of objects of the same type.
            curBMSubMod.UpdateObjectGroupsFromPreviousModel(prevBMSubMod)

            ' copy base views from the previous model to the new one.
            ' NOTE THAT IN ORDER TO SYNCHRONIZE TIE SLABS AND BEAMS ACCORDING TO THE SLAB TYPES, FIRST THE SLAB MODEL IS RE-RUN.
            prevBeamBaseView = prevBMSubMod.BaseViews
            curBMSubMod.BaseViews.Clear()
            For ii = 0 To prevBeamBaseView.Count - 1
                prevBeamBaseView(ii).DetailedObject = curBMSubMod
                curBMSubMod.BaseViews.Add(prevBeamBaseView(ii))
            Next


            ' gather the previous details
            ' SAFE models can have more than one beam/mat object
            nb = curBMSubMod.DetObjects.Count
            nbp = prevBMSubMod.DetObjects.Count

            ' match up the beams with the same bounds
            For bn = 0 To nb - 1
                cBeam = curBMSubMod.DetObjects.Item(bn)
                bndbC = cBeam.Bounds
                For bnp = 0 To nbp - 1
                    pBeam = prevBMSubMod.DetObjects.Item(bnp)
                    bndbP = pBeam.Bounds
                    compbeamRes = bndbC.CompareTo(bndbP)
                    ' The rules here match the slab loop: the rebar is generated if missing, then
                    ' synchronized with the matching previous beam. A previous beam that was not to be
                    ' detailed (a similar beam) hands nothing to a beam that is.
                    If compbeamRes = ObjectCompareResults.ExactMatch And (pBeam.ToBeDetailed Or Not cBeam.ToBeDetailed) Then

                        ' add back the baseviews
                        prevBeamBaseView = pBeam.BaseViews
                        cBeam.BaseViews.Clear()
                        For i = 0 To prevBeamBaseView.Count - 1
                            prevBeamBaseView(i).DetailedObject = cBeam
                            cBeam.BaseViews.Add(prevBeamBaseView(i))
                        Next

                        ' synch the Rebar Regions
                        ' The previous beam, read back without its bars, gets them generated too, and its
                        ' edited bars are put back on them, so that they carry over.
                        If pBeam.IsRebarGenerated = False Then pBeam.GenerateRebars()
                        pBeam.ApplyEditedRebarsToCurrent()
                        ' Rebar may need to be generated
                        If (cBeam.IsRebarGenerated = False) Then
                            cBeam.GenerateRebars()

                        End If

                        cBeam.SynchronizeWithPrevious(pBeam)

                    End If
                Next
            Next

            ' The sub-model's generation runs as in a first run (the other beams get their bars), and
            ' the schedule the tables show is then marked afresh from the synchronized bars.
            curBMSubMod.GenerateRebars()
            curBMSubMod.UpdateRebarsAfterEditing()
        End If

        ' update the representation of views
        UpdateViewsOnDrawings()

    End Function


    ''' <summary>
    ''' This overload takes no previous model object. It reads the previous detailing file directly
    ''' through SynchronizeOldModelWithCurrent.
    ''' </summary>
    Public Overrides Function ReRunAndSynchronizeDetailing() As FunctionResponse
        ' this is the base version
        Dim curActiv As cActivity
        Dim res As FunctionResponse = FunctionResponse.OK

        curActiv = cApp.ActivityLog.ActivityStart("Synchronizing Detailing with Current Model")
        ' The activity is made current before synchronizing, so the log entries written during the
        ' run belong to it.
        cApp.ActivityLog.CurrentActivity = curActiv

        ' connected the previous model with the current one
        SynchronizeOldModelWithCurrent()
        res = UpdateViewsOnDrawings()
        ' The logged status comes from the view update only.
        curActiv.ChangeStatus(res)

        Return res
    End Function


    Public Overrides Function DisplayPreviousDrawings() As FunctionResponse
        Return MyBase.DisplayPreviousDrawings
    End Function

    Public Overrides Function GenerateDetailingModel() As FunctionResponse
        Dim curActivity As cActivity
        Dim modFileName As String
        Dim res As FunctionResponse

        curActivity = cApp.ActivityLog.ActivityStart("Initializing Detailing Model")
        cApp.ActivityLog.CurrentActivity = curActivity

        ' generate the named model
        modFileName = cAppDet.DetActivation.GetFileNameModel
        ' A fresh model replaces any model already held, and a new ID is generated for it on every
        ' call.
        cAppDet.DetModel = New cDetModelSAFE

        ' fill in all the details
        cAppDet.DetModel.Caption = "SAFE Detailing Model"
        cAppDet.DetModel.IDName = cAppDet.GenerateDetItemID(DetItemTypes.Model)
        ' The status of reading the file is what gets logged and returned. GenerateSubModels runs
        ' whatever that status is.
        res = cAppDet.DetModel.GenerateMainModelFromFile(modFileName)
        cAppDet.DetModel.GenerateSubModels()

        ' update log file
        curActivity.ChangeStatus(res)

        Return res

    End Function

    Public Overrides Function ConnectDrawingsToModel() As FunctionResponse
        ' set the current and previous model sub models
        Dim prevSubModel As New cDetModelSAFE
        Dim mdlTag As String
        Dim rdFile As cXMLFile
        Dim rdTag As String
        Dim res As FunctionResponse

        ' read in the previous model
        ' load the current model
        mdlTag = cAppDet.DetActivation.GetModelXMLTag
        ' The file is scanned line by line until the first element whose tag equals the model tag.
        ' ReadFromXML then reads up to its closing tag. If the tag never appears, the previous
        ' model stays empty.
        rdFile = New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)
        While rdFile.EOF = False
            rdFile.ReadNextLine()
            rdTag = rdFile.TagText
            If rdTag = mdlTag Then
                prevSubModel.ReadFromXML(rdFile, "/" & mdlTag)
                Exit While
            End If
        End While
        rdFile.CloseFile()

        ' link the previous sub model with te new model.
        res = cAppDet.DetModel.ConnectToPreviousModel(prevSubModel)

        Return FunctionResponse.OK

    End Function

    Public Overrides Function SynchronizeOldModelWithCurrent() As FunctionResponse
        ' this function handles the synchronization with the previous model
        Dim prevSlabRebar As sDetailRegions
        Dim rdFile As cXMLFile
        Dim rdTag As String

        ' we are assuming that the detailing model is generated from the SMART model
        ' if it wasn't generated, we will no longer support it.
        '-----------------------------------
        ' read in the previous model details
        rdFile = New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)
        ' Slab detail regions are read from a freshly opened file, so reading starts at the top
        ' wherever the section lies.
        prevSlabRebar.ReadFromXML(rdFile, "/DetailRegionsSlab", "DetailRegionSlab")
        rdFile.CloseFile()

        ' sychorize Rebar and Rebar Regions
        ' get fthe current Rebar
        Dim csubModel As cDetailedSubModel
        csubModel = cAppDet.DetModel.Item(DetModelTypes.Slabs)
        ' Only the first slab object, index 0, is synchronized. An empty sub-model is skipped.
        If csubModel.DetObjects.Count > 0 Then
            Dim curslab As cDetObjSlabRC
            curslab = csubModel.DetObjects.Item(0)
            ' Rebar must be generated before the previous regions can be matched to it.
            If curslab.IsRebarGenerated = False Then
                curslab.GenerateRebars()
            End If
            curslab.SynchoriseRebarRegions(prevSlabRebar)
        End If

        ' synchronize the mat rebar
        csubModel = cAppDet.DetModel.Item(DetModelTypes.Mats)
        If csubModel.DetObjects.Count > 0 Then

            'read the mat rebar
            Dim prevMatRebar As sDetailRegionsMat
            ' The file is reopened so the mat section is found from the start of the file, even if
            ' it comes before the slab section.
            rdFile = New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)
            prevMatRebar.ReadFromXML(rdFile, "/DetailRegionsMat")
            rdFile.CloseFile()

            ' link the new object with the old rebar
            Dim curmat As cDetObjMatRC
            ' As with slabs, only the mat object at index 0 takes the previous regions.
            curmat = csubModel.DetObjects.Item(0)
            If curmat.IsRebarGenerated = False Then
                curmat.GenerateRebars()
            End If
            curmat.SynchoriseRebarRegions(prevMatRebar)

        End If

        ' sychnronise the Beam ojects between the previous and  model.
        csubModel = cAppDet.DetModel.Item(DetModelTypes.BeamsRC)
        If csubModel.DetObjects.Count > 0 Then
            ' The whole file is scanned. Each DetObjBeamRC element is handed over with its end
            ' tag, and the inner reader consumes lines up to that tag before scanning resumes
            ' here.
            rdFile = New cXMLFile(cAppDet.DetActivation.PreviousDetFile, OpenMode.Input)

            While rdFile.EOF = False
                rdFile.ReadNextLine()
                rdTag = rdFile.TagText
                If rdTag = "DetObjBeamRC" Then
                    ReadAndSynchronizeOldBeamWithCurrent(rdFile, rdFile.TagTextEnd)
                End If
            End While
            rdFile.CloseFile()
        End If
    End Function

    ''' <summary>
    ''' This reads lines from inFile until inEndTag or the end of the file. For each ObjectBounds
    ''' element it looks for master beams whose bounds match exactly and synchronizes them from the
    ''' same reader. Any lines that SynchronizeWithPrevious reads are skipped by this loop.
    ''' </summary>
    Private Function ReadAndSynchronizeOldBeamWithCurrent(ByVal inFile As cXMLFile, ByVal inEndTag As String) As FunctionResponse

        Dim curtag As String
        Dim csubModel As cDetailedSubModel
        Dim pBnds As sBounds3D
        Dim n As Integer
        Dim cBnds As sBounds3D
        Dim cmpRes As ObjectCompareResults
        Dim cBeam As cDetObjBeamRC

        csubModel = cAppDet.DetModel.Item(DetModelTypes.BeamsRC)

        While inFile.EOF = False
            inFile.ReadNextLine()
            curtag = inFile.TagText
            Select Case curtag
                Case "ObjectBounds"
                    ' compare the model bounds
                    pBnds = New sBounds3D(inFile.AttributesDouble(","))
                    For n = 0 To csubModel.DetObjects.Count - 1
                        ' Only master objects are compared, and other beams are left untouched.
                        If csubModel.DetObjects.Item(n).IsMaster = True Then

                            cBnds = csubModel.DetObjects.Item(n).Bounds
                            cmpRes = pBnds.CompareTo(cBnds)
                            If cmpRes = ObjectCompareResults.ExactMatch Then
                                ' link the current object to the one from the previous model.
                                cBeam = csubModel.DetObjects.Item(n)

                                ' Rebar may need to be generated
                                If cBeam.IsRebarGenerated = False Then
                                    cBeam.GenerateRebars()
                                End If
                                cBeam.SynchronizeWithPrevious(inFile)

                            End If
                        End If

                    Next

                Case inEndTag
                    Exit While
            End Select
        End While

    End Function

    ''' <summary>
    ''' This builds three parallel lists (type, caption, material) and hands them to
    ''' GenerateNewDrawings. The order of the calls below is the order of the sheets.
    ''' </summary>
    Public Overrides Function GenerateDefaultDrawings() As FunctionResponse
        Dim curNo As Integer
        Dim newdList() As DrawingTypes
        Dim newcList() As String
        Dim newmList() As DetMaterialTypes
        Dim res As FunctionResponse

        ' create a list of drawings consistent with the current model
        ' we can use a unified list of drawings through a central class
        ' however, that may present problem in the future
        curNo = 0
        ' The arrays start with one unset entry at index 0, so added drawings begin at index 1.
        ' For example, after Cover Sheet and General Notes the upper bound is 2 and each array
        ' holds 3 entries.
        ReDim newdList(curNo)
        ReDim newcList(curNo)
        ReDim newmList(curNo)

        AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.CoverSheet, "Cover Sheet", DetMaterialTypes.None)

        AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.GeneralNotes, "General Notes", DetMaterialTypes.RC)

        ' assuming all the drawings are for RC, if a non-prestressed
        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Slabs) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.SlabFraming, _
                                "Slab Framing Plan", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Mats) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.MatFraming, _
                                "Mat Framing Plan", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Footings) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.FootingFraming, _
                                "Footing Layout Plan", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.BeamsRC) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.BeamFraming, _
                                "Beam Framing Plans", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Slabs) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.SlabPlanTop, _
                                "Slab Rebar Plan - Top Bars", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Slabs) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.SlabPlanBot, _
                                "Slab Rebar Plan - Bottom Bars", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Mats) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.MatPlanTop, _
                                "Mat Rebar Plan - Top Bars", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Mats) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.MatPlanBot, _
                                "Mat Rebar Plan - Bottom Bars", DetMaterialTypes.RC)
        End If

        ' strictly these should be generated for slabs and mats, not the previous drawings.

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Tendons) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.TendonLayout, _
                                "Tendon Layout Plan", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Slabs) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.SlabSections, _
                                "Slab Sections", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Mats) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.MatSections, _
                                "Mat Sections", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.Footings) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.FootingTable, _
                                "Footings Table", DetMaterialTypes.RC)
        End If

        If cAppDet.DetModel.IsSubModelActive(DetModelTypes.BeamsRC) = True Then
            AddToDefDrawingList(newdList, newcList, newmList, DrawingTypes.BeamElevations, _
                                "Beam Rebar", DetMaterialTypes.RC)
        End If

        ' generate the new drawings
        res = GenerateNewDrawings(newdList, newcList, newmList)

        Return res

    End Function

    ''' <summary>
    ''' This grows all three arrays by one in step, so the same index gives the type, caption and
    ''' material of one drawing. The arrays must already be allocated, because GetUpperBound needs
    ''' an array. For example, upper bound 3 gives curNo 4 and arrays of 5 entries.
    ''' </summary>
    Private Sub AddToDefDrawingList(ByRef inList As DrawingTypes(), ByRef inCaps() As String, _
                           ByRef inMats As DetMaterialTypes(), _
                           ByVal inType As DrawingTypes, ByVal inCap As String, _
                           ByVal inMat As DetMaterialTypes)
        Dim curNo As Integer
        curNo = inList.GetUpperBound(0) + 1

        ReDim Preserve inList(curNo)
        ReDim Preserve inCaps(curNo)
        ReDim Preserve inMats(curNo)

        inList(curNo) = inType
        inCaps(curNo) = inCap
        inMats(curNo) = inMat

    End Sub

    ''' <summary>
    ''' File names are appended straight onto AppPath, so AppPath must end with a path separator.
    ''' </summary>
    Private Function SpecializeApplication() As Boolean
        ' these variables specialize the application for SAFE

        ' set the application for SAFE
        cApp.HelpFilePath = cApp.AppPath & "SAFEDetailer.chm"

        'This is a default setting to be changed later using another application.
        cAppDet.PrefMain.Drg.Setup.LogoFile = cApp.AppPath & "SAFELogo.BMP"

        ' refresh graphics screens
        Me.InitializeViewProperties()

    End Function

    Public Overrides Function InitializeViewProperties() As Boolean
        MyBase.InitializeViewProperties()
    End Function

End Class

''' <summary>
''' This specializes the detailer for stand-alone use. It starts from an empty user model and a
''' single blank sheet, with no previous run to synchronize.
''' </summary>
Public Class cDetailerStandAlone
    Inherits cDetailer
    Public Overrides Function StartApplication() As FunctionResponse

        ' The order matters: paths first, then user preferences, then the detailing process, which
        ' reads those preferences.
        SpecializeApplication()

        ' read the user-based preferences
        cAppDet.DetActivation.InitialzePreferences()

        ' generate the detailing model
        StartDetailingProcess()

    End Function

    Public Overrides Function StartDetailingProcess() As FunctionResponse
        Dim res As FunctionResponse

        cAppDet.DetActivation.ProgName = "Detailer"

        'Creation of a new detailing Model.
        cAppDet.DetModel = New cDetModelUser

        ' set the detailing or rebar code
        Select Case cAppDet.DetActivation.DetStandards
            Case DetStandards.ACI_315_05
                cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(4, 60, 40)
            Case DetStandards.BS_8666_05
                cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97(40, 60, 40)
            Case DetStandards.Indian
                cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000(40, 60, 40)
            Case Else
                cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(4, 60, 40)
        End Select

        ' now finally put in a default page size
        cAppDet.PrefMain.UpdateFromDetPrefSets()

        ' convert the preferences to model Units
        cAppDet.PrefMain.ConvertToModelUnits()

        cAppDet.DetModel.UpdateForCurrentPrefs()

        ' generate default drawings
        res = GenerateDefaultDrawings()

        ShowDrawings()

        Return res
    End Function

    ''' <summary>
    ''' This always adds exactly one sheet, named "Sheet1", set up from the current drawing
    ''' preferences, whatever the model holds.
    ''' </summary>
    Public Overrides Function GenerateDefaultDrawings() As FunctionResponse
        Dim curdrawing As cDrawing
        ' generate a single default sheet as in the new model

        ' feed in the default preferences from large structures
        curdrawing = New cDrawing("Sheet1", _
                                  cAppDet.PrefMain.Drg.Setup)
        cAppDet.Drawings.Add(curdrawing)
        Return FunctionResponse.OK

    End Function
    Private Sub AddToDefDrawingList(ByRef inList As DrawingTypes(), ByRef inCaps() As String, _
                           ByRef inMats As DetMaterialTypes(), _
                           ByVal inType As DrawingTypes, ByVal inCap As String, _
                           ByVal inMat As DetMaterialTypes)
        Dim curNo As Integer
        curNo = inList.GetUpperBound(0) + 1

        ReDim Preserve inList(curNo)
        ReDim Preserve inCaps(curNo)
        ReDim Preserve inMats(curNo)

        inList(curNo) = inType
        inCaps(curNo) = inCap
        inMats(curNo) = inMat

    End Sub

    Public Overrides Function ShowDrawings() As FunctionResponse
        Return MyBase.ShowDrawings()
    End Function

    Private Function SpecializeApplication() As Boolean
        ' these variables specialize the application for SAFE

        ' set the application for SAFE
        cApp.HelpFilePath = cApp.AppPath & "ZENLELIX-Detailer.chm"

        'This is a default setting to be changed later using another application.
        cAppDet.PrefMain.Drg.Setup.LogoFile = cApp.AppPath & "SAFELogo.BMP"

        ' refresh graphics screens
        Me.InitializeViewProperties()

    End Function

    Public Overrides Function InitializeViewProperties() As Boolean
        MyBase.InitializeViewProperties()
    End Function

End Class

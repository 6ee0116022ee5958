' Exposes the detailer to a calling program. InitializeDetailer stores the activation and picks a
' program-specific detailer by its program name. After that, the RunDetailing and RunAsDLL entry
' points either read a model file or take an in-memory model with a previous detailed model and
' options, and they return cAppDet.DetModel. CloseApplication and SaveDetailing write state,
' activation, model and drawings to XML; CloseApplication also backs up the model file and writes
' a closing message file. GetSlabSystemSectionView stands apart, building a one-off slab section
' view for a given cut line. All members share the global cAppDet and cApp state, so
' initialization must come first.
Option Compare Text

Imports cSDModel
Imports System.Windows.Forms

'cDetailerMain
'15 may 2006
'This class implements the interface to detail one or more objects returning to the
'calling program the main detailing object created that contains all the relevant
'items that have been detailed, self contained, and ready for specifying.


Partial Public Class cDetailerMain

    ''' <summary>
    ''' The activation is stored before the private overload runs, because that overload chooses the
    ''' detailer from the activation's program name.
    ''' </summary>
    Public Function InitializeDetailer(ByVal inAppActivation As sDetAppActivation) As Boolean
        cAppDet.DetActivation = inAppActivation
        Return InitializeDetailer() = FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Writes the detailing file first, then a return-message file. The model file is copied to the
    ''' backup name only when the detailing write succeeded. For example, an exception mid-write
    ''' gives the message NotOK, sets DetAvailable and DetCurrent to False, and makes no backup.
    ''' </summary>
    Public Function CloseApplication(ByVal inForm As Form) As FunctionResponse
        Dim lFileNameReturnMessage As String
        Dim lReturnMessage As String
        Dim lFileNameDrawings As String
        Dim lFileNameBackup As String
        Dim lFileNameRebarCage As String
        Dim lFileDetailing As cXMLFile
        Dim lStatusOK As Boolean
        Dim lFileNameModel As String = cAppDet.DetActivation.GetFileNameModel


        lFileNameReturnMessage = cAppDet.DetActivation.GetFileNameReturnMessage()
        lFileNameDrawings = cAppDet.DetActivation.GetFileNameDrawings()
        lFileNameBackup = cAppDet.DetActivation.GetFileNameBackup
        lFileNameRebarCage = cAppDet.DetActivation.GetFileNameRebarCage
        ' The constructor runs outside the Try, so any exception it raises reaches the caller
        ' rather than the Catch below.
        lFileDetailing = New cXMLFile(lFileNameDrawings, OpenMode.Output)
        Try
            With lFileDetailing
                .WriteHeaderLine("SAFEDetailer-" & Application.ProductVersion & " (" & _
                        Application.CompanyName & ")")
                ' Everything is written at level 0 under the header, in this order: state,
                ' activation, model, drawings.
                cAppDet.WriteStateToXML(lFileDetailing, 0)
                cAppDet.DetActivation.WriteToXML(lFileDetailing, 0)
                cAppDet.DetModel.WriteToXML(lFileDetailing, 0)
                cAppDet.Drawings.WriteToXML(lFileDetailing, 0)
                lFileDetailing.CloseFile()
                lReturnMessage = "OK"
                lStatusOK = True
            End With
        Catch lEx As System.Exception
            lFileDetailing.CloseFile()
            lReturnMessage = "NotOK"
            lStatusOK = False
        End Try

        If lStatusOK Then FileCopy(lFileNameModel, lFileNameBackup)

        Dim lFileMessage As cXMLFile

        ' Errors while writing the message file are swallowed. The detailing file and the backup
        ' written above are left as they are.
        Try
            lFileMessage = New cXMLFile(lFileNameReturnMessage, Microsoft.VisualBasic.OpenMode.Output)

            cAppDet.DetClosing.ReturnMessage = lReturnMessage
            cAppDet.DetClosing.DetAvailable = lStatusOK
            cAppDet.DetClosing.DetCurrent = lStatusOK
            ' CurrentDetFile names the drawings file even after a failed write. DetAvailable and
            ' DetCurrent tell the two cases apart.
            cAppDet.DetClosing.CurrentDetFile = lFileNameDrawings
            cAppDet.DetClosing.WriteToXML(lFileMessage, 1)

            lFileMessage.CloseFile()
        Catch lEx As System.Exception
        End Try

    End Function


    ''' <summary>
    ''' Select Case compares under Option Compare Text, so the program name matches regardless of
    ''' case, and unknown names fall back to the stand-alone detailer. Initialization errors are
    ''' logged as fatal, and NotOK is returned.
    ''' </summary>
    Private Function InitializeDetailer() As FunctionResponse

        'based on the calling program, create a sub object type.
        Select Case cAppDet.DetActivation.ProgName
            Case "SAFE"
                cAppDet.Detailer = New cDetailerSAFE()
            Case "ETABS"
                cAppDet.Detailer = New cDetailerETABS()
            Case "Detailer"
                cAppDet.Detailer = New cDetailerStandAlone
            Case Else
                'this would probably be version 7.5 or another program
                cAppDet.Detailer = New cDetailerStandAlone
        End Select

        Try
            mDetailing.InitializeApplication()
        Catch ex As Exception
            ' The exception text alone picks the log key and message. Any other text gets the
            ' generic initialization message.
            If ex.Message = "Resource Files Not Found." Then
                cApp.HandleException(ex, "mDetailing.MissingResources", "Resource Files Could not be opened." & _
                    " Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                    "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            Else
                cApp.HandleException(ex, "mDetailing.InitializeApplication", "Could not Initialize the Program. Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                            "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            End If
            Return FunctionResponse.NotOK
        End Try

        Return FunctionResponse.OK

    End Function

    ''' <summary>
    ''' Runs the file form and returns the shared cAppDet.DetModel whatever status RunAsDLL reached.
    ''' </summary>
    Public Function RunDetailing(ByVal inNewFile As String, ByVal inOldFile As String) As cDetailedModel

        RunAsDLL(inNewFile)
        RunDetailing = cAppDet.DetModel

    End Function
    ''' <summary>
    ''' Runs the in-memory form and returns the shared model regardless of RunAsDLL's status.
    ''' </summary>
    Public Function RunDetailing(ByVal inNewModel As sSDModel, ByVal inPrevModel As cDetailedModel, ByVal inDetOpts As DetailingRunOpts) As cDetailedModel

        RunAsDLL(inNewModel, inPrevModel, inDetOpts)
        RunDetailing = cAppDet.DetModel
    End Function
    Public Function RunAsDLL(ByVal inNewModel As sSDModel, ByVal inPrevModel As cDetailedModel, ByVal inDetOpts As DetailingRunOpts) As FunctionResponse


        'this is the function that is called from the main function. It
        'essentially implements the whole cycle of:
        '   1. Initializing the Detailing Model
        '   2. Converting the SD Model into the Detailing Model
        '   3. Generating the Subcomponent submodels
        '   4. Detailing the model based on the model
        '   5. Synchronizing model and detailing with prior detailing version 

        'the repository is stored with commands available so that they can be selected
        Try
            ' The shared model is replaced before generation starts, so a run that throws leaves a
            ' partly built model in cAppDet.DetModel.
            cAppDet.DetModel = New cDetModelSAFE
            cAppDet.DetModel.Caption = "SAFE Detailing Model"
            cAppDet.DetModel.IDName = cAppDet.GenerateDetItemID(DetItemTypes.Model)
            cAppDet.DetModel.GenerateMainModelDirectly(inNewModel)
            cAppDet.DetModel.GenerateSubModels()
            ' The previous model and the options go to the detailer chosen by InitializeDetailer,
            ' so that call must come first to set cAppDet.Detailer.
            cAppDet.Detailer.StartDetailingProcess(inPrevModel, inDetOpts)

            Return FunctionResponse.OK
        Catch ex As Exception
            If ex.Message = "Resource Files Not Found." Then
                cApp.HandleException(ex, "mDetailing.MissingResources", "Resource Files Could not be opened." & _
                    " Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                    "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            Else
                cApp.HandleException(ex, "mDetailing.InitializeApplication", "Could not Initialize the Program. Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                            "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            End If
            Return FunctionResponse.NotOK
        End Try


    End Function
    ''' <summary>
    ''' The file form: the model file is read as the program reads it (GenerateDetailingModel of the
    ''' detailer InitializeDetailer picked) and detailed, synchronized with the previous detailing
    ''' when the activation names one (cDetailer.RunDetailingFromFile).
    ''' </summary>
    Public Function RunAsDLL(ByVal inNewFile As String) As FunctionResponse

        Try
            ' The file name is stored in the activation, which is where the detailer's file-based
            ' run reads the model file name from.
            cAppDet.DetActivation.GetFileNameModel = inNewFile
            Return cAppDet.Detailer.RunDetailingFromFile()
        Catch ex As Exception
            If ex.Message = "Resource Files Not Found." Then
                cApp.HandleException(ex, "mDetailing.MissingResources", "Resource Files Could not be opened." & _
                    " Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                    "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            Else
                cApp.HandleException(ex, "mDetailing.InitializeApplication", "Could not Initialize the Program. Detailer will Exit Now. If this Error occurs repeatedly, please contact " & _
                            "ZENLELIX for support", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Fatal)
            End If
            Return FunctionResponse.NotOK
        End Try

    End Function
    Public Function ShowDrawings() As Boolean
        cAppDet.Detailer.ShowDrawingsAsDLL()
    End Function
    ''' <summary>
    ''' Wraps everything in one root node, with the activation always written first. Settings, model
    ''' and drawings follow only when their flags are set. Errors writing the model or the drawings
    ''' are swallowed, so the root end node is still written. NotOK is returned only when the file
    ''' could not be opened.
    ''' </summary>
    Public Function SaveDetailing(ByVal inFile As String, ByVal inSaveSettings As Boolean, ByVal inSaveModel As Boolean, ByVal inSaveDrawings As Boolean) As FunctionResponse
        Dim lFileDetailing As cXMLFile
        Dim lStartLevel As Integer

        lFileDetailing = New cXMLFile(inFile, Microsoft.VisualBasic.OpenMode.Output)
        lStartLevel = 0

        If lFileDetailing.IsFileOpen Then
            With lFileDetailing
                .WriteHeaderLine("SAFEDetailer-" & Application.ProductVersion & " (" & _
                        Application.CompanyName & ")")
                lFileDetailing.WriteNodeStart("SAFEDetInformation", lStartLevel)
                cAppDet.DetActivation.WriteToXML(lFileDetailing, lStartLevel + 1)
                If inSaveSettings Then
                    ' Settings nest one level deeper than the activation, in this order: run
                    ' options, preference set values, view options, main preferences.
                    lFileDetailing.WriteNodeStart("DetSettings", lStartLevel + 1)
                    cAppDet.DetRunOptions.WriteToXML(lFileDetailing, lStartLevel + 2)
                    cAppDet.PrefSets.WriteValuesToXML(lFileDetailing, lStartLevel + 2)
                    cApp.ViewOptions.WriteToXML(lFileDetailing, lStartLevel + 2, True)
                    cAppDet.PrefMain.WriteToXML(lFileDetailing, lStartLevel + 2, "MainPrefOpts")
                    lFileDetailing.WriteNodeEnd("DetSettings", lStartLevel + 1)
                End If
                If inSaveModel Then
                    Try
                        cAppDet.DetModel.WriteToXML(lFileDetailing, lStartLevel + 1)
                    Catch lEx As Exception
                    End Try
                End If
                If inSaveDrawings Then
                    Try
                        cAppDet.Drawings.WriteToXML(lFileDetailing, lStartLevel + 1)
                    Catch lEx As Exception
                    End Try
                End If
                lFileDetailing.WriteNodeEnd("SAFEDetInformation", lStartLevel)
                lFileDetailing.CloseFile()
                Return FunctionResponse.OK
            End With
        Else
            Return FunctionResponse.NotOK
        End If

    End Function

    ''' <summary>
    ''' Builds a section of a slab cut along inXLine. The slab is wrapped in a temporary slab detail
    ''' object, which is asked for a section view without bars, and the resulting 2D view is
    ''' returned.
    ''' </summary>
    Public Function GetSlabSystemSectionView(ByVal inObj As sSDSlabObject, ByVal inXLine As sLine2D, _
            ByVal inViewDepth As Double, ByVal inSx As Double, ByVal inSY As Double, _
            ByVal inDx1 As Double, ByVal inDx2 As Double) As sView2D

        Dim lRebarObject As cDetObjSlabRC
        Dim lXline As sLine2D
        Dim lScale As Double
        Dim lSecBoundsPaper As sBounds2D
        Dim lSectionBoundsModel As mStructModels.sBounds3D
        Dim lSectionDetailView As cDetBaseView
        Dim lSectionView As sView2D
        Dim lLine As sLine3D
        Dim lRefPoint3D As New sPoint3D

        ' A new slab detail object is created on every call.
        lRebarObject = New cDetObjSlabRC("SLab1", MemberTypes.Slab)

        lRebarObject.SDSlabObject = inObj

        lXline = inXLine
        lScale = inSx
        ' The paper band runs from -36 to 36 about the line and is as long as the line. For
        ' example, a line of length 240 with inSx 2, inDx1 12 and inDx2 12 gives model bounds
        ' arguments -1, -38, -1, 264, 38, 100.
        With lXline
            'define a view in paper coordinates that matches a section XLIne


            lSecBoundsPaper = New sBounds2D(0, -36, lXline.Length, 36)
            ''allocate enough space so that labelling doesnt take place too often

            'define a view in paper coordinates that matches a cut at Xline


            lSectionBoundsModel = New sBounds3D(-1, lSecBoundsPaper.MinY - 1 * lScale, -1, _
                                                lXline.Length + inDx1 + inDx2, lSecBoundsPaper.MaxY + 1 * lScale, 100)

            'derived points need to be recomputed since xline has changed
            lXline = lXline.GetOffsetLine(lSecBoundsPaper.Near)

            ' After offsetting, inDx1 and inDx2 are applied to the line ends. The same amounts
            ' were added to the model bounds length above.
            lXline.ExpandShrink(inDx1, inDx2, False)

            lLine = New sLine3D(lXline)
            lSectionDetailView = New cDetBaseView("ID", "Section", MemberDetViewTypes.SectionNoBars, inSx, inSY, _
                        lSectionBoundsModel, lRebarObject, lLine, lRefPoint3D, "")


            ' GenerateNewView sets the view's paper bounds and margins, so View2D is read only
            ' after this call.
            lRebarObject.GenerateNewView(lSectionDetailView)

            lSectionView = lSectionDetailView.View2D

            'Generate new views will generate the right paper bounds and the addition of margins
            If lSectionView.GridSystems.Count > 0 Then lSectionView.GridSystems.GridSys(1).AddDimMargin = False
            ' Grid system 1 has its dimension margin turned off first. The entity list and bounds
            ' are then rebuilt, so the returned view reflects that change.
            lSectionView.UpdateEntitiesList()
            lSectionView.ComputeBounds()

            Return lSectionView

        End With

    End Function
End Class

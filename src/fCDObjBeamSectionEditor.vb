' Lets the user place, move, delete and edit the section cut lines of the detailed
' reinforced-concrete beams in a sub-model. The top viewer shows the beam elevation with its cut
' lines, and the bottom viewer shows the cross section at the selected line. On load, alive
' section base views of every master detailed object are cloned into working lists, and every
' later edit changes only those clones. OK copies the modified clones back into their objects by
' IDName, and Cancel drops them. Plan-to-model X conversions all rely on the elevation bounds, the
' myXSDx offset and the elevation scale, so RefreshBeamObject must run before any cut line is
' added, updated or edited.
Option Compare Text

Imports ZENLELIX.UnitConversion
Imports ZENLELIX.Windows.Forms

Public Class fCDObjBeamSectionEditor

    Private WithEvents myVEle As cGraphicViewerGDI
    Private WithEvents myVXS As cGraphicViewerGDI
    ''' <summary>
    ''' Captured when the form is constructed, before Form_Load replaces cApp.UndoList, so the
    ''' Closing handler can hand the main undo list back.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList

    Private myDetModel As cDetailedSubModel
    Private myDetObj As cDetailedObject
    Private myDetObjID As Integer
    ''' <summary>
    ''' Parallel arrays built by InitializeBeamList: slot k holds cloned section views for the
    ''' object at DetObjects index myTempObIDs(k), and k equals the combo index of that beam.
    ''' </summary>
    Private myTempBV() As cDetBaseViews
    Private myTempObIDs() As Integer
    Private myModelPlan As cGraphicModel
    Private myModelXS As cGraphicModel
    ''' <summary>
    ''' Bounds of the elevation copy in plan units. Its MinX is the origin that every conversion
    ''' between plan X and model X subtracts or adds back.
    ''' </summary>
    Private myEleBounds As sBounds2D

    Private myEleView As cDetBaseView
    ''' <summary>
    ''' Single holder placed in the cross-section model. UpdateSectionView swaps its View2D for each
    ''' newly generated section.
    ''' </summary>
    Private myXSView As New cGrView2D

    Private WithEvents myTimer1 As Timer
    ''' <summary>
    ''' myMouseDown and myMouseMove track a drag in the top viewer, so that a finished drag or a new
    ''' selection triggers UpdateSectionView.
    ''' </summary>
    Private myMouseDown As Boolean
    Private myMouseMove As Boolean
    ''' <summary>
    ''' Set while UpdateSectionView works, so a nested call caused by events raised during
    ''' regeneration is skipped.
    ''' </summary>
    Private myBusy As Boolean
    ''' <summary>
    ''' True while the beam list is filled in code, so cboBeamList_SelectedIndexChanged does not
    ''' reload a beam halfway through initialisation.
    ''' </summary>
    Private myCalledInternal As Boolean

    Private myXSDx As Double
    ''' <summary>
    ''' myXSDx, myXSY1 and myXSY2 come from GetXSLineParams. myY1 and myY2 are the plan Y extents
    ''' used for every cut line.
    ''' </summary>
    Private myXSY1 As Double
    Private myXSY2 As Double
    Private myY1 As Double
    Private myY2 As Double

#Region "Windows Form Designer generated code"
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider
    ''' <summary>
    ''' Stays Ignore unless load fails or OK or Cancel is clicked.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
#End Region

    ''' <summary>
    ''' True until loading finishes, so Resize does not refresh viewers that do not exist yet.
    ''' </summary>
    Private myInternal As Boolean = True

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Edits made here go to a fresh undo list, kept apart from the main application's list
        ' until Closing restores it.
        cApp.UndoList = New cOperations
        myInternal = True
        Me.Visible = False
        ' Anchored top-left only while the form is sized by hand, so changing Me.Width and
        ' Me.Height does not stretch the pictures. They get full anchoring afterwards.
        picTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        picXS.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        ' Form takes 90% of the primary working area; for example, a width of 1920 gives 1728.
        Me.Width = Screen.PrimaryScreen.WorkingArea.Width * 0.9
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height * 0.9
        picTop.Height = Me.Height * 0.6
        picTop.Width = Me.Width
        picXS.Width = Me.Width
        picXS.Left = 0
        picXS.Top = 24
        picTop.Height = Me.SplitContainer1.SplitterDistance
        picXS.Height = Me.Height - Me.SplitContainer1.SplitterDistance - 100
        FixToolBarTranspareantColor(tsMain)
        FixToolBarTranspareantColor(tsSection)
        cApp.ConfromFormToZENLELIXStandards(Me)

        picTop.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picXS.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' The form is shown and repainted with a wait cursor before the slow view generation, so
        ' the user sees it at once.
        Me.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()

        ' Any failure building the views is reported and the form closes. The cursor and status
        ' are still reset.
        Try
            SetStatusMessage("Generating Views")
            'Refresh Display
            InitializeDisplay()
            myVEle.ResetView(True)
            myVXS.ResetView(True)
        Catch ex As Exception
            cApp.HandleException(ex, "A", "Unable to Generate Views.", ExceptionActions.ShowMessageAndLog)
            myResponse = UserResponseTypes.Cancel
            Me.Close()
        End Try
        Me.Cursor = Cursors.Default
        SetStatusMessage("")
        ' From here on, Resize refreshes both viewers.
        myInternal = False
        SetSafeHelp(Me, HelpProvider1, 820)
    End Sub

    ''' <summary>
    ''' Cancel when loading failed or Cancel was clicked, OK after a successful write-back, and
    ''' otherwise Ignore.
    ''' </summary>
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myResponse
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because InitializeDisplay and InitializeBeamList read it
    ''' right away.
    ''' </summary>
    Public Property DetailedModel() As cDetailedSubModel
        Get
            DetailedModel = myDetModel
        End Get
        Set(ByVal Value As cDetailedSubModel)
            myDetModel = Value
        End Set
    End Property

    Public Function InitializeDisplay() As Boolean
        ' Hides beam section marks in the view options while the editor is open. The Closing
        ' handler turns them back on.
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString, False)
        cApp.SizingHandleRegen = True 'Rebuild sizing handles
        myVEle = New cGraphicViewerGDI(Me.picTop)
        myVXS = New cGraphicViewerGDI(Me.picXS)

        myModelPlan = New cGraphicModel()
        myModelXS = New cGraphicModel()

        With myVEle
            .GraphicModel = myModelPlan
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .SnapGrid = False
            .SetPaperGrid(12.0, 12.0, 5, 5)
        End With
        ' The cross-section viewer gets its model later, in RefreshBeamObject.
        With myVXS
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .SnapGrid = False
            .SetPaperGrid(12.0, 12.0, 5, 5)
            .SetMargins(0.1, 0.05, 0.25, 0.05)
        End With

        ' Setting SelectedIndex inside InitializeBeamList would otherwise fire the change handler.
        ' If no object qualifies, selecting index 0 in an empty combo throws, and Form_Load
        ' reports it and closes the form.
        myCalledInternal = True
        myDetObjID = 0
        InitializeBeamList()
        ' Starts with the first listed beam.
        myDetObj = myDetModel.DetObjects.Item(myTempObIDs(myDetObjID))
        RefreshBeamObject()
        myCalledInternal = False

        ' The timer is created disabled with a one-second interval. Its Tick runs only when a
        ' selection or drag has been flagged.
        myTimer1 = New Timer
        myTimer1.Interval = 1000
        myTimer1.Enabled = False
    End Function

    ''' <summary>
    ''' Makes two passes with the same filter (alive, master and detailed), so combo entries,
    ''' myTempBV slots and myTempObIDs slots share one index.
    ''' </summary>
    Private Function InitializeBeamList() As FunctionResponse
        Dim myS As String
        Dim i, ii, iObj, k As Integer
        Dim nOjs As Integer = myDetModel.DetObjects.Count
        Dim nBV As Integer
        Dim myDeObj As cDetailedObject
        Dim aBV As cDetBaseView
        Dim aBaseView As cDetBaseView

        cboBeamList.Items.Clear()

        For i = 0 To nOjs - 1
            If myDetModel.DetObjects.Item(i).Alive = True Then
                If myDetModel.DetObjects.Item(i).IsMaster = True And myDetModel.DetObjects.Item(i).IsDetailed = True Then
                    myS = myDetModel.DetObjects.Item(i).Caption
                    cboBeamList.Items.Add(myS)
                    ii += 1
                End If
            End If
        Next
        cboBeamList.SelectedIndex = myDetObjID

        ' ReDim(ii) gives ii+1 slots, one more than the number of qualifying objects; with 3
        ' beams, slots 0 to 3 exist and slot 3 stays Nothing. miOK_Click loops only to
        ' GetUpperBound-1 for this reason.
        ReDim myTempBV(ii)
        ReDim myTempObIDs(ii)

        ' Starts at -1 so the first match lands in slot 0.
        ii = -1
        For i = 0 To nOjs - 1
            If myDetModel.DetObjects.Item(i).Alive = True Then
                If myDetModel.DetObjects.Item(i).IsMaster = True And myDetModel.DetObjects.Item(i).IsDetailed = True Then
                    ii += 1
                    myTempBV(ii) = New cDetBaseViews
                    myTempObIDs(ii) = i
                    myDeObj = myDetModel.DetObjects.Item(i)
                    For iObj = 0 To myDeObj.BaseViews.Count - 1
                        aBaseView = myDeObj.BaseViews.Item(iObj)
                        If myDeObj.BaseViews.Item(iObj).Alive = True Then
                            If aBaseView.ViewType = MemberDetViewTypes.Section Then
                                ' Works on a clone so the object's own view stays unchanged until
                                ' OK. IsModified is cleared so that only views the user actually
                                ' changes get written back.
                                aBV = CType(aBaseView.Clone(), cDetBaseView)
                                aBV.IsModified = False
                                myTempBV(ii).Add(aBV, "")
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Rebuilds the top viewer for myDetObj. The elevation copy becomes GrObjects index 0, and
    ''' AddSectionLines appends cut lines after it. Later code relies on this order when it treats
    ''' index 0 as the elevation.
    ''' </summary>
    Private Function RefreshBeamObject() As FunctionResponse
        Dim i, ibm As Integer
        Dim myGroup As String = myDetObj.Caption & ":" & "Elevation"
        Dim aBeamRC As cDetObjBeamRC
        Dim myBeamEle2D As cGrView2D
        Dim aBeamXS As cDetObjBeamRC
        Dim myBaseView As cDetBaseView
        Dim myID As String
        Dim nAnno As Integer

        myModelPlan.GrObjects.Clear()
        myModelPlan.SelectedObjects.Clear()
        SetStatusMessage("Refreshing Elevation View...")
        Me.Cursor = Cursors.WaitCursor


        ' myDetObj must be a cDetObjBeamRC, or this cast throws.
        aBeamRC = CType(myDetObj, cDetObjBeamRC)
        aBeamRC.GetXSLineParams(myXSDx, myXSY1, myXSY2)

        'Find Elevaiton View
        For i = 0 To myDetObj.BaseViews.Count - 1
            If myDetObj.BaseViews.Item(i).ViewType = MemberDetViewTypes.Elevation Then
                myEleView = myDetObj.BaseViews.Item(i)
                myID = myEleView.IDName
                myBeamEle2D = myDetObj.GetNewViewCopy(myID, myGroup)
                myBeamEle2D.ComputeBounds()
                myBeamEle2D.AssignViewPropsFromViewOpts()
                With myBeamEle2D.View2D
                    nAnno = .Annotations.Count
                    ' Annotations are walked from 1 to Count. Items that are not section cuts fail
                    ' the cast and are skipped, so myY1 and myY2 end up from the last section cut
                    ' found. With none found, they keep their previous values.
                    For ibm = 1 To nAnno
                        Dim myXS As sSectionCut2D
                        Try
                            myXS = CType(.Annotations.Items(ibm), sSectionCut2D)
                            myY1 = myXS.CLine.Pt1.Y
                            myY2 = myXS.CLine.Pt2.Y
                        Catch ex As Exception
                        End Try
                    Next
                End With
                myBeamEle2D.Moveable = False
                myBeamEle2D.Selectable = False
                myEleBounds = myBeamEle2D.View2D.Bounds
                ' ProjectedBounds lets the viewer fit the elevation.
                myModelPlan.ProjectedBounds = myEleBounds
                myModelPlan.GrObjects.Add(myBeamEle2D, "")
                Exit For
            End If
        Next

        AddSectionLines()

        'Set Picking Tolerance
        cApp.Tol.MousePickModel = (myModelPlan.ProjectedBounds.AverageSize / 200)

        With myVXS
            .GraphicModel = myModelXS
            .ShowGrid = False
            .AutoPanOff = True
            .AllowSelect = False
        End With

        myModelXS.GrObjects.Add(myXSView, "") 'With current cut
        ' More than one object means at least one cut line exists, so the first cut line (index 1)
        ' is selected and its section is shown.
        If myModelPlan.GrObjects.Count > 1 Then
            myModelPlan.AddToSlection(1) 'just slection
            UpdateSectionView()
        End If

        myVEle.ResetView(True)
        myVEle.RefreshDisplay()
        Me.Cursor = Cursors.Default
        SetStatusMessage("")

    End Function


    ''' <summary>
    ''' Draws one section-line symbol per alive section clone of the current beam. Each line spans
    ''' myY1 to myY2 in plan, and its X comes from the clone's model view line.
    ''' </summary>
    Private Function AddSectionLines() As Boolean

        Dim myStart As Integer = 0
        Dim mTBV As Integer = myTempBV(myDetObjID).Count - 1
        Dim i, o As Integer
        Dim myV3Ds As sLine3D
        Dim myV2Ds As New sLines2D(0)
        Dim myLine2D As sLine2D
        Dim myCutLineGr As cGRSymSectionLine
        Dim myLayerID As String
        Dim myAnno2D As New sAnnotations2D(0)
        Dim myCutLine2D As sSectionCut2D
        Dim mSX, mSY As Double
        Dim aBaseView As cDetBaseView

        For i = myStart To mTBV

            aBaseView = myTempBV(myDetObjID).Item(i)
            With aBaseView
                If .ViewType = MemberDetViewTypes.Section And .Alive = True Then
                    myV3Ds = .ViewLine
                    myLine2D = New sLine2D(myV3Ds.Pt1.X, myY1, myV3Ds.Pt2.X, myY2)
                    myV2Ds.Add(myLine2D)
                    myCutLine2D = New sSectionCut2D(aBaseView.Caption, DetModelTypes.BeamsRC, myTempBV(myDetObjID).Item(i).IDName, myLine2D)
                    ' The depth comes from the view's ViewBounds.MaxZ. The symbol receives it
                    ' together with ScaleX as its scale factor.
                    myCutLine2D.ViewDepth = .ViewBounds.MaxZ
                    myAnno2D.Add(myCutLine2D)
                    mSX = myEleView.ScaleX
                    mSY = myEleView.ScaleY
                    ' Converts the view line X into plan coordinates: subtract MinX, add myXSDx, divide
                    ' by ScaleX. With X = 3000, MinX = 100, myXSDx = 50 and ScaleX = 50 the line
                    ' sits at 59.
                    myLine2D.Move(-myEleBounds.MinX, 0)
                    myLine2D.Move(myXSDx, 0)
                    myLine2D.Scale(1 / mSX, 1)

                    'Create Cut Line GrObjects
                    myLayerID = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(CType(aBaseView.IDTag, Integer))
                    myCutLineGr = New cGRSymSectionLine(myLayerID, myCutLine2D.MembTag, myLine2D.Pt1, myLine2D.Pt2, myCutLine2D.ViewDepth, mSX, 0, 0)
                    myCutLineGr.Moveable = False
                    myCutLineGr.SizingDirection = SizingDirectionTypes.AlongX
                    ' The Tag holds the clone's IDName. UpdateSectionView, DeleteSection and
                    ' miSectProp_Click use it to find the clone again through GetBaseView.
                    myCutLineGr.IDName = aBaseView.IDName
                    myCutLineGr.Tag = aBaseView.IDName
                    myCutLineGr.ScaleFactor = mSX
                    myModelPlan.GrObjects.Add(myCutLineGr, "")

                End If
            End With
        Next
    End Function

    ''' <summary>
    ''' Creates a new section clone for the current beam and its cut-line symbol, then selects it
    ''' and shows its section. The inDir argument is not read.
    ''' </summary>
    Private Function AddSection(ByVal inDir As String) As FunctionResponse
        Dim myLineGr As cGrEntLine
        Dim myName As String
        Dim myViewName As String
        Dim mySX As Double = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleXsX
        Dim mySY As Double = mySX
        Dim mMX As Double = myY1
        Dim mMY As Double = myY2
        Dim myV3Ds As sLine3D
        Dim myLine2D As sLine2D
        Dim myCutLineGr As cGRSymSectionLine
        Dim myOffset As Double
        Dim mSE As Integer
        Dim myAllSec() As String
        Dim myEBV As sPoint3D
        Dim myV As sBounds3D
        Dim myR1 As Double
        Dim myR2 As Double
        Dim aBaseView As cDetBaseView

        ' Y extents and view bounds are copied from the first existing clone. If there is none,
        ' the exception is swallowed, so myR1 and myR2 stay 0 and myV keeps its default value.
        Try
            With myTempBV(myDetObjID).Item(0)
                myV3Ds = .ViewLine
                myR1 = myV3Ds.Pt1.Y
                myR2 = myV3Ds.Pt2.Y
                myV = .ViewBounds
            End With
        Catch ex As Exception
        End Try
        ' Section number is count+1, with dead clones included in the count. It becomes the IDTag
        ' and feeds the caption.
        mSE = myTempBV(myDetObjID).Count + 1
        myAllSec = myTempBV(myDetObjID)(MemberDetViewTypes.Section)
        ' Model X where the new cut is placed; for example, Width 120, mSE 3 and ScaleX 50 give
        ' 50*(12+40) = 2600.
        myOffset = myEleView.ScaleX * (myEleBounds.Width / 10 + myEleBounds.Width / mSE)
        myV3Ds = New sLine3D(myOffset, myR1, 0, myOffset, myR2, 0)
        myName = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionCaption(mSE, myAllSec)
        myViewName = myDetObj.Caption & ":" & myName
        aBaseView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), myViewName, MemberDetViewTypes.Section, mySX, mySY, _
                                      myV, myDetObj, myV3Ds, myEBV, "")
        aBaseView.IDTag = mSE.ToString
        ' Flagged as modified so OK appends it to the object, since no existing view has its
        ' IDName.
        aBaseView.IsModified = True
        myTempBV(myDetObjID).Add(aBaseView, "")
        ' Converts to plan. X becomes (2600-100+50)/50 = 51 with MinX 100 and myXSDx 50, and Y
        ' becomes y - MinY/ScaleY.
        myLine2D = New sLine2D(myOffset, myY1, myOffset, myY2)
        myLine2D.Scale(1, myEleView.ScaleY)
        myLine2D.Move(-myEleBounds.MinX, -myEleBounds.MinY)
        myLine2D.Move(myXSDx, 0)
        myLine2D.Scale(1 / myEleView.ScaleX, 1 / myEleView.ScaleY)

        ' The symbol label drops the section prefix from the caption.
        myName = myName.Replace(cAppDet.PrefMain.Memb.BeamRC.DefScales.SectPrefix, "")
        myCutLineGr = New cGRSymSectionLine(myName, 2, myLine2D.Pt1, myLine2D.Pt2, 0, 1, 0, 0)
        myCutLineGr.SizingDirection = SizingDirectionTypes.AlongX
        myCutLineGr.ScaleFactor = myEleView.ScaleX
        myCutLineGr.Moveable = False
        myCutLineGr.IDName = aBaseView.IDName
        myCutLineGr.Tag = aBaseView.IDName
        myModelPlan.GrObjects.Add(myCutLineGr, "")

        ' The new line is the last GrObject, so its index is passed explicitly. UpdateSectionView
        ' then does not depend on the selection.
        myModelPlan.ClearSelection()
        myModelPlan.AddToSlection(myModelPlan.GrObjects.Count - 1)
        myVEle.RefreshDisplay()
        UpdateSectionView(myModelPlan.GrObjects.Count - 1)


    End Function

    ''' <summary>
    ''' Regenerates the cross section for a cut line. It reverses the AddSectionLines conversion
    ''' back to model X; plan X 59 gives 59*50+100-50 = 3000. It then rebuilds the clone's view and
    ''' shows it in the bottom viewer.
    ''' </summary>
    Private Function UpdateSectionView(Optional ByVal inSectIndex As Integer = 0) As Boolean
        Dim myGrObj As cGraphicObject
        Dim myCLineGr As cGrEntLine
        Dim myLine2D As sLine2D
        Dim myTag As String
        Dim myBView As cDetBaseView
        Dim myv1 As String
        Dim mySX As Double
        Dim mySY As Double

        'Retrieve the baseview from myTempBV

        'Check selected Objects
        If myModelPlan.SelectedObjects.Count > 0 Or inSectIndex > 0 Then
            SetStatusMessage("Updating Section View...")
            Me.Cursor = Cursors.WaitCursor
            If myBusy = False Then
                Me.Cursor = Cursors.WaitCursor
                myBusy = True

                If inSectIndex > 0 Then
                    myGrObj = myModelPlan.GrObjects(inSectIndex)
                Else
                    myGrObj = myModelPlan.SelectedObjects()(0)
                End If
                myCLineGr = CType(myGrObj, cGrEntLine)
                myLine2D = myCLineGr.Line
                mySX = myEleView.ScaleX
                mySY = myEleView.ScaleY
                myLine2D.Scale(mySX, mySY)
                myLine2D.Move(myEleBounds.MinX, myEleBounds.MinY)
                myLine2D.Move(-myXSDx, 0)


                'Find Corresponding xsView and create an end view of the beam
                myTag = myCLineGr.Tag

                ' The search uses the symbol's Tag. If no clone matches, the bottom viewer is
                ' cleared.
                myBView = myTempBV(myDetObjID).GetBaseView(myTag, True)
                If Not myBView Is Nothing Then
                    With myBView.ViewLine
                        ' Only the position along the beam changes; the clone keeps its own model
                        ' Y extents.
                        myLine2D.Pt1.Y = .Pt1.Y
                        myLine2D.Pt2.Y = .Pt2.Y
                    End With

                    myBView.ViewLine = New sLine3D(myLine2D)
                    ' Marking the clone modified makes OK write the moved line back.
                    myBView.IsModified = True
                    ' The section is displayed and labelled only when generation succeeds. On
                    ' failure, the labels keep their previous text.
                    If myDetObj.GenerateNewView(myBView) = FunctionResponse.OK Then
                        myBView.FinalizeView2D()
                        With myBView.View2D
                            .AssignDrawPropertiesFromViewOpts()
                            .AssignTextPropertiesFromViewOpts()
                        End With
                        myXSView.IsCurrent = True
                        myXSView.View2D = myBView.View2D
                        myXSView.ComputeBounds()

                        myVXS.GraphicModel = myModelXS
                        myVXS.ResetView(True)
                        myVXS.RefreshDisplay()
                        ' Shown distance adds myXSDx to the model X; 3000 is shown as 3050 in work
                        ' units.
                        myv1 = cApp.WorkUnits.ConvertUnitAndFormatNumber(myLine2D.Pt1.X + myXSDx, DataTypes.Length)
                        lblCap.Text = myBView.Caption
                        lblCords.Text = "( Distance=" & myv1 & " ) "

                    End If
                Else
                    lblCap.Text = "<No Section Line is Selected>"
                    lblCords.Text = ""
                    myVXS.GraphicModel = Nothing
                    myVXS.ResetView(True)
                End If
                myBusy = False
                Me.Cursor = Cursors.Default
            End If
        Else
            lblCap.Text = "<No Section Line is Selected>"
            lblCords.Text = ""
            myVXS.GraphicModel = Nothing
            myVXS.ResetView(True)
        End If


        Me.Cursor = Cursors.Default
        SetStatusMessage("")

    End Function

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Both viewers refit to their new sizes. Errors, for example before the viewers exist, are
        ' ignored.
        Try
            Me.Refresh()
            myVXS.ResetView(True)
            myVEle.ResetView(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub myTimer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTimer1.Tick

        ' Acts only when a selection or drag has been flagged since the last update.
        If myMouseMove = True Then
            UpdateSectionView()
            System.GC.Collect()
            myMouseMove = False
        End If
    End Sub

    Private Sub cboBeamList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBeamList.SelectedIndexChanged
        Dim myID As String
        If myCalledInternal = True Then Exit Sub
        myID = cboBeamList.Text
        ' Picks the object by caption but the working slot by index. The two agree because both
        ' come from the same filtered order, provided captions are unique.
        myDetObj = CType(myDetModel.DetObjects.FindByCaption(myID), cDetailedObject)
        myDetObjID = cboBeamList.SelectedIndex
        RefreshBeamObject()
    End Sub

    Private Sub miRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miRefresh.Click
        UpdateSectionView()
        myVXS.ResetView(True)
    End Sub

    Private Sub miZoomWin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomWin.Click
        myVEle.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miRestoreFullView.Click
        myVEle.ResetView(True)
    End Sub

    Private Sub miZoomPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomPrevious.Click
        myVEle.ZoomPrevious()
    End Sub

    Private Sub miZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomIn.Click
        myVEle.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myVEle.ZoomOut(0.1)
    End Sub

    Private Sub miPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miPan.Click
        myVEle.DrawMode = GrViewerModes.MovePan
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        myVEle.OnKeyDown(sender, e)
    End Sub

    Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        myVEle.OnKeyPress(sender, e)
    End Sub

    Private Sub Form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Delete removes the selected cut line instead of being passed to the viewer. All other
        ' keys go to the elevation viewer.
        Select Case e.KeyCode
            Case Keys.Delete
                DeleteSection()
            Case Else
                myVEle.OnKeyUp(sender, e)
        End Select

    End Sub

    ''' <summary>
    ''' Writes the working clones back. Each modified clone replaces the object's base view with the
    ''' same IDName, compared without case under Option Compare Text, or is appended if no such view
    ''' exists.
    ''' </summary>
    Private Sub miOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOK.Click

        Dim aDetObj As cDetailedObject
        Dim aBV As cDetBaseView
        Dim mTS As Integer
        Dim i, ii, ip, ioID As Integer
        Dim iBV As Integer
        Dim MTBV As Integer
        Dim membBVIndex As Integer
        Dim aBaseView As cDetBaseView
        Dim ModBV As Integer
        Dim iBV1 As Integer

        myTimer1.Enabled = False
        ' The upper bound equals the number of beams, because of the extra slot from
        ' InitializeBeamList, so the loop stops just before that slot.
        mTS = myTempBV.GetUpperBound(0)

        For i = 0 To mTS - 1
            If myTempBV(i) Is Nothing Then Continue For
            ioID = myTempObIDs(i)
            aDetObj = myDetModel.DetObjects.Item(ioID)

            MTBV = myTempBV(i).Count - 1
            ' Captured before any append, so the search and the flag loop below cover only views
            ' that existed before; appended clones were already marked modified.
            membBVIndex = aDetObj.BaseViews.Count - 1
            ModBV = 0
            For iBV = 0 To MTBV
                If myTempBV(i).Item(iBV).IsModified = True Then
                    ip = -1
                    ModBV += 1
                    For iBV1 = 0 To membBVIndex
                        If aDetObj.BaseViews.Item(iBV1).IDName = myTempBV(i).Item(iBV).IDName Then
                            ip = iBV1
                            Exit For
                        End If
                    Next

                    If ip > -1 Then
                        aDetObj.BaseViews.SetBaseView(ip, myTempBV(i).Item(iBV))
                    Else
                        aDetObj.BaseViews.Add(myTempBV(i).Item(iBV), "")
                    End If
                End If
            Next

            ' When anything changed, every elevation and section view in that range is flagged and
            ' the object resets its views for updating.
            If ModBV > 0 Then
                For ii = 0 To membBVIndex
                    aBaseView = aDetObj.BaseViews.Item(ii)
                    If aBaseView.ViewType = MemberDetViewTypes.Elevation Or aBaseView.ViewType = MemberDetViewTypes.Section Then aBaseView.IsModified = True
                Next
                aDetObj.ResetBaseViewsForUpdating()
            End If
        Next
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Discards the working clones; the objects were never changed.
    ''' </summary>
    Private Sub miCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub miZoomWinX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomWinX.Click
        myVXS.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullViewX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miRestoreFullViewX.Click
        myVXS.ResetView(True)
    End Sub

    Private Sub miZoomPreviousX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomPreviousX.Click
        myVXS.ZoomPrevious()
    End Sub

    Private Sub miZoomInX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomInX.Click
        myVXS.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOutX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomOutX.Click
        myVXS.ZoomOut(0.1)
    End Sub

    Private Sub miPanX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miPanX.Click
        myVXS.DrawMode = GrViewerModes.MovePan
    End Sub

    Private Sub miCutXs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCutXs.Click
        ' Adds a new cut line to the current beam.
        AddSection("X")
    End Sub



    Private Sub miDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDelete.Click
        DeleteSection()
    End Sub

    Private Sub miSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miSelect.Click
        SetSelectByPointer()
    End Sub

    Private Sub SetSelectByPointer()
        picTop.Cursor = Cursors.Default
        miSelect.Checked = True
        myVEle.DrawMode = GrViewerModes.SelectGen
    End Sub

    ''' <summary>
    ''' Deletes only the first selected cut line. The symbol and its clone are marked dead, so
    ''' AddSectionLines skips the clone when the beam is reloaded.
    ''' </summary>
    Private Sub DeleteSection()

        Dim nSel As Integer = myModelPlan.SelectedObjects.Count
        Dim myTT As String
        Dim aCL As cGRSymSectionLine
        Dim GrObject As cGraphicObject
        Dim myID As String
        Dim aBaseView As cDetBaseView

        If nSel > 0 Then
            GrObject = myModelPlan.SelectedObjects()(0)
            aCL = CType(GrObject, cGRSymSectionLine)
            aCL.Alive = False
            myTT = CType(aCL.Tag, String)

            ' Errors, such as no clone matching the tag, are swallowed, and the symbol stays
            ' marked dead.
            Try
                aBaseView = myTempBV(myDetObjID).GetBaseView(myTT, True)
                aBaseView.Alive = False
                myModelPlan.ClearSelection()
                UpdateSectionView()
            Catch ex As Exception
            End Try
            myVEle.RefreshDisplay()

        End If
    End Sub

    Private Sub myVEle_ObjectsSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects) Handles myVEle.ObjectsSelected
        ' Flags a pending update for MouseUp or the timer.
        myMouseMove = True
    End Sub

    ''' <summary>
    ''' Runs for OK, Cancel and load failure alike, restoring the section-mark option and the main
    ''' undo list.
    ''' </summary>
    Private Sub frmBeamSectionEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString, True)
        If Not myTimer1 Is Nothing Then myTimer1.Enabled = False
        cApp.UndoList = myMainUndoList
    End Sub

    Private Sub frmBeamSectionEditor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub fCDObjBeamSectionEditor_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Skipped during Form_Load; errors are ignored.
            If myInternal = False Then
                myVEle.RefreshDisplay()
                myVXS.RefreshDisplay()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub picTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseDown
        myMouseDown = True
    End Sub



    Private Sub picTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseMove
        If myMouseDown = True Then myMouseMove = True
    End Sub

    Private Sub picTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseUp
        ' True in every mode except pan, because ZoomWindow already differs from MovePan. In pan
        ' mode nothing runs and myMouseDown stays set.
        If myVEle.DrawMode <> GrViewerModes.MovePan Or myVEle.DrawMode = GrViewerModes.ZoomWindow Then
            If myMouseMove = True Then
                UpdateSectionView()
                myMouseMove = False
            Else
                UpdateSectionView()
            End If
            myMouseDown = False
        End If
    End Sub
    ''' <summary>
    ''' The strip is refreshed at once so the message appears before long synchronous work begins.
    ''' </summary>
    Private Sub SetStatusMessage(ByVal inMsg As String)

        stbLabel1.Text = inMsg
        StatusStrip1.Refresh()

    End Sub

    ''' <summary>
    ''' Opens the properties dialog on the clone behind the first selected cut line. On OK it stores
    ''' the returned view under the same tag and converts its X to plan, as AddSectionLines does,
    ''' while keeping the symbol's plan Y. It then scales the depth by 1/ScaleX, redraws and
    ''' regenerates the section.
    ''' </summary>
    Private Sub miSectProp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miSectProp.Click
        Dim aSectionLineProp As fCDSectionLineProps = New fCDSectionLineProps
        Dim nSel As Integer = myModelPlan.SelectedObjects.Count
        Dim GrObject As cGraphicObject
        Dim aCL As cGRSymSectionLine
        Dim bM As cDetBaseView
        Dim myL As sLine2D
        Dim bL As sLine2D
        Dim myTT As String

        If nSel > 0 Then
            GrObject = myModelPlan.SelectedObjects()(0)
            aCL = CType(GrObject, cGRSymSectionLine)
            myL = aCL.Line
            myTT = CType(aCL.Tag, String)
            Try
                bM = myTempBV(myDetObjID).GetBaseView(myTT, True)
                aSectionLineProp.BaseView = bM
                aSectionLineProp.IsForBeam = True
                aSectionLineProp.ShowDialog()
                Me.Refresh()
                If aSectionLineProp.UserResponse = UserResponseTypes.OK Then
                    bM = aSectionLineProp.BaseView
                    myTempBV(myDetObjID).SetBaseView(myTT, bM, True)
                    bL = bM.ViewLine.ToLine2D
                    Dim mSX As Double = myEleView.ScaleX
                    Dim mSY As Double = myEleView.ScaleY

                    bL.Move(-myEleBounds.MinX, 0)
                    bL.Move(myXSDx, 0)
                    bL.Scale(1 / mSX, 1)

                    bL.Pt1.Y = myL.Pt1.Y
                    bL.Pt2.Y = myL.Pt2.Y

                    aCL.SetViewdepth(bM.ViewDepth / mSX)
                    aCL.SetCutLine(bL)
                    myVEle.RefreshDisplay()
                    UpdateSectionView()
                End If
            Catch ex As Exception
                cApp.HandleException(ex, "A", "Unable to Show/Modify Section Line Properties.", ExceptionActions.ShowMessageAndLog)
            End Try
        End If
        ' The dialog is disposed even when nothing is selected.
        aSectionLineProp.Dispose()
    End Sub
End Class

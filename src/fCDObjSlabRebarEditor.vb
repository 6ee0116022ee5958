' Runs an editor window that lists the alive objects of a detailed-object collection, draws the
' chosen slab's rebar plan in an upper viewer and one detailed region (strip) of it in a lower
' viewer. Load swaps in a separate undo list, builds both viewers and models, fills the slab and
' snap lists and draws the first alive slab; closing puts the main undo list and the changed view
' options back. Picking the slab in the plan or a region in the region combo redraws the lower
' view, and the strip buttons switch the listed regions between layers A and B. The myInternal
' flag keeps combo and resize handlers idle while the form sets controls itself. Option Compare
' Text makes every = test on strings here, such as units and captions, ignore case.
Option Compare Text


Public Class fCDObjSlabRebarEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while the form fills or sizes controls itself; the slab list, region combo and resize
    ''' handlers return without work while it is set, and it starts True so nothing reacts before
    ''' Load finishes.
    ''' </summary>
    Private myInternal As Boolean = True
    ''' <summary>
    ''' Upper viewer, drawn on picTop; its ObjectsSelected event drives the lower view.
    ''' </summary>
    Private WithEvents myVPlan As cGraphicViewerGDI
    ''' <summary>
    ''' Lower viewer on picXS, showing the region held in myDR and its rebar extents.
    ''' </summary>
    Private WithEvents myVReg As cGraphicViewerGDI
    ''' <summary>
    ''' Read when the form is created, before Load replaces cApp.UndoList, so FormClosing can put
    ''' this list back.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList
    ''' <summary>
    ''' Slab currently drawn in the plan; replaced whenever another entry of cboSlabList is chosen.
    ''' </summary>
    Private myDetObj As cDetObjectSlab
    Private myDetObjID As Integer   'Just for accont and updating the slabPlist combo
    Private myTempBV As cDetBaseViews
    Private myDetObjs As cDetailedObjects
    ''' <summary>
    ''' Built by InitializeSlabList: entry k is the myDetObjs index of the k-th alive object, so
    ''' with object 0 dead and objects 1 and 2 alive the entries are 1 and 2.
    ''' </summary>
    Private myTempObIDs() As Integer    'Carries the real IDs of slabs
    Private myModelPlan As cGraphicModel
    Private myModelDR As cGraphicModel
    Private myPlanBounds As sBounds2D
    Private myEleView As cDetBaseView
    Private myXSView As New cGrView2D
    ''' <summary>
    ''' Region last shown in the lower view; miAstProfile reads it and does nothing while it is
    ''' Nothing.
    ''' </summary>
    Private myDR As cDetRegionSlab
    Private myBusy As Boolean
    ''' <summary>
    ''' Stays Ignore unless OK or Cancel is clicked, so closing by the window box or after a failed
    ''' Load reports Ignore.
    ''' </summary>
    Private myUserResponse As UserResponseTypes = UserResponseTypes.Ignore
    Private myFirstRun As Boolean
    ''' <summary>
    ''' The three show flags are pushed into cApp view options on every slab refresh; the strip
    ''' buttons keep myShowX and myShowY opposite.
    ''' </summary>
    Private myShowX As Boolean = True
    Private myShowY As Boolean = False
    Private myShowAng As Boolean = False
    ''' <summary>
    ''' Snap distance in inches; metric entries are divided by 25.4, and the viewer grid gets it
    ''' divided by the slab scale.
    ''' </summary>
    Private mySnapDist As Double = 6
    Private myCurrentStripLayer As RebarStripLayerTypes = RebarStripLayerTypes.StripA
    ''' <summary>
    ''' Region list behind ToolStripComboBox1; combo item i matches entry i + 1 of this list, whose
    ''' Tag holds the region ID.
    ''' </summary>
    Private myCurRegList As sSelectableList
    ''' <summary>
    ''' Stays "US" unless the unit preference can be read; only "Metric" changes snap entries and
    ''' table units.
    ''' </summary>
    Private myUnits As String = "US"
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider

#Region " Form Events "
    ''' <summary>
    ''' This undoes SetRebarCallOptsForEditing for slabs and mats. Other member types are left as
    ''' they are. The beam section marks hidden in InitializeDisplayMultiObj show again.
    ''' </summary>
    Private Sub frmRCDSlabPlanEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs before the Nothing test so the main undo list comes back even when Load failed
        ' before a slab was chosen.
        cApp.UndoList = myMainUndoList
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString(), True)
        If myDetObj Is Nothing Then Exit Sub
        Select Case myDetObj.MemberType
            Case MemberTypes.Slab
                cAppDet.PrefMain.Memb.Slab.ReSetRebarCallOpts()
            Case MemberTypes.Mat
                cAppDet.PrefMain.Memb.Slab.ReSetRebarCallOpts()
        End Select
    End Sub
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Paired with FormClosing: while the form is open cApp.UndoList points at this fresh list.
        cApp.UndoList = New cOperations
        Me.Visible = False
        ' Keeps Resize from calling ResetView on viewers that only exist once
        ' InitializeDisplayMultiObj has run.
        myInternal = True
        ' Anchors are narrowed while the form is sized so the picture boxes do not stretch with
        ' it, then widened again further down so they follow later resizes.
        picTop.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        picXS.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        ' 90 % of the primary screen's working area, e.g. 1920 × 1040 gives 1728 × 936.
        Me.Width = CInt(Screen.PrimaryScreen.WorkingArea.Width * 0.9)
        Me.Height = CInt(Screen.PrimaryScreen.WorkingArea.Height * 0.9)
        Me.CenterToScreen()
        picTop.Height = CInt(Me.Height * 0.6)
        picTop.Width = Me.Width
        picXS.Width = Me.Width
        picXS.Left = 0
        picXS.Top = 24
        picTop.Height = SplitContainer1.SplitterDistance
        ' Lower box fills what is left below the splitter, less 100 pixels.
        picXS.Height = Me.Height - SplitContainer1.SplitterDistance - 100
        modGeneral.FixToolBarTranspareantColor(ToolStrip1)
        modGeneral.FixToolBarTranspareantColor(ToolStrip2)
        cApp.ConfromFormToZENLELIXStandards(Me)
        picTop.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picXS.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        Try
            ' If the preference cannot be read the exception is dropped and US units are used.
            myUnits = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits).ToString()
        Catch ex As Exception
            'Do nothing
        End Try
        ' Any failure while building the views is shown to the user and the form closes, leaving
        ' UserResponse as Ignore.
        Try
            Me.Cursor = Cursors.Default
            SetStatusMessage("Generating Views")
            InitializeDisplayMultiObj()
            myVPlan.ResetView(True)
            myVReg.ResetView(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
        Me.Cursor = Cursors.Default
        SetStatusMessage("")
        mDetHelp.SetSafeHelp(Me, Me.HelpProvider1, HelpTopicIDs.ZenleLixSAP_FormCallRebarEditorBeam)
        myInternal = False
    End Sub
    Private Sub frmRCDSlabPlanEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Views are refit only after Load is done; any error while refitting is ignored.
            If myInternal = False Then
                myVPlan.ResetView(True)
                myVReg.ResetView(True)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region " Initialization Code "
    ''' <summary>
    ''' OK or Cancel from the menu, otherwise Ignore; callers read it after the form closes.
    ''' </summary>
    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myUserResponse
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the slab shown now, which after the user changes slabs may differ from
    ''' the one that was set.
    ''' </summary>
    Public Property DetailedObject() As cDetailedObject
        Get
            Return myDetObj
        End Get
        Set(ByVal Value As cDetailedObject)
            myDetObj = CType(Value, cDetObjectSlab)
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads; InitializeSlabList indexes it and the slab combo looks
    ''' captions up in it.
    ''' </summary>
    Public Property DetailedObjects() As cDetailedObjects
        Get
            Return myDetObjs
        End Get
        Set(ByVal Value As cDetailedObjects)
            myDetObjs = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: viewers and models first, then view options, slab list and first slab, then
    ''' snap entries, and only then RefreshSlabObject, which needs all of these. The beam section
    ''' marks hidden here show again in FormClosing.
    ''' </summary>
    Public Function InitializeDisplayMultiObj() As Boolean
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString(), False)
        cApp.SizingHandleRegen = True
        myVPlan = New cGraphicViewerGDI(Me.picTop)
        myVReg = New cGraphicViewerGDI(Me.picXS)
        myModelPlan = New cGraphicModel
        myModelDR = New cGraphicModel
        With myVPlan
            .GraphicModel = myModelPlan
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .DrawConstraint = GrDrawContraintTypes.FullAuto
        End With
        With myVReg
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .DrawConstraint = GrDrawContraintTypes.FullAuto
            .SetMargins(0.1, 0.05, 0.2, 0.05)
        End With
        cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsA.ToString(), myShowX)
        cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsB.ToString(), myShowY)
        cApp.SetViewOptionVisible(RCDetViewItems.DetRegionAng.ToString(), myShowAng)
        ' Stops cboSlabList_SelectedIndexChanged from reloading while the list is filled.
        myInternal = True
        ' Index 0 selects the first alive object in the list.
        myDetObjID = 0
        InitializeSlabList()
        ' This replaces any object given through DetailedObject with the first alive object, the
        ' one the list shows first.
        myDetObj = CType(myDetObjs(myTempObIDs(myDetObjID)), cDetObjectSlab)
        Select Case myUnits
            Case "Metric"
                cboSnapL.Items.AddRange(New String() {"25 mm", "50 mm", "75 mm", "100 mm", "150 mm", "200 mm", "250 mm", "300 mm"})
                ' Setting SelectedIndex raises cboSnapL_SelectedIndexChanged, which does not check
                ' myInternal, so it already parses this entry and sets the lower grid; the
                ' assignment below gives the same value.
                cboSnapL.SelectedIndex = 3
                mySnapDist = 100 / 25.4 '3.9 in
            Case Else
                cboSnapL.Items.AddRange(New String() {"1 in", "2 in", "3 in", "4 in", "6 in", "9 in", "12 in"})
                cboSnapL.SelectedIndex = 2
                mySnapDist = 3
        End Select
        RefreshSlabObject()

        myInternal = False
    End Function


    ''' <summary>
    ''' Two passes apply the same Alive test, so list position k and myTempObIDs(k) always refer to
    ''' the same object. With no alive object the combo stays empty, setting SelectedIndex to 0
    ''' throws ArgumentOutOfRangeException, and Load's Catch shows it and closes the form.
    ''' </summary>
    Private Function InitializeSlabList() As FunctionResponse
        Dim numObs As Integer = myDetObjs.Count
        Dim i As Integer
        Dim objCounter As Integer
        Dim DetObjBaseName As String
        Dim dim1 As Integer
        cboSlabList.Items.Clear()
        For i = 0 To numObs - 1
            If myDetObjs(i).Alive Then
                DetObjBaseName = myDetObjs(i).Caption()
                cboSlabList.Items.Add(DetObjBaseName)
                objCounter = objCounter + 1
            End If
        Next
        cboSlabList.SelectedIndex = myDetObjID
        ReDim myTempObIDs(objCounter)
        dim1 = -1
        ' Second pass records the collection index of each alive object in list order.
        For i = 0 To numObs - 1
            If myDetObjs(i).Alive Then
                dim1 = dim1 + 1
                myTempObIDs(dim1) = i
            End If
        Next
    End Function
    ''' <summary>
    ''' Clears the plan model and its selection, re-applies the show flags, sets the rebar call
    ''' options for editing before generating so the plan is built with them, then adds the slab as
    ''' the plan's only graphic object. If generation does not return OK the plan stays empty and
    ''' the region combo keeps its previous entries.
    ''' </summary>
    Private Function RefreshSlabObject() As Boolean
        Dim detObjName As String = myDetObj.Caption & ":Plan"
        myModelPlan.GrObjects.Clear()
        myModelPlan.SelectedObjects().Clear()
        myModelPlan.ClearSelection()
        Me.Cursor = Cursors.WaitCursor
        SetStatusMessage("Refreshing Plan View...")

        cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsA.ToString(), myShowX)
        cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsB.ToString(), myShowY)
        cApp.SetViewOptionVisible(RCDetViewItems.DetRegionAng.ToString(), myShowAng)
        Select Case myDetObj.MemberType
            Case MemberTypes.Slab
                cAppDet.PrefMain.Memb.Slab.SetRebarCallOptsForEditing()
            Case MemberTypes.Mat
                cAppDet.PrefMain.Memb.Slab.SetRebarCallOptsForEditing()
        End Select

        If myDetObj.GenerateRebarPlanForEditing() = FunctionResponse.OK Then
            myModelPlan.GrObjects.Add(myDetObj, "")
            With myVPlan
                .GraphicModel = myModelPlan
                .ShowGrid = False
                .ResetView(True)
            End With
            ' Regions of the current strip layer only; myCurRegList is kept so a combo index can
            ' be mapped back to a region ID.
            myCurRegList = myDetObj.GetDetRegionList(False, myCurrentStripLayer)
            Me.ToolStripComboBox1.Items.Clear()
            Me.ToolStripComboBox1.Items.AddRange(myCurRegList.Values(True))
        End If
        ' After a reload the buttons show the current strip layer checked.
        miStripX.Checked = (myCurrentStripLayer = RebarStripLayerTypes.StripA)
        miStripY.Checked = Not miStripX.Checked
        myVPlan.ResetView(True)
        myVPlan.RefreshDisplay()
        Me.Cursor = Cursors.Default
        SetStatusMessage("")

    End Function
    ''' <summary>
    ''' StatusStrip1.Refresh paints the text at once, since the slow work that follows runs on the
    ''' UI thread without pumping messages.
    ''' </summary>
    Private Sub SetStatusMessage(ByVal inMsg As String)
        stbLabel1.Text = inMsg
        StatusStrip1.Refresh()
    End Sub
    ''' <summary>
    ''' Only the first selected object is used; the plan model holds only the slab, so the cast
    ''' holds. The slab's CurrentDetRegion is generated and shown with its rebar extents, then the
    ''' region combo is synced to it.
    ''' </summary>
    Private Sub myVPlan_ObjectsSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects) Handles myVPlan.ObjectsSelected
        If SelList.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            SetStatusMessage("Refreshing Strip/Segment View...")
            Dim DetReg As cDetRegionSlab
            Dim detObj As cDetObjectSlab = CType(SelList(0), cDetObjectSlab)
            DetReg = detObj.CurrentDetRegion
            If DetReg IsNot Nothing Then
                DetReg.GenerateView()
                Me.lblCap.Text = DetReg.Caption
                myModelDR.GrObjects.Clear()
                myModelDR.GrObjects.Add(DetReg, "")
                Dim gr As cGraphicEntities = DetReg.RebarExtents
                Dim i As Integer
                For i = 0 To gr.Count - 1
                    myModelDR.GrObjects.Add(gr(i), "")
                Next
                ' Paper-space grid step: e.g. a 3 in snap with ScaleX 12 gives 0.25.
                Dim gridDist As Double = mySnapDist / cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
                With myVReg
                    .GraphicModel = myModelDR
                    .ShowGrid = False
                    .SnapGrid = True
                    .SetMargins(0.1, 0.05, 0.2, 0.05)
                    .SetPaperGrid(gridDist, gridDist, 5, 5)
                    .TextBox = txtXS
                    .ComboBox1 = cboPicBox
                    .ResetView(True)
                End With
                myDR = DetReg
                ' Set while selecting the combo entry so ToolStripComboBox1_SelectedIndexChanged
                ' does not regenerate the same region again.
                myInternal = True
                For i = 0 To ToolStripComboBox1.Items.Count - 1
                    ' Case-insensitive because of Option Compare Text; the first matching caption
                    ' is taken.
                    If ToolStripComboBox1.Items(i).ToString = myDR.Caption Then
                        ToolStripComboBox1.SelectedIndex = i
                        Exit For
                    End If
                Next
                myInternal = False
            End If
            Me.Cursor = Cursors.Default
            SetStatusMessage("")
        End If
    End Sub
    ''' <summary>
    ''' Builds a six-column table of the top and bottom steel-area profiles of myDR and shows it in
    ''' a modal grid dialog; any exception is swallowed, so a failure shows nothing.
    ''' </summary>
    Private Sub miAstProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miAstProfile.Click
        'Get Slab
        'Get last select region
        'if selected Make table and show
        Try
            If (Not myDR Is Nothing) Then
                Dim Nrows As Integer
                Dim NCols As Integer
                Dim Ncol As Integer
                Dim Npt As Integer
                Dim I As Integer
                Dim ITab(,) As String

                Dim LenFac As Double = 1
                Dim AstFac As Double = 1
                Dim LenDec As Integer = 1
                Dim AstDec As Integer = 1
                Dim LUnit As String = " (in)"
                Dim AstUnit As String = " (in^2)"


                ' Standard factors: 0.0254 m per inch and 6.4516 cm² per in², so 0.31 in² shows as
                ' 2.0 cm².
                If myUnits = "Metric" Then
                    LenDec = 3
                    AstDec = 1
                    LenFac = 0.0254
                    AstFac = 6.4516
                    LUnit = " (m)"
                    AstUnit = " (cm^2)"
                End If

                Dim Ftr As New fCDGenDataGridEditor

                Dim J As Integer
                Dim DRObj As cDetRegionSlab = myDR
                ' Refreshed before TopProf and BotProf are read.
                DRObj.DetailedRegion.UpdateProvidedProfile()
                Dim Ltop As sSDAstProfile
                Dim LBot As sSDAstProfile
                Ltop = DRObj.DetailedRegion.TopProf
                LBot = DRObj.DetailedRegion.BotProf

                I = Ltop.Points.GetUpperBound(0)
                J = LBot.Points.GetUpperBound(0)

                NCols = 6
                ReDim ITab(I + J + 2, NCols)
                Nrows = 1
                ITab(Nrows, 1) = "Top"
                For Npt = 1 To I
                    Nrows += 1
                    Ncol = Npt
                    Dim Req, Prov, Area As Double
                    ' Req and Prov are rounded first so the Difference column equals the
                    ' difference of the values shown.
                    Req = System.Math.Round(Ltop.Points(Ncol).Req * AstFac, AstDec)
                    Prov = System.Math.Round(Ltop.Points(Ncol).Prov * AstFac, AstDec)
                    Area = (Prov - Req)

                    ITab(Nrows, 1) = System.Math.Round(Ltop.Points(Ncol).Dist * LenFac, LenDec).ToString
                    ITab(Nrows, 2) = System.Math.Round(Ltop.Points(Ncol).Min * AstFac, AstDec).ToString
                    ITab(Nrows, 3) = Req.ToString
                    ITab(Nrows, 4) = Prov.ToString
                    ITab(Nrows, 5) = Area.ToString
                    ' The test uses the unrounded Req. With Req 2.0 and Prov 2.5 the percentage is
                    ' 25.0; if Req rounds to 0 the division gives infinity or NaN, neither is
                    ' below 900, so "-" is written, as for any result of 900 % or more.
                    If Ltop.Points(Ncol).Req > 0 Then
                        Dim Diff As Double = Math.Round((Prov - Req) * 100 / Req, 1)
                        If Diff < 900 Then
                            ITab(Nrows, 6) = Diff.ToString
                        Else
                            ITab(Nrows, 6) = "-"
                        End If
                    Else
                        ITab(Nrows, 6) = "-"
                    End If
                Next
                Nrows += 1
                ITab(Nrows, 1) = "Bottom"
                For Npt = 1 To J
                    Nrows += 1
                    Ncol = Npt
                    Dim Req, Prov, Area As Double
                    Req = System.Math.Round(LBot.Points(Ncol).Req * AstFac, AstDec)
                    Prov = System.Math.Round(LBot.Points(Ncol).Prov * AstFac, AstDec)
                    Area = (Prov - Req)

                    ITab(Nrows, 1) = System.Math.Round(LBot.Points(Ncol).Dist * LenFac, LenDec).ToString
                    ITab(Nrows, 2) = System.Math.Round(LBot.Points(Ncol).Min * AstFac, AstDec).ToString
                    ITab(Nrows, 3) = Req.ToString
                    ITab(Nrows, 4) = Prov.ToString
                    ITab(Nrows, 5) = Area.ToString
                    ' Same rules as the top rows.
                    If LBot.Points(Ncol).Req > 0 Then
                        Dim Diff As Double = Math.Round((Prov - Req) * 100 / Req, 1)
                        If Diff < 900 Then
                            ITab(Nrows, 6) = Diff.ToString
                        Else
                            ITab(Nrows, 6) = "-"
                        End If
                    Else
                        ITab(Nrows, 6) = "-"
                    End If
                Next
                With Ftr
                    ' Grid size matches the upper bounds of ITab.
                    .InitializeGrid(I + J + 2, NCols)

                    .SetColumnCaps(New String() {"Distance" & LUnit, "Min. Ast" & AstUnit, "Req. Ast" & AstUnit, "Prov. Ast" & AstUnit, "Difference" & AstUnit, "Diff. %"})
                    .SetColWidths(New Integer() {75, 75, 75, 75, 75, 60})
                    .flxMain.ColumnHeadersHeight = 36
                    .Text = "Strip Reinforcement: " & myDR.Caption
                    .GridData = ITab
                    .MainFileName = cAppDet.SafeModelFileName
                    .HelpTopicID = HelpTopicIDs.ZenleLixSAP_FormCallRebarEditorBeamOptions
                    ' Modal; the dialog is disposed as soon as it closes.
                    .ShowDialog()
                    .Dispose()
                End With

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the plan selection and empties the lower view before loading the slab picked by
    ''' caption; the strip layer stays as it was, and RefreshSlabObject reloads the region combo.
    ''' </summary>
    Private Sub cboSlabList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSlabList.SelectedIndexChanged
        If myInternal = False Then
            myModelPlan.SelectedObjects().Clear()
            myModelPlan.ClearSelection()
            Try
                myModelDR.GrObjects.Clear()
                myVReg.ResetView(True)
            Catch ex As Exception
            End Try
            Dim detObjBaseName As String = cboSlabList.Text
            myDetObj = CType(myDetObjs.FindByCaption(detObjBaseName), cDetObjectSlab)
            ' Kept as the list position; myTempObIDs maps it to the collection index.
            myDetObjID = cboSlabList.SelectedIndex
            RefreshSlabObject()
        End If

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        Try
            ' Repainting first lets the picture boxes take their new sizes before both views
            ' refit.
            Me.Refresh()
            myVReg.ResetView(True)
            myVPlan.ResetView(True)
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region " Top Menus and Tool Bars "
    Private Sub miOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOK.Click
        ' The response is set before Close, which runs FormClosing and restores the undo list and
        ' options in both cases.
        Me.myUserResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub miCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCancel.Click
        Me.myUserResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub miSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSelect.Click

    End Sub

#Region "Plan Toolbar"
    Private Sub miRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRefresh.Click
        myVPlan.ResetView(True)
    End Sub

    Private Sub miZoomWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomWin.Click
        myVPlan.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRestoreFullView.Click
        myVPlan.ResetView(True)
    End Sub

    Private Sub miZoomPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomPrevious.Click
        myVPlan.ZoomPrevious()
    End Sub

    Private Sub miZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomIn.Click
        myVPlan.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myVPlan.ZoomOut(0.1)
    End Sub

    Private Sub miPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPan.Click
        myVPlan.DrawMode = GrViewerModes.MovePan
    End Sub

    Private Sub miStripX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miStripX.Click
        ' Acts only when the button is not yet checked, so clicking the checked layer does
        ' nothing. Switches to layer A, flips the strip view options, reloads the region combo and
        ' clears its selection; SelectedIndex -1 is ignored by the combo handler. The plan is only
        ' repainted, and the lower view keeps its last region.
        If miStripX.Checked = False Then
            miStripX.Checked = True
            myShowX = True
            miStripY.Checked = False
            myShowY = False
            myCurrentStripLayer = RebarStripLayerTypes.StripA
            cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsA.ToString(), myShowX)
            cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsB.ToString(), myShowY)
            myCurRegList = myDetObj.GetDetRegionList(False, myCurrentStripLayer)
            Me.ToolStripComboBox1.Items.Clear()
            Me.ToolStripComboBox1.Items.AddRange(myCurRegList.Values(True))
            Try
                Me.ToolStripComboBox1.SelectedIndex = -1
                Me.ToolStripComboBox1.Text = ""
            Catch ex As Exception
                'do nothing
            End Try
            RefreshPlanView()
        End If
    End Sub
    Private Sub miStripY_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miStripY.Click
        ' Mirror of miStripX_Click for layer B.
        If miStripY.Checked = False Then
            miStripY.Checked = True
            myShowY = True
            miStripX.Checked = False
            myShowX = False
            myCurrentStripLayer = RebarStripLayerTypes.StripB
            cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsA.ToString(), myShowX)
            cApp.SetViewOptionVisible(RCDetViewItems.RebarStripsB.ToString(), myShowY)
            myCurRegList = myDetObj.GetDetRegionList(False, myCurrentStripLayer)
            Me.ToolStripComboBox1.Items.Clear()
            Me.ToolStripComboBox1.Items.AddRange(myCurRegList.Values(True))
            Try
                Me.ToolStripComboBox1.SelectedIndex = -1
                Me.ToolStripComboBox1.Text = ""
            Catch ex As Exception
                'do nothing
            End Try
            RefreshPlanView()
        End If
    End Sub

#End Region
#Region "Xsn Tboolbar"
    Private Sub miZoomWinX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miZoomWinX.Click
        myVReg.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullViewX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miRestoreFullViewX.Click
        myVReg.ResetView(True)
    End Sub

    Private Sub miZoomPreviousX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miZoomPreviousX.Click
        myVReg.ZoomPrevious()
    End Sub

    Private Sub miZoomInX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miZoomInX.Click
        myVReg.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOutX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miZoomOutX.Click
        myVReg.ZoomOut(0.1)
    End Sub

    Private Sub miPanX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles miPanX.Click
        myVReg.DrawMode = GrViewerModes.MovePan
    End Sub
    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' Negative indexes, raised when the combo is cleared, are skipped.
        If myInternal = False AndAlso Me.ToolStripComboBox1.SelectedIndex >= 0 Then
            ' The list is 1-based: combo item 0 is entry 1, and its Tag is the region ID.
            Dim regID As Integer = CInt(myCurRegList(Me.ToolStripComboBox1.SelectedIndex + 1).Tag)
            myDetObj.SetDetRegion(regID)
            Dim DR As cDetRegionSlab = myDetObj.CurrentDetRegion
            If DR IsNot Nothing Then
                DR.GenerateView()
                Me.lblCap.Text = DR.Caption
                myModelDR.GrObjects.Clear()
                myModelDR.GrObjects.Add(DR, "")
                Dim gr As cGraphicEntities = DR.RebarExtents
                Dim i As Integer
                For i = 0 To gr.Count - 1
                    myModelDR.GrObjects.Add(gr(i), "")
                Next

                ' Unlike the plan selection handler, margins and paper grid are not set again
                ' here; the earlier ones stay.
                With myVReg
                    .GraphicModel = myModelDR
                    .ShowGrid = False
                    .SnapGrid = True
                    .TextBox = txtXS
                    .ComboBox1 = cboPicBox
                    .ResetView(True)
                End With

                myDR = DR
                ' The plan is repainted without regenerating it.
                RefreshPlanView()
            End If
        End If
    End Sub
#End Region
#End Region
    ''' <summary>
    ''' Runs even while myInternal is set. The number is taken up to one character before the unit,
    ''' dropping the space: "150 mm" gives "150", then 150 / 25.4 ≈ 5.91 in; "12 in" gives 12.
    ''' IndexOf is a method call, so Option Compare Text does not affect it.
    ''' </summary>
    Private Sub cboSnapL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSnapL.SelectedIndexChanged
        Dim dist As String = cboSnapL.Text
        If dist.IndexOf("mm") > 0 Then
            Dim indx As Integer = dist.IndexOf("mm")
            mySnapDist = CDbl(dist.Substring(0, indx - 1)) / 25.4
        Else
            Dim indx As Integer = dist.IndexOf("in")
            mySnapDist = CDbl(dist.Substring(0, indx - 1))
        End If
        ' Same conversion as in the plan selection handler.
        Dim GridDist As Double = mySnapDist / cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        myVReg.SetPaperGrid(GridDist, GridDist, 5, 5)

    End Sub
    ''' <summary>
    ''' Repaint only; RefreshSlabObject is the path that regenerates the plan.
    ''' </summary>
    Private Function RefreshPlanView() As FunctionResponse
        myVPlan.RefreshDisplay()
    End Function

End Class

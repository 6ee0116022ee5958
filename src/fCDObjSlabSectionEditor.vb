' Lets the user place, move, delete and edit section cut lines on slab detailed objects, showing a
' barless plan of one slab above and a live preview of the selected cut below. Loading swaps in a
' fresh application undo list. InitializeDisplayMultiObj then builds both viewers and clones the
' live section base views of every live object into per-object working collections in myTempBV.
' RefreshSlabObject draws the current slab's plan with one section symbol per live cut; each
' symbol finds its working view through its Tag, and each preview in UpdateSectionView writes the
' symbol's line back into that view in model units. OK copies modified working views into the
' objects and flags plan-type views for regeneration, Cancel closes without copying, and closing
' restores the undo list and slab section marks.
Option Compare Text

''' <summary>
''' Form that allows setting of section cuts for a cDetSubModelSlab Detailed Object
''' </summary>
''' <remarks></remarks>
Public Class fCDObjSlabSectionEditor

    ''' <summary>
    ''' Read by the caller through UserResponse. It stays Ignore when the form is closed without OK
    ''' or Cancel, and OK also leaves it Ignore when no working view was modified.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True until Load finishes and again while the display is rebuilt, so the resize and slab-list
    ''' handlers skip their work while controls and viewers are still being set up.
    ''' </summary>
    Private myInternal As Boolean = True
    ''' <summary>
    ''' Plan viewer drawing into picTop, with the section preview viewer below drawing into picXS.
    ''' Both are created in InitializeDisplayMultiObj, so handlers that run earlier meet Nothing.
    ''' </summary>
    Private WithEvents myVPlan As cGraphicViewerGDI
    Private WithEvents myVXS As cGraphicViewerGDI
    ''' <summary>
    ''' Captured when the form object is constructed, before Form_Load replaces cApp.UndoList, so
    ''' the Closing handler can put the application's own list back.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList
    ''' <summary>
    ''' Last draw button picked. It stays Nothing until a draw tool is used, and DrawEnded reads its
    ''' Name to decide what the drawn path becomes.
    ''' </summary>
    Private myDrawTool As ToolStripButton
    ''' <summary>
    ''' Parallel to myTempBV and to the entries of cboList: position n holds the index in myDetObjs
    ''' of the nth live object. Both arrays get one more slot than there are live objects.
    ''' </summary>
    Private myTempObIDs() As Integer
    Private myDetObjs As cDetailedObjects
    Private myDetObj As cDetObjectSlab
    ''' <summary>
    ''' Per-object working copies of section base views. Edits touch only these until OK copies the
    ''' modified ones back.
    ''' </summary>
    Private myTempBV() As cDetBaseViews
    Private myCurrBV As cDetBaseView
    Private myModelPlan As cGraphicModel
    Private myModelXS As cGraphicModel
    Private myDetObjID As Integer
    ''' <summary>
    ''' Bounds of the current plan in model units, read before the plan view is finalized. Section
    ''' symbols store their lines relative to MinX and MinY, divided by the plan scale.
    ''' </summary>
    Private myPlanBounds As sBounds2D
    Private myModelBounds As sBounds2D
    Private myPlanViewBounds As sBounds2D
    ''' <summary>
    ''' Barless plan of the current slab. Its ScaleX and ScaleY convert between plan and model
    ''' coordinates.
    ''' </summary>
    Private myPlanBaseView As cDetBaseView
    ''' <summary>
    ''' Single preview object kept in myModelXS. Each preview replaces its View2D instead of adding
    ''' a new object.
    ''' </summary>
    Private myXSView As New cGrView2D
    ''' <summary>
    ''' Set while UpdateSectionView regenerates a preview, so a nested call returns at once.
    ''' </summary>
    Private myBusy As Boolean
    ''' <summary>
    ''' Track a press and a drag in picTop. ObjectsSelected also sets myMouseMove.
    ''' </summary>
    Private myMouseDown, myMouseMove As Boolean
    Friend WithEvents hlpMain As System.Windows.Forms.HelpProvider


    ''' <summary>
    ''' Handle the form closing event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSlabSectionEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'show part sectioning symbols in views.
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkSlab.ToString, True)
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Operations done in the editor go to this fresh list, and the Closing handler restores
        ' the saved one.
        cApp.UndoList = New cOperations

        myInternal = True
        ' The form stays hidden while it is sized to 90% of the primary screen's working area.
        Me.Visible = False
        ' The picture boxes are anchored top-left only while their sizes are set by hand, so the
        ' form's own resize does not stretch them. Afterwards they are anchored to all four sides
        ' so they follow later resizes.
        picTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        picXS.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        'Using new Multi Object Section line Model
        Me.Width = Screen.PrimaryScreen.WorkingArea.Width * 0.9
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height * 0.9

        picTop.Width = Me.Width
        picXS.Width = Me.Width
        picXS.Left = 0
        picXS.Top = 24
        ' The plan box takes the splitter distance as its height, and the preview takes the form
        ' height less that distance and 100. Example: a 900-high form with a splitter at 400 gives
        ' picTop 400 and picXS 400.
        picTop.Height = SplitContainer1.SplitterDistance
        picXS.Height = Me.Height - SplitContainer1.SplitterDistance - 100

        FixToolBarTranspareantColor(tsMain)
        FixToolBarTranspareantColor(tsSection)

        cApp.ConfromFormToZENLELIXStandards(Me)
        picTop.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picXS.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Shown and refreshed before the views are built, so the wait cursor and status text are
        ' visible during generation.
        Me.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()

        ' Any failure while building the views is caught, so the cursor and status are still reset
        ' and the form opens with whatever was drawn.
        Try
            SetStatusMessage("Generating Views")
            InitializeDisplayMultiObj()
            myVPlan.ResetView(True)
            myVXS.ResetView(True)
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
        SetStatusMessage("")
        SetSafeHelp(Me, HelpProvider1, 821) 'topic
        ' Only from here on do resize and slab-list changes refresh the views.
        myInternal = False
    End Sub

    Private Sub frmSlabSectionEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Both viewers refit to the new size. During Load this is skipped, and failures are
            ' caught.
            If Not myInternal Then
                myVPlan.ResetView(True)
                myVXS.ResetView(True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Read by the caller after the form closes: OK when at least one working view was written
    ''' back, Cancel from the Cancel command, otherwise Ignore.
    ''' </summary>
    Public ReadOnly Property UserResponse As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    ''' <summary>
    ''' Collection whose live objects are listed and edited. It must be set before Load, because
    ''' InitializeDisplayMultiObj reads it.
    ''' </summary>
    Public Property DetailedObjects As cDetailedObjects
        Get
            Return myDetObjs
        End Get
        Set(ByVal value As cDetailedObjects)
            myDetObjs = value
        End Set
    End Property

    ''' <summary>
    ''' Builds both viewers and graphic models, fills the slab list and shows the first live object.
    ''' myDetObjs must hold at least one live object, since list entry 0 is used unconditionally.
    ''' </summary>
    Public Function InitializeDisplayMultiObj() As Boolean
        ' The plan's own slab section marks are hidden while the editor is open, as its section lines
        ' stand for them. Both closing handlers show them again.
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkSlab.ToString, False)
        cApp.SizingHandleRegen = True
        myVPlan = New cGraphicViewerGDI(picTop)
        myVXS = New cGraphicViewerGDI(picXS)
        myModelPlan = New cGraphicModel
        myModelXS = New cGraphicModel

        ' Only the plan viewer gets its model here. The preview viewer's model is assigned in
        ' UpdateSectionView each time a preview is drawn, and set to Nothing when none is.
        With myVPlan
            .GraphicModel = myModelPlan
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .DrawConstraint = GrDrawContraintTypes.FullAuto
        End With
        With myVXS
            .ShowGrid = False
            .AutoPanOff = True
            .ShowSelObjectCords = False
            .DrawConstraint = GrDrawContraintTypes.FullAuto

            .SetMargins(0.1, 0.05, 0.15, 0.05)
        End With

        ' Set because assigning the list's SelectedIndex fires cboList_SelectedIndexChanged, which
        ' must not switch objects during initialization.
        myInternal = True

        ' 0 is a position in the list of live objects, not an index in myDetObjs.
        myDetObjID = 0

        InitializeSlabList()
        ' myTempObIDs maps the first list entry, myDetObjID 0, to its index in myDetObjs.
        myDetObj = myDetObjs.Item(myTempObIDs(myDetObjID))
        RefreshSlabObject()
        myInternal = False
    End Function

    ''' <summary>
    ''' Initialize and set up for the slab list
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitializeSlabList() As FunctionResponse
        'First Get a list of slab Objects
        Dim count As Integer = myDetObjs.Count

        ' Lists live objects only, so list positions match the slots of myTempObIDs and myTempBV
        ' filled below. Example: with objects 0 and 2 alive and 1 dead, the list holds two
        ' captions and the first two entries of myTempObIDs are 0 and 2.
        cboList.Items.Clear()
        'Now populate the List with Members
        Dim id, idb As Integer
        Dim st As String

        Dim c As Integer = 0
        For id = 0 To count - 1
            If myDetObjs.Item(id).Alive Then
                st = myDetObjs.Item(id).Caption
                cboList.Items.Add(st)
                c += 1
            End If
        Next id

        cboList.SelectedIndex = myDetObjID

        ' Sized to c, giving c + 1 slots. The last slot of each stays empty, and miOK's loop skips
        ' it by stopping one below the upper bound.
        ReDim myTempBV(c)
        ReDim myTempObIDs(c)
        ' Restarts at -1 so the first live object lands in slot 0.
        c = -1


        'Initialize temp Base view and temp Obejcts Arrays

        Dim ob As cDetailedObject
        For id = 0 To count - 1
            If myDetObjs.Item(id).Alive Then
                c += 1
                myTempBV(c) = New cDetBaseViews
                myTempObIDs(c) = id
                ob = myDetObjs.Item(id)
                Dim aTempBV As cDetBaseView
                For idb = 0 To ob.BaseViews.Count - 1
                    Dim bv As cDetBaseView = ob.BaseViews.Item(idb)
                    If ob.BaseViews.Item(idb).Alive Then
                        ' The type change is made on the object's own base view before cloning, so
                        ' it remains after Cancel too. Only Section views are cloned.
                        If bv.ViewType = MemberDetViewTypes.SectionNoBars Then bv.ViewType = MemberDetViewTypes.Section
                        If bv.ViewType = MemberDetViewTypes.Section Then
                            aTempBV = bv.Clone
                            ' Clones start unmodified, so miOK writes back only views that were
                            ' edited or previewed.
                            aTempBV.IsModified = False
                            myTempBV(c).Add(aTempBV, "")
                        End If
                    End If
                Next idb
            End If
        Next id

    End Function

    ''' <summary>
    ''' Shows the plan of the current slab without bars, with its section lines on it, and
    ''' previews the first line.
    ''' </summary>
    Private Function RefreshSlabObject() As FunctionResponse
        ' The plan uses the slab's default X scale on both axes.
        Dim aScale As Double = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        Dim aRefLine As sLine3D
        Dim aRefPoint As sPoint3D
        Dim aPlan As New cGrView2D

        ' The plan and every section symbol are rebuilt from the working views, so edits held in
        ' myTempBV for this object reappear after switching back to it.
        myModelPlan.GrObjects.Clear()
        myModelPlan.ClearSelection()
        SetStatusMessage("Refreshing Plan View...")
        Me.Cursor = Cursors.WaitCursor

        myPlanBaseView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), myDetObj.Caption & ":Plan", _
                                          MemberDetViewTypes.PlanNoBars, aScale, aScale, New sBounds3D(0, 0, 0, 0, 0, 0), _
                                          myDetObj, aRefLine, aRefPoint)
        ' If plan generation fails, the plan model stays empty and no section symbols are added or
        ' selected.
        If myDetObj.GenerateNewView(myPlanBaseView) = FunctionResponse.OK Then
            ' The plan bounds are read in model units before FinalizeView2D divides the view by
            ' ScaleX and moves its lower-left corner to the origin. AddSectionLines,
            ' UpdateSectionView and DrawXSLine map between model and plan with them.
            Dim aView As sView2D = myPlanBaseView.View2D
            aView.ComputeBounds()
            myPlanBounds = aView.Bounds
            myPlanBaseView.FinalizeView2D()
            aPlan.IsCurrent = True
            aPlan.View2D = myPlanBaseView.View2D
            aPlan.View2D.AssignDrawPropertiesFromViewOpts()
            aPlan.View2D.AssignTextPropertiesFromViewOpts()
            aPlan.ComputeBounds()
            ' Only section lines can be picked or dragged in the plan.
            aPlan.Moveable = False
            aPlan.Selectable = False
            myModelPlan.ProjectedBounds = aPlan.View2D.Bounds
            myModelPlan.GrObjects.Add(aPlan, "")
            AddSectionLines()
            ' Pick tolerance is 1/200 of the plan's average size: an average size of 400 gives 2.
            cApp.Tol.MousePickModel = (myModelPlan.ProjectedBounds.AverageSize / 200)
        End If

        ' The preview model always holds just the shared myXSView.
        myModelXS.GrObjects.Clear()
        myModelXS.GrObjects.Add(myXSView, "")
        myVPlan.GraphicModel = myModelPlan
        myVPlan.ResetView(True)
        ' Index 0 is the plan, so more than one object means at least one section line.
        If myModelPlan.GrObjects.Count > 1 Then
            ' Index 1 is the first section symbol added, so opening or switching objects previews
            ' the first live cut.
            myModelPlan.AddToSlection(1)
            UpdateSectionView()
        End If
        myVPlan.RefreshDisplay()
        Me.Cursor = Cursors.Default
        SetStatusMessage("")
    End Function

    ''' <summary>
    ''' Add Section Lines for the current detailed object output
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddSectionLines() As Boolean
        Dim atBV As cDetBaseView
        Dim b, i As Integer
        Dim g As Boolean
        Dim vType As MemberDetViewTypes
        Dim sectName As String
        Dim sectCount As Integer
        Dim myLine As sLine2D
        Dim cline As cGRSymSectionLine
        Dim nCut As sSectionCut2D
        ' Highest index in the current object's working views. Dead views are skipped below but
        ' still counted, so indexes match the collection.
        b = myTempBV(myDetObjID).Count - 1
        'need to keep these lines seperate from the model.  It does not operate
        'well in a multi objecct environment
        Dim pLine As New sLines2D(0)
        Dim pCuts As New sAnnotations2D(0)


        For i = 0 To b
            atBV = myTempBV(myDetObjID).Item(i)
            g = atBV.Alive

            vType = atBV.ViewType

            Select Case atBV.ViewType
                Case MemberDetViewTypes.Section, MemberDetViewTypes.SectionNoBars
                    If atBV.Alive Then
                        myLine = New sLine2D( _
                            atBV.ViewLine.Pt1.X, _
                            atBV.ViewLine.Pt1.Y, _
                            atBV.ViewLine.Pt2.X, _
                            atBV.ViewLine.Pt2.Y)
                        pLine.Add(myLine)

                        nCut = New sSectionCut2D(atBV.Caption, DetModelTypes.Slabs, myTempBV(myDetObjID).Item(i).IDName, myLine)
                        ' The cut's depth is taken from the top Z bound of the view.
                        nCut.ViewDepth = atBV.ViewBounds.MaxZ
                        pCuts.Add(nCut)
                        Dim scaleX As Double = myPlanBaseView.ScaleX
                        Dim scaleY As Double = myPlanBaseView.ScaleY
                        ' Model to plan: subtract the plan's MinX and MinY, then divide by the
                        ' plan scale. Example: MinX 120, scale 48 and model X 360 give plan X 5.
                        myLine.Move(-myPlanBounds.MinX, -myPlanBounds.MinY)
                        myLine.Scale(1 / scaleX, 1 / scaleY)
                        ' The label comes from IDTag, the number given when the cut was created,
                        ' so labels keep their numbers after other cuts are deleted. IDTag must
                        ' hold an integer for CInt.
                        sectCount = CInt(atBV.IDTag)

                        sectName = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionName(sectCount)
                        cline = New cGRSymSectionLine(sectName, 1, myLine.Pt1, myLine.Pt2, nCut.ViewDepth, scaleX, myPlanBounds.MinX, myPlanBounds.MinY)
                        ' Tag carries the working view's IDName, which UpdateSectionView,
                        ' DeleteSection and miSectProps use to find the view again.
                        cline.IDName = atBV.IDName
                        cline.Tag = atBV.IDName
                        cline.SizingDirection = SizingDirectionTypes.AlongXY
                        cline.ScaleFactor = scaleX
                        myModelPlan.GrObjects.Add(cline, "")
                    End If

            End Select
        Next i
    End Function

    ''' <summary>
    ''' Regenerates the preview for one section symbol and writes that symbol's geometry into its
    ''' working view. inSectID indexes the plan's objects, and 0, the plan itself, means use the
    ''' first selected object instead. With nothing to show, the preview model is cleared and the
    ''' labels say no line is selected; any failure shows a could-not-update message.
    ''' </summary>
    Private Function UpdateSectionView(Optional ByVal inSectID As Integer = 0) As Boolean
        Dim sLine As sLine2D
        Dim po As cGraphicObject
        Dim obName As String
        Dim cline As cGRSymSectionLine
        Dim ss As sBounds3D
        Dim aName As String
        Dim myBaseView As cDetBaseView

        Try
            miSectProps.Enabled = True
            If myModelPlan.SelectedObjects.Count > 0 Or inSectID > 0 Then
                SetStatusMessage("Updating Section View...")
                ' Re-entry guard. Exit Try skips the regeneration but still resets the cursor and
                ' status after the Try.
                If myBusy Then Exit Try
                myBusy = True
                Me.Cursor = Cursors.WaitCursor
                'only one selection is valid...no mult select

                Dim ssl As Double
                Dim st As Double
                Dim sline2d As sLine2D
                Dim scaleX, scaleY As Double

                If inSectID > 0 Then
                    po = myModelPlan.GrObjects(inSectID)
                Else
                    po = myModelPlan.SelectedObjects(0)
                End If

                ' The plan itself is not selectable, so a selection can only be a section symbol
                ' and the cast holds.
                cline = DirectCast(po, cGRSymSectionLine)
                sLine = cline.Line


                scaleX = myPlanBaseView.ScaleX
                scaleY = myPlanBaseView.ScaleY
                ' Reverse of the mapping in AddSectionLines: multiply by the plan scale, then add
                ' MinX and MinY. Example: plan X 5, scale 48 and MinX 120 give model X 360. The
                ' order matters because MinX is in model units.
                sLine.Scale(scaleX, scaleY)
                'need to move first to full scale
                sLine.Move(myPlanBounds.MinX, myPlanBounds.MinY)

                obName = cline.Tag
                ' The working view is found by the symbol's Tag. Nothing means no working view has
                ' that name, and the preview is cleared.
                myBaseView = myTempBV(myDetObjID).GetBaseView(obName, True)

                If Not myBaseView Is Nothing Then

                    myBaseView.ViewLine = New sLine3D(sLine)
                    ' The symbol holds its depth in plan units, and multiplying by ScaleX gives
                    ' model units, the inverse of miSectProps dividing by it.
                    myBaseView.ViewDepth = cline.Symbol2D.ViewDepth * myPlanBaseView.ScaleX
                    Dim bnds As sBounds3D = myBaseView.ViewBounds

                    ' The preview's X extent runs from -1 to the cut length in model units plus 2,
                    ' keeping the old Y and Z bounds. Example: a plan length of 5 at scale 48
                    ' gives -1 to 242.
                    ssl = cline.Line.Length * myPlanBaseView.ScaleX + 2.0#

                    'would like to add two to left and right and add 2 to
                    '1 to the bottom
                    With myBaseView
                        .ViewBounds = New sBounds3D(-1.0#, bnds.MinY, bnds.MinZ, ssl, bnds.MaxY, bnds.MaxZ)

                        .IsModified = True
                        ' The preview is generated without bars and the view is flagged modified,
                        ' so merely previewing a cut makes miOK write it back. miOK turns
                        ' SectionNoBars back into Section.
                        .ViewType = MemberDetViewTypes.SectionNoBars
                        ' If generation fails, the preview and labels keep their previous content.
                        If myDetObj.GenerateNewView(myBaseView) = FunctionResponse.OK Then
                            myBaseView.FinalizeView2D()
                            myXSView.IsCurrent = True
                            myXSView.View2D = myBaseView.View2D
                            myXSView.ComputeBounds()
                            myVXS.GraphicModel = myModelXS
                            myVXS.GraphicModel.ProjectedBounds = myXSView.ProjectedBounds
                            myVXS.ResetView(True)
                            myVXS.RefreshDisplay()
                            Dim x2, y2 As Double
                            ' x2 and y2 stay 0, so the label shows the model-unit endpoints
                            ' converted to work units.
                            x2 = 0
                            y2 = 0

                            With cApp.WorkUnits

                                'was cline.line.len...should then undo the sclaing as that is deteime later
                                aName = " (X1 = " & .ConvertUnitAndFormatNumber(sLine.Pt1.X - x2, DataTypes.Length) _
                                      & "  Y1 = " & .ConvertUnitAndFormatNumber(sLine.Pt1.Y - y2, DataTypes.Length) _
                                      & "   X2 = " & .ConvertUnitAndFormatNumber(sLine.Pt2.X - x2, DataTypes.Length) _
                                      & "  Y2 = " & .ConvertUnitAndFormatNumber(sLine.Pt2.Y - y2, DataTypes.Length) & " )"
                            End With
                            lblCords.Text = aName
                            lblCap.Text = myBaseView.Caption
                        End If
                    End With
                Else
                    myVXS.GraphicModel = Nothing
                    myVXS.ResetView(True)
                    lblCap.Text = "<No Section Line is Selected>"
                    lblCords.Text = ""
                End If
                Me.Cursor = Cursors.Default
                myBusy = False
                miSectProps.Enabled = True
            Else
                ' Reached when nothing is selected and no index was given, for example right after
                ' DeleteSection clears the selection.
                myVXS.GraphicModel = Nothing
                myVXS.ResetView(True)
                lblCap.Text = "<No Section Line is Selected>"
                lblCords.Text = ""
            End If
        Catch ex As Exception
            lblCap.Text = "<Section Could Not be Updated>"
            lblCords.Text = ""
            ' Resetting myBusy keeps later updates from being locked out.
            myBusy = False
            Dim i As Integer = 0
        End Try
        Me.Cursor = Cursors.Default
        SetStatusMessage("")
    End Function

   
    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Both viewers refit after the split moves, and failures are caught.
        Try
            Me.Refresh()
            myVXS.ResetView(True)
            myVPlan.ResetView(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetStatusMessage(ByVal inMsg As String)

        ' The strip is refreshed at once so the message shows during long work on the UI thread.
        stbLabel1.Text = inMsg


        StatusStrip1.Refresh()

    End Sub

    Private Sub frmSlabSectionEditor_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Pairs with Form_Load and InitializeDisplayMultiObj: slab section marks are shown again
        ' and the application's undo list is restored.
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkSlab.ToString, True)
        cApp.UndoList = myMainUndoList
    End Sub

    ''' <summary>
    ''' Commits the working views. First the slab submodel's Framing and Plan views are flagged
    ''' modified unconditionally. Then, for each object, every modified working view replaces the
    ''' object's view with the same IDName or is appended, and the object's SectionNoBars and
    ''' plan-type views are flagged before ResetBaseViewsForUpdating. The response becomes OK only
    ''' if some object had a modified working view.
    ''' </summary>
    Private Sub miOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miOK.Click
        'accept changes
        Dim ob As cDetSubModelSlabs
        Dim c As Integer
        ob = DirectCast(cAppDet.DetModel(DetModelTypes.Slabs), cDetSubModelSlabs)
        Dim id As Integer
        For id = 0 To ob.BaseViews.Count - 1
            Select Case ob.BaseViews.Item(id).ViewType
                Case MemberDetViewTypes.Framing, MemberDetViewTypes.Plan

                Case Else
                    Continue For
            End Select
            ob.BaseViews.Item(id).IsModified = True

        Next id

        ' The upper bound equals the number of live objects, and the loop stops one short because
        ' the last slot is never filled.
        c = myTempBV.GetUpperBound(0)
        Dim b As Boolean = False
        For id = 0 To c - 1
            If Not myTempBV(id) Is Nothing Then
                Dim j As Integer = myTempObIDs(id)
                Dim d As cDetailedObject = myDetObjs.Item(j)
                Dim b1, b2 As Integer
                b1 = myTempBV(id).Count - 1
                ' Counted before any append, so appended views are not revisited by the matching
                ' or flagging loops below.
                b2 = d.BaseViews.Count - 1
                Dim lockViews As Integer = 0
                Dim i As Integer
                For i = 0 To b1
                    If myTempBV(id).Item(i).IsModified Then
                        Dim j1 As Integer = -1
                        lockViews += 1
                        Dim j2 As Integer
                        ' Linear match by IDName. j1 stays -1 for a cut created in this editor,
                        ' and that cut is then appended.
                        For j2 = 0 To b2
                            If d.BaseViews.Item(j2).IDName = myTempBV(id).Item(i).IDName Then
                                j1 = j2
                                Exit For
                            End If
                        Next j2
                        'for sections without bars, we will regen them view type
                        If myTempBV(id).Item(i).ViewType = MemberDetViewTypes.SectionNoBars Then
                            ' Stored back as Section so the object regenerates the cut with bars.
                            myTempBV(id).Item(i).ViewType = MemberDetViewTypes.Section
                        End If
                        If j1 > -1 Then
                            d.BaseViews.SetBaseView(j1, myTempBV(id).Item(i))
                        Else
                            d.BaseViews.Add(myTempBV(id).Item(i), "")
                        End If

                    End If
                Next i
                'now  mark leads as modified
                If lockViews > 0 Then
                    ' Views the changed cuts may affect are flagged: remaining SectionNoBars views
                    ' become Section, and framing and plan-type views are marked modified.
                    Dim jb As Integer
                    For jb = 0 To b2
                        Select Case d.BaseViews.Item(jb).ViewType
                            Case MemberDetViewTypes.SectionNoBars
                                'set entire object to modified
                                'this will force any view types that are handled
                                'by the displayed sections
                                d.BaseViews.Item(jb).ViewType = MemberDetViewTypes.Section
                                d.BaseViews.Item(jb).IsModified = True
                            Case MemberDetViewTypes.Framing, _
                                 MemberDetViewTypes.Plan, _
                                 MemberDetViewTypes.PlanAllBars, _
                                 MemberDetViewTypes.PlanAllBarsBot, _
                                 MemberDetViewTypes.PlanNoBars, _
                                 MemberDetViewTypes.PlanTop, _
                                 MemberDetViewTypes.PlanBot

                                d.BaseViews.Item(jb).IsModified = True
                        End Select

                    Next jb
                    ' Called once per object that had at least one modified working view.
                    d.ResetBaseViewsForUpdating()
                    b = True
                End If
            End If
        Next id

        cApp.UpdateStatus("Ready", StatusLevelTypes.Ready)
        If b Then
            myResponse = UserResponseTypes.OK
        Else
            myResponse = UserResponseTypes.Ignore
        End If

        Me.Close()
    End Sub

    Private Sub miCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCancel.Click
        ' Closes without copying any working view back, and the caller sees Cancel.
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keys go to the plan viewer, except a released Delete, which removes the selected cut.
        myVPlan.OnKeyDown(sender, e)
    End Sub

    Private Sub Form_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        myVPlan.OnKeyPress(sender, e)
    End Sub

    Private Sub Form_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.Delete
                DeleteSection()
            Case Else
                myVPlan.OnKeyUp(sender, e)
        End Select
    End Sub

    Private Sub miCutX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCutX.Click
        AddSection("X")
    End Sub

    Private Sub miCutY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCutY.Click
        AddSection("Y")
    End Sub

    Private Sub miDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDelete.Click
        DeleteSection()
    End Sub

    ''' <summary>
    ''' Uses only the first selected object. The symbol and its working view are marked dead rather
    ''' than removed, so counts and later cut numbers still include them. The view is written back
    ''' on OK only if IsModified is set, which any earlier preview of it does.
    ''' </summary>
    Private Sub DeleteSection()
        Dim cnt As Integer = myModelPlan.SelectedObjects.Count
        If cnt > 0 Then
            'should only be one object selected
            Dim ob As cGraphicObject = myModelPlan.SelectedObjects(0)
            Dim gl As cGRSymSectionLine = DirectCast(ob, cGRSymSectionLine)
            gl.Alive = False
            Dim objidtemp As String = gl.Tag
            Try
                ' A missing view or any other failure is ignored, and the plan is still redrawn.
                Dim bv As cDetBaseView = myTempBV(myDetObjID).GetBaseView(objidtemp, True)
                bv.Alive = False
                myModelPlan.ClearSelection()
                ' With the selection cleared, this shows the no-selection state.
                UpdateSectionView()
            Catch ex As Exception

            End Try
            myVPlan.RefreshDisplay()
        End If
    End Sub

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
        ' Zoom steps are 0.1. Commands without the X suffix act on the plan, and those with it act
        ' on the preview.
        myVPlan.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myVPlan.ZoomOut(0.1)
    End Sub

    Private Sub miPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPan.Click
        myVPlan.DrawMode = GrViewerModes.MovePan
    End Sub

    Private Sub miZoomWinX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomWinX.Click
        myVXS.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullViewX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRestoreFullViewX.Click
        myVXS.ResetView(True)
    End Sub

    Private Sub miZoomPreviousX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomPreviousX.Click
        myVXS.ZoomPrevious()
    End Sub

    Private Sub miZoomInX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomInX.Click
        myVXS.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOutX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomOutX.Click
        myVXS.ZoomOut(0.1)
    End Sub

    Private Sub miPanX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPanX.Click
        myVXS.DrawMode = GrViewerModes.MovePan
    End Sub

    ''' <summary>
    ''' Creates a default cut across the current slab, horizontal for "X" and vertical for any other
    ''' value. It adds the cut as a new working view and symbol, then selects and previews it.
    ''' </summary>
    Private Function AddSection(ByVal inDir As String) As FunctionResponse
        Dim aName As String
        Dim aLine As sLine2D
        Dim cnt As Integer


        Dim modelBounds As sBounds2D

        modelBounds = myDetObj.PlaneBounds

        Dim aLinc As sLine3D
        Dim cline As cGRSymSectionLine
        Dim aStr() As String
        Dim ptNothing As sPoint3D
        Dim newBound As sBounds3D
        Dim myBV As cDetBaseView
        Dim minX, maxX, minY, maxY As Double
        Const bottomZ As Double = -1.0#
        Const topZ As Double = 100

        Dim depth1, depth2 As Double

        'was near far
        depth1 = modelBounds.Far - 24
        ' The new view's depth range runs from Far minus 24 to Near plus 24, and Z runs from
        ' bottomZ to topZ.
        depth2 = modelBounds.Near + 24
        ' Counts dead views too, so deleted cuts still advance the number.
        cnt = myTempBV(myDetObjID).Count + 1

        If inDir = "X" Then
            'new X1 is pt1, x  + 10%
            minX = modelBounds.MinX - modelBounds.Width * 0.1
            maxX = modelBounds.MaxX + modelBounds.Width * 0.1
            ' Default X cuts step up from MinY by a share of the height that depends on cnt.
            ' Example: with one view already held, cnt = 2, so the factor is 0.2 * 2/1 = 0.4 and
            ' the cut sits at MinY + 0.4 * Height; the first cut (cnt = 1) sits at MinY + 0.2 *
            ' Height. The line overhangs the slab by 10% of its width on each side.
            minY = modelBounds.MinY + modelBounds.Height * 0.2 * (cnt / Math.Max(cnt - 1, 1))
            maxY = minY
            ' The view's X extent is the line length plus 2, starting at -1. Example: a slab 100
            ' wide gives a 120-long line and bounds -1 to 122.
            newBound = New sBounds3D(-1, depth1, bottomZ, maxX - minX + 2, depth2, topZ)
        Else 'assume Y
            'new X1 is pt1, y  + 10
            minY = modelBounds.MinY - modelBounds.Height * 0.1
            maxY = modelBounds.MaxY + modelBounds.Height * 0.1
            ' Same stepping for Y cuts across the width: a third cut (cnt = 3) sits at 0.2 * 3/2 =
            ' 0.3 of the width.
            minX = modelBounds.MinX + modelBounds.Width * 0.2 * (cnt / Math.Max(cnt - 1, 1))
            maxX = minX
            newBound = New sBounds3D(-1, depth1, bottomZ, maxY - minY + 2, depth2, topZ)
        End If

        aStr = myTempBV(myDetObjID)(MemberDetViewTypes.Section)
        'was aLine but might have to wor through this
        aLinc = New sLine3D(minX, minY, 0, maxX, maxY, 0)
        aName = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionCaption(cnt, aStr)
        ' Width scale chosen by the slab settings from the cut length in model units.
        Dim defWithX As Double = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionScale(aLinc.Length)
        ' Default cuts use half the width scale as height. DrawXSLine uses the full width.
        Dim defHeightY As Double = defWithX / 2.0#

        myBV = New cDetBaseView( _
            cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
            aName, _
            MemberDetViewTypes.Section, _
            defWithX, _
            defHeightY, _
            newBound, _
            myDetObj, _
             aLinc, ptNothing, "")

        ' The creation number is kept in IDTag, and AddSectionLines rebuilds the symbol's label
        ' from it.
        myBV.IDTag = cnt.ToString

        myBV.IsModified = True
        myTempBV(myDetObjID).Add(myBV, "")

        'add it to the screen
        aLine = New sLine2D(minX, minY, maxX, maxY)
        ' Same model-to-plan mapping as AddSectionLines.
        aLine.Move(-myPlanBounds.MinX, -myPlanBounds.MinY)
        aLine.Scale(1 / myPlanBaseView.ScaleX, 1 / myPlanBaseView.ScaleY)
        ' The symbol shows the caption without the section prefix.
        aName = aName.Replace(cAppDet.PrefMain.Memb.Slab.DefScales.SectPrefix, "")
        cline = New cGRSymSectionLine(aName, Str(DetModelTypes.Slabs), aLine.Pt1, aLine.Pt2, topZ, myPlanBaseView.ScaleX, myPlanBounds.MinX, myPlanBounds.MinY)
        cline.IDName = myBV.IDName
        cline.Tag = myBV.IDName

        cline.SizingDirection = SizingDirectionTypes.AlongXY
        cline.ScaleFactor = myPlanBaseView.ScaleX
        myModelPlan.GrObjects.Add(cline, "")

        myModelPlan.ClearSelection()
        ' The new symbol is last in the plan model, so its index both selects it and is passed to
        ' UpdateSectionView.
        myModelPlan.AddToSlection(myModelPlan.GrObjects.Count - 1)
        myVPlan.RefreshDisplay()
        UpdateSectionView(myModelPlan.GrObjects.Count - 1)
    End Function

    ''' <summary>
    ''' Turns a line drawn in the plan into a new working view and symbol. inP1 and inP2 are in plan
    ''' units, and both axes are converted back with ScaleX and offset by myPlanBounds. The view
    ''' uses the full width scale as its height. Unlike AddSection, the selection is left as it is,
    ''' and the preview is driven by the new symbol's index.
    ''' </summary>
    Private Sub DrawXSLine(ByVal inP1 As sPoint2D, ByVal inP2 As sPoint2D)

        Dim aName As String
        Dim aLine As sLine2D
        Dim cnt As Integer


        Dim modelBounds As sBounds2D

        modelBounds = myDetObj.PlaneBounds

        Dim aLinc As sLine3D
        Dim cline As cGRSymSectionLine
        Dim aStr() As String
        Dim ptNothing As sPoint3D
        Dim newBound As sBounds3D
        Dim myBV As cDetBaseView
        Dim depth1, depth2 As Double
        Const bottomZ As Double = -1.0#
        Const topZ As Double = 100

        'was near far
        depth1 = modelBounds.Far - 24
        depth2 = modelBounds.Near + 24

        Dim scaleX As Double


        cnt = myTempBV(myDetObjID).Count + 1

        scaleX = myPlanBaseView.ScaleX

        Dim minX, maxX, minY, maxY As Double
        minX = inP1.X * scaleX + myPlanBounds.MinX
        maxX = inP2.X * scaleX + myPlanBounds.MinX

        minY = inP1.Y * scaleX + myPlanBounds.MinY
        maxY = inP2.Y * scaleX + myPlanBounds.MinY
        newBound = New sBounds3D(-1, depth1, bottomZ, maxX - minX + 2, depth2, topZ)

        aStr = myTempBV(myDetObjID)(MemberDetViewTypes.Section)
        'was aLine but might have to wor through this
        aLinc = New sLine3D(minX, minY, 0, maxX, maxY, 0)
        aName = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionCaption(cnt, aStr)
        Dim defWithX As Double = cAppDet.PrefMain.Memb.Slab.DefScales.GetSectionScale(aLinc.Length)
        Dim defHeightY As Double = defWithX

        myBV = New cDetBaseView( _
            cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
             aName, _
             MemberDetViewTypes.Section, _
             defWithX, _
             defHeightY, _
             newBound, _
              myDetObj, _
              aLinc, _
              ptNothing, _
              "")

        myBV.IDTag = cnt.ToString

        myBV.IsModified = True
        myTempBV(myDetObjID).Add(myBV, "")

        'add it to the screen
        aLine = New sLine2D(minX, minY, maxX, maxY)
        aLine.Move(-myPlanBounds.MinX, -myPlanBounds.MinY)
        aLine.Scale(1 / myPlanBaseView.ScaleX, 1 / myPlanBaseView.ScaleY)
        aName = aName.Replace(cAppDet.PrefMain.Memb.Slab.DefScales.SectPrefix, "")
        cline = New cGRSymSectionLine(aName, Str(DetModelTypes.Slabs), _
            aLine.Pt1, aLine.Pt2, topZ, myPlanBaseView.ScaleX, myPlanBounds.MinX, myPlanBounds.MinY)
        cline.IDName = myBV.IDName

        cline.Tag = myBV.IDName
        cline.SizingDirection = SizingDirectionTypes.AlongXY
        cline.ScaleFactor = myPlanBaseView.ScaleX
        myModelPlan.GrObjects.Add(cline, "")
        myVPlan.RefreshDisplay()
        UpdateSectionView(myModelPlan.GrObjects.Count - 1)
    End Sub

    Private Sub miSelectPointer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miSelectPointer.Click
        SetSelectByPointer()
    End Sub

    Private Sub picTop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseDown
        myMouseDown = True
    End Sub

    Private Sub picTop_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseMove
        If myMouseDown Then
            myMouseMove = True
        End If

    End Sub

    ''' <summary>
    ''' Fires in every mode except MovePan, since ZoomWindow is never MovePan. The preview refreshes
    ''' on each such release whether or not the mouse moved, and myMouseMove is cleared only after a
    ''' drag.
    ''' </summary>
    Private Sub picTop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTop.MouseUp
        If (Not (myVPlan.DrawMode = GrViewerModes.MovePan)) Or (myVPlan.DrawMode = GrViewerModes.ZoomWindow) Then
            If myMouseMove Then
                UpdateSectionView()
                myMouseMove = False
            Else
                UpdateSectionView()
            End If
            myMouseDown = False
        End If
    End Sub

    ''' <summary>
    ''' Runs when a line is finished in the plan viewer. Only the miDrawXS tool turns the path into
    ''' a cut, using path points 1 and 2 as its ends. myDrawTool is set by SetDrawMode before any
    ''' draw mode starts.
    ''' </summary>
    Private Sub myVPlan_DrawEnded(ByVal Sender As cGraphicViewerGDI, ByVal Path As sPath2D) Handles myVPlan.DrawEnded
        myVPlan.RefreshDisplay()

        Select Case myDrawTool.Name

            Case "miDrawXS"
                'need to add a section line to the part
                'and then update the sectionview and this view
                DrawXSLine(Path(1), Path(2))

        End Select

        myVPlan.RefreshDisplay()
    End Sub

    Private Sub myVPlan_ObjectsSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects) Handles myVPlan.ObjectsSelected
        ' A selection counts as movement for picTop_MouseUp.
        myMouseMove = True

    End Sub

    Private Sub miDrawXS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDrawXS.Click
        SetDrawMode(miDrawXS)
    End Sub

    ''' <summary>
    ''' Switches the editor to another object. The list position becomes myDetObjID for myTempBV,
    ''' while the object itself is looked up by caption. Working views of the object left behind
    ''' stay in myTempBV until OK.
    ''' </summary>
    Private Sub cboList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboList.SelectedIndexChanged
        If Not myInternal Then
            Dim s As String = cboList.Text
            myDetObj = DirectCast(myDetObjs.FindByCaption(s), cDetObjectSlab)
            myDetObjID = cboList.SelectedIndex

            RefreshSlabObject()
        End If
    End Sub

    ''' <summary>
    ''' First returns to selection mode, which unchecks the previous draw tool. Then it checks the
    ''' new tool and sets the viewer's draw mode for it.
    ''' </summary>
    Private Sub SetDrawMode(ByVal inTool As ToolStripButton)
        Dim s As String = inTool.Name
        SetSelectionMode(myDrawTool)
        picTop.Cursor = Cursors.Cross
        picTop.Refresh()
        inTool.Checked = True
        miSelectPointer.Checked = False
        myDrawTool = inTool
        Select Case s
            Case "miDrawXS"
                SetDrawXS()

        End Select

    End Sub

    Private Sub SetDrawXS()
        ' Lines are finished by two clicks, and DrawEnded receives them as a path.
        myVPlan.DrawMode = GrViewerModes.DrawLine
        myVPlan.ObjectDrawEndMode = GrDrawEndModes.TwoClick

    End Sub
    Private Sub SetSelectionMode(ByVal inTool As ToolStripButton)
        ' Section Properties stays disabled until the next preview re-enables it.
        miSectProps.Enabled = False
        picTop.Cursor = Cursors.Default
        miSelectPointer.Checked = True
        myVPlan.DrawMode = GrViewerModes.SelectGen
        If myDrawTool IsNot Nothing Then
            myDrawTool.Checked = False
        End If
    End Sub

    Private Sub SetSelectByPointer()
        SetSelectionMode(myDrawTool)
    End Sub

    ''' <summary>
    ''' Edits the first selected cut's working view in a properties dialog. On OK the edited view
    ''' replaces the working view, and its line and depth are mapped back to plan units for the
    ''' symbol. The preview is then regenerated, which recomputes the view's line, depth and X
    ''' extent from the symbol.
    ''' </summary>
    Private Sub miSectProps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles miSectProps.Click
        Dim bV As cDetBaseView
        Dim myProps As New fCDSectionLineProps
        Dim cnt As Integer = myModelPlan.SelectedObjects.Count
        If cnt > 0 Then
            'should only be one object selected

            Dim ob As cGraphicObject = myModelPlan.SelectedObjects(0)
            Dim gl As cGRSymSectionLine = DirectCast(ob, cGRSymSectionLine)
            Dim t As String = gl.Tag
            Try
                bV = myTempBV(myDetObjID).GetBaseView(t, True)
                myProps.BaseView = bV
                myProps.ShowDialog()
                Me.Refresh()
                If myProps.UserResponse = UserResponseTypes.OK Then
                    bV = myProps.BaseView

                    myTempBV(myDetObjID).SetBaseView(t, bV, True)


                    Dim sln As sLine2D = bV.ViewLine.ToLine2D

                    Dim scaleX As Double = myPlanBaseView.ScaleX
                    Dim scaleY As Double = myPlanBaseView.ScaleY
                    ' Model to plan: subtract the plan's MinX and MinY, then divide by the plan
                    ' scales.
                    sln.Move(-myPlanBounds.MinX, -myPlanBounds.MinY)
                    sln.Scale(1 / scaleX, 1 / scaleY)


                    ' The symbol holds its depth in plan units.
                    gl.SetViewdepth((bV.ViewDepth) / scaleX)
                    gl.SetCutLine(sln)
                    myVPlan.RefreshDisplay()
                    UpdateSectionView()

                End If

            Catch ex As Exception
                cApp.HandleException(ex, "A", "Unable to Show/Modify Section Line Properties.", ExceptionActions.ShowMessageAndLog)

            End Try

        End If
        ' The dialog is disposed whether or not a cut was selected or the edit succeeded.
        myProps.Dispose()

    End Sub

End Class

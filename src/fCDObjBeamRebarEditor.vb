' A form for viewing and editing the rebar elevation of one detailed master beam at a time, chosen
' from a combo list and drawn by a GDI graphic viewer in picTop. On load it swaps cApp.UndoList
' for a fresh cOperations and hides beam section marks, and on closing it puts back the saved list
' and shows the marks again. InitializeDisplay builds the viewer, fills the beam list and the snap
' choices, and calls RefreshBeamObject, which rebuilds the graphic model each time the chosen beam
' changes. The snap distance is kept in inches and divided by the beam X scale before it becomes
' the viewer's paper grid. A separate command shows the top and bottom steel-area profiles as a
' table in the current units.
Option Compare Text
Option Explicit On

Public Class fCDObjBeamRebarEditor
    ''' <summary>
    ''' Stays Ignore unless the OK or Cancel menu item closes the form, so closing the window any
    ''' other way reports Ignore to the caller.
    ''' </summary>
    Private myResponse As UserResponseTypes = UserResponseTypes.Ignore
    ''' <summary>
    ''' True throughout Form_Load so Resize does not call ResetView while the viewer is still being
    ''' built.
    ''' </summary>
    Private myInternal As Boolean = True
    Private WithEvents myVEle As cGraphicViewerGDI
    ''' <summary>
    ''' Captured when the form object is created, before Form_Load replaces cApp.UndoList, so
    ''' Closing can restore the caller's list.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList
    Private myDetModel As cDetailedSubModel
    Private myDetObj As cDetObjBeamRC
    Private myDetObjID As Integer
    Private myModelPlan As cGraphicModel
    Private myEleBounds As sBounds2D
    ''' <summary>
    ''' Snap spacing in inches; InitializeDisplay overwrites this default according to the units.
    ''' </summary>
    Private mySnapDist As Double = 6.0
    Private myBusy As Boolean
    ''' <summary>
    ''' Set while InitializeDisplay fills cboBeamList, so setting its SelectedIndex does not run the
    ''' change handler and refresh the beam a second time.
    ''' </summary>
    Private myCalledInternal As Boolean = False
    ''' <summary>
    ''' Kept as "US" if the preference read fails; only "Metric" is tested, so any other value is
    ''' treated as inches.
    ''' </summary>
    Private myUnits As String = "US"
    Private myY1 As Double
    Private myY2 As Double

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cApp.UndoList = New cOperations
        myInternal = True
        ' picTop is anchored only top-left while it is sized by hand, then anchored on all sides
        ' below so it grows and shrinks with the form.
        picTop.Anchor = AnchorStyles.Left Or AnchorStyles.Top
        Me.Width = Screen.PrimaryScreen.WorkingArea.Width * 0.9
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height * 0.7
        picTop.Width = Me.Width
        picTop.Height = Me.Height - 32 - 52
        FixToolBarTranspareantColor(ToolStrip1)
        cApp.ConfromFormToZENLELIXStandards(Me)
        picTop.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        ' The form is shown with a wait cursor before the views are generated, so it is visible
        ' during the slow step.
        Me.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()
        Try
            myUnits = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits).ToString()
        Catch ex As Exception
        End Try

        ' Errors here, such as an empty beam list, are swallowed and the form opens with an empty
        ' viewer.
        Try
            SetStatusMessage("Generating Views")
            InitializeDisplay()
            myVEle.ResetView(True)
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
        SetStatusMessage("")

        mDetHelp.SetSafeHelp(Me, HelpProvider1, 822)

        ' From here on, each resize refits the view.
        myInternal = False
    End Sub

    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            Return myResponse
        End Get
    End Property

    Public Property DetailedModel() As cDetailedSubModel
        Get
            Return myDetModel
        End Get
        Set(ByVal newValue As cDetailedSubModel)
            myDetModel = newValue
        End Set
    End Property


    ''' <summary>
    ''' Needs DetailedModel set before the form loads, since the beam list and lookup read
    ''' myDetModel directly.
    ''' </summary>
    Public Function InitializeDisplay() As Boolean
        ' Section marks are hidden only while this editor is open; the Closing handler makes them
        ' visible again.
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString, False)

        myVEle = New cGraphicViewerGDI(picTop)
        myModelPlan = New cGraphicModel
        cApp.SizingHandleRegen = True
        With myVEle
            .GraphicModel = myModelPlan
            .ShowGrid = False
            .AutoPanOff = True
            .TextBox = txtEdit
            .SnapGrid = True
            .ComboBox1 = cboPicBox
        End With
        myCalledInternal = True
        myDetObjID = 0
        InitializeBeamList()
        ' Opens on the first listed beam (index 0), looked up by its caption because the list
        ' holds only captions.
        myDetObj = myDetModel.DetObjects.FindByCaption(CStr(cboBeamList.Items(myDetObjID)))
        RefreshBeamObject()
        ' Setting cboSnapL.SelectedIndex also runs cboSnapL_SelectedIndexChanged, which is not
        ' guarded by myCalledInternal and reparses the text. Metric picks index 3, "100 mm",
        ' giving 100 / 25.4 ≈ 3.937 in; US picks index 2, "3 in", giving 3.0.
        Select Case myUnits
            Case "Metric"
                cboSnapL.Items.AddRange(New String() {"25 mm", "50 mm", "75 mm", "100 mm", "150 mm", "200 mm", "250 mm", "300 mm"})
                cboSnapL.SelectedIndex = 3
                mySnapDist = 100 / 25.4
            Case Else
                cboSnapL.Items.AddRange(New String() {"1 in", "2 in", "3 in", "4 in", "6 in", "9 in", "12 in"})
                cboSnapL.SelectedIndex = 2
                mySnapDist = 3.0
        End Select
        myCalledInternal = False

    End Function

    Private Sub SetStatusMessage(ByVal inMsg As String)
        stbLabel1.Text = inMsg
        StatusStrip1.Refresh()
    End Sub
    ''' <summary>
    ''' Lists the captions of objects that are alive, master and detailed, then selects myDetObjID.
    ''' </summary>
    Private Function InitializeBeamList() As FunctionResponse
        Dim iCount As Integer = myDetModel.DetObjects.Count
        cboBeamList.Items.Clear()
        Dim mDetBeam As cDetObjBeamRC
        Dim i As Integer
        Dim nBeamObj As Integer = 0
        Dim bName As String

        For i = 0 To iCount - 1
            If myDetModel.DetObjects(i).Alive Then
                If myDetModel.DetObjects(i).IsMaster And myDetModel.DetObjects(i).IsDetailed Then
                    bName = myDetModel.DetObjects(i).Caption
                    cboBeamList.Items.Add(bName)
                    nBeamObj += 1
                End If
            End If
        Next
        cboBeamList.SelectedIndex = myDetObjID
    End Function

    ''' <summary>
    ''' Builds a new graphic model holding the beam object followed by each of its rebar extent
    ''' entities, marks every base view as modified and refits the view. If the elevation cannot be
    ''' generated, the viewer keeps showing the previous model.
    ''' </summary>
    Private Function RefreshBeamObject() As FunctionResponse
        Dim iView As Integer
        Dim nBaseViews As Integer = myDetObj.BaseViews.Count - 1
        Dim bName As String = myDetObj.Caption & ":Elevation"
        Dim baseView As cGraphicEntities
        Dim i As Integer
        Dim newSnapDist As Double

        myModelPlan = New cGraphicModel
        If myDetObj.GenerateRebarElevationForEditing() = FunctionResponse.OK Then
            myModelPlan.GrObjects.Add(myDetObj)
            Dim boundEles As cGraphicEntities = myDetObj.RebarExtents
            Dim lb As Integer = 0
            Dim ub As Integer = boundEles.Count - 1
            For i = lb To ub
                myModelPlan.GrObjects.Add(boundEles.Item(i))
            Next
            For iView = 0 To myDetObj.BaseViews.Count - 1
                myDetObj.BaseViews.Item(iView).IsModified = True
            Next

            ' Converts the inch snap distance to paper units; for example, 3 in with a ScaleX of
            ' 48 gives a grid of 0.0625.
            newSnapDist = (mySnapDist / cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX)
            With myVEle
                .GraphicModel = myModelPlan
                .ShowGrid = False
                .SetPaperGrid(newSnapDist, newSnapDist, 5, 5)
                .ResetView(True)
            End With
        End If
    End Function

    Private Sub miRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRefresh.Click

    End Sub

    Private Sub miZoomWin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomWin.Click
        myVEle.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miRestoreFullView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRestoreFullView.Click
        myVEle.ResetView(True)
    End Sub

    Private Sub miZoomPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomPrevious.Click
        myVEle.ZoomPrevious()
    End Sub

    Private Sub miZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomIn.Click
        myVEle.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myVEle.ZoomOut(0.1)
    End Sub

    Private Sub miPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPan.Click
        myVEle.DrawMode = GrViewerModes.MovePan
    End Sub

    ''' <summary>
    ''' The caller reads the choice through UserResponse after the form closes.
    ''' </summary>
    Private Sub miOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOK.Click
        myResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub miCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCancel.Click
        myResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ignored during initial filling; afterwards, the beam is found by the caption text and
    ''' redrawn.
    ''' </summary>
    Private Sub cboBeamList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBeamList.SelectedIndexChanged
        If Not myCalledInternal Then
            Dim beamName As String = cboBeamList.Text
            myDetObj = myDetModel.DetObjects.FindByCaption(beamName)
            myDetObjID = cboBeamList.SelectedIndex
            Call RefreshBeamObject()
        End If
    End Sub

    Private Sub fCDObjBeamRebarEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        cApp.SetViewOptionVisible(RCDetViewItems.SectionMarkBeam.ToString, True)
        cApp.UndoList = myMainUndoList
    End Sub

    ''' <summary>
    ''' Refits the drawing to the new window size; viewer errors are ignored.
    ''' </summary>
    Private Sub fCDObjBeamRebarEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Not myInternal Then
                myVEle.ResetView(True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Metric output converts inches to metres (× 0.0254, 3 decimals) and in² to cm² (× 6.4516, 1
    ''' decimal); US output shows both in inches with 1 decimal.
    ''' </summary>
    Private Sub miShowRebarTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miShowRebarTable.Click
        Dim ptCount1 As Integer
        Dim ptCount2 As Integer
        Dim nCols As Integer
        Dim ColLabels() As String
        Dim DistLabel As String
        Dim AreaLabel As String
        Dim usrData(,) As String
        Dim nRows As Integer
        Dim myScaleDist As Double
        Dim myScaleArea As Double
        Dim mySF1 As Integer = 1
        Dim mySF2 As Integer = 1
        Dim myTopAstPr As sSDAstProfile
        Dim myBotAstPr As sSDAstProfile
        Dim i As Integer
        Dim Arat As Double
        Dim Drat As Double

        Try
            myScaleDist = 1.0
            myScaleArea = 1.0
            DistLabel = " (in)"
            AreaLabel = " (in^2)"
            If myUnits = "Metric" Then
                mySF1 = 3
                mySF2 = 1
                myScaleDist = 0.0254
                myScaleArea = 6.4516
                DistLabel = " (m)"
                AreaLabel = " (cm^2)"
            End If

            Dim myForm As New fCDGenDataGridEditor()
            myDetObj.UpdateProvidedProfile()
            myTopAstPr = myDetObj.GetTopAstProf
            myBotAstPr = myDetObj.GetBotAstProf
            ' Points are read from index 1, so the upper bound equals the number of points shown
            ' and element 0 is skipped.
            ptCount1 = myTopAstPr.Points.GetUpperBound(0)
            ptCount2 = myBotAstPr.Points.GetUpperBound(0)
            nCols = 6                                   ' dist, min, req, pr, diff, di/req
            ' Rows and columns are used from 1: a "Top" label row, the top points, a "Bottom"
            ' label row, then the bottom points. With upper bounds 3 and 2, rows 2–4 hold top
            ' points, row 5 is "Bottom" and rows 6–7 hold bottom points, for 3 + 2 + 2 = 7 rows.
            ReDim usrData(ptCount1 + ptCount2 + 2, nCols)
            nRows = 1
            usrData(nRows, 1) = "Top"
            For i = 1 To ptCount1
                nRows += 1
                usrData(nRows, 1) = Math.Round(myTopAstPr.Points(i).Dist * myScaleDist, mySF1).ToString
                usrData(nRows, 2) = Math.Round(myTopAstPr.Points(i).Min * myScaleArea, mySF2).ToString
                usrData(nRows, 3) = Math.Round(myTopAstPr.Points(i).Req * myScaleArea, mySF2).ToString
                usrData(nRows, 4) = Math.Round(myTopAstPr.Points(i).Prov * myScaleArea, mySF2).ToString
                usrData(nRows, 5) = Math.Round((myTopAstPr.Points(i).Prov - myTopAstPr.Points(i).Req) * myScaleArea, mySF2).ToString
                If myTopAstPr.Points(i).Req > 0 Then
                    ' Excess of provided over required steel as a percentage, e.g. Prov 1.2 and
                    ' Req 1.0 give 20.0. Zero required steel or a value of 900% or more is shown
                    ' as "-".
                    Drat = Math.Round(((myTopAstPr.Points(i).Prov - myTopAstPr.Points(i).Req) * 100) / myTopAstPr.Points(i).Req, 1)
                    If Drat < 900 Then
                        usrData(nRows, 6) = Drat.ToString
                    Else
                        usrData(nRows, 6) = "-"
                    End If
                Else
                    usrData(nRows, 6) = "-"
                End If
            Next
            nRows += 1
            usrData(nRows, 1) = "Bottom"
            For i = 1 To ptCount2
                nRows += 1
                usrData(nRows, 1) = Math.Round(myBotAstPr.Points(i).Dist * myScaleDist, mySF1).ToString
                usrData(nRows, 2) = Math.Round(myBotAstPr.Points(i).Min * myScaleArea, mySF2).ToString
                usrData(nRows, 3) = Math.Round(myBotAstPr.Points(i).Req * myScaleArea, mySF2).ToString
                usrData(nRows, 4) = Math.Round(myBotAstPr.Points(i).Prov * myScaleArea, mySF2).ToString
                usrData(nRows, 5) = Math.Round((myBotAstPr.Points(i).Prov - myBotAstPr.Points(i).Req) * myScaleArea, mySF2).ToString
                If myBotAstPr.Points(i).Req > 0 Then
                    ' Same percentage rule as for the top profile.
                    Drat = Math.Round(((myBotAstPr.Points(i).Prov - myBotAstPr.Points(i).Req) * 100) / myBotAstPr.Points(i).Req, 1)
                    If Drat < 900 Then
                        usrData(nRows, 6) = Drat.ToString
                    Else
                        usrData(nRows, 6) = "-"
                    End If
                Else
                    usrData(nRows, 6) = "-"
                End If
            Next

            myForm.InitializeGrid(ptCount1 + ptCount2 + 2, nCols)
            myForm.SetColumnCaps( _
            {"Distance" & DistLabel, _
             "Min. Ast" & AreaLabel, _
             "Req. Ast" & AreaLabel, _
             "Prov. Ast" & AreaLabel, _
             "Difference" & AreaLabel, _
             "Diff. %"})
            myForm.SetColWidths( _
            {75, _
             75, _
             75, _
             75, _
             75, _
             60})
            myForm.flxMain.ColumnHeadersHeight = 36

            myForm.Text = "Beam Reinforcement: " & myDetObj.Caption
            myForm.GridData = usrData
            myForm.MainFileName = cAppDet.SafeModelFileName
            myForm.HelpTopicID = 824
            myForm.ShowDialog()

            ' Disposed only after the modal dialog returns; any error earlier in this method is
            ' swallowed and no table appears.
            myForm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Parses the number in front of the unit, dropping the space before it: "12 in" has "in" at
    ''' index 3, so Substring(0, 2) gives 12. "150 mm" gives 150 / 25.4 ≈ 5.906 in.
    ''' </summary>
    Private Sub cboSnapL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSnapL.SelectedIndexChanged
        Dim myStr As String = cboSnapL.Text
        Dim dLoc As Integer
        Dim newSnapDist As Double

        If myStr.IndexOf("mm") > 0 Then
            dLoc = myStr.IndexOf("mm")
            mySnapDist = CDbl(myStr.Substring(0, dLoc - 1)) / 25.4
        Else
            dLoc = myStr.IndexOf("in")
            mySnapDist = CDbl(myStr.Substring(0, dLoc - 1))
        End If
        ' Uses the same scale conversion as RefreshBeamObject, so the grid matches whichever beam
        ' is currently shown.
        newSnapDist = (mySnapDist / cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX)
        myVEle.SetPaperGrid(newSnapDist, newSnapDist, 5, 5)
    End Sub
End Class

' Runs a dialog that edits the notes on one 2D drawing view: text boxes, dimension lines and
' callouts are drawn, copied, pasted, deleted, restyled, lined up and reordered on a private
' graphic model that a GDI viewer shows in picMain. Assigning GRView2D starts everything: it
' shifts the view so its outline corner sits at the origin, ghosts it, and builds the model with
' the view first and its entities after it. Commands act on the model's selection and record
' entries in a private undo list that stands in for the application's while the dialog is open. On
' OK, UpdateView writes the model's entities back into the view. Closing shifts the view back and
' restores the application's undo list.
Option Compare Text

Imports System.ComponentModel
Imports System.Math
Imports ZENLELIX.GraphicX
Imports ZENLELIX.GraphicX.cGraphicViewer

Public Class fCDEditorText

#Region "Local Types"
    ''' <summary>
    ''' Alignment targets. Point snaps to the nearest snap point. Line, LineX and LineY snap to the
    ''' nearest snap line of any direction, of a horizontal one, or of a vertical one. The Dir
    ''' values turn to a fixed 0, 90 or 45 degrees. None is never passed by this form.
    ''' </summary>
    Private Enum AlignObjectTypes
        None
        Point
        Line
        LineX
        LineY
        DirX
        DirY
        Dir45
    End Enum

#End Region
#Region "Class Level Variables"
    ''' <summary>
    ''' View being edited. It is also the first object added to myGRModel, so it is shown together
    ''' with its notes.
    ''' </summary>
    Private myView As cGrView2D
    Private myGRModel As cGraphicModel
    Private myClipShapes As cGraphicObjects
    Private myPageSetup As sPageSetup
    ''' <summary>
    ''' Corner of the view's outline when the view was handed in. The view is moved by minus these
    ''' while editing and by plus these in FormClosing.
    ''' </summary>
    Private myDx As Double
    Private myDy As Double
    ''' <summary>
    ''' Draw button last chosen; DrawEnded and SetDrawMode pick their behaviour from its Name. It
    ''' keeps its value after returning to selection mode.
    ''' </summary>
    Private myDrawTool As ToolStripButton
    Private myCurrDrawProps As sDrawProperties
    Private myCurrTextProps As sTextProperties
    ''' <summary>
    ''' Entity the viewer draws in object mode (a callout), or the text box just created. It is
    ''' Nothing while measuring or drawing dimension lines, which build their entity only when the
    ''' draw ends.
    ''' </summary>
    Private myCurrDrawObj As cGraphicEntity
    Private myCurrEntType As String
    Private myCurrEntID As String
    Private myEditNodes As Boolean = False
    ''' <summary>
    ''' Drawing scale of the view, taken from View2D.ScaleX and never below 1. It multiplies
    ''' measured lengths for dimension labels and is given to each added entity as ScaleFactor.
    ''' </summary>
    Private myVScale As Double = 1.0
    Private myMinLength As Double = 0.1
    Private myDefOffset As Double = -2.0
    Private myMergeTol As Double = 0.01
    ''' <summary>
    ''' WithEvents lets DrawEnded, MouseMoveEnded and ObjectsSelected be handled below; the viewer
    ''' itself is created in InitializeDisplay.
    ''' </summary>
    Private WithEvents myViewer As cGraphicViewerGDI
    Private myDrawData As sDrawConstraintData
    ''' <summary>
    ''' Application undo list saved by InitializeDisplay and put back by both closing handlers.
    ''' While the dialog is open, cApp.UndoList is a fresh list, so Undo here reaches only edits
    ''' made in this dialog.
    ''' </summary>
    Private myTempUndoList As cOperations
    ''' <summary>
    ''' Copy of the view's DrawViewFirst. miViewInFront toggles it and writes it back to the view.
    ''' </summary>
    Private myDrawViewFirst As Boolean
    Private myShowDrawForm As Boolean = False
    ''' <summary>
    ''' Moveable setting the view had on entry. It is switched off while editing and given back in
    ''' FormClosing.
    ''' </summary>
    Private myViewAllowMove As Boolean = False
    Private myUserResponse As UserResponseTypes = UserResponseTypes.Cancel

#End Region
#Region "Calculated Properties"

    ''' <summary>
    ''' Setting this property is what builds the editor, so it must happen before the form is used:
    ''' every handler relies on myGRModel, myViewer and myClipShapes, which InitializeDisplay
    ''' creates here. The getter returns the same view object that UpdateView writes into.
    ''' </summary>
    Public Property GRView2D() As cGrView2D
        Get
            Return myView
        End Get
        Set(ByVal value As cGrView2D)

            myView = value
            ' For example, ScaleX 50 keeps 50, while 0.5 or 0 becomes 1.0.
            myVScale = myView.View2D.ScaleX
            If myVScale < 1 Then myVScale = 1.0
            myView.Selectable = False
            myView.Selected = False
            ' Moving by the outline's first corner puts that corner at the origin. With X1 = 120
            ' and Y1 = 40 the view moves by (-120, -40), and FormClosing later moves it by (120,
            ' 40).
            myDx = myView.Outline.X1
            myDy = myView.Outline.Y1
            myView.Move(-myDx, -myDy, 0)

            ' The view is ghosted while editing and made unselectable above, so the view itself
            ' cannot be picked; both are undone on close.
            myView.Ghost = True
            ' DrawViewFirst is read before InitializeDisplay, which shows it as the check state of
            ' miViewInFront.
            myDrawViewFirst = myView.DrawViewFirst
            InitializeDisplay()
            ' A failure to repaint at this point is ignored, since the editor is already built.
            Try
                Me.Refresh()
            Catch ex As Exception

            End Try
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Read by the caller after the dialog closes to learn whether OK or Cancel ended it.
    ''' </summary>
    Public Function UserResponse() As UserResponseTypes
        Return myUserResponse
    End Function
#End Region

#Region "Control Event Handlers"

    ''' <summary>
    ''' Undoes what the GRView2D setter did to the view. It shifts the view back by (myDx, myDy),
    ''' makes it selectable and selected again, stops ghosting it and gives back its Moveable
    ''' setting. The application's undo list is restored, so this dialog's private entries are left
    ''' behind.
    ''' </summary>
    Private Sub frmRCDViewEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        myView.Selectable = True
        myView.Ghost = False
        myView.Move(myDx, myDy, 0)
        myView.Selected = True
        myView.Moveable = myViewAllowMove
        cApp.UndoList = myTempUndoList
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sizes the form to 90 percent of the primary screen's working area and centres it; a working
    ''' area of 1920 by 1040 gives 1728 by 936. Errors from the first repaint or the toolbar colour
    ''' fix are caught so the form still opens, and the help link is set either way.
    ''' </summary>
    Private Sub frmRCDViewEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Width = Screen.PrimaryScreen.WorkingArea.Width * 0.9
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height * 0.9
        Me.CenterToScreen()
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True
        Dim ErrNumber As Integer
        Try
            Me.Refresh()
            FixToolBarTranspareantColor(tbrMain)
        Catch ex As Exception
            ErrNumber = 1

        End Try
        SetSafeHelp(Me, hlpMain, 831)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Painting is handed to the viewer, which draws the model into picMain. Until GRView2D is set
    ''' there is no viewer, and nothing is drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        ' Draw the model
        If myViewer IsNot Nothing Then
            myViewer.RefreshDisplay()
        End If
    End Sub

    ''' <summary>
    ''' Also runs as the form closes and restores the same view flags and undo list as FormClosing,
    ''' but it sets Moveable to False and does not shift the view.
    ''' </summary>
    Private Sub frmRCDViewEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myView.Selectable = True
        myView.Ghost = False
        myView.Selected = True
        myView.Moveable = False
        cApp.UndoList = myTempUndoList
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the model back into the view, skipping the view itself at index 0 and deselecting
    ''' every object. Objects with no Tag are notes: the live ones go into the cleared DrawnEntities
    ''' list, while ones marked not alive by Delete or Cut are left out. Tagged objects are all
    ''' passed to UpdateViewEntities, whatever their Alive state.
    ''' </summary>
    Private Function UpdateView() As FunctionResponse
        Dim newView As New cGraphicEntities

        Dim myEntites As cGraphicEntities = myView.DrawnEntities
        myEntites.Clear()
        For i As Integer = 1 To myGRModel.GrObjects.Count - 1
            myGRModel.GrObjects.Item(i).Selected = False
            If myGRModel.GrObjects.Item(i).Tag Is Nothing Then
                If myGRModel.GrObjects.Item(i).Alive Then myEntites.Add(CType(myGRModel.GrObjects.Item(i), cGraphicEntity), "")
            Else
                newView.Add(CType(myGRModel.GrObjects.Item(i), cGraphicEntity), "")
            End If
        Next i
        Me.myView.UpdateViewEntities(newView)
    End Function

    ''' <summary>
    ''' Gives the caller a clone of the view rather than the object this dialog edits.
    ''' </summary>
    Public Function GetUpdatedView() As cGrView2D
        Return CType(myView.Clone, cGrView2D)
    End Function

    ''' <summary>
    ''' On a right click in select mode, this picks the context menu: mnuNoItem for an empty
    ''' selection, mnuOneTextDim otherwise. The three property and align items are re-enabled on
    ''' every press first. As a result, a single dimension line or callout disables text properties
    ''' and alignment, a single text box disables dimension-line properties, and a multiple
    ''' selection leaves all of them enabled.
    ''' </summary>
    Private Sub picMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMain.MouseDown
        miTextProps1.Enabled = True
        miDimLineProps1.Enabled = True
        miTxtAlign.Enabled = True
        Select Case e.Button
            Case MouseButtons.Right
                If myViewer.DrawMode = GrViewerModes.SelectGen Then
                    Select Case Me.myGRModel.SelectedObjects.Count
                        Case 0
                            mnuNoItem.Show(picMain, New Point(e.X, e.Y))
                        Case 1
                            ' ClassName strings differ in form from the GetType names used by the
                            ' copy and delete filters, for example "GrEntCOTextPointer" against
                            ' "SelteVo.cGrEntCOTextPointer".
                            Select Case myGRModel.SelectedObjects(0).ClassName
                                Case "GrEntDimLine", "GrEntCOTextPointer", "GrEntCOTwoDotCall"
                                    miTextProps1.Enabled = False
                                    miTxtAlign.Enabled = False
                                Case "GrEntTextInRect"
                                    miDimLineProps1.Enabled = False
                            End Select
                            mnuOneTextDim.Show(picMain, New Point(e.X, e.Y))
                        Case Else
                            mnuOneTextDim.Show(picMain, New Point(e.X, e.Y))
                    End Select
                End If
        End Select
        SetMenuBAr()

    End Sub
    ''' <summary>
    ''' Keys go to the viewer, which handles them for its current mode; only KeyUp also refreshes
    ''' the menu state through SetMenuBAr.
    ''' </summary>
    Private Sub frmA001RoofMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        myViewer.OnKeyDown(sender, e)

    End Sub

    Private Sub frmA001RoofMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        myViewer.OnKeyPress(sender, e)

    End Sub

    Private Sub frmA001RoofMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        myViewer.OnKeyUp(sender, e)
        SetMenuBAr()
    End Sub

#End Region

#Region "Model Level Event Handlers"

    ''' <summary>
    ''' Takes back the newest entry in cApp.UndoList. Entries this form knows how to reverse are
    ''' handled directly: added or pasted objects are marked not alive, deleted or cut ones are made
    ''' alive again, rotations are turned back by the stored angle, and aligned texts are moved and
    ''' turned back.
    ''' </summary>
    Private Sub miUndo_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miUndo.Click
        Dim iIndex As Integer = cApp.UndoList.Count - 1
        Dim myReturn As FunctionResponse = FunctionResponse.NotOK
        ' An empty list (Count 0 gives -1) changes nothing apart from the menu update.
        If iIndex >= 0 Then
            Dim myOper As cOperation = cApp.UndoList.Item(iIndex)
            Try

                'Check for somethings that can not be undone by reversing them
                Select Case myOper.IDName
                    ' Pasted or added objects are not removed from GrObjects, only marked not
                    ' alive, so UpdateView leaves them out of the view's notes.
                    Case "Paste", "Add Entity"
                        Dim i As Integer
                        For i = 0 To myOper.TargetObjets.Count - 1
                            Dim myGRObj As cGraphicObject = CType(myOper.TargetObjets.Item(i), cGraphicObject)
                            myGRObj.Alive = False
                        Next i
                        myGRModel.ClearSelection()
                        myViewer.RefreshDisplay()
                        cApp.UndoList.Remove(iIndex)
                        myReturn = FunctionResponse.OK
                    ' Delete and Cut only marked their objects not alive, so setting Alive back
                    ' restores them where they were.
                    Case "Delete", "Cut"
                        Dim i As Integer
                        For i = 0 To myOper.TargetObjets.Count - 1
                            Dim myGRObj As cGraphicObject = CType(myOper.TargetObjets.Item(i), cGraphicObject)
                            myGRObj.Alive = True
                        Next i
                        myReturn = FunctionResponse.OK
                    ' Parameters(0) is the angle the operation turned by, and each target is
                    ' turned by its negative; a stored 45 gives RotateZLocal(-45) for every
                    ' target.
                    Case "RotateLocal", "Rotate", "Local Rotation"
                        Dim i As Integer
                        For i = 0 To myOper.TargetObjets.Count - 1
                            Dim myGRObj As cGraphicObject = CType(myOper.TargetObjets.Item(i), cGraphicObject)
                            Dim myAngle As Double = CType(myOper.Parameters(0), Double)
                            myGRObj.RotateZLocal(-myAngle)
                        Next i
                        myReturn = FunctionResponse.OK
                    Case "Align Text"
                        ' Parameters(i) holds the angle the i-th text had and the move it was given.
                        For i As Integer = 0 To myOper.TargetObjets.Count - 1
                            Dim myText As cGrEntTextInRect = CType(myOper.TargetObjets.Item(i), cGrEntTextInRect)
                            Dim myOld() As Double = CType(myOper.Parameters(i), Double())
                            ' Worked case: a text at 30 degrees aligned with DirX got
                            ' RotateZLocal(30) and a zero move, and its entry holds {30, 0, 0}.
                            ' Undo moves it by (0, 0). If its Angle reads 0 after that align, undo
                            ' then calls RotateZLocal(0 - 30), the reverse of the earlier turn.
                            myText.Move(-myOld(1), -myOld(2), 0)
                            myText.RotateZLocal(myText.Angle - myOld(0))
                        Next i
                        myReturn = FunctionResponse.OK
                End Select
            Catch

            End Try

            ' An operation handled above is dropped from the list. Exceptions above are swallowed,
            ' so a failed special case falls through to the model's UndoEnitityOperation. If that
            ' also fails, the viewer's own undo is tried, which drops the entry if it undoes it.
            If myReturn = FunctionResponse.OK Then
                RefreshView()
                cApp.UndoList.Remove(iIndex)
            Else
                myReturn = myGRModel.UndoEnitityOperation(myOper)
                If myReturn = FunctionResponse.OK Then
                    cApp.UndoList.Remove(iIndex)
                Else
                    myViewer.UndoOperation()
                End If

            End If
        End If
        SetMenuBAr()
    End Sub

    ''' <summary>
    ''' Names the operation Undo will take back, using the IDName of the last entry.
    ''' </summary>
    Private Sub mbUndo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles miUndo.MouseEnter
        Dim iIndex As Integer = cApp.UndoList.Count - 1
        If iIndex >= 0 Then
            Dim myOper As cOperation = cApp.UndoList.Item(iIndex)
            miUndo.ToolTipText = "Undo " & myOper.IDName
        Else
            miUndo.ToolTipText = "Nothing to Undo"
        End If
    End Sub
    ''' <summary>
    ''' Fills the clipboard list with clones of the selected objects, leaving out the types listed
    ''' in the Select Case. The list is cleared only when something is selected, so Copy with no
    ''' selection keeps the old clipboard, while a selection made only of excluded types empties it.
    ''' </summary>
    Private Sub miCopy_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCopy.Click, miCopy2.Click, miCopy3.Click

        Dim Count As Integer = myGRModel.SelectedObjects.Count
        If Count > 0 Then
            myClipShapes.Clear()
            For i As Integer = 0 To Count - 1
                Dim myObj As cGraphicObject
                Dim myName As String = myGRModel.SelectedObjects(i).GetType.ToString()
                Select Case myName
                    ' Type names come from GetType.ToString, so they include the SelteVo
                    ' namespace. Renaming a class or the namespace stops the match here without
                    ' any error. Option Compare Text makes the match ignore case. Types listed
                    ' here are never put on the clipboard.
                    Case "SelteVo.cGrEntRebarCallExtent"
                    Case "SelteVo.cGREntRebarExtent"
                    Case "SelteVo.cGREntRebarExtentSingle"
                    Case "SelteVo.cGrEntCOTextPointer", "SelteVo.cGrEntCOTwoDotCall"
                    Case "SelteVo.cGrEntCOExtentWithDots"
                    Case "SelteVo.cGrEntCOExtents"

                    Case Else
                        myObj = CType(myGRModel.SelectedObjects(i).Clone, cGraphicObject)
                        myClipShapes.Add(myObj, "")
                End Select
            Next i
            myViewer.RefreshDisplay()
        End If
        SetMenuBAr()
    End Sub
    ''' <summary>
    ''' Adds a fresh clone of every clipboard object to the model, moved by (+0.2, +0.2). The
    ''' clipboard copies themselves never move, so pasting twice puts both copies at the same spot,
    ''' 0.2 along each axis from where the originals were copied.
    ''' </summary>
    Private Sub miPaste_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miPaste.Click, miPaste1.Click, miPaste4.Click, miPaste5.Click
        Dim lngCount As Integer = myClipShapes.Count
        Dim cutTendons As New cGraphicObjects
        If lngCount > 0 Then
            For i As Integer = 0 To lngCount - 1
                Dim lineObject As cGraphicObject

                'Get reference to the clonabe object
                lineObject = CType(myClipShapes.Item(i).Clone, cGraphicObject)

                'Offset the clonable object
                lineObject.Move(0.2, 0.2, 0)

                ' Objects with a DisplayTag take fresh draw, text and arrow settings from the view
                ' options stored under that tag. The cast to cGraphicEntity sits inside the Try,
                ' so an object that fails the cast is added unchanged.
                Try
                    Dim myEnt As cGraphicEntity = CType(lineObject, cGraphicEntity)
                    Dim myOldTag As String = lineObject.DisplayTag
                    If myEnt.DisplayTag <> "" Then
                        Dim myArrow1 As sArrowHead = cApp.GetArrow1PropsFromViewOpts(myOldTag)
                        Dim myArrow2 As sArrowHead = cApp.GetArrow2PropsFromViewOpts(myOldTag)
                        myEnt.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(myOldTag, OutputDevices.GDIPlus)
                        myEnt.TextProperties = cApp.GetTextPropertiesFromViewOpts(myOldTag, OutputDevices.GDIPlus)
                        myEnt.SetArrowEnd(myArrow2)
                        myEnt.SetArrowStart(myArrow1)
                    End If
                Catch ex As Exception

                End Try

                'Add the linebject to the model
                myGRModel.GrObjects.Add(lineObject, "")
                ' cutTendons collects every pasted object for a single Paste undo entry, which is
                ' recorded only when the clipboard held something.
                cutTendons.Add(lineObject, "")
            Next i
            myViewer.RefreshDisplay()
            cApp.UndoList.AddNew("Paste", cutTendons)
        End If
        SetMenuBAr()
    End Sub

    ''' <summary>
    ''' Marks each selected object not alive instead of removing it, so UpdateView drops it and Undo
    ''' can revive it; the listed excluded types are kept. The undo entry is added only when at
    ''' least one object was marked, but the selection is cleared either way.
    ''' </summary>
    Private Sub miDelete_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miDelete.Click, miDelete2.Click, miDelete3.Click
        Dim Count As Integer = myGRModel.SelectedObjects.Count
        Dim DelObjects As New cGraphicObjects
        If Count > 0 Then
            For i As Integer = 0 To Count - 1
                Dim myName As String = myGRModel.SelectedObjects(i).GetType.ToString()
                Select Case myName
                    Case "SelteVo.cGrEntRebarCallExtent"
                    Case "SelteVo.cGREntRebarExtent"
                    Case "SelteVo.cGREntRebarExtentSingle"
                    Case "SelteVo.cGrEntCOTextPointer", "SelteVo.cGrEntCOTwoDotCall"
                    Case "SelteVo.cGrEntCOExtentWithDots"
                    Case "SelteVo.cGrEntCOExtents"

                    Case Else
                        myGRModel.SelectedObjects(i).Alive = False
                        DelObjects.Add(myGRModel.SelectedObjects(i), "")
                End Select
            Next i
            If DelObjects.Count > 0 Then cApp.UndoList.AddNew("Delete", DelObjects)
            myGRModel.ClearSelection()
            RefreshView()
        End If
        SetMenuBAr()
    End Sub

    ''' <summary>
    ''' Copy and Delete together: each allowed object's clone goes to the clipboard and the object
    ''' itself is marked not alive, all under one Cut entry. As with Copy, the clipboard is cleared
    ''' first whenever there is a selection, even one made only of excluded types.
    ''' </summary>
    Private Sub miCut_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miCut.Click, miCut2.Click, miCut3.Click
        Dim Count As Integer = myGRModel.SelectedObjects.Count
        Dim DelObjects As New cGraphicObjects
        If Count > 0 Then
            myClipShapes.Clear()
            For i As Integer = 0 To Count - 1
                Dim myObj As cGraphicObject
                Dim myName As String = myGRModel.SelectedObjects(i).GetType.ToString()
                Select Case myName
                    Case "SelteVo.cGrEntRebarCallExtent"
                    Case "SelteVo.cGREntRebarExtent"
                    Case "SelteVo.cGREntRebarExtentSingle"
                    Case "SelteVo.cGrEntCOTextPointer", "SelteVo.cGrEntCOTwoDotCall"
                    Case "SelteVo.cGrEntCOExtentWithDots"
                    Case "SelteVo.cGrEntCOExtents"

                    Case Else
                        myObj = CType(myGRModel.SelectedObjects(i).Clone, cGraphicObject)
                        myClipShapes.Add(myObj, "")
                        myGRModel.SelectedObjects(i).Alive = False
                        DelObjects.Add(myGRModel.SelectedObjects(i), "")
                End Select

            Next i
            If DelObjects.Count > 0 Then cApp.UndoList.AddNew("Cut", DelObjects)
            myGRModel.ClearSelection()
            RefreshView()
        End If
        SetMenuBAr()
    End Sub

    Private Sub miRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRefresh.Click

    End Sub

    Private Sub miZoomIn_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomIn.Click
        myViewer.ZoomIn(0.1)
    End Sub

    Private Sub miZoomOut_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomOut.Click
        myViewer.ZoomOut(0.1)
    End Sub

    Private Sub miZoomPrevious_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZomPrevious.Click
        myViewer.ZoomPrevious()
    End Sub

    Private Sub miZoomWindow_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomWindow.Click
        ' ZoomWindow and MovePan only switch the viewer's mode; the viewer then takes the mouse
        ' input for them.
        myViewer.DrawMode = GrViewerModes.ZoomWindow
    End Sub

    Private Sub miZoomAll_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miZoomAll.Click
        ' ResetView(True) is the same call InitializeDisplay makes to show the model when the
        ' dialog opens.
        myViewer.ResetView(True)
    End Sub

    Private Sub miPan_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miPan.Click
        myViewer.DrawMode = GrViewerModes.MovePan
    End Sub

    ''' <summary>
    ''' These act on the model's selection or visibility and then redraw.
    ''' </summary>
    Private Sub mtSelectAll_Executed(ByVal sender As Object, ByVal e As System.EventArgs)
        myGRModel.SelectAll()
        RefreshView()
    End Sub


    Private Sub miZoomSelection_Executed(ByVal sender As Object, ByVal e As System.EventArgs)
        myViewer.ZoomSelection()
    End Sub

    Private Sub miHideSelection_Executed(ByVal sender As Object, ByVal e As System.EventArgs)
        myGRModel.HideSelected()
        RefreshView()
    End Sub

    Private Sub miShowAll_Executed(ByVal sender As Object, ByVal e As System.EventArgs)
        myGRModel.ShowAll()
        RefreshView()
    End Sub

    Private Sub miInvertSelection_Executed(ByVal sender As Object, ByVal e As System.EventArgs)
        myGRModel.InvertSelection()
        RefreshView()
    End Sub
#End Region

#Region "Viewer Events Handlers"
    ''' <summary>
    ''' Shared redraw used after changes to the model's contents or selection.
    ''' </summary>
    Private Function RefreshView() As FunctionResponse
        myViewer.RefreshDisplay()
    End Function

    ''' <summary>
    ''' Runs when the viewer finishes a draw. A callout drawn in object mode is added to the model,
    ''' and any other object drawn in that mode is marked not alive. The tool that started the draw
    ''' then decides what to build from the clicked points. Measuring and callouts set up the same
    ''' mode again so the user can keep going.
    ''' </summary>
    Private Sub myViewer_DrawEnded(ByVal Sender As cGraphicViewerGDI, ByVal Path As sPath2D) Handles myViewer.DrawEnded
        If (myViewer.DrawMode = GrViewerModes.DrawObject AndAlso Not myCurrDrawObj Is Nothing) Then
            Select Case myDrawTool.Name
                Case "miAddTextPointer"
                    AddEntitityToModel(myCurrDrawObj, True, True)
                Case Else
                    myCurrDrawObj.Alive = False
            End Select
        End If
        myViewer.RefreshDisplay()
        ' Tool names are compared as strings, so renaming one of these buttons stops its draw from
        ' being handled, with no error raised.
        Select Case myDrawTool.Name
            Case "miMeasure"
                SetMeasureMode()
            Case "miAddText"
                ' Path points are read from 1: a text box uses the single click, a two-point
                ' dimension the first two clicks, and a three-point dimension all three.
                AddTextBox(Path.Point(1))
            Case "miAddTextPointer"
                ' This runs after AddEntitityToModel above has taken the finished callout, so
                ' replacing myCurrDrawObj with a new one does not lose it.
                SetCalloutDraw()
            Case "miAddDim2P"
                AddDimLine2Point(Path.Point(1), Path.Point(2))
            Case "miAddDim3Pt"
                AddDimLine3Point(Path.Point(1), Path.Point(2), Path.Point(3))
        End Select
        ' SetDrawMode turns Undo off while drawing, and it comes back here once a draw finishes and
        ' has added its entry, if there is anything to undo.
        miUndo.Enabled = cApp.UndoList.Count > 0
        myViewer.RefreshDisplay()

    End Sub

    ''' <summary>
    ''' After a mouse move or a selection made in the viewer, the menu items are updated to match
    ''' the new selection.
    ''' </summary>
    Private Sub myViewer_MouseMoveEnded(ByVal Sender As cGraphicViewerGDI, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myViewer.MouseMoveEnded
        SetMenuBAr()
    End Sub

    Private Sub myViewer_ObjectsSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects) Handles myViewer.ObjectsSelected
        SetMenuBAr()
    End Sub
#End Region

#Region "Membrane Draw Commands"

    ''' <summary>
    ''' Each draw button hands itself to SetDrawMode, which uses the button's Name to choose the
    ''' viewer mode.
    ''' </summary>
    Private Sub miAddText_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miAddText.Click
        SetDrawMode(miAddText)
    End Sub

    Private Sub miAddTextPointer_Executed(ByVal sender As Object, ByVal e As System.EventArgs) Handles miAddTextPointer.Click
        SetDrawMode(miAddTextPointer)
    End Sub

#End Region

#Region "Select Commands"

    Private Sub miSelectByPointer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSelectByPointer.Click
        SetSelectByPointer()
    End Sub


#End Region

#Region "Membrane Draw Utilities"
    Private Sub miMeasure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miMeasure.Click
        SetDrawMode(miMeasure)
    End Sub

    Private Sub miAddDim3Pt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAddDim3Pt.Click
        SetDrawMode(miAddDim3Pt)
    End Sub

    ''' <summary>
    ''' The label text is the clicked distance times the view scale, in the user's working units.
    ''' Points 2.5 apart in a view scaled 20 give 50, which ConvertUnitAndFormatNumber formats as a
    ''' length.
    ''' </summary>
    Private Function AddDimLine2Point(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D) As FunctionResponse
        Dim Len As Double = inPt1.DistanceFromPoint(inPt2) * myVScale
        Dim myStr As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(Len, DataTypes.Length)
        Dim myDimLine As New cGrEntDimLine(inPt1, inPt2, myStr)
        myDimLine.ScaleFactor = myVScale
        AddEntitityToModel(myDimLine, True, True)
    End Function
    ''' <summary>
    ''' The length is measured between the first two clicks, as in the two-point form; the third
    ''' point goes only to the line's constructor.
    ''' </summary>
    Private Function AddDimLine3Point(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D) As FunctionResponse
        Dim Len As Double = inPt1.DistanceFromPoint(inPt2) * myVScale
        Dim myStr As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(Len, DataTypes.Length)
        Dim myDimLine As New cGrEntDimLine(inPt1, inPt2, inPt3, myStr)
        myDimLine.ScaleFactor = myVScale
        AddEntitityToModel(myDimLine, True, True)
    End Function
    ''' <summary>
    ''' Places a 0.1 by 0.1 text box reading Text at the clicked point and opens the viewer's
    ''' in-place editor on it before switching back to pointer selection, so typing edits the new
    ''' box at once. It is also kept as myCurrDrawObj and goes into the model with an Add Entity
    ''' undo entry.
    ''' </summary>
    Private Function AddTextBox(ByVal inPt As sPoint2D) As FunctionResponse
        myCurrDrawObj = New cGrEntTextInRect(inPt.X, inPt.Y, 0.1, 0.1, "Text")
        Dim myText As cGrEntTextInRect = CType(myCurrDrawObj, cGrEntTextInRect)
        myText.Selected = True
        myViewer.RefreshDisplay()
        myViewer.ActivateTextBoxEditing(myText)
        SetSelectByPointer()
        AddEntitityToModel(myCurrDrawObj, True, True)
    End Function

    ''' <summary>
    ''' Measuring draws a two-click line with no entity attached. DrawEnded just calls this again,
    ''' so nothing is added to the model.
    ''' </summary>
    Private Sub SetMeasureMode()
        myCurrDrawObj = Nothing
        myViewer.DrawMode = GrViewerModes.DrawLine
        myViewer.ObjectDrawEndMode = GrDrawEndModes.TwoClick
    End Sub

    Private Sub SetDimLineDraw()
        myCurrDrawObj = Nothing
        myViewer.DrawMode = GrViewerModes.DrawLine
        myViewer.ObjectDrawEndMode = GrDrawEndModes.TwoClick
    End Sub
    ''' <summary>
    ''' Three-point dimension lines end on the third click.
    ''' </summary>
    Private Sub SetDimLine3PtDraw()
        myCurrDrawObj = Nothing
        myViewer.DrawMode = GrViewerModes.DrawDimLine3Pt
        myViewer.ObjectDrawEndMode = GrDrawEndModes.ThreeClick
    End Sub
    ''' <summary>
    ''' Text boxes need one click, which DrawEnded receives as Path.Point(1).
    ''' </summary>
    Private Sub SetTextDraw()
        myViewer.DrawMode = GrViewerModes.DrawPoint
    End Sub
    ''' <summary>
    ''' Builds a callout with placeholder text at the origin, using the default note properties, and
    ''' lets the viewer draw it with two clicks. DrawEnded adds it to the model and calls this again
    ''' for the next callout.
    ''' </summary>
    Private Sub SetCalloutDraw()
        Dim CallOut2D As New sCallOut2D(" Text", 0, 0, 0.1, 0.1)
        CallOut2D.DrawProperties = myCurrDrawProps
        CallOut2D.TextProperties = myCurrTextProps
        myCurrDrawObj = New cGrEntCOTextPointer(CallOut2D)
        myViewer.SetDrawObjectMode(myCurrDrawObj, GrDrawEndModes.TwoClick, False)
    End Sub
    ''' <summary>
    ''' Same as SetCalloutDraw, with a callout drawn as an extent with dots at its ends.
    ''' </summary>
    Private Sub SetCalloutDotsDraw()
        Dim CallOut2D As New sCallOut2D(" Text", 0, 0, 0.1, 0.1)
        CallOut2D.DrawProperties = myCurrDrawProps
        CallOut2D.TextProperties = myCurrTextProps
        myCurrDrawObj = New cGrEntCOExtentWithDots(CallOut2D)
        myViewer.SetDrawObjectMode(myCurrDrawObj, GrDrawEndModes.TwoClick, False)
    End Sub
    ''' <summary>
    ''' Adds one object to the model with the current node display and the view scale, then records
    ''' an Add Entity entry so Undo can mark it not alive. The scale is set through a cast inside
    ''' the Try, so an object that fails the cast is still added.
    ''' </summary>
    Private Function AddEntitityToModel(ByVal inObj As cGraphicObject, ByVal inSelect As Boolean, ByVal inClearSelection As Boolean) As FunctionResponse
        Try
            inObj.ShowNodes = myEditNodes
            Dim myEnt As cGraphicEntity = CType(inObj, cGraphicEntity)
            myEnt.ScaleFactor = myVScale
        Catch ex As Exception

        End Try
        myGRModel.GrObjects.Add(inObj, "")
        ' With inClearSelection set, both NewSelection and the current selection are emptied.
        If inClearSelection Then
            myGRModel.NewSelection.Clear()
            myGRModel.ClearSelection()
        End If

        Dim newList As New cGraphicObjects
        newList.Add(inObj, "")
        cApp.UndoList.AddNew("Add Entity", newList)

        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Loads a list of entities without recording undo entries; InitializeDisplay uses it for the
    ''' view's own entities, so Undo cannot take the starting contents away.
    ''' </summary>
    Private Function AddEntitityListToModel(ByVal inList As cGraphicEntities, ByVal inSelect As Boolean, ByVal inClearSelection As Boolean) As FunctionResponse
        For i As Integer = 0 To inList.Count - 1
            Try
                inList.Item(i).ScaleFactor = myVScale
                inList.Item(i).ShowNodes = myEditNodes
            Catch ex As Exception

            End Try

            'Add the object to the modle
            myGRModel.GrObjects.Add(inList.Item(i), "")

        Next i
        RefreshView()
    End Function

#End Region

#Region "Mode Utilities"
    ''' <summary>
    ''' Builds the editing model: the view itself at index 0 (UpdateView starts at 1), then its
    ''' untagged notes (DrawnEntities) and its dimension lines and callouts as tagged entities. The
    ''' application's undo list is kept aside and an empty one is used while the dialog is open.
    ''' </summary>
    Private Function InitializeDisplay() As FunctionResponse
        myTempUndoList = cApp.UndoList
        cApp.UndoList = New cOperations
        myClipShapes = New cGraphicObjects
        ' The view's Moveable flag is saved for FormClosing and turned off while editing.
        myViewAllowMove = myView.Moveable
        myView.Moveable = False
        ' New notes carry no display tag, so they get the default note properties.
        myCurrDrawProps = cApp.GetDrawPropertiesFromViewOpts("", OutputDevices.GDIPlus)
        myCurrTextProps = cApp.GetTextPropertiesFromViewOpts("", OutputDevices.GDIPlus)

        myGRModel = New cGraphicModel
        myGRModel.GrObjects.Add(myView, "")
        ' The viewer draws into picMain and edits text through txtPic. Its grid and snap options
        ' start from the check state of the menu items, which their click handlers keep in step
        ' afterwards.
        myViewer = New cGraphicViewerGDI(picMain)
        With myViewer
            .GraphicModel = myGRModel
            .TextBox = txtPic
            .DimensionScale = myVScale
            .ShowGrid = miShowGrid.Checked
            .SnapGrid = miSnapGrid.Checked
            .SnapIntersections = miSnapIntersection.Checked
            .SnapLines = miSnapLines.Checked
            .SnapLineMids = miSnapMidPt.Checked
            .SnapPoints = miPoints.Checked
        End With
        AddEntitityListToModel(myView.DrawnEntities, False, False)
        AddEntitityListToModel(myView.GetViewEntities, False, False)
        miViewInFront.Checked = myDrawViewFirst
        SetSelectByPointer()
        ' Zooms to show the whole model, then sets the menu state for the starting selection.
        myViewer.ResetView(True)
        SetMenuBAr()
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Switches to a draw tool. The previous tool is unchecked through SetSelectionMode; then the
    ''' new one is checked and stored in myDrawTool, and its Name chooses how the viewer draws. Undo
    ''' is disabled for the draw. A button whose name matches no case still gets the cross cursor
    ''' and checked state, but leaves the viewer in SelectGen.
    ''' </summary>
    Private Sub SetDrawMode(ByVal inTool As ToolStripButton)
        SetSelectionMode(myDrawTool)
        picMain.Cursor = Cursors.Cross
        inTool.Checked = True
        miSelectByPointer.Checked = False
        myShowDrawForm = False
        miUndo.Enabled = False
        myDrawTool = inTool
        Select Case inTool.Name
            Case "miAddDim2P"
                SetDimLineDraw()

            Case "miAddText"
                SetTextDraw()
                myShowDrawForm = False

            Case "miAddTextPointer"
                SetCalloutDraw()

            Case "miDrawDotExtent"
                SetCalloutDotsDraw()

            Case "miAddDim3Pt"
                SetDimLine3PtDraw()

            Case "miMeasure"
                SetMeasureMode()
        End Select
        If myShowDrawForm Then

            Try

            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Returns the viewer to general selection: default cursor, pointer button checked, the stored
    ''' draw tool unchecked, and Undo enabled only if the list has entries. myDrawTool keeps its
    ''' value, so DrawEnded still sees the last tool's name.
    ''' </summary>
    Private Sub SetSelectionMode(ByVal inTool As ToolStripButton)
        miUndo.Enabled = cApp.UndoList.Count > 0
        picMain.Cursor = Cursors.Default
        miSelectByPointer.Checked = True
        myViewer.DrawMode = GrViewerModes.SelectGen
        If Not myDrawTool Is Nothing Then
            myDrawTool.Checked = False
        End If
    End Sub

    Private Sub SetSelectByPointer()
        SetSelectionMode(myDrawTool)

    End Sub
#End Region

#Region "User Interface Event Handlers"
    ''' <summary>
    ''' Opens the dimension-line dialog, filled from the first selected object's draw, text and
    ''' arrow settings. On OK the result goes to every selected dimension line and callout; text
    ''' boxes and other types are left alone.
    ''' </summary>
    Private Sub miDimLineProps3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDimLineProps3.Click, miDimLineProps.Click, miDimLineProps1.Click
        Dim Count As Integer = myGRModel.SelectedObjects.Count - 1
        If Count >= 0 Then
            Try

            Catch ex As Exception
            End Try
            Dim myText As cGraphicEntity = CType(myGRModel.SelectedObjects.Item(0), cGraphicEntity)
            Dim myTextProps As sTextProperties = myText.TextProperties
            Dim myDrawProps As sDrawProperties = myText.DrawProperties
            Dim myArr1 As sArrowHead = myText.GetArrowStart
            Dim myArr2 As sArrowHead = myText.GetArrowEnd
            Dim mysDimLineProps As New sDimLineProps(myDrawProps, myTextProps, myArr1, myArr2)
            Dim DimLineFrm As New fCDPrefDimLineProperties
            DimLineFrm.DimLineProps = mysDimLineProps
            DimLineFrm.ShowDialog()
            If DimLineFrm.UserResponse = UserResponseTypes.OK Then
                mysDimLineProps = DimLineFrm.DimLineProps
                For i As Integer = 0 To Count
                    Dim myEnt As cGraphicEntity = CType(myGRModel.SelectedObjects.Item(i), cGraphicEntity)
                    Select Case myEnt.ClassName
                        Case "GrEntDimLine", "GrEntCOTextPointer", "GrEntCOTwoDotCall"
                            myEnt.DrawProperties = mysDimLineProps.DrawProps
                            myEnt.TextProperties = mysDimLineProps.TextProps
                            myEnt.SetArrowStart(mysDimLineProps.Arrow1)
                            myEnt.SetArrowEnd(mysDimLineProps.Arrow2)
                            ' Clearing DisplayTag detaches the entity from the view options. Paste
                            ' reapplies those options only when the tag is set, so a pasted copy
                            ' keeps these hand-picked settings.
                            myEnt.DisplayTag = ""
                    End Select
                Next i
                myViewer.RefreshDisplay()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The text settings dialog follows the same flow, but on OK every selected object of any type
    ''' gets the settings and loses its DisplayTag.
    ''' </summary>
    Private Sub miTextProps3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miTextProps3.Click, miTextProps1.Click, miTextProps.Click
        Dim Count As Integer = myGRModel.SelectedObjects.Count - 1
        If Count >= 0 Then
            Dim myTextProps As sTextProperties = myGRModel.SelectedObjects.Item(0).TextProperties
            Dim TextFrm As New fCDPrefTextProperties
            TextFrm.TextProps = myTextProps
            TextFrm.ShowDialog()
            If TextFrm.UserResponse = UserResponseTypes.OK Then
                myTextProps = TextFrm.TextProps
                For i As Integer = 0 To Count
                    Dim myEnt As cGraphicObject = myGRModel.SelectedObjects.Item(i)
                    myEnt.TextProperties = myTextProps
                    myEnt.DisplayTag = ""

                Next i
                myViewer.RefreshDisplay()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each toggle flips the menu check and copies it to the viewer, so the menu item holds the
    ''' setting.
    ''' </summary>
    Private Sub miShowGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miShowGrid.Click
        miShowGrid.Checked = Not miShowGrid.Checked
        myViewer.ShowGrid = miShowGrid.Checked
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSnapGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSnapGrid.Click
        miSnapGrid.Checked = Not miSnapGrid.Checked
        myViewer.SnapGrid = miSnapGrid.Checked
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSnapIntersection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSnapIntersection.Click
        miSnapIntersection.Checked = Not miSnapIntersection.Checked
        myViewer.SnapIntersections = miSnapIntersection.Checked
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSnapLines_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSnapLines.Click
        miSnapLines.Checked = Not miSnapLines.Checked
        myViewer.SnapLines = miSnapLines.Checked
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miSnapMidPt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSnapMidPt.Click
        miSnapMidPt.Checked = Not miSnapMidPt.Checked
        myViewer.SnapLineMids = miSnapMidPt.Checked
        myViewer.RefreshDisplay()
    End Sub

    Private Sub miPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPoints.Click
        miPoints.Checked = Not miPoints.Checked
        myViewer.SnapPoints = miPoints.Checked
        myViewer.RefreshDisplay()
    End Sub

#End Region

#Region "Placement Commands"

    ''' <summary>
    ''' Z-order commands act on the whole selection at once and do nothing when nothing is selected.
    ''' </summary>
    Private Sub miBringForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If myGRModel.SelectedObjects.Count > 0 Then
            myGRModel.IncreaseZOrder(myGRModel.SelectedObjects)
            myViewer.RefreshDisplay()
        End If
    End Sub

    Private Sub miBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miBringToFront.Click
        If myGRModel.SelectedObjects.Count > 0 Then
            myGRModel.SetZOrderToTop(myGRModel.SelectedObjects)
            myViewer.RefreshDisplay()
        End If
    End Sub
    Private Sub miSendBackward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSendBackward.Click
        If myGRModel.SelectedObjects.Count > 0 Then
            myGRModel.DecreaseZOrder(myGRModel.SelectedObjects)
            myViewer.RefreshDisplay()
        End If
    End Sub
    Private Sub miSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSendToBack.Click
        If myGRModel.SelectedObjects.Count > 0 Then
            myGRModel.SetZOrderToBotttom(myGRModel.SelectedObjects)
            myViewer.RefreshDisplay()
        End If
    End Sub

    ''' <summary>
    ''' When checked, the view's ZOrder becomes Integer.MinValue; unchecked, it becomes
    ''' Integer.MaxValue. DrawViewFirst stores the choice on the view, so it lasts after the dialog
    ''' closes.
    ''' </summary>
    Private Sub miViewInFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miViewInFront.Click
        miViewInFront.Checked = Not miViewInFront.Checked
        myDrawViewFirst = miViewInFront.Checked
        If myDrawViewFirst Then
            myView.ZOrder = Integer.MinValue
        Else
            myView.ZOrder = Integer.MaxValue
        End If
        myView.DrawViewFirst = myDrawViewFirst
        myViewer.RefreshDisplay()
    End Sub
#End Region

#Region "Align Objects"

    ''' <summary>
    ''' Each align item passes its AlignObjectTypes value to AlignObjects.
    ''' </summary>
    Private Sub miAlignAlong45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlong45.Click
        AlignObjects(AlignObjectTypes.Dir45)
    End Sub

    Private Sub miAlignAlongHLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongHLine.Click
        AlignObjects(AlignObjectTypes.LineX)
    End Sub
    Private Sub miAlignAlongVLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongVLine.Click
        AlignObjects(AlignObjectTypes.LineY)
    End Sub
    Private Sub miAlignAlongLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongLine.Click
        AlignObjects(AlignObjectTypes.Line)
    End Sub
    Private Sub miAlignAlongPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongPoint.Click
        AlignObjects(AlignObjectTypes.Point)
    End Sub

    Private Sub miAlignAlongX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongX.Click
        AlignObjects(AlignObjectTypes.DirX)
    End Sub
    Private Sub miAlignAlongY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miAlignAlongY.Click
        AlignObjects(AlignObjectTypes.DirY)
    End Sub

    ''' <summary>
    ''' Lines up every selected dimension line and text box; callouts are skipped. A text box is
    ''' turned to the target angle and, for the line types, moved onto the nearest snap line; for
    ''' Nearest Point it is moved, unturned, onto the nearest snap point. One "Align Text" undo
    ''' entry takes back the texts turned or moved; dimension lines are not in it.
    ''' </summary>
    Private Sub AlignObjects(ByVal inType As AlignObjectTypes)
        Dim Index As Integer = myGRModel.SelectedObjects.Count - 1
        Dim ang As Double
        Dim newDx, newDy As Double
        Dim myTexts As New cGraphicObjects, myOlds As New List(Of Object)
        If Index >= 0 Then
            ' Snap lines and points are taken from the whole model once, before the loop; both
            ' lists are indexed from 1 below.
            Dim mySnapLines As sLines2D = myGRModel.GetSnapLines
            Dim mySnapPts As sPoints2D = myGRModel.GetSnapPoints
            For i As Integer = 0 To Index
                Dim myObj As cGraphicObject = myGRModel.SelectedObjects.Item(i)
                Select Case myObj.ClassName
                    ' A dimension line keeps Pt1 and its length; only Pt2 moves, staying on the
                    ' same side of Pt1 as before. The line modes and Point leave it as it is.
                    Case "GrEntDimLine"
                        Dim myLine As cGrEntDimLine = CType(myObj, cGrEntDimLine)
                        Dim Line2D As sLine2D = myLine.Line
                        Dim pt1 As sPoint2D = Line2D.Pt1
                        Dim Len As Double = Line2D.Length
                        Select Case inType
                            Case AlignObjectTypes.DirX
                                ' Pt1 (0, 0) and Pt2 (3, 4) give length 5, so DirX gives Pt2 (5,
                                ' 0) and DirY gives (0, 5). With Pt2 at (-3, 4), DirX gives (-5,
                                ' 0).
                                If Line2D.GetDx >= 0 Then
                                    Line2D.Pt2.X = Line2D.Pt1.X + Len
                                Else
                                    Line2D.Pt2.X = Line2D.Pt1.X - Len
                                End If
                                Line2D.Pt2.Y = Line2D.Pt1.Y
                            Case AlignObjectTypes.DirY
                                If Line2D.GetDy >= 0 Then
                                    Line2D.Pt2.Y = Line2D.Pt1.Y + Len
                                Else
                                    Line2D.Pt2.Y = Line2D.Pt1.Y - Len
                                End If
                                Line2D.Pt2.X = Line2D.Pt1.X

                            ' Each component is the length times cos 45 or sin 45, about 0.7071,
                            ' with the sign of the old dx or dy; Pt2 (3, 4) becomes about (3.536,
                            ' 3.536).
                            Case AlignObjectTypes.Dir45
                                Line2D.Pt2.X = Line2D.Pt1.X + If(Line2D.GetDx >= 0, Len, -Len) * Cos(PI / 4)
                                Line2D.Pt2.Y = Line2D.Pt1.Y + If(Line2D.GetDy >= 0, Len, -Len) * Sin(PI / 4)
                        End Select
                        ' The edited line is handed back through Line so the entity takes the new
                        ' end point.
                        myLine.Line = Line2D
                    ' Callouts fall into these empty cases and are left unchanged.
                    Case "GrEntCOTextPointer"
                    Case "GrEntCOTwoDotCall"
                    Case "GrEntTextInRect"
                        Dim myText As cGrEntTextInRect = CType(myObj, cGrEntTextInRect)
                        ' Text boxes are measured from their RefPoint. ang holds the target angle
                        ' in degrees, and 1000 means no turn; each mode that finds nothing to snap
                        ' to also sets 1000.
                        Dim myPt As sPoint2D = myText.TextBox.RefPoint
                        newDx = 0 : newDy = 0
                        Select Case inType
                            Case AlignObjectTypes.DirX
                                ang = 0.0
                            Case AlignObjectTypes.DirY
                                ang = 90.0
                            Case AlignObjectTypes.Dir45
                                ang = 45.0
                            Case AlignObjectTypes.LineX
                                'find nearest horizonatal line
                                Dim iIndex As Integer = 0
                                ' MinDist starts at Single.MaxValue and iIndex at 0, so iIndex
                                ' stays 0 when no snap line qualifies.
                                Dim MinDist As Double = Single.MaxValue
                                For j As Integer = 1 To mySnapLines.Count
                                    ' AngleDeg is rounded to a whole degree and made positive, so
                                    ' 179.6 counts as 180 and -0.4 as 0; only lines that end up as
                                    ' 0 or 180 count as horizontal here.
                                    Dim LineAngle As Integer = Abs(CInt(mySnapLines(j).AngleDeg))
                                    If LineAngle = 0 Or LineAngle = 180 Then
                                        'close enough get the distance and the closest point
                                        Dim d As Double = myPt.DistanceFromLine(mySnapLines.Item(j))
                                        If d < MinDist Then
                                            iIndex = j
                                            MinDist = d
                                        End If
                                    End If
                                Next
                                'found the closes line- if none get out
                                If iIndex > 0 Then
                                    'get the projectbion point
                                    Dim myProjPt As sPoint2D = mySnapLines(iIndex).GetNormalProjectionPoint(myPt)
                                    ' The text moves by the vector from its ref point to that
                                    ' point's projection on the line; from (2, 3) to a horizontal
                                    ' line at y = 5 the move is (0, 2).
                                    newDx = myProjPt.X - myPt.X
                                    newDy = myProjPt.Y - myPt.Y
                                    ang = 0.0
                                Else
                                    ang = 1000.0
                                End If
                            ' Same search for lines at 90 or 270 degrees after rounding, with the
                            ' text turned to 90.
                            Case AlignObjectTypes.LineY
                                'find nearest vertical line
                                Dim iIndex As Integer = 0
                                Dim MinDist As Double = Single.MaxValue
                                For j As Integer = 1 To mySnapLines.Count
                                    Dim LineAngle As Integer = Abs(CInt(mySnapLines(j).AngleDeg))
                                    If LineAngle = 90 Or LineAngle = 270 Then
                                        'close enough get the distance and the closest point
                                        Dim d As Double = myPt.DistanceFromLine(mySnapLines.Item(j))
                                        If d < MinDist Then
                                            iIndex = j
                                            MinDist = d
                                        End If
                                    End If
                                Next
                                'found the closest line- if none get out
                                If iIndex > 0 Then
                                    'get the projection point
                                    Dim myProjPt As sPoint2D = mySnapLines(iIndex).GetNormalProjectionPoint(myPt)

                                    newDx = myProjPt.X - myPt.X
                                    newDy = myProjPt.Y - myPt.Y
                                    ang = 90.0
                                Else
                                    ang = 1000.0
                                End If
                            ' Any snap line qualifies. The text turns to the nearest line's angle,
                            ' rounded and made positive, so a line at -30.2 degrees gives 30, and
                            ' the text moves onto that line.
                            Case AlignObjectTypes.Line
                                Dim iIndex As Integer = 0
                                Dim MinDist As Double = Single.MaxValue
                                For j As Integer = 1 To mySnapLines.Count
                                    Dim LineAngle As Integer = Abs(CInt(mySnapLines(j).AngleDeg))
                                    'close enough get the distance and the closest point
                                    Dim d As Double = myPt.DistanceFromLine(mySnapLines.Item(j))
                                    If d < MinDist Then
                                        iIndex = j
                                        MinDist = d
                                    End If
                                Next
                                'found the closest line- if none get out
                                If iIndex > 0 Then
                                    'get the projection point
                                    ang = Abs(CInt(mySnapLines(iIndex).AngleDeg))
                                    Dim myProjPt As sPoint2D = mySnapLines(iIndex).GetNormalProjectionPoint(myPt)

                                    newDx = myProjPt.X - myPt.X
                                    newDy = myProjPt.Y - myPt.Y
                                Else
                                    ang = 1000.0
                                End If

                            ' The text only moves, onto the closest snap point. newDx and newDy
                            ' stay 0 when there are no snap points, and then nothing is recorded
                            ' for it.
                            Case AlignObjectTypes.Point
                                'find nearest snap point, no turn
                                Dim MinDist As Double = Single.MaxValue
                                For j As Integer = 1 To mySnapPts.Count
                                    Dim d As Double = myPt.DistanceFromPoint(mySnapPts(j))
                                    If d < MinDist Then
                                        newDx = mySnapPts(j).X - myPt.X
                                        newDy = mySnapPts(j).Y - myPt.Y
                                        MinDist = d
                                    End If
                                Next
                                ang = 1000.0
                        End Select

                        ' A text goes on the undo record when it is turned or moved at all. The
                        ' Dir modes always set an angle, so they always record it, even for a text
                        ' already aligned. Its old angle is saved before the turn, in the same
                        ' order as myTexts, which Undo relies on.
                        If ang < 1000 Or newDx <> 0 Or newDy <> 0 Then
                            myTexts.Add(myText, "")
                            myOlds.Add(New Double() {myText.Angle, newDx, newDy})
                        End If
                        If ang < 1000 Then
                            ' The turn passed is the old angle minus the target: a text at 30
                            ' degrees aligned with DirX gets RotateZLocal(30), and with Dir45 it
                            ' gets RotateZLocal(-15).
                            Dim MyDelRotDegs As Double = -myText.Angle + ang
                            myText.RotateZLocal(-MyDelRotDegs)
                        End If
                        ' The move runs for every text box; it is (0, 0) when nothing was found or
                        ' a Dir mode was used.
                        myText.Move(newDx, newDy, 0)

                End Select
            Next i
            ' One entry covers all texts changed by this call, with myOlds as its parameters.
            If myTexts.Count > 0 Then cApp.UndoList.AddNew("Align Text", myTexts, myOlds.ToArray)
            myViewer.RefreshDisplay()
        End If
        SetMenuBAr()
    End Sub
#End Region

#Region "User Interface Commands"
    Private Sub miOK_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miOK.Click
        ' Edits are copied into myView only here. Cancel skips this step, and myUserResponse
        ' starts as Cancel, so closing the window any other way also counts as Cancel. A text still
        ' being typed is committed and drawn first, so it goes into the view as shown.
        myViewer.EndTextEditing()
        myViewer.RefreshDisplay()
        UpdateView()
        myUserResponse = UserResponseTypes.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without running UpdateView; the closing handlers still put the view back in place.
    ''' </summary>
    Private Sub miCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miCancel.Click
        myUserResponse = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the print dialog for myView itself while it is still moved to the origin and ghosted.
    ''' UpdateView has not run, so notes added in this dialog are not yet in the view's entity
    ''' lists. Any failure is reported through cApp.HandleException, and the cursor is reset either
    ''' way.
    ''' </summary>
    Private Sub miPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim PrintFrm As New fCDFilePrintView
            PrintFrm.Cursor = Cursors.WaitCursor
            PrintFrm.GrView = Me.myView
            PrintFrm.ShowDialog()
            Me.Refresh()
            Me.Cursor = Cursors.Default
            PrintFrm.Dispose()
        Catch ex As Exception
            cApp.HandleException(ex, "MainDetailing.PrintCurrentView", "Unable to Print Current View", ExceptionActions.ShowMessageAndLog)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
#End Region

    ''' <summary>
    ''' Keeps the menu state in step with the undo list, the selection and the clipboard. Copy, Cut,
    ''' Delete and the align items in every menu are enabled only when the selection holds at least
    ''' one object outside the excluded types, the same ones Copy, Cut and Delete skip. A selection
    ''' made only of those types leaves the items disabled.
    ''' </summary>
    Private Sub SetMenuBAr()
        If cApp.UndoList.Count > 0 Then
            miUndo.Enabled = True
        Else
            miUndo.Enabled = False
        End If
        Dim Count As Integer = myGRModel.SelectedObjects.Count
        Dim iActions As Integer = 0
        If Count > 0 Then
            For i As Integer = 0 To Count - 1
                Dim myName As String = myGRModel.SelectedObjects(i).GetType.ToString()
                Select Case myName
                    Case "SelteVo.cGrEntRebarCallExtent"
                    Case "SelteVo.cGREntRebarExtent"
                    Case "SelteVo.cGREntRebarExtentSingle"
                    Case "SelteVo.cGrEntCOTextPointer", "SelteVo.cGrEntCOTwoDotCall"
                    Case "SelteVo.cGrEntCOExtentWithDots"
                    Case "SelteVo.cGrEntCOExtents"

                    Case Else
                        iActions += 1
                End Select
            Next i
        End If
        If iActions > 0 Then
            miCopy.Enabled = True
            miCut.Enabled = True
            miDelete.Enabled = True

            miCopy2.Enabled = True
            miCut2.Enabled = True
            miDelete2.Enabled = True

            miCopy3.Enabled = True
            miCut3.Enabled = True
            miDelete3.Enabled = True

            miAlignAlong45.Enabled = True
            miAlignAlongHLine.Enabled = True
            miAlignAlongVLine.Enabled = True
            miAlignAlongLine.Enabled = True
            miAlignAlongPoint.Enabled = True
            miAlignAlongX.Enabled = True
            miAlignAlongY.Enabled = True

        Else
            miCopy.Enabled = False
            miCut.Enabled = False
            miDelete.Enabled = False

            miCopy2.Enabled = False
            miCut2.Enabled = False
            miDelete2.Enabled = False

            miCopy3.Enabled = False
            miCut3.Enabled = False
            miDelete3.Enabled = False

            miAlignAlong45.Enabled = False
            miAlignAlongHLine.Enabled = False
            miAlignAlongVLine.Enabled = False
            miAlignAlongLine.Enabled = False
            miAlignAlongPoint.Enabled = False
            miAlignAlongX.Enabled = False
            miAlignAlongY.Enabled = False


        End If
        ' The paste items follow the clipboard, which only Copy and Cut fill.
        If myClipShapes.Count > 0 Then
            miPaste.Enabled = True
            miPaste1.Enabled = True
            miPaste4.Enabled = True
            miPaste5.Enabled = True
        Else
            miPaste.Enabled = False
            miPaste1.Enabled = False
            miPaste4.Enabled = False
            miPaste5.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The menus are updated again after each mouse release in the picture box.
    ''' </summary>
    Private Sub picMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMain.MouseUp
        SetMenuBAr()
    End Sub


End Class

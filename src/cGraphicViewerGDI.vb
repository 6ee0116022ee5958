' Renders a 2D model in a picture box and turns mouse and key input into selection, moves, pan,
' zoom, snapped drawing, text editing, alignment and undoable edits. SetPaperTransforms derives
' myCurrWin's scale and offset from the view bounds and box size, and every coordinate conversion
' uses them. RefreshDisplay paints image, grid, model and overlays into an off-screen bitmap and
' copies it to the screen; rubber bands drawn on the screen vanish at the next refresh. Mouse
' handlers, which need the picture box and model set, record raw and snapped points in
' myCurrMouse, branch on the mode and collect drawings in the 1-based myMouseTrack.
Option Compare Text
Partial Public Class cGraphicViewerGDI
   '-------------------------------------------------------------------------------------
   Public Event ObjectsSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects)
   Public Event HoverSelected(ByVal Sender As cGraphicViewerGDI, ByVal SelList As cGraphicObjects)
   ''' <summary>
   ''' Raised when a drawing finishes: on mouse-up once enough points exist, on double-click, on
   ''' Enter, or when an object draw reaches its click count. Path is the track of snapped, rounded
   ''' projected points starting at index 1, and the viewer clears its track right after raising the
   ''' event.
   ''' </summary>
   Public Event DrawEnded(ByVal Sender As cGraphicViewerGDI, ByVal Path As sPath2D)
   ''' <summary>
   ''' Raised by Escape during a point, line or rectangle drawing, or during a poly-type drawing
   ''' that has at most one point left; the viewer keeps its mode and its track, so the reaction is
   ''' up to the handler.
   ''' </summary>
   Public Event DrawCancelled(ByVal Sender As cGraphicViewerGDI, ByVal DrawMode As GrViewerModes)
   Public Event DrawMouseDown(ByVal Sender As cGraphicViewerGDI, ByVal e As System.Windows.Forms.MouseEventArgs)
   Public Event MouseMoveEnded(ByVal Sender As cGraphicViewerGDI, ByVal e As System.Windows.Forms.MouseEventArgs)
   ''' <summary>
   ''' Raised by the Delete key while HandleDelete is on, with the selection as it stood before the
   ''' viewer clears it; the objects are only marked not alive, and the "Delete" undo entry can
   ''' revive them.
   ''' </summary>
   Public Event ObjectsDeleted(ByVal DelObjs As cGraphicObjects)
   Public Event TextEdited(ByVal Sender As cGraphicViewerGDI, ByVal SourceID As String, _
                           ByVal outText As String)
   ''' <summary>
   ''' Carries the whole sequence typed since the last Enter, without carriage return, line feed or
   ''' backspace; after Enter consumes the sequence it is raised once more with an empty string.
   ''' </summary>
   Public Event KeyPressed(ByVal outKeySeq As String)

   '-------------------------------------------------------------------------------------
#Region "Declarations"
   '-------------------------------------------------------------------------------------
   Private WithEvents myPic As PictureBox
   ''' <summary>
   ''' In-place editor placed over a text object by StartTextEditing; Initialize creates a hidden
   ''' one, which the TextBox property can replace, and its TextChanged handler widens it to fit the
   ''' text.
   ''' </summary>
   Private WithEvents myTB As TextBox
   ''' <summary>
   ''' Set by SetDrawTextBoxes; RefreshDrawingTextBoxes writes nothing while it is False, so the
   ''' five boxes below may stay Nothing until then.
   ''' </summary>
   Private myUseDrawTBs As Boolean
   ''' <summary>
   ''' The Tag SetDrawTextBoxes gives each box ("X1Y1", "X2Y2", "DxDy", "L", "Angle") picks the
   ''' branch ProcessDrawTextboxEnter uses to turn typed text into a track point.
   ''' </summary>
   Private WithEvents myTBX1Y1 As TextBox
   Private WithEvents myTBX2Y2 As TextBox
   Private WithEvents myTBDxDy As TextBox
   Private WithEvents myTBLenth As TextBox
   Private WithEvents myTBAngle As TextBox

   ''' <summary>
   ''' Raised by GenerateSnapEntities with the number of snap points found when it passes
   ''' myMaxSnapPoints and point, midpoint and intersection snapping are switched off.
   ''' </summary>
   Public Event SnapPointsDeactivated(ByVal PointCount As Integer)
   ''' <summary>
   ''' Raised when the model's snap lines outnumber myMaxSnapLines; line and normal snapping are
   ''' then switched off and the snap line list stays empty.
   ''' </summary>
   Public Event SnapLinesDeactivated(ByVal LineCount As Integer)
   '-------------------------------------------------------------------------------------
   Private WithEvents myDrawDataForm As fCDGenGRDrawControls

   Private WithEvents mySelListForm As fCDGenGRSelectedList
   Private myFocusTB As TextBox 'holds Enter focus textbox
   '-------------------------------------------------------------------------------------
   Private myComboBox1 As ComboBox
   Private myComboBox2 As ComboBox
   ''' <summary>
   ''' The mouse button handlers, RefreshDisplay and GenerateSnapEntities do nothing while no model
   ''' is set.
   ''' </summary>
   Protected myModel As cGraphicModel ' the model
   ''' <summary>
   ''' Graphics of the picture box itself, replaced by RefreshDisplay with the one it copied the
   ''' buffer through. Rubber bands, zoom and selection rectangles and pick-list captions are drawn
   ''' on it directly, not into the buffer, so the next refresh wipes them.
   ''' </summary>
   Private myPaper As Graphics ' the Graphic Paper
   Private myPen As Pen
   Private myBrush As Brush
   ''' <summary>
   ''' What DrawnImage returns: the shared buffer after a refresh, or the separate bitmap DrawnImage
   ''' last built.
   ''' </summary>
   Private myImage As Bitmap   'canvas holder image
   ''' <summary>
   ''' Off-screen buffer, at least 2000 by 2000 pixels and at least the size of the primary screen,
   ''' drawn through myGrBM; every layer is painted here first and then copied unscaled to the
   ''' screen.
   ''' </summary>
   Private myBM As Bitmap
   Private myGrBM As Graphics
   ''' <summary>
   ''' Copied into cApp on every RefreshDisplay, and its positive text, arrow and line sizes become
   ''' cApp's current sizes.
   ''' </summary>
   Private myViewSettings As sViewSettings
   Private myPaperGrid As cPaperGrid
   Private myBackImage As Image
   Private myImageDrawOpts As sImageDrawOpts
   Private myShowGrid As Boolean
   Private myShowImage As Boolean
   Private myShowHover As Boolean = False
   Private myShowSelCords As Boolean = True
   Private mySnapGrid As Boolean
   Private mySnapPoints As Boolean
   Private mySnapLineMids As Boolean
   Private mySnapLines As Boolean
   Private mySnapIntersections As Boolean
   Private mySnapNormals As Boolean
   Private myDrawSnapPoint As Boolean
   Private myDrawSnapLine As Boolean
   Private myDrawSnapObject As Boolean
   ''' <summary>
   ''' What the cursor was last snapped to; DrawLocalObjects draws each of these only while the
   ''' matching myDrawSnap flag above is set, and the snap routines clear those flags before each
   ''' new attempt.
   ''' </summary>
   Private mySnapPoint As sPoint2D
   Private mySnapLine As sLine2D
   Private mySnapObject As sRectangle2D
   ''' <summary>
   ''' Limits for GenerateSnapEntities: a model yielding more snap points or lines than these turns
   ''' the matching snapping off rather than keeping the list; the intersection search visits every
   ''' pair of lines, 124,750 pairs for 500 lines.
   ''' </summary>
   Private myMaxSnapPoints As Integer = 500
   Private myMaxSnapLines As Integer = 500
   Private myAllowSelect As Boolean = True
   Private myAllowMove As Boolean = True
   Private myAllowDelete As Boolean = True
   Private myAutoPanOff As Boolean = True
   ''' <summary>
   ''' Set while a left drag in selection mode moves the selected objects; MouseMove clears it at
   ''' every move and sets it again in that branch. While set, RefreshDisplay draws the local
   ''' overlays and the snap routines also work in SelectGen mode.
   ''' </summary>
   Private myIsModelMoving As Boolean = False
   Private myModelMoveStarted As Boolean = False
   Private myAllowMultiSelect As Boolean = False
   ''' <summary>
   ''' Set after the user confirms the pick-list dialog in MouseDown; the next left press in
   ''' SelectGen then skips hit-testing once and clears the flag again.
   ''' </summary>
   Private mySkipSelectByMouse As Boolean = False
   ''' <summary>
   ''' Degrees of Z rotation that RotateModelBasedOnMouseMove makes from a horizontal drag across
   ''' the whole picture width.
   ''' </summary>
   Private myMaxAngZ As Double = 90
   Private myCalledInternal As Boolean
   Private myHandleDelete As Boolean = True
   Private myShowLockSymbol As Boolean = False
   ''' <summary>
   ''' myTextBoxActive: the in-place editor is open; myTextSourceObj: the text object being or about
   ''' to be edited; myTextBoxActiveForDblClick: EditTextBox has armed editing for a later
   ''' double-click or Enter.
   ''' </summary>
   Private myTextBoxActive As Boolean
   Private myTextSourceObj As cGraphicObject
   Private myTextBoxActiveForDblClick As Boolean
   '---------------------------------------------------
   Private myMouseTrack As sPath2D 'array of points defining movments 
   ''' <summary>
   ''' Drag state handed to the model in selection mode: DownX/DownY is the raw press point, X/Y the
   ''' snapped current point and OldX/OldY the point of the previous move, which SnapMouseCords also
   ''' reads to decide whether the cursor moved far enough to snap to the grid.
   ''' </summary>
   Private myMouseMovement As sMouseMovement
   ''' <summary>
   ''' Press, move and release of the mouse, each with device pixels, raw projected and snapped
   ''' projected coordinates; Down.Active tells MouseMove and MouseUp that a press on this box is
   ''' still in progress.
   ''' </summary>
   Private myCurrMouse As sCurrentMouse
   ''' <summary>
   ''' Set by OnKeyDown and cleared by OnKeyUp; MouseDown reads the stored arguments for Shift-click
   ''' selection, so the host has to forward its key events for that to work.
   ''' </summary>
   Private myKeyDown As Boolean 'state of last key
   Private myKeyEventArgs As System.Windows.Forms.KeyEventArgs
   '---------------------------------------------------
   '----------------------------------------------------
   Private myDrawBusy As Boolean  'true as long as we are in refresh
   ''' <summary>
   ''' Set by the first click of a multi-point drawing and cleared when the drawing ends or DrawMode
   ''' changes; while it is set, mouse moves with no button held draw the rubber band.
   ''' </summary>
   Private myContDrawActive As Boolean 'continious draw active 
   ''' <summary>
   ''' Clicks counted during an object draw; CheckAndTerminateObjectDraw compares it with the end
   ''' mode.
   ''' </summary>
   Private myObjDrawClickCount As Integer
   Private myDrawMode As GrViewerModes
   Private myObjDrawEnd As GrDrawEndModes
   ''' <summary>
   ''' Constraint type and values (dx/dy, length, angle, auto-off) read by GetConstraintCords; kept
   ''' in step with the draw control form in both directions.
   ''' </summary>
   Private myDrawConstData As sDrawConstraintData
   Private myTempObjList As cGraphicObjects
   ''' <summary>
   ''' Snap targets built by GenerateSnapEntities, 1-based, rebuilt on every mouse press and
   ''' whenever a snap option changes.
   ''' </summary>
   Private mySnapPtList As sPoints2D
   Private mySnapLinList As sLines2D
   ''' <summary>
   ''' Snap radius in projected units; while myAutoSnapDist is True, SetPaperTransforms resets it to
   ''' 10 pixels' worth on each refresh, e.g. 0.25 at 40 pixels per unit.
   ''' </summary>
   Private mySnapDist As Double = 0.1
   Private myAutoSnapDist As Boolean = True
   '-------------------------------------------------------------
   Private myDoubleBuffer As Boolean
   ''' <summary>
   ''' Current projected-to-device mapping; scale and offset are recomputed by SetPaperTransforms on
   ''' each refresh, while the margins and ZoomFact carry over and ZoomFact is multiplied by each
   ''' zoom step.
   ''' </summary>
   Protected myCurrWin As sViewWindow
   ''' <summary>
   ''' Cursors indexed by GrCursorTypes value, holding the system default for any type whose
   ''' resource failed to load.
   ''' </summary>
   Private myCursors() As Cursor
   '------------------------------------------------------------
   Private myDefWin As sViewWindow
   Private myTempWin As sViewWindow
   ''' <summary>
   ''' myViewBounds is the projected rectangle to show (one axis may show more to keep the aspect
   ''' ratio), myBasicBounds the extent from the last ResetView that the background image is fitted
   ''' to, and myOldBounds the bounds before the last zoom, for ZoomPrevious.
   ''' </summary>
   Private myViewBounds As sBounds2D
   Private myBasicBounds As sBounds2D
   Private myOldBounds As sBounds2D
   ''' <summary>
   ''' Characters typed since the last Enter, parsed by ProcessKeyboardCommand.
   ''' </summary>
   Private myKeySeq As String
   ''' <summary>
   ''' Coarse grouping of the viewer modes that the Escape key acts on.
   ''' </summary>
   Private Enum BasicDrawModes
      None
      Selection
      DrawLine
      DrawPoly
      DrawObject
      ZoomPan
   End Enum
   ''' <summary>
   ''' Projected point (x, y) appears at device X = OffsetX + x*ScaleX and Y = Height - (OffsetY +
   ''' y*ScaleY), the flip making projected Y point up; the margins are fractions of the picture box
   ''' size and Width/Height its size in pixels.
   ''' </summary>
   Protected Structure sViewWindow
      Dim ScaleX As Double
      Dim ScaleY As Double
      Dim OffsetX As Double
      Dim OffsetY As Double
      Dim MarLeft As Double
      Dim MarRight As Double
      Dim MarTop As Double
      Dim MarBot As Double
      Dim Width As Double
      Dim Height As Double
      Dim ZoomFact As Double
   End Structure
   ''' <summary>
   ''' Factor between projected units and the numbers shown to the user: FormatLength, the status
   ''' readouts and the length labels multiply by it, while typed constraint lengths and offsets are
   ''' divided by it. Example: with 2, a projected length of 5 shows as 10.
   ''' </summary>
   Private myDimScale As Double = 1
   ''' <summary>
   ''' Decimals kept when track points are rounded and, through FormatLength, the precision of the
   ''' coordinate boxes.
   ''' </summary>
   Private myNDigits As Integer = 3
   Private myBackColor As System.Drawing.Color
   ''' <summary>
   ''' Clones made by SelectionCut or SelectionCopy; SelectionPaste clones them again, so one
   ''' clipboard can be pasted any number of times.
   ''' </summary>
   Private myClipObjects As New cGraphicObjects
   ''' <summary>
   ''' Entries taken off the undo list by UndoOperation, newest last, for RedoOperation. They hold
   ''' only while the undo list keeps the count myRedoCount it had after the last undo or redo.
   ''' </summary>
   Private myRedoList As New cOperations
   Private myRedoCount As Integer
   Private myHoverList As New cGraphicObjects
   ''' <summary>
   ''' Position of the grabbed sizing handle at the press, kept for the "MoveHandleTo" undo entry
   ''' that MouseUp records.
   ''' </summary>
   Private mySelHandleMouseDownCords As sPoint2D
   ''' <summary>
   ''' Object reshaped by track points 1 and 2 during DrawObject mode, set by SetDrawObjectMode.
   ''' </summary>
   Private myMouseDrawObj As cGraphicObject
   Private myZoomCur As Cursor
   ''' <summary>
   ''' While True, the editor's TextChanged handler leaves the editor's size alone.
   ''' </summary>
   Private mySkipTBEvents As Boolean = False
#End Region
#Region "Constructor"
   '-------------------------------------------------------------------------------------
   Public Sub New(ByVal inPic As PictureBox)
      ' Initialize must run before the picture box is assigned, since the PicBox setter clears the
      ' buffer that Initialize creates.
      MyBase.New()
      Me.Initialize()
      Me.PicBox = inPic
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub New()
      ' A viewer made this way has no picture box yet; PicBox must be set before RefreshDisplay,
      ' DrawMode or any mouse input.
      MyBase.New()
      Me.Initialize()
   End Sub
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Sets the viewer up: the off-screen buffer (as large as the screen, so any picture box fits),
   ''' pens, cursors, paper grid, an empty mouse track, the default window (10% margins, zoom 1)
   ''' over unit bounds, white paper and the general selection mode.
   ''' </summary>
   Private Sub Initialize()
      ' The buffer is never smaller than 2000 by 2000; reading the screen size is wrapped so a
      ' failure there keeps that size.
      Dim lW As Integer = 2000
      Dim lH As Integer = 2000
      Try
         If Screen.PrimaryScreen IsNot Nothing Then
            lW = Math.Max(lW, Screen.PrimaryScreen.Bounds.Width)
            lH = Math.Max(lH, Screen.PrimaryScreen.Bounds.Height)
         End If
      Catch ex As Exception
      End Try
      myBM = New Bitmap(lW, lH)
      myGrBM = Graphics.FromImage(myBM)
      myImage = myBM
      myPen = New Pen(Color.Black, 1)
      myBrush = New SolidBrush(Color.Black)
      myBackColor = Color.White
      myDoubleBuffer = True
      ' Sized one past the number of cursor types and indexed by enum value; every slot starts as
      ' the default cursor before the custom ones are loaded over it.
      ReDim myCursors(System.Enum.GetValues(GetType(GrCursorTypes)).Length)
      For Each lType As GrCursorTypes In System.Enum.GetValues(GetType(GrCursorTypes))
         myCursors(lType) = System.Windows.Forms.Cursors.Default
      Next
      AddCursor(GrCursorTypes.MoveX, "MoveX")
      AddCursor(GrCursorTypes.MoveY, "MoveY")
      AddCursor(GrCursorTypes.SizeX, "SizeX")
      AddCursor(GrCursorTypes.SizeY, "SizeY")
      AddCursor(GrCursorTypes.SizeXY, "SizeXY")
      AddCursor(GrCursorTypes.SizeRotate, "RotateHandle")
      AddCursor(GrCursorTypes.ZoomWin, "ZoomWindow")
      ' Kept because the DrawMode setter shows this cursor for ZoomWindow.
      myZoomCur = myCursors(GrCursorTypes.ZoomWin)
      myPaperGrid = New cPaperGrid
      myMouseTrack.Clear()
      myTB = New TextBox
      myTB.Visible = False
      ' Default window: a 10% margin on each side and zoom 1; SetMargins changes these margins and
      ' ResetView copies the whole window back into the current one.
      myDefWin.ZoomFact = 1
      myDefWin.MarLeft = 0.1
      myDefWin.MarRight = 0.1
      myDefWin.MarTop = 0.1
      myDefWin.MarBot = 0.1
      myCurrWin = myDefWin
      ' Unit bounds stand until ResetView takes the model's projected bounds.
      myViewBounds = New sBounds2D(0, 0, 1, 1)
      myBasicBounds = myViewBounds
      myOldBounds = myViewBounds
      myDrawMode = GrViewerModes.SelectGen
      myObjDrawEnd = GrDrawEndModes.FullAuto
   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub AddCursor(ByVal inCursor As GrCursorTypes, ByVal inFile As String)
      ' A cursor that fails to load stays the system default.
      Try
         myCursors(inCursor) = cApp.GetCursorFromResources(inCursor)
      Catch ex As Exception
         myCursors(inCursor) = System.Windows.Forms.Cursors.Default
      End Try
   End Sub
#End Region
#Region "Properties"

   '-------------------------------------------------------------------------------------
   Public Property PicBox() As System.Windows.Forms.PictureBox
      Get
         Return Me.myPic
      End Get
      Set(ByVal Value As System.Windows.Forms.PictureBox)
         ' Assigning a box creates its screen Graphics and clears the buffer to the box's back
         ' color; nothing of the model appears until RefreshDisplay.
         myPic = Value
         If myPic IsNot Nothing Then
            myPaper = myPic.CreateGraphics()
            myGrBM.Clear(myPic.BackColor)
         End If
      End Set
   End Property
   Public Property TextBox() As System.Windows.Forms.TextBox
      Get
         Return Me.myTB
      End Get
      Set(ByVal Value As System.Windows.Forms.TextBox)
         myTB = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ComboBox1() As System.Windows.Forms.ComboBox
      Get
         Return Me.myComboBox1
      End Get
      Set(ByVal Value As System.Windows.Forms.ComboBox)
         myComboBox1 = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ComboBox2() As System.Windows.Forms.ComboBox
      Get
         Return Me.myComboBox2
      End Get
      Set(ByVal Value As System.Windows.Forms.ComboBox)
         myComboBox2 = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SkipTextBoxEvents() As Boolean
      Get
         Return mySkipTBEvents
      End Get
      Set(ByVal Value As Boolean)
         mySkipTBEvents = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property DimensionScale() As Double
      Get
         Return myDimScale
      End Get
      Set(ByVal Value As Double)
         myDimScale = Value
      End Set
   End Property


   '-------------------------------------------------------------------------------------
   Public Property BackImage() As System.Drawing.Image
      Get
         Return Me.myBackImage
      End Get
      Set(ByVal Value As System.Drawing.Image)
         myBackImage = Value
      End Set
   End Property
   ''' <summary>
   ''' Each of the five boxes is tagged here, so none may be Nothing. Afterwards
   ''' RefreshDrawingTextBoxes fills them while drawing, and Enter in any of them edits or appends a
   ''' track point.
   ''' </summary>
   Public Sub SetDrawTextBoxes(ByVal inTB1 As TextBox, ByVal inTB2 As TextBox, _
                               ByVal inTBDx As TextBox, ByVal inTBL As TextBox, ByVal inTBAngle As TextBox)
      myTBX1Y1 = inTB1
      myTBX2Y2 = inTB2
      myTBDxDy = inTBDx
      myTBLenth = inTBL
      myTBAngle = inTBAngle
      myTBX1Y1.Tag = "X1Y1"
      myTBX2Y2.Tag = "X2Y2"
      myTBDxDy.Tag = "DxDy"
      myTBLenth.Tag = "L"
      myTBAngle.Tag = "Angle"
      myUseDrawTBs = True
   End Sub

   '-------------------------------------------------------------------------------------
   Public Property DrawControlForm() As fCDGenGRDrawControls
      Get
         Return Me.myDrawDataForm
      End Get
      Set(ByVal Value As fCDGenGRDrawControls)
         myDrawDataForm = Value
         ' The form must not be Nothing; its current DrawData becomes the viewer's constraint
         ' data, and its DataChanged event keeps the two in step afterwards.
         myDrawConstData = myDrawDataForm.DrawData
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SelectionListForm() As fCDGenGRSelectedList
      Get
         Return Me.mySelListForm
      End Get
      Set(ByVal Value As fCDGenGRSelectedList)
         mySelListForm = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property AllowMultiSelect() As Boolean
      Get
         Return Me.myAllowMultiSelect
      End Get
      Set(ByVal Value As Boolean)
         myAllowMultiSelect = Value
      End Set
   End Property
   Public Property HandleDelete() As Boolean
      Get
         Return Me.myHandleDelete
      End Get
      Set(ByVal Value As Boolean)
         myHandleDelete = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Sub SetBasicSizes(ByVal inTextSize As Double, ByVal inArrowSize As Double, _
                             ByVal inLineWidth As Double)
      ' Stored in the view settings only; RefreshDisplay hands them to cApp, and only the positive
      ' ones.
      myViewSettings.SetBasicSizes(inTextSize, inArrowSize, inLineWidth)
   End Sub
   '-------------------------------------------------------------------------------------
   Public Property ViewSettings() As sViewSettings
      Get
         Return Me.myViewSettings
      End Get
      Set(ByVal Value As sViewSettings)
         myViewSettings = Value
      End Set
   End Property

   '-------------------------------------------------------------------------------------
   Public Property GraphicModel() As cGraphicModel
      Get
         Return Me.myModel
      End Get
      Set(ByVal Value As cGraphicModel)
         myModel = Value
      End Set
   End Property

   '-------------------------------------------------------------------------------------
   Public Property ObjectDrawEndMode() As GrDrawEndModes
      Get
         Return Me.myObjDrawEnd
      End Get
      Set(ByVal Value As GrDrawEndModes)
         myObjDrawEnd = Value
      End Set
   End Property

   '-------------------------------------------------------------------------------------
   Public Property CurrentViewBounds() As sBounds2D
      Get
         Return Me.myViewBounds
      End Get
      Set(ByVal Value As sBounds2D)

         ' Bounds with zero or negative width or height are ignored, as is any error; accepted
         ' bounds are shown at once, and the previous ones are kept for ZoomPrevious.
         Try
            If Value.Width > 0 And Value.Height > 0 Then
               myOldBounds = myViewBounds
               myViewBounds = Value
               Me.RefreshDisplay()
            End If
         Catch ex As Exception
         End Try

      End Set
   End Property

   '-------------------------------------------------------------------------------------
   Public Property DrawMode() As GrViewerModes
      Get
         Return Me.myDrawMode
      End Get
      Set(ByVal Value As GrViewerModes)

         ' Changing the mode abandons any drawing in progress: the track is emptied, the press and
         ' move states go inactive and the object end mode returns to FullAuto, so an end mode
         ' from SetDrawObjectMode must come after this setter, not before. The snap lists are
         ' rebuilt and the cursor follows the mode.
         myDrawMode = Value
         myMouseTrack.Clear()
         myCurrMouse.Down.Active = False
         myCurrMouse.Move.Active = False
         myContDrawActive = False
         myObjDrawEnd = GrDrawEndModes.FullAuto
         GenerateSnapEntities()
         Select Case myDrawMode
            Case GrViewerModes.MovePan
               myPic.Cursor = Cursors.Hand
            Case GrViewerModes.ZoomWindow
               myPic.Cursor = myZoomCur
            Case GrViewerModes.DrawBezier4Pt
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawBezierCont
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawCurveGen
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawLine
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawObject
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawPoint
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawPolygon
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawPolyline
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawRectangle
               myPic.Cursor = Cursors.Cross
            Case GrViewerModes.DrawDimLine3Pt
               myPic.Cursor = Cursors.Cross
            Case Else
               myPic.Cursor = Cursors.Default
         End Select


      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property DrawConstraint() As GrDrawContraintTypes
      Get
         ' Reads and writes only the type inside the constraint data; the draw control form is not
         ' updated from here.
         Return Me.myDrawConstData.DrawType
      End Get
      Set(ByVal Value As GrDrawContraintTypes)
         myDrawConstData.DrawType = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property BackColor() As System.Drawing.Color
      Get
         Return Me.myBackColor
      End Get
      Set(ByVal Value As System.Drawing.Color)
         ' Background of DrawnImage only; RefreshDisplay clears the buffer to the picture box's
         ' own back color.
         myBackColor = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ShowGrid() As Boolean
      Get
         Return Me.myShowGrid
      End Get
      Set(ByVal Value As Boolean)
         ' Takes effect at the next refresh: SetPaperTransforms lays out the grid only while this
         ' is on, and RefreshDisplay draws it only then.
         myShowGrid = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SignificantDigits() As Integer
      Get
         Return Me.myNDigits
      End Get
      Set(ByVal Value As Integer)
         myNDigits = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ShowBackImage() As Boolean
      Get
         Return Me.myShowImage
      End Get
      Set(ByVal Value As Boolean)
         myShowImage = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapGrid() As Boolean
      Get
         Return Me.mySnapGrid
      End Get
      Set(ByVal Value As Boolean)
         ' Each snap option rebuilds the snap lists at once, so switching one on over a large
         ' model can switch it straight off again through the size limits.
         mySnapGrid = Value
         GenerateSnapEntities()

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapPoints() As Boolean
      Get
         Return Me.mySnapPoints
      End Get
      Set(ByVal Value As Boolean)
         mySnapPoints = Value
         GenerateSnapEntities()
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapLineMids() As Boolean
      Get
         Return Me.mySnapLineMids
      End Get
      Set(ByVal Value As Boolean)
         mySnapLineMids = Value
         GenerateSnapEntities()
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapLines() As Boolean
      Get
         Return Me.mySnapLines
      End Get
      Set(ByVal Value As Boolean)
         mySnapLines = Value
         GenerateSnapEntities()
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapIntersections() As Boolean
      Get
         Return Me.mySnapIntersections
      End Get
      Set(ByVal Value As Boolean)
         mySnapIntersections = Value
         GenerateSnapEntities()
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapNormals() As Boolean
      Get
         Return Me.mySnapNormals
      End Get
      Set(ByVal Value As Boolean)
         mySnapNormals = Value
         GenerateSnapEntities()
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property SnapDistance() As Double
      Get
         Return Me.mySnapDist
      End Get
      Set(ByVal Value As Double)
         ' While myAutoSnapDist is True, the value lasts only until the next refresh, where
         ' SetPaperTransforms replaces it with 10 pixels' worth.
         mySnapDist = Value

      End Set
   End Property


   '-------------------------------------------------------------------------------------
   Public Property AllowSelect() As Boolean
      Get
         Return Me.myAllowSelect
      End Get
      Set(ByVal Value As Boolean)
         myAllowSelect = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ShowHover() As Boolean
      Get
         Return Me.myShowHover

      End Get
      Set(ByVal Value As Boolean)
         myShowHover = Value
      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property ShowSelObjectCords() As Boolean
      Get
         Return Me.myShowSelCords

      End Get
      Set(ByVal Value As Boolean)
         myShowSelCords = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property AutoPanOff() As Boolean
      Get
         Return Me.myAutoPanOff
      End Get
      Set(ByVal Value As Boolean)
         myAutoPanOff = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public Property AllowMove() As Boolean
      Get
         Return Me.myAllowMove
      End Get
      Set(ByVal Value As Boolean)
         myAllowMove = Value

      End Set
   End Property
   '-------------------------------------------------------------------------------------
   Public ReadOnly Property DrawnImage() As System.Drawing.Bitmap
      Get
         ' Builds a fresh bitmap the size of the picture box with background image, grid, model
         ' and drawing overlays (no lock symbols), shows it on screen and keeps it as myImage;
         ' with no model, or on any error, the last image comes back unchanged.
         Dim BM As Bitmap
         Dim lGr As Graphics
         Dim g As Graphics
         If myModel IsNot Nothing Then
            Try
               g = myPic.CreateGraphics
               BM = New System.Drawing.Bitmap(myPic.Width, myPic.Height, g)
               lGr = Graphics.FromImage(BM)
               lGr.Clear(Me.myBackColor)
               If Me.myShowImage AndAlso Me.myBackImage IsNot Nothing Then
                  myImageDrawOpts.ZoomFactor = 1 / myCurrWin.ZoomFact
                  DrawImageFitCenter(lGr, Me.myBackImage, Me.myImageDrawOpts)
               End If
               '-------------------------------------------------------
               If Me.myShowGrid And myPaperGrid IsNot Nothing Then
                  myPaperGrid.Draw2D(lGr, Me)
               End If
               '---------------------------------------------------------
               myModel.Draw2D(lGr, Me)
               If Me.IsDrawModeActive() Then Me.DrawLocalObjects(lGr)
               g.DrawImageUnscaled(BM, 0, 0)
               lGr.Dispose()
               myImage = BM
            Catch ex As Exception
            End Try
         End If
         Return myImage
      End Get
   End Property
   Public Property PaperGrid() As cPaperGrid
      Get
         Return Me.myPaperGrid
      End Get
      Set(ByVal Value As cPaperGrid)
         myPaperGrid = Value
      End Set
   End Property
#End Region
#Region "Set Paper Setup"
   ''' <summary>
   ''' Margins are fractions of the picture box size, e.g. 0.1 on a 1000-pixel-wide box leaves 100
   ''' pixels; the current and the default window both get them, so ResetView keeps them.
   ''' </summary>
   Public Sub SetMargins(ByVal inTop As Double, ByVal inLeft As Double, _
                        ByVal inBot As Double, ByVal inRight As Double)
      myCurrWin.MarLeft = inLeft
      myCurrWin.MarBot = inBot
      myCurrWin.MarRight = inRight
      myCurrWin.MarTop = inTop
      myDefWin.MarLeft = inLeft
      myDefWin.MarBot = inBot
      myDefWin.MarRight = inRight
      myDefWin.MarTop = inTop
   End Sub
   ''' <summary>
   ''' DivX and DivY are the grid steps in projected units: grid snapping rounds to them, and the
   ''' arrow keys move the selection by half of them.
   ''' </summary>
   Public Sub SetPaperGrid(ByVal inDx As Double, ByVal inDy As Double, _
                           ByVal inNSmallX As Integer, ByVal inNSmallY As Integer)
      With myPaperGrid
         .DivX = inDx
         .DivY = inDy
         .NDivX = inNSmallX
         .NDivY = inNSmallY
      End With
   End Sub
#End Region

   ''' <summary>
   ''' Writes the mode field directly, bypassing the DrawMode setter, so the track is not cleared
   ''' and the end mode given here survives; the next left press starts the object with two copies
   ''' of the press point.
   ''' </summary>
   Public Function SetDrawObjectMode(ByVal inObj As cGraphicObject, _
                                      ByVal inEndMode As GrDrawEndModes, _
                                       Optional ByVal AutoAddToModel As Boolean = False) As FunctionResponse
      Me.myMouseDrawObj = inObj
      Me.myDrawMode = GrViewerModes.DrawObject
      Me.myObjDrawEnd = inEndMode
      Me.myObjDrawClickCount = 0

   End Function

   ''' <summary>
   ''' Opens the in-place editor over the text object at once, whereas EditTextBox only arms it for
   ''' a later double-click or Enter.
   ''' </summary>
   Public Sub ActivateTextBoxEditing(ByVal inTB As cGrEntTextInRect)
      myTextBoxActive = True
      myTextSourceObj = inTB
      StartTextEditing()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub SetCursorType(ByVal inCursorType As GrCursorTypes)
      ' Custom cursor types use the loaded cursors, the rest map to system cursors, and a type not
      ' listed leaves the cursor as it is.
      Select Case inCursorType
         Case GrCursorTypes.MoveXY
            myPic.Cursor = Cursors.SizeAll
         Case GrCursorTypes.NotMoveable
            myPic.Cursor = Cursors.Default
         Case GrCursorTypes.DrawPlus
            myPic.Cursor = Cursors.Cross
         Case GrCursorTypes.MoveX
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.MoveY
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.Pan
            myPic.Cursor = Cursors.Hand
         Case GrCursorTypes.SizeX
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.SizeXY
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.SizeY
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.SizeRotate
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.Wait
            myPic.Cursor = Cursors.WaitCursor
         Case GrCursorTypes.ZoomWin
            myPic.Cursor = myCursors(inCursorType)
         Case GrCursorTypes.DefaultType, GrCursorTypes.Previous
            myPic.Cursor = Cursors.Default
      End Select
   End Sub
   '-------------------------------------------------------------------------------------
   Public Function ResetView(Optional ByVal inResetBounds As Boolean = True) As FunctionResponse
      '---------------------------------------------------------
      myCurrWin = myDefWin

      '------------------------------------------------------------
      If myModel IsNot Nothing Then
         ' The default window copied back just before sets the zoom factor to 1; the model is
         ' re-projected with the view settings and, when inResetBounds is set, its projected
         ' bounds become both the shown bounds and the extent the background image is fitted to.
         ' Without a model the screen and buffer are only cleared.
         If myModel.GenerateProjectedView(myViewSettings) = FunctionResponse.OK Then
            If inResetBounds Then
               myViewBounds = myModel.ProjectedBounds
               myBasicBounds = myViewBounds
            End If
            Me.RefreshDisplay()
         End If
      Else
         Try
            Dim g As Graphics
            g = myPic.CreateGraphics
            g.Clear(Me.myPic.BackColor)
            myGrBM.Clear(Me.myPic.BackColor)
         Catch ex As Exception

         End Try
      End If


   End Function


   '-------------------------------------------------------------------------------------
   Public Function RefreshDisplay() As FunctionResponse
      ' On release builds any error ends the refresh quietly at L0; nothing is drawn without a
      ' model, and drawing happens on the double-buffered path.
      Dim g As Graphics
      If cApp.ForRelease Then On Error GoTo L0
      If myModel IsNot Nothing Then
         If Not myDrawBusy Then

            '---------------------------------------------------------------------------
            If myViewSettings.TextSizeInInch > 0 Then
               cApp.CurrentTextSizeInInch = myViewSettings.TextSizeInInch
            End If
            If myViewSettings.ArrowSizeInInch > 0 Then
               cApp.CurrentArrowSizeInInch = myViewSettings.ArrowSizeInInch
            End If
            If myViewSettings.LineThicknessInInch > 0 Then
               cApp.CurrentLineThicknessInInch = myViewSettings.LineThicknessInInch
            End If

            cApp.ViewSettings = myViewSettings

            '----------------------------------------------------------------------------

            '------------------------------------------------------
            myDrawBusy = False
            ' Scale and offset are recomputed before anything is drawn, since every drawing call
            ' below converts through them.
            Me.SetPaperTransforms()
            If myDoubleBuffer Then

               g = myPic.CreateGraphics
               ' Layers go into the buffer in this order, each over the last: background image,
               ' grid, model, drawing overlays, lock symbols.
               Me.myGrBM.Clear(myPic.BackColor)
               myGrBM.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
               If Me.myShowImage AndAlso Me.myBackImage IsNot Nothing Then
                  myImageDrawOpts.ZoomFactor = 1 / myCurrWin.ZoomFact
                  DrawImageFitCenter(Me.myGrBM, Me.myBackImage, Me.myImageDrawOpts)
               End If
               '-------------------------------------------------------
               If Me.myShowGrid And myPaperGrid IsNot Nothing Then
                  myPaperGrid.Draw2D(Me.myGrBM, Me)
               End If
               '-----------------------------------------------------
               ' Only a text drawn selected below arms the in-place editor again.
               myTextBoxActiveForDblClick = False
               myModel.Draw2D(Me.myGrBM, Me) '- finaly draw the model objects
               ' Rubber bands and snap markers become part of the buffer only in the modes
               ' IsDrawModeActive lists or during a model move; other modes draw theirs straight
               ' on the screen in MouseMove.
               If Me.IsDrawModeActive() Or Me.IsModelMoveActive() Then Me.DrawLocalObjects(Me.myGrBM)
               Me.DarwSpecialSymbols(Me.myGrBM)
               cApp.GraphicsPaper = myGrBM
               cApp.GraphicViewer = Me
               ' The buffer is copied unscaled at the top-left, and the Graphics used becomes
               ' myPaper for the rubber bands mouse moves draw until the next refresh.
               g.DrawImageUnscaled(myBM, 0, 0)

               myPaper = g
               myImage = myBM
               cApp.GraphicsPaper = myGrBM
               cApp.GraphicViewer = Me
            End If
            myDrawBusy = False
         End If
      End If
L0:
   End Function
#Region "Set 2D Graphic Environment"
   ''' <summary>
   ''' Fits myViewBounds into the picture box minus its margins with one scale for both axes and
   ''' centres it, then sets the grid extent and pixel-based tolerances. Example: a 1000 x 500 box
   ''' with 10% margins leaves 800 x 400; bounds 0..10 by 0..10 are fitted by height, so the scale
   ''' is 400 / 10 = 40 and the offsets 300 and 50, placing (0, 0) at pixel (300, 450) and (10, 10)
   ''' at (700, 50).
   ''' </summary>
   Public Function SetPaperTransforms() As FunctionResponse
      Dim vlBoundW As Double
      Dim vlBoundH As Double
      Dim vlBoundAR As Double
      Dim vlViewAR As Double
      Dim lVB As sBounds2D 'current view boundaries
      Dim X1, Y1, W, H As Double 'view boundaries
      Dim lTopMar As Double
      Dim lBotMar As Double
      Dim lLeftMar As Double
      Dim lRightMar As Double
      '----------------------------------------------------------------
      With myPic
         ' Margins in pixels from their fractions; the box size is stored because the Y flip needs
         ' the height.
         lLeftMar = myCurrWin.MarLeft * .Width
         lRightMar = myCurrWin.MarRight * .Width
         lBotMar = myCurrWin.MarBot * .Height
         lTopMar = myCurrWin.MarTop * .Height
         myCurrWin.Height = .Height
         myCurrWin.Width = .Width
         '---------------------------------------------
         W = .Width - (lLeftMar + lRightMar)
         H = .Height - (lBotMar + lTopMar)
         vlViewAR = W / H    'aspect ratio of display windows 
      End With
      '---------------------------------------------
      '----------------------------------------------------------------
      lVB = myViewBounds
      X1 = lVB.MinX
      Y1 = lVB.MinY
      vlBoundW = lVB.MaxX - lVB.MinX
      vlBoundH = lVB.MaxY - lVB.MinY
      '---------------------------------------------
      vlBoundAR = vlBoundW / vlBoundH
      '--------------------------------------------------------------------------------------------
      If vlBoundAR > vlViewAR Then
         H = W / vlViewAR
         myCurrWin.ScaleX = W / vlBoundW
         myCurrWin.ScaleY = W / vlBoundW
      Else
         W = H * vlViewAR
         myCurrWin.ScaleX = H / vlBoundH
         myCurrWin.ScaleY = H / vlBoundH
      End If
      '------------------------------------------------------------------------------------------------------------------
      myCurrWin.OffsetX = lLeftMar + (W * 0.5) - (((0.5 * vlBoundW) + X1) * myCurrWin.ScaleX)
      myCurrWin.OffsetY = lBotMar + (H * 0.5) - (((0.5 * vlBoundH) + Y1) * myCurrWin.ScaleY)
      Dim lGrX1 As Double
      Dim lGrY1 As Double
      Dim lGrX2 As Double
      Dim lGrY2 As Double
      ' The grid extent covers the box plus 200 pixels past its right and bottom edges and 100
      ' pixels above its top.
      lGrX1 = Me.DeviceToProjectedX(0)
      lGrY1 = Me.DeviceToProjectedY(-100)
      lGrX2 = Me.DeviceToProjectedX(myPic.Width + 200)
      lGrY2 = Me.DeviceToProjectedY(myPic.Height + 200)
      If myShowGrid Then myPaperGrid.Define(lGrX1, lGrY2, lGrX2, lGrY1)
      '-----------------------------------------------------------------------------
      W = myPic.Width / 100
      ' Projected length spanned by 100 pixels: the box width in projected units divided by the
      ' width in hundreds of pixels, e.g. 2.5 at 40 pixels per unit.
      cApp.CurrentPaperCordForOneInch = (Me.DeviceToProjectedX(myPic.Width) - Me.DeviceToProjectedX(0)) / W
      ' Pixel sizes turned into projected lengths: 8 pixels for sizing handles, 4 for model
      ' picking and, when automatic, 10 for the snap radius.
      H = Me.DeviceToProjectedH(8) 'size of the sizing handle
      cApp.SizingHandleSize = H
      cApp.Tol.MousePickModel = Me.DeviceToProjectedH(4)
      If Me.myAutoSnapDist Then
         mySnapDist = Me.DeviceToProjectedH(10)
      End If
      '---------------------------------------------


   End Function
   '-------------------------------------------------------------------------------------
   Private Sub OnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles myPic.Paint
      ' Repaints copy the buffer at 1:1, so covering and uncovering the box does not redraw the
      ' model; the stored screen Graphics is disposed here and RefreshDisplay supplies a new one.
      myPaper.Dispose()
      Dim g As System.Drawing.Graphics = e.Graphics
      g.DrawImageUnscaled(myBM, 0, 0)
   End Sub
   '-------------------------------------------------------------------------------------
   Friend Function ProjectedToDevice(ByVal inPt As sGMPoint) As PointF
      Dim lDPt As PointF

      ' X is scaled and shifted; Y is scaled, shifted and then flipped against the box height so
      ' that larger projected Y lies higher on the screen.
      lDPt.X = myCurrWin.OffsetX + (inPt.Proj.X * myCurrWin.ScaleX)
      lDPt.Y = myCurrWin.OffsetY + (inPt.Proj.Y * myCurrWin.ScaleY)
      lDPt.Y = myCurrWin.Height - lDPt.Y
      Return lDPt
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function ProjectedToDevice(ByVal inPt As sPoint2D) As PointF
      Dim lDPt As PointF
      lDPt.X = myCurrWin.OffsetX + (inPt.X * myCurrWin.ScaleX)
      lDPt.Y = myCurrWin.OffsetY + (inPt.Y * myCurrWin.ScaleY)
      lDPt.Y = myCurrWin.Height - lDPt.Y
      Return lDPt
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function ProjectedToDevice(ByVal inX As Double, ByVal inY As Double) As PointF
      Dim lDPt As PointF
      lDPt.X = myCurrWin.OffsetX + (inX * myCurrWin.ScaleX)
      lDPt.Y = myCurrWin.OffsetY + (inY * myCurrWin.ScaleY)
      lDPt.Y = myCurrWin.Height - lDPt.Y
      Return lDPt
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function ProjectedToDeviceX(ByVal inX As Double) As Single
      ' X needs no flip: at scale 40 and offset 300, x = 2.5 maps to pixel 400.
      Return myCurrWin.OffsetX + (inX * myCurrWin.ScaleX)
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function ProjectedToDeviceY(ByVal inY As Double) As Single
      Dim lDPt As Single
      lDPt = myCurrWin.OffsetY + (inY * myCurrWin.ScaleY)
      lDPt = myCurrWin.Height - lDPt
      Return lDPt
   End Function
   '-------------------------------------------------------------------------------------
   Public Function DeviceToProjectedX(ByVal inX As Single) As Double
      ' Inverse of ProjectedToDeviceX: with offset 300 and scale 40, pixel 400 gives 2.5.
      Return (inX - myCurrWin.OffsetX) / myCurrWin.ScaleX
   End Function
   '-------------------------------------------------------------------------------------
   Public Function DeviceToProjectedY(ByVal inY As Single) As Double
      ' Inverse of the flipped Y mapping: with box height 500, offset 50 and scale 40, pixel 450
      ' gives 0 and pixel 50 gives 10.
      Return (-inY + myCurrWin.Height - myCurrWin.OffsetY) / myCurrWin.ScaleY
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function DeviceToProjectedW(ByVal inW As Single) As Double
      ' Converts a length, not a position, so no offset is involved: 10 pixels at scale 40 is 0.25
      ' units. SetPaperTransforms always makes ScaleY equal to ScaleX, so the W and H versions
      ' agree.
      Return inW / myCurrWin.ScaleX
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function DeviceToProjectedH(ByVal inH As Single) As Double
      Return inH / myCurrWin.ScaleY
   End Function
   Friend Function ProjectedToDeviceH(ByVal inH As Double) As Single
      Return inH * myCurrWin.ScaleY
   End Function
   Friend Function ProjectedToDeviceW(ByVal inW As Double) As Single
      Return inW * myCurrWin.ScaleX
   End Function
#End Region
#Region "Device Geometry"
   ''' <summary>
   ''' A projected rectangle is anchored at its lower-left corner (X1, Y1) and grows upward, a
   ''' device rectangle at its top-left and grows downward, so the device top is Y1's pixel minus
   ''' the height. Example: X1 = Y1 = 0, size 2 x 1, scale 40, offsets 300 and 50, box height 500
   ''' give a rectangle at (300, 410), 80 by 40.
   ''' </summary>
   Public Function DeviceRectFromRect2D(ByVal inRect As sRectangle2D) As RectangleF
      Dim X1 As Double
      Dim X2 As Double
      Dim Y1 As Double
      Dim Y2 As Double
      Dim lDRect As RectangleF
      '----------------------------
      X1 = myCurrWin.OffsetX + inRect.X1 * myCurrWin.ScaleX
      Y1 = myCurrWin.Height - (myCurrWin.OffsetY + inRect.Y1 * myCurrWin.ScaleY)
      X2 = X1 + inRect.Width * myCurrWin.ScaleX
      Y2 = Y1 - inRect.Height * myCurrWin.ScaleY
      '----------------------------
      lDRect = New RectangleF(X1, Y2, (X2 - X1), (Y1 - Y2))
      Return lDRect
   End Function
   '-------------------------------------------------------------------------------------
   Private Function DeviceLineFromGMLine(ByVal inLine As sGMLine) As sLine2D
      ' Fills the device-coordinate fields of a line from the projected coordinates of its model
      ' points.
      Dim lDLine As sLine2D
      lDLine.Pt1F = DevicePointFromGMPoint(inLine.Pt1)
      lDLine.Pt2F = DevicePointFromGMPoint(inLine.Pt2)
      Return lDLine
   End Function
   '-------------------------------------------------------------------------------------
   Friend Function DeviceLineFromLine2D(ByVal inLine As sLine2D) As sLine2D
      Dim lDLine As sLine2D
      lDLine.Pt1F = Me.DevicePointFromPoint2D(inLine.Pt1)
      lDLine.Pt2F = Me.DevicePointFromPoint2D(inLine.Pt2)
      Return lDLine
   End Function
   '-------------------------------------------------------------------------------------
   Private Function DevicePointFromGMPoint(ByVal inPt As sGMPoint) As PointF
      Dim lPF As PointF
      lPF.X = myCurrWin.OffsetX + inPt.Proj.X * myCurrWin.ScaleX
      lPF.Y = myCurrWin.Height - CSng(myCurrWin.OffsetY + (inPt.Proj.Y * myCurrWin.ScaleY))
      Return lPF
   End Function
   '-------------------------------------------------------------------------------------
   Public Function DevicePointFromPoint2D(ByVal inPt As sPoint2D) As PointF
      Dim lPF As PointF
      lPF.X = myCurrWin.OffsetX + inPt.X * myCurrWin.ScaleX
      lPF.Y = myCurrWin.Height - CSng(myCurrWin.OffsetY + (inPt.Y * myCurrWin.ScaleY))
      Return lPF
   End Function
   '-------------------------------------------------------------------------------------
   Public Function DevicePointsFromPoints2D(ByVal inPoints() As sPoint2D) As PointF()
      ' The input is 1-based (slot 0 is ignored) and the output 0-based, as GDI+ takes it: points
      ' in slots 1 to 3 become three PointF at 0 to 2, and an array holding only slot 0 gives an
      ' empty result.
      Dim lUB As Integer
      Dim I As Integer
      lUB = inPoints.GetUpperBound(0)
      Dim lPts(lUB - 1) As PointF
      For I = 0 To lUB - 1
         lPts(I) = DevicePointFromPoint2D(inPoints(I + 1))
      Next
      Return lPts
   End Function
   '-------------------------------------------------------------------------------------
   Public Function ProjectedPointsFromDevicePoints(ByVal inPts() As PointF) As sPoint2D()
      ' Reverse direction: device points 0..n become projected points 1..n+1, leaving slot 0
      ' unused to match the 1-based point arrays.
      Dim lUB As Integer
      Dim I As Integer
      lUB = inPts.GetUpperBound(0)
      Dim lPt2D(lUB + 1) As sPoint2D
      For I = 0 To lUB
         lPt2D(I + 1).X = DeviceToProjectedX(inPts(I).X)
         lPt2D(I + 1).Y = DeviceToProjectedY(inPts(I).Y)
      Next
      Return lPt2D
   End Function
   '-------------------------------------------------------------------------------------
   Public Function ProjectedPointFromDevicePoint(ByVal inPt As PointF) As sPoint2D
      Dim lPt As sPoint2D
      lPt.X = DeviceToProjectedX(inPt.X)
      lPt.Y = DeviceToProjectedY(inPt.Y)
      '-----------------------------------------------

      Return lPt
   End Function
#End Region
#Region "Mouse"
   '-------------------------------------------------------------------------------------
   ' Mouse Events
   '-------------------------------------------------------------------------------------
   Private Enum MouseEventTypes
      Up
      Down
      Move
      Hover
      Click
   End Enum
   '-------------------------------------------------------------------------------------
   Private Sub MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myPic.MouseDown
      ' The picture box events are forwarded to the Function overloads of the same name, which
      ' report failure through their return value.
      Me.MouseDown(e)
   End Sub
   '------------------------------------------------------------------------------------- 
   Private Sub MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myPic.MouseMove
      Me.MouseMove(e)
   End Sub
   '------------------------------------------------------------------------------------- 
   Private Sub MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myPic.MouseUp
      Me.MouseUp(e)

   End Sub
   ''' <summary>
   ''' Each sMouseCord keeps device pixels, raw and snapped projected coordinates, the button, a key
   ''' and an Active flag.
   ''' </summary>
   Private Structure sCurrentMouse
      Dim Down As sMouseCord
      Dim Move As sMouseCord
      Dim Up As sMouseCord
   End Structure
   '-------------------------------------------------------------------------------------
   Private Function MouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As FunctionResponse
      ' Records the press and then acts by button and mode: the left button selects in SelectGen,
      ' starts or extends a drawing in the draw modes, or only remembers the window in pan and
      ' zoom modes; the middle button switches the selection modes to panning.
      Dim X0, Y0 As Double 'device and project cordinates
      Dim SelIndx, I, lCurr As Integer
      Dim lSelObj As cGraphicObject
      Dim vlItem As sSelectableItem
      Dim lSelList As sSelectableList
      Dim lListItems As String
      '-------------------------------------------------------------------------------
      If myModel Is Nothing Then Exit Function
      '-------------------------------------------------------------------------------
      If cApp.ForRelease Then On Error GoTo L1
      ' Snap lists are rebuilt on every press, so they reflect objects moved or drawn since the
      ' last one.
      GenerateSnapEntities()
      myCurrMouse.Down.Button = e.Button
      myCurrMouse.Down.XDev = e.X
      myCurrMouse.Down.YDev = e.Y
      ' Raw coordinates are what selection, zoom windows and drag tests use; the snapped copy
      ' below becomes drawing points, and SnapMouseCords constrains it relative to the previous
      ' press, since Down.X/Y still hold that press at this point.
      myCurrMouse.Down.XRaw = DeviceToProjectedX(e.X)
      myCurrMouse.Down.YRaw = DeviceToProjectedY(e.Y)
      X0 = DeviceToProjectedX(e.X)
      Y0 = DeviceToProjectedY(e.Y)
      SnapMouseCords(X0, Y0)
      myCurrMouse.Down.X = X0
      myCurrMouse.Down.Y = Y0
      myCurrMouse.Down.Active = True
      ' A press gives keyboard focus back to the picture box and forgets the focused coordinate
      ' box, so a following Enter runs the typed keyboard command instead of a box entry.
      myFocusTB = Nothing
      myPic.Focus()
      Select Case e.Button
         Case Windows.Forms.MouseButtons.Left
            '----------------------------------------------------------------------
            myModelMoveStarted = False
            Select Case myDrawMode
               ' These modes act on move and release; the press only stores the window, and
               ' returning here leaves Down.Active set for MouseMove and MouseUp.
               Case GrViewerModes.SlectInRect2D, _
                     GrViewerModes.MovePan, _
                     GrViewerModes.ZoomWindow
                  myTempWin = myCurrWin
                  Exit Function
               ' Nothing happens on the press in these modes.
               Case GrViewerModes.RotateCamera, _
                     GrViewerModes.ZoomInOut
               Case GrViewerModes.SelectGen
                  If myAllowSelect And myModel IsNot Nothing Then
                     ' Hit-testing and the drag state use the raw, unsnapped press point.
                     X0 = myCurrMouse.Down.XRaw
                     Y0 = myCurrMouse.Down.YRaw
                     myMouseMovement.Button = e.Button
                     myMouseMovement.DownX = X0
                     myMouseMovement.DownY = Y0
                     myMouseMovement.X = X0
                     myMouseMovement.Y = Y0
                     myMouseMovement.OldX = X0
                     myMouseMovement.OldY = Y0
                     If mySkipSelectByMouse = False Then

                        ' The model is told before each hit test whether several objects may be
                        ' selected.
                        myModel.AllowMultiSelect = Me.myAllowMultiSelect
                        myModel.SelectAtPoint(X0, Y0)
                        ' Shift-click: when the hit test found something it is repeated and added
                        ' to the current selection; a Shift-click on empty space clears the
                        ' selection.
                        If myKeyDown AndAlso myKeyEventArgs.Shift Then
                           If myModel.NewSelection.Count > 0 Then
                              myModel.SelectAtPoint(X0, Y0)
                              myModel.AddNewSelectionToSelection()
                              RaiseEvent ObjectsSelected(Me, myModel.SelectedObjects)
                           Else
                              myModel.ClearSelection()
                           End If
                        Else
                           ' Without Shift, a press on the one object already selected keeps the
                           ' selection as it is, so a following drag moves that object.
                           Dim lAddSel As Boolean = False
                           If myModel.SelectedObjects.Count = 1 AndAlso _
                              myModel.SelectedObjects(0).SelectAtPoint(X0, Y0) = True Then
                              lAddSel = True
                              RaiseEvent ObjectsSelected(Me, myModel.SelectedObjects)
                           End If
                           If Not lAddSel Then
                              myModel.SelectAtPoint(X0, Y0)
                              ' A press on empty space deselects everything.
                              If myModel.NewSelection.Count = 0 Then
                                 myModel.ClearSelection()
                              Else
                                 ' The selection is cleared first and the hit test repeated, so
                                 ' the hits replace the selection instead of joining it.
                                 myModel.ClearSelection()
                                 myModel.SelectAtPoint(X0, Y0)
                                 lCurr = myModel.NewSelection.Count
                                 ' Several objects under the cursor: with multi-select and a
                                 ' pick-list form, each hit is labelled "Obj-1", "Obj-2", ... on
                                 ' the screen and listed under the same names for the user to
                                 ' tick; otherwise all hits are taken.
                                 If lCurr > 1 Then
                                    If myAllowMultiSelect And Not mySelListForm Is Nothing Then
                                       AddCaptionsToSelection(myModel.NewSelection)
                                       lSelList = New sSelectableList(0)
                                       For I = 0 To lCurr - 1
                                          lListItems = "Obj-" & (I + 1).ToString
                                          vlItem = New sSelectableItem(lListItems, False)
                                          lSelList.Add(vlItem)
                                       Next
                                       mySelListForm.EntityList = lSelList
                                       mySelListForm.ShowDialog()
                                       If mySelListForm.UserResponse = UserResponseTypes.OK Then
                                          lSelList = mySelListForm.EntityList
                                          For I = 1 To lCurr
                                             vlItem = lSelList(I)
                                             myModel.NewSelection(I - 1).Selected = vlItem.Selected
                                          Next
                                          ' After a confirmed pick the press no longer counts as
                                          ' active, so its release neither moves nor starts a
                                          ' rectangle, and the next press skips hit-testing once.
                                          myCurrMouse.Down.Active = False
                                          mySkipSelectByMouse = True
                                       Else
                                          ' Cancelling the dialog unselects every hit.
                                          For I = 0 To lCurr - 1
                                             myModel.NewSelection(I).Selected = False
                                          Next
                                       End If
                                       myModel.UpdateSelectionFromNewSelection()
                                    Else
                                       myModel.AddNewSelectionToSelection()
                                    End If
                                 Else
                                    myModel.AddNewSelectionToSelection()
                                 End If
                                 RaiseEvent ObjectsSelected(Me, myModel.SelectedObjects)
                              End If
                           End If
                        End If
                        ' The model gets the press after the selection is settled, whether or not
                        ' anything was hit.
                        myModel.OnMouseDown(myMouseMovement, myDrawMode)
                        If myModel.SelectedObjects.Count = 1 Then
                           lSelObj = myModel.SelectedObjects(0)
                           ' When the press grabbed a sizing handle of the single selected object,
                           ' the handle's position is kept as the undo point for MouseUp.
                           If lSelObj.SizingHandles.IsAnySelected Then
                              SelIndx = lSelObj.SizingHandles.SelectedIndex
                              mySelHandleMouseDownCords = lSelObj.SizingHandles(SelIndx).GetPoint
                           End If
                        End If
                     Else
                        mySkipSelectByMouse = False
                     End If
                     ' A click in selection mode commits the in-place text editor.
                     EndTextEditing()

                     Me.RefreshDisplay()
                  End If


               ' A point drawing is one click: the track is reset to the press point, and MouseUp
               ' hands it out.
               Case GrViewerModes.DrawPoint
                  Me.ClearMouseTrack()
                  AddToMouseTrack(myCurrMouse.Down)
               Case GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, _
                    GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
                    GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezier4Pt, _
                     GrViewerModes.DrawBezierCont, GrViewerModes.DrawDimLine3Pt
                  ' The first click clears the previous track and starts counting; each click, the
                  ' first included, appends the snapped press point rounded to the significant
                  ' digits.
                  If Not myContDrawActive Then
                     ClearMouseTrack()
                     myContDrawActive = True
                     myObjDrawClickCount = 1
                  End If
                  AddToMouseTrack(myCurrMouse.Down)
               Case GrViewerModes.DrawObject
                  ' An object draw starts with the press point stored twice, so track point 2 can
                  ' follow the cursor while point 1 stays put; later clicks count and may end the
                  ' draw.
                  If Not myContDrawActive Then
                     ClearMouseTrack()
                     AddToMouseTrack(myCurrMouse.Down)
                     AddToMouseTrack(myCurrMouse.Down)
                     myObjDrawClickCount = 1
                     myContDrawActive = True
                  Else
                     myObjDrawClickCount += 1
                     CheckAndTerminateObjectDraw(e)
                  End If
            End Select
         ' The middle button pans only from the selection modes; it sets the mode field straight
         ' to MovePan, skipping the DrawMode setter's resets, and the mode stays MovePan after
         ' release until Escape or a new DrawMode.
         Case Windows.Forms.MouseButtons.Middle
            Select Case DrawMode
               Case GrViewerModes.SelectGen
               Case GrViewerModes.SelectAtPoint
               Case Else
                  Return FunctionResponse.OK
            End Select
            myPic.Cursor = Cursors.Hand
            myDrawMode = GrViewerModes.MovePan
      End Select
      Return FunctionResponse.OK
L1:
      Return FunctionResponse.NotOK
   End Function
   '-------------------------------------------------------------------------------------
   Private Function MouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As FunctionResponse
      ' Records the move like MouseDown records the press; then with the left button held after a
      ' press it pans, drags a zoom or selection rectangle, moves the selection or reshapes an
      ' object draw, with the middle button it pans, and with no button it draws a drawing's
      ' rubber band or reports hovering.
      Dim X0, Y0, dx, dy As Double
      Dim lCurr As Integer
      Dim lMouseMovement As sMouseMovement
      '--------------------------------------------------------
      If myModel Is Nothing Then Exit Function
      If cApp.ForRelease Then On Error GoTo L0
      '----------------------------------------------------
      If myCurrMouse.Down.Active Then lCurr = 1
      myCurrMouse.Move.Button = e.Button
      myCurrMouse.Move.XDev = e.X
      myCurrMouse.Move.YDev = e.Y
      myCurrMouse.Move.XRaw = DeviceToProjectedX(e.X)
      myCurrMouse.Move.YRaw = DeviceToProjectedY(e.Y)
      X0 = DeviceToProjectedX(e.X)
      Y0 = DeviceToProjectedY(e.Y)
      SnapMouseCords(X0, Y0)
      myCurrMouse.Move.X = X0
      myCurrMouse.Move.Y = Y0
      myCurrMouse.Move.Active = True
      '------------------------------------------------
      If IsDrawModeActive() AndAlso (myDrawSnapLine Or myDrawSnapPoint Or myDrawSnapObject) Then
         RefreshDisplay()
      End If
      ' Cleared on every move; only a left drag that moves the selection sets it again, and
      ' MouseUp reads it.
      myIsModelMoving = False
      Select Case e.Button
         Case Windows.Forms.MouseButtons.Left
            ' Left-button moves that did not start with a press on this box are ignored.
            If Not myCurrMouse.Down.Active Then Return FunctionResponse.OK
            Select Case myDrawMode
               Case GrViewerModes.MovePan
                  ' Device X grows rightward like projected X, so the drag is negated to move the
                  ' view against it, while device Y grows downward, so it is not. Example: a
                  ' 20-pixel drag right at 40 pixels per unit moves the bounds 0.5 units left, and
                  ' the content follows the cursor; the press point is then reset so each move
                  ' applies only its own increment.
                  dx = -(myCurrMouse.Move.XDev - myCurrMouse.Down.XDev)
                  dy = (myCurrMouse.Move.YDev - myCurrMouse.Down.YDev)
                  dx = DeviceToProjectedW(dx)
                  dy = DeviceToProjectedH(dy)
                  myViewBounds.Move(dx, dy)
                  myCurrMouse.Down.XDev = myCurrMouse.Move.XDev
                  myCurrMouse.Down.YDev = myCurrMouse.Move.YDev
                  Me.RefreshDisplay()
               ' The zoom rectangle is drawn on the screen after a fresh copy of the buffer, which
               ' erases the previous one.
               Case GrViewerModes.ZoomWindow
                  RefreshDisplay()
                  DrawSelectionRectangle()
               Case GrViewerModes.SelectGen, GrViewerModes.SlectInRect2D
                  ' With nothing selected a left drag draws the band of a rectangle selection;
                  ' with a selection it moves the objects if moving is allowed.
                  If myModel.SelectedObjects.Count = 0 Then
                     Me.RefreshDisplay()
                     Me.DrawSelectionRectangle()
                  Else
                     If myAllowMove Then
                        myIsModelMoving = True
                        RefreshDisplay()
                        myMouseMovement.Button = e.Button
                        myMouseMovement.X = myCurrMouse.Move.X
                        myMouseMovement.Y = myCurrMouse.Move.Y
                        myMouseMovement.XRaw = myCurrMouse.Move.XRaw
                        myMouseMovement.YRaw = myCurrMouse.Move.YRaw
                        myMouseMovement.SnapIsOn = mySnapGrid
                        myMouseMovement.Key = myCurrMouse.Move.Key
                        myMouseMovement.Viewer = Me
                        ' The model moves the objects only once the movement's deltas pass the
                        ' minimum mouse move, so jitter during a click does not shift them.
                        If Math.Abs(myMouseMovement.DeltaX) > cApp.Tol.MinMouseMove Or _
                           Math.Abs(myMouseMovement.DeltaY) > cApp.Tol.MinMouseMove Then
                           myModel.OnMouseMove(myMouseMovement, myDrawMode)
                           RefreshDisplay()
                        End If
                     End If
                     ' The previous point advances on every move, also when nothing moved, so the
                     ' next move is compared with this one.
                     myMouseMovement.OldX = myCurrMouse.Move.X
                     myMouseMovement.OldY = myCurrMouse.Move.Y
                  End If

               Case GrViewerModes.RotateCamera, GrViewerModes.ZoomInOut
               Case GrViewerModes.DrawObject
                  ' A left drag in object mode reshapes the object by replacing track point 2 with
                  ' the cursor.
                  ModifyMouseTrack(2, e.X, e.Y)
                  DrawObjectbyMouse()
            End Select
         Case Windows.Forms.MouseButtons.Middle
            If Not myCurrMouse.Down.Active Then Return FunctionResponse.OK
            Select Case DrawMode
               Case GrViewerModes.MovePan
                  dx = -(myCurrMouse.Move.XDev - myCurrMouse.Down.XDev)
                  dy = (myCurrMouse.Move.YDev - myCurrMouse.Down.YDev)
                  dx = DeviceToProjectedW(dx)
                  dy = DeviceToProjectedH(dy)
                  myViewBounds.Move(dx, dy)
                  myCurrMouse.Down.XDev = myCurrMouse.Move.XDev
                  myCurrMouse.Down.YDev = myCurrMouse.Move.YDev
                  Me.RefreshDisplay()
            End Select
            '--------------------------------------------------------

         Case System.Windows.Forms.MouseButtons.None
            ' A drawing in progress follows the cursor with no button held: the buffer is
            ' refreshed (DrawObjectbyMouse refreshes on its own) and the rubber band, including
            ' the cursor point, is drawn on the screen.
            If myContDrawActive Then
               Select Case myDrawMode
                  Case GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, _
                       GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
                       GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezier4Pt, _
                       GrViewerModes.DrawDimLine3Pt
                     RefreshDisplay()
               End Select
               Select Case myDrawMode
                  Case GrViewerModes.DrawLine
                     DrawPolylineByMouse(myPaper, True)
                  Case GrViewerModes.DrawPolygon
                     DrawPolygonByMouse(myPaper, True)
                  Case GrViewerModes.DrawPolyline
                     DrawPolylineByMouse(myPaper, True)
                  Case GrViewerModes.DrawBezier4Pt
                     DrawPolylineByMouse(myPaper, True)
                  Case GrViewerModes.DrawCurveGen
                     DrawCurveByMouse(myPaper, True)
                  Case GrViewerModes.DrawRectangle
                     DrawRectangleByMouse(myPaper, True)
                  Case GrViewerModes.DrawDimLine3Pt
                     DrawDimLine3PointbyMouse(myPaper, True)
                  Case GrViewerModes.DrawObject
                     ModifyMouseTrack(2, e.X, e.Y)
                     DrawObjectbyMouse()
               End Select
               ' Coordinate boxes and status readouts follow the cursor during a drawing.
               Me.RefreshDrawingTextBoxes()
            Else
               ' Without a drawing in progress the move goes to the model as hovering, with the
               ' snapped cursor point.
               myMouseMovement.Viewer = Me
               lMouseMovement.Button = e.Button
               lMouseMovement.X = myCurrMouse.Move.X
               lMouseMovement.Y = myCurrMouse.Move.Y
               lMouseMovement.Viewer = Me
               myModel.OnMouseHover(lMouseMovement, myDrawMode)
               If Me.myShowHover = True Then
               End If
            End If
      End Select
      Return FunctionResponse.OK
L0:
      Return FunctionResponse.NotOK
   End Function
   '-------------------------------------------------------------------------
   Private Function CheckAndTerminateObjectDraw(ByVal e As System.Windows.Forms.MouseEventArgs) As FunctionResponse
      ' Moves track point 2 to the click, redraws the object and ends the draw when the click
      ' count matches the end mode: one click for OneClick, two for TwoClick; other end modes do
      ' not end it here.
      If myContDrawActive Then
         ModifyMouseTrack(2, e.X, e.Y)
         DrawObjectbyMouse()

         Select Case myObjDrawEnd
            Case GrDrawEndModes.OneClick
               If myObjDrawClickCount = 1 Then
                  RaiseEvent DrawEnded(Me, myMouseTrack)
                  myMouseTrack.Clear()
                  myContDrawActive = False
               End If
            Case GrDrawEndModes.TwoClick
               If myObjDrawClickCount = 2 Then
                  RaiseEvent DrawEnded(Me, myMouseTrack)
                  myMouseTrack.Clear()
                  myContDrawActive = False
               End If
         End Select
      End If
   End Function
   '-------------------------------------------------------------------------
   Private Function UpdateDrawControlForm() As FunctionResponse
      ' Pushes the viewer's constraint data to the attached form, so it shows a type picked by key
      ' or reset by auto-off.
      If myDrawDataForm IsNot Nothing Then
         myDrawDataForm.DrawData = myDrawConstData
      End If

   End Function
   '-------------------------------------------------------------------------------------
   Private Sub myPic_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myPic.MouseWheel
      ' Each wheel event zooms by 10% toward the cursor (forward) or away from it: the bounds
      ' shrink or grow and move 10% of the way between the view centre and the cursor, and
      ' ZoomFact is multiplied by 0.8 or 1.2, stopping at 0.001 and 20. Example: cursor at x = 12
      ' with the centre at x = 10 moves the bounds 0.2 units right when zooming in.
      Dim pd As Double = 0.1
      Dim ZX, ZY As Double
      Dim MX, MY, X0, Y0 As Double
      If e.Delta > 0 Then
         If myCurrWin.ZoomFact <= 0.001 Then Exit Sub
         MX = Me.DeviceToProjectedX(e.X)
         MY = Me.DeviceToProjectedY(e.Y)
         ZX = Me.DeviceToProjectedX(myCurrWin.Width / 2)
         ZY = Me.DeviceToProjectedY(myCurrWin.Height / 2)
         X0 = (MX - ZX) * pd
         Y0 = (MY - ZY) * pd
         myOldBounds = myViewBounds
         myViewBounds.Inflate(-pd, -pd, True)

         myViewBounds.Move(X0, Y0)
         myCurrWin.ZoomFact = myCurrWin.ZoomFact * (1 - 2 * pd)
         Me.RefreshDisplay()

      Else
         If myCurrWin.ZoomFact >= 20 Then Exit Sub
         MX = Me.DeviceToProjectedX(e.X)
         MY = Me.DeviceToProjectedY(e.Y)
         ZX = Me.DeviceToProjectedX(myCurrWin.Width / 2)
         ZY = Me.DeviceToProjectedY(myCurrWin.Height / 2)
         X0 = (MX - ZX) * pd
         Y0 = (MY - ZY) * pd
         myOldBounds = myViewBounds
         myViewBounds.Inflate(pd, pd, True)
         myViewBounds.Move(-X0, -Y0)
         myCurrWin.ZoomFact = myCurrWin.ZoomFact * (1 + 2 * pd)
         Me.RefreshDisplay()

      End If

   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub myPic_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myPic.DoubleClick
      ' A double-click on an armed text object opens the in-place editor and is also passed to the
      ' model; otherwise the mode decides.
      If myTextBoxActiveForDblClick And myTextSourceObj IsNot Nothing Then
         StartTextEditing()
         myModel.OnDoubleClick(myMouseMovement, myDrawMode)
      Else
         Select Case myDrawMode
            Case GrViewerModes.DrawObject
               Exit Sub
            Case GrViewerModes.MovePan, GrViewerModes.ZoomWindow
               Exit Sub
            Case GrViewerModes.SlectInRect2D
               Exit Sub
            Case GrViewerModes.SelectGen
               If myModel IsNot Nothing Then myModel.OnDoubleClick(myMouseMovement, myDrawMode)
               Exit Sub
            Case GrViewerModes.RotateCamera, GrViewerModes.ZoomInOut
               Exit Sub
            ' These cases have no body, so execution continues after End Select: the drawing ends,
            ' DrawEnded gets the track and auto-off resets the constraint type.
            Case GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, _
                  GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
                  GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezierCont
            Case Else
               Exit Sub
         End Select

         myContDrawActive = False
         RaiseEvent DrawEnded(Me, myMouseTrack)
         myMouseTrack.Clear()
         If myDrawConstData.AutoOff Then
            myDrawConstData.DrawType = GrDrawContraintTypes.None
            UpdateDrawControlForm()
         End If
      End If
      '-------------------------------------------------------

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub ProcessEnterDuringDraw()

      ' Enter ends line, rectangle, polyline, polygon, curve and Bezier drawings and hands out the
      ' track as it is, even when empty; an object draw is left running.
      Select Case myDrawMode
         Case GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, _
               GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
               GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezier4Pt, _
               GrViewerModes.DrawBezierCont
            myContDrawActive = False
            RaiseEvent DrawEnded(Me, myMouseTrack)
            myMouseTrack.Clear()
         Case GrViewerModes.DrawObject

      End Select

   End Sub
#End Region
#Region "KeyBorad"
   '-------------------------------------------------------------------------------------
   Public Sub OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      ' The host form must forward its KeyDown here; the arguments are kept for Shift-click
      ' recognition, and during a move the key goes into the move record the model receives.
      myKeyDown = True
      myKeyEventArgs = e
      If myCurrMouse.Move.Active Then
         myCurrMouse.Move.Key = e.KeyCode
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub OnKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
      ' Each printable character is appended and the whole sequence reported: typing "P", "1",
      ' ",", "2" reports "P", "P1", "P1," and "P1,2".
      Select Case e.KeyChar
         Case Chr(13), Chr(10), Chr(8) 'skip
         Case Else
            myKeySeq &= e.KeyChar
            RaiseEvent KeyPressed(myKeySeq)
      End Select

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub OnKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      ' Acts on key release: Delete removes the selection, arrow keys nudge it, Ctrl with keypad
      ' plus or minus zooms, letters pick a drawing constraint, Escape backs out and Enter applies
      ' typed input.
      Dim lCount, I As Integer
      Dim lX, lY As Double
      '-------------------------------------------------
      myKeyDown = False
      ' Arrow keys move the selection by half a grid step, e.g. 0.5 units for a step of 1, and
      ' record a "Move" undo entry with the same offset.
      lX = myPaperGrid.DivX / 2
      lY = myPaperGrid.DivY / 2
      Dim lList As New cGraphicObjects
      Select Case e.KeyCode
         Case Windows.Forms.Keys.Delete
            ' Deleted objects are only marked not alive; the undo entry gets its own list of them,
            ' since the selection is cleared right after.
            If Me.myHandleDelete Then
               If myModel.SelectedObjects.Count > 0 Then
                  For I = 0 To myModel.SelectedObjects.Count - 1
                     myModel.SelectedObjects(I).Alive = False
                     lList.Add(myModel.SelectedObjects(I), "")
                  Next
                  Me.RefreshDisplay()
                  RaiseEvent ObjectsDeleted(myModel.SelectedObjects)
                  cApp.UndoList.AddNew("Delete", lList, "None")
                  myModel.ClearSelection()
               End If
            End If
         Case Windows.Forms.Keys.Left
            If myModel.SelectedObjects.Count > 0 Then
               myModel.MoveSelected(-lX, 0, 0, False)
               For I = 0 To myModel.SelectedObjects.Count - 1
                  lList.Add(myModel.SelectedObjects(I), "")
               Next
               cApp.UndoList.AddNew("Move", lList, -lX, 0)
               Me.RefreshDisplay()
            End If
         Case Windows.Forms.Keys.Right
            If myModel.SelectedObjects.Count > 0 Then
               myModel.MoveSelected(lX, 0, 0, False)
               For I = 0 To myModel.SelectedObjects.Count - 1
                  lList.Add(myModel.SelectedObjects(I), "")
               Next
               cApp.UndoList.AddNew("Move", lList, lX, 0)
               Me.RefreshDisplay()
            End If
         Case Windows.Forms.Keys.Up
            If myModel.SelectedObjects.Count > 0 Then
               myModel.MoveSelected(0, lY, 0, False)
               For I = 0 To myModel.SelectedObjects.Count - 1
                  lList.Add(myModel.SelectedObjects(I), "")
               Next
               cApp.UndoList.AddNew("Move", lList, 0, lY)
               Me.RefreshDisplay()
            End If
         Case Windows.Forms.Keys.Down
            If myModel.SelectedObjects.Count > 0 Then
               myModel.MoveSelected(0, -lY, 0, False)

               For I = 0 To myModel.SelectedObjects.Count - 1
                  lList.Add(myModel.SelectedObjects(I), "")
               Next
               cApp.UndoList.AddNew("Move", lList, 0, -lY)
               Me.RefreshDisplay()
            End If
         Case Windows.Forms.Keys.Add
            ' Keys.Add and Keys.Subtract are the numeric-keypad keys; with Ctrl they zoom by the
            ' default 10% step.
            If e.Control Then
               ZoomIn()
            End If

         Case Windows.Forms.Keys.Subtract
            If e.Control Then
               ZoomOut()
            End If
         ' Ctrl+A selects everything; plain A, like X, Y, S, D and L below, switches the drawing
         ' constraint only while the constraint data is active, and the form is updated to match.
         Case Windows.Forms.Keys.A
            If e.Control Then
               myModel.SelectAll()
               Me.RefreshDisplay()
            Else
               If myDrawConstData.IsActive Then
                  myDrawConstData.DrawType = GrDrawContraintTypes.Angle
                  UpdateDrawControlForm()
               End If
            End If
         Case Windows.Forms.Keys.X
            If myDrawConstData.IsActive Then
               myDrawConstData.DrawType = GrDrawContraintTypes.X
               UpdateDrawControlForm()
            End If
         Case Windows.Forms.Keys.Y
            If myDrawConstData.IsActive Then
               myDrawConstData.DrawType = GrDrawContraintTypes.Y
               UpdateDrawControlForm()
            End If
         Case Windows.Forms.Keys.S
            If myDrawConstData.IsActive Then
               myDrawConstData.DrawType = GrDrawContraintTypes.LengthAndAngle
               UpdateDrawControlForm()
            End If
         Case Windows.Forms.Keys.D
            If myDrawConstData.IsActive Then
               myDrawConstData.DrawType = GrDrawContraintTypes.DxDy
               UpdateDrawControlForm()
            End If
         Case Windows.Forms.Keys.L
            If myDrawConstData.IsActive Then
               myDrawConstData.DrawType = GrDrawContraintTypes.Length
               UpdateDrawControlForm()
            End If
         Case Windows.Forms.Keys.Escape
            Select Case Me.GetBasicDrawMode()
               Case BasicDrawModes.DrawPoly
                  ' In a poly-type drawing Escape drops the newest point by shrinking the points
                  ' array by one element; with at most one point left it cancels the drawing
                  ' instead.
                  lCount = myMouseTrack.Count
                  If lCount > 1 Then
                     ReDim Preserve myMouseTrack.Points(lCount - 1)
                     Me.RefreshDisplay()
                  Else
                     RaiseEvent DrawCancelled(Me, DrawMode)
                  End If
               ' Point, line and rectangle drawings are cancelled outright through the event.
               Case BasicDrawModes.DrawLine
                  RaiseEvent DrawCancelled(Me, DrawMode)
               Case BasicDrawModes.Selection
                  myModel.ClearSelection()
                  Me.RefreshDisplay()
               ' In other modes Escape only leaves panning, through the DrawMode setter so cursor
               ' and drawing state are reset.
               Case Else
                  Select Case myDrawMode
                     Case GrViewerModes.MovePan
                        Me.DrawMode = GrViewerModes.SelectGen
                  End Select
            End Select
         Case Windows.Forms.Keys.Enter
            ' Enter applies the coordinate box that last had focus, or else the typed command;
            ' either way it then ends a line-type or poly-type drawing.
            If Not myFocusTB Is Nothing Then
               ProcessDrawTextboxEnter()
            Else
               ProcessKeyboardCommand()
            End If
            ProcessEnterDuringDraw()
      End Select
      ' The key attached to the move record lasts only until the key is released.
      If myCurrMouse.Move.Active Then
         myCurrMouse.Move.Key = Keys.None
      End If
   End Sub
   ''' <summary>
   ''' Opens an armed text editor, or else ends a drawing: the cases from DrawLine to DrawBezierCont
   ''' have no body and fall through to the ending code, while DrawObject and all other modes leave
   ''' without ending anything.
   ''' </summary>
   Private Function TerminateDrawingUsingEnter() As FunctionResponse
      If Me.myTextBoxActiveForDblClick AndAlso Not Me.myTextSourceObj Is Nothing Then
         Me.StartTextEditing()

      Else

         Select Case myDrawMode
            Case GrViewerModes.DrawLine
            Case GrViewerModes.DrawPolyline
            Case GrViewerModes.DrawPolygon
            Case GrViewerModes.DrawCurveGen
            Case GrViewerModes.DrawBezierCont
            Case GrViewerModes.DrawObject
               Exit Function
            Case Else
               Exit Function
         End Select

         myContDrawActive = False
         RaiseEvent DrawEnded(Me, myMouseTrack)
         myMouseTrack.Clear()
         If myDrawConstData.AutoOff Then
            myDrawConstData.DrawType = GrDrawContraintTypes.None
            UpdateDrawControlForm()
         End If
      End If

   End Function
#End Region
#Region "DrawMode"
   ''' <summary>
   ''' Groups the modes for Escape: poly drawings lose a point at a time, point/line/rectangle
   ''' drawings are cancelled, pan and zoom modes are left, and everything else counts as selection.
   ''' </summary>
   Private Function GetBasicDrawMode() As BasicDrawModes
      Select Case myDrawMode
         Case GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
          GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezier4Pt, _
          GrViewerModes.DrawBezierCont
            Return BasicDrawModes.DrawPoly
         Case GrViewerModes.DrawPoint, GrViewerModes.DrawLine, GrViewerModes.DrawRectangle
            Return BasicDrawModes.DrawLine
         Case GrViewerModes.RotateCamera, GrViewerModes.MovePan, GrViewerModes.MoveWalk, _
              GrViewerModes.ZoomInOut, GrViewerModes.ZoomWindow
            Return BasicDrawModes.ZoomPan
         Case Else
            Return BasicDrawModes.Selection

      End Select
   End Function
   Private Function IsModelMoveActive() As Boolean
      Return myIsModelMoving
   End Function
   '-------------------------------------------------------------------------------------
   Private Function IsDrawModeActive() As Boolean
      ' Draw modes whose rubber band and snap markers go into the buffer and whose points follow
      ' the drawing constraints in SnapMouseCords; DrawObject and DrawDimLine3Pt are not among
      ' them.
      Select Case myDrawMode
         Case GrViewerModes.DrawPoint, GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, _
                 GrViewerModes.DrawPolyline, GrViewerModes.DrawPolygon, _
                 GrViewerModes.DrawCurveGen, GrViewerModes.DrawBezier4Pt, _
                 GrViewerModes.DrawBezierCont
            Return True
         Case Else
            Return False
      End Select
   End Function
#End Region
#Region "Draw Bounds"
   ''' <summary>
   ''' For each selected object that cannot be moved, draws a small padlock (a filled 12-pixel
   ''' square with an ellipse above it) 6 pixels left and 8 up from the top-right corner of its
   ''' bounds, only while myShowLockSymbol is set.
   ''' </summary>
   Private Sub DarwSpecialSymbols(ByVal inPaper As Graphics)
      Dim lObj As cGraphicObject
      Dim lBnds As sBounds2D
      Dim lBrush As SolidBrush
      Dim lPen As Pen
      Dim lPt As sPoint2D
      Dim lX, lY As Single
      For I As Integer = 0 To myModel.SelectedObjects.Count - 1
         lObj = myModel.SelectedObjects(I)
         If lObj.Moveable = False And myShowLockSymbol = True Then
            lPen = New Pen(Color.DarkRed, 1)
            lBrush = New SolidBrush(Color.LightSalmon)
            lBnds = lObj.ProjectedBounds
            lPt = New sPoint2D(lBnds.MaxX, lBnds.MaxY)
            If lBnds.IsValid Then
               lX = Me.ProjectedToDeviceX(lBnds.MaxX) - 6
               lY = Me.ProjectedToDeviceY(lBnds.MaxY) - 8
               inPaper.DrawEllipse(lPen, lX + 2, lY - 4, 8, 10)
               inPaper.FillRectangle(lBrush, lX, lY, 12, 12)
               inPaper.DrawRectangle(lPen, lX, lY, 12, 12)
            End If
         End If
      Next

   End Sub
#End Region
#Region "Draw Objects"
   '-------------------------------------------------------------------------------------
   Private Sub DrawLineByMouse()
      Dim lPen As Pen = Pens.Black
      Dim X1, X2, Y1, Y2 As Single

      X1 = Me.ProjectedToDeviceX(myCurrMouse.Down.XDev)
      Y1 = Me.ProjectedToDeviceY(myCurrMouse.Down.YDev)
      X2 = Me.ProjectedToDeviceX(myCurrMouse.Move.XDev)
      Y2 = Me.ProjectedToDeviceY(myCurrMouse.Move.XDev)
      myPaper.DrawLine(lPen, X1, Y1, X2, Y2)
   End Sub
   ''' <summary>
   ''' Dashed band between press and cursor in pixels; Min and Abs let the drag go in any direction,
   ''' and a zero width or height draws nothing. It goes on the screen only, so the next refresh
   ''' erases it.
   ''' </summary>
   Private Sub DrawSelectionRectangle()

      Dim lPen As New Pen(Color.Blue)
      lPen.DashStyle = Drawing2D.DashStyle.Dash
      Dim X1, Y1, W, H As Double 'device and project cordinates
      X1 = Math.Min(myCurrMouse.Down.XDev, myCurrMouse.Move.XDev)
      Y1 = Math.Min(myCurrMouse.Down.YDev, myCurrMouse.Move.YDev)
      W = Math.Abs(myCurrMouse.Down.XDev - myCurrMouse.Move.XDev)
      H = Math.Abs(myCurrMouse.Down.YDev - myCurrMouse.Move.YDev)
      If H > 0 And W > 0 Then
         Try

            myPaper.DrawRectangle(lPen, CSng(X1), CSng(Y1), CSng(W), CSng(H))
         Catch ex As Exception

         End Try
      End If

   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub DrawPolylineByMouse(ByVal inPaper As Graphics, Optional ByVal isAddPoint As Boolean = True)
      ' Draws the track as a polyline, extended to the cursor when isAddPoint is set, and labels
      ' its last segment with its length; fewer than two points draw nothing.
      Dim lPts() As PointF
      Dim lUB As Integer
      Dim lTP As sTextProperties
      Dim lDB As sDrawProperties
      Dim lDist As Double
      Dim L2 As sLine2D
      '----------------------------------------------------
      lPts = Me.DevicePointsFromPoints2D(myMouseTrack.Points)
      lUB = lPts.GetUpperBound(0)
      ' myPen is shared with the other rubber bands and DrawLineMarker, so its dash style is set
      ' each time.
      myPen.DashStyle = Drawing2D.DashStyle.Solid
      '-------------------------------------------------
      If isAddPoint Then
         lUB += 1
         ReDim Preserve lPts(lUB)
         lPts(lUB).X = Me.ProjectedToDeviceX(myCurrMouse.Move.X)
         lPts(lUB).Y = Me.ProjectedToDeviceY(myCurrMouse.Move.Y)
      End If
      '-------------------------------------------------
      If lUB > 0 Then
         inPaper.DrawLines(myPen, lPts)
         '----------------------------------------------------------------------
         Dim lDStr As String
         lTP = New sTextProperties(Color.Blue, "Arial", 0)
         lDB = New sDrawProperties(Color.Black, 1, Color.LightCyan, False, True)
         ' The label measures the last segment in projected units, scales it by the dimension
         ' scale and formats it in the work units: a last segment from (0, 0) to (3, 4) with scale
         ' 2 reads "L=" and 10. It sits at the segment's midpoint inside a box.
         L2 = New sLine2D(Me.ProjectedPointFromDevicePoint(lPts(lUB - 1)), _
                           Me.ProjectedPointFromDevicePoint(lPts(lUB)))
         lDist = L2.Length
         lDStr = "L=" & cApp.WorkUnits.ConvertUnitAndFormatNumber(lDist * myDimScale, DataTypes.Length)
         Me.DrawTextAtPoint(inPaper, lDStr, lTP, L2.GetMidPoint, True, lDB)
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub DrawRectangleByMouse(ByVal inPaper As Graphics, Optional ByVal isAddPoint As Boolean = True)
      ' Draws only when exactly two points exist (first corner and cursor), as an axis-aligned
      ' rectangle between them in pixels; a flat rectangle draws nothing.
      Dim lPts() As PointF
      Dim lUB As Integer
      Dim Wid, Ht, X, Y As Double


      lPts = Me.DevicePointsFromPoints2D(myMouseTrack.Points)
      lUB = lPts.GetUpperBound(0)
      myPen.DashStyle = Drawing2D.DashStyle.Solid
      '-------------------------------------------------
      If isAddPoint Then
         lUB += 1
         ReDim Preserve lPts(lUB)
         lPts(lUB).X = Me.ProjectedToDeviceX(myCurrMouse.Move.X)
         lPts(lUB).Y = Me.ProjectedToDeviceY(myCurrMouse.Move.Y)
      End If
      '-------------------------------------------------
      If lUB = 1 Then
         X = Math.Min(lPts(1).X, lPts(0).X)
         Y = Math.Min(lPts(1).Y, lPts(0).Y)
         Wid = Math.Abs(lPts(1).X - lPts(0).X)
         Ht = Math.Abs(lPts(1).Y - lPts(0).Y)
         If Ht > 0 And Wid > 0 Then
            Try
               inPaper.DrawRectangle(myPen, CSng(X), CSng(Y), CSng(Wid), CSng(Ht))
            Catch ex As Exception

            End Try
         End If
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub DrawDimLine3PointbyMouse(ByVal inPaper As Graphics, Optional ByVal isAddPoint As Boolean = True)
      Dim lPts() As PointF
      Dim lUB As Integer

      Dim lTP As sTextProperties
      Dim lDB As sDrawProperties
      Dim L2 As sLine2D
      '----------------------------------------------------
      lPts = Me.DevicePointsFromPoints2D(myMouseTrack.Points)
      lUB = lPts.GetUpperBound(0)
      myPen.DashStyle = Drawing2D.DashStyle.Solid
      '-------------------------------------------------
      If isAddPoint Then
         lUB += 1
         ReDim Preserve lPts(lUB)
         lPts(lUB).X = Me.ProjectedToDeviceX(myCurrMouse.Move.X)
         lPts(lUB).Y = Me.ProjectedToDeviceY(myCurrMouse.Move.Y)
      End If
      '-------------------------------------------------

      If lUB > 0 Then
         '----------------------------------------------------------------------
         Dim OffSetDist As Double = DeviceToProjectedW(10)
         Dim lDStr As String
         lDB = New sDrawProperties(Color.Black, 1, Color.LightCyan, False, True)
         lTP = New sTextProperties(Color.Blue, "Arial", 0)
         If lUB = 1 Then
            L2 = New sLine2D(Me.ProjectedPointFromDevicePoint(lPts(0)), _
                              Me.ProjectedPointFromDevicePoint(lPts(1)))
            L2.DrawProps = lDB
            L2.Draw2D(inPaper, Me)
            L2 = L2.GetOffsetLine(OffSetDist)
            lDStr = cApp.WorkUnits.ConvertUnitAndFormatNumber(L2.Length * myDimScale, DataTypes.Length)
            Dim lGN As New sDimLine2D(lDStr, L2.Pt1, L2.Pt2, L2.Pt2)
            lGN.DrawProps = lDB
            lGN.TextProps = lTP
            lGN.Draw2D(inPaper, Me)
         Else
            Dim LN2 As sLine2D = New sLine2D(Me.ProjectedPointFromDevicePoint(lPts(0)), _
                                             Me.ProjectedPointFromDevicePoint(lPts(1)))
            Dim CP As sPoint2D = Me.ProjectedPointFromDevicePoint(lPts(2))
            Dim MP As sPoint2D
            Dim TempAng As Double
            ' The baseline start is moved to the origin and the baseline and third point are
            ' rotated by the baseline angle; the frame runs from each baseline end out to the
            ' third point's Y and across between them, and is then rotated back and moved into
            ' place.
            MP = LN2.Pt1
            TempAng = LN2.AngleDeg
            LN2.Move(-MP.X, -MP.Y)
            LN2.Rotate(TempAng)
            CP.Move(-MP.X, -MP.Y)
            CP.Rotate(TempAng)
            Dim lPL As New sPolyLine2D(4)
            lPL.Points(1) = New sPoint2D(LN2.Pt1.X, LN2.Pt1.Y)
            lPL.Points(2) = New sPoint2D(LN2.Pt1.X, CP.Y)
            lPL.Points(3) = New sPoint2D(LN2.Pt2.X, CP.Y)
            lPL.Points(4) = New sPoint2D(LN2.Pt2.X, LN2.Pt2.Y)
            lPL.DrawProps = lDB
            lPL.Rotate(-TempAng)
            lPL.Move(MP.X, MP.Y)
            lPL.Draw2D(inPaper, Me)
            ' The dimension is measured along the crossing part of the frame, points 2 and 3,
            ' moved out by another 10 pixels' worth.
            LN2.Pt1 = lPL.Points(2)
            LN2.Pt2 = lPL.Points(3)
            LN2 = LN2.GetOffsetLine(OffSetDist)
            lDStr = cApp.WorkUnits.ConvertUnitAndFormatNumber(LN2.Length * myDimScale, DataTypes.Length)
            Dim lGN As New sDimLine2D(lDStr, LN2.Pt1, LN2.Pt2, LN2.Pt2)
            lGN.DrawProps = lDB
            lGN.TextProps = lTP
            lGN.Draw2D(inPaper, Me)
         End If
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Private Sub DrawObjectbyMouse()
      ' Reshapes the object to the line from track point 1 to point 2 and draws it on the screen
      ' over a fresh refresh; the object is not added to the model here, and without an object
      ' nothing happens.
      If Me.myMouseDrawObj Is Nothing Then Exit Sub
      Dim X1 As Double = myMouseTrack(1).X
      Dim X2 As Double = myMouseTrack(2).X
      Dim Y1 As Double = myMouseTrack(1).Y
      Dim Y2 As Double = myMouseTrack(2).Y
      RefreshDisplay()
      Me.myMouseDrawObj.SizeByRefLine(X1, Y1, X2, Y2, True)
      Me.myMouseDrawObj.Draw2D(myPaper, Me)
   End Sub
#End Region
#Region "Draw Caption"
   '-----------------------------------------------------------
   Private Function AddCaptionsToSelection(ByVal inSel As cGraphicObjects) As FunctionResponse
      ' Labels each object of a multiple hit "Obj-1", "Obj-2", ... at the lower-left corner of its
      ' bounds, directly on the screen, matching the names in the pick-list dialog; an object
      ' whose label fails is skipped.
      Dim lBnds As sBounds2D
      Dim L As Integer = inSel.Count - 1
      Dim lPnt As sPoint2D
      Dim lS As String
      Dim lSObj As cGraphicObject
      Dim lTB As sTextBox
      For I As Integer = 0 To L
         Try
            lSObj = inSel(I)
            lBnds = lSObj.ProjectedBounds
            lPnt = New sPoint2D(lBnds.MinX, lBnds.MinY)
            lS = "Obj-" & (I + 1).ToString
            lTB = New sTextBox(lS, lPnt, 0)
            lTB.TextProps.Size = 8
            lTB.TextProps.Color = Color.Black
            lTB.TextProps.VAlign = VerAlignTypes.Top
            lTB.TextProps.HAlign = HorAlignTypes.Left
            lTB.Draw2D(myPaper, Me)
         Catch ex As Exception
         End Try
      Next
   End Function
#End Region
#Region "Draw Images"
   ''' <summary>
   ''' Options for the background image; PanX and PanY are pixel offsets added to its position.
   ''' </summary>
   Private Structure sImageDrawOpts
      Dim ZoomFactor As Single
      Dim DrawWin As sRectangle2D
      Dim PanX As Single
      Dim PanY As Single
   End Structure
   '-------------------------------------------------------------------------------------
   Public Function DrawImageFitBounds(ByVal inG As Graphics, ByVal inImg As Image, _
                               ByVal inBound As sBounds2D) As FunctionResponse
      ' Fits the image into the device rectangle of the bounds, keeping the aspect ratio of its
      ' physical size (pixels over resolution), and centres it. Example: 300 x 150 pixels at 100
      ' dpi is 3 x 1.5; into 600 x 400 pixels the factor is min(200, 266.7) = 200, so it is drawn
      ' 600 x 300, 50 pixels below the rectangle's top.
      Dim X1 As Single
      Dim Y1 As Single
      Dim X2 As Single
      Dim Y2 As Single
      Dim Wid As Single
      Dim Hei As Single
      '----------------------------------------------
      If inImg Is Nothing Then Exit Function
      X1 = Me.ProjectedToDeviceX(inBound.MinX)
      Y1 = Me.ProjectedToDeviceY(inBound.MinY)
      X2 = Me.ProjectedToDeviceX(inBound.MaxX)
      Y2 = Me.ProjectedToDeviceY(inBound.MaxY)
      Wid = X2 - X1
      ' Device Y is flipped, so the top edge comes from MaxY and the height is bottom minus top.
      Hei = Y1 - Y2
      '-----------------------------------------------------
      Dim rcDest As Rectangle = New Rectangle(X1, Y2, Wid, Hei)
      Dim sSrc As SizeF = New SizeF(inImg.Width / inImg.HorizontalResolution, inImg.Height / inImg.VerticalResolution)
      Dim z As Single = System.Math.Min(CSng(rcDest.Width / sSrc.Width), CSng(rcDest.Height / sSrc.Height))
      sSrc.Width = sSrc.Width * z
      sSrc.Height = sSrc.Height * z
      Dim x As Single = rcDest.X
      Dim y As Single = rcDest.Y
      inG.DrawImage(inImg, x + (rcDest.Width - sSrc.Width) / 2, y + (rcDest.Height - sSrc.Height) / 2, sSrc.Width, sSrc.Height)
   End Function
   '-------------------------------------------------------------------------------------
   Private Function DrawImageFitCenter(ByVal inG As Graphics, ByVal inImg As Image, ByVal inImagOpts As sImageDrawOpts) As FunctionResponse
      ' Same fit as DrawImageFitBounds, but over the bounds of the last ResetView, so the image
      ' zooms and pans with the model, plus the pan offsets from the options.
      Dim X1 As Single
      Dim Y1 As Single
      Dim X2 As Single
      Dim Y2 As Single
      Dim Wid As Single
      Dim Hei As Single
      '----------------------------------------------
      If inImg Is Nothing Then Exit Function
      X1 = Me.ProjectedToDeviceX(myBasicBounds.MinX)
      Y1 = Me.ProjectedToDeviceY(myBasicBounds.MinY)
      X2 = Me.ProjectedToDeviceX(myBasicBounds.MaxX)
      Y2 = Me.ProjectedToDeviceY(myBasicBounds.MaxY)
      Wid = X2 - X1
      Hei = Y1 - Y2
      '-----------------------------------------------------
      Dim rcDest As Rectangle = New Rectangle(X1, Y2, Wid, Hei)
      Dim sSrc As SizeF = New SizeF(inImg.Width / inImg.HorizontalResolution, inImg.Height / inImg.VerticalResolution)
      Dim z As Single = System.Math.Min(CSng(rcDest.Width / sSrc.Width), CSng(rcDest.Height / sSrc.Height))
      sSrc.Width = sSrc.Width * z
      sSrc.Height = sSrc.Height * z
      Dim x As Single = rcDest.X + inImagOpts.PanX
      Dim y As Single = rcDest.Y + inImagOpts.PanY
      inG.DrawImage(inImg, x + (rcDest.Width - sSrc.Width) / 2, y + (rcDest.Height - sSrc.Height) / 2, sSrc.Width, sSrc.Height)
   End Function
#End Region
#Region "TextBox Swaping"
   '------------------------------------------------------------
   Private Sub myTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTB.TextChanged
      ' Widens the editor to its text, never narrower than ten "X" characters, plus 4 pixels, and
      ' sets its height to one text line; empty text falls back to the selected text, and if that
      ' is empty too nothing changes.
      Dim lTB As TextBox
      Dim lTXT As String
      Dim lSin As SizeF
      Dim lSTx As SizeF
      Try
         If mySkipTBEvents Then Exit Sub
         With myTB
            lTB = CType(sender, TextBox)
            lTXT = lTB.Text
            If lTXT = "" Then lTXT = lTB.SelectedText
            If lTXT = "" Then Exit Sub
            lSin = myPaper.MeasureString(lTXT, .Font)
            lSTx = myPaper.MeasureString("XXXXXXXXXX", .Font)
            .Width = CInt(System.Math.Max(lSin.Width, lSTx.Width) + 4)
            .Height = CInt(lSin.Height)
         End With
      Catch ex As Exception
         myCalledInternal = False
      End Try
      '------------------------------------------------
   End Sub
   Private Sub ProcessKeyboardCommand()
      ' Runs the typed command and empties the sequence. Only "P<x>,<y>" in either case is
      ' understood: it adds the point (x, y) in projected units to the drawing, so "P12.5,3" adds
      ' (12.5, 3); any other sequence is discarded.
      If myKeySeq Is Nothing Then Exit Sub
      If myKeySeq.Length <= 0 Then Exit Sub
      Dim lCmd As String
      Dim lPar() As String
      Dim lUB As Integer
      Dim I As Integer
      Dim ldx, ldy As Double
      lCmd = myKeySeq.Substring(0, 1)
      Select Case myKeySeq.Substring(0, 1)
         Case "P", "p"
            lPar = myKeySeq.Split(","c)
            lUB = lPar.GetUpperBound(0)
            If lUB > 0 AndAlso IsNumeric(lPar(0).Substring(1)) AndAlso IsNumeric(lPar(1)) Then
               I = lPar(0).Length - 1
               ldx = CDbl(lPar(0).Substring(1, I))
               ldy = CDbl(lPar(1))
               ' The point is turned into pixels because AddToMouseTrack takes pixels and converts
               ' back, snapping, constraining and rounding on the way.
               ldx = Me.ProjectedToDeviceX(ldx)
               ldy = Me.ProjectedToDeviceY(ldy)
               Me.AddToMouseTrack(ldx, ldy)
               Me.RefreshDisplay()
               ' Polyline and polygon drawings draw the updated rubber band on the screen at once.
               Select Case Me.myDrawMode
                  Case GrViewerModes.DrawPolyline
                     DrawPolylineByMouse(myPaper, True)
                  Case GrViewerModes.DrawPolygon
                     DrawPolylineByMouse(myPaper, True)
                  Case Else

               End Select
            End If
      End Select
      myKeySeq = ""
      RaiseEvent KeyPressed(myKeySeq)
   End Sub

   ''' <summary>
   ''' Updates status readouts and coordinate boxes: during a press it reports the drag from the
   ''' press point; in a drawing it measures from the newest track point, or from point 1 in
   ''' DrawObject; otherwise from the cursor to itself.
   ''' </summary>
   Private Sub RefreshDrawingTextBoxes()
      Dim LC As Integer
      Dim X0, Y0, X1, Y1 As Double
      If myCurrMouse.Move.Active Then
         X0 = myCurrMouse.Move.X
         Y0 = myCurrMouse.Move.Y
         If myCurrMouse.Down.Active Then
            X1 = myCurrMouse.Down.X
            Y1 = myCurrMouse.Down.Y
            cApp.UpdateWHCordStatus(Math.Abs(X0 - X1) * Me.myDimScale, _
                                    Math.Abs(Y0 - Y1) * Me.myDimScale)
            RefreshDrawingTextBoxes(X1, Y1, X0, Y0)
         Else '--------- Move Active only --------------------------
            cApp.UpdateWHCordStatus(0, 0)
            If myContDrawActive Then
               LC = myMouseTrack.Count
               If LC > 0 Then
                  Select Case myDrawMode
                     Case GrViewerModes.DrawObject
                        X1 = myMouseTrack(1).X
                        Y1 = myMouseTrack(1).Y
                     Case Else
                        X1 = myMouseTrack(LC).X
                        Y1 = myMouseTrack(LC).Y
                  End Select
               Else
                  X1 = X0
                  Y1 = Y0
               End If
               RefreshDrawingTextBoxes(X1, Y1, X0, Y0)
            Else
               RefreshDrawingTextBoxes(X0, Y0, X0, Y0)
            End If
         End If
         cApp.UpdateXYCordStatus(X0 * Me.myDimScale, Y0 * Me.myDimScale)
      End If
   End Sub
   Private Sub RefreshDrawingTextBoxes(ByVal inX1 As Double, ByVal inY1 As Double, _
                                       ByVal inX2 As Double, ByVal inY2 As Double)
      ' Shows start, end, offset and length through FormatLength and the angle in degrees with one
      ' decimal; a segment shorter than the minimum length shows the start twice and zeros.
      If Not myUseDrawTBs Then Exit Sub
      Dim dx, dy, L, A As Double
      dx = inX2 - inX1
      dy = inY2 - inY1
      L = Math.Sqrt(dx ^ 2 + dy ^ 2)
      myTBX1Y1.Text = Me.FormatLength(inX1) & "," & Me.FormatLength(inY1)
      myTBX1Y1.Refresh()

      If L >= cApp.Tol.MinLength Then
         Dim L2 As New sLine2D(inX1, inY1, inX2, inY2)
         A = L2.AngleDeg
         myTBX2Y2.Text = Me.FormatLength(inX2) & "," & Me.FormatLength(inY2)
         myTBDxDy.Text = Me.FormatLength(dx) & "," & Me.FormatLength(dy)
         myTBLenth.Text = Me.FormatLength(L)
         myTBAngle.Text = Format(A, "##0.0")
         myTBX2Y2.Refresh()
         myTBDxDy.Refresh()
         myTBLenth.Refresh()
         myTBAngle.Refresh()
      Else
         myTBX2Y2.Text = myTBX1Y1.Text
         myTBDxDy.Text = "0,0"
         myTBLenth.Text = "0.0"
         myTBAngle.Text = "0.0"
         myTBX2Y2.Refresh()
         myTBDxDy.Refresh()
         myTBLenth.Refresh()
         myTBAngle.Refresh()
      End If
   End Sub
   Private Sub myDrawDataForm_DataChanged(ByVal sender As Object, ByVal e As sDrawConstraintData) Handles myDrawDataForm.DataChanged
      ' Keeps the constraint data in step whenever the user edits it on the form.
      myDrawConstData = e
   End Sub
   '--------------------------------------------------------------------------------------
   Private Function FormatLength(ByVal inL As Double) As String
      ' Picks a pattern for the significant digits and formats the length times the dimension
      ' scale. Example: with 3 digits, 12.5 shows "12.50" and 12.3456 shows "12.346"; more than 3
      ' digits allow at most four decimals.
      Dim lS As String
      Select Case myNDigits
         Case 0
            lS = "####0"
         Case 1
            lS = "####0.0"
         Case 2
            lS = "####0.00"
         Case 3
            lS = "###0.00#"
         Case Else
            lS = "###0.00##"

      End Select
      Return Format(inL * myDimScale, lS)
   End Function
   Private Sub DrawTextBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles myTBX1Y1.KeyUp, myTBX2Y2.KeyUp, myTBDxDy.KeyUp, myTBLenth.KeyUp, myTBAngle.KeyUp
      ' Enter in a coordinate box applies its content to the track at once.
      Select Case e.KeyCode
         Case Windows.Forms.Keys.Enter
            myFocusTB = CType(sender, TextBox)
            ProcessDrawTextboxEnter()
         Case Else

      End Select


   End Sub
   '------------------------------------------------
   Private Sub DrawTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myTBX1Y1.Click, myTBX2Y2.Click, myTBDxDy.Click, myTBLenth.Click, myTBAngle.Click
      myFocusTB = CType(sender, TextBox)
   End Sub
   '------------------------------------------------------------
   Private Sub DrawTextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myTBX1Y1.Enter, myTBX2Y2.Enter, myTBDxDy.Enter, myTBLenth.Enter, myTBAngle.Enter
      ' Focusing a coordinate box selects its content so typing replaces it, and remembers the box
      ' so a later Enter on the picture box applies it.
      myFocusTB = CType(sender, TextBox)
      myFocusTB.SelectionStart = 0
      myFocusTB.SelectAll()
      myFocusTB.Refresh()


   End Sub
   '----------------------------------------------------------

   '----------------------------------------------------------
   Private Function ProcessDrawTextboxEnter() As FunctionResponse
      ' Parses the focused box as "x,y" or as one number and changes the track by the box's tag:
      ' "X1Y1" overwrites the newest point, the others append one. Any error ends it quietly.
      Dim lTag, lTxt As String
      Dim lIndx As Integer
      Dim lDX, lDY As Double
      Dim lPts() As String
      Dim LL, LA, ldx1, ldy1 As Double
      Try
         lTag = myFocusTB.Tag.ToString
         lTxt = myFocusTB.Text
         If lTxt = "" Then Exit Function
         If lTxt.IndexOf(",") > 0 Then
            lPts = lTxt.Split(","c)
            lDX = CDbl(lPts(0))
            lDY = CDbl(lPts(1))
         Else
            lDX = Double.Parse(lTxt)
         End If
         Select Case lTag
            Case "X1Y1"
               lIndx = myMouseTrack.Points.GetUpperBound(0)
               myMouseTrack.Points(lIndx).X = lDX
               myMouseTrack.Points(lIndx).Y = lDY
            Case "X2Y2"
               lIndx = myMouseTrack.Points.GetUpperBound(0) + 1
               ReDim Preserve myMouseTrack.Points(lIndx)
               myMouseTrack.Points(lIndx).X = lDX
               myMouseTrack.Points(lIndx).Y = lDY
            ' Relative entry: the new point is the newest one plus (dx, dy).
            Case "DxDy"
               lIndx = myMouseTrack.Points.GetUpperBound(0) + 1
               ReDim Preserve myMouseTrack.Points(lIndx)
               myMouseTrack.Points(lIndx).X = myMouseTrack.Points(lIndx - 1).X + lDX
               myMouseTrack.Points(lIndx).Y = myMouseTrack.Points(lIndx - 1).Y + lDY
            ' Length entry takes its direction from the angle box: last point (1, 1), length 5 and
            ' angle 90 append about (1, 6).
            Case "L"
               LA = Double.Parse(myTBAngle.Text)
               LA = cApp.DegToRadDouble(LA)
               ldx1 = lDX * Math.Cos(LA)
               ldy1 = lDX * Math.Sin(LA)
               lIndx = myMouseTrack.Points.GetUpperBound(0) + 1
               ReDim Preserve myMouseTrack.Points(lIndx)
               myMouseTrack.Points(lIndx).X = myMouseTrack.Points(lIndx - 1).X + ldx1
               myMouseTrack.Points(lIndx).Y = myMouseTrack.Points(lIndx - 1).Y + ldy1
            ' Angle entry takes its length from the length box; the angle is in degrees,
            ' counterclockwise from +X.
            Case "Angle"
               LL = Double.Parse(myTBLenth.Text)
               LA = cApp.DegToRadDouble(lDX)
               ldx1 = LL * Math.Cos(LA)
               ldy1 = LL * Math.Sin(LA)
               lIndx = myMouseTrack.Points.GetUpperBound(0) + 1
               ReDim Preserve myMouseTrack.Points(lIndx)
               myMouseTrack.Points(lIndx).X = myMouseTrack.Points(lIndx - 1).X + ldx1
               myMouseTrack.Points(lIndx).Y = myMouseTrack.Points(lIndx - 1).Y + ldy1
         End Select
         ' The refresh draws the changed track through DrawLocalObjects in the modes
         ' IsDrawModeActive lists.
         Me.RefreshDisplay()
      Catch ex As Exception

      End Try
   End Function
#End Region
#Region "Mouse Up, Snap Entities and Local Objects"
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Finishes what the mouse-down started: a window zoom or a rectangle selection made by
   ''' dragging, a move of the selected objects or of one of their sizing handles (recorded for
   ''' undo), or a two-point, four-point or three-point drawing once it has its points.
   ''' </summary>
   Private Function MouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As FunctionResponse
      Dim X0, Y0 As Double
      Dim lDragged As Boolean
      Dim lList As cGraphicObjects
      Dim lSelObj As cGraphicObject
      Dim I As Integer
      If myModel Is Nothing Then Exit Function
      If cApp.ForRelease Then On Error GoTo L0
      myCurrMouse.Up.Button = e.Button
      myCurrMouse.Up.XDev = e.X
      myCurrMouse.Up.YDev = e.Y
      myCurrMouse.Up.XRaw = DeviceToProjectedX(e.X)
      myCurrMouse.Up.YRaw = DeviceToProjectedY(e.Y)
      X0 = myCurrMouse.Up.XRaw
      Y0 = myCurrMouse.Up.YRaw
      SnapMouseCords(X0, Y0)
      myCurrMouse.Up.X = X0
      myCurrMouse.Up.Y = Y0
      myCurrMouse.Up.Active = True
      ' A drag is a move of more than 3 px from the press point.
      lDragged = Math.Abs(myCurrMouse.Up.XDev - myCurrMouse.Down.XDev) > 3 Or _
                 Math.Abs(myCurrMouse.Up.YDev - myCurrMouse.Down.YDev) > 3
      Select Case e.Button
         Case Windows.Forms.MouseButtons.Left
            ' Releases without a press on this box are ignored; every left release ends the press
            ' afterwards.
            If Not myCurrMouse.Down.Active Then Return FunctionResponse.OK
            Select Case myDrawMode
               Case GrViewerModes.ZoomWindow
                  ' A zoom window needs a real drag and uses the raw press and release points as
                  ' corners; a plain click only refreshes.
                  If lDragged Then
                     myOldBounds = myViewBounds
                     myViewBounds = New sBounds2D(myCurrMouse.Down.XRaw, myCurrMouse.Down.YRaw, _
                                                  myCurrMouse.Up.XRaw, myCurrMouse.Up.YRaw)
                  End If
                  Me.RefreshDisplay()
               Case GrViewerModes.SelectGen, GrViewerModes.SlectInRect2D
                  ' Reads as a move in progress, or a selection that was dragged while moving is
                  ' allowed, because And binds tighter than Or.
                  If myIsModelMoving Or myModel.SelectedObjects.Count > 0 And lDragged And myAllowMove Then
                     myMouseMovement.X = myCurrMouse.Up.X
                     myMouseMovement.Y = myCurrMouse.Up.Y
                     ' The model finishes the move at the snapped release point before the undo
                     ' entry is built from the selection.
                     myModel.OnMouseUp(myMouseMovement, myDrawMode)
                     lList = New cGraphicObjects
                     For I = 0 To myModel.SelectedObjects.Count - 1
                        lList.Add(myModel.SelectedObjects(I), "")
                     Next
                     lSelObj = Nothing
                     If myModel.SelectedObjects.Count = 1 Then lSelObj = myModel.SelectedObjects(0)
                     If lSelObj IsNot Nothing AndAlso lSelObj.SizingHandles.IsAnySelected Then
                        ' A handle drag is undone by putting the handle back where it was pressed,
                        ' and redone by putting it where it was let go.
                        cApp.UndoList.AddNew("MoveHandleTo", lList, lSelObj.SizingHandles.SelectedIndex, _
                                             mySelHandleMouseDownCords.X, mySelHandleMouseDownCords.Y, _
                                             lSelObj.SizingHandles(lSelObj.SizingHandles.SelectedIndex).GetPoint.X, _
                                             lSelObj.SizingHandles(lSelObj.SizingHandles.SelectedIndex).GetPoint.Y)
                     ElseIf lList.Count > 0 Then
                        ' A plain move is recorded as the snapped offset from press to release
                        ' with zero Z, which UndoOperation subtracts and RedoOperation adds.
                        cApp.UndoList.AddNew("Move", lList, myCurrMouse.Up.X - myCurrMouse.Down.X, _
                                             myCurrMouse.Up.Y - myCurrMouse.Down.Y, 0)
                     End If
                     myIsModelMoving = False
                     RaiseEvent MouseMoveEnded(Me, e)
                  ElseIf lDragged And myAllowSelect Then
                     ' A drag over empty space selects the objects wholly inside the rectangle.
                     myModel.SelectInRectangle(Math.Min(myCurrMouse.Down.XRaw, myCurrMouse.Up.XRaw), _
                                               Math.Min(myCurrMouse.Down.YRaw, myCurrMouse.Up.YRaw), _
                                               Math.Max(myCurrMouse.Down.XRaw, myCurrMouse.Up.XRaw), _
                                               Math.Max(myCurrMouse.Down.YRaw, myCurrMouse.Up.YRaw))
                     If myModel.NewSelection.Count > 0 Then
                        myModel.UpdateSelectionFromNewSelection()
                        RaiseEvent ObjectsSelected(Me, myModel.SelectedObjects)
                     End If
                  Else
                     ' A click without a drag still reaches the model as a release.
                     myModel.OnMouseUp(myMouseMovement, myDrawMode)
                  End If
                  Me.RefreshDisplay()
               ' A point drawing ends on its first release.
               Case GrViewerModes.DrawPoint
                  RaiseEvent DrawEnded(Me, myMouseTrack)
                  myMouseTrack.Clear()
               Case GrViewerModes.DrawLine, GrViewerModes.DrawRectangle, GrViewerModes.DrawBezier4Pt, _
                    GrViewerModes.DrawDimLine3Pt
                  ' Two-point drawings end on their second click, a four-point Bezier on its fourth
                  ' and a three-point dimension on its third.
                  Dim lNeeded As Integer = 2
                  If myDrawMode = GrViewerModes.DrawBezier4Pt Then lNeeded = 4
                  If myDrawMode = GrViewerModes.DrawDimLine3Pt Then lNeeded = 3
                  ' Earlier releases leave the drawing open for the next press. In DrawLine, the
                  ' first press adds point 1 and its release waits; the second press adds point 2
                  ' and its release ends the line.
                  If myContDrawActive AndAlso myMouseTrack.Count >= lNeeded Then
                     myContDrawActive = False
                     RaiseEvent DrawEnded(Me, myMouseTrack)
                     myMouseTrack.Clear()
                     If myDrawConstData.AutoOff Then
                        myDrawConstData.DrawType = GrDrawContraintTypes.None
                        UpdateDrawControlForm()
                     End If
                     Me.RefreshDisplay()
                  End If
            End Select
            myCurrMouse.Down.Active = False
         Case Windows.Forms.MouseButtons.Middle
            ' Releasing the middle button ends the press but leaves MovePan on.
            myCurrMouse.Down.Active = False
      End Select
      Return FunctionResponse.OK
L0:
      Return FunctionResponse.NotOK
   End Function
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Rebuilds the snap lists from the model for the snapping that is on: its snap points, the
   ''' midpoints of its snap lines and the crossings of those lines go to the point list, its snap
   ''' lines to the line list. A list that would pass its upper limit is left empty and that
   ''' snapping is turned off (SnapPointsDeactivated / SnapLinesDeactivated tell how many there
   ''' were).
   ''' </summary>
   Private Sub GenerateSnapEntities()
      Dim lLines As sLines2D
      Dim lPts As New sPoints2D(0)
      Dim lCount As Integer
      ' Both lists start empty, so a missing model, an error or a limit leaves that kind of
      ' snapping with nothing to snap to.
      mySnapPtList = New sPoints2D(0)
      mySnapLinList = New sLines2D(0)
      If myModel Is Nothing Then Exit Sub
      Try
         ' Lines are fetched when any line-based snapping is on, since midpoints and intersections
         ' come from them.
         If mySnapLines Or mySnapNormals Or mySnapLineMids Or mySnapIntersections Then
            lLines = myModel.GetSnapLines()
            lCount = lLines.Count()
            ' Past the limit only line and normal snapping are switched off; midpoint and
            ' intersection snapping stay on but find no lines.
            If lCount > myMaxSnapLines Then
               mySnapLines = False
               mySnapNormals = False
               RaiseEvent SnapLinesDeactivated(lCount)
            Else
               mySnapLinList = lLines
            End If
         End If
         If mySnapPoints Then
            lPts.Add(myModel.GetSnapPoints())
         End If
         If mySnapLineMids Then
            For I As Integer = 1 To mySnapLinList.Count()
               lPts.Add(mySnapLinList(I).GetMidPoint)
            Next
         End If
         If mySnapIntersections Then
            Dim lL1, lL2 As sLine2D
            Dim lDen, lT, lU As Double
            ' Each pair is tested once in parametric form: T and U are positions along the first
            ' and second segment, and a crossing counts only with both in 0..1; parallel pairs
            ' (zero denominator) are skipped. Example: (0,0)-(2,0) and (1,-1)-(1,1) give
            ' denominator 4 and T = U = 0.5, adding (1, 0).
            For I As Integer = 1 To mySnapLinList.Count() - 1
               lL1 = mySnapLinList(I)
               For J As Integer = I + 1 To mySnapLinList.Count()
                  lL2 = mySnapLinList(J)
                  lDen = (lL1.Pt2.X - lL1.Pt1.X) * (lL2.Pt2.Y - lL2.Pt1.Y) - (lL1.Pt2.Y - lL1.Pt1.Y) * (lL2.Pt2.X - lL2.Pt1.X)
                  If lDen <> 0 Then
                     lT = ((lL2.Pt1.X - lL1.Pt1.X) * (lL2.Pt2.Y - lL2.Pt1.Y) - (lL2.Pt1.Y - lL1.Pt1.Y) * (lL2.Pt2.X - lL2.Pt1.X)) / lDen
                     lU = ((lL2.Pt1.X - lL1.Pt1.X) * (lL1.Pt2.Y - lL1.Pt1.Y) - (lL2.Pt1.Y - lL1.Pt1.Y) * (lL1.Pt2.X - lL1.Pt1.X)) / lDen
                     If lT >= 0 And lT <= 1 And lU >= 0 And lU <= 1 Then
                        lPts.Add(New sPoint2D(lL1.Pt1.X + lT * (lL1.Pt2.X - lL1.Pt1.X), lL1.Pt1.Y + lT * (lL1.Pt2.Y - lL1.Pt1.Y)))
                     End If
                  End If
               Next
               ' The pair search stops after the outer line whose crossings push the count past
               ' the limit; the check below then switches point snapping off.
               If lPts.Count() > myMaxSnapPoints Then Exit For
            Next
         End If
         lCount = lPts.Count()
         ' Too many points switch off point, midpoint and intersection snapping together.
         If lCount > myMaxSnapPoints Then
            mySnapPoints = False
            mySnapLineMids = False
            mySnapIntersections = False
            RaiseEvent SnapPointsDeactivated(lCount)
         Else
            mySnapPtList = lPts
         End If
      Catch ex As Exception
      End Try
   End Sub
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Moves the point onto the nearest snap point within the snap distance and marks it for
   ''' drawing. As for lines, plain selection mode snaps only while objects are dragged.
   ''' </summary>
   Private Function SnapCordsToPoints(ByRef inX1 As Double, ByRef inY1 As Double) As Boolean
      Dim vlMPos As sPoint2D
      Dim vlDist, vlBest As Double
      Dim vlBestJ As Integer = 0
      ' In plain selection mode without a move it returns False at once and leaves the marker flag
      ' as it was.
      If myDrawMode = GrViewerModes.SelectGen And Not IsModelMoveActive() Then Exit Function
      myDrawSnapPoint = False
      Try
         vlMPos = New sPoint2D(inX1, inY1)
         ' Starting the best distance at the snap radius admits only points within it; the nearest
         ' wins, and a later point wins a tie.
         vlBest = mySnapDist
         For vlJ As Integer = 1 To mySnapPtList.Count()
            vlDist = vlMPos.DistanceFromPoint(mySnapPtList(vlJ))
            If vlDist <= vlBest Then
               vlBest = vlDist
               vlBestJ = vlJ
            End If
         Next vlJ
         If vlBestJ > 0 Then
            inX1 = mySnapPtList(vlBestJ).X
            inY1 = mySnapPtList(vlBestJ).Y
            mySnapPoint = New sPoint2D(inX1, inY1)
            myDrawSnapPoint = True
            Return True
         End If
      Catch ex As Exception
      End Try
      Return False
   End Function
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Draws what the viewer shows on top of the model while drawing or moving: the points taken so
   ''' far for the drawing in progress, and the snap line and snap point the cursor is held on.
   ''' </summary>
   Private Sub DrawLocalObjects(ByVal inPaper As Graphics)
      ' The rubber band drawn here stops at the newest track point; MouseMove adds the cursor
      ' point on the screen.
      If myContDrawActive AndAlso myMouseTrack.Count() > 0 Then
         Select Case myDrawMode
            Case GrViewerModes.DrawLine, GrViewerModes.DrawPolyline, GrViewerModes.DrawBezier4Pt, _
                 GrViewerModes.DrawBezierCont
               DrawPolylineByMouse(inPaper, False)
            Case GrViewerModes.DrawPolygon
               DrawPolygonByMouse(inPaper, False)
            Case GrViewerModes.DrawCurveGen
               DrawCurveByMouse(inPaper, False)
            Case GrViewerModes.DrawRectangle
               DrawRectangleByMouse(inPaper, False)
         End Select
      End If
      If myDrawSnapLine Then
         Dim lPen As New Pen(mySnapLine.DrawProps.LineColor, 1)
         ' A snap line whose color is fully transparent is drawn red.
         If mySnapLine.DrawProps.LineColor.A = 0 Then lPen.Color = Color.Red
         inPaper.DrawLine(lPen, Me.ProjectedToDevice(mySnapLine.Pt1), Me.ProjectedToDevice(mySnapLine.Pt2))
         lPen.Dispose()
      End If
      If myDrawSnapPoint Then
         ' The snap point is marked by a red square 10 pixels wide centred on it.
         Dim lPF As PointF = Me.ProjectedToDevice(mySnapPoint)
         Dim lPen As New Pen(Color.Red, 2)
         inPaper.DrawRectangle(lPen, lPF.X - 5, lPF.Y - 5, 10, 10)
         lPen.Dispose()
      End If
      If myDrawSnapObject Then
         Dim lPen As New Pen(Color.Red, 1)
         lPen.DashStyle = Drawing2D.DashStyle.Dash
         Dim lRect As RectangleF = Me.DeviceRectFromRect2D(mySnapObject)
         inPaper.DrawRectangle(lPen, lRect.X, lRect.Y, lRect.Width, lRect.Height)
         lPen.Dispose()
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Rubber band of a polygon: the points so far (and the cursor when isAddPoint), closed back
   ''' to the first point.
   ''' </summary>
   Private Sub DrawPolygonByMouse(ByVal inPaper As Graphics, Optional ByVal isAddPoint As Boolean = True)
      Dim lPts() As PointF
      Dim lUB As Integer
      lPts = Me.DevicePointsFromPoints2D(myMouseTrack.Points)
      lUB = lPts.GetUpperBound(0)
      myPen.DashStyle = Drawing2D.DashStyle.Solid
      If isAddPoint Then
         lUB += 1
         ReDim Preserve lPts(lUB)
         lPts(lUB).X = Me.ProjectedToDeviceX(myCurrMouse.Move.X)
         lPts(lUB).Y = Me.ProjectedToDeviceY(myCurrMouse.Move.Y)
      End If
      ' Two points give a line and more a polygon closed back to the first point; a single point
      ' draws nothing.
      If lUB = 1 Then
         inPaper.DrawLine(myPen, lPts(0), lPts(1))
      ElseIf lUB > 1 Then
         inPaper.DrawPolygon(myPen, lPts)
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Rubber band of a general curve: a cardinal spline through the points so far (and the cursor
   ''' when isAddPoint).
   ''' </summary>
   Private Sub DrawCurveByMouse(ByVal inPaper As Graphics, Optional ByVal isAddPoint As Boolean = True)
      Dim lPts() As PointF
      Dim lUB As Integer
      lPts = Me.DevicePointsFromPoints2D(myMouseTrack.Points)
      lUB = lPts.GetUpperBound(0)
      myPen.DashStyle = Drawing2D.DashStyle.Solid
      If isAddPoint Then
         lUB += 1
         ReDim Preserve lPts(lUB)
         lPts(lUB).X = Me.ProjectedToDeviceX(myCurrMouse.Move.X)
         lPts(lUB).Y = Me.ProjectedToDeviceY(myCurrMouse.Move.Y)
      End If
      ' A curve needs at least two points.
      If lUB >= 1 Then inPaper.DrawCurve(myPen, lPts)
   End Sub
#End Region
#Region "Basic Draw Procedures"
   ''' <summary>
   ''' Converts both ends from projected to device with the same formula as ProjectedToDevice and
   ''' draws them with a pen from the properties, disposed afterwards; an invisible line draws
   ''' nothing.
   ''' </summary>
   Public Sub DrawLine(ByVal inPaper As Graphics, ByVal inProps As sDrawProperties, _
                       ByVal inX1 As Double, ByVal inY1 As Double, _
                       ByVal inX2 As Double, ByVal inY2 As Double)
      Dim lPen As Pen
      Dim X1, X2, Y1, Y2 As Double
      If inProps.Visible = False Then Exit Sub
      lPen = inProps.GetPen
      X1 = myCurrWin.OffsetX + inX1 * myCurrWin.ScaleX
      Y1 = myCurrWin.Height - (myCurrWin.OffsetY + (inY1 * myCurrWin.ScaleY))
      X2 = myCurrWin.OffsetX + inX2 * myCurrWin.ScaleX
      Y2 = myCurrWin.Height - (myCurrWin.OffsetY + (inY2 * myCurrWin.ScaleY))
      inPaper.DrawLine(lPen, CSng(X1), CSng(Y1), CSng(X2), CSng(Y2))
      '-------------------------------------------------------------
      lPen.Dispose()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub DrawLine(ByVal inPaper As Graphics, ByVal inLine As sGMLine)
      DrawLine(inPaper, inLine.DrawProps, inLine.Pt1.Proj.X, inLine.Pt1.Proj.Y, _
                inLine.Pt2.Proj.X, inLine.Pt2.Proj.Y)

   End Sub
   Public Sub DrawLine(ByVal inPaper As Graphics, ByVal inLine As sLine2D)
      DrawLine(inPaper, inLine.DrawProps, inLine.Pt1.X, inLine.Pt1.Y, inLine.Pt2.X, inLine.Pt2.Y)

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub DrawRectangle(ByVal inPaper As Graphics, ByVal inProps As sDrawProperties, _
                                    ByVal inX1 As Double, ByVal inY1 As Double, _
                                    ByVal inX2 As Double, ByVal inY2 As Double)
      ' The rectangle is axis-aligned in projected space; its four corners are converted and drawn
      ' as a polygon, filled first so the outline lies on top.
      Dim lPF(3) As PointF
      Dim lBrush As Brush
      Dim lPen As Pen
      If inProps.Visible = False Then Exit Sub
      With Me
         lPF(0) = .ProjectedToDevice(inX1, inY1)
         lPF(1) = .ProjectedToDevice(inX2, inY1)
         lPF(2) = .ProjectedToDevice(inX2, inY2)
         lPF(3) = .ProjectedToDevice(inX1, inY2)
      End With
      If inProps.Filled Then
         lBrush = inProps.GetBrush()
         inPaper.FillPolygon(lBrush, lPF)
         lBrush.Dispose()
      End If
      If inProps.Outlined Then
         lPen = inProps.GetPen()
         inPaper.DrawPolygon(lPen, lPF)
         lPen.Dispose()

      End If

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub DrawRectangle(ByVal inPaper As Graphics, ByVal inRect As sRectangle2D, ByVal inProps As sDrawProperties)
      DrawRectangle(inPaper, inProps, inRect.X1, inRect.Y1, inRect.GetX2, inRect.GetY2)
   End Sub
#End Region
#Region "Draw Curve n Closed Curve"
   '-------------------------------------------------------------------------------------
   Public Function DrawCurve(ByVal inPaper As Graphics, ByVal inPL As sPolyLine2D, ByVal inCurveType As CurveTypes) As sPoints2D
      ' Points are 1-based and at least two are needed. A four-point Bezier is drawn only with
      ' exactly four points; any other curve type draws a cardinal spline through all points, and
      ' only outlined curves are drawn.
      Dim lPF() As PointF
      Dim lPen As Pen
      Dim I, LC As Integer
      '------------------------------------------------------
      LC = inPL.Points.Count
      If LC < 2 Then Exit Function
      If inPL.DrawProps.Visible = False Then Exit Function
      ReDim lPF(LC - 1)
      For I = 1 To LC
         lPF(I - 1) = ProjectedToDevice(inPL.Points(I))
      Next
      If inPL.DrawProps.Outlined Then
         lPen = inPL.DrawProps.GetPen
         Select Case inCurveType
            Case CurveTypes.Bezier4Pt
               If LC = 4 Then inPaper.DrawBezier(lPen, lPF(0), lPF(1), lPF(2), lPF(3))
            Case Else
               inPaper.DrawCurve(lPen, lPF)
         End Select
         lPen.Dispose()
      End If
   End Function
   ''' <summary>
   ''' A closed spline needs three points; it is filled before its outline so the outline stays
   ''' visible.
   ''' </summary>
   Public Sub DrawClosedCurve(ByVal inPaper As Graphics, ByVal inPg As sPolygon2D)
      Dim lPF() As PointF
      Dim lBrush As Brush
      Dim lPen As Pen
      Dim I, LC As Integer
      LC = inPg.Points.Count
      If LC < 3 Then Exit Sub
      If inPg.DrawProps.Visible Then
         ReDim lPF(LC - 1)
         For I = 1 To LC
            lPF(I - 1) = ProjectedToDevice(inPg.Points(I))
         Next
         If inPg.DrawProps.Filled Then
            lBrush = inPg.DrawProps.GetBrush

            inPaper.FillClosedCurve(lBrush, lPF)
            lBrush.Dispose()
         End If
         If inPg.DrawProps.Outlined Then
            lPen = inPg.DrawProps.GetPen
            inPaper.DrawClosedCurve(lPen, lPF)
            lPen.Dispose()
         End If
      End If
   End Sub
#End Region
#Region "Draw Text"
   ''' <summary>
   ''' Draws text rotated along a line. A line whose angle's whole part lies in 120..330 or
   ''' -250..-60 is reversed first, so a line at 180 degrees is drawn from its other end. Offsets
   ''' are in pixels along and across the device line: centred text 60 pixels wide on a 200-pixel
   ''' line starts 70 pixels in.
   ''' </summary>
   Public Sub DrawTextAlongLine(ByVal inPaper As Graphics, ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inLine As sLine2D)
      Dim lFont As Font
      Dim lBrush As Brush
      Dim lPen As Pen
      Dim lSi As SizeF
      Dim W, H As Double
      Dim lMat As Drawing2D.Matrix
      Dim L, A, x1, y1, tX, tY As Double
      Dim lLine As sLine2D

      If inText = "" Then Exit Sub
      lFont = inTProps.GetFont
      lSi = inPaper.MeasureString(inText, lFont)
      W = lSi.Width
      H = lSi.Height
      '--------- find the start cordinate of the text
      lLine = inLine
      A = lLine.AngleDeg
      Select Case Int(A)
         Case 120 To 330
         Case -250 To -60
         Case Else
            GoTo L0
      End Select
      lLine.Reverse()
L0:
      A = lLine.AngleDeg
      lLine = Me.DeviceLineFromLine2D(lLine)
      lSi = inPaper.MeasureString("X", lFont)
      x1 = lSi.Width
      y1 = 0.25 * lSi.Height
      L = lLine.Length
      '--------------------------------------------------
      Select Case inTProps.HAlign
         Case HorAlignTypes.FullAuto, HorAlignTypes.Mid
            tX = (L - W) / 2
         Case HorAlignTypes.Left
            tX = 0
         Case HorAlignTypes.Right
            tX = L - W
         Case HorAlignTypes.OutLeft
            tX = -W
         Case HorAlignTypes.OutRight
            tX = L
      End Select
      '--------------------------------------------------
      Select Case inTProps.VAlign
         Case VerAlignTypes.FullAuto, VerAlignTypes.Mid
            tY = -0.5 * H
         Case VerAlignTypes.Bot, VerAlignTypes.OutBot
            tY = 0
         Case VerAlignTypes.Top, VerAlignTypes.OutTop
            tY = -H
      End Select
      ' With device Y pointing down, GDI+ turns positive angles clockwise, so the counterclockwise
      ' projected angle is negated.
      A = -A
      lMat = New Drawing2D.Matrix()
      lMat.Translate(lLine.Pt1.X, lLine.Pt1.Y)
      lMat.Rotate(A)
      ' This transform replaces any the caller had set, and the Graphics is reset to identity
      ' afterwards.
      inPaper.Transform = lMat

      '-----------------------------------------
      lPen = inTProps.GetPen
      lBrush = inTProps.GetBrush
      Dim lPF As New PointF(CSng(tX), CSng(tY))
      inPaper.DrawString(inText, lFont, lBrush, lPF)
      '--------------------------------------------------------
      inPaper.ResetTransform()

      inPaper.ResetTransform()
      lPen.Dispose()
      lBrush.Dispose()
      lFont.Dispose()


   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub DrawTextAtPoint(ByVal inPaper As Graphics, ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inPt As sPoint2D)
      ' The text properties place the text from the anchor pixel and the measured size; empty text
      ' draws nothing.
      If inText = "" Then Exit Sub
      Dim lFont As Font
      Dim lBrush As Brush
      Dim lSi As SizeF
      Dim lDPt As PointF
      Dim lPFt As PointF
      lFont = inTProps.GetFont
      lBrush = inTProps.GetBrush
      '
      lSi = inPaper.MeasureString(inText, lFont)
      lDPt = Me.DevicePointFromPoint2D(inPt)
      lPFt = inTProps.GetTextStartPoint(lDPt, lSi)
      inPaper.DrawString(inText, lFont, lBrush, lPFt)
      '---------------------------------------------------------------
      lBrush.Dispose()
      lFont.Dispose()
   End Sub
   Public Sub DrawTextAtPoint(ByVal inPaper As Graphics, ByVal inText As String, ByVal inTProps As sTextProperties, ByVal inPt As sPoint2D, _
                              ByVal inDrawRect As Boolean, ByVal inDP As sDrawProperties)

      If inText = "" Then Exit Sub
      Dim lFont As Font
      Dim lBrush As Brush
      Dim lSi As SizeF
      Dim lDPt As PointF
      Dim lPFt As PointF
      Dim lDRct As Rectangle
      lFont = inTProps.GetFont
      lBrush = inTProps.GetBrush
      '
      lSi = inPaper.MeasureString(inText, lFont)
      lDPt = Me.DevicePointFromPoint2D(inPt)
      lPFt = inTProps.GetTextStartPoint(lDPt, lSi)
      ' The optional box is exactly the measured text rectangle, filled and outlined per the draw
      ' properties and drawn before the text so the text lies on top.
      If inDrawRect Then
         lDRct = New Rectangle(lPFt.X, lPFt.Y, lSi.Width, lSi.Height)
         If inDP.Filled Then
            Dim lBr As Brush = inDP.GetBrush
            inPaper.FillRectangle(lBr, lDRct)
         End If
         If inDP.Outlined Then
            Dim lPen As Pen = inDP.GetPen
            inPaper.DrawRectangle(lPen, lDRct)

         End If
      End If
      '----------------------------------------------------------
      inPaper.DrawString(inText, lFont, lBrush, lPFt)
      '---------------------------------------------------------------
      lBrush.Dispose()
      lFont.Dispose()

   End Sub

#End Region
#Region "Draw Point and Arrow"
   '-------------------------------------------------------------------------------------
   Public Function DrawPoint(ByVal inPaper As Graphics, ByVal inPt As sPoint2D)
      ' A point is a circle of its own diameter in projected units, centred on it: diameter 0.2 at
      ' 40 pixels per unit is 8 pixels, its corner 4 pixels up and left; a zero diameter draws
      ' nothing.
      Dim lPFt As System.Drawing.PointF
      Dim lDia As Double
      lDia = inPt.Dia * myCurrWin.ScaleX
      If lDia = 0 Then Exit Function
      lPFt = Me.DevicePointFromPoint2D(inPt)
      lPFt.X = CSng(lPFt.X - lDia / 2)
      lPFt.Y = CSng(lPFt.Y - lDia / 2)


      If inPt.DrawProps.Filled Then
         Dim lBrush As Brush = inPt.DrawProps.GetBrush()
         inPaper.FillEllipse(lBrush, lPFt.X, lPFt.Y, CSng(lDia), CSng(lDia))
         lBrush.Dispose()
      End If
      If inPt.DrawProps.Outlined Then
         Dim lPen As Pen = inPt.DrawProps.GetPen()
         inPaper.DrawEllipse(lPen, lPFt.X, lPFt.Y, CSng(lDia), CSng(lDia))
         lPen.Dispose()
      End If
   End Function

   '-------------------------------------------------------------------------------------
   Public Sub DrawArrow(ByRef inPaper As Graphics, ByVal inPen As Pen, ByVal inBrush As Brush, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inArrow As sArrowHead)
      ' Draws the shaft and lets the arrowhead draw itself at the end point with the shaft's
      ' angle.
      Dim lPF(1) As PointF
      Dim lAng As Double
      lPF(0) = Me.ProjectedToDevice(inPt1)
      lPF(1) = Me.ProjectedToDevice(inPt2)
      Dim L2 As New sLine2D(inPt1, inPt2)
      lAng = L2.AngleDeg
      inPaper.DrawLine(inPen, lPF(0), lPF(1))
      inArrow.Draw2D(inPaper, Me, inPt2, True, lAng, inPen.Color, inPen, inBrush)
   End Sub
   '-------------------------------------------------------------------------------------
   ' Draw Two Seg Arrow >>>>>>>>>>>>>>>
   Public Sub DrawArrow(ByRef inPaper As Graphics, ByVal inPen As Pen, ByVal inBrush As Brush, ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D, ByVal inArrow As sArrowHead)
      '  a o--------------------o 
      '                          \ 
      '                           o b
      Dim lNs As Integer
      Dim lAng As Double
      Dim lPF() As PointF
      Dim l2 As sLine2D
      '-----------------------------------------
      If inPt2.CheckOnPoint(inPt3) Then
         lNs = 1
         ReDim lPF(lNs)
         lPF(0) = Me.ProjectedToDevice(inPt1)
         lPF(1) = Me.ProjectedToDevice(inPt2)
         l2 = New sLine2D(inPt1, inPt2)
         lAng = l2.AngleDeg()
      Else
         lNs = 2
         ReDim lPF(lNs)
         lPF(0) = Me.ProjectedToDevice(inPt1)
         lPF(1) = Me.ProjectedToDevice(inPt2)
         lPF(2) = Me.ProjectedToDevice(inPt3)
         l2 = New sLine2D(inPt2, inPt3)
         lAng = l2.AngleDeg()
      End If
      inPaper.DrawLines(inPen, lPF)
      ' The head gets the angle unchanged between 175 and 185 degrees or at exactly 0 or 360, and
      ' its negative for every other angle.
      If lAng > 175 And lAng < 185 Or lAng = 360 Or lAng = 0 Then
         inArrow.Draw2D(inPaper, Me, inPt3, False, lAng, inPen.Color, inPen, inBrush)
      Else
         inArrow.Draw2D(inPaper, Me, inPt3, False, -lAng, inPen.Color, inPen, inBrush)

      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Public Function DrawLineMarker(ByRef inPaper As Graphics _
                                  , ByRef inType As DimMarkerTypes _
                                  , ByRef InPoint As sGMPoint _
                                  , ByRef inWid As Double _
                                  , ByRef inHt As Double _
                                  , ByRef isLeftSide As Boolean _
                                  , ByRef inAngle As Double _
                                  , ByRef inColor As Color)
      '  a o--------------------o 
      '                          \ 
      '                           o b
      Dim I, lNs As Integer
      ' Builds the marker in pixels around the origin, the marked point being the origin and the
      ' marker reaching toward +X on the left side and -X otherwise, then translates it to the
      ' point's device position, rotates it by inAngle and draws it; FullAuto means a filled
      ' simple arrow.
      Dim lSLines As sLines2D
      ReDim lSLines.Lines(lNs)
      Dim lSPoints As sPoints2D
      ReDim lSPoints.Points(lNs)
      Dim lXF As Drawing2D.Matrix
      Dim lPan As PointF
      Dim lColor As Color
      '-----------------------------------------
      Dim lType As DimMarkerTypes
      If inType = DimMarkerTypes.FullAuto Then
         lType = DimMarkerTypes.ArrowSimpleFilled
      Else
         lType = inType
      End If
      Select Case lType
         ' Line arrays are 1-based and unset coordinates stay 0, so the vertical tick runs from
         ' (0, -h/2) to (0, h/2) through the marked point.
         Case DimMarkerTypes.TickVerticle
            lNs = 1
            ReDim lSLines.Lines(lNs)
            With lSLines.Lines(lNs)
               .Pt1.Y = -0.5 * inHt
               .Pt2.Y = 0.5 * inHt
            End With
         Case DimMarkerTypes.TickVertLong
            lNs = 1
            ReDim lSLines.Lines(lNs)
            With lSLines.Lines(lNs)
               .Pt1.Y = -0.5 * inHt
               .Pt2.Y = 0.5 * inWid
            End With
         Case DimMarkerTypes.TickInclined
            lNs = 1
            ReDim lSLines.Lines(lNs)
            With lSLines.Lines(lNs)
               If isLeftSide Then
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = 0.5 * inWid
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = -0.5 * inWid
               Else
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = -0.5 * inWid
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = 0.5 * inWid
               End If
            End With
         Case DimMarkerTypes.TickInclShort
            lNs = 1
            ReDim lSLines.Lines(lNs)
            With lSLines.Lines(lNs)
               If isLeftSide Then
                  .Pt1.Y = 0.5 * inHt
                  .Pt1.X = 0.5 * inWid
               Else
                  .Pt2.Y = -0.5 * inHt
                  .Pt2.X = -0.5 * inWid
               End If
            End With
         Case DimMarkerTypes.ArrowSimple
            lNs = 2
            ReDim lSLines.Lines(lNs)
            If isLeftSide Then
               With lSLines.Lines(1)
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = inWid
               End With
               With lSLines.Lines(2)
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = inWid
               End With
            Else
               With lSLines.Lines(1)
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = -inWid
               End With
               With lSLines.Lines(2)
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = -inWid
               End With
            End If
            If inType = DimMarkerTypes.ArrowTriangle Then
               lNs = 3
               ReDim Preserve lSLines.Lines(lNs)
               lSLines.Lines(3).Pt1 = lSLines.Lines(1).Pt1
               lSLines.Lines(3).Pt2 = lSLines.Lines(2).Pt2
            End If
         Case DimMarkerTypes.ArrowParallel
            lNs = 2
            ReDim lSLines.Lines(lNs)
            If isLeftSide Then
               With lSLines.Lines(1)
                  .Pt1.Y = -0.5 * inHt
                  .Pt2.Y = -0.5 * inHt
                  .Pt2.X = inWid
               End With
               With lSLines.Lines(2)
                  .Pt1.Y = 0.5 * inHt
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = inWid
               End With
            Else
               With lSLines.Lines(1)
                  .Pt1.Y = -0.5 * inHt
                  .Pt2.Y = -0.5 * inHt
                  .Pt2.X = -inWid
               End With
               With lSLines.Lines(2)
                  .Pt1.Y = 0.5 * inHt
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = -inWid
               End With
            End If
         Case DimMarkerTypes.MarkCircle
         Case DimMarkerTypes.MarkSquare


         ' Filled arrows set points 1 and 3 and leave point 2 at the origin, so the tip is the
         ' marked point: width 10 and height 6 on the left side give the triangle (10, -3), (0,
         ' 0), (10, 3).
         Case DimMarkerTypes.ArrowSimpleFilled
            lNs = 3
            ReDim lSPoints.Points(lNs)
            If isLeftSide Then
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = inWid
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = inWid
               End With
            Else
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = -inWid
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = -inWid
               End With
            End If
            lColor = inColor
         Case DimMarkerTypes.ArrowShort
            lNs = 2
            ReDim lSLines.Lines(lNs)
            With lSLines.Lines(1)
               If isLeftSide Then
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = inWid * 0.5
               Else
                  .Pt1.Y = -0.5 * inHt
                  .Pt1.X = -inWid * 0.5
               End If
            End With
            With lSLines.Lines(2)
               If isLeftSide Then
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = inWid * 0.5
               Else
                  .Pt2.Y = 0.5 * inHt
                  .Pt2.X = -inWid * 0.5
               End If
            End With
         Case DimMarkerTypes.ArrowShortFilled
            lNs = 3
            ReDim lSPoints.Points(lNs)
            With lSPoints.Points(1)
               If isLeftSide Then
                  .Y = -0.5 * inHt
                  .X = inWid * 0.5
               Else
                  .Y = -0.5 * inHt
                  .X = -inWid * 0.5
               End If
            End With
            With lSPoints.Points(3)
               If isLeftSide Then
                  .Y = 0.5 * inHt
                  .X = inWid * 0.5
               Else
                  .Y = 0.5 * inHt
                  .X = -inWid * 0.5
               End If
            End With
            lColor = inColor
         Case DimMarkerTypes.ArrowTriangle
            lNs = 3
            ReDim lSPoints.Points(lNs)
            If isLeftSide Then
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = inWid
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = inWid
               End With
            Else
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = -inWid
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = -inWid
               End With
            End If
            lColor = Color.White
         Case DimMarkerTypes.ArrowTriangleShort
            lNs = 3
            ReDim lSPoints.Points(lNs)
            If isLeftSide Then
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = inWid * 0.5
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = inWid * 0.5
               End With
            Else
               With lSPoints.Points(1)
                  .Y = -0.5 * inHt
                  .X = -inWid * 0.5
               End With
               With lSPoints.Points(3)
                  .Y = 0.5 * inHt
                  .X = -inWid * 0.5
               End With
            End If
            lColor = Color.White
      End Select
      lPan = Me.DevicePointFromGMPoint(InPoint)
      lXF = New Drawing2D.Matrix()
      lXF.Translate(lPan.X, lPan.Y)
      lXF.Rotate(inAngle)
      inPaper.Transform = lXF
      ' Types that set no lines or points keep upper bound 0, so the loops draw nothing for them,
      ' as for the circle and square marks.
      lNs = UBound(lSLines.Lines)
      For I = 1 To lNs
         inPaper.DrawLine(myPen, lSLines.Lines(I).Pt1F, lSLines.Lines(I).Pt2F)
      Next
      ' Every filled marker gets the same fill and the myPen outline; the transform is reset
      ' afterwards.
      myBrush = New System.Drawing.SolidBrush(Color.RosyBrown)
      If UBound(lSPoints.Points) > 0 Then
         inPaper.FillPolygon(myBrush, lSPoints.PointsF())
         inPaper.DrawPolygon(myPen, lSPoints.PointsF())
      End If
      If lType = DimMarkerTypes.MarkCircle Then
      End If
      inPaper.ResetTransform()

   End Function

#End Region
   ''' <summary>
   ''' Arms in-place editing of the object for a later double-click or Enter; the editor does not
   ''' open here.
   ''' </summary>
   Public Function EditTextBox(ByRef inText As sTextBox, ByVal inTextBox As cGraphicObject) As String
      myTextSourceObj = inTextBox
      myTextBoxActiveForDblClick = True

   End Function
#Region "Text Editing"
   '-------------------------------------------------------------------------------------
   ''' <summary>
   ''' Commits an open in-place editor: its text goes to the source object, which is drawn again,
   ''' and the text box is hidden.
   ''' </summary>
   Public Sub EndTextEditing()
      If myTextBoxActive Then
         If myTextSourceObj IsNot Nothing Then
            myTextSourceObj.Caption = myTB.Text
            ' The source must be a cGrEntTextInRect; its own text display, hidden while editing,
            ' is switched back on.
            Dim lTB As cGrEntTextInRect = myTextSourceObj
            lTB.ShowTextBox = True
         End If
         myTB.Visible = False
         myTextBoxActive = False
         myTextBoxActiveForDblClick = False
      End If
   End Sub
   '-------------------------------------------------------------------------------------
   Private Function StartTextEditing() As FunctionResponse
      ' Places the editor at the text's start point in pixels, sized to the text but at least
      ' eight "X" characters wide plus 4, loads text and font, focuses it and hides the object's
      ' own text meanwhile. The position adds the picture box's Left and Top, so the editor must
      ' share the picture box's parent.
      Dim lTextBox As sTextBox
      Dim X, Y As Double
      Dim lFont As Font
      Dim lPT As PointF
      Dim lSi, lSi1 As SizeF
      Dim lPTs As PointF
      Dim lTextObj As cGrEntTextInRect
      lTextObj = myTextSourceObj
      lTextBox = lTextObj.TextBox
      X = lTextBox.RefPoint.X
      Y = lTextBox.RefPoint.Y
      X = Me.ProjectedToDeviceX(X)
      Y = Me.ProjectedToDeviceY(Y)

      '------------------------------------------------------
      myTextBoxActive = True
      Try
         lPT = New PointF(CSng(X), CSng(Y))
         lFont = lTextBox.TextProps.GetFont
         lSi = myPaper.MeasureString(lTextBox.Text, lFont)
         lSi1 = myPaper.MeasureString("XXXXXXXX", lFont)

         '----------------------------------------
         lPTs = lTextBox.TextProps.GetTextStartPoint(lPT, lSi)
         With myTB
            '-------------
            If lTextBox.FitInRect Then
               .Left = CInt(lPTs.X) + Me.myPic.Left
               .Top = CInt(lPTs.Y) + Me.myPic.Top
               .Width = CInt(System.Math.Max(lSi.Width, lSi1.Width) + 4)
               .Height = CInt(lSi.Height)
            Else
               .Left = CInt(lPTs.X) + Me.myPic.Left
               .Top = CInt(lPTs.Y) + Me.myPic.Top
               .Width = CInt(System.Math.Max(lSi.Width, lSi1.Width) + 4)
               .Height = CInt(lSi.Height)
            End If
            '------------
            .Text = lTextBox.Text
            .Font = lFont
            .Visible = True
            .Focus()
         End With
         lTextObj.ShowTextBox = False

      Catch ex As Exception
      End Try

   End Function
#End Region
#Region "Draw Functions"
   '------------------------------------------------------------
   Private Sub ClearMouseTrack()
      ' Resets the track to its empty default value.
      myMouseTrack = Nothing
   End Sub
   '------------------------------------------------------------
   Public Function SnapXToGrid(ByRef X1 As Double) As Double
      ' Rounds to the grid step only while grid snapping is on; otherwise the value comes back
      ' unchanged.
      If mySnapGrid Then Return modGeneral.SnapToDivision(X1, myPaperGrid.DivX)
      Return X1
   End Function
   '------------------------------------------------------------
   Public Function SnapYToGrid(ByRef Y1 As Double) As Double
      If mySnapGrid Then Return modGeneral.SnapToDivision(Y1, myPaperGrid.DivY)
      Return Y1
   End Function
   Private Sub AddToMouseTrack(ByVal inCord As sMouseCord)
      Dim X, Y As Double
      ' Track points are rounded to the significant digits: 1.23456 becomes 1.235 with 3 digits.
      X = System.Math.Round(inCord.X, myNDigits)
      Y = System.Math.Round(inCord.Y, myNDigits)
      myMouseTrack.AddNew(X, Y)
   End Sub
   '------------------------------------------------------------
   Private Sub AddToMouseTrack(ByVal inX As Double, ByVal inY As Double)
      ' Takes pixels: converts them to projected coordinates with the inverse mapping, snaps them,
      ' constrains them relative to the newest track point if there is one, rounds them and
      ' appends.
      Dim lNP As Integer
      Dim X0 As Double
      Dim Y0 As Double
      Dim lX As Double
      Dim lY As Double
      X0 = (inX - myCurrWin.OffsetX) / myCurrWin.ScaleX
      Y0 = (-inY + myCurrWin.Height - myCurrWin.OffsetY) / myCurrWin.ScaleY
      Me.SnapMouseCords(X0, Y0)
      lNP = myMouseTrack.Count()
      If lNP > 0 Then
         lX = myMouseTrack.Points(lNP).X
         lY = myMouseTrack.Points(lNP).Y
         Me.GetConstraintCords(lX, lY, X0, Y0)
      End If
      X0 = System.Math.Round(X0, myNDigits)
      Y0 = System.Math.Round(Y0, myNDigits)
      myMouseTrack.AddNew(X0, Y0)
   End Sub
   '------------------------------------------------------------
   Private Sub ModifyMouseTrack(ByVal Index As Integer, ByVal inX As Double, ByVal inY As Double)
      ' Replaces track point Index (1-based) with the pixel position converted, grid-snapped and
      ' constrained relative to the point before it; an index past the end appends through
      ' AddToMouseTrack instead.
      Dim X0 As Double
      Dim Y0 As Double
      Dim lX As Double
      Dim lY As Double
      X0 = (inX - myCurrWin.OffsetX) / myCurrWin.ScaleX
      Y0 = (-inY + myCurrWin.Height - myCurrWin.OffsetY) / myCurrWin.ScaleY
      If mySnapGrid Then
         X0 = modGeneral.SnapToDivision(X0, myPaperGrid.DivX)
         Y0 = modGeneral.SnapToDivision(Y0, myPaperGrid.DivY)
      End If
      If Index > 1 And myMouseTrack.Count > 1 Then
         lX = myMouseTrack.Points(Index - 1).X
         lY = myMouseTrack.Points(Index - 1).Y
         Me.GetConstraintCords(lX, lY, X0, Y0)
      End If
      If Index > myMouseTrack.Count Then
         Me.AddToMouseTrack(inX, inY)
      Else
         myMouseTrack.Points(Index).X = X0
         myMouseTrack.Points(Index).Y = Y0
      End If

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub GetSnapedCords(ByVal inX0 As Double, ByVal inY0 As Double, ByRef outX As Double, ByRef outY As Double)
      ' outX and outY must hold the current point on entry. A constraint from (inX0, inY0) wins
      ' outright; otherwise point, line and normal snapping are tried in turn, each only when the
      ' ones before did not hit.
      Dim loSnapPoint As Boolean
      Dim loSnapLine As Boolean
      If Me.GetConstraintCords(inX0, inY0, outX, outY) = FunctionResponse.OK Then Exit Sub
      If mySnapPoints Or mySnapLineMids Or mySnapIntersections Then
         loSnapPoint = Me.SnapCordsToPoints(outX, outY)
      End If
      If Not loSnapPoint And mySnapLines Then
         loSnapLine = Me.SnapCordsToLines(outX, outY)
      End If
      If Not loSnapLine And Not loSnapPoint And mySnapNormals Then
         loSnapLine = Me.SnapCordsToLineNormals(outX, outY)
      End If


   End Sub
#End Region
   '-----------------------------------------------------
   Public Function GetSnapedPoint(ByVal inRefPt As sPoint2D, ByVal inCurrPt As sPoint2D) As sPoint2D
      ' Returns the constrained point when a constraint applies; otherwise point snapping is
      ' tried, and only when it missed and line snapping is on is the line tried, then normals; in
      ' all other cases the point comes back as it stands.
      Dim lX As Double = inRefPt.X
      Dim lY As Double = inRefPt.Y
      Dim lX1 As Double = inCurrPt.X
      Dim lY1 As Double = inCurrPt.Y
      Dim loSnapPoint As Boolean
      Dim loSnapLine As Boolean
      If Me.GetConstraintCords(lX, lY, lX1, lY1) = FunctionResponse.OK Then
         Return New sPoint2D(lX1, lY1)
      End If
      If mySnapPoints Or mySnapLineMids Or mySnapIntersections Then
         loSnapPoint = Me.SnapCordsToPoints(lX1, lY1)
      End If
      If Not loSnapPoint And mySnapLines Then
         loSnapLine = Me.SnapCordsToLines(lX1, lY1)
      Else
         Return New sPoint2D(lX1, lY1)
      End If
      If Not loSnapLine And Not loSnapPoint And mySnapNormals Then
         loSnapLine = Me.SnapCordsToLineNormals(lX1, lY1)
         Return New sPoint2D(lX1, lY1)
      End If
      Return New sPoint2D(lX1, lY1)
   End Function
#Region "Get Constraint Cords"
   '-------------------------------------------------------------------
   Private Sub SnapMouseCords(ByRef inX1 As Double, ByRef inY1 As Double)

      ' Snaps a projected cursor point in place, by priority: a drawing constraint relative to the
      ' last press (draw modes only), the nearest snap point, a snap line, a normal from the
      ' newest track point, then the grid. Both marker flags are cleared first, so an old marker
      ' is not drawn again.
      Dim loSnapPoint As Boolean
      Dim loSnapLine As Boolean
      Dim X1, Y1 As Double
      myDrawSnapLine = False
      myDrawSnapPoint = False
      X1 = myCurrMouse.Down.X
      Y1 = myCurrMouse.Down.Y
      If Me.IsDrawModeActive() Then
         If Me.GetConstraintCords(X1, Y1, inX1, inY1) = FunctionResponse.OK Then Exit Sub
      End If

      If mySnapPoints Or mySnapLineMids Or mySnapIntersections Then
         loSnapPoint = Me.SnapCordsToPoints(inX1, inY1)
      End If
      If Not loSnapPoint And mySnapLines Then
         loSnapLine = Me.SnapCordsToLines(inX1, inY1)
      End If
      If Not loSnapLine And Not loSnapPoint And mySnapNormals Then
         loSnapLine = Me.SnapCordsToLineNormals(inX1, inY1)
      End If
      ' Grid snapping waits until the cursor has moved more than a twentieth of the grid step (X
      ' plus Y change) from the previous move, e.g. 0.05 units for a step of 1.
      If Not loSnapPoint And Not loSnapLine And mySnapGrid Then
         If Math.Abs(myMouseMovement.OldX - inX1) + Math.Abs(myMouseMovement.OldY - inY1) > _
              myPaperGrid.DivX / 20 Then
            inX1 = modGeneral.SnapToDivision(inX1, myPaperGrid.DivX)
            inY1 = modGeneral.SnapToDivision(inY1, myPaperGrid.DivY)
         End If
      End If

   End Sub
   '--------------------------------------------------------------------------------------------
   Private Function GetConstraintCords(ByVal inX1 As Double, ByVal inY1 As Double, _
                                       ByRef inX2 As Double, ByRef inY2 As Double) As FunctionResponse
      ' Constrains (inX2, inY2) relative to (inX1, inY1): OK means the point was changed,
      ' Cancelled that no constraint is chosen, and NotOK that the constraint did not apply, e.g.
      ' a length below the minimum.
      GetConstraintCords = FunctionResponse.NotOK
      Dim dx, dy, Hyp, TAN As Double
      Dim LA As Double
      dy = inY2 - inY1


      dx = inX2 - inX1
      ' Near-vertical lines get a slope of 100000, which falls into the vertical band below.
      If Math.Abs(dx) <= cApp.Tol.MinDx Then
         TAN = 100000

      Else
         TAN = Math.Abs(dy / dx)
      End If
      Hyp = Math.Sqrt(dx ^ 2 + dy ^ 2)
      Select Case Me.myDrawConstData.DrawType
         Case GrDrawContraintTypes.None
            GetConstraintCords = FunctionResponse.Cancelled
         Case GrDrawContraintTypes.FullAuto
            ' FullAuto snaps by slope band: up to 0.05 horizontal, 0.47..0.7 the 30-degree line,
            ' 0.8..1.2 45 degrees, 1.45..2.1 60 degrees, 10 and up vertical; slopes between bands
            ' stay free. Example: from (0, 0) to (10, 6) the slope is 0.6 and the length 11.66, so
            ' the point becomes (10.10, 5.83).
            Select Case TAN
               Case 0 To 0.05
                  inY2 = inY1
                  GetConstraintCords = FunctionResponse.OK
               Case 0.47 To 0.7 '30 degree


                  If Hyp > cApp.Tol.MinLength Then
                     inX2 = inX1 + Math.Sign(dx) * Hyp * 0.866
                     inY2 = inY1 + Math.Sign(dy) * Hyp * 0.5
                     GetConstraintCords = FunctionResponse.OK
                     Exit Function
                  End If
               Case 0.8 To 1.2 ''45 Degree

                  If Hyp > cApp.Tol.MinLength Then
                     inX2 = inX1 + Math.Sign(dx) * Hyp * 0.707
                     inY2 = inY1 + Math.Sign(dy) * Hyp * 0.707
                     GetConstraintCords = FunctionResponse.OK
                  End If
               Case 1.45 To 2.1
                  If Hyp > cApp.Tol.MinLength Then
                     inX2 = inX1 + Math.Sign(dx) * Hyp * 0.5
                     inY2 = inY1 + Math.Sign(dy) * Hyp * 0.866
                     GetConstraintCords = FunctionResponse.OK
                     Exit Function
                  End If

               Case 10 To 100000
                  inX2 = inX1
                  GetConstraintCords = FunctionResponse.OK
            End Select
         ' X keeps the start's Y, making the line horizontal; Y makes it vertical; XY keeps
         ' whichever axis the cursor moved further along.
         Case GrDrawContraintTypes.X
            inY2 = inY1
            GetConstraintCords = FunctionResponse.OK
         Case GrDrawContraintTypes.Y
            inX2 = inX1
            GetConstraintCords = FunctionResponse.OK
         Case GrDrawContraintTypes.XY
            If Math.Abs(dy) < Math.Abs(dx) Then
               inY2 = inY1
            Else
               inX2 = inX1
            End If
            GetConstraintCords = FunctionResponse.OK
         ' A45 keeps the quadrant and the length but forces 45 degrees.
         Case GrDrawContraintTypes.A45
            If Hyp > cApp.Tol.MinLength Then
               inX2 = inX1 + Math.Sign(dx) * Hyp * 0.707
               inY2 = inY1 + Math.Sign(dy) * Hyp * 0.707
               GetConstraintCords = FunctionResponse.OK
            End If
         Case GrDrawContraintTypes.XY45
         ' Typed values are in display units and are divided by the dimension scale: Dx 10 with
         ' scale 2 moves 5 projected units.
         Case GrDrawContraintTypes.DxDy
            inX2 = inX1 + myDrawConstData.Dx / Me.myDimScale

            inY2 = inY1 + myDrawConstData.Dy / Me.myDimScale

            GetConstraintCords = FunctionResponse.OK
         ' Angle keeps the cursor's distance from the start but forces the typed direction.
         Case GrDrawContraintTypes.Angle
            If Hyp > cApp.Tol.MinLength Then
               LA = cApp.DegToRadDouble(Me.myDrawConstData.Angle)

               inX2 = inX1 + Math.Cos(LA) * Hyp

               inY2 = inY1 + Math.Sin(LA) * Hyp
               GetConstraintCords = FunctionResponse.OK
            End If
         ' Length keeps the cursor's direction but forces the typed length.
         Case GrDrawContraintTypes.Length
            If Hyp > cApp.Tol.MinLength Then
               inX2 = inX1 + dx / Hyp * myDrawConstData.Length / Me.myDimScale

               inY2 = inY1 + dy / Hyp * myDrawConstData.Length / Me.myDimScale
               GetConstraintCords = FunctionResponse.OK
            End If

         ' Length and angle ignore the cursor entirely.
         Case GrDrawContraintTypes.LengthAndAngle
            LA = cApp.DegToRadDouble(Me.myDrawConstData.Angle)

            inX2 = inX1 + Math.Cos(LA) * myDrawConstData.Length / Me.myDimScale

            inY2 = inY1 + Math.Sin(LA) * myDrawConstData.Length / Me.myDimScale
            GetConstraintCords = FunctionResponse.OK
      End Select
   End Function
   '--------------------------------------------------------------------------------------------
   Private Function SnapCordsToLines(ByRef inX1 As Double, ByRef inY1 As Double) As Boolean
      ' Pulls the point onto the first snap line within the snap radius (not necessarily the
      ' nearest), at the foot of the perpendicular from the point, and marks the line in red and
      ' the foot as the snap point. In plain selection mode without a move it returns False at
      ' once.
      Dim vlMPos As sPoint2D
      Dim vlJ As Integer
      Dim vlDist As Double
      If myDrawMode = GrViewerModes.SelectGen And Not IsModelMoveActive() Then Exit Function
      '-----------------------------------------------------

      myDrawSnapLine = False
      myDrawSnapPoint = False
      Try
         vlMPos = New sPoint2D(inX1, inY1)

         For vlJ = 1 To mySnapLinList.Count()
            vlDist = vlMPos.DistanceFromLine(mySnapLinList(vlJ))
            If vlDist <= mySnapDist Then


               vlMPos = mySnapLinList(vlJ).GetNormalProjectionPoint(vlMPos)
               myDrawSnapLine = True

               mySnapLine = mySnapLinList(vlJ)
               mySnapLine.DrawProps.LineColor = Color.Red
               mySnapLine.DrawProps.LineWidth = 1

               inX1 = vlMPos.X
               inY1 = vlMPos.Y
               myDrawSnapPoint = True
               mySnapPoint = vlMPos
               Return True
            End If
         Next vlJ
      Catch ex As Exception
      End Try
   End Function
   '------------------------------------------------------------
   Private Function SnapCordsToLineNormals(ByRef inX1 As Double, ByRef inY1 As Double) As Boolean
      ' Like SnapCordsToLines, but the point goes to the foot of the perpendicular dropped from
      ' the newest track point onto the line near the cursor, so the next segment meets that line
      ' at a right angle; it needs at least one track point.
      Dim lCount As Integer
      Dim vlMPos As sPoint2D
      Dim vlJ As Integer
      Dim vlDist As Double
      If myDrawMode = GrViewerModes.SelectGen And Not IsModelMoveActive() Then Exit Function
      '-------------------------------------------------------
      lCount = myMouseTrack.Count
      If lCount <= 0 Then Exit Function
      '-------------------------------------------
      myDrawSnapLine = False
      myDrawSnapPoint = False
      Try
         vlMPos = New sPoint2D(inX1, inY1)

         For vlJ = 1 To mySnapLinList.Count()
            vlDist = vlMPos.DistanceFromLine(mySnapLinList(vlJ))
            If vlDist <= mySnapDist Then
               vlMPos = myMouseTrack(lCount)
               vlMPos = mySnapLinList(vlJ).GetNormalProjectionPoint(vlMPos)
               myDrawSnapLine = True

               mySnapLine = mySnapLinList(vlJ)
               mySnapLine.DrawProps.LineColor = Color.Red
               mySnapLine.DrawProps.LineWidth = 1

               inX1 = vlMPos.X
               inY1 = vlMPos.Y
               myDrawSnapPoint = True
               mySnapPoint = vlMPos
               Return True

            End If
         Next vlJ
      Catch ex As Exception
      End Try
   End Function

#End Region
#Region "Zoom/Pan"
   Public Sub RotateZ(ByVal inAngle As Double)
      myModel.RotateZ(inAngle)

   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub PanLeft(Optional ByVal inStep As Double = 0.1)
      ' Moves the bounds by a fraction of the view width, e.g. 0.1 of a 20-unit view moves them 2
      ' units toward +X, with dy left at 0; PanRight goes the other way, and PanUp and PanDown use
      ' the height.
      Dim dy As Double
      '-----------------------------------------------------
      inStep = inStep * myViewBounds.Width
      myViewBounds.Move(inStep, dy)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub PanRight(Optional ByVal inStep As Double = 0.1)
      Dim dy As Double
      inStep = inStep * myViewBounds.Width
      myViewBounds.Move(-inStep, dy)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub PanUp(Optional ByVal inStep As Double = 0.1)
      Dim dx As Double
      inStep = inStep * myViewBounds.Height
      myViewBounds.Move(dx, -inStep)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub PanDown(Optional ByVal inStep As Double = 0.1)
      Dim dx As Double
      inStep = inStep * myViewBounds.Height
      myViewBounds.Move(dx, inStep)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub ZoomIn(Optional ByVal inStep As Double = 0.1)
      ' Same step and limits as the mouse wheel, but about the view centre: the bounds shrink by
      ' inStep and ZoomFact is multiplied by 1 - 2*inStep, 0.8 for the default.
      If myCurrWin.ZoomFact <= 0.001 Then Exit Sub
      myOldBounds = myViewBounds
      myViewBounds.Inflate(-inStep, -inStep, True)
      myCurrWin.ZoomFact = myCurrWin.ZoomFact * (1 - 2 * inStep)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub ZoomOut(Optional ByVal inStep As Double = 0.1)
      If myCurrWin.ZoomFact >= 20 Then Exit Sub
      myOldBounds = myViewBounds
      myViewBounds.Inflate(inStep, inStep, True)
      myCurrWin.ZoomFact = myCurrWin.ZoomFact * (1 + 2 * inStep)
      RefreshDisplay()
   End Sub
   '-------------------------------------------------------------------------------------
   Public Sub ZoomPrevious()
      ' Swaps the current and previous bounds, so a second call returns to where the first began.
      Dim lBound As sBounds2D
      lBound = myViewBounds
      myViewBounds = myOldBounds
      myOldBounds = lBound
      RefreshDisplay()
   End Sub
   '------------------------------------------------------------------------
   Public Sub ZoomSelection()
      ' Goes through CurrentViewBounds, so flat or empty selection bounds are rejected and the old
      ' bounds kept for ZoomPrevious.
      Dim lBounds As sBounds2D
      lBounds = myModel.SelectedBounds
      If lBounds.IsValid Then Me.CurrentViewBounds = lBounds
   End Sub

   '-------------------------------------------------------------------------------------
   Public Sub RotateModelBasedOnMouseMove()
      ' A drag across the whole width means -90 degrees; rotation is applied only once it exceeds
      ' 5 degrees, after which the reference moves to the cursor, so it turns in steps. On a
      ' 900-pixel box, 60 pixels give -6 degrees while 50 give nothing yet.
      Dim Wid, Hei, dx, dy As Double
      Dim Ang As Double
      Dim lApply As Boolean
      '----------------------------------------------
      Wid = myPic.Width
      Hei = myPic.Height
      dx = myCurrMouse.Move.XDev - myCurrMouse.Down.XDev
      dy = myCurrMouse.Move.YDev - myCurrMouse.Down.YDev
      '-------------------------------------------
      Ang = -myMaxAngZ * dx / Wid
      '------------------
      If Math.Abs(Ang) > 5 Then
         Me.RotateZ(Ang)
         myCurrMouse.Down.XDev = myCurrMouse.Move.XDev
         lApply = True
      End If
      If lApply Then
         Me.RefreshDisplay()
      End If
   End Sub
#End Region
#Region "Align"
   ''' <summary>
   ''' Top, Bottom, Left and Right match the first selected object's edge, Center and Middle the
   ''' centre of all selected bounds together; at least two objects are needed. Each object's offset
   ''' goes into arrays for the "Align" undo entry. Example: with the first object's top at 10, an
   ''' object whose top is 7 moves up 3.
   ''' </summary>
   Public Function AlignObjects(ByVal inAlign As ObjectAlignTypes) As FunctionResponse
      Dim vlDx, vlDy As Double
      Dim J, U As Integer
      Dim lRefBnd As sBounds2D = New sBounds2D(0)
      Dim lAllBnd As sBounds2D = New sBounds2D(0)
      Dim lObjBnd As sBounds2D = New sBounds2D(0)
      Dim lX(), lY() As Double
      U = myModel.SelectedObjects.Count - 1
      If U <= 0 Then Exit Function
      ReDim lX(U)
      ReDim lY(U)
      lRefBnd = myModel.SelectedObjects(0).ProjectedBounds
      For J = 0 To U
         lAllBnd.Update(myModel.SelectedObjects(J).ProjectedBounds)
      Next
      For J = 0 To U
         lObjBnd = myModel.SelectedObjects(J).ProjectedBounds
         vlDx = 0
         vlDy = 0
         Select Case inAlign
            Case ObjectAlignTypes.Top
               vlDy = lRefBnd.MaxY - lObjBnd.MaxY
            Case ObjectAlignTypes.Bottom
               vlDy = lRefBnd.MinY - lObjBnd.MinY
            Case ObjectAlignTypes.Center
               vlDx = (lAllBnd.MaxX + lAllBnd.MinX) / 2 - (lObjBnd.MinX + lObjBnd.MaxX) / 2
            Case ObjectAlignTypes.Middle
               vlDy = (lAllBnd.MaxY + lAllBnd.MinY) / 2 - (lObjBnd.MinY + lObjBnd.MaxY) / 2
            Case ObjectAlignTypes.Right
               vlDx = lRefBnd.MaxX - lObjBnd.MaxX
            Case ObjectAlignTypes.Left
               vlDx = lRefBnd.MinX - lObjBnd.MinX
         End Select
         myModel.SelectedObjects(J).Move(vlDx, vlDy, 0)
         lX(J) = vlDx
         lY(J) = vlDy
      Next
      Me.RefreshDisplay()
      cApp.UndoList.AddNew("Align", myModel.SelectedObjects, lX, lY)

   End Function
   '------------------------------------------------------------
   Public Sub StackObjectsVertical(ByVal inGap As Double)
      ' Stacks the selection upward from its lowest object: bottoms are sorted with the index
      ' array alongside, the lowest stays, and each next object gets its bottom at the previous
      ' top plus the gap. Example: A bottom 0 height 2, C bottom 3 height 4, B bottom 5 height 1,
      ' gap 1: C stays at 0 + 2 + 1 = 3, and B moves up 3 to bottom 8.
      Dim vlDy As Double
      Dim J, U As Integer
      Dim TmpBnd As sBounds2D = New sBounds2D(0)

      U = myModel.SelectedObjects.Count - 1
      Dim lHei(), lDy() As Double
      Dim lObs As cGraphicObjects
      Dim lIndx() As Integer
      lObs = New cGraphicObjects()
      If U > 0 Then
         Dim lMinY(U) As Double 'list of Min Ys
         Dim lTempY(U) As Double
         ReDim lIndx(U)
         ReDim lHei(U)
         ReDim lDy(U)
         For J = 0 To U
            TmpBnd = myModel.SelectedObjects(J).ProjectedBounds
            lTempY(J) = TmpBnd.MinY
            lMinY(J) = TmpBnd.MinY
            lHei(J) = TmpBnd.Height
            lIndx(J) = J
         Next
         Array.Sort(lTempY, lIndx)
         Dim vlIndx As Integer
         Dim vlPPy1 As Double
         vlIndx = lIndx(0)
         vlPPy1 = lMinY(vlIndx) + lHei(vlIndx) + inGap
         For J = 1 To U
            vlIndx = lIndx(J)
            vlDy = vlPPy1 - lMinY(vlIndx)
            myModel.SelectedObjects(vlIndx).Move(0, vlDy, 0)
            vlPPy1 += (lHei(vlIndx) + inGap)
            lObs.Add(myModel.SelectedObjects(vlIndx), "")
            ' Moved objects and their offsets share indices, which the undo entry relies on; the
            ' lowest object is in neither.
            lDy(J - 1) = vlDy
         Next
         Me.RefreshDisplay()
         cApp.UndoList.AddNew("Stack Vertical", lObs, lDy)
      End If
   End Sub
   '------------------------------------------------------------
   Public Sub StackObjectsHorizontal(ByVal inGap As Double)
      ' Same as the vertical stack along X: sorted by left edge, each next object starts at the
      ' previous right edge plus the gap.
      Dim vlDx As Double
      Dim J, U As Integer
      Dim TmpBnd As sBounds2D = New sBounds2D(0)
      Dim vlPPx1 As Double
      Dim vlIndx As Integer
      U = myModel.SelectedObjects.Count - 1
      Dim lObs As cGraphicObjects
      Dim lIndx() As Integer
      lObs = New cGraphicObjects()
      If U > 0 Then
         Dim lMinX(U) As Double
         Dim lTempX(U) As Double
         Dim lWid(U) As Double
         Dim lDx(U) As Double
         ReDim lIndx(U)
         For J = 0 To U
            TmpBnd = myModel.SelectedObjects(J).ProjectedBounds
            lTempX(J) = TmpBnd.MinX
            lMinX(J) = TmpBnd.MinX
            lWid(J) = TmpBnd.Width
            lIndx(J) = J
         Next
         Array.Sort(lTempX, lIndx)
         vlIndx = lIndx(0)
         vlPPx1 = lMinX(vlIndx) + lWid(vlIndx) + inGap
         For J = 1 To U
            vlIndx = lIndx(J)
            vlDx = vlPPx1 - lMinX(vlIndx)
            myModel.SelectedObjects(vlIndx).Move(vlDx, 0, 0)
            vlPPx1 += (lWid(vlIndx) + inGap)
            lObs.Add(myModel.SelectedObjects(vlIndx), "")
            lDx(J - 1) = vlDx

         Next
         Me.RefreshDisplay()
         cApp.UndoList.AddNew("Stack Horizontal", lObs, lDx)
      End If
   End Sub


#End Region
#Region "Do/UnDo"
   '------------------------------------------------------------
   Public Function SelectionMove(ByVal inDx As Double, ByVal inDy As Double) As FunctionResponse
      ' Moves every selected object by the offset and records one "Move" entry with it.
      Dim lICount, J As Integer
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         Dim lList As New cGraphicObjects
         For J = 0 To lICount - 1
            myModel.SelectedObjects(J).Move(inDx, inDy, 0)
            lList.Add(myModel.SelectedObjects(J), "")
         Next J
         cApp.UndoList.AddNew("Move", lList, inDx, inDy)
         Me.RefreshDisplay()
      End If
   End Function
   '------------------------------------------------------------
   Public Sub SelectionRotateLeft90()
      ' Rotates each selected object locally by -90 degrees and records the angle, which undo and
      ' redo read back.
      Dim lICount, J As Integer
      Dim lAngle As Double = -90
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         Dim lList As New cGraphicObjects
         For J = 0 To lICount - 1
            myModel.SelectedObjects(J).RotateZLocal(lAngle)
            lList.Add(myModel.SelectedObjects(J), "")
         Next J
         cApp.UndoList.AddNew("Rotate", lList, lAngle)
         Me.RefreshDisplay()
      End If

   End Sub
   '------------------------------------------------------------
   Public Sub SelectionRotateRight90()
      Dim lICount, J As Integer
      Dim lAngle As Double = 90
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         Dim lList As New cGraphicObjects
         For J = 0 To lICount - 1
            myModel.SelectedObjects(J).RotateZLocal(lAngle)
            lList.Add(myModel.SelectedObjects(J), "")
         Next J
         cApp.UndoList.AddNew("Rotate", lList, lAngle)
         Me.RefreshDisplay()
      End If
   End Sub
   '------------------------------------------------------------
   Public Sub SelectionDelete()
      ' Marks every selected object not alive and records a "Delete" entry; unlike the Delete key,
      ' the selection is not cleared here.
      Dim lICount, J As Integer
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         For J = 0 To lICount - 1
            myModel.SelectedObjects(J).Alive = False
         Next J
         Me.RefreshDisplay()
         cApp.UndoList.AddNew("Delete", myModel.SelectedObjects, "None")
      End If


   End Sub
   '------------------------------------------------------------
   Public Function SelectionCut() As cGraphicObjects
      ' Fills the clipboard with clones of the selection and marks the originals not alive; undo
      ' revives the originals, not the clones.
      Dim lICount, J As Integer
      Dim lObj As cGraphicObject
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         myClipObjects.Clear()
         For J = 0 To lICount - 1
            lObj = myModel.SelectedObjects(J).Clone()
            myClipObjects.Add(lObj, "")
            myModel.SelectedObjects(J).Alive = False
         Next J
         Me.RefreshDisplay()
         cApp.UndoList.AddNew("Cut", myModel.SelectedObjects, "None")
         Return myClipObjects
      End If
   End Function
   '------------------------------------------------------------
   Public Function SelectionCopy() As cGraphicObjects
      ' Refills the clipboard with clones without touching the model; an empty selection leaves
      ' the clipboard as it was.
      Dim lICount, J As Integer
      Dim lObj As cGraphicObject
      lICount = myModel.SelectedObjects.Count
      If lICount > 0 Then
         myClipObjects.Clear()
         For J = 0 To lICount - 1
            lObj = myModel.SelectedObjects(J).Clone()
            myClipObjects.Add(lObj, "")
         Next J
         Return myClipObjects
      End If
   End Function
   '------------------------------------------------------------
   Public Function SelectionPaste() As cGraphicObjects
      ' Adds fresh clones of the clipboard to the model, each moved 0.2 in X and Y from its
      ' clipboard copy, so repeated pastes land on the same spot; undo marks them not alive.
      Dim lICount, J As Integer
      Dim lObj As cGraphicObject
      lICount = myClipObjects.Count
      Dim lList As New cGraphicObjects
      If lICount > 0 Then
         For J = 0 To lICount - 1
            lObj = myClipObjects(J).Clone()

            lObj.Move(0.2, 0.2, 0)
            myModel.GrObjects.Add(lObj, "")
            lList.Add(lObj, "")
         Next J
         Me.RefreshDisplay()
         cApp.UndoList.AddNew("Paste", lList, "None")
         Return myClipObjects
      End If
   End Function
   '------------------------------------------------------------
   Public Function UndoOperation() As FunctionResponse
      ' Reverses the newest undo entry by its name, moves it to the redo list and refreshes;
      ' unknown names and errors leave both lists alone. Example: with 5 entries, an undo leaves 4
      ' and myRedoCount 4; a second undo finds 4 entries and keeps the redo list, but had an edit
      ' added an entry in between, the count would be 5 and the redo list cleared.
      Dim lICount As Integer
      lICount = cApp.UndoList.Count - 1
      UndoOperation = FunctionResponse.NotOK
      If lICount >= 0 Then
         Try
            Dim lop As cOperation
            lop = cApp.UndoList.Item(lICount)
            Dim I, U As Integer
            Dim lObj As cGraphicObject
            '------------------------------------------------------
            Select Case lop.IDName
               Case "Delete"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = True
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "Move"
                  ' Missing parameters stay 0, so a move recorded with X and Y only is undone with
                  ' Z 0.
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lX1, lY1, lZ1 As Double
                  If lPrmCnt > -1 Then lX1 = CDbl(lop.Parameters(0))
                  If lPrmCnt > 0 Then lY1 = CDbl(lop.Parameters(1))
                  If lPrmCnt > 1 Then lZ1 = CDbl(lop.Parameters(2))
                  For I = 0 To lop.TargetObjets.Count - 1
                     lObj = lop.TargetObjets(I)
                     lObj.Move(-lX1, -lY1, -lZ1)
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "MoveHandleTo"
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lY1, lZ1 As Double
                  Dim lHandleNo As Integer
                  ' Handle entries hold the handle number, the press position and the release
                  ' position; undo puts the handle back at the press position.
                  If lPrmCnt > -1 Then lHandleNo = CInt(lop.Parameters(0))
                  If lPrmCnt > 0 Then lY1 = CDbl(lop.Parameters(1))
                  If lPrmCnt > 1 Then lZ1 = CDbl(lop.Parameters(2))
                  For I = 0 To lop.TargetObjets.Count - 1
                     lObj = lop.TargetObjets(I)
                     lObj.MoveHandleTo(lHandleNo, lY1, lZ1)
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "Cut"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = True
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "Paste"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = False
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "Align"
                  Dim lXs(), lYs(), lZs() As Double
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  ' Align and stack entries hold per-object offset arrays in the order of their
                  ' target objects; a missing array counts as zeros.
                  If lPrmCnt > -1 Then
                     lXs = lop.Parameters(0)
                  Else
                     ReDim lXs(U)
                  End If
                  If lPrmCnt > 0 Then
                     lYs = lop.Parameters(1)
                  Else
                     ReDim lYs(U)
                  End If
                  If lPrmCnt > 1 Then
                     lZs = lop.Parameters(2)
                  Else
                     ReDim lZs(U)
                  End If
                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(-lXs(I), -lYs(I), -lZs(I))
                  Next
                  UndoOperation = FunctionResponse.OK
               Case "Stack Vertical"
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lYs() As Double
                  If lPrmCnt > -1 Then
                     lYs = lop.Parameters(0)
                  Else
                     ReDim lYs(U)
                  End If

                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(0, -lYs(I), 0)
                  Next
                  UndoOperation = FunctionResponse.OK

               Case "Stack Horizontal"
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lXs() As Double
                  If lPrmCnt > -1 Then
                     lXs = lop.Parameters(0)
                  Else
                     ReDim lXs(U)
                  End If

                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(-lXs(I), 0, 0)
                  Next
                  UndoOperation = FunctionResponse.OK

            End Select
         Catch ex As Exception
         End Try
         If UndoOperation = FunctionResponse.OK Then
            Me.RefreshDisplay()
            If lICount + 1 <> myRedoCount Then myRedoList.Clear()
            myRedoList.Add(cApp.UndoList.Item(lICount))
            cApp.UndoList.Remove(lICount)
            myRedoCount = lICount
         End If

      End If
   End Function
   '------------------------------------------------------------
   Public Function RedoOperation() As FunctionResponse
      ' Applies the newest undone entry again and returns it to the undo list. Example: after two
      ' undos from 5 entries the undo list has 3 and myRedoCount is 3; a redo restores 4 entries
      ' and sets myRedoCount to 4, so a further redo still finds its list valid.
      Dim lICount As Integer
      ' Works on the newest undone entry; an entry added or removed since makes them stale.
      If cApp.UndoList.Count <> myRedoCount Then myRedoList.Clear()
      lICount = myRedoList.Count - 1
      RedoOperation = FunctionResponse.NotOK
      If lICount >= 0 Then
         Try
            Dim lop As cOperation
            lop = myRedoList.Item(lICount)
            Dim I, U As Integer
            Dim lObj As cGraphicObject
            '------------------------------------------------------
            Select Case lop.IDName
               Case "Delete"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = False
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Move"
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lX1, lY1, lZ1 As Double
                  If lPrmCnt > -1 Then lX1 = CDbl(lop.Parameters(0))
                  If lPrmCnt > 0 Then lY1 = CDbl(lop.Parameters(1))
                  If lPrmCnt > 1 Then lZ1 = CDbl(lop.Parameters(2))
                  For I = 0 To lop.TargetObjets.Count - 1
                     lObj = lop.TargetObjets(I)
                     lObj.Move(lX1, lY1, lZ1)
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "MoveHandleTo"
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lY1, lZ1 As Double
                  Dim lHandleNo As Integer
                  If lPrmCnt > -1 Then lHandleNo = CInt(lop.Parameters(0))
                  ' Redo puts the handle at the release position, parameters 3 and 4.
                  If lPrmCnt > 2 Then lY1 = CDbl(lop.Parameters(3))
                  If lPrmCnt > 3 Then lZ1 = CDbl(lop.Parameters(4))
                  For I = 0 To lop.TargetObjets.Count - 1
                     lObj = lop.TargetObjets(I)
                     lObj.MoveHandleTo(lHandleNo, lY1, lZ1)
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Cut"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = False
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Paste"
                  For I = 0 To lop.TargetObjets.Count - 1
                     lop.TargetObjets(I).Alive = True
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Align"
                  Dim lXs(), lYs(), lZs() As Double
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  If lPrmCnt > -1 Then
                     lXs = lop.Parameters(0)
                  Else
                     ReDim lXs(U)
                  End If
                  If lPrmCnt > 0 Then
                     lYs = lop.Parameters(1)
                  Else
                     ReDim lYs(U)
                  End If
                  If lPrmCnt > 1 Then
                     lZs = lop.Parameters(2)
                  Else
                     ReDim lZs(U)
                  End If
                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(lXs(I), lYs(I), lZs(I))
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Stack Vertical"
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lYs() As Double
                  If lPrmCnt > -1 Then
                     lYs = lop.Parameters(0)
                  Else
                     ReDim lYs(U)
                  End If

                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(0, lYs(I), 0)
                  Next
                  RedoOperation = FunctionResponse.OK
               Case "Stack Horizontal"
                  U = lop.TargetObjets.Count - 1
                  Dim lPrmCnt As Integer = lop.Parameters.GetUpperBound(0)
                  Dim lXs() As Double
                  If lPrmCnt > -1 Then
                     lXs = lop.Parameters(0)
                  Else
                     ReDim lXs(U)
                  End If

                  For I = 0 To U
                     lObj = lop.TargetObjets(I)
                     lObj.Move(lXs(I), 0, 0)
                  Next
                  RedoOperation = FunctionResponse.OK

            End Select
         Catch ex As Exception
         End Try
         If RedoOperation = FunctionResponse.OK Then
            Me.RefreshDisplay()
            cApp.UndoList.Add(myRedoList.Item(lICount))
            myRedoList.Remove(lICount)
            myRedoCount = cApp.UndoList.Count
         End If

      End If
   End Function

#End Region
End Class

' A drawing sheet: a report page with margins, a border, a title block whose texts are read and
' written by field name, a revision table, placed views, mouse handling that moves a single
' selected view with undo, and XML, DXF and DWG output. The constructor or ReadFromXML stores the
' setup and size, then SetupSheet derives the margins, border and title block from them.
' GetNetArea gives the area left for views and is used by CenterView and the snap grid. Caption,
' DrawingNo, project details and revisions all reach the title block through the default
' TitleBlockText, so they land in whichever title view is current. Mouse down records the bounds
' of a single selected object; mouse up compares them with the new bounds to get the move.
Option Compare Text
Option Explicit On


Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing


Public Partial Class cDrawing
  Inherits cReportPage
#Region " Variables & Properties "

  Private myRemarks As String
  Private myTitle As cGrEntTitleBlock
  ''' <summary>
  ''' The sheet's margin rectangle, set by SetupSheet from ClientArea; it is drawn and exported when
  ''' the setup shows the border.
  ''' </summary>
  Private myBorder As sRectangle2D
  Private mySetUp As sDODrawingSetup
  Private myGrid As cPaperGrid
  Private myRevisions As sRevisions
  Private myDrgType As DrawingTypes
  ''' <summary>
  ''' The view that is drawn, exported and filled with title texts. It is built either from myTitle
  ''' or from the setup's imported title view, or replaced by the view ReadFromXML reads.
  ''' </summary>
  Private myTitleView As cGrView2D

  ''' <summary>
  ''' Set by OnMouseDown and cleared by OnMouseUp after a move.
  ''' </summary>
  Private myMouseDown As Boolean
  ''' <summary>
  ''' OnMouseUp handles a move only while this is True, and clears it.
  ''' </summary>
  Private myMouseMoved As Boolean
  Private mySnapMode As DrgSnapGridModes = DrgSnapGridModes.OnViewMoved

  Private mySnapGridLines As sLines2D
  Private mySnapedLines As sLines2D
  Private mySnapObjPtX As sPoints2D
  Private mySnapObjPtY As sPoints2D
  Private mySnapLineXID As Integer
  Private mySnapLineYID As Integer
  ''' <summary>
  ''' The spacing of the snap grid in both directions; see GenerateSnapGridLines.
  ''' </summary>
  Private mySnapInterval As Double = 0.5
  Private myObjSnapRefs As sLines2D
  ''' <summary>
  ''' The part of the selected object's bounds where the mouse was, from CheckPointStatus. It is
  ''' refreshed on mouse down and again after a move.
  ''' </summary>
  Private mySnapObjAlign As BoxAlignTypes
  ''' <summary>
  ''' OnMouseUp refreshes through this viewer and skips its move handling while it is Nothing.
  ''' </summary>
  Private myViewer As cGraphicViewerGDI

  Private myInternal As Boolean = False

  Private myShowGrid As Boolean

  ''' <summary>
  ''' The bounds of the single selected object at mouse down. OnMouseUp subtracts their minimum
  ''' corner from the new one to get the move.
  ''' </summary>
  Private myMoveObjBounds1 As sBounds2D

  ''' <summary>
  ''' outDx and outDy carry the displacement of the moved object's minimum corner.
  ''' </summary>
  Public Event MouseUpAfterMove(ByVal outObjList As cBaseCollection, ByVal outDx As Double, ByVal outDy As Double)
  ''' <summary>
  ''' Despite their names, outDx and outDy carry the mouse position, not a displacement.
  ''' </summary>
  Public Event AfterMouseDown(ByVal outSelList As cBaseCollection, ByVal outDx As Double, ByVal outDy As Double)

  Public Sub New()
    ' WriteToXML uses this as the element name.
    XMLTag = "Drawing"
  End Sub

  ''' <summary>
  ''' A sheet of the setup's size with its margins, border and title block (see SetupSheet). The
  ''' caption is set last, as it is also written into the title block.
  ''' </summary>
  Public Sub New(ByVal inCaption As String, ByVal inSetup As sDODrawingSetup)
    Me.New()
    mySetUp = inSetup
    ' The sheet rectangle has to be set before SetupSheet, because ClientArea is derived from
    ' mySize and the margins.
    mySize = New sRectangle2D(0, 0, inSetup.GetWidth, inSetup.GetHeight)
    SetupSheet()
    Caption = inCaption
  End Sub

  ''' <summary>
  ''' Margins, border and title block from mySetUp for the sheet size in mySize. The border runs
  ''' along the margins. The title block sits inside them along the bottom edge
  ''' (DrawingTitleBottom, TitleBlockHt high) or the right edge (the right-hand styles,
  ''' TitleBlockWid wide), where GetNetArea leaves room for it. An imported title view stands in
  ''' for the standard one.
  ''' </summary>
  Private Sub SetupSheet()
    ' The margins come first because ClientArea, read on the next two lines, is computed from them
    ' and from mySize.
    myMargins = mySetUp.Margins
    myBorder = ClientArea
    Dim aArea As sRectangle2D = ClientArea
    Select Case mySetUp.TitleBlockStyle
      Case StdTitleBlockStyles.DrawingTitleBottom
        ' The bottom style uses the full client width at the client area's lower-left corner.
        myTitle = New cGrEntTitleBlock(aArea.X1, aArea.Y1, aArea.Width, mySetUp.TitleBlockHt, mySetUp.TitleBlockStyle, True)
      Case Else
        ' Every other style, including the right-hand ones, takes a full-height strip
        ' TitleBlockWid wide at the right end of the client area.
        myTitle = New cGrEntTitleBlock(aArea.GetX2 - mySetUp.TitleBlockWid, aArea.Y1, mySetUp.TitleBlockWid, aArea.Height, _
                                       mySetUp.TitleBlockStyle, True)
    End Select
    If mySetUp.ImportedTitle Then
      myTitleView = New cGrView2D
      myTitleView.View2D = mySetUp.ImportedTitleView
    Else
      myTitleView = myTitle.GetGrView2D
    End If
    myTitleView.ComputeBounds()
    ' The title view is marked not selectable; ReadFromXML does the same to a title view it reads.
    myTitleView.Selectable = False
  End Sub

  Public Property DrawingType() As DrawingTypes
    Get
      Return myDrgType
    End Get
    Set(ByVal value As DrawingTypes)
      myDrgType = value
    End Set
  End Property

  ''' <summary>
  ''' The result is the union of the sheet rectangle and the projected bounds of every alive object.
  ''' If that union comes out invalid, the previous ProjectedBounds are kept. Only the Proj part of
  ''' the returned sGMBounds is filled.
  ''' </summary>
  Public Overrides Function UpdateBounds() As sGMBounds
    Dim aBounds As New sBounds2D(1)
    Dim aValidCount As Integer
    aValidCount = -1
    Dim aBoundsTemp As sBounds2D = ProjectedBounds
    mySize.UpdateBounds(aBounds)
    For n As Integer = 0 To GrObjects.Count - 1
      If GrObjects.Item(n).Alive Then
        aValidCount = aValidCount + 1
        aBounds.Update(GrObjects.Item(n).ProjectedBounds)
      End If
    Next
    If Not aBounds.IsValid Then aBounds = aBoundsTemp
    ProjectedBounds = aBounds
    Dim outBounds As sGMBounds
    outBounds.Proj = aBounds
    Return outBounds
  End Function

  Public Property SnapGridMode() As DrgSnapGridModes
    Get
      Return mySnapMode
    End Get
    Set(ByVal value As DrgSnapGridModes)
      mySnapMode = value
    End Set
  End Property

  Public Property PaperGrid() As cPaperGrid
    Get
      Return myGrid
    End Get
    Set(ByVal value As cPaperGrid)
      myGrid = value
    End Set
  End Property

  ''' <summary>
  ''' The ID is that of the last item, since items run from 1 to Count. With no revisions Get gives
  ''' "0" and Set does nothing. Set changes the stored revision only; the title block rows are
  ''' rewritten when Revisions is assigned.
  ''' </summary>
  Public Property RevisionID() As String
    Get
      Dim aCount As Integer
      aCount = myRevisions.Count
      If aCount > 0 Then
        Return myRevisions.Items(aCount).IDName
      End If
      Return "0"
    End Get
    Set(ByVal value As String)
      Dim aCount As Integer
      aCount = myRevisions.Count
      If aCount > 0 Then
        myRevisions.Items(aCount).IDName = value
      End If
    End Set
  End Property

  Public Property Remarks() As String
    Get
      Return myRemarks
    End Get
    Set(ByVal value As String)
      myRemarks = value
    End Set
  End Property

  Public Property DrawingNo() As String
    Get
      ' Read and written as the "Drawing No." text of the title view through TitleBlockText.
      Return Me("Drawing No.")
    End Get
    Set(ByVal value As String)
      Me("Drawing No.") = value
    End Set
  End Property

  Public Overrides Property Caption() As String
    Get
      Return MyBase.Caption
    End Get
    Set(ByVal value As String)
      MyBase.Caption = value
      ' update Drawing title to match drawing caption
      Me("Drawing") = value
    End Set
  End Property

  ''' <summary>
  ''' Copies the project details from the application preferences into the title block fields, then
  ''' writes the project name into the "Project" text of every view.
  ''' </summary>
  Public Function UpdateTitleFromProjInfo() As FunctionResponse
    Me("Designed") = cAppDet.PrefMain.Proj.GetDesignBy
    Me("Checked") = cAppDet.PrefMain.Proj.GetCheckedBy
    Me("Client") = cAppDet.PrefMain.Proj.GetClient
    Me("Consultant") = cAppDet.PrefMain.Proj.GetConsultant
    Me("Project") = cAppDet.PrefMain.Proj.GetProjectName
    Me("ProjNo") = cAppDet.PrefMain.Proj.GetProjectNo
    Me("JobTitle") = cAppDet.PrefMain.Proj.GetJobTitle

    For i As Integer = 0 To GrViews.Count - 1
      Dim aView As cGrView2D = GrViews.Item(i)
      aView("Project") = cAppDet.PrefMain.Proj.GetProjectName
    Next

  End Function

  Private Function UpdateRevisionTable() As FunctionResponse
    Dim aCount As Integer
    Dim aRevNo As Integer
    Dim aNewCount As Integer
    Dim aRowCount As Integer

    aCount = myRevisions.Count
    ' empty rev table
    If cAppDet.PrefMain.Drg.Setup.TitleBlockStyle = StdTitleBlockStyles.DrawingTitleRightFull Then
      aRowCount = 30
    Else
      aRowCount = 6
    End If

    ' Rows 2 to aRowCount are cleared in all five columns; row 1 is left as it is.
    For i As Integer = 2 To aRowCount
      myTitleView("Revisions", i, 1) = ""
      myTitleView("Revisions", i, 2) = ""
      myTitleView("Revisions", i, 3) = ""
      myTitleView("Revisions", i, 4) = ""
      myTitleView("Revisions", i, 5) = ""
    Next

    ' set new values
    If aCount > 0 Then
      If cAppDet.PrefMain.Drg.Setup.TitleBlockStyle = StdTitleBlockStyles.DrawingTitleRightFull Then
        ' Row 2 always shows revision 1. The full right-hand block has three columns: ID,
        ' description and date.
        myTitleView("Revisions", 2, 1) = myRevisions.Item(1).IDName
        myTitleView("Revisions", 2, 2) = myRevisions.Item(1).Desc
        myTitleView("Revisions", 2, 3) = myRevisions.Item(1).RevDate
        ' Rows 3 to aRowCount then show the newest revisions that fit. With 6 rows and 10
        ' revisions, aNewCount = 10 - 6 + 3 = 7, so revisions 7 to 10 go in rows 3 to 6. With 5
        ' revisions aNewCount = 2, and revisions 2 to 5 fill rows 3 to 6.
        If aCount >= aRowCount Then
          aNewCount = aCount - aRowCount + 3
        Else
          aNewCount = 2
        End If
        aRevNo = 2
        For i As Integer = aNewCount To aCount
          aRevNo = aRevNo + 1
          myTitleView("Revisions", aRevNo, 1) = myRevisions.Item(i).IDName
          myTitleView("Revisions", aRevNo, 2) = myRevisions.Item(i).Desc
          myTitleView("Revisions", aRevNo, 3) = myRevisions.Item(i).RevDate
        Next
      Else
        ' Other styles use five columns, the first holding the revision's position in the list
        ' rather than its ID.
        myTitleView("Revisions", 2, 1) = "1"
        myTitleView("Revisions", 2, 2) = myRevisions.Item(1).IDName
        myTitleView("Revisions", 2, 3) = myRevisions.Item(1).Desc
        myTitleView("Revisions", 2, 4) = myRevisions.Item(1).RevDate
        myTitleView("Revisions", 2, 5) = myRevisions.Item(1).DoneBy
        If aCount >= aRowCount Then
          aNewCount = aCount - aRowCount + 3
        Else
          aNewCount = 2
        End If
        aRevNo = 2
        For i As Integer = aNewCount To aCount
          aRevNo = aRevNo + 1
          myTitleView("Revisions", aRevNo, 1) = i.ToString
          myTitleView("Revisions", aRevNo, 2) = myRevisions.Item(i).IDName
          myTitleView("Revisions", aRevNo, 3) = myRevisions.Item(i).Desc
          myTitleView("Revisions", aRevNo, 4) = myRevisions.Item(i).RevDate
          myTitleView("Revisions", aRevNo, 5) = myRevisions.Item(i).DoneBy
        Next
      End If
      Return FunctionResponse.OK
    End If
    ' NotOK is returned only when there are no revisions; the rows have been cleared in either
    ' case.
    Return FunctionResponse.NotOK
  End Function

  Public Property Revisions() As sRevisions
    Get
      Return myRevisions
    End Get
    Set(ByVal value As sRevisions)
      myRevisions = value
      ' Assigning the whole list is what rewrites the revision rows in the title block.
      UpdateRevisionTable()
    End Set
  End Property

  Public Property TitleBlock() As cGrEntTitleBlock
    Get
      Return myTitle
    End Get
    Set(ByVal value As cGrEntTitleBlock)
      myTitle = value
    End Set
  End Property

  Public Property TitleBlockView() As cGrView2D
    Get
      Return myTitleView
    End Get
    Set(ByVal value As cGrView2D)
      myTitleView = value
    End Set
  End Property

  ''' <summary>
  ''' As the default property, Me("...") anywhere in this class reads or writes a named text of the
  ''' current title view, so the target changes when myTitleView is replaced.
  ''' </summary>
  Default Public Property TitleBlockText(ByVal inIDName As String) As String
    Get
      Return myTitleView(inIDName)
    End Get
    Set(ByVal value As String)
      myTitleView(inIDName) = value
    End Set
  End Property

  ''' <summary>
  ''' Kept in mySetUp, which Draw2D, SavetoDXF and SavetoDWG test.
  ''' </summary>
  Public Property ShowTitleBlock() As Boolean
    Get
      Return mySetUp.ShowTitleBlock
    End Get
    Set(ByVal value As Boolean)
      mySetUp.ShowTitleBlock = value
    End Set
  End Property

  ''' <summary>
  ''' The sheet less its margins, starting at (left margin, bottom margin). For example, a 420 by
  ''' 297 sheet with a 20 left margin and 10 elsewhere gives X1 = 20, Y1 = 10, Width = 390, Height =
  ''' 277.
  ''' </summary>
  Public Overrides ReadOnly Property ClientArea() As sRectangle2D
    Get
      Dim outRect As sRectangle2D
      outRect.X1 = myMargins.Left
      outRect.Y1 = myMargins.Bottom
      outRect.Width = mySize.Width - (myMargins.Left + myMargins.Right)
      outRect.Height = mySize.Height - (myMargins.Top + myMargins.Bottom)
      Return outRect
    End Get
  End Property

  Public Function GetNetArea() As sRectangle2D
    Dim outRect As sRectangle2D
    ' An imported title brings its own area, which is returned as stored.
    If mySetUp.ImportedTitle Then
      Return mySetUp.ImportedClinetArea
    Else

      outRect.X1 = myMargins.Left
      outRect.Y1 = myMargins.Bottom
      outRect.Width = mySize.Width - (myMargins.Left + myMargins.Right)
      outRect.Height = mySize.Height - (myMargins.Top + myMargins.Bottom)
      ' The cut follows the title block's own style. The bottom style raises Y1 and shortens
      ' Height by TitleBlockHt; with the ClientArea example and a height of 50 that gives Y1 = 60
      ' and Height = 227. The right-hand styles shorten Width by TitleBlockWid and keep X1. Any
      ' other style leaves the area whole.
      Select Case myTitle.Style
        Case StdTitleBlockStyles.DrawingTitleBottom
          outRect.Height = outRect.Height - mySetUp.TitleBlockHt
          outRect.Y1 = outRect.Y1 + mySetUp.TitleBlockHt
        Case StdTitleBlockStyles.DrawingTitleRight, StdTitleBlockStyles.DrawingTitleRightFull
          outRect.Width = outRect.Width - mySetUp.TitleBlockWid
      End Select
    End If

    Return outRect

  End Function

  Public Function AssignViewPropsFromViewOpts() As FunctionResponse
    Dim aCount As Integer
    aCount = GrViews.Count

    For i As Integer = 0 To aCount - 1
      Dim aView As cGrView2D = GrViews.Item(i)
      aView.AssignViewPropsFromViewOpts()
    Next


  End Function

  Public Sub MakeViewsUserDrawn()
    Dim aCount As Integer
    aCount = GrViews.Count

    For i As Integer = 0 To aCount - 1
      Dim aView As cGrView2D = GrViews.Item(i)
      aView.BaseViewID = "UserDrawn"
    Next

  End Sub

#End Region

  Public Function AutoArrange() As FunctionResponse

  End Function

  ''' <summary>
  ''' Moves inView so that the middle of its bounds is the middle of the net area.
  ''' </summary>
  Public Sub CenterView(ByVal inView As cGrView2D)
    Dim aArea As sRectangle2D = GetNetArea()
    inView.ComputeBounds()
    Dim aBounds As sBounds2D = inView.ProjectedBounds
    ' Bounds are recomputed first, so the offset uses the view's current extent. For example, a
    ' net area whose middle is at x = 200 and view bounds from 50 to 150 in x move the view 100 in
    ' x.
    inView.Move(aArea.GetMidX - (aBounds.MinX + aBounds.MaxX) / 2, aArea.GetMidY - (aBounds.MinY + aBounds.MaxY) / 2, 0)
  End Sub

  ''' <summary>
  ''' The border and the title block, as the setup shows them, and then the views on top.
  ''' </summary>
  Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    If mySetUp.ShowBorder Then
      Dim aBorder As sRectangle2D = myBorder
      aBorder.DrawProps = New sDrawProperties(Color.Black, 2)
      aBorder.Draw2D(inPaper, inViewer)
    End If
    If mySetUp.ShowTitleBlock Then myTitleView.Draw2D(inPaper, inViewer)
    Return MyBase.Draw2D(inPaper, inViewer)
  End Function

#Region "For Object Snapping"

  ''' <summary>
  ''' Rebuilds the snap grid from the current net area, then the object alignment lines.
  ''' </summary>
  Public Sub UpdateObjectAlignmentLines()
    '' update grid snap lines
    GenerateSnapGridLines()
    ' transfer local snap lines
    GenerateObjectAlignLines()
  End Sub

  Private Sub GenerateSnapGridLines()
    Dim aInt As Double

    aInt = mySnapInterval
    Dim aRect As sRectangle2D
    aRect = GetNetArea()
    ' The grid is made at the origin over the net area's size with mySnapInterval spacing both
    ' ways, then moved to the net area's lower-left corner and drawn light grey.
    mySnapGridLines.MakeGridLines(aRect.Width, aRect.Height, aInt, aInt)
    mySnapGridLines.Move(aRect.X1, aRect.Y1)
    mySnapGridLines.SetDrawProps(New sDrawProperties(Color.LightGray, 1))
  End Sub

  Public Overrides Sub OnMouseDown(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    MyBase.OnMouseDown(inArgs, inDrawMode)
    ' Only a single selection is tracked for moving; with none or several, only the flag and the
    ' event are updated.
    If SelectedObjects.Count = 1 Then
      Dim aObj As cGraphicObject
      aObj = SelectedObjects.Item(0)
      Dim aBounds As sBounds2D
      aBounds = aObj.ProjectedBounds
      ' calculate P1 - object bound mouse position
      Dim aPoint As New sPoint2D(inArgs.X, inArgs.Y)

      mySnapObjAlign = aBounds.CheckPointStatus(aPoint, True, True)
      ' Kept for OnMouseUp, which measures the move against these bounds.
      myMoveObjBounds1 = aBounds     ' object initial bounds

      '' local beacons and snap lines
      GenerateObjectAlignLines()

    End If

    myMouseDown = True
    ' Raised on every mouse down, with the mouse position.
    RaiseEvent AfterMouseDown(SelectedObjects(), inArgs.X, inArgs.Y)

  End Sub

  Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    MyBase.OnMouseUp(inArgs, inDrawMode)
    ' Nothing happens after a click without movement, or while no viewer is set.
    If myMouseMoved Then
      If Not myViewer Is Nothing Then
        myInternal = True
        myMouseDown = False
        myMouseMoved = False

        ' The display is redrawn before the object's bounds are read back after the move.
        myViewer.RefreshDisplay()

        ' if move - raise event
        If SelectedObjects.Count = 1 Then
          Dim aObj As cGraphicObject
          aObj = SelectedObjects.Item(0)

          Dim aBounds As sBounds2D
          aBounds = aObj.ProjectedBounds
          ' calculate P1 - object bound mouse position
          Dim aPoint As New sPoint2D(inArgs.X, inArgs.Y)

          mySnapObjAlign = aBounds.CheckPointStatus(aPoint, True, True)
          GenerateObjectAlignLines()
          ' calculate dx, dy
          Dim dx As Double
          Dim dy As Double
          ' The displacement of the minimum corner between mouse down and mouse up; MinX 100 at
          ' down and 130 at up give dx = 30.
          dx = aBounds.MinX - myMoveObjBounds1.MinX
          dy = aBounds.MinY - myMoveObjBounds1.MinY

          ' record operation
          Dim aObjList As New cBaseCollection
          aObjList.Add(aObj)
          ' The undo entry stores the moved object and {dx, dy}; the event then passes the same
          ' list and values.
          cApp.UndoList.AddNew("Move", aObjList, New Object() {dx, dy})
          RaiseEvent MouseUpAfterMove(aObjList, dx, dy)
        End If

      End If
    End If
  End Sub

#End Region

#Region " File Interface "

  ' save to XML format
  Public Overrides Function SavetoXML(ByVal inFile As String) As FunctionResponse
    Dim aFile As New cXMLFile(inFile, OpenMode.Output)
    ' CloseFile is called whether or not the file opened; nothing is written when it did not open.
    If aFile.IsFileOpen Then WriteToXML(aFile, 0)
    aFile.CloseFile()
  End Function

  ' save to XML format
  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    ' The layout is the scalar values, the setup under DrawingSetup, the revisions, the title view
    ' under TitleBlockView, then each alive view. ReadFromXML matches these tags.
    inFile.WriteNodeStart(XMLTag, inTabs)

    inFile.WriteValueLine("IDName", IDName, inTabs + 1)
    inFile.WriteValueLine("Caption", Caption, inTabs + 1)
    inFile.WriteValueLine("Width", mySize.Width, inTabs + 1)
    inFile.WriteValueLine("Height", mySize.Height, inTabs + 1)
    ' Saved as the enum name, which ReadFromXML parses back.
    inFile.WriteValueLine("DrgType", myDrgType.ToString, inTabs + 1)

    mySetUp.WriteToXML(inFile, inTabs + 1, "DrawingSetup")
    myRevisions.WriteToXML(inFile, inTabs + 1)
    ' The tag is set here so that ReadFromXML can tell the title view apart from the ordinary
    ' views.
    myTitleView.XMLTag = "TitleBlockView"
    myTitleView.WriteToXML(inFile, inTabs + 1)

    For i As Integer = 0 To GrViews.Count - 1
      ' Views that are not alive are left out of the file.
      If GrViews.Item(i).Alive Then GrViews.Item(i).WriteToXML(inFile, inTabs + 1)
    Next
    inFile.WriteNodeEnd(XMLTag, inTabs)
  End Function

  ''' <summary>
  ''' Reads back what WriteToXML writes, up to inEndTag. The margins, border and title block are set
  ''' up again from the setup read, and the title block view read, with its texts, takes the place
  ''' of the new one.
  ''' </summary>
  Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim aTitleView As cGrView2D = Nothing
    ' The caption is held until the end because setting Caption writes it into the title view,
    ' which is only final after SetupSheet and the swap below.
    Dim aCaption As String = ""
    Do Until inFile.EOF
      inFile.ReadNextLine()
      ' Option Compare Text makes these tag matches ignore case. Each nested block is read up to
      ' its own end tag, TagTextEnd, and the loop ends at inEndTag or at end of file.
      Select Case inFile.TagText
        Case "IDName" : IDName = inFile.ValString
        Case "Caption" : aCaption = inFile.ValString
        Case "Width" : mySize.Width = inFile.ValDouble
        Case "Height" : mySize.Height = inFile.ValDouble
        ' Enum.Parse throws on a name that is not a DrawingTypes member.
        Case "DrgType" : myDrgType = CType([Enum].Parse(GetType(DrawingTypes), inFile.ValString), DrawingTypes)
        Case "DrawingSetup" : mySetUp.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "Revisions" : myRevisions.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "TitleBlockView"
          aTitleView = New cGrView2D
          aTitleView.XMLTag = "TitleBlockView"
          aTitleView.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "GrView2D"
          Dim aView As New cGrView2D
          aView.ReadFromXML(inFile, inFile.TagTextEnd)
          ' Views are appended in file order with an empty key.
          GrViews.Add(aView, "")
        Case inEndTag : Exit Do
      End Select
    Loop
    ' The margins, border and title block depend on the setup and size read above, so they are
    ' rebuilt only now.
    SetupSheet()
    If aTitleView IsNot Nothing Then
      aTitleView.Selectable = False
      myTitleView = aTitleView
    End If
    Caption = aCaption
    Return True
  End Function

  ' Save to DXF drawing format
  Public Overrides Function SavetoDXF(ByVal inFile As String, _
                                      ByVal inScaleFactor As Double) As FunctionResponse
    Dim Key As Integer
    Dim newDXF As cDXFWriter
    Dim aLayerNames() As String
    Dim aLayerColors() As String
    ' The layer names and colours come from the application's view options, not from the drawing.
    aLayerNames = cApp.ViewOptions.Layers.SelectedValues
    aLayerColors = cApp.ViewOptions.LayerColors
    newDXF = New cDXFWriter(inFile, aLayerNames, aLayerColors)

    newDXF.ScaleFactor = inScaleFactor
    newDXF.Initialize()

    If mySetUp.ShowBorder Then
      Dim aBorder As New sPolygon2D(myBorder)
      aBorder.WriteToGraphicFile(newDXF)
    End If

    ' draw title block
    If mySetUp.ShowTitleBlock Then
      myTitleView.WriteToGraphicFile(newDXF)
    End If

    ' draw views
    For Key = 0 To GrObjects.Count - 1
      If GrObjects.Item(Key).Alive Then
        GrObjects.Item(Key).WriteToGraphicFile(newDXF)
      End If
    Next
    newDXF.FinalizeWrite()
  End Function

  ' save to DWG drawing format
  Public Overrides Function SavetoDWG(ByVal inFile As String, _
                                      ByVal inScaleFactor As Double) _
                                      As FunctionResponse
    Dim Key As Integer
    Dim newDWG As cDWGWriter
    Dim aLayerNames() As String
    Dim aLayerColors() As String
    aLayerNames = cApp.ViewOptions.Layers.SelectedValues
    aLayerColors = cApp.ViewOptions.LayerColors
    newDWG = New cDWGWriter(inFile, aLayerNames, aLayerColors)

    newDWG.Initialize()

    newDWG.ScaleFactor = inScaleFactor
    If mySetUp.ShowBorder Then
      Dim aBorder As New sPolygon2D(myBorder)
      aBorder.WriteToGraphicFile(newDWG)
    End If

    ' draw title block
    If mySetUp.ShowTitleBlock Then
      myTitleView.WriteToGraphicFile(newDWG)
    End If

    ' draw views
    For Key = 0 To GrObjects.Count - 1
      If GrObjects.Item(Key).Alive Then
        ' An object that throws while being written is skipped, so the rest of the drawing is
        ' still written and the file finalized.
        Try
          GrObjects.Item(Key).WriteToGraphicFile(newDWG)
        Catch ex As Exception
          Dim aFlag As Integer = 1
        End Try
      End If
    Next
    newDWG.FinalizeWrite()
  End Function

#End Region

  Public Overrides Function Difference(ByVal inObj As cBaseObject) As cBaseObject
    ' inObj must be a cDrawing; any other object makes this conversion throw.
    Dim inDrawing As cDrawing = inObj
    ' The result starts as a fresh sheet with this caption and the application's current drawing
    ' setup.
    Dim newDrawing As New cDrawing(Caption, cAppDet.PrefMain.Drg.Setup)

    ' The drawing is returned only when FindObjectsDifference reports OK. Otherwise the function
    ' ends without Return and gives Nothing.
    If cApp.FindObjectsDifference(Me, inDrawing, newDrawing) = FunctionResponse.OK Then
      Return newDrawing
    End If
  End Function

End Class

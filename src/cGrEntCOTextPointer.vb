' Wraps a callout value as an interactive graphic entity. The callout holds the points, text and
' arrows; this class adds sizing handles, a text-in-rectangle overlay for editing, selection,
' moving, rotating and XML persistence. Handle i tracks callout point i + 1. There is a handle for
' every point when point moves are allowed, and handles for only the first two points otherwise.
' Mouse drags write handle positions back into the points, while moves, rotations and sizing
' change the callout and then call LocateHandles to bring the handles back in step. Text typed
' into the overlay reaches the callout through the TextChanged handler.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D


Public Class cGrEntCOTextPointer
  Inherits cGraphicEntity

  Public Sub New()
    MyBase.New()
    Initialize()
  End Sub

  Public Sub New(ByVal inCO As sCallOut2D)
    MyBase.New()
    Initialize()
    myCO = inCO
    myCO.Points = inCO.Points.Duplicate
    myCO.PtsPrev = inCO.PtsPrev.Duplicate
    Me.DrawProperties = inCO.DrawProperties
    Dim TxtPt As sTextBox = myCO.TextPt
    TxtPt.TextProps = myCO.TextProperties
    myText.TextBox = TxtPt
    InitializeSizingHandles()
  End Sub

  Public Sub New(ByVal inCO As sCallOut2D, ByVal inEditText As Boolean, ByVal inEditMark As Boolean)
    MyBase.New()
    Initialize()
    myCO = inCO
    myCO.Points = inCO.Points.Duplicate
    myCO.PtsPrev = inCO.PtsPrev.Duplicate
    Me.DrawProperties = inCO.DrawProperties
    Dim TxtPt As sTextBox = myCO.TextPt
    TxtPt.TextProps = myCO.TextProperties
    myText.TextBox = TxtPt
    myAllowTextEdit = inEditText
    myAllowMarkMove = inEditMark
    InitializeSizingHandles()
  End Sub

  Protected myAutoDim As Boolean = False
  Protected myDimType As DataTypes = DataTypes.Length
  Protected myCO As sCallOut2D
  Protected myRect As cGrEntRectangle = New cGrEntRectangle
  Protected myAllowTextEdit As Boolean = True
  Protected myAllowMarkMove As Boolean = True
  Protected WithEvents myText As cGrEntTextInRect

#Region " Properties "

  Public Property Callout2D() As sCallOut2D
    Get
      Return myCO
    End Get
    Set(ByVal value As sCallOut2D)
      myCO = value
      Dim TxtPt As sTextBox = myCO.TextPt
      TxtPt.TextProps = myCO.TextProperties
      myText.TextBox = TxtPt
    End Set
  End Property

  Private Sub Initialize()
    Me.ClassCode = "TextPointer"
    Me.ClassName = "GrEntCOTextPointer"
    Me.XMLTag = "COTextPointer"
    myRect.Visible = False
    myText = New cGrEntTextInRect(0, 0, "A")
    myText.Rotatable = False
  End Sub

  Protected Overridable Sub InitializeSizingHandles()
    SizingHandles.Clear()
    Dim Index As Integer
    Dim HandlSize As Double = cApp.SizingHandleSize
    Dim PCnt As Integer = myCO.Points.Count
    Dim PTmp As sPoint2D
    ' When marks are locked, handles are still made for points 1 and 2, so the callout is expected
    ' to have at least two points. Any points beyond those two get no handle.
    If myAllowMarkMove Then
      For Index = 1 To PCnt
        PTmp = myCO.Points(Index)
        SizingHandles.AddNew(PTmp.X, PTmp.Y, HandlSize, BasicShapeTypes.Circle)
      Next
    Else
      For Index = 1 To 2
        PTmp = myCO.Points(Index)
        SizingHandles.AddNew(PTmp.X, PTmp.Y, HandlSize, BasicShapeTypes.Circle)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Handle Index-1 follows point Index, for as many points as have handles.
  ''' </summary>
  Protected Overridable Function LocateHandles() As FunctionResponse 'Locate the sizing handles at the callout points
    Dim PCnt As Integer = myCO.Points.Count
    Dim Index As Integer
    Dim myPt As sPoint2D
    ' Example: with four points but only two handles, only handles 0 and 1 are placed.
    For Index = 1 To Math.Min(PCnt, SizingHandles.Count)
      myPt = myCO.Points(Index)
      SizingHandles(Index - 1).SetPosition(myPt.X, myPt.Y)
    Next
  End Function

  Public Property AutoDimension() As Boolean
    Get
      Return myAutoDim
    End Get
    Set(ByVal value As Boolean)
      myAutoDim = value
    End Set
  End Property

  Public Property DimensionType() As DataTypes
    Get
      Return myDimType
    End Get
    Set(ByVal value As DataTypes)
      myDimType = value
    End Set
  End Property

  Public Overrides Property TextProperties() As sTextProperties
    Get
      Return myCO.TextPt.TextProps
    End Get
    Set(ByVal value As sTextProperties)
      myCO.TextPt.TextProps = value
      myCO.DispTag = ""
    End Set
  End Property

  Public Overrides Sub SetArrowEnd(ByVal inVal As sArrowHead)
    myCO.ArrowEnd = inVal
  End Sub

  Public Overrides Sub SetArrowStart(ByVal inVal As sArrowHead)
    myCO.ArrowStart = inVal
  End Sub

  Public Overrides Function GetArrowEnd() As sArrowHead
    Return myCO.ArrowEnd
  End Function

  Public Overrides Function GetArrowStart() As sArrowHead
    Return myCO.ArrowStart
  End Function

  Public Overrides Property DisplayTag() As String
    Get
      Return myCO.DisplayTag
    End Get
    Set(ByVal value As String)
      myCO.DisplayTag = value
    End Set
  End Property

#End Region

#Region " Sizing "

  ''' <summary>
  ''' Lays out a three-point leader from the reference line. Example: (0,0) to (10,5) gives points
  ''' (10,5), (0,5) and (0,0), so points 1 to 2 run horizontally and points 2 to 3 run vertically.
  ''' </summary>
  Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
    myCO.Points.Points(1).X = inX2 : myCO.Points.Points(1).Y = inY2
    myCO.Points.Points(2).X = inX1 : myCO.Points.Points(2).Y = inY2
    myCO.Points.Points(3).X = inX1 : myCO.Points.Points(3).Y = inY1
    LocateHandles()
  End Sub

#End Region

#Region " Select "
  Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
    ' Handles are tested only while some are visible, which is only after a selected draw. A hit
    ' on a handle or on the callout geometry selects the entity and returns True; otherwise the
    ' function returns the default False.
    If SizingHandles.IsAnyVisible Then
      SizingHandles.SelectAtPoint(inX, inY)
    End If
    If SizingHandles.IsAnySelected Then
      Me.Selected = True
      Return True
    Else
      If myCO.SelectAtPoint(inX, inY) Then
        Me.Selected = True
        Return True
      End If
    End If
  End Function

#End Region

#Region " MouseMove "

  Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    Dim X As Double = inArgs.SnapX(inArgs.X)
    Dim Y As Double = inArgs.SnapY(inArgs.Y)
    ' Initialize makes myRect invisible, so drags normally take the handle branch. While the
    ' rectangle is visible, the drag resizes it and the callout is fitted into it.
    If myRect.Visible Then
      myRect.OnMouseMove(inArgs, inDrawMode)
      FitInRectangle(myRect.ToRectangle2D, False)
    Else
      Dim SizeIndex As Integer
      Dim Sized As Boolean = False
      For SizeIndex = 0 To SizingHandles.Count - 1
        If SizingHandles(SizeIndex).Selected Then
          SizingHandles(SizeIndex).SetPosition(X, Y)
          Sized = True
          Exit For
        End If
      Next
      If Sized Then
        Dim ActiveHandle As Integer = SizeIndex + 1
        ' Axis locking applies only to two-handle callouts. Holding X keeps the dragged handle at
        ' the other handle's Y, and holding Y keeps it at the other handle's X. Example: handle 0
        ' dragged to (7,3) with X held, while handle 1 sits at (2,5), ends at (7,5).
        If SizingHandles.Count = 2 Then
          Dim ConstraintPt As sPoint2D
          Select Case ActiveHandle
            Case 1
              ConstraintPt = SizingHandles(1).GetPoint
            Case 2
              ConstraintPt = SizingHandles(0).GetPoint
          End Select
          Select Case inArgs.Key
            Case Keys.X
              SizingHandles(ActiveHandle - 1).Y0 = ConstraintPt.Y
            Case Keys.Y
              SizingHandles(ActiveHandle - 1).X0 = ConstraintPt.X
          End Select
        End If
        ' The callout point takes the possibly constrained handle position, not the raw mouse
        ' position, so the point and its handle stay together.
        myCO.Points.Points(ActiveHandle).X = SizingHandles(ActiveHandle - 1).X0
        myCO.Points.Points(ActiveHandle).Y = SizingHandles(ActiveHandle - 1).Y0
      ElseIf Me.Selected Then
        ' With no handle grabbed, a selected entity drags as a whole, but only when point moves
        ' are allowed.
        If myAllowMarkMove Then
          myCO.Move(inArgs.DeltaX, inArgs.DeltaY)
          LocateHandles()
        End If
      End If
    End If
  End Sub

#End Region

#Region " MveHandles "
  Public Overrides Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)
    Try
      ' The index is zero-based and maps to point inIndex + 1, with no axis constraint. An
      ' out-of-range index raises an exception inside the Try, which is discarded.
      SizingHandles.Item(inIndex).SetPosition(X, Y)
      myCO.Points.Points(inIndex + 1).X = SizingHandles.Item(inIndex).X0
      myCO.Points.Points(inIndex + 1).Y = SizingHandles.Item(inIndex).Y0
    Catch ex As System.Exception
    End Try
  End Sub
#End Region

#Region " Draw "
  Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    myCO.TextPt.Alive = myText.ShowTextBox
    If Me.Selected Then
      myCO.Draw2D(inPaper, inViewer)
      ' While selected, the overlay receives the current text box on each draw and is drawn on top
      ' so it can be edited. Hiding the handles when the entity is not selected also turns off
      ' handle hit testing in SelectAtPoint.
      If myAllowTextEdit Then
        myText.Selected = True
        myText.TextBox = myCO.TextPt
        myText.Draw2D(inPaper, inViewer)
      End If
      SizingHandles.SetVisible(True)
      SizingHandles.Draw2D(inPaper, inViewer)
    Else
      SizingHandles.SetVisible(False)
      myCO.Draw2D(inPaper, inViewer)
    End If
  End Function

#End Region

#Region " Write "
  Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
    myCO.WriteToGraphicFile(inGRFile)
  End Function
#End Region

#Region " SelectInRectangle "
  Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    With myCO
      ' The rectangle is passed as its first corner plus a width and height. Example: corners
      ' (2,3) and (6,8) give width 4 and height 5.
      If .SelectInRectangle(New sRectangle2D(inX1, inY1, inX2 - inX1, inY2 - inY1)) Then
        Me.Selected = True
        Return True
      End If
    End With
  End Function
#End Region

#Region " Text_Changed "

  Private Sub myText_TextChanged(ByVal Source As cGraphicEntity, ByVal outText As String) Handles myText.TextChanged
    ' WithEvents on myText wires this handler, so each overlay assigned to myText is hooked
    ' automatically and keeps the callout text in step with edits.
    myCO.TextPt.Text = outText
  End Sub

#End Region

#Region " Move "

  Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
    ' Whole-entity moves are refused while marks are locked, the same rule the mouse drag follows.
    If myAllowMarkMove Then
      myCO.Move(Dx, Dy)
      LocateHandles()
    End If
  End Sub
#End Region

#Region " Rotate "

  Public Overrides Sub RotateZ(ByVal Angle As Double)
    If myAllowMarkMove Then
      myCO.Rotate(Angle)
      LocateHandles()
    End If
  End Sub

  Public Overrides Sub RotateZLocal(ByVal Angle As Double)
    Try
      If myAllowMarkMove Then
        Dim BaseX As Double
        Dim BaseY As Double
        BaseX = myCO.Points(1).X
        BaseY = myCO.Points(1).Y
        ' Shifting point 1 to the origin, rotating and shifting back turns the callout about point
        ' 1, which stays fixed.
        myCO.Move(-BaseX, -BaseY)
        myCO.Rotate(Angle)
        myCO.Move(BaseX, BaseY)
        LocateHandles()
      End If
    Catch ex As System.Exception
    End Try
  End Sub

#End Region

#Region " Clone "
  Public Overrides Function Clone() As cBaseObject
    Dim NewTwoDot As cBaseObject = New cGrEntCOTextPointer
    Dim InTwoDot As cBaseObject = Me
    ' cApp.CloneObject fills the new entity from this one. The result is a cGrEntCOTextPointer
    ' even when Clone is called on a subclass that does not override it.
    cApp.CloneObject(InTwoDot, NewTwoDot)
    Return NewTwoDot
  End Function

#End Region

#Region " XML "

  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    inFile.WriteNodeStart(Me.XMLTag, inTabs)
    ' The tag is set to Callout because that is the node name ReadFromXML matches to send the
    ' nested data back to myCO.ReadFromXML.
    myCO.XMLTag = "Callout"
    myCO.WriteToXML(inFile, inTabs + 1)
    Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
    inFile.WriteNodeEnd(Me.XMLTag, inTabs)
  End Function

  Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim TagText As String
    Do Until inFile.EOF
      inFile.ReadNextLine()
      TagText = inFile.TagText
      ' Option Compare Text makes these tag matches case-insensitive. Nodes other than Callout and
      ' DrawProperties are skipped. Handles are rebuilt only when the end tag is reached, because
      ' the point count may have changed.
      Select Case TagText
        Case "Callout"
          myCO.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "DrawProperties"
          Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
        Case inEndTag, "/" & Me.XMLTag
          Call InitializeSizingHandles()
          Exit Do
      End Select
    Loop
  End Function
#End Region

End Class

' Makes a callout look like a dimension, with handles on the callout points and, optionally, on
' the text reference point. Handle order is fixed: point handles come first in point order and the
' text handle comes last. Building, placing, dragging and MoveHandleTo therefore all map a handle
' to point index + 1 and treat any index past the points as the text handle. Dragging the text
' handle stores its position as a TextOffset, measured against the line from point 1 to point 2.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D

''' <summary >
''' Text Pointer object formated to look like a dimension with the dots at the ends of the extent.
''' </summary >
''' <remarks ></remarks >
Public Class cGrEntCOExtentWithDots
  Inherits cGrEntCOTextPointer

  Public Sub New(ByVal inCO As sCallOut2D)
    MyBase.New()
    ' Runs after the base constructor has done its own setup, so this call only replaces the class
    ' code, name and XML tag.
    Initialize()
    myCO = inCO
    InitializeSizingHandles()
  End Sub

  Public Sub New(ByVal inCO As sCallOut2D, ByVal inEditText As Boolean, ByVal inMoveText As Boolean, ByVal inEditMark As Boolean)
    MyBase.New()
    Initialize()
    myCO = inCO
    myAllowTextEdit = inEditText
    myAllowMarkMove = inEditMark
    myAllowTextMove = inMoveText
    ' The handles are built after the flags are set, because the flags decide how many handles
    ' exist and which index the text handle gets.
    InitializeSizingHandles()
    LocateHandles()
  End Sub

  Private Sub Initialize()
    Me.ClassCode = "Callout"
    Me.ClassName = "GrEntExtentWithDots"
    Me.XMLTag = "GrEntExtentWithDots"
  End Sub

  Protected Overrides Sub InitializeSizingHandles()
    SizingHandles.Clear()
    Dim HandlSize As Double = cApp.SizingHandleSize
    If myAllowMarkMove Then
      Dim Index As Integer
      Dim PCnt As Integer = myCO.Points.Count
      Dim PTmp As sPoint2D
      For Index = 1 To PCnt
        PTmp = myCO.Points(Index)
        SizingHandles.AddNew(PTmp.X, PTmp.Y, HandlSize, BasicShapeTypes.Circle)
      Next
    End If
    ' With both flags on and three points, this gives four circles: handles 0 to 2 on the points
    ' and handle 3 on the text. With marks locked, the text handle is index 0.
    If myAllowTextMove Then
      SizingHandles.AddNew(myCO.TextPt.RefPoint.X, myCO.TextPt.RefPoint.Y, HandlSize, BasicShapeTypes.Circle)
    End If
  End Sub

  ''' <summary>
  ''' The one-argument constructor leaves this at True, so that constructor always gets a text
  ''' handle.
  ''' </summary>
  Private myAllowTextMove As Boolean = True
  Protected Overrides Function LocateHandles() As FunctionResponse
    Dim PCnt As Integer = myCO.Points.Count
    Dim Index As Integer
    Dim myPt As sPoint2D
    Dim Handle As Integer = 0
    If myAllowMarkMove Then
      For Index = 1 To PCnt
        myPt = myCO.Points(Index)
        SizingHandles(Index - 1).SetPosition(myPt.X, myPt.Y)
        Handle += 1
      Next
    End If
    If myAllowTextMove Then
      SizingHandles(Handle).SetPosition(myCO.TextPt.RefPoint.X, myCO.TextPt.RefPoint.Y)
    End If
  End Function

  Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    Dim Index As Integer
    Dim SizeIndex As Integer
    Dim Sized As Boolean = False
    Dim X As Double = inArgs.SnapX(inArgs.X)
    Dim Y As Double = inArgs.SnapY(inArgs.Y)
    For Index = 0 To SizingHandles.Count - 1
      If SizingHandles(Index).Selected Then
        SizingHandles(Index).SetPosition(X, Y)
        Sized = True
        ' Kept one-based to match myCO.Points; it stays 0 when no handle is selected.
        SizeIndex = Index + 1
        Exit For
      End If
    Next
    If Sized Then
      If myAllowMarkMove And SizeIndex <= myCO.Points.Count Then
        ' A point handle moves its callout point; the text keeps its offset along the line.
        myCO.Points.Points(SizeIndex).X = SizingHandles(SizeIndex - 1).X0
        myCO.Points.Points(SizeIndex).Y = SizingHandles(SizeIndex - 1).Y0
      ElseIf myAllowTextMove Then
        ' The handle point is shifted so that point 1 becomes the origin, rotated by the line
        ' angle, and divided by the line length. Example: points (0,0) and (10,0) with the handle
        ' at (5,2) give angle 0, length 10 and offset (0.5, 0.2).
        Dim TextPt As sPoint2D = SizingHandles(SizeIndex - 1).GetPoint
        Dim NewTextLine As New sLine2D(myCO.Points(1), myCO.Points(2))
        Dim LineAng As Double = NewTextLine.AngleDeg
        Dim LineLen As Double = NewTextLine.Length
        TextPt.Move(-NewTextLine.Pt1.X, -NewTextLine.Pt1.Y)
        TextPt.Rotate(LineAng)
        myCO.TextOffset.X = TextPt.X / LineLen
        myCO.TextOffset.Y = TextPt.Y / LineLen
      End If
    ElseIf Me.Selected Then
      If myAllowMarkMove Then
        myCO.Move(inArgs.DeltaX, inArgs.DeltaY)
        LocateHandles()
      End If
    End If
  End Sub

  ''' <summary>
  ''' inIndex is zero based. A point handle moves its callout point and the text handle sets the
  ''' text offset, by the same rules as mouse moves.
  ''' </summary>
  Public Overrides Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)
    Try
      SizingHandles(inIndex).SetPosition(X, Y)
      ' When marks are locked, or the index is past the last point, the call falls through to the
      ' text offset calculation below. Any exception, such as an index beyond the handle list, is
      ' caught and discarded.
      If myAllowMarkMove And inIndex < myCO.Points.Count Then
        myCO.Points.Points(inIndex + 1).X = SizingHandles(inIndex).X0
        myCO.Points.Points(inIndex + 1).Y = SizingHandles(inIndex).Y0
        Return
      End If
      Dim LineAng As Double
      Dim LineLen As Double
      Dim TextPt As sPoint2D = SizingHandles(inIndex).GetPoint
      Dim NewTextLine As New sLine2D(myCO.Points(1), myCO.Points(2))
      LineAng = NewTextLine.AngleDeg
      LineLen = NewTextLine.Length
      TextPt.Move(-NewTextLine.Pt1.X, -NewTextLine.Pt1.Y)
      TextPt.Rotate(LineAng)
      myCO.TextOffset.X = TextPt.X / LineLen
      myCO.TextOffset.Y = TextPt.Y / LineLen
    Catch ex As System.Exception
    End Try
  End Sub

  Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    myCO.Draw2D(inPaper, inViewer)
    If Me.Selected Then
      If myAllowTextEdit Or myAllowTextMove Then
        myText.Selected = True
        myText.Editable = myAllowTextEdit
        myText.TextBox = myCO.TextPt
        myText.Draw2D(inPaper, inViewer)
      End If
      ' The handles are re-placed on each selected draw, so they follow points that other calls
      ' have changed.
      LocateHandles()
      SizingHandles.SetVisible(True)
      SizingHandles.Draw2D(inPaper, inViewer)
    Else
      SizingHandles.SetVisible(False)
    End If
  End Function

  Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
    myCO.WriteToGraphicFile(inGRFile)
  End Function
End Class

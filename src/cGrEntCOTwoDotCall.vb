' A two-dot dimension built on the text pointer entity. Points 3 and 4 form the text line, and
' points 1 and 2 are held on normals from that line's start and end. With AutoDimension on, the
' text is the length of that line, formatted in working units. When marks are editable, every
' point has a handle, and a drag rebuilds points 1 and 2 at their earlier distances from the line.
' When marks are locked, one square handle on point 3 slides the text line across itself while
' keeping its length. Draw2D switches between an editing overlay while selected and plain callout
' text otherwise.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Drawing2D

''' <summary>
''' Graphic 2D TexPointer object used for a two dot type dimension. Inherits all of the GUI capabilities of TextPointer object.
''' </summary>
''' <remarks></remarks>
Public Class cGrEntCOTwoDotCall
  Inherits cGrEntCOTextPointer

  Public Sub New()
    MyBase.New()
    Initialize()
  End Sub

  Public Sub New(ByVal inCO As sCallOut2D, ByVal inAutoDim As Boolean)
    MyBase.New()
    ' Uses the base parameterless constructor, so the callout is assigned as given and the overlay
    ' is not handed its text box here.
    myAutoDim = inAutoDim
    Initialize()
    myCO = inCO
    InitializeSizingHandles()
  End Sub

  Public Sub New(ByVal inCO As sCallOut2D, ByVal inAutoDim As Boolean, ByVal inAllMarkMove As Boolean, ByVal inAllowTextEdit As Boolean)
    MyBase.New()
    myAutoDim = inAutoDim
    myAllowMarkMove = inAllMarkMove
    myAllowTextEdit = inAllowTextEdit
    Initialize()
    myCO = inCO
    InitializeSizingHandles()
  End Sub

  Private Sub Initialize()
    Me.ClassCode = "TwoDotCall"
    Me.ClassName = "GrEntCOTwoDotCall"
    Me.XMLTag = "COTwoDotCall"
    myRect.Visible = False
    myText = New cGrEntTextInRect(0, 0, "A")
    myText.Rotatable = False
  End Sub

  Protected Overrides Function LocateHandles() As FunctionResponse 'Locate the Handles based on whether the mark is editable
    ' if the mark is editable then we will have a handle at the Tips of the Arrows
    ' if the mark is not editable then we will have a handle at the text only

    Dim myPts As Integer
    Dim Index As Integer
    Dim myPt As sPoint2D
    If myAllowMarkMove Then
      myPts = myCO.Points.Count
      For Index = 1 To myPts
        myPt = myCO.Points(Index)
        SizingHandles(Index - 1).SetPosition(myPt.X, myPt.Y)
      Next
    Else
      ' With marks locked, the only handle is index 0, and it follows point 3, the start of the
      ' text line.
      Index = 3
      myPt = myCO.Points(Index)
      SizingHandles(0).SetPosition(myPt.X, myPt.Y)
    End If
  End Function

  Public Overrides Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)
    Try
      If myAllowMarkMove Then
        SizingHandles.Item(inIndex).SetPosition(X, Y)
        myCO.Points.Points(inIndex + 1).X = SizingHandles.Item(inIndex).X0
        myCO.Points.Points(inIndex + 1).Y = SizingHandles.Item(inIndex).Y0
      Else
        ' With marks locked, only index 0 is honoured. Points 3 and 4 take the handle's coordinate
        ' across the line, point 3 goes to 0 along it and point 4 to the old length, and then the
        ' frame is undone. Example: line (0,0) to (10,0) with the handle at (3,4) becomes (0,4) to
        ' (10,4).
        If inIndex = 0 Then
          SizingHandles.Item(inIndex).SetPosition(X, Y)
          Dim LineAng As Double
          Dim BaseLine As sLine2D = New sLine2D(myCO.Points.Item(3), myCO.Points.Item(4))
          LineAng = BaseLine.AngleDeg
          Dim TextPt As sPoint2D
          TextPt = SizingHandles.Item(inIndex).GetPoint
          TextPt.Move(-BaseLine.Pt1.X, -BaseLine.Pt1.Y)
          TextPt.Rotate(LineAng)
          myCO.Points.Move(-BaseLine.Pt1.X, -BaseLine.Pt1.Y)
          myCO.Points.Rotate(LineAng)
          myCO.Points.Points(3).Y = TextPt.Y
          myCO.Points.Points(4).Y = TextPt.Y
          myCO.Points.Points(3).X = 0
          myCO.Points.Points(4).X = BaseLine.Length
          myCO.Points.Rotate(-LineAng)
          myCO.Points.Move(BaseLine.Pt1.X, BaseLine.Pt1.Y)
        End If
      End If
    Catch ex As System.Exception
    End Try
  End Sub

  Protected Overrides Sub InitializeSizingHandles()
    SizingHandles.Clear()
    Dim Index As Integer
    Dim HandlSize As Double = cApp.SizingHandleSize
    Dim PCnt As Integer = myCO.Points.Count
    Dim PTmp As sPoint2D
    If myAllowMarkMove Then
      Dim pts As Integer = myCO.Points.Count
      For Index = 1 To pts
        PTmp = myCO.Points(Index)
        SizingHandles.AddNew(PTmp.X, PTmp.Y, HandlSize, BasicShapeTypes.Circle)
      Next
    Else
      ' The single handle is a square, unlike the circles used for point handles.
      Index = 3
      PTmp = myCO.Points(Index)
      SizingHandles.AddNew(PTmp.X, PTmp.Y, HandlSize, BasicShapeTypes.Square)
    End If
  End Sub

  Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
    ' Example: corners (0,0) and (10,3) give point 1 at (0,0), point 2 at (10,0), and the text
    ' line from (0,3) to (10,3).
    myCO.Points.Points(1).X = inX1 : myCO.Points.Points(1).Y = inY1
    myCO.Points.Points(2).X = inX2 : myCO.Points.Points(2).Y = inY1
    myCO.Points.Points(3).X = inX1 : myCO.Points.Points(3).Y = inY2
    myCO.Points.Points(4).X = inX2 : myCO.Points.Points(4).Y = inY2
    LocateHandles()
  End Sub

  Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
    ' Unlike the base class, this moves the callout even when marks are locked.
    myCO.Move(Dx, Dy)
    LocateHandles()
  End Sub

  Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    ' These distances and point 1 are captured before the base call moves anything, so they
    ' describe the shape as it was before the drag.
    Dim OrgLength0 As Double = myCO.Points.Item(3).DistanceFromPoint(myCO.Points.Item(1))
    Dim OrgLength1 As Double = myCO.Points.Item(4).DistanceFromPoint(myCO.Points.Item(2))
    Dim TextPt As sPoint2D = myCO.Points.Item(1)
    ' The base call moves the grabbed handle and writes its callout point. With marks locked,
    ' handle 0 overwrites point 1, which the else branch later restores from TextPt.
    MyBase.OnMouseMove(inArgs, inDrawMode)
    Dim SizeIndex As Integer
    SizeIndex = SizingHandles.SelectedIndex
    If SizeIndex >= 0 Then
      If myAllowMarkMove Then
        Dim NewRayLineBase As sLine2D = New sLine2D(myCO.Points.Points(3), myCO.Points.Points(4))
        ' Only a drag of point 1 itself takes that point's new distance; any other drag keeps the
        ' earlier one.
        If SizeIndex = 0 Then
          OrgLength0 = myCO.Points.Item(3).DistanceFromPoint(myCO.Points.Item(1))
        End If
        ' A point right of the ray gets a negative distance. A point on the line or at its start
        ' gets 100 times the point-merge tolerance instead of its measured distance.
        Select Case NewRayLineBase.CheckPointStatus(myCO.Points.Points(1))
          Case PointLineChecks.RightOfRay
            OrgLength0 = -OrgLength0
          Case PointLineChecks.OnPt1, PointLineChecks.OnLine
            OrgLength0 = cApp.Tol.PointMerge * 100
        End Select
        myCO.Points.Points(1) = NewRayLineBase.GetNomalPoint(0, OrgLength0)
        If SizeIndex = 1 Then
          OrgLength1 = myCO.Points.Item(4).DistanceFromPoint(myCO.Points.Item(2))
        End If
        Select Case NewRayLineBase.CheckPointStatus(myCO.Points.Points(2))
          Case PointLineChecks.RightOfRay
            OrgLength1 = -OrgLength1
          Case PointLineChecks.OnPt1, PointLineChecks.OnLine
            OrgLength1 = cApp.Tol.PointMerge * 100
        End Select
        myCO.Points.Points(2) = NewRayLineBase.GetNomalPoint(1, OrgLength1)
      Else
        Dim LineAng As Double
        Dim BaseLine As sLine2D = New sLine2D(myCO.Points.Item(3), myCO.Points.Item(4))
        LineAng = BaseLine.AngleDeg
        Dim TempPt As sPoint2D
        TempPt = SizingHandles.Item(SizeIndex).GetPoint
        TempPt.Move(-BaseLine.Pt1.X, -BaseLine.Pt1.Y)
        TempPt.Rotate(LineAng)
        myCO.Points.Move(-BaseLine.Pt1.X, -BaseLine.Pt1.Y)
        myCO.Points.Rotate(LineAng)
        myCO.Points.Points(3).Y = TempPt.Y
        myCO.Points.Points(4).Y = TempPt.Y
        myCO.Points.Points(3).X = 0
        myCO.Points.Points(4).X = BaseLine.Length
        myCO.Points.Rotate(-LineAng)
        myCO.Points.Move(BaseLine.Pt1.X, BaseLine.Pt1.Y)
        myCO.Points.Points(1) = TextPt
      End If
      LocateHandles()
    End If
  End Sub

  Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    Dim TextLine As New sLine2D(myCO.Points.Item(3), myCO.Points.Item(4))
    If myAutoDim Then
      ' Example: a text line of length 4 with myScaleFact 2.5 gives 10, which is then converted
      ' and formatted for myDimType.
      Dim DimAmt As Double = TextLine.Length * myScaleFact
      myCO.TextPt.Text = cApp.WorkUnits.ConvertUnitAndFormatNumber(DimAmt, myDimType)
    End If
    myCO.TextPt.Alive = myText.ShowTextBox
    If Me.Selected Then
      ' While selected, the callout draws its text hidden. The overlay draws the same caption at
      ' the drawn text rectangle's mid X and Y1, angled along the text line.
      myCO.TextPt.TextProps.Visible = False
      myCO.Draw2D(inPaper, inViewer)
      myText.Selected = True
      myText.Caption = myCO.TextPt.Text
      myText.TextProperties = Me.TextProperties
      myText.Location = New sPoint2D(myCO.TextPt.DrawnRect.GetMidX, myCO.TextPt.DrawnRect.Y1)
      myText.Angle = TextLine.AngleDeg
      myText.Draw2D(inPaper, inViewer)
      SizingHandles.SetVisible(True)
      SizingHandles.Draw2D(inPaper, inViewer)
    Else
      ' Visibility and the draw and text properties are restored here, because the selected branch
      ' hid the text.
      myCO.TextPt.TextProps.Visible = True
      myCO.DrawProperties = Me.DrawProperties
      myCO.TextProperties = TextProperties
      myCO.Draw2D(inPaper, inViewer)
      SizingHandles.SetVisible(False)
    End If
  End Function

  Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
    ' The same restore runs before writing, so a file written while the entity is selected still
    ' gets visible text.
    myCO.TextPt.TextProps.Visible = True
    myCO.DrawProperties = Me.DrawProperties
    myCO.TextProperties = TextProperties
    myCO.WriteToGraphicFile(inGRFile)
  End Function
End Class

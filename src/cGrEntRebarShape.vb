' Provides graphic entities for rebar shapes: a shared base holding the shape and display flags, a
' straight bar driven by a line between two dragged handles, a rectangular tie sized from a
' reference rectangle, and a bar seen end-on as a point. The shape is kept in model units and
' drawn in drawing units, converted with the scale factor. The straight entity rebuilds its shape
' and placement from its line in GenerateMesh whenever a handle is dragged or the entity is moved
' or rotated. The rectangular entity builds its tie in SizeByRefLine and scales, rotates and moves
' the outline at draw time. The point entity caches its position at draw time for selection.
Imports System.Drawing
Imports System.Windows.Forms
Public Class cGREntRebarShape
    Inherits cGraphicEntity

    Protected myRS As sRebarShape
    Protected myShowDoubleLine As Boolean
    ''' <summary>
    ''' A one-shot flag: cGrEntRSRectangular.Draw2D shows the size label and then clears it.
    ''' </summary>
    Protected myShowLength As Boolean = False


    Public Property ShowDoubleLine() As Boolean
        Get
            Return myShowDoubleLine
        End Get
        Set(ByVal value As Boolean)
            myShowDoubleLine = value
        End Set
    End Property

End Class


Partial Public Class cGrEntRSStraight
    Inherits cGREntRebarShape

  ''' <summary>
  ''' A line in drawing units that defines the bar; GenerateMesh derives the shape's length and
  ''' placement from it.
  ''' </summary>
  Private myLin As sLine2D

  Public Sub New()
    Call Initialize()
  End Sub
  Sub New(ByVal inRS As sRebarShape)
    myRS = inRS
    Call Initialize()
  End Sub

  Sub New(ByVal inRS As sRebarShape, ByVal inLine As sLine2D)
    myRS = inRS
    myLin = inLine
    Call Initialize()
  End Sub

  ''' <summary>
  ''' Two round handles: OnMouseMove moves index 0 with the first point of the line and index 1 with
  ''' the second.
  ''' </summary>
  Private Sub InitializeSizingHandles()
    SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Circle)
    SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Circle)
  End Sub

  Private Sub GenerateMesh()
    'calculate the length and angle
    Dim myLen As Double = myLin.Length
    Dim myX As Double = myLin.Pt1.X
    Dim myY As Double = myLin.Pt1.Y
    Dim myAng As Double

    ' A zero-length line leaves the shape and its transforms unchanged.
    If myLen > 0 Then
      'define angle
      myAng = myLin.AngleDeg()
      'define length
      Select Case myRS.ShapeCode
        Case RebarShapeCodes.Straight, _
             RebarShapeCodes.JoggleSingle, _
             RebarShapeCodes.JoggleDouble
          myRS.PropAsDbl("L") = myLen * myScaleFact
          'set transforms
          SetTransformsGlobal(myX, myY, myAng, 1, 1)
        Case RebarShapeCodes.Rectangular
          Dim myDx As Double
          Dim myDy As Double
          ' Each side is held to at least 4 in magnitude with its sign kept, e.g. a dx of -1.5
          ' becomes -4 and 2.5 becomes 4; Math.Sign of 0 is 0, so a zero side stays zero.
          Dim myDiaPts As Double = 4
          myDx = myLin.GetDx() * myScaleFact
          myDy = myLin.GetDy() * myScaleFact
          If Math.Abs(myDx) < myDiaPts Then
            myDx = System.Math.Sign(myDx) * myDiaPts
          End If
          If Math.Abs(myDy) < myDiaPts Then
            myDy = System.Math.Sign(myDy) * myDiaPts
          End If
          ' The tie is built from the absolute sizes, flipped about the global X axis and placed
          ' at the first point with no rotation.
          myRS.MakeTieRect45End(Math.Abs(myDx), Math.Abs(myDy))
          myRS.FlipAboutAxis(FlipAxisTypes.GlobalX)
          SetTransformsGlobal(myX, myY, 0, 1, 1)
      End Select
    End If
  End Sub

  Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
    'check the sizing handles
    If (SizingHandles.IsAnyVisible) Then SizingHandles.SelectAtPoint(inX, inY)
    If SizingHandles.IsAnySelected() Then
      Selected = True
      Return True
    End If
    ' When no handle is hit, the polygon outline is tested in double-line mode and the polyline
    ' otherwise; a miss falls through and returns False.
    If myShowDoubleLine Then
      If myPgs(1).SelectAtPoint(inX, inY) Then
        Selected = True
        Return True
      End If
    Else
      If myPLs(1).SelectAtPoint(inX, inY) Then
        Selected = True
        Return True
      End If
    End If
  End Function

  Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    'handle dragging of a sizing handle
    Dim mySizingHandleDragged As Boolean = False
    Dim myNewLin As sLine2D = myLin
    ' For a rectangular tie, the dragged first point is held at least 0.1 below and left of the
    ' second point, and the second point 0.1 above and right of the first, so the box never
    ' inverts; because inArgs is ByRef, the caller sees the clamped position.
    If SizingHandles(0).Selected Then 'move 1st point
      Select Case myRS.ShapeCode
        Case RebarShapeCodes.Rectangular
          If inArgs.X >= myLin.Pt2.X Then inArgs.X = myLin.Pt2.X - 0.1
          If inArgs.Y >= myLin.Pt2.Y Then inArgs.Y = myLin.Pt2.Y - 0.1
        Case Else
          'nothing for now
      End Select
      SizingHandles(0).SetPosition(inArgs.X, inArgs.Y)
      myNewLin.Pt1.X = inArgs.X
      myNewLin.Pt1.Y = inArgs.Y
      mySizingHandleDragged = True
    End If
    If SizingHandles(1).Selected Then 'move 2nd point
      Select Case myRS.ShapeCode
        Case RebarShapeCodes.Rectangular
          If inArgs.X <= myLin.Pt1.X Then inArgs.X = myLin.Pt1.X + 0.1
          If inArgs.Y <= myLin.Pt1.Y Then inArgs.Y = myLin.Pt1.Y + 0.1
        Case Else
          'nothing for now
      End Select
      SizingHandles(1).SetPosition(inArgs.X, inArgs.Y)
      myNewLin.Pt2.X = inArgs.X
      myNewLin.Pt2.Y = inArgs.Y
      mySizingHandleDragged = True
    End If
    ' The line is assigned either way; when no handle was dragged, myNewLin still equals myLin.
    myLin = myNewLin
    If mySizingHandleDragged Then
      'regenerate the mesh
      GenerateMesh()
    ElseIf Selected Then
      Dim myDx As Double = inArgs.DeltaX
      Dim myDy As Double = inArgs.DeltaY
      ' MyBase.Move is used because this class's Move override shifts myLin itself, so calling it
      ' here would move the line twice.
      myLin.Move(myDx, myDy)
      MyBase.Move(myDx, myDy, 0)
    End If
  End Sub

  Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    ' The corners become an origin plus a width and height, e.g. (1,2) to (4,6) gives a 3 by 4
    ' rectangle at (1,2).
    Dim myRect As sRectangle2D = New sRectangle2D(inX1, inY1, inX2 - inX1, inY2 - inY1)
    If myShowDoubleLine Then
      If myPgs(1).SelectInRectangle(myRect) Then
        Selected = True
        Return True
      End If
    Else
      If myPLs(1).SelectInRectangle(myRect) Then
        Selected = True
        Return True
      End If
    End If
    Return False
  End Function

  Public Overrides Function Clone() As cBaseObject
    ' A new empty instance receives the state copied from this one through cApp.CloneObject.
    Dim myRS As cBaseObject = New cGrEntRSStraight()
    Dim myME As cBaseObject = Me
    cApp.CloneObject(myME, myRS)
    Return myRS
  End Function

  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    Dim myLine As sLine2D = myLin
    With inFile
      .WriteNodeStart(XMLTag, inTabs)
      .WriteValueLine("ScaleFact", cApp.DblToStr(myScaleFact), inTabs + 1)
      .WriteValueLine("ShowDoubleLine", myShowDoubleLine.ToString, inTabs + 1)
      ' This sets the shape's tag so that it is written as a RebarShape child node before the
      ' line's end points.
      myRS.XMLTag = "RebarShape"
      myRS.WriteToXML(inFile, inTabs + 1)
      .WriteAttributeLine("Line2D", inTabs + 1, _
                          "X1", cApp.DblToStr(myLine.Pt1.X), _
                          "Y1", cApp.DblToStr(myLine.Pt1.Y), _
                          "X2", cApp.DblToStr(myLine.Pt2.X), _
                          "Y2", cApp.DblToStr(myLine.Pt2.Y))
      .WriteNodeEnd(XMLTag, inTabs)
    End With
  End Function

  Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
    ' The line is shifted and GenerateMesh rebuilds the transforms from it; Dz is not used.
    myLin.Move(Dx, Dy)
    GenerateMesh()
  End Sub

  Public Overrides Sub RotateZLocal(ByVal Angle As Double)
    ' Rotation is about the line's midpoint: the line is moved to the origin, rotated and moved
    ' back, so the midpoint stays put, e.g. (0,0)-(2,0) keeps (1,0).
    Dim myPT As sPoint2D = myLin.GetMidPoint()
    myLin.Move(-myPT.X, -myPT.Y)
    myLin.Rotate(Angle)
    myLin.Move(myPT.X, myPT.Y)
    GenerateMesh()
  End Sub

End Class

Public Class cGrEntRSRectangular
    Inherits cGREntRebarShape
    ''' <summary>
    ''' The tie's width and height in model units, kept for the size label.
    ''' </summary>
    Private myW As Double
    Private myH As Double

    Public Sub New()
        Call Initialize()
    End Sub

    Sub New(ByVal inRS As sRebarShape)
        myRS = inRS
        Call Initialize()
    End Sub

    ''' <summary>
    ''' Shadows hides any inherited Initialize, so the constructors here call this one.
    ''' </summary>
    Private Shadows Sub Initialize()
        ClassCode = "GrEntRSStraight"
        XMLTag = "RebarShapeStraight"
    End Sub

    Public Overrides Sub SizeByRefLine(inX1 As Double, inY1 As Double, inX2 As Double, inY2 As Double, Optional LockAspect As Boolean = True)
        ' The sizes come from the rectangle's extents in model units, e.g. corners (1,1) and (3,2)
        ' at scale 50 give W 100 and H 50; a zero side leaves the shape unchanged.
        myH = Math.Abs(inY2 - inY1) * myScaleFact
        myW = Math.Abs(inX2 - inX1) * myScaleFact
        If myH > 0 And myW > 0 Then
            myRS.MakeTieRect45End(myW, myH)
            ' The tie is anchored at the first corner with no rotation.
            SetTransformsGlobal(inX1, inY1, 0, 1, 1)
        End If
    End Sub

    Public Overrides Function Draw2D(inPaper As System.Drawing.Graphics, inViewer As cGraphicViewerGDI) As Boolean
        ' The outline is brought from model to drawing units, then turned by the negated Z
        ' rotation and moved by the stored translation before drawing.
        Dim myPL As sPolyLine2D = myRS.GetElevationViewPline()
        myPL.DrawProperties = Me.DrawProperties
        Dim myScale As Double = 1 / myScaleFact
        myPL.Scale(myScale, myScale)
        myPL.Rotate(-TransformsGlobal.Rz)
        myPL.Move(TransformsGlobal.Dx, TransformsGlobal.Dy)
        myPL.Draw2D(inPaper, inViewer)

        ' The label reads the designation, width and height, top-aligned at the outline's
        ' centroid.
        If myShowLength Or Selected Then
            Dim myWTxt As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(myW, DataTypes.Length)
            Dim myHTxt As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(myH, DataTypes.Length)

            Dim myTxt As String = myRS.Desig & ": " & myWTxt & "x" & myHTxt
            Dim myTB As sTextBox = New sTextBox(myTxt)
            myTB.TextProps = Me.myTextProps
            myTB.TextProps.VAlign = VerAlignTypes.Top
            myTB.RefPoint = myPL.Centroid()
            myTB.Draw2D(inPaper, inViewer)
            myShowLength = False
        End If
    End Function

End Class

''' <summary>
''' A bar seen end-on, stored as the first entry of myPoints.
''' </summary>
Public Class cGrEntRSPoint
    Inherits cGREntRebarShape

    Public Sub New()
        MyBase.New()
        Call Initialize()
    End Sub

    Sub New(ByVal inDesig As String, ByVal inDia As Double, ByVal inPt As sPoint2D)
        myRS.Desig = inDesig
        myRS.Dia = inDia
        Point2D = inPt
        Call Initialize()
    End Sub

    Private Sub Initialize()
        ClassCode = "GrEntRSPoint"
        XMLTag = "RebarShapePoint"
        ' Each instance gets a generated unique ID.
        IDName = cApp.GenerateUniqueObjectID(Me)
    End Sub

    Public Property Point2D() As sPoint2D
        Get
            Return myPoints(1)
        End Get
        Set(ByVal value As sPoint2D)
            myPoints(1) = value
        End Set
    End Property

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' Writes the scale factor, designation, diameter and the point's coordinates.
        Dim myPt As sPoint2D = myPoints(1)
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("ScaleFact", cApp.DblToStr(myScaleFact), inTabs + 1)
            .WriteValueLine("Desig", myRS.Desig, inTabs + 1)
            .WriteValueLine("Dia", cApp.DblToStr(myRS.Dia), inTabs + 1)
            .WriteAttributeLine("Pont2D", inTabs + 1, _
                                "X", cApp.DblToStr(myPt.X), _
                                "Y", cApp.DblToStr(myPt.Y))
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        'nothing so far
    End Function

    Public Overrides Function Draw2D(inPaper As System.Drawing.Graphics, inViewer As cGraphicViewerGDI) As Boolean
        MyBase.Draw2D(inPaper, inViewer)
        ' The drawn position is cached in myX0 and myY0, and both selection tests use these, so
        ' they see the point where it was last drawn.
        myX0 = myPoints(1).X
        myY0 = myPoints(1).Y
    End Function

    Public Overrides Function SelectAtPoint(inX As Double, inY As Double) As Boolean
        ' The hit test is a square extending half the point's own diameter each way, e.g. centre
        ' (10,10) and Dia 2 accept 9 to 11 on both axes.
        Dim myRadius As Double = myPoints(1).Dia / 2
        If inX >= myX0 - myRadius And inX <= myX0 + myRadius Then
            If inY >= myY0 - myRadius And inY <= myY0 + myRadius Then
                Selected = True
                Return True
            End If
        End If
    End Function

    Public Overrides Function SelectInRectangle(inX1 As Double, inY1 As Double, inX2 As Double, inY2 As Double) As Boolean
        ' The lower edges are exclusive and the upper edges inclusive, and inX1, inY1 are taken as
        ' the lower corner.
        If myX0 > inX1 And myX0 <= inX2 Then
            If myY0 > inY1 And myY0 <= inY2 Then
                Selected = True
                Return Selected
            End If
        End If
    End Function

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If Selected Then
            ' These locals shadow the cached fields, so the move leaves myX0 and myY0 unchanged
            ' until the next draw.
            Dim myX0 As Double = myPoints(1).X
            Dim myY0 As Double = myPoints(1).Y
            MyBase.Move(inArgs.DeltaX(myX0), inArgs.DeltaY(myY0), 0)
        End If
    End Sub

End Class

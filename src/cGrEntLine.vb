' Represents a straight two-point line as a graphic entity that can be drawn, edited and saved,
' and that can carry a point pattern along its length. The geometry lives in element 1 of the
' inherited myLines collection, and this class assigns its edits through the protected myLin
' setter, which also passes each new line to the point pattern so the two stay in step. Two sizing
' handles stay hidden until Draw2D shows them on a selected, sizeable line: index 0 is the first
' point and index 1 the second. OnMouseMove then drags whichever handle is selected, or moves the
' whole line. Draw2D also records the line's midpoint in myX0 and myY0, which the double-line
' subclass uses as its local rotation centre.
Option Compare Text
Option Explicit On
Option Strict Off


Imports CSINAControls.ZENLELIXGridEditor
Imports SelteVo.cAppModes

Imports System.Math
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class cGrEntLine : Inherits cGraphicEntity
    Implements IPointPattern


    ''' <summary>
    ''' Reads and writes the entity's single line, stored as element 1 of myLines. The setter first
    ''' hands the line to the point pattern, then creates element 1 if the collection is empty, so
    ''' the first assignment from a constructor works on a new entity.
    ''' </summary>
    Protected Property myLin As sLine2D
        Get
            Return myLines(1)
        End Get
        Set(ByVal value As sLine2D)
            myPointPattern.AssignLine(value)
            If myLines.Count = 0 Then myLines.Add(value)
            myLines.Lines(1) = value
        End Set
    End Property

    ''' <summary>
    ''' Points laid along the line; they are drawn and written to XML only while the pattern's Alive
    ''' flag is set.
    ''' </summary>
    Protected myPointPattern As sPointPatternPolyline


    Public Sub New()
        ' The default line runs from (0,0) to (0.1,0.1), so a new entity does not have zero
        ' length.
        myLin = New sLine2D(0, 0, 0.1, 0.1)
        Initialize()
    End Sub

    Public Sub New(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)

        myLin = New sLine2D(X1, Y1, X2, Y2)
        Initialize()

    End Sub

    Public Sub New(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D)
        myLin = New sLine2D(inPt1, inPt2)
        Initialize()
    End Sub

    Public Sub New(ByVal inLin As sLine2D)
        myLin = inLin
        Initialize()
    End Sub

    ''' <summary>
    ''' The getter reads myLines directly, and the setter goes through myLin so the point pattern is
    ''' updated too.
    ''' </summary>
    Public Property Line As sLine2D
        Get
            Return myLines(1)
        End Get
        Set(ByVal value As sLine2D)
            myLin = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the identifiers used by the property grid and by WriteToXML (XMLTag "Line2D"), gives
    ''' the object a generated ID and creates its handles.
    ''' </summary>
    Private Sub Initialize()
        ClassCode = "Line"
        ClassName = "GREntLine"
        ClassCategory = "Line"
        XMLTag = "Line2D"
        IDName = GenerateUniqueObjectID(Me)
        InitializeSizingHandles()
    End Sub

    ''' <summary>
    ''' Creates two circle handles at the origin; Draw2D moves them onto the endpoints before
    ''' showing them.
    ''' </summary>
    Private Sub InitializeSizingHandles()
        SizingHandles.AddNew(0, 0, SizingHandleSize, BasicShapeTypes.Circle)
        SizingHandles.AddNew(0, 0, SizingHandleSize, BasicShapeTypes.Circle)
        SizingHandles.SetVisible(False)
    End Sub

    Public Overrides Sub Offset(ByVal inOffset As Double)
        myLin = myLin.GetOffsetLine(inOffset)
    End Sub

    ''' <summary>
    ''' Offsets toward the side of inPt whatever the sign of inOffset: a point left of the direction
    ''' ray gives +|inOffset|, and a point right of it gives -|inOffset|. Any other status from
    ''' CheckPointStatus leaves the line unchanged.
    ''' </summary>
    Public Overrides Sub Offset(ByVal inOffset As Double, ByVal inPt As sPoint2D)
        Select Case myLin.CheckPointStatus(inPt)
            Case PointLineChecks.LeftOfRay
                myLin = myLin.GetOffsetLine(Abs(inOffset))
            Case PointLineChecks.RightOfRay
                myLin = myLin.GetOffsetLine(-Abs(inOffset))
        End Select
    End Sub

    Public Overrides Sub ReverseDirection()
        ' Reverses the stored line, then assigns it back through myLin so the point pattern holds
        ' the same line.
        myLines.Lines(1).Reverse()
        myLin = myLines(1)
    End Sub

    ''' <summary>
    ''' Handles are hit-tested before the line itself, and only while they are visible, such as
    ''' after Draw2D has shown them. Falling through returns Nothing, which a Boolean function gives
    ''' back as False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        If SizingHandles.IsAnyVisible Then
            SizingHandles.SelectAtPoint(inX, inY)
        End If
        If SizingHandles.IsAnySelected Then
            Selected = True
            Return True
        Else
            If MyBase.SelectAtPoint(inX, inY) Then
                Selected = True
                Return True
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        Dim myTempLine As sLine2D

        myTempLine.Pt1.X = inX1
        myTempLine.Pt1.Y = inY1
        myTempLine.Pt2.X = inX2
        myTempLine.Pt2.Y = inY2

        myLin = myTempLine

    End Sub

    ''' <summary>
    ''' Stretches the line to the rectangle's extents while keeping its direction on each axis. For
    ''' example, (5,0)-(1,4) fitted to a rectangle from (0,0) to (10,10) gives (10,0)-(0,10): X
    ''' decreases, so Pt1 takes the far X edge, and Y increases, so Pt1 takes Y1. Equal coordinates
    ''' take the Else branch, which puts Pt1 on the far edge.
    ''' </summary>
    Public Overrides Sub FitInRectangle(ByVal inRect As sRectangle2D, Optional ByVal KeepAspectRatio As Boolean = True)
        Dim myTempLine As sLine2D

        myTempLine = myLin

        If myTempLine.Pt1.X < myTempLine.Pt2.X Then
            myTempLine.Pt1.X = inRect.X1
            myTempLine.Pt2.X = inRect.GetX2
        Else
            myTempLine.Pt2.X = inRect.X1
            myTempLine.Pt1.X = inRect.GetX2
        End If

        If myTempLine.Pt1.Y < myTempLine.Pt2.Y Then
            myTempLine.Pt1.Y = inRect.Y1
            myTempLine.Pt2.Y = inRect.GetY2
        Else
            myTempLine.Pt2.Y = inRect.Y1
            myTempLine.Pt1.Y = inRect.GetY2
        End If

        myLin = myTempLine

    End Sub

    ''' <summary>
    ''' The cursor is snapped first. Holding X keeps the dragged end at the other handle's Y, giving
    ''' a horizontal line, and holding Y keeps it at the other handle's X, giving a vertical one.
    ''' With neither key and a FullAuto constraint, the viewer adjusts the point relative to the
    ''' fixed end. keepSides stops a handle drag from also moving the whole entity.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim myTempX As Double, myTempY As Double
        Dim myPt1X As Double, myPt1Y As Double
        Dim keepSides As Boolean
        Dim myTempLine As sLine2D
        keepSides = False

        myTempLine = myLin
        myTempX = inArgs.SnapX(inArgs.X)
        myTempY = inArgs.SnapY(inArgs.Y)

        ' Handle 0 drives Pt1 and handle 1 drives Pt2; if both are selected, both blocks run.
        If SizingHandles.Handles(0).Selected Then
            Select Case inArgs.Key
                Case Keys.X
                    myTempY = SizingHandles.Handles(1).Y0
                Case Keys.Y
                    myTempX = SizingHandles.Handles(1).X0
                Case Else
                    If inArgs.Viewer.DrawConstraint = GrDrawContraintTypes.FullAuto Then
                        inArgs.Viewer.GetSnapedCords(myTempLine.Pt2.X, myTempLine.Pt2.Y, myTempX, myTempY)
                    End If
            End Select
            SizingHandles.Handles(0).SetPosition(myTempX, myTempY)
            myTempLine.Pt1.X = myTempX
            myTempLine.Pt1.Y = myTempY
            keepSides = True
        End If

        If SizingHandles.Handles(1).Selected Then
            Select Case inArgs.Key
                Case Keys.X
                    myTempY = SizingHandles.Handles(0).Y0
                Case Keys.Y
                    myTempX = SizingHandles.Handles(0).X0
                Case Else
                    If inArgs.Viewer.DrawConstraint = GrDrawContraintTypes.FullAuto Then
                        inArgs.Viewer.GetSnapedCords(myTempLine.Pt1.X, myTempLine.Pt1.Y, myTempX, myTempY)
                    End If
            End Select
            SizingHandles.Handles(1).SetPosition(myTempX, myTempY)
            myTempLine.Pt2.X = myTempX
            myTempLine.Pt2.Y = myTempY
            keepSides = True
        End If
        'Calculate the new line 

        myLin = myTempLine

        ' With no handle dragged, the selected entity is moved by the cursor delta measured from
        ' its current first point.
        If Selected And Not keepSides Then
            myPt1X = myTempLine.Pt1.X
            myPt1Y = myTempLine.Pt1.Y
            MyBase.Move(inArgs.DeltaX(myPt1X), inArgs.DeltaY(myPt1Y), 0)
        End If

    End Sub

    ''' <summary>
    ''' Shifts one endpoint by (Dx, Dy): index 0 is Pt1, index 1 is Pt2, and any other index leaves
    ''' the line as it was. For example, Pt1 at (2,3) with Dx 1 and Dy -1 becomes (3,2).
    ''' </summary>
    Public Overrides Sub MoveHandle(ByVal inIndex As Integer, ByVal Dx As Double, ByVal Dy As Double)

        Dim myTempLine As sLine2D

        myTempLine = myLin

        Select Case inIndex
            Case 0
                myTempLine.Pt1.X = myTempLine.Pt1.X + Dx
                myTempLine.Pt1.Y = myTempLine.Pt1.Y + Dy
            Case 1
                myTempLine.Pt2.X = myTempLine.Pt2.X + Dx
                myTempLine.Pt2.Y = myTempLine.Pt2.Y + Dy
            Case Else
        End Select

        myLin = myTempLine

    End Sub

    ''' <summary>
    ''' Uses the same index rule as MoveHandle but places the endpoint at (X, Y) instead of shifting
    ''' it.
    ''' </summary>
    Public Overrides Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)

        Dim myTempLine As sLine2D

        myTempLine = myLin

        Select Case inIndex
            Case 0
                myTempLine.Pt1.X = X
                myTempLine.Pt1.Y = Y
            Case 1
                myTempLine.Pt2.X = X
                myTempLine.Pt2.Y = Y
            Case Else
        End Select

        myLin = myTempLine

    End Sub

    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean

        Dim myTempLine As sLine2D
        Dim myTempPts As sPoints2D

        myTempLine = myLin

        MyBase.Draw2D(inPaper, inViewer)

        ' Handles are placed on the endpoints and shown only when the line is selected and
        ' sizeable; otherwise they are hidden, so SelectAtPoint skips them.
        If Selected And Sizeable Then
            SizingHandles.Handles(0).SetPosition(myLin.Pt1.X, myLin.Pt1.Y)
            SizingHandles.Handles(1).SetPosition(myLin.Pt2.X, myLin.Pt2.Y)
            SizingHandles.SetVisible(True)
            SizingHandles.Draw2D(inPaper, inViewer)
            myTempLine.DrawDirectionArrow(inPaper, inViewer)

        Else
            SizingHandles.SetVisible(False)
        End If
        If ShowCaption Then
            inViewer.DrawTextAlongLine(inPaper, Caption, myTextProps, myTempLine)
        End If

        ' Pattern points are generated from the current line on every draw rather than stored.
        If myPointPattern.Alive Then
            myTempPts = myPointPattern.GeneratePoints(myLin)
            myTempPts.Draw2D(inPaper, inViewer)
        End If

        ' Stores the midpoint as the entity's centre; for example, (0,0)-(4,2) gives (2,1). It is
        ' refreshed only here, so it reflects the line as last drawn.
        Dim myTempLine00 = myLin
        myX0 = (myTempLine00.Pt1.X + myTempLine00.Pt2.X) / 2
        myY0 = (myTempLine00.Pt1.Y + myTempLine00.Pt2.Y) / 2

        Return Nothing

    End Function

    ''' <summary>
    ''' Fills the property grid with type and ID rows, a layer row only when DisplayTag is set, a
    ''' blank separator row, and then the endpoint, length and angle rows.
    ''' </summary>
    Public Overrides Function UpdateEditorGrid() As FunctionResponse
        Dim myEditor As CSINAControls.ZENLELIXGridEditor
        Dim myAngle As Double

        myEditor = PropertyGrid

        InitializePropGrid(myEditor)
        Dim myRow As Integer = 0

        AddRowToPropGrid(myEditor, myRow, "Object Type", "Line", False, False, 0, True)
        AddRowToPropGrid(myEditor, myRow, "ID Name", IDName, False, False, 0, True)
        If DisplayTag <> "" Then
            AddRowToPropGrid(myEditor, myRow, "Display Layer", DisplayTag, True, False, 0, True)
        End If
        AddRowToPropGrid(myEditor, myRow, "", "", False, False, 0, True)

        AddRowToPropGrid(myEditor, myRow, "X1",
                         FormatProp(myLin.Pt1.X, DataTypes.Length, False, False), True, False, 0, True)
        AddRowToPropGrid(myEditor, myRow, "Y1",
                         FormatProp(myLin.Pt1.Y, DataTypes.Length, False, False), True, False, 0, True)
        AddRowToPropGrid(myEditor, myRow, "X2",
                         FormatProp(myLin.Pt2.X, DataTypes.Length, False, False), True, False, 0, True)
        AddRowToPropGrid(myEditor, myRow, "Y2",
                         FormatProp(myLin.Pt2.Y, DataTypes.Length, False, False), True, False, 0, True)

        myAngle = myLin.AngleDeg()
        ' Angles above 180 are shown as negative, so 270 appears as -90 while 180 stays 180.
        If myAngle > 180 Then
            myAngle = myAngle - 360
        End If

        AddRowToPropGrid(myEditor, myRow, "Length",
                         FormatProp(myLin.Length, DataTypes.Length, False, False), True, False, 0, True)
        AddRowToPropGrid(myEditor, myRow, "Angle",
                         FormatProp(myAngle, DataTypes.Length, False, False), True, False, 0, True)

        Return Nothing
    End Function

    Public Overrides Function GetLines() As sLines2D
        Return myLines
    End Function

    ''' <summary>
    ''' Starts from a default line and lets CloneObject fill it from this entity.
    ''' </summary>
    Public Overrides Function Clone() As cBaseObject
        Dim NewLine As cBaseObject = New cGrEntLine

        CloneObject(Me, NewLine)
        Return NewLine
    End Function

    ''' <summary>
    ''' Writes the caption and both endpoints. LevelID, ZOrder and DispTag follow only when they are
    ''' non-empty or non-zero, then the point pattern only when it is alive, then the draw
    ''' properties. No value is returned, so the result is False.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As SelteVo.cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteAttributeLine("Pt1", inTabs + 1, "X", myLin.Pt1.X.ToString, "Y", myLin.Pt1.Y.ToString)
            .WriteAttributeLine("Pt2", inTabs + 1, "X", myLin.Pt2.X.ToString, "Y", myLin.Pt2.Y.ToString)

            If LevelID <> "" Then
                .WriteValueLine("LevelID", LevelID, inTabs + 1)
            End If
            If ZOrder <> 0 Then
                .WriteValueLine("ZOrder", CDbl(ZOrder), inTabs + 1)
            End If
            If DisplayTag <> "" Then
                .WriteValueLine("DispTag", DisplayTag, inTabs + 1)
            End If
            'PointPattern
            If myPointPattern.Alive Then
                myPointPattern.WriteToXML(inFile, inTabs + 1, "PointPattern")
            End If

            MyBase.DrawProperties.WriteToXML(inFile, inTabs + 1)

            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

    Public Overridable Sub AssignPointScale(ByVal inScale As Double)
        myPointPattern.DiaScale = inScale
    End Sub
    ''' <summary>
    ''' Generates points along the current line whether or not the pattern is alive.
    ''' </summary>
    Public Overridable Function GetPointsFromPointPattern() As sPoints2D
        Return myPointPattern.GeneratePoints(myLin)
    End Function
    ''' <summary>
    ''' The setter replaces the pattern without calling AssignLine; the new pattern receives the
    ''' line the next time myLin is assigned.
    ''' </summary>
    Public Overridable Property PointPattern() As sPointPatternPolyline Implements IPointPattern.PointPattern
        Get
            Return myPointPattern
        End Get
        Set(ByVal value As sPointPatternPolyline)
            myPointPattern = value
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base property to satisfy IPointPattern; reads and writes pass straight to the
    ''' base.
    ''' </summary>
    Public Overridable Shadows Property DrawProperties() As sDrawProperties Implements IPointPattern.DrawProperties
        Get
            Return MyBase.DrawProperties
        End Get
        Set(ByVal value As sDrawProperties)
            MyBase.DrawProperties = value
        End Set
    End Property

    Public Overridable Shadows Property Alive() As Boolean Implements IPointPattern.Alive
        Get
            Return MyBase.Alive
        End Get
        Set(ByVal value As Boolean)
            MyBase.Alive = value
        End Set
    End Property

    ''' <summary>
    ''' Both InsertPoint and RemovePoint change nothing and return False.
    ''' </summary>
    Public Overridable Function InsertPoint(ByVal inPt As sPoint2D) As Boolean Implements IPointPattern.InsertPoint
        Return Nothing
    End Function

    Public Overridable Function RemovePoint(ByVal inPt As sPoint2D) As Boolean Implements IPointPattern.RemovePoint
        Return Nothing
    End Function

End Class

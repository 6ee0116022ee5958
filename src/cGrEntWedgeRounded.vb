' Draws a bar of length myLx whose ends have heights myLy1 on the left and myLy2 on the right.
' Each end is either rounded as half an ellipse over a depth of myLx1 or myLx2, or left straight
' when that depth is not positive. A hidden rectangle, as wide as the length and as tall as the
' taller end, holds the position and size and supplies the handles used for selection and
' resizing. GenerateMesh rebuilds the outline from the rectangle's width and centre and passes it
' to the base class, and it runs after each resize or drag.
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

Public Class cGrEntWedgeRounded : Inherits cGraphicEntity
    Private myRect As cGrEntRectangle

    ''' <summary>
    ''' Overall length; GenerateMesh refreshes it from the rectangle's width, while the end heights
    ''' keep their own values.
    ''' </summary>
    Private myLx As Double
    Private myLy1 As Double
    Private myLy2 As Double
    ''' <summary>
    ''' Depth of the rounding at the left and right ends; zero or less gives a square end.
    ''' </summary>
    Private myLx1 As Double
    Private myLx2 As Double
    Private myShowRect As Boolean

    Public Sub New()
        Initialize()
        myRect = New cGrEntRectangle(myLx, (System.Math.Max(myLy1, myLy2)))
    End Sub

    Public Sub New(ByVal inX0 As Double, _
                   ByVal inY0 As Double, _
                   ByVal inLx As Double, _
                   ByVal inLy1 As Double, _
                   ByVal inLy2 As Double, _
                   ByVal inR1 As Double, _
                   ByVal inR2 As Double)

        Initialize()

        myX0 = inX0
        myY0 = inY0
        myLx = inLx
        myLy1 = inLy1
        myLy2 = inLy2
        myLx1 = inR1
        myLx2 = inR2
        ' The rectangle is as tall as the taller end; for example, Lx = 10, Ly1 = 4 and Ly2 = 2
        ' give a 10 by 4 rectangle.
        myRect = New cGrEntRectangle(myLx, (System.Math.Max(myLy1, myLy2)))

        GenerateMesh()

    End Sub

    Private Sub Initialize()
        ClassCode = "RoundedWedge"
        ClassName = "GrEntWedgeRounded"
        XMLTag = "WedgeRounded"
        IDName = GenerateUniqueObjectID(Me)
    End Sub

    ''' <summary>
    ''' Builds the outline as a GDI+ path in coordinates multiplied by Tol.GDIShapeFactor, the same
    ''' factor passed to sPolygon2D. Consecutive arcs and lines in one path figure are joined by
    ''' straight segments, and these form the top and bottom edges.
    ''' </summary>
    Private Sub GenerateMesh()
        Dim myStartAngle As Double, myArcAngle As Double
        Dim myGraphPath As System.Drawing.Drawing2D.GraphicsPath

        Dim myZoomFactor As Double

        Dim myPts(0) As sPoint2D

        myGraphPath = New System.Drawing.Drawing2D.GraphicsPath

        myZoomFactor = Tol.GDIShapeFactor

        ' The shape is built about the origin; the centre is then taken from the rectangle and the
        ' polygon is moved there.
        myX0 = 0
        myY0 = 0

        myLx = myRect.Width

        Dim myTempX As Double = myZoomFactor * (myX0 - myLx / 2)
        Dim myTempY As Double = myZoomFactor * (myY0 - myLy1 / 2)
        Dim myTempH As Double = myZoomFactor * myLy1
        Dim myTempW As Double, mtL1 As Double = myLx1, mtL2 As Double = myLx2

        ' Left end: the left half (90 to 270 degrees) of an ellipse 2*Lx1 wide and Ly1 tall whose
        ' box starts at the left edge, or otherwise a straight edge of height Ly1 at x = -Lx/2.
        ' For Lx = 10, Ly1 = 4 and Lx1 = 1, the ellipse centre is at (-4, 0) and the end reaches x
        ' = -5.
        If mtL1 > 0 Then
            myStartAngle = 90
            myArcAngle = 180
            myTempW = myZoomFactor * 2 * mtL1
            myGraphPath.AddArc(CSng(myTempX), CSng(myTempY), CSng(myTempW), _
                               CSng(myTempH), CSng(myStartAngle), CSng(myArcAngle))
        Else
            myGraphPath.AddLine(CSng(myTempX), CSng(myTempY + myTempH), _
                                CSng(myTempX), CSng(myTempY))
        End If

        myTempH = myZoomFactor * myLy2
        ' The right end mirrors the left: the box ends at the right edge and the arc sweeps the
        ' right half, from 270 through 180 degrees. A square end runs in the opposite direction to
        ' the left one, so the outline continues around the shape.
        If mtL2 > 0 Then
            myTempX = myZoomFactor * (myX0 + 0.5 * myLx - 2 * mtL2)
            myTempY = myZoomFactor * (myY0 - 0.5 * myLy2)
            myStartAngle = 270
            myArcAngle = 180
            myTempW = myZoomFactor * 2 * mtL2
            myGraphPath.AddArc(CSng(myTempX), CSng(myTempY), CSng(myTempW), _
                               CSng(myTempH), CSng(myStartAngle), CSng(myArcAngle))
        Else
            myTempX = myZoomFactor * (myX0 + myLx / 2)
            myTempY = myZoomFactor * (myY0 - myLy2 / 2)
            myGraphPath.AddLine(CSng(myTempX), CSng(myTempY), _
               CSng(myTempX), CSng(myTempY + myTempH))

        End If

        myX0 = myRect.X0
        myY0 = myRect.Y0
        Dim myPoly As New sPolygon2D(myGraphPath, myZoomFactor)

        myPoly.Move(myX0, myY0)

        InitializeMesh()
        AddToPolygons(myPoly)
    End Sub

    Public Overrides Sub RotateZ(ByVal Angle As Double)
        myRect.RotateZ(Angle)
        MyBase.RotateZ(Angle)
    End Sub

    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        myRect.Scale(Sx, Sy, Sz)
        MyBase.Scale(Sx, Sy, Sz)
    End Sub

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        myRect.Move(Dx, Dy, Dz)
        MyBase.Move(Dx, Dy, Dz)
    End Sub

    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        myRect.RotateZLocal(Angle)
        MyBase.RotateZLocal(Angle)
    End Sub

    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        myRect.SizeByRefLine(inX1, inY1, inX2, inY2, True)
        GenerateMesh()
        myShowRect = True
    End Sub

    ''' <summary>
    ''' Clears the rectangle's selection, then tries its visible handles. A handle hit or a base hit
    ''' on the outline selects the wedge; otherwise the result is False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        myRect.Selected = False
        If myRect.SizingHandles(0).Visible Then
            myRect.SizingHandles.SelectAtPoint(inX, inY)
        End If

        If Not (myRect.SizingHandles.SelectedHandle Is Nothing) Then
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

    ''' <summary>
    ''' The rectangle processes the drag, any selected handle is pinned to the raw cursor, and the
    ''' outline is rebuilt from the updated rectangle.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim keepSides = False
        myRect.OnMouseMove(inArgs, inDrawMode)

        For item As Integer = 0 To myRect.SizingHandles.Count - 1
            If myRect.SizingHandles.Handles(item).Selected Then
                myRect.SizingHandles.Handles(item).SetPosition(inArgs.X, inArgs.Y)
                keepSides = True
            End If
        Next

        GenerateMesh()

    End Sub

    ''' <summary>
    ''' The rectangle mirrors the wedge's selection and is drawn only while the wedge is selected.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        MyBase.Draw2D(inPaper, inViewer)
        myRect.Selected = Selected
        If Selected Then
            myRect.Draw2D(inPaper, inViewer)
        End If
    End Function

    Public Overrides Function Clone() As cBaseObject
        Dim NewObject As cBaseObject = New cGrEntWedgeRounded

        CloneObject(Me, NewObject)
        Return NewObject
    End Function

    ''' <summary>
    ''' Writes the five dimensions, with the end depths under Lx1 and Lx2, then ZOrder when it is
    ''' non-zero. The position goes out through TransformsGlobal after myTransGlobal's offsets are
    ''' set to the centre.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        myTransGlobal.Dx = myX0
        myTransGlobal.Dy = myY0
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)

            .WriteValueLine("Lx", myLx, inTabs + 1)
            .WriteValueLine("Ly1", myLy1, inTabs + 1)
            .WriteValueLine("Ly2", myLy2, inTabs + 1)
            .WriteValueLine("Lx1", myLx1, inTabs + 1)
            .WriteValueLine("Lx2", myLx2, inTabs + 1)

            If ZOrder <> 0 Then
                .WriteValueLine("ZOrder", CDbl(ZOrder), inTabs + 1)
            End If

            DrawProperties.WriteToXML(inFile, inTabs + 1)
            TransformsGlobal.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
End Class

' Draws a trapezoid whose size and placement are held by a hidden rectangle entity. The
' rectangle's width is the bottom edge and its height is the height, while myXL and myXR set how
' far the top corners sit inward, as fractions of the bottom width. GenerateMesh turns the
' rectangle into the polygon that the base class draws and hit-tests, so changes made through the
' rectangle must be followed by GenerateMesh. While the trapezoid is selected, the rectangle and
' its handles are drawn over it.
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

Partial Public Class cGrEntTrapezoid : Inherits cGraphicEntity
    'Capped with rectangle, but defined as Trapezoid  
    'Width Bottom, Width Top, Height
    Private myShowRect As Boolean

    Private myRect As cGrEntRectangle 'Rectangle I will use to show selected
    Private myXL As Double, myXR As Double          'Left and Right offset from the middle     
    '                                            relative percentage (fillets)

    Public Sub New()
        ' The rectangle must exist before Initialize runs, because Initialize sets its draw
        ' properties.
        myRect = New cGrEntRectangle(0, 0)
        Initialize()
    End Sub

    ''' <summary>
    ''' Turns the top width into equal side insets. For bottom 10, top 6 and height 4: myXL =
    ''' (10-6)/2 = 2, then 2/10 = 0.2, and myXR = 0.2, which puts the top corners at x = -3 and 3
    ''' about the centre.
    ''' </summary>
    Public Sub New(ByVal inWBot As Double, ByVal inWTop As Double, ByVal inH As Double)
        myRect = New cGrEntRectangle(inWBot, inH)
        Initialize()
        myXL = (inWBot - inWTop) / 2
        myXL = myXL / inWBot
        myXR = myXL
        GenerateMesh()
    End Sub

    Private Sub Initialize()
        ClassCode = "Trapezoid"
        ClassName = "GrEntTrapezoid"
        XMLTag = "Trapezoid"
        IDName = GenerateUniqueObjectID(Me)
        myRect.SelectedDrawProps = New sDrawProperties(Color.Green, 1, Color.Gray, True, False)
        myRect.DrawProperties = New sDrawProperties(Color.Blue, 1, Color.Gray, False, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the trapezoid polygon from the rectangle: the bottom is the rectangle's width, the
    ''' top is inset by myXL and myXR (fractions of the bottom width) from the left and right. It
    ''' is built about the origin, turned by the rectangle's local angle and moved to its centre.
    ''' </summary>
    Private Sub GenerateMesh()
        Dim W As Double = myRect.Width
        Dim H As Double = myRect.Height
        ' Elements 1 to 5 are used and element 0 keeps its default value; element 5 repeats
        ' element 1 to close the outline.
        Dim aPts(5) As sPoint2D
        aPts(1) = New sPoint2D(-W / 2, -H / 2)
        aPts(2) = New sPoint2D(W / 2, -H / 2)
        aPts(3) = New sPoint2D(W / 2 - myXR * W, H / 2)
        aPts(4) = New sPoint2D(-W / 2 + myXL * W, H / 2)
        aPts(5) = aPts(1)
        Dim MyPoly As New sPolygon2D(aPts)
        MyPoly.Rotate(myRect.TransformsLocal.Rz)
        MyPoly.Move(myRect.X0, myRect.Y0)
        Call Me.InitializeMesh()
        Call Me.AddToPolygons(MyPoly)
    End Sub

    ''' <summary>
    ''' Rotation is applied to both the rectangle and the base mesh, so the mesh is not rebuilt for
    ''' it; Move and RotateZLocal below follow the same pattern.
    ''' </summary>
    Public Overrides Sub RotateZ(ByVal Angle As Double)
        myRect.RotateZ(Angle)
        MyBase.RotateZ(Angle)
    End Sub

    ''' <summary>
    ''' Only the rectangle is scaled; the mesh is then rebuilt from it rather than scaled by the
    ''' base.
    ''' </summary>
    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        myRect.Scale(Sx, Sy, Sz)
        GenerateMesh()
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
    ''' Rectangle handles are tried first, and only while visible; a selected handle selects the
    ''' trapezoid. Otherwise the base hit test on the polygon decides, and a miss returns False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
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
    ''' The rectangle processes the drag first. Any selected handle is then placed at the raw cursor
    ''' position, and the mesh is rebuilt so it follows the rectangle.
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

    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' The rectangle's centre is copied into myX0 and myY0 on every draw.
        myX0 = myRect.X0
        myY0 = myRect.Y0
        MyBase.Draw2D(inPaper, inViewer)
        If Selected Then
            myRect.Selected = True
            myRect.Draw2D(inPaper, inViewer)
        Else
            myRect.Selected = False
        End If
    End Function

    Public Overrides Function Clone() As cBaseObject
        Dim NewObject As cBaseObject = New cGrEntTrapezoid

        CloneObject(Me, NewObject)
        Return NewObject
    End Function

    ''' <summary>
    ''' The position is saved by setting myTransGlobal's offsets to the centre before
    ''' TransformsGlobal is written. The top width is derived back from the fractions: 10 * (1 -
    ''' (0.2 + 0.2)) = 6 for the example above. No value is returned, so the result is False.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim myWTop As Double
        myTransGlobal.Dx = myX0
        myTransGlobal.Dy = myY0
        myWTop = myRect.Width * (1 - (myXR + myXL))
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteValueLine("WidthBot", myRect.Width, inTabs + 1)
            .WriteValueLine("WidthTop", myWTop, inTabs + 1)
            .WriteValueLine("Height", myRect.Height, inTabs + 1)
            If ZOrder <> 0 Then
                .WriteValueLine("ZOrder", CDbl(ZOrder), inTabs + 1)
            End If
            If DisplayTag <> "" Then
                .WriteValueLine("DispTag", DisplayTag, inTabs + 1)
            End If

            DrawProperties.WriteToXML(inFile, inTabs + 1)
            TransformsGlobal.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

End Class

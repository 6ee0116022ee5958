' Extends the line entity into a double line: the inherited line acts as a centre line, and myLins
' holds two parallel lines offset from it by a left width and a right width. GenerateMesh rebuilds
' those offsets from the centre line after edits made through the base, such as dragging or
' sizing. Rotate, scale and move instead transform the offsets directly, alongside the centre
' line. The centre line is drawn only while the entity is selected or right after sizing.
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

Partial Public Class cGrEntLineDouble : Inherits cGrEntLine

    Private myWLeft As Double, myWRight As Double
    Private myLins As sLines2D

    ''' <summary>
    ''' One-shot flag: SizeByRefLine and the property set it, and Draw2D clears it after drawing the
    ''' centre line once.
    ''' </summary>
    Private myShowCL As Boolean

    Public Sub New()
        Initialize()
    End Sub

    Public Sub New(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal inWidL As Double, ByVal inWidR As Double)
        MyBase.New(X1, Y1, X2, Y2)
        myWLeft = inWidL
        myWRight = inWidR
        Initialize()
        GenerateMesh()
    End Sub


    Public Property ShowCenterLine As Boolean
        Get
            Return myShowCL
        End Get
        Set(ByVal value As Boolean)
            myShowCL = value
        End Set
    End Property

    Private Function GenerateMesh() As Boolean
        With myLins
            .Lines(1) = myLin.GetOffsetLine(-myWLeft)
            .Lines(2) = myLin.GetOffsetLine(myWRight)
        End With
    End Function

    Public Overrides Sub RotateZ(ByVal Angle As Double)
        MyBase.RotateZ(Angle)
        Dim Cs As Double
        Dim Sn As Double
        Cs = Cos(DegToRadDouble(Angle))
        Sn = Sin(DegToRadDouble(Angle))
        myLins.Rotate(Cs, Sn)
    End Sub

    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        MyBase.Scale(Sx, Sy, Sz)
        myLins.Scale(Sx, Sy)
    End Sub

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        MyBase.Move(Dx, Dy, Dz)
        myLins.Move(Dx, Dy)
    End Sub

    ''' <summary>
    ''' Rotates the side lines about (myX0, myY0) by moving that point to the origin, rotating, and
    ''' moving back. That centre is the midpoint recorded by the base Draw2D.
    ''' </summary>
    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        Dim Cs As Double
        Dim Sn As Double
        MyBase.RotateZLocal(Angle)
        myLins.Move(-myX0, -myY0)
        Cs = Cos(DegToRadDouble(Angle))
        Sn = Sin(DegToRadDouble(Angle))
        myLins.Rotate(Cs, Sn)
        myLins.Move(myX0, myY0)
    End Sub

    ''' <summary>
    ''' The centre line is hit-tested only while it is shown. The side lines are tried in order, and
    ''' the loop stops at the first hit. With no hit the function ends without a return, which gives
    ''' False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim SelectLines As Boolean, SelectCL As Boolean
        If SizingHandles(0).Visible Then
            SizingHandles.SelectAtPoint(inX, inY)
        End If
        If SizingHandles(0).Selected Or SizingHandles(1).Selected Then
            Selected = True
            Return True
        End If
        If myShowCL Then SelectCL = myLin.SelectAtPoint(inX, inY)
        For i As Integer = 1 To myLins.Count
            SelectLines = myLins(i).SelectAtPoint(inX, inY)
            If SelectLines Then Exit For
        Next

        If SelectCL Or SelectLines Then
            Selected = True
            Return True
        End If

    End Function

    ''' <summary>
    ''' The base moves the centre line; the side lines are then rebuilt so they follow it.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        MyBase.OnMouseMove(inArgs, inDrawMode)
        GenerateMesh()
    End Sub

    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        MyBase.SizeByRefLine(inX1, inY1, inX2, inY2, True)
        GenerateMesh()
        myShowCL = True
    End Sub

    ''' <summary>
    ''' Side lines use the selected draw properties while the entity is selected and the normal ones
    ''' otherwise.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        If myShowCL Or Selected Then
            MyBase.Draw2D(inPaper, inViewer)
            myShowCL = False
        End If
        If Selected Then
            myLins.SetDrawProps(SelectedDrawProps)
        Else
            myLins.SetDrawProps(DrawProperties)
        End If
        myLins.Draw2D(inPaper, inViewer)
    End Function

End Class

''' <summary>
''' Grid of lines filling a rectangle. myRect holds the frame geometry and the sizing handles,
''' and the grid lines are regenerated from it.
''' </summary>
Public Class cGrEntRectangleGrid
    Inherits cGraphicEntity
    Private myShowRect As Boolean
    Private mySx As Double
    Private mySy As Double
    Private myRect As cGrEntRectangle

    '******************************** New
    Public Sub New()
        ' Zero size and zero spacing, and no mesh is built until GenerateMesh runs.
        myRect = New cGrEntRectangle(0, 0)
        Call Initialize()
    End Sub
    '******************************** New
    Public Sub New(ByVal inX0 As Double, ByVal inY0 As Double, ByVal inW As Double, ByVal inH As Double, ByVal inSx As Double, ByVal inSy As Double)

        myRect = New cGrEntRectangle(inX0, inY0, inW, inH)
        mySx = inSx
        mySy = inSy

        Call Initialize()
        Call GenerateMesh()

    End Sub


    '******************************** Initialize
    Private Sub Initialize()
        'Initialize all basic properties and define
        ' Variables and Data Elements

        ClassCode = "Grid"                          ' String representing name of Class Code
        ClassName = "GrEntRectangleGrid"            ' String representing name this class type
        IDName = cApp.GenerateUniqueObjectID(Me)    ' String representing instance of this object

        ' Styles are set on the frame, so myRect must exist before Initialize runs.
        myRect.SelectedDrawProps = New sDrawProperties(Color.Blue, 1, Color.FromArgb(20, 50, 200, 200), True, True)
        myRect.DrawProperties = New sDrawProperties(Color.Blue, 1, Color.Gray, False, False)

    End Sub

    '******************************** GenerateMesh
    Private Sub GenerateMesh()
        Dim Lns As sLines2D
        Dim W As Double
        Dim H As Double
        Dim X0 As Double
        Dim Y0 As Double

        W = myRect.Width
        H = myRect.Height
        X0 = myRect.X0
        Y0 = myRect.Y0
        ' Create grid lines
        Call Lns.MakeGridLines(W, H, mySx, mySy)
        Call Lns.Move(X0 - 0.5 * W, Y0 - 0.5 * H)
        ' Clears the previous lines so a resize does not stack old grids.
        Call InitializeMesh()
        Call AddToLines(Lns)
    End Sub


    Public Overrides Sub RotateZ(ByVal Angle As Double)
        ' Entity will be rotated from incoming angle. 

        Call myRect.RotateZ(Angle)
        MyBase.RotateZ(Angle)

    End Sub

    '******************************** RotateZLocal
    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        ' Entity will be rotated from incoming angle. 

        Dim Cx As Double = myRect.X0
        Dim Cy As Double = myRect.Y0
        ' Turns both parts about the frame centre.
        Call Move(-Cx, -Cy, 0)
        Call MyRect.RotateZ(Angle)
        MyBase.RotateZ(Angle)
        Call Move(Cx, Cy, 0)

    End Sub

    '******************************** Scale
    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        ' Applies scale changes to entity

        Call myRect.Scale(Sx, Sy, Sz)
        MyBase.Scale(Sx, Sy, Sz)

    End Sub

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        Call myRect.Move(Dx, Dy, Dz)
        ' Entity will be moved by incoming offsets. 
        MyBase.Move(Dx, Dy, Dz)

    End Sub

    '******************************** SizeByRefLine
    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)

        ' LockAspect is not passed on; the rectangle's default is used.
        Call myRect.SizeByRefLine(inX1, inY1, inX2, inY2)

        Call GenerateMesh()

        ' Once sized by a line, the frame is drawn even when the grid is not selected.
        myShowRect = True
    End Sub


    '******************************** SelectAtPoint (Overrides)

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' Determines if selected at target point (inX,inY)

        ' Determine if any sizing handles are selected.
        If myRect.SizingHandles.Item(0).Visible = True Then
            Call myRect.SizingHandles.SelectAtPoint(inX, inY)
        End If

        ' If a handle is selected then entity is selected
        If myRect.SizingHandles.SelectedHandle IsNot Nothing Then
            SelectAtPoint = True
            Selected = True
            Exit Function
        End If

        ' Now check if entity has been selected
        If MyBase.SelectAtPoint(inX, inY) = True Then
            Selected = True
            Return True
        End If

    End Function

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        ' Update based on client mouse movement
        Dim Ctr As Integer
        Dim SizeChange As Boolean

        SizeChange = False

        ' The frame sees the move first. Any selected handle is then dragged to the cursor and
        ' the grid rebuilt.
        Call myRect.OnMouseMove(inArgs, inDrawMode)

        For Ctr = 0 To myRect.SizingHandles.Count - 1
            If myRect.SizingHandles.Item(Ctr).Selected Then
                Call myRect.SizingHandles.Item(Ctr).SetPosition(inArgs.X, inArgs.Y)
                SizeChange = True
            End If
        Next

        If SizeChange Then
            Call GenerateMesh()
        End If

        ' The body moves only when no handle moved, so a resize never also drags the grid.
        If Selected And Not SizeChange Then
            MyBase.OnMouseMove(inArgs, inDrawMode)
        End If

    End Sub


    '****************************** Draw2D(GDI) 
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' Truly is called from cObjectDetail.Draw method
        ' Draw surface
        MyBase.Draw2D(inPaper, inViewer)

        ' Set selected status
        myRect.Selected = Selected

        ' ********** Now draw 
        If myShowRect Or Selected Then
            ' Selection is copied to the frame just before this, so its handles and size label
            ' appear only while the grid is selected.
            Call myRect.Draw2D(inPaper, inViewer)

        End If

    End Function


End Class

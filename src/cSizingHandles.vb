Option Compare Text

''' <summary>
''' One sizing handle of a graphic object: a small square, rectangle or circle at (X0, Y0) that
''' the user drags to resize. Size is in drawing units (cApp.SizingHandleSize is set by the viewer
''' to 8 pixels at the current zoom). Direction tells along which axes a drag may move it.
''' </summary>
Public Class cSizingHandle
    Private myX0 As Double
    Private myY0 As Double
    Private mySize As Double
    Private myShape As BasicShapeTypes
    Private myDirection As SizingDirectionTypes
    Private myAngle As Double
    Private mySelected As Boolean
    Private myVisible As Boolean
    Private myDrawProps As sDrawProperties

    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inSize As Double, _
                   ByVal inShape As BasicShapeTypes, ByVal inDirection As SizingDirectionTypes)
        myX0 = inX
        myY0 = inY
        mySize = inSize
        myShape = inShape
        myDirection = inDirection
        myVisible = True
        myDrawProps = New sDrawProperties(Color.Black, 1, Color.Cyan, True)
    End Sub

    Public Property X0() As Double
        Get
            Return myX0
        End Get
        Set(ByVal Value As Double)
            myX0 = Value
        End Set
    End Property

    Public Property Y0() As Double
        Get
            Return myY0
        End Get
        Set(ByVal Value As Double)
            myY0 = Value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return mySelected
        End Get
        Set(ByVal Value As Boolean)
            mySelected = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return myVisible
        End Get
        Set(ByVal Value As Boolean)
            myVisible = Value
        End Set
    End Property

    Public Property DrawProperties() As sDrawProperties
        Get
            Return myDrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            myDrawProps = Value
        End Set
    End Property

    Public Sub SetPosition(ByVal inX As Double, ByVal inY As Double)
        myX0 = inX
        myY0 = inY
    End Sub

    Public Function GetPoint() As sPoint2D
        Return New sPoint2D(myX0, myY0)
    End Function

    ''' <summary>
    ''' Turns the handle's own outline (its position is set by its owner).
    ''' </summary>
    Public Sub RotateZLocal(ByVal inAngle As Double)
        myAngle += inAngle
    End Sub

    ''' <summary>
    ''' Half the handle size around its centre counts as a hit; a hit selects the handle.
    ''' </summary>
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim tHalf As Double = mySize / 2
        If tHalf <= 0 Then tHalf = cApp.SizingHandleSize / 2
        If Math.Abs(inX - myX0) <= tHalf And Math.Abs(inY - myY0) <= tHalf Then
            mySelected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Draws the handle at its position, turned by its local angle; a selected handle is filled
    ''' with the outline colour.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        If Not myVisible Then Return False
        Dim tSize As Double = mySize
        If tSize <= 0 Then tSize = cApp.SizingHandleSize
        Dim tW As Single = inViewer.ProjectedToDeviceW(tSize)
        If tW < 3 Then tW = 3
        Dim tC As PointF = inViewer.ProjectedToDevice(myX0, myY0)
        Dim tRect As New RectangleF(tC.X - tW / 2, tC.Y - tW / 2, tW, tW)
        Dim tPen As Pen = myDrawProps.GetPen
        Dim tBrush As Brush
        If mySelected Then
            tBrush = New SolidBrush(myDrawProps.LineColor)
        Else
            tBrush = myDrawProps.GetBrush
        End If
        Dim tState As Drawing2D.GraphicsState = inPaper.Save()
        inPaper.TranslateTransform(tC.X, tC.Y)
        inPaper.RotateTransform(CSng(myAngle))
        inPaper.TranslateTransform(-tC.X, -tC.Y)
        Select Case myShape
            Case BasicShapeTypes.Circle, BasicShapeTypes.Ellipse
                inPaper.FillEllipse(tBrush, tRect)
                inPaper.DrawEllipse(tPen, tRect.X, tRect.Y, tRect.Width, tRect.Height)
            Case BasicShapeTypes.Diamond
                Dim tPts() As PointF = {New PointF(tC.X, tRect.Top), New PointF(tRect.Right, tC.Y), _
                                        New PointF(tC.X, tRect.Bottom), New PointF(tRect.Left, tC.Y)}
                inPaper.FillPolygon(tBrush, tPts)
                inPaper.DrawPolygon(tPen, tPts)
            Case Else
                inPaper.FillRectangle(tBrush, tRect)
                inPaper.DrawRectangle(tPen, tRect.X, tRect.Y, tRect.Width, tRect.Height)
        End Select
        inPaper.Restore(tState)
        tPen.Dispose()
        tBrush.Dispose()
        Return True
    End Function
End Class

''' <summary>
''' The sizing handles of one graphic object, indexed from 0 in the order they were added.
''' </summary>
Public Class cSizingHandles
    Private myHandles(-1) As cSizingHandle

    Public Function AddNew(ByVal inX As Double, ByVal inY As Double, ByVal inSize As Double, _
                           Optional ByVal inShape As BasicShapeTypes = BasicShapeTypes.Rectangle, _
                           Optional ByVal inDirection As SizingDirectionTypes = SizingDirectionTypes.All) As cSizingHandle
        Dim tH As New cSizingHandle(inX, inY, inSize, inShape, inDirection)
        ReDim Preserve myHandles(myHandles.Length)
        myHandles(myHandles.Length - 1) = tH
        Return tH
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As cSizingHandle
        Get
            Return myHandles(Index)
        End Get
    End Property

    Public ReadOnly Property [Handles](ByVal Index As Integer) As cSizingHandle
        Get
            Return myHandles(Index)
        End Get
    End Property

    Public Function Count() As Integer
        Return myHandles.Length
    End Function

    Public Sub Clear()
        ReDim myHandles(-1)
    End Sub

    Public Sub SetVisible(ByVal inVisible As Boolean)
        For Each tH As cSizingHandle In myHandles
            tH.Visible = inVisible
        Next
    End Sub

    Public Function IsAnyVisible() As Boolean
        For Each tH As cSizingHandle In myHandles
            If tH.Visible Then Return True
        Next
        Return False
    End Function

    Public Function IsAnySelected() As Boolean
        Return Me.SelectedIndex >= 0
    End Function

    ''' <summary>
    ''' Index of the first selected handle, or -1 when none is selected.
    ''' </summary>
    Public Function SelectedIndex() As Integer
        For i As Integer = 0 To myHandles.Length - 1
            If myHandles(i).Selected Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The first selected handle, or Nothing.
    ''' </summary>
    Public Function SelectedHandle() As cSizingHandle
        Dim tI As Integer = Me.SelectedIndex
        If tI >= 0 Then Return myHandles(tI)
        Return Nothing
    End Function

    Public Sub DeselectAll()
        For Each tH As cSizingHandle In myHandles
            tH.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Selects the first visible handle at the point and deselects all others.
    ''' </summary>
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim tFound As Boolean = False
        Call Me.DeselectAll()
        For Each tH As cSizingHandle In myHandles
            If tH.Visible Then
                If tH.SelectAtPoint(inX, inY) Then
                    tFound = True
                    Exit For
                End If
            End If
        Next
        Return tFound
    End Function

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        For Each tH As cSizingHandle In myHandles
            Call tH.Draw2D(inPaper, inViewer)
        Next
        Return True
    End Function
End Class

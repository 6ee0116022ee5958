Option Compare Text

''' <summary>
''' Background grid of a viewer: lines every DivX and DivY over the area last given to Define, with
''' every NDivX-th (NDivY-th) line drawn darker. Grid snapping rounds to DivX and DivY.
''' </summary>
Public Class cPaperGrid

    Private myDivX As Double = 0.5
    Private myDivY As Double = 0.5
    Private myNDivX As Integer = 2
    Private myNDivY As Integer = 2
    Private myX1 As Double
    Private myY1 As Double
    Private myX2 As Double
    Private myY2 As Double
    Private myMinorProps As New sDrawProperties(Color.FromArgb(235, 235, 235), 1)
    Private myMajorProps As New sDrawProperties(Color.LightGray, 1)

    Public Property DivX() As Double
        Get
            Return myDivX
        End Get
        Set(ByVal Value As Double)
            myDivX = Value
        End Set
    End Property

    Public Property DivY() As Double
        Get
            Return myDivY
        End Get
        Set(ByVal Value As Double)
            myDivY = Value
        End Set
    End Property

    Public Property NDivX() As Integer
        Get
            Return myNDivX
        End Get
        Set(ByVal Value As Integer)
            myNDivX = Value
        End Set
    End Property

    Public Property NDivY() As Integer
        Get
            Return myNDivY
        End Get
        Set(ByVal Value As Integer)
            myNDivY = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the area the grid covers (any two opposite corners).
    ''' </summary>
    Public Sub Define(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)
        myX1 = Math.Min(inX1, inX2)
        myY1 = Math.Min(inY1, inY2)
        myX2 = Math.Max(inX1, inX2)
        myY2 = Math.Max(inY1, inY2)
    End Sub

    ''' <summary>
    ''' Lines closer than 4 pixels are left out (the minor ones first), so a zoomed-out view does
    ''' not turn grey.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tN As Integer
        Dim tStep As Double
        Dim tMajor As Boolean
        Dim tProps As sDrawProperties

        If myDivX <= 0 Or myDivY <= 0 Then Return False

        ' Vertical lines
        tN = Math.Max(1, myNDivX)
        tStep = myDivX
        If inViewer.ProjectedToDeviceW(tStep) < 4 Then tStep = myDivX * tN
        If inViewer.ProjectedToDeviceW(tStep) >= 4 Then
            For k As Long = CLng(Math.Ceiling(myX1 / tStep)) To CLng(Math.Floor(myX2 / tStep))
                tMajor = (tStep > myDivX) OrElse (k Mod tN = 0)
                If tMajor Then tProps = myMajorProps Else tProps = myMinorProps
                inViewer.DrawLine(inPaper, tProps, k * tStep, myY1, k * tStep, myY2)
            Next
        End If

        ' Horizontal lines
        tN = Math.Max(1, myNDivY)
        tStep = myDivY
        If inViewer.ProjectedToDeviceH(tStep) < 4 Then tStep = myDivY * tN
        If inViewer.ProjectedToDeviceH(tStep) >= 4 Then
            For k As Long = CLng(Math.Ceiling(myY1 / tStep)) To CLng(Math.Floor(myY2 / tStep))
                tMajor = (tStep > myDivY) OrElse (k Mod tN = 0)
                If tMajor Then tProps = myMajorProps Else tProps = myMinorProps
                inViewer.DrawLine(inPaper, tProps, myX1, k * tStep, myX2, k * tStep)
            Next
        End If

        Return True
    End Function

End Class

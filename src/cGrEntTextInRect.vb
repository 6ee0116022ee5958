Option Compare Text

''' <summary>
''' A text entity holding one sTextBox; it is also the in-place text editor of tables and callouts.
''' Setting Caption changes the text and raises TextChanged, which is how an edit made in the
''' viewer's text box reaches the owner. While selected the frame around the text is shown and, when
''' Editable, the viewer is armed to edit the text on a double click or Enter. ShowTextBox hides the
''' text while the viewer's editor stands over it.
''' </summary>
Public Class cGrEntTextInRect
    Inherits cGraphicEntity

    Public Event TextChanged(ByVal Source As cGraphicEntity, ByVal outText As String)

    Private myTB As sTextBox
    Private myShowTextBox As Boolean = True
    Private myRotatable As Boolean = True

    Public Sub New()
        Me.New(New sTextBox("Text"))
    End Sub

    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inText As String)
        Me.New(New sTextBox(inText, New sPoint2D(inX, inY)))
    End Sub

    ''' <summary>
    ''' Text at inX, inY in a box inW by inH; the text keeps its own size.
    ''' </summary>
    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inW As Double, ByVal inH As Double, ByVal inText As String)
        Me.New(inX, inY, inText)
        myTB.Rectangle = New sRectangle2D(inX, inY, inW, inH)
    End Sub

    Public Sub New(ByVal inTB As sTextBox)
        MyBase.New()
        ClassCode = "Text"
        ClassName = "GrEntTextInRect"
        XMLTag = "TextInRectangle"
        Call Initialize()
        myTB = inTB
        myEditable = True
    End Sub

#Region " Properties "

    Public Property TextBox() As sTextBox
        Get
            Return myTB
        End Get
        Set(ByVal Value As sTextBox)
            myTB = Value
        End Set
    End Property

    ''' <summary>
    ''' The text; setting a different text raises TextChanged.
    ''' </summary>
    Public Overrides Property Caption() As String
        Get
            Return myTB.Text
        End Get
        Set(ByVal Value As String)
            If Value = myTB.Text Then Exit Property
            myTB.Text = Value
            RaiseEvent TextChanged(Me, Value)
        End Set
    End Property

    Public Overrides Property TextProperties() As sTextProperties
        Get
            Return myTB.TextProps
        End Get
        Set(ByVal Value As sTextProperties)
            myTB.TextProps = Value
        End Set
    End Property

    Public Property ShowTextBox() As Boolean
        Get
            Return myShowTextBox
        End Get
        Set(ByVal Value As Boolean)
            myShowTextBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether rotations turn the text.
    ''' </summary>
    Public Property Rotatable() As Boolean
        Get
            Return myRotatable
        End Get
        Set(ByVal Value As Boolean)
            myRotatable = Value
        End Set
    End Property

    ''' <summary>
    ''' Angle of the text in degrees, counter-clockwise.
    ''' </summary>
    Public Property Angle() As Double
        Get
            Return myTB.Angle
        End Get
        Set(ByVal Value As Double)
            myTB.Angle = Value
        End Set
    End Property

    ''' <summary>
    ''' The point the text is placed at.
    ''' </summary>
    Public Property Location() As sPoint2D
        Get
            Return myTB.RefPoint
        End Get
        Set(ByVal Value As sPoint2D)
            myTB.RefPoint = Value
        End Set
    End Property

#End Region

#Region " Drawing and selection "

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tTB As sTextBox
        If myShowTextBox Then
            If Me.Ghost Then
                tTB = myTB
                tTB.TextProps.Color = Color.LightGray
                tTB.Draw2D(inPaper, inViewer)
            Else
                ' A selected text shows even where its properties hide it, as its frame does (a
                ' two-dot callout hides its own text while selected and draws it by this one).
                tTB = myTB
                If Me.Selected Then tTB.TextProps.Visible = True
                tTB.Draw2D(inPaper, inViewer)
            End If
        End If
        If Me.Selected Then
            Call DrawFrame(inPaper, inViewer)
            If Me.Editable Then inViewer.EditTextBox(myTB, Me)
        End If
        Return True
    End Function

    ''' <summary>
    ''' The frame around the text, turned with it about its reference point.
    ''' </summary>
    Private Sub DrawFrame(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI)
        Dim tR As sRectangle2D = myTB.GetTextRectangle
        Dim tProps As New sDrawProperties(Color.Blue, 1)
        tProps.LineStyle = Drawing2D.DashStyle.Dash
        Dim tCos As Double = Math.Cos(myTB.Angle * Math.PI / 180)
        Dim tSin As Double = Math.Sin(myTB.Angle * Math.PI / 180)
        Dim tX() As Double = {tR.X1, tR.GetX2, tR.GetX2, tR.X1}
        Dim tY() As Double = {tR.Y1, tR.Y1, tR.GetY2, tR.GetY2}
        Dim tCx As Double = myTB.RefPoint.X
        Dim tCy As Double = myTB.RefPoint.Y
        For i As Integer = 0 To 3
            Dim tXi As Double = tX(i) - tCx
            Dim tYi As Double = tY(i) - tCy
            tX(i) = tCx + tXi * tCos - tYi * tSin
            tY(i) = tCy + tXi * tSin + tYi * tCos
        Next
        For i As Integer = 0 To 3
            inViewer.DrawLine(inPaper, tProps, tX(i), tY(i), tX((i + 1) Mod 4), tY((i + 1) Mod 4))
        Next
    End Sub

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        If myTB.SelectAtPoint(inX, inY) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        Dim tRect As New sRectangle2D(New sPoint2D(inX1, inY1), New sPoint2D(inX2, inY2))
        If myTB.SelectInRectangle(tRect) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    Public Overrides Sub UpdateBounds(ByRef inBound As sBounds2D, Optional ByVal ReCompute As Boolean = True)
        myTB.UpdateBounds(inBound)
    End Sub

    Public Overrides Function GetSnapPoints() As sPoints2D
        Dim tPts As New sPoints2D(0)
        tPts.Add(myTB.RefPoint)
        Return tPts
    End Function

#End Region

#Region " Transforms "

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        MyBase.Move(Dx, Dy, Dz)
        myTB.Move(Dx, Dy)
    End Sub

    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        MyBase.Scale(Sx, Sy, Sz)
        myTB.Scale(Sx, Sy)
    End Sub

    Public Overrides Sub RotateZ(ByVal Angle As Double)
        MyBase.RotateZ(Angle)
        If myRotatable Then myTB.Rotate(Angle)
    End Sub

    ''' <summary>
    ''' Turns the text about its reference point, the same way as RotateZ turns it (a positive
    ''' angle turns clockwise).
    ''' </summary>
    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        MyBase.RotateZLocal(Angle)
        If myRotatable Then myTB.Angle -= Angle
    End Sub

    Public Overrides Sub MirrorXGlobal()
        MyBase.MirrorXGlobal()
        myTB.FlipAboutAxis(FlipAxisTypes.GlobalX)
    End Sub

    Public Overrides Sub MirrorYGlobal()
        MyBase.MirrorYGlobal()
        myTB.FlipAboutAxis(FlipAxisTypes.GlobalY)
    End Sub

    Public Overrides Sub MirrorAboutLine(ByVal inLine As sLine2D)
        MyBase.MirrorAboutLine(inLine)
        myTB.FlipAboutLine(inLine)
    End Sub

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If Me.Selected And Me.Moveable Then
            Call Me.Move(inArgs.DeltaX, inArgs.DeltaY, 0)
        End If
    End Sub

#End Region

#Region " XML "

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim tTB As sTextBox = myTB
        tTB.XMLTag = "TextBox"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            If DisplayTag <> "" Then .WriteValueLine("DispTag", DisplayTag, inTabs + 1)
            .WriteValueLine("Rotatable", myRotatable, inTabs + 1)
            tTB.WriteToXML(inFile, inTabs + 1)
            Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tTB As sTextBox
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DispTag"
                    DisplayTag = inFile.ValString
                Case "Rotatable"
                    myRotatable = inFile.ValBool
                Case "TextBox"
                    tTB = New sTextBox("")
                    tTB.ReadFromXML(inFile, "/TextBox")
                    myTB = tTB
                Case "DrawProperties"
                    Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

#End Region

End Class

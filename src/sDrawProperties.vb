Option Compare Text

''' <summary>
''' How a drawing item is stroked and filled: line colour, width and dash style, fill colour with
''' its transparency (0 = opaque, 255 = clear) or a texture image, whether it is filled, outlined
''' and visible, and the layer it goes on in exported drawings. GetPen and GetBrush make the GDI+
''' objects; the caller disposes them.
''' </summary>
Public Structure sDrawProperties
    Private myLineColor As Color
    Private myLineWidth As Single
    Private myLineStyle As System.Drawing.Drawing2D.DashStyle
    Private myFillColor1 As Color
    Private myFilled As Boolean
    Private myOutlined As Boolean
    Private myVisible As Boolean
    Private myTransparancy As Integer
    Private myTextured As Boolean
    Private myTextureFile As String
    Private myLayer As String

    ''' <summary>
    ''' Outlined and visible, not filled; the fill colour is the line colour.
    ''' </summary>
    Public Sub New(ByVal inLineColor As Color, ByVal inLineWidth As Double)
        Me.New(inLineColor, inLineWidth, inLineColor, False, True)
    End Sub

    ''' <summary>
    ''' inFilled fills with inFillColor; inOutlined strokes the outline with the line colour.
    ''' </summary>
    Public Sub New(ByVal inLineColor As Color, ByVal inLineWidth As Double, ByVal inFillColor As Color, _
                   Optional ByVal inFilled As Boolean = False, Optional ByVal inOutlined As Boolean = True)
        myLineColor = inLineColor
        myLineWidth = CSng(inLineWidth)
        myLineStyle = Drawing2D.DashStyle.Solid
        myFillColor1 = inFillColor
        myFilled = inFilled
        myOutlined = inOutlined
        myVisible = True
        myTransparancy = 0
        myTextured = False
        myTextureFile = ""
        myLayer = ""
    End Sub

    ''' <summary>
    ''' From the value list of a "DrawProperties" attribute line as cXMLFile.AttributesString gives
    ''' it (element 0 is the tag; values from 1 in the order WriteToXML writes them). Missing values
    ''' keep the defaults of New(Black, 1).
    ''' </summary>
    Public Sub New(ByVal inVars() As String)
        Me.New(Color.Black, 1)
        Dim n As Integer = inVars.GetUpperBound(0)
        Try
            If n >= 1 AndAlso inVars(1) <> "" Then myLineColor = cApp.StringRGBToColor(inVars(1))
            If n >= 2 AndAlso inVars(2) <> "" Then myLineWidth = CSng(CDbl(cApp.CorrectForRegionalDecimal(inVars(2))))
            If n >= 3 AndAlso inVars(3) <> "" Then myLineStyle = CType([Enum].Parse(GetType(Drawing2D.DashStyle), inVars(3)), Drawing2D.DashStyle)
            If n >= 4 AndAlso inVars(4) <> "" Then myFillColor1 = cApp.StringRGBToColor(inVars(4))
            If n >= 5 AndAlso inVars(5) <> "" Then myFilled = CBool(inVars(5))
            If n >= 6 AndAlso inVars(6) <> "" Then myOutlined = CBool(inVars(6))
            If n >= 7 AndAlso inVars(7) <> "" Then myVisible = CBool(inVars(7))
            If n >= 8 AndAlso inVars(8) <> "" Then myTransparancy = CInt(inVars(8))
            If n >= 9 Then myLayer = inVars(9)
            If n >= 10 AndAlso inVars(10) <> "" Then myTextured = CBool(inVars(10))
            If n >= 11 Then myTextureFile = inVars(11)
        Catch ex As Exception
        End Try
    End Sub

#Region " Properties "
    Public Property LineColor() As Color
        Get
            Return myLineColor
        End Get
        Set(ByVal Value As Color)
            myLineColor = Value
        End Set
    End Property

    Public Property LineWidth() As Single
        Get
            Return myLineWidth
        End Get
        Set(ByVal Value As Single)
            myLineWidth = Value
        End Set
    End Property

    Public Property LineStyle() As System.Drawing.Drawing2D.DashStyle
        Get
            Return myLineStyle
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.DashStyle)
            myLineStyle = Value
        End Set
    End Property

    Public Property FillColor1() As Color
        Get
            Return myFillColor1
        End Get
        Set(ByVal Value As Color)
            myFillColor1 = Value
        End Set
    End Property

    Public Property Filled() As Boolean
        Get
            Return myFilled
        End Get
        Set(ByVal Value As Boolean)
            myFilled = Value
        End Set
    End Property

    Public Property Outlined() As Boolean
        Get
            Return myOutlined
        End Get
        Set(ByVal Value As Boolean)
            myOutlined = Value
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

    ''' <summary>
    ''' Transparency of the fill, 0 (opaque) to 255 (clear).
    ''' </summary>
    Public Property Transparancy() As Integer
        Get
            Return myTransparancy
        End Get
        Set(ByVal Value As Integer)
            myTransparancy = Value
        End Set
    End Property

    Public Property Textured() As Boolean
        Get
            Return myTextured
        End Get
        Set(ByVal Value As Boolean)
            myTextured = Value
        End Set
    End Property

    Public Property TextureFile() As String
        Get
            Return myTextureFile
        End Get
        Set(ByVal Value As String)
            myTextureFile = Value
        End Set
    End Property

    Public Property Layer() As String
        Get
            Return myLayer
        End Get
        Set(ByVal Value As String)
            myLayer = Value
        End Set
    End Property
#End Region

#Region " GDI+ "
    ''' <summary>
    ''' A pen of the line colour, width and dash style. A hidden line is dashed. When the drawn
    ''' length (in pixels) is given, the dash pattern is shrunk so that a short dashed line still
    ''' shows at least four dash cycles.
    ''' </summary>
    Public Function GetPen(Optional ByVal inHidden As Boolean = False, Optional ByVal inLength As Single = 0) As Pen
        Dim tW As Single = myLineWidth
        If tW <= 0 Then tW = 1
        Dim tPen As New Pen(myLineColor, tW)
        Dim tStyle As Drawing2D.DashStyle = myLineStyle
        If inHidden And tStyle = Drawing2D.DashStyle.Solid Then tStyle = Drawing2D.DashStyle.Dash
        If tStyle = Drawing2D.DashStyle.Custom Then tStyle = Drawing2D.DashStyle.Solid
        tPen.DashStyle = tStyle
        If tStyle <> Drawing2D.DashStyle.Solid And inLength > 0 Then
            Dim tCycle As Single = 0
            For Each tSeg As Single In tPen.DashPattern
                tCycle += tSeg * tW
            Next
            If tCycle > 0 AndAlso inLength < 4 * tCycle Then
                Dim tPattern() As Single = tPen.DashPattern
                Dim tFactor As Single = inLength / (4 * tCycle)
                For i As Integer = 0 To tPattern.Length - 1
                    tPattern(i) = Math.Max(tPattern(i) * tFactor, 0.1F)
                Next
                tPen.DashPattern = tPattern
            End If
        End If
        Return tPen
    End Function

    ''' <summary>
    ''' A texture brush from TextureFile when Textured and the image can be read; otherwise a solid
    ''' brush of the fill colour with the transparency applied to its alpha.
    ''' </summary>
    Public Function GetBrush() As Brush
        If myTextured AndAlso myTextureFile <> "" AndAlso System.IO.File.Exists(myTextureFile) Then
            Try
                Using tImg As Image = Image.FromFile(myTextureFile)
                    Return New TextureBrush(tImg)
                End Using
            Catch ex As Exception
            End Try
        End If
        Dim tT As Integer = Math.Max(0, Math.Min(255, myTransparancy))
        Dim tA As Integer = CInt(myFillColor1.A * (255 - tT) / 255)
        Return New SolidBrush(Color.FromArgb(tA, myFillColor1.R, myFillColor1.G, myFillColor1.B))
    End Function
#End Region

    ''' <summary>
    ''' Writes one "DrawProperties" attribute line; New(String()) reads it back.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteAttributeLine("DrawProperties", inTabs, _
                                  "LineColor", cApp.ColorARGBToStr(myLineColor), _
                                  "LineWidth", myLineWidth.ToString, _
                                  "LineStyle", myLineStyle.ToString, _
                                  "FillColor", cApp.ColorARGBToStr(myFillColor1), _
                                  "Filled", myFilled.ToString, _
                                  "Outlined", myOutlined.ToString, _
                                  "Visible", myVisible.ToString, _
                                  "Transparancy", myTransparancy.ToString, _
                                  "Layer", myLayer, _
                                  "Textured", myTextured.ToString, _
                                  "TextureFile", myTextureFile)
        Return True
    End Function

End Structure

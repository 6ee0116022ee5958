Option Compare Text

''' <summary>
''' How a text is written: font name, relative size (10 = the basic text height of the drawing,
''' cApp.CurrentTextSizeInInch; 0 is read as 8), colour, bold, italic, capitals only, and its
''' alignment to the point it is placed at. GetFont, GetBrush and GetPen make the GDI+ objects (the
''' caller disposes them); GetTextHeight and GetTextWidth give sizes in drawing units.
''' </summary>
Public Structure sTextProperties
    Private myColor As Color
    Private myFontName As String
    Private mySize As Double
    Private myBold As Boolean
    Private myItalic As Boolean
    Private myVisible As Boolean
    Public AllCaps As Boolean
    Public VAlign As VerAlignTypes
    Public HAlign As HorAlignTypes
    ''' <summary>
    ''' Angle of the text in degrees.
    ''' </summary>
    Public Angle As Double
    ''' <summary>
    ''' Number of characters a line may hold before it is wrapped (0 = no limit).
    ''' </summary>
    Public WrapLength As Integer

    Private Shared myMeasureBM As Bitmap
    Private Shared myMeasureGr As Graphics

    ''' <summary>
    ''' Visible, regular, centred on its point.
    ''' </summary>
    Public Sub New(ByVal inColor As Color, ByVal inFontName As String, ByVal inSize As Double)
        myColor = inColor
        myFontName = inFontName
        mySize = inSize
        myBold = False
        myItalic = False
        myVisible = True
        AllCaps = False
        VAlign = VerAlignTypes.FullAuto
        HAlign = HorAlignTypes.FullAuto
        Angle = 0
        WrapLength = 0
    End Sub

    Public Sub New(ByVal inColor As Color, ByVal inFontName As String, ByVal inSize As Double, _
                   ByVal inAngle As Double, ByVal inVAlign As VerAlignTypes, ByVal inHAlign As HorAlignTypes, _
                   ByVal inBold As Boolean, ByVal inItalic As Boolean, ByVal inWrapLength As Integer)
        Me.New(inColor, inFontName, inSize)
        Angle = inAngle
        VAlign = inVAlign
        HAlign = inHAlign
        myBold = inBold
        myItalic = inItalic
        WrapLength = inWrapLength
    End Sub

#Region " Properties "
    Public Property Color() As Color
        Get
            Return myColor
        End Get
        Set(ByVal Value As Color)
            myColor = Value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return myFontName
        End Get
        Set(ByVal Value As String)
            myFontName = Value
        End Set
    End Property

    Public Property Size() As Double
        Get
            Return mySize
        End Get
        Set(ByVal Value As Double)
            mySize = Value
        End Set
    End Property

    Public Property Bold() As Boolean
        Get
            Return myBold
        End Get
        Set(ByVal Value As Boolean)
            myBold = Value
        End Set
    End Property

    Public Property Italic() As Boolean
        Get
            Return myItalic
        End Get
        Set(ByVal Value As Boolean)
            myItalic = Value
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
#End Region

#Region " GDI+ "
    Private Function EffectiveSize() As Double
        If mySize > 0 Then Return mySize
        Return 8
    End Function

    Private Function EffectiveFontName() As String
        If myFontName = "" Then Return "Arial"
        Return myFontName
    End Function

    Private Function GetStyle() As FontStyle
        Dim tStyle As FontStyle = FontStyle.Regular
        If myBold Then tStyle = tStyle Or FontStyle.Bold
        If myItalic Then tStyle = tStyle Or FontStyle.Italic
        Return tStyle
    End Function

    ''' <summary>
    ''' The screen font: its size in points follows the drawing's text height at the current zoom
    ''' (cApp.GetTextEmSize), limited to 2 to 72 points.
    ''' </summary>
    Public Function GetFont() As Font
        Dim tEm As Double = cApp.GetTextEmSize(EffectiveSize)
        If Double.IsNaN(tEm) Or Double.IsInfinity(tEm) Or tEm <= 0 Then tEm = 8
        Return New Font(EffectiveFontName, CSng(tEm), GetStyle, GraphicsUnit.Point)
    End Function

    Public Function GetBrush() As Brush
        Return New SolidBrush(myColor)
    End Function

    Public Function GetPen() As Pen
        Return New Pen(myColor, 1)
    End Function

    ''' <summary>
    ''' Height of a line of this text in drawing units.
    ''' </summary>
    Public Function GetTextHeight() As Double
        Dim tH As Double = cApp.CurrentTextSizeInInch * EffectiveSize() / 10
        If tH <= 0 Or Double.IsNaN(tH) Then tH = 0.1 * EffectiveSize() / 10
        Return tH
    End Function

    ''' <summary>
    ''' Width of inText in drawing units, measured with this font and scaled to GetTextHeight.
    ''' </summary>
    Public Function GetTextWidth(ByVal inText As String) As Double
        If inText = "" Then Return 0
        If AllCaps Then inText = inText.ToUpper
        Const tEmPx As Single = 100
        If myMeasureGr Is Nothing Then
            myMeasureBM = New Bitmap(1, 1)
            myMeasureGr = Graphics.FromImage(myMeasureBM)
        End If
        Dim tW As Single
        SyncLock myMeasureBM
            Using tFont As New Font(EffectiveFontName, tEmPx, GetStyle, GraphicsUnit.Pixel)
                tW = myMeasureGr.MeasureString(inText, tFont, New PointF(0, 0), StringFormat.GenericTypographic).Width
            End Using
        End SyncLock
        Return tW / tEmPx * GetTextHeight()
    End Function

    ''' <summary>
    ''' Top-left device point at which a text of the measured size inSize is drawn so that it sits
    ''' at inPt as aligned: Left/OutRight start at the point, Right/OutLeft end at it, Mid and
    ''' FullAuto centre on it; Top/OutTop put the text above the point, Bot/OutBot/Bottom/Low below
    ''' it, Mid and FullAuto centre it.
    ''' </summary>
    Public Function GetTextStartPoint(ByVal inPt As PointF, ByVal inSize As SizeF) As PointF
        Dim tPt As PointF = inPt
        Select Case HAlign
            Case HorAlignTypes.Mid, HorAlignTypes.FullAuto
                tPt.X = inPt.X - inSize.Width / 2
            Case HorAlignTypes.Right, HorAlignTypes.OutLeft
                tPt.X = inPt.X - inSize.Width
            Case Else
                tPt.X = inPt.X
        End Select
        Select Case VAlign
            Case VerAlignTypes.Mid, VerAlignTypes.FullAuto
                tPt.Y = inPt.Y - inSize.Height / 2
            Case VerAlignTypes.Top, VerAlignTypes.OutTop
                tPt.Y = inPt.Y - inSize.Height
            Case Else
                tPt.Y = inPt.Y
        End Select
        Return tPt
    End Function
#End Region

#Region " XML "
    ''' <summary>
    ''' Reads the attribute pairs WriteToXML writes (cXMLFile.AttributesPairString).
    ''' </summary>
    Public Function FromAttrPairList(ByVal inList() As String) As Boolean
        Try
            myFontName = cXMLFile.FindStrAttrFromPairList(inList, "Font", "Arial")
            mySize = cXMLFile.FindDblAttrFromPairList(inList, "Size", 8)
            myColor = cApp.StringRGBToColor(cXMLFile.FindStrAttrFromPairList(inList, "Color", ""))
            myBold = cXMLFile.FindBoolAttrFromPairList(inList, "Bold", False)
            myItalic = cXMLFile.FindBoolAttrFromPairList(inList, "Italic", False)
            myVisible = cXMLFile.FindBoolAttrFromPairList(inList, "Visible", True)
            AllCaps = cXMLFile.FindBoolAttrFromPairList(inList, "AllCaps", False)
            HAlign = CType([Enum].Parse(GetType(HorAlignTypes), cXMLFile.FindStrAttrFromPairList(inList, "HAlign", "FullAuto")), HorAlignTypes)
            VAlign = CType([Enum].Parse(GetType(VerAlignTypes), cXMLFile.FindStrAttrFromPairList(inList, "VAlign", "FullAuto")), VerAlignTypes)
            Angle = cXMLFile.FindDblAttrFromPairList(inList, "Angle", 0)
            WrapLength = cXMLFile.FindIntAttrFromPairList(inList, "Wrap", 0)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function WriteToXML(ByVal inTag As String, ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "Font", EffectiveFontName, "Size", mySize.ToString, _
                                  "Color", cApp.ColorARGBToStr(myColor), "Bold", myBold.ToString, _
                                  "Italic", myItalic.ToString, "Visible", myVisible.ToString, _
                                  "AllCaps", AllCaps.ToString, "HAlign", HAlign.ToString, _
                                  "VAlign", VAlign.ToString, "Angle", Angle.ToString, "Wrap", WrapLength.ToString)
        Return True
    End Function
#End Region

End Structure

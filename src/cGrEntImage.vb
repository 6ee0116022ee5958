Option Compare Text

''' <summary>
''' A picture from a file shown in a rectangular frame. The frame is the entity's one polygon, so
''' moving, scaling and bounds come from cGraphicEntity; the picture is drawn into the frame's
''' bounds. Without a frame read from file, loading the picture gives it one of the picture's size.
''' </summary>
Public Class cGrEntImage
    Inherits cGraphicEntity

    Private myFileName As String = ""
    Private myImage As Image

    Public Sub New()
        MyBase.New()
        ClassCode = "Image"
        ClassName = "GrEntImage"
        XMLTag = "GrEntImage"
        Call Initialize()
    End Sub

    Public Property FileName() As String
        Get
            Return myFileName
        End Get
        Set(ByVal Value As String)
            myFileName = Value
            myImage = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Loads the picture FileName from the folder inPath (no trailing separator); with inPath ""
    ''' FileName is the whole path.
    ''' </summary>
    Public Function GetFromFile(ByVal inPath As String) As FunctionResponse
        Dim tFile As String = myFileName
        If inPath <> "" Then tFile = inPath & "\" & myFileName
        Try
            ' Read through a stream so the file is not held open by the picture.
            Using tStream As New IO.FileStream(tFile, IO.FileMode.Open, IO.FileAccess.Read)
                Using tImage As Image = Image.FromStream(tStream)
                    myImage = New Bitmap(tImage)
                End Using
            End Using
        Catch ex As Exception
            myImage = Nothing
            Return FunctionResponse.NotOK
        End Try
        If myPgs.Count = 0 Then Call SetFrame(New sRectangle2D(0, 0, myImage.Width, myImage.Height))
        Return FunctionResponse.OK
    End Function

    Private Sub SetFrame(ByVal inRect As sRectangle2D)
        Call Me.InitializeMesh()
        Call Me.AddToPolygons(New sPolygon2D(inRect))
    End Sub

    Private Function GetFrame() As sRectangle2D
        Dim tB As sBounds2D = Me.ProjectedBounds
        Return New sRectangle2D(tB.MinX, tB.MinY, tB.Width, tB.Height)
    End Function

    ''' <summary>
    ''' Draws the picture on a control's surface, the frame being taken in pixels from the
    ''' control's top-left corner.
    ''' </summary>
    Public Sub DrawOnControl(ByVal inCtrl As System.Windows.Forms.Control)
        If myImage Is Nothing Or myPgs.Count = 0 Then Exit Sub
        Dim tRect As sRectangle2D = GetFrame()
        Using tG As Graphics = inCtrl.CreateGraphics
            tG.DrawImage(myImage, CSng(tRect.X1), CSng(tRect.Y1), CSng(tRect.Width), CSng(tRect.Height))
        End Using
    End Sub

    ''' <summary>
    ''' The picture fills the frame; the frame itself is drawn while selected or while there is no
    ''' picture to show.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        If myImage Is Nothing And myFileName <> "" Then Call GetFromFile("")
        If myPgs.Count = 0 Then Return False
        If myImage IsNot Nothing Then
            inPaper.DrawImage(myImage, inViewer.DeviceRectFromRect2D(GetFrame()))
        End If
        If Me.Selected Or myImage Is Nothing Then Call MyBase.Draw2D(inPaper, inViewer)
        Return True
    End Function

    ''' <summary>
    ''' A click anywhere on the picture selects it.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        If myPgs.Count = 0 Then Return False
        If GetFrame().CheckPointInside(New sPoint2D(inX, inY)) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteValueLine("FileName", myFileName, inTabs + 1)
            If myPgs.Count > 0 Then GetFrame().WriteAttributesToXML(inFile, inTabs + 1, "Rectangle")
            Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tAr() As String
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"
                    Caption = inFile.ValString
                Case "FileName"
                    FileName = inFile.ValString
                Case "Rectangle"
                    tAr = inFile.AttributesPairString(",")
                    Call SetFrame(New sRectangle2D(cXMLFile.FindDblAttrFromPairList(tAr, "X1", 0), _
                                                   cXMLFile.FindDblAttrFromPairList(tAr, "Y1", 0), _
                                                   cXMLFile.FindDblAttrFromPairList(tAr, "W", 0), _
                                                   cXMLFile.FindDblAttrFromPairList(tAr, "H", 0)))
                Case "DrawProperties"
                    Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

End Class

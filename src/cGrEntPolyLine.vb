Option Compare Text

''' <summary>
''' An open polyline entity. The polyline is polyline 1 of the entity, so drawing, selection,
''' transforms, bounds and snapping come from cGraphicEntity.
''' </summary>
Public Class cGrEntPolyLine
    Inherits cGraphicEntity

    Public Sub New()
        MyBase.New()
        ClassCode = "PLine"
        ClassName = "GrEntPolyLine"
        XMLTag = "Polyline"
        Call Initialize()
    End Sub

    Public Sub New(ByVal inPL As sPolyLine2D)
        Me.New()
        Me.PLine = inPL
    End Sub

    ''' <summary>
    ''' Through the points of a 1-based point array (slot 0 unused).
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Me.New(New sPolyLine2D(inPts))
    End Sub

    Public Property PLine() As sPolyLine2D
        Get
            Return myPLs(1)
        End Get
        Set(ByVal Value As sPolyLine2D)
            myPLs(1) = Value
        End Set
    End Property

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim tPL As sPolyLine2D = Me.PLine
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            If DisplayTag <> "" Then .WriteValueLine("DispTag", DisplayTag, inTabs + 1)
            Call WriteLocalDataToXML(inFile, inTabs + 1)
            tPL.XMLTag = "Polyline2D"
            tPL.WriteToXML(inFile, inTabs + 1)
            Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tPL As sPolyLine2D
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"
                    Caption = inFile.ValString
                Case "DispTag"
                    DisplayTag = inFile.ValString
                Case "Polyline2D"
                    tPL = New sPolyLine2D(0)
                    tPL.ReadFromXML(inFile, "/Polyline2D")
                    Me.PLine = tPL
                Case "DrawProperties"
                    Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
                Case inEndTag, "/" & XMLTag
                    Exit Do
                Case Else
                    Call ReadLocalDataFromXML(inFile)
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Lines of their own that derived entities write between the caption and the polyline.
    ''' </summary>
    Protected Overridable Sub WriteLocalDataToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
    End Sub

    ''' <summary>
    ''' Reads one line written by WriteLocalDataToXML.
    ''' </summary>
    Protected Overridable Sub ReadLocalDataFromXML(ByRef inFile As cXMLFile)
    End Sub

End Class

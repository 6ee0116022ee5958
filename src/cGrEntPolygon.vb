Option Compare Text

''' <summary>
''' A closed polygon entity. The polygon is polygon 1 of the entity, so drawing, selection,
''' transforms, bounds and snapping come from cGraphicEntity; a filled polygon is picked by a
''' click inside it, an unfilled one on its edges.
''' </summary>
Public Class cGrEntPolygon
    Inherits cGraphicEntity

    Public Sub New()
        MyBase.New()
        ClassCode = "Polygon"
        ClassName = "GrEntPolygon"
        XMLTag = "Polygon2D"
        Call Initialize()
    End Sub

    Public Sub New(ByVal inPg As sPolygon2D)
        Me.New()
        Me.Polygon = inPg
    End Sub

    ''' <summary>
    ''' Through the points of a 1-based point array (slot 0 unused).
    ''' </summary>
    Public Sub New(ByVal inPts() As sPoint2D)
        Me.New(New sPolygon2D(inPts))
    End Sub

    Public Property Polygon() As sPolygon2D
        Get
            Return myPgs(1)
        End Get
        Set(ByVal Value As sPolygon2D)
            If myPgs.Count = 0 Then
                Call AddToPolygons(Value)
            Else
                myPgs(1) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled is part of the draw properties; it is also given to the polygon at once, as the
    ''' selection test reads it there.
    ''' </summary>
    Public Property Filled() As Boolean
        Get
            Return myDrawProps.Filled
        End Get
        Set(ByVal Value As Boolean)
            myDrawProps.Filled = Value
            Call myPgs.SetDrawProps(myDrawProps)
        End Set
    End Property

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim tPg As sPolygon2D = Me.Polygon
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            If DisplayTag <> "" Then .WriteValueLine("DispTag", DisplayTag, inTabs + 1)
            tPg.XMLTag = "Outline"
            tPg.WriteToXML(inFile, inTabs + 1)
            Me.DrawProperties.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tPg As sPolygon2D
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"
                    Caption = inFile.ValString
                Case "DispTag"
                    DisplayTag = inFile.ValString
                Case "Outline"
                    tPg = New sPolygon2D(0)
                    tPg.ReadFromXML(inFile, "/Outline")
                    Me.Polygon = tPg
                Case "DrawProperties"
                    Me.DrawProperties = New sDrawProperties(inFile.AttributesString(","))
                    Call myPgs.SetDrawProps(myDrawProps)
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

End Class

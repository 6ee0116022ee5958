Option Compare Text

Partial Public Structure sDODrawingSetup

    ''' <summary>
    ''' Reads back what WriteToXML writes, up to inEndTag (the end tag of the node it was written
    ''' under, e.g. "/DrawingSetup" or "/DefDrawingSetup"). Values that are not in the file keep what
    ''' they hold, so the three imported-title entries stay as they were when ImportedTitle was not
    ''' written.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DrgUnits" : DrgUnits = inFile.ValString
                Case "DrgSizeUnits" : DrgSizeUnits = inFile.ValString
                Case "DrgSizesID" : DrgSizesID = inFile.ValInteger
                Case "DrgSizeID" : DrgSizeID = inFile.ValInteger
                Case "ScaleFactor" : ScaleFactor = inFile.ValDouble
                Case "DrgScalesID" : DrgScalesID = inFile.ValInteger
                Case "DrgScaleID" : DrgScaleID = inFile.ValInteger
                Case "TextH" : BasicTextH = inFile.ValDouble
                Case "SymbH" : BasicSymbH = inFile.ValDouble
                Case "LineTh" : BasicLineTh = inFile.ValDouble
                Case "ShowBackground" : ShowBackground = inFile.ValBool
                Case "ShowBorder" : ShowBorder = inFile.ValBool
                Case "ShowTitle" : ShowTitleBlock = inFile.ValBool
                Case "DrgNoPrefix" : DrgNoPrefix = inFile.ValString
                Case "TitleBlockHt" : TitleBlockHt = inFile.ValDouble
                Case "TitleBlockWid" : TitleBlockWid = inFile.ValDouble
                Case "TitleBlockStyle"
                    TitleBlockStyle = CType([Enum].Parse(GetType(StdTitleBlockStyles), inFile.ValString), StdTitleBlockStyles)
                Case "LogoFile" : LogoFile = inFile.ValString
                Case "Margins"
                    Dim tAttrs() As String = inFile.AttributesPairString(",")
                    Margins.Left = cXMLFile.FindDblAttrFromPairList(tAttrs, "L", Margins.Left)
                    Margins.Top = cXMLFile.FindDblAttrFromPairList(tAttrs, "T", Margins.Top)
                    Margins.Right = cXMLFile.FindDblAttrFromPairList(tAttrs, "R", Margins.Right)
                    Margins.Bottom = cXMLFile.FindDblAttrFromPairList(tAttrs, "B", Margins.Bottom)
                    Margins.Absolute = cXMLFile.FindBoolAttrFromPairList(tAttrs, "Abs", Margins.Absolute)
                Case "ImportedTitle" : ImportedTitle = inFile.ValBool
                Case "ImportedTitleView"
                    ImportedTitleView.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "ImportedClinetArea"
                    ImportedClinetArea = New sRectangle2D(ReadRectangleAttributes(inFile))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        If XMLTag = "" Then XMLTag = "DrawingSetup"
        Return True
    End Function

    ''' <summary>
    ''' The X1, Y1, W and H attributes sRectangle2D.WriteAttributesToXML writes, from index 1 in the
    ''' order the sRectangle2D array constructor takes them.
    ''' </summary>
    Private Shared Function ReadRectangleAttributes(ByVal inFile As cXMLFile) As Double()
        Dim tAttrs() As String = inFile.AttributesPairString(",")
        Return New Double() {0, cXMLFile.FindDblAttrFromPairList(tAttrs, "X1", 0), _
                             cXMLFile.FindDblAttrFromPairList(tAttrs, "Y1", 0), _
                             cXMLFile.FindDblAttrFromPairList(tAttrs, "W", 0), _
                             cXMLFile.FindDblAttrFromPairList(tAttrs, "H", 0)}
    End Function

End Structure

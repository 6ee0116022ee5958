''' <summary>
''' Describes a swing or slide movement as a range from MinVal to MaxVal, a current position within
''' that range, and a reference line given by two points. WriteToXML and ReadFromXML pass these
''' through a cXMLFile using matching tag names, with the current value stored under CurrVal.
''' CurrValAbsolute maps the relative value onto the range.
''' </summary>
Public Structure sMovement
    Dim MoveType As String 'Swing or Slide
    Dim MinVal As Double
    Dim MaxVal As Double
    Dim RelCurrVal As Double 'current value relative to the range
    Dim RefLine As sGMLine

    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart("Movement", inTabs)
            .WriteValueLine("MoveType", MoveType, inTabs + 1)
            .WriteValueLine("MinVal", MinVal, inTabs + 1)
            .WriteValueLine("MaxVal", MaxVal, inTabs + 1)
            ' The tag is CurrVal, not RelCurrVal, and ReadFromXML reads it under that same name.
            .WriteValueLine("CurrVal", RelCurrVal, inTabs + 1)
            .WriteAttributeLine("Pt1", inTabs + 1, _
                               "X", CStr(RefLine.Pt1.Model.X), _
                               "Y", CStr(RefLine.Pt1.Model.Y), _
                               "Z", CStr(RefLine.Pt1.Model.Z))
            .WriteAttributeLine("Pt2", inTabs + 1, _
                               "X", CStr(RefLine.Pt2.Model.X), _
                               "Y", CStr(RefLine.Pt2.Model.Y), _
                               "Z", CStr(RefLine.Pt2.Model.Z))
            .WriteNodeEnd("Movement", inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes, up to inEndTag.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Fields whose tags are absent keep their values, and unknown tags are skipped until
        ' inEndTag or end of file.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "MoveType" : MoveType = inFile.ValString
                Case "MinVal" : MinVal = inFile.ValDouble
                Case "MaxVal" : MaxVal = inFile.ValDouble
                Case "CurrVal" : RelCurrVal = inFile.ValDouble
                Case "Pt1" : RefLine.Pt1.Model.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Pt2" : RefLine.Pt2.Model.FromAttrPairList(inFile.AttributesPairString(","))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    Function CurrValAbsolute() As Double
        ' A linear map: MinVal 10, MaxVal 50 and RelCurrVal 0.25 give 10 + 0.25 × 40 = 20.
        ' Relative values outside 0 to 1 land outside the range.
        Return MinVal + RelCurrVal * (MaxVal - MinVal)
    End Function
End Structure

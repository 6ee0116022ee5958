Option Compare Text

''' <summary>
''' A reinforced concrete beam of the ETABS model: its centre line in 3-D, end offsets, section,
''' material and the required steel at its design points. Continuous beams are made from these
''' (sEDBeamsRC.GenerateContBeams).
''' </summary>
Public Structure sEDBeamRC
    Public ModelID As Integer
    Public IDName As String
    Public Caption As String
    Public StoryID As Integer
    Public CLine As sLine3D
    Public Offset1 As Double
    Public Offset2 As Double
    Public XSection As sSDBeamXS
    Public MatProps As sMatPropRC
    Public DesignPts As sSDBeamDesignPoints

    ''' <summary>
    ''' Reads the beam until inEndTag. CLine is one attribute line (X1, Y1, Z1, X2, Y2, Z2, as
    ''' sLine3D.WriteToXML writes it); section, material and design points are nodes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID", "ObjectID" : ModelID = inFile.ValInteger
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "StoryID" : StoryID = inFile.ValInteger
                Case "CLine" : CLine = New sLine3D(inFile.AttributesDouble(","))
                Case "Offset1" : Offset1 = inFile.ValDouble
                Case "Offset2" : Offset2 = inFile.ValDouble
                Case "SDBeamXS" : XSection.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "RCMaterialProps" : MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDBeamDesignPoints" : DesignPts.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The beam as a slab-model beam in plan, its top at the floor level (OffsetZ 0), with its
    ''' design point distances measured from the start of the centre line.
    ''' </summary>
    Public Function ToSDRCBeam() As sSDRCBeam
        Dim tBeam As New sSDRCBeam
        With tBeam
            .ModelID = ModelID.ToString
            .IDName = IDName
            .Caption = Caption
            .CLine = CLine.ToLine2D
            .OffsetI = Offset1
            .OffsetJ = Offset2
            .XSection = XSection
            .MatProps = MatProps
            .DesignPts = DesignPts
            For i As Integer = 1 To .DesignPts.Count
                .DesignPts.Items(i).ComputeDistance(CLine.Pt1.X, CLine.Pt1.Y)
            Next i
        End With
        Return tBeam
    End Function
End Structure

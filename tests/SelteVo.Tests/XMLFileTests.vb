Public Class XMLFileTests

    <Fact>
    Public Sub NestedNodeWithValuesAndAttributesReadsBack()
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tOut.WriteHeaderLine()
        tOut.WriteNodeStart("Model", 0)
        tOut.WriteValueLine("Name", "Slab <A> & ""B""", 1)
        tOut.WriteAttributeLine("Pt", 1, "X", "1.5", "Y", "-2")
        tOut.WriteNodeStart("Beam", 1)
        tOut.WriteValueLine("Span", 3.25, 2)
        tOut.WriteNodeEnd("Beam", 1)
        tOut.WriteNodeEnd("Model", 0)
        tOut.CloseFile()

        Dim tIn As New cXMLFile(tName, OpenMode.Input)
        Dim tSeen As New List(Of String)
        Do Until tIn.EOF
            tIn.ReadNextLine()
            Select Case tIn.GetLineType
                Case XMLLineTypes.NodeStart, XMLLineTypes.NodeEnd
                    tSeen.Add(tIn.GetLineType.ToString & ":" & tIn.TagText)
                Case XMLLineTypes.ValPair
                    tSeen.Add(tIn.TagText & "=" & tIn.ValString)
                    If tIn.TagText = "Span" Then Assert.Equal(3.25, tIn.ValDouble)
                Case XMLLineTypes.Attributes
                    Dim tPairs() As String = tIn.AttributesPairString(",")
                    Assert.Equal(1.5, cXMLFile.FindDblAttrFromPairList(tPairs, "x", 0.0))
                    Assert.Equal(-2.0, cXMLFile.FindDblAttrFromPairList(tPairs, "Y", 0.0))
                    tSeen.Add("attrs:" & tIn.TagText)
            End Select
        Loop
        tIn.CloseFile()
        Assert.Equal(New String() {"NodeStart:Model", "Name=Slab <A> & ""B""", "attrs:Pt", "NodeStart:Beam", "Span=3.25", "NodeEnd:/Beam", "NodeEnd:/Model"}, tSeen.ToArray())
        File.Delete(tName)
    End Sub

    <Fact>
    Public Sub MissingFileReadsAsEmpty()
        Dim tIn As New cXMLFile(Path.Combine(Path.GetTempPath(), "no-such-file.xml"), OpenMode.Input)
        Assert.False(tIn.IsFileOpen)
        Assert.True(tIn.EOF)
    End Sub

End Class

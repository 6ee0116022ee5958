''' <summary>
''' Checks the XML reader and writer against each other: nodes, values and attributes written with
''' cXMLFile are parsed back by sXMLRoot, nested node included. It also checks that sXMLChange, run
''' twice on one model, keeps the model's full text as its base, and that opening a missing file for
''' input leaves it closed and at end of file.
''' </summary>
Public Class XMLFileTests

    <Fact>
    Public Sub NestedNodeWithValuesAndAttributesReadsBack()
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tOut.WriteHeaderLine()
        tOut.WriteNodeStart("Model", 0)
        ' The value holds angle brackets, an ampersand and quotes, so reading it back unchanged
        ' shows that these survive the round trip.
        tOut.WriteValueLine("Name", "Slab <A> & ""B""", 1)
        tOut.WriteAttributeLine("Pt", 1, "X", "1.5", "Y", "-2")
        tOut.WriteNodeStart("Beam", 1)
        tOut.WriteValueLine("Span", 3.25, 2)
        tOut.WriteNodeEnd("Beam", 1)
        tOut.WriteNodeEnd("Model", 0)
        tOut.CloseFile()

        Dim tRoot As New sXMLRoot(tName, "Model")
        Assert.Equal("Name", tRoot.Vals.Items(1).Tag)
        Assert.Equal("Slab <A> & ""B""", tRoot.Vals.Items(1).Value)
        Assert.Equal("Pt", tRoot.Attrs.Items(1).Tag)
        Assert.Equal("X=""1.5"" Y=""-2""", tRoot.Attrs.Items(1).Attrs)
        Assert.Equal(1, tRoot.Nodes.Count)
        Assert.Equal("Beam", tRoot.Nodes.Items(1).XMLTag)
        Assert.Equal("Span", tRoot.Nodes.Items(1).Vals.Items(1).Tag)
        Assert.Equal(3.25, CDbl(tRoot.Nodes.Items(1).Vals.Items(1).Value))
        File.Delete(tName)
    End Sub

    <Fact>
    Public Sub ChangeFileOfAModelKeepsItsBaseAndChanges()
        cApp.TempPath = Path.GetTempPath()
        Dim tModel As String = RepoPath("examples/etabs/model.xml")
        Dim tChange As String = Path.Combine(Path.GetTempPath(), "SelteVoModel.cedc")
        ' The change file is deleted so that the first call starts with no change file, and the
        ' second call works on the file the first one left.
        File.Delete(tChange)
        Call New sXMLChange().UppdateChangeFile(tChange, tModel)
        Dim tBack As New sXMLChange
        tBack.UppdateChangeFile(tChange, tModel)
        Assert.Equal(File.ReadAllText(tModel), tBack.BaseModel)
        Assert.Equal(2, UBound(tBack.Changes))
        File.Delete(tChange)
    End Sub

    <Fact>
    Public Sub MissingFileReadsAsEmpty()
        Dim tIn As New cXMLFile(Path.Combine(Path.GetTempPath(), "no-such-file.xml"), OpenMode.Input)
        Assert.False(tIn.IsFileOpen)
        Assert.True(tIn.EOF)
    End Sub

End Class

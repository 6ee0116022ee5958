Public Class ModelTests

    Private Function ReadSDModel(ByVal inPath As String, ByVal inTag As String) As sSDModel
        Dim tModel As New sSDModel
        Dim tIn As New cXMLFile(inPath, OpenMode.Input)
        Do Until tIn.EOF
            tIn.ReadNextLine()
            If tIn.TagText = inTag Then tModel.ReadFromXML(tIn, tIn.TagTextEnd)
        Loop
        tIn.CloseFile()
        Return tModel
    End Function

    <Fact>
    Public Sub SafeModelWrittenAndReadBackKeepsItsObjects()
        StartApp("SAFE")
        Dim tFirst As sSDModel = ReadSDModel(RepoPath("examples/safe/model.xml"), "SAFEDetailingModel")
        ' A column turned, shifted, set on a corner and mirrored keeps all of that.
        With tFirst.Columns.Items(5)
            .Angle = 30 : .CardinalPoint = SectionCardinalPoints.TopLeft : .Offset2 = 2.5 : .Offset3 = -1.5 : .Mirror2 = True : .Mirror3 = True
        End With
        Dim tName As String = Path.GetTempFileName()
        Dim tOut As New cXMLFile(tName, OpenMode.Output)
        tOut.WriteHeaderLine()
        tOut.WriteNodeStart("SDModel", 0)
        tFirst.GridSystems.WriteToXML(tOut, 1)
        tFirst.Slabs.WriteToXML(tOut, 1, "SDSlabOutlines")
        tFirst.Openings.WriteToXML(tOut, 1, "SDSlabOpenings")
        tFirst.Beams.WriteToXML(tOut, 1, "SDRCBeams")
        tFirst.Columns.WriteToXML(tOut, 1, "SDRCColumns")
        tFirst.Walls.WriteToXML(tOut, 1, "SDRCWalls")
        tOut.WriteNodeEnd("SDModel", 0)
        tOut.CloseFile()

        Dim tBack As sSDModel = ReadSDModel(tName, "SDModel")
        File.Delete(tName)
        Assert.Equal({1, 2, 1, 6, 7, 1}, {tFirst.GridSystems.Count, tFirst.Slabs.Count, tFirst.Openings.Count, tFirst.Beams.Count, tFirst.Columns.Count, tFirst.Walls.Count})
        Assert.Equal({1, 2, 1, 6, 7, 1}, {tBack.GridSystems.Count, tBack.Slabs.Count, tBack.Openings.Count, tBack.Beams.Count, tBack.Columns.Count, tBack.Walls.Count})
        Assert.Equal(ADISlabSectionTypes.Drop, tBack.Slabs(2).SectionType)
        Assert.Equal(12.0, tBack.Slabs(2).Thickness)
        Assert.Equal(5, tBack.Slabs(2).MidPlane.Points.Count)
        With tBack.Beams(4)
            Assert.Equal({300.0, 480.0, 600.0, 480.0}, {.CLine.Pt1.X, .CLine.Pt1.Y, .CLine.Pt2.X, .CLine.Pt2.Y})
            Assert.Equal({24.0, 12.0}, {.XSection.Depth, .XSection.BotB})
            Assert.Equal({4.0, 1.5, 60.0}, {.MatProps.ConcFc, .MatProps.CoverB, .MatProps.RebarFy})
            Assert.Equal(5, .DesignPts.Count)
            Assert.Equal({1.8, 225.0}, {.DesignPts(1).AstT, .DesignPts(4).Dist})
        End With
        Assert.Equal({300.0, 240.0, 18.0}, {tBack.Columns(5).Center.X, tBack.Columns(5).Center.Y, tBack.Columns(5).XSection.BotB})
        Assert.Equal(WallColLocationTypes.Below, tBack.Columns(5).Location)
        With tBack.Columns(5)
            Assert.Equal({30.0, 2.5, -1.5}, {.Angle, .Offset2, .Offset3})
            Assert.Equal(SectionCardinalPoints.TopLeft, .CardinalPoint)
            Assert.True(.Mirror2 And .Mirror3)
        End With
        Assert.Equal({12.0, 144.0, 600.0, 480.0}, {tBack.Walls(1).Thickness, tBack.Walls(1).Height, tBack.Walls(1).CLine.Pt2.X, tBack.Walls(1).CLine.Pt2.Y})
        ' The wall's outline as the slab plans draw it: 12 in across its centre line.
        Dim tB As New sBounds2D(0)
        tFirst.Walls.GetCombinedOutlinesInPlan(WallColLocationTypes.Below).UpdateBounds(tB)
        Assert.Equal({594.0, 606.0, 240.0, 480.0}, {tB.MinX, tB.MaxX, tB.MinY, tB.MaxY})
        ' A file cut off before a list's closing tag keeps just the items read.
        Dim tLines() As String = File.ReadAllLines(RepoPath("examples/safe/model.xml"))
        File.WriteAllLines(tName, tLines.Take(235))
        Assert.Equal(2, ReadSDModel(tName, "SAFEDetailingModel").Slabs.Count)
        File.WriteAllLines(tName, tLines.Take(501))
        Assert.Equal(6, ReadSDModel(tName, "SAFEDetailingModel").Beams.Count)
        File.Delete(tName)
    End Sub

    <Fact>
    Public Sub EtabsModelFileGivesStoriesBeamsColumnsAndWalls()
        StartApp("ETABS")
        Dim tDet As New cDetModelETABS
        Assert.Equal(FunctionResponse.OK, tDet.GenerateMainModelFromFile(cAppDet.DetActivation.GetFileNameModel))
        Dim tModel As sEDModel = CType(tDet.GetSDModel(), sEDModel)
        ' Stories are numbered from the top down, the base last.
        Assert.Equal(3, tModel.Storys.Count)
        Assert.Equal({"Story2", "288", "144"}, {tModel.Storys(1).IDName, CStr(tModel.Storys(1).Elevation), CStr(tModel.Storys(1).Height)})
        Assert.Equal({8, 10, 2}, {tModel.BeamsRC.Count, tModel.ColumnsRC.Count, tModel.WallObjs.Count})
        With tModel.BeamsRC(6)
            Assert.Equal({"B106", "1"}, {.IDName, CStr(.StoryID)})
            Assert.Equal({300.0, 0.0, 288.0, 600.0}, {.CLine.Pt1.X, .CLine.Pt1.Y, .CLine.Pt1.Z, .CLine.Pt2.X})
            Assert.Equal(24.0, .XSection.Depth)
        End With
        Assert.Equal({"CA1", "1"}, {tModel.ColumnsRC(6).IDName, CStr(tModel.ColumnsRC(6).StoryID)})
        Assert.Equal("W2", tModel.WallObjs(2).IDName)
        ' The beams of each story join end to end, and the columns of a plan point stack.
        Assert.Equal({4, 5}, {tModel.ContBeamsRC.Count, tModel.ColStacksRC.Count})
    End Sub

    <Fact>
    Public Sub SafeExampleBeamsMeetingEndToEndMakeThreeContinuousBeams()
        StartApp("SAFE")
        Dim tDet As New cDetModelSAFE
        Assert.Equal(FunctionResponse.OK, tDet.GenerateMainModelFromFile(cAppDet.DetActivation.GetFileNameModel))
        Dim tModel As sSDModel = CType(tDet.GetSDModel(), sSDModel)
        Assert.Equal(3, tModel.ContBeams.Count)
        Dim tSeen As New List(Of String)
        For i As Integer = 1 To 3
            With tModel.ContBeams(i)
                tSeen.Add(String.Join(" ", .CLine.Pt1.X, .CLine.Pt1.Y, .CLine.Pt2.X, .CLine.Pt2.Y, .Beams.Count, .LowerCols.Count, .LowerWalls.Count))
            End With
        Next
        ' Start, end, beams joined, columns below and walls below on its line.
        Assert.Equal({"0 0 600 0 2 3 0", "0 480 600 480 2 2 1", "0 0 0 480 2 3 0"}, tSeen.ToArray())
    End Sub

    Private Function NewBeam(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ As Double) As sSDRCBeam
        Dim tBeam As New sSDRCBeam
        tBeam.CLine = New sLine2D(inX1, inY1, inX2, inY2)
        tBeam.OffsetZ = inZ
        tBeam.XSection.SectionType = ADIBeamSectionTypes.Rectangular
        tBeam.XSection.BotB = 12
        tBeam.XSection.Depth = 24
        Return tBeam
    End Function

    <Fact>
    Public Sub BeamsMeetingAtACornerOrAtAnotherLevelStayApart()
        StartApp("SAFE")
        Dim tModel As New sSDModel
        tModel.Beams = New sSDRCBeams(4)
        tModel.Beams.Items(1) = NewBeam(0, 0, 100, 0, 0)
        tModel.Beams.Items(2) = NewBeam(100, 0, 200, 0, 0)
        tModel.Beams.Items(3) = NewBeam(200, 0, 200, 100, 0)
        tModel.Beams.Items(4) = NewBeam(200, 0, 300, 0, -6)
        Assert.Equal(FunctionResponse.OK, tModel.GenerateAdditionalObjets())
        Assert.Equal(3, tModel.ContBeams.Count)
        Assert.Equal({2, 1, 1}, {tModel.ContBeams(1).Beams.Count, tModel.ContBeams(2).Beams.Count, tModel.ContBeams(3).Beams.Count})
        Assert.Equal({200.0, 100.0}, {tModel.ContBeams(2).CLine.Pt2.X, tModel.ContBeams(2).CLine.Pt2.Y})
    End Sub

    ' One development length in tension per code, as beam and mat detailing take it (basic length
    ' times the code's modifier, for an uncoated bottom bar), against the code's formula:
    ' ACI 318-05 12.2.3, ld = 3/40 fy / sqrt(fc) psi_s / ((cb + Ktr) / db) db, psi_s 0.8 for #6
    ' and smaller, fc 4000 psi, fy 60000 psi, (cb + Ktr) / db = 2;
    ' BS 8110, l = 0.95 fy db / (4 beta sqrt(fcu)) rounded up, type 1 deformed bars (beta 0.40),
    ' fy 460, fcu 25 MPa;
    ' IS 456 26.2.1, Ld = 0.87 fy db / (4 tau_bd), tau_bd 1.2 for M20 raised 60 % for deformed
    ' bars, fy 415 MPa.
    <Theory>
    <InlineData("ACI", 0.75, 4.0, 60.0, 1.5)>
    <InlineData("BS", 20 / 25.4, 25 / 6.894757889515779, 460 / 6.894757889515779, 3)>
    <InlineData("IS", 16 / 25.4, 20 / 6.894757889515779, 415 / 6.894757889515779, 3)>
    Public Sub DevelopmentLengthFollowsTheCodeFormula(ByVal inCode As String, ByVal inDb As Double, ByVal inFc As Double, ByVal inFy As Double, ByVal inSpacing As Double)
        Dim tExpected As Double
        Select Case inCode
            Case "ACI"
                cApp.DesignCodeRC = New cDsnCodeConcRC_ACI_05(inFc, inFy, 40)
                tExpected = 3 / 40 * 60000 / Math.Sqrt(4000) * 0.8 / 2 * inDb
            Case "BS"
                cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97(inFc, inFy, 40)
                tExpected = Math.Ceiling(0.95 * 460 / (4 * 0.4 * Math.Sqrt(25))) * inDb
            Case "IS"
                cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000(inFc, inFy, 40)
                tExpected = 0.87 * 415 * inDb / (4 * 1.2 * 1.6)
        End Select
        Dim tMat As New cDetObjMatRC
        Assert.Equal(tExpected, tMat.ComputeDevLength(inDb, 1.5, inSpacing, RebarLocations.Bottom), 6)
    End Sub

    ' IS 456 26.2.1.1, design bond stress by grade: M20 1.2, M25 1.4, M30 1.5, M35 1.7, M40 and
    ' above 1.9 (raised 60 % for deformed bars), fy 415 MPa.
    <Theory>
    <InlineData(20.0, 1.2)>
    <InlineData(25.0, 1.4)>
    <InlineData(30.0, 1.5)>
    <InlineData(35.0, 1.7)>
    <InlineData(40.0, 1.9)>
    Public Sub ISDevelopmentLengthTakesTheGradesBondStress(ByVal inFcMPa As Double, ByVal inTau As Double)
        cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000(inFcMPa / 6.894757889515779, 415 / 6.894757889515779, 40)
        Dim tMat As New cDetObjMatRC
        Assert.Equal(0.87 * 415 / (4 * inTau * 1.6), tMat.ComputeDevLength(1.0, 1.5, 3, RebarLocations.Bottom), 6)
    End Sub

    ' The widest bar spacing in a slab, in millimetres: three times the depth, but no more than
    ' 750 (BS 8110 3.12.11.2.7) or 300 (IS 456 26.3.3).
    <Theory>
    <InlineData("BS", 300.0, 750.0)>
    <InlineData("IS", 150.0, 300.0)>
    Public Sub SlabBarSpacingIsCappedByTheCode(ByVal inCode As String, ByVal inDepthMM As Double, ByVal inMaxMM As Double)
        If inCode = "BS" Then cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97() Else cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000()
        Assert.Equal(inMaxMM / 25.4, cApp.DesignCodeRC.MaxBarSpacing(RCMemberTypes.Slabs, 0.5, inDepthMM / 25.4, RebarLocations.Bottom), 6)
    End Sub

    ' The straight lip past a bend, in millimetres: BS 8666 end projection P (190 for a 20 mm bar)
    ' less the bend radius to the bar's axis (70 + 10) and half the bar; IS 456 26.2.2.1, 4 bar
    ' diameters for each 45 degrees less the bend radius (2.5 diameters) and half the bar.
    <Theory>
    <InlineData("BS", 20.0, 90.0, 100.0)>
    <InlineData("IS", 16.0, 90.0, 80.0)>
    <InlineData("IS", 10.0, 135.0, 90.0)>
    Public Sub BendLipFollowsTheCode(ByVal inCode As String, ByVal inDbMM As Double, ByVal inAngle As Double, ByVal inLipMM As Double)
        If inCode = "BS" Then cApp.DesignCodeRC = New cDsnCodeConcRC_BS_97() Else cApp.DesignCodeRC = New cDsnCodeConcRC_IS_456_2000()
        Assert.Equal(inLipMM / 25.4, cApp.DesignCodeRC.RebarBendExtension(inDbMM / 25.4, inAngle, RebarUsageTypes.Any), 6)
    End Sub

End Class

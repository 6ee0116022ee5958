''' <summary>
''' The analysis program's part of the library route, and no more: it writes its model file (here
''' a copy of the host sample), builds the activation, starts the detailer, hands it the model in
''' memory with the design strips and tendons its model file does not carry, saves the detailing,
''' asks for the slab and beam reinforcement provided at a few points and closes the detailer,
''' which writes the drawings, backup and return message files beside the model.
''' </summary>
Module Program

    Sub Main()
        Dim tSample As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "model.xml"))
        Dim tDir As String = Path.Combine(Path.GetTempPath(), "SelteVoHost")
        Directory.CreateDirectory(tDir)
        Dim tModel As String = Path.Combine(tDir, "model.xml")
        File.Copy(tSample, tModel, True)

        ' The activation the analysis program would write: which program, and its model file.
        Dim tAct As New sDetAppActivation(0)
        tAct.ProgName = "SAFE"
        tAct.DesignCodes = "ACI 318-05"
        tAct.GetFileNameModel = tModel

        Dim tDetailer As New cDetailerMain
        Console.WriteLine("InitializeDetailer: " & tDetailer.InitializeDetailer(tAct).ToString)

        ' The model as the analysis program holds it: what its model file carries (slab, drop,
        ' opening, beams, columns, wall, mat, footing) and what it hands over in memory only, the
        ' design strips and the tendon, read here from sections the program's file route skips.
        Dim tSDModel As New sSDModel
        tSDModel.FactLength = 1
        tSDModel.FactForce = 1
        Dim tXML As New cXMLFile(tModel, OpenMode.Input)
        Do Until tXML.EOF
            tXML.ReadNextLine()
            Select Case tXML.TagText
                Case "SAFEDetailingModel" : tSDModel.ReadFromXML(tXML, tXML.TagTextEnd)
                Case "RebarStrips" : tSDModel.RebarStrips.ReadFromXML(tXML, tXML.TagTextEnd)
                Case "Tendon"
                    tSDModel.Tendons = New sSDTendons(1)
                    tSDModel.Tendons.Items(1).ReadFromXML(tXML, tXML.TagTextEnd)
            End Select
        Loop
        tXML.CloseFile()
        ' The slab (group 0) and the mat (group 1) are detailed apart, each with the strips over it.
        ReDim tSDModel.Groups(2)
        tSDModel.Groups(1).GroupID = 0 : tSDModel.Groups(1).Name = "S1" : tSDModel.Groups(1).GroupFor = MemberTypes.Slab
        tSDModel.Groups(2).GroupID = 1 : tSDModel.Groups(2).Name = "M1" : tSDModel.Groups(2).GroupFor = MemberTypes.Mat

        Dim tDetModel As cDetailedModel = tDetailer.RunDetailing(tSDModel, Nothing, DetailingRunOpts.NewModelRunNew)
        Console.WriteLine("Detailed model: " & tDetModel.Caption)
        Console.WriteLine("Drawings: " & cAppDet.Drawings.Count.ToString)
        For i As Integer = 0 To cAppDet.Drawings.Count - 1
            Console.WriteLine("  " & cAppDet.Drawings(i).DrawingNo & "  " & cAppDet.Drawings(i).Caption & _
                              "  (" & cAppDet.Drawings(i).GrViews.Count.ToString & " views)")
        Next

        Dim tSaved As String = Path.Combine(tDir, "detailing.xml")
        Console.WriteLine("SaveDetailing: " & tDetailer.SaveDetailing(tSaved, True, True, True).ToString & "  " & tSaved)

        ' Points in model units, from slot 1 as the detailer reads them: four on the slab, one on the mat.
        Dim tX() As Double = {0, 150, 300, 450, 150, 900}
        Dim tY() As Double = {0, 120, 240, 360, 360, 180}
        Dim tN As Integer = tX.GetUpperBound(0)
        Dim tT1(tN), tT2(tN), tB1(tN), tB2(tN) As Double
        Dim tT1a(tN), tT2a(tN), tB1a(tN), tB2a(tN) As Double
        Dim tT1c(tN), tT2c(tN), tB1c(tN), tB2c(tN) As Double
        Dim tFound As Boolean = tDetModel.GetProvidedReinforcementSlab(tN, tX, tY, tT1, tT2, tB1, tB2, _
                                    tT1a, tT2a, tB1a, tB2a, tT1c, tT2c, tB1c, tB2c)
        Console.WriteLine("Provided slab reinforcement (area per unit width; found: " & tFound.ToString & "):")
        Console.WriteLine("       x       y      Top A      Top B   Bottom A   Bottom B")
        For j As Integer = 1 To tN
            Console.WriteLine(String.Format("{0,8:0.##}{1,8:0.##}{2,11:0.0000}{3,11:0.0000}{4,11:0.0000}{5,11:0.0000}", _
                                            tX(j), tY(j), tT1(j), tT2(j), tB1(j), tB2(j)))
        Next

        ' Points on the centre lines of the detailed beams: B1 along y = 0 and B2 along x = 0.
        Dim tBX() As Double = {0, 150, 300, 450, 0}
        Dim tBY() As Double = {0, 0, 0, 0, 120}
        Dim tBN As Integer = tBX.GetUpperBound(0)
        Dim tBT(tBN), tBB(tBN), tBTc(tBN), tBBc(tBN) As Double
        tFound = tDetModel.GetProvidedReinforcementBeam(tBN, tBX, tBY, tBT, tBB, tBTc, tBBc)
        Console.WriteLine("Provided beam reinforcement (area; found: " & tFound.ToString & "):")
        Console.WriteLine("       x       y        Top     Bottom")
        For j As Integer = 1 To tBN
            Console.WriteLine(String.Format("{0,8:0.##}{1,8:0.##}{2,11:0.0000}{3,11:0.0000}", tBX(j), tBY(j), tBT(j), tBB(j)))
        Next

        tDetailer.CloseApplication(Nothing)
        For Each tExt As String In {".csdb", ".csbk", ".csdo"}
            Dim tFile As String = Path.ChangeExtension(tModel, tExt)
            Console.WriteLine("Written: " & tFile & "  " & File.Exists(tFile).ToString)
        Next
        Console.WriteLine(File.ReadAllText(Path.ChangeExtension(tModel, ".csdo")))
    End Sub

End Module

' Models a plank as a set of mid-plane polygons with a thickness, a material, a reference point,
' its solids and an optional movement, and also a 1-based collection of planks. ApplyMovement
' moves the solids in place, either by a swing about the movement's reference line or by a slide
' along it. ReadFromXML and WriteToXML pass a plank through a cXMLFile and hand the mid-plane to
' ReadMidPlaneFromXML and WriteMidPlaneToXML, which use WritePolygonToXML for the polygons. Text
' comparison is case-insensitive, and this applies to every Select Case on tags and move types.
Option Compare Text

Partial Public Structure sGMPlank
    Dim MidPlane As sGMAreas
    Dim Thickness As Double
    Dim Material As String
    Dim RefPoint As sOriginPoint
    Dim Solids As sGMSolids
    Dim Movement As sMovement
    Dim Tag As String

    ''' <summary>
    ''' Starts from a value copy of the whole plank, then replaces only MidPlane with the result of
    ''' its own Duplicate call.
    ''' </summary>
    Function Duplicate() As sGMPlank
        Duplicate = Me
        Duplicate.MidPlane = MidPlane.Duplicate
    End Function
    ''' <summary>
    ''' Sets Movement.RelCurrVal to inVal and then moves Solids in place from where they currently
    ''' are, so repeated calls add up. A MoveType other than Swing or Slide, compared
    ''' case-insensitively, changes nothing.
    ''' </summary>
    Function ApplyMovement(ByVal inVal As Double)
        Select Case Movement.MoveType
            Case "Swing"
                Dim TC, TS As Double
                Dim RotMat As New sMatrix
                ' RelCurrVal must be set before CurrValAbsolute is read, because the angle comes
                ' from it. For example, MinVal 0, MaxVal 90 and inVal 0.5 give 45, so the rotation
                ' uses -45 degrees.
                Movement.RelCurrVal = inVal
                Dim ang As Double = -Movement.CurrValAbsolute
                Dim AProp As sVector3 = Movement.RefLine.GetDirectionVector
                ' Shifts the solids so that RefLine.Pt1 sits at the origin. The matching move at
                ' the end puts them back, so the turn happens about the reference line and not
                ' about the global origin.
                Solids.Move(-Movement.RefLine.Pt1.Model.X, -Movement.RefLine.Pt1.Model.Y, -Movement.RefLine.Pt1.Model.Z)
                ' The aligning transform is skipped when both X and Y of the line direction pass
                ' cApp.IsEqual against 0.001. The same test guards the reverse transform below, so
                ' the two transforms are either both applied or both skipped.
                If cApp.IsEqual(CDbl(AProp.X), 0.001) And cApp.IsEqual(CDbl(AProp.Y), 0.001) Then
                    'template is at 0,0 to translate to Z=0
                Else
                    'translate solids to reference line
                    RotMat = GetMatrixForGlobalZToVector(AProp)
                    Solids.TransformByMatrix(RotMat)
                End If
                ' RotateAboutZ takes the cosine and sine of the angle in radians, not the angle
                ' itself.
                TC = Math.Cos(cApp.DegToRadDouble(ang)) : TS = Math.Sin(cApp.DegToRadDouble(ang))
                Solids.RotateAboutZ(TC, TS)
                If cApp.IsEqual(CDbl(AProp.X), 0.001) And cApp.IsEqual(CDbl(AProp.Y), 0.001) Then
                    'template is at 0,0 to translate to Z=0
                Else
                    'translate solids back from reference line
                    RotMat = GetMatrixForVectorToGlobalZ(AProp)
                    Solids.TransformByMatrix(RotMat)       'go back
                End If
                Solids.Move(Movement.RefLine.Pt1.Model.X, Movement.RefLine.Pt1.Model.Y, Movement.RefLine.Pt1.Model.Z)

            Case "Slide"
                Dim Tval As Double
                Dim RotMat As New sMatrix
                Movement.RelCurrVal = inVal
                ' Unlike Swing, the slide distance is inVal itself, and MinVal and MaxVal play no
                ' part.
                Tval = Movement.RelCurrVal
                Dim AProp As sVector3 = Movement.RefLine.GetDirectionVector
                Solids.Move(-Movement.RefLine.Pt1.Model.X, -Movement.RefLine.Pt1.Model.Y, -Movement.RefLine.Pt1.Model.Z)
                If cApp.IsEqual(CDbl(AProp.X), 0.001) And cApp.IsEqual(CDbl(AProp.Y), 0.001) Then
                    'template is at 0,0 to translate to Z=0
                Else
                    'translate solids to reference line
                    RotMat = GetMatrixForGlobalZToVector(AProp)
                    Solids.TransformByMatrix(RotMat)
                End If
                ' In the aligned frame the slide runs along local Y. For example, inVal 25 moves
                ' the solids 25 units before they are turned and shifted back.
                Solids.Move(0, Tval, 0)
                If cApp.IsEqual(CDbl(AProp.X), 0.001) And cApp.IsEqual(CDbl(AProp.Y), 0.001) Then
                    'template is at 0,0 to translate to Z=0
                Else
                    'translate solids back from reference line
                    RotMat = GetMatrixForVectorToGlobalZ(AProp)
                    Solids.TransformByMatrix(RotMat)       'go back
                End If
                Solids.Move(Movement.RefLine.Pt1.Model.X, Movement.RefLine.Pt1.Model.Y, Movement.RefLine.Pt1.Model.Z)

        End Select
    End Function
    ''' <summary>
    ''' Reads tags until '/Plank', inEndTag or end of file. Unknown tags are skipped, and any field
    ''' whose tag is absent keeps its current value.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "MidPlane"
                    ' This end tag differs in case from the '/MidPlane' that WriteMidPlaneToXML
                    ' writes. Option Compare Text makes the match case-insensitive, so the two
                    ' still match.
                    ReadMidPlaneFromXML(inFile, "/MidPLane")
                Case "Movement"          'for AutoSim
                    Movement.ReadFromXML(inFile, "/Movement")
                Case "Thickness"
                    Thickness = inFile.ValDouble
                Case "Material"
                    Material = inFile.ValString
                Case "/Plank", inEndTag
                    Exit Do
            End Select
        Loop

    End Function
    ''' <summary>
    ''' Writes only MidPlane, Thickness and Material inside a Plank node. ReadFromXML also accepts a
    ''' Movement node, but this method does not write one.
    ''' </summary>
    Function WriteToXML(ByRef inFile As cXMLFile, _
                        ByVal inTabs As Integer) As Boolean
        WriteToXML = Nothing
        With inFile
            .WriteNodeStart("Plank", inTabs)
            WriteMidPlaneToXML(inFile, inTabs + 1)
            .WriteValueLine("Thickness", Me.Thickness, inTabs + 1)
            .WriteValueLine("Material", Me.Material, inTabs + 1)
            .WriteNodeEnd("Plank", inTabs)
        End With
    End Function
    ''' <summary>
    ''' Each area as a node inTag holding its model points, one Pt attribute line (X, Y, Z) each.
    ''' ReadMidPlaneFromXML reads them back.
    ''' </summary>
    Function WritePolygonToXML(ByVal inAreas As sGMAreas, ByVal inTag As String, ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        For i As Integer = 1 To inAreas.Count
            inFile.WriteNodeStart(inTag, inTabs)
            For k As Integer = 1 To inAreas.Areas(i).Points.Count
                inAreas.Areas(i).Points(k).Model.WriteToXML(inFile, inTabs + 1, "Pt")
            Next
            inFile.WriteNodeEnd(inTag, inTabs)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads what WriteMidPlaneToXML writes, up to inEndTag: the polygons into MidPlane and the
    ''' translation, rotation and normal into RefPoint.
    ''' </summary>
    Function ReadMidPlaneFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Discards any areas already held. RefPoint is not reset, so only the Translation,
        ' Rotation and Normal lines that are present overwrite it.
        MidPlane = New sGMAreas(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Polygon"
                    Dim oArea As New sGMArea
                    oArea.Points = New sGMPoints(0)
                    oArea.Alive = True
                    ' Collects Pt lines until '/Polygon'. Other tags inside a polygon are ignored.
                    Do While Not inFile.EOF
                        inFile.ReadNextLine()
                        If inFile.TagText = "Pt" Then
                            Dim oPt As New sGMPoint(0, 0, 0)
                            oPt.Model.FromAttrPairList(inFile.AttributesPairString(","))
                            oArea.Points.Add(oPt)
                        ElseIf inFile.TagText = "/Polygon" Then
                            Exit Do
                        End If
                    Loop
                    ' The array is 1-based, so slot 0 is left as Nothing and the area just read
                    ' sits at index 1.
                    MidPlane.AddAreas(New sGMArea() {Nothing, oArea})
                Case "Translation" : RefPoint.Point.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Rotation" : RefPoint.Rot.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Normal" : RefPoint.Normal.FromAttrPairList(inFile.AttributesPairString(","))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    Function WriteMidPlaneToXML(ByRef inFile As cXMLFile, _
                           ByVal inTabs As Integer) As Boolean
        WriteMidPlaneToXML = Nothing
        With inFile
            .WriteNodeStart("MidPlane", inTabs)
            WritePolygonToXML(MidPlane, "Polygon", inFile, inTabs + 1)
            .WriteAttributeLine("Translation", inTabs + 1, _
                               "X", Me.RefPoint.Point.X.ToString, _
                               "Y", Me.RefPoint.Point.Y.ToString, _
                               "Z", Me.RefPoint.Point.Z.ToString)
            .WriteAttributeLine("Rotation", inTabs + 1, _
                               "X", Me.RefPoint.Rot.X.ToString, _
                               "Y", Me.RefPoint.Rot.Y.ToString, _
                               "Z", Me.RefPoint.Rot.Z.ToString)
            .WriteAttributeLine("Normal", inTabs + 1, _
                               "X", Me.RefPoint.Normal.X.ToString, _
                               "Y", Me.RefPoint.Normal.Y.ToString, _
                               "Z", Me.RefPoint.Normal.Z.ToString)
            .WriteNodeEnd("MidPlane", inTabs)
        End With
    End Function

End Structure

Public Structure sGMPlanks
    Dim Planks() As sGMPlank
    Dim Tag As String
    Sub New(ByVal inCount As Integer)
        ' ReDim takes the upper bound, so New(3) gives slots 0 to 3 and a Count of 3.
        ReDim Planks(inCount)
    End Sub
    Function Count() As Integer
        Count = 0
        If Planks IsNot Nothing Then
            ' The upper bound equals the count because slot 0 is not used. When Planks is Nothing,
            ' the count is 0.
            Count = Planks.GetUpperBound(0)
        End If
    End Function
    Default Public Property Item(ByVal Index As Integer) As sGMPlank
        Get
            ' Index is used as given, so 1 is the first plank and 0 returns the unused slot.
            Return Planks(Index)
        End Get
        Set(ByVal value As sGMPlank)
            Planks(Index) = value
        End Set
    End Property
    Function Duplicate() As sGMPlanks
        Duplicate = Me
        Dim N As Integer = Count()
        ' Gives the copy a new array with the same upper bound, so storing into the copy's slots
        ' leaves this array untouched. Slot 0 stays at its default.
        ReDim Duplicate.Planks(N)
        For ii As Integer = 1 To N
            Duplicate.Planks(ii) = Planks(ii).Duplicate
        Next 'ii
    End Function
End Structure

' Models design beams and groups them into continuous beams. sSDRCBeam holds one beam's
' centerline, cross section, material, offsets and design points, and it reads and writes them as
' XML. sSDRCBeams keeps the beams in an array used from index 1 and saves and restores them. Its
' GetContinuousBeams chains straight beams that meet end to end and share a line, OffsetZ and key
' section sizes. FindContBeamOnRight and FindContBeamOnLeft grow each chain through a shared
' isJoined array and record the chain as a space-separated index string. Each chain is then copied
' into sSDRCContBeams with merged materials, one cross-section range and re-based design point
' distances.
Option Compare Text
Public Structure sSDXSRange
    Implements IComparable
    Public XS As sSDBeamXS
    Public X1 As Double
    ''' <summary>
    ''' Length takes the absolute difference, so X1 and X2 may be given in either order.
    ''' </summary>
    Public X2 As Double
    ''' <summary>
    ''' Lines representing the portions of the beam in the slab in plan and profile views
    ''' </summary>
    Public InSlabLins As sLines2D

    ''' <summary>
    ''' InSlabLins is not set here.
    ''' </summary>
    Public Sub New(ByVal inXS As sSDBeamXS, ByVal inX1 As Double, ByVal inX2 As Double)
        XS = inXS
        X1 = inX1
        X2 = inX2
    End Sub

    Public Function Length() As Double
        Length = Math.Abs(X2 - X1)
    End Function

    ''' <summary>
    ''' Gives PartailMatch when both ranges have equal length and cApp.CompareObjectsMatch matches
    ''' their sections, and None otherwise. X1 is not compared, so equal-length ranges at different
    ''' positions still match.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim aResult As ObjectCompareResults = ObjectCompareResults.None
        Dim aOtherItem As sSDXSRange
        Dim aTol As Double
        Try
            aOtherItem = CType(obj, sSDXSRange)
            aTol = cApp.Tol.PointMerge
            If cApp.IsEqual(Length(), aOtherItem.Length()) Then
                If cApp.CompareObjectsMatch(XS, aOtherItem.XS, False) Then
                    aResult = ObjectCompareResults.PartailMatch
                End If
            End If
        Catch ex As Exception

        End Try
        CompareTo = aResult
    End Function

End Structure
''' <summary>
''' Beam representation used for interactive reinforced concrete or composite beam/girder design
''' </summary>
''' <history>
''' 10-23-2009 baseline
''' </history>
''' <remarks></remarks>
Public Structure sSDRCBeam
    Public ModelID As String
    Public IDName As String
    Public Caption As String
    Public GroupID As Integer
    Public SectionID As String
    ''' <summary>
    ''' Pt1 is the origin for plan polygons and for design point distances.
    ''' </summary>
    Public CLine As sLine2D
    Public XSection As sSDBeamXS
    ''' <summary>
    ''' Long term material properties
    ''' </summary>
    ''' <remarks></remarks>
    Public MatProps As sMatPropRC

    ''' <summary>
    ''' Vertical offset of the centerline
    ''' </summary>
    ''' <remarks></remarks>
    Public OffsetZ As Double

    ''' <summary>
    ''' Horizontal offset from the end of the centerline on the left
    ''' </summary>
    ''' <remarks></remarks>
    Public OffsetI As Double

    ''' <summary>
    ''' Horizontal offset from the end of the centerline on the right
    ''' </summary>
    ''' <remarks></remarks>
    Public OffsetJ As Double

    ''' <summary>
    ''' Offset of the local 2 coordindate
    ''' </summary>
    ''' <remarks></remarks>
    Public Offset2 As Double
    ''' <summary>
    ''' Offset of the local 3 coordindate
    ''' </summary>
    ''' <remarks></remarks>
    Public Offset3 As Double
    ''' <summary>
    ''' Mirror the local 2 coordindate
    ''' </summary>
    ''' <remarks></remarks>
    Public Mirror2 As Boolean
    ''' <summary>
    ''' Mirror the local 3 coordindate
    ''' </summary>
    ''' <remarks></remarks>
    Public Mirror3 As Boolean
    ''' <summary>
    ''' Points along the centerline for which design stations (cut planes) will be defined
    ''' </summary>
    ''' <remarks></remarks>
    Public DesignPts As sSDBeamDesignPoints

    ''' <summary>
    ''' Cardinal point of the beam
    ''' </summary>
    Public CardinalPoint As SectionCardinalPoints
    ''' <summary>
    ''' True if the analyst has chosen not to design (and draw) the beam
    ''' </summary>
    Public NoDesign As Boolean  'if the user wants to bypass the design for this beam

    ''' <summary>
    ''' Tag assigned by the most recent query
    ''' </summary>
    Public Tag As String
    ''' <summary>
    ''' Duplicate this beam
    ''' </summary>
    Public Function Duplicate() As sSDRCBeam
        ' sSDRCBeam is a structure, so this returns a value copy of its fields. Any field of a
        ' reference type still points at the same object in both copies.
        Return Me
    End Function
    ''' <summary>
    ''' Builds plan-view rectangles in local coordinates, with x along the centerline starting at
    ''' OffsetI and y centred on it, then rotates them and moves them to Pt1. Only Rectangular and
    ''' Tee produce polygons; other types return the empty collection created above.
    ''' </summary>
    Public Function GetPolygonsInPlan() As sPolygons2D
        Dim aExt As Double
        Dim aLen As Double
        Dim aPolys As New sPolygons2D
        Dim aRect As sRectangle2D
        Dim aPoly As sPolygon2D
        Dim aAngle As Double
        ' The drawn length excludes both end offsets, e.g. a 6000 centerline with offsets 200 and
        ' 300 gives 5500.
        aLen = CLine.Length() - (OffsetI + OffsetJ)
        Select Case XSection.SectionType
            Case ADIBeamSectionTypes.Rectangular
                aPolys = New sPolygons2D(2)
                aExt = Math.Max(XSection.TopB, XSection.BotB)
                aRect = New sRectangle2D(OffsetI, -aExt / 2, aLen, aExt)
                aPoly = New sPolygon2D(aRect)
                aPolys(1) = aPoly
                aRect = New sRectangle2D(OffsetI, -aExt / 2, aLen, aExt)
                aPoly = New sPolygon2D(aRect)
                aPolys(2) = aPoly
                ' The two rectangles are identical in plan and differ only in level: the first is
                ' at OffsetZ and the second is Depth below it.
                aPolys.Polygons(1).LevelZ = OffsetZ
                aPolys.Polygons(2).LevelZ = OffsetZ - XSection.Depth
            Case ADIBeamSectionTypes.Tee
                aPolys = New sPolygons2D(2)
                ' A tee is drawn at BotB only, so the plan shows the web width and not the flange.
                aExt = XSection.BotB
                aRect = New sRectangle2D(OffsetI, -aExt / 2, aLen, aExt)
                aPoly = New sPolygon2D(aRect)
                aPolys(1) = aPoly
                aRect = New sRectangle2D(OffsetI, -aExt / 2, aLen, aExt)
                aPoly = New sPolygon2D(aRect)
                aPolys(2) = aPoly
                aPolys.Polygons(1).LevelZ = OffsetZ
                aPolys.Polygons(2).LevelZ = OffsetZ - XSection.Depth
        End Select
        aAngle = CLine.AngleDeg
        ' The rotation uses the negative of the centerline angle in degrees, the same sign as
        ' WidthAlongLine.
        aPolys.Rotate(-aAngle)
        aPolys.Move(CLine.Pt1.X, CLine.Pt1.Y)
        GetPolygonsInPlan = aPolys
    End Function
    ''' <summary>
    ''' Only the fields written here survive a round trip. IDName, OffsetI, OffsetJ, Offset2,
    ''' Offset3, the mirror flags and CardinalPoint come back as defaults after ReadFromXML.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            .WriteValueLine("ModelID", ModelID, inTabs + 1)
            .WriteValueLine("Caption", Caption, inTabs + 1)
            .WriteValueLine("OffsetZ", cApp.DblToStr(OffsetZ), inTabs + 1)
            .WriteValueLine("NotDesigned", NoDesign.ToString(), inTabs + 1)
            .WriteAttributeLine("Pt1", inTabs + 1, "X", cApp.DblToStr(CLine.Pt1.X), "Y", cApp.DblToStr(CLine.Pt1.Y))
            .WriteAttributeLine("Pt2", inTabs + 1, "X", cApp.DblToStr(CLine.Pt2.X), "Y", cApp.DblToStr(CLine.Pt2.Y))
            ' No flag is written for the curve; ReadFromXML sets HasCurve when it meets the
            ' CurveSegment node, so the node's presence carries it.
            If CLine.HasCurve = True Then
                CLine.CurveSegment.WriteToXML(inFile, inTabs + 1, "CurveSegment")
            End If
            MatProps.WriteToXML(inFile, inTabs + 1, "RCMaterialProps")
            XSection.WriteToXML(inFile, inTabs + 1, "SDBeamXS")
            DesignPts.WriteToXML(inFile, inTabs + 1, "SDBeamDesignPoints")
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads back what WriteToXML writes. Design point distances are measured again from Pt1.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Nested readers are given the current closing tag so each one consumes its own node.
        ' Missing X or Y attributes fall back to 0. The result is True even if the file ends
        ' before inEndTag.
        Dim aList() As String
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID" : ModelID = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "OffsetZ" : OffsetZ = inFile.ValDouble
                Case "NotDesigned" : NoDesign = inFile.ValBool
                Case "Pt1"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt1.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt1.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "Pt2"
                    aList = inFile.AttributesPairString(",")
                    CLine.Pt2.X = cXMLFile.FindDblAttrFromPairList(aList, "X", 0)
                    CLine.Pt2.Y = cXMLFile.FindDblAttrFromPairList(aList, "Y", 0)
                Case "CurveSegment"
                    CLine.CurveSegment.ReadFromXML(inFile, inFile.TagTextEnd)
                    CLine.HasCurve = True
                Case "RCMaterialProps" : MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDBeamXS" : XSection.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDBeamDesignPoints" : DesignPts.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ' Distances are computed only after the end tag, so Pt1 and every design point
                    ' are read whatever their order in the file.
                    ComputeDesignPointDist()
                    Exit Do
            End Select
        Loop
        Return True
    End Function
    ''' <summary>
    ''' Each design point measures its distance from Pt1. A beam with no design points is left
    ''' unchanged.
    ''' </summary>
    Private Function ComputeDesignPointDist() As Boolean
        Dim J As Integer
        Dim aCnt As Integer
        Dim aX0 As Double
        Dim aY0 As Double
        aCnt = DesignPts.Count
        aX0 = CLine.Pt1.X
        aY0 = CLine.Pt1.Y
        For J = 1 To aCnt
            DesignPts.Items(J).ComputeDistance(aX0, aY0)
        Next J

    End Function
End Structure
''' <summary>
''' A collection of continuous beam objects
''' </summary>
Public Structure sSDRCBeams
    Public IDName As String
    ''' <summary>
    ''' Used from index 1; slot 0 is allocated but skipped by every loop here. New(5) gives usable
    ''' slots 1 to 5.
    ''' </summary>
    Public Items() As sSDRCBeam
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    ''' <summary>
    ''' The upper bound doubles as the count. An unallocated array leaves the Integer default of 0.
    ''' </summary>
    Public Function Count() As Integer
        If Items IsNot Nothing Then
            Count = Items.GetUpperBound(0)
        End If
    End Function
    ''' <summary>
    ''' Accepts indexes 0 to Count. Outside that range, reading returns an empty beam and writing is
    ''' ignored.
    ''' </summary>
    Default Public Property Beams(ByVal Index As Integer) As sSDRCBeam
        Get
            If Index >= 0 AndAlso Index <= Count() Then
                Return Items(Index)
            Else
                Beams = New sSDRCBeam
            End If
        End Get
        Set(ByVal value As sSDRCBeam)
            If Index >= 0 AndAlso Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Function GetPolygonsInPlan() As sPolygons2D
        Dim J As Integer
        Dim aPolys As New sPolygons2D
        For J = 1 To Count()
            aPolys.Add(Items(J).GetPolygonsInPlan)
        Next J
        GetPolygonsInPlan = aPolys
    End Function
    ''' <summary>
    ''' Get one or more continuous beams that have been defined as slab strips
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetContinuousBeams() As sSDRCContBeams
        Dim aIndexes() As Integer
        Dim aListOfListsIndex(0) As String
        Dim aCnt As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim aConGrpID As Integer
        Dim aIndex As Integer
        Dim aMaxIndex As Integer = 0
        Dim aOldConList As String
        Dim aConBeams As sSDRCContBeams
        Dim aXSRangeCnt As Integer
        Dim aIsDone() As Boolean = {False}
        Dim aCnt2 As Integer
        Dim aLen As Double
        aMaxIndex = Count()
        ReDim aIsDone(aMaxIndex)
        'Loop through all the beams to gather beams with the same ContBeamID into a single list
        For J = 1 To aMaxIndex
            If Not aIsDone(J) And Not Items(J).NoDesign Then
                aIsDone(J) = True
                aConGrpID += 1
                ReDim Preserve aListOfListsIndex(aConGrpID)
                ' Str gives positive numbers a leading space, and the helpers add a separating
                ' space. Right neighbours are appended and left neighbours are prepended, so the
                ' string runs from the first beam's Pt1 to the last beam's Pt2.
                aOldConList = Str(J)
                FindContBeamOnRight(aOldConList, J, aIsDone)
                FindContBeamOnLeft(aOldConList, J, aIsDone)
                aListOfListsIndex(aConGrpID) = aOldConList
            End If
        Next J
        'convert the list of continuous beam member lists to member arrays and copy the beams to the master list of continuous beams
        'First Count the total number of continuous beam list members to allocate the master list

        aConBeams = New sSDRCContBeams(aConGrpID)
        For I = 1 To aConGrpID
            aOldConList = aListOfListsIndex(I)
            ' Entries 1 to UBound are used as the chain's beam indexes, in order along the chain.
            aIndexes = ParseListToArray(aOldConList)
            aCnt = UBound(aIndexes)
            If aCnt > 0 Then
                With aConBeams.Items(I)
                    .IDName = cApp.FormatSeqNumber("", I, aConGrpID)
                    .Caption = cApp.FormatSeqNumber("CB-", I, aConGrpID)
                    ' The material starts as the first beam's, and the loop below raises it to the
                    ' strongest ConcFc, RebarFy and RebarFys and lowers it to the smallest covers
                    ' in the chain. For example, ConcFc 30 and 40 give 40, and CoverB 40 and 25
                    ' give 25.
                    .MatProps = Items(aIndexes(1)).MatProps
                    'allocate the design beam array, add the beams from the Project array to the design beam array
                    ReDim .Beams.Items(aCnt)
                    For J = 1 To aCnt
                        K = aIndexes(J)
                        .Beams(J) = Items(K).Duplicate
                    Next J
                    ' The chain's centerline runs from the first beam's start to the last beam's
                    ' end, which is valid because the helpers only join collinear, touching beams.
                    .CLine.Pt1 = Items(aIndexes(1)).CLine.Pt1
                    .CLine.Pt2 = Items(aIndexes(aCnt)).CLine.Pt2

                    ' The helpers only join beams with equal OffsetZ, so any member's value would
                    ' be the same.
                    .OffsetZ = Items(aIndexes(aCnt)).OffsetZ
                    .Offset1 = Items(aIndexes(1)).OffsetI
                    .Offset2 = Items(aIndexes(aCnt)).OffsetJ
                    'Assign the X-section range from start to end
                    aXSRangeCnt = 1
                    ReDim .XSRange(aXSRangeCnt)
                    .XSRange(aXSRangeCnt).XS = Items(aIndexes(1)).XSection
                    .XSRange(aXSRangeCnt).X1 = 0
                    .XSRange(aXSRangeCnt).X2 = .CLine.Length()
                    'Assign the material properties, keeping the highest grade of concrete used 
                    For J = 1 To aCnt
                        K = aIndexes(J)
                        .MatProps.ConcFc = Math.Max(.MatProps.ConcFc, Items(K).MatProps.ConcFc)
                        .MatProps.RebarFy = Math.Max(.MatProps.RebarFy, Items(K).MatProps.RebarFy)
                        .MatProps.RebarFys = Math.Max(.MatProps.RebarFys, Items(K).MatProps.RebarFys)
                        .MatProps.CoverB = Math.Min(.MatProps.CoverB, Items(K).MatProps.CoverB)
                        .MatProps.CoverT = Math.Min(.MatProps.CoverT, Items(K).MatProps.CoverT)
                        .MatProps.CoverS = Math.Min(.MatProps.CoverS, Items(K).MatProps.CoverS)
                    Next J

                    'Assign the design points by copying them from the DesignBeams array to the ContBeams array
                    aCnt2 = 0
                    For J = 1 To aCnt
                        K = aIndexes(J)
                        aCnt2 = aCnt2 + Items(K).DesignPts.Count
                    Next J
                    ReDim .DesignPts.Items(aCnt2)
                    aLen = 0
                    aCnt2 = 0
                    For J = 1 To aCnt
                        K = aIndexes(J)
                        For aIndex = 1 To Items(K).DesignPts.Count
                            aCnt2 += 1
                            .DesignPts.Items(aCnt2) = Items(K).DesignPts(aIndex)
                            .DesignPts.Items(aCnt2).Dist = aLen + Items(K).DesignPts(aIndex).Dist
                        Next aIndex
                        aLen = aLen + Items(K).CLine.Length()
                    Next J
                End With
            End If
        Next I
        Return aConBeams
    End Function
    ''' <summary>
    ''' Find the continuous beams on the right
    ''' </summary>
    ''' <param name="oldConList"></param>
    ''' <param name="curIndex"></param>
    ''' <param name="isJoined"></param>
    ''' <remarks></remarks>
    Private Sub FindContBeamOnRight(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean)
        Dim aMaxIndex As Integer
        Dim aIndexR As Integer
        Dim aPtA1 As sPoint2D
        Dim aPtA2 As sPoint2D
        Dim aPtB1 As sPoint2D
        Dim aPtB2 As sPoint2D
        aMaxIndex = UBound(isJoined)
        aPtA1 = Me.Items(curIndex).CLine.Pt1
        aPtA2 = Me.Items(curIndex).CLine.Pt2
        For aIndexR = 1 To aMaxIndex
            If isJoined(aIndexR) = True Then Continue For
            aPtB1 = Items(aIndexR).CLine.Pt1
            If aPtA2.CheckOnPoint(aPtB1) = True Then
                aPtB2 = Items(aIndexR).CLine.Pt2
                If CheckThreePointsColinear2D(aPtA1, aPtA2, aPtB2) = True Then
                    If Items(aIndexR).CLine.HasCurve = True Then Continue For
                    If Items(curIndex).OffsetZ <> Items(aIndexR).OffsetZ Then
                        Continue For
                    End If
                    With Items(curIndex)
                        If .XSection.SectionType <> Items(aIndexR).XSection.SectionType Then
                            Continue For
                        End If
                        If .XSection.Depth2 <> Items(aIndexR).XSection.Depth2 Then
                            Continue For
                        End If
                        If .XSection.BotB <> Items(aIndexR).XSection.BotB Then
                            Continue For
                        End If
                    End With
                    oldConList = oldConList & " " & Str(aIndexR)
                    isJoined(aIndexR) = True
                    FindContBeamOnRight(oldConList, aIndexR, isJoined)
                    Exit Sub
                End If
            End If
        Next aIndexR
    End Sub
    ''' <summary>
    ''' Find the continuous beams on the left
    ''' </summary>
    ''' <param name="oldConList"></param>
    ''' <param name="curIndex"></param>
    ''' <param name="isJoined"></param>
    ''' <remarks></remarks>
    Private Sub FindContBeamOnLeft(ByRef oldConList As String, ByRef curIndex As Integer, ByRef isJoined() As Boolean)
        Dim aMaxIndex As Integer
        Dim aIndexL As Integer
        Dim aPtA1 As sPoint2D
        Dim aPtA2 As sPoint2D
        Dim aPtB1 As sPoint2D
        Dim aPtB2 As sPoint2D
        aMaxIndex = UBound(isJoined)
        aPtA1 = Me.Items(curIndex).CLine.Pt1
        aPtA2 = Me.Items(curIndex).CLine.Pt2
        For aIndexL = 1 To aMaxIndex
            If isJoined(aIndexL) = True Then Continue For
            aPtB2 = Items(aIndexL).CLine.Pt2
            If aPtA1.CheckOnPoint(aPtB2) = True Then
                aPtB1 = Items(aIndexL).CLine.Pt1
                If CheckThreePointsColinear2D(aPtB1, aPtA1, aPtA2) = True Then
                    If Items(aIndexL).CLine.HasCurve = True Then Continue For
                    If Items(curIndex).OffsetZ <> Items(aIndexL).OffsetZ Then
                        Continue For
                    End If
                    With Items(curIndex)
                        If .XSection.SectionType <> Items(aIndexL).XSection.SectionType Then
                            Continue For
                        End If
                        If .XSection.Depth2 <> Items(aIndexL).XSection.Depth2 Then
                            Continue For
                        End If
                        If .XSection.BotB <> Items(aIndexL).XSection.BotB Then
                            Continue For
                        End If
                    End With
                    oldConList = Str(aIndexL) & " " & oldConList
                    isJoined(aIndexL) = True
                    FindContBeamOnLeft(oldConList, aIndexL, isJoined)
                    Exit Sub
                End If
            End If
        Next aIndexL
    End Sub
    ''' <summary>
    ''' Each beam is written as its own SDRCBeam node, from index 1 to Count. The collection's
    ''' IDName is not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        Dim J As Integer
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For J = 1 To Me.Count
                Me.Items(J).WriteToXML(inFile, inTabs + 1, "SDRCBeam")
            Next J
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' The array grows in steps of ten and is trimmed to the number read, so Count afterwards
    ''' equals that number. Twelve beams grow it from 0..10 to 0..21 at the eleventh, then trim it
    ''' to 0..12. The final trim also runs if the file ends before inEndTag, and with no beams only
    ''' slot 0 remains.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aCnt As Integer
        aCnt = 10
        ReDim Items(aCnt)
        aCnt = 0
        While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "SDRCBeam"
                    aCnt = aCnt + 1
                    If aCnt > Items.GetUpperBound(0) Then
                        ReDim Preserve Items(aCnt + 10)
                    End If
                    Items(aCnt).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    ReDim Preserve Items(aCnt)
                    Exit While
            End Select
        End While
        ReDim Preserve Items(aCnt)
    End Function
End Structure

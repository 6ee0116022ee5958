' Holds the value types and 1-based collections used in reinforced concrete beam design:
' continuous beams, points of required and provided steel, per-end rule settings, and peaks of
' steel demand with the bars placed for them. Every collection reserves slot 0 and reports its
' upper bound as Count, so loops run from 1 to Count. Beams are first trimmed at their ends by
' ComputeEndOffsets, then grouped by GroupSimilarBeams, which sets the master links that
' AssignIDNameFromPrefs later renumbers. Peaks turn their bars into elevation polylines and
' callouts and read and write them as XML. Option Compare Text makes every string and tag
' comparison here case-insensitive.
Option Compare Text

''' <summary>
''' Collection of continuous beams; Items(0) is never used and entries live at 1..Count.
''' </summary>
Public Structure sSDRCContBeams
    Public Items() As sSDRCContBeam
    Public Sub New(ByVal inCount As Integer)
        ' Creates inCount+1 slots so that indices 1..inCount are usable; for example, New(3) gives
        ' Items(0..3) and Count 3.
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        ' When Items is Nothing the function falls through and returns the default 0, so Add works
        ' on a collection that was never sized.
        If Not Items Is Nothing Then Return Items.GetUpperBound(0)
    End Function
    Public Sub Add(ByVal inObj As sSDRCContBeam)
        ' Appends at Count+1; on an unsized collection this creates Items(0..1) and stores the
        ' beam at 1.
        Dim inCount As Integer = Me.Count() + 1
        ReDim Preserve Items(inCount)
        Items(inCount) = inObj
    End Sub
    ''' <summary>
    ''' Appends entries 1..Count of the other collection after the existing ones, reading them
    ''' through its default property.
    ''' </summary>
    Public Sub Add(ByVal inObjs As sSDRCContBeams)
        Dim oldCount As Integer = inObjs.Count()
        Dim inCount As Integer = Me.Count()
        ReDim Preserve Items(inCount + oldCount)
        For i As Integer = 1 To oldCount
            Items(inCount + i) = inObjs(i)
        Next
    End Sub
    ''' <summary>
    ''' Accepts index 0 as well, unlike the peak collection, which starts at 1; an out-of-range get
    ''' returns a default-valued beam and an out-of-range set is silently ignored.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sSDRCContBeam
        Get
            Dim inCount As Integer = Me.Count()
            If Index > -1 AndAlso Index <= inCount Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal value As sSDRCContBeam)
            Dim inCount As Integer = Me.Count()
            If Index > -1 AndAlso Index <= inCount Then
                Items(Index) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Fills StartOffset and EndOffset of every beam by evaluating ComputeOffsetAtEnd at each end
    ''' of its centreline; the beams are edited in place in the array.
    ''' </summary>
    Public Function ComputeEndOffsets() As FunctionResponse
        Dim intReturn As FunctionResponse
        Dim inCount As Integer = Me.Count()
        Dim inCLine As sLine2D
        For i As Integer = 1 To inCount
            inCLine = Items(i).CLine
            Items(i).StartOffset = ComputeOffsetAtEnd(i, inCLine.Pt1)
            Items(i).EndOffset = ComputeOffsetAtEnd(i, inCLine.Pt2)
        Next
        Return intReturn
    End Function
    ''' <summary>
    ''' Finds how far the beam inID is cut back at point inPt1, in three stages. If a near-collinear
    ''' beam at about the same level starts or ends at the point, the beam runs through and the
    ''' offset is 0. Otherwise the offset is half the largest bottom width of any other beam whose
    ''' centreline passes through the point. If no such beam exists, it is half the largest width,
    ''' measured along this beam, of the lower columns centred there. Example: crossing beams with
    ''' BotB 300 and 400 give 200.
    ''' </summary>
    Private Function ComputeOffsetAtEnd(ByVal inID As Integer, ByVal inPt1 As sPoint2D) As Double
        Dim inCount As Integer = Me.Count()
        Dim inCLine As sLine2D = Items(inID).CLine
        Dim checkAngle As Double = inCLine.AngleDeg()
        Dim isContBeam As Boolean = False
        Dim outReturn As Double = 0
        Dim checkLine As sLine2D
        Dim checkAng As Double
        For i As Integer = 1 To inCount
            If i <> inID Then
                checkLine = Items(i).CLine
                checkAng = checkLine.AngleDeg()
                ' The two AngleDeg values are compared directly, so a beam matches only when its
                ' angle value lies within 10 of this one.
                If (Math.Abs(checkAng - checkAngle) <= 10) Then
                    ' Beams whose OffsetZ values differ by 3 or more are treated as being at
                    ' different levels and do not count as continuous.
                    If Math.Abs(Items(i).OffsetZ - Items(inID).OffsetZ) < 3 Then
                        If inPt1.CheckOnPoint(checkLine.Pt1) Or inPt1.CheckOnPoint(checkLine.Pt2) Then
                            isContBeam = True
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        If Not isContBeam Then
            'look for intermediate beams, or beams not along the same pline
            Dim checkLine2 As sLine2D
            Dim newDepth As Double
            For i As Integer = 1 To inCount
                If i <> inID Then
                    checkLine2 = Items(i).CLine
                    ' The point is accepted within ten times the point-merge tolerance; the column
                    ' search below uses the same tolerance.
                    If checkLine2.IsPointOnLine(inPt1, cApp.Tol.PointMerge * 10) Then
                        'found an intermediate beam
                        If Items(i).XSRange.GetUpperBound(0) > 0 Then
                            newDepth = Items(i).XSRange(1).XS.BotB / 2
                            outReturn = Math.Max(outReturn, newDepth)
                        End If
                    End If
                End If
            Next
            ' The offset stays 0 when no crossing beam was found, or when every crossing beam had
            ' a zero bottom width.
            If outReturn = 0 Then
                'no beam found, use the lower columns at this end
                inCount = Items(inID).LowerCols.Count()
                Dim colWidth As Double
                For i As Integer = 1 To inCount
                    If Items(inID).LowerCols(i).Center.DistanceFromPoint(inPt1) < cApp.Tol.PointMerge * 10 Then
                        ' The column width is measured along this beam's own centreline, so the
                        ' beam stops at the column face; for example, a width of 500 gives an
                        ' offset of 250.
                        colWidth = Items(inID).LowerCols(i).XSection.WidthAlongLine(inCLine)
                        outReturn = Math.Max(outReturn, colWidth / 2)
                    End If
                Next
            End If

        End If
        Return outReturn
    End Function
    ''' <summary>
    ''' Groups beams greedily. Each beam that is not yet assigned becomes a master, and every
    ''' unassigned beam that CompareObjectsMatch reports as equal to it joins that group, taking the
    ''' master's MasterID and Caption. Returns copies of the masters only, with their DesignPts
    ''' merged from every listed member. Example: with four beams where 1 matches 3 and 2 matches 4,
    ''' the captions are prefix1 for beams 1 and 3 and prefix2 for beams 2 and 4, and the result has
    ''' Count 2.
    ''' </summary>
    Public Function GroupSimilarBeams() As sSDRCContBeams
        Dim intCount As Integer = Me.Count()
        ' Sized for the worst case, where no beams match, and trimmed to the number of groups once
        ' grouping ends.
        Dim intReturn As New sSDRCContBeams(intCount)
        ' Marks beams already placed in a group; index 0 is unused.
        Dim saveBeams(intCount) As Boolean
        Dim intBeamCount As Integer = 0
        Dim i, j As Integer
        Dim idPrefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix)
        'assign ID names first
        For idx As Integer = 1 To intCount
            ' The names are sequence numbers built from each index, and the merge loop below
            ' parses them back with CInt to find the members in Items.
            Items(idx).IDName = cApp.FormatSeqNumber("", idx, intCount)
        Next
        For i = 1 To intCount
            If Not saveBeams(i) Then
                intBeamCount = intBeamCount + 1
                ' This takes a copy of the beam before its SimilarList and SimilarCLines are set
                ' below, so the copy and the source are updated separately from here on.
                intReturn(intBeamCount) = Items(i)
                saveBeams(i) = True
                intReturn.Items(intBeamCount).IsMaster = True
                Items(i).IsMaster = True
                ' MasterID is the master's own index as text; AssignIDNameFromPrefs matches group
                ' members by it.
                Items(i).MasterID = i.ToString
                Items(i).Caption = idPrefix & intBeamCount.ToString
                Items(i).SimilarList = Items(i).IDName
                Items(i).SimilarCLines.Add(Items(i).CLine)
                ' Every beam before i is already marked, so in effect only later beams can join
                ' this group.
                For j = 1 To intCount
                    If Not saveBeams(j) Then
                        If cApp.CompareObjectsMatch(Items(i), Items(j), False) Then
                            intReturn.Items(intBeamCount).SimilarList &= "," & Items(j).IDName
                            Items(i).SimilarList &= "," & Items(j).IDName
                            Items(i).SimilarCLines.Add(Items(j).CLine)
                            Items(j).MasterID = Items(i).MasterID
                            Items(j).Caption = Items(i).Caption
                            saveBeams(j) = True
                        End If
                    End If
                Next
            End If
        Next
        'redimension
        ReDim Preserve intReturn.Items(intBeamCount)
        Dim cList As String
        Dim sList() As String
        Dim sCount As Integer
        Dim memIdx As Integer
        ' Merges the design points of each member listed in a master's SimilarList into the
        ' returned master copy.
        For i = 1 To intBeamCount
            cList = intReturn.Items(i).SimilarList
            If cList <> "" Then
                sList = cList.Split(",".ToCharArray())
                sCount = sList.GetUpperBound(0)
                For z As Integer = 0 To sCount
                    ' Empty entries, such as the one before a leading comma, are skipped.
                    If sList(z) <> "" Then
                        ' A name that is not numeric makes CInt throw.
                        memIdx = CInt(sList(z))
                        intReturn.Items(i).DesignPts.UpdateMaxValues(Items(memIdx).DesignPts)
                    End If
                Next
            End If
        Next
        Return intReturn
    End Function
    ''' <summary>
    ''' Renumbers captions with the current prefix in master order, giving every beam whose MasterID
    ''' equals a master's the same caption; for example, with prefix B and masters at 1 and 4, their
    ''' groups become B1 and B2.
    ''' </summary>
    Public Sub AssignIDNameFromPrefs()
        Dim idPrefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix)
        Dim intCount As Integer = Me.Count()
        Dim intBeamCount As Integer = 0
        For i As Integer = 1 To intCount
            If Items(i).IsMaster Then
                intBeamCount = intBeamCount + 1
                Items(i).Caption = idPrefix & intBeamCount.ToString
                For j As Integer = 1 To intCount
                    If Items(j).MasterID = Items(i).MasterID Then
                        Items(j).Caption = idPrefix & intBeamCount.ToString
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes each beam as an RCBeamCont child inside inTag, one indent level deeper.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            For i As Integer = 1 To Me.Count
                Items(i).WriteToXML(inFile, inTabs + 1, "RCBeamCont")
            Next
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads RCBeamCont children until the end tag, keeping spare capacity to avoid resizing on
    ''' every beam; if the file ends before the end tag, the trim is never reached and Count
    ''' includes the empty spare slots.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim ptCount As Integer = 10
        ReDim Items(ptCount)
        ' The counter is reset after sizing, so the first beam lands at index 1.
        ptCount = 0
        While Not inFile.EOF
            inFile.ReadNextLine()
            Dim strTmp As String = inFile.TagText
            If strTmp = "RCBeamCont" Then
                ptCount = ptCount + 1
                ' Grows in steps of 10; for example, the 11th beam exceeds upper bound 10 and the
                ' array grows to 21.
                If ptCount > Items.GetUpperBound(0) Then
                    ReDim Preserve Items(ptCount + 10)
                End If
                ' The child receives its own closing tag, so it stops reading at its element's
                ' end.
                Items(ptCount).ReadFromXML(inFile, inFile.TagTextEnd)
            ElseIf strTmp = inEndTag Then
                ReDim Preserve Items(ptCount)
                Exit While
            End If
        End While
    End Function
End Structure
''' <summary>
''' Required and provided steel at distance Dist along the member; the constructor leaves Prov at 0
''' and Alive False.
''' </summary>
Public Structure sSDAstPointDesign
    Public Req As Double
    Public Prov As Double
    Public BarList As String
    Public Dist As Double
    Public Alive As Boolean
    Public Sub New(ByVal inDist As Double, ByVal inReq As Double)
        Dist = inDist
        Req = inReq
    End Sub
End Structure
''' <summary>
''' Rule settings for bar curtailment at the left and right ends; the constructor sets only the four
''' flags, AssignData sets the numeric limits and codes, and neither sets MinAstPerL or
''' TypicalAstPerL.
''' </summary>
Public Structure sSDAstRuleLimits
    Public PercL As Double
    Public PercR As Double
    Public X1L As Double
    Public X1R As Double
    Public X2L As Double
    Public X2R As Double
    Public BarBend1L As RebarEndCodes
    Public BarBend2L As RebarEndCodes
    Public BarBend1R As RebarEndCodes
    Public BarBend2R As RebarEndCodes
    Public BarPlaceType1 As RebarPlacementCodes
    Public BarPlaceType2 As RebarPlacementCodes
    Public CheckCurt As Boolean
    Public UseRules As Boolean
    Public UseTypical As Boolean
    Public CheckMin As Boolean
    Public MinAstRatio As Double
    Public MinAstPerL As Double
    Public TypicalAstPerL As Double
    Public Sub New(ByVal inUseRules As Boolean, ByVal inCheckCurt As Boolean, ByVal inUseTypical As Boolean, ByVal inCheckMin As Boolean)
        UseRules = inUseRules
        UseTypical = inUseTypical
        CheckCurt = inCheckCurt
        CheckMin = inCheckMin
    End Sub
    ''' <summary>
    ''' The bend parameters come in the order 1L, 1R, 2L, 2R, which differs from the field
    ''' declaration order, so callers must follow this parameter list.
    ''' </summary>
    Public Sub AssignData(ByVal inPercL As Double, ByVal inPercR As Double, ByVal inX1L As Double, _
    ByVal inX1R As Double, ByVal inX2L As Double, ByVal inX2R As Double, ByVal inMinAstRatio As Double, _
    ByVal inBend1L As RebarEndCodes, ByVal inBend1R As RebarEndCodes, ByVal inBend2L As RebarEndCodes, _
    ByVal inBend2R As RebarEndCodes, ByVal inPlaceCode1 As RebarPlacementCodes, ByVal inPlaceCode2 As RebarPlacementCodes)
        PercL = inPercL
        PercR = inPercR
        X1L = inX1L
        X1R = inX1R
        X2L = inX2L
        X2R = inX2R
        BarBend1L = inBend1L
        BarBend1R = inBend1R
        BarBend2L = inBend2L
        BarBend2R = inBend2R
        BarPlaceType1 = inPlaceCode1
        BarPlaceType2 = inPlaceCode2
        MinAstRatio = inMinAstRatio
    End Sub
End Structure
''' <summary>
''' One peak of steel demand, described by control points from LimitP1 through High to LimitP2,
''' together with the bar extents placed to cover it and the rule limits that governed them.
''' </summary>
Public Structure sSDAstPeak
    Public LimitP1 As sSDAstPointDesign
    Public AtStart As sSDAstPointDesign
    Public AtLeft50High As sSDAstPointDesign
    Public High As sSDAstPointDesign
    Public AtRight50High As sSDAstPointDesign
    Public AtEnd As sSDAstPointDesign
    Public LimitP2 As sSDAstPointDesign
    Public BarExts As sRebarExtents
    Public Location As AstPeakLocationTypes
    Public RuleLimits As sSDAstRuleLimits
    Public XMLTag As String
    ''' <summary>
    ''' Copies every field except XMLTag, so a duplicate writes with the default tag unless a tag is
    ''' set on it.
    ''' </summary>
    Public Function Duplicate() As sSDAstPeak
        'this is used for duplicating on the opposite face.
        Dim intReturn As New sSDAstPeak
        intReturn.LimitP1 = LimitP1
        intReturn.AtStart = AtStart
        intReturn.AtLeft50High = AtLeft50High
        intReturn.High = High
        intReturn.AtRight50High = AtRight50High
        intReturn.AtEnd = AtEnd
        intReturn.LimitP2 = LimitP2
        intReturn.BarExts = BarExts
        intReturn.Location = Location
        intReturn.RuleLimits = RuleLimits
        Return intReturn
    End Function
    ''' <summary>
    ''' Builds a five-point demand outline that skips AtLeft50High and AtRight50High, with each Req
    ''' scaled by inSy; for example, High.Req 1200 with inSy 0.1 plots at Y 120.
    ''' </summary>
    Public Function ToPolyline(ByVal inSy As Double) As sPolyLine2D
        Dim numP As Integer = 5
        Dim outPline As New sPolyLine2D(numP)
        outPline.Points(1) = New sPoint2D(LimitP1.Dist, LimitP1.Req * inSy)
        outPline.Points(2) = New sPoint2D(AtStart.Dist, AtStart.Req * inSy)
        outPline.Points(3) = New sPoint2D(High.Dist, High.Req * inSy)
        outPline.Points(4) = New sPoint2D(AtEnd.Dist, AtEnd.Req * inSy)
        outPline.Points(5) = New sPoint2D(LimitP2.Dist, LimitP2.Req * inSy)
        Return outPline
    End Function
    ''' <summary>
    ''' Produces one elevation polyline per bar, mirrored by the bar's flip flags before being moved
    ''' to the bar origin's X and Y, so mirroring happens about the bar's local axes; the origin's Z
    ''' becomes the polyline level.
    ''' </summary>
    Public Function GetBarPLinesInElevation() As sPolyLines2D
        Dim numBars As Integer = BarExts.Count
        Dim outPLines As New sPolyLines2D(numBars)
        Dim tmpRebarExt As sRebarExtentSingle
        Dim tmpPline As sPolyLine2D
        For i As Integer = 1 To numBars
            tmpRebarExt = BarExts(i)
            tmpPline = tmpRebarExt.Rebar.GetElevationViewPline()
            outPLines(i) = tmpPline.Duplicate()
            If tmpRebarExt.FlipX Then outPLines(i).MirrorAboutX()
            If tmpRebarExt.FlipY Then outPLines(i).MirrorAboutY()
            outPLines(i).Move(tmpRebarExt.Origin.Point.X, tmpRebarExt.Origin.Point.Y)
            outPLines.PLines(i).LevelZ = tmpRebarExt.Origin.Point.Z
            ' Any failure while storing the bar diameter on the first point is ignored, and the
            ' polyline is kept without it.
            Try
                outPLines.PLines(i).Points.Points(1).Dia = tmpRebarExt.Rebar.Dia
            Catch ex As Exception
            End Try
        Next
        Return outPLines
    End Function
    ''' <summary>
    ''' Builds rebar callouts at the peak's high point. Bars near that point are grouped by LevelID,
    ''' and each level's marks, designations and placements are joined with "|" into one callout.
    ''' Callouts step along X by inDx per level in the direction set by Location, and their text
    ''' rows stack upward from inY0 by inDy, raising outMaxY. Hanger bars are then combined into one
    ''' more callout.
    ''' </summary>
    Public Function GetCalloutsInElevation(ByVal inSupp As sSDBeamSupports, ByVal inDx As Double, ByVal inDy As Double, _
    ByVal inY0 As Double, ByRef outMaxY As Double) As sAnnotations2D
        Dim nLevels As Integer = 30
        Dim outAnn As New sAnnotations2D
        Dim dX As Double
        Dim barIdx As Integer
        Dim levCnts As Integer = inSupp.Count()
        Dim x0 As Double = High.Dist
        Dim strBarDesigs(nLevels) As String
        Dim strBarMarks(nLevels) As String
        Dim strBarPlace(nLevels) As String
        Dim dMaxY(nLevels) As Double
        Dim barCnts As Integer
        barCnts = BarExts.Count()
        For i As Integer = 1 To barCnts
            Dim bBounds As sBounds3D = BarExts(i).Bounds
            'grab the bars that hit the higher
            If (bBounds.MinX <= x0 And bBounds.MaxX >= x0) Or _
            (Math.Abs(bBounds.MinX - x0) < 6 And bBounds.MaxX >= x0) Or _
            (bBounds.MinX <= x0 And Math.Abs(bBounds.MaxX - x0) < 6) Then
                ' LevelID is used directly as an array index, so it must lie in 0..30 or the
                ' indexing throws; level 0 is collected but never output, because the output loop
                ' stops at 1.
                barIdx = BarExts(i).LevelID
                strBarDesigs(barIdx) &= "|" & BarExts(i).BarDesig
                strBarMarks(barIdx) &= "|" & BarExts(i).BarMark
                strBarPlace(barIdx) &= "|" & BarExts(i).BarPlace.ToString()
                ' Keeps the MaxY of the last qualifying bar at this level, not the largest one.
                dMaxY(barIdx) = bBounds.MaxY
            End If
        Next
        ' The step multiplier is 2 for the first peak, 1 for intermediate peaks and any other
        ' location, and -2 for the last peak, which places its callouts to the left.
        dX = 1
        Select Case Location
            Case AstPeakLocationTypes.First
                dX = 2
            Case AstPeakLocationTypes.Intermediate
                dX = 1
            Case AstPeakLocationTypes.Last
                dX = -2
        End Select
        'adjust the start to be past the support
        If levCnts > 0 Then
            For i As Integer = 1 To levCnts
                ' Moves x0 clear of a support that contains it; for example, support 900..1100, x0
                ' 1000, inDx 50 and a First peak give 1100+100 = 1200.
                If x0 >= inSupp(i).X1 And x0 <= inSupp(i).X2 Then
                    If Location = AstPeakLocationTypes.Last Then
                        x0 = inSupp(i).X1 + (inDx * dX)
                    Else
                        x0 = inSupp(i).X2 + (inDx * dX)
                    End If
                End If
            Next
        End If
        Dim lnCnt As Integer = 0
        ' Walks from the highest level down, so level 30 takes the first text row nearest inY0.
        For i As Integer = nLevels To 1 Step -1
            If strBarDesigs(i) <> "" Then
                lnCnt = lnCnt + 1
                Dim outStr As String = cAppDet.GenerateRebarCall(strBarMarks(i), strBarDesigs(i), strBarPlace(i), "|")
                ' For example, x0 1200, inDx 50, level 2 and dX 2 give 1400.
                Dim outX As Double = x0 + (inDx * i) * dX
                Dim outY As Double = dMaxY(i)
                Dim outY0 As Double = inY0 + inDy * lnCnt
                Dim newCO As New sCallOut2D(outStr, outX, outY, (inDx * dX), outY0)
                outAnn.Add(newCO)
                outMaxY = Math.Max(outMaxY, outY0)
            End If
        Next
        'hangers
        'and add typical hangers
        nLevels = 1
        ' The arrays are reset to a single level for the hanger callout; dMaxY keeps its level
        ' values.
        ReDim strBarDesigs(nLevels)
        ReDim strBarMarks(nLevels)
        ReDim strBarPlace(nLevels)
        For i As Integer = 1 To barCnts
            ' Under Option Compare Text this tag match ignores case.
            Select Case BarExts(i).Tag
                Case "Hanger1", "Hanger2"
                    Dim tBar As sRebarExtentSingle = BarExts(i)
                    Dim tmpBounds As sBounds3D = BarExts(i).Bounds
                    strBarDesigs(1) &= "|" & BarExts(i).BarDesig
                    strBarMarks(1) &= "|" & BarExts(i).BarMark
                    ' The placement is written here as its integer value, whereas the level
                    ' callouts use ToString.
                    strBarPlace(1) &= "|" & CStr(CInt(BarExts(i).BarPlace))
                    ' The hanger callout sits at the midpoint of the last hanger found.
                    x0 = (tBar.X1 + tBar.X2) / 2
            End Select
        Next
        ' A hanger callout is added only if at least one level callout was made; it uses the first
        ' text row and does not update outMaxY.
        If Not strBarDesigs(1) = "" And lnCnt > 0 Then
            lnCnt += 1
            Dim outStr As String = cAppDet.GenerateRebarCall(strBarMarks(1), strBarDesigs(1), strBarPlace(1), "|")
            Dim outX As Double = x0
            Dim outY As Double = dMaxY(1)
            Dim newCO As New sCallOut2D(outStr, outX, outY, inDx, inY0 + inDy)
            outAnn.Add(newCO)
        End If
        Return outAnn
    End Function
    ''' <summary>
    ''' Span variant of the callouts: up to 20 levels, only bars that strictly span x0, no support
    ''' adjustment, callouts always stepped to the right, and text rows at inDy multiples measured
    ''' from zero.
    ''' </summary>
    Public Function GetCalloutsInElevation(ByVal inSpans As sSDBeamSpans, ByVal inDx As Double, ByVal inDy As Double) _
    As sAnnotations2D

        Dim nLevels As Integer = 20
        Dim outAnn As New sAnnotations2D
        Dim dX As Double
        Dim barIdx As Integer
        Dim levCnts As Integer = inSpans.Count
        Dim x0 As Double = High.Dist
        Dim strBarDesigs(nLevels) As String
        Dim strBarMarks(nLevels) As String
        Dim strBarPlace(nLevels) As String
        Dim dMaxY(nLevels) As Double
        Dim barCnts As Integer
        barCnts = BarExts.Count()
        For i As Integer = 1 To barCnts
            Dim bBounds As sBounds3D = BarExts(i).Bounds
            If bBounds.MinX <= x0 And bBounds.MaxX >= x0 Then
                barIdx = BarExts(i).LevelID
                strBarDesigs(barIdx) &= "|" & BarExts(i).BarDesig
                strBarMarks(barIdx) &= "|" & BarExts(i).BarMark
                strBarPlace(barIdx) &= "|" & BarExts(i).BarPlace.ToString()
                ' Despite the array's name, this stores the bar's lowest Y.
                dMaxY(barIdx) = bBounds.MinY
            End If
        Next
        dX = 1

        Dim lnCnt As Integer = 0
        For i As Integer = nLevels To 1 Step -1
            If strBarDesigs(i) <> "" Then
                lnCnt = lnCnt + 1
                Dim outStr As String = cAppDet.GenerateRebarCall(strBarMarks(i), strBarDesigs(i), strBarPlace(i), "|")
                Dim outX As Double = x0 + (inDx * i) * dX
                Dim outY As Double = dMaxY(i)
                Dim newCO As New sCallOut2D(outStr, outX, outY, (inDx * dX), inDy * lnCnt)
                outAnn.Add(newCO)
            End If
        Next
        Return outAnn
    End Function
    ''' <summary>
    ''' Scales Req and Prov of the same five points that ToPolyline uses; AtLeft50High,
    ''' AtRight50High and every Dist are left unchanged.
    ''' </summary>
    Public Sub ScaleAstVals(ByVal inSy As Double)
        High.Req *= inSy
        High.Prov *= inSy
        AtStart.Req *= inSy
        AtStart.Prov *= inSy
        AtEnd.Req *= inSy
        AtEnd.Prov *= inSy
        LimitP1.Req *= inSy
        LimitP1.Prov *= inSy
        LimitP2.Req *= inSy
        LimitP2.Prov *= inSy
    End Sub
    ''' <summary>
    ''' Writes only the bar extents inside the peak's tag; the control points are not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        If XMLTag = "" Then XMLTag = "SDAstPeak"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            BarExts.WriteToXML(inFile, inTabs + 1)


            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Reads until the caller's end tag or this peak's own closing tag, loading any RebarExtents
    ''' child into BarExts.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        While Not inFile.EOF
            inFile.ReadNextLine()
            Dim strTmp As String = inFile.TagText
            If strTmp = "RebarExtents" Then
                BarExts.ReadFromXML(inFile, inFile.TagTextEnd)
            ElseIf strTmp = inEndTag Then
                Exit While
            ElseIf strTmp = "/" & XMLTag Then
                Exit While
            End If
        End While
    End Function
    ''' <summary>
    ''' Pairs each bar with the bar at the same index in the previous peak, and only when both peaks
    ''' have the same number of bars; otherwise nothing changes.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As sSDAstPeak) As FunctionResponse
        Dim intReturn As FunctionResponse
        If BarExts.Count() = inPrev.BarExts.Count() Then
            For b As Integer = 1 To BarExts.Count()
                BarExts(b).SynchoriseWithPrevious(inPrev.BarExts(b))
            Next
        End If
        Return intReturn
    End Function
End Structure
''' <summary>
''' Collection of peaks using the same slot-0-unused convention, but its indexer rejects index 0.
''' </summary>
Public Structure sSDAstPeaks
    Public Items() As sSDAstPeak
    Public XMLTag As String
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    ''' <summary>
    ''' Duplicates each peak through sSDAstPeak.Duplicate; the collection's XMLTag is not carried
    ''' over.
    ''' </summary>
    Public Function Duplicate() As sSDAstPeaks
        Dim inCount As Integer = Me.Count()
        Dim intReturn As New sSDAstPeaks(inCount)
        For i As Integer = 1 To inCount
            intReturn.Items(i) = Items(i).Duplicate()
        Next
        Return intReturn
    End Function
    Public Function Count() As Integer
        If Not Items Is Nothing Then Return Items.GetUpperBound(0)
    End Function
    Default Public Property Item(ByVal Index As Integer) As sSDAstPeak
        Get
            If Index > 0 And Index <= Count() Then
                Return Items(Index)
            End If
        End Get
        Set(ByVal value As sSDAstPeak)
            If Index > 0 And Index <= Count() Then
                Items(Index) = value
            End If
        End Set
    End Property
    Public Sub Add(ByVal inVal As sSDAstPeak)
        Dim inCount As Integer = Me.Count() + 1
        ReDim Preserve Items(inCount)
        Items(inCount) = inVal
    End Sub
    Public Sub Add(ByVal inVal As sSDAstPeaks)
        Dim oldCount As Integer = inVal.Count()
        Dim inCount As Integer = Me.Count()
        ReDim Preserve Items(inCount + oldCount)
        For i As Integer = 1 To oldCount
            Items(inCount + i) = inVal(i)
        Next
    End Sub
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        If XMLTag = "" Then XMLTag = "SDAstPeaks"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            For i As Integer = 1 To Me.Count
                Items(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    ''' <summary>
    ''' Only children tagged SDAstPeak are read; capacity grows by 10, and the array is trimmed to
    ''' the peaks read when the end tag or its own closing tag is met.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim ptCount As Integer
        Dim maxCount As Integer = 10
        ptCount = 0
        ReDim Items(maxCount)
        While Not inFile.EOF
            inFile.ReadNextLine()
            Dim strTmp As String = inFile.TagText
            If strTmp = "SDAstPeak" Then
                ptCount = ptCount + 1
                If ptCount > maxCount Then
                    maxCount = maxCount + 10
                    ReDim Preserve Items(maxCount)
                End If
                Items(ptCount).ReadFromXML(inFile, inFile.TagTextEnd)
            ElseIf strTmp = inEndTag OrElse strTmp = "/" & XMLTag Then
                ReDim Preserve Items(ptCount)
                Exit While
            End If
        End While
    End Function
End Structure
''' <summary>
''' Required top and bottom steel at one point of a slab or strip (only the type is used).
''' </summary>
Public Structure sSDAstPointTB
    Public Dist As Double
End Structure
''' <summary>
''' Collection of top and bottom steel points using the same 1-based Count convention.
''' </summary>
Public Structure sSDAstPointsTB
    Public Items() As sSDAstPointTB
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Function Count() As Integer
        If Not Items Is Nothing Then Return Items.GetUpperBound(0)
    End Function
End Structure
''' <summary>
''' Steel point that also carries a minimum; both constructors set Alive to True, which the
''' sSDAstPointDesign constructor does not.
''' </summary>
Public Structure sSDAstPoint
    Public Req As Double
    Public Prov As Double
    Public Min As Double
    Public Dist As Double
    Public Alive As Boolean
    Public Sub New(ByVal inDist As Double, ByVal inReq As Double)
        Dist = inDist
        Req = inReq
        Alive = True    'for shear
    End Sub
    Public Sub New(ByVal inDist As Double, ByVal inReq As Double, ByVal inProv As Double)
        Dist = inDist
        Req = inReq
        Prov = inProv
        Alive = True    'for shear
    End Sub
    ''' <summary>
    ''' Scales Req, Min and Prov by the same factor but leaves Dist unchanged.
    ''' </summary>
    Public Sub Scale(ByVal inS As Double)
        Req = Req * inS
        Min = Min * inS
        Prov = Prov * inS
    End Sub

End Structure

' Keeps 1-based lists of wall groups, panel stacks and wall sections, along with the section
' reader and the bar-call lookup. Each list fills from index 1, reports its upper bound as Count
' and grows by ReDim Preserve. Wall groups are numbered, grouped by likeness and given shared
' captions. Their panels are then flattened into one list from which the stacks are built. Wall
' sections are read from the XML file tag by tag, and they map detail quads into the bottom
' section designer section to collect bar calls.
Option Compare Text

Imports System.Math

''' <summary>
''' Items(0) is allocated but never filled by Add. Count returns the upper bound, so an unset list
''' and one holding only slot 0 both report 0.
''' </summary>
Public Structure sEDWallGroups
    Public Items() As sEDWallGroup

    ''' <summary>
    ''' Allocates slots 0 to inCount, so Count reports inCount and indexes 1 to inCount are ready to
    ''' set.
    ''' </summary>
    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        Return Items.GetUpperBound(0)
    End Function

    ''' <summary>
    ''' Reads and writes outside 0 to Count are ignored, and an out-of-range read returns a
    ''' default-valued group instead of raising.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As sEDWallGroup
        Get
            If (Index >= 0) And (Index <= Count()) Then Return Items(Index)
        End Get
        Set(ByVal value As sEDWallGroup)
            If (Index >= 0) And (Index <= Count()) Then Items(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Grows by one slot per call; on an unset list, ReDim creates slots 0 and 1 and the item lands
    ''' in slot 1.
    ''' </summary>
    Public Sub Add(ByVal inObj As sEDWallGroup)
        Dim cnt As Integer = Count() + 1
        ReDim Preserve Items(cnt)
        Items(cnt) = inObj
    End Sub

    ''' <summary>
    ''' Appends inObjs(1 to cnt) after the current last item, so 3 items plus 2 gives upper bound 5
    ''' with the new ones at 4 and 5.
    ''' </summary>
    Public Sub Add(ByVal inObjs As sEDWallGroups)
        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer = inObjs.Count()
        i = Count()
        ReDim Preserve Items(i + cnt)
        For j = 1 To cnt
            Items(i + j) = inObjs(j)
        Next j
    End Sub

    ''' <summary>
    ''' Each master, in list order, takes the next number after the preference prefix, and every
    ''' item sharing its MasterID gets the same caption. With prefix W and masters at 1 and 3, the
    ''' first family reads W1 and the second W2. The inner scan covers all items, so the cost is n
    ''' squared comparisons.
    ''' </summary>
    Public Sub AssignIDNameFromPrefs()
        Dim Prefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainWall.MemberIDPrefix)

        Dim cnt As Integer = Count()
        Dim Seq As Integer = 0

        For i1 As Integer = 1 To cnt
            If Items(i1).IsMaster = True Then
                Seq += 1
                Items(i1).Caption = Prefix & Seq.ToString()
                For i2 As Integer = 1 To cnt
                    If Items(i2).MasterID = Items(i1).MasterID Then _
                      Items(i2).Caption = Prefix & Seq.ToString()
                Next i2
            End If
        Next i1
    End Sub

    ''' <summary>
    ''' Uses two passes. The first totals the panels so the flat list is sized once. The second
    ''' copies panels in group order, then panel order, so groups holding 2 and 3 panels fill slots
    ''' 1 to 5 before stack building takes over.
    ''' </summary>
    Public Function GeneratePanelStacks() As sEDWallPanelStacks
        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer = Count()

        Dim Count2 As Integer = 0
        For i = 1 To cnt
            Count2 += Items(i).Panels.Count()
        Next i

        Dim Panels As New sEDWallPanels(Count2)
        Count2 = 0

        For i = 1 To cnt
            For j = 1 To Items(i).Panels.Count()
                Count2 += 1
                Panels(Count2) = Items(i).Panels(j)
            Next j

        Next i

        Return Panels.GenerateWallStacks()

    End Function

    Public Function GroupSimilarGroups() As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer = Count()

        ' Indexed like Items, from 1 to cnt; an item is marked once it becomes a master or joins
        ' one.
        Dim grouped(cnt) As Boolean

        Dim Prefix As String = cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainWall.MemberIDPrefix)

        Dim Seq As Integer = 0
        ' Each IDName becomes the item's own sequence number; the second pass turns SimilarList
        ' entries back into indexes with CInt, so these names must stay numeric.
        For i = 1 To cnt
            Items(i).IDName = cApp.FormatSeqNumber("", i, cnt)
        Next i

        ' Grouping is greedy: the first unmarked item becomes a master and takes in every unmarked
        ' item that matches it. All earlier items are already marked, so only later ones can join.
        For i = 1 To cnt
            If grouped(i) = False Then
                Seq += 1
                grouped(i) = True
                Items(i).IsMaster = True
                Items(i).SimilarList = Items(i).IDName
                Items(i).Caption = Prefix & Seq.ToString()
                For j = 1 To cnt
                    If grouped(j) = False Then
                        If cApp.CompareObjectsMatch(Items(i), Items(j), False) = True Then
                            Items(i).SimilarList = Items(i).SimilarList & "," & Items(j).IDName
                            ' Members copy the master's MasterID and caption, while the master's
                            ' own MasterID is left as it was.
                            Items(j).MasterID = Items(i).MasterID
                            Items(j).Caption = Items(i).Caption
                            grouped(j) = True
                        End If
                    End If
                Next j
            End If
        Next i

        'Now look for higher stories for the masters
        Dim Arr() As String
        Dim BaseStory As Integer
        Dim BaseMstr As Integer
        Dim UpperBound As Integer
        Dim k As Integer
        Dim m As Integer

        ' Hands the master role to the member with the greatest StoryID above the master's, and
        ' ties keep the earlier holder. Arr(0) is the master itself, so the scan starts at 1. For
        ' example, a list of items 1 and 3 with StoryIDs 2 and 5 makes item 3 the master holding
        ' that list and clears item 1.
        For i = 1 To cnt
            If Items(i).IsMaster = True Then
                BaseStory = Items(i).StoryID
                BaseMstr = 0
                If Items(i).SimilarList <> "" Then
                    Arr = Items(i).SimilarList.Split(",".ToCharArray)
                    UpperBound = Arr.GetUpperBound(0)
                    For j = 1 To UpperBound
                        m = CInt(Arr(j))
                        If Items(m).StoryID > BaseStory Then
                            BaseStory = Items(m).StoryID
                            BaseMstr = m
                        End If
                    Next j
                End If
                ' A promoted member sits later in Items, so the loop reaches it again; its rescan
                ' finds no strictly higher StoryID, and it stays master.
                If BaseMstr > 0 Then
                    Items(BaseMstr).IsMaster = True
                    Items(BaseMstr).SimilarList = Items(i).SimilarList
                    Items(i).IsMaster = False
                    Items(i).SimilarList = ""
                End If
            End If
        Next i

    End Function

End Structure

''' <summary>
''' Every query below scans the whole panel list.
''' </summary>
Public Structure sEDWallPanelStack
    Public IDName As String
    Public Caption As String
    Public Panels As sEDWallPanels

    ''' <summary>
    ''' Sums panel heights, and an empty stack gives 0.
    ''' </summary>
    Public Function Height() As Double
        Dim cnt As Integer = Panels.Count()
        Dim j As Integer
        Dim d1 As Double
        For j = 1 To cnt
            d1 += Panels(j).Height
        Next j
        Return d1
    End Function

    ''' <summary>
    ''' Returns the centreline of the panel with the lowest ZOffset below 1000000, and ties keep the
    ''' first. If no panel qualifies, Sel stays 0 and slot 0 is read.
    ''' </summary>
    Public Function BaseCLine() As sLine2D
        Dim cnt As Integer = Panels.Count()
        Dim Sel As Integer
        Dim D1 As Double = 1000000
        For i As Integer = 1 To cnt
            If Panels(i).ZOffset < D1 Then
                D1 = Panels(i).ZOffset
                Sel = i
            End If
        Next i
        Return Panels(Sel).CLine
    End Function

    ''' <summary>
    ''' Returns the greatest StoryID above 0, so StoryIDs 3, 1 and 2 give 3; if none is above 0, Sel
    ''' stays 0 and slot 0 is read.
    ''' </summary>
    Public Function BaseStoryID() As Integer
        Dim cnt As Integer = Panels.Count()
        Dim Sel As Integer
        Dim D1 As Double = 0
        For i As Integer = 1 To cnt
            If Panels(i).StoryID > D1 Then
                D1 = Panels(i).StoryID
                Sel = i
            End If
        Next i
        Return Panels(Sel).StoryID
    End Function

    ''' <summary>
    ''' Returns the smallest StoryID, capped at 100000, so an empty stack returns 100000.
    ''' </summary>
    Public Function TopStoryID() As Integer
        Dim cnt As Integer = Panels.Count()
        Dim D1 As Integer = 100000
        For i As Integer = 1 To cnt
            D1 = Min(D1, Panels(i).StoryID)
        Next i
        Return D1
    End Function

    ''' <summary>
    ''' Only the first panel's plan polygons are used.
    ''' </summary>
    Public Function GeneratePlanPolygons() As sPolygons2D
        Dim j As Integer = 1
        Return Panels(j).GeneratePlanPolygons()
    End Function

End Structure

''' <summary>
''' Follows the same 1-based layout, bounds checks and growth rules as the wall group list.
''' </summary>
Public Structure sEDWallPanelStacks
    Public Items() As sEDWallPanelStack

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sEDWallPanelStack
        Get
            If (Index >= 0) And (Index <= Count()) Then Return Items(Index)
        End Get
        Set(ByVal value As sEDWallPanelStack)
            If (Index >= 0) And (Index <= Count()) Then Items(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal inObj As sEDWallPanelStack)
        Dim cnt As Integer = Count() + 1
        ReDim Preserve Items(cnt)
        Items(cnt) = inObj
    End Sub

    Public Sub Add(ByVal inObjs As sEDWallPanelStacks)
        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer = inObjs.Count()
        i = Count()
        ReDim Preserve Items(i + cnt)
        For j = 1 To cnt
            Items(i + j) = inObjs(j)
        Next j
    End Sub

End Structure

Partial Public Structure sEDWallSection
    ''' <summary>
    ''' The collection reader replaces this with a sequence number once all sections are read.
    ''' </summary>
    Public IDName As String
    Public ModelID As String
    Public StoryID As Integer
    Public PierID As Integer
    Public SpandID As Integer
    ''' <summary>
    ''' Both lists are 1-based, with slot 0 left at 0.
    ''' </summary>
    Public ObjTypeList() As Integer
    Public ObjIDList() As Integer
    Public DesignType As WallDesignTypes
    Public ToBeDesigned As Boolean
    Public Seismic As Boolean
    Public TotAstRTop As Double
    Public TotAstRBot As Double
    Public TotAstRShearH As Double
    Public TotAstRShearV As Double
    Public CornerBarDesig As String
    Public CornerBarArea As Double
    Public SideBarDesig As String
    Public SideBarArea As Double
    Public SideBarS As Double
    ''' <summary>
    ''' X and Y give a plan position, and Z is used as a rotation angle when mapping bar-call
    ''' regions.
    ''' </summary>
    Public RefPointTop As sPoint3D
    Public RefPointBot As sPoint3D
    Public SDSectionTop As sEDSDSection
    Public SDSectionBot As sEDSDSection

    ''' <summary>
    ''' Splits on commas into a 1-based array, so "4,7" gives {0,4,7}. Each piece must be integer
    ''' text, an empty string included, because CInt raises otherwise.
    ''' </summary>
    Private Function ConvertStringToArray(ByVal inStr As String) As Integer()
        Dim Result() As Integer
        Dim Bits() As String = inStr.Split(",".ToCharArray())
        Dim UBd As Integer = Bits.GetUpperBound(0)
        ReDim Result(UBd + 1)
        For i As Integer = 0 To UBd
            Result(i + 1) = CInt(Bits(i))
        Next i
        Return Result
    End Function

    ''' <summary>
    ''' Reads the section until inEndTag. ObjTypeList and ObjIDList are comma lists; the reference
    ''' points are X, Y, Z attribute lines; the two section designer sections are nodes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim aVals() As Double
        ' Reads line by line until the end tag and skips unknown tags; with Option Compare Text,
        ' tag matching ignores case. Reaching end of file without the end tag still returns True.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "ModelID" : ModelID = inFile.ValString
                Case "StoryID" : StoryID = inFile.ValInteger
                Case "PierID" : PierID = inFile.ValInteger
                Case "SpandID" : SpandID = inFile.ValInteger
                Case "ObjTypeList" : ObjTypeList = ConvertStringToArray(inFile.ValString)
                Case "ObjIDList" : ObjIDList = ConvertStringToArray(inFile.ValString)
                Case "DesignType"
                    ' A value that Enum.Parse rejects falls back to Uniform instead of stopping
                    ' the read.
                    Try
                        DesignType = CType([Enum].Parse(GetType(WallDesignTypes), inFile.ValString), WallDesignTypes)
                    Catch ex As Exception
                        DesignType = WallDesignTypes.Uniform
                    End Try
                Case "ToBeDesigned" : ToBeDesigned = inFile.ValBool
                Case "Seismic" : Seismic = inFile.ValBool
                Case "TotAstRTop" : TotAstRTop = inFile.ValDouble
                Case "TotAstRBot" : TotAstRBot = inFile.ValDouble
                Case "TotAstRShearH" : TotAstRShearH = inFile.ValDouble
                Case "TotAstRShearV" : TotAstRShearV = inFile.ValDouble
                Case "CornerBarDesig" : CornerBarDesig = inFile.ValString
                Case "CornerBarArea" : CornerBarArea = inFile.ValDouble
                Case "SideBarDesig" : SideBarDesig = inFile.ValString
                Case "SideBarArea" : SideBarArea = inFile.ValDouble
                Case "SideBarS" : SideBarS = inFile.ValDouble
                Case "RefPointTop"
                    ' The attributes come back 1-based, with X, Y and Z in slots 1 to 3.
                    aVals = inFile.AttributesDouble(",")
                    RefPointTop.X = aVals(1)
                    RefPointTop.Y = aVals(2)
                    RefPointTop.Z = aVals(3)
                Case "RefPointBot"
                    aVals = inFile.AttributesDouble(",")
                    RefPointBot.X = aVals(1)
                    RefPointBot.Y = aVals(2)
                    RefPointBot.Z = aVals(3)
                ' The nested section reads lines up to its own closing tag, so this loop resumes
                ' after it.
                Case "SDSectionTop" : SDSectionTop.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "SDSectionBot" : SDSectionBot.ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Builds a capture rectangle around the quad in the panel frame and maps it into the bottom
    ''' section's coordinates. It then collects the bar calls inside and applies the inverse steps
    ''' in reverse order, so the calls come back in the quad's frame.
    ''' </summary>
    Public Function GetRebarExtCallInPlanForDetQuad(ByVal inQuad As sEDWallDetQuad) As sEDRebarExtCall
        Dim bb As New sBounds2D(0)
        inQuad.Quad.UpdateBounds(bb)
        Dim pCLine As sLine2D = inQuad.PanelCL
        Dim CLAngleDeg As Double = pCLine.AngleDeg()
        Dim CLLength As Double = pCLine.Length()

        'Now create a polygon  that extends in length by a suitable amount and down below
        'the bottom centerline so that it can capture barcalls
        Dim Extension As Double = 3 * 1

        Dim BarCallExtThickness As Double = inQuad.Thickness / 2
        ' For example, quad bounds of x 0 to 100 with thickness 8 give a rectangle from -3 to 103
        ' along the line and -7 to 7 across it.
        Dim RectLine As New sLine2D(bb.MinX - Extension, 0, bb.MaxX + Extension, 0)
        Dim RbCallPoly As New sPolygon2D(0)
        RbCallPoly.MakeFromLine(RectLine, 0 - BarCallExtThickness - Extension, BarCallExtThickness + Extension, False)
        ' Rotating by the negated centreline angle and moving to its first point places the
        ' rectangle in plan.
        RbCallPoly.Rotate(-CLAngleDeg)
        RbCallPoly.Move(pCLine.Pt1.X, pCLine.Pt1.Y)

        'Move and turn to the bottom section coordinates
        RbCallPoly.Move(-RefPointBot.X, -RefPointBot.Y)
        RbCallPoly.Rotate(RefPointBot.Z)
        RbCallPoly.Move(SDSectionBot.LocalRefPoint.X, SDSectionBot.LocalRefPoint.Y)

        'Now find the bar calls that are within this polygon
        Dim Calls As sLineDotCalls = SDSectionBot.GenerateRebarCallsInPlanWithinPolygon(RbCallPoly)

        'Move and turn the calls back to the top plan situation
        Calls.Move(-SDSectionBot.LocalRefPoint.X, -SDSectionBot.LocalRefPoint.Y)
        Calls.Rotate(-RefPointBot.Z)
        Calls.Move(RefPointBot.X, RefPointBot.Y)
        Calls.Move(-pCLine.Pt1.X, -pCLine.Pt1.Y)
        Calls.Rotate(CLAngleDeg)

        Dim Result As New sEDRebarExtCall
        Result.Calls = Calls

        Return Result

    End Function

    ''' <summary>
    ''' Uses the same capture rectangle and mapping as the plan version, but passes the quad and
    ''' inBarX to the section and returns its calls without mapping them back.
    ''' </summary>
    Public Function GetRebarExtCallInElevationForDetQuad(ByVal inQuad As sEDWallDetQuad, ByVal inBarX As Double) As sEDRebarExtCall
        Dim bb As New sBounds2D(0)
        inQuad.Quad.UpdateBounds(bb)
        Dim pCLine As sLine2D = inQuad.PanelCL
        Dim CLAngleDeg As Double = pCLine.AngleDeg()
        Dim CLLength As Double = pCLine.Length()

        'Now create a polygon  that extends in length by a suitable amount and down below
        'the bottom centerline so that it can capture barcalls
        Dim Extension As Double = 3 * 1

        Dim BarCallExtThickness As Double = inQuad.Thickness / 2
        Dim RectLine As New sLine2D(bb.MinX - Extension, 0, bb.MaxX + Extension, 0)
        Dim RbCallPoly As New sPolygon2D(0)
        RbCallPoly.MakeFromLine(RectLine, 0 - BarCallExtThickness - Extension, BarCallExtThickness + Extension, False)
        RbCallPoly.Rotate(-CLAngleDeg)
        RbCallPoly.Move(pCLine.Pt1.X, pCLine.Pt1.Y)

        'Move and turn to the bottom section coordinates
        RbCallPoly.Move(-RefPointBot.X, -RefPointBot.Y)
        RbCallPoly.Rotate(RefPointBot.Z)
        RbCallPoly.Move(SDSectionBot.LocalRefPoint.X, SDSectionBot.LocalRefPoint.Y)

        'Now find the bar calls that are within this polygon
        Dim Calls As sLineDotCalls = _
            SDSectionBot.GenerateRebarCallsInElevationWithinPlanPolygon(RbCallPoly, inQuad, inBarX)

        Dim Result As New sEDRebarExtCall
        Result.Calls = Calls

        Return Result

    End Function

End Structure

''' <summary>
''' Follows the same 1-based layout, bounds checks and growth rules as the wall group list.
''' </summary>
Public Structure sEDWallSections
    Public Items() As sEDWallSection

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    Public Function Count() As Integer
        If Items Is Nothing Then Return 0
        Return Items.GetUpperBound(0)
    End Function

    Default Public Property Item(ByVal Index As Integer) As sEDWallSection
        Get
            If (Index >= 0) And (Index <= Count()) Then Return Items(Index)
        End Get
        Set(ByVal value As sEDWallSection)
            If (Index >= 0) And (Index <= Count()) Then Items(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal inObj As sEDWallSection)
        Dim cnt As Integer = Count() + 1
        ReDim Preserve Items(cnt)
        Items(cnt) = inObj
    End Sub

    Public Sub Add(ByVal inObjs As sEDWallSections)
        Dim i As Integer
        Dim j As Integer
        Dim cnt As Integer = inObjs.Count()
        i = Count()
        ReDim Preserve Items(i + cnt)
        For j = 1 To cnt
            Items(i + j) = inObjs(j)
        Next j
    End Sub

    ''' <summary>
    ''' Starts with 10 slots and, when full, grows to 10 past the needed index, so the 11th section
    ''' raises the upper bound to 21. At the end tag the array is trimmed to the count read, and
    ''' every IDName is replaced by its sequence number. If the file ends first, spare slots remain
    ''' and names are not renumbered.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim AllocRecs As Integer = 10
        ReDim Items(AllocRecs)
        AllocRecs = 0

        While inFile.EOF() = False

            inFile.ReadNextLine()

            Select Case inFile.TagText

            Case "EDWallSection"
                AllocRecs += 1
                If AllocRecs > Items.GetUpperBound(0) Then ReDim Preserve Items(AllocRecs + 10)
                Items(AllocRecs).ReadFromXML(inFile, inFile.TagTextEnd)

            Case inEndTag
                ReDim Preserve Items(AllocRecs)
                For i As Integer = 1 To AllocRecs
                    Items(i).IDName = cApp.FormatSeqNumber("", i, AllocRecs)
                Next i
                Exit While

            End Select

        End While

    End Function

End Structure

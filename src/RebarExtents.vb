' Models runs of stirrups for reinforcement detailing, and keeps a list of reinforcement extents
' that are drawn, scheduled and saved together. A stirrup run is a line CLine with a Spacing and a
' bar shape. From these it builds elevation and section callouts, the bar count sent to the rebar
' schedule, and its own XML node. sRebarExtents holds extents of any kind behind iRebarExtent in a
' 1-based array whose slot 0 stays empty. It gathers their callouts while skipping hidden ones,
' can merge callouts whose marks lie close together, and on reading picks the extent type from
' each XML tag. sRebarSchedItem pairs a bar shape with a count for a schedule entry.
Option Compare Text
Option Explicit On
Option Strict On


''' <summary>
''' A value type: assigning it, or storing it behind iRebarExtent, copies it, so a change made on
''' one copy is not seen through another; Duplicate builds such a copy field by field.
''' </summary>
Public Structure sRebarExtentStirrup
    Implements iRebarExtent
    Private myIDName As String
    ''' <summary>
    ''' Set True by New; Purge in sRebarExtents drops every item whose Alive is False.
    ''' </summary>
    Private myAlive As Boolean
    Private myOrigin As sOriginPoint
    Private myFLipX As Boolean
    Private myFLipY As Boolean
    Private myTag As String
    Private myParentTag As String
    Private myType As String
    ''' <summary>
    ''' When True the extent is passed over by each callout list gathered in sRebarExtents, though
    ''' it is still written to XML.
    ''' </summary>
    Private myHideInExts As Boolean

    ''' <summary>
    ''' Pt1.X to Pt2.X bounds the drawn run, Pt1.Y places it vertically in elevation, Pt1.Z places
    ''' it across in section, and CLine.Length sets the bar counts.
    ''' </summary>
    Public CLine As sLine3D
    ''' <summary>
    ''' Zero or less means no count is computed, the schedule is not updated and only the end
    ''' stirrups are drawn.
    ''' </summary>
    Public Spacing As Double
    Public Rebar As sRebarShape
    Private myXMLTag As String
    ''' <summary>
    ''' Only Rebar, Spacing, CLine and Alive are set; ExtType falls back to its default name and
    ''' XMLTag stays empty until WriteToXML fills it.
    ''' </summary>
    Public Sub New(ByVal inBS As sRebarShape, ByVal inSpacing As Double, ByVal inCL As sLine3D)
        Rebar = inBS
        CLine = inCL
        Spacing = inSpacing
        Alive = True
    End Sub
    Public Property ExtType() As String Implements iRebarExtent.ExtType
        Get
            ' An unset or empty type reads as the default name and is stored, so the first read
            ' changes the field.
            If myType = "" Then myType = "RebarExtentStirrup"
            Return myType
        End Get
        Set(ByVal Value As String)
            myType = Value
        End Set
    End Property
    Public Property HideInExtents() As Boolean Implements iRebarExtent.HideInExtents
        Get
            Return myHideInExts
        End Get
        Set(ByVal Value As Boolean)
            myHideInExts = Value
        End Set
    End Property
    Public Property FlipX() As Boolean Implements iRebarExtent.FlipX
        Get
            Return myFLipX
        End Get
        Set(ByVal Value As Boolean)
            myFLipX = Value
        End Set
    End Property
    Public Property FlipY() As Boolean Implements iRebarExtent.FlipY
        Get
            Return myFLipY
        End Get
        Set(ByVal Value As Boolean)
            myFLipY = Value
        End Set
    End Property
    ''' <summary>
    ''' A stirrup run gives no plan callout; callers get Nothing in its place.
    ''' </summary>
    Public Function GetCalloutInPlan(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As sLineDotCall Implements iRebarExtent.GetCalloutInPlan
        Return Nothing
    End Function
    ''' <summary>
    ''' The run in elevation: the first and last stirrups of the run as lines the height of the
    ''' stirrup, centred on CLine, and one callout giving the count, bar and spacing. The callout
    ''' marks the run inCallX past its start, at the mid-height, and its text sits inDx across and
    ''' inDy up from there.
    ''' </summary>
    Public Function GetCalloutInElevation(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall Implements iRebarExtent.GetCalloutInElevation
        Dim lpls As sPolyLines2D = GetStirrupLinesInElevation(False)
        Return New sLineDotCall(GetRunCallout(inCallX, inDx, inDy, inLocation), lpls)
    End Function
    ''' <summary>
    ''' As GetCalloutInElevation, with a line for every stirrup of the run, at Spacing from
    ''' CLine.Pt1.X up to CLine.Pt2.X.
    ''' </summary>
    Public Function GetCalloutInElevationWithAllBars(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall
        Dim lpls As sPolyLines2D = GetStirrupLinesInElevation(True)
        Return New sLineDotCall(GetRunCallout(inCallX, inDx, inDy, inLocation), lpls)
    End Function
    ''' <summary>
    ''' The count in the text is the one the schedule takes (AssignBarMark): length / Spacing,
    ''' rounded. The points are placed in the view, so PointsGlobal is set.
    ''' </summary>
    Private Function GetRunCallout(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sCallOut2D
        Dim lNos As Integer = 0
        ' Spacing of zero or less yields a count of 0 instead of dividing by it. Example: a length
        ' of 3000 with Spacing 200 gives 15; CInt rounds halves to even, so 2.5 becomes 2.
        If (Spacing > 0) Then lNos = CInt(CLine.Length / Spacing)
        ' The layer passed is StripA whatever layer the caller draws in.
        Dim lstr As String = cAppDet.GenerateRebarCall(Rebar.Mark, Rebar.Desig, lNos, Spacing, inLocation, RebarStripLayerTypes.StripA, Rebar.PlaceCode)
        ' The mark is measured from Pt1 even when Pt2.X is the smaller X, so on a run stored right
        ' to left a positive inCallX lands beyond the drawn lines.
        Dim lco2 As New sCallOut2D(lstr, CLine.Pt1.X + inCallX, CLine.Pt1.Y, inDx, inDy)
        lco2.PointsGlobal = True
        Return lco2
    End Function
    Private Function GetStirrupLinesInElevation(ByVal inAllBars As Boolean) As sPolyLines2D
        ' The shape's elevation outline is measured only for its height; the stirrup lines
        ' themselves are drawn as plain verticals.
        Dim lb2d As New sBounds2D(0)
        Dim lpl As sPolyLine2D = Rebar.GetElevationViewPline
        lpl.UpdateBounds(lb2d)
        ' Lines span the outline's height centred on Pt1.Y: a height of 300 at Y 400 runs from 250
        ' to 550.
        Dim ly1 As Double = CLine.Pt1.Y - lb2d.Height / 2
        Dim ly2 As Double = CLine.Pt1.Y + lb2d.Height / 2
        ' X ends are sorted so a run stored right to left draws the same lines.
        Dim lx1 As Double = Math.Min(CLine.Pt1.X, CLine.Pt2.X)
        Dim lx2 As Double = Math.Max(CLine.Pt1.X, CLine.Pt2.X)
        Dim lpls As New sPolyLines2D(0)
        lpls.Add(New sPolyLine2D(New sLine2D(lx1, ly1, lx1, ly2)))
        If inAllBars AndAlso (Spacing > 0) Then
            ' Example: X from 0 to 1010 with Spacing 200 gives lines at 0, 200, 400, 600, 800 and
            ' 1010; the 1000 position is dropped since it is not below 1010 - 20 = 990.
            Dim lx As Double = lx1 + Spacing
            ' The last stirrup is drawn at the end of the run, so a stirrup closer than a tenth of
            ' the spacing to it is left out.
            Do While lx < lx2 - 0.1 * Spacing
                lpls.Add(New sPolyLine2D(New sLine2D(lx, ly1, lx, ly2)))
                lx += Spacing
            Loop
        End If
        ' A zero-length run gets the single line at lx1, not two lines on top of each other.
        If lx2 > lx1 Then lpls.Add(New sPolyLine2D(New sLine2D(lx2, ly1, lx2, ly2)))
        Return lpls
    End Function
    ''' <summary>
    ''' The section shows one stirrup shape rather than a run: the text carries mark, designation
    ''' and placement but no count or spacing.
    ''' </summary>
    Public Function GetCalloutInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double) As sLineDotCall Implements iRebarExtent.GetCalloutInSection
        Dim lstr As String = cAppDet.GenerateRebarCall(Rebar.Mark, Rebar.Desig, Rebar.PlaceCode)
        Dim lco2 As sCallOut2D
        Dim lpls As New sPolyLines2D(1)
        Dim lb2d As New sBounds2D(0)
        lpls(1) = Rebar.GetElevationViewPline
        lpls(1).UpdateBounds(lb2d)
        Dim llx As Double, lly As Double
        lly = (CLine.Pt1.Y - lb2d.Height / 2)
        ' The shape is shifted by Pt1.Z less half its width across and Pt1.Y less half its height
        ' up, using bounds measured before the move.
        llx = (CLine.Pt1.Z - lb2d.Width / 2)
        lpls(1).Move(llx, lly)
        ' The mark point steps one width across from the move offset and inCallX times the height
        ' up: Pt1.Y 400, height 300 and inCallX 0.5 give 250 + 150 = 400.
        llx += lb2d.Width
        lly += (lb2d.Height * inCallX)
        ' The text sits inDx across from the mark and at the same height.
        lco2 = New sCallOut2D(lstr, llx, lly, inDx, 0)
        Return New sLineDotCall(lco2, lpls)
    End Function
    Public Property IDName() As String Implements iRebarExtent.IDName
        Get
            Return myIDName
        End Get
        Set(ByVal Value As String)
            myIDName = Value
        End Set
    End Property
    Public Function Duplicate() As iRebarExtent Implements iRebarExtent.Duplicate
        ' Every backing field is copied, so the copy keeps the same XML tag, type name, flags and
        ' visibility.
        Return New sRebarExtentStirrup With {.IDName = myIDName, .Alive = myAlive, .Origin = myOrigin, .FlipX = myFLipX, .FlipY = myFLipY, .Tag = myTag, .ParentTag = myParentTag, .ExtType = myType, .HideInExtents = myHideInExts, .CLine = CLine, .Spacing = Spacing, .Rebar = Rebar, .XMLTag = myXMLTag}
    End Function
    Public Function LocateInGlobal() As FunctionResponse Implements iRebarExtent.LocateInGlobal
    End Function
    Public Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double) Implements iRebarExtent.Move
        ' Only the origin point moves; CLine, from which every callout and line here is drawn,
        ' keeps its coordinates.
        myOrigin.Point.Move(inDX, inDY, inDZ)
    End Sub
    Public Property Origin() As sOriginPoint Implements iRebarExtent.Origin
        Get
            Return myOrigin
        End Get
        Set(ByVal Value As sOriginPoint)
            myOrigin = Value
        End Set
    End Property
    Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) Implements iRebarExtent.SetDistances
    End Sub
    Public Sub SetRotations(ByVal inRx As Double, ByVal inRy As Double, ByVal inRz As Double) Implements iRebarExtent.SetRotations
    End Sub
    Public Property LevelID() As Integer Implements iRebarExtent.LevelID
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property
    Public ReadOnly Property Bounds() As sBounds3D Implements iRebarExtent.Bounds
        Get

        End Get
    End Property
    Public Property BarDesig() As String Implements iRebarExtent.BarDesig
        Get
            Return Rebar.Desig
        End Get
        Set(ByVal Value As String)
            Rebar.Desig = Value
        End Set
    End Property
    Public Property BarDia() As Double Implements iRebarExtent.BarDia
        Get
            Return Rebar.Dia
        End Get
        Set(ByVal Value As Double)
            Rebar.Dia = Value
        End Set
    End Property
    Public Property BarMark() As String Implements iRebarExtent.BarMark
        Get
            Return Rebar.Mark
        End Get
        Set(ByVal Value As String)
            Rebar.Mark = Value
        End Set
    End Property
    Public Property BarMark2() As String Implements iRebarExtent.BarMark2
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Property BarPlace() As Global.SelteVo.RebarPlacementCodes Implements iRebarExtent.BarPlace
        Get
            Return Rebar.PlaceCode
        End Get
        Set(ByVal Value As Global.SelteVo.RebarPlacementCodes)
            Rebar.PlaceCode = Value
        End Set
    End Property
    Public Property BarPlace2() As RebarPlacementCodes Implements iRebarExtent.BarPlace2
        Get
            ' A stirrup run has one bar only: the second placement code reads None and setting it
            ' has no effect.
            Return RebarPlacementCodes.None
        End Get
        Set(ByVal Value As RebarPlacementCodes)

        End Set
    End Property
    Public Property Alive() As Boolean Implements iRebarExtent.Alive
        Get
            Return myAlive
        End Get
        Set(ByVal Value As Boolean)
            myAlive = Value
        End Set
    End Property
    Public Sub SetDistances(ByVal inX As Double) Implements iRebarExtent.SetDistances

    End Sub
    ''' <summary>
    ''' Sets the run's start and end along X.
    ''' </summary>
    Public Sub SetDistancesX1X2(ByVal inX1 As Double, ByVal inX2 As Double) Implements iRebarExtent.SetDistancesX1X2
        ' Y and Z of both ends are left as they are; X1 above X2 is accepted since the elevation
        ' lines sort the ends.
        CLine.Pt1.X = inX1
        CLine.Pt2.X = inX2
    End Sub
    Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double) Implements iRebarExtent.SetDistances

    End Sub
    Public Property RebarParamValue(ByVal inID As String) As Double Implements iRebarExtent.RebarParamValue
        Get

        End Get
        Set(ByVal Value As Double)

        End Set
    End Property
    Public Sub RotateZ(ByVal inRz As Double) Implements iRebarExtent.RotateZ
        ' The Z rotation is replaced, not added to: two calls with 30 leave it at 30.
        myOrigin.Rot.Z = inRz
    End Sub
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iRebarExtent.SelectAtPoint

    End Function
    ''' <summary>
    ''' Tags are matched without regard to case because of Option Compare Text, and unknown tags
    ''' are skipped. A file without Z1 or Z2 leaves that Z at its previous value, which is 0 for a
    ''' new item. Of the bar, only Desig is read back.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iXMLRoutines.ReadFromXML
        ' Each pass reads one line; tags not listed fall through the Select Case, so reading goes
        ' on until an end tag or the end of the file.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Dim lstr As String = inFile.TagText
            Select Case lstr
                Case "IDName"
                    IDName = inFile.ValString
                Case "X1"
                    CLine.Pt1.X = inFile.ValDouble
                Case "X2"
                    CLine.Pt2.X = inFile.ValDouble
                Case "Y1"
                    CLine.Pt1.Y = inFile.ValDouble
                Case "Y2"
                    CLine.Pt2.Y = inFile.ValDouble
                Case "Z1"
                    CLine.Pt1.Z = inFile.ValDouble
                Case "Z2"
                    CLine.Pt2.Z = inFile.ValDouble
                Case "Desig1"
                    Rebar.Desig = inFile.ValString
                Case "Spacing"
                    Spacing = inFile.ValDouble
                Case "FlipX"
                    FlipX = inFile.ValBool
                Case "FlipY"
                    FlipY = inFile.ValBool
                Case "HideInExt"
                    myHideInExts = inFile.ValBool

                Case inEndTag
                    Exit Do
                Case "/" & XMLTag
                    Exit Do
            End Select
        Loop
    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iXMLRoutines.WriteToXML
        ' The default tag is stored back into the field, so a later ReadFromXML on this item can
        ' match its closing tag.
        If (XMLTag = "") Then XMLTag = "RebarExtentStirrup"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            ' Numbers go through cApp.DblToStr and come back through ValDouble; the reader matches
            ' by tag, so this line order is not needed to read it.
            .WriteValueLine("X1", cApp.DblToStr(CLine.Pt1.X), inTabs + 1)
            .WriteValueLine("Y1", cApp.DblToStr(CLine.Pt1.Y), inTabs + 1)
            .WriteValueLine("Z1", cApp.DblToStr(CLine.Pt1.Z), inTabs + 1)
            .WriteValueLine("X2", cApp.DblToStr(CLine.Pt2.X), inTabs + 1)
            .WriteValueLine("Y2", cApp.DblToStr(CLine.Pt2.Y), inTabs + 1)
            .WriteValueLine("Z2", cApp.DblToStr(CLine.Pt2.Z), inTabs + 1)
            .WriteValueLine("Desig1", Rebar.Desig, inTabs + 1)
            .WriteValueLine("Spacing", cApp.DblToStr(Spacing), inTabs + 1)
            .WriteValueLine("HideInExt", myHideInExts.ToString, inTabs + 1)
            ' Flip flags are written only when True; a reader meeting no FlipX or FlipY line keeps
            ' False for a new item.
            If (FlipY) Then .WriteValueLine("FlipY", FlipY.ToString, inTabs + 1)
            If (FlipX) Then .WriteValueLine("FlipX", FlipX.ToString, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    Public Property XMLTag() As String Implements iXMLRoutines.XMLTag
        Get
            Return myXMLTag
        End Get
        Set(ByVal Value As String)
            myXMLTag = Value
        End Set
    End Property
    Public Function AssignBarMark(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark
        Dim lTot As Double = CLine.Length
        ' The schedule count scales by the number of members: inNos 2, length 3000 and Spacing 200
        ' give CInt(2 × 15) = 30. With Spacing zero or less the schedule is not touched and the
        ' current mark is returned.
        If (Spacing > 0) Then
            Dim lNos As Integer = CInt(inNos * (lTot / Spacing))
            ' The schedule returns the mark it files this bar under, and that replaces Rebar.Mark.
            Rebar.Mark = inDetObj.UpdateRebarSchedule(Rebar, lNos)
        End If
        Return Rebar.Mark
    End Function
    Public Property Tag() As String Implements iRebarExtent.Tag
        Get
            Return myTag
        End Get
        Set(ByVal Value As String)
            myTag = Value
        End Set
    End Property
    Public Function AssignBarMark2(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark2
        ' A stirrup run has no second bar, so there is no second mark.
        Return ""
    End Function
    Public Function SynchoriseWithPrevious(ByVal inPrev As iRebarExtent) As FunctionResponse Implements iRebarExtent.SynchoriseWithPrevious
        Dim ls As sRebarExtentStirrup
        Try
            ' A previous extent of another type fails the DirectCast with InvalidCastException
            ' before any field changes; the Catch takes it and OK is returned either way.
            ls = DirectCast(inPrev, sRebarExtentStirrup)
            With ls
                ' Geometry, spacing, designation and flips come over; mark, name, tags and
                ' visibility stay as they were.
                CLine = .CLine
                LevelID = .LevelID
                Rebar.Desig = .Rebar.Desig
                Spacing = .Spacing
                FlipY = .FlipY
                FlipX = .FlipX
            End With
        Catch ex As Exception

        End Try
        Return FunctionResponse.OK
    End Function
    Public Property ParentTag() As String Implements iRebarExtent.ParentTag
        Get
            Return myParentTag
        End Get
        Set(ByVal Value As String)
            myParentTag = Value
        End Set
    End Property
End Structure
''' <summary>
''' Items is 1-based: slot 0 is allocated but never used, so Count is the upper bound.
''' </summary>
Public Structure sRebarExtents
    Public Items() As iRebarExtent
    ''' <summary>
    ''' Name of the collection's XML node; WriteToXML fills in a default and ReadFromXML stops at
    ''' its closing form.
    ''' </summary>
    Public XMLTag As String
    Public Sub New(ByVal inCount As Integer)
        ' Gives slots 1 to inCount, each Nothing until set.
        ReDim Items(inCount)
    End Sub
    Public Sub Clear()
        ' Leaves only the unused slot 0, so Count becomes 0.
        ReDim Items(0)
    End Sub
    Public Function Duplicate() As sRebarExtents
        Dim lCount As Integer = Count()
        Dim lans As New sRebarExtents(lCount)
        For lp As Integer = 1 To lCount
            ' Each item is replaced by the result of its own Duplicate, in the same slot.
            lans.Items(lp) = Items(lp).Duplicate
        Next lp
        Return lans
    End Function
    Public Function Count() As Integer
        ' With Items never allocated the result stays at its default of 0.
        If (Not Items Is Nothing) Then Count = Items.GetUpperBound(0)
    End Function
    Default Public Property Item(ByVal Index As Integer) As iRebarExtent
        Get
            ' An index above Count reads as Nothing and a write there is ignored; index 0 reaches
            ' the unused slot.
            If (Index <= Count()) Then Return Items(Index)
        End Get
        Set(ByVal Value As iRebarExtent)
            If (Index <= Count()) Then Items(Index) = Value
        End Set
    End Property
    Public Sub Add(ByVal inAns As sRebarExtents)
        Dim lNumb As Integer = inAns.Count()
        Dim lCount As Integer = Count()
        ' The other list's items 1 to n go after this list's last item, and ReDim Preserve keeps
        ' the existing ones: 3 items plus 2 gives upper bound 5 with the new ones at 4 and 5.
        ReDim Preserve Items(lCount + lNumb)
        For lp As Integer = 1 To lNumb
            Items(lCount + lp) = inAns(lp)
        Next lp
    End Sub
    Public Sub Add(ByVal inAns As iRebarExtent)
        Dim lCount As Integer = Count()
        ReDim Preserve Items(lCount + 1)
        Items(lCount + 1) = inAns
    End Sub
    Public Sub Purge()
        Dim lCount As Integer = Count()
        Dim lAlive As Integer = 0
        Dim larr(lCount) As iRebarExtent
        ' Live items are packed from slot 1 in their original order: 4 items with the second dead
        ' leave the first, third and fourth at 1, 2 and 3.
        For lp As Integer = 1 To lCount
            If (Items(lp).Alive) Then
                lAlive += 1
                larr(lAlive) = Items(lp)
            End If
        Next
        ' Only when something was dropped is the shorter copy swapped in; if every item is alive,
        ' Items stays the same array.
        If (lAlive <> lCount) Then
            ReDim Preserve larr(lAlive)
            Items = larr
        End If
    End Sub
    Public Function LocateInGlobal() As FunctionResponse
    End Function
    Public Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double)

        Dim lCount As Integer = Count()
        For lp As Integer = 1 To lCount
            ' Each item is called through the interface, so a structure held in the array is
            ' changed in its boxed place rather than on a copy.
            Items(lp).Move(inDX, inDY, inDZ)
        Next
    End Sub
    Public Sub RotateZ(ByVal inRz As Double)
        Dim lCount As Integer = Count()
        For lp As Integer = 1 To lCount
            Items(lp).RotateZ(inRz)
        Next
    End Sub
    Public Function GetCalloutsInElevation(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inCombineDist As Double, ByVal inLocation As SurfaceLocations) As sLineDotCalls
        Dim lans As sLineDotCalls
        ' Callouts are gathered first, then merged where marks fall within inCombineDist of a
        ' group's first mark.
        lans = GetCalloutsInElevation(inCallX, inDx, inDy, inLocation)
        Return CombineCallouts(lans, inCombineDist)
    End Function
    Public Function GetCalloutsInElevation(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCalls
        Dim lcount As Integer = Count()
        Dim lact As Integer
        ' Sized for every item, then trimmed to the ones drawn.
        Dim lans As New sLineDotCalls(lcount)
        lact = 0
        For lp As Integer = 1 To lcount
            If (Not Items(lp).HideInExtents) Then
                lact += 1
                lans(lact) = Items(lp).GetCalloutInElevation(inCallX, inDx, inDy, inLocation)
                ' ParentTag holds the item's name and its index in Items, such as "S1|3", counted
                ' before hidden items are skipped, so the callout leads back to its extent.
                lans.Items(lact).ParentTag = Items(lp).IDName & "|" & lp.ToString
            End If
        Next
        If lact < lcount Then ReDim Preserve lans.Items(lact)
        Return lans
    End Function
    Public Function GetCalloutsInPlan(ByVal inCallXFact As Double, ByVal inBarYFact As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As sLineDotCalls
        Dim lcount As Integer = Count()
        Dim lact As Integer
        Dim lans As New sLineDotCalls(lcount)
        lact = 0
        For lp As Integer = 1 To lcount
            ' Empty slots are passed over here.
            If (Not Items(lp) Is Nothing) Then
                If (Not Items(lp).HideInExtents) Then
                    lact += 1
                    lans(lact) = Items(lp).GetCalloutInPlan(inCallXFact, inBarYFact, inDy, inLocation, inLayerID)
                    ' Here the index is padded to three digits: item 3 gives "S1|003", unlike the
                    ' elevation tag.
                    lans.Items(lact).ParentTag = Items(lp).IDName & "|" & Format(lp, "00#")
                End If
            End If
        Next
        If lact < lcount Then ReDim Preserve lans.Items(lact)
        Return lans
    End Function
    Private Function CombineCallouts(ByVal inCalls As sLineDotCalls, ByVal inDist As Double) As sLineDotCalls
        Dim lCount As Integer = inCalls.Count
        Dim lact As Integer
        Dim lans As New sLineDotCalls(lCount)
        Dim lp As Integer, lp2 As Integer
        ' lchkd marks callouts already placed in a group; slot 0 is unused, as in the lists.
        Dim lchkd(lCount) As Boolean
        lact = 0
        ' Greedy grouping: each callout not yet taken starts a group and takes every later untaken
        ' callout whose mark lies within inDist of this first mark, not of the last one added.
        ' With inDist 100 and marks at X 0, 80 and 150, 0 and 80 merge, while 150 is 150 from the
        ' first mark and starts its own group.
        For lp = 1 To lCount
            If (Not lchkd(lp)) Then
                lact += 1
                lans(lact) = inCalls(lp)
                lchkd(lp) = True
                For lp2 = 1 To lCount
                    If (lp2 <> lp) AndAlso (Not lchkd(lp2)) Then
                        Dim ltmp As Double
                        ltmp = inCalls(lp).CallOut.MarkPt.DistanceFromPoint(inCalls(lp2).CallOut.MarkPt)
                        If (ltmp <= inDist) Then


                            ' Texts join with " + " in list order, and the merged callout keeps
                            ' the first one's mark and text points.
                            lans.Items(lact).CallOut.TextPt.Text = lans(lact).CallOut.TextPt.Text & " + " & inCalls(lp2).CallOut.TextPt.Text
                            lans.Items(lact).Lines.Add(inCalls.Items(lp2).Lines)
                            lans.Items(lact).Dots.Add(inCalls.Items(lp2).Dots)
                            lchkd(lp2) = True
                        End If
                    End If
                Next
            End If
        Next
        ' Trimmed to the number of groups; with no callouts only slot 0 remains.
        ReDim Preserve lans.Items(lact)
        Return lans
    End Function

    ''' <summary>
    ''' Unlike the elevation and plan lists, these callouts get no ParentTag.
    ''' </summary>
    Public Function GetCalloutsInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double) As sLineDotCalls
        Dim lcount As Integer = Count()
        Dim lact As Integer
        Dim lans As New sLineDotCalls(lcount)
        lact = 0
        For lp As Integer = 1 To lcount
            If (Not Items(lp).HideInExtents) Then
                lact += 1
                lans(lact) = Items(lp).GetCalloutInSection(inVPlane, inVDepth, inCallX, inDx, inDy)
            End If
        Next
        If lact < lcount Then ReDim Preserve lans.Items(lact)
        Return lans

    End Function
    Public Function GetCalloutsInPlan() As sLineDotCalls

    End Function
    Function GetAllBarsInElevation(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCalls
        Dim lcount As Integer = Count()
        Dim lact As Integer
        Dim lans As New sLineDotCalls(lcount)
        Dim lre As sRebarExtentStirrup

        lact = 0
        For lp As Integer = 1 To lcount
            If (Not Items(lp).HideInExtents) Then
                lact += 1
                ' DirectCast unboxes to sRebarExtentStirrup, so every visible item must be a
                ' stirrup run; any other extent type raises InvalidCastException here.
                lre = DirectCast(Items(lp), sRebarExtentStirrup)
                lans(lact) = lre.GetCalloutInElevationWithAllBars(inCallX, inDx, inDy, inLocation)
                lans.Items(lact).ParentTag = Items(lp).IDName & "|" & lp.ToString
            End If
        Next
        If lact < lcount Then ReDim Preserve lans.Items(lact)
        Return lans
    End Function
    Function GetDimensionsInElevation(ByVal inDimCallLine As sLine2D) As iGraphicEntities2D

    End Function
    Function GetDimensionsInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, ByVal inDimCallLine As sLine2D) As iGraphicEntities2D

    End Function
    Function GetDimensionsInPlan(ByVal inDimCallLine As sLine2D) As iGraphicEntities2D

    End Function
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' An empty tag is replaced by the default and kept, which is the name ReadFromXML later
        ' matches in its closing form.
        If (XMLTag = "") Then XMLTag = "RebarExtents"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            For lp As Integer = 1 To Count()
                ' Empty slots are skipped; each item writes its own nested node one tab deeper.
                If (Not Items(lp) Is Nothing) Then Items(lp).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim lact As Integer = 0
        ' Starts with room for 100 items and grows ten slots past the need whenever it runs out;
        ' the spare slots are cut off only when the end tag is met.
        ReDim Items(lact + 100)
        Do Until inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                ' "RebarExtent" and "RebarExtentStrip" both build a strip extent; each new item
                ' reads up to its own closing tag, from TagTextEnd, before this loop resumes.
                Case "RebarExtent", "RebarExtentStrip"
                    lact += 1
                    If (lact > Items.GetUpperBound(0)) Then ReDim Preserve Items(lact + 10)
                    Items(lact) = New sRebarExtentStrip
                    Items(lact).ReadFromXML(inFile, inFile.TagTextEnd)
                Case "RebarExtentSingle"
                    lact += 1
                    If (lact > Items.GetUpperBound(0)) Then ReDim Preserve Items(lact + 10)
                    Items(lact) = New sRebarExtentSingle
                    Items(lact).ReadFromXML(inFile, inFile.TagTextEnd)
                Case "RebarExtentStirrup"
                    lact += 1
                    If (lact > Items.GetUpperBound(0)) Then ReDim Preserve Items(lact + 10)
                    Items(lact) = New sRebarExtentStirrup
                    Items(lact).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag, "/" & XMLTag
                    ReDim Preserve Items(lact)
                    Exit Do
            End Select
        Loop
    End Function


End Structure
''' <summary>
''' A schedule entry: New sets the shape and Numbers with NMemb = 1, while MembID, TotLength and
''' Alive keep their defaults of Nothing, 0 and False.
''' </summary>
Public Structure sRebarSchedItem
    Public MembID As String
    Public NMemb As Integer
    Public BarShape As sRebarShape
    Public Numbers As Integer
    Public TotLength As Double
    Public Alive As Boolean
    Public Sub New(ByVal inBS As sRebarShape, ByVal inNumb As Integer)
        BarShape = inBS
        Numbers = inNumb
        NMemb = 1
    End Sub

End Structure

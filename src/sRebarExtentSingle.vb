' Holds one reinforcing bar, a sRebarShape, placed by an origin point with optional flips, and
' lets the detailing code draw it, size it and store it through iRebarExtent. Placement lives in
' myOrigin: X is the position along the member, Y the height, and the constructor's angle goes
' into Point.Z, the value the section callout uses for the bar's position. X1 and X2 mark the
' bar's start and end, and SynchoriseWithPrevious derives the bar's L parameter from them. CallX,
' CallDx and CallDy are stored defaults for the elevation callout, used when a caller passes zero.
Option Compare Text
Option Explicit On
Public Structure sRebarExtentSingle
    Implements iRebarExtent
    Private myIDName As String
    Private myAlive As Boolean
    Private myHideInExts As Boolean
    Private myOrigin As sOriginPoint
    Private myFLipX As Boolean
    Private myFLipY As Boolean
    Private myLevelID As Integer
    Private myXMLTag As String
    Private myType As String
    Private myParentTag As String
    Private myTag As String
    ''' <summary>
    ''' Start and end of the bar along the member; set by SetDistancesX1X2, ReadFromXML or
    ''' SynchoriseWithPrevious.
    ''' </summary>
    Public X1 As Double
    Public X2 As Double
    '
    Public CallX As Double, CallDx As Double, CallDy As Double
    ''' <summary>
    ''' Shape data behind the Bar* properties, which read and write its designation, diameter, mark,
    ''' placement and parameters.
    ''' </summary>
    Public Rebar As sRebarShape
    '
    Public Sub New(ByVal inBS As sRebarShape, ByVal inX0 As Double, ByVal inY0 As Double, ByVal inAng As Double)
        Rebar = inBS
        myOrigin.Point.X = inX0
        myOrigin.Point.Y = inY0
        myOrigin.Point.Z = inAng
        myType = "RebarExtentSingle"
        '
    End Sub
    ''' <summary>
    ''' Rebuilds through the first constructor, then the initializer copies the remaining fields;
    ''' assigning Origin replaces the whole origin, so rotations set by SetRotations carry over as
    ''' well.
    ''' </summary>
    Public Function Duplicate() As iRebarExtent Implements iRebarExtent.Duplicate
        '
        Return New sRebarExtentSingle(Me.Rebar, Me.myOrigin.Point.X, myOrigin.Point.Y, myOrigin.Point.Z) With {.IDName = myIDName, .Alive = myAlive, .Origin = Me.Origin, .FlipX = myFLipX, .FlipY = myFLipY, .LevelID = myLevelID, .XMLTag = myXMLTag,
        .ParentTag = myParentTag, .Tag = myTag, .X1 = X1, .X2 = X2, .CallX = CallX, .CallDx = CallDx, .CallDy = CallDy}

    End Function
    Public Property ExtType As String Implements iRebarExtent.ExtType
        Get
            ' A default structure never runs New, so myType is Nothing, which compares equal to an
            ' empty string in VB; the getter then fills in the type name.
            If myType = "" Then myType = "RebarExtentSingle"
            Return myType
        End Get
        Set(ByVal value As String)
            myType = value
        End Set
    End Property
    Public Property HideInExtents As Boolean Implements iRebarExtent.HideInExtents
        Get
            Return myHideInExts
        End Get
        Set(ByVal value As Boolean)
            myHideInExts = value
        End Set
    End Property

    Public Sub New(ByVal inDesig As String, ByVal inShape As RebarShapeCodes, ByVal inParams As String)

    End Sub
    Public Function GetCalloutInPlan(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As sLineDotCall Implements iRebarExtent.GetCalloutInPlan
        '
        Return Nothing

        '
    End Function
    ''' <summary>
    ''' Draws the bar as one dot of diameter Rebar.Dia at (origin Z, origin Y), labelled with
    ''' Rebar.Desig and offset by inDx and inDy; inCallX does not affect the result.
    ''' </summary>
    Public Function GetCalloutInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double) As sLineDotCall Implements iRebarExtent.GetCalloutInSection
        'Note: This rebar extent is at 0,0,0
        'Ignore inVPlane 'vplane contains section line info.
        'Ignore inVDepth 'vdepth contains scale info.
        '
        Dim bX As Double, bY As Double
        '
        bX = myOrigin.Point.Z 'The Z value of the origin is actually the X coordinate of the bar.
        bY = myOrigin.Point.Y
        '
        Dim tmpCallout As New sCallOut2D(Rebar.Desig, bX, bY, inDx, inDy)
        Dim tmpPoints As New sPoints2D(1)
        tmpPoints(1) = New sPoint2D(bX, bY)
        tmpPoints.Points(1).Dia = Rebar.Dia
        Return New sLineDotCall(tmpCallout, tmpPoints)
        '
    End Function
    ''' <summary>
    ''' The bar in elevation, placed at Origin (X along the member, Y up) and flipped about X when
    ''' FlipX is set, with one callout marking the bar at fraction inCallX of its length. The text
    ''' sits inDx across and inDy up from the mark. A zero argument takes the extent's own CallX,
    ''' CallDx or CallDy.
    ''' </summary>
    Public Function GetCalloutInElevation(ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall Implements iRebarExtent.GetCalloutInElevation
        ' Zero means use the stored default, so an explicit zero offset comes out as zero only
        ' when the stored value is also zero.
        Dim tmpCallX As Double = inCallX, tmpDx As Double = inDx, tmpDy As Double = inDy
        If tmpCallX = 0 Then tmpCallX = CallX
        If tmpDx = 0 Then tmpDx = CallDx
        If tmpDy = 0 Then tmpDy = CallDy
        Dim flip As FlipAxisTypes = FlipAxisTypes.None
        If FlipX Then flip = FlipAxisTypes.GlobalX
        Dim tmpPLines As New sPolyLines2D(1)
        ' The polyline is placed at the origin X and Y; only FlipX is applied here, FlipY does not
        ' affect the elevation.
        tmpPLines.PLines(1) = Rebar.GetElevationViewPline(flip, 0, myOrigin.Point.X, myOrigin.Point.Y)
        Dim tmpBounds As New sBounds2D(0)
        tmpPLines.PLines(1).UpdateBounds(tmpBounds)
        ' Bounds come from the placed polyline, so the mark is measured from its left edge: MinX
        ' 100, Width 2000 and CallX 0.5 give markX 1100. The callout sits at the origin's Y
        ' height.
        Dim markX As Double = tmpBounds.MinX + tmpCallX * tmpBounds.Width
        Dim tmpCallout As New sCallOut2D(cAppDet.GenerateRebarCall(Rebar.Mark, Rebar.Desig, Rebar.PlaceCode), markX, myOrigin.Point.Y, tmpDx, tmpDy)
        ' markX and the origin Y are already absolute positions, so the callout points are flagged
        ' global.
        tmpCallout.PointsGlobal = True
        Return New sLineDotCall(tmpCallout, tmpPLines)
        '
    End Function
    Public Property IDName As String Implements iRebarExtent.IDName
        Get
            Return myIDName
        End Get
        Set(ByVal value As String)
            myIDName = value
        End Set
    End Property
    Public Function LocateInGlobal() As FunctionResponse Implements iRebarExtent.LocateInGlobal
        Return Nothing
    End Function
    Public Property Origin As sOriginPoint Implements iRebarExtent.Origin
        Get
            Return myOrigin
        End Get
        Set(ByVal value As sOriginPoint)
            myOrigin = value
        End Set
    End Property
    Public Sub SetRotations(ByVal inRx As Double, ByVal inRy As Double, ByVal inRz As Double) Implements iRebarExtent.SetRotations
        'Impllicitly a planar object.
        myOrigin.Rot.X = inRx
        myOrigin.Rot.Y = inRy
        myOrigin.Rot.Z = inRz
        '
    End Sub
    Public Property FlipX As Boolean Implements iRebarExtent.FlipX
        Get
            Return myFLipX
        End Get
        Set(ByVal value As Boolean)
            myFLipX = value
        End Set
    End Property
    Public Property FlipY As Boolean Implements iRebarExtent.FlipY
        Get
            Return myFLipY
        End Get
        Set(ByVal value As Boolean)
            myFLipY = value
        End Set
    End Property
    ''' <summary>
    ''' Shifts only the origin point; X1 and X2 keep their values.
    ''' </summary>
    Public Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double) Implements iRebarExtent.Move
        myOrigin.Point.Move(inDX, inDY, inDZ)
        '
    End Sub
    Public Property LevelID As Integer Implements iRebarExtent.LevelID
        Get
            Return myLevelID
        End Get
        Set(ByVal value As Integer)
            myLevelID = value
        End Set
    End Property
    ''' <summary>
    ''' Mirrors a duplicate of Rebar.Pline, so the shape itself is untouched, then moves it by the
    ''' origin X, Y and Z and takes its model-coordinate bounds. Mirroring before the move keeps
    ''' each flip about the shape's own axes rather than about the placed position.
    ''' </summary>
    ReadOnly Property Bounds As sBounds3D Implements iRebarExtent.Bounds
        Get
            Dim outBounds As sBounds3D, RotPLs As New sGMPlines(1)
            outBounds = New sBounds3D(0)
            RotPLs(1) = Rebar.Pline.Duplicate()
            If Me.FlipX = True Then RotPLs(1).MirrorAboutX()
            If FlipY = True Then RotPLs(1).MirrorAboutY()
            RotPLs.Move(myOrigin.Point.X, myOrigin.Point.Y, myOrigin.Point.Z)
            RotPLs(1).UpdateBounds3D(outBounds, CoordinateTypes.Model)
            Return outBounds
        End Get
    End Property
#Region "Rebar SubObject Interface "
    Public Property BarDesig As String Implements iRebarExtent.BarDesig
        Get
            Return Rebar.Desig
        End Get
        Set(ByVal value As String)
            Rebar.Desig = value
        End Set
    End Property
    Public Property BarDia As Double Implements iRebarExtent.BarDia
        Get
            Return Rebar.Dia
        End Get
        Set(ByVal value As Double)
            Rebar.Dia = value
        End Set
    End Property
    Public Property BarMark As String Implements iRebarExtent.BarMark
        Get
            Return Rebar.Mark
        End Get
        Set(ByVal value As String)
            Rebar.Mark = value
        End Set
    End Property
    Public Property BarPlace() As RebarPlacementCodes Implements iRebarExtent.BarPlace
        Get
            Return Rebar.PlaceCode
        End Get
        Set(ByVal Value As RebarPlacementCodes)
            Rebar.PlaceCode = Value
        End Set

    End Property
    Public Property BarPlace2() As RebarPlacementCodes Implements iRebarExtent.BarPlace2
        Get
            Return RebarPlacementCodes.None
        End Get
        Set(ByVal Value As RebarPlacementCodes)
        End Set
    End Property
    Public Property Alive As Boolean Implements iRebarExtent.Alive
        Get
            Return myAlive
        End Get
        Set(ByVal value As Boolean)
            myAlive = value
        End Set
    End Property
    ''' <summary>
    ''' Each SetDistances overload overwrites only the origin coordinates it is given; X1 and X2 are
    ''' left as they are.
    ''' </summary>
    Public Sub SetDistances(ByVal inX As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
        '
    End Sub
    Public Sub SetDistancesX1X2(ByVal inX1 As Double, ByVal inX2 As Double) Implements iRebarExtent.SetDistancesX1X2
        ' The origin X follows X1, the bar's start.
        myOrigin.Point.X = inX1
        X1 = inX1
        X2 = inX2
        '
    End Sub
    Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
        myOrigin.Point.Y = inY
        '
    End Sub
    Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
        myOrigin.Point.Y = inY
        myOrigin.Point.Z = inZ
        '
    End Sub
    ''' <summary>
    ''' Reads and writes a named parameter of Rebar, such as the L that SynchoriseWithPrevious sets.
    ''' </summary>
    Public Property RebarParamValue(ByVal inID As String) As Double Implements iRebarExtent.RebarParamValue
        Get
            Return Rebar.Value(inID)
        End Get
        Set(ByVal Value As Double)
            Rebar.Value(inID) = Value
        End Set
    End Property
    Public Sub RotateZ(ByVal inRz As Double) Implements iRebarExtent.RotateZ
    End Sub
    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iRebarExtent.SelectAtPoint
        Dim outVal As Boolean
        '
        Return outVal
        '
    End Function
    ''' <summary>
    ''' Reads tag lines until end of file, inEndTag or the closing tag of XMLTag; tags not listed
    ''' are skipped. With Option Compare Text the tag names match in any letter case. Of the rebar
    ''' data, only Desig is restored.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iRebarExtent.ReadFromXML
        Dim outVal As Boolean
        '
        While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "BarX1" : X1 = inFile.ValDouble
                Case "BarX2" : X2 = inFile.ValDouble
                Case "Desig" : Rebar.Desig = inFile.ValString
                Case "LevelID" : LevelID = inFile.ValInteger
                Case "CallX" : CallX = inFile.ValDouble
                Case "CallDx" : CallDx = inFile.ValDouble
                Case "CallDy" : CallDy = inFile.ValDouble
                Case "FlipX" : FlipX = inFile.ValBool
                Case "FlipY"
                    FlipY = inFile.ValBool
                ' Select Case takes the first match, so the field names are tested before the end
                ' tags.
                Case inEndTag
                    Exit While
                Case "/" & XMLTag
                    Exit While
            End Select
        End While
        Return outVal
        '
    End Function
    ''' <summary>
    ''' Writes the fields ReadFromXML expects, under the same tag names; an empty XMLTag is given
    ''' its default first, so this extent's XMLTag changes as a side effect.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iRebarExtent.WriteToXML

        'Write WORLD COORDINATES
        Dim outVal As Boolean
        '
        If Me.XMLTag = "" Then XMLTag = "RebarExtentSingle"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("BarX1", cApp.DblToStr(X1), inTabs + 1)
            .WriteValueLine("BarX2", cApp.DblToStr(X2), inTabs + 1)
            .WriteValueLine("LevelID", LevelID, inTabs + 1)
            .WriteValueLine("Desig", Rebar.Desig, inTabs + 1)

            .WriteValueLine("CallX", cApp.DblToStr(CallX), inTabs + 1)
            .WriteValueLine("CallDx", cApp.DblToStr(CallDx), inTabs + 1)
            .WriteValueLine("CallDy", cApp.DblToStr(CallDy), inTabs + 1)
            ' Flags are written only when True, so a missing flag reads back as whatever value the
            ' reader started with, False for a fresh structure.
            If FlipY Then .WriteValueLine("FlipY", FlipY.ToString, inTabs + 1)
            If FlipX Then .WriteValueLine("FlipX", FlipX.ToString, inTabs + 1)

            .WriteNodeEnd(XMLTag, inTabs)
        End With
        '
        Return outVal
        '
    End Function
    Public Property XMLTag As String Implements iRebarExtent.XMLTag
        Get
            Return myXMLTag
        End Get
        Set(ByVal value As String)
            myXMLTag = value
        End Set
    End Property
    ''' <summary>
    ''' Registers the bar with the object's schedule for inNos bars and keeps the mark the schedule
    ''' returns.
    ''' </summary>
    Public Function AssignBarMark(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark
        Dim Nos As Integer
        '
        Nos = inNos * 1
        Rebar.Mark = inDetObj.UpdateRebarSchedule(Rebar, Nos)
        Return Rebar.Mark

    End Function

    Public Property Tag As String Implements iRebarExtent.Tag
        Get
            Return myTag
        End Get
        Set(ByVal value As String)
            myTag = value
        End Set
    End Property

    Public Property BarMark2 As String Implements iRebarExtent.BarMark2
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Function AssignBarMark2(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark2
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' Copies the previous bar's extents, callout defaults, flips, level and designation, then
    ''' derives L = X2 - X1 and sets origin X to X1: X1 200 and X2 1700 give L 1500 at X 200. If
    ''' inPrev is not an sRebarExtentSingle the conversion throws before anything is copied, and the
    ''' catch leaves this extent unchanged.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As iRebarExtent) As FunctionResponse Implements iRebarExtent.SynchoriseWithPrevious
        '
        Dim thisBar As sRebarExtentSingle
        Try
            thisBar = CTypeDynamic(Of sRebarExtentSingle)(inPrev)
            With thisBar


                X1 = .X1
                X2 = .X2
                LevelID = .LevelID
                Rebar.Desig = .Rebar.Desig
                CallX = .CallX
                CallDx = .CallDx
                CallDy = .CallDy
                FlipY = .FlipY
                FlipX = .FlipX
                ' Computed after X1 and X2 are copied, so it uses the previous bar's values.
                Rebar.Value("L") = X2 - X1
                myOrigin.Point.X = X1

            End With
        Catch ex As Exception
        End Try

    End Function

    Public Property ParentTag() As String Implements iRebarExtent.ParentTag
        Get
            Return Me.myParentTag
        End Get
        Set(value As String)
            Me.myParentTag = value
        End Set
    End Property


End Structure

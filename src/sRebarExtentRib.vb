' Models one rib bar run as a value type behind iRebarExtent: a single sRebarShape laid along a
' local axis from X1 to X2, placed by an origin whose Z component the constructor fills with a
' rotation angle. The plan, section and elevation methods each build an sLineDotCall, a callout
' plus line or dot geometry. Plan and elevation repeat the one bar's designation, mark and
' placement code once per bar in NBars1 plus NBars2, and put the label at fraction CallX of the
' run. WriteToXML and ReadFromXML persist the run limits, designation, level, callout settings and
' flips as tagged value lines.
Option Compare Text
Imports System.Math
Imports System.String
Imports BM = SelteVo.cbarmark
''' <summary>
''' Because this is a structure, assigning it or casting it to iRebarExtent copies it, so field
''' changes made through one copy are not seen by the others.
''' </summary>
Public Structure sRebarExtentRib
    Implements iRebarExtent

    ''' <summary>
    ''' Start of the bar run along the local axis. SetDistancesX1X2 and SynchoriseWithPrevious keep
    ''' the origin X equal to it.
    ''' </summary>
    Public X1 As Double
    Public X3 As Double
    ''' <summary>
    ''' End of the bar run. The run length used for callout placement and for the shape's "L" value
    ''' is X2 - X1.
    ''' </summary>
    Public X2 As Double
    Public X4 As Double
    ''' <summary>
    ''' Fraction of the run, measured from X1, where the callout is anchored. A positive inCallX
    ''' passed to a callout method overwrites it.
    ''' </summary>
    Public CallX As Double
    Public CallDx As Double
    Public CallDy As Double
    Public Rebar As sRebarShape
    Private myIDName As String
    Private myAlive As Boolean
    Private myOrigin As sOriginPoint
    Private myFLipX As Boolean
    Private myFLipY As Boolean
    Private myLevelID As Integer
    Private myXMLTag As String
    Private myType As String
    Private myParentTag As String
    Private myTag As String
    Private myHideInExts As Boolean
    ''' <summary>
    ''' Bar counts on the two sides of the rib. Their sum sets how many entries the callout text
    ''' lists.
    ''' </summary>
    Public NBars1 As Integer
    Public NBars2 As Integer

    ''' <summary>
    ''' The third origin component stores the angle, not a height. GetCalloutInPlan later reads it
    ''' back as the rotation.
    ''' </summary>
    Public Sub New(ByVal inBS As sRebarShape, ByVal inX0 As Double, ByVal inY0 As Double, ByVal inAng As Double)
        Rebar = inBS
        myOrigin.Point.X = inX0
        myOrigin.Point.Y = inY0
        myOrigin.Point.Z = inAng
        myType = "RebarExtentRib"
    End Sub

    Public Property ExtType() As String Implements iRebarExtent.ExtType
        Get
            ' Only a default-built value leaves myType unset. The constructor sets
            ' "RebarExtentRib", and an unset string compares equal to "".
            If myType = "" Then myType = "RebarExtentRib"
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
    ''' <summary>
    ''' Total number of bars the callouts describe, for example 3 + 2 = 5.
    ''' </summary>
    Public ReadOnly Property BarsTotal() As Integer
        Get
            Return NBars1 + NBars2
        End Get
    End Property
    Public Function GetCalloutInPlan(ByVal inCallX As Double, _
                            ByVal inBarY As Double, ByVal inDy As Double, _
                            ByVal inLocation As SurfaceLocations, _
                            ByVal inLayerID As RebarStripLayerTypes) As sLineDotCall Implements iRebarExtent.GetCalloutInPlan
        Dim i As Integer
        Dim aAng As Double
        Dim vIDs As String
        Dim vCallOut As sCallOut2D
        Dim vDsgs As String
        Dim vX As Double
        Dim vPos As sLine2D
        Dim vMarks As String
        Dim vPlaceCodes As String
        Dim vPline As sPolyLines2D
        Dim rDotCall As sLineDotCall
        Dim vWorkPointX As Double
        ' Builds three parallel "|"-separated lists with one entry per bar. Every entry repeats
        ' the same single Rebar, so NBars1 = 2 and NBars2 = 1 give "|d|d|d" for designation d. A
        ' count of zero leaves the lists empty.
        For i = 1 To NBars1 + NBars2
            vDsgs &= "|" & Rebar.Desig
            ' Replaces a blank mark with a space, so each bar still adds an entry. This change is
            ' stored in this copy's Rebar.
            If Rebar.Mark = "" Then Rebar.Mark = " "
            vMarks &= "|" & Rebar.Mark
            vPlaceCodes &= "|" & Rebar.PlaceCode.ToString
        Next
        vPos = New sLine2D(0, 0, X2 - X1, 0)
        vIDs = cAppDet.GenerateRebarCall(vMarks, vDsgs, vPlaceCodes, "|")
        vCallOut = New sCallOut2D(vIDs)
        vPline = New sPolyLines2D(2)
        vWorkPointX = 0
        With Origin
            aAng = .Point.Z
        End With
        ' A positive argument overrides the stored CallX and is kept for later calls. Zero or a
        ' negative value keeps the current fraction.
        If inCallX > 0 Then CallX = inCallX
        ' Anchor position along the run. With X1 = 1000, X2 = 3000 and CallX = 0.5 it is 1000 +
        ' 2000 × 0.5 = 2000.
        vX = X1 + (X2 - X1) * CallX
        vCallOut = New sCallOut2D(vIDs, vX, 0, inDy, inDy)
        vPline.Item(1) = New sPolyLine2D(New sLine2D(X1, 0, X2, 0))
        rDotCall = New sLineDotCall(vCallOut, vPline)
        ' The geometry is built on a local horizontal axis, then rotated by the negated stored
        ' angle. It is moved to the origin only afterwards, so the rotation turns about the local
        ' zero rather than the placed position.
        rDotCall.Rotate(-aAng)
        rDotCall.Move(Origin.Point.X, Origin.Point.Y)
        Return rDotCall
    End Function


    Public Function GetCalloutInSection(ByVal inVPlane As sPlane, _
                                ByVal inVDepth As Double, _
                                ByVal inCallX As Double, _
                                ByVal inDx As Double, _
                                ByVal inDy As Double) As sLineDotCall Implements iRebarExtent.GetCalloutInSection
        Dim vCallOut As sCallOut2D
        Dim vPline As sPoints2D
        ' In section the bar shows as a single dot. Origin Z is its horizontal coordinate and
        ' origin Y its vertical one, and the dot is sized by the bar diameter.
        Dim DX As Double = myOrigin.Point.Z
        Dim DY As Double = myOrigin.Point.Y
        vCallOut = New sCallOut2D(Rebar.Desig, DX, DY, inDx, inDy)
        vPline = New sPoints2D(1)
        vPline.Item(1) = New sPoint2D(DX, DY)
        vPline.Points(1).Dia = Rebar.Dia
        Return New sLineDotCall(vCallOut, vPline)
    End Function

    ''' <summary>
    ''' The bar in elevation: its shape from X1 at level 0 (the caller moves it to bar level),
    ''' mirrored for FlipX and FlipY, called out at CallX along it with a leader rising inDy and
    ''' running inDx. A positive inCallX replaces the stored CallX.
    ''' </summary>
    Public Function GetCalloutInElevation(ByVal inCallX As Double, ByVal inDx As Double, _
                                          ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall Implements iRebarExtent.GetCalloutInElevation
        Dim i As Integer
        Dim vDsgs As String
        Dim vMarks As String
        Dim vPlaceCodes As String
        For i = 1 To NBars1 + NBars2
            vDsgs &= "|" & Rebar.Desig
            If Rebar.Mark = "" Then Rebar.Mark = " "
            vMarks &= "|" & Rebar.Mark
            vPlaceCodes &= "|" & Rebar.PlaceCode.ToString
        Next
        Dim vIDs As String = cAppDet.GenerateRebarCall(vMarks, vDsgs, vPlaceCodes, "|")
        If inCallX > 0 Then CallX = inCallX
        Dim vPline As sPolyLine2D = Rebar.GetElevationViewPline
        ' The mirroring is applied to the shape at its own zero, before it is shifted to X1, so a
        ' flip reverses the bar within its run and does not move it along the axis.
        If FlipX Then vPline.MirrorAboutX()
        If FlipY Then vPline.MirrorAboutY()
        vPline.Move(X1, 0)
        Dim vPlines As New sPolyLines2D(0)
        vPlines.Add(vPline)
        Dim vX As Double = X1 + (X2 - X1) * CallX
        Return New sLineDotCall(New sCallOut2D(vIDs, vX, 0, inDx, inDy), vPlines)
    End Function

    Public Property IDName() As String Implements iRebarExtent.IDName
        Get
            Return myIDName
        End Get
        Set(ByVal Value As String)
            myIDName = Value
        End Set
    End Property


    Public Function Duplicate() As SelteVo.iRebarExtent Implements iRebarExtent.Duplicate
        ' Casting the structure to the interface boxes a copy, so the caller gets a separate value
        ' that later changes to this instance do not affect.
        Return CType(Me, iRebarExtent)
    End Function

    Public Function LocateInGlobal() As FunctionResponse Implements iRebarExtent.LocateInGlobal

    End Function

    Public Property Origin() As sOriginPoint Implements iRebarExtent.Origin
        Get
            Return myOrigin
        End Get
        Set(ByVal Value As sOriginPoint)
            myOrigin = Value
        End Set
    End Property

    Public Sub SetRotations(ByVal inRx As Double, ByVal inRy As Double, ByVal inRz As Double) Implements iRebarExtent.SetRotations
        myOrigin.Rot.X = inRx
        myOrigin.Rot.Y = inRy
        myOrigin.Rot.Z = inRz
    End Sub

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
    ''' Shifts only the origin point. X1 and X2 stay relative to it.
    ''' </summary>
    Public Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double) Implements iRebarExtent.Move
        myOrigin.Point.Move(inDX, inDY, inDZ)
    End Sub

    Public Property LevelID() As Integer Implements iRebarExtent.LevelID
        Get
            Return myLevelID
        End Get
        Set(ByVal Value As Integer)
            myLevelID = Value
        End Set
    End Property

    Public ReadOnly Property Bounds() As SelteVo.sBounds3D Implements iRebarExtent.Bounds
        Get
            Dim vGMs As sGMPlines
            Dim rBounds As sBounds3D

            vGMs = New sGMPlines(1)
            rBounds = New sBounds3D(0)
            ' Works on a duplicate of the shape polyline, so the flips and the move below leave
            ' Rebar.Pline unchanged. The flips come before the move so mirroring happens about the
            ' shape's own axes.
            vGMs.Item(1) = Rebar.Pline.Duplicate
            If FlipX = True Then vGMs.Item(1).MirrorAboutX()
            If FlipY = True Then vGMs.Item(1).MirrorAboutY()
            vGMs.Move(myOrigin.Point.X, myOrigin.Point.Y, myOrigin.Point.Z)
            vGMs.Item(1).UpdateBounds3D(rBounds, CoordinateTypes.Model)
            Return rBounds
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
        Set(ByVal value As Double)
            Rebar.Dia = value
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

    Public Property BarPlace() As RebarPlacementCodes Implements iRebarExtent.BarPlace
        Get
            Return Rebar.PlaceCode
        End Get
        Set(ByVal Value As RebarPlacementCodes)
            Rebar.PlaceCode = Value
        End Set
    End Property

    ''' <summary>
    ''' There is no second placement code for this extent. Reads always give None and writes are
    ''' discarded.
    ''' </summary>
    Public Property BarPlace2() As RebarPlacementCodes Implements iRebarExtent.BarPlace2
        Get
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


    ''' <summary>
    ''' These SetDistances overloads place only the origin. They do not change X1 or X2.
    ''' </summary>
    Public Overloads Sub SetDistances(ByVal inX As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
    End Sub

    Public Sub SetDistancesX1X2(ByVal inX1 As Double, ByVal inX2 As Double) Implements iRebarExtent.SetDistancesX1X2
        myOrigin.Point.X = inX1
        X1 = inX1
        X2 = inX2
    End Sub

    Public Overloads Sub SetDistances(ByVal inX As Double, ByVal inY As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
        myOrigin.Point.Y = inY
    End Sub

    Public Overloads Sub SetDistances(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) Implements iRebarExtent.SetDistances
        myOrigin.Point.X = inX
        myOrigin.Point.Y = inY
        myOrigin.Point.Z = inZ
    End Sub

    ''' <summary>
    ''' Forwards to the shape's named parameters, such as the "L" length set in
    ''' SynchoriseWithPrevious.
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
    End Function

    Public Function ReadFromXML(ByRef inFile As SelteVo.cXMLFile, ByVal inEndTag As String) As Boolean Implements iRebarExtent.ReadFromXML

        ' Reads one tagged line at a time until the file ends, the caller's end tag appears, or
        ' the closing form of XMLTag appears. Tags not listed are skipped, so the order of value
        ' lines does not matter.
        While inFile.EOF = False
            inFile.ReadNextLine()
            ' Option Compare Text makes these tag matches case-insensitive.
            Select Case inFile.TagText
                Case "IDName" : Me.IDName = inFile.ValString
                Case "BarX1" : X1 = inFile.ValDouble
                Case "BarX2" : X2 = inFile.ValDouble
                Case "Desig" : Rebar.Desig = inFile.ValString
                Case "LevelID" : LevelID = inFile.ValInteger
                Case "CallX" : CallX = inFile.ValDouble
                Case "CallDx" : CallDx = inFile.ValDouble
                Case "CallDy" : CallDy = inFile.ValDouble
                Case "FlipX" : Me.FlipX = inFile.ValBool
                Case "FlipY" : Me.FlipY = inFile.ValBool

                Case inEndTag : Exit While
                Case "/" & XMLTag : Exit While
            End Select
        End While

    End Function

    Public Function WriteToXML(ByRef inFile As SelteVo.cXMLFile, ByVal inTabs As Integer) As Boolean Implements iRebarExtent.WriteToXML
        ' A value with no tag set is written under "RebarExtentSingle", and the tag is kept for
        ' later writes.
        If XMLTag = "" Then XMLTag = "RebarExtentSingle"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("BarX1", cApp.DblToStr(X1), inTabs + 1)
            .WriteValueLine("BarX2", cApp.DblToStr(X2), inTabs + 1)
            .WriteValueLine("LevelID", LevelID, inTabs + 1)
            .WriteValueLine("Desig", Me.Rebar.Desig, inTabs + 1)
            .WriteValueLine("CallX", cApp.DblToStr(CallX), inTabs + 1)
            .WriteValueLine("CallDx", cApp.DblToStr(CallDx), inTabs + 1)
            .WriteValueLine("CallDy", cApp.DblToStr(CallDy), inTabs + 1)
            ' The flips are written only when set. A read that finds neither tag leaves both flags
            ' at their current values, which are False on a fresh value.
            If FlipY = True Then .WriteValueLine("FlipY", FlipY.ToString, inTabs + 1)
            If FlipX = True Then .WriteValueLine("FlipX", FlipX.ToString, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return Nothing
    End Function

    Public Property XMLTag() As String Implements iRebarExtent.XMLTag
        Get
            Return myXMLTag
        End Get
        Set(ByVal Value As String)
            myXMLTag = Value
        End Set
    End Property

    ''' <summary>
    ''' Registers this bar with the detailed object's schedule for the given count, then stores and
    ''' returns the mark that the schedule hands back.
    ''' </summary>
    Public Function AssignBarMark(ByVal inDetObj As cDetailedObject, _
                                    ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark

        Dim aStripNos As Integer
        aStripNos = inNos * 1
        Rebar.Mark = inDetObj.UpdateRebarSchedule(Rebar, aStripNos)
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

    Public Property BarMark2() As String Implements iRebarExtent.BarMark2
        Get
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Function AssignBarMark2(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark2
    End Function

    ''' <summary>
    ''' Copies run limits, level, designation, callout settings and flips from the previous extent.
    ''' That extent is converted to sRebarExtentSingle, so its value must be one.
    ''' </summary>
    Public Function SynchoriseWithPrevious(ByVal inPrev As SelteVo.iRebarExtent) As FunctionResponse Implements iRebarExtent.SynchoriseWithPrevious
        Dim vExtSingle As sRebarExtentSingle
        Try

            vExtSingle = inPrev
            X1 = vExtSingle.X1
            X2 = vExtSingle.X2
            LevelID = vExtSingle.LevelID
            Me.Rebar.Desig = vExtSingle.Rebar.Desig
            CallX = vExtSingle.CallX
            CallDx = vExtSingle.CallDx
            CallDy = vExtSingle.CallDy
            FlipY = vExtSingle.FlipY
            FlipX = vExtSingle.FlipX
            ' Sets the shape's "L" parameter to the run length, for example 2500 - 500 = 2000. It
            ' then realigns the origin X with X1, as SetDistancesX1X2 does.
            Rebar("L") = X2 - X1
            myOrigin.Point.X = X1

        Catch ex As Exception

        End Try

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

' Describes one reinforcing bar and builds its shape. The Make builders lay out 2D points, and
' MakePline stores them as Pline with a cut length equal to the polyline length. The builders then
' record the shape and end codes and a list of named dimensions, which ParamVal and the default
' Value property read and which can rebuild the bar. Straight, joggled and curtailed bars take
' their bend radius and lip from the design code and their dimension lines from the active
' detailing standard. The views copy Pline into 2D polylines, GetCodeBasedShapeID and
' GetCodeBasedDims turn the shape into a schedule ID and dimensions, and ReadFromXML and
' WriteToXML load and save the fields and parameters. Option Compare Text makes every string = and
' Select Case below ignore case, including ParamVal's ID lookup, the XML tag match and CompareTo's
' Desig test.
Option Compare Text
Imports CSIDL.cUserMsg
Imports CSINAControls.cUserMsg

Public Structure sRebarShape
    Implements iGraphicEntity2D
    Implements IComparable

    Public IDName As String
    ''' <summary>
    ''' Set True by ReadFromXML only when it reaches the closing tag; the builders set Pline.Alive,
    ''' not this field.
    ''' </summary>
    Public Alive As Boolean
    Public Desig As String
    Public Dia As Double
    Public Mark As String
    ''' <summary>
    ''' Passed to the design code with the diameter whenever a bend lip is looked up, so changing it
    ''' changes the lips of bars built afterwards; New sets it to Any.
    ''' </summary>
    Public UsedFor As RebarUsageTypes
    ''' <summary>
    ''' Set by each public builder except MakeLRoundLippedXY, and read by the ParamVal setters to
    ''' choose which builder reruns when a parameter is written.
    ''' </summary>
    Public ShapeCode As RebarShapeCodes
    ''' <summary>
    ''' MakeStraight and the tie builders set both end codes; GetCodeBasedShapeID and
    ''' GetCodeBasedDims read them as a pair, and CompareTo accepts them in either order.
    ''' </summary>
    Public StartCode As RebarEndCodes
    Public EndCode As RebarEndCodes
    Public PlaceCode As RebarPlacementCodes
    ''' <summary>
    ''' Text form ID=value of the first parameter only; WriteToXML writes the parameter line only
    ''' when this is non-empty.
    ''' </summary>
    Public Params As String
    ''' <summary>
    ''' The bar's geometry in model coordinates with 1-based points; MakePline replaces it, while
    ''' the two lipped XY builders overwrite its point array in place.
    ''' </summary>
    Public Pline As sGMPline
    ''' <summary>
    ''' Node name used by WriteToXML, which sets it to RebarShape when it is empty.
    ''' </summary>
    Public XMLTag As String
    Public DispTag As String
    Public LevelZ As Double
    Public FlipX As Boolean
    Public FlipY As Boolean

    ''' <summary>
    ''' Parameter values, 1-based and kept in step with myDimID; slot 0 is never filled, so
    ''' GetUpperBound(0) is the parameter count.
    ''' </summary>
    Private myDims() As Double
    Private myDimID() As String
    ''' <summary>
    ''' Set to the polyline length by every builder, and replaced by the code formula when
    ''' GetCodeBasedDims runs under BS 8666. CutLength returns whatever was stored last.
    ''' </summary>
    Private myCutLength As Double
    ''' <summary>
    ''' Dimension lines of the current shape: MakePline empties the list and only the straight-bar
    ''' builders add lines after it; GetElevationView can show them.
    ''' </summary>
    Private myDLs As sDimLines2D
    Private myTag As String
    ''' <summary>
    ''' Only designation, diameter and usage are set; Pline and the parameter arrays stay empty
    ''' until a builder runs, so ParamCount and CutLength both start at 0.
    ''' </summary>
    Public Sub New(ByVal inDesig As String, ByVal inDia As Double)
        Desig = inDesig
        Dia = inDia
        UsedFor = RebarUsageTypes.Any
    End Sub
    ''' <summary>
    ''' Builds a drawable view from the current Pline. The double line here uses a fixed offset of
    ''' 1, unlike GetElevationViewDoubleLine, which offsets by Dia. The dimension lines are whatever
    ''' myDLs holds, tagged with the BeamDim display tag before they are added.
    ''' </summary>
    Public Function GetElevationView(ByVal inShowDims As Boolean, _
                                     ByVal inShowDouble As Boolean) As sView2D
        Dim aView As New sView2D("Rebar")
        Dim aPline As sPolyLine2D = GetElevationViewPline()
        If inShowDouble Then
            Dim offset As Double = 1
            aPline = aPline.GetDoubleOffsetPLine(offset)
        End If
        If inShowDims Then
            myDLs.AssignDispTag(RCDetViewItems.BeamDim.ToString)
            aView.DimLines.Add(myDLs)
        End If
        Dim drawProps As New sDrawProperties(Drawing.Color.Black, 1)
        aPline.DrawProperties = drawProps
        aView.Plines.Add(aPline)
        aView.Caption.Visible = False
        Return aView
    End Function
    ''' <summary>
    ''' The same view as above, without dimension lines or a double line.
    ''' </summary>
    Public Function GetElevationView() As sView2D
        Dim aView As New sView2D("Rebar")
        Dim aPline As sPolyLine2D = GetElevationViewPline()
        Dim drawProps As New sDrawProperties(Drawing.Color.Black, 1)
        aPline.DrawProperties = drawProps
        aView.Plines.Add(aPline)
        aView.Caption.Visible = False
        Return aView
    End Function
    ''' <summary>
    ''' Copies each model point of Pline into a 2D point and keeps the model Z in W, so the Z value
    ''' travels with the projected point; points run 1 to n.
    ''' </summary>
    Public Function GetElevationViewPline() As sPolyLine2D
        Dim n As Integer = Pline.Points.Count
        Dim retPline As New sPolyLine2D(n)
        For i As Integer = 1 To n
            retPline.Points(i) = New sPoint2D(Pline.Points(i).Model)
            retPline.Points.Points(i).W = Pline.Points(i).Model.Z
        Next
        Return retPline
    End Function
    ''' <summary>
    ''' Duplicate and intermediate points are removed before offsetting, so the double line is built
    ''' on the reduced point list, with a width of one bar diameter.
    ''' </summary>
    Public Function GetElevationViewDoubleLine() As sPolyLine2D
        Dim retPline As sPolyLine2D = GetElevationViewPline()
        retPline.Points.RemoveDuplicates()
        retPline.RemoveIntermediatePoints()
        Return retPline.GetDoubleOffsetPLine(Dia)
    End Function
    ''' <summary>
    ''' Applies flip, rotation and shift in that order and skips any step that is None or zero.
    ''' Because the shift comes last, it is not rotated: a rotation of 90 with a shift of (100, 0)
    ''' moves the rotated bar 100 along X.
    ''' </summary>
    Public Function GetElevationViewPline(ByVal inFlip As FlipAxisTypes, _
                                          ByVal inAng As Double, _
                                          ByVal inDx As Double, _
                                          ByVal inDy As Double, Optional ByVal inDispTag As String = "") As sPolyLine2D
        ' This local Pline hides the field of the same name, so none of these transformations
        ' touch the bar's own geometry.
        Dim Pline As sPolyLine2D = GetElevationViewPline()
        If inFlip <> FlipAxisTypes.None Then
            Pline.FlipAboutAxis(inFlip)
        End If
        If inAng <> 0 Then
            Pline.Rotate(inAng)
        End If
        If inDx <> 0 Or inDy <> 0 Then
            Pline.Move(inDx, inDy)
        End If
        Pline.DisplayTag = inDispTag
        Return Pline
    End Function
    ''' <summary>
    ''' Like GetElevationViewPline, except that the model Z is not carried into W.
    ''' </summary>
    Public Function GetPlanView() As sPolyLine2D
        Dim n As Integer = Pline.Points.Count
        Dim retPline As New sPolyLine2D(n)
        For i As Integer = 1 To n
            retPline.Points(i) = New sPoint2D(Pline.Points(i).Model)
        Next
        Return retPline
    End Function

    ''' <summary>
    ''' Counts from the upper bound because slot 0 is unused: a bar whose list was made with one ID
    ''' returns 1, and a bar with two IDs returns 2.
    ''' </summary>
    Public Function ParamCount() As Integer
        If myDims Is Nothing Then
            Return 0
        Else
            Return myDims.GetUpperBound(0)
        End If
    End Function
    ''' <summary>
    ''' Looks the ID up in myDimID without regard to case; an unknown ID or an empty list returns 0.
    ''' </summary>
    Public Property ParamVal(ByVal inID As String) As Double
        Get
            Dim i As Integer
            If myDims IsNot Nothing Then
                For i = 1 To myDims.GetUpperBound(0)
                    If inID = myDimID(i) Then
                        Return myDims(i)
                    End If
                Next
            End If
        End Get

        Set(ByVal value As Double)
            ' Any matching ID rebuilds the whole bar, taking value as its length, through the
            ' builder for its shape code. Shapes other than Straight and the two joggles are left
            ' unchanged, and the rebuilt bar gets a fresh parameter list with one entry.
            If myDims IsNot Nothing Then
                For i As Integer = 1 To myDims.GetUpperBound(0)
                    If inID = myDimID(i) Then
                        Select Case ShapeCode
                            Case RebarShapeCodes.Straight
                                MakeStraight(StartCode, EndCode, value)
                            Case RebarShapeCodes.JoggleSingle
                                MakeJoggleRightStd(value)
                            Case RebarShapeCodes.JoggleDouble
                                MakeJoggleDoubleStd(value)
                        End Select
                    End If
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads by 1-based position; a position past the last parameter returns 0.
    ''' </summary>
    Public Property ParamVal(ByVal inID As Integer) As Double
        Get
            If myDims IsNot Nothing Then
                If inID <= myDims.GetUpperBound(0) Then
                    Return myDims(inID)
                End If
            End If
        End Get

        Set(ByVal value As Double)
            If myDims IsNot Nothing Then
                If inID <= myDims.GetUpperBound(0) Then
                    ' Only position 1 rebuilds the bar, taking value as the length as the string
                    ' overload does; positions 2 and 3 change nothing.
                    Select Case inID
                        Case 1
                            Select Case ShapeCode
                                Case RebarShapeCodes.Straight
                                    MakeStraight(StartCode, EndCode, value)
                                Case RebarShapeCodes.JoggleSingle
                                    MakeJoggleRightStd(value)
                                Case RebarShapeCodes.JoggleDouble
                                    MakeJoggleDoubleStd(value)
                            End Select
                        Case 2

                        Case 3

                    End Select
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The parameter of that ID, as ParamVal: shape("L") reads the length, and setting it rebuilds
    ''' the bar to that length.
    ''' </summary>
    Default Public Property Value(ByVal inID As String) As Double
        Get
            Return ParamVal(inID)
        End Get
        Set(ByVal inVal As Double)
            ParamVal(inID) = inVal
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes exactly as the default Value property does, by parameter ID.
    ''' </summary>
    Public Property PropAsDbl(ByVal inID As String) As Double
        Get
            Return ParamVal(inID)
        End Get
        Set(ByVal inVal As Double)
            ParamVal(inID) = inVal
        End Set
    End Property
    Public Function CutLength() As Double
        Return myCutLength
    End Function
    ''' <summary>
    ''' Maps shape and end codes to a two-character shape ID for the given standard. Any other
    ''' standard, and any combination not listed, returns "00". The two standards differ only here:
    ''' a straight bar with one 180 and one 90 end gives "22" under BS 8666 and "15" under ACI 315,
    ''' two 90 ends give "21" and "12", and 135-degree ties give "51" against "52" and "63" against
    ''' "62".
    ''' </summary>
    Public Function GetCodeBasedShapeID(ByVal inCode As DetStandards) As String
        Dim retStr As String = "00"
        Select Case inCode
            Case DetStandards.BS_8666_05
                Select Case ShapeCode
                    Case RebarShapeCodes.Circle
                        retStr = "75"
                    Case RebarShapeCodes.Diamond
                        retStr = "51"
                    Case RebarShapeCodes.JoggleDouble
                        retStr = "46"
                    Case RebarShapeCodes.JoggleSingle
                        retStr = "26"
                    Case RebarShapeCodes.Spiral
                        retStr = "77"
                    Case RebarShapeCodes.UEqual
                        retStr = "21"
                    Case RebarShapeCodes.UunEqqual
                        retStr = "21"
                    Case RebarShapeCodes.Straight
                        retStr = "00"
                        ' The end pair is read in either order, so Bend90 at the start and none at
                        ' the end gives the same ID as the reverse. Pairs not listed, such as two
                        ' 180 ends or any 45 or 135 end, keep "00".
                        Select Case StartCode
                            Case RebarEndCodes.Bend180
                                Select Case EndCode
                                    Case RebarEndCodes.Bend90
                                        retStr = "22"
                                    Case RebarEndCodes.None, _
                                         RebarEndCodes.Cut, _
                                         RebarEndCodes.Curtail, _
                                         RebarEndCodes.Joggle
                                        retStr = "13"
                                End Select
                            Case RebarEndCodes.Bend90
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        retStr = "22"
                                    Case RebarEndCodes.Bend90
                                        retStr = "21"
                                    Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                        retStr = "11"
                                End Select
                            Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        retStr = "13"
                                    Case RebarEndCodes.Bend90
                                        retStr = "11"
                                    Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                        retStr = "00"
                                End Select
                        End Select
                    Case RebarShapeCodes.Rectangular
                        ' Only Bend135 and Bend90 starts are recognised, and the tie builders set
                        ' one of these; any other start code stays "00".
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                retStr = "51"
                            Case RebarEndCodes.Bend90
                                retStr = "51"
                        End Select
                    Case RebarShapeCodes.RectangularLapped
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                retStr = "63"
                            Case RebarEndCodes.Bend90
                                retStr = "63"
                        End Select
                End Select
            Case DetStandards.ACI_315_05
                Select Case ShapeCode
                    Case RebarShapeCodes.Circle
                        retStr = "75"
                    Case RebarShapeCodes.Diamond
                        retStr = "51"
                    Case RebarShapeCodes.JoggleDouble
                        retStr = "46"
                    Case RebarShapeCodes.JoggleSingle
                        retStr = "26"
                    Case RebarShapeCodes.Spiral
                        retStr = "77"
                    Case RebarShapeCodes.UEqual
                        retStr = "21"
                    Case RebarShapeCodes.UunEqqual
                        retStr = "21"
                    Case RebarShapeCodes.Straight
                        retStr = "00"
                        Select Case StartCode
                            Case RebarEndCodes.Bend180
                                Select Case EndCode
                                    Case RebarEndCodes.Bend90
                                        retStr = "15"
                                    Case RebarEndCodes.None, _
                                        RebarEndCodes.Cut, _
                                        RebarEndCodes.Curtail, _
                                        RebarEndCodes.Joggle
                                        retStr = "13"
                                End Select
                            Case RebarEndCodes.Bend90
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        retStr = "15"
                                    Case RebarEndCodes.Bend90
                                        retStr = "12"
                                    Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                        retStr = "11"
                                End Select
                            Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        retStr = "13"
                                    Case RebarEndCodes.Bend90
                                        retStr = "11"
                                    Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                        retStr = "00"
                                End Select
                        End Select
                    Case RebarShapeCodes.Rectangular
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                retStr = "52"
                            Case RebarEndCodes.Bend90
                                retStr = "51"
                        End Select
                    Case RebarShapeCodes.RectangularLapped
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                retStr = "62"
                            Case RebarEndCodes.Bend90
                                retStr = "63"
                        End Select
                End Select
        End Select
        Return retStr
    End Function
    ''' <summary>
    ''' Returns an array with six slots: slots 1 to 5 hold the schedule dimensions, slot 0 is unused
    ''' and any slot not set stays 0. Under BS 8666 the dimensions come from the diameter and the
    ''' design code's bend radius and lip. Under ACI 315 the stored parameters are copied in order.
    ''' Any other standard returns all zeros.
    ''' </summary>
    Public Function GetCodeBasedDims(ByVal inCode As DetStandards) As Double()
        Dim dims(5) As Double
        Dim b1 As Double = Dia
        Select Case inCode
            Case DetStandards.BS_8666_05
                Dim code As String
                ' h is the bend radius less half a diameter, and L is the lip plus h plus one
                ' diameter. Both ends are computed even when an end has no bend; the lookup then
                ' uses angle 0 and the straight-bar formulas ignore that end. Assuming radius 24
                ' and lip 60 for Dia 12, h2 = 18 and L2 = 90.
                Dim h2 As Double = GetBendRad(StartCode) - b1 * 0.5
                Dim h3 As Double = GetBendRad(EndCode) - b1 * 0.5
                Dim L2 As Double = GetBendLip(StartCode) + (h2 + b1)
                Dim L3 As Double = GetBendLip(EndCode) + (h3 + b1)
                Select Case ShapeCode
                    Case RebarShapeCodes.Circle
                        code = "75"
                    Case RebarShapeCodes.Diamond
                        code = "51"
                    Case RebarShapeCodes.JoggleDouble
                        code = "46"
                    Case RebarShapeCodes.JoggleSingle
                        code = "26"
                    Case RebarShapeCodes.Spiral
                        code = "77"
                    Case RebarShapeCodes.UEqual
                        code = "21"
                    Case RebarShapeCodes.UunEqqual
                        code = "21"
                    Case RebarShapeCodes.Straight
                        ' The first parameter of a straight bar is its length L.
                        Dim L1 As Double = ParamVal(1)
                        dims(1) = L1
                        code = "00"
                        ' The plain ends (None, Cut, Curtail, Joggle) pair with a hooked end as in
                        ' GetCodeBasedShapeID: a 180 hook gives "13", a 90 bend "11" (the L-bar: A
                        ' the leg, B the length). Ends of 45 or 135 get no dims beyond A = L1.
                        Select Case StartCode
                            Case RebarEndCodes.Bend180
                                Select Case EndCode
                                    Case RebarEndCodes.Bend90
                                        code = "22"
                                    Case RebarEndCodes.None, _
                                         RebarEndCodes.Cut, _
                                         RebarEndCodes.Curtail, _
                                         RebarEndCodes.Joggle
                                        code = "13"
                                        ' For a 180 hook at the start, dims(2) is the hook's
                                        ' outside width, 2h + Dia. With Dia 12, radius 24 and lip
                                        ' 48: dims(2) = 48 and L2 = 78, and L1 = 1000 gives a cut
                                        ' length of 1000 + 27.36 + 78 - 19.2 = 1086.16.
                                        dims(1) = L1
                                        dims(2) = 2 * h2 + b1
                                        dims(3) = L2
                                        myCutLength = dims(1) + 0.57 * dims(2) + dims(3) - 1.6 * b1
                                End Select
                            Case RebarEndCodes.Bend90
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        code = "22"
                                    Case RebarEndCodes.Bend90
                                        code = "21"
                                        ' For two 90 ends, the legs L2 and L3 sit either side of
                                        ' L1. With Dia 12, radius 24 and lip 60 on both ends, each
                                        ' leg is 90, and L1 = 1000 gives 90 + 1000 + 90 - 18 - 24
                                        ' = 1138.
                                        dims(1) = L2
                                        dims(2) = L1
                                        dims(3) = L3
                                        myCutLength = dims(1) + dims(2) + dims(3) - h2 - 2 * b1
                                    Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                        code = "11"
                                        ' For one 90 end, the leg comes first. With Dia 12, radius
                                        ' 24 and lip 60: L2 = 90, and L1 = 1000 gives 90 + 1000 -
                                        ' 9 - 12 = 1069.
                                        dims(1) = L2
                                        dims(2) = L1
                                        myCutLength = dims(1) + dims(2) - 0.5 * h2 - b1
                                End Select
                            Case RebarEndCodes.None, RebarEndCodes.Cut, RebarEndCodes.Curtail, RebarEndCodes.Joggle
                                Select Case EndCode
                                    Case RebarEndCodes.Bend180
                                        code = "13"
                                        ' Mirror of the start-hook case, using the end's h3 and
                                        ' L3.
                                        dims(1) = L1
                                        dims(2) = 2 * h3 + b1
                                        dims(3) = L3
                                        myCutLength = dims(1) + 0.57 * dims(2) + dims(3) - 1.6 * b1
                                    Case RebarEndCodes.Bend90
                                        code = "11"
                                        ' A 90 bend at the end also puts its leg L3 first, so slot
                                        ' 1 is always the leg, whichever end carries it.
                                        dims(1) = L3
                                        dims(2) = L1
                                        myCutLength = dims(1) + dims(2) - 0.5 * h3 - b1
                                    Case Else
                                        code = "00"
                                End Select
                        End Select
                    ' Slots 1 and 2 are the second and first parameters, so for a tie built with B
                    ' then H, slot 1 is H and slot 2 is B. Slots 3 and 4 are the hook legs from
                    ' the start and end codes, and the cut length stays at the polyline length.
                    Case RebarShapeCodes.Rectangular
                        dims(1) = ParamVal(2)
                        dims(2) = ParamVal(1)
                        dims(3) = L2
                        dims(4) = L3
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                code = "51"
                            Case RebarEndCodes.Bend90
                                code = "51"

                        End Select
                    Case RebarShapeCodes.RectangularLapped
                        dims(1) = ParamVal(2)
                        dims(2) = ParamVal(1)
                        dims(3) = L2
                        dims(4) = L3
                        Select Case StartCode
                            Case RebarEndCodes.Bend135
                                code = "63"
                            Case RebarEndCodes.Bend90
                                code = "63"
                        End Select
                End Select
            ' Copies the stored parameters in order into slot 1 onward with no formula, and leaves
            ' the cut length unchanged.
            Case DetStandards.ACI_315_05
                For i As Integer = 1 To ParamCount()
                    dims(i) = ParamVal(i)
                Next
        End Select
        Return dims
    End Function
    ''' <summary>
    ''' Chooses a builder from the end pair. Two bent ends go to MakeStdBendDouble and a bent start
    ''' alone to MakeStdBendDoubleLeft. A bent end alone goes to MakeStdBenddoubleRight, which takes
    ''' the bent end first. A curtailed start with a curtailed or plain end goes to
    ''' MakeStdCurtailDouble, and two plain ends give a bare line.
    ''' </summary>
    Public Sub MakeStraight(ByVal inEnd1 As RebarEndCodes, _
                            ByVal inEnd2 As RebarEndCodes, _
                            ByVal inL As Double)
        Select Case inEnd1
            Case RebarEndCodes.Bend90, _
                RebarEndCodes.Bend135, _
                RebarEndCodes.Bend180
                Select Case inEnd2
                    Case RebarEndCodes.Bend90, _
                        RebarEndCodes.Bend135, _
                        RebarEndCodes.Bend180
                        MakeStdBendDouble(inL, inEnd1, inEnd2)
                    Case Else
                        MakeStdBendDoubleLeft(inL, inEnd1, inEnd2)
                End Select

            Case RebarEndCodes.Curtail
                Select Case inEnd2
                    Case RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend180, _
                        RebarEndCodes.Joggle
                        MakeStdBenddoubleRight(inL, inEnd2, inEnd1)
                    Case RebarEndCodes.Curtail
                        MakeStdCurtailDouble(inL)
                    ' A plain end after a curtailed start is drawn curtailed as well.
                    Case RebarEndCodes.None, RebarEndCodes.Cut
                        MakeStdCurtailDouble(inL)
                End Select

            Case RebarEndCodes.None, RebarEndCodes.Cut
                Select Case inEnd2
                    Case RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend180
                        MakeStdBenddoubleRight(inL, inEnd2, inEnd1)
                    Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
                        MakeStdBendDoubleLeft(inL, inEnd1, inEnd2)
                    Case RebarEndCodes.None, RebarEndCodes.Cut
                        MakeStraight(inL)
                End Select

            Case RebarEndCodes.Joggle
                Select Case inEnd2
                    Case RebarEndCodes.Bend90, RebarEndCodes.Bend135, RebarEndCodes.Bend180
                        MakeStdBenddoubleRight(inL, inEnd2, inEnd1)
                    Case RebarEndCodes.Curtail, RebarEndCodes.Joggle
                        MakeStdBendDoubleLeft(inL, inEnd1, inEnd2)
                    Case RebarEndCodes.None, RebarEndCodes.Cut
                        MakeStdBendDoubleLeft(inL, inEnd1, inEnd2)
                End Select

        End Select
        ' These assignments run after the builder, so they describe the bar as requested. A
        ' builder may raise its own copy of inL to a minimum, but the stored L is the length
        ' passed in: with Dia 12, a curtailed pair asked for at 200 is drawn 288 long while L
        ' stays 200.
        ShapeCode = RebarShapeCodes.Straight
        StartCode = inEnd1
        EndCode = inEnd2
        MakeParamList("L", inL)
    End Sub
    ''' <summary>
    ''' Draws a bar bent at its left end with a curtailed, joggled or plain right end. Every
    ''' right-end option finishes at x = inL - r, so the far end lands in the same place whatever
    ''' its type. The length is raised to at least r + 12 Dia, which is r plus the curtail lip
    ''' width.
    ''' </summary>
    Private Sub MakeStdBendDoubleLeft(ByVal inL As Double, _
                                      ByVal inBendType As RebarEndCodes, _
                                      ByVal inBendRight As RebarEndCodes)
        Dim l2 As Double
        Dim curtailLipx As Double
        Dim curtailLipy As Double
        Dim myPts As New sPoints2D
        l2 = GetBendLip(inBendType)
        Dim r As Double = GetBendRad(inBendType)
        curtailLipx = GetCurtailLipX()
        curtailLipy = GetCurtailLipY()
        Dim w As Double = r + curtailLipx
        If inL < w Then inL = w
        Select Case inBendType
            ' A 135 bend is drawn with the 90-degree shape, although its lip and radius are looked
            ' up at 135 degrees.
            Case RebarEndCodes.Bend135
                myPts.Add(Bend90Left(l2, r))
            Case RebarEndCodes.Bend180
                myPts.Add(Bend180Left(l2, r))
            Case RebarEndCodes.Bend90
                myPts.Add(Bend90Left(l2, r))
            ' A joggled left end replaces r with the joggle's width, 2 × 12 Dia + 2 × 2, so the
            ' right end is pulled in by that amount; with Dia 12 the width is 292.
            Case RebarEndCodes.Joggle
                myPts.Add(JoggleLeft(0, 0, curtailLipx * 2, curtailLipy * 2, curtailLipy))
                r = curtailLipx * 2 + curtailLipy * 2
            Case RebarEndCodes.Cut
                Dim p As New sPoint2D(0, 0)
                myPts.Add(p)
        End Select
        Select Case inBendRight
            Case RebarEndCodes.Curtail
                myPts.Add(CurtailLipRight(inL - curtailLipx - r, 0, curtailLipx, curtailLipy))
            Case RebarEndCodes.Joggle
                ' The right joggle uses twice the lip width as its level run and half the lip
                ' height as its rise; with Dia 12 that gives a level run of 288, a rise of 1 and a
                ' slope run of 2.
                curtailLipx *= 2
                curtailLipy *= 0.5
                myPts.Add(JoggleRight(inL - curtailLipx - r - curtailLipy * 2, 0, curtailLipy * 2, curtailLipx, curtailLipy))
            Case RebarEndCodes.None, RebarEndCodes.Cut
                Dim p As New sPoint2D(inL - r, 0)
                myPts.Add(p)
        End Select
        MakePline(myPts)

    End Sub
    ''' <summary>
    ''' Draws a bar bent at its right end. A curtailed or joggled left end is built from x = 0
    ''' leftwards, and a plain left end is a line to inL - r. The bend is then shifted to x = inL -
    ''' r - curtailLipx; a plain left end sets curtailLipx to zero so that the bend meets the end of
    ''' the line at inL - r.
    ''' </summary>
    Private Sub MakeStdBenddoubleRight(ByVal inL As Double, _
                                       ByVal inBendType As RebarEndCodes, _
                                       ByVal inBendLeft As RebarEndCodes)
        Dim bdLip As Double
        bdLip = GetBendLip(inBendType)
        Dim curtailLipx As Double
        Dim curtailLipy As Double
        Dim bendPts As New sPoints2D
        Dim r As Double = GetBendRad(inBendType)
        curtailLipx = GetCurtailLipX()
        curtailLipy = GetCurtailLipY()
        Dim PtsBendRight As sPoints2D
        Dim w As Double = r + curtailLipx
        If inL < w Then inL = w
        Select Case inBendLeft
            Case RebarEndCodes.Curtail
                bendPts.Add(CurtailLipLeft(0, 0, curtailLipx, curtailLipy))
            Case RebarEndCodes.Joggle
                bendPts.Add(JoggleLeft(0, 0, curtailLipx * 2, curtailLipy * 2, curtailLipy))
            Case RebarEndCodes.None, RebarEndCodes.Cut
                bendPts.Add(Line(inL - r))
                curtailLipx = 0
        End Select
        Select Case inBendType
            Case RebarEndCodes.Bend135
                PtsBendRight = Bend90Right(bdLip, r)
            Case RebarEndCodes.Bend180
                PtsBendRight = Bend180Right(bdLip, r)
            Case RebarEndCodes.Bend90
                PtsBendRight = Bend90Right(bdLip, r)
            Case RebarEndCodes.Joggle
                bendPts.Add(JoggleRight(inL - curtailLipx - r - curtailLipy * 2, 0, curtailLipy * 2, curtailLipx, curtailLipy))
        End Select
        PtsBendRight.Move(inL - r - curtailLipx, 0)
        bendPts.Add(PtsBendRight)
        MakePline(bendPts)
        ' Dimension lines are added only after MakePline, which empties myDLs; lines added before
        ' that call would be lost. Each line sits 4 units off the bar: below it for the length,
        ' and to the right of the end for the hook's height.
        Dim margin As Double = 4
        Select Case inBendType
            Case RebarEndCodes.Bend135
            Case RebarEndCodes.Bend180
                Select Case cAppDet.DetActivation.DetStandards
                    Case DetStandards.ACI_315_05
                        Dim dl As New sDimLine2D("A", 0, -margin, inL, -margin)
                        myDLs.Add(dl)
                    Case DetStandards.BS_8666_05
                        myDLs.Add(New sDimLine2D("A", 0, -margin, inL, -margin))
                        ' Under BS 8666, B spans the hook height 2r, and (C) runs across the top
                        ' from the start of the lip at inL - r - bdLip to inL.
                        myDLs.Add(New sDimLine2D("B", inL + margin, 0, inL + margin, 2 * r))
                        myDLs.Add(New sDimLine2D("(C)", inL - r - bdLip, 2 * r + margin, inL, 2 * r + margin))
                    Case DetStandards.Indian
                    Case Else
                End Select
            Case RebarEndCodes.Bend90
                Select Case cAppDet.DetActivation.DetStandards
                    Case DetStandards.ACI_315_05
                        Dim dl As New sDimLine2D("A", 0, -margin, inL, -margin)
                        myDLs.Add(dl)
                    Case DetStandards.BS_8666_05
                        Dim dl As New sDimLine2D("B", 0, -margin, inL, -margin)
                        myDLs.Add(dl)
                        ' (A) is the leg height, lip plus radius.
                        Dim dlb As New sDimLine2D("(A)", inL + margin, 0, inL + margin, bdLip + r)
                        myDLs.Add(dlb)
                    Case DetStandards.Indian
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Draws a bar bent at both ends, each bend taking the lip and radius of its own end code. The
    ''' length is raised to at least two lips plus two radii of the left bend: with lip 60 and
    ''' radius 24, the minimum is 168.
    ''' </summary>
    Private Sub MakeStdBendDouble(ByVal inL As Double, _
                                  ByVal inLBendType As RebarEndCodes, _
                                  ByVal inRBendType As RebarEndCodes)
        Dim bdLip As Double
        bdLip = GetBendLip(inLBendType)
        Dim myPtsLhs As New sPoints2D
        Dim myPtsRhs As sPoints2D
        Dim r As Double = GetBendRad(inLBendType)
        Dim curtailLipX As Double = 2 * bdLip + 2 * r
        If inL < curtailLipX Then inL = curtailLipX
        Select Case inLBendType
            Case RebarEndCodes.Bend90
                myPtsLhs.Add(Bend90Left(bdLip, r))
            Case RebarEndCodes.Bend135
                myPtsLhs.Add(Bend90Left(bdLip, r))
            Case RebarEndCodes.Bend180
                myPtsLhs.Add(Bend180Left(bdLip, r))
        End Select
        ' From here on, bdLip and r hold the right end's values, which set the right bend's offset
        ' inL - 2r and are used by the dimension lines below.
        bdLip = GetBendLip(inRBendType)
        r = GetBendRad(inRBendType)
        Select Case inRBendType
            Case RebarEndCodes.Bend90
                myPtsRhs = Bend90Right(bdLip, r)
            Case RebarEndCodes.Bend135
                myPtsRhs = Bend90Right(bdLip, r)
            Case RebarEndCodes.Bend180
                myPtsRhs = Bend180Right(bdLip, r)
        End Select
        myPtsRhs.Move(inL - 2 * r, 0)
        myPtsLhs.Add(myPtsRhs)
        MakePline(myPtsLhs)
        Dim margin As Double = 4
        ' Only pairs of equal bends get dimensions: two 90 ends, and two 180 ends under ACI 315.
        ' In these cases the right-end lip and radius used below equal the left ones.
        Select Case inLBendType
            Case RebarEndCodes.Bend90
                Select Case inRBendType
                    Case RebarEndCodes.Bend90
                        Select Case cAppDet.DetActivation.DetStandards
                            Case DetStandards.ACI_315_05
                                myDLs.Add(New sDimLine2D("A", 0, -margin, inL, -margin))
                            Case DetStandards.BS_8666_05
                                myDLs.Add(New sDimLine2D("A", -margin, 0, -margin, bdLip + r))
                                myDLs.Add(New sDimLine2D("B", 0, -margin, inL, -margin))
                                myDLs.Add(New sDimLine2D("(C)", inL + margin, 0, inL + margin, bdLip + r))
                            Case DetStandards.European
                            Case DetStandards.Indian
                        End Select
                    Case Else
                End Select
            Case RebarEndCodes.Bend135

            Case RebarEndCodes.Bend180
                Select Case inRBendType
                    Case RebarEndCodes.Bend180
                        Select Case cAppDet.DetActivation.DetStandards
                            Case DetStandards.ACI_315_05
                                myDLs.Add(New sDimLine2D("A", 0, -margin, inL, -margin))
                            Case DetStandards.BS_8666_05
                            Case DetStandards.European
                            Case DetStandards.Indian
                        End Select
                    Case Else
                End Select
            Case Else

        End Select


    End Sub
    ''' <summary>
    ''' Puts a curtail lip 12 Dia wide and 2 high at each end with a level run between them, and
    ''' raises the length to at least two lip widths. The points are built from x = -curtailLipx and
    ''' then moved right by one lip width, so the bar spans 0 to inL. With Dia 12 and inL 1000 the
    ''' points are (0, 2), (144, 0), (856, 0) and (1000, 2).
    ''' </summary>
    Private Sub MakeStdCurtailDouble(ByVal inL As Double)
        Dim curtailLipx As Double = GetCurtailLipX()
        Dim curtailLipy As Double = GetCurtailLipY()
        Dim w As Double = 2 * curtailLipx
        If inL < w Then inL = w
        Dim myPts As sPoints2D
        myPts.Add(CurtailLipLeft(0, 0, curtailLipx, curtailLipy))
        myPts.Add(CurtailLipRight(inL - 2 * curtailLipx, 0, curtailLipx, curtailLipy))
        myPts.Move(curtailLipx, 0)
        MakePline(myPts)
        Dim margin As Double = 4
        Dim dl As New sDimLine2D("A", 0, -margin, inL, -margin)
        myDLs.Add(dl)
    End Sub
    Private Function Line(ByVal inL As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(2)
        retPoints2D.Item(1) = New sPoint2D(0, 0)
        retPoints2D.Item(2) = New sPoint2D(inL, 0)
        Return retPoints2D
    End Function
    Private Function Line(ByVal inX1 As Double, ByVal inY1 As Double, _
                          ByVal inX2 As Double, ByVal inY2 As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(2)
        retPoints2D.Item(1) = New sPoint2D(inX1, inY1)
        retPoints2D.Item(2) = New sPoint2D(inX2, inY2)
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Returns two points: the given start and the start offset by (inDx, inDy). It continues a bar
    ''' that arrives from the left.
    ''' </summary>
    Private Function CurtailLipRight(ByVal inX1 As Double, ByVal inY1 As Double, _
                                   ByVal inDx As Double, _
                                   ByVal inDy As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(2)
        retPoints2D.Item(1) = New sPoint2D(inX1, inY1)
        retPoints2D.Item(2) = New sPoint2D(inX1 + inDx, inY1 + inDy)
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Mirror of CurtailLipRight: the lip's free end comes first, inDx to the left and inDy up, and
    ''' the given point comes last, so the lip starts a bar that continues to the right.
    ''' </summary>
    Private Function CurtailLipLeft(ByVal inX1 As Double, ByVal inY1 As Double, _
                                   ByVal inDx As Double, _
                                   ByVal inDy As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(2)
        retPoints2D.Item(1) = New sPoint2D(inX1 - inDx, inY1 + inDy)
        retPoints2D.Item(2) = New sPoint2D(inX1, inY1)
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Returns three points: the given start, a rise of inDy over inDx1, then a level run of inDx2.
    ''' JoggleLeft swaps these roles, with inDx1 as the level run and inDx2 as the slope.
    ''' </summary>
    Private Function JoggleRight(ByVal inX1 As Double, ByVal inY1 As Double, _
                                 ByVal inDx1 As Double, ByVal inDx2 As Double, _
                                 ByVal inDy As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(3)
        retPoints2D.Item(1) = New sPoint2D(inX1, inY1)
        retPoints2D.Item(2) = New sPoint2D(inX1 + inDx1, inY1 + inDy)
        retPoints2D.Item(3) = New sPoint2D(inX1 + inDx1 + inDx2, inY1 + inDy)
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Starts at the raised level inDy, runs inDx1 level, then descends over inDx2 to the given
    ''' point, which comes last.
    ''' </summary>
    Private Function JoggleLeft(ByVal inX1 As Double, ByVal inY1 As Double, _
                                ByVal inDx1 As Double, ByVal inDx2 As Double, _
                                ByVal inDy As Double) As sPoints2D
        Dim retPoints2D As New sPoints2D(3)
        retPoints2D.Item(1) = New sPoint2D(inX1 - inDx1 - inDx2, inY1 + inDy)
        retPoints2D.Item(2) = New sPoint2D(inX1 - inDx2, inY1 + inDy)
        retPoints2D.Item(3) = New sPoint2D(inX1, inY1)
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Left and right bends differ in which GenPoints argument takes the lip and in their rotation;
    ''' both are then raised by inR.
    ''' </summary>
    Private Function Bend90Left(ByVal inA As Double, ByVal inR As Double) As sPoints2D
        Dim q As New sPoints2D(sCircularArc.GenPoints(inR, 90, inA, 0, 4))
        q.Rotate(-180)
        q.Move(0, inR)
        Return q
    End Function
    Private Function Bend90Right(ByVal inA As Double, ByVal inR As Double) As sPoints2D
        Dim q As New sPoints2D(sCircularArc.GenPoints(inR, 90, 0, inA, 4))
        q.Rotate(90)
        q.Move(0, inR)
        Return q
    End Function
    Private Function Bend180Left(ByVal inA As Double, ByVal inR As Double) As sPoints2D
        Dim q As New sPoints2D(sCircularArc.GenPoints(inR, 180, inA, 0, 8))
        q.Rotate(-90)
        q.Move(0, inR)
        Return q
    End Function
    Private Function Bend180Right(ByVal inA As Double, ByVal inR As Double) As sPoints2D
        Dim q As New sPoints2D(sCircularArc.GenPoints(inR, 180, 0, inA, 8))
        q.Rotate(90)
        q.Move(0, inR)
        Return q
    End Function
    ''' <summary>
    ''' The design code gives the lip length from diameter, bend angle and UsedFor; end codes that
    ''' are not bends give angle 0.
    ''' </summary>
    Private Function GetBendLip(ByVal inCode As RebarEndCodes) As Double
        Dim a As Double = AngleForEndCode(inCode)
        Return cApp.DesignCodeRC.RebarBendExtension(Dia, a, UsedFor)
    End Function
    ''' <summary>
    ''' The radius depends only on diameter and angle, not on UsedFor.
    ''' </summary>
    Private Function GetBendRad(ByVal inCode As RebarEndCodes) As Double
        Dim a As Double = AngleForEndCode(inCode)
        Return cApp.DesignCodeRC.RebarBendRadius(Dia, a)
    End Function
    ''' <summary>
    ''' The curtail lip width is 12 diameters, so 192 for Dia 16.
    ''' </summary>
    Private Function GetCurtailLipX() As Double
        Return 12 * Dia
    End Function
    ''' <summary>
    ''' The lip height is a fixed 2, whatever the diameter.
    ''' </summary>
    Private Function GetCurtailLipY() As Double
        Return 2
    End Function
    ''' <summary>
    ''' Cut, None, Curtail, Joggle and any other code not listed fall through and return 0.
    ''' </summary>
    Private Function AngleForEndCode(ByVal inCode As RebarEndCodes) As Double
        Select Case inCode
            Case RebarEndCodes.Bend135
                Return 135
            Case RebarEndCodes.Bend180
                Return 180
            Case RebarEndCodes.Bend90
                Return 90
            Case RebarEndCodes.Bend45
                Return 45
        End Select
    End Function
    ''' <summary>
    ''' A standard single joggle: the crank is 2 Dia high and the lap 36 Dia, or 2 Dia when inL is
    ''' not longer than 36 Dia. With Dia 12 and inL 400, the lap is 24, so the bar runs level to
    ''' 328, rises to 24 at 376 and ends at (400, 24).
    ''' </summary>
    Public Sub MakeJoggleRightStd(ByVal inL As Double)
        Dim curtail As Double = Dia * 2
        Dim start As Double = Dia * 36
        If inL > start Then
            MakeJoggleRight(inL, curtail, start)
        Else
            MakeJoggleRight(inL, curtail, curtail)
        End If
    End Sub
    ''' <summary>
    ''' A standard double joggle: cranks 2 Dia high over a run of 4 Dia, with a 36 Dia lap at each
    ''' end. When inL leaves room for both laps, the middle run is inL less the two laps; otherwise
    ''' the runs are fixed multiples of Dia.
    ''' </summary>
    Public Sub MakeJoggleDoubleStd(ByVal inL As Double)
        Dim curtail As Double = Dia * 2
        Dim start As Double = Dia * 36
        Dim joggle As Double = curtail * 2
        Dim d As Double = inL - 2 * start
        If d > 0 Then
            MakeJoggleDouble(start, joggle, d, joggle, start, curtail, curtail)
        Else
            MakeJoggleDouble(joggle, joggle, joggle, joggle, start, curtail, curtail)
        End If
    End Sub
    ''' <summary>
    ''' The tie builders take the radius and lip for the bend their name shows, 45 or 90 degrees.
    ''' </summary>
    Public Sub MakeTieRect90End(ByVal inB As Double, ByVal inH As Double)
        Dim lip, r As Double
        r = GetBendRad(RebarEndCodes.Bend90)
        lip = GetBendLip(RebarEndCodes.Bend90)
        MakeTieRect90End(inB, inH, lip, r)
    End Sub
    Public Sub MakeTieRectLap90End(ByVal inB As Double, ByVal inH As Double)
        Dim lip, r As Double
        r = GetBendRad(RebarEndCodes.Bend90)
        lip = GetBendLip(RebarEndCodes.Bend90)
        MakeTieRectLap90End(inB, inH, lip, r)
    End Sub
    Public Sub MakeTieRectLap45End(ByVal inB As Double, ByVal inH As Double)
        Dim lip, r As Double
        r = GetBendRad(RebarEndCodes.Bend45)
        lip = GetBendLip(RebarEndCodes.Bend45)
        MakeTieRectLap45End(inB, inH, lip, r)
    End Sub
    Public Sub MakeTieRect45End(ByVal inB As Double, ByVal inH As Double)
        Dim lip, r As Double
        r = GetBendRad(RebarEndCodes.Bend45)
        lip = GetBendLip(RebarEndCodes.Bend45)
        MakeTieRect45End(inB, inH, lip, r)
    End Sub
    ''' <summary>
    ''' Draws a U open to the right, inL long and inH high, with its left corners rounded at radius
    ''' inR. Each arm ends in a lip inLip long whose tip turns in towards the other arm by a tenth
    ''' of inLip. GraphicsPath joins each added segment to the previous one, so the left side
    ''' between the arcs needs no line of its own. With L 500, H 300, lip 50 and R 30, the path runs
    ''' (500, 295), (450, 300), (30, 300), round to (0, 270), down to (0, 30), round to (30, 0),
    ''' then (450, 0) and (500, 5).
    ''' </summary>
    Public Sub MakeURoundLippedXY(ByVal inL As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim myGrPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim d As Double = 2 * inR
        myGrPath.AddLine(CSng(inL), CSng(inH - (inLip * 0.1)), CSng(inL - inLip), CSng(inH))
        myGrPath.AddLine(CSng(inL - inLip), CSng(inH), CSng(inR), CSng(inH))
        myGrPath.AddArc(0, CSng(inH - (2 * inR)), CSng(d), CSng(d), 90, 90)
        myGrPath.AddArc(0, 0, CSng(d), CSng(d), 180, 90)
        myGrPath.AddLine(CSng(inR), 0, CSng(inL - inLip), 0)
        myGrPath.AddLine(CSng(inL - inLip), 0, CSng(inL), CSng(inLip * 0.1))

        Dim myMat As New System.Drawing.Drawing2D.Matrix
        ' Flatten turns the arcs into line segments at the application's flatness, using an
        ' identity matrix. The Single coordinates are then copied into Pline from index 1, so
        ' ReDim to maxn + 1 leaves slot 0 unused.
        myGrPath.Flatten(myMat, cApp.GrPathFlatNess)
        Dim pathPts() As System.Drawing.PointF = myGrPath.PathPoints
        Dim maxn As Integer = pathPts.GetUpperBound(0)
        ReDim Pline.Points.Points(maxn + 1)
        For i As Integer = 0 To maxn
            Pline.Points.Points(i + 1).Model.X = pathPts(i).X
            Pline.Points.Points(i + 1).Model.Y = pathPts(i).Y
        Next
        ' The cut length is the length of the flattened path, so each arc counts as the sum of its
        ' segments.
        myCutLength = Pline.ComputeLength()
        ShapeCode = RebarShapeCodes.UEqual
        MakeParamList("L", inL, "H", inH)
    End Sub
    ''' <summary>
    ''' Draws a bar with a lip at the top of its left side, a rounded bottom-left corner and a
    ''' bottom run. That run turns back in a half circle of radius inR at x = inL and returns along
    ''' y = 2 inR to x = inL - inR - inLip. Only the points and the cut length change; ShapeCode and
    ''' the parameter list keep their previous values.
    ''' </summary>
    Public Sub MakeLRoundLippedXY(ByVal inL As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim myGrPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim d As Double = 2 * inR
        'Points build start from line getting to curtail
        myGrPath.AddLine(CSng(inLip * 0.2), CSng(inH), CSng(0.0), CSng(inH - inLip))
        myGrPath.AddArc(0, 0, CSng(d), CSng(d), 180, 90)
        myGrPath.AddArc(CSng(inL - d), 0, CSng(d), CSng(d), 270, 180)
        myGrPath.AddLine(CSng(inL - d), CSng(d), CSng(inL - inR - inLip), CSng(d))
        'Flatten in order to create the points
        Dim myMat As New System.Drawing.Drawing2D.Matrix
        myGrPath.Flatten(myMat, cApp.GrPathFlatNess)
        Dim pathPts() As System.Drawing.PointF = myGrPath.PathPoints
        Dim maxn As Integer = pathPts.GetUpperBound(0)
        ReDim Pline.Points.Points(maxn + 1)
        For i As Integer = 0 To maxn
            Pline.Points.Points(i + 1).Model.X = pathPts(i).X
            Pline.Points.Points(i + 1).Model.Y = pathPts(i).Y
        Next
        myCutLength = Pline.ComputeLength()
    End Sub
    ''' <summary>
    ''' A plain bar from (0, 0) to (inL, 0). Shape and end codes are left to the caller.
    ''' </summary>
    Private Sub MakeStraight(ByVal inL As Double)
        MakePline(Line(inL))
    End Sub
    ''' <summary>
    ''' Takes the 2D points as the bar's polyline, in the XY plane at Z 0, and stores its length as
    ''' the cut length. The dimension lines of the previous shape are dropped; the builders add
    ''' theirs after this.
    ''' </summary>
    Private Sub MakePline(ByVal inPts As sPoints2D)
        ' ReDim to n gives slots 0 to n; the points fill slots 1 to n, matching the 1-based input.
        Dim n As Integer = inPts.Count
        Pline = New sGMPline
        ReDim Pline.Points.Points(n)
        For i As Integer = 1 To n
            Pline.Points.Points(i).Model.X = inPts.Points(i).X
            Pline.Points.Points(i).Model.Y = inPts.Points(i).Y
            Pline.Points.Points(i).Alive = True
        Next
        Pline.Alive = True
        Pline.Length = Pline.ComputeLength()
        myCutLength = Pline.Length
        myDLs = New sDimLines2D(0)
    End Sub
    ''' <summary>
    ''' A bar of overall length inL whose right end is cranked up by inJoggle and runs level for
    ''' inLap. The crank rises over twice its height, as the joggled ends of MakeStraight. For
    ''' example, inL 1000, inJoggle 24 and inLap 432 run level to 520, rise to 24 at 568 and end at
    ''' (1000, 24).
    ''' </summary>
    Public Sub MakeJoggleRight(ByVal inL As Double, ByVal inJoggle As Double, ByVal inLap As Double)
        Dim myPts As New sPoints2D
        myPts.Add(New sPoint2D(0, 0))
        ' The crank begins at inL - inLap - 2 inJoggle so that, after a slope run of 2 inJoggle
        ' and the lap, the bar ends exactly at inL.
        myPts.Add(JoggleRight(inL - inLap - 2 * inJoggle, 0, 2 * inJoggle, inLap, inJoggle))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.JoggleSingle
        MakeParamList("L", inL)
    End Sub
    ''' <summary>
    ''' A bar cranked at both ends: level runs inL1 (raised by inDy1), inL3 (at 0) and inL5 (raised
    ''' by inDy2), joined by cranks whose level runs are inL2 and inL4. L is stored without the
    ''' crank runs, so the standard double joggle of length L keeps that L: with Dia 12 and L 2000
    ''' the runs are 432, 48, 1136, 48 and 432, and L is 2000.
    ''' </summary>
    Public Sub MakeJoggleDouble(ByVal inL1 As Double, ByVal inL2 As Double, ByVal inL3 As Double, _
                                ByVal inL4 As Double, ByVal inL5 As Double, _
                                ByVal inDy1 As Double, ByVal inDy2 As Double)
        Dim myPts As New sPoints2D
        ' The left joggle ends on the base line at x = inL1 + inL2, and the right one starts inL3
        ' further on, so the three level runs line up end to end.
        myPts.Add(JoggleLeft(inL1 + inL2, 0, inL1, inL2, inDy1))
        myPts.Add(JoggleRight(inL1 + inL2 + inL3, 0, inL4, inL5, inDy2))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.JoggleDouble
        MakeParamList("L", inL1 + inL3 + inL5)
    End Sub
    ''' <summary>
    ''' A closed tie B wide and H high, measured to the bar centreline from (0, 0), with corners
    ''' of radius inR. Both ends hook 135 degrees round the top-left corner and run inLip into the
    ''' core at 45 degrees.
    ''' </summary>
    Public Sub MakeTieRect45End(ByVal inB As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        ' c is cos 45 degrees, so moving inLip × c along both axes gives a lip inLip long at 45
        ' degrees.
        Dim c As Double = Math.Cos(Math.PI / 4)
        Dim myPts As New sPoints2D
        ' The start arc runs clockwise from 225 to 90 degrees about the top-left corner centre, in
        ' six 22.5-degree steps, so the lip attached to its first point heads down and right into
        ' the tie.
        Dim ptsTL As sPoints2D = ArcPoints(inR, inH - inR, inR, 225, 90)
        myPts.Add(New sPoint2D(ptsTL(1).X + inLip * c, ptsTL(1).Y - inLip * c))
        myPts.Add(ptsTL)
        AddTieSides(myPts, inB, inH, inR)
        ' The end arc repeats the top-left corner from 180 degrees on past the top to 45 degrees,
        ' so the end hook crosses over the start hook.
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 45))
        Dim ptEnd As sPoint2D = myPts(myPts.Count)
        myPts.Add(New sPoint2D(ptEnd.X + inLip * c, ptEnd.Y - inLip * c))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.Rectangular
        StartCode = RebarEndCodes.Bend135
        EndCode = RebarEndCodes.Bend135
        MakeParamList("B", inB, "H", inH)
    End Sub
    ''' <summary>
    ''' As MakeTieRect45End, with 90 degree hooks: the start lip runs up the left side and the end
    ''' lip along the top.
    ''' </summary>
    Public Sub MakeTieRect90End(ByVal inB As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim myPts As New sPoints2D
        ' The start lip runs up the left side from inH - inR - inLip to where the corner arc
        ' begins.
        myPts.Add(New sPoint2D(0, inH - inR - inLip))
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 90))
        AddTieSides(myPts, inB, inH, inR)
        ' The top-left corner is traced a second time, so the end lip continues along the top side
        ' to x = inR + inLip.
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 90))
        myPts.Add(New sPoint2D(inR + inLip, inH))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.Rectangular
        StartCode = RebarEndCodes.Bend90
        EndCode = RebarEndCodes.Bend90
        MakeParamList("B", inB, "H", inH)
    End Sub
    ''' <summary>
    ''' A lapped tie: the top side is run twice, so the end hooks 135 degrees round the top-right
    ''' corner while the start hooks round the top-left one.
    ''' </summary>
    Public Sub MakeTieRectLap45End(ByVal inB As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim c As Double = Math.Cos(Math.PI / 4)
        Dim myPts As New sPoints2D
        Dim ptsTL As sPoints2D = ArcPoints(inR, inH - inR, inR, 225, 90)
        myPts.Add(New sPoint2D(ptsTL(1).X + inLip * c, ptsTL(1).Y - inLip * c))
        myPts.Add(ptsTL)
        AddTieSides(myPts, inB, inH, inR)
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 90))
        ' The end continues round the top-right corner from 90 down to -45 degrees, and its lip
        ' heads down and left into the tie.
        myPts.Add(ArcPoints(inB - inR, inH - inR, inR, 90, -45))
        Dim ptEnd As sPoint2D = myPts(myPts.Count)
        myPts.Add(New sPoint2D(ptEnd.X - inLip * c, ptEnd.Y - inLip * c))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.RectangularLapped
        StartCode = RebarEndCodes.Bend135
        EndCode = RebarEndCodes.Bend135
        MakeParamList("B", inB, "H", inH)
    End Sub
    ''' <summary>
    ''' A lapped tie with 90 degree hooks: the start lip runs up the left side, the top side is run
    ''' twice and the end lip runs down the right side.
    ''' </summary>
    Public Sub MakeTieRectLap90End(ByVal inB As Double, ByVal inH As Double, ByVal inLip As Double, ByVal inR As Double)
        Dim myPts As New sPoints2D
        myPts.Add(New sPoint2D(0, inH - inR - inLip))
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 90))
        AddTieSides(myPts, inB, inH, inR)
        myPts.Add(ArcPoints(inR, inH - inR, inR, 180, 90))
        ' The top side is traced again to the top-right corner, and the end lip runs down the
        ' right side to inH - inR - inLip, level with the start lip.
        myPts.Add(ArcPoints(inB - inR, inH - inR, inR, 90, 0))
        myPts.Add(New sPoint2D(inB, inH - inR - inLip))
        MakePline(myPts)
        ShapeCode = RebarShapeCodes.RectangularLapped
        StartCode = RebarEndCodes.Bend90
        EndCode = RebarEndCodes.Bend90
        MakeParamList("B", inB, "H", inH)
    End Sub
    ''' <summary>
    ''' A closed circular tie of radius inR about the origin.
    ''' </summary>
    Public Sub MakeRoundRing(ByVal inR As Double)
        ' ArcPoints splits the 360 degrees into 16 steps, giving 17 points whose first and last
        ' coincide and close the ring; with inR 100 the ring starts and ends at (100, 0).
        MakePline(ArcPoints(0, 0, inR, 0, 360))
        ShapeCode = RebarShapeCodes.Circle
        MakeParamList("R", inR)
    End Sub
    ''' <summary>
    ''' The three corners a tie passes between its hooks, clockwise from the top side: top-right,
    ''' bottom-right and bottom-left. The straight sides are the segments between them.
    ''' </summary>
    Private Sub AddTieSides(ByRef inPts As sPoints2D, ByVal inB As Double, ByVal inH As Double, ByVal inR As Double)
        ' Taken ByRef so the corners are appended to the caller's point list; all three arcs run
        ' to falling angles, so the tie is traced clockwise.
        inPts.Add(ArcPoints(inB - inR, inH - inR, inR, 90, 0))
        inPts.Add(ArcPoints(inB - inR, inR, inR, 0, -90))
        inPts.Add(ArcPoints(inR, inR, inR, -90, -180))
    End Sub
    ''' <summary>
    ''' Points on the arc of radius inR about (inCX, inCY) from inA1 to inA2 degrees, counter-
    ''' clockwise when inA2 is the larger, at most 22.5 degrees apart as in the bends above.
    ''' </summary>
    Private Function ArcPoints(ByVal inCX As Double, ByVal inCY As Double, ByVal inR As Double, _
                               ByVal inA1 As Double, ByVal inA2 As Double) As sPoints2D
        ' The step count rounds up so that no step exceeds 22.5 degrees: 135 degrees gives 6 steps
        ' and 7 points, and 45 degrees gives 2 steps and 3 points. A zero sweep still makes one
        ' step, giving two equal points.
        Dim n As Integer = CInt(Math.Ceiling(Math.Abs(inA2 - inA1) / 22.5))
        If n < 1 Then n = 1
        Dim retPoints2D As New sPoints2D(n + 1)
        For i As Integer = 0 To n
            ' Interpolating from inA1 towards inA2 keeps the direction of travel, so a falling
            ' pair such as 90 to 0 runs clockwise.
            Dim a As Double = cApp.DegToRadDouble(inA1 + (inA2 - inA1) * i / n)
            retPoints2D.Item(i + 1) = New sPoint2D(inCX + inR * Math.Cos(a), inCY + inR * Math.Sin(a))
        Next
        Return retPoints2D
    End Function
    ''' <summary>
    ''' Replaces the whole parameter list with a single entry; all earlier IDs and values are
    ''' dropped.
    ''' </summary>
    Private Sub MakeParamList(ByVal inID As String, ByVal inVal As Double)
        Params = inID & "=" & cApp.DblToStr(inVal)
        ReDim myDims(1), myDimID(1)
        myDimID(1) = inID
        myDims(1) = inVal
    End Sub
    ''' <summary>
    ''' Both pairs go into the arrays, but Params records only the first; WriteToXML writes from the
    ''' arrays, so the second pair is saved as well.
    ''' </summary>
    Private Sub MakeParamList(ByVal inID1 As String, ByVal inVal1 As Double, _
                              ByVal inID2 As String, ByVal inVal2 As Double)
        Params = inID1 & "=" & cApp.DblToStr(inVal1)
        ReDim myDims(2), myDimID(2)
        myDimID(1) = inID1
        myDims(1) = inVal1
        myDimID(2) = inID2
        myDims(2) = inVal2
    End Sub
    ''' <summary>
    ''' Reads the flat list from the XML Params line. The list is 1-based with the IDs first and the
    ''' values after: for an upper bound of 4, slots 1 and 2 are the IDs and slots 3 and 4 their
    ''' values. Each value string is converted to Double on assignment.
    ''' </summary>
    Private Sub ExtractDimsFromAttributePair(ByVal inVals() As String)
        Dim n As Integer = inVals.GetUpperBound(0)
        Dim c As Integer = n \ 2
        ReDim myDims(c), myDimID(c)
        Dim i As Integer = 0
        Dim j As Integer
        For j = 1 To c
            myDimID(j) = inVals(j)
        Next
        For j = c + 1 To n
            i += 1
            myDims(i) = inVals(j)
        Next
        ' With no pairs, Params keeps its previous value.
        If c > 0 Then Params = myDimID(1) & "=" & cApp.DblToStr(myDims(1))
    End Sub
    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        'Not implemented
    End Sub
    Public Sub Clip1(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        'Not implemented
    End Sub
    Public Sub Clip2(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip
        'Not implemented
    End Sub
    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get

        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D

    End Function

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get

        End Get
        Set(ByVal value As sDrawProperties)

        End Set
    End Property

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType

    End Function

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move

    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As CSIDLDll.cGraphicFileReader) As CSIDLDll.FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    ''' <summary>
    ''' Reads tag lines until it meets the end tag or the end of the file, matching tags without
    ''' regard to case. ShapeCode is reset first because WriteToXML omits it for a straight bar; the
    ''' end codes are not reset, so a reused instance keeps its old end codes when the file has
    ''' none. Pline is not rebuilt here, so the geometry stays as it was until a builder runs.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As CSIXDL.cXMLFile, ByVal inEndTag As String) As Boolean Implements CSIDLDll.iGraphicEntity2D.ReadFromXML
        ShapeCode = RebarShapeCodes.Straight
        With inFile
            Do Until .EOF
                .ReadNextLine()
                Select Case .TagText
                    Case "IDName" : IDName = .ValString
                    Case "DispTag" : DispTag = .ValString
                    Case "Desig" : Desig = .ValString
                    Case "Dia" : Dia = .ValDouble
                    Case "Mark" : Mark = .ValString
                    ' Enum.Parse needs the member name exactly as WriteToXML writes it with
                    ' ToString; an unknown name throws.
                    Case "ShapeCode" : ShapeCode = [Enum].Parse(GetType(RebarShapeCodes), .ValString)
                    Case "StartCode" : StartCode = [Enum].Parse(GetType(RebarEndCodes), .ValString)
                    Case "EndCode" : EndCode = [Enum].Parse(GetType(RebarEndCodes), .ValString)
                    Case "Params" : ExtractDimsFromAttributePair(.AttributesPairString(","))
                    ' Alive is set only when the closing tag is found; reaching the end of the
                    ' file first leaves it unchanged.
                    Case inEndTag : Alive = True : Exit Do
                End Select
            Loop
        End With
    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale

    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get

        End Get
        Set(ByVal value As sTextProperties)

        End Set
    End Property

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds

    End Sub

    Public Function WriteToGraphicFile(ByVal inGRF As CSIDLDll.cGraphicFileWriter) As CSIDLDll.FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile

    End Function

    ''' <summary>
    ''' Writes only fields that differ from their empty or default value, so ReadFromXML must supply
    ''' those defaults; Dia is written only when positive. UsedFor, the polyline and the cut length
    ''' are not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As CSIXDL.cXMLFile, ByVal inTabs As Integer) As Boolean Implements CSIDLDll.iGraphicEntity2D.WriteToXML
        ' The default name is stored in this instance's own XMLTag, so later writes keep using it.
        If XMLTag = "" Then XMLTag = "RebarShape"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            If Desig <> "" Then .WriteValueLine("Desig", Desig, inTabs + 1)
            If Dia > 0 Then .WriteValueLine("Dia", cApp.DblToStr(Dia), inTabs + 1)
            If Mark <> "" Then .WriteValueLine("Mark", Mark, inTabs + 1)
            If ShapeCode <> RebarShapeCodes.Straight Then .WriteValueLine("ShapeCode", ShapeCode.ToString, inTabs + 1)
            If StartCode <> RebarEndCodes.None Then .WriteValueLine("StartCode", StartCode.ToString, inTabs + 1)
            If EndCode <> RebarEndCodes.None Then .WriteValueLine("EndCode", EndCode.ToString, inTabs + 1)
            ' The line is written from the full parameter arrays rather than from Params, so every
            ' pair is saved.
            If Params <> "" Then .WriteAttributeLine("Params", inTabs + 1, myDimID, myDims)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

    ''' <summary>
    ''' Kept in myTag; nothing else in this structure reads it.
    ''' </summary>
    Public Property Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Return myTag
        End Get
        Set(ByVal Value As String)
            myTag = Value
        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property


    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub
    ''' <summary>
    ''' Returns a match level converted to Integer, not an ordering sign, so it cannot drive a sort.
    ''' Only None or PartailMatch come out. Desig is compared without case because of Option Compare
    ''' Text, and Dia must be exactly equal. The end codes must match those of the other bar in the
    ''' same or the reverse order, so a reversed bar still matches. Any exception, such as obj being
    ''' another type, leaves the result at None.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim result As ObjectCompareResults = ObjectCompareResults.None
        Try
            Dim b As sRebarShape = CType(obj, sRebarShape)
            Dim tol As Double = cApp.Tol.PointMerge
            ' And and Or evaluate every operand here; the test still needs equal shape codes and
            ' one of the two end orders.
            If Desig = b.Desig AndAlso Dia = b.Dia AndAlso ShapeCode = b.ShapeCode AndAlso _
                ((StartCode = b.StartCode And EndCode = b.EndCode) Or _
                (StartCode = b.EndCode And EndCode = b.StartCode)) Then
                If ShapeCode = RebarShapeCodes.Straight Then
                    Dim m As Boolean = True
                    Dim v1 As Double = ParamVal(1)
                    Dim v2 As Double = b.ParamVal(1)
                    ' Straight bars compare only their length, within 2: lengths 1000 and 1002
                    ' match, but 1000 and 1002.5 do not.
                    If Math.Abs(v1 - v2) > 2 Then
                        m = False
                    End If
                    If m Then result = ObjectCompareResults.PartailMatch
                ElseIf ParamCount() = b.ParamCount() Then
                    Dim m As Boolean = True
                    For i As Integer = 1 To ParamCount()
                        If Math.Abs(ParamVal(i) - b.ParamVal(i)) > 1.0 Then
                            m = False
                            Exit For
                        End If
                    Next
                    If m Then result = ObjectCompareResults.PartailMatch
                End If
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get

        End Get
        Set(ByVal value As sArrowHead)

        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get

        End Get
        Set(ByVal value As sArrowHead)

        End Set
    End Property
End Structure

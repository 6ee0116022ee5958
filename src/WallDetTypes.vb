' Turns the detail quads of a wall panel into drawn rebar callouts and rebar extents, both in
' elevation and in plan. sEDWallDetQuads loops over its quads and merges each quad's
' sEDRebarExtCall through sEDRebarExtCall.Add. Each quad picks its generator by DetType, then
' Direction (0 or 90), then DesignType. Horizontal bars are laid out per end edge by
' GenerateHorizontalRebarDataInPlanLeftEnd, then mirrored and joined in
' GenerateHorizontalRebarDataInPlanBothEnds, then shaped and called out. SDSection designs are
' handed to the wall section found in the detailing model. The bar-data arrays and the quad list
' are filled from index 1, with slot 0 left as a placeholder.
Option Explicit On

Imports ZenleLixEnvironmentApplicationDNet.cEnv

Imports SelteVo.cStr
Imports SelteVo.sConvert
Imports SelteVo.cRebar
Imports SelteVo.cAppDet
Imports SelteVo.cAppDet.Ptr
Imports SelteVo.cAppDet.Input
Imports SelteVo.cAppDet.DetModel
Imports SelteVo.cAppDet.DrawingServer
Imports SelteVo.cAppDet.ErrorServer
Imports CSINAControls.mTolerance

Partial Public Structure sEDWallDetQuad
    Implements IComparable

    Public IDName As String
    ''' <summary>
    ''' Outline whose bounds drive every layout: MinX is the origin that plan bar X values are
    ''' measured from, and Width or Height give bar lengths and counts.
    ''' </summary>
    Public Quad As sPolygon2D
    Public Bounds As sBounds2D
    ''' <summary>
    ''' Only exactly 0 and 90 select a generator in plan; in elevation any value other than 90 is
    ''' treated as horizontal.
    ''' </summary>
    Public Direction As Double
    ''' <summary>
    ''' Chooses the elevation generator: Pier or Spandral; any other value gives a default, empty
    ''' result.
    ''' </summary>
    Public DetType As WallDetQuadTypes
    ''' <summary>
    ''' Held as text but converted implicitly to an Integer index into the model's WallSections for
    ''' SDSection designs; a non-numeric value throws inside a Try and yields the default result.
    ''' </summary>
    Public WallSectID As String
    Public DesignType As WallDesignTypes
    Public AstTot As Double
    Public BarDesig As String
    Public BarArea As Double
    Public BarsEdge1 As String
    Public BarsEdge2 As String
    ''' <summary>
    ''' Sets the face offsets of bars (half of it less 1 of cover), the U-bar leg length and, with
    ''' AstTot, the bar spacing.
    ''' </summary>
    Public Thickness As Double
    Public Exts As sRebarExtents
    ''' <summary>
    ''' Its angle in degrees is the reference an edge's centre line must match within 5 degrees to
    ''' count as inline.
    ''' </summary>
    Public PanelCL As sLine2D
    Public TOffset As Double
    ''' <summary>
    ''' Read at WallEdgeLocations.AtStart and AtEnd; each edge's type, thickness and centre line
    ''' decide the end bars in plan.
    ''' </summary>
    Public Edges As sEDWallPanelEdges
    Public BarLines As sLines2D
    Public XMLTag As String

    ''' <summary>
    ''' One bar in plan for a quad end: L is its length, X and Y where it starts relative to the
    ''' quad's left edge and centre line, CoX/CoY the callout point and CoDx/CoDy its offset. A
    ''' default instance has L 0, which the layout code reads as no bar; Alive matters while
    ''' end-edge bars are merged.
    ''' </summary>
    Private Structure sEDBarCallData: Public L As Double, X As Double, Y As Double, CoX As Double, CoY As Double, CoDx As Double, CoDy As Double, Alive As Boolean, Desig As String, Dia As Double, ShapeCode As RebarShapeCodes, ShapeEnd1 As RebarEndCodes, ShapeEnd2 As RebarEndCodes, FlipY As Boolean, Flip As FlipAxisTypes, Angle As Double
        ''' <summary>
        ''' Shape fields stay at their defaults until AssignBarShapeData sets them.
        ''' </summary>
        Public Sub New(ByVal inL As Double, ByVal inX As Double, ByVal inY As Double, ByVal inCoX As Double, ByVal inCoY As Double, ByVal inCoDx As Double, ByVal inCoDy As Double)
            L = inL: X = inX: Y = inY: CoX = inCoX: CoY = inCoY: CoDx = inCoDx: CoDy = inCoDy
        End Sub
        ''' <summary>
        ''' This overload leaves ShapeEnd1 and ShapeEnd2 as they were; it is used for U bars, whose
        ''' end codes are not read when they are drawn.
        ''' </summary>
        Public Sub AssignBarShapeData(ByVal inDesig As String, ByVal inDia As Double, ByVal inShape As RebarShapeCodes, ByVal inFlip As FlipAxisTypes)
            Desig = inDesig: Dia = inDia: ShapeCode = inShape: Flip = inFlip
        End Sub
        Public Sub AssignBarShapeData(ByVal inDesig As String, ByVal inDia As Double, ByVal inShape As RebarShapeCodes, ByVal inEnd1 As RebarEndCodes, ByVal inEnd2 As RebarEndCodes, ByVal inFlip As FlipAxisTypes)
            Desig = inDesig: Dia = inDia: ShapeCode = inShape: ShapeEnd1 = inEnd1: ShapeEnd2 = inEnd2: Flip = inFlip
        End Sub
    End Structure

    ''' <summary>
    ''' A quad with its steel ratio, bar designation, bar area and bar direction (0 horizontal, 90
    ''' vertical). Its three edges start Closed.
    ''' </summary>
    Public Sub New(ByVal inAstTot As Double, ByVal inBarDesig As String, ByVal inBarArea As Double, ByVal inDirection As Double)
        ' Thickness, Quad, PanelCL and DetType are not set here and must be assigned before any
        ' calls are generated.
        AstTot = inAstTot
        BarDesig = inBarDesig
        BarArea = inBarArea
        Direction = inDirection
        Edges = New sEDWallPanelEdges(3)
    End Sub

    ''' <summary>
    ''' Spacing of the quad's bars on each face: the bar area over half the steel per unit length
    ''' (AstTot times Thickness), so that both faces together carry AstTot.
    ''' </summary>
    Private Function GetBarSpacing() As Double
        ' Example: BarArea 0.31, AstTot 0.0025 and Thickness 8 give 0.31 / (0.0025 × 8 / 2) = 0.31
        ' / 0.01 = 31. A zero AstTot or Thickness makes the Double division give infinity rather
        ' than throw.
        Return BarArea / (AstTot * Thickness / 2)
    End Function

    ''' <summary>
    ''' One call: a bar drawn from inX1, inY1 to inX2, inY2 with its face tag, called out with inText
    ''' from the bar's middle.
    ''' </summary>
    Private Function MakeBarLineCall(ByVal inText As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, ByVal inFace As String) As sLineDotCall
        Dim aPls As New sPolyLines2D(1)
        aPls(1) = New sPolyLine2D(New sLine2D(inX1, inY1, inX2, inY2))
        aPls.PLines(1).Tag = inFace
        ' The callout is anchored at the bar's midpoint; for a bar from (0,1) to (60,1) that is
        ' (30,1).
        Dim aCo As New sCallOut2D(inText, (inX1 + inX2) / 2, (inY1 + inY2) / 2, 6, 6)
        Return New sLineDotCall(aCo, aPls)
    End Function

    ''' <summary>
    ''' The vertical bars of a uniformly designed pier quad in elevation: as many on a face as the
    ''' uniform plan layout puts there (AstTot over the quad's length and thickness, at least two),
    ''' spread evenly from 2 in from each side over the quad's height, with one callout at inYBar of
    ''' the quad's width.
    ''' </summary>
    Public Function GenRebarCallsForVerticalBarsInElevationForPierUniform(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aBounds As New sBounds2D(0)
        Dim aEndOffset As Double = 2
        Dim aCount As Integer
        Dim aSp As Double, aX As Double
        Dim aPls As New sPolyLines2D(0)
        Dim aCalls As New sLineDotCalls(0)
        Dim outCall As New sEDRebarExtCall
        Quad.UpdateBounds(aBounds)
        Dim aBS As New sRebarShape(BarDesig, cApp.RebarSet.Dia(BarDesig))
        aBS.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, aBounds.Height)
        ' Same count rule as the uniform plan layout, so elevation and plan agree. Example: AstTot
        ' 0.0025, Width 48, Thickness 8 and BarArea 0.31 give 0.48 / 0.31 = 1.55, rounded up to 2.
        ' Max keeps at least two, so the spacing below never divides by zero.
        aCount = Math.Max(2, CInt(Math.Ceiling((AstTot * aBounds.Width * Thickness / 2) / BarArea)))
        ' With 2 bars on a 48 width the spacing is (48 − 4) / 1 = 44, so the bars sit at MinX + 2
        ' and MinX + 46.
        aSp = (aBounds.Width - 2 * aEndOffset) / (aCount - 1)
        For i As Integer = 1 To aCount
            aX = aBounds.MinX + aEndOffset + (i - 1) * aSp
            aPls.Add(New sPolyLine2D(New sLine2D(aX, aBounds.MinY, aX, aBounds.MaxY)))
            aPls.PLines(aPls.Count).Tag = "NF"
            ' The bar and its twin at the far face are the extents the rebar schedule takes.
            outCall.Exts.Add(New sRebarExtentSingle(aBS, aX, aBounds.MinY, 0))
            outCall.Exts.Add(New sRebarExtentSingle(aBS, aX, aBounds.MinY, 0))
        Next i
        ' The text is the count, a dash and BarDesig, so 2 bars give "2-" followed by the
        ' designation.
        Dim aCo As New sCallOut2D(aCount.ToString & "-" & BarDesig, aBounds.MinX + inYBar * aBounds.Width, aBounds.MidY, 6, 6)
        aCalls.Add(New sLineDotCall(aCo, aPls))
        outCall.Calls = aCalls
        Return outCall
    End Function

    ''' <summary>
    ''' The horizontal bars of a pier quad in elevation, laid out as in plan (the bars of
    ''' GenerateHorizontalRebarDataInPlanBothEnds): each bar a line over its length at inYBar of the
    ''' quad's height, tagged NF or FF by the face it lies on, with one callout giving the bar and
    ''' its spacing.
    ''' </summary>
    Public Function GenRebarCallsForHorizontalBarsInElevationForPierUsingPlanLayout(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aBounds As New sBounds2D(0)
        Dim aBars As sEDWallDetQuad.sEDBarCallData()
        Dim aY As Double, aX1 As Double, aX2 As Double
        Dim aPls As New sPolyLines2D(0)
        Dim aCalls As New sLineDotCalls(0)
        Quad.UpdateBounds(aBounds)
        ' Layout X values are measured from the quad's left edge, so MinX is added when each line
        ' is made.
        aBars = GenerateHorizontalRebarDataInPlanBothEnds()
        aY = aBounds.MinY + inYBar * aBounds.Height
        ' Slot 0 of the layout array is a placeholder, hence the loop from 1.
        For i As Integer = 1 To aBars.GetUpperBound(0)
            ' Bars of the end edge were mirrored (FlipY) and run back from their X.
            If aBars(i).FlipY Then
                ' Example: a mirrored bar at X 84 with L 54 spans 30 to 84.
                aX1 = aBars(i).X - aBars(i).L
                aX2 = aBars(i).X
            Else
                aX1 = aBars(i).X
                ' Other bars run forward from X: X 12 with L 90 spans 12 to 102.
                aX2 = aBars(i).X + aBars(i).L
            End If
            aPls.Add(New sPolyLine2D(New sLine2D(aBounds.MinX + aX1, aY, aBounds.MinX + aX2, aY)))
            ' Bars on the negative side of the centre line (the aBarY1 face) are tagged NF, all
            ' others FF.
            If aBars(i).Y < 0 Then aPls.PLines(aPls.Count).Tag = "NF" Else aPls.PLines(aPls.Count).Tag = "FF"
        Next i
        ' With no bars, no callout is made and Calls stays empty.
        If aPls.Count > 0 Then
            Dim aText As String = BarDesig & " @ " & cApp.WorkUnits.ConvertUnitAndFormatNumber(GetBarSpacing(), DataTypes.RebarSpacing)
            Dim aCo As New sCallOut2D(aText, aBounds.MidX, aY, 6, 6)
            aCalls.Add(New sLineDotCall(aCo, aPls))
        End If
        Dim outCall As New sEDRebarExtCall
        outCall.Calls = aCalls
        ' The bars of the plan layout, each repeated at the bar spacing up the quad.
        outCall.Exts = GenerateHorizontalRebarCallsInPlan().Exts
        Return outCall
    End Function

    ''' <summary>
    ''' The bars of a spandrel quad in elevation. A horizontal quad (Direction 0) shows its bottom
    ''' bars (BarsEdge1) and top bars (BarsEdge2) one unit in from its bottom and top, and its side
    ''' bars as one line at inYBar of its height called out with their spacing. A vertical quad shows
    ''' its bars at their spacing across its width, one unit in from top and bottom, called out at
    ''' inYBar of its width.
    ''' </summary>
    Public Function GenerateRebarCallsInElevationForSpandral(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aBounds As New sBounds2D(0)
        Dim aCover As Double = 1
        Dim aCalls As New sLineDotCalls(0)
        Dim aText As String
        Quad.UpdateBounds(aBounds)
        ' One text serves both the vertical bars and the horizontal side bars: BarDesig with the
        ' GetBarSpacing value converted to working units.
        aText = BarDesig & " @ " & cApp.WorkUnits.ConvertUnitAndFormatNumber(GetBarSpacing(), DataTypes.RebarSpacing)
        If Direction = 90 Then
            ' Unlike the pier layout, bars run edge to edge with no end offset. Example: Width 60
            ' and spacing 12 give Floor(5) + 1 = 6 bars 12 apart; Width 50 gives Floor(4.17) + 1 =
            ' 5 bars 12.5 apart.
            Dim aCount As Integer = Math.Max(2, CInt(Math.Floor(aBounds.Width / GetBarSpacing())) + 1)
            Dim aSp As Double = aBounds.Width / (aCount - 1)
            Dim aX As Double
            Dim aPls As New sPolyLines2D(0)
            For i As Integer = 1 To aCount
                aX = aBounds.MinX + (i - 1) * aSp
                aPls.Add(New sPolyLine2D(New sLine2D(aX, aBounds.MinY + aCover, aX, aBounds.MaxY - aCover)))
                aPls.PLines(aPls.Count).Tag = "NF"
            Next i
            aCalls.Add(New sLineDotCall(New sCallOut2D(aText, aBounds.MinX + inYBar * aBounds.Width, aBounds.MidY, 6, 6), aPls))
        Else
            ' Any Direction other than 90 takes this branch, including values other than 0.
            aCalls.Add(MakeBarLineCall(BarsEdge1, aBounds.MinX, aBounds.MinY + aCover, aBounds.MaxX, aBounds.MinY + aCover, "FF"))
            aCalls.Add(MakeBarLineCall(BarsEdge2, aBounds.MinX, aBounds.MaxY - aCover, aBounds.MaxX, aBounds.MaxY - aCover, "FF"))
            Dim aY As Double = aBounds.MinY + inYBar * aBounds.Height
            aCalls.Add(MakeBarLineCall(aText, aBounds.MinX, aY, aBounds.MaxX, aY, "NF"))
        End If
        ' Exts is left unset, so spandrels add callouts but no extents.
        Dim outCall As New sEDRebarExtCall
        outCall.Calls = aCalls
        Return outCall
    End Function

    ''' <summary>
    ''' Quads of any other DetType return a default sEDRebarExtCall with neither extents nor calls
    ''' set.
    ''' </summary>
    Public Function GenerateRebarCallsInElevation(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aBarCalls As sEDRebarExtCall
        Select Case DetType
            Case WallDetQuadTypes.Pier
                aBarCalls = GenerateRebarCallsInElevationForPier(inYBar)
            Case WallDetQuadTypes.Spandral
                aBarCalls = GenerateRebarCallsInElevationForSpandral(inYBar)
            Case Else
        End Select
        Return aBarCalls
    End Function

    Public Function GenerateRebarCallsInElevationForPier(ByVal inYBar As Double) As sEDRebarExtCall
        If Direction = 90 Then
            Return GenRebarCallsForVerticalBarsInElevationForPier(inYBar)
        Else
            Return GenRebarCallsForHorizontalBarsInElevationForPier(inYBar)
        End If
    End Function

    Public Function GenRebarCallsForVerticalBarsInElevationForPier(ByVal inYBar As Double) As sEDRebarExtCall
        ' Other design types fall through and return the default sEDRebarExtCall.
        Select Case DesignType
            Case WallDesignTypes.SDSection
                Return GenRebarCallsForVerticalBarsInElevationForPierSDSection(inYBar)
            Case WallDesignTypes.Uniform
                Return GenRebarCallsForVerticalBarsInElevationForPierUniform(inYBar)
            Case Else
        End Select
    End Function

    Public Function GenRebarCallsForVerticalBarsInElevationForPierSDSection(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aRebarCalls As sEDRebarExtCall
        Dim iSect As Integer = 0
        Try
            ' Implicit string-to-Integer conversion; a failure here, in the model lookup or in the
            ' section's own call is swallowed, and the default result is returned.
            iSect = WallSectID
            Dim aModel As New sEDModel : aModel = cAppDet.DetModel.GetSDModel()
            ' The converted ID indexes WallSections directly.
            Dim aSect As sEDWallSection : aSect = aModel.WallSections(iSect)
            aRebarCalls = aSect.GetRebarExtCallInElevationForDetQuad(Me, inYBar)
        Catch ex As Exception
        End Try
        Return aRebarCalls
    End Function

    Public Function GenRebarCallsForHorizontalBarsInElevationForPier(ByVal inYBar As Double) As sEDRebarExtCall
        ' Horizontal pier bars are always drawn from the plan layout, whatever DesignType is.
        Return GenRebarCallsForHorizontalBarsInElevationForPierUsingPlanLayout(inYBar)
    End Function

    Public Function GenerateRebarCallsInPlan() As sEDRebarExtCall
        ' Exact Double match: a Direction such as 89.9 matches neither case and returns the
        ' default result.
        Select Case Direction
            Case 0
                Return GenerateHorizontalRebarCallsInPlan()
            Case 90
                Return GenerateVerticalRebarCallsInPlan()
            Case Else
        End Select
    End Function

    Private Function GenerateHorizontalRebarCallsInPlan() As sEDRebarExtCall
        Dim aBounds As New sBounds2D(0)
        Dim aBarCallsEnds As sEDWallDetQuad.sEDBarCallData()
        Dim aBarEdgeCover As Double
        Dim iBarCall As Integer
        Dim aBarCallCount As Integer
        Dim aBarCalls As New sLineDotCalls

        Quad.UpdateBounds(aBounds)

        ' The bar data already covers both ends, mirrored and merged; X values stay relative to
        ' the quad's left edge until the final Move.
        aBarCallsEnds = GenerateHorizontalRebarDataInPlanBothEnds()

        aBarEdgeCover = 1
        ' The U-bar leg spans between the faces inside the cover: Thickness 8 gives 8 − 2 = 6.
        Dim aTickL As Double = Thickness - (2 * aBarEdgeCover)
        Dim aBendR As Double = 6
        Dim aBendOffset As Double = 2.5

        ' The upper bound equals the bar count because slot 0 is a placeholder.
        aBarCallCount = aBarCallsEnds.GetUpperBound(0)
        aBarCalls = New sLineDotCalls(aBarCallCount)
        Dim aBarDesig As String = ""
        Dim aPls As New sPolyLines2D
        Dim aCo As New sCallOut2D
        Dim aCall As New sLineDotCall
        Dim aBarShape As New sRebarShape
        Dim aEDExtCalls As New sEDRebarExtCall()

        For iBarCall = 1 To aBarCallCount
            aPls = New sPolyLines2D(1)

            aBarDesig = aBarCallsEnds(iBarCall).Desig

            Select Case aBarCallsEnds(iBarCall).ShapeCode
                Case RebarShapeCodes.Straight
                    aBarShape = New sRebarShape(aBarCallsEnds(iBarCall).Desig, aBarCallsEnds(iBarCall).Dia)
                    aBarShape.MakeStraight(aBarCallsEnds(iBarCall).ShapeEnd1, aBarCallsEnds(iBarCall).ShapeEnd2, aBarCallsEnds(iBarCall).L)
                Case RebarShapeCodes.UEqual
                    aBarShape = New sRebarShape(aBarCallsEnds(iBarCall).Desig, aBarCallsEnds(iBarCall).Dia)
                    ' U bars use the tick length above with a bend radius of 6 and a bend offset
                    ' of 2.5.
                    aBarShape.MakeURoundLippedXY(aBarCallsEnds(iBarCall).L, aTickL, aBendR, aBendOffset)
            End Select

            aPls(1) = aBarShape.GetElevationViewPline()

            ' Both flips run before the Move below, while the shape is still in its own
            ' coordinates; end bars get the extra GlobalY flip so they run back from their
            ' mirrored X.
            If aBarCallsEnds(iBarCall).Flip <> FlipAxisTypes.None Then
                aPls.PLines(1).FlipAboutAxis(aBarCallsEnds(iBarCall).Flip)
            End If
            If aBarCallsEnds(iBarCall).FlipY Then
                aPls.PLines(1).FlipAboutAxis(FlipAxisTypes.GlobalY)
            End If
            aPls(1).Move(aBarCallsEnds(iBarCall).X, aBarCallsEnds(iBarCall).Y)

            ' The callout point and offset come straight from the layout, already mirrored for end
            ' bars.
            aCo = New sCallOut2D(aBarDesig, aBarCallsEnds(iBarCall).CoX, aBarCallsEnds(iBarCall).CoY, aBarCallsEnds(iBarCall).CoDx, aBarCallsEnds(iBarCall).CoDy)
            aCall = New sLineDotCall(aCo, aPls)

            aBarCalls(iBarCall) = aCall
            ' Each bar becomes one extent, repeated at GetBarSpacing along a line from the quad's
            ' MinY to its MaxY.
            aEDExtCalls.Exts.Add(New sRebarExtentStirrup(aBarShape, GetBarSpacing(), New sLine3D(0, aBounds.MinY, 0, 0, aBounds.MaxY, 0)))

            ' The whole call, bar and callout together, shifts from quad-relative X to drawing X.
            aBarCalls(iBarCall).Move(aBounds.MinX, 0)

        Next iBarCall

        aEDExtCalls.Calls = aBarCalls

        Return aEDExtCalls
    End Function

    Private Function GenerateHorizontalRebarDataInPlanBothEnds() As sEDWallDetQuad.sEDBarCallData()
        Dim aBarCallsStart As sEDWallDetQuad.sEDBarCallData()
        Dim aBarCallsEnd As sEDWallDetQuad.sEDBarCallData()
        Dim aBarCallsBoth As sEDWallDetQuad.sEDBarCallData()
        Dim aBarCallCount As Integer = 0
        Dim iCall1 As Integer
        Dim iCall2 As Integer
        Dim aBarCallCount1 As Integer
        Dim aBarCallCount2 As Integer
        Dim aStartEdge As sEDWallPanelEdge = Edges(WallEdgeLocations.AtStart)
        Dim aEndEdge As sEDWallPanelEdge = Edges(WallEdgeLocations.AtEnd)
        Dim aBounds As New sBounds2D(0)

        Quad.UpdateBounds(aBounds)
        ' Both ends are laid out as if each were the left end of a bar run of this width.
        Dim aL As Double = aBounds.Width

        'same L for both
        aBarCallsStart = GenerateHorizontalRebarDataInPlanLeftEnd(aStartEdge, aL)
        aBarCallsEnd = GenerateHorizontalRebarDataInPlanLeftEnd(aEndEdge, aL)
        aBarCallCount1 = aBarCallsStart.GetUpperBound(0)
        aBarCallCount2 = aBarCallsEnd.GetUpperBound(0)
        For iCall2 = 1 To aBarCallCount2 'flip end bar dimensions to other end
            ' Mirroring about the quad's width: with aL 60, a bar starting at X −24 moves to 84
            ' and, with FlipY set, runs back toward smaller X.
            aBarCallsEnd(iCall2).X = aL - aBarCallsEnd(iCall2).X
            aBarCallsEnd(iCall2).CoX = aL - aBarCallsEnd(iCall2).CoX
            aBarCallsEnd(iCall2).FlipY = True
            aBarCallsEnd(iCall2).CoDx = -aBarCallsEnd(iCall2).CoDx
            ' Alive marks end bars to keep; the merge below clears it.
            aBarCallsEnd(iCall2).Alive = True
        Next

        ' Only straight start bars can absorb a straight end bar; U bars are kept as laid out.
        For iCall1 = 1 To aBarCallCount1
            Select Case aBarCallsStart(iCall1).ShapeCode
                Case RebarShapeCodes.Straight
                    For iCall2 = 1 To aBarCallCount2
                        Select Case aBarCallsEnd(iCall2).ShapeCode
                            Case RebarShapeCodes.Straight
                                ' Bars count as on the same face when their Y values differ by at
                                ' most 1, and as meeting when the start bar's far end is within 6
                                ' of the point the mirrored end bar reaches back to.
                                If Math.Abs(aBarCallsStart(iCall1).Y - aBarCallsEnd(iCall2).Y) <= 1 Then
                                    If Math.Abs((aBarCallsStart(iCall1).X + aBarCallsStart(iCall1).L) - (aBarCallsEnd(iCall2).X - aBarCallsEnd(iCall2).L)) <= 6 Then
                                        aBarCallsEnd(iCall2).Alive = False
                                        ' Example: two inline thicker junctions on a 60 width give
                                        ' a start bar at X −24 with L 54 (ending at 30) and an end
                                        ' bar at X 84 with L 54 (reaching back to 30). They meet,
                                        ' so the end bar is dropped and the start bar becomes L 84
                                        ' − (−24) = 108, spanning −24 to 84.
                                        aBarCallsStart(iCall1).L = aBarCallsEnd(iCall2).X - aBarCallsStart(iCall1).X
                                        ' The joined bar takes its far-end code from the end bar's
                                        ' first end, which lies at the far end after mirroring.
                                        aBarCallsStart(iCall1).ShapeEnd2 = aBarCallsEnd(iCall2).ShapeEnd1
                                    End If
                                End If
                            Case Else
                        End Select
                    Next
                Case Else
            End Select
        Next
        ' Sized for every bar, then trimmed to the bars kept.
        ReDim aBarCallsBoth(aBarCallCount1 + aBarCallCount2)
        For iCall1 = 1 To aBarCallCount1
            aBarCallsBoth(iCall1) = aBarCallsStart(iCall1)
        Next
        aBarCallCount = aBarCallCount1
        For iCall2 = 1 To aBarCallCount2
            If aBarCallsEnd(iCall2).Alive Then
                aBarCallCount += 1
                aBarCallsBoth(aBarCallCount) = aBarCallsEnd(iCall2)
            End If
        Next
        ' Trims to the start bars plus the surviving end bars; slot 0 stays a placeholder.
        ReDim Preserve aBarCallsBoth(aBarCallCount)
        Return aBarCallsBoth
    End Function

    ''' <summary>
    ''' Lays out the horizontal bars at one end of the quad as if it were the left end, in X
    ''' relative to the quad edge and Y about the centre line. inL is the quad's width and picks one
    ''' of three bands: up to 72, up to 144, or longer. Each case fills up to three bars: aBar1 a U
    ''' bar at the end, aBar2 and aBar3 straight bars on the negative and positive faces.
    ''' </summary>
    Private Function GenerateHorizontalRebarDataInPlanLeftEnd(ByVal inEdge As sEDWallPanelEdge, ByVal inL As Double) As sEDWallDetQuad.sEDBarCallData()
        Dim aBarCallCount As Integer
        Dim aRotate, aCAng As Double
        Dim aBarEdgeCover As Double = 1
        Dim aBarCalls As sEDWallDetQuad.sEDBarCallData()
        Dim aBarDesig As String
        Dim aBarDia As Double

        Dim aCornerOffset As Double = 6
        Dim aYCo As Double = 6
        Dim aT As Double

        Dim aBarLEnd As Double = inL
        Dim aL As Double
        Dim aShortEndBarL As Double = 24
        Dim aOverEndBarL As Double = 12
        Dim aBarOverSupport As Double = 6
        Dim aBendR As Double
        Dim aBendOffset As Double = 2.5

        ' Bars here use entry 2 of the rebar set, not BarDesig.
        aBarDia = cApp.RebarSet.Dia(2)
        aBarDesig = cApp.RebarSet.Desig(2)

        aT = Thickness
        Dim aCLTOff As Double = Thickness / 2
        aBendR = aT - (2 * aBarEdgeCover)

        aRotate = PanelCL.AngleDeg()

        Dim aBar1, aBar2, aBar3 As New sEDWallDetQuad.sEDBarCallData

        ' Face offsets of the bars: Thickness 8 gives −4 + 1 = −3 and 4 − 1 = 3.
        Dim aBarY1 As Double = -aCLTOff + aBarEdgeCover
        Dim aBarY2 As Double = aCLTOff - aBarEdgeCover

        ' The first two bands build identical bars; only widths over 144 add the separate straight
        ' face bars at Closed edges.
        If aBarLEnd <= (aShortEndBarL * 3) Then

            Select Case inEdge.EdgeType
                Case WallPanelEdgeTypes.Closed
                    ' Closed end: a U bar starting 1 in from the end with length (inL + 24) / 2;
                    ' for inL 60 that is 42, reaching to X 43.
                    aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                Case WallPanelEdgeTypes.Junction
                    aCAng = inEdge.CLine.AngleDeg()
                    aL = inEdge.Thickness / 2
                    ' Inline means the edge's centre-line angle is within 5 degrees of PanelCL's.
                    If Math.Abs(aCAng - aRotate) <= 5 Then 'inline
                        ' A thinner inline neighbour gets the closed-end U bar. An equal or
                        ' thicker one gets straight bars on both faces reaching 24 back into it,
                        ' Cut there and Curtail at the far end.
                        If inEdge.Thickness < Thickness Then
                            aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                        Else
                            ' Length inL / 2 + 24 starting at X −24 ends at inL / 2, the quad's
                            ' middle: for inL 60 that is length 54 from −24 to 30.
                            aBar2 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY1, aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                            aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.None)
                            aBar3 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY2, aCornerOffset, aBarY2, aCornerOffset, aYCo)
                            aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                        End If
                    Else
                        ' Crossing junction: the same-length U bar starts inside the crossing wall
                        ' at −aL + 1, aL being half that wall's thickness; a 10-thick wall puts it
                        ' at X −4.
                        aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, -aL + aBarEdgeCover, aBarY1, aCornerOffset + aL, aBarY2, aCornerOffset, aYCo)
                    End If
                Case Else
            End Select

        ElseIf aBarLEnd > (aShortEndBarL * 3) And aBarLEnd <= aShortEndBarL * 6 Then

            Select Case inEdge.EdgeType
                Case WallPanelEdgeTypes.Closed
                    aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                Case WallPanelEdgeTypes.Junction
                    aCAng = inEdge.CLine.AngleDeg()
                    aL = inEdge.Thickness / 2
                    If Math.Abs(aCAng - aRotate) <= 5 Then
                        If inEdge.Thickness < Thickness Then
                            aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                        Else
                            aBar2 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY1, aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                            aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.None)
                            aBar3 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY2, aCornerOffset, aBarY2, aCornerOffset, aYCo)
                            aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                        End If
                    Else
                        aBar1 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd + aShortEndBarL) / 2, -aL + aBarEdgeCover, aBarY1, aCornerOffset + aL, aBarY2, aCornerOffset, aYCo)
                    End If
                Case Else
            End Select

        Else

            ' Over 144, the end U bar is 36 long and the face bars start at 12, overlapping it.
            ' aBar23X works out to inL / 2: for inL 180, (180 − 24) / 2 + 12 = 90, so the face
            ' bars run from 12 to 102.
            Dim aBar1EndX As Double = aShortEndBarL + aOverEndBarL
            Dim aBar23X As Double = ((aBarLEnd - aShortEndBarL) / 2) + (aShortEndBarL / 2)
            Select Case inEdge.EdgeType
                Case WallPanelEdgeTypes.Closed
                    aBar1 = New sEDWallDetQuad.sEDBarCallData(aBar1EndX, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                    aBar2 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aOverEndBarL, aBarY1, aBar1EndX + aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                    aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.None)
                    aBar3 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aOverEndBarL, aBarY2, aBar1EndX + aCornerOffset, aBarY2, aCornerOffset, aYCo)
                    aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                ' Continuous edges leave all three bars at L 0, as does any edge type without a
                ' case, so that end contributes no bars.
                Case WallPanelEdgeTypes.Continuous
                    Dim aEL As Double = Math.Min(inEdge.CLine.Length, aShortEndBarL)
                    If Math.Abs(inEdge.Thickness - Thickness) <= 1 And TOffset = inEdge.TOffset Then

                    End If
                Case WallPanelEdgeTypes.Junction
                    aCAng = inEdge.CLine.AngleDeg()
                    aL = inEdge.Thickness / 2
                    If Math.Abs(aCAng - aRotate) <= 5 Then 'inline
                        If inEdge.Thickness < Thickness Then
                            aBar1 = New sEDWallDetQuad.sEDBarCallData(aBar1EndX, aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                            aBar2 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aOverEndBarL, aBarY1, aBar1EndX + aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                            aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.None)
                            aBar3 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aOverEndBarL, aBarY2, aBar1EndX + aCornerOffset, aBarY2, aCornerOffset, aYCo)
                            aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                        Else
                            aBar2 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY1, aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                            aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.None)
                            aBar3 = New sEDWallDetQuad.sEDBarCallData((aBarLEnd / 2) + aShortEndBarL, -aShortEndBarL, aBarY2, aCornerOffset, aBarY2, aCornerOffset, aYCo)
                            aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Cut, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                        End If
                    Else
                        ' Crossing junction over 144: the U bar grows by aL and starts at −aL + 1,
                        ' and the face bars start at aL + 12.
                        aBar1 = New sEDWallDetQuad.sEDBarCallData(aBar1EndX + aL, -aL + aBarEdgeCover, aBarY1, aCornerOffset, aBarY1, -aCornerOffset, -aYCo)
                        aBar2 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aL + aOverEndBarL, aBarY1, aCornerOffset, aBarY1, aCornerOffset, -aYCo)
                        aBar2.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.None)
                        aBar3 = New sEDWallDetQuad.sEDBarCallData(aBar23X, aL + aOverEndBarL, aBarY2, aCornerOffset, aBarY2, aCornerOffset, aYCo)
                        aBar3.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.Straight, RebarEndCodes.Curtail, RebarEndCodes.Curtail, FlipAxisTypes.GlobalX)
                    End If
                Case Else
            End Select
        End If


        aBarCallCount = 0
        ReDim aBarCalls(aBarCallCount)
        ' Only bars given a positive length are kept, in the order U bar, negative-face bar,
        ' positive-face bar.
        If aBar1.L > 0 Then
            aBarCallCount += 1
            ReDim Preserve aBarCalls(aBarCallCount)
            ' aBar1 gets its shape only here, always as a U bar.
            aBar1.AssignBarShapeData(aBarDesig, aBarDia, RebarShapeCodes.UEqual, FlipAxisTypes.None)
            aBarCalls(aBarCallCount) = aBar1
        End If
        If aBar2.L > 0 Then
            aBarCallCount += 1
            ReDim Preserve aBarCalls(aBarCallCount)
            aBarCalls(aBarCallCount) = aBar2
        End If
        If aBar3.L > 0 Then
            aBarCallCount += 1
            ReDim Preserve aBarCalls(aBarCallCount)
            aBarCalls(aBarCallCount) = aBar3
        End If

        Return aBarCalls
    End Function

    ''' <summary>
    ''' Other design types return the default result.
    ''' </summary>
    Private Function GenerateVerticalRebarCallsInPlan() As sEDRebarExtCall
        Select Case DesignType
            Case WallDesignTypes.SDSection: Return GenerateVerticalRebarCallsInPlanForSDSectionDesign()
            Case WallDesignTypes.Uniform: Return GenerateVerticalRebarCallsInPlanForUniformDesign()
        End Select
    End Function

    ''' <summary>
    ''' Vertical bars of a uniform pier quad in plan: two dot rows of evenly spread bars, one near
    ''' each face, plus an extra column of paired bars at each Closed or crossing-junction end.
    ''' Positions are worked out from the quad's left edge and then shifted by MinX.
    ''' </summary>
    Private Function GenerateVerticalRebarCallsInPlanForUniformDesign() As sEDRebarExtCall

        Dim aCallCount, iCall As Integer
        Dim aBarEdgeCover As Double = 1
        Dim aBarCalls As New sLineDotCalls(2)

        Dim aBarDesig, aBottomBarDesig As String
        Dim aBarDia As Double

        Dim aCutOffL As Double = 6
        Dim aCutOffR As Double = 6
        ' This 0.5 sets the end-column offsets below; it is replaced by a bar-size value before
        ' the dot rows are placed, so the columns keep the 0.5.
        Dim aBarSpaceAlongW As Double = 0.5
        Dim aBarEndOffset As Double = 2
        Dim aStartEdge, aEndEdge As sEDWallPanelEdge
        Dim aRotate, aCAng, aL As Double
        Dim aMxSpc As Double = 3 'max space in bottom bars
        Dim aBounds As New sBounds2D(0)
        Quad.UpdateBounds(aBounds)
        Dim aPierL As Double = aBounds.Width
        Dim iBarColumn2, iBarColumn3 As Integer
        Dim aT As Double
        Dim aDim As Double
        Dim aAreaD As Double


        aT = Thickness
        Dim aCLTOff As Double = Thickness / 2
        aDim = aT - (2 * aBarEdgeCover)

        aRotate = PanelCL.AngleDeg()

        aStartEdge = Edges(WallEdgeLocations.AtStart)
        aEndEdge = Edges(WallEdgeLocations.AtEnd)

        aBarDesig = cApp.RebarSet.Desig(4)
        aBottomBarDesig = cApp.RebarSet.Desig(4)

        Dim aS1Dist As Double
        Dim aS2Dist As Double
        Dim aS3Dist As Double
        Dim aL2 As Double
        Dim aR12 As Double
        ' Start edge: aS1Dist is where the dot rows begin. A column (iBarColumn2 = 2) is added for
        ' a Closed edge at 1 + 2 × 0.5 = 2, or inside a crossing wall at −aL + 2. Inline junctions
        ' and Continuous edges add no column, and an edge type without a case leaves aS1Dist at 0.
        Select Case aStartEdge.EdgeType
            Case WallPanelEdgeTypes.Closed
                aS1Dist = aBarEndOffset
                iBarColumn2 = 2
                aS3Dist = aBarEdgeCover + aBarSpaceAlongW * 2
            Case WallPanelEdgeTypes.Continuous
                aS1Dist = aBarEndOffset
            Case WallPanelEdgeTypes.Junction
                aCAng = aStartEdge.CLine.AngleDeg()
                aL = aStartEdge.Thickness / 2
                If Math.Abs(aCAng - aRotate) <= 5 Then 'inline
                    aS1Dist = aBarEndOffset
                Else
                    aS1Dist = aL + aBarEdgeCover * 2
                    iBarColumn2 = 2
                    aS3Dist = -aL + aBarEdgeCover + aBarSpaceAlongW * 2
                End If
        End Select

        ' The end edge follows the same pattern. The rows end at W − 2 for Closed, Continuous and
        ' inline edges, with a Closed column at W − 2. For a crossing wall the rows end at W − aL
        ' − 2 and the column sits at W + aL − 2.
        Select Case aEndEdge.EdgeType
            Case WallPanelEdgeTypes.Closed
                aS2Dist = aPierL - aBarEndOffset
                iBarColumn3 = 2
                aR12 = aPierL - (aBarEdgeCover + aBarSpaceAlongW * 2)
            Case WallPanelEdgeTypes.Continuous
                aS2Dist = aPierL - aBarEndOffset
            Case WallPanelEdgeTypes.Junction
                aCAng = aEndEdge.CLine.AngleDeg()
                aL = aEndEdge.Thickness / 2
                If Math.Abs(aCAng - aRotate) <= 5 Then 'inline
                    aS2Dist = aPierL - aBarEndOffset
                Else
                    aS2Dist = aPierL - aL - aBarEdgeCover * 2
                    iBarColumn3 = 2
                    aR12 = aPierL + aL - aBarEdgeCover - aBarSpaceAlongW * 2
                End If
        End Select

        Dim aText1 As String = ""

        ' The callout text is the quad's own BarDesig, while the column dots use the size of rebar
        ' set entry 4.
        aText1 = BarDesig


        Try

            'get AsTot for top of steel
            aAreaD = (AstTot * aPierL * Thickness) / 2 'area of pair of bars over either end
            ' Same count rule as the uniform elevation view. A zero BarArea makes the quotient
            ' infinite, so CInt throws. The Catch swallows the error and aCallCount stays 0, which
            ' makes the result below empty.
            aCallCount = CInt(Math.Ceiling(aAreaD / BarArea))
            ' Keeping at least two bars also keeps aCallCount − 1 below from being zero.
            aCallCount = Math.Max(aCallCount, 2)  'don't know why but need to do this
            ' Example: Closed ends on a 48 width give aS1Dist 2 and aS2Dist 46, so aL is 44.
            aL = aS2Dist - aS1Dist
            aL2 = aL / (aCallCount - 1)
            ' This spacing rule gives, for aL = 44 and 3 bars, a first pass of 22, then 22 × 2 / 3
            ' = 14.67. The dots land at about 9.33, 24 and 38.67 from the quad's left edge.
            aL2 = aL2 * (aCallCount - 1) / aCallCount
            ' Used both as the dot diameter and as the extra inset of each row from its face;
            ' BarArea 0.31 gives √0.31 × 4 / 3.14 ≈ 0.71.
            aBarSpaceAlongW = Math.Sqrt(BarArea) * 4 / 3.14

            ' The first row lies near the negative face: Thickness 8 gives −4 + 1 + 0.71 ≈ −2.29.
            Dim aY As Double = -aCLTOff + aBarEdgeCover + aBarSpaceAlongW

            Dim aPts As New sPoints2D(aCallCount)
            'generate call out #1, bars along top

            For iCall = 1 To aCallCount
                aPts.Points(iCall).X = (iCall - 1) * aL2 + aS1Dist + aL2 / 2
                aPts.Points(iCall).Y = aY
                aPts.Points(iCall).Dia = aBarSpaceAlongW
            Next iCall

            'Call to co for this call
            aY -= (aCutOffR * 2)
            Dim aOneCo As New sCallOut2D
            Dim aBarCall As New sLineDotCall

            ' The two-dot callout takes the first and last dots, with leader points 12 further out
            ' past the face at the same X values.
            aOneCo.MakeTwoDotCall(aText1, aPts(1), aPts(aCallCount), New sPoint2D(aPts.Points(1).X, aY), New sPoint2D(aPts.Points(aCallCount).X, aY))
            aBarCall = New sLineDotCall(aOneCo, aPts)
            aBarCall.Move(aBounds.MinX, 0)
            aBarCalls(1) = aBarCall

            'generate call out #2, bottom bars
            aY = aCLTOff - aBarEdgeCover - aBarSpaceAlongW

            aPts = New sPoints2D(aCallCount)
            For iCall = 1 To aCallCount
                aPts.Points(iCall).X = (iCall - 1) * aL2 + aS1Dist + aL2 / 2
                aPts.Points(iCall).Y = aY
                aPts.Points(iCall).Dia = aBarSpaceAlongW
            Next iCall

            'Call to co for this call
            aY += (aCutOffR * 2)
            ' The second row's leader points lie 12 past the positive face.
            aOneCo.MakeTwoDotCall(aText1, aPts(1), aPts(aCallCount), New sPoint2D(aPts.Points(1).X, aY), New sPoint2D(aPts.Points(aCallCount).X, aY))
            aBarCall = New sLineDotCall(aOneCo, aPts)
            aBarCall.Move(aBounds.MinX, 0)
            aBarCalls(2) = aBarCall

            'aBarCalls.Items complete for Centre of pier, lets do the columns of paired bars at ends of pier
            aCallCount = 2 'neglect centre rebar line

            'overdim the top and botton coz can't get it right here
            aT -= 2 * (aBarEdgeCover + aBarSpaceAlongW * 2)

            ' From here aCallCount counts the filled call slots, starting from the two rows. aT is
            ' now the thickness less 2 × (1 + 2 × bar size): Thickness 8 with 0.71 leaves 8 − 4.84
            ' ≈ 3.16 for the column slots.
            If iBarColumn2 > 0 Then 'column
                aCallCount += 1
                ' The slot points over aT are rotated by 90 and used as the dots, each sized from
                ' rebar set entry 4.
                Dim aBarSlots2 As New sSDXSBarSlots(aT, iBarColumn2, aMxSpc)
                aBarSlots2.Rotate(90)
                aPts = aBarSlots2.Slots
                Dim aL3 As Integer = aBarSlots2.Slots.Count
                For iCall = 1 To aL3
                    aPts.Points(iCall).Dia = cApp.RebarSet.Dia(aBarDesig)
                Next iCall
                'Call to co for this call

                aOneCo = New sCallOut2D(aBarDesig, 0, -aT / 2, -aCutOffL, aT + aCutOffR)
                ' The start column's callout is offset 6 toward smaller X; the end column's is
                ' offset 6 toward larger X.
                aBarCall = New sLineDotCall(aOneCo, aPts)
                aBarCall.Move(aBounds.MinX + aS3Dist, 0)
                ' Items grows by one per column, so the result holds 2, 3 or 4 calls.
                ReDim Preserve aBarCalls.Items(aCallCount)
                aBarCalls.Items(aCallCount) = aBarCall
            End If

            If iBarColumn3 > 0 Then 'column
                aCallCount += 1
                Dim aBarSlots3 As New sSDXSBarSlots(aT, iBarColumn3, aMxSpc)
                aBarSlots3.Rotate(90)
                aPts = aBarSlots3.Slots
                Dim aL4 As Integer = aBarSlots3.Slots.Count
                For iCall = 1 To aL4
                    aPts.Points(iCall).Dia = cApp.RebarSet.Dia(aBottomBarDesig)
                Next iCall
                'Call to co for this call
                aOneCo = New sCallOut2D(aBarDesig, 0, -aT / 2, aCutOffL, aT + aCutOffR)
                aBarCall = New sLineDotCall(aOneCo, aPts)
                aBarCall.Move(aBounds.MinX + aR12, 0)
                ReDim Preserve aBarCalls.Items(aCallCount)
                aBarCalls.Items(aCallCount) = aBarCall
            End If

        Catch ex As Exception

        End Try

        ' aCallCount is below 2 only when the Try failed before a count was set; a failure after
        ' that keeps whatever calls were already stored.
        If aCallCount < 2 Then
            aBarCalls = New sLineDotCalls(0)
        End If
        ' Exts is never set here, so uniform plan views add callouts but no extents.
        Dim aInPlanBarCalls As New sEDRebarExtCall()
        aInPlanBarCalls.Calls = aBarCalls
        Return aInPlanBarCalls
    End Function

    Private Function GenerateVerticalRebarCallsInPlanForSDSectionDesign() As sEDRebarExtCall
        Dim aRebarCalls As sEDRebarExtCall
        Dim iSect As Integer = 0
        Try
            ' Same lookup as the elevation SDSection path: the text ID becomes an index into
            ' WallSections, and any failure yields the default result.
            iSect = WallSectID
            Dim aModel As New sEDModel : aModel = cAppDet.DetModel.GetSDModel()
            Dim aSect As sEDWallSection
            aSect = aModel.WallSections(iSect)
            aRebarCalls = aSect.GetRebarExtCallInPlanForDetQuad(Me)
        Catch ex As Exception
        End Try
        Return aRebarCalls
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Reports a match level, not an ordering: PartailMatch when DesignType matches and
        ' Direction is equal by cApp.IsEqual, otherwise None. An obj that is not a sEDWallDetQuad
        ' fails the cast, and the Catch leaves None.
        Dim aReturn As ObjectCompareResults = ObjectCompareResults.None
        Dim aMag As Double
        Dim aOtherDQ As sEDWallDetQuad
        Try
            aOtherDQ = obj
            aMag = cApp.Tol.PointMerge
            If DesignType = aOtherDQ.DesignType Then
                Dim aSameAngles As Boolean = False
                If cApp.IsEqual(Direction, aOtherDQ.Direction) Then
                    aSameAngles = True
                End If
                If aSameAngles Then aReturn = ObjectCompareResults.PartailMatch
            End If

        Catch ex As Exception

        End Try
        Return aReturn
    End Function
End Structure

''' <summary>
''' List of quads kept 1-based: Items(0) is a placeholder and Count is the upper bound, so New(3)
''' gives three usable slots, 1 to 3.
''' </summary>
Public Structure sEDWallDetQuads
    Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub
    Public Items() As sEDWallDetQuad

    Public Function Count() As Integer
        ' While Items is still Nothing the function falls through and returns 0.
        If Items IsNot Nothing Then
            Return Items.GetUpperBound(0)
        End If
    End Function

    Default Public Property Item(ByVal Index As Integer) As sEDWallDetQuad
        Get
            ' Indexes outside 0 to Count return a default quad on Get and are ignored on Set.
            If Index < 0 OrElse Index > Count() Then Exit Property
            Return Items(Index)
        End Get
        Set(ByVal value As sEDWallDetQuad)
            If Index < 0 OrElse Index > Count() Then Exit Property
            Items(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal inObj As sEDWallDetQuad)
        Dim aNX As Integer = Count() + 1
        ' Grows the array by one per call; on an empty list this creates slots 0 and 1 and fills
        ' slot 1.
        ReDim Preserve Items(aNX)
        Items(aNX) = inObj
    End Sub

    Public Sub Add(ByVal inObjs As sEDWallDetQuads)
        Dim aCount2 As Integer = inObjs.Count
        Dim aCount1 As Integer = Count()
        Dim iDQ As Integer
        ' Appends inObjs slots 1 to its Count after the current last slot; its slot 0 is not
        ' copied.
        ReDim Preserve Items(aCount1 + aCount2)
        For iDQ = 1 To aCount2
            Items(aCount1 + iDQ) = inObjs.Item(iDQ)
        Next iDQ
    End Sub

    Public Function GenerateRebarCallsInElevation(ByVal inYBar As Double) As sEDRebarExtCall
        Dim aDQ As Integer = Count()
        Dim aBarCalls As New sEDRebarExtCall
        ' Each quad's extents and calls are appended in list order through sEDRebarExtCall.Add.
        For iDQ = 1 To aDQ
            aBarCalls.Add(Items(iDQ).GenerateRebarCallsInElevation(inYBar))
        Next iDQ

        Return aBarCalls
    End Function

    ''' <summary>
    ''' inZOffset is the plan level in the panel's elevation frame, whose base is 0.
    ''' </summary>
    Public Function GenerateRebarCallsInPlan(Optional ByVal inZOffset As Double = 0) As sEDRebarExtCall
        Dim aDQ As Integer = Count()
        Dim aBarCalls As New sEDRebarExtCall
        Dim aBounds As sBounds2D
        For iDQ = 1 To aDQ
            aBounds = New sBounds2D(0)
            Items(iDQ).Quad.UpdateBounds(aBounds)
            ' Only quads whose bottom lies within 12 of inZOffset are drawn; with inZOffset 0, a
            ' quad at MinY 10 is included and one at MinY 12 is not.
            If Math.Abs(aBounds.MinY - inZOffset) < (1 * 12) Then
                aBarCalls.Add(Items(iDQ).GenerateRebarCallsInPlan())
            End If
        Next iDQ

        Return aBarCalls
    End Function
End Structure

''' <summary>
''' Pairs the rebar extents used by the schedule with the drawn line-and-dot callouts, so one result
''' can be merged from many quads.
''' </summary>
Public Structure sEDRebarExtCall
    Public Exts As sRebarExtents
    Public Calls As sLineDotCalls

    Public Sub Add(ByVal inVal As sEDRebarExtCall)
        ' Appends inVal's extents and calls to this value's own lists.
        Exts.Add(inVal.Exts)
        Calls.Add(inVal.Calls)
    End Sub

End Structure

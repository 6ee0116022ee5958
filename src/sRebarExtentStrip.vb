' Describes a strip of parallel straight bars laid across a width of YLeft + YRight about a centre
' line. The bars can be split by percentage between two bar shapes. The strip becomes plan
' callouts, a section callout, one plan line per bar and bar-schedule entries. Bar positions are
' offsets from CLine.Pt1, so Move and RotateZ only touch CLine, while the callout and bar-line
' methods rebuild geometry from the offsets, counts and CallX/BarY fractions. GetCalloutInPlan
' writes its non-negative arguments back into CallX, BarY and BarDy, and ReadFromXML needs the bar
' ends before the Rebar1 and Rebar2 nodes, the order WriteToXML writes them.
Option Compare Text

''' <summary>
''' As a Structure it is copied on assignment, so a method called on a copy changes only that copy's
''' fields.
''' </summary>
Public Structure sRebarExtentStrip
  Implements iRebarExtent

  Private myIDName As String
  Private myAlive As Boolean
  Private myFLipX As Boolean
  Private myFLipY As Boolean
  Private myTag As String
  Private myParentTag As String
  ''' <summary>
  ''' Blank means the default type name, which the ExtType getter fills in on first read.
  ''' </summary>
  Private myType As String
  ''' <summary>
  ''' When True, GenerateAllBarsAsLines returns no lines and AssignBarMark adds nothing to the
  ''' schedule.
  ''' </summary>
  Private myHideInExts As Boolean

  ''' <summary>
  ''' Pt1 is the origin of the local frame: bar ends and callout points are offsets from its X and
  ''' Y, and GetCalloutInSection also uses its Z.
  ''' </summary>
  Public CLine As sLine3D
  ''' <summary>
  ''' Total bars across the full width; Spacing divides the width by it.
  ''' </summary>
  Public NumbBarsTot As Integer
  ''' <summary>
  ''' Bar ends are X offsets from CLine.Pt1.X; bar 2 is drawn only when Bar2X2 is greater than
  ''' Bar2X1.
  ''' </summary>
  Public Bar1X1 As Double
  Public Bar1X2 As Double
  Public Bar2X1 As Double
  Public Bar2X2 As Double
  ''' <summary>
  ''' Percentage of NumbBarsTot placed as Rebar1; zero or less puts every bar on Rebar1.
  ''' </summary>
  Public Bar1Perc As Double
  ''' <summary>
  ''' Width on each side of the centre line; GenerateAllBarsAsLines spreads bars from Pt1.Y - YLeft
  ''' to Pt1.Y + YRight.
  ''' </summary>
  Public YLeft As Double
  Public YRight As Double
  ''' <summary>
  ''' Fraction along bar 1 (0 at Bar1X1, 1 at Bar1X2) where the plan callout sits.
  ''' </summary>
  Public CallX As Double
  ''' <summary>
  ''' Fraction across the width, measured from -YLeft, where the plan bars are drawn.
  ''' </summary>
  Public BarY As Double
  Public BarDy As Double
  ''' <summary>
  ''' Stored, copied by Duplicate and written to XML; nothing else here reads it.
  ''' </summary>
  Public ReqAstMax As Double
  Public Rebar1 As sRebarShape
  Public Rebar2 As sRebarShape
  ''' <summary>
  ''' Read back from XML by name, falling back to WithinLimits when the text does not parse.
  ''' </summary>
  Public AstLimitCheck As RebarAstSelectionChecks

'*******************************************************************************************
'Properties and Structures specific to this type.

  Public Function NumbBars1() As Integer
    ' The Double product is rounded to the Integer result, halves going to the even number: 35% of
    ' 10 bars is 3.5 and gives 4, while 25% of 10 is 2.5 and gives 2.
    If Bar1Perc > 0 Then
      NumbBars1 = Bar1Perc * NumbBarsTot / 100
    Else : NumbBars1 = NumbBarsTot
    End If
  End Function

  Public Function NumbBars2() As Integer
    ' The remainder after bar 1; zero when Bar1Perc is zero or less, or when it is 100.
    NumbBars2 = NumbBarsTot - NumbBars1()
  End Function

  ''' <summary>
  ''' Width per bar, for example (600 + 400) / 10 = 100; zero with no bars, which makes
  ''' AssignBarMark add nothing.
  ''' </summary>
  Public Function Spacing() As Double
    Spacing = 0
    If NumbBarsTot > 0 Then
      Spacing = (YLeft + YRight) / NumbBarsTot
    End If
  End Function


  ''' <summary>
  ''' Bars inNumbBars of inRebar across the strip from -inYLeft to +inYRight of inCLine, running
  ''' from inX1 to inX2 measured from inCLine.Pt1.X. inCallX and inBarY place the callout as
  ''' fractions of the bar length and of the strip width; inBarDy keeps its leader inside the width.
  ''' Bar 2 (Rebar2, Bar2X1, Bar2X2) is set by the caller when the bars are split.
  ''' </summary>
  Public Sub New(ByVal inIDName As String, ByVal inRebar As sRebarShape, ByVal inNumbBars As Integer, _
                 ByVal inCLine As sLine2D, ByVal inYLeft As Double, ByVal inYRight As Double, _
                 ByVal inX1 As Double, ByVal inX2 As Double, _
                 ByVal inCallX As Double, ByVal inBarY As Double, ByVal inBarDy As Double)
    myIDName = inIDName
    myAlive = True
    Rebar1 = inRebar
    NumbBarsTot = inNumbBars
    ' The plan line's points are lifted to its LevelZ so the section callout has a Z to place
    ' against. Bar1Perc stays 0 here, so every bar is Rebar1 until a caller sets it.
    CLine.Pt1 = New sPoint3D(inCLine.Pt1.X, inCLine.Pt1.Y, inCLine.LevelZ)
    CLine.Pt2 = New sPoint3D(inCLine.Pt2.X, inCLine.Pt2.Y, inCLine.LevelZ)
    YLeft = inYLeft
    YRight = inYRight
    Bar1X1 = inX1
    Bar1X2 = inX2
    CallX = inCallX
    BarY = inBarY
    BarDy = inBarDy
  End Sub

  Public Property ExtType() As String Implements iRebarExtent.ExtType
    Get
      ' The getter stores the default into the field, so a strip whose type was never set reports
      ' the default name.
      If myType = "" Then myType = "RebarExtentStrip"
      ExtType = myType
    End Get
    Set(ByVal value As String)
      myType = value
    End Set
  End Property

  Public Property HideInExtents() As Boolean Implements iRebarExtent.HideInExtents
    Get
      HideInExtents = myHideInExts
    End Get
    Set(ByVal value As Boolean)
      myHideInExts = value
    End Set
  End Property

  ''' <summary>
  ''' Finds where a bar at height inY starts against the quad's start edge. For a polyline of more
  ''' than four points it uses vertices 1 to 4 directly. A bar starting right of vertices 1 and 2
  ''' keeps inX1. Otherwise the edge through the bracketing vertices gives X at inY. For other quads
  ''' it intersects the bar, passed through ExpandShrink(5, 5, True), with every quad edge and takes
  ''' the smallest X found.
  ''' </summary>
  Private Function GetBarStartForAllBarsinQuad(ByVal inX1 As Double, ByVal inX2 As Double, _
              ByVal inY As Double, ByVal inQuad As sDetailTrapezoid, inBound As sBounds2D) As Double

    Dim lOffset As Double
    ' How far the bar start stands off the quad's bounds. It is added back to the edge X when the
    ' quad continues at its start, so the bar keeps its run into the next quad: inX1 90 and MinX
    ' 100 give -10, and an edge at 120 then gives 110.
    lOffset = inX1 - inBound.MinX
    If inQuad.Quad.Points.Count > 4 Then  'Special - process pline differently.
      If inX1 > inQuad.Quad.Points.Coordinates(1).X And inX1 > inQuad.Quad.Points.Coordinates(2).X Then
        GetBarStartForAllBarsinQuad = inX1
        Exit Function
      ElseIf inY > inQuad.Quad.Points.Coordinates(1).Y And inY < inQuad.Quad.Points.Coordinates(2).Y Then
        'On right side of quad.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(1), _
            inQuad.Quad.Points.Coordinates(2))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        ' Only a continuing start edge, or a quad above or below that matches this quad's surface,
        ' carries the offset; None and SlabEdge stop the bar on the edge itself.
        Select Case inQuad.ContAtStart
          Case Is = DetQuadEdgeTypes.QuadSame, DetQuadEdgeTypes.Expand
            lValue += lOffset
          Case Is = DetQuadEdgeTypes.QuadAbove
            If inQuad.Location = SurfaceLocations.Top Then
              lValue += lOffset
            End If
          Case Is = DetQuadEdgeTypes.QuadBelow
            If inQuad.Location = SurfaceLocations.Bottom Then
              lValue += lOffset
            End If
          Case Is = DetQuadEdgeTypes.None
          Case Is = DetQuadEdgeTypes.SlabEdge
        End Select
        GetBarStartForAllBarsinQuad = lValue
        Exit Function
      ElseIf inY < inQuad.Quad.Points.Coordinates(1).Y And inY > inQuad.Quad.Points.Coordinates(4).Y Then
        'On left above CLine.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(1), _
            inQuad.Quad.Points.Coordinates(4))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        GetBarStartForAllBarsinQuad = lValue
        Exit Function
      ElseIf inY > inQuad.Quad.Points.Coordinates(2).Y And inY < inQuad.Quad.Points.Coordinates(3).Y Then
        'On left below CLine.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(2), _
            inQuad.Quad.Points.Coordinates(3))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        GetBarStartForAllBarsinQuad = lValue
        Exit Function
      End If
    Else
      Dim lLines As sLines2D = inQuad.Quad.GetLines
      Dim lBar As New sLine2D(inX1, inY, inX2, inY)
      lBar.ExpandShrink(5, 5, True)
      ' With no intersection the result stays Single.MaxValue, which fails the caller's lEdge <
      ' lX2 test, so the bar keeps its own start.
      Dim lShortest As Double = Single.MaxValue
      For Index As Integer = 1 To lLines.Count
        Dim lPoints() As sPoint2D
        If mVectors.SegmentIntersection2D(lBar, lLines.Coordinates(Index), lPoints) = LineLineChecks.Intersect Then
          lShortest = Math.Min(lShortest, lPoints(1).X)
        End If
      Next
      GetBarStartForAllBarsinQuad = lShortest

      Exit Function
    End If
  End Function


  ''' <summary>
  ''' Mirror of GetBarStartForAllBarsinQuad for the end of the bar. Vertices 3 and 4 bound the early
  ''' exit and the continuing edge, ContAtEnd decides the offset, and the non-polyline case takes
  ''' the largest intersection X.
  ''' </summary>
  Private Function GetBarEndForAllBarsinQuad(ByVal inX1 As Double, ByVal inX2 As Double, _
                                   ByVal inY As Double, ByVal inQuad As sDetailTrapezoid, ByVal inBound As sBounds2D) As Double
    Dim lOffset As Double
    ' Offset of the bar end past MaxX, handled as at the start: inX2 1010 with MaxX 1000 gives +10
    ' on the edge X.
    lOffset = inX2 - inBound.MaxX
    If inQuad.Quad.Points.Count > 4 Then  'Special - process pline differently.
      If inX2 < inQuad.Quad.Points.Coordinates(3).X And inX2 < inQuad.Quad.Points.Coordinates(4).X Then
        GetBarEndForAllBarsinQuad = inX2
        Exit Function
      ElseIf inY > inQuad.Quad.Points.Coordinates(4).Y And inY < inQuad.Quad.Points.Coordinates(3).Y Then
        'On right side of quad.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(4), _
            inQuad.Quad.Points.Coordinates(3))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        Select Case inQuad.ContAtEnd
          Case Is = DetQuadEdgeTypes.QuadSame, DetQuadEdgeTypes.Expand
            lValue += lOffset
          Case Is = DetQuadEdgeTypes.QuadAbove
            If inQuad.Location = SurfaceLocations.Top Then
              lValue += lOffset
            End If
          Case Is = DetQuadEdgeTypes.QuadBelow
            If inQuad.Location = SurfaceLocations.Bottom Then
              lValue += lOffset
            End If
          Case Is = DetQuadEdgeTypes.None
          Case Is = DetQuadEdgeTypes.SlabEdge
        End Select
        GetBarEndForAllBarsinQuad = lValue
        Exit Function
      ElseIf inY < inQuad.Quad.Points.Coordinates(4).Y And inY > inQuad.Quad.Points.Coordinates(1).Y Then
        'On left above CLine.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(1), _
            inQuad.Quad.Points.Coordinates(4))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        GetBarEndForAllBarsinQuad = lValue
        Exit Function
      ElseIf inY > inQuad.Quad.Points.Coordinates(3).Y And inY < inQuad.Quad.Points.Coordinates(2).Y Then
        'On left below CLine.
        Dim lRightLine As New sLine2D(inQuad.Quad.Points.Coordinates(2), _
            inQuad.Quad.Points.Coordinates(3))
        Dim lValue As Double = lRightLine.GetXForY(inY)
        GetBarEndForAllBarsinQuad = lValue
        Exit Function
      End If
    Else
      Dim lLines As sLines2D = inQuad.Quad.GetLines
      Dim lBar As New sLine2D(inX1, inY, inX2, inY)
      lBar.ExpandShrink(5, 5, True)
      ' No intersection leaves -Single.MaxValue, which fails the caller's lEdge > lX1 test.
      Dim lLongest As Double = -Single.MaxValue
      For Index As Integer = 1 To lLines.Count
        Dim lPoints() As sPoint2D
        If mVectors.SegmentIntersection2D(lBar, lLines.Coordinates(Index), lPoints) = LineLineChecks.Intersect Then
          lLongest = Math.Max(lLongest, lPoints(1).X)
        End If
      Next
      GetBarEndForAllBarsinQuad = lLongest

      Exit Function
    End If
  End Function


  Public Function GetPlanCLine() As sLine2D

    ' Drops Z, giving the centre line in plan.
    GetPlanCLine = New sLine2D(CLine.Pt1.ToPoint2D, CLine.Pt2.ToPoint2D)
  End Function

  Public Property FlipX() As Boolean Implements iRebarExtent.FlipX
    Get
      FlipX = myFLipX
    End Get
    Set(ByVal value As Boolean)
      myFLipX = value
    End Set
  End Property

  Public Property FlipY() As Boolean Implements iRebarExtent.FlipY
    Get
      FlipY = myFLipY
    End Get
    Set(ByVal value As Boolean)
      myFLipY = value
    End Set
  End Property

  Public Function GetCalloutInElevation(ByVal inCallX As Double, ByVal inDx As Double, _
              ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall Implements iRebarExtent.GetCalloutInElevation
  End Function

  Public Function GetCallOutPlanLocationLocal() As sPoint2D

    ' Local callout point relative to CLine.Pt1. Bar1X1 0, Bar1X2 5000 and CallX 0.5 give X 2500;
    ' YLeft 600, YRight 400 and BarY 0.25 give Y -600 + 250 = -350.
    Dim lX As Double = Bar1X1 + (Bar1X2 - Bar1X1) * CallX
    Dim lY As Double = -YLeft + (YLeft + YRight) * BarY
    GetCallOutPlanLocationLocal = New sPoint2D(lX, lY)
  End Function

  Public Function GetCalloutInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, _
                   ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double) As sLineDotCall Implements iRebarExtent.GetCalloutInSection
    ' The section call carries mark, designation and placement code only, with no bar count.
    Dim lName As String = cAppDet.GenerateRebarCall(Rebar1.Mark, Rebar1.Desig, Rebar1.PlaceCode)

    Dim lPolys As New sPolyLines2D(1)
    Dim lBounds As New sBounds2D(0)

    lPolys.Coordinates(1) = Rebar1.GetElevationViewPline
    lPolys.Coordinates(1).UpdateBounds(lBounds)
    ' The polyline is shifted by Pt1.Z less half its bounds width across, and Pt1.Y less half its
    ' height up. The callout then sits at its right side, at height fraction inCallX: width 200,
    ' height 50, Z 1000, Y 300 and inCallX 0.5 place it at (1100, 300).
    Dim lY As Double = CLine.Pt1.Y - lBounds.Height / 2
    Dim lZ As Double = CLine.Pt1.Z - lBounds.Width / 2
    lPolys.Coordinates(1).Move(lZ, lY)
    lZ += lBounds.Width
    lY += lBounds.Height * inCallX
    Dim lCall As sCallOut2D = New sCallOut2D(lName, lZ, lY, inDx, 0)
    GetCalloutInSection = New sLineDotCall(lCall, lPolys)
  End Function

  ''' <summary>
  ''' The plan callout: bar 1 (and bar 2, 4 units above it, when the bars are split) drawn at the
  ''' callout's BarY across the strip, with an extent line across the strip width at CallX carrying
  ''' the bar call. Arguments below zero keep the stored CallX, BarY and BarDy. The result lies in
  ''' the frame of CLine: the local points are moved by CLine.Pt1.
  ''' </summary>
  Public Function GetCalloutInPlan(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inDy As Double, _
                                   ByVal inLocation As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As sLineDotCall Implements iRebarExtent.GetCalloutInPlan
    ' These write into the strip itself, so the adjusted positions persist for later callouts and
    ' for WriteToXML.
    If inCallX >= 0 Then CallX = inCallX
    If inBarY >= 0 Then BarY = inBarY
    If inDy >= 0 Then BarDy = inDy

    Dim lPt As sPoint2D = GetCallOutPlanLocationLocal()
    Dim lText As String
    Dim lN1 As Integer = NumbBars1()
    Dim lN2 As Integer = NumbBars2()
    ' Bar 2 needs both a positive count and a positive run; otherwise the single-bar call shows
    ' NumbBarsTot.
    Dim lHasBar2 As Boolean = (lN2 > 0 And Bar2X2 > Bar2X1)
    If lHasBar2 Then
      lText = cAppDet.GenerateRebarCall(Rebar1.Mark, Rebar1.Desig, lN1, Rebar2.Mark, Rebar2.Desig, lN2, _
                                        Spacing(), inLocation, inLayerID, Rebar1.PlaceCode, Rebar2.PlaceCode)
    Else
      lText = cAppDet.GenerateRebarCall(Rebar1.Mark, Rebar1.Desig, NumbBarsTot, Spacing(), _
                                        inLocation, inLayerID, Rebar1.PlaceCode)
    End If

    ' The extent runs across the strip width, kept BarDy inside each side.
    Dim lCall As New sCallOut2D(lText)
    lCall.COType = CallOutTypes.Extents
    lCall.Points = New sPoints2D(2)
    ' Both ends share the callout X, so the extent line is square to the bars.
    lCall.Points.Points(1) = New sPoint2D(lPt.X, YLeft - BarDy)
    lCall.Points.Points(2) = New sPoint2D(lPt.X, -YRight + BarDy)
    lCall.PtsPrev = lCall.Points.Duplicate
    lCall.PlaceText()

    Dim lPlines As New sPolyLines2D(0)
    ' Bar 1 is drawn in the local frame at the callout's BarY position, before the whole callout
    ' is moved.
    lPlines.Add(New sPolyLine2D(New sLine2D(Bar1X1, lPt.Y, Bar1X2, lPt.Y)))
    If lHasBar2 Then
      lPlines.Add(New sPolyLine2D(New sLine2D(Bar2X1, lPt.Y + 4, Bar2X2, lPt.Y + 4)))
    End If

    Dim lDotCall As New sLineDotCall(lCall, lPlines)
    lDotCall.Move(CLine.Pt1.X, CLine.Pt1.Y)
    Return lDotCall
  End Function

  ''' <summary>
  ''' Every bar of the strip as a plan line in the frame of the quad: bars sit at equal spacing
  ''' across the width, with the bar-2 bars spread evenly among them. In a quad with slanted
  ''' edges, ends that reach an edge follow it at the bar's Y. Hidden or empty strips give no
  ''' lines.
  ''' </summary>
  Public Function GenerateAllBarsAsLines(ByVal inQuad As sDetailTrapezoid) As sRebarShapeClines
    Dim lLines As New sRebarShapeClines(0)
    If HideInExtents Or NumbBarsTot <= 0 Then Return lLines

    ' The quad's bounds decide which bar ends lie near the edges and may be clipped.
    Dim lBound As sBounds2D = inQuad.Bounds
    Dim lX0 As Double = CLine.Pt1.X
    Dim lY0 As Double = CLine.Pt1.Y
    Dim lSp As Double = Spacing()
    Dim lN2 As Integer = NumbBars2()
    ' With no run for bar 2, all bars take Rebar1 and its ends even when NumbBars2 is positive.
    If Not (Bar2X2 > Bar2X1) Then lN2 = 0
    Dim lIsBar2 As Boolean
    Dim lX1, lX2, lY, lEdge As Double
    Dim lShape As sRebarShape
    ' Only a quad that is not its own bounds rectangle has slanted edges for the ends to follow.
    Dim lIsRect As Boolean = Math.Abs(Math.Abs(inQuad.Quad.ComputeArea) - lBound.Width * lBound.Height) <= 0.01 * lBound.Width * lBound.Height
    For lp As Integer = 1 To NumbBarsTot
      ' Bars sit half a spacing in from each side: YLeft 600, YRight 400 and 10 bars put the first
      ' at Y0 - 550 and the last at Y0 + 350.
      lY = lY0 - YLeft + lSp * (lp - 0.5)
      ' Bar lp belongs to bar 2 when the running share of bar-2 bars steps up at it.
      lIsBar2 = (lN2 > 0) AndAlso (Math.Floor(lp * lN2 / NumbBarsTot) > Math.Floor((lp - 1) * lN2 / NumbBarsTot))
      If lIsBar2 Then
        lX1 = lX0 + Bar2X1
        lX2 = lX0 + Bar2X2
        lShape = Rebar2
      Else
        lX1 = lX0 + Bar1X1
        lX2 = lX0 + Bar1X2
        lShape = Rebar1
      End If
      ' Only a start within CoverSide of the quad's MinX is clipped. The edge found is used only
      ' if it is no more than 1 unit left of the bar start or MinX and still left of the bar end.
      If Not lIsRect And lX1 <= lBound.MinX + inQuad.CoverSide Then
        lEdge = GetBarStartForAllBarsinQuad(lX1, lX2, lY, inQuad, lBound)
        If lEdge >= Math.Min(lX1, lBound.MinX) - 1 And lEdge < lX2 Then lX1 = lEdge
      End If
      ' Same test at the end: the edge must be no more than 1 unit past the bar end or MaxX and
      ' still right of the start.
      If Not lIsRect And lX2 >= lBound.MaxX - inQuad.CoverSide Then
        lEdge = GetBarEndForAllBarsinQuad(lX1, lX2, lY, inQuad, lBound)
        If lEdge <= Math.Max(lX2, lBound.MaxX) + 1 And lEdge > lX1 Then lX2 = lEdge
      End If
      Dim lCL As sRebarShapeCline
      lCL.CLine = New sLine2D(lX1, lY, lX2, lY)
      ' The bar diameter travels on the line's first point with the line.
      lCL.CLine.Pt1.Dia = lShape.Dia
      lCL.CLine.Alive = True
      lCL.BarShape = lShape
      lLines.Add(lCL)
    Next
    Return lLines
  End Function

  Public Property IDName() As String Implements iRebarExtent.IDName
    Get
      IDName = myIDName
    End Get
    Set(ByVal value As String)
      myIDName = value
    End Set
  End Property

  ''' <summary>
  ''' Fields are copied one by one. ExtType and XMLTag are not copied, so the copy reports the
  ''' default type name and gets the default tag on writing.
  ''' </summary>
  Public Function Duplicate() As iRebarExtent Implements iRebarExtent.Duplicate
    Dim lREX As New sRebarExtentStrip
    lREX.Bar1X1 = Bar1X1
    lREX.Bar1X2 = Bar1X2
    lREX.Bar2X1 = Bar2X1
    lREX.Bar2X2 = Bar2X2
    lREX.CLine = CLine
    lREX.FlipX = FlipX
    lREX.FlipY = FlipY
    lREX.IDName = IDName
    lREX.LevelID = LevelID
    lREX.Rebar1 = Rebar1
    lREX.Rebar2 = Rebar2

    lREX.NumbBarsTot = NumbBarsTot
    lREX.Bar1Perc = Bar1Perc
    lREX.YLeft = YLeft
    lREX.YRight = YRight
    lREX.CallX = CallX
    lREX.BarY = BarY
    lREX.BarDy = BarDy
    lREX.ReqAstMax = ReqAstMax
    lREX.HideInExtents = HideInExtents
    lREX.Alive = Alive
    lREX.Tag = myTag
    lREX.ParentTag = myParentTag
    lREX.AstLimitCheck = AstLimitCheck
    Duplicate = lREX
  End Function

  Public Function LocateInGlobal() As FunctionResponse Implements iRebarExtent.LocateInGlobal
  End Function

  Public Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double) Implements iRebarExtent.Move

    ' Only CLine moves; bar ends and callout fractions are offsets from Pt1, so they follow it.
    CLine.Pt1.Move(inDX, inDY, inDZ)
    CLine.Pt2.Move(inDX, inDY, inDZ)
  End Sub

  Public Property Origin() As sOriginPoint Implements iRebarExtent.Origin
    Get
    End Get
    Set(ByVal value As sOriginPoint)
    End Set
  End Property

  Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double) Implements iRebarExtent.SetDistances
  End Sub

  Public Sub SetRotations(ByVal inRx As Double, ByVal inRy As Double, ByVal inRz As Double) Implements iRebarExtent.SetRotations
  End Sub

  Public Property LevelID() As Integer Implements iRebarExtent.LevelID
    Get
    End Get
    Set(ByVal value As Integer)
    End Set
  End Property

  Public ReadOnly Property Bounds() As sBounds3D Implements iRebarExtent.Bounds
    Get
    End Get
  End Property

  Public Property BarDesig() As String Implements iRebarExtent.BarDesig
    Get
      BarDesig = Rebar1.Desig
    End Get
    Set(ByVal value As String)
      ' The designation goes to both shapes, so a strip with no second bar still has Rebar2 sized.
      Rebar1.Desig = value
      Rebar2.Desig = value
    End Set
  End Property

  Public Property BarDia() As Double Implements iRebarExtent.BarDia
    Get
      BarDia = Rebar1.Dia
    End Get
    Set(ByVal value As Double)
      ' Both shapes take the same diameter.
      Rebar1.Dia = value
      Rebar2.Dia = value
    End Set
  End Property

  Public Property BarMark() As String Implements iRebarExtent.BarMark
    Get
      BarMark = Rebar1.Mark
    End Get
    Set(ByVal value As String)
      ' Only Rebar1 takes the mark; AssignBarMark sets Rebar2's mark from the schedule.
      Rebar1.Mark = value
    End Set
  End Property

  Public Property BarPlace() As RebarPlacementCodes Implements iRebarExtent.BarPlace
    Get
      BarPlace = Rebar1.PlaceCode
    End Get
    Set(ByVal Value As RebarPlacementCodes)
      Rebar1.PlaceCode = Value
    End Set
  End Property

  Public Property BarPlace2() As RebarPlacementCodes Implements iRebarExtent.BarPlace2
    Get
      BarPlace2 = Rebar2.PlaceCode
    End Get
    Set(ByVal Value As RebarPlacementCodes)
      Rebar2.PlaceCode = Value
    End Set
  End Property

  Public Property Alive() As Boolean Implements iRebarExtent.Alive
    Get
      Alive = myAlive
    End Get
    Set(ByVal value As Boolean)
      myAlive = value
    End Set
  End Property

  Public Sub SetDistances(ByVal inX As Double) Implements iRebarExtent.SetDistances
  End Sub


  Public Sub SetDistances(ByVal inX As Double, ByVal inY As Double) Implements iRebarExtent.SetDistances
  End Sub

  ''' <summary>
  ''' Sets the ends of bar 1, measured from CLine.Pt1.X.
  ''' </summary>
  Public Sub SetDistancesX1X2(ByVal inX1 As Double, ByVal inX2 As Double) Implements iRebarExtent.SetDistancesX1X2
    Bar1X1 = inX1
    Bar1X2 = inX2
  End Sub

  Public Default Property RebarParamValue(ByVal inID As String) As Double Implements iRebarExtent.RebarParamValue
    Get
    End Get
    Set(ByVal Value As Double)
    End Set
  End Property


  Public Sub RotateZ(ByVal inRz As Double) Implements iRebarExtent.RotateZ

    ' Only CLine's two points turn; bar offsets, widths and callout fractions are unchanged.
    Dim lCos As Double = Math.Cos(inRz / cApp.PI180)
    Dim lSin As Double = Math.Sin(inRz / cApp.PI180)

    CLine.Pt1.RotateAboutZ(lCos, lSin)
    CLine.Pt2.RotateAboutZ(lCos, lSin)
  End Sub

  Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iRebarExtent.SelectAtPoint

    ' Compares inX with the stored bar-1 ends, strictly; inY plays no part and every other X
    ' returns False.
    If inX > Bar1X1 And inX < Bar1X2 Then
      SelectAtPoint = True
    End If
  End Function

  ''' <summary>
  ''' Reads tag lines until end of file, inEndTag or this node's own closing tag; tags match without
  ''' regard to case and unknown tags are skipped. Fields absent from the file keep their current
  ''' values.
  ''' </summary>
  Public Function ReadFromXML(ByRef inFile As mXML.cXMLFile, ByVal inEndTag As String) As Boolean Implements IXMLRead.ReadFromXML

    Do Until inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case Is = "IDName"
          IDName = inFile.ValString
        Case Is = "Bar1X1"
          Bar1X1 = inFile.ValDouble
        Case Is = "Bar1X2"
          Bar1X2 = inFile.ValDouble
        Case Is = "Bar2X1"
          Bar2X1 = inFile.ValDouble
        Case Is = "Bar2X2"
          Bar2X2 = inFile.ValDouble
        Case Is = "Desig1"
          Rebar1.Desig = inFile.ValString
        Case Is = "Desig2"
          Rebar2.Desig = inFile.ValString
        Case Is = "Rebar1"
          Rebar1.ReadFromXML(inFile, "/Rebar1")
          ' The straight length comes from Bar1X2 - Bar1X1, so the bar ends must already have been
          ' read, as WriteToXML writes them first.
          Rebar1.MakeStraight(Rebar1.StartCode, Rebar1.EndCode, Bar1X2 - Bar1X1)
        Case Is = "Rebar2"
          Rebar2.ReadFromXML(inFile, "/Rebar2")
          ' Likewise Rebar2's length is taken from the bar-2 ends read earlier.
          Rebar2.MakeStraight(Rebar2.StartCode, Rebar2.EndCode, Bar2X2 - Bar2X1)
        Case Is = "NumbBars"
          NumbBarsTot = inFile.ValInteger
        Case Is = "Bar1Perc"
          Bar1Perc = inFile.ValDouble
        Case Is = "YLeft"
          YLeft = inFile.ValDouble
        Case Is = "YRight"
          YRight = inFile.ValDouble
        Case Is = "CallX"
          CallX = inFile.ValDouble
        Case Is = "BarY"
          BarY = inFile.ValDouble
        Case Is = "BarDy"
          BarDy = inFile.ValDouble
        Case Is = "FlipX"
          FlipX = inFile.ValBool
        Case Is = "FlipY"
          FlipY = inFile.ValBool
        Case Is = "ReqAstMax"
          ReqAstMax = inFile.ValDouble
        Case Is = "HideInExt"
          myHideInExts = inFile.ValBool
        Case Is = "AstCheck"
          Try
            ' Any text that is not a member name falls back to WithinLimits rather than failing
            ' the read.
            AstLimitCheck = [Enum].Parse(GetType(RebarAstSelectionChecks), inFile.ValString)
          Catch ex As Exception
            AstLimitCheck = RebarAstSelectionChecks.WithinLimits
          End Try
        Case Is = inEndTag
          Exit Do
        Case "/" & XMLTag
          Exit Do
      End Select
    Loop
  End Function

  Public Function WriteToXML(ByRef inFile As mXML.cXMLFile, ByVal inTabs As Integer) As Boolean Implements IXMLRead.WriteToXML

    ' A blank tag is defaulted here, and ReadFromXML also stops on the closing form of this same
    ' tag.
    If XMLTag = "" Then XMLTag = "RebarExtentStrip"
    With inFile
      .WriteNodeStart(XMLTag, inTabs)
      .WriteValueLine("IDName", IDName, inTabs + 1)
      .WriteValueLine("Bar1X1", cApp.DblToStr(Bar1X1), inTabs + 1)
      .WriteValueLine("Bar1X2", cApp.DblToStr(Bar1X2), inTabs + 1)
      .WriteValueLine("Bar2X1", cApp.DblToStr(Bar2X1), inTabs + 1)
      .WriteValueLine("Bar2X2", cApp.DblToStr(Bar2X2), inTabs + 1)
      .WriteValueLine("LevelID", cApp.DblToStr(LevelID), inTabs + 1)
      .WriteValueLine("Desig1", Rebar1.Desig, inTabs + 1)
      .WriteValueLine("Desig2", Rebar2.Desig, inTabs + 1)
      ' The bar shapes (lengths, end codes) are kept too: the schedule is marked from them.
      Rebar1.XMLTag = "Rebar1" : Rebar1.WriteToXML(inFile, inTabs + 1)
      Rebar2.XMLTag = "Rebar2" : Rebar2.WriteToXML(inFile, inTabs + 1)
      ' The count goes out through DblToStr and is read back with ValInteger.
      .WriteValueLine("NumbBars", cApp.DblToStr(NumbBarsTot), inTabs + 1)
      .WriteValueLine("Bar1Perc", cApp.DblToStr(Bar1Perc), inTabs + 1)
      .WriteValueLine("YLeft", cApp.DblToStr(YLeft), inTabs + 1)
      .WriteValueLine("YRight", cApp.DblToStr(YRight), inTabs + 1)
      .WriteValueLine("CallX", cApp.DblToStr(CallX), inTabs + 1)
      .WriteValueLine("BarY", cApp.DblToStr(BarY), inTabs + 1)
      .WriteValueLine("BarDy", cApp.DblToStr(BarDy), inTabs + 1)
      .WriteValueLine("ReqAstMax", cApp.DblToStr(ReqAstMax), inTabs + 1)
      .WriteValueLine("HideInExt", myHideInExts.ToString, inTabs + 1)
      .WriteValueLine("AstCheck", AstLimitCheck.ToString, inTabs + 1)
      ' The flips are written only when True; a file without them leaves the flags as they were
      ' before reading.
      If FlipY Then .WriteValueLine("FlipY", FlipY.ToString, inTabs + 1)
      If FlipX Then .WriteValueLine("FlipX", FlipX.ToString, inTabs + 1)
      .WriteNodeEnd(XMLTag, inTabs)
    End With
  End Function

  Private myXMLTag As String
  Public Property XMLTag() As String Implements mXML.IXMLRead.XMLTag
    Get
      Return myXMLTag
    End Get
    Set(ByVal value As String)
      myXMLTag = value
    End Set
  End Property


  ''' <summary>
  ''' Adds the strip's bars to the schedule of inDetObj and stores the marks it returns on Rebar1
  ''' and, when split, Rebar2. The count per strip is the width divided by the spacing, rounded by
  ''' CInt, times inNos. Hidden strips and strips with no spacing add nothing.
  ''' </summary>
  Public Function AssignBarMark(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String Implements iRebarExtent.AssignBarMark

    If HideInExtents Then Exit Function
    If Spacing() <= 0 Then Exit Function
    Dim lBarsTot As Integer
    Dim lBars1 As Integer
    Dim lBars2 As Integer
    ' Option Compare Text applies here, and a blank Rebar2 designation keeps every bar on Rebar1.
    If Rebar2.Desig <> "" And Bar1Perc > 0 Then
      ' A zero or negative percentage skips this branch and puts every bar on Rebar1, as NumbBars1
      ' does. Example: YLeft 600, YRight 400, NumbBarsTot 10, inNos 3 gives 30
      ' bars; Bar1Perc 40 gives 12 and 18.
      lBarsTot = inNos * CInt((YLeft + YRight) / Spacing())
      ' The share is rounded halves-to-even: 35% of 30 is 10.5 and gives 10, leaving 20 for
      ' Rebar2.
      lBars1 = Bar1Perc * lBarsTot / 100
      lBars2 = lBarsTot - lBars1
      Rebar1.Mark = inDetObj.UpdateRebarSchedule(Rebar1, lBars1)
      ' BarDesig sizes Rebar2 even on a strip with no second bar (Bar1Perc 100): no row of 0 bars.
      If lBars2 > 0 Then Rebar2.Mark = inDetObj.UpdateRebarSchedule(Rebar2, lBars2)
    Else
      lBarsTot = inNos * CInt((YLeft + YRight) / Spacing())
      Rebar1.Mark = inDetObj.UpdateRebarSchedule(Rebar1, lBarsTot)
    End If

  End Function

  ''' <summary>
  ''' Tag and ParentTag are kept in memory and copied by Duplicate, but WriteToXML does not write
  ''' them.
  ''' </summary>
  Public Property Tag() As String Implements iRebarExtent.Tag
    Get
      Tag = myTag
    End Get
    Set(ByVal value As String)
      myTag = value
    End Set
  End Property


  Public Function AssignBarMark2(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) _
              As String Implements iRebarExtent.AssignBarMark2
  End Function

  Public Property BarMark2() As String Implements iRebarExtent.BarMark2
    Get
    End Get
    Set(ByVal value As String)
    End Set
  End Property


  ''' <summary>
  ''' Copies bar ends, designations, counts, widths, callout placement, flips and split percentage
  ''' from the previous strip. Marks, placement codes, CLine, HideInExtents, ReqAstMax and
  ''' AstLimitCheck stay as they are. If inPrev is not this structure, the conversion throws before
  ''' anything is copied and the exception is swallowed, leaving this strip unchanged.
  ''' </summary>
  Public Function SynchoriseWithPrevious(ByVal inPrev As iRebarExtent) As FunctionResponse Implements iRebarExtent.SynchoriseWithPrevious

    Try

      Dim lPrev As sRebarExtentStrip = inPrev

      Bar1X1 = lPrev.Bar1X1
      Bar1X2 = lPrev.Bar1X2
      Bar2X1 = lPrev.Bar2X1
      Bar2X2 = lPrev.Bar2X2

      LevelID = lPrev.LevelID

      Rebar1.Desig = lPrev.Rebar1.Desig
      Rebar2.Desig = lPrev.Rebar2.Desig
      NumbBarsTot = lPrev.NumbBarsTot
      YLeft = lPrev.YLeft
      YRight = lPrev.YRight
      CallX = lPrev.CallX
      BarY = lPrev.BarY
      BarDy = lPrev.BarDy
      FlipY = lPrev.FlipY
      FlipX = lPrev.FlipX
      Bar1Perc = lPrev.Bar1Perc
    Catch ex As Exception

    End Try

  End Function

  Public Property ParentTag() As String Implements iRebarExtent.ParentTag
    Get
      ParentTag = myParentTag
    End Get
    Set(ByVal value As String)
      myParentTag = value
    End Set
  End Property


End Structure

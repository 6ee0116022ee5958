' Keeps a 1-based list of detail region records that can be appended to and written to or read
' back from an XML file, and builds an editable reinforcement plan for one slab detail region. For
' the slab, GenerateView must run first. It builds the outline and rebar callout geometry into a
' fresh editing view, which Draw2D then paints, and wraps each tagged callout in an extent entity.
' Each callout's ParentTag encodes top or bottom, quad, peak and extent indices at fixed character
' positions. Edits coming back through CallModified or UpdateRebarExtent are written into that
' slot of the stored region, and that quad's bar lines are regenerated. With Option Compare Text,
' every tag comparison here ignores case.
Option Compare Text
Option Explicit On

Imports SelteVo.CSDrawingEntities2D
Imports SelteVo.CSGraphicUI
Imports SelteVo.EngMathLib2D

  'Structures
Public Structure sDetailRegionsMat
  'This class holds all the information about any temporary rectangle on the structure get information from the user on
  'how to draw sections, elevations, or other details
  'It also holds the information of the actual section, elevation or other details that will be drawn once their called
  Public Items() As sDetailRegionMat
  ''' <summary>
  ''' Element name written around the list; WriteToXML fills in DetailRegionsMat when it is empty,
  ''' and ReadFromXML also stops at its closing form.
  ''' </summary>
  Public XMLTag As String

  ''' <summary>
  ''' Element 0 is never used: ReDim Items(inCount) makes indices 0..inCount, so a new list of 3
  ''' already reports Count 3 with three default entries.
  ''' </summary>
  Public Sub New(ByVal inCount As Integer)
    ReDim Items(inCount)
  End Sub


  ''' <summary>
  ''' Count is the array's upper bound, matching the 1-based layout; a list never sized and one
  ''' sized to 0 both give 0.
  ''' </summary>
  Public Function Count() As Integer
    If Not Items Is Nothing Then
      Return Items.GetUpperBound(0)
    Else
      Return 0
            End If
        End Function

  ''' <summary>
  ''' Indices outside 1..Count are ignored: a Get returns the structure's default value and a Set
  ''' does nothing.
  ''' </summary>
  Default Public Property Item(ByVal Index As Integer) As sDetailRegionMat
    Get
      If Index > 0 And Index <= Count() Then
        Return Items(Index)
      End If
    End Get
    Set(Value As sDetailRegionMat)
      If Index > 0 And Index <= Count() Then
        Items(Index) = Value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Grows the array by one slot and returns the new item's index, so a list with Count 4 puts the
  ''' item at 5 and returns 5.
  ''' </summary>
  Public Function Add(ByVal inVal As sDetailRegionMat) As Integer
    Dim myCount As Integer = Count() + 1
    ReDim Preserve Items(myCount)
    Items(myCount) = inVal
    Return myCount
  End Function

    ''' <summary>
    ''' Appends the other list's items 1..Count after the current ones and returns the new Count;
    ''' with 3 existing and 2 incoming, items land at 4 and 5 and 5 is returned.
    ''' </summary>
    Public Function Add(ByVal inVal As sDetailRegionsMat) As Integer
        Dim i, incount, outcount As Integer
    incount = inVal.Count()
    outcount = Count()
    ReDim Preserve Items(outcount + incount)
    For i = 1 To incount
      Items(outcount + i) = inVal(i)
    Next i
    Return outcount + incount
  End Function


  ''' <summary>
  ''' The Count value line is written before the items, and both sit one tab deeper than the
  ''' enclosing node.
  ''' </summary>
  Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    Dim i As Integer
    Dim Count As Integer = Me.Count()
    Dim myBool As Boolean
    If XMLTag = "" Then XMLTag = "DetailRegionsMat"
    With inFile
      .WriteNodeStart(XMLTag, inTabs)
      .WriteValueLine("Count", Count, inTabs + 1)
      For i = 1 To Count
        Items(i).WriteToXML(inFile, inTabs + 1)
      Next
      .WriteNodeEnd(XMLTag, inTabs)
    End With
    myBool = True
    Return myBool
  End Function

    ''' <summary>
    ''' Reads lines until the caller's end tag or the closing tag of XMLTag, so XMLTag should be set
    ''' before the call if that closing tag is to be recognised.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Starts with room for 100 entries and adds 10 more whenever the 101st, 111th and so on
        ' item arrives.
        Dim myCount As Integer = 100
        Dim myIndex As Integer = 0
        Dim myBool As Boolean
        ReDim Items(myCount)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "DetailRegionMat"
                    myIndex = myIndex + 1
                    If myIndex > myCount Then
                        myCount = myCount + 10
                        ReDim Preserve Items(myCount)
                    End If
                    ' Each item reads its own lines up to the end tag derived from the current
                    ' tag.
                    Items(myIndex).ReadFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
                Case "/" & XMLTag
                    Exit Do
            End Select
        Loop
        ' Trims storage to the items actually read so Count equals the number found; with none,
        ' Count becomes 0.
        ReDim Preserve Items(myIndex)
        Return myBool
    End Function
End Structure

Public Class cDetRegionSlab
  Inherits cGraphicObject
  'This class is used to define a detailed regions in the 2D plans that is used to draw details
  Private myDR As sDetailRegionSlab
  Private myDetObj As cDetailedObject
  ''' <summary>
  ''' Built by GenerateView and painted by Draw2D; it is Nothing until GenerateView has run.
  ''' </summary>
  Private myEditingView As cGrView2D

  Private mySelQuad As sDetailTrapezoid
  Private mySelExt As iRebarExtent
  Private mySelCall As sLineDotCall
  Private mySelQuadTop As Boolean
  ''' <summary>
  ''' Indices parsed from the most recent callout tag; the CallModified handler writes back into the
  ''' slot they name.
  ''' </summary>
  Private mySelPeakID, mySelQuadID, mySelExtID, mySelCallID As Integer

  '--------Control Rail ----------------------------
  Protected myExts As New cGraphicEntities
  ''' <summary>
  ''' Because this field is WithEvents, only the entity most recently assigned here raises
  ''' CallModified into this class; earlier entities remain in myExts.
  ''' </summary>
  Private WithEvents myCurrentExt As cGREntRebarExtent

  Public Sub New()
  End Sub
  Public Sub New(ByVal inDR As sDetailRegionSlab, inDetObj As cDetailedObject)
    myDR = inDR
    myDetObj = inDetObj
  End Sub

  Public Property DetailedRegion() As sDetailRegionSlab
    Get
      Return myDR
    End Get
    Set(ByVal value As sDetailRegionSlab)
      myDR = value
    End Set
  End Property

  Public Overridable Function GenerateView() As FunctionResponse
    'Retrieve the main structure information from the detail 
    'Gather the information that we need from the parent
    'This is specific to the structure type (concrete, steel, or steel)    
    Dim myBounds As New sBounds3D(0, 0, 0, 0, 0, 0)
    Dim myScaleX, myScaleY As Double
    Dim myPixBounds As New sBounds2D(0)
    ' The Y scale copies the X scale taken from the slab preferences.
    myScaleX = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
    myScaleY = myScaleX
    Dim myView As cDetBaseView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView),
                                                       "Reinforcement Plan", MemberDetViewTypes.Plan,
                                                   myScaleX, myScaleY, myBounds, myDetObj, New sLine3D, New sPoint3D, "")
    With myView
      .View2D = New sView2D("Strip View")
    End With

    ' Outline and strip areas go in first and their extents accumulate into myPixBounds, which
    ' every extent entity later receives.
    Dim myView2D As sView2D = AddRebarRegionsToPlanView(myView)
    myView2D.Plines.UpdateBounds(myPixBounds)
    myView2D.Areas.UpdateBounds(myPixBounds)
    myView.AddToView2D(myView2D)
    myView2D = GenerateRebarPlanView(myView, True, True)
    myView2D.ScaleX = myView.ScaleX
    myView2D.ScaleY = myView.ScaleY
    myView2D.UpdateEntitiesList()
    ' Divides coordinates by the view scale; a scale of 48 multiplies them by 1/48.
    myView2D.Scale(1 / myView2D.ScaleX, 1 / myView2D.ScaleY)
    myView.FinalizeView2D()

    ' A new editing view replaces any previous one on every call.
    myEditingView = New cGrView2D
    myEditingView.View2D = myView.View2D
    myEditingView.View2D.AssignDrawPropertiesFromViewOpts()
    myEditingView.View2D.AssignTextPropertiesFromViewOpts()
    myEditingView.IsCurrent = True
    ProjectedBounds = myEditingView.View2D.Bounds
    'Landing top rebar callout
    myExts.Clear()
    Dim myDetCalls As sLineDotCall
    Dim myCount As Integer = myView2D.RebarCalls.Count
    Dim i As Integer
    For i = 1 To myCount
      myDetCalls = myView2D.RebarCalls(i)
      Dim myBarExtTag As String = myDetCalls.ParentTag
      ' Callouts without a parent tag get no editable extent entity.
      If myBarExtTag <> "" Then
        ' Characters 0-2 pick the top list when they read Top, any other prefix picks the bottom
        ' list; characters 3-5, 10-12, 17-19 and 21-23 are read as quad, peak, extent and callout
        ' numbers, so a tag with 002 at position 3 selects quad 2.
        If myBarExtTag.Length > 21 Then
          mySelQuadID = CInt(myBarExtTag.Substring(3, 3))
          mySelPeakID = CInt(myBarExtTag.Substring(10, 3))
          mySelExtID = CInt(myBarExtTag.Substring(17, 3))
          mySelCallID = CInt(myBarExtTag.Substring(21, 3))

          Dim myTag As String = myBarExtTag.Substring(0, 3)
          Dim myDCall As sLine2D
          If myTag = "Top" Then
            mySelQuadTop = True
            mySelExt = myDR.TopQuads(mySelQuadID).AstProf.Peaks(mySelPeakID).BarExts(mySelExtID)
            myDCall = myDR.TopQuads(mySelQuadID).CLine
          Else
            mySelQuadTop = False
            mySelExt = myDR.BotQuads(mySelQuadID).AstProf.Peaks(mySelPeakID).BarExts(mySelExtID)
            myDCall = myDR.BotQuads(mySelQuadID).CLine
          End If
          mySelCall = myDetCalls
          mySelQuad.IDName = "A"
          ' The extent is cast to the strip form the entity expects, and the entity also gets the
          ' callout, the quad's centre line and the pixel bounds.
          Dim myExt As sRebarExtentStrip = CType(mySelExt, sRebarExtentStrip)
          myCurrentExt = New cGREntRebarExtent(myExt, mySelCall,
                                               Me, myView2D.ScaleX, myDCall, myPixBounds)
          ' The full tag is kept on the entity so later edits can be routed back to the same slot.
          myCurrentExt.Tag = myBarExtTag
          myExts.Add(myCurrentExt, "")
        End If
      End If
    Next i

  End Function

  Public Property RebarExtents() As cGraphicEntities
    Get
      Return myExts
    End Get
    Set(ByVal value As cGraphicEntities)
      myExts = value
    End Set
  End Property

  Public Overridable Function GetAstProfileData(ByVal inIsTop As Boolean) As sSDAstProfile
    Return myDR.TopProf
  End Function
  ''' <summary>
  ''' Builds the background geometry: the closed slab outline as an area, the centre line as a grid
  ''' line, and one closed strip outline per top quad, each tagged with the display item it is drawn
  ''' as.
  ''' </summary>
  Private Function AddRebarRegionsToPlanView(ByVal inView As cDetBaseView) As sView2D
    'Fill them in
    Dim myView2D As New sView2D("Test")
    With myDR
      Dim myPoly As sPolygon2D = .OLine.Duplicate
      Dim rot As Double = .CLOrginal.AngleDeg
      myPoly.ClosePolygon()
      myPoly.DispTag = RCDetViewItems.SlabOL.ToString
      myView2D.Areas.Add(myPoly)
      Dim myCLine As sLine2D = .CLine
      myCLine.DispTag = RCDetViewItems.GridLine.ToString
      myView2D.Lines.Add(myCLine)
      Dim myCount As Integer = .TopQuads.Count
      Dim i As Integer
      For i = 1 To myCount
        Dim myQuad As sDetailTrapezoid = .TopQuads(i)
        myPoly = myQuad.Quad.Duplicate
        myPoly.ClosePolygon()
        myPoly.Expand(-6)
        myPoly.DispTag = RCDetViewItems.RebarStripOL.ToString
        myView2D.Areas.Add(myPoly)
      Next i
    End With
    Return myView2D
  End Function
  ''' <summary>
  ''' For each quad and each peak of its profile, asks the bar extents for their plan callouts on
  ''' the matching surface and layer. It tags the bar lines as top or bottom plan rebar and the
  ''' callout text with the shared callout tag, then appends them to RebarCalls, which GenerateView
  ''' scans.
  ''' </summary>
  Private Function GenerateRebarPlanView(ByVal inView As cDetBaseView,
                                         ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
    Dim myView2D As New sView2D("Test")
    With myDR
      Dim i, myCount As Integer
      myCount = .TopQuads.Count
      '----------------Fill in the rebar that is needed--------------------------------------
      If inAddTopBars Then
        myCount = .TopQuads.Count
        For i = 1 To myCount
          Dim j As Integer
          For j = 1 To .TopQuads(i).AstProf.Peaks.Count
            Dim myDetCalls As sLineDotCalls
            myDetCalls = .TopQuads(i).AstProf.Peaks(j).BarExts.GetCalloutsInPlan(-1, -1, -1, SurfaceLocations.Top,
                                                                             .TopQuads(i).LayerID)
            Dim k As Integer
            For k = 1 To myDetCalls.Count
              myDetCalls.Items(k).Lines.AssignDispTag(RCDetViewItems.RebarSlabPlanTop.ToString)
              myDetCalls.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabPlanCall.ToString
            Next
            myView2D.RebarCalls.Add(myDetCalls)
          Next
        Next
      End If
      If inAddBotBars Then
        myCount = .BotQuads.Count
        For i = 1 To myCount
          Dim j As Integer
          For j = 1 To .BotQuads(i).AstProf.Peaks.Count
            Dim myDetCalls As sLineDotCalls
            myDetCalls = .BotQuads(i).AstProf.Peaks(j).BarExts.GetCalloutsInPlan(-1, -1, -1, SurfaceLocations.Bottom,
                                                                             .BotQuads(i).LayerID)
            Dim k As Integer
            For k = 1 To myDetCalls.Count
              myDetCalls.Items(k).Lines.AssignDispTag(RCDetViewItems.RebarSlabPlanBot.ToString)
              myDetCalls.Items(k).CallOut.DispTag = RCDetViewItems.RebarSlabPlanCall.ToString
            Next
            myView2D.RebarCalls.Add(myDetCalls)
          Next
        Next
      End If

    End With
    Return myView2D
  End Function
    ''' <summary>
    ''' Requires GenerateView to have run first, since myEditingView is only set there.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        myEditingView.Draw2D(inPaper, inViewer)
    End Function

    ''' <summary>
    ''' Selection and mouse moves are not handled at this level; editing goes through the extent
    ''' entities in RebarExtents.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean

    Return False
    End Function

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub

    ''' <summary>
    ''' Stores the edited extent in the slot named by the selection fields and regenerates that
    ''' quad's bar lines. It then rebuilds the whole view, which also replaces myExts and
    ''' myCurrentExt.
    ''' </summary>
    Private Sub myCurrentExt_CallModified(sender As cGREntRebarExtent, outExt As sRebarExtentStrip) Handles myCurrentExt.CallModified
        If mySelQuadTop Then
            myDR.TopQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = outExt
            myDR.TopQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
        Else
            myDR.BotQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = outExt
            myDR.BotQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
        End If
        GenerateView()

    End Sub

  ''' <summary>
  ''' Uses the same tag layout as GenerateView; an empty tag or one of 21 characters or fewer
  ''' changes nothing. Unlike CallModified it does not rebuild the view, so GenerateView must be
  ''' called for the drawing to reflect the change.
  ''' </summary>
  Public Overridable Function UpdateRebarExtent(ByVal inExt As sRebarExtentStrip, ByVal inTag As String) As FunctionResponse
    Select Case inTag
      Case ""
      Case Else
        If inTag.Length > 21 Then
          If inTag.Substring(0, 3) = "Top" Then
            mySelQuadTop = True
          Else
            mySelQuadTop = False
          End If
          mySelQuadID = CInt(inTag.Substring(3, 3))
          mySelPeakID = CInt(inTag.Substring(10, 3))
          mySelExtID = CInt(inTag.Substring(17, 3))
          mySelCallID = CInt(inTag.Substring(21, 3))
          If mySelQuadTop Then
            myDR.TopQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = inExt
            myDR.TopQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
          Else
            myDR.BotQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = inExt
            myDR.BotQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
          End If
        End If
    End Select
  End Function

End Class

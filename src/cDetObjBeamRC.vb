' Turns a continuous reinforced-concrete beam design into detailed bars and drawings; the design
' is held as required-steel profiles along the beam centreline. Setting SDBeamObject, or reading
' the object from XML, first finds supports and spans, then builds one top peak per support and
' one bottom peak per span. GenerateRebars then picks bars for each peak, curtails and laps them,
' seats them in cross-section slots, totals the provided steel and assigns bar marks. The view
' generators, the 3D cage and the editing routines all read the same shared profiles, supports,
' spans and web-bar extents, so they must run after those steps. Option Compare Text makes every
' string comparison and Select Case on tags below case-insensitive, so "top" and "Top" match
' alike.
Option Compare Text

''' <summary>
''' Sub class of cDetObjectBeam that holds constructors and properties for RC beams
''' </summary>
Partial Public Class cDetObjBeamRC
    Inherits cDetObjectBeam
    '
#Region "RCDESIGN"
    ' **************************   RC Beam Design
    '
    '=====================================
    'RC Beam Design
    '====================================
    '
    Private mySDObj As sSDRCContBeam
    ''' <summary>
    ''' Only ReadLocalObjectsFromXML assigns this, from a "SlabID" line. While it is set, the
    ''' elevation and section generators take their background from the slab's own generated view
    ''' instead of drawing plain beam polygons.
    ''' </summary>
    Private mySlab As cDetailedObject

    ''' <summary>
    ''' The top and bottom profiles carry the required and provided steel at points along the beam,
    ''' and their Peaks hold the bar extents. myAVProf is read for the shear-steel outline in the
    ''' profile view, for stirrup placement and for provided Av, but nothing in this class assigns
    ''' it.
    ''' </summary>
    Private myTopProf, myBotProf, myAVProf As sSDAstProfile
    ''' <summary>
    ''' These are the stirrup extents. AddStirrupExtentsFromProfile writes them by running index;
    ''' the section view, provided-Av totals, bar marks, XML output and editing read them back.
    ''' </summary>
    Private myWebBarExts As sRebarExtents
    ''' <summary>
    ''' Supports are sorted along the centreline and turned into mySpans. There is one top peak per
    ''' support and one bottom peak per span, so every peak index maps straight onto these
    ''' collections.
    ''' </summary>
    Private mySupports As sSDBeamSupports
    ''' <summary>
    ''' Each span also gets the web width and depth at its midspan, written by
    ''' DetermineSpansAndSupports and used to size stirrups.
    ''' </summary>
    Private mySpans As sSDBeamSpans
    ''' <summary>
    ''' This is refreshed from the current preferences in the SDBeamObject setter, on XML read and
    ''' at the start of GenerateRebars. Bar selection and curtailment rules always come from the
    ''' latest of these.
    ''' </summary>
    Private myDetPref As sDOPrefBeam
    ''' <summary>
    ''' Only GenerateRebarElevationForEditing creates this view. Draw2D and SelectAtPoint
    ''' dereference it without a check, so that call must come first.
    ''' </summary>
    Private myEditingView As cGrView2D
    '
    'Toleranvces
    '
    Private myTol As sDetTolBeams
    '
    ' Section perameters
    '
    Private myXsX0 As Double
    ''' <summary>
    ''' Together with myXsX0, these hold where section cut lines are drawn in the last whole
    ''' elevation built. GenerateElevationView writes them and GetXSLineParams reads them; they stay
    ''' zero until an elevation has been generated.
    ''' </summary>
    Private myXsY1 As Double
    Private myXsY2 As Double

    ''' <summary>
    ''' These are snapshots taken on XML read before the peaks are regenerated.
    ''' ApplyEditedRebarsToCurrent later copies the edits they hold onto the new peaks.
    ''' </summary>
    Private myOldTopProf, myOldBotProf As sSDAstProfile
    Private myOldWebBarExts As sRebarExtents

    ''' <summary>
    ''' This holds the editable graphic entities for every top, bottom and web bar.
    ''' GenerateRebarElevationForEditing clears and rebuilds it each time.
    ''' </summary>
    Private myExts As New cGraphicEntities
    ''' <summary>
    ''' The bar collections as they stood when editing began. UpdateRebarsAfterEditingCancelled
    ''' writes each one back by its ParentTag, and accepting or cancelling empties the list.
    ''' </summary>
    Private myExtsForCancel As sRebarExtents


    '
    '=================================
    'Constructor
    '=================================
    '
    Public Sub New()
        MyBase.New()
        ' XMLTag names the element this object is written under. No profiles, supports or views
        ' exist yet; they are built only when SDBeamObject is assigned or the object is read from
        ' XML.
        XMLTag = "DetObjBeamRC"
        '
        ClassName = "DetObjBeamRC"
        '
        MemberType = MemberTypes.BeamCont
        '

    End Sub

    '-----------------------------------------Properties-------------------------------------
    '
    Public Property SDBeamObject() As sSDRCContBeam
        Get
            Return mySDObj
        End Get
        Set(ByVal Value As sSDRCContBeam)
            ' The order below matters: material properties are taken before covers are checked,
            ' and spans and supports must exist before either set of peaks is built.
            ' DefineDefaultViews needs the peaks and spans too.
            mySDObj = Value
            myMatProps = mySDObj.MatProps
            If ToBeDetailed() Then
                myDetPref = cAppDet.PrefMain.Memb.BeamRC
                ' The largest cover allowed is a quarter of the smaller of the minimum depth and
                ' the minimum bottom width. It is capped at 1.5 for beams narrower than 8 and at
                ' 3.0 otherwise. For example, depth 20 and width 12 give 12/4 = 3.0, and the cap
                ' of 3.0 leaves it there; depth 24 and width 6 give 1.5.
                Dim MaxCover As Double = Math.Min(mySDObj.XSDepthRange.Min, mySDObj.XSBotWidthRange.Min) / 4.0!
                If mySDObj.XSBotWidthRange.Min < 8.0! Then
                    MaxCover = Math.Min(MaxCover, 1.5)
                Else
                    MaxCover = Math.Min(MaxCover, 3.0)
                End If
                ' 1.0 and MaxCover are passed as the limits the covers are checked against. The
                ' bar placement and development lengths below read these covers.
                myMatProps.CheckAndFix(1.0, MaxCover)

                ' GenerateTopAstPeaks reads mySupports and mySpans, and GenerateBotAstPeaks
                ' indexes supports i and i+1 for each span, so this call has to run first.
                DetermineSpansAndSupports()
                GenerateTopAstPeaks()
                GenerateBotAstPeaks()
                DefineDefaultViews()
            End If
        End Set
    End Property
    '
    '==========================================================
    'Creates default base views to be placed on the plan sheets
    '==========================================================
    '
    Public Function GetSlabObject() As cDetObjectSlab
        ' A null slab gives Nothing. A slab that is not a cDetObjectSlab makes the cast throw.
        Return CType(mySlab, cDetObjectSlab)
    End Function
    ''' <summary>
    ''' Rebuilds every base view of this beam from scratch. It adds one or more elevations chosen by
    ''' the placement option, evenly spaced section views inside each span, and one
    ''' reinforcement-profile view. Finally it links the collection back to this object. Section
    ''' views get their number in IDTag, which the elevation generators read back to label the cut
    ''' marks.
    ''' </summary>
    Private Sub DefineDefaultViews()
        Dim Scale, ScaleY As Double
        Dim NoOfSections As Integer
        Dim numSections As Integer
        Dim ptLast As sLine3D
        Dim centerIn As sPoint3D
        Dim i As Integer
        Dim Dist As Double
        '
        Dim ptZero As New sBounds3D(0, 0, 0, 0, 0, 0)
        '
        Scale = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX
        ScaleY = Scale
        numSections = cAppDet.PrefMain.Memb.BeamRC.DefScales.NoOfXS
        ' The centreline length is compared, after scaling, against the sheet's net width to
        ' decide whether an elevation fits.
        Dim L As Double = mySDObj.CLine.Length
        Dim topCount As Integer = myTopProf.Peaks.Count
        Dim botcount As Integer = myBotProf.Peaks.Count
        Dim sBase As String = Caption
        Dim newView As cDetBaseView
        Dim oldViewCount As Integer = BaseViews.Count
        BaseViews.Clear()
        ' With None, a full elevation and an all-bars elevation are both added at the default
        ' scale. AutoWrap may split the elevation into several parts. ScaleToFit grows the scale
        ' until the elevation fits.
        Select Case cAppDet.PrefMain.Drg.ViewPlaceOpts.Elevations
            Case DetViewPlaceOpts.None
                AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            sBase & ":Elevation", MemberDetViewTypes.Elevation, _
                            Scale, ScaleY, ptZero, ptLast, centerIn, "")
                AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            sBase & ":Elevation", MemberDetViewTypes.ElevationAllBars, _
                            Scale, ScaleY, ptZero, ptLast, centerIn, "")

            Case DetViewPlaceOpts.AutoWrap
                Dim curWidth As Double = cAppDet.PrefMain.Drg.Setup.GetNetWidth
                ' The elevation is wrapped only when its scaled length exceeds the net sheet
                ' width. Otherwise one whole elevation is added, and under AutoWrap no all-bars
                ' elevation is added.
                If L / Scale > curWidth Then
                    'divide into spans
                    Dim dx(topCount - 1) As Double ' the length of each  
                    ' dx(i) is the scaled distance from top peak i to top peak i+1; top peaks sit
                    ' at the supports.
                    For i = 1 To topCount - 1
                        dx(i) = (myTopProf.Peaks.Item(i + 1).High.Dist - myTopProf.Peaks.Item(i).High.Dist) / Scale
                    Next
                    Dim spanCount As Integer = 1
                    Dim len As Double = 0
                    Dim spanIDs(spanCount) As String
                    ' Peak intervals are grouped while the running scaled length stays under the
                    ' sheet width. When it does not, the total restarts from zero and a new group
                    ' begins with that interval. Example with width 10 and dx = 4, 4, 4, 4: the
                    ' groups are "1|2|" and "3|4|".
                    For i = 1 To topCount - 1
                        len = len + dx(i)
                        If len < curWidth Then
                            spanIDs(spanCount) &= i.ToString & "|"
                        Else
                            len = 0
                            spanCount += 1
                            ReDim Preserve spanIDs(spanCount)
                            spanIDs(spanCount) = i.ToString & "|"
                        End If
                    Next
                    ' Each group becomes one elevation view whose IDTag lists its interval
                    ' indexes. A non-empty IDTag is what sends GenerateElevationView on to
                    ' GeneratePartElevation.
                    For i = 1 To spanCount
                        newView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                        Caption & ":Elevation", MemberDetViewTypes.Elevation, _
                        Scale, ScaleY, ptZero, ptLast, centerIn, "")
                        newView.IDTag = spanIDs(i)
                    Next
                Else
                    AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                    Caption & ":Elevation", MemberDetViewTypes.Elevation, _
                    Scale, ScaleY, ptZero, ptLast, centerIn, "")

                End If
            Case DetViewPlaceOpts.ScaleToFit
                Dim curWidth As Double = cAppDet.PrefMain.Drg.Setup.GetNetWidth
                If L / Scale > curWidth Then   ' make scale to fit onation
                    ' The new scale works out to L / curWidth. Example: Scale 48, L 4800, width 50
                    ' give newScale = 50·48/4800 = 0.5, so Scale becomes 96 and the scaled length
                    ' is exactly 50.
                    Dim newScale As Double = curWidth * Scale / L
                    Scale = (1.0! / newScale) * Scale
                    ScaleY = (1.0! / newScale) * ScaleY
                End If
                AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                        Caption & ":Elevation", MemberDetViewTypes.Elevation, _
                        Scale, ScaleY, ptZero, ptLast, centerIn, "")
                AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                       Caption & ":Elevation - All Bars", MemberDetViewTypes.ElevationAllBars, _
                       Scale, ScaleY, ptZero, ptLast, centerIn, "")
        End Select

        '
        'Sections
        '
        Scale = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleXsX
        ' Section views use their own scale, the same in both directions.
        ScaleY = Scale
        ' Every section view is given the same fixed centre point.
        centerIn = New sPoint3D(500, 600, 0)
        ptZero = New sBounds3D(0, 0, 0, 0, 0, 0) ' use all of the slab

        Dim minLen As Double = 12  ' minimum distance to put a rebar section
        Dim bPutXSNearSupports As Boolean = False
        If bPutXSNearSupports Then
            Dim pt As sSDAstPeak
            For i = 1 To topCount
                pt = myTopProf.Peaks.Item(i)
                Dist = pt.High.Dist
                If i = 1 Then
                    Dist = mySupports.GetClearDistRightSideOfSupport(Dist, minLen)
                Else
                    Dist = mySupports.GetClearDistLeftSideOfSupport(Dist, minLen)
                End If
                If Dist > (minLen) And Dist < mySDObj.CLine.Length Then
                    ptLast = New sLine3D(Dist, 0, 0, Dist, 0, 0)
                    NoOfSections += 1
                    Dim newMark As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(NoOfSections)
                    Dim sBaseCap As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionCaption(NoOfSections)
                    sBase = Caption & ":" & sBaseCap
                    newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                                sBase, MemberDetViewTypes.Section, _
                                Scale, ScaleY, ptZero, ptLast, centerIn, "")
                    newView.IDTag = NoOfSections
                    SetSectionViewProps(newView)
                End If
                If i <= botcount Then
                    pt = myBotProf.Peaks.Item(i)
                    Dist = pt.High.Dist - minLen
                    If Dist > (minLen) And Dist < mySDObj.CLine.Length Then
                        ptLast = New sLine3D(Dist, 0, 0, Dist, 0, 0)
                        NoOfSections += 1
                        Dim newMark As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(NoOfSections)
                        Dim sBaseCap As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionCaption(NoOfSections)
                        sBase = Caption & ":" & sBaseCap
                        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                                    sBase, MemberDetViewTypes.Section, _
                                    Scale, ScaleY, ptZero, ptLast, centerIn, "")
                        newView.IDTag = NoOfSections
                        SetSectionViewProps(newView)
                    End If
                End If
            Next
        Else
            'sections at quarter span
            Dim nSpans As Integer = mySpans.Count
            ' Each span gets NoOfXS sections.
            numSections = cAppDet.PrefMain.Memb.BeamRC.DefScales.NoOfXS 'intermediate sections between supports
            Dim ls As Double = mySDObj.CLine.Length
            Dim Dx As Double

            For i = 1 To nSpans
                Dx = mySpans(i).Length
                For j As Integer = 1 To numSections
                    ' Sections start at the span's QuarterSpanDist and step by Length/(NoOfXS+1).
                    ' Example: Length 240 and NoOfXS 3 give a step of 60, so cuts fall at Q, Q+60
                    ' and Q+120, where Q is that span's QuarterSpanDist.
                    Dist = mySpans(i).QuarterSpanDist + Dx * (j - 1) / (numSections + 1)
                    ' A station on or beyond either end of the beam is skipped, and the section
                    ' numbering does not advance for it.
                    If Dist > 0 And Dist < ls Then
                        ptLast = New sLine3D(Dist, 0, 0, Dist, 0, 0)
                        ' This running number names and captions the section and goes into IDTag.
                        ' The elevations turn it back into the section mark with
                        ' GetSectionName(CType(.IDTag, Integer)).
                        NoOfSections += 1
                        Dim newMark As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(NoOfSections)
                        Dim sBaseCap As String = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionCaption(NoOfSections)

                        sBase = Caption & ":" & sBaseCap
                        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                                    sBase, MemberDetViewTypes.Section, _
                                    Scale, ScaleY, ptZero, ptLast, centerIn, "")
                        newView.IDTag = NoOfSections
                        ' The zero-length station line is replaced with a line across the web. Its
                        ' first point keeps the station X, which the elevation code later reads as
                        ' the cut position.
                        SetSectionViewProps(newView)
                    End If
                Next
            Next
        End If

        '
        sBase = Caption
        Scale = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX
        ' The profile view uses the elevation scale in both directions.
        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
            sBase & ": Reinforcement Profile", MemberDetViewTypes.AstProfileA, _
            Scale, Scale, ptZero, ptLast, centerIn, "")
        '
        myBaseViews.SetDetObject(Me)
        '
    End Sub
    '==========================================================
    'Sets the XS limits for a given base view
    '==========================================================
    '
    Private Sub SetSectionViewProps(ByVal inView As cDetBaseView)
        ' Turns a station-only view line into the section cut. The line runs across the web from
        ' -w1 to w1 at the same X, and the view takes vertical limits from 12 below the beam
        ' soffit to 18 above OffsetZ. Example: web 12, depth 24, OffsetZ 0 give a line from Y -24
        ' to 24 and MinY -36, MaxY 18. GenerateSectionView later reads the line's Pt2.Y as the
        ' half-width of the cut.
        Dim S As sLine3D = inView.ViewLine
        Dim X As Double
        X = S.Pt1.X
        Dim w As Double = mySDObj.XSWebWidthForDist(X)
        Dim w1 As Double = w + 12
        Dim d As Double = mySDObj.XSDepthForDist(X)
        Dim H1 As Double = Me.mySDObj.OffsetZ - d - 12
        Dim H2 As Double = Me.mySDObj.OffsetZ + 18
        Dim bounds As sBounds3D
        Dim MinZ As Double = -1.0!
        Dim MaxZ As Double = 100.0!
        ' For an upturned section, the top limit is raised by Depth minus TopT of the first
        ' section range, whatever the station.
        If mySDObj.XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
            H2 += mySDObj.XSRange(1).XS.Depth - mySDObj.XSRange(1).XS.TopT
        End If
        Dim viewLine As New sLine2D(X, -w1, X, w1)
        bounds = New sBounds3D(0)
        bounds.MinZ = MinZ
        bounds.MaxZ = MaxZ
        bounds.MinY = H1
        bounds.MaxY = H2
        inView.ViewBounds = bounds
        inView.ViewLine = New sLine3D(viewLine.Pt1.X, viewLine.Pt1.Y, 0, viewLine.Pt2.X, viewLine.Pt2.Y, 0)
    End Sub
    '
    '==============================================================================================
    'Extents of this detailed item in plan
    '==============================================================================================
    '
    Public Overrides Function PlaneBounds() As sBounds2D
        ' The plan extent is taken from the centreline alone; beam width is not included.
        Dim bound As New sBounds2D(0)
        mySDObj.CLine.UpdateBounds(bound)
        Return bound
    End Function
    '
    '==============================================================================================
    'Extents of this model in the true model units
    '==============================================================================================
    '
    Public Overrides Function Bounds() As sBounds3D
        ' The 3D extent is flat: both corners sit at the centreline's LevelZ.
        With mySDObj.CLine
            Return New sBounds3D(.Pt1.X, .Pt1.Y, .LevelZ, .Pt2.X, .Pt2.Y, .LevelZ)
        End With
    End Function
    '
    '=====================================================================================
    'Returns simlar objects that can be batch designed with this one.
    '=====================================================================================
    '
    Public Overrides Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean, Optional ByVal inIncludeSelf As Boolean = False) As String()
        ' Only a master beam with a non-empty SimilarList returns IDs. Every other case falls
        ' through to Nothing.
        If mySDObj.IsMaster Then
            Dim sList As String = mySDObj.SimilarList
            If sList <> "" Then
                Dim sStrIDs() As String = sList.Split(",".ToCharArray)
                If sStrIDs Is Nothing Then
                    Return Nothing
                Else
                    ' size is the highest index of the comma split. z shifts the output: -1 puts
                    ' the first kept ID at index 0, and 0 puts it at index 1, leaving slot 0
                    ' empty.
                    Dim size As Integer = sStrIDs.GetUpperBound(0)
                    Dim z As Integer
                    If inZeroBased Then
                        z = -1
                    Else
                        z = 0
                    End If
                    Dim j As Integer = z
                    ' The array is sized for every entry and then trimmed to the last slot
                    ' written. Example: "A,B,C" with this beam named B, one-based, gives A at 1
                    ' and C at 2 in an array trimmed to 0..2. Zero-based, it gives A at 0 and C at
                    ' 1.
                    Dim sMasterList(size + z + 1) As String
                    For i As Integer = 0 To size
                        If sStrIDs(i) <> "" Then
                            If inIncludeSelf Then
                                j += 1
                                sMasterList(j) = sStrIDs(i)
                            Else 'excludeself, default behaviour
                                ' By default the beam's own IDName is left out. Empty entries from
                                ' stray commas are always skipped.
                                If Not (sStrIDs(i) = mySDObj.IDName) Then
                                    j += 1
                                    sMasterList(j) = sStrIDs(i)
                                End If
                            End If
                        End If
                    Next
                    ' If nothing was kept, j still equals z. The zero-based result is then an
                    ' empty array, and the one-based result a single empty slot.
                    ReDim Preserve sMasterList(j)
                    Return sMasterList
                End If
            End If
        End If
        'If we get here then return nothing
        Return Nothing
    End Function
    '
    '=====================================================================================
    'Sets similar list ofobjects that can be batch designed with this one.
    '=====================================================================================
    '
    Public Overrides Sub SetSimilarObjList(ByVal inList As String)
        ' GetSimilarDetObjIDs and GenerateRebarSchedule read this comma-separated list back.
        mySDObj.SimilarList = inList
    End Sub
    '
    '=================================================================================================
    'Basic functions overriden ro provide sboject detailing
    '=================================================================================================
    '
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        ' This object is registered as current before any generator runs. The generators set it
        ' again themselves.
        cAppDet.CurrentDetObj = Me
        ' A view type not listed below leaves the view untouched, yet the call still reports OK.
        Select Case inView.ViewType
            Case MemberDetViewTypes.Elevation
                GenerateElevationView(inView)

            Case MemberDetViewTypes.ElevationAllBars
                GenerateElevationViewAllBars(inView)

            Case MemberDetViewTypes.Section
                GenerateSectionView(inView)

            Case MemberDetViewTypes.AstProfileA
                GenerateAstProfileView(inView)
        End Select
        Return FunctionResponse.OK
    End Function
    '
    '======================================================================================
    'Returns a drawing view for the elevation of this beam
    '======================================================================================
    '
    Private Function GenerateElevationView(ByVal inView As cDetBaseView) As FunctionResponse
        ' Builds the whole-beam elevation. The background is either the slab cut along the shifted
        ' centreline or plain beam polygons. Support dimensions and grid lines are added where the
        ' background has no grid system, then section marks and the bar drawings. The view is
        ' clipped to a band 48 above and below the beam and shifted so X=0 is the beam start.
        Dim viewID As String = inView.IDTag
        'If viewID is not blank then it is a part slevation
        If viewID <> "" Then
            ' Part views built by AutoWrap carry their peak range in IDTag.
            Return GeneratePartElevation(inView)
        End If
        'If we get here then generate a whole view
        Dim pt13 As sLine2D
        Dim scaleX, scaleY, db As Double, i As Integer
        Dim tempView As New sView2D("Test")
        Dim bound As sBounds2D
        Dim tmpAreaElev As sPolygons2D

        ' create area for elevation and translate for DrawObject
        pt13 = mySDObj.CLine
        ' ComputeEleBounds gives the beam's elevation extent. Its Near value is used as the offset
        ' that brings the centreline onto the face being drawn.
        bound = mySDObj.ComputeEleBounds
        scaleX = inView.ScaleX
        scaleY = inView.ScaleY

        ' This 48 is the margin kept above and below the beam and also sets the spacing used for
        ' dimension and section-line clearances.
        db = 48

        'create BackGround from Cline
        Dim cbnd3D As New sBounds3D(-1.0!, bound.MinY - 1.0! * db, -1.0!, pt13.Length() + 2 * myTol.SuppDistTol / 2, bound.MaxY + 1.0! * db, 100.0!)
        Dim offsetD As Double = bound.Near
        pt13 = pt13.GetOffsetLine(offsetD)
        ' The line is extended by half the support tolerance at each end, so supports at the beam
        ' ends fall inside the drawing. That is why everything is shifted back by the same half
        ' tolerance later.
        pt13.ExpandShrink(myTol.SuppDistTol / 2.0!, myTol.SuppDistTol / 2.0!, False)
        Dim cL As New sLine3D(pt13)
        Dim newBounds As New sBounds2D(0)
        'check to see if there are any slabs through this BeamRC
        If Not cAppDet.Detailer.UseQuickDetailing And (Not mySlab Is Nothing) Then
            'generate temporary base view
            Dim newSlabView As New cDetBaseView("ID", "Section", MemberDetViewTypes.SectionNoBars, scaleX, scaleY, cbnd3D, Me, cL, New sPoint3D, "")
            ' The slab draws its own section along this line. Quick detailing, or the absence of a
            ' slab, uses plain polygons instead.
            mySlab.GenerateNewView(newSlabView)
            tempView = newSlabView.View2D
            If tempView.GridSystems.Count > 0 Then tempView.GridSystems.GridSys(1).AddDimMargin = False
            tempView.UpdateEntitiesList()
            tempView.ComputeBounds()
            newBounds = tempView.Bounds
        Else 'generate masbeam slab with simple rectangles
            'Supports rectangles
            'Span Rectangles
            'Find the average spacing between each support
            Dim SupCnt As Integer = mySupports.Count()
            'find the average support width on the leftside
            Dim ix As Double = mySupports.Item(1).X0 - mySupports.Item(1).X1
            ' ix is taken from the first support and Rx from the last, as X0−X1 and X2−X0. Both
            ' are passed to the polygon builder as the end widths.
            Dim Rx As Double = mySupports.Item(SupCnt).X2 - mySupports.Item(SupCnt).X0
            tmpAreaElev = mySDObj.GetPolygonsInElevation(pt13, 100, ix, Rx) 'generates the temp area
            tmpAreaElev.AssignDispTag(RCDetViewItems.BeamEle.ToString())
            tempView.Areas.Add(tmpAreaElev)
        End If

        Dim dimY, dimX, dimX1, ddimH As Double
        Dim dimLine As sDimLine2D
        Dim ls As sLine2D
        Dim dimText As String
        ' A slab view that brings its own grid system already carries dimensions, so these are
        ' only added otherwise.
        If tempView.GridSystems.Count = 0 Then
            'placement of dimlines
            'fix dim lines just below based on slab
            dimY = bound.MinY + 0.25 * db
            For i = 1 To mySupports.Count - 1
                ' The dimension text is the distance between consecutive support X0 values in work
                ' units. Example: X0 values 0 and 300 give a dimension labelled 300, drawn from
                ' tol/2 to 300+tol/2 and set 12 above the beam bottom.
                ddimH = mySupports.Item(i + 1).X0 - mySupports.Item(i).X0
                dimX = mySupports.Item(i).X0 + myTol.SuppDistTol / 2.0!
                dimX1 = mySupports.Item(i + 1).X0 + myTol.SuppDistTol / 2.0!
                dimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(ddimH, DataTypes.Length)
                dimLine = New sDimLine2D(dimText, dimX, dimY, dimX1, dimY)
                dimLine.DispTag = RCDetViewItems.BeamDim.ToString
                tempView.DimLines.Add(dimLine)
            Next
            ' Grid lines sit at each support X0, shifted by the same half tolerance as the
            ' extended centreline, and run from 12 below the dimension line to 24 above the beam.
            For i = 1 To mySupports.Count
                dimX = mySupports(i).X0 + myTol.SuppDistTol / 2.0!
                ls = New sLine2D(dimX, dimY - 0.25 * db, dimX, bound.MaxY + 0.5 * db)
                ls.DispTag = RCDetViewItems.GridLine.ToString
                tempView.Lines.Add(ls)
            Next i
        End If

        ' Whatever extent the slab view had, the clip rectangle is reset to the background box
        ' built above.
        newBounds.MinX = cbnd3D.MinX
        newBounds.MinY = cbnd3D.MinY
        newBounds.MaxX = cbnd3D.MaxX
        newBounds.MaxY = cbnd3D.MaxY
        If newBounds.Width() > 0 And newBounds.Height() > 0 Then
            tempView = tempView.GetClip(newBounds, ClipReturnTypes.Inside)
        End If

        tempView.UpdateEntitiesList()
        ' This shift undoes the half-tolerance extension, so support dimensions drawn at X0+tol/2
        ' end up at X0.
        tempView.Move(-myTol.SuppDistTol / 2.0!, 0)

        Dim iniDimLines As New sLines2D(0)
        Dim iniTextfor_BackBoneDimLine As New sAnnotations2D(0)

        'do XS-line
        Dim XsBlockClear As Double = 0.5 * db
        ' Section lines in this view start at tol/2 − MinX, which with MinX = −1 and tol 24 is 13.
        ' The vertical limits are the beam band pulled in by 24 at each side.
        myXsX0 = myTol.SuppDistTol / 2.0! - newBounds.MinX
        myXsY2 = bound.MaxY - XsBlockClear
        myXsY1 = bound.MinY + XsBlockClear
        '--------------------------------------------------
        For i = 0 To myBaseViews.Count - 1
            With myBaseViews.Item(i)
                ' Only live section views are marked. Their view line's first X is the station set
                ' when the view was defined.
                If .ViewType = MemberDetViewTypes.Section And .Alive Then
                    ls = New sLine2D(.ViewLine.Pt1.X, bound.MinY + XsBlockClear, .ViewLine.Pt1.X, bound.MaxY - 0.5 * XsBlockClear)
                    iniDimLines.Add(ls)
                    ' The section mark text comes from the number stored in IDTag.
                    dimText = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(CType(.IDTag, Integer))
                    iniTextfor_BackBoneDimLine.Add(New sSectionCut2D(dimText, DetModelTypes.BeamsRC, myBaseViews.Item(i).IDName, ls) With {.DisplayTag = RCDetViewItems.SectionMarkBeam.ToString})
                End If
            End With
        Next
        iniTextfor_BackBoneDimLine.AssignDispTag(RCDetViewItems.SectionMarkBeam.ToString)
        tempView.Annotations.Add(iniTextfor_BackBoneDimLine)

        'Places the Rebars in the elevation
        Dim baseViewEle As sView2D
        ' Bars are drawn only when the top profile has points up to index 2 or beyond.
        If Not myTopProf.Points Is Nothing Then
            If myTopProf.Points.GetUpperBound(0) > 1 Then
                ' The scale-based overload draws the top, bottom and web bars with their callouts
                ' and dimensions.
                baseViewEle = GenerateRebarElevationView(scaleX)
                tempView.Add(baseViewEle)
            End If
        End If

        tempView.Caption.MainText = inView.Caption
        tempView.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.IsGenerated = True
        inView.View2D = tempView

    End Function
    ''' <summary>
    ''' Draws the part of the elevation between two top peaks named in IDTag. Example: "3|4|" splits
    ''' to "3", "4", "", so the part runs from peak 3's high point to peak 5's, the peak after the
    ''' last listed interval. The part is clipped from −1 to 48 past its length, and sections inside
    ''' it are shifted so the part starts at zero.
    ''' </summary>
    Private Function GeneratePartElevation(ByVal inView As cDetBaseView) As FunctionResponse
        Dim viewID As String = inView.IDTag
        Dim spanIDs() As String = viewID.Split("|".ToCharArray)
        Dim last As Integer = spanIDs.GetUpperBound(0)
        ' The string entries are converted implicitly to Integer. The trailing "|" that AutoWrap
        ' always writes is what makes last−1 the final listed interval.
        Dim spanStart As Integer = spanIDs(0)
        Dim spanEnd As Integer = spanIDs(last - 1) + 1
        Dim peak As sSDAstPeak = myTopProf.Peaks.Item(spanStart)
        Dim X1 As Double = peak.High.Dist
        peak = myTopProf.Peaks.Item(spanEnd)
        Dim X2 As Double = peak.High.Dist
        Dim slabSpan As Double = mySDObj.CLine.Length
        Dim pt13 As sLine2D
        Dim scaleX, scaleY, db As Double, i As Integer
        Dim tempView As New sView2D("Test")
        Dim bound As sBounds2D

        ' create area for elevation and translate for DrawObject
        Dim pa As sPoint2D = mySDObj.CLine.GetPointAtXFraction(X1 / slabSpan)
        Dim pb As sPoint2D = mySDObj.CLine.GetPointAtXFraction(X2 / slabSpan)
        pt13 = New sLine2D(pa, pb)
        bound = mySDObj.ComputeEleBounds
        scaleX = inView.ScaleX
        scaleY = inView.ScaleY

        db = 48


        'create BackGround from Cline
        Dim cbnd3D As New sBounds3D(-1.0!, bound.MinY - 1.0! * db, -1.0!, pt13.Length() + 2 * myTol.SuppDistTol / 2, bound.MaxY + 1.0! * db, 100.0!)
        Dim offsetD As Double = bound.Near
        pt13 = pt13.GetOffsetLine(offsetD)
        pt13.ExpandShrink(myTol.SuppDistTol / 2.0!, myTol.SuppDistTol / 2.0!, False)
        Dim cL As New sLine3D(pt13)

        'check to see if there are any slabs through this BeamRC
        If Not (mySlab Is Nothing) Then
            'generate temporary base view
            Dim newSlabView As New cDetBaseView("ID", "Section", MemberDetViewTypes.SectionNoBars, scaleX, scaleY, cbnd3D, Me, cL, New sPoint3D, "")
            ' Only a slab background is drawn here; without a slab the part view has no beam
            ' outline.
            mySlab.GenerateNewView(newSlabView)
            tempView = newSlabView.View2D
            If tempView.GridSystems.Count > 0 Then tempView.GridSystems.GridSys(1).AddDimMargin = False
            tempView.UpdateEntitiesList()
        End If

        'Cut hort the base view for the span
        Dim viewBounds As sBounds2D
        ' The part is cut from X −1 to 48 beyond its own length, keeping the band above and below
        ' the beam.
        viewBounds.MinX = -1
        viewBounds.MinY = cbnd3D.MinY
        viewBounds.MaxX = X2 - X1 + 48
        viewBounds.MaxY = cbnd3D.MaxY
        If viewBounds.Width() > 0 And viewBounds.Height() > 0 Then
            tempView = tempView.GetClip(viewBounds, ClipReturnTypes.Inside)
        End If

        tempView.UpdateEntitiesList()
        tempView.Move(-myTol.SuppDistTol / 2.0!, 0)

        Dim iniDimLines As New sLines2D(0)
        Dim iniTextfor_BackBoneDimLine As New sAnnotations2D(0)

        'do XS-line
        Dim dimText As String
        Dim XsBlockClear As Double = 0.5 * db
        '--------------------------------------------------
        For i = 0 To myBaseViews.Count - 1
            With myBaseViews(i)
                If .ViewType = MemberDetViewTypes.Section Then
                    Dim vx As Double = .ViewLine.Pt1.X
                    ' Only sections strictly inside the part are marked. They are shifted by −X1
                    ' so positions are measured from the part's start.
                    If vx > X1 And vx < X2 Then
                        Dim ls As New sLine2D(vx - X1, cbnd3D.MinY + XsBlockClear, vx - X1, cbnd3D.MaxY - XsBlockClear)
                        iniDimLines.Add(ls)
                        dimText = cAppDet.PrefMain.Memb.BeamRC.DefScales.GetSectionName(CType(.IDTag, Integer))
                        iniTextfor_BackBoneDimLine.Add(New sSectionCut2D(dimText, DetModelTypes.BeamsRC, myBaseViews.Item(i).IDName, ls))
                    End If
                End If
            End With
        Next
        iniTextfor_BackBoneDimLine.AssignDispTag(RCDetViewItems.SectionMarkBeam.ToString)
        tempView.Annotations.Add(iniTextfor_BackBoneDimLine)

        'Places the Rebars in the elevation
        Dim baseViewEle As sView2D
        If Not myTopProf.Points Is Nothing Then
            If myTopProf.Points.GetUpperBound(0) > 1 Then
                baseViewEle = GenerateRebarElevationView(X1, X2)
                baseViewEle.UpdateEntitiesList()
                ' The bar drawing is shifted by −X1 to line up with the part origin.
                baseViewEle.Move(-X1, 0)
                tempView.Add(baseViewEle)
            End If
        End If

        tempView.Caption.MainText = inView.Caption
        tempView.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.View2D = tempView

    End Function
    '
    '======================================================================================
    'Returns an elevation view with all bars visible
    '======================================================================================
    '
    Private Function GenerateElevationViewAllBars(ByVal inView As cDetBaseView) As FunctionResponse
        ' Draws the beam outline and every top and bottom bar as its own line with a callout, each
        ' carrying an "L=" length label, staggered so the callouts do not overlap. Bars are
        ' generated first if they have not been. The scale comes from preferences rather than from
        ' the view.
        Dim scaleX, scaleY As Double
        Dim tempView As New sView2D("Test")
        Dim i As Integer, j As Integer
        '
        scaleX = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX
        scaleY = scaleX
        ' create area for elevation and translate for DrawObject
        Dim pt13 As sLine2D = mySDObj.CLine
        ' The elevation outline comes from the beam polygons along the centreline, not from a
        ' slab.
        Dim newArea As sPolygons2D = mySDObj.GetPolygonsInElevation(pt13, 100)
        newArea.AssignDispTag(RCDetViewItems.BeamEle.ToString())
        tempView.Areas.Add(newArea)
        '
        Dim bound As sBounds2D = New sBounds2D(0)
        newArea.UpdateBounds(bound)
        Dim dimX As Double
        If tempView.GridSystems.Count = 0 Then
            'placement of dimlines
            Dim dimY As Double = bound.MinY - 1.0! * scaleX
            For i = 1 To mySupports.Count - 1
                Dim ddimH As Double = mySupports(i + 1).X0 - mySupports(i).X0
                Dim dimX1 As Double = mySupports(i + 1).X0
                dimX = mySupports(i).X0
                Dim dimText As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(ddimH, DataTypes.Length)
                Dim dimLine As New sDimLine2D(dimText, dimX, dimY, dimX1, dimY)
                dimLine.DispTag = RCDetViewItems.BeamDim.ToString
                tempView.DimLines.Add(dimLine)
            Next
            For i = 1 To mySupports.Count
                dimX = mySupports(i).X0
                Dim ls As New sLine2D(dimX, dimY - 0.25 * scaleX, dimX, bound.MaxY + 0.5 * scaleX)
                ls.DispTag = RCDetViewItems.GridLine.ToString
                tempView.Lines.Add(ls)
            Next
        End If

        ' GenerateRebars may abort on too few design points or out-of-range sizes. In that case
        ' the peaks carry no bars and only the outline is drawn.
        If Not IsRebarGenerated Then
            GenerateRebars()
        End If

        Dim baseViewEle As New sLineDotCalls(0)
        Dim iniTextfor_BackBoneDimLine As sAnnotations2D
        '
        Dim callX As Double = 0.4 '
        ' Callout boxes are sized from the sheet setup in model units.
        Dim callDx As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        Dim callDy As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        Dim artLength As Double = cAppDet.PrefMain.Drg.Setup.SymbolSizeInModelUnits * 3.0!
        ' The callout step is at least three symbol sizes, so a callout never crowds the symbols
        ' drawn with it.
        callDy = System.Math.Max(callDy, artLength)
        Dim y0 As Double
        Dim callY As Double
        Dim callX0 As Double
        Dim ext As sRebarExtentSingle
        Dim exits As sRebarExtents
        Dim pk As sSDAstPeak
        For i = 1 To myTopProf.Peaks.Count
            ' Even-numbered peaks start one step higher than odd ones, and each bar in a peak
            ' moves two steps further out. Example with callDy 6: peak 1 uses offsets 0, 12, 24
            ' and peak 2 uses 6, 18, 30, each added to the bar's own height.
            If cApp.IsEven(i) Then
                y0 = callDy
            Else
                y0 = 0
            End If
            pk = myTopProf.Peaks.Item(i)
            exits = pk.BarExts
            For j = 1 To exits.Count
                ext = CType(exits(j), sRebarExtentSingle)
                ext.CallX = callX
                ext.CallDx = callDx
                ext.CallDy = callDy
                callY = y0 + ext.Origin.Point.Y
                ' callX0 is passed as 0. The "L=" text boxes collect in iniTextfor_BackBoneDimLine
                ' through the ByRef argument.
                baseViewEle.Add(GenerateRebarCallForAllBars(ext, RCDetViewItems.RebarBeamTop.ToString, RCDetViewItems.RebarBeamCall.ToString, callX0, callY, iniTextfor_BackBoneDimLine))
                y0 += (2 * callDy)
            Next
        Next
        For i = 1 To myBotProf.Peaks.Count
            If cApp.IsEven(i) Then
                y0 = -callDy
            Else
                y0 = 0
            End If
            pk = myBotProf.Peaks.Item(i)
            exits = pk.BarExts
            For j = 1 To exits.Count
                ext = CType(exits(j), sRebarExtentSingle)
                ext.CallX = callX
                ext.CallDx = callDx
                ' A negative CallDy turns bottom-bar callouts downward, matching the decreasing
                ' offsets below.
                ext.CallDy = -callDy
                callY = y0 + ext.Origin.Point.Y
                baseViewEle.Add(GenerateRebarCallForAllBars(ext, RCDetViewItems.RebarBeamBot.ToString, RCDetViewItems.RebarBeamCall.ToString, callX0, callY, iniTextfor_BackBoneDimLine))
                y0 -= (2 * callDy)
            Next
        Next
        ' The collected length labels and the callouts go into the view as separate collections.
        tempView.Annotations.Add(iniTextfor_BackBoneDimLine)
        tempView.RebarCalls.Add(baseViewEle)
        tempView.Caption.MainText = inView.Caption
        tempView.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.IsGenerated = True
        inView.View2D = tempView

    End Function
    '
    '=============================================================================================================
    'Functions to draw plan view of generation
    '=============================================================================================================
    '
    Private Function GenerateRebarCallForAllBars(ByVal inExt As sRebarExtentSingle, _
               ByVal inLinDispTag As String, ByVal inCoDispTag As String, _
               ByVal inX0 As Double, ByVal inY0 As Double, _
               ByRef inTxts As sAnnotations2D) As sLineDotCall

        ' Builds one bar's elevation callout. It stores X2−X1 under "L", moves the extent to
        ' X1+inX0 at height inY0, and fetches its callout. It then converts the callout points to
        ' global coordinates once, styles the lines and callout from the view options, and adds an
        ' "L=" text at 75 % of the bar's length. Example: X1 100 and X2 300 give L=200, with the
        ' text at X 250 and Y inY0+0.75·CallDy.
        Dim newLineDotCall As sLineDotCall
        Dim newCalloutText As sTextBox

        With inExt
            Dim callOrigin As New sPoint2D(inX0, inY0)
            Dim vLine As New sLine2D(.X1, 0, .X2, 0)
            .Rebar("L") = .X2 - .X1
            .SetDistances(.X1 + callOrigin.X, callOrigin.Y)

            newLineDotCall = .GetCalloutInElevation(0.0, 0.0, 0.0, SurfaceLocations.Top)
            ' PointsGlobal marks points already shifted by MarkPt. The flag stops a second call
            ' from moving them twice.
            If Not newLineDotCall.CallOut.PointsGlobal Then
                newLineDotCall.CallOut.Points.Move(newLineDotCall.CallOut.MarkPt.X, newLineDotCall.CallOut.MarkPt.Y)
                newLineDotCall.CallOut.PointsGlobal = True
            End If
            newLineDotCall.Lines.AssignDispTag(inLinDispTag)
            newLineDotCall.CallOut.Tag = inCoDispTag
            'now assign line and text properties
            With newLineDotCall
                Dim i As Integer
                For i = 1 To .Lines.Count
                    ' Only lines that carry a display tag get draw and text properties for GDI+
                    ' output.
                    If .Lines.PLines(i).DispTag <> "" Then
                        .Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(inLinDispTag, OutputDevices.GDIPlus)
                        .Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(inLinDispTag, OutputDevices.GDIPlus)
                    End If
                Next i
                ' The callout takes its look from the call display tag, not the bar tag.
                .CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(inCoDispTag, OutputDevices.GDIPlus)
                .CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(inCoDispTag, OutputDevices.GDIPlus)
            End With
            '
            Dim Val As Double = .Rebar("L")
            Dim origin As sPoint2D = vLine.GetPointAtXFraction(0.75)
            origin.Move(0, inY0 + 0.75 * .CallDy)
            ' The text uses the bar-length formatter, so it follows the bar-length units rather
            ' than plain length.
            Dim sText As String = "L=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(Val)
            newCalloutText = New sTextBox(sText, origin, 0)
            newCalloutText.DisplayTag = inCoDispTag
            inTxts.Add(newCalloutText)

            Return newLineDotCall
        End With
    End Function
    ''' <summary>
    ''' Returns the section-line placement written by the last whole elevation, or zeros before one
    ''' is built.
    ''' </summary>
    Public Sub GetXSLineParams(ByRef outX0 As Double, ByRef outY1 As Double, ByRef outY2 As Double)
        outX0 = myXsX0
        outY1 = myXsY1
        outY2 = myXsY2
    End Sub

    Private Function GenerateRebarElevationView(ByVal inScale As Double) As sView2D
        ' Assembles the bars for the whole elevation from each peak's polylines and callouts. Top
        ' bars come first so their callouts can set how high the dimension lines go. Web bars are
        ' drawn either in full or as callouts only, depending on the ShowAllBars preference.
        Dim outView As New sView2D("Temp")
        Dim i As Integer
        Dim dimLine As sDimLines2D, i1 As Integer
        ' Callout size depends on the view scale here, unlike the all-bars view, which uses the
        ' unscaled size.
        Dim callDx As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits(inScale)
        Dim callDy As Double = callDx
        Dim callX0 As Double = callDx
        '
        Dim callDy1 As Double = callDx * 1.5
        '
        cAppDet.CurrentDetObj = Me
        ' callY0 is handed to each top peak's callout builder, then raised by one dimension-line
        ' step to place the dimensions.
        Dim callY0 As Double = 0.0#
        For i = 1 To myTopProf.Peaks.Count
            ' top bars
            Dim exits As sRebarExtents = myTopProf.Peaks(i).BarExts
            Dim drLines As sPolyLines2D = myTopProf.Peaks(i).GetBarPLinesInElevation()
            drLines.AssignDispTag(RCDetViewItems.RebarBeamTop.ToString)
            outView.Plines.Add(drLines)
            Dim callOut As sAnnotations2D = myTopProf.Peaks(i).GetCalloutsInElevation(mySupports, callX0, callDy1, 0.5 * callDy1, callY0)
            callOut.AssignDispTag(RCDetViewItems.RebarBeamCall.ToString)
            outView.Annotations.Add(callOut)
        Next
        ' Dimension lines sit at the larger of 2.5 callout sizes and callY0. Example: callDx 4 and
        ' callY0 still 0 give callY0 6 and plMaxY 10.
        Dim plMaxY As Double = 2.5 * callDx   ' 2 row of call outs 
        Dim DimLineAdd As Double = callDx * 1.5
        callY0 += DimLineAdd
        plMaxY = Math.Max(plMaxY, callY0)
        'do the dim lines based on the top bars
        dimLine = myTopProf.GetTopDimLinesInElevations(mySupports, plMaxY, DimLineAdd, 12)
        ' Top and bottom dimension lines share the same height and step, and both are passed 12 as
        ' their final argument.
        dimLine.AssignDispTag(RCDetViewItems.RebarBeamDim.ToString)
        outView.DimLines.Add(dimLine)
        dimLine = myBotProf.GetBotDimLinesInElevations(mySupports, plMaxY, DimLineAdd, 12)
        dimLine.AssignDispTag(RCDetViewItems.RebarBeamDim.ToString)
        outView.DimLines.Add(dimLine)
        '
        'Bottom bars
        '
        For i = 1 To myBotProf.Peaks.Count
            Dim exits As sRebarExtents = myBotProf.Peaks(i).BarExts
            Dim drLines As sPolyLines2D = myBotProf.Peaks(i).GetBarPLinesInElevation()
            drLines.AssignDispTag(RCDetViewItems.RebarBeamBot.ToString)
            outView.Plines.Add(drLines)
            ' Bottom callouts are placed by span rather than by support, and go downward through
            ' the negative offset.
            Dim callOut As sAnnotations2D = myBotProf.Peaks(i).GetCalloutsInElevation(mySpans, callX0, -callDy1)
            callOut.AssignDispTag(RCDetViewItems.RebarBeamCall.ToString)
            outView.Annotations.Add(callOut)
        Next
        '
        'Web bars
        '
        If myDetPref.BarCall.ShowAllBars Then
            Dim c As sLineDotCalls
            ' With ShowAllBars, every web bar is drawn; otherwise only callouts are produced. Both
            ' paths tag the lines as web bars and the callouts as calls.
            c = myWebBarExts.GetAllBarsInElevation(callDy, callX0, callDy1, SurfaceLocations.None)
            For i1 = 1 To c.Count
                c.Items(i1).Lines.AssignDispTag(RCDetViewItems.RebarBeamWeb.ToString)
                c.Items(i1).CallOut.DispTag = RCDetViewItems.RebarBeamCall.ToString
            Next i1
            outView.RebarCalls.Add(c)
        Else
            Dim c As sLineDotCalls
            c = myWebBarExts.GetCalloutsInElevation(callDy, callX0, callDy1, SurfaceLocations.None)
            For i1 = 1 To c.Count
                c.Items(i1).Lines.AssignDispTag(RCDetViewItems.RebarBeamWeb.ToString)
                c.Items(i1).CallOut.DispTag = RCDetViewItems.RebarBeamCall.ToString
            Next i1
            outView.RebarCalls.Add(c)

        End If
        Return outView
        '
    End Function
    Private Function GenerateRebarElevationView(ByVal inX1 As Double, ByVal inX2 As Double) As sView2D
        Dim outView As New sView2D("Temp")
        cAppDet.CurrentDetObj = Me

        Return outView
    End Function

    '=============================================================================================================
    'Functions to draw section view of generation
    '=============================================================================================================
    '
    Private Function GenerateSectionView(ByVal inView As cDetBaseView) As FunctionResponse
        ' Draws one section. The cut line from SetSectionViewProps is rotated and moved into plan
        ' to cut the slab, or plain section polygons are used when quick detailing or when no slab
        ' is set. The result is clipped and shifted so X=0 is the beam centreline. Depth and width
        ' dimensions and the bars cut at the station are then added.
        Dim scaleX, scaleY, angleDeg As Double
        Dim tempView As New sView2D("Test")
        ' The centreline angle turns the local cross-cut into plan coordinates for the slab cut.
        angleDeg = mySDObj.CLine.AngleDeg()
        '
        Dim bnd As sBounds3D = inView.ViewBounds
        '
        'place/clip the slab view
        '
        Dim vLine3D As sLine3D = inView.ViewLine
        ' Pt1.X of the stored line is the station along the beam; Pt2.Y is half the cut length.
        Dim vLine2D As sLine2D = vLine3D.ToLine2D()
        Dim pX0 As Double = vLine2D.Pt1.X
        ' pY1 is the web width of the beam as it is now, and pY2 the half-length of the cut line
        ' (web width + 12 as SetSectionViewProps lays it out): a view carried over from a previous
        ' detailing keeps its cut line after the beam was made wider.
        Dim pY1 As Double = mySDObj.XSWebWidthForDist(pX0)
        ' Example: a view defined for a 12 wide web has pY2 = 24, so the clip box runs from −1 to
        ' 49.
        Dim pY2 As Double = vLine2D.Pt2.Y
        Dim yBase As Double = bnd.MinY
        Dim zTop As Double = bnd.MaxY
        Dim minZ As Double = bnd.MinZ
        Dim maxZ As Double = bnd.MaxZ
        cAppDet.CurrentDetObj = Me
        ' Rotating by the negative centreline angle and moving to its start places the local cut
        ' in plan.
        vLine2D.Rotate(-angleDeg)
        vLine2D.Move(mySDObj.CLine.Pt1.X, mySDObj.CLine.Pt1.Y)
        Dim cLine As New sLine3D(vLine2D)
        Dim pb As sPoint3D
        ' The clip box spans the whole cut width plus 1 each side, using the vertical and depth
        ' limits stored on the view.
        Dim bounds As New sBounds3D(-1.0#, yBase, minZ, 2 * pY2 + 1.0#, zTop, maxZ)
        scaleX = inView.ScaleX
        scaleY = inView.ScaleY

        Dim newSlabView As New cDetBaseView("ID", "Section", MemberDetViewTypes.SectionNoBars, scaleX, scaleY, bounds, Me, cLine, pb, "")
        ' The fallback draws the section at the station and shifts it right by pY2 and down by
        ' half the depth, into the same frame the clip box uses.
        If cAppDet.Detailer.UseQuickDetailing Or (mySlab Is Nothing) Then
            Dim xSect As sSDBeamXS = mySDObj.XSForDist(pX0)
            Dim beamDepth As Double = mySDObj.XSDepthForDist(inView.ViewLine.Pt1.X)
            Dim b1 As sPolygons2D = xSect.GetPolygons(True)
            b1.AssignDispTag(RCDetViewItems.BeamXS.ToString)
            tempView.Areas.Add(b1)
            tempView.UpdateEntitiesList()
            ' After this move the polygons share the slab path's frame, so the later clip and
            ' shift treat both the same way.
            tempView.Move(pY2, -beamDepth / 2.0!)
        Else 'generate masbeam slab with fake slabs
            mySlab.GenerateNewView(newSlabView)
            tempView = newSlabView.View2D
            If tempView.GridSystems.Count > 0 Then tempView.GridSystems.GridSys(1).AddDimMargin = False
            ' The slab's own dimensions are dropped by replacing them with a new one-slot array;
            ' the beam dimensions are added below.
            tempView.DimLines.DimLines = New sDimLine2D(0) {}
            tempView.UpdateEntitiesList()
        End If
        'clip view
        Dim newBounds As New sBounds2D(0)
        newBounds.MinX = bounds.MinX
        newBounds.MinY = bounds.MinY
        newBounds.MaxX = bounds.MaxX
        newBounds.MaxY = bounds.MaxY
        ' A box with zero width or height skips the clip and keeps the whole view.
        If newBounds.Width() > 0 And newBounds.Height() > 0 Then
            tempView = tempView.GetClip(newBounds, ClipReturnTypes.Inside)
        End If
        'set the clipped view so that ite origin is the CL of the beam
        '
        tempView.UpdateEntitiesList()
        ' Shifting by −pY2 puts the beam centreline at X=0, which the dimensions and bars below
        ' assume.
        tempView.Move(-pY2, 0)
        '
        'Place the dimlines showing the depth and with of the beam w
        'Fix them below the slab above the cline
        Dim txBase As Double = -0.5 * pY1 - 6.0!
        ' OffsetZ is the beam top used for the depth dimension.
        Dim topY As Double = mySDObj.OffsetZ
        Dim dimText As String
        Dim TurnXSy0 As Double
        Dim dimXSectLines As New sDimLines2D(0)

        ' For an upturned section the depth dimension runs from OffsetZ up to OffsetZ − TopT +
        ' depth, and the width dimension sits 8 above that. Example: OffsetZ 0, TopT 6, depth 24
        ' give a depth of 18 and a width line at 26.
        If mySDObj.XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
            TurnXSy0 = topY - mySDObj.XSRange(1).XS.TopT + mySDObj.XSDepthForDist(inView.ViewLine.Pt1.X)
            dimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Math.Abs(topY - TurnXSy0), DataTypes.XSSize)
            dimXSectLines.Add(New sDimLine2D(dimText, txBase, TurnXSy0, txBase, topY) With {.DispTag = RCDetViewItems.BeamDimXS.ToString})
            ' The width dimension spans the web from −pY1/2 to pY1/2.
            txBase = 0.5 * pY1
            TurnXSy0 += 8
            dimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(pY1, DataTypes.XSSize)
            dimXSectLines.Add(New sDimLine2D(dimText, -txBase, TurnXSy0, txBase, TurnXSy0) With {.DispTag = RCDetViewItems.BeamDimXS.ToString})
        Else
            ' Otherwise the depth runs down to OffsetZ − depth, and the width dimension sits 8
            ' below it. Example: web 12, depth 24, OffsetZ 0 give a vertical dimension of 24 at X
            ' −12 and a width line from −6 to 6 at Y −32.
            TurnXSy0 = topY - mySDObj.XSDepthForDist(inView.ViewLine.Pt1.X)
            dimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(Math.Abs(topY - TurnXSy0), DataTypes.XSSize)
            dimXSectLines.Add(New sDimLine2D(dimText, txBase, TurnXSy0, txBase, topY) With {.DispTag = RCDetViewItems.BeamDimXS.ToString})
            txBase = 0.5 * pY1
            TurnXSy0 -= 8
            dimText = cApp.WorkUnits.ConvertUnitAndFormatNumber(pY1, DataTypes.XSSize)
            dimXSectLines.Add(New sDimLine2D(dimText, -txBase, TurnXSy0, txBase, TurnXSy0) With {.DispTag = RCDetViewItems.BeamDimXS.ToString})
        End If
        tempView.DimLines.Add(dimXSectLines)

        '
        'Places the Rebars in the section view
        Dim baseViewXS As sView2D
        If Not myTopProf.Points Is Nothing Then
            If myTopProf.Points.GetUpperBound(0) > 1 Then
                ' The bars drawn are those cut at the station pX0.
                baseViewXS = GenerateRebarSectionView(pX0)
                tempView.Add(baseViewXS)
            End If
        End If
        '
        tempView.Caption.MainText = inView.Caption
        tempView.Caption.SubDispTag = RCDetViewItems.ViewCaption.ToString
        inView.IsGenerated = True
        inView.View2D = tempView
    End Function
    ''' <summary>
    ''' Collects the bars cut at one station. A top or bottom bar is cut when the station lies
    ''' strictly between its origin X and origin X plus its "L" value. The cut bars on each face get
    ''' one combined callout per layer, and the first stirrup run covering the station, widened by
    ''' half its spacing, adds its own callout.
    ''' </summary>
    Private Function GenerateRebarSectionView(ByVal inDist As Double) As sView2D

        Dim outView As New sView2D("Temp")
        Dim countSec As Integer, i As Integer
        Dim j As Integer
        Dim stirr As sRebarExtentStirrup
        Dim callout As sLineDotCall
        Dim exitsSec As sRebarExtents = New sRebarExtents
        ' The buffer holds up to 1000 cut bars per face.
        Dim allExits As sRebarExtents = New sRebarExtents(1000)
        Dim pl As sPlane
        cAppDet.CurrentDetObj = Me
        countSec = 0
        Dim x1, x2, s2 As Double
        For i = 1 To myTopProf.Peaks.Count
            For j = 1 To myTopProf.Peaks(i).BarExts.Count
                x1 = myTopProf.Peaks(i).BarExts(j).Origin.Point.X
                x2 = x1 + myTopProf.Peaks(i).BarExts(j)("L")
                ' A bar ending exactly at the station is not counted as cut.
                If (inDist > x1) And (inDist < x2) Then 'bar is cut
                    countSec += 1
                    allExits.Items(countSec) = myTopProf.Peaks(i).BarExts(j)
                End If
            Next j
        Next i
        'now add combined calleout to outView
        ReDim Preserve allExits.Items(countSec)
        Dim baseViewEle As sLineDotCalls
        ' The top bars are combined into layered callouts before the buffer is reused for the
        ' bottom.
        baseViewEle = Me.GetCombinedCalloustInSection(allExits, RebarLocations.Top, RCDetViewItems.RebarBeamTop.ToString)
        outView.RebarCalls.Add(baseViewEle)
        countSec = 1000
        ' ReDim without Preserve empties the buffer before the bottom bars are collected.
        ReDim allExits.Items(countSec)
        countSec = 0
        For i = 1 To myBotProf.Peaks.Count
            For j = 1 To myBotProf.Peaks(i).BarExts.Count
                x1 = myBotProf.Peaks(i).BarExts(j).Origin.Point.X
                x2 = x1 + myBotProf.Peaks(i).BarExts(j)("L")
                If (inDist > x1) And (inDist < x2) Then 'bar is cut
                    countSec += 1
                    allExits.Items(countSec) = myBotProf.Peaks(i).BarExts(j)
                End If
            Next j
        Next i
        'now add combined calleout to outView
        ReDim Preserve allExits.Items(countSec)
        baseViewEle = Me.GetCombinedCalloustInSection(allExits, RebarLocations.Bottom, RCDetViewItems.RebarBeamBot.ToString)
        outView.RebarCalls.Add(baseViewEle)
        '
        'web bars
        countSec = myWebBarExts.Count
        ' Example: a stirrup run from 10 to 100 with spacing 8 covers stations strictly between 6
        ' and 104.
        For i = 1 To countSec
            stirr = myWebBarExts.Item(i)
            Dim x01 As Double = stirr.CLine.Pt1.X
            Dim x02 As Double = stirr.CLine.Pt2.X
            s2 = stirr.Spacing / 2.0!
            If (inDist > (x01 - s2)) And (inDist < (x02 + s2)) Then 'bar is cut
                countSec += 1
                callout = stirr.GetCalloutInSection(pl, 0.0, 0.4, 6.0, 6.0)
                callout.Lines.AssignDispTag(RCDetViewItems.RebarBeamWeb.ToString)
                callout.CallOut.DisplayTag = RCDetViewItems.RebarBeamCall.ToString
                outView.RebarCalls.Add(callout)
                ' Only the first stirrup run found gets a callout.
                Exit For
            End If
        Next i
        '
        Return outView
    End Function
    ''' <summary>
    ''' Groups the cut bars by LevelID, with only levels 1 to 25 kept. Each non-empty level becomes
    ''' one line-dot callout: a leader polyline, the bars as dots at 1.2 times their diameter, and
    ''' the combined bar designations. Dots use the origin's Z across the section and Y up it,
    ''' matching the slot moves that put slot X into Z. The leader's vertical offset follows the
    ''' face: up for top, down for bottom, none for middle.
    ''' </summary>
    Private Function GetCombinedCalloustInSection(ByVal inExts As sRebarExtents, ByVal inlocation As RebarLocations, ByVal inBarDispTag As String) As sLineDotCalls
        Dim outCall As sLineDotCalls
        Dim i As Integer
        Dim j As Integer = 0
        Dim designations As String
        Dim sepChar As Char = "|"c
        ' Leaders start one callout size beyond the extreme bar.
        Dim y0 As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        Dim dy As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        '
        Select Case inlocation
            Case RebarLocations.Bottom
                dy *= -1.0#
            Case RebarLocations.Middle
                dy *= 0
            Case RebarLocations.Top
                dy *= 1.0#
        End Select
        '
        'reset the extent id name
        '
        Dim allIDNames(25) As String
        ' Each level's entry lists bar indexes as "|1|3", so splitting on "|" leaves an empty
        ' first entry and the indexes from 1. Example: bars 1 and 2 on level 1 and bar 3 on level
        ' 2 give "|1|2" and "|3".
        For i = 1 To inExts.Count()
            j = inExts(i).LevelID
            ' A bar whose LevelID is above 25 appears in no callout.
            If j <= 25 Then 'Cleared out duplicate ID bug by changing array from 25 to 26
                allIDNames(j) &= "|" & i.ToString()
            End If
        Next i
        ' These extremes are not reset between levels, so each level's leader uses the extents of
        ' every level processed so far.
        Dim dimMaxY As Double = 10000.0!
        Dim dimMinY As Double = -10000.0!
        Dim dimMinX As Double = 10000.0!
        Dim drLine As sPoints2D
        Dim rCount1 As Integer = 0
        ' rCount1 counts the non-empty levels. Below, a level whose index equals this count gets
        ' the half-step leader offset.
        For i = 1 To 25
            If allIDNames(i) <> "" Then
                rCount1 += 1
            End If
        Next i
        'reset the number of layers
        For i = 1 To 25
            If allIDNames(i) <> "" Then
                Dim tempBarIDS() As String = allIDNames(i).Split(sepChar)
                Dim item As Integer
                ' tempExts is the number of bars on this level because the split's entry 0 is
                ' empty.
                Dim tempExts As Integer = tempBarIDS.GetUpperBound(0)
                Dim bx As New sPoint3D()
                Dim barpts As New sPoints2D(tempExts)
                For j = 1 To tempExts
                    item = CInt(tempBarIDS(j))
                    bx = inExts(item).Origin.Point

                    ' dimMaxY keeps the smallest Z, dimMinY the largest Z, and dimMinX the
                    ' smallest Y seen.
                    dimMaxY = Math.Min(dimMaxY, bx.Z)
                    dimMinY = Math.Max(dimMinY, bx.Z)
                    dimMinX = Math.Min(dimMinX, bx.Y)
                    designations &= "|" & inExts(item).BarDesig
                    barpts(j) = New sPoint2D(bx.Z, bx.Y)
                    ' Dots are drawn 20 % larger than the bar diameter.
                    barpts.Points(j).Dia = inExts(item).BarDia * 1.2
                    barpts.Points(j).DispTag = inBarDispTag
                Next j
                'create the dropline 
                drLine = New sPoints2D(4)
                ' Level 1's leader is offset a full dy, the counted-last level half a dy the other
                ' way, and the others not at all.
                Select Case i
                    Case 1
                        drLine(1) = New sPoint2D(dimMinY + y0, dimMinX + dy)
                        drLine(2) = New sPoint2D(dimMaxY, dimMinX + dy)
                    Case rCount1
                        drLine(1) = New sPoint2D(dimMinY + y0, dimMinX - 0.5 * dy)
                        drLine(2) = New sPoint2D(dimMaxY, dimMinX - 0.5 * dy)
                    Case Else
                        drLine(1) = New sPoint2D(dimMinY + y0, dimMinX)
                        drLine(2) = New sPoint2D(dimMaxY, dimMinX)
                End Select
                ' The leader starts beyond the bars, runs to the bar row and along it.
                drLine(3) = New sPoint2D(dimMaxY, dimMinX)
                drLine(4) = New sPoint2D(dimMinY, dimMinX)
                If (tempExts > 0) Then
                    ' The leader is grown to hold the bar points from index 3 on, so the two row
                    ' points set above are overwritten by the first bar points. Example: 3 bars
                    ' give a 5-point leader ending on bars 1 to 3.
                    ReDim Preserve drLine.Points(tempExts + 2)
                    For j = 1 To tempExts
                        drLine.Points(j + 2) = barpts(j)
                    Next
                End If
                ' The "|"-joined designations are merged with "+" as the joiner.
                designations = cAppDet.CombineBarCaptions(designations, "|", "+")
                'begin to do the rest of the layers
                outCall.Add(New sLineDotCall((New sCallOut2D(designations, drLine) With {.DisplayTag = RCDetViewItems.RebarBeamCall.ToString}), barpts))
            End If
        Next i

        Return outCall

    End Function
    '=============================================================================================================
    'Functions to draw the profile
    '=============================================================================================================

    Private Function GenerateAstProfileView(ByVal inView As cDetBaseView) As FunctionResponse
        ' Draws the beam outline with the required and provided steel outlines: top above the
        ' beam, bottom mirrored below it, and Av across the middle. Each top or bottom peak with
        ' required steel gets an over/under percentage label. Provided values are refreshed first,
        ' so the outlines match the current bars.
        Dim scaleX, scaleY As Double
        Dim tempView As New sView2D("Test")
        '------------------------------------------------------
        'base view
        '------------------------------------------------------
        scaleX = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX
        scaleY = scaleX
        ' create area for elevation and translate for DrawObject
        Dim pt13 As sLine2D = mySDObj.CLine
        ' As in the all-bars view, the outline comes from beam polygons at the preference scale.
        Dim newArea As sPolygons2D = mySDObj.GetPolygonsInElevation(pt13, 100)
        newArea.AssignDispTag(RCDetViewItems.BeamEle.ToString())
        tempView.Areas.Add(newArea)
        '
        Dim bound As sBounds2D = New sBounds2D(0)
        newArea.UpdateBounds(bound)
        Dim dimX As Double
        ' Dimensions and grid lines are placed the same way as in the all-bars elevation.
        If tempView.GridSystems.Count = 0 Then
            'placement of dimlines
            Dim dimY As Double = bound.MinY - 1.0! * scaleX
            For i As Integer = 1 To mySupports.Count - 1
                Dim ddimH As Double = mySupports(i + 1).X0 - mySupports(i).X0
                Dim dimX1 As Double = mySupports(i + 1).X0
                dimX = mySupports(i).X0
                Dim dimText As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(ddimH, DataTypes.Length)
                Dim dimLine As New sDimLine2D(dimText, dimX, dimY, dimX1, dimY)
                dimLine.DispTag = RCDetViewItems.BeamDim.ToString
                tempView.DimLines.Add(dimLine)
            Next
            For i As Integer = 1 To mySupports.Count
                dimX = mySupports(i).X0
                Dim ls As New sLine2D(dimX, dimY - 0.25 * scaleX, dimX, bound.MaxY + 0.5 * scaleX)
                ls.DispTag = RCDetViewItems.GridLine.ToString
                tempView.Lines.Add(ls)
            Next
        End If

        '----------------------------------------------
        'Add profile Areas
        '----------------------------------------------
        UpdateProvidedProfile()
        ' The beam's elevation extent sets both the scaling and the placement of the outlines.
        Dim bnds As sBounds2D
        bnds = mySDObj.ComputeEleBounds()
        ' Required outlines for top, bottom and Av are built from the profile points.
        Dim Ast1 As sPolygon2D = myTopProf.ToPolygon(1, AstProfileTypes.Required)
        Dim Ast2 As sPolygon2D = myBotProf.ToPolygon(1, AstProfileTypes.Required)
        Dim Ast3 As sPolygon2D = myAVProf.ToPolygon(1, AstProfileTypes.Required)

        ' Provided outlines are built the same way, from the totals UpdateProvidedProfile has just
        ' written.
        Dim Ast4 As sPolygon2D = myTopProf.ToPolygon(1, AstProfileTypes.Provided)
        Dim Ast5 As sPolygon2D = myBotProf.ToPolygon(1, AstProfileTypes.Provided)
        Dim Ast6 As sPolygon2D = myAVProf.ToPolygon(1, AstProfileTypes.Provided)

        ' Only the required top and bottom outlines set the scale, so provided steel beyond the
        ' required height can extend past 75 % of the elevation.
        Dim bndPf As New sBounds2D(0)
        Ast1.UpdateBounds(bndPf)
        Ast2.UpdateBounds(bndPf)

        ' The Av scale is taken from both the provided and the required Av outlines.
        Dim bndPs As New sBounds2D(0)
        Ast6.UpdateBounds(bndPs)
        Ast3.UpdateBounds(bndPs)

        ' Top and bottom profiles are scaled so the required outline spans 75 % of the
        ' elevation height. Av is scaled to 50 %. For example, an elevation 24 high and a
        ' profile 4 high give ff = 4.5. A profile of zero height is left unscaled.
        Dim ff As Double = 1.0
        If bndPf.Height > 0 Then ff = 0.75 * bnds.Height / bndPf.Height

        ' The same factor applies to required and provided outlines, so they compare directly.
        Ast1.Scale(1.0, ff)
        Ast4.Scale(1.0, ff)
        ' A negative factor mirrors the bottom outlines so they hang below the beam.
        Ast2.Scale(1.0, -ff)
        Ast5.Scale(1.0, -ff)
        ' Av is scaled to half the elevation height. Example: elevation 24 and an Av outline 2
        ' high give a factor of 6.
        Dim ffs As Double = 0.5 * bnds.Height / bndPs.Height
        Ast6.Scale(1.0, ffs)
        Ast3.Scale(1.0, ffs)
        '
        Dim baseViewEle As New sAnnotations2D(0)
        Dim pkTest As sSDAstPeak
        For i As Integer = 1 To myTopProf.Peaks.Count
            pkTest = myTopProf.Peaks(i)
            ' Peaks with no required top steel get no label.
            Dim diffTop As Double = pkTest.High.Req
            If diffTop > 0.0 Then
                pkTest = myTopProf.Peaks(i)
                Dim sdX As Double = pkTest.High.Dist
                Dim pt As New sPoint2D(sdX, diffTop * ff + 6)
                ' The percentage comes from the profile point at the peak's distance, not from the
                ' peak's own values.
                Dim pkPoint As sSDAstPoint = myTopProf.GetAstPointForDist(sdX)
                If pkPoint.Req > 0 Then
                    ' The label shows (Prov−Req)/Req as a percentage, rounded to one place.
                    ' Example: Req 2.0 with Prov 2.4 gives "20 % (Over)", and Prov 1.8 gives "-10
                    ' % (Under)"; an exact match reads "0 % (Under)".
                    Dim diffAst As Double = pkPoint.Prov - pkPoint.Req
                    Dim sDimText As String = "Provided = "
                    If diffAst > 0 Then
                        sDimText &= Math.Round(diffAst / pkPoint.Req * 100.0!, 1) & " % (Over)"
                    Else
                        sDimText &= Math.Round(diffAst / pkPoint.Req * 100.0!, 1) & " % (Under)"
                    End If
                    baseViewEle.Add(New sTextBox(sDimText, pt, 0) With {.DispTag = RCDetViewItems.TendonEleCordy.ToString})
                End If
            End If
        Next
        ' Counting this shift and the later move, each top label ends at MaxY + 18 + Req·ff.
        baseViewEle.Move(0, 6)
        Dim baseViewEleBot As New sAnnotations2D(0)
        For i As Integer = 1 To myBotProf.Peaks.Count
            pkTest = myBotProf.Peaks(i)
            Dim diffBot As Double = pkTest.High.Req
            If diffBot > 0.0 Then
                pkTest = myBotProf.Peaks(i)
                Dim sdX As Double = pkTest.High.Dist
                ' Bottom labels mirror the top ones, ending at MinY − 18 − Req·ff.
                Dim pt As New sPoint2D(sdX, -diffBot * ff - 6)
                Dim pkPointBot As sSDAstPoint = myBotProf.GetAstPointForDist(sdX)
                If pkPointBot.Req > 0 Then
                    Dim diffAstBot As Double = pkPointBot.Prov - pkPointBot.Req
                    Dim sDimText As String = "Provided = "
                    If diffAstBot > 0 Then
                        sDimText &= Math.Round(diffAstBot / pkPointBot.Req * 100.0!, 1) & " % (Over)"
                    Else
                        sDimText &= Math.Round(diffAstBot / pkPointBot.Req * 100.0!, 1) & " % (Under)"
                    End If
                    baseViewEleBot.Add(New sTextBox(sDimText, pt, 0) With {.DispTag = RCDetViewItems.TendonEleCordy.ToString})
                End If
            End If
        Next
        baseViewEleBot.Move(0, -6)


        ' Top outlines start 6 above the beam and bottom ones 6 below it.
        Ast1.Move(0, bnds.MaxY + 6)
        Ast4.Move(0, bnds.MaxY + 6)
        Ast2.Move(0, bnds.MinY - 6)
        Ast5.Move(0, bnds.MinY - 6)

        baseViewEle.Move(0, bnds.MaxY + 6)
        baseViewEleBot.Move(0, bnds.MinY - 6)
        ' The Av outlines sit a quarter of the height above the beam bottom.
        Ast3.Move(0, bnds.MinY + bnds.Height * 0.25)
        Ast6.Move(0, bnds.MinY + bnds.Height * 0.25)
        ' Required outlines share one display tag and provided outlines another, so each set can
        ' be styled or hidden as a group.
        Ast1.DispTag = RCDetViewItems.AstProfileReq.ToString()
        Ast2.DispTag = RCDetViewItems.AstProfileReq.ToString()
        Ast3.DispTag = RCDetViewItems.AstProfileReq.ToString()

        Ast4.DispTag = RCDetViewItems.AstProfileAct.ToString()
        Ast5.DispTag = RCDetViewItems.AstProfileAct.ToString()
        Ast6.DispTag = RCDetViewItems.AstProfileAct.ToString()

        tempView.Areas.Add(Ast4)
        tempView.Areas.Add(Ast5)
        tempView.Areas.Add(Ast6)
        tempView.Areas.Add(Ast1)
        tempView.Areas.Add(Ast2)
        tempView.Areas.Add(Ast3)

        tempView.Annotations.Add(baseViewEle)
        tempView.Annotations.Add(baseViewEleBot)

        inView.View2D = tempView

    End Function
    '
    '-------------------------Generating Rebars--------------------
    '
    Public Overrides Function GenerateRebars() As FunctionResponse
        '
        If mySDObj.DesignPts.Count < 2 Then Return FunctionResponse.Aborted
        'rebar check before doing the design
        Dim rDim As Boolean = True
        ' Bars are generated only when the depth range and bottom-width range both lie within the
        ' beam tolerances. A beam outside them is left without bars, and no response value is set.
        Dim xsDepthR As sBounds1D = mySDObj.XSDepthRange
        Dim xsBotWidthR As sBounds1D = mySDObj.XSBotWidthRange
        ' Any single limit that fails blocks generation.
        If xsDepthR.Min < cAppDet.PrefMain.Tol.Beams.MinDepth Then
            rDim = False
        End If
        If xsDepthR.Max > cAppDet.PrefMain.Tol.Beams.MaxDepth Then
            rDim = False
        End If
        If xsBotWidthR.Min < cAppDet.PrefMain.Tol.Beams.MinWidth Then
            rDim = False
        End If
        If xsBotWidthR.Max > cAppDet.PrefMain.Tol.Beams.MaxWidth Then
            rDim = False
        End If
        ' At least one span and one support are needed as well, since every peak is tied to them.
        If mySpans.Count > 0 And mySupports.Count > 0 And (rDim) Then
            '
            myTol = cAppDet.PrefMain.Tol.Beams
            ' The preferences are taken before their bar sizes are used: a beam read back holds
            ' those of the time it was read.
            myDetPref = cAppDet.PrefMain.Memb.BeamRC
            ' These limits are written into the shared bar set, so every later bar choice, here or
            ' elsewhere, uses this beam's preferences until they are set again.
            With cApp.RebarSet
                .MaxBarSize = .Item(myDetPref.BarSelect.MaxSizeM)
                .MinBarSize = .Item(myDetPref.BarSelect.MinSizeM)
                .MinAvBarSize = .Item(myDetPref.BarSelect.MinSizeV)
                .MaxAvBarSize = .Item(myDetPref.BarSelect.MaxSizeV)
                .MaxAvSpacing = myDetPref.BarSelect.MaxSpacing
                .MinAvSpacing = myDetPref.BarSelect.MinSpacing
                .PercentExs = myDetPref.BarSelect.ExcessAst
                .MaxNoBars = myDetPref.BarSelect.MaxBarNo
                .MinNoBars = myDetPref.BarSelect.MinBotBarNo
            End With
            'Fix up material strengths so that and error is not generated
            myMatProps.ConcFc = Math.Max(1.0, myMatProps.ConcFc)
            ' Material strengths are raised to floors of 1.0 and 20.0. The shared design code then
            ' takes these values, which the development lengths below use.
            myMatProps.RebarFy = Math.Max(20.0, myMatProps.RebarFy)
            myMatProps.RebarFys = Math.Max(20.0, myMatProps.RebarFys)
            cApp.DesignCodeRC.ConcFc = myMatProps.ConcFc
            cApp.DesignCodeRC.RebarFy = myMatProps.RebarFy
            cApp.DesignCodeRC.RebarFys = myMatProps.RebarFys


            ' Flexural bars come before stirrups; provided totals need the bars; marks are
            ' assigned last, once every extent exists.
            cAppDet.CurrentDetObj = Me
            Dim ss As String = Caption()
            GenerateFlexuralRebars()
            GenerateStirrups()
            UpdateProvidedProfile()
            GenerateRebarSchedule()
            ' Setting these flags stops the view generators from regenerating bars.
            IsRebarGenerated = True
            IsDetailed = True
            ' Clearing this makes GenerateRebarCage rebuild the 3D cage from the new bars.
            myHas3DView = False

        End If
    End Function

    Private Function DetermineSpansAndSupports() As Boolean
        ' Builds the supports and spans that every peak is tied to. The profiles are derived from
        ' the cleaned design points, supports come from the columns and walls below, extra
        ' supports are added at high top-steel points, and the list is sorted, closed at both ends
        ' and merged. Each span then gets the web width and depth at its midspan. It always
        ' returns False.
        myTol = cAppDet.PrefMain.Tol.Beams
        ' Design points closer than the distance tolerance are merged before the profiles are
        ' derived from them.
        mySDObj.DesignPts.RemoveDuplicates(myTol.AstDistTol)
        ' Values below MinAstVal are passed as the threshold for both profiles.
        myTopProf = mySDObj.DesignPts.GetTopAstProfile(myTol.MinAstVal)
        myBotProf = mySDObj.DesignPts.GetBotAstProfile(myTol.MinAstVal)
        ' Column supports are found along the centreline. Wall supports are added with half the
        ' support tolerance.
        mySupports = mySDObj.LowerCols.GetSupportsAlongLine(mySDObj.CLine)
        If mySDObj.LowerWalls.Count > 0 Then
            mySupports.Add(mySDObj.LowerWalls.GetSupportsAlongLine(mySDObj.CLine, myTol.SuppDistTol / 2.0!))
        End If
        Dim L As Double = mySDObj.CLine.Length
        ' High points of the top profile, found with a threshold of 20 and the support tolerance,
        ' can add support lines where no column or wall was found.
        Dim highDists() As Double = myTopProf.GetHighDistances(20.0!, myTol.SuppDistTol)
        mySupports.CheckAndAdditionalLines(highDists, myTol.SuppDistTol)
        ' Sorting comes before the ends are added and overlaps merged; spans are generated only
        ' after both steps.
        mySupports.Sort()
        mySupports.CheckAndAddEndSupports(myTol.SuppDistTol / 2.0!, L)
        mySupports.CombineOverlapingSupports(myTol.SuppDistTol)
        mySpans = mySupports.GenerateSpans
        'get the WebWidths and depths for all the spans
        Dim spanCnt As Integer = mySpans.Count
        ' The web width and depth are sampled at midspan; AddStirrupExtentsFromProfile later sizes
        ' its ties from them.
        For i As Integer = 1 To spanCnt
            Dim mid As Double = mySpans.Items(i).MidSpanDist
            mySpans.Items(i).WebWidth = mySDObj.XSWebWidthForDist(mid)
            mySpans.Items(i).Depth = mySDObj.XSDepthForDist(mid)
        Next i
        ' The result is always False, whatever was found.
        Return False
    End Function
    '
    'Generates the flexural Rebars
    '
    Private Function GenerateFlexuralRebars() As FunctionResponse
        'Determine peaks
        GenerateBarsForTopAstPeaks()
        ' Each placement call seats the extents its preceding generator has just created, so these
        ' pairs must stay in this order.
        PlaceTopBarsInSectionSlots()
        GenerateBarsForBotAstPeaks()
        PlaceBotBarsInSectionSlots()

    End Function

    ''' <summary>
    ''' Builds one top peak per support. Each peak's limits run between the midspans on either side;
    ''' the first and last peaks run out to their support's X1 or X2. The high point sits at the
    ''' support's X0, with the largest required steel within one support tolerance of it. Start and
    ''' end points are where the requirement falls to a quarter of that, clamped to the limits.
    ''' Example: three supports with midspans at 150 and 450 give peak limits (support 1 X1, 150),
    ''' (150, 450) and (450, support 3 X2).
    ''' </summary>
    Private Function GenerateTopAstPeaks() As sSDAstPeaks
        Dim i As Integer
        ' Add points for support before making peaks
        myTopProf.AddPointsForSupports(mySupports)
        ' Support points are added before sorting and merging, so each support has a profile value
        ' to read.
        myTopProf.Sort()
        myTopProf.RemoveDuplicates(myTol.AstDistTol)
        Dim ptsCount As Integer = myTopProf.Points.GetUpperBound(0)
        ' The peak count equals the support count, so peak i and support i always refer to the
        ' same place.
        Dim peakCount As Integer = mySupports.Count
        '
        'inititlize the point peaks
        'One peak for each support
        '
        Dim newPeaks As New sSDAstPeaks(peakCount)
        ' Obtain Peak Distances at each support
        '
        If peakCount > 0 Then
            ' The first peak starts at support 1's X1 and ends at span 1's midspan.
            newPeaks.Items(1).LimitP1.Dist = mySupports(1).X1
            newPeaks.Items(1).LimitP2.Dist = mySpans(1).MidSpanDist
            newPeaks.Items(1).High.Dist = mySupports(1).X0
            Dim j As Integer
            ' Interior peaks span from the midspan of the span before to the midspan of the span
            ' after.
            For i = 2 To peakCount - 1
                j = i
                newPeaks.Items(j).LimitP1.Dist = mySpans(j - 1).MidSpanDist
                newPeaks.Items(j).LimitP2.Dist = mySpans(j).MidSpanDist
                newPeaks.Items(j).High.Dist = mySupports(j).X0
            Next i
            ' The last peak ends at the last support's X2.
            j = peakCount
            newPeaks.Items(j).LimitP1.Dist = mySpans(peakCount - 1).MidSpanDist
            newPeaks.Items(j).LimitP2.Dist = mySupports(peakCount).X2
            newPeaks.Items(j).High.Dist = mySupports(peakCount).X0
        End If

        For i = 1 To peakCount
            newPeaks.Items(i).LimitP1.Req = myTopProf.GetReqAstForDist(newPeaks.Items(i).LimitP1.Dist)
            newPeaks.Items(i).LimitP2.Req = myTopProf.GetReqAstForDist(newPeaks.Items(i).LimitP2.Dist)
            ' The high value is the largest requirement within one support tolerance either side
            ' of the support, so a peak just off the support still counts.
            newPeaks.Items(i).High.Req = myTopProf.GetMaxReqAstForDistRange(newPeaks.Items(i).High.Dist - myTol.SuppDistTol, newPeaks.Items(i).High.Dist + myTol.SuppDistTol)
            ' The start and end are searched with a quarter of the high value as the threshold.
            newPeaks.Items(i).AtStart = myTopProf.GetPeakSartPoint(newPeaks.Items(i).LimitP1.Dist, newPeaks.Items(i).High.Dist, myTol.AstValTol, newPeaks.Items(i).High.Req / 4)
            newPeaks.Items(i).AtEnd = myTopProf.GetPeakEndPoint(newPeaks.Items(i).High.Dist, newPeaks.Items(i).LimitP2.Dist, myTol.AstValTol, newPeaks.Items(i).High.Req / 4)
        Next

        For i = 1 To peakCount
            ' A start found before the left limit is pulled back to the limit and takes the
            ' limit's required value.
            If newPeaks.Items(i).AtStart.Dist < newPeaks.Items(i).LimitP1.Dist Then
                newPeaks.Items(i).AtStart.Dist = newPeaks.Items(i).LimitP1.Dist
                newPeaks.Items(i).AtStart.Req = newPeaks.Items(i).LimitP1.Req
            End If
            ' An end found before the high point is pushed out to the right limit.
            If newPeaks.Items(i).AtEnd.Dist < newPeaks.Items(i).High.Dist Then
                newPeaks.Items(i).AtEnd.Dist = newPeaks.Items(i).LimitP2.Dist
                newPeaks.Items(i).AtEnd.Req = newPeaks.Items(i).LimitP2.Req
            End If
            ' With a single peak, the First branch is taken because it is tested first.
            If i = 1 Then
                newPeaks.Items(i).Location = AstPeakLocationTypes.First
            ElseIf i = peakCount Then
                newPeaks.Items(i).Location = AstPeakLocationTypes.Last
            Else
                newPeaks.Items(i).Location = AstPeakLocationTypes.Intermediate
            End If
        Next
        ' The new peaks replace any earlier ones, along with their bar extents.
        myTopProf.Peaks = newPeaks

    End Function
    '
    '-----------------------Generates bars for the TOP profile- pk.reqAst>pointAstK
    '
    Private Function GenerateBarsForTopAstPeaks() As FunctionResponse
        ' Chooses and cuts the top bars for each support peak. Each peak gets a bar list for its
        ' high requirement, never below the minimum. Bars beyond the first are trimmed to where
        ' fewer bars suffice, then extended by development length and to a minimum length. They
        ' are then curtailed by the span rules, anchored at the beam ends, paired, and stored as
        ' extents. Between neighbouring peaks, hangers are added across long gaps, or the first
        ' bars are lapped where they barely meet.
        Dim i As Integer, iCount As Integer
        Dim minAst As Double
        ' The minimum bar size is matched to the nearest designation in the bar set.
        Dim minDesig As String = cApp.RebarSet.FindMatchingDesig(myDetPref.BarSelect.MinTopBarSize)
        Dim mintBarNo As Integer = myDetPref.BarSelect.MinTopBarNo
        ' The minimum top steel is 90 % of the minimum bar count times the minimum bar area.
        ' Example: 2 bars of area 0.31 give 0.558.
        minAst = 0.9 * mintBarNo * cApp.RebarSet.Area(minDesig)
        Dim prefDesig As String = cApp.RebarSet.FindMatchingDesig(myDetPref.BarSelect.PrefSizeT)
        Dim minbarLen As Double = myDetPref.BarSelect.MinBarLen
        Dim minLapLen As Double = myDetPref.BarSelect.MinLapL
        'check if interior bars have only one bend >L/2
        Dim endBend As RebarEndCodes = myDetPref.RebarEndCode
        ' These bend codes come from preferences. The curtailment start bends below replace the
        ' general end code only when rules are in use.
        Dim cutbend As RebarEndCodes = myDetPref.RebarCutCode
        Dim lapBend As RebarEndCodes = myDetPref.RebarLapCode
        Dim curtailCode As RebarEndCodes = myDetPref.RebarCurtailCode
        Dim leftbend As RebarEndCodes = myDetPref.BarCurtail.TopBars.ExtL.StartBend1
        Dim rightBend As RebarEndCodes = myDetPref.BarCurtail.TopBars.ExtL.StartBend2
        ' Without rules, bars at the beam ends take the general end code on both groups.
        If Not myDetPref.UseRules Then
            leftbend = endBend
            rightBend = endBend
        End If
        ' Peaks are processed in order along the beam.
        iCount = myTopProf.Peaks.Count
        '
        For i = 1 To iCount
            '
            Dim rAst As Double = myTopProf.Peaks.Items(i).High.Req
            Dim ls As Double = myTopProf.Peaks.Items(i).AtStart.Dist
            Dim dist As Double = myTopProf.Peaks.Items(i).High.Dist
            Dim xs As Double = myTopProf.Peaks.Items(i).AtEnd.Dist
            ' The enforced minimum is a percentage of the section at the high point, or 0 when the
            ' preference is off.
            Dim SearchAst As Double = GetEnforcedAst(dist)
            ' minAst is raised here and never lowered, so a larger minimum from one peak carries
            ' on to every later peak.
            minAst = Math.Max(SearchAst, minAst)
            rAst = Math.Max(rAst, minAst)
            ' The preferred size is passed so the chooser favours it when it can meet the
            ' requirement.
            Dim sText As String = cApp.RebarSet.GetBarChoiceForAst(rAst, prefDesig)
            ' When no choice fits, the peak falls back to the minimum bar count in the minimum
            ' size, written as count-designation.
            If sText = "<No Choice>" Then
                myTopProf.Peaks.Items(i).High.BarList = CStr(mintBarNo) & "-" & minDesig
            Else
                myTopProf.Peaks.Items(i).High.BarList = sText
            End If
            'look for mimimum bars
            '=====================================================================
            Dim smText As String = cApp.RebarSet.GetBarChoiceForAst(minAst, prefDesig)
            If smText = "<No Choice>" Then
                myTopProf.Peaks.Items(i).LimitP1.BarList = CStr(mintBarNo) & "-" & minDesig
                myTopProf.Peaks.Items(i).LimitP2.BarList = CStr(mintBarNo) & "-" & minDesig
            Else
                myTopProf.Peaks.Items(i).LimitP1.BarList = smText
                myTopProf.Peaks.Items(i).LimitP2.BarList = smText
            End If
            '======================================================================
            Dim midBarList As String = myTopProf.Peaks.Items(i).High.BarList
            ' The expanded list is used from index 1, so its upper bound is the bar count.
            Dim midBarIDs() As String = cApp.RebarSet.ExpandBarListToArray(midBarList)
            Dim midBarCount As Integer = midBarIDs.GetUpperBound(0)
            ' The extent array is sized to the bar count plus one slot, so bars fill indexes 1
            ' onward.
            myTopProf.Peaks.Items(i).BarExts.Items = New iRebarExtent(midBarCount) {}
            If midBarCount > 0 Then
                '-------------------------------------------------------------------------------
                ' All bars must be same diameter if more than 1 point
                '-------------------------------------------------------------------------------
                'get a sorted array of bar diamters for later use
                Dim barDia As Double = cApp.RebarSet.Dia(midBarIDs(1))
                ' Every bar in the peak uses the first bar's diameter and area.
                Dim barArea As Double = cApp.RebarSet.Area(midBarIDs(1))
                Dim coverT As Double = myMatProps.CoverT
                ' Twice the diameter is passed as the spacing argument of the development-length
                ' calculation.
                Dim d As Double = 2.0! * barDia

                ''
                Dim sDistC(midBarCount), eDistC(midBarCount) As Double
                Dim sEndCodes(midBarCount), eEndCodes(midBarCount) As RebarEndCodes
                Dim sPlaceCodes(midBarCount) As RebarPlacementCodes
                Dim sPlaceCodeCheck(midBarCount) As Boolean

                Dim c As Integer
                Dim rAst1 As Double
                ' Every bar first spans the whole peak, from its start to its end, with cut-bend
                ' ends, and belongs to the first curtailment group.
                For c = 1 To midBarCount
                    sDistC(c) = ls
                    eDistC(c) = xs
                    sEndCodes(c) = cutbend
                    eEndCodes(c) = cutbend
                    sPlaceCodeCheck(c) = True
                Next
                ' When the rising side is longer than half a support tolerance, bar c starts where
                ' the requirement reaches c−1 bar areas. Example: bar area 0.44 and three bars put
                ' bar 2's start at 0.44 and bar 3's at 0.88; bar 1 keeps the peak start. Starts
                ' found before the peak start are clamped back to it.
                If (dist - ls) > (myTol.SuppDistTol / 2.0) Then
                    For c = 2 To midBarCount
                        rAst1 = (c - 1) * barArea
                        sDistC(c) = myTopProf.GetDistForReqAst(ls, dist, rAst1, myTol.AstValTol)
                        If sDistC(c) < ls Then
                            sDistC(c) = ls
                        End If
                    Next

                End If
                ' The falling side mirrors this. Bar c ends where the requirement drops to c−1 bar
                ' areas, never before the high point.
                If (xs - dist) > (myTol.SuppDistTol / 2.0) Then
                    For c = 2 To midBarCount
                        rAst1 = (c - 1) * barArea
                        eDistC(c) = myTopProf.GetDistForReqAst(dist, xs, rAst1, myTol.AstValTol)
                        If eDistC(c) < dist Then
                            eDistC(c) = dist
                        End If
                    Next
                End If
                'shift by develooment length
                '
                For c = 1 To midBarCount
                    ' Each start is moved back by the top-bar development length.
                    sDistC(c) = sDistC(c) - ComputeDevLength(barDia, coverT, d, RebarLocations.Top)
                Next c
                For c = 1 To midBarCount
                    eDistC(c) = eDistC(c) + ComputeDevLength(barDia, coverT, d, RebarLocations.Top)
                Next c

                ' A bar shorter than the greater of the minimum bar length and its development
                ' length is lengthened equally at both ends. Example: required length 30 and a bar
                ' from 100 to 120 give dz 5, so the bar runs from 95 to 125.
                For c = 1 To midBarCount
                    Dim DevL As Double = ComputeDevLength(barDia, coverT, d, RebarLocations.Top)
                    DevL = Math.Max(minbarLen, DevL)  ' this is attempt to make a minimum bar length
                    If eDistC(c) - sDistC(c) < DevL Then
                        Dim dz As Double
                        dz = (DevL - (eDistC(c) - sDistC(c))) / 2.0!
                        sDistC(c) = sDistC(c) - dz
                        eDistC(c) = eDistC(c) + dz
                    End If
                Next c
                'temp end codes
                Dim SEndCodeL, SEndCodeR, EEndCodeL, EEndCodeR As RebarEndCodes
                ' Temporary codes for bar ends that reach a beam end. The first group takes
                ' leftbend and the second rightBend.
                SEndCodeL = leftbend
                SEndCodeR = rightBend
                EEndCodeL = leftbend
                EEndCodeR = rightBend
                Dim placeCode1, placeCode2 As RebarPlacementCodes
                placeCode1 = RebarPlacementCodes.None
                placeCode2 = RebarPlacementCodes.None
                ' With rules on, each peak's bars are curtailed by fractions of its span length.
                ' The first Percent1 share of the bars reach FracLen1, and the rest reach FracLen2
                ' and move into the second group.
                If myDetPref.UseRules Then
                    Dim useClearL As Boolean = myDetPref.BarCurtail.TopBars.UseLn
                    Dim spanL As Boolean = True
                    ' The length is the clear span or the centre-to-centre span, per the top-bar
                    ' UseLn preference.
                    Dim len As Double = GetSpanLengthForTopPeakID(i, useClearL)
                    Select Case myTopProf.Peaks.Items(i).Location
                        Case AstPeakLocationTypes.First

                            ' The first peak uses the ExtL rule and is curtailed only on its span
                            ' side.
                            Dim curtData As sDOBarCurtailRule = myDetPref.BarCurtail.TopBars.ExtL
                            Dim cLen1, cLen2 As Double, bCount As Integer, barN As Integer
                            ' need to check to see if the start point is actual the centerline
                            '. If it is.... then use that and look for another peak that goes across the dist
                            If useClearL Then
                                ' Cut points are measured into span 1 from support 1's X2 when
                                ' clear spans are used, or from its X0 otherwise. Example:
                                ' FracLen1 0.3, length 240 and X0 0 give 72.
                                cLen1 = curtData.FracLen1 * len + mySupports(i).X2
                                cLen2 = curtData.FracLen2 * len + mySupports(i).X2

                            Else
                                cLen1 = curtData.FracLen1 * len + mySupports(i).X0
                                cLen2 = curtData.FracLen2 * len + mySupports(i).X0
                            End If
                            ' This product is rounded to Integer with round-half-to-even. Example:
                            ' 3 bars at 50 % give 1.5, so 2 bars; 5 bars at 50 % give 2.5, so 2
                            ' bars.
                            bCount = midBarCount * curtData.Percent1 / 100.0!
                            ' need to fix the min bar siize
                            For barN = 1 To bCount
                                If spanL Then
                                    If eDistC(barN) < cLen1 Then
                                        eDistC(barN) = cLen1
                                    End If
                                Else
                                    eDistC(barN) = cLen1
                                End If
                            Next
                            ' The remaining bars reach at least the second cut point and are
                            ' marked as the second group.
                            For barN = bCount + 1 To midBarCount
                                If spanL Then
                                    If eDistC(barN) < cLen2 Then
                                        eDistC(barN) = cLen2
                                    End If
                                Else
                                    eDistC(barN) = cLen2
                                End If
                                sPlaceCodeCheck(barN) = False
                            Next
                            ' First-group bars take TE1 and second-group bars TE2.
                            placeCode1 = RebarPlacementCodes.TE1
                            placeCode2 = RebarPlacementCodes.TE2


                        Case AstPeakLocationTypes.Intermediate
                            Dim curtData As sDOBarCurtailRule, cLen1, cLen2, cLen3, cLen4 As Double
                            Dim bCount As Integer, barN As Integer
                            ' Beams with fewer than 5 spans always use Int1. Longer beams use
                            ' Int1 only at the first and last interior peaks (2 and the span
                            ' count) and Int2 elsewhere.
                            If mySpans.Count < 5 Then
                                curtData = myDetPref.BarCurtail.TopBars.Int1
                            ElseIf i = 2 Or i = mySpans.Count Then
                                curtData = myDetPref.BarCurtail.TopBars.Int1
                            Else
                                curtData = myDetPref.BarCurtail.TopBars.Int2
                            End If
                            ' Interior peaks are curtailed on both sides: starts pulled back to at
                            ' least cLen1 or cLen2 before the support, and ends out to at least
                            ' cLen3 or cLen4 after it.
                            If useClearL Then
                                cLen1 = mySupports(i).X1 - curtData.FracLen1 * len
                                cLen2 = mySupports(i).X1 - curtData.FracLen2 * len
                                cLen3 = mySupports(i).X2 + curtData.FracLen1 * len
                                cLen4 = mySupports(i).X2 + curtData.FracLen2 * len
                            Else
                                cLen1 = mySupports(i).X0 - curtData.FracLen1 * len
                                cLen2 = mySupports(i).X0 - curtData.FracLen2 * len
                                cLen3 = mySupports(i).X0 + curtData.FracLen1 * len
                                cLen4 = mySupports(i).X0 + curtData.FracLen2 * len
                            End If
                            ' The share of bars reaching the first cut points is rounded the same
                            ' way as for the first peak.
                            bCount = midBarCount * curtData.Percent1 / 100.0!

                            For barN = 1 To bCount
                                If spanL Then
                                    If sDistC(barN) > cLen1 Then
                                        sDistC(barN) = cLen1
                                    End If
                                    If eDistC(barN) < cLen3 Then
                                        eDistC(barN) = cLen3
                                    End If
                                Else
                                    sDistC(barN) = cLen1
                                    eDistC(barN) = cLen3
                                End If
                            Next
                            For barN = bCount + 1 To midBarCount
                                If spanL Then
                                    If sDistC(barN) > cLen2 Then
                                        sDistC(barN) = cLen2
                                    End If
                                    If eDistC(barN) < cLen4 Then
                                        eDistC(barN) = cLen4
                                    End If
                                Else
                                    sDistC(barN) = cLen2
                                    eDistC(barN) = cLen4
                                End If
                                sPlaceCodeCheck(barN) = False
                            Next
                            ' First-group bars take TI1 and second-group bars TI2.
                            placeCode1 = RebarPlacementCodes.TI1
                            placeCode2 = RebarPlacementCodes.TI2


                        Case AstPeakLocationTypes.Last
                            'check for the extention

                            Dim curtData As sDOBarCurtailRule, cLen1, cLen2 As Double
                            Dim bCount As Integer, barN As Integer

                            ' The last peak also uses the ExtL rule, mirrored. Only its starts are
                            ' pulled back into the last span.
                            curtData = myDetPref.BarCurtail.TopBars.ExtL
                            If useClearL Then
                                cLen1 = mySupports(i).X1 - curtData.FracLen1 * len
                                cLen2 = mySupports(i).X1 - curtData.FracLen2 * len
                            Else

                                cLen1 = mySupports(i).X0 - curtData.FracLen1 * len
                                cLen2 = mySupports(i).X0 - curtData.FracLen2 * len
                            End If
                            ' The second group again gets the rest of the bars.
                            bCount = midBarCount * curtData.Percent1 / 100.0!
                            ' need to fix the min bar siize
                            For barN = 1 To bCount
                                If spanL Then
                                    If sDistC(barN) > cLen1 Then
                                        sDistC(barN) = cLen1
                                    End If
                                Else
                                    sDistC(barN) = cLen1
                                End If
                            Next
                            For barN = bCount + 1 To midBarCount
                                If spanL Then
                                    If sDistC(barN) > cLen2 Then
                                        sDistC(barN) = cLen2
                                    End If
                                Else
                                    sDistC(barN) = cLen2
                                End If
                                sPlaceCodeCheck(barN) = False
                            Next
                            placeCode1 = RebarPlacementCodes.TE1
                            placeCode2 = RebarPlacementCodes.TE2

                    End Select
                End If
                '
                'add end bend code
                '
                Dim sb As Integer
                ' A start at or before support 1's X2 is anchored at support 1's X1 plus top
                ' cover. It takes the first-group or second-group bend.
                For sb = 1 To midBarCount
                    If sDistC(sb) <= mySupports(1).X2 Then
                        sDistC(sb) = mySupports(1).X1 + myMatProps.CoverT
                        If (sPlaceCodeCheck(sb)) Then
                            sEndCodes(sb) = SEndCodeL
                        Else
                            sEndCodes(sb) = SEndCodeR
                        End If
                    End If
                Next sb
                For sb = 1 To midBarCount
                    ' An end at or past the last support's X1 is anchored at that support's X2
                    ' minus top cover.
                    If eDistC(sb) >= mySupports(mySupports.Count).X1 Then
                        eDistC(sb) = mySupports(mySupports.Count).X2 - myMatProps.CoverT
                        If sPlaceCodeCheck(sb) Then
                            eEndCodes(sb) = EEndCodeL
                        Else
                            eEndCodes(sb) = EEndCodeR
                        End If
                    End If
                Next
                ' now add placement codes
                '
                For sb = 1 To midBarCount
                    ' Placement codes follow each bar's group.
                    If sPlaceCodeCheck(sb) Then
                        sPlaceCodes(sb) = placeCode1
                    Else
                        sPlaceCodes(sb) = placeCode2
                    End If
                Next

                'temp spltting code torun quicker
                If Not midBarCount <= 1 Then
                    ' Two bars always share one extent.
                    If midBarCount = 2 Then
                        sDistC(2) = sDistC(1)
                        eDistC(2) = eDistC(1)
                    Else
                        ' Up to 20 bars are paired: each odd bar's extent is copied to the next
                        ' bar while that bar is below the count. Example: five bars copy bar 1 to
                        ' 2 and bar 3 to 4, leaving bar 5; four bars copy only bar 1 to 2.
                        Select Case midBarCount
                            Case Is <= 20
                                For sb = 1 To midBarCount Step 2
                                    If sb + 1 < midBarCount Then
                                        sDistC(sb + 1) = sDistC(sb)
                                        eDistC(sb + 1) = eDistC(sb)
                                    End If
                                Next
                            Case Else
                                ' Above 20 bars, each group of four copies its first bar's extent
                                ' to the next three, with the same strict below-count test.
                                For sb = 1 To midBarCount Step 4
                                    If sb + 1 < midBarCount Then
                                        sDistC(sb + 1) = sDistC(sb)
                                        eDistC(sb + 1) = eDistC(sb)
                                    End If
                                    If sb + 2 < midBarCount Then
                                        sDistC(sb + 2) = sDistC(sb)
                                        eDistC(sb + 2) = eDistC(sb)
                                    End If
                                    If sb + 3 < midBarCount Then
                                        sDistC(sb + 3) = sDistC(sb)
                                        eDistC(sb + 3) = eDistC(sb)
                                    End If
                                Next
                        End Select

                    End If
                End If
                '--------------
                If midBarCount > 1 Then
                    ' No bar may start before bar 1 or end after it, so bar 1 is always the
                    ' longest.
                    For sb = 2 To midBarCount
                        If sDistC(sb) < sDistC(1) Then
                            sDistC(sb) = sDistC(1)
                        End If
                        If eDistC(sb) > eDistC(1) Then
                            eDistC(sb) = eDistC(1)
                        End If
                    Next
                End If

                For sb = 1 To midBarCount
                    ' Each bar becomes a straight shape between its ends, keeping its own
                    ' designation.
                    Dim bShape As sRebarShape = New sRebarShape(midBarIDs(sb), barDia)
                    bShape.MakeStraight(sEndCodes(sb), eEndCodes(sb), eDistC(sb) - sDistC(sb))
                    bShape.PlaceCode = sPlaceCodes(sb)
                    Dim brExt As New sRebarExtentSingle(bShape, sDistC(sb), 0, 0)
                    ' Top bars are flipped in X.
                    brExt.FlipX = True
                    brExt.X1 = sDistC(sb)
                    brExt.X2 = eDistC(sb)
                    ' label a rebar extent --
                    brExt.ParentTag = "Top" & Format(i, "00#") & "|Ext" & Format(sb, "00#")
                    ' The label follows the "TopNNN|ExtNNN" pattern with three-digit numbers.
                    ' Example: peak 2, bar 5 gives "Top002|Ext005", which the editing update
                    ' parses back by position.
                    brExt.Alive = True
                    myTopProf.Peaks.Items(i).BarExts.Items(sb) = brExt
                Next
            End If
        Next i
        Dim rb As Integer

        ' Neighbouring peaks are compared only when both have more than one bar, using each peak's
        ' first bar.
        For rb = 1 To iCount - 1
            Dim c1 As Integer = myTopProf.Peaks(rb).BarExts.Count
            Dim c2 As Integer = myTopProf.Peaks(rb + 1).BarExts.Count
            If c1 > 1 And c2 > 1 Then
                Dim be As sRebarExtentSingle = myTopProf.Peaks(rb).BarExts(1)
                Dim be1 As sRebarExtentSingle = myTopProf.Peaks(rb + 1).BarExts(1)
                ' A gap longer than the minimum bar length gets two hanger bars of the minimum
                ' size appended to the left peak's bars. Each hanger overlaps both neighbours by
                ' one minimum lap. Example: ends at 200 and 320 with lap 24 give hangers from 176
                ' to 344.
                If be1.X1 - be.X2 > minbarLen Then
                    c1 = c1 + 2
                    ReDim Preserve myTopProf.Peaks.Items(rb).BarExts.Items(c1)

                    Dim barDia As Double = cApp.RebarSet.Dia(minDesig)
                    ' The hangers reach back into the left bar and forward into the right bar by
                    ' the lap length.
                    Dim xs1 As Double = be.X2 - minLapLen
                    Dim xs2 As Double = be1.X1 + minLapLen
                    Dim shapeLocal As sRebarShape = New sRebarShape(minDesig, barDia)
                    shapeLocal.MakeStraight(cutbend, cutbend, xs2 - xs1)
                    Dim ext As New sRebarExtentSingle(shapeLocal, xs1, 0, 0)
                    ext.FlipX = True
                    ext.X1 = xs1
                    ext.X2 = xs2
                    ' The two hangers are tagged Hanger1 and Hanger2 so top-bar placement seats
                    ' them in the first two slots.
                    ext.ParentTag = "Top" & Format(rb, "00#") & "|Ext" & Format(c1 - 1, "00#")
                    myTopProf.Peaks.Items(rb).BarExts.Items(c1 - 1) = ext
                    myTopProf.Peaks.Items(rb).BarExts.Items(c1 - 1).Tag = "Hanger1"
                    ext.ParentTag = "Top" & Format(rb, "00#") & "|Ext" & Format(c1, "00#")
                    myTopProf.Peaks.Items(rb).BarExts.Items(c1) = ext
                    myTopProf.Peaks.Items(rb).BarExts.Items(c1).Tag = "Hanger2"

                ElseIf be.X2 - be1.X1 < minLapLen Then
                    ' Otherwise, when the two first bars overlap by less than a lap, they are
                    ' reset to share a lap of exactly MinLapL centred on the left bar's end.
                    ' Example: the left bar ending at 200, the right starting at 210 and a lap of
                    ' 24 give ends at 212 and 188.
                    Dim dx0 As Double = be.X2 - 0.5 * minLapLen
                    Dim dx1 As Double = dx0 + minLapLen
                    ' The "L" value and the X1–X2 distances are updated together so they agree.
                    be.RebarParamValue("L") = dx1 - be.X1
                    be.RebarParamValue("L") = dx1 - be.X1
                    be.SetDistancesX1X2(be.X1, dx1)
                    ' The new extent replaces both bar 1 and bar 2 of each peak, keeping the
                    ' paired bars equal.
                    myTopProf.Peaks.Items(rb).BarExts.Items(1) = be
                    myTopProf.Peaks.Items(rb).BarExts.Items(2) = be
                    be1.RebarParamValue("L") = be1.X2 - dx0
                    be1.RebarParamValue("L") = be1.X2 - dx0
                    be1.SetDistancesX1X2(dx0, be1.X2)
                    myTopProf.Peaks.Items(rb + 1).BarExts.Items(1) = be1
                    myTopProf.Peaks.Items(rb + 1).BarExts.Items(2) = be1
                    be = myTopProf.Peaks(rb).BarExts(1)
                    be1 = myTopProf.Peaks(rb + 1).BarExts(1)
                End If
            End If
        Next rb
        Dim pkID, pkCount, j As Integer
        ' Every tag is rewritten by final position, so the appended hangers and any replaced
        ' extents match their slots in the array.
        For pkID = 1 To iCount
            pkCount = myTopProf.Peaks(pkID).BarExts.Count
            For j = 1 To pkCount
                myTopProf.Peaks.Items(pkID).BarExts.Items(j).ParentTag = "Top" & Format(pkID, "00#") & "|Ext" & Format(j, "00#")
            Next
        Next pkID
        Return FunctionResponse.OK

    End Function
    '-------------------Places the Top bars in the XS
    Private Function PlaceTopBarsInSectionSlots() As FunctionResponse
        ' Seats each top peak's bars across the web near the top face, and sets their level IDs
        ' for the layered section callouts. A peak is skipped when it has no bars, no web width,
        ' or less than 3 of clear width between covers and stirrups.
        Dim peakCount As Integer = myTopProf.Peaks.Count 'total number of peaks
        'find the maximum layers along a span and get the druids for all the top bars
        Dim i As Integer
        Dim xR, webW, iSpace, dia As Double
        Dim exext As sRebarExtentSingle
        Dim h As Double = mySDObj.OffsetZ
        Dim minClearSpace As Double = 3.0
        Dim slots As sSDXSBarSlots, j As Integer, k As Integer
        For i = 1 To peakCount
            With myTopProf.Peaks(i)
                xR = .High.Dist
                ' The web width is read at the peak's high point, over the support.
                webW = mySDObj.XSWebWidthForDist(xR)
            End With
            Dim barCount As Integer = myTopProf.Peaks(i).BarExts.Count
            If barCount > 0 And webW > 0 Then
                exext = myTopProf.Peaks(i).BarExts(1)
                dia = exext.Rebar.Dia
                ' The centre spacing is the bar diameter plus at least 1. Example: a diameter of 1
                ' gives 2.
                iSpace = Math.Max(1.0, dia) + dia
                ' The usable width is the web less side covers, one bar diameter and two average
                ' stirrup diameters. Example: web 12, cover 1.5, diameter 1 and stirrup 0.5 leave
                ' 7.
                Dim wAvail As Double = webW - 2.0! * myMatProps.CoverS - dia - 2 * myTol.AvgStirrupDia
                If wAvail >= minClearSpace Then
                    ' Slots are laid out for the whole bar count within the usable width at that
                    ' spacing.
                    slots = New sSDXSBarSlots(wAvail, 0, 0, barCount, iSpace)
                    ' The slot pattern is flipped about the X axis before being raised to the top
                    ' face.
                    slots.FlipAboutX()
                    If mySDObj.XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
                        ' For an upturned section, the top-bar row is set at OffsetZ − TopT +
                        ' depth, less bottom cover, stirrup and half a bar.
                        Dim yTop As Double = h - mySDObj.XSRange(1).XS.TopT + mySDObj.XSDepthForDist(xR) - (myMatProps.CoverB + myTol.AvgStirrupDia + 0.5 * dia)
                        slots.Move(0, yTop)
                    Else
                        ' Otherwise the row sits below OffsetZ by top cover, half a bar and one
                        ' stirrup diameter.
                        slots.Move(0, h - (myMatProps.CoverT + 0.5 * dia + myTol.AvgStirrupDia))
                    End If
                    ' The bar's Y takes the slot height and its Z the slot's across-web position;
                    ' the slot's W value becomes the level ID.
                    For j = 1 To barCount
                        Select Case myTopProf.Peaks(i).BarExts(j).Tag
                            ' Hangers always take slots 1 and 2 on level 1, whatever their index.
                            Case Is = "Hanger1"
                                myTopProf.Peaks(i).BarExts(j).Move(0, slots.Slots(1).Y, slots.Slots(1).X)
                                myTopProf.Peaks(i).BarExts(j).LevelID = 1
                            Case Is = "Hanger2"
                                myTopProf.Peaks(i).BarExts(j).Move(0, slots.Slots(2).Y, slots.Slots(2).X)
                                myTopProf.Peaks(i).BarExts(j).LevelID = 1

                            Case Else
                                myTopProf.Peaks(i).BarExts(j).Move(0, slots.Slots(j).Y, slots.Slots(j).X)
                                myTopProf.Peaks(i).BarExts(j).LevelID = slots.Slots(j).W

                        End Select

                    Next
                    'check for vertical stacking
                    k = 0
                    Do
                        k += 1
                        If k > barCount Then Exit Do
                        If k + 1 < barCount Then
                            With myTopProf.Peaks(i)
                                If .BarExts(k).LevelID = .BarExts(k + 1).LevelID Then k += 1

                            End With
                        End If
                    Loop

                End If
            End If


        Next i


    End Function
    '-------------------Places the Top bars  in the XS Finsh
    '
    Private Function GenerateBotAstPeaks() As sSDAstPeaks
        ' Builds one bottom peak per span, limited by support i's X1 and support i+1's X2. The
        ' high point is searched away from the supports by a margin, with fallbacks to the whole
        ' span and its midspan when nothing is found. Start and end follow the top-peak method,
        ' with a quarter of the high value as the threshold.
        Dim i As Integer
        Dim SupDist As Double

        Dim ptsCount As Integer = myBotProf.Points.GetUpperBound(0)
        ' The bottom peak count equals the span count, so peak i and span i always match.
        Dim peakCount As Integer = mySpans.Count

        Dim newPeaks As New sSDAstPeaks(peakCount)
        'Fix up minimum astlimits
        SupDist = 0.5 * myTol.SuppDistTol
        ' SupDist is half the support tolerance, the smallest margin used below.
        Dim j As Integer
        '
        'Obtain Peak Distances at each span
        '
        If peakCount > 0 Then
            For i = 1 To peakCount
                j = i
                newPeaks.Items(j).LimitP1.Dist = mySupports(i).X1
                ' Support i+1 must exist for every span, which holds because the spans were
                ' generated from the supports.
                newPeaks.Items(j).LimitP2.Dist = mySupports.Item(i + 1).X2
            Next i
        End If
        Dim minAst As Double
        For i = 1 To peakCount
            j = i
            ' minAst here is a distance: the larger of half the support tolerance and a fifth of
            ' the span. Example: span 300 and tolerance 24 give 60, so the high point is searched
            ' from LimitP1+60 to LimitP2−60.
            minAst = Math.Max(SupDist, mySpans(i).Length * 0.2)
            newPeaks.Items(j).LimitP1.Req = myBotProf.GetReqAstForDist(newPeaks.Items(j).LimitP1.Dist)
            newPeaks.Items(j).LimitP2.Req = myBotProf.GetReqAstForDist(newPeaks.Items(j).LimitP2.Dist)
            newPeaks.Items(j).High.Req = myBotProf.GetMaxReqAstForDistRange(newPeaks.Items(j).LimitP1.Dist + minAst, newPeaks.Items(j).LimitP2.Dist - minAst)
            ' The high point is placed where the requirement reaches its largest value in the
            ' inner range.
            newPeaks.Items(j).High.Dist = myBotProf.GetDistForReqAst(newPeaks.Items(j).LimitP1.Dist + minAst, newPeaks.Items(j).LimitP2.Dist - minAst, newPeaks.Items(j).High.Req, myTol.AstValTol)
            If newPeaks.Items(j).High.Dist < newPeaks.Items(j).LimitP1.Dist + minAst Then
                newPeaks.Items(j).High.Dist = newPeaks.Items(j).LimitP1.Dist + minAst
            End If
            ' When the inner range needs no steel, the whole range is searched and the high point
            ' is put at the span middle.
            If newPeaks.Items(j).High.Req = 0.0 Then
                newPeaks.Items(j).High.Req = myBotProf.GetMaxReqAstForDistRange(newPeaks.Items(j).LimitP1.Dist, newPeaks.Items(j).LimitP2.Dist)
                newPeaks.Items(j).High.Dist = mySpans(i).X01 + mySpans(i).Length / 2
            End If
            ' The start and end searches use a quarter of the high value.
            newPeaks.Items(j).AtStart = myBotProf.GetPeakSartPoint(newPeaks.Items(j).LimitP1.Dist, newPeaks.Items(j).High.Dist, myTol.AstValTol, newPeaks.Items(j).High.Req / 4)
            newPeaks.Items(j).AtEnd = myBotProf.GetPeakEndPoint(newPeaks.Items(j).High.Dist, newPeaks.Items(j).LimitP2.Dist, myTol.AstValTol, newPeaks.Items(j).High.Req / 4)
        Next
        For i = 1 To peakCount
            j = i
            ' The same clamps as for top peaks keep the start within the left limit and the end
            ' beyond the high point.
            If newPeaks.Items(j).AtStart.Dist < newPeaks.Items(j).LimitP1.Dist Then
                newPeaks.Items(j).AtStart.Dist = newPeaks.Items(j).LimitP1.Dist
                newPeaks.Items(j).AtStart.Req = newPeaks.Items(j).LimitP1.Req
            End If
            If newPeaks.Items(j).AtEnd.Dist < newPeaks.Items(j).High.Dist Then
                newPeaks.Items(j).AtEnd.Dist = newPeaks.Items(j).LimitP2.Dist
                newPeaks.Items(j).AtEnd.Req = newPeaks.Items(j).LimitP2.Req
            End If
            ' A high point left of the start limit falls back to the middle of the limits.
            If newPeaks.Items(j).High.Dist < newPeaks.Items(j).LimitP1.Dist Then
                newPeaks.Items(j).High.Dist = (newPeaks.Items(j).LimitP1.Dist + newPeaks.Items(j).LimitP2.Dist) / 2
            End If
            ' A zero high value takes the larger of the start and end requirements.
            If newPeaks.Items(j).High.Req = 0.0 Then
                newPeaks.Items(j).High.Req = Math.Max(newPeaks.Items(j).AtStart.Req, newPeaks.Items(j).AtEnd.Req)
            End If
            ' Locations decide which curtailment rule each span's bars follow.
            If i = 1 Then
                newPeaks.Items(i).Location = AstPeakLocationTypes.First
            ElseIf i = peakCount Then
                newPeaks.Items(i).Location = AstPeakLocationTypes.Last
            Else
                newPeaks.Items(i).Location = AstPeakLocationTypes.Intermediate
            End If
        Next
        myBotProf.Peaks = newPeaks

    End Function

    ''' <summary>
    ''' Chooses and cuts the bottom bars for each span peak. The method mirrors the top: a bar list
    ''' from the high requirement, staggered starts and ends, and development and minimum lengths. A
    ''' number of bars is also carried into the supports, sized from the section. Curtailment
    ''' follows the span rules, or a plain half-lap extension without them. Bars are then anchored
    ''' at the beam ends, paired, and stored as extents.
    ''' </summary>
    Private Function GenerateBarsForBotAstPeaks() As FunctionResponse
        Dim i As Integer
        Dim minDesig As String = cApp.RebarSet.FindMatchingDesig(myDetPref.BarSelect.MinBotBarSize)
        Dim mintBarNo As Integer = myDetPref.BarSelect.MinBotBarNo
        ' The minimum bottom steel is the full minimum bar count times its area; unlike the top,
        ' there is no 90 % factor.
        Dim minbotAst As Double = cApp.RebarSet.Area(minDesig) * mintBarNo
        Dim prefDesig As String = cApp.RebarSet.FindMatchingDesig(myDetPref.BarSelect.PrefSizeB)
        Dim minbarLen As Double = myDetPref.BarSelect.MinBarLen
        Dim minLapLen As Double = myDetPref.BarSelect.MinLapL
        'check if interior bars have only one bend >L/2
        Dim endBend As RebarEndCodes = myDetPref.RebarEndCode
        Dim cutbend As RebarEndCodes = myDetPref.RebarCutCode
        Dim lapBend As RebarEndCodes = myDetPref.RebarLapCode
        Dim curtailCode As RebarEndCodes = myDetPref.RebarCurtailCode
        Dim leftbend As RebarEndCodes = myDetPref.BarCurtail.BotBars.ExtL.StartBend1
        Dim rightBend As RebarEndCodes = myDetPref.BarCurtail.BotBars.ExtL.StartBend2
        If Not myDetPref.UseRules Then
            leftbend = endBend
            rightBend = endBend
        End If
        Dim iCount As Integer = myBotProf.Peaks.Count
        '
        For i = 1 To iCount
            '
            Dim rAst As Double = myBotProf.Peaks.Items(i).High.Req
            Dim ls As Double = myBotProf.Peaks.Items(i).AtStart.Dist
            Dim dist As Double = myBotProf.Peaks.Items(i).High.Dist
            Dim xs As Double = myBotProf.Peaks.Items(i).AtEnd.Dist
            Dim SearchAst As Double = GetEnforcedAst(dist)
            ' The requirement is raised to the enforced minimum at the high point.
            rAst = Math.Max(SearchAst, rAst)

            ' Only a requirement above the minimum picks bars freely; otherwise the minimum bars
            ' are chosen in the minimum size.
            If rAst > minbotAst Then
                Dim sText As String = cApp.RebarSet.GetBarChoiceForAst(rAst, prefDesig)
                If sText = "<No Choice>" Then
                    myBotProf.Peaks.Items(i).High.BarList = cApp.RebarSet.GetBarChoiceForAst(minbotAst, minDesig)
                Else
                    myBotProf.Peaks.Items(i).High.BarList = sText
                End If
            Else
                myBotProf.Peaks.Items(i).High.BarList = cApp.RebarSet.GetBarChoiceForAst(minbotAst, minDesig)
            End If
            'look for minimum bars
            '=====================================================================
            Dim midBarList As String = myBotProf.Peaks.Items(i).High.BarList
            ' As for the top bars, the list is used from index 1, and the extent array has one
            ' slot more than the count.
            Dim midBarIDs() As String = cApp.RebarSet.ExpandBarListToArray(midBarList)
            Dim midBarCount As Integer = midBarIDs.GetUpperBound(0)
            myBotProf.Peaks.Items(i).BarExts.Items = New iRebarExtent(midBarCount) {}
            If midBarCount > 0 Then
                '-------------------------------------------------------------------------------
                ' All bars must be same diameter if more than 1 point
                '-------------------------------------------------------------------------------
                'get a sorted array of bar diamters for later use
                Dim barDia As Double = cApp.RebarSet.Dia(midBarIDs(1))
                Dim barArea As Double = cApp.RebarSet.Area(midBarIDs(1))
                ' One less than the bottom cover is used as the cover for development length and
                ' as the depth allowance below.
                Dim coverT As Double = myMatProps.CoverB - 1.0!
                Dim d As Double = 2.0! * barDia

                ''
                Dim sDistC(midBarCount), eDistC(midBarCount) As Double
                Dim sEndCodes(midBarCount), eEndCodes(midBarCount) As RebarEndCodes
                Dim sPlaceCodeCheck(midBarCount) As Boolean
                Dim sPlaceCodes(midBarCount) As RebarPlacementCodes

                Dim c As Integer
                Dim rAst1 As Double
                For c = 1 To midBarCount
                    sDistC(c) = ls
                    eDistC(c) = xs
                    ' Bottom bars start with the curtail code at both ends.
                    sEndCodes(c) = curtailCode
                    eEndCodes(c) = curtailCode
                    sPlaceCodeCheck(c) = True
                Next
                ' Staggered starts and ends are found exactly as for the top bars, from this
                ' profile.
                If (dist - ls) > (myTol.SuppDistTol / 2.0) Then
                    For c = 2 To midBarCount
                        rAst1 = (c - 1) * barArea
                        sDistC(c) = myBotProf.GetDistForReqAst(ls, dist, rAst1, myTol.AstValTol)
                        If sDistC(c) < ls Then
                            sDistC(c) = ls
                        End If
                    Next

                End If
                If (xs - dist) > (myTol.SuppDistTol / 2.0) Then
                    For c = 2 To midBarCount
                        rAst1 = (c - 1) * barArea
                        eDistC(c) = myBotProf.GetDistForReqAst(dist, xs, rAst1, myTol.AstValTol)
                        If eDistC(c) < dist Then
                            eDistC(c) = dist
                        End If
                    Next

                End If
                'shift by develooment length
                '
                For c = 1 To midBarCount
                    ' Development length is applied on both sides using the bottom-bar location.
                    sDistC(c) = sDistC(c) - ComputeDevLength(barDia, coverT, d, RebarLocations.Bottom)
                Next c
                For c = 1 To midBarCount
                    eDistC(c) = eDistC(c) + ComputeDevLength(barDia, coverT, d, RebarLocations.Bottom)
                Next c
                'look for development lengths across peaks
                'not doing for now until we can get the total data to do this properly
                Dim spanL As Double = mySDObj.XSWebWidthForDist(dist)
                ' The effective depth is the section depth at the high point less the reduced
                ' cover.
                Dim depth As Double = mySDObj.XSDepthForDist(dist) - coverT

                'maximum astDepth of line


                Dim e1, e2 As Double
                ' The minimum steel carried into each support is sized by MinAstAtSupport from the
                ' web width and effective depth. The first span uses a First call at its start,
                ' the last span a Last call at its end, and the rest Intermediate.
                If i = 1 Then
                    e1 = MinAstAtSupport(AstPeakLocationTypes.First, spanL, depth)
                    e2 = MinAstAtSupport(AstPeakLocationTypes.Intermediate, spanL, depth)

                ElseIf i = iCount Then
                    e1 = MinAstAtSupport(AstPeakLocationTypes.Intermediate, spanL, depth)
                    e2 = MinAstAtSupport(AstPeakLocationTypes.Last, spanL, depth)
                Else
                    e1 = MinAstAtSupport(AstPeakLocationTypes.Intermediate, spanL, depth)
                    e2 = e1
                End If

                ' Enough bars to carry that steel are started at the left limit, less one stirrup
                ' diameter. Example: web 12 and depth 22 give 1.32, which with bar area 0.44 means
                ' 3 bars.
                Dim n1 As Integer = Math.Ceiling(e1 / barArea)
                For c = 1 To Math.Min(n1, midBarCount)
                    sDistC(c) = myBotProf.Peaks.Items(i).LimitP1.Dist - myTol.AvgStirrupDia

                Next
                ' n1 is reused for the right support, so after this line it holds the right-end
                ' count.
                n1 = Math.Ceiling(e2 / barArea)
                For c = 1 To Math.Min(n1, midBarCount)
                    ' Those bars end at the right limit.
                    eDistC(c) = myBotProf.Peaks.Items(i).LimitP2.Dist
                Next
                ' Bars shorter than the greater of the minimum length and the development length
                ' are lengthened equally at both ends, as for the top.
                For c = 1 To midBarCount
                    Dim DevL As Double = ComputeDevLength(barDia, coverT, d, RebarLocations.Bottom)
                    DevL = Math.Max(minbarLen, DevL)  ' this is attempt to make a minimum bar length
                    If eDistC(c) - sDistC(c) < DevL Then
                        Dim dz As Double
                        dz = (DevL - (eDistC(c) - sDistC(c))) / 2.0!
                        sDistC(c) = sDistC(c) - dz
                        eDistC(c) = eDistC(c) + dz
                    End If
                Next c
                ' midCount is the support count, so support midCount is the last support.
                Dim midCount As Integer = mySupports.Count
                ' now the fun stuff------------------------------------------------------------------
                Dim placeCode1, placeCode2 As RebarPlacementCodes
                placeCode1 = RebarPlacementCodes.None
                placeCode2 = RebarPlacementCodes.None
                Dim ba As Integer
                ' With rules on, starts are pulled back to cut points measured from the span start
                ' and ends pushed out to cut points measured back from the span end. Each is then
                ' widened by half a lap.
                If myDetPref.UseRules Then
                    Dim useClearL As Boolean = myDetPref.BarCurtail.BotBars.UseLn
                    Dim spanL1 As Boolean = True
                    ' The length is span i's clear or centre-to-centre length, per the bottom-bar
                    ' UseLn preference.
                    Dim len As Double = GetSpanLengthForBotPeakID(i, useClearL)
                    Dim c1, c2 As Integer
                    Dim curtData, curtData1 As sDOBarCurtailRule
                    Select Case myBotProf.Peaks.Items(i).Location
                        Case AstPeakLocationTypes.First

                            ' The first span uses ExtL at its start and Int1 at its end.
                            curtData = myDetPref.BarCurtail.BotBars.ExtL
                            curtData1 = myDetPref.BarCurtail.BotBars.Int1
                            ' Also check on the start and end bend codes
                            'excludeding the bars that could have a hook at side span
                            '=========================================================

                            For ba = 1 To midBarCount
                                ' Bars crossing support 2's X0 take the right bend at their end.
                                If sDistC(ba) < mySupports(2).X0 And eDistC(ba) > mySupports(2).X0 Then
                                    eEndCodes(ba) = rightBend
                                End If
                            Next
                            placeCode1 = RebarPlacementCodes.BE1
                            placeCode2 = RebarPlacementCodes.BE2
                            'need to check for the end bars on the required points.
                        Case AstPeakLocationTypes.Intermediate
                            ' Interior spans use Int2 at both ends.
                            curtData = myDetPref.BarCurtail.BotBars.Int2
                            curtData1 = myDetPref.BarCurtail.BotBars.Int2
                            ' Also check on the start and end bend codes
                            If lapBend = RebarEndCodes.Joggle Then
                                For ba = 1 To midBarCount
                                    ' With joggled laps, bars crossing support i's X0 get a cut
                                    ' start.
                                    If sDistC(ba) < mySupports(i).X0 And eDistC(ba) > mySupports(i).X0 Then
                                        sEndCodes(ba) = cutbend
                                    End If
                                Next
                                For ba = 1 To midBarCount
                                    ' Bars crossing support i+1's X0 take the right bend at their
                                    ' end.
                                    If eDistC(ba) > mySupports(i + 1).X0 And sDistC(ba) < mySupports(i + 1).X0 Then
                                        eEndCodes(ba) = rightBend
                                    End If
                                Next
                            End If

                            placeCode1 = RebarPlacementCodes.BI1
                            placeCode2 = RebarPlacementCodes.BI2
                        Case AstPeakLocationTypes.Last
                            ' The last span uses Int1 at its start and ExtR at its end.
                            curtData = myDetPref.BarCurtail.BotBars.Int1
                            curtData1 = myDetPref.BarCurtail.BotBars.ExtR
                            If lapBend = RebarEndCodes.Joggle Then
                                For ba = 1 To midBarCount
                                    ' With joggled laps, bars crossing the last support's X0 get a
                                    ' cut start.
                                    If sDistC(ba) < mySupports(midCount).X0 And eDistC(ba) > mySupports(midCount).X0 Then
                                        sEndCodes(ba) = cutbend
                                    End If
                                Next
                            End If
                            placeCode1 = RebarPlacementCodes.BE1
                            placeCode2 = RebarPlacementCodes.BE2
                    End Select

                    'Check if need to move to CL
                    Dim startL1 As Double, startL2, endL1, endL2 As Double
                    ' Cut points are measured from span X1 and X2 when clear spans are used, and
                    ' from X01 and X02 otherwise.
                    If useClearL Then
                        startL1 = curtData.FracLen1 * len + mySpans.Item(i).X1
                        startL2 = curtData.FracLen2 * len + mySpans.Item(i).X1
                        endL1 = mySpans.Item(i).X2 - curtData1.FracLen1 * len
                        endL2 = mySpans.Item(i).X2 - curtData1.FracLen2 * len


                    Else
                        startL1 = curtData.FracLen1 * len + mySpans.Item(i).X01
                        startL2 = curtData.FracLen2 * len + mySpans.Item(i).X01
                        endL1 = mySpans.Item(i).X02 - curtData1.FracLen1 * len
                        endL2 = mySpans.Item(i).X02 - curtData1.FracLen2 * len

                    End If
                    ' Half a lap is added on each side. Example: length 300, FracLen1 0.1, X01 0
                    ' and lap 24 give a first start limit of 30 − 12 = 18.
                    startL1 -= 0.5 * minLapLen
                    startL2 -= 0.5 * minLapLen

                    endL1 += 0.5 * minLapLen
                    endL2 += 0.5 * minLapLen
                    ' Both shares round half to even, as for the top bars.
                    c1 = midBarCount * curtData.Percent1 / 100.0!
                    c2 = midBarCount * curtData1.Percent1 / 100.0!
                    ' The first c1 bars start no later than the first limit. The rest start no
                    ' later than the second and join the second group.
                    For ba = 1 To c1
                        If sDistC(ba) > startL1 Then
                            sDistC(ba) = startL1
                        End If
                    Next
                    For ba = c1 + 1 To midBarCount
                        If sDistC(ba) > startL2 Then
                            sDistC(ba) = startL2
                        End If
                        sPlaceCodeCheck(ba) = (False)
                    Next
                    ' At the end side, the first c2 bars reach at least the first limit and the
                    ' rest at least the second.
                    For ba = 1 To c2
                        If eDistC(ba) < endL1 Then
                            eDistC(ba) = endL1
                        End If
                    Next
                    For ba = c2 + 1 To midBarCount
                        If eDistC(ba) < endL2 Then
                            eDistC(ba) = endL2
                        End If
                        sPlaceCodeCheck(ba) = (False)
                    Next


                Else
                    ' Without rules, the bars carried into each support are extended by half a
                    ' lap. n1 still holds the right-end count here.
                    For ba = 1 To Math.Min(n1, midBarCount)
                        sDistC(ba) = sDistC(ba) - minLapLen / 2.0!
                    Next
                    n1 = Math.Ceiling(e2 / barArea)
                    For ba = 1 To Math.Min(n1, midBarCount)
                        eDistC(ba) = eDistC(ba) + minLapLen / 2.0!
                    Next
                End If
                'do a check for the supports and offset them to the bend codes
                ' check the left end bars to see if it sits on the support
                Dim sb As Integer
                For sb = 1 To midBarCount
                    ' A start before support 1's X2 is anchored at support 1's X1 plus top cover
                    ' plus 1. Second-group bars move a further diameter plus 1 inward and take the
                    ' right bend. Example: cover 1.5 and diameter 1 give 2.5 and 4.5 from X1.
                    If sDistC(sb) < mySupports(1).X2 Then
                        sDistC(sb) = mySupports(1).X1 + myMatProps.CoverT + (1.0!)
                        If sPlaceCodeCheck(sb) Then
                            sEndCodes(sb) = leftbend
                        Else
                            sDistC(sb) += (barDia + 1.0!)
                            sEndCodes(sb) = rightBend
                        End If
                    End If
                Next sb
                For sb = 1 To midBarCount
                    ' An end past the last support's X1 is anchored at its X2 less top cover and
                    ' 1, with the same extra inset for the second group.
                    If eDistC(sb) > mySupports(midCount).X1 Then
                        eDistC(sb) = mySupports(midCount).X2 - myMatProps.CoverT - (1.0!)
                        If sPlaceCodeCheck(sb) Then
                            eEndCodes(sb) = leftbend
                        Else
                            eDistC(sb) -= (barDia + 1.0!)
                            eEndCodes(sb) = rightBend
                        End If
                    End If
                Next
                ' now add placement codes
                '
                For sb = 1 To midBarCount
                    ' Placement codes follow each bar's group.
                    If sPlaceCodeCheck(sb) Then
                        sPlaceCodes(sb) = placeCode1
                    Else
                        sPlaceCodes(sb) = placeCode2
                    End If
                Next
                ' Bars are paired as for top bars of up to 20, whatever the count.
                If Not midBarCount <= 1 Then
                    If midBarCount = 2 Then
                        sDistC(2) = sDistC(1)
                        eDistC(2) = eDistC(1)
                    Else
                        For sb = 1 To midBarCount Step 2
                            If sb + 1 < midBarCount Then
                                sDistC(sb + 1) = sDistC(sb)
                                eDistC(sb + 1) = eDistC(sb)
                            End If
                        Next
                    End If
                End If
                '--------------

                For sb = 1 To midBarCount
                    ' Each bar becomes a straight shape between its ends. Bottom bars are not
                    ' flipped.
                    Dim bShape As sRebarShape = New sRebarShape(midBarIDs(sb), barDia)
                    bShape.MakeStraight(sEndCodes(sb), eEndCodes(sb), eDistC(sb) - sDistC(sb))
                    bShape.PlaceCode = sPlaceCodes(sb)
                    Dim brExt As New sRebarExtentSingle(bShape, sDistC(sb), 0, 0)
                    brExt.X1 = sDistC(sb)
                    brExt.X2 = eDistC(sb)
                    ' label a rebar extent --
                    brExt.ParentTag = "Bot" & Format(i, "00#") & "|Ext" & Format(sb, "00#")
                    ' Tags follow the "BotNNN|ExtNNN" pattern, which the editing update parses
                    ' back by position.
                    myBotProf.Peaks.Items(i).BarExts.Items(sb) = brExt
                Next
            End If
        Next
    End Function
    Private Function MinAstAtSupport(ByVal inSuppLoc As AstPeakLocationTypes, ByVal inB As Double, ByVal inD As Double) As Double
        ' The result is b·d/200, half a percent of the web area, and does not depend on the
        ' location. Example: b 12 and d 22 give 1.32.
        Return inB * inD / 200.0!

    End Function


    Private Function GetEnforcedAst(ByVal inX As Double) As Double
        ' When enforced, the minimum is MinAstT percent of web thickness times depth at that
        ' station. Example: 0.33 % of 12 × 24 gives 0.9504.
        If myDetPref.BarSelect.EnforceMinAst Then
            Dim xsp As sSDBeamXS = mySDObj.XSForDist(inX)
            Return myDetPref.BarSelect.MinAstT * xsp.WebT * xsp.Depth / 100
        End If
        ' With enforcement off, no extra minimum applies.
        Return 0
    End Function
    Private Function PlaceBotBarsInSectionSlots() As FunctionResponse
        ' Seats each bottom peak's bars across the web near the bottom face, the same way as the
        ' top bars but without flipping the slots or seating hangers. Paired bars on the same
        ' level are then given matching start and length.
        Dim peakCount As Integer = myBotProf.Peaks.Count 'total number of peaks
        'find the maximum layers along a span and get the druids for all the top bars
        Dim i As Integer
        Dim xR, webW, iSpace, dia As Double
        Dim exext As sRebarExtentSingle
        Dim h As Double = mySDObj.OffsetZ

        Dim minClearSpace As Double = 3.0
        Dim slots As sSDXSBarSlots, j As Integer, k As Integer
        For i = 1 To peakCount
            With myBotProf.Peaks(i)
                xR = .High.Dist
                webW = mySDObj.XSWebWidthForDist(xR)
            End With
            Dim barCount As Integer = myBotProf.Peaks(i).BarExts.Count
            If barCount > 0 And webW > 0 Then
                exext = myBotProf.Peaks(i).BarExts(1)
                dia = exext.Rebar.Dia
                ' The centre spacing is the diameter plus at least 1, as for the top.
                iSpace = Math.Max(1.0F, dia) + dia
                ' The usable width is found as for the top; less than 3 skips placement.
                Dim wAvail As Double = webW - 2.0! * myMatProps.CoverS - dia - 2 * myTol.AvgStirrupDia
                If wAvail >= minClearSpace Then
                    slots = New sSDXSBarSlots(wAvail, 0, 0, barCount, iSpace)
                    ' For an upturned section, the row sits above OffsetZ − TopT by bottom cover,
                    ' stirrup and half a bar.
                    If mySDObj.XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
                        Dim yTop As Double = h - mySDObj.XSRange(1).XS.TopT + (myMatProps.CoverB + myTol.AvgStirrupDia + 0.5 * dia)
                        slots.Move(0, yTop)
                    Else
                        ' Otherwise the row sits above the soffit by the same amounts. Example:
                        ' OffsetZ 0, depth 24, cover 1.5, stirrup 0.5 and diameter 1 give −21.5.
                        Dim botCoverZ As Double = h - mySDObj.XSDepthForDist(xR) + myMatProps.CoverB + myTol.AvgStirrupDia + 0.5 * dia
                        slots.Move(0, botCoverZ)
                    End If
                    ' The bar's Y takes the slot height and its Z the across-web position; the
                    ' slot's W value becomes the level ID.
                    For j = 1 To barCount
                        myBotProf.Peaks(i).BarExts(j).Move(0, slots.Slots(j).Y, slots.Slots(j).X)
                        myBotProf.Peaks(i).BarExts(j).LevelID = slots.Slots(j).W
                    Next
                End If
            End If
            'look for vertical stacking
            k = 0
            ' This pairing runs even when placement was skipped, comparing whatever level IDs the
            ' bars already had.
            Do
                k += 1
                If k > barCount Then Exit Do
                ' The pair is checked only while k+1 is below the bar count, so the last two bars
                ' are never compared.
                If k + 1 < barCount Then
                    Dim pk As sSDAstPeak
                    pk = myBotProf.Peaks(i)
                    With pk
                        If .BarExts(k).LevelID = .BarExts(k + 1).LevelID Then
                            Dim xPoint As Double
                            ' Both bars of a pair take the smaller origin X and that bar's "L"
                            ' value.
                            If pk.BarExts(k).Origin.Point.X <= pk.BarExts(k + 1).Origin.Point.X Then
                                xPoint = pk.BarExts(k).Origin.Point.X
                                .BarExts(k + 1).SetDistances(xPoint)
                                .BarExts(k + 1)("L") = pk.BarExts(k)("L")
                            Else
                                xPoint = pk.BarExts(k + 1).Origin.Point.X
                                .BarExts(k).SetDistances(xPoint)
                                .BarExts(k)("L") = pk.BarExts(k + 1)("L")
                            End If
                            ' The partner is skipped, so each bar belongs to at most one pair.
                            k += 1
                        End If
                    End With
                End If
            Loop
        Next i

    End Function
    '-------------------------Computes the bar dev lengths for the bars
    '
    Private Function ComputeDevLength(ByVal inDb As Double, ByVal inCov As Double, _
                        ByVal inCC As Double, ByVal inLoc As RebarLocations) As Double
        'First compute the bar modifiers
        Dim coatType As RebarCoatingForLd = RebarCoatingForLd.None
        ' Bars are treated as uncoated and outside any epoxy zone.
        Dim epoxyZoneSF As Boolean = False
        ' The basic tension length depends on the diameter and spacing, and on the strengths
        ' GenerateRebars copied into the design code.
        Dim Ldt As Double = cApp.DesignCodeRC.DevelopmentLengthInTensionBasic(inDb, inCC)
        ' The modifier covers cover, spacing and whether the bar is top or bottom.
        Ldt *= cApp.DesignCodeRC.DevLengthInTensionMidfier(inDb, inCov, inCC, inLoc, coatType, epoxyZoneSF)
        Return Ldt
    End Function
    Private Function FindMaxStirrupSpacingInRange(ByVal inProf As sSDAstProfile, _
                        ByVal inX1 As Double, ByVal inX2 As Double) As Double
        'Used to find for varying stirrup spacing
        Dim count As Integer = myAVProf.Points.GetUpperBound(0)
        ' The result is the largest Min value among points whose distance lies in [inX1, inX2]. It
        ' is 0 when no point falls in the range.
        Dim s As Double = 0.0#
        Dim i As Integer
        For i = 1 To count
            If (inProf.Points(i).Dist >= inX1) And (inProf.Points(i).Dist <= inX2) Then
                s = Math.Max(s, inProf.Points(i).Min)
            End If
        Next i
        Return s
    End Function
    '---------------------------------------------------------------------------------------
    Private Function AddStirrupExtentsFromProfile(ByRef inCount As Integer, _
            ByVal inSpanID As Integer, ByVal inX1 As Double, _
            ByVal inS1 As Double, ByVal inBarNo As Integer, _
            ByVal inX2 As Double) As FunctionResponse

        ' Lays stirrup runs along part of a span from its shear-steel profile. It walks forward
        ' from inX1 when inX2 is greater, and backward otherwise. Each step tightens the spacing
        ' by SpacingIncr and finds where the profile's requirement reaches what that spacing
        ' gives. A run is recorded from the last end to that point when it is longer than three
        ' spacings. New runs are written to myWebBarExts at inCount, which the caller passes by
        ' reference and must have room for.
        Dim iPositives As Integer = myAVProf.Points.GetUpperBound(0)
        Dim minS As Double = inS1
        ' Below a spacing of 3 the stirrup bar size is stepped up.
        Dim minTS As Double = 3.0F
        Dim curNo As Integer = inBarNo
        Dim curBarID As String = ""
        Dim curBarDia As Double = 0.0F
        ' Bar number 8 is the upper limit used by the size search.
        Dim maxNo As Integer = 8
        Dim w1, h1, s1 As Double
        Dim bs1 As sRebarShape
        Dim rLine1 As sLine3D
        ' The stirrup shape preference decides between 135-degree and 90-degree ends.
        Dim endCode As RebarStirrupShapes = myDetPref.RebarStirrupCode

        ' The tie is the span's web width less side covers, by the depth less top and bottom
        ' covers. Example: web 12 with covers of 1.5 gives a width of 9.
        w1 = mySpans(inSpanID).WebWidth - 2.0! * myMatProps.CoverS
        h1 = mySpans(inSpanID).Depth - myMatProps.CoverT - myMatProps.CoverB
        ' The run line sits at the web mid-height below OffsetZ, less the top cover.
        Dim moveZ As Double = mySDObj.OffsetZ - (mySpans(inSpanID).Depth / 2.0#) - myMatProps.CoverT
        Dim x0 As Double = inX1
        'Place stirrups from the supports
        '
        s1 = myDetPref.BarSelect.StartStirrupX
        ' Upturned sections place the run line above OffsetZ − TopT instead.
        If mySDObj.XSRange(1).XS.SectionType = ADIBeamSectionTypes.Upturn Then
            moveZ = mySDObj.OffsetZ - (mySDObj.XSRange(1).XS.TopT) + (mySpans(inSpanID).Depth / 2.0#) + myMatProps.CoverT
        End If
        If inX2 > inX1 Then 'big .....end of span
            Do
                'reducing the max allowable spacing to complicated to maintain equal spacng
                ' the distance between two support is probably small enough

                minS = minS - myTol.SpacingIncr
                ' GetNextStirrupSize may raise the bar and rescale minS through its ByRef
                ' argument; 0 ends the forward walk.
                curNo = GetNextStirrupSize(curNo, maxNo, minS, minTS) 'ts will be the effective spacing
                If curNo = 0 Then Exit Do
                curBarID = cApp.RebarSet.Desig(curNo)
                curBarDia = cApp.RebarSet.Dia(curNo)
                Dim stirrupAst As Double = cApp.RebarSet.Area(curNo)
                'correct this as double the length of track
                Dim reqAstStirrup As Double = 2 * stirrupAst / minS
                ' The profile is searched from inX1 to inX2 for where the requirement reaches what
                ' this spacing provides.
                Dim reqStirrupDist As Double = myAVProf.GetDistForReqAst(inX1, inX2, reqAstStirrup, myTol.AvValTol)
                If reqStirrupDist > inX2 Then
                    reqStirrupDist = inX2
                End If
                If reqStirrupDist >= inX1 And reqStirrupDist <= inX2 And reqStirrupDist <> 0 Then
                    ' A point within three spacings of the end is moved to StartStirrupX short of
                    ' the end, so no short run is left.
                    If inX2 - reqStirrupDist <= (3 * minS) Then
                        reqStirrupDist = inX2 - myDetPref.BarSelect.StartStirrupX
                    End If
                    ' Runs of three spacings or less are not recorded. The search continues at the
                    ' tighter spacing from the same start.
                    If reqStirrupDist - x0 > 3.0 * minS Then
                        inCount += 1
                        rLine1 = New sLine3D(x0, moveZ, 0, reqStirrupDist, moveZ, 0)
                        bs1 = New sRebarShape(curBarID, curBarDia)
                        Select Case endCode
                            Case RebarStirrupShapes.Rectangle135
                                bs1.MakeTieRect45End(w1, h1)

                            Case RebarStirrupShapes.Rectangle90
                                bs1.MakeTieRect90End(w1, h1)
                        End Select
                        myWebBarExts.Items(inCount) = New sRebarExtentStirrup(bs1, minS, rLine1)
                        ' The next run begins one spacing beyond this one.
                        x0 = reqStirrupDist + minS
                    End If
                ElseIf reqStirrupDist = 0.0# Then
                    ' When the profile never reaches that value, a final run fills up to
                    ' StartStirrupX short of the end and the walk stops.
                    reqStirrupDist = inX2 - s1
                    If reqStirrupDist > x0 Then
                        inCount += 1
                        rLine1 = New sLine3D(x0, moveZ, 0, reqStirrupDist, moveZ, 0)
                        bs1 = New sRebarShape(curBarID, curBarDia)
                        Select Case endCode
                            Case RebarStirrupShapes.Rectangle135
                                bs1.MakeTieRect45End(w1, h1)

                            Case RebarStirrupShapes.Rectangle90
                                bs1.MakeTieRect90End(w1, h1)
                        End Select
                        myWebBarExts.Items(inCount) = New sRebarExtentStirrup(bs1, minS, rLine1)
                    End If
                    Exit Do
                Else
                    Exit Do
                End If
            Loop
        Else ' starting at the end of the span
            '
            Do
                ' The backward walk steps the bar size itself, with the same area ratio and floor
                ' as GetNextStirrupSize, and stops past bar 8.
                minS = minS - myTol.SpacingIncr
                If minS < minTS Then
                    curNo += 1
                    If curNo > maxNo Then Exit Do
                    'give the min tracks area change
                    minS = minS * cApp.RebarSet.Area(curNo) / cApp.RebarSet.Area(curNo - 1)
                    minS = Math.Floor(minS)
                End If
                curBarID = cApp.RebarSet.Desig(curNo)
                curBarDia = cApp.RebarSet.Dia(curNo)
                Dim stirrupAst As Double = cApp.RebarSet.Area(curNo)
                'correct this as double the length of track
                Dim reqAstStirrup As Double = 2 * stirrupAst / minS
                ' The search runs from inX2 back to inX1.
                Dim reqStirrupDist As Double = myAVProf.GetDistForReqAst(inX2, inX1, reqAstStirrup, myTol.AvValTol)
                If reqStirrupDist <= inX1 And reqStirrupDist >= inX2 And reqStirrupDist <> 0.0! Then
                    ' A point within three spacings of the far end is moved StartStirrupX in from
                    ' it.
                    If reqStirrupDist - inX2 <= (3 * minS) Then
                        reqStirrupDist = inX2 + s1
                    End If

                    ' Runs are recorded from the found point up to the previous end. The walk
                    ' stops once the next end would pass inX2.
                    If x0 - reqStirrupDist > 3.0 * minS Then
                        inCount += 1
                        rLine1 = New sLine3D(reqStirrupDist, moveZ, 0, x0, moveZ, 0)
                        bs1 = New sRebarShape(curBarID, curBarDia)
                        bs1.MakeTieRect45End(w1, h1)
                        myWebBarExts.Items(inCount) = New sRebarExtentStirrup(bs1, minS, rLine1)
                        x0 = reqStirrupDist - minS
                        If x0 < inX2 Then Exit Do
                    End If
                ElseIf reqStirrupDist = 0.0# Then
                    ' When nothing is found, a last run is laid from StartStirrupX in from the far
                    ' end up to x0.
                    reqStirrupDist = inX2 + s1
                    inCount += 1
                    rLine1 = New sLine3D(reqStirrupDist, moveZ, 0, x0, moveZ, 0)
                    bs1 = New sRebarShape(curBarID, curBarDia)
                    Select Case endCode
                        Case RebarStirrupShapes.Rectangle135
                            bs1.MakeTieRect45End(w1, h1)

                        Case RebarStirrupShapes.Rectangle90
                            bs1.MakeTieRect90End(w1, h1)
                    End Select
                    myWebBarExts.Items(inCount) = New sRebarExtentStirrup(bs1, minS, rLine1)
                    Exit Do

                Else
                    Exit Do

                End If
            Loop

        End If

    End Function


    '---------------------------------------------------------------------------------------------

    Private Function GetSpanLengthForTopPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
        Dim sCount As Integer = mySpans.Count

        ' A peak index more than one past the span count returns 0, the Double default.
        If inPeakID - 1 > sCount Then Exit Function

        ' The first top peak uses span 1, the last uses the last span, and interior peaks the
        ' larger of spans inPeakID - 1 and inPeakID.
        If inPeakID = 1 Then
            ' Example: span lengths 200 and 300 give 300 for peak 2 and 200 for peak 1.
            If inUseClearL Then
                Return mySpans(1).ClearLength
            Else
                Return mySpans(1).Length
            End If
        ElseIf inPeakID = (sCount + 1) Then
            If inUseClearL Then
                Return mySpans(sCount).ClearLength
            Else
                Return mySpans(sCount).Length
            End If
        Else
            If inUseClearL Then
                Return Math.Max(mySpans(inPeakID - 1).ClearLength, mySpans(inPeakID).ClearLength)
            Else
                Return Math.Max(mySpans(inPeakID - 1).Length, mySpans(inPeakID).Length)
            End If
        End If
    End Function




    ''' <summary>
    ''' Returns the first bar number whose spacing, rescaled by area, stays above inMinTs, and
    ''' writes that spacing back through inTs. Each step up multiplies the spacing by the area ratio
    ''' of the new and old bars and floors it. Example: spacing 3, minimum 3 and bar areas 0.11 and
    ''' 0.20 give 3·0.20/0.11 = 5.45, floored to 5, so the next bar is returned. Reaching inMaxBarNo
    ''' returns 0, so that bar itself is never returned.
    ''' </summary>
    Private Function GetNextStirrupSize(ByVal inBarNo As Integer, ByVal inMaxBarNo As Integer, ByRef inTs As Double, ByVal inMinTs As Double) As Integer
        Do
            If inTs <= inMinTs Then
                inBarNo = inBarNo + 1
                If inBarNo >= inMaxBarNo Then
                    Return 0
                End If
                'give the min tracks area change
                inTs = inTs * cApp.RebarSet.Area(inBarNo) / cApp.RebarSet.Area(inBarNo - 1)
                inTs = Math.Floor(inTs)
            Else
                Return inBarNo
            End If
        Loop
    End Function

    Private Function GetSpanLengthForBotPeakID(ByVal inPeakID As Integer, ByVal inUseClearL As Boolean) As Double
        Dim sCount As Integer = mySpans.Count

        ' A peak index past the span count returns 0, the Double default.
        If inPeakID > sCount Then Exit Function

        ' Bottom peak i belongs to span i alone.
        If inUseClearL Then
            Return mySpans(inPeakID).ClearLength
        Else
            Return mySpans(inPeakID).Length
        End If
    End Function
    '
    'Cleares up all the current rebarschedule collections and adss the new values
    ' to the schedule
    '
    Private Function GenerateRebarSchedule() As FunctionResponse
        'Objects rebars added to master model specialist
        '================================================================================
        'Clear the Rebar schedule and update every item in the schedule
        '================================================================================
        InitializeRebarSchedule()
        'rebar check before doing the design
        If mySDObj.DesignPts.Count < 2 Then Return FunctionResponse.Aborted

        ' The schedule is always cleared first, even when too few design points make this return
        ' Aborted.
        Dim i, j, midCount As Integer, pk As sSDAstPeak, objCount As Integer
        Dim parentObj As cDetailedObject
        ' A master beam's marks count one object per entry in its comma-separated similar list.
        ' Example: "A,B,C" gives 3. Any other beam counts 1.
        If IsMaster Then
            If Not (mySDObj.SimilarList Is Nothing) Then
                Dim sIDs() As String = mySDObj.SimilarList.Split(",".ToCharArray)
                objCount = sIDs.GetUpperBound(0) + 1
            Else
                objCount = 1
            End If
        Else
            objCount = 1
        End If

        ' Marks are assigned against the parent object, which must be a cDetailedObject for the
        ' cast to succeed.
        parentObj = CType(Parent, cDetailedObject)
        ' Every top, bottom and web extent gets a mark with the same object count.
        For i = 1 To myTopProf.Peaks.Count
            pk = myTopProf.Peaks.Item(i)
            midCount = pk.BarExts.Count
            For j = 1 To midCount
                pk = myTopProf.Peaks.Item(i)
                pk.BarExts.Item(j).AssignBarMark(parentObj, objCount)
            Next
        Next

        For i = 1 To myBotProf.Peaks.Count
            pk = myBotProf.Peaks.Item(i)
            midCount = pk.BarExts.Count
            For j = 1 To midCount
                pk = myBotProf.Peaks.Item(i)
                pk.BarExts.Item(j).AssignBarMark(parentObj, objCount)
            Next
        Next
        For j = 1 To myWebBarExts.Count
            myWebBarExts.Item(j).AssignBarMark(parentObj, objCount)
        Next
        Return FunctionResponse.OK
    End Function

    '
    '--------------Change the hight/low astProperties--------
    '
    Public Function UpdateProvidedProfile() As FunctionResponse
        ' Recomputes the Prov value at every profile point from the current bars. For the top and
        ' bottom profiles it adds the area of each bar whose X1–X2 range covers the point, ends
        ' included. For Av it adds 2·area/spacing of each stirrup run covering the point. Example:
        ' a 0.2 bar at spacing 8 adds 0.05.
        Dim n, m, p, i, j, c As Integer
        Dim X As Double
        Dim bExt As sRebarExtentSingle
        Dim area As Double
        Dim S, ar As Double
        If Not (myTopProf.Points Is Nothing) Then
            'Do top profile
            '------------------
            n = myTopProf.Points.GetUpperBound(0)
            ' Every bar of every peak is tested at every point, so the work grows with points
            ' times bars.
            For i = 1 To n
                X = myTopProf.Points(i).Dist

                ' Prov is reset before summing, so repeated calls never accumulate.
                myTopProf.Points(i).Prov = 0
                m = myTopProf.Peaks.Count
                For j = 1 To m
                    p = myTopProf.Peaks(j).BarExts.Count
                    For c = 1 To p
                        bExt = myTopProf.Peaks(j).BarExts(c)
                        area = cApp.RebarSet.Area(bExt.BarDesig)
                        If bExt.X1 <= X And bExt.X2 >= X Then
                            myTopProf.Points(i).Prov += area
                        End If
                    Next
                Next
            Next
        End If
        If Not (myBotProf.Points Is Nothing) Then
            'Do bot profile
            '------------------
            n = myBotProf.Points.GetUpperBound(0)
            For i = 1 To n
                X = myBotProf.Points(i).Dist

                myBotProf.Points(i).Prov = 0
                m = myBotProf.Peaks.Count
                For j = 1 To m
                    p = myBotProf.Peaks(j).BarExts.Count
                    For c = 1 To p
                        bExt = myBotProf.Peaks(j).BarExts(c)
                        area = cApp.RebarSet.Area(bExt.BarDesig)
                        If bExt.X1 <= X And bExt.X2 >= X Then
                            myBotProf.Points(i).Prov += area
                        End If
                    Next
                Next
            Next
        End If
        If Not (myAVProf.Points Is Nothing) Then
            'Do ast/v
            '------------
            n = myAVProf.Points.GetUpperBound(0)
            Dim vExt As sRebarExtentStirrup
            For i = 1 To n
                X = myAVProf.Points(i).Dist
                myAVProf.Points(i).Prov = 0
                m = myWebBarExts.Count
                For j = 1 To m
                    vExt = myWebBarExts(j)
                    ar = cApp.RebarSet.Area(vExt.BarDesig)
                    S = vExt.Spacing
                    ' A run with zero spacing adds nothing.
                    If S <> 0.0! Then
                        ' The factor 2 counts both legs of each stirrup.
                        ar = ar * 2.0 / S ' the number of legs of this bar exten added
                        If vExt.CLine.Pt1.X <= X And vExt.CLine.Pt2.X >= X Then
                            myAVProf.Points(i).Prov += ar
                        End If
                    End If
                Next
            Next
        End If
        Return FunctionResponse.OK
    End Function
    Public Overrides Function GetRebarCage() As sRebarPlines3D
        ' Returns the global mesh's rebars as they stand. GenerateRebarCage refreshes them only
        ' when myHas3DView is False.
        Return myMeshGlobal.Rebars
    End Function
    Public Overrides Function GenerateRebarCage() As FunctionResponse
        ' The cage is rebuilt only after bar generation or editing has cleared the flag.
        If Not myHas3DView Then
            Generate3DView()
        End If
        Return Nothing
    End Function
    Private Function Generate3DView() As FunctionResponse
        ' Builds the 3D bars from scratch. This beam is always included; a master also adds each
        ' similar centreline from index 2 at its own level, before the shared Transform step.
        myMeshLocal.Initialize()
        Dim lvl As Double = mySDObj.CLine.LevelZ
        ' The beam's own centreline and level place its copy.
        AddBeamTo3DView(mySDObj.CLine, lvl)
        If IsMaster Then
            Dim beamCount As Integer = mySDObj.SimilarCLines.Count
            ' The loop starts at index 2, so index 1 of the similar list adds no copy.
            For i As Integer = 2 To beamCount
                lvl = mySDObj.SimilarCLines(i).LevelZ
                AddBeamTo3DView(mySDObj.SimilarCLines(i), lvl)
            Next
        End If
        Transform()
        ' Setting the flag stops repeat rebuilds until bars change.
        myHas3DView = True
    End Function
    '
    '===================================================================
    Private Function AddBeamTo3DView(ByVal inCL As sLine2D, ByVal inZOffset As Double) As FunctionResponse
        ' Places one copy of every bar polyline along a centreline. The bars are turned from
        ' elevation into the vertical XZ plane, rotated to the centreline's plan angle, moved to
        ' its start and level, and finally scaled.
        Dim transform As sMatrix
        ' A fresh set of polylines is taken for each copy, so earlier copies are not moved again.
        Dim rebars As sRebarPlines3D = GetPlinesFromAllRebars()
        transform = New sMatrix()
        Dim angleRad, dx, dy, dz As Single
        Dim scaleM As Double
        angleRad = inCL.AngleRad
        dx = inCL.Pt1.X
        dy = inCL.Pt1.Y
        dz = inZOffset
        scaleM = my3DModelScale
        'rotate onto XZ Plane
        transform.RotateX(-Math.PI / 2.0)
        ' The rotation about X must come before the plan rotation, or the bars would turn about
        ' the wrong axis.
        rebars.TransformByMatrix(transform)
        'rotate into plan
        transform = sMatrix.Identity
        ' A new identity matrix isolates the plan rotation from the first one.
        transform.RotateZ(-angleRad)
        rebars.TransformByMatrix(transform)
        ' Translation comes after both rotations, so the beam start is not rotated away.
        rebars.Move(dx, dy, dz)
        'scale-------------
        If scaleM <> 1 Then
            ' Scaling after the move scales the offset from the origin too, keeping copies in the
            ' same relative places.
            rebars.Scale(scaleM, scaleM, scaleM)
        End If
        ' Copies accumulate in the local mesh until Generate3DView reinitialises it.
        myMeshLocal.AddRebars(rebars.Items)

    End Function

    '=======================================================================================
    'Rebar Editing
    '=======================================================================================
    '
    Public Function GenerateRebarElevationForEditing() As FunctionResponse
        ' Prepares the beam for interactive bar editing. It builds a plain outline view with
        ' support dimensions, scaled down for screen use, and makes it the editing view. It makes
        ' sure bars exist, then wraps each top, bottom and web bar in an editable graphic entity.
        ' Last, it snapshots the bar collections so a cancel can restore them.
        cAppDet.CurrentDetObj = Me
        Dim scaleX, scaleY As Double
        Dim tempView As New sView2D("Test")
        Dim i As Integer, j As Integer
        '
        scaleX = cAppDet.PrefMain.Memb.BeamRC.DefScales.ScaleX
        scaleY = scaleX
        ' create area for elevation and translate for DrawObject
        Dim pt13 As sLine2D = mySDObj.CLine
        ' The outline is drawn at the preference scale in the same way as the all-bars view.
        Dim newArea As sPolygons2D = mySDObj.GetPolygonsInElevation(pt13, 100)
        newArea.AssignDispTag(RCDetViewItems.BeamEle.ToString())
        tempView.Areas.Add(newArea)
        '
        Dim bound As sBounds2D = New sBounds2D(0)
        newArea.UpdateBounds(bound)
        Dim dimX As Double
        If tempView.GridSystems.Count = 0 Then
            'placement of dimlines
            Dim dimY As Double = bound.MinY - 1.0! * scaleX
            For i = 1 To mySupports.Count - 1
                Dim ddimH As Double = mySupports(i + 1).X0 - mySupports(i).X0
                Dim dimX1 As Double = mySupports(i + 1).X0
                dimX = mySupports(i).X0
                Dim dimText As String = cApp.WorkUnits.ConvertUnitAndFormatNumber(ddimH, DataTypes.Length)
                Dim dimLine As New sDimLine2D(dimText, dimX, dimY, dimX1, dimY)
                dimLine.DispTag = RCDetViewItems.BeamDim.ToString
                tempView.DimLines.Add(dimLine)
            Next
            For i = 1 To mySupports.Count
                dimX = mySupports(i).X0
                Dim ls As New sLine2D(dimX, dimY - 0.25 * scaleX, dimX, bound.MaxY + 0.5 * scaleX)
                ls.DispTag = RCDetViewItems.GridLine.ToString
                tempView.Lines.Add(ls)
            Next
        End If
        tempView.UpdateEntitiesList()
        ' Dividing by the scale makes the screen view match the editing entities, which are given
        ' the same scale. Example: a scale of 48 divides every coordinate by 48.
        tempView.Scale(1.0# / scaleX, 1.0# / scaleY)
        tempView.ComputeBounds()
        tempView.Caption.MainText = Caption
        myEditingView = New cGrView2D
        myEditingView.IsCurrent = True
        myEditingView.View2D = tempView
        myEditingView.View2D.AssignDrawPropertiesFromViewOpts()
        myEditingView.View2D.AssignTextPropertiesFromViewOpts()
        ' The editing view's extent becomes this object's projected bounds.
        ProjectedBounds = tempView.Bounds
        ' Bars are generated only if needed, after the view exists. An aborted generation leaves
        ' nothing to edit.
        If Not IsRebarGenerated Then
            GenerateRebars()
        End If
        ' Entities from any earlier editing session are dropped.
        myExts.Clear()
        'Now add the top bar extents
        '----------------------------
        'Rebar call out stuff' for all rebars-----------------------
        Dim callX As Double = 0.4
        Dim callDx As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        Dim callDy As Double = cAppDet.PrefMain.Drg.Setup.CallOutSizeInModelUnits
        '
        Dim y0 As Double
        Dim callY As Double
        Dim callX0 As Double
        Dim exits As sRebarExtents
        Dim pk As sSDAstPeak
        Dim ext As sRebarExtentSingle
        For i = 1 To myTopProf.Peaks.Count
            ' Callout staggering repeats the all-bars elevation: alternate peaks start a step
            ' apart, and each bar moves two steps out.
            If cApp.IsEven(i) Then
                y0 = callDy
            Else
                y0 = 0
            End If
            pk = myTopProf.Peaks.Item(i)
            exits = pk.BarExts
            For j = 1 To exits.Count
                ext = CType(exits(j), sRebarExtentSingle)
                ext.CallX = callX
                ext.CallDx = callDx
                ext.CallDy = callDy
                callY = y0 + ext.Origin.Point.Y
                ' Each entity wraps its extent with the top-bar and call display tags, and this
                ' object as owner so edits can come back here.
                Dim oexts As New cGREntRebarExtentSingle(ext, scaleX, _
                                                       RCDetViewItems.RebarBeamTop.ToString, _
                                           RCDetViewItems.RebarBeamCall.ToString, callX0, callY, Me)
                myExts.Add(oexts, "")
                y0 += (2 * callDy)
            Next
        Next
        For i = 1 To myBotProf.Peaks.Count
            If cApp.IsEven(i) Then
                y0 = -callDy
            Else
                y0 = 0
            End If
            pk = myBotProf.Peaks.Item(i)
            exits = pk.BarExts
            For j = 1 To exits.Count
                ext = CType(exits(j), sRebarExtentSingle)
                ext.CallX = callX
                ext.CallDx = callDx
                ext.CallDy = -callDy
                callY = y0 + ext.Origin.Point.Y
                Dim oexts As New cGREntRebarExtentSingle(ext, scaleX, _
                    RCDetViewItems.RebarBeamBot.ToString, _
                                       RCDetViewItems.RebarBeamCall.ToString, callX0, callY, Me)
                myExts.Add(oexts, "")
                y0 -= (2 * callDy)
            Next
        Next
        'dowebbar extents
        For i = 1 To myWebBarExts.Count
            ' Web extents are tagged "Web000|ExtNNN" here, before the snapshot, so cancelling can
            ' find them by position.
            Dim s As String = "Web000|Ext" & Format(i, "00#")
            myWebBarExts.Items(i).ParentTag = s
            Dim wbe As sRebarExtentStirrup = myWebBarExts.Item(i)
            '  will get the data to create gren from rebar extent
            Dim bc As sLineDotCall = wbe.GetCalloutInElevation(0.0!, 0.0!, 0.0!, SurfaceLocations.None)
            Dim w As sLine2D = wbe.CLine.ToLine2D()
            Dim bounds As New sBounds2D(0)
            bc.Lines.UpdateBounds(bounds)
            callY = y0 + wbe.Origin.Point.Y
            Dim exwe As New cGREntRebarStirrups(wbe, bc, Me, scaleX, w, bounds)
            myExts.Add(exwe, "")
            y0 -= (2 * callDy)
        Next
        'Now add the data for reverting edits back again
        '===========================================================
        myExtsForCancel.Clear()
        ' The snapshot holds every top and bottom peak's bar collection and the web bars, each
        ' extent keeping its ParentTag.
        For j = 1 To myTopProf.Peaks.Count
            myExtsForCancel.Add(myTopProf.Peaks(j).BarExts)
        Next
        For j = 1 To myBotProf.Peaks.Count
            myExtsForCancel.Add(myBotProf.Peaks(j).BarExts)
        Next
        ' The web collection goes in last, after all the flexural bars.
        myExtsForCancel.Add(myWebBarExts)
        Return FunctionResponse.OK

    End Function
    '
    'Rebar Extent editing 
    ' Distance and Placement details must be edited first use the tag to update the values
    Public Function UpdateTopBotRebarExtent(ByVal inExt As sRebarExtentSingle, ByVal inTag As String) As FunctionResponse
        ' Writes an edited extent back into the slot named by its tag. Example: "Top002|Ext005"
        ' puts the extent at top peak 2, bar 5. An empty tag, a tag of 10 characters or fewer, or
        ' a "Web" prefix changes nothing. No response value is set.
        Select Case inTag
            Case Is = ""
            Case Else
                Select Case inTag.Length
                    Case Is > 10
                        ' With Option Compare Text, the prefix test is case-insensitive.
                        Dim curID As String = inTag.Substring(0, 3)
                        ' Characters 3 to 5 give the peak number, and characters 10 to 12 the bar
                        ' number, both converted implicitly to Integer.
                        Dim peakId As Integer = inTag.Substring(3, 3)
                        Dim EXTID As Integer = inTag.Substring(10, 3)
                        Select Case curID
                            Case Is = "Top"
                                myTopProf.Peaks.Items(peakId).BarExts.Items(EXTID) = inExt
                            Case Is = "Bot"
                                myBotProf.Peaks.Items(peakId).BarExts.Items(EXTID) = inExt
                            Case Is = "Web"
                        End Select
                End Select
        End Select
    End Function
    '
    Public Function UpdateWebRebarExtent(ByVal inExt As sRebarExtentStirrup, ByVal inTag As String) As FunctionResponse
        ' Writes an edited stirrup extent back by the number in characters 10 to 12 of its tag.
        ' Example: "Web000|Ext005" replaces web extent 5. Empty or short tags are ignored.
        Dim s As String = inTag
        Select Case inTag
            Case Is = ""
            Case Else
                Select Case s.Length
                    Case Is > 10
                        Dim EXTID As Integer = inTag.Substring(10, 3)
                        myWebBarExts.Items(EXTID) = inExt
                End Select
        End Select
    End Function
    ''' <summary>
    ''' The editing entities built by GenerateRebarElevationForEditing are exposed here.
    ''' </summary>
    Public Property RebarExtents() As cGraphicEntities
        Get
            Return myExts
        End Get
        Set(ByVal value As cGraphicEntities)
            myExts = value
        End Set
    End Property
    '
    '==============================================================================================
    'Draw in elevation
    '==============================================================================================
    '
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        ' The editing view must exist, so GenerateRebarElevationForEditing must have run first.
        myEditingView.AssignViewPropsFromViewOpts()
        myEditingView.Draw2D(inPaper, inViewer)
    End Function
    '
    '==============================================================================================
    ' On screen selection
    '==============================================================================================
    '
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim count As Integer
        With myEditingView.View2D
            count = .Areas.Count
            For i As Integer = 1 To count
                Dim idn As String = .Areas(i).IDName
                If idn <> "" Then
                    If idn.Length = 5 Then
                        If idn.Substring(0, 2) = "DR" Then
                            Dim peakNum As Integer = idn.Substring(2, 3)
                            Dim isVisible As Boolean = cApp.GetViewOptionVisible(.Areas(i).DispTag)
                        End If
                    End If
                End If
            Next
        End With
    End Function
    '
    '================================================================================================================
    'For Rebar Editing
    '================================================================================================================
    '
    Public Function UpdateRebarsAfterEditing() As FunctionResponse
        ' Marks are reassigned from the edited bars, and the 3D cage is flagged for rebuild.
        GenerateRebarSchedule()
        myHas3DView = False
        ' Dropping the snapshot makes a later cancel do nothing.
        myExtsForCancel.Clear()
    End Function
    Public Function UpdateRebarsAfterEditingCancelled() As FunctionResponse
        ' Each saved extent is routed by its type: stirrups to the web update and the rest to the
        ' top and bottom update, each by ParentTag.
        If myExtsForCancel.Count > 0 Then
            Dim i As Integer
            For i = 1 To myExtsForCancel.Count
                If TypeOf myExtsForCancel(i) Is sRebarExtentStirrup Then
                    UpdateWebRebarExtent(myExtsForCancel(i), myExtsForCancel(i).ParentTag)
                Else
                    UpdateTopBotRebarExtent(myExtsForCancel(i), myExtsForCancel(i).ParentTag)
                End If
            Next
            ' The snapshot is cleared once restored, so a second cancel changes nothing.
            myExtsForCancel.Clear()
        End If
    End Function
    ''' <summary>
    ''' These accessors let another beam of this type read the profiles and web bars when it
    ''' synchronises with this one.
    ''' </summary>
    Friend Function GetTopAstProf() As sSDAstProfile
        Return myTopProf
    End Function
    Friend Function GetBotAstProf() As sSDAstProfile
        Return myBotProf
    End Function
    Friend Function GetWebRebarExtents() As sRebarExtents
        Return myWebBarExts
    End Function


#End Region
    '
    '========================================================================
    'INPUT PROPERTIES
    '---------------------------------------------------------------------
    '========================================================================
    '
    Protected Overrides Sub WriteLocalObjectsToXML(ByRef inFile As cXMLFile, _
                                                      ByVal inTabs As Integer)
        ' Writes the slab link when there is one, then the design object, the top and bottom
        ' profiles and the web bars. Each is written under the tag ReadLocalObjectsFromXML
        ' matches, and each profile's tag is set just before its write.
        With inFile

            ' write associated slab ID; if it exists
            If Not mySlab Is Nothing Then
                .WriteValueLine("SlabID", mySlab.IDName, inTabs)
            End If

            ' The design object is written under "SDRCBeamCont".
            mySDObj.WriteToXML(inFile, inTabs, "SDRCBeamCont")

            myTopProf.XMLTag = "AstProfileTop"
            myTopProf.WriteToXML(inFile, inTabs)
            myBotProf.XMLTag = "AstProfileBot"
            myBotProf.WriteToXML(inFile, inTabs)
            myWebBarExts.XMLTag = "WebRebarExts"
            myWebBarExts.WriteToXML(inFile, inTabs)

        End With 'caller file
    End Sub
    '
    '========================================================================
    'READ FROM XML
    '---------------------------------------------------------------------
    '========================================================================
    '
    Protected Overrides Sub ReadLocalObjectsFromXML(ByRef inFile As cXMLFile, _
                                ByVal inEndTag As String)
        ' Reads lines until inEndTag, routing each known tag to its object. At the end tag it
        ' takes the material properties and, when the beam is to be detailed, snapshots the bars
        ' as read and rebuilds spans, supports and peaks. It marks bars as not generated, so the
        ' next full-elevation or editing view regenerates them.
        With inFile
            While Not .EOF
                .ReadNextLine()
                Select Case .TagText
                    ' The slab is looked up by ID in the slab sub-model.
                    Case "SlabID"

                        'need to find the slab with that name
                        Try
                            ' A lookup failure of any kind is ignored and leaves the slab unset.
                            Dim slabID As String = .ValString
                            Dim floorM As cDetSubModelSlabs = cAppDet.DetModel.Item(DetModelTypes.Slabs)
                            Dim slabObj As cDetObjSlabRC = floorM.DetObjects.FindByIDName(slabID)
                            If Not slabObj Is Nothing Then
                                mySlab = slabObj
                            End If
                        Catch ex As Exception

                        End Try

                    ' Each tag's reader consumes lines up to its own end tag before this loop
                    ' resumes.
                    Case "SDRCBeamCont"
                        mySDObj.ReadFromXML(inFile, .TagTextEnd)

                    Case "AstProfileTop"
                        myTopProf.ReadFromXML(inFile, .TagTextEnd)
                    Case "AstProfileBot"
                        myBotProf.ReadFromXML(inFile, .TagTextEnd)
                    Case "WebRebarExts"
                        myWebBarExts.ReadFromXML(inFile, .TagTextEnd)
                    Case inEndTag
                        '-----------------------------------------------------------------------------------
                        ' Set my objects material properties (and check)
                        '-----------------------------------------------------------------------------------
                        myMatProps = mySDObj.MatProps
                        '-----------------------------------------------------------------------------------
                        ' Generate Rebar automatically, if flag set with valid design points
                        '-----------------------------------------------------------------------------------
                        If ToBeDetailed() Then
                            ' The peaks and web bars as read are duplicated before the peaks are
                            ' rebuilt below. Rebuilding replaces the Peaks collections, so these
                            ' copies are what edits are carried over from.
                            myOldTopProf = myTopProf
                            myOldTopProf.Peaks = myTopProf.Peaks.Duplicate()
                            myOldBotProf = myTopProf
                            myOldBotProf.Peaks = myBotProf.Peaks.Duplicate()
                            myOldWebBarExts = myWebBarExts.Duplicate()
                            MemberType = MemberTypes.BeamCont
                            myDetPref = cAppDet.PrefMain.Memb.BeamRC
                            ' The cover limit matches the SDBeamObject setter: a quarter of the
                            ' smaller minimum dimension, capped at 1.5 or 3.0.
                            Dim MaxCover As Double = Math.Min(mySDObj.XSDepthRange.Min, mySDObj.XSBotWidthRange.Min) / 4.0!
                            If mySDObj.XSBotWidthRange.Min < 8.0! Then
                                MaxCover = Math.Min(MaxCover, 1.5)
                            Else
                                MaxCover = Math.Min(MaxCover, 3.0)
                            End If
                            myMatProps.CheckAndFix(1.0, MaxCover)

                            ' Spans and supports must be rebuilt before the peaks, as in the
                            ' setter. Default views are not redefined here.
                            DetermineSpansAndSupports()
                            GenerateTopAstPeaks()
                            GenerateBotAstPeaks()

                        End If
                        ' This runs for every beam reaching the end tag, detailed or not.
                        IsRebarGenerated = False
                        Exit While
                End Select
            End While
        End With 'caller file
    End Sub
    '
    '----------------------------------------------------------------------------------
    'Matching flouting end eccntric members by the beam id 
    '----------------------------------------------------------------------------------
    '
    Public Function SynchronizeWithPrevious(ByVal inBeam As cDetObjBeamRC) As FunctionResponse
        ' Copies edits from another beam onto this one's bars. Top and bottom peaks are matched by
        ' index when the other beam has at least as many. Web runs are matched only when both
        ' counts are equal. The schedule is then rebuilt, and any exception returns NotOK.
        Try
            Dim ast1 As sSDAstProfile = inBeam.GetTopAstProf
            SynchronizeRebarExtsWithPrevious(myTopProf, ast1)
            Dim ast2 As sSDAstProfile = inBeam.GetBotAstProf
            SynchronizeRebarExtsWithPrevious(myBotProf, ast2)
            Dim WebB1 As sRebarExtents = inBeam.GetWebRebarExtents
            Dim countWeb1, countWeb2 As Integer
            countWeb1 = WebB1.Count
            countWeb2 = myWebBarExts.Count
            ' Unequal stirrup counts skip the web bars entirely.
            If countWeb1 = countWeb2 Then
                For i As Integer = 1 To countWeb1
                    myWebBarExts(i).SynchoriseWithPrevious(WebB1(i))
                Next
            End If
            'now regenerate meshGlobal
            GenerateRebarSchedule()
            ' Marks were reassigned above, after the bars changed.
            Return FunctionResponse.OK
        Catch ex As System.Exception
            Return FunctionResponse.NotOK
        End Try
    End Function
    ''' <summary>
    ''' Reads saved top and bottom profiles from the file and copies their edits onto this beam's
    ''' peaks. Reading stops after the bottom profile or at end of file. Web bars are not read.
    ''' </summary>
    Public Function SynchronizeWithPrevious(ByVal inFile As cXMLFile) As FunctionResponse
        Dim ast1, ast2 As sSDAstProfile
        Dim command As String
        Try
            With inFile
                While Not .EOF
                    .ReadNextLine()
                    command = .TagText
                    Select Case command
                        Case Is = "AstProfileTop"
                            ast1 = New sSDAstProfile()
                            ast1.ReadFromXML(inFile, .TagTextEnd)
                            SynchronizeRebarExtsWithPrevious(myTopProf, ast1)
                        Case Is = "AstProfileBot"
                            ast2 = New sSDAstProfile()
                            ast2.ReadFromXML(inFile, .TagTextEnd)
                            SynchronizeRebarExtsWithPrevious(myBotProf, ast2)
                            ' The bottom profile is the last one read; lines after it stay unread.
                            Exit While

                    End Select
                End While
            End With
            'now regenerate meshGlobal
            GenerateRebarSchedule()
            Return FunctionResponse.OK
        Catch ex As System.Exception
            ' A read failure is reported to the caller and the schedule is left as it was.
            Return FunctionResponse.NotOK
        End Try
    End Function
    '
    Public Overrides Function ApplyEditedRebarsToCurrent() As FunctionResponse
        ' Carries edits from the snapshots taken at XML read onto the regenerated peaks and web
        ' bars, then reassigns marks before the base class runs its own step.
        SynchronizeRebarExtsWithPrevious(myTopProf, myOldTopProf)
        SynchronizeRebarExtsWithPrevious(myBotProf, myOldBotProf)
        Dim countWeb1, countWeb2 As Integer
        countWeb1 = myOldWebBarExts.Count
        countWeb2 = myWebBarExts.Count
        ' Web runs are synchronised only when the counts match.
        If countWeb1 = countWeb2 Then
            For i As Integer = 1 To countWeb1
                myWebBarExts(i).SynchoriseWithPrevious(myOldWebBarExts(i))
            Next

        End If
        'now regenerate meshGlobal
        GenerateRebarSchedule()
        Return MyBase.ApplyEditedRebarsToCurrent()

    End Function
    '
    Private Function SynchronizeRebarExtsWithPrevious(ByVal inCurrProf As sSDAstProfile, ByVal inPrevProf As sSDAstProfile) As FunctionResponse
        ' Peaks are synchronised pairwise by index, and only when the previous profile has at
        ' least as many peaks. Example: 3 current and 4 previous sync peaks 1 to 3; 4 current and
        ' 3 previous sync none.
        Dim peakIndexCur As Integer = inCurrProf.Peaks.Count
        Dim peakIndexPre As Integer = inPrevProf.Peaks.Count
        If peakIndexPre >= peakIndexCur Then
            For i As Integer = 1 To peakIndexCur
                inCurrProf.Peaks.Item(i).SynchoriseWithPrevious(inPrevProf.Peaks.Item(i))
            Next
        End If
    End Function
    '===============================================================
    'AutoChecks routine
    '===============================================================
    '
    Public Function GetProvidedReinforcement(ByVal inX As Double, ByVal inY As Double) As sBeamProvidedReinf
        ' Reports the provided top and bottom steel and covers at a plan point. The point must lie
        ' on the centreline or at either end.
        Dim pt As New sPoint2D(inX, inY)
        Dim beam As sLine2D = mySDObj.CLine
        Dim beamReinf As New sBeamProvidedReinf

        Dim checkStatus As PointLineChecks = beam.CheckPointStatus(pt)
        Select Case checkStatus
            ' The point's distance from Pt1 becomes the station. Example: a point 120 along the
            ' line reads the profile points at 120.
            Case Is = PointLineChecks.OnPt1, PointLineChecks.OnPt2, PointLineChecks.OnLine
                Dim X As Double = beam.Pt1.DistanceFromPoint(pt)
                ' The profile point at the station supplies the provided values, which reflect the
                ' last UpdateProvidedProfile.
                Dim topPeak As sSDAstPoint = myTopProf.GetAstPointForDist(X)
                Dim botPeak As sSDAstPoint = myBotProf.GetAstPointForDist(X)
                beamReinf.Found = True
                beamReinf.B1 = botPeak.Prov
                beamReinf.T1 = topPeak.Prov
                beamReinf.B1Cover = myMatProps.CoverB
                beamReinf.T1Cover = myMatProps.CoverT

                Return beamReinf
            ' A point off the line returns a new result with Found never set.
            Case Else
                Return beamReinf

        End Select

    End Function

End Class

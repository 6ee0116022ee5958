' Builds and edits a reinforcement plan for a mat region held in myDR, which holds an outline, a
' centre line and lists of top and bottom trapezoid quads. GenerateView draws the slab outline,
' the shrunk outlines of the top strips and the rebar callouts of every quad peak. It then wraps
' the result in myEditingView and makes one editable extent entity per callout. Each callout's
' ParentTag encodes the callout's place, and the tag is parsed into the mySel* fields.
' CallModified and UpdateRebarExtent use those fields to write an edited extent back into that
' place in myDR. Option Compare Text makes the "Top" tag tests case-insensitive.
Option Compare Text

Imports CDBNetSQLClassLibrary
Imports CSIDLLUtils
Imports CDBNetCD
Imports CSSQLFilters
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing


Public Class cDetRegionMat
    Inherits cDetRegionSlab

    ''' <summary>
    ''' The region being detailed; every view and every edit here reads and writes its TopQuads and
    ''' BotQuads.
    ''' </summary>
    Private myDR As sDetailRegionMat
    Private myDetObj As cDetailedObject

    ''' <summary>
    ''' Set only by GenerateView, so Draw2D needs GenerateView to have run first.
    ''' </summary>
    Private myEditingView As cGrView2D

    ''' <summary>
    ''' The mySel* fields hold the quad, peak, extent and callout location last parsed from a tag;
    ''' the CallModified handler writes back to whatever location they hold at that moment.
    ''' </summary>
    Private mySelQuad As sDetailTrapezoid
    Private mySelExt As iRebarExtent
    Private mySelCall As sLineDotCall
    Private mySelQuadTop As Boolean
    Private mySelPeakID As Integer
    Private mySelQuadID As Integer
    Private mySelExtID As Integer
    Private mySelCallID As Integer
    ''' <summary>
    ''' Declared WithEvents so its CallModified event reaches this class; after GenerateView it
    ''' refers to the last extent entity created.
    ''' </summary>
    Private WithEvents myCurrentExt As cGREntRebarExtent

    ''' <summary>
    ''' Leaves myDR and myDetObj unset, so DetailedRegion must be assigned before GenerateView reads
    ''' the region.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal inDR As sDetailRegionMat, ByVal inDetObj As cDetailedObject)
        MyBase.New()
        myDR = inDR
        myDetObj = inDetObj
    End Sub

    Public Property DetailedRegion() As sDetailRegionMat
        Get
            Return myDR
        End Get
        Set(ByVal Value As sDetailRegionMat)
            myDR = Value
        End Set
    End Property

    Public Overrides Function GenerateView() As FunctionResponse
        'this creates the plan view only with the
        'rebar representations;   reg objects added by bese class
        Dim resp As FunctionResponse
        ' Not a set of IDs; it receives the count of callouts in the rebar view.
        Dim xRebarIDs As Integer
        Dim calls As Integer
        Dim s As Double
        Dim cCall1 As sLineDotCall
        Dim Callout1 As String
        Dim rebar1 As sRebarExtentStrip
        Dim zBounds As sBounds3D
        Dim sx As Double
        Dim PlanRotVect As sLine3D
        Dim PlanLoc As sPoint3D
        Dim myLine As sLine2D
        Dim plnView2D As sView2D
        Dim qType As String
        Dim planView As sView2D

        ' All-zero 3D bounds and extBounds starts at zero; extBounds is passed through
        ' UpdateBounds of the strip polylines and areas, then to each extent entity.
        zBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        sx = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleX
        s = sx
        Dim extBounds As sBounds2D
        extBounds = New sBounds2D(0R)
        'this creates the plan view only with the
        'rebar representations;   reg objects added by bese class
        Dim dView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Reinforcement Plan", MemberDetViewTypes.Plan, sx, s, zBounds, myDetObj, PlanRotVect, PlanLoc, "")
        With dView
            .View2D = New sView2D("Strip View")
            ' Adds the slab outline, centre line and top strip outlines, then copies them into the
            ' base view.
            plnView2D = AddRebarRegionsToPlanView(dView)
            plnView2D.Plines.UpdateBounds(extBounds)
            plnView2D.Areas.UpdateBounds(extBounds)
            dView.AddToView2D(plnView2D)  'formalize the existing plan area regions
            '''''''''''''''''''''''''''''''''''''''''''
            '' add rebar reps
            '''''''''''''''''''''''''''''''''''''''''''
            planView = GenerateRebarPlanView(dView, True, True)
            'and creates rebar extent lines and call outs
            planView.ScaleX = dView.ScaleX
            ' The rebar view takes both scale factors from the base view, refreshes its entity
            ' list, and is then scaled by their reciprocals.
            planView.ScaleY = dView.ScaleY
            planView.UpdateEntitiesList()
            planView.Scale(1 / planView.ScaleX, 1 / planView.ScaleY)
            dView.FinalizeView2D()
        End With
        ' A new editing view is built on each call, sharing dView's View2D, and its bounds become
        ' ProjectedBounds.
        myEditingView = New cGrView2D
        myEditingView.View2D = dView.View2D
        myEditingView.View2D.AssignDrawPropertiesFromViewOpts()
        myEditingView.View2D.AssignTextPropertiesFromViewOpts()
        myEditingView.IsCurrent = True
        ProjectedBounds = myEditingView.View2D.Bounds
        ' The extent entities are rebuilt from scratch, so a regenerate after an edit replaces all
        ' of them.
        myExts.Clear()
        xRebarIDs = planView.RebarCalls.Count
        For calls = 1 To xRebarIDs
            cCall1 = planView.RebarCalls.Item(calls)
            Callout1 = cCall1.ParentTag
            ' Tag layout read here: chars 0-2 are "Top" or another side marker, 3-5 quad index,
            ' 10-12 peak index, 17-19 extent index, 21-23 callout index. For example "002" at
            ' position 3 selects TopQuads item 2 when the tag starts with "Top".
            If (Callout1 <> "" AndAlso Callout1.Length > 21) Then
                mySelQuadID = CInt(Callout1.Substring(3, 3))
                mySelPeakID = CInt(Callout1.Substring(10, 3))
                mySelExtID = CInt(Callout1.Substring(17, 3))
                mySelCallID = CInt(Callout1.Substring(21, 3))
                qType = Callout1.Substring(0, 3)
                ' Any prefix other than "Top" sends the lookup to BotQuads.
                If qType = "Top" Then
                    mySelQuadTop = True
                    With myDR.TopQuads.Item(mySelQuadID).AstProf.Peaks.Item(mySelPeakID)
                        mySelExt = .BarExts.Item(mySelExtID)
                    End With
                    myLine = myDR.TopQuads.Item(mySelQuadID).CLine
                Else
                    mySelQuadTop = False
                    With myDR.BotQuads.Item(mySelQuadID).AstProf.Peaks.Item(mySelPeakID)
                        mySelExt = .BarExts.Item(mySelExtID)
                    End With
                    myLine = myDR.BotQuads.Item(mySelQuadID).CLine
                End If
                mySelCall = cCall1
                mySelQuad.IDName = "A"
                rebar1 = CType(mySelExt, sRebarExtentStrip)
                ' Each entity gets the extent cast to a strip extent, its callout, this region,
                ' the plan X scale, the quad's centre line and the shared bounds.
                myCurrentExt = New cGREntRebarExtent(rebar1, mySelCall, Me, planView.ScaleX, myLine, extBounds)
                myCurrentExt.Tag = Callout1
                myExts.Add(myCurrentExt, "")
            End If
        Next calls
        Return resp
    End Function

    ''' <summary>
    ''' The inView argument is not read; all geometry comes from myDR.
    ''' </summary>
    Private Function AddRebarRegionsToPlanView(ByVal inView As cDetBaseView) As sView2D
        'just adds the plan view region to the view
        'def sx,sy = sngPrefStripDefScales
        Dim s As Integer
        Dim N As Integer
        Dim res As Double
        Dim myPLine2D As sLine2D
        Dim olPLine As sPolygon2D
        Dim myQuad As sPolygon2D
        Dim myDTrap As sDetailTrapezoid
        Dim myView As sView2D
        myView = New sView2D("Test")
        ' The outline is duplicated before it is closed and tagged, so myDR.OLine itself is not
        ' changed here.
        olPLine = myDR.OLine.Duplicate
        res = myDR.CLOrginal.AngleDeg
        olPLine.ClosePolygon()
        olPLine.DispTag = RCDetViewItems.SlabOL.ToString
        myView.Areas.Add(olPLine)

        ' The centre line is added as it is, without a duplicate, and its DispTag is set.
        myPLine2D = myDR.CLine
        myPLine2D.DispTag = RCDetViewItems.GridLine.ToString
        myView.Lines.Add(myPLine2D)


        'are plan rebar strip location is relative to the top whick is also located in
        'plan at the slabOL
        N = myDR.TopQuads.Count
        ' Only top quads get strip outlines; each is duplicated, closed and expanded by -6 before
        ' it is tagged as a rebar strip outline.
        For s = 1 To N  'give extra expansion to be safe
            myDTrap = myDR.TopQuads.Item(s)
            myQuad = myDTrap.Quad
            olPLine = myQuad.Duplicate
            olPLine.ClosePolygon()
            olPLine.Expand(-6)
            olPLine.DispTag = RCDetViewItems.RebarStripOL.ToString
            myView.Areas.Add(olPLine)
        Next s
        Return myView
    End Function

    ''' <summary>
    ''' Returns myDR.TopProf whether inIsTop is True or False.
    ''' </summary>
    Public Overrides Function GetAstProfileData(ByVal inIsTop As Boolean) As sSDAstProfile
        'used in creating DXF info and elevv views
        Return myDR.TopProf
    End Function


    ''' <summary>
    ''' Same steps as AddRebarRegionsToPlanView but without adding the centre line.
    ''' </summary>
    Private Function AddRebearRegionsToPlanView(ByVal inView As cDetBaseView) As sView2D
        'just adds the plan view region to the view
        Dim s As Integer, N As Integer
        Dim res As Double
        Dim myQuad As sPolygon2D
        Dim olPLine As sPolygon2D
        Dim myDTrap As sDetailTrapezoid
        Dim myView As sView2D
        myView = New sView2D("Test")
        olPLine = myDR.OLine.Duplicate
        res = myDR.CLOrginal.AngleDeg
        olPLine.ClosePolygon()
        olPLine.DispTag = RCDetViewItems.SlabOL.ToString
        myView.Areas.Add(olPLine)
        'bar location is relative to the top whick is also located in
        'plan at the slabOL
        N = myDR.TopQuads.Count
        For s = 1 To N  'give extra expansion to be safe
            myDTrap = myDR.TopQuads.Item(s)
            myQuad = myDTrap.Quad
            olPLine = myQuad.Duplicate
            olPLine.ClosePolygon()
            olPLine.Expand(-6)
            olPLine.DispTag = RCDetViewItems.RebarStripOL.ToString
            myView.Areas.Add(olPLine)
        Next s
        Return myView
    End Function
    ''' <summary>
    ''' Walks every peak of every quad on the requested sides and adds each peak's plan callouts to
    ''' one new view's RebarCalls.
    ''' </summary>
    Private Function GenerateRebarPlanView(ByVal inView As cDetBaseView, ByVal inAddTopBars As Boolean, ByVal inAddBotBars As Boolean) As sView2D
        'used for new views initial adding of bars
        ' for bars added by a mod, just modify the excisting view directly without this proc

        Dim locs As Integer
        Dim calls As Integer
        Dim NLocs As Integer
        Dim myView As sView2D
        Dim myCalls As sLineDotCalls
        Dim tDR As sDetailRegionMat
        Dim tPeak As sSDAstPeak
        myView = New sView2D("Test")
        ' The top quad count is read before the flag test and read again inside it.
        tDR = myDR
        NLocs = tDR.TopQuads.Count
        If inAddTopBars Then
            NLocs = tDR.TopQuads.Count
            For locs = 1 To NLocs
                'tQuad, Top true
                For j As Integer = 1 To tDR.TopQuads.Item(locs).AstProf.Peaks.Count
                    tPeak = tDR.TopQuads.Item(locs).AstProf.Peaks.Item(j)
                    ' Top bars ask GetCalloutsInPlan with 1 in the fourth argument and the quad's
                    ' layer; bottom bars pass 3.
                    myCalls = tPeak.BarExts.GetCalloutsInPlan(-1, -1, -1, 1, tDR.TopQuads.Item(locs).LayerID)
                    For calls = 1 To myCalls.Count
                        ' Bar lines get a side-specific tag, while every callout label shares
                        ' RebarSlabPlanCall whichever side it is on.
                        myCalls.Items(calls).Lines.AssignDispTag(RCDetViewItems.RebarSlabPlanTop.ToString)
                        myCalls.Items(calls).CallOut.DispTag = RCDetViewItems.RebarSlabPlanCall.ToString
                    Next calls
                    myView.RebarCalls.Add(myCalls)
                Next j
            Next locs
        End If
        If inAddBotBars Then
            'do the bottom callouts
            NLocs = tDR.BotQuads.Count
            For locs = 1 To NLocs
                'tQuad, Top true etc...
                For j As Integer = 1 To tDR.BotQuads.Item(locs).AstProf.Peaks.Count
                    tPeak = tDR.BotQuads.Item(locs).AstProf.Peaks.Item(j)
                    myCalls = tPeak.BarExts.GetCalloutsInPlan(-1, -1, -1, 3, tDR.BotQuads.Item(locs).LayerID)
                    For calls = 1 To myCalls.Count
                        myCalls.Items(calls).Lines.AssignDispTag(RCDetViewItems.RebarSlabPlanBot.ToString)
                        myCalls.Items(calls).CallOut.DispTag = RCDetViewItems.RebarSlabPlanCall.ToString
                    Next calls
                    myView.RebarCalls.Add(myCalls)
                Next j
                ' adds the bottom rebar rep, etc to plan views
            Next locs
        End If
        Return myView
    End Function

    ''' <summary>
    ''' The editing view is drawn first so the current extent appears on top; an exception while
    ''' drawing the extent is caught and ignored, but one from myEditingView is not.
    ''' </summary>
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        myEditingView.Draw2D(inPaper, inViewer)
        Try
            If Not myCurrentExt Is Nothing Then myCurrentExt.Draw2D(inPaper, inViewer)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Always reports that nothing was hit.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Mouse moves reach the extent only while it is selected.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If Not myCurrentExt Is Nothing AndAlso myCurrentExt.Selected Then
            myCurrentExt.OnMouseMove(inArgs, inDrawMode)
        End If
    End Sub

    ''' <summary>
    ''' Stores the edited extent in the slot named by the mySel* fields, then calls GenerateView,
    ''' which rebuilds myExts and reassigns myCurrentExt.
    ''' </summary>
    Private Sub myCurrentExt_CallModified(ByVal sender As cGREntRebarExtent, ByVal outExt As sRebarExtentStrip) Handles myCurrentExt.CallModified
        If mySelQuadTop Then
            myDR.TopQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = CType(outExt, iRebarExtent)
        Else
            myDR.BotQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = CType(outExt, iRebarExtent)
        End If
        GenerateView()
    End Sub

    ''' <summary>
    ''' Parses the tag with the same layout GenerateView uses. A tag that is empty or 21 characters
    ''' or shorter changes nothing.
    ''' </summary>
    Public Overrides Function UpdateRebarExtent(ByVal inExt As sRebarExtentStrip, ByVal inTag As String) As FunctionResponse
        'used to update the rebar extent in the event it gets modified
        'and so the plan view and other connected views (use observer ?) and the
        'reaction values in cDetailedObject can be resolved at the higher level
        If inTag <> "" AndAlso inTag.Length > 21 Then
            ' With Option Compare Text, "TOP" or "top" also selects the top side.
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
                myDR.TopQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = CType(inExt, iRebarExtent)
                ' After the write-back, only the affected quad regenerates its bars as lines; the
                ' plan view is not regenerated here.
                myDR.TopQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
            Else
                myDR.BotQuads.Items(mySelQuadID).AstProf.Peaks.Items(mySelPeakID).BarExts.Items(mySelExtID) = CType(inExt, iRebarExtent)
                myDR.BotQuads.Items(mySelQuadID).GenerateAllBarsAsLines()
            End If
        End If
    End Function

End Class

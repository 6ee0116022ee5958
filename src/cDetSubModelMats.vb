' Defines and builds the mat sub-model's drawing views. DefineDefaultViews registers a layout plan
' plus rebar table, rebar schedule and bill-of-quantities views, and GenerateNewView later
' switches on each view's type. The plan comes from the first mat object's own plan without bars,
' with every footing of the Footings sub-model drawn on top, so it reads objects from another
' sub-model. The tabular views come from myRebarSched.
Option Compare Text

Imports SelteVo.ZENLELIXLicense
Imports ZENLELIXUtilsLibrary

Public Class cDetSubModelMats
    Inherits cDetailedSubModel

    ''' <summary>
    ''' The XML tag is built from the enum name, giving "DetSubModelMats".
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MemberType = MemberTypes.SubModel
        XMLTag = "DetSubModel" & DetModelTypes.Mats.ToString
    End Sub
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New(inCap, inType)

    End Sub

    ''' <summary>
    ''' The plan uses the slab framing scale on both axes; the other three views use unit scale,
    ''' zero bounds and the labels "Rebar Table", "Rebar Schedule" and "BOQ".
    ''' </summary>
    Public Overrides Sub DefineDefaultViews()

        Dim scaleX, scaleY As Double
        scaleX = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleFraming
        scaleY = scaleX
        Dim defCutLine As New sLine3D
        Dim defLabelLoc As New sPoint3D

        Dim storys As sEDStorys = cAppDet.DetModel.Storys
        Dim nStorys As Integer = storys.Count

        Dim newView As cDetBaseView
        newView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Mat Layout Plan ", MemberDetViewTypes.Framing, scaleX, scaleY, Me)
        newView.DetModelType = ModelType

        myBaseViews.Add(newView, "")

        Dim blankBnds As New sBounds3D(0, 0, 0, 0, 0, 0)
        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Mat Rebar Table", _
                                 MemberDetViewTypes.RebarTable, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "Rebar Table")

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Mat Rebar Schedule", _
                                 MemberDetViewTypes.RebarSchedule, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "Rebar Schedule")

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Mat Bill of Quantities", _
                                 MemberDetViewTypes.BOQ, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "BOQ")

        ' Binding to this sub-model and the defined flag come only after all four views are added.
        myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
    End Sub

    ''' <summary>
    ''' A type not listed leaves inView unchanged and returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.RebarTable
                GenerateRebarTableView(inView)
            Case MemberDetViewTypes.RebarSchedule
                GenerateRebarScheduleView(inView)
            Case MemberDetViewTypes.BOQ
                GenerateBOQView(inView)

        End Select

        Return FunctionResponse.NotOK
    End Function
    ''' <summary>
    ''' Builds a plan without bars from the first mat object, then overlays each footing's outlines
    ''' and name. With no object in DetObjects the view is empty and NotOK returned.
    ''' </summary>
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim scaleX, scaleY As Double
        scaleX = inView.ScaleX
        scaleY = inView.ScaleY

        Dim rebarView As cDetObjMatRC
        Dim dsm As cDetailedSubModel
        Dim planView As sView2D
        Dim matPlanView As cDetBaseView
        Dim baseBnds As New sBounds3D
        Dim cl As New sLine3D
        'lets generate a plan view with no rebars

        matPlanView = New cDetBaseView("ID", "Layout Plan", MemberDetViewTypes.PlanNoBars, scaleX, scaleY, baseBnds, Me, cl, New sPoint3D, "")

        ' With no mat object, inView gets an empty view named "Test" and NotOK is returned.
        If DetObjects.Count = 0 Then
            inView.View2D = New sView2D("Test")
            Return FunctionResponse.NotOK
        End If
        ' Only the first mat object is drawn, so any later ones do not appear on this plan.
        rebarView = CType(DetObjects.Item(0), cDetObjMatRC)
        rebarView.GenerateNewView(matPlanView)

        planView = matPlanView.View2D

        ' Footing outlines are added only when the Footings sub-model exists and has objects;
        ' otherwise the plan is the bare mat plan.
        dsm = cAppDet.DetModel.SubModel(DetModelTypes.Footings)
        If dsm IsNot Nothing AndAlso dsm.DetObjects.Count > 0 Then

            Dim nFootings As Integer = dsm.DetObjects.Count
            Dim showFootingID As Boolean = False

            Dim detFooting As cDetObjFootingRC
            Dim sd As sSDSlabObject
            Dim sls As sSDSlabOutlines
            Dim panelInfo As String
            Dim namePt As sPoint2D
            Dim nameTb As sTextBox
            Dim srx, sry As Double
            For i As Integer = 0 To nFootings - 1
                detFooting = CType(dsm.DetObjects.Item(i), cDetObjFootingRC)
                sd = detFooting.SDSlabObject
                sls = sd.Slabs
                ' The bounds start from sBounds2D(0) and grow over every outline of the footing,
                ' so the name is placed against all of its outlines together.
                Dim sol As sBounds2D = New sBounds2D(0)
                For j As Integer = 1 To sls.Count
                    Dim sl As sSDSlabOutline = sls.Item(j)
                    Dim mp As sPolygon2D = sl.MidPlane
                    mp.DisplayTag = RCDetViewItems.FootingOL.ToString
                    mp.UpdateBounds(sol)
                    planView.Areas.Add(mp)
                Next
                panelInfo = detFooting.Caption
                If showFootingID Then
                    panelInfo &= "(" & detFooting.SequenceID & ")"
                End If
                ' The name sits 12 units in from the lower-left corner of those bounds, e.g. a
                ' minimum of (100, 50) puts it at (112, 62).
                namePt = New sPoint2D()
                srx = sol.MinX + 12
                sry = sol.MinY + 12
                namePt.Move(srx, sry)
                nameTb = New sTextBox(panelInfo, namePt, 0)
                nameTb.DisplayTag = RCDetViewItems.FootingNo.ToString
                planView.Annotations.Add(nameTb)
            Next
        End If
        inView.View2D = planView


        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' These three helpers each replace inView.View2D with a drawing from myRebarSched titled by
    ''' the view caption: the rebar table, the rebar schedule and the bill of quantities.
    ''' </summary>
    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarTableView(inView.Caption)
    End Function
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)
    End Function
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)

    End Function
End Class

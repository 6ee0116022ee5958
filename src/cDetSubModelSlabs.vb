' Builds the detailing sub-model for slabs. Unlike the beam and column sub-models, it defines a
' single framing plan for all slabs rather than one per story, plus a rebar table, a rebar
' schedule and a bill of quantities. Its framing generator has each slab draw into a temporary
' plan view and merges those drawings into the target view. The rebar views come from the shared
' schedule myRebarSched. After rebar editing, the schedule is cleared and each detailed slab
' updates itself; a cancel is only forwarded to the slabs.
Option Compare Text
Option Explicit On 
Option Strict On
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports EngDevTools
Imports ZENLELIXDetDevTools

Public Class cDetSubModelSlabs
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        ' Yields the tag "DetSubModelSlabs"; the two-argument constructor leaves XMLTag to the
        ' base class.
        Me.XMLTag = "DetSubModel" & DetModelTypes.Slabs.ToString
    End Sub
    '************************************************************
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        'inCap is the default caption of the model 
        'inType is the type of model
        MyBase.New(inCap, inType)
    End Sub
    '************************************************************
    Public Overrides Sub DefineDefaultViews()
        Dim NoOfStorys As Integer
        Dim vScale As Double
        Dim hScale As Double
        Dim lAlignSectionLine As New sLine3D
        Dim AlignSectionLinePt As New sPoint3D
        Dim mStorys As sEDStorys
        Dim newBView As cDetBaseView
        Dim VewBounds As sBounds3D
        Dim tmpView As cDetBaseView
        '
        vScale = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleFraming
        hScale = vScale
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        ' A single framing plan is created with no story Tag, because GenerateFramingView draws
        ' every slab whatever its story.
        tmpView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Framing Plan ", MemberDetViewTypes.Framing, vScale, hScale, Me)
        tmpView.DetModelType = Me.ModelType
        Me.myBaseViews.Add(tmpView, "")
        ' The three tabular views share all-zero bounds and a 1:1 scale.
        VewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Rebar Table", _
                            MemberDetViewTypes.RebarTable, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Table")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Rebar Schedule", _
                            MemberDetViewTypes.RebarSchedule, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Schedule")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Bill of Quantities", _
                            MemberDetViewTypes.BOQ, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "BOQ")
        ' Links every added view, including the framing plan, back to this sub-model.
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    ''' <summary>
    ''' Framing returns its generator's result. The rebar types are filled by their helpers and then
    ''' reach the Return after the Select. Any other type returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.RebarTable
                Call GenerateRebarTableView(inView)
            Case MemberDetViewTypes.RebarSchedule
                Call GenerateRebarScheduleView(inView)
            Case MemberDetViewTypes.BOQ
                Call GenerateBOQView(inView)
            Case Else
                Return FunctionResponse.NotOK
        End Select
        Return FunctionResponse.NotOK
    End Function
    ''' <summary>
    ''' Merges the drawings of all slabs into the target view. With no slabs the view's drawing is
    ''' left as it was and OK is still returned.
    ''' </summary>
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim vScale As Double
        Dim hScale As Double
        Dim tmpView As cDetBaseView
        Dim alignSectionLine As New sLine3D
        Dim alignSectionPt As New sPoint3D
        Dim BoundOffset As New sBounds3D
        Dim slabObj As cDetObjectSlab
        '
        vScale = inView.ScaleX
        hScale = inView.ScaleY
        ' The temporary view has type PlanNoBars and is never added to myBaseViews; it only
        ' carries each slab's drawing into the merge.
        tmpView = New cDetBaseView("ID", "Slab Framing Plan", MemberDetViewTypes.PlanNoBars, vScale, hScale, BoundOffset, Me, alignSectionLine, alignSectionPt, "")
        '
        For I As Integer = 0 To Me.DetObjects.Count - 1
            ' Every object must be a cDetObjectSlab, or DirectCast throws.
            slabObj = DirectCast(Me.DetObjects.Item(I), cDetObjectSlab)
            '
            slabObj.GenerateNewView(tmpView)
            ' The first slab's drawing replaces the view's content and each later one is appended.
            ' With three slabs, slab 0 sets the drawing and slabs 1 and 2 are added to it.
            If I = 0 Then
                inView.View2D = tmpView.View2D
            Else
                ' The drawing is read out, extended and assigned back through the View2D property.
                Dim lView2D As sView2D = inView.View2D
                lView2D.Add(tmpView.View2D)
                inView.View2D = lView2D
            End If
            '
        Next I
        '
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Marks every sub-model view and every detailed slab's views as modified. The shared schedule
    ''' is cleared before each detailed slab updates its rebars. Slabs that are not detailed are
    ''' skipped.
    ''' </summary>
    Public Overrides Function UpdateRebarsAfterEditing() As FunctionResponse
        Dim tmpViews As cDetBaseViews
        '
        tmpViews = Me.BaseViews
        For I As Integer = 0 To tmpViews.Count - 1
            tmpViews.Item(I).IsModified = True
        Next
        Me.myRebarSched.Clear()
        For I As Integer = 0 To Me.DetObjects.Count - 1
            If Me.DetObjects.Item(I).IsDetailed Then
                Dim objsbviews As cDetBaseViews = Me.DetObjects.Item(I).BaseViews
                Dim SlabObject As cDetObjectSlab
                For j As Integer = 0 To objsbviews.Count - 1
                    objsbviews.Item(j).IsModified = True
                Next
                SlabObject = DirectCast(Me.DetObjects.Item(I), cDetObjectSlab)
                SlabObject.UpdateRebarsAfterEditing()
            End If
        Next
    End Function
    ''' <summary>
    ''' Forwards the cancel only to detailed slabs; views are not marked modified and the schedule
    ''' is not cleared.
    ''' </summary>
    Public Overrides Function UpdateRebarsAfterEditingCancelled() As FunctionResponse
        Dim SlabObject As cDetObjectSlab
        '
        For I As Integer = 0 To Me.DetObjects.Count - 1
            If Me.DetObjects.Item(I).IsDetailed Then
                SlabObject = DirectCast(Me.DetObjects.Item(I), cDetObjectSlab)
                SlabObject.UpdateRebarsAfterEditingCancelled()
            End If
        Next
    End Function
    ''' <summary>
    ''' Replaces the view's drawing with the rebar table from the shared schedule, titled with the
    ''' view caption.
    ''' </summary>
    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.RebarTableView(inView.Caption)
        '
    End Function
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)
        '
    End Function
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)
        '
    End Function
End Class

' Builds the detailing sub-model for reinforced-concrete column stacks. DefineDefaultViews adds a
' column layout view for each story just above the lowest story of some stack. It then adds four
' fixed views: a rebar table, a rebar schedule, a bill of quantities and a column section table.
' GenerateNewView sends layout views to the inherited column framing generator and the section
' table to GenerateColumnSectionTable. The rebar views are filled from the shared schedule
' myRebarSched.
Option Compare Text
Option Explicit On 
Option Strict On
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports ZENLELIXDetDevTools
Imports EngDevTools

Partial Public Class cDetSubModelColumnsRC
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        Me.XMLTag = "DetSubModel" & DetModelTypes.ColumnsRC.ToString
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
        Dim NoOfObjs As Integer
        Dim vScale As Double
        Dim hScale As Double
        Dim lAlignSectionLine As New sLine3D
        Dim AlignSectionLinePt As New sPoint3D
        Dim mStorys As sEDStorys
        Dim newBView As cDetBaseView
        Dim VewBounds As sBounds3D
        '
        vScale = cAppDet.PrefMain.Memb.ColumnRC.DefScales.ScaleFraming
        hScale = vScale
        '
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        NoOfObjs = myObjs.Count
        ' Stories run from the top down, so layout views are added in descending story order.
        For I As Integer = NoOfStorys To 1 Step -1
            Dim StoryHasColumn As Boolean = False
            For J As Integer = 0 To NoOfObjs - 1
                Dim tmpColumn As cDetObjColumnStackRC
                Dim tmpSDColumn As sEDColumnStack
                ' Every object must be a cDetObjColumnStackRC, or DirectCast throws.
                tmpColumn = DirectCast(myObjs.Item(J), cDetObjColumnStackRC)
                tmpSDColumn = tmpColumn.SDColumnObject()
                ' A story is chosen when a stack's LowestStoryID + 1 equals its index; for
                ' example, LowestStoryID 0 marks story 1.
                If I = tmpSDColumn.LowestStoryID + 1 Then
                    StoryHasColumn = True
                    Exit For
                End If
            Next
            If StoryHasColumn Then
                Dim StoryElevation As String = mStorys.Item(I).GetElevationLabel(True)
                Dim viewCaption As String = "Column Layout - " & mStorys.Item(I).IDName & StoryElevation
                Dim ColumnLayoutView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), viewCaption, MemberDetViewTypes.Framing, vScale, hScale, Me)
                ColumnLayoutView.DetModelType = Me.ModelType
                ' The Tag stores the tested story index as text for the framing generator.
                ColumnLayoutView.Tag = I.ToString
                Me.myBaseViews.Add(ColumnLayoutView, "")
            End If
            '
        Next
        ' The four fixed views share all-zero bounds and a 1:1 scale, because they are tables, not
        ' scaled drawings.
        VewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Columns Rebar Table", _
                            MemberDetViewTypes.RebarTable, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Table")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Columns Rebar Schedule", _
                            MemberDetViewTypes.RebarSchedule, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Schedule")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Columns Bill of Quantities", _
                            MemberDetViewTypes.BOQ, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "BOQ")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Column Section Table", _
                            MemberDetViewTypes.Table, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Section Table")
        ' Only the section table gets DetModelType set here; the three views before it keep
        ' whatever AddNewBaseView assigned.
        newBView.DetModelType = Me.ModelType
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    ''' <summary>
    ''' Framing and Table return their generator's result. For the three rebar types the helper
    ''' fills the view's drawing and control then reaches the Return after the Select.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.Table
                Return Me.GenerateColumnSectionTable(inView)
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
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Return Me.GenerateColumnFramingView(inView)
    End Function
    ''' <summary>
    ''' Adds unrotated text at (X1, Y1) with the given display tag; the overload below takes a point
    ''' and an angle instead.
    ''' </summary>
    Private Sub AddTextToTexts(ByRef inTexts As sAnnotations2D, ByVal inCap As String, ByVal X1 As Double, ByVal Y1 As Double, ByVal inTag As String)
        Dim tempSDv2d As New sTextBox(inCap, New sPoint2D(X1, Y1), 0)
        tempSDv2d.DisplayTag = inTag
        inTexts.Add(tempSDv2d)
    End Sub
    Private Sub AddTextToTexts(ByRef inTexts As sAnnotations2D, ByVal inCap As String, ByVal inPt As sPoint2D, ByVal inAng As Double, ByVal inTag As String)
        Dim tempSDv2d As New sTextBox(inCap, inPt, inAng)
        tempSDv2d.DisplayTag = inTag
        inTexts.Add(tempSDv2d)
    End Sub
    '
    Private Function GenerateRebarTableView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.RebarTableView(inView.Caption)
        '
    End Function

    ''' <summary>
    ''' Replaces the view's drawing with the rebar schedule from the shared schedule, titled with
    ''' the view caption.
    ''' </summary>
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)
        '
    End Function

    ''' <summary>
    ''' Replaces the view's drawing with the bill of quantities built from the shared schedule.
    ''' </summary>
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)
        '
    End Function

    '
End Class

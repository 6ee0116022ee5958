' Builds the detailing sub-model for reinforced-concrete wall groups. DefineDefaultViews finds the
' lowest story of each master wall group and adds a layout view for each such story, visiting
' stories from the top down. Each view is captioned from the story above, but its Tag keeps the
' lowest story index. GenerateFramingView reads that Tag back and draws every wall group on that
' story with a caption label and the model's plan grids. It also routes rebar table, schedule and
' bill-of-quantities views to the shared schedule myRebarSched.
Option Compare Text
Option Explicit On 
Option Strict On
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports EngDevTools
Imports ZENLELIXDetDevTools

Public Class cDetSubModelWallGroups
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        Me.XMLTag = "DetSubModel" & DetModelTypes.WallGroup.ToString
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
        vScale = cAppDet.PrefMain.Memb.WallGroup.DefScales.ScaleFraming
        hScale = vScale
        '
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        NoOfObjs = myObjs.Count
        ' Stories run from the top down. Only master wall groups decide which stories get a layout
        ' view, and the inner loop stops at the first match.
        For I As Integer = NoOfStorys To 1 Step -1
            Dim StoryHasWall As Boolean = False
            For J As Integer = 0 To NoOfObjs - 1
                Dim tmpWallGrpObj As cDetObjWallGroupRC
                Dim wgLowestStoryID As Integer
                ' Every object must be a cDetObjWallGroupRC, or DirectCast throws.
                tmpWallGrpObj = DirectCast(myObjs.Item(J), cDetObjWallGroupRC)
                If tmpWallGrpObj.IsMaster Then
                    wgLowestStoryID = cAppDet.DetModel.GetLowestStoryID(DetModelTypes.WallGroup, tmpWallGrpObj.SequenceID)
                    If I = wgLowestStoryID Then
                        StoryHasWall = True
                        Exit For
                    End If
                End If
            Next
            If StoryHasWall Then
                ' The caption uses the story above the lowest one, except at the top story, while
                ' the Tag keeps I. Example: with 5 stories and a lowest story of 2, the caption is
                ' taken from story 3 and the Tag is "2"; a lowest story of 5 uses story 5 for
                ' both.
                Dim I1 As Integer = I
                If I < NoOfStorys Then
                    I1 = I + 1
                End If
                Dim StoryElevation As String = mStorys.Item(I1).GetElevationLabel(True)
                Dim viewCaption As String = "Wall Group Layout - " & mStorys.Item(I1).IDName & StoryElevation

                Dim WallLayoutView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), viewCaption, MemberDetViewTypes.Framing, vScale, hScale, Me)
                WallLayoutView.DetModelType = Me.ModelType
                WallLayoutView.Tag = I.ToString
                Me.myBaseViews.Add(WallLayoutView, "")
            End If
            '
        Next
        ' The three tabular views share all-zero bounds and a 1:1 scale.
        VewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Wall Group Rebar Table", _
                            MemberDetViewTypes.RebarTable, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Table")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Wall Group Rebar Schedule", _
                            MemberDetViewTypes.RebarSchedule, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Schedule")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                    "Wall Group Bill of Quantities", _
                    MemberDetViewTypes.BOQ, _
                    1.0, 1.0, _
                    VewBounds, _
                    lAlignSectionLine, AlignSectionLinePt, "BOQ")
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    ''' <summary>
    ''' Unlike the slab and column versions, each rebar case returns OK once its helper has run; any
    ''' type not listed here returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.RebarTable
                Call GenerateRebarTableView(inView)
                Return FunctionResponse.OK
            Case MemberDetViewTypes.RebarSchedule
                Call GenerateRebarScheduleView(inView)
                Return FunctionResponse.OK
            Case MemberDetViewTypes.BOQ
                Call GenerateBOQView(inView)
                Return FunctionResponse.OK
            Case Else
                Return FunctionResponse.NotOK
        End Select
        Return FunctionResponse.NotOK
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Dim sView As New sView2D("Test")
        Dim NoOfObjects As Integer
        Dim StoryID As Integer
        Dim NoInView As Integer
        Dim scaleFactor As Double
        '
        NoOfObjects = Me.DetObjects.Count
        ' The Tag must hold the integer text written by DefineDefaultViews; any other text makes
        ' CInt throw.
        StoryID = CInt(inView.Tag)
        scaleFactor = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits
        '
        For I As Integer = 1 To NoOfObjects
            Dim wgObj As cDetObjWallGroupRC
            Dim wgSDObject As sEDWallGroup
            Dim wgView As sView2D
            wgObj = DirectCast(Me.DetObjects.Item(I - 1), cDetObjWallGroupRC)
            Dim LblPt As sPoint2D
            Dim LblTag As sTextBox
            ' Any wall group whose StoryID matches the Tag is drawn, whether master or not.
            If wgObj.StoryID = StoryID Then
                NoInView += 1
                wgSDObject = wgObj.SDWallObject
                wgView = wgSDObject.GeneratePlanView
                ' The label is centred under the plan at mid X, 12 model units below the plan's
                ' minimum Y.
                LblPt = New sPoint2D(wgView.Bounds.MidX, wgView.Bounds.MinY - 12)
                LblTag = New sTextBox(wgObj.Caption, LblPt, 0)
                LblTag.DisplayTag = RCDetViewItems.WallNo.ToString
                sView.Annotations.Add(LblTag)
                sView.Add(wgView)
            End If
        Next
        '
        sView.GridSystems = cAppDet.DetModel.GetPlanGridSystems()
        For I As Integer = 1 To sView.GridSystems.Count()
            sView.GridSystems.GridSys(I).SetScaleFactor(inView.ScaleX)
        Next
        ' The view's caption text and its display tag are copied onto the generated drawing before
        ' it replaces the view's content.
        sView.Caption.MainText = inView.Caption
        sView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = sView
        Return FunctionResponse.OK
        '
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

    ''' <summary>
    ''' Replaces the view's drawing with the rebar schedule from the shared schedule.
    ''' </summary>
    Private Function GenerateRebarScheduleView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.RebarScheduleView(inView.Caption)
        '
    End Function

    ''' <summary>
    ''' Replaces the view's drawing with the bill of quantities from the shared schedule.
    ''' </summary>
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)
    End Function
    '
    '
End Class

' Builds the detailing sub-model for hot-rolled steel column stacks. DefineDefaultViews adds a
' column layout view for each story just above the lowest story of some column stack. Both this
' sub-model's stacks and those of the reinforced-concrete column sub-model are counted, so a story
' gets a view if either kind starts below it. A single column elevation table view follows the
' layout views. GenerateNewView sends layout views to the inherited column framing generator and
' the table view to GenerateElevationTable, and the AddTextToTexts helpers add tagged text boxes
' to an annotation list.
Option Compare Text
Option Explicit On 
Option Strict On
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports ZENLELIXDetDevTools
Imports EngDevTools


Partial Public Class cDetSubModelColumnsHRS
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        Me.XMLTag = "DetSubModel" & DetModelTypes.ColumnsHRS.ToString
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
        Dim noOfColumnRCObjs As Integer
        Dim vScale As Double
        Dim hScale As Double
        Dim lAlignSectionLine As New sLine3D
        Dim AlignSectionLinePt As New sPoint3D
        Dim mStorys As sEDStorys
        Dim newBView As cDetBaseView
        Dim VewBounds As sBounds3D
        Dim mColumnsRC As cDetailedObjects
        '
        vScale = cAppDet.PrefMain.Memb.ColumnHRS.DefScales.ScaleFraming
        hScale = vScale
        '
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        NoOfObjs = myObjs.Count
        ' Depends on the ColumnsRC sub-model being present in the detailing model, because its
        ' objects also decide which stories get a layout view.
        mColumnsRC = cAppDet.DetModel.Item(DetModelTypes.ColumnsRC).DetObjects
        noOfColumnRCObjs = mColumnsRC.Count
        ' Stories run from the top down, so layout views are added in descending story order. A
        ' story is chosen when a stack's LowestStoryID + 1 equals its index; for example, a stack
        ' with LowestStoryID 2 marks story 3.
        For I As Integer = NoOfStorys To 1 Step -1
            Dim StoryHasColumn As Boolean = False
            For J As Integer = 0 To NoOfObjs - 1
                Dim tmpColumn As cDetObjColumnStackHRS
                Dim tmpSDColumn As sEDColumnStackHRS
                ' Every object here must be a cDetObjColumnStackHRS, or DirectCast throws.
                tmpColumn = DirectCast(myObjs.Item(J), cDetObjColumnStackHRS)
                tmpSDColumn = tmpColumn.SDColumnObject
                If I = tmpSDColumn.LowestStoryID + 1 Then
                    StoryHasColumn = True
                    Exit For
                End If
            Next
            ' Reinforced-concrete stacks are checked only when no steel stack has marked the
            ' story, and the two checks use the same rule.
            If Not (StoryHasColumn) Then
                For J As Integer = 0 To noOfColumnRCObjs - 1
                    Dim rcColumn As cDetObjColumnStackRC
                    Dim rcSDColumn As sEDColumnStack
                    rcColumn = DirectCast(mColumnsRC.Item(J), cDetObjColumnStackRC)
                    rcSDColumn = rcColumn.SDColumnObject
                    If I = rcSDColumn.LowestStoryID + 1 Then
                        StoryHasColumn = True
                        Exit For
                    End If
                Next

            End If
            If StoryHasColumn Then
                Dim StoryElevation As String = mStorys.Item(I).GetElevationLabel(True)
                Dim viewCaption As String = "Column Layout - " & mStorys.Item(I).IDName & StoryElevation
                Dim ColumnLayoutView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), viewCaption, MemberDetViewTypes.Framing, vScale, hScale, Me)
                ColumnLayoutView.DetModelType = Me.ModelType
                ' The Tag keeps the story index that was tested, not LowestStoryID.
                ColumnLayoutView.Tag = I.ToString
                Me.myBaseViews.Add(ColumnLayoutView, "")
            End If
        Next
        VewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        ' The elevation table uses all-zero bounds and a 1:1 scale, and its view type is Table,
        ' which GenerateNewView sends to GenerateElevationTable.
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Column Elevation Table", _
                            MemberDetViewTypes.Table, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Elevation Table")
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    ''' <summary>
    ''' Layout views use the Framing type; Table goes to the elevation table, and any other type
    ''' returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.Table
                Return GenerateElevationTable(inView)
            Case Else
                Return FunctionResponse.NotOK
        End Select
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Return Me.GenerateColumnFramingView(inView)
    End Function
    ''' <summary>
    ''' Adds unrotated text at (X1, Y1) with the given display tag; the other overload takes a point
    ''' and an angle.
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

End Class

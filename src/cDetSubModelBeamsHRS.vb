' Builds the detailing sub-model for hot-rolled steel beams. DefineDefaultViews adds one beam
' framing view for each story that holds at least one of the sub-model's objects, and stores the
' story index as text in the view's Tag. GenerateNewView later turns such a view into a drawing by
' passing it to the inherited GenerateBeamFramingView. GetMasterBeamList reads the same object
' collection to return the captions of master objects.
Option Compare Text
Option Explicit On 
Option Strict On
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports ZENLELIXDetDevTools
Imports EngDevTools

Public Class cDetSubModelBeamsHRS
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        ' The tag is built from the enum member's name, giving "DetSubModelBeamsHRS"; the
        ' two-argument constructor does not set it in this class.
        Me.XMLTag = "DetSubModel" & DetModelTypes.BeamsHRS.ToString
    End Sub
    '************************************************************
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        'inCap is the default caption of the model 
        'inType is the type of model
        MyBase.New(inCap, inType)
    End Sub
    ''' <summary>
    ''' Collects the captions of master objects in collection order. With isZeroBased the first
    ''' caption goes to index 0; otherwise slot 0 stays unset and captions start at 1. Example: if
    ''' the second and third objects are masters, the result has length 2 zero-based or length 3
    ''' one-based. With no masters the array still has one element, which is Nothing.
    ''' </summary>
    Public Function GetMasterBeamList(ByVal isZeroBased As Boolean) As String()
        Dim NoOfObjs As Integer = Me.myObjs.Count - 1
        Dim counter As Integer = 0
        Dim masterObjList(counter) As String
        If isZeroBased Then
            counter = -1
        End If
        For I As Integer = 0 To NoOfObjs
            If myObjs.Item(I).IsMaster Then
                counter += 1
                ReDim Preserve masterObjList(counter)
                masterObjList(counter) = myObjs.Item(I).Caption
            End If
        Next
        Return masterObjList
    End Function
    '************************************************************
    Public Overrides Sub DefineDefaultViews()
        Dim NoOfStorys As Integer
        Dim NoOfObjs As Integer
        Dim vScale As Double
        Dim hScale As Double
        Dim mStorys As sEDStorys

        vScale = cAppDet.PrefMain.Memb.BeamHRS.DefScales.ScaleFraming
        hScale = vScale
        '
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        NoOfObjs = myObjs.Count - 1
        ' Stories are visited from 1 up to Count, so framing views are added in ascending story
        ' order. The inner loop stops at the first object on the story, and a story with no
        ' objects gets no view.
        For I As Integer = 1 To NoOfStorys
            Dim StoryHasBeam As Boolean = False
            For J As Integer = 0 To NoOfObjs
                If myObjs.Item(J).StoryID = I Then
                    StoryHasBeam = True
                    Exit For
                End If
            Next
            If StoryHasBeam Then
                Dim viewCaption As String = "Beam Framing - " & mStorys.Item(I).IDName & mStorys.Item(I).GetElevationLabel(True)
                Dim BeamFramingView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), viewCaption, MemberDetViewTypes.Framing, vScale, hScale, Me)
                ' The Tag holds the story index as text, which is how the generated view knows its
                ' story.
                BeamFramingView.Tag = I.ToString
                BeamFramingView.DetModelType = Me.ModelType
                Me.myBaseViews.Add(BeamFramingView, "")
            End If

        Next
        ' Linking runs after all views are added, so every new view gets this sub-model as its
        ' owner.
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        ' Only framing views are produced here; any other view type returns NotOK.
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case Else
                Return FunctionResponse.NotOK
        End Select

    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Return Me.GenerateBeamFramingView(inView)
    End Function
    '
End Class

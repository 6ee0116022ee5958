' Sets up and generates the frame sub-model's drawing views: DefineDefaultViews registers one
' framing layout when frame objects exist, and GenerateNewView routes framing views to
' GenerateFramingView.
Option Compare Text

Imports SelteVo.ZENLELIXLicense
Imports ZENLELIXUtilsLibrary

Public Class cDetSubModelFrames
    Inherits cDetailedSubModel

    Public Sub New()
        MyBase.New()
        MemberType = MemberTypes.SubModel
        XMLTag = "DetSubModel" & DetModelTypes.Frame.ToString
    End Sub
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New(inCap, inType)

    End Sub

    Public Overrides Sub DefineDefaultViews()
        ' With no frame objects no view is added, but the base views are still bound to this
        ' sub-model and marked as defined.
        Dim nFrames As Integer = myObjs.Count
        If nFrames > 0 Then

            Dim scaleX, scaleY As Double
            scaleX = cAppDet.PrefMain.Memb.FrameHRS.DefScales.ScaleFraming
            scaleY = scaleX

            Dim newView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Frame Layout -  Base", MemberDetViewTypes.Framing, scaleX, scaleY, Me)
            newView.DetModelType = ModelType
            myBaseViews.Add(newView, "")
        End If

        myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
    End Sub

    ''' <summary>
    ''' Only Framing views are handled; any other type returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
        End Select
        Return FunctionResponse.NotOK
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse

    End Function

End Class

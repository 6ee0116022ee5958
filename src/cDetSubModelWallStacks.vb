' Defines and builds the wall-stack drawings. There is one layout plan for each story that is the
' base story of some stack, plus rebar table, schedule and bill-of-quantities views.
' DefineDefaultViews stores the story number in each plan view's Tag, and GenerateFramingView
' reads it back with CInt to choose which stacks to draw, so the Tag must hold that number. Each
' chosen stack's plan polygons are rotated and moved onto its base centre line, with its caption
' placed below them, over the model's grid systems scaled to the view.
Option Compare Text

Imports SelteVo.ZENLELIXLicense
Imports ZENLELIXUtilsLibrary

Public Class cDetSubModelWallStacks
    Inherits cDetailedSubModel

    ''' <summary>
    ''' The XML tag is built from the enum name, giving "DetSubModelWallStack".
    ''' </summary>
    Public Sub New()
        MyBase.New()
        MemberType = MemberTypes.SubModel
        XMLTag = "DetSubModel" & DetModelTypes.WallStack.ToString
    End Sub
    Public Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New(inCap, inType)

    End Sub

    Public Overrides Sub DefineDefaultViews()
        Dim elevationLabel As String
        Dim newView As cDetBaseView
        Dim scaleX, scaleY As Double
        scaleX = cAppDet.PrefMain.Memb.WallStack.DefScales.ScaleFraming
        scaleY = scaleX
        Dim defCutLine As New sLine3D
        Dim defLabelLoc As New sPoint3D

        Dim storys As sEDStorys = cAppDet.DetModel.Storys
        Dim nStorys As Integer = storys.Count
        Dim nObjs As Integer = myObjs.Count
        Dim found As Boolean
        Dim detWallObj As cDetObjWallStackRC
        Dim sdWallStack As sEDWallPanelStack
        ' Stories are checked from 1 to nStorys. A story gets a plan only when at least one stack
        ' has it as BaseStoryID, and the inner loop stops at the first match.
        For defView As Integer = 1 To nStorys

            found = False
            For i As Integer = 0 To nObjs - 1

                detWallObj = CType(myObjs.Item(i), cDetObjWallStackRC)
                sdWallStack = detWallObj.SDWallObject
                If defView = sdWallStack.BaseStoryID Then
                    found = True
                    Exit For
                End If
            Next
            If found Then

                ' The caption appends the story's IDName and its elevation label directly after
                ' the fixed prefix.
                elevationLabel = "Wall Stack Layout - " & storys.Item(defView).IDName & storys.Item(defView).GetElevationLabel(True)

                newView = New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), elevationLabel, _
                                            MemberDetViewTypes.Framing, scaleX, scaleY, Me)
                newView.DetModelType = ModelType
                ' The Tag keeps the story number as text, e.g. "3", for GenerateFramingView.
                newView.Tag = CStr(defView)
                myBaseViews.Add(newView, "")
            End If
        Next
        Dim blankBnds As New sBounds3D(0, 0, 0, 0, 0, 0)
        ' The three tabular views follow the plans, using unit scale and all-zero bounds.
        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Wall Stack Rebar Table", _
                                 MemberDetViewTypes.RebarTable, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "Rebar Table")

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Wall Stack Rebar Schedule", _
                                 MemberDetViewTypes.RebarSchedule, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "Rebar Schedule")

        newView = AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Wall Stack Bill of Quantities", _
                                 MemberDetViewTypes.BOQ, 1.0, 1.0, blankBnds, defCutLine, defLabelLoc, "BOQ")

        myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
    End Sub

    ''' <summary>
    ''' Each handled type returns its generator's response; any other type returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.BOQ
                Return GenerateBOQView(inView)
            Case MemberDetViewTypes.RebarSchedule
                Return GenerateRebarScheduleView(inView)
            Case MemberDetViewTypes.RebarTable

                Return GenerateRebarTableView(inView)
        End Select
        Return FunctionResponse.NotOK
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse

        Dim panelX, panelY As Double
        Dim cloudSetBack As Double
        Dim owr As sBounds2D

        Dim newView As New sView2D("Test")
        Dim nObjs As Integer = DetObjects.Count
        ' The gap between a wall and its name is the drawing's text gap in model units.
        cloudSetBack = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits

        Dim detWallStack As cDetObjWallStackRC
        Dim ol As sPolygons2D
        Dim namePt As sPoint2D
        Dim nameTb As sTextBox

        'put grid systems
        newView.GridSystems = cAppDet.DetModel.GetPlanGridSystems
        ' Every grid system is scaled by the view's X scale.
        For i As Integer = 1 To newView.GridSystems.Count
            newView.GridSystems.GridSys(i).SetScaleFactor(inView.ScaleX)
        Next

        Dim currentStory As Integer = CInt(inView.Tag)
        Dim sdWallStack As sEDWallPanelStack

        For i As Integer = 0 To nObjs - 1
            detWallStack = CType(myObjs.Item(i), cDetObjWallStackRC)
            sdWallStack = detWallStack.SDWallObject


            ' A stack is drawn when its BaseStoryID is at least the view's story and its
            ' TopStoryID at most that story; for story 3, a stack with base 3 and top 3 passes,
            ' while base 2 does not.
            If sdWallStack.BaseStoryID >= currentStory And sdWallStack.TopStoryID <= currentStory Then


                ol = sdWallStack.GeneratePlanPolygons

                'rotate and place the view at defined location 
                Dim cl As sLine2D = sdWallStack.BaseCLine()
                ' The polygons are rotated by the negative of the base centre line's angle, e.g.
                ' -30 for a line at 30 degrees, and then moved by the line's start point.
                Dim angle As Double = cl.AngleDeg

                ol.Rotate(-angle)
                ol.Move(cl.Pt1.X, cl.Pt1.Y)

                ol.AssignDispTag(RCDetViewItems.WallXS.ToString)
                ' The bounds restart for each stack, so the name is centred under that stack
                ' alone; a lowest y of 10 with a text gap of 0.2 puts it at y = 9.8.
                owr = New sBounds2D(0)
                ol.UpdateBounds(owr)
                panelX = owr.MidX
                panelY = owr.MinY - cloudSetBack
                namePt = New sPoint2D(panelX, panelY)
                nameTb = New sTextBox(myObjs.Item(i).Caption, namePt, 0)
                nameTb.DisplayTag = RCDetViewItems.WallNo.ToString
                newView.Annotations.Add(nameTb)
                newView.Areas.Add(ol)
            End If
        Next

        ' The drawing caption reuses the base view's caption with the view-caption display tag.
        newView.Caption.MainText = inView.Caption
        newView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString
        inView.View2D = newView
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

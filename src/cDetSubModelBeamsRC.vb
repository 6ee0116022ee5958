' Builds the detailing sub-model for reinforced-concrete beams. DefineDefaultViews adds one beam
' framing view for each story that holds at least one of its objects, followed by a rebar table, a
' rebar schedule and a bill of quantities. GenerateNewView sends framing views to the inherited
' beam framing generator and the three tabular views to the shared rebar schedule myRebarSched.
' UpdateRebarsAfterEditing clears that schedule and marks every view modified before each detailed
' beam updates itself. ExandObjetGroup promotes selected similar beams to masters, numbers them
' after the existing masters and takes their IDs out of the original beam's similar list.
Option Compare Text
Option Strict On
Option Explicit On 
Imports System.Math
Imports BasicGeneralFunctions
Imports CSDetailingSettings
Imports EngDevTools
Imports ZENLELIXDetDevTools
Imports EngDevTools.ProgressReport

Public Class cDetSubModelBeamsRC
    Inherits cDetailedSubModel

    '************************************************************
    Public Sub New()
        MyBase.New()
        Me.MemberType = MemberTypes.SubModel
        ' Yields the tag "DetSubModelBeamsRC"; the two-argument constructor leaves XMLTag to the
        ' base class.
        Me.XMLTag = "DetSubModel" & DetModelTypes.BeamsRC.ToString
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
        vScale = cAppDet.PrefMain.Memb.Slab.DefScales.ScaleFraming
        hScale = vScale
        '
        mStorys = cAppDet.DetModel.Storys
        NoOfStorys = mStorys.Count
        NoOfObjs = myObjs.Count - 1
        ' Stories run from 1 to Count. A story gets a framing view only if some object's StoryID
        ' equals its index, and the inner loop stops at the first match.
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
                BeamFramingView.DetModelType = Me.ModelType
                ' The story index is kept as text in the Tag so the framing generator can tell
                ' which story the view shows.
                BeamFramingView.Tag = I.ToString
                Me.myBaseViews.Add(BeamFramingView, "")
            End If
            '
        Next
        ' The three tabular views share one all-zero bounds box and a 1:1 scale, because they are
        ' tables, not scaled drawings.
        VewBounds = New sBounds3D(0, 0, 0, 0, 0, 0)
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Beams Rebar Table", _
                            MemberDetViewTypes.RebarTable, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Table")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Beams Rebar Schedule", _
                            MemberDetViewTypes.RebarSchedule, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "Rebar Schedule")
        newBView = Me.AddNewBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), _
                            "Beams Bill of Quantities", _
                            MemberDetViewTypes.BOQ, _
                            1.0, 1.0, _
                            VewBounds, _
                            lAlignSectionLine, AlignSectionLinePt, "BOQ")
        ' Runs after every view, including the tables, has been added, so each one is linked back
        ' to this sub-model.
        Me.myBaseViews.SetDetObject(Me)
        myIsDefViewDefined = True
        '
    End Sub
    ''' <summary>
    ''' Routes each view type to its generator; any type not listed here returns NotOK.
    ''' </summary>
    Public Overrides Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse
        Select Case inView.ViewType
            Case MemberDetViewTypes.Framing
                Return GenerateFramingView(inView)
            Case MemberDetViewTypes.RebarTable
                Return GenerateRebarTableView(inView)
            Case MemberDetViewTypes.RebarSchedule
                Return GenerateRebarScheduleView(inView)
            Case MemberDetViewTypes.BOQ
                Return Me.GenerateBOQView(inView)
            Case Else
                Return FunctionResponse.NotOK
        End Select
    End Function
    Private Function GenerateFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        Return Me.GenerateBeamFramingView(inView)
        '
    End Function
    ''' <summary>
    ''' Replaces the view's drawing with the rebar table built from the shared schedule, titled with
    ''' the view's own caption.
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
    '
    Private Function GenerateBOQView(ByRef inView As cDetBaseView) As FunctionResponse
        '
        inView.View2D = myRebarSched.GenerateRebarBOQ(inView.Caption)
        '
    End Function
    '

    Public Overrides Function UpdateRebarsAfterEditing() As FunctionResponse
        ' Marks every sub-model view and every detailed beam's views as modified so they are
        ' rebuilt. The shared schedule is cleared before any beam updates. Objects that are not
        ' detailed are skipped entirely.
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
                Dim beamRCObject As cDetObjBeamRC
                For j As Integer = 0 To objsbviews.Count - 1
                    objsbviews.Item(j).IsModified = True
                Next
                ' Each detailed object must be a cDetObjBeamRC, or DirectCast throws
                ' InvalidCastException.
                beamRCObject = DirectCast(Me.DetObjects.Item(I), cDetObjBeamRC)
                beamRCObject.UpdateRebarsAfterEditing()
            End If
        Next
    End Function
    ''' <summary>
    ''' Unlike the editing path, this does not mark views modified or clear the shared schedule; it
    ''' only forwards the cancel to each detailed beam.
    ''' </summary>
    Public Overrides Function UpdateRebarsAfterEditingCancelled() As FunctionResponse
        Dim beamRCObject As cDetObjBeamRC
        '
        For I As Integer = 0 To Me.DetObjects.Count - 1
            If Me.DetObjects.Item(I).IsDetailed Then
                beamRCObject = DirectCast(Me.DetObjects.Item(I), cDetObjBeamRC)
                beamRCObject.UpdateRebarsAfterEditingCancelled()
            End If
        Next
    End Function
    Public Overrides Function ExandObjetGroup(ByVal inObj As cDetailedObject, ByVal inExpIDList() As String) As FunctionResponse
        Dim numObj As Integer = Me.DetObjects.Count - 1
        ' inExpIDList is read as one-based: index 0 is never examined. An array whose upper bound
        ' is 0 therefore changes nothing and still returns OK.
        Dim numExpObj As Integer = inExpIDList.GetUpperBound(0)
        If numExpObj > 0 Then
            Dim newObjCap As String
            Dim newObjIDPrefix As String = CType(cAppDet.PrefSets.GetDetPrefVal(DetPrefOptsMainBeam.MemberIDPrefix), String)
            Dim orgBeamObj As cDetObjBeamRC
            Dim orgBeamObjList As String
            orgBeamObj = DirectCast(inObj, cDetObjBeamRC)
            orgBeamObjList = orgBeamObj.SDBeamObject.SimilarList
            ' Counts the existing masters so new captions continue the numbering. Example: with 4
            ' masters, the first expanded beam is numbered 5.
            Dim lblBeamNo As Integer = 0
            For I As Integer = 0 To numObj
                If Me.DetObjects.Item(I).IsMaster Then
                    lblBeamNo += 1

                End If
            Next
            For I As Integer = 0 To numObj
                Dim newBeamObject As cDetObjBeamRC
                newBeamObject = DirectCast(Me.DetObjects.Item(I), cDetObjBeamRC)
                For J As Integer = 1 To numExpObj
                    ' Option Compare Text makes this ID comparison case-insensitive. If an ID
                    ' appears twice in the list, the same beam is renamed twice and uses up two
                    ' numbers.
                    If inExpIDList(J) = newBeamObject.SequenceID Then
                        lblBeamNo += 1
                        ' Removes every whole occurrence of the ID from the list string, leaving IDs
                        ' that merely contain it; separators are not touched here.
                        orgBeamObjList = Text.RegularExpressions.Regex.Replace(orgBeamObjList, "(?<!\w)" & Text.RegularExpressions.Regex.Escape(inExpIDList(J)) & "(?!\w)", "")
                        With newBeamObject
                            .IsMaster = True
                            .ToBeDetailed = True
                            ' The caption is the preference prefix followed by the running number,
                            ' for example prefix B and number 5 gives B5.
                            .Caption = newObjIDPrefix & lblBeamNo.ToString
                            .SDBeamObject = newBeamObject.SDBeamObject
                            If .ToBeDetailed Then
                                .GenerateRebars()
                            End If
                        End With
                    End If
                Next
            Next
            ' The reduced list is written back only once, after all objects have been scanned.
            orgBeamObj.SetSimilarObjList(orgBeamObjList)
        End If
        Return FunctionResponse.OK
    End Function
End Class

' Groups the detailed objects of one model type (myObjs) and performs their work as a whole:
' material lists, rebar and cage generation, gathering of views, XML reading and writing, and tree
' nodes. After a model is rebuilt, ConnectToPreviousModel first reconciles groups through
' UpdateObjectGroupsFromPreviousModel. It then matches each previous object to a current one, by
' bounds or, for types that cannot form groups, by story, and moves that object's base views and
' mark across. GiveMark keeps master marks unique. The framing-view functions draw a plan of the
' story number held in a base view's Tag, pulling columns, walls, beams, slabs and footings from
' the other sub models of cAppDet.DetModel. Long loops report progress on cApp's current activity
' and poll UserAction, after Application.DoEvents, so the user can cancel.
Option Compare Text
Option Explicit On


Imports CSIDLL

Imports CSINAEDSectLib
Imports CSIDLLEngActGraphics
Imports CSINAControls

Imports System
Imports System.Math


Partial Public Class cDetailedSubModel
    Inherits cDetailedObject
    ''' <summary>
    ''' Set by the typed constructor or by ReadFromXML. It picks the progress caption prefix and
    ''' whether footing tree behaviour applies, and it is stamped on every base view created through
    ''' AddNewBaseView.
    ''' </summary>
    Protected myModelType As DetModelTypes
    ''' <summary>
    ''' The detailed objects this sub model owns. Almost every method walks it by index from 0 to
    ''' Count - 1, and ReadDetObjectsFromXML appends to it with each object's Parent set to Me.
    ''' </summary>
    Protected myObjs As New cDetailedObjects
    Protected myIsDefViewDefined As Boolean = False

    ''' <summary>
    ''' Used before ReadFromXML fills in the ID, caption and model type. It generates no ID, leaves
    ''' myModelType at its default and uses a fixed XMLTag, unlike the typed constructor.
    ''' </summary>
    Sub New()
        MyBase.New()
        MemberType = MemberTypes.SubModel
        XMLTag = "DeatiledSubModel"

    End Sub

    ''' <summary>
    ''' The XML tag carries the model type name. For example, type BeamsRC gives
    ''' "DetSubModelBeamsRC", and WriteToXML opens and closes the sub model node with that tag. A
    ''' fresh sub model ID is drawn from cAppDet here.
    ''' </summary>
    Sub New(ByVal inCap As String, ByVal inType As DetModelTypes)
        MyBase.New()
        Caption = inCap
        myModelType = inType
        XMLTag = "DetSubModel" & inType.ToString
        MemberType = MemberTypes.SubModel
        IDName = cAppDet.GenerateDetItemID(DetItemTypes.SubModel)
    End Sub

    Public ReadOnly Property ModelType() As DetModelTypes
        Get
            Return myModelType
        End Get

    End Property

    ''' <summary>
    ''' Returns the live collection, so callers that add to or clear it change what every method in
    ''' this class iterates. The setter replaces the collection outright.
    ''' </summary>
    Property DetObjects() As cDetailedObjects
        Get
            DetObjects = myObjs
        End Get

        Set(ByVal inObjs As cDetailedObjects)
            myObjs = inObjs
        End Set
    End Property


    ''' <summary>
    ''' The list is headed by the model type and its caption as known to cAppDet.DetModel. It then
    ''' gets one entry (caption, material properties) per object in collection order, with no
    ''' filtering on Alive, ToBeDetailed or master status.
    ''' </summary>
    Public Overridable Function GetMatPropList() As sGenNoteMatPropList
        Dim i As Integer
        Dim tEDModel As String

        tEDModel = cAppDet.DetModel.SubModelCaption(myModelType)

        GetMatPropList = New sGenNoteMatPropList(myModelType, tEDModel)

        For i = 0 To myObjs.Count - 1
            GetMatPropList.Add(myObjs(i).Caption, myObjs(i).GetMatProps())
        Next
    End Function

    '==============================================================================================================
    '' AFTER COPYING FROM A PREVIOUS MODEL
    '==============================================================================================================

    Public Function ConnectToPreviousModel(ByVal inModel As cDetailedSubModel) As FunctionResponse
        ' Moves the views and marks of a previous sub model of the same kind onto this newly built
        ' one. The order matters: sub model views first, then group reconciliation, then
        ' per-object matching. The matching therefore compares against the groups and captions as
        ' they stand after UpdateObjectGroupsFromPreviousModel has split or renamed them.
        Dim i As Integer
        Dim tOcount As Integer, tICount As Integer

        '==============================================================================================================
        'CONVERT OLD BASEVIEWS TO POINT TO NEW MEMBER
        '==============================================================================================================

        Dim tBVsOld As cDetBaseViews = Me.BaseViews
        ' Each previous sub model view is re-pointed at Me and appended. Views this model already
        ' holds are kept, so both sets end up in the list.
        Dim tBVsIn As cDetBaseViews = inModel.BaseViews
        For i = 0 To tBVsIn.Count - 1
            tBVsIn(i).DetailedObject = Me
            tBVsOld.Add(tBVsIn(i), "")
        Next
        ' Must come before the counts and the loop below, because it can create new groups and
        ' reassign marks among the current objects.
        UpdateObjectGroupsFromPreviousModel(inModel)
        ' Both are last indexes, so they are -1 when a collection is empty and the loops below do
        ' not run.
        tOcount = DetObjects.Count - 1
        tICount = inModel.DetObjects.Count - 1

        Dim tObjI As cDetailedObject = Nothing
        Dim tObjO As cDetailedObject
        Dim tBndsList As sBounds3DList
        Dim tBndsI As sBounds3D
        Dim tBounds As sBounds3D
        Dim tCmpRes As ObjectCompareResults
        Dim tSimRes As ObjectCompareResults
        Dim k As Integer
        Dim kcount As Integer
        Dim mCount As Integer
        Dim KK As Integer
        '==============================================================================================================
        'UPDATE TO LINK DETAILED OBJECTS FROM PREVIOUS MODEL TO CURRENT MODEL
        '==============================================================================================================

        For i = 0 To tICount
            ' Every previous object starts unmatched, and no candidate is carried over from the
            ' previous iteration.
            tObjI = inModel.DetObjects.Item(i)
            tObjO = Nothing
            tCmpRes = ObjectCompareResults.NoMatch

            'IF THE FRAMING MEMBER CAN BE PART OF A GROUP MATCH THE BOUNDARIES
            Select Case tObjI.MemberType
                ' For group-capable types, the previous object's PreviousBounds is compared with
                ' the Bounds of each current object of the same member type, and the scan stops at
                ' the first exact match. If there is no exact match and the candidate is to be
                ' detailed, the bounds of the previous object's similar members are tried as well,
                ' and a hit counts as an exact match. When the scan ends without a hit, tCmpRes
                ' keeps the last non-exact result and no transfer happens.
                Case MemberTypes.BeamCont, _
                    MemberTypes.Beam, _
                    MemberTypes.ColStack, _
                    MemberTypes.Footing, _
                    MemberTypes.WallGroup, _
                    MemberTypes.WallStack
                    For k = 0 To tOcount
                        tObjO = Me.DetObjects(k)
                        If tObjO.MemberType = tObjI.MemberType Then
                            tBndsI = tObjI.PreviousBounds()
                            tBounds = tObjO.Bounds()
                            tCmpRes = tBndsI.CompareTo(tBounds)
                            If tCmpRes = ObjectCompareResults.ExactMatch Then
                                Exit For
                            End If
                            '==============================================================================================================
                            'CHECK IF THE MEMBER IS IN THE LIST OF PREV SIMILAR OBJECTS
                            '==============================================================================================================

                            If tObjO.ToBeDetailed Then
                                ' sBounds3DList is indexed from 1 to Count, so the loop below
                                ' starts at 1.
                                tBndsList = tObjI.GetPreviousSimilarObjBoundsList()
                                kcount = tBndsList.Count()
                                If kcount > 0 Then
                                    tSimRes = ObjectCompareResults.NoMatch
                                    For mCount = 1 To kcount
                                        tSimRes = tBndsList.Items(mCount).CompareTo(tBounds)
                                        If tSimRes = ObjectCompareResults.ExactMatch Then
                                            Exit For
                                        End If
                                    Next
                                    If tSimRes = ObjectCompareResults.ExactMatch Then
                                        tCmpRes = ObjectCompareResults.ExactMatch
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                Case Else
                    ' Types that cannot form groups have no bounds comparison. The current object
                    ' of the same member type on the same story (an ETABS slab is one per story, the
                    ' SAFE slab has none) takes the previous object's views.
                    For k = 0 To tOcount
                        tObjO = Me.DetObjects(k)
                        ' Only member type and story are compared here. The first current object
                        ' that satisfies both is taken, and any later object on the same story is
                        ' ignored.
                        If tObjO.MemberType = tObjI.MemberType AndAlso tObjO.StoryID = tObjI.StoryID Then
                            tCmpRes = ObjectCompareResults.ExactMatch
                            Exit For
                        End If
                    Next
            End Select

            ' A previous member that was not to be detailed (a similar member, without views) hands
            ' nothing to a current object that is: that object keeps its own mark and views.
            If tCmpRes = ObjectCompareResults.ExactMatch AndAlso Not tObjO Is Nothing AndAlso (tObjI.ToBeDetailed Or Not tObjO.ToBeDetailed) Then
                ' Worked cases of the condition above: previous master (ToBeDetailed True) to
                ' current similar member (False) transfers; previous similar member (False) to
                ' current master (True) is skipped; both False transfers. On transfer, the current
                ' object's own views are dropped, each previous view is re-pointed to it and
                ' appended, and the previous caption is handed over through GiveMark. An empty
                ' previous caption leaves the current mark alone.
                tObjO.BaseViews.Clear()
                For KK = 0 To tObjI.BaseViews.Count - 1
                    tObjI.BaseViews(KK).DetailedObject = tObjO
                    tObjO.BaseViews.Add(tObjI.BaseViews(KK), "")
                Next
                If tObjI.Caption <> "" Then GiveMark(tObjO, tObjI.Caption)
            Else
                'This object was removed from the previous model and no
                '  matching object was found in this model
                '  so do not create it.
            End If
        Next

    End Function


    '==============================================================================================================
    'EDITING
    '==============================================================================================================
    Public Overridable Function UpdateRebarsAfterEditing() As FunctionResponse

    End Function

    ''' <summary>
    ''' The base implementation of this hook, like UpdateRebarsAfterEditing above, does nothing and
    ''' returns the enum's default value. Derived sub models supply the behaviour.
    ''' </summary>
    Public Overridable Function UpdateRebarsAfterEditingCancelled() As FunctionResponse

    End Function

    ''' <summary>
    ''' For each previous master of a group-capable type, this takes the bounds of the master and of
    ''' its similar members. Each of those bounds is looked for among current groups, meaning
    ''' objects whose similar-ID list has two or more entries, by comparing against the group
    ''' owner's bounds and then each member's bounds. A hit passes both objects to
    ''' ConnectMembersOfNewGroupThatAreAlsoInPreviousGroup, which may split the current group or
    ''' move a mark.
    ''' </summary>
    Public Function UpdateObjectGroupsFromPreviousModel(ByVal inModel As cDetailedSubModel) As FunctionResponse
        Dim i As Integer, k As Integer, tOcount As Integer, tICount As Integer
        ' Taken once, before any regrouping, so objects created by GenerateNewGroup during this
        ' loop are not scanned.
        tOcount = DetObjects.Count - 1
        tICount = inModel.DetObjects.Count - 1

        Dim tObjI As cDetailedObject = Nothing
        Dim tObjO As cDetailedObject
        Dim tBndsList As sBounds3DList
        Dim tBndsI As sBounds3D
        Dim tBounds As sBounds3D
        Dim tCmpRes As ObjectCompareResults
        Dim n As Integer
        Dim netColCount As Integer
        Dim found As Boolean
        Dim tMList As cDetailedObjects
        Dim tList As String()

        For i = 0 To tICount
            tObjI = inModel.DetObjects.Item(i)
            tObjO = Nothing
            tCmpRes = ObjectCompareResults.NoMatch

            'IF THE FRAMING MEMBER CAN BE PART OF A GROUP MATCH THE BOUNDARIES
            Select Case tObjI.MemberType
                Case MemberTypes.Beam, _
                    MemberTypes.BeamCont, _
                    MemberTypes.ColStack, _
                    MemberTypes.Footing, _
                    MemberTypes.WallGroup, _
                    MemberTypes.WallStack

                    ' The similar members' bounds come first and the master's own previous bounds
                    ' are appended last. For example, a master with two similar members gives
                    ' three items, with the master at index 3.
                    tBndsList = tObjI.GetPreviousSimilarObjBoundsList()
                    tBndsList.Add(tObjI.PreviousBounds())

                    ' A previous member that was not to be detailed (a similar member) is no group of
                    ' its own: its master's list holds its bounds.
                    If tBndsList.Count() > 0 And tObjI.ToBeDetailed Then
                        ' Each previous bounds is tried on its own. One previous group can
                        ' therefore call the connect routine several times, once for each of its
                        ' bounds that finds a current group.
                        For netColCount = 1 To tBndsList.Count()
                            tBndsI = tBndsList.Items(netColCount)

                            found = False
                            For k = 0 To tOcount
                                tObjO = Me.DetObjects(k)
                                ' A current object is treated as a group only when its similar-ID
                                ' list has an upper bound above zero, that is, two or more
                                ' elements. Nothing or a single element skips it.
                                tList = tObjO.GetSimilarDetObjIDs(True, True)
                                If Not tList Is Nothing AndAlso tList.GetUpperBound(0) > 0 Then
                                    tBounds = tObjO.Bounds()
                                    ' The group owner's own bounds are checked before its members.
                                    tCmpRes = tBndsI.CompareTo(tBounds)
                                    If tCmpRes = ObjectCompareResults.ExactMatch Then
                                        'move the items from the current group to a new group
                                        ConnectMembersOfNewGroupThatAreAlsoInPreviousGroup(tObjI, tObjO, tBndsList, netColCount, tList)

                                        found = True
                                        Exit For
                                    Else
                                        Dim foundNoMatch As Boolean = False
                                        'SEE IF ANY OF THE GROUP MEMBERS MATCH
                                        tMList = GetObjectsForSeqIDList(tList)
                                        Dim tCount As Integer = tMList.Count
                                        For n = 0 To tCount - 1
                                            tBounds = tMList(n).Bounds()
                                            tCmpRes = tBndsI.CompareTo(tBounds)
                                            If tCmpRes = ObjectCompareResults.ExactMatch Then
                                                'move the items from the current group to a new group
                                                ConnectMembersOfNewGroupThatAreAlsoInPreviousGroup(tObjI, tObjO, tBndsList, netColCount, tList)

                                                found = True
                                                foundNoMatch = True
                                                Exit For
                                            End If
                                        Next
                                        ' A member hit ends the scan of current objects for this
                                        ' bounds, just as an owner hit does through the Exit For
                                        ' above.
                                        If foundNoMatch Then Exit For
                                    End If
                                End If
                            Next
                        Next
                    End If
                Case Else
            End Select
        Next
    End Function


    ''' <summary>
    ''' Inside this routine, tObjO is the previous object and tObjN the current group owner. The
    ''' current group's members (tList) are split into those whose bounds match any of the previous
    ''' group's bounds (tListN) and the rest (tListR). If some members do not match, two groups are
    ''' generated; otherwise the owner simply takes the previous mark.
    ''' </summary>
    Private Function ConnectMembersOfNewGroupThatAreAlsoInPreviousGroup(ByVal tObjO As cDetailedObject, _
                                                                         ByVal tObjN As cDetailedObject, _
                                                                         ByVal tSListP As sBounds3DList, _
                                                                         ByVal k As Integer, _
                                                                         ByVal tList As String() _
                                                                         ) As FunctionResponse
        Dim tTmpList As cDetailedObjects
        ' Both lists begin with one unset slot at index 0, and IDs are added from index 1. An
        ' upper bound above 0 therefore means at least one ID was collected. Example: three
        ' members with two matching give tListN upper bound 2 and tListR upper bound 1.
        Dim tListN As String() = New String(0) {}
        Dim tListR As String() = New String(0) {}
        Dim tBnds As sBounds3D
        Dim tObjI As cDetailedObject

        Dim n As Integer
        Dim netColCount As Integer
        Dim tCmpRes As ObjectCompareResults
        Dim tUbound As Integer

        tTmpList = GetObjectsForSeqIDList(tList)
        For n = 0 To tTmpList.Count - 1
            tObjI = tTmpList(n)
            tBnds = tObjI.Bounds()
            tCmpRes = ObjectCompareResults.NoMatch
            ' The previous bounds list is 1-based. A member counts as matched on the first exact
            ' hit against any of its entries.
            For netColCount = 1 To tSListP.Count()

                tCmpRes = tSListP.Items(netColCount).CompareTo(tBnds)
                If tCmpRes = ObjectCompareResults.ExactMatch Then
                    Exit For
                End If
            Next
            If tCmpRes = ObjectCompareResults.ExactMatch Then
                tUbound = tListN.GetUpperBound(0) + 1
                ReDim Preserve tListN(tUbound)
                tListN(tUbound) = tObjI.SequenceID
            Else
                tUbound = tListR.GetUpperBound(0) + 1
                ReDim Preserve tListR(tUbound)
                tListR(tUbound) = tObjI.SequenceID
            End If
        Next

        ' At least one member has no counterpart in the previous group, so the current group is
        ' split in two.
        If tListR.GetUpperBound(0) > 0 Then
            Dim sCap As String = tObjN.Caption
            ' The unmatched members form a group under the current owner's caption, created first.
            ' The matched members then form a group under the previous object's caption.
            cAppDet.DetModel.GenerateNewGroup(ModelType, sCap, tListR)
            cAppDet.DetModel.GenerateNewGroup(ModelType, tObjO.Caption, tListN)
        Else
            ' Every member matched the previous group, so no split is needed: the current owner
            ' just takes the previous mark, with GiveMark resolving any clash.
            GiveMark(tObjN, tObjO.Caption)
        End If
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' inObj takes the mark inCap. A master holding that mark takes inObj's present mark (with its
    ''' similar members), so no two masters share a mark.
    ''' </summary>
    Private Sub GiveMark(ByVal inObj As cDetailedObject, ByVal inCap As String)
        Dim tObjH As cDetailedObject
        For KK As Integer = 0 To DetObjects.Count - 1
            tObjH = Me.DetObjects(KK)
            ' Other objects are renamed only when inObj itself is a master. Example: inObj is
            ' "B1", another master is "B2" and inCap is "B2". The other master and its similar
            ' members become "B1", and inObj becomes "B2".
            If inObj.IsMaster AndAlso tObjH.IsMaster AndAlso tObjH IsNot inObj AndAlso tObjH.Caption = inCap Then
                tObjH.Caption = inObj.Caption
                tObjH.AssignCaptionToSimilarObjects(inObj.Caption, Me.DetObjects)
            End If
        Next
        ' Assigned last because the loop above must still read inObj's old caption to hand it to
        ' the displaced master.
        inObj.Caption = inCap
    End Sub
    Public Overridable Sub DefineDefaultViews()

    End Sub

    ''' <summary>
    ''' Refreshes the sub model's own base views, then each object's base views, from the current
    ''' view options. It returns the enum's default value.
    ''' </summary>
    Public Function AssignViewPropsFromViewOpts() As FunctionResponse
        Dim i As Integer
        Dim k As Integer
        For i = 0 To Me.BaseViews.Count - 1
            BaseViews(i).AssignViewPropsFromViewOpts()
        Next
        For i = 0 To DetObjects.Count - 1
            For k = 0 To DetObjects(i).BaseViews.Count - 1
                DetObjects(i).BaseViews(k).AssignViewPropsFromViewOpts()
            Next
        Next
    End Function


#Region "Methods----------------------------------------------------------------"

    ''' <summary>
    ''' Returns the captions of master objects in collection order. With isZeroBased, j starts at -1
    ''' so the first master lands at index 0. Otherwise index 0 stays unset and masters start at 1.
    ''' Example: masters A and B give {A, B} or {unset, A, B}. With no masters, both forms return a
    ''' one-element array with that slot unset.
    ''' </summary>
    Public Overridable Function GetMasterObjectList(ByVal isZeroBased As Boolean) As String()
        Dim tObjsCount As Integer = myObjs.Count - 1
        Dim j As Integer
        Dim tList(0) As String
        If isZeroBased Then
            j = -1
        Else
            j = 0
        End If

        For i As Integer = 0 To tObjsCount
            If myObjs(i).IsMaster Then

                j += 1
                ReDim Preserve tList(j)
                tList(j) = myObjs(i).Caption
            End If
        Next
        GetMasterObjectList = tList
    End Function

    ''' <summary>
    ''' The result follows the order of myObjs, not of inList, and each object is added at most
    ''' once. IDs with no matching object are ignored, and a Nothing list gives an empty collection.
    ''' Under Option Compare Text the ID comparison ignores case.
    ''' </summary>
    Public Overridable Function GetObjectsForSeqIDList(ByVal inList As String()) As cDetailedObjects
        Dim tObjsCount As Integer = myObjs.Count - 1

        Dim j As Integer

        GetObjectsForSeqIDList = New cDetailedObjects
        If Not inList Is Nothing Then

            For i As Integer = 0 To tObjsCount
                For j = 0 To inList.GetUpperBound(0)

                    If inList(j) = myObjs(i).SequenceID Then
                        GetObjectsForSeqIDList.Add(myObjs(i), "")
                        ' Leaves the inner ID loop after the first hit so the object is not added
                        ' again for a repeated ID.
                        GoTo WhileEnd
                    End If
                Next
WhileEnd:
            Next
        End If
    End Function

    ''' <summary>
    ''' Counts every object flagged to be detailed, whether alive or not.
    ''' </summary>
    Public Function ToBeDetailedCount() As Integer
        Dim vDetObj As cDetailedObject
        ToBeDetailedCount = 0
        For Each vDetObj In myObjs
            If vDetObj.ToBeDetailed Then
                ToBeDetailedCount += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Only objects that are both detailed and have generated rebars add their cage. Others add
    ''' nothing, so an empty or ungenerated sub model returns an empty cage.
    ''' </summary>
    Public Overrides Function GetRebarCage() As sRebarPlines3D
        Dim tObjsCount As Integer = myObjs.Count - 1

        GetRebarCage = New sRebarPlines3D()
        With GetRebarCage

            For i As Integer = 0 To tObjsCount

                If myObjs(i).IsDetailed AndAlso myObjs(i).IsRebarGenerated Then
                    .Add(myObjs(i).GetRebarCage())
                End If

            Next
        End With
    End Function

    ''' <summary>
    ''' Uses the same filter as GetRebarCage: surfaces come only from detailed objects whose rebars
    ''' have been generated.
    ''' </summary>
    Public Overrides Function GetConcreteSurfaces() As sGMAreas
        Dim tObjsCount As Integer = myObjs.Count - 1

        GetConcreteSurfaces = New sGMAreas()
        With GetConcreteSurfaces

            For i As Integer = 0 To tObjsCount

                If myObjs(i).IsDetailed AndAlso myObjs(i).IsRebarGenerated Then
                    .AddAreas(myObjs(i).GetConcreteSurfaces())
                End If

            Next
        End With
    End Function

    ''' <summary>
    ''' Counts all objects of the given material, alive or not. GenerateRebars uses it to decide
    ''' whether there is any RC work at all.
    ''' </summary>
    Public Function MaterailCount(ByVal inType As DetMaterialTypes) As Integer
        Dim vDetObj As cDetailedObject
        MaterailCount = 0
        For Each vDetObj In myObjs
            If vDetObj.MaterialType = inType Then
                MaterailCount += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds a new flat collection holding the sub model's own base views first, then each
    ''' object's views in object order. The view instances themselves are added, not copies made
    ''' here.
    ''' </summary>
    Public Function GetBaseViews() As cDetBaseViews
        Dim iBV As Integer, iObj As Integer, iBVObj As Integer
        GetBaseViews = New cDetBaseViews()
        '==============================================================================================================
        'GET BASE VIEWS OF THE SUBMODEL
        '==============================================================================================================

        For iBV = 0 To myBaseViews.Count - 1
            GetBaseViews.Add(myBaseViews(iBV), "")
        Next

        '==============================================================================================================
        'GET BASE VIEW OF THE DETAILED OBJECTS
        '==============================================================================================================

        For iObj = 0 To myObjs.Count - 1
            For iBVObj = 0 To myObjs(iObj).BaseViews.Count - 1
                GetBaseViews.Add(myObjs(iObj).BaseViews(iBVObj), "")
            Next
        Next
    End Function

    ''' <summary>
    ''' Returns nothing unless the sub model has objects and is itself to be detailed. Sub model
    ''' views are filtered on the first requested type only, while object views match any of the
    ''' requested types. Object views are taken only from objects to be detailed whose material
    ''' equals inMat. Example: a request for types (A, B) yields sub model views of type A and
    ''' object views of type A or B.
    ''' </summary>
    Overridable Function GetViews(ByVal inMat As DetMaterialTypes, _
                                  ByVal ParamArray inViewTypes() As MemberDetViewTypes) As cGrViews2D
        Dim tDetBaseV As cDetBaseView
        Dim tView As cGrView2D
        Dim tActivity As cActivity

        GetViews = New cGrViews2D()
        If (IsDetailed() And ToBeDetailed()) Then

            '==============================================================================================================
            'GET BASE VIEWS OF THE SUBMODEL
            '==============================================================================================================
            Dim iBV As Integer
            Dim tViewSeries As String = Nothing
            Dim sCaption As String
            For iBV = 0 To BaseViews.Count - 1
                tDetBaseV = BaseViews(iBV)
                If tDetBaseV.ViewType = inViewTypes(0) Then
                    tViewSeries = tDetBaseV.IDName
                    sCaption = tDetBaseV.Caption
                    ' Each result is a new copy made by GetNewViewCopy from the view's ID and
                    ' caption, not the stored base view.
                    tView = GetNewViewCopy(tViewSeries, sCaption)
                    GetViews.Add(tView, "")
                End If
            Next

            '==============================================================================================================
            'CREATE AND ADD BASE VIEWS FOR EACH OBJECT
            '==============================================================================================================
            Dim ObjNum As Integer
            Dim tPrefix As String
            Dim tCount As Integer
            Dim jNum As Integer
            ' Progress goes to whatever activity is current when this is called.
            tActivity = [cApp].ActivityLog.CurrentActivity
            Dim tStatus As FunctionResponse = FunctionResponse.OK
            tCount = myObjs.Count - 1
            Dim tDetbvCount As Integer
            tPrefix = GetObjectCaptionPrefix()

            '==============================================================================================================
            'GO ON AND DRAFT ALL THE OTHER OBJECTS IN THE MODEL
            '  ThAT ARE GOING TO BE DETAILED
            '==============================================================================================================

            For ObjNum = 0 To tCount
                If (myObjs(ObjNum).ToBeDetailed And myObjs(ObjNum).MaterialType = inMat) Then
                    ' Uses 1-based position and total object count, including skipped objects.
                    ' Example: prefix " Beam ", third of ten gives " Beam 3 of 10".
                    tActivity.Caption = tPrefix & CStr(ObjNum + 1) & " of " & CStr(tCount + 1)
                    tActivity.ChangeStatus(FunctionResponse.None)

                    '==============================================================================================================
                    'GET NEW VIEW COPIES FOR EACH OBJECTS BVs THAT ARE GOING
                    '  TO BE DETAILED
                    '==============================================================================================================
                    tDetbvCount = DetObjects(ObjNum).BaseViews.Count - 1
                    Dim tDetBV As cDetBaseView
                    Dim tStorCount As Integer

                    For jNum = 0 To tDetbvCount

                        ' Lets the UI process input between views so a cancel request can reach
                        ' cApp.UserAction before the checks below.
                        Application.DoEvents()
                        tDetBV = DetObjects(ObjNum).BaseViews(jNum)
                        tStorCount = inViewTypes.GetUpperBound(0)
                        Dim tStorNum As Integer
                        For tStorNum = 0 To tStorCount
                            If tDetBV.ViewType = inViewTypes(tStorNum) Then
                                tViewSeries = tDetBV.IDName
                                sCaption = tDetBV.Caption
                                tView = DetObjects(ObjNum).GetNewViewCopy(tViewSeries, sCaption)
                                GetViews.Add(tView, "")
                            End If
                        Next
                        ' A cancel stops this object's views. The check after the loop then stops
                        ' all objects, and the views gathered so far are still returned.
                        If [cApp].UserAction = UserResponseTypes.Cancel Then
                            Exit For
                        End If
                    Next
                    If [cApp].UserAction = UserResponseTypes.Cancel Then

                        tActivity.ChangeStatus(FunctionResponse.Cancelled)
                        tStatus = FunctionResponse.Cancelled
                        Exit For
                    End If
                End If
            Next
            ' The activity is marked OK only when no cancel was seen. A cancel has already marked
            ' it Cancelled.
            If tStatus = FunctionResponse.OK Then
                tActivity.ChangeStatus(FunctionResponse.OK)
            End If
        End If


    End Function

    ''' <summary>
    ''' Empties the sub model's own views and every object's views. The objects themselves stay in
    ''' myObjs.
    ''' </summary>
    Public Overridable Sub ClearBaseViews()
        Dim tCount As Integer
        myBaseViews.Clear()
        tCount = myObjs.Count - 1
        For i As Integer = 0 To tCount
            myObjs(i).BaseViews.Clear()
        Next

    End Sub

    ''' <summary>
    ''' Runs over every object without checking Alive, ToBeDetailed or cancellation. Example
    ''' caption: "Generating Cage," plus " Beam 1 of 5" reads "Generating Cage, Beam 1 of 5". It
    ''' returns the enum's default value.
    ''' </summary>
    Public Overrides Function GenerateRebarCage() As FunctionResponse

        Dim tActivity As cActivity
        Dim tCount As Integer
        Dim tPrefix As String

        tActivity = [cApp].ActivityLog.CurrentActivity
        tPrefix = GetObjectCaptionPrefix()
        tCount = myObjs.Count
        For i As Integer = 0 To myObjs.Count - 1
            tActivity.Caption = "Generating Cage," & tPrefix & CStr(i + 1) & " of " & CStr(tCount)
            tActivity.ChangeStatus(FunctionResponse.None)
            Application.DoEvents()
            myObjs(i).GenerateRebarCage()

        Next
    End Function

    ''' <summary>
    ''' Does nothing when the sub model is not to be detailed or has no RC objects. Otherwise a
    ''' section activity and a child activity are opened, each made current in turn so the child
    ''' nests under the section. The rebar schedule is initialised once, then each alive object that
    ''' is to be detailed and has no rebars yet generates them. Cancel sets IsRebarGenerated False
    ''' and returns Cancelled; otherwise it is set True and OK is returned.
    ''' </summary>
    Public Overrides Function GenerateRebars() As FunctionResponse
        Dim tCount As Integer
        Dim i As Integer
        Dim tStatus As FunctionResponse
        tStatus = FunctionResponse.OK
        If ToBeDetailed Then

            Dim tPrefix As String = GetObjectCaptionPrefix()

            If MaterailCount(DetMaterialTypes.RC) > 0 Then

                Dim tSection As cActivity
                tSection = cApp.ActivityLog.AddToCurrent("Generating Rebars, " & myModelType.ToString)
                cApp.ActivityLog.CurrentActivity = tSection

                Dim tActivity As cActivity
                tActivity = cApp.ActivityLog.AddToCurrent(" " & myModelType.ToString)
                cApp.ActivityLog.CurrentActivity = tActivity
                ' Called once, before any object generates rebars in the loop below.
                InitializeRebarSchedule()

                tCount = myObjs.Count
                For i = 0 To myObjs.Count - 1
                    Try
                        ' Objects that already have rebars (IsRebarGenerated) are skipped further
                        ' down, so a second run after a cancel only fills in the rest.
                        If (myObjs(i).Alive And myObjs(i).ToBeDetailed) Then
                            Application.DoEvents()
                            tActivity.Caption = tPrefix & CStr(i + 1) & " of " & CStr(tCount)
                            tActivity.ChangeStatus(FunctionResponse.None)
                            '' NOW CHECK USERINPUT
                            If [cApp].UserAction = UserResponseTypes.Cancel Then
                                tActivity.ChangeStatus(FunctionResponse.Cancelled)
                                tStatus = FunctionResponse.Cancelled
                                Exit For
                            Else

                                If Not myObjs(i).IsRebarGenerated Then
                                    myObjs(i).GenerateRebars()
                                End If

                            End If
                        End If
                    Catch ex As System.Exception
                        ' An exception is reported with the zero-based object index, and the loop
                        ' carries on with the next object. tStatus is not changed, so the sub
                        ' model can still end up marked as generated.
                        cApp.HandleException(ex, "Sub Model", "Can not Generate Rebars,Object-" & _
                                                      i.ToString, ExceptionActions.ShowMessageAndLog)
                    End Try
                Next
                ' The child activity and the section each get the final status. Only a cancel
                ' leads to Cancelled.
                tActivity.ChangeStatus(tStatus)
                If tStatus = FunctionResponse.OK Then

                    IsRebarGenerated = True
                    tSection.ChangeStatus(FunctionResponse.OK)
                    Return FunctionResponse.OK
                Else

                    IsRebarGenerated = False
                    tSection.ChangeStatus(FunctionResponse.Cancelled)
                    Return FunctionResponse.Cancelled
                End If
            End If
        Else
            'RETURN OK BECAUSE NO REBARS WERE NEEDED ON THIS SUBMODEL
            Return FunctionResponse.OK
        End If
    End Function

    ''' <summary>
    ''' Progress captions append the number directly to this prefix. The default " Object" has no
    ''' trailing space, so it gives " Object3 of 10", while BeamsRC gives " Beam 3 of 10". Types not
    ''' listed keep the default.
    ''' </summary>
    Public Overridable Function GetObjectCaptionPrefix() As String
        GetObjectCaptionPrefix = " Object"


        'SELECT CASE THE MODEL TYPE
        Select Case ModelType
            Case Is = DetModelTypes.BeamsRC
                GetObjectCaptionPrefix = " Beam "
            Case Is = DetModelTypes.Slabs
                GetObjectCaptionPrefix = " Slab/Mat "
            Case Is = DetModelTypes.Mats
                GetObjectCaptionPrefix = " Mat "

        End Select
        Return GetObjectCaptionPrefix
    End Function
#End Region


#Region "I/O -------------------------------------------------------"

    ''' <summary>
    ''' Writes nothing at all when no object is alive. Otherwise it writes model type, ID, base
    ''' views and then each alive object nested two tabs deeper. The caption is not written here,
    ''' though ReadFromXML accepts one.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim i As Integer

        If myObjs.AliveCount > 0 Then
            inFile.WriteNodeStart(XMLTag, inTabs)
            inFile.WriteValueLine("ModelType", ModelType.ToString(), inTabs + 1)
            inFile.WriteValueLine("IDName", IDName(), inTabs + 1)
            myBaseViews.WriteToXML(inFile, inTabs + 1)

            'Write out the detailed objects
            inFile.WriteNodeStart("DetailedObjects", inTabs + 1)
            For i = 0 To myObjs.Count - 1
                If myObjs(i).Alive Then
                    myObjs(i).WriteToXML(inFile, inTabs + 2)
                End If
            Next
            inFile.WriteNodeEnd("DetailedObjects", inTabs + 1)
            inFile.WriteNodeEnd(XMLTag, inTabs)
        End If
    End Function

    ''' <summary>
    ''' Reads line by line until EOF, the caller's end tag or this sub model's own closing tag. Tags
    ''' it does not know are passed over. Under Option Compare Text these string cases match
    ''' regardless of case.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim i As Integer

        Do While Not inFile.EOF

            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName"
                    IDName = inFile.ValString
                Case "Caption"
                    MyBase.Caption() = inFile.ValString
                Case "ModelType"
                    Try
                        ' Enum.Parse throws on a name that is not a DetModelTypes member, and such
                        ' a file falls back to Main instead of aborting the read.
                        myModelType = CType([Enum].Parse(GetType(DetModelTypes), inFile.ValString), DetModelTypes)
                    Catch ex As System.Exception
                        myModelType = DetModelTypes.Main
                    End Try
                Case "DetBaseViews"
                    myBaseViews.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' Views read from file are re-pointed at this sub model, the same binding
                    ' ConnectToPreviousModel applies to copied views.
                    For i = 0 To myBaseViews.Count - 1
                        myBaseViews(i).DetailedObject() = Me
                    Next
                Case "DetailedObjects"
                    ReadDetObjectsFromXML(inFile, inFile.TagTextEnd)
                Case inEndTag
                    Exit Do
                Case "/" & XMLTag
                    Exit Do
            End Select
        Loop
    End Function

    ''' <summary>
    ''' Creates the object class named by each tag, lets it read up to its own closing tag, sets its
    ''' parent and appends it, so file order becomes collection order. Unrecognised tags create
    ''' nothing and are skipped.
    ''' </summary>
    Private Sub ReadDetObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
        Dim tObj As cDetailedObject
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            tObj = Nothing
            Select Case inFile.TagText
                Case "DetObjBeamHRS"
                    tObj = New cDetObjBeamHRS
                Case "DetObjBeamRC"
                    tObj = New cDetObjBeamRC
                Case "DetObjColumnStackHRS"
                    tObj = New cDetObjColumnStackHRS
                Case "DetObjColumnStackRC"
                    tObj = New cDetObjColumnStackRC
                Case "DetObjFootingRC"
                    tObj = New cDetObjFootingRC
                Case "DetObjFrame"
                    tObj = New cDetObjFrame
                Case "DetObjMatRC"
                    tObj = New cDetObjMatRC
                Case "DetObjSlabRC"
                    tObj = New cDetObjSlabRC
                Case "DetObjWallGroupRC"
                    tObj = New cDetObjWallGroupRC
                Case "DetObjWallStackRC"
                    tObj = New cDetObjWallStackRC
                Case "DetObjTendon"
                    tObj = New cDetObjTendon
                Case inEndTag
                    Exit Do
            End Select
            If Not tObj Is Nothing Then
                tObj.ReadFromXML(inFile, inFile.TagTextEnd)
                tObj.Parent = Me
                myObjs.Add(tObj, "")
            End If
        Loop
    End Sub

#End Region
    ''' <summary>
    ''' Forwards to every object in turn and always reports OK, whatever the objects return.
    ''' </summary>
    Public Overrides Function ApplyEditedRebarsToCurrent() As FunctionResponse
        Dim k As Integer


        For k = 0 To DetObjects.Count - 1
            myObjs(k).ApplyEditedRebarsToCurrent()
        Next

        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' The stored base flag is recomputed on every read. It is True exactly when the collection
    ''' holds at least one object, alive or not.
    ''' </summary>
    Public Overrides Property IsDetailed() As Boolean
        Get
            MyBase.IsDetailed = False

            If myObjs.Count > 0 Then

                MyBase.IsDetailed = True
            End If

            Return MyBase.IsDetailed
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsDetailed() = True
        End Set
    End Property

    ''' <summary>
    ''' Base view creation is left to the base class, and the result is then tagged with this sub
    ''' model's type.
    ''' </summary>
    Public Overrides Function AddNewBaseView(ByVal inID As String, _
                                             ByVal inCap As String, _
                                             ByVal inType As MemberDetViewTypes, _
                                             ByVal inScaleX As Double, _
                                             ByVal inScaleY As Double, _
                                             ByVal inViewBound As sBounds3D, _
                                             ByVal inViewLine As sLine3D, _
                                             ByVal inViewDir As sPoint3D, _
                                    Optional ByVal inSubType As String = "") As cDetBaseView
        AddNewBaseView = MyBase.AddNewBaseView(inID, inCap, inType, inScaleX, inScaleY, inViewBound, inViewLine, inViewDir, inSubType)
        AddNewBaseView.DetModelType = ModelType
    End Function


    ''' <summary>
    ''' The base implementation of this hook does nothing and returns the enum's default value.
    ''' </summary>
    Public Overridable Function ExandObjetGroup(ByVal inObj As cDetailedObject, ByVal inExpIDList() As String) As FunctionResponse

    End Function
    'GENERATE FRAMING VIEWS FROM DEFINED 2D GRID SYSTEM ON THE STORY


#Region "Framing Views-------------------------------------------------------------"
    ''' <summary>
    ''' Draws the steel and then RC column stacks of the story held in inView.Tag over the plan grid
    ''' systems scaled to the view. A stack whose top story is this story is drawn as hidden lines
    ''' without a label. A stack passing through the story is drawn as a filled area with its
    ''' caption, plus its sequence ID when preferences ask for it.
    ''' </summary>
    Protected Function GenerateColumnFramingView(ByVal inView As cDetBaseView) As FunctionResponse

        Dim i As Integer
        Dim tMaxX As Double
        Dim tOffSet As Double
        Dim tPerVOf As Double
        Dim j As Integer
        Dim tView As New sView2D("Test")
        Dim tStory As Integer = CType(inView.Tag, Integer)
        tOffSet = cAppDet.PrefMain.Drg.Setup.TextGapInModelUnits()

        tView.GridSystems = cAppDet.DetModel.GetPlanGridSystems()
        For j = 1 To tView.GridSystems.Count()
            tView.GridSystems.GridSys(j).SetScaleFactor(inView.ScaleX)
        Next
        'FOR THE STACK FRAMING PLANS
        Dim tCList As cDetailedSubModel = cAppDet.DetModel(DetModelTypes.ColumnsHRS)
        Dim tCListRC As cDetailedSubModel = cAppDet.DetModel(DetModelTypes.ColumnsRC)   'ColumnsRC
        Dim tDetCol As cDetObjColumnStackHRS
        Dim tSDCol As sEDColumnStackHRS
        Dim tDrawObjs As cDetailedObjects
        Dim tStackCount As Integer
        Dim tSrtPolys As sPolygons2D
        Dim tPt As sPoint2D
        If Not tCList Is Nothing Then
            tDrawObjs = tCList.DetObjects
            Dim p As Boolean = cAppDet.PrefMain.Memb.ColumnHRS.PlanDispSeqID
            tStackCount = tDrawObjs.Count
            For i = 0 To tStackCount - 1
                tDetCol = tDrawObjs(i)
                tSDCol = tDetCol.SDColumnObject()
                ' Worked range: a stack with LowestStoryID 5 and TopStoryID 2 is drawn for stories
                ' 2 to 6. At story 3, 6 >= 3 and 2 <= 3; at story 7, 6 >= 7 fails; at story 1, 2
                ' <= 1 fails.
                If tSDCol.LowestStoryID + 1 >= tStory And tSDCol.TopStoryID <= tStory Then
                    Dim tAngle As Double
                    tAngle = tSDCol.GetBaseAngle()
                    tAngle = tAngle + 90
                    tSrtPolys = tSDCol.GeneratePlanPolygons()
                    tPt = tSDCol.CLine.Pt1.ToPoint2D()
                    ' The plan polygons are turned by minus (base angle + 90) degrees. A base
                    ' angle of -90 gives zero and the rotation is skipped.
                    If Not tAngle = 0.0 Then
                        tSrtPolys.Rotate(-tAngle)
                    End If
                    tSrtPolys.AssignDispTag(RCDetViewItems.ColumnXS.ToString())

                    ' Bounds are taken after rotation but before the move, so tCen is relative to
                    ' the column's own origin and the label offset below works at any location.
                    Dim tCen As sBounds2D = New sBounds2D(0)
                    tSrtPolys.UpdateBounds(tCen)
                    tSrtPolys.Move(tPt.X, tPt.Y)
                    If tSDCol.TopStoryID = tStory Then
                        Dim tLines As sLines2D
                        tLines = tSrtPolys.GetLines()
                        tLines.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                        Dim n As Integer
                        For n = 1 To tLines.Count()
                            tLines.Lines(n).Hidden = True
                        Next
                        tView.Lines.Add(tLines)
                    Else


                        Dim tCNam As String = tDetCol.Caption()
                        If p Then
                            tCNam = tCNam & "(" & tDetCol.SequenceID & ")"

                        End If

                        ' The label point starts at the column's first centre-line point and is
                        ' shifted in Y using the lower bound of the rotated section.
                        tMaxX = tCen.MinY - tPerVOf


                        tPt.Move(0, tMaxX)


                        Dim tTB As New sTextBox(tCNam, tPt, 0)
                        tTB.DisplayTag = RCDetViewItems.ColumnNo.ToString()
                        tView.Annotations.Add(tTB)
                        tView.Areas.Add(tSrtPolys)
                    End If
                End If
            Next
        End If
        '=============================================================
        'RC COLUMNS
        If Not tCListRC Is Nothing Then
            Dim tDrawObjsRC As cDetailedObjects
            Dim tPolys As sPolygons2D
            Dim tDetColRC As cDetObjColumnStackRC
            Dim tSDColumnRC As sEDColumnStack
            tDrawObjsRC = tCListRC.DetObjects
            Dim p As Boolean = cAppDet.PrefMain.Memb.ColumnRC.PlanDispSeqID
            tStackCount = tDrawObjsRC.Count
            For i = 0 To tStackCount - 1
                tPolys = New sPolygons2D(0)
                tDetColRC = tDrawObjsRC(i)
                tSDColumnRC = tDetColRC.SDColumnObject()
                ' Uses the same story range and top-story rule as the steel stacks above.
                If tSDColumnRC.LowestStoryID + 1 >= tStory And tSDColumnRC.TopStoryID <= tStory Then
                    Dim tAngle As Double
                    tAngle = tSDColumnRC.GetBaseAngle()
                    tAngle = tAngle + 90
                    tPolys = tSDColumnRC.GeneratePlanPolygons()
                    Dim tPtRC As sPoint2D = tSDColumnRC.CLine.Pt1.ToPoint2D()
                    If Not tAngle = 0.0 Then
                        tPolys.Rotate(-tAngle)
                    End If
                    tPolys.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                    Dim tCen As sBounds2D = New sBounds2D(0)
                    tPolys.UpdateBounds(tCen)
                    tPolys.Move(tPtRC.X, tPtRC.Y)

                    If tSDColumnRC.TopStoryID = tStory Then

                        Dim tLines As sLines2D
                        tLines = tPolys.GetLines()
                        tLines.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                        Dim n As Integer
                        For n = 1 To tLines.Count()
                            tLines.Lines(n).Hidden = True
                        Next
                        tView.Lines.Add(tLines)

                    Else

                        Dim tCNam As String = tDetColRC.Caption()
                        If p Then
                            tCNam = tCNam & "(" & tDetColRC.SequenceID & ")"
                        End If

                        tMaxX = tCen.MinY - tPerVOf


                        tPtRC.Move(0, tMaxX)

                        Dim tTB As New sTextBox(tCNam, tPtRC, 0)
                        tTB.DisplayTag = RCDetViewItems.ColumnNo.ToString()
                        tView.Annotations.Add(tTB)
                        tView.Areas.Add(tPolys)
                    End If
                End If
            Next
        End If

        ' The caption and the finished drawing are stored on inView, which is how the result
        ' reaches the caller.
        tView.Caption.MainText = inView.Caption
        tView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.View2D = tView
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Builds a story plan by merging sub-views in this order: slab outlines (only with fine
    ''' detailing), steel columns, RC columns, walls, steel beams and RC beams. Each generator is
    ''' called only when its sub model exists, so none of them is reached in the case where it would
    ''' return Nothing.
    ''' </summary>
    Protected Function GenerateBeamFramingView(ByVal inView As cDetBaseView) As FunctionResponse
        'USE GRID SYSTEM TO DRAW!!!!
        Dim tBeamList As cDetailedSubModel
        Dim tBeamRCList As cDetailedSubModel
        Dim tColHList As cDetailedSubModel
        Dim tColRCList As cDetailedSubModel
        Dim tWall As cDetailedSubModel
        Dim tSlab As cDetailedSubModel
        Dim tView As New sView2D("Test")

        tView.GridSystems = cAppDet.DetModel.GetPlanGridSystems()
        Dim j As Integer
        For j = 1 To tView.GridSystems.Count()
            tView.GridSystems.GridSys(j).SetScaleFactor(inView.ScaleX)
        Next
        tBeamList = cAppDet.DetModel(DetModelTypes.BeamsHRS)
        tBeamRCList = cAppDet.DetModel(DetModelTypes.BeamsRC)
        tColHList = cAppDet.DetModel(DetModelTypes.ColumnsHRS)
        tColRCList = cAppDet.DetModel(DetModelTypes.ColumnsRC)
        tWall = cAppDet.DetModel(DetModelTypes.WallGroup)
        tSlab = cAppDet.DetModel(DetModelTypes.Slabs)
        '==============================================================================================================
        'ADD SLABS TO PLAN
        '==============================================================================================================
        If cAppDet.Detailer.UseFineDetailing() Then
            ' A failure while drawing the slab outline is swallowed, so the rest of the framing
            ' plan is still produced.
            Try

                tView.Add(GenSlabOutlinePlan(inView))
            Catch ex As System.Exception

            End Try
        End If
        If Not tColHList Is Nothing Then
            tView.Add(GenColHRSFramingView(inView))
        End If
        If Not tColRCList Is Nothing Then
            tView.Add(GenColRCFramingView(inView))
        End If
        If Not tWall Is Nothing Then
            tView.Add(GenWallRCFramingView(inView))
        End If

        If Not tBeamList Is Nothing Then
            tView.Add(GenBeamHRSFramingView(inView))
        End If
        If Not tBeamRCList Is Nothing Then
            tView.Add(GenBeamRCFramingView(inView))
        End If

        tView.Caption.MainText = inView.Caption
        tView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.View2D = tView
        Return FunctionResponse.OK
    End Function


    ''' <summary>
    ''' The view is finalized once so its bounds are known, grid systems are then chosen for those
    ''' bounds and scaled, and the view is finalized again. Choosing grids before the footings are
    ''' added would have no bounds to work from.
    ''' </summary>
    Protected Function GenerateFootingFramingView(ByVal inView As cDetBaseView) As FunctionResponse

        'USE GRID SYSTEM TO DRAW!!!!
        Dim tFtingList As cDetailedSubModel
        Dim tView As New sView2D("Test")
        tFtingList = cAppDet.DetModel(DetModelTypes.Footings)
        If Not tFtingList Is Nothing Then
            tView.Add(GenFootingRCFramingView(inView))
        End If
        tView.FinalizeView()
        tView.GridSystems = cAppDet.DetModel.GetPlabGridSystems(tView.Bounds)
        Dim j As Integer
        For j = 1 To tView.GridSystems.Count()
            tView.GridSystems.GridSys(j).SetScaleFactor(inView.ScaleX)
        Next
        tView.FinalizeView()
        tView.Caption.MainText = inView.Caption
        tView.Caption.MainDispTag = RCDetViewItems.ViewCaption.ToString()
        inView.View2D = tView
        Return FunctionResponse.OK
    End Function
    ''' <summary>
    ''' Draws the steel beams of the view's story as centre lines cut back at each end, with labels
    ''' chosen by the steel beam preferences. The arrays are sized for every beam and filled from
    ''' index 1 through separate counters, then trimmed to the counts used. Composite beams reserve
    ''' four annotation slots each, which is why tAnnDesc1 holds four times the beam count.
    ''' </summary>
    Private Function GenBeamHRSFramingView(ByVal inView As cDetBaseView) As sView2D
        'USE GRID SYSTEM TO DRAW!!!!
        Dim tBeamList As cDetailedSubModel
        Dim tDrawObjs As cDetailedObjects

        tBeamList = cAppDet.DetModel(DetModelTypes.BeamsHRS)
        If Not tBeamList Is Nothing Then
            Dim tView As New sView2D("Test")
            Dim tDBCount As Integer
            Dim i As Integer
            Dim tAl As Integer = 0
            Dim tTxtD As Integer = 0
            Dim tTxtC As Integer = 0
            Dim tTxtD2 As Integer = 0
            Dim tT2 As Integer = 0

            tDrawObjs = tBeamList.DetObjects
            tDBCount = tDrawObjs.Count
            Dim tDetBeam As cDetObjBeamHRS
            Dim tSDBeam As sEDBeamHRS
            Dim tLines As New sLines2D(tDBCount)
            Dim tAnnDesc As New sAnnotations2D(tDBCount)
            Dim tAnnNo As New sAnnotations2D(tDBCount)
            Dim tAnnDesc1 As New sAnnotations2D(tDBCount * 4)
            Dim tStoryElev As Double
            Dim tTextGap As Double
            Dim tStory As Integer = CType(inView.Tag, Integer)
            tStoryElev = cAppDet.DetModel.Storys()(tStory).Elevation
            tTextGap = cAppDet.PrefMain.Tol.Beams.DrawGapFromCol
            Dim tBPref As sDOPrefBeamHRS
            tBPref = cAppDet.PrefMain.Memb.BeamHRS
            Dim p As Boolean = cAppDet.PrefMain.Memb.BeamHRS.PlanDispSeqID
            For i = 0 To tDBCount - 1
                If tDrawObjs(i).StoryID = tStory Then
                    tAl = tAl + 1
                    tDetBeam = tDrawObjs(i)
                    tSDBeam = tDetBeam.SDBeamObject
                    tLines(tAl) = tSDBeam.CLine.ToLine2D
                    Dim tTxtGap As Double
                    tTxtGap = cAppDet.PrefMain.Drg.Setup.TextLengthInModelUnits(8, 1)
                    Dim tSecN As String
                    tSecN = tDetBeam.SDBeamObject.XSection.IDName
                    Dim tAngle As Double
                    Dim tLength As Double
                    tLength = tLines(tAl).Length
                    tAngle = tLines(tAl).AngleDeg
                    Dim tOff1 As Double
                    Dim tOff2 As Double
                    tOff1 = tSDBeam.Offset1 + tTextGap
                    tOff2 = tSDBeam.Offset2 + tTextGap
                    ' Each end is shrunk by its offset plus the gap, but only if enough length
                    ' remains. Example: length 10, offsets 0.5 and 0.5, gap 0.2 give 0.7 per end
                    ' and a threshold of 1.8, so the drawn line is 8.6 long. A beam of length 1.5
                    ' is left whole.
                    If tLength > tOff1 + tOff2 + tTextGap * 2 Then
                        tLines.Lines(tAl).ExpandShrink(-tOff1, -tOff2, False)
                    End If
                    tLines.Lines(tAl).DispTag = RCDetViewItems.BeamFraming.ToString()
                    Dim tBeamTxt As String

                    ' The composite labelling applies only when the preference is on, the beam is
                    ' composite and it is longer than five times tTxtGap, the text length from
                    ' TextLengthInModelUnits(8, 1).
                    If tBPref.PlanDispComposite = True And tLength > tTxtGap * 5 And tSDBeam.IsComposite = True Then
                        ' The counter advances by four for each composite beam. Slots tTxtD-3 to
                        ' tTxtD take the description at mid-span, the left reaction at a quarter,
                        ' the camber at half and the right reaction at three quarters. Slots whose
                        ' preference is off stay Nothing.
                        tTxtD = tTxtD + 4
                        tBeamTxt = ""
                        If tBPref.PlanDisplayBeamID = True Then
                            tBeamTxt = tDrawObjs(i).Caption()
                        End If
                        If p Then
                            tBeamTxt = tBeamTxt & "(" & tDrawObjs(i).SequenceID & ")"
                        End If
                        If tBPref.PlanDisplaySectionID = True Then
                            tBeamTxt = tBeamTxt & " " & tSecN
                        End If

                        If tBPref.PlanDispFy = True Then
                            tBeamTxt = tBeamTxt & "  Fy=" & _
                                    cApp.WorkUnits.ConvertUnitAndFormatNumber(tSDBeam.CompFy, DataTypes.Stress)
                        End If
                        '=============================================================
                        'STUD LAYOUT
                        '=============================================================
                        If tBPref.PlanDispBolts Then
                            tBeamTxt = tBeamTxt & "  (" & tSDBeam.StudLayout & ")"
                        End If
                        tAnnDesc1.Items(tTxtD - 3) = New sTextBox(tBeamTxt, tLines(tAl).GetMidPoint, tAngle, RCDetViewItems.MemberDesc.ToString())

                        If tBPref.PlanDispReactions Then
                            tBeamTxt = cApp.WorkUnits.ConvertUnitAndFormatNumber(tSDBeam.ReacLeft, DataTypes.Force)
                            tAnnDesc1.Items(tTxtD - 2) = New sTextBox(tBeamTxt, tLines(tAl).GetPointAtXFraction(0.25), tAngle, RCDetViewItems.MembDataDn.ToString())

                        End If
                        If tBPref.PlanDispCamber Then
                            tBeamTxt = "C=" & cApp.WorkUnits.ConvertUnitAndFormatNumber(tSDBeam.Camber, DataTypes.XSSize)

                            tAnnDesc1.Items(tTxtD - 1) = New sTextBox(tBeamTxt, tLines(tAl).GetPointAtXFraction(0.5), tAngle, RCDetViewItems.MembDataDn.ToString())
                        End If
                        If tBPref.PlanDispReactions Then
                            tBeamTxt = cApp.WorkUnits.ConvertUnitAndFormatNumber(tSDBeam.ReacRight, DataTypes.Force)

                            tAnnDesc1.Items(tTxtD) = New sTextBox(tBeamTxt, tLines(tAl).GetPointAtXFraction(0.75), tAngle, RCDetViewItems.MembDataDn.ToString())
                        End If
                    Else


                        Dim tBeamID As String = ""
                        Dim tSecNm As String = ""
                        If tBPref.PlanDisplayBeamID = True Then
                            tBeamID = tDrawObjs(i).Caption()
                            If p Then
                                tBeamID = tBeamID & "(" & tDrawObjs(i).SequenceID & ")"
                            End If

                        End If
                        If tBPref.PlanDisplaySectionID = True Then
                            tSecNm = tSecN

                        End If
                        Dim tTxtByBID As Double
                        Dim tTxtBySID As Double
                        tTxtByBID = cAppDet.PrefMain.Drg.Setup.TextLengthInModelUnits(8, tBeamID.Length)
                        tTxtBySID = cAppDet.PrefMain.Drg.Setup.TextLengthInModelUnits(8, tSecNm.Length)

                        ' The beam ID and the section name are each placed only when the beam is
                        ' longer than their own text length, so short beams may carry one, both or
                        ' neither.
                        If Not tBeamID = "" And tLength > tTxtByBID Then
                            tTxtC = tTxtC + 1
                            tAnnNo.Items(tTxtC) = New sTextBox(tBeamID, tLines(tAl).GetMidPoint, tAngle, RCDetViewItems.BeamNo.ToString())
                        End If
                        If Not tSecNm = "" And tLength > tTxtBySID Then

                            tTxtD2 = tTxtD2 + 1
                            tAnnDesc.Items(tTxtD2) = New sTextBox(tSecNm, tLines(tAl).GetMidPoint, tAngle, RCDetViewItems.MemberDesc.ToString())
                        End If

                    End If
                End If

            Next


            ' Trims each array to the entries actually filled. A story with no steel beams leaves
            ' every array at upper bound zero.
            ReDim Preserve tLines.Lines(tAl)
            ReDim Preserve tAnnNo.Items(tTxtC)
            ReDim Preserve tAnnDesc.Items(tTxtD2)
            ReDim Preserve tAnnDesc1.Items(tTxtD)
            tLines.AssignDispTag(RCDetViewItems.BeamFraming.ToString())
            tView.Lines.Add(tLines)
            tView.Annotations.Add(tAnnNo)
            tView.Annotations.Add(tAnnDesc)
            tView.Annotations.Add(tAnnDesc1)
            Return tView
        End If

    End Function

    ''' <summary>
    ''' Like the column framing view, but without labels. Stacks topping out at this story become
    ''' hidden lines, and others become ColumnXS areas. Returns Nothing when there is no RC column
    ''' sub model.
    ''' </summary>
    Private Function GenColRCFramingView(ByVal inView As cDetBaseView) As sView2D
        Dim tCount As Integer
        Dim tStory As Integer
        Dim tColList As cDetailedSubModel
        Dim tDrawObjs As cDetailedObjects
        tColList = cAppDet.DetModel(DetModelTypes.ColumnsRC)

        If tColList Is Nothing Then
            Exit Function
        End If
        Dim tView As New sView2D("Test")
        tDrawObjs = tColList.DetObjects
        tCount = tDrawObjs.Count
        tStory = CType(inView.Tag, Integer)

        Dim tDetCol As cDetObjColumnStackRC
        Dim tSDCol As sEDColumnStack
        Dim tDrawObj As cDetailedObject
        For i As Integer = 0 To tCount - 1
            tDrawObj = tDrawObjs(i)
            tDetCol = tDrawObj
            tSDCol = tDetCol.SDColumnObject()

            ' Uses the same story range as GenerateColumnFramingView: from TopStoryID up to
            ' LowestStoryID + 1 inclusive.
            If tSDCol.LowestStoryID + 1 >= tStory And tSDCol.TopStoryID <= tStory Then
                Dim tSrtPolys As sPolygons2D
                tSrtPolys = tSDCol.GeneratePlanPolygons()
                Dim tPt As sPoint2D
                tPt = tSDCol.CLine.Pt1.ToPoint2D()
                Dim tAngle As Double
                tAngle = tSDCol.GetBaseAngle()
                tAngle = tAngle + 90

                Dim tCen As sBounds2D = New sBounds2D(0)
                tSrtPolys.UpdateBounds(tCen)

                'ROTATE TO ORIGIN
                If Not tAngle = 0.0 Then
                    tSrtPolys.Rotate(-tAngle)
                End If
                tSrtPolys.Move(tPt.X, tPt.Y)

                If tSDCol.TopStoryID = tStory Then

                    Dim tLines As sLines2D
                    tLines = tSrtPolys.GetLines()
                    tLines.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                    Dim n As Integer
                    For n = 1 To tLines.Count()
                        tLines.Lines(n).Hidden = True
                    Next
                    tView.Lines.Add(tLines)

                Else
                    tSrtPolys.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                    tView.Areas.Add(tSrtPolys)
                End If
            End If
        Next
        Return tView


    End Function
    ''' <summary>
    ''' The steel counterpart of GenColRCFramingView, with the same story range, rotation, move and
    ''' top-story rule. Returns Nothing when there is no steel column sub model.
    ''' </summary>
    Private Function GenColHRSFramingView(ByVal inView As cDetBaseView) As sView2D
        'USE GRID SYSTEM TO DRAW!!!!

        Dim i As Integer
        Dim tSDCol As sEDColumnStackHRS
        Dim tDrawObjs As cDetailedObjects
        Dim tColHList As cDetailedSubModel
        tColHList = cAppDet.DetModel(DetModelTypes.ColumnsHRS)
        If tColHList Is Nothing Then
            Exit Function
        End If
        Dim tView As New sView2D("Test")

        tDrawObjs = tColHList.DetObjects
        Dim tCount As Integer = tDrawObjs.Count
        Dim tStory As Integer = CType(inView.Tag, Integer)
        Dim tDetCol As cDetObjColumnStackHRS
        Dim tDrawObj As cDetailedObject
        For i = 0 To tCount - 1
            tDrawObj = tDrawObjs(i)
            tDetCol = tDrawObj
            tSDCol = tDetCol.SDColumnObject()

            If tSDCol.LowestStoryID + 1 >= tStory And tSDCol.TopStoryID <= tStory Then
                Dim tSrtPolys As sPolygons2D
                tSrtPolys = tSDCol.GeneratePlanPolygons()
                Dim tPt As sPoint2D
                tPt = tSDCol.CLine.Pt1.ToPoint2D()
                Dim tAngle As Double
                tAngle = tSDCol.GetBaseAngle()
                tAngle = tAngle + 90

                Dim tCen As sBounds2D = New sBounds2D(0)
                tSrtPolys.UpdateBounds(tCen)

                'ROTATE TO ORIGIN
                If Not tAngle = 0.0 Then
                    tSrtPolys.Rotate(-tAngle)
                End If
                tSrtPolys.Move(tPt.X, tPt.Y)

                If tSDCol.TopStoryID = tStory Then

                    Dim tLines As sLines2D
                    tLines = tSrtPolys.GetLines()
                    tLines.AssignDispTag(RCDetViewItems.ColumnXS.ToString())

                    Dim n As Integer
                    For n = 1 To tLines.Count()
                        tLines.Lines(n).Hidden = True
                    Next

                    tView.Lines.Add(tLines)
                Else
                    tSrtPolys.AssignDispTag(RCDetViewItems.ColumnXS.ToString())
                    tView.Areas.Add(tSrtPolys)

                End If
            End If
        Next
        Return tView
    End Function
    ''' <summary>
    ''' Only wall groups whose StoryID equals the view's story are drawn, each through its own plan
    ''' view, and the results are merged. Returns Nothing when there is no wall group sub model.
    ''' </summary>
    Private Function GenWallRCFramingView(ByVal inView As cDetBaseView) As sView2D
        Dim tView As New sView2D("Test")

        Dim tWallStack As cDetailedSubModel
        Dim tDetColHRS As cDetailedObjects
        Dim tCount As Integer
        Dim tStory As Integer
        tWallStack = cAppDet.DetModel(DetModelTypes.WallGroup)
        If tWallStack Is Nothing Then
            Exit Function
        End If

        tDetColHRS = tWallStack.DetObjects
        tCount = tDetColHRS.Count
        tStory = CType(inView.Tag, Integer)
        For i As Integer = 0 To tCount - 1
            Dim tDetWall As cDetObjWallGroupRC
            tDetWall = tDetColHRS(i)
            If tDetWall.StoryID = tStory Then

                Dim tSDWall As sEDWallGroup
                tSDWall = tDetWall.SDWallObject()
                Dim tWallView As sView2D
                tWallView = tSDWall.GeneratePlanView()
                tView.Add(tWallView)
            End If
        Next
        Return tView
    End Function
    ''' <summary>
    ''' Draws only the first slab found on the view's story, through a temporary PlanNoBars base
    ''' view at the view's scales. Its annotations are then cleared, so just the outline reaches the
    ''' plan. An empty view is returned when there is no slab sub model or no slab on that story.
    ''' </summary>
    Private Function GenSlabOutlinePlan(ByVal inView As cDetBaseView) As sView2D

        Dim tSlabList As cDetailedSubModel
        Dim tDrawObjs As cDetailedObjects
        Dim tStory As Integer
        tSlabList = cAppDet.DetModel(DetModelTypes.Slabs)
        Dim tView As New sView2D("Test")
        If tSlabList Is Nothing Then
            Return tView
        End If
        tDrawObjs = tSlabList.DetObjects
        Dim tSlabCount As Integer = tDrawObjs.Count

        tStory = CType(inView.Tag, Integer)

        For i As Integer = 0 To tSlabCount - 1
            Dim tDetSlab As cDetObjectSlab
            tDetSlab = tDrawObjs(i)

            If tDetSlab.StoryID = tStory Then
                Dim tScaleX As Double
                Dim tScaleY As Double
                tScaleX = inView.ScaleX
                tScaleY = inView.ScaleY

                ' The temporary base view gets a fresh ID but is not added to any view collection
                ' here. It exists only so the slab can generate a drawing.
                Dim tBView As New cDetBaseView(cAppDet.GenerateDetItemID(DetItemTypes.BaseView), "Slab Plan", MemberDetViewTypes.PlanNoBars, tScaleX, tScaleY, tDetSlab)

                tDetSlab.GenerateNewView(tBView)
                Dim tVGen As sView2D
                tVGen = tBView.View2D()
                tVGen.Annotations.Clear()
                tView.Add(tVGen)

                Exit For
            End If
        Next
        Return tView



    End Function

    ''' <summary>
    ''' The RC beams of the view's story (its Tag) as centre lines cut back at the supports like the
    ''' steel beams, each with its caption (and sequence ID when the preferences ask) along its
    ''' middle. Returns Nothing when there is no RC beam sub model.
    ''' </summary>
    Private Function GenBeamRCFramingView(ByVal inView As cDetBaseView) As sView2D
        Dim tBeamList As cDetailedSubModel
        Dim tDrawObjs As cDetailedObjects

        tBeamList = cAppDet.DetModel(DetModelTypes.BeamsRC)
        If tBeamList Is Nothing Then
            Exit Function
        End If
        Dim tView As New sView2D("Test")
        tDrawObjs = tBeamList.DetObjects
        Dim tDBCount As Integer = tDrawObjs.Count
        Dim tAl As Integer = 0
        ' Both arrays are sized for every RC beam and share the counter tAl, because every beam on
        ' the story gets a line and a label. They are trimmed after the loop.
        Dim tLines As New sLines2D(tDBCount)
        Dim tAnnNo As New sAnnotations2D(tDBCount)
        Dim tStory As Integer = CType(inView.Tag, Integer)
        Dim tTextGap As Double = cAppDet.PrefMain.Tol.Beams.DrawGapFromCol
        Dim p As Boolean = cAppDet.PrefMain.Memb.BeamRC.PlanDispSeqID
        Dim tDetBeam As cDetObjBeamRC
        Dim tSDBeam As sSDRCContBeam
        For i As Integer = 0 To tDBCount - 1
            If tDrawObjs(i).StoryID = tStory Then
                tAl = tAl + 1
                tDetBeam = tDrawObjs(i)
                tSDBeam = tDetBeam.SDBeamObject
                tLines(tAl) = tSDBeam.CLine
                ' The model's centre line is built point by point and never made alive; a dead
                ' line is neither drawn nor saved with the view.
                tLines.Lines(tAl).Alive = True
                Dim tLength As Double = tLines(tAl).Length
                Dim tOff1 As Double = tSDBeam.Offset1 + tTextGap
                Dim tOff2 As Double = tSDBeam.Offset2 + tTextGap
                ' Uses the same cut-back rule as the steel beams: offset plus gap at each end,
                ' only when more than both of those plus two gaps remain.
                If tLength > tOff1 + tOff2 + tTextGap * 2 Then
                    tLines.Lines(tAl).ExpandShrink(-tOff1, -tOff2, False)
                End If
                Dim tBeamID As String = tDetBeam.Caption()
                If p Then
                    tBeamID = tBeamID & "(" & tDetBeam.SequenceID & ")"
                End If
                ' The label sits at the midpoint of the shortened line, turned to the line's
                ' angle.
                tAnnNo.Items(tAl) = New sTextBox(tBeamID, tLines(tAl).GetMidPoint, tLines(tAl).AngleDeg, RCDetViewItems.BeamNo.ToString())
            End If
        Next
        ReDim Preserve tLines.Lines(tAl)
        ReDim Preserve tAnnNo.Items(tAl)
        tLines.AssignDispTag(RCDetViewItems.BeamFraming.ToString())
        tView.Lines.Add(tLines)
        tView.Annotations.Add(tAnnNo)
        Return tView
    End Function

    ''' <summary>
    ''' Every footing's outline in plan (the mid-planes of its slab outlines) with its caption (and
    ''' sequence ID when the preferences ask) at the middle of its first outline. Returns Nothing
    ''' when there is no footing sub model.
    ''' </summary>
    Private Function GenFootingRCFramingView(ByVal inView As cDetBaseView) As sView2D
        Dim tFtingList As cDetailedSubModel
        Dim tDrawObjs As cDetailedObjects

        tFtingList = cAppDet.DetModel(DetModelTypes.Footings)
        If tFtingList Is Nothing Then
            Exit Function
        End If
        Dim tView As New sView2D("Test")
        tDrawObjs = tFtingList.DetObjects
        Dim p As Boolean = cAppDet.PrefMain.Memb.Footing.ShowSeqID
        Dim tDetFooting As cDetObjFootingRC
        Dim tSDObj As sSDSlabObject
        For i As Integer = 0 To tDrawObjs.Count - 1
            tDetFooting = tDrawObjs(i)
            tSDObj = tDetFooting.SDSlabObject
            Dim tCount As Integer = tSDObj.Slabs.Count
            ' A footing with no slabs is skipped entirely and gets neither an outline nor a label.
            If tCount > 0 Then
                Dim tPolys As New sPolygons2D(tCount)
                For k As Integer = 1 To tCount
                    tPolys.Polygons(k) = tSDObj.Slabs.Item(k).MidPlane.Duplicate()
                Next
                tPolys.AssignDispTag(RCDetViewItems.FootingOL.ToString())
                tView.Areas.Add(tPolys)

                Dim tCen As sBounds2D = New sBounds2D(0)
                ' The label is centred on the bounds of the first slab's mid-plane only, even when
                ' the footing has several slabs.
                tSDObj.Slabs.Item(1).MidPlane.UpdateBounds(tCen)
                Dim tCNam As String = tDetFooting.Caption()
                If p Then
                    tCNam = tCNam & "(" & tDetFooting.SequenceID & ")"
                End If
                Dim tTB As New sTextBox(tCNam, tCen.GetMidPoint, 0)
                tTB.DisplayTag = RCDetViewItems.FootingNo.ToString()
                tView.Annotations.Add(tTB)
            End If
        Next
        Return tView
    End Function
#End Region

    ''' <summary>
    ''' Fills a tree node for this sub model and returns NotOK only when the object collection is
    ''' Nothing. With no objects, the node is left untouched and OK is returned. Otherwise it sets
    ''' the text and Tag, then adds one child for each alive base view, named after the parent plus
    ''' "_BV" and the index. Except for footings, the masters that are detailed are then listed,
    ''' grouped under an "Individual ..." node when base views are wanted, or directly under inNode
    ''' when they are not.
    ''' </summary>
    Public Overrides Function UpdateTreeNode(ByVal inNode As System.Windows.Forms.TreeNode, Optional ByVal inAddBaseViews As Boolean = True) As FunctionResponse
        If myObjs Is Nothing Then Return FunctionResponse.NotOK

        Dim i, j As Integer
        Dim tBVNode As System.Windows.Forms.TreeNode
        Dim tAddString As String
        ' When base views are not wanted, tAddString stays Nothing and adds nothing to the node
        ' texts.
        If inAddBaseViews Then
            tAddString = " Views"
        End If

        If myObjs.Count = -111 Then

            'Add the IDName of the dependent object to the tree node
            If Caption = "" Then
                Caption = ModelType.ToString()
            End If
            inNode.Text = Caption & tAddString

            'Store the pointer to the subassemblyobject of this tree node
            inNode.Tag = Me

            'Update BaseViews
            If Not MyBase.myBaseViews Is Nothing Then
                For i = 0 To MyBase.myBaseViews.Count - 1
                    tBVNode = inNode.Nodes.Add(MyBase.myBaseViews(i).Caption)
                    tBVNode.Name = inNode.Name & "_BV" & i
                    MyBase.myBaseViews(i).UpdateTreeNode(tBVNode)
                Next
            End If
            'Change the name of the object tree node
            If DetObjects(0).IsMaster And DetObjects(0).IsDetailed Then
                If DetObjects(0).Caption = "" Then
                    DetObjects(0).Caption = DetObjects(0).MemberType.ToString()
                End If
                myObjs(0).UpdateTreeNode(inNode, inAddBaseViews)
                inNode.Text = Caption & tAddString
            End If
            Return FunctionResponse.OK
        End If
        'Add the IDName of the dependent object to the tree node
        If myObjs.Count() >= 1 Then
            If Caption = "" Then
                Caption = ModelType.ToString
            End If
            inNode.Text = Caption & tAddString

            'Store the pointer to the subassemblyobject of this tree node
            inNode.Tag = Me

            'Update BaseViews
            If MyBase.myBaseViews IsNot Nothing And inAddBaseViews Then
                For i = 0 To MyBase.myBaseViews.Count - 1
                    If myBaseViews(i).Alive Then
                        tBVNode = inNode.Nodes.Add(MyBase.myBaseViews(i).Caption)
                        tBVNode.Name = inNode.Name & "_BV" & i
                        MyBase.myBaseViews(i).UpdateTreeNode(tBVNode)
                    End If
                Next
            End If

            '
            ' Update the tree section for each of the master detObjects
            Dim tCount As Integer
            Dim tITreeNode As System.Windows.Forms.TreeNode
            'Do not include footings since its behavior is different
            Select Case myModelType
                ' Footing sub models show only their own base views here, with no per-object
                ' nodes.
                Case DetModelTypes.Footings
                    'Do nothing

                Case Else
                    If myObjs IsNot Nothing Then
                        tCount = myObjs.Count
                        If tCount > 0 Then
                            If inAddBaseViews Then
                                tITreeNode = inNode.Nodes.Add("Individual " & Caption & tAddString)
                                ' The grouping node's Tag holds the whole object collection, while
                                ' each child's Tag is set by the object's own UpdateTreeNode.
                                tITreeNode.Tag = myObjs
                                tITreeNode.Name = inNode.Name & "_Objects"
                                For j = 0 To tCount - 1
                                    If myObjs(j).IsMaster And myObjs(j).IsDetailed Then
                                        If myObjs(j).Caption = "" Then
                                            ' An unnamed master gets its member type plus its
                                            ' 1-based position. For example, the third object with
                                            ' member type Beam becomes "Beam3".
                                            myObjs(j).Caption = myObjs(j).MemberType.ToString() & (j + 1)
                                        End If
                                        Dim tTreeNode As System.Windows.Forms.TreeNode = tITreeNode.Nodes.Add(myObjs(j).Caption)
                                        tTreeNode.Name = inNode.Name & "_Obj" & j
                                        myObjs(j).UpdateTreeNode(tTreeNode, inAddBaseViews)

                                    End If
                                Next
                            Else
                                Dim tTiTreeNode As System.Windows.Forms.TreeNode
                                For j = 0 To tCount - 1
                                    If myObjs(j).IsMaster And myObjs(j).IsDetailed Then
                                        If myObjs(j).Caption = "" Then
                                            myObjs(j).Caption = myObjs(j).MemberType.ToString() & (j + 1)
                                        End If
                                        tTiTreeNode = inNode.Nodes.Add(myObjs(j).Caption)
                                        tTiTreeNode.Name = inNode.Name & "_Obj" & j
                                        myObjs(j).UpdateTreeNode(tTiTreeNode, inAddBaseViews)

                                    End If
                                Next
                            End If

                        End If
                    End If
            End Select

        End If
        ' Reached for a non-empty sub model after all children are added, and also when the
        ' collection is empty.
        Return FunctionResponse.OK

    End Function


End Class

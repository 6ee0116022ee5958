' Acts as one graphic object made of many: it owns a list of child objects and forwards drawing,
' mouse events, fitting, scaling and moving to them, while keeping its own selection, z-order and
' projected-bounds bookkeeping. Selection takes two steps. Hit tests fill a pending list, and
' callers then merge that list into the selected list with the Add or Update methods; each
' object's Selected flag is kept alongside that list. The Ent editing methods build new entities
' from a given list and mark originals not alive instead of removing them. They record undo
' entries through UndoList, and UndoEnitityOperation replays those entries; geometric ones first
' set the shared point-merge tolerance on cApp.Tol and reset it afterwards. Under Option Compare
' Text, string equality and Select Case matching in this file ignore case.
Option Compare Text
Imports CSINAControls.GeneralFunctions
Imports CSINAControls.DataFunctions
Imports CSINAControls.GeneralEnums
Imports CSINAControls.Geomplus
Imports CSINAControls.VectorFunctions
Imports CSINAControls.Simplus
Imports CSINAControls.GrPaintFunctions
Imports System.Drawing
Imports CSINAControls.GeometryFunctions
Imports CSINAControls.FileFunctions
Public Class cGraphicModel
    Inherits cGraphicObject

    ''' <summary>
    ''' Master list that drawing, hit testing, mouse forwarding and the bulk transforms iterate;
    ''' replacing it through GrObjects leaves the selection lists untouched, so they can still
    ''' reference objects from the previous list.
    ''' </summary>
    Private myObjs As cGraphicObjects           'List of items belonging to this model
    ''' <summary>
    ''' Objects currently counted as selected, in the order they were appended; FirstSelectedObject
    ''' and LastSelectedObject read its two ends, and the per-object Selected flags are maintained
    ''' separately by each method that adds here.
    ''' </summary>
    Private mySelObjs As cGraphicObjects        'List of selected items belonging to this model
    ''' <summary>
    ''' Only stored and returned through CurrentObject; no other method in this class reads or
    ''' changes it.
    ''' </summary>
    Private myFocusObj As cGraphicObject        'One and only UI focus object belonging to this model
    ''' <summary>
    ''' When true, Draw2D and SelectAtPoint visit objects sorted by their ZOrder values instead of
    ''' by list position.
    ''' </summary>
    Private myUseZOrder As Boolean              'Draw in ZOrder (or not)
    ''' <summary>
    ''' Pending hits from the most recent SelectAtPoint or SelectInRectangle, each of which clears
    ''' it first; its contents reach mySelObjs only through AddNewSelectionToSelection or
    ''' UpdateSelectionFromNewSelection.
    ''' </summary>
    Private myNewSelection As cGraphicObjects   'Newly selected objects to consider
    Private myOldSelection As cGraphicObjects   'Previously seleted objects (to detect change in selection for S/R)
    ''' <summary>
    ''' Read only by the non-z-order branch of SelectAtPoint, where true keeps collecting every
    ''' object under the point instead of stopping at the first hit.
    ''' </summary>
    Private myAllowMultiselect As Boolean = False     'Indicates that hittest should continue after first object is hit
    '
    'Constructors
    Public Sub New()
        ' All lists are created here, so NewSelection, SelectedObjects and the hit tests work on
        ' an empty model before anything has been added.
        myObjs = New cGraphicObjects
        mySelObjs = New cGraphicObjects
        myNewSelection = New cGraphicObjects
        myOldSelection = New cGraphicObjects
        ' The initial projected bounds are the unit square from (0,0) to (1,1); UpdateBounds
        ' starts from whatever ProjectedBounds holds and falls back to it, so this square is the
        ' starting extent of every new model.
        Dim myBounds As sBounds2D
        myBounds.MinX = 0.0
        myBounds.MaxX = 1.0
        myBounds.MinY = 0.0
        myBounds.MaxY = 1.0
        ProjectedBounds = myBounds
    End Sub
    Public Property UseZOrder() As Boolean
        Set(ByVal Value As Boolean)
            myUseZOrder = Value
        End Set
        Get
            UseZOrder = myUseZOrder
        End Get
    End Property
    Public Property AllowMultiSelect() As Boolean
        Set(ByVal Value As Boolean)
            myAllowMultiselect = Value
        End Set
        Get
            AllowMultiSelect = myAllowMultiselect
        End Get
    End Property
    ''' <summary>
    ''' Finds the highest ZOrder in the whole model, then lifts each passed object to one above it;
    ''' with model values 2, 5 and 3 every passed object at 5 or below becomes 6, and one already
    ''' above 5 keeps its value.
    ''' </summary>
    Public Sub SetZOrderToTop(ByVal inObjs As cGraphicObjects)
        Dim i, MaxZ As Integer
        ' Starting at Short.MinValue means an empty model sends every passed object at or below
        ' that value to Short.MinValue + 1.
        MaxZ = Short.MinValue
        For i = 0 To myObjs.Count - 1
            ' Values above the 16-bit range are excluded from the maximum, so the result stays
            ' derived from values that IncreaseZOrder and DecreaseZOrder keep in range.
            If myObjs.Item(i).ZOrder <= Short.MaxValue Then
                MaxZ = Math.Max(MaxZ, myObjs.Item(i).ZOrder)
            End If
        Next i
        For i = 0 To inObjs.Count - 1
            If inObjs.Item(i).ZOrder <= MaxZ Then inObjs.Item(i).ZOrder = MaxZ + 1
        Next i
    End Sub
    ''' <summary>
    ''' Raises each passed object by one step; an object already at Short.MaxValue is left as is, so
    ''' repeated calls never push a value past the 16-bit range.
    ''' </summary>
    Public Sub IncreaseZOrder(ByVal inObjs As cGraphicObjects)
        Dim i As Integer
        For i = 0 To inObjs.Count - 1
            If inObjs.Item(i).ZOrder < Short.MaxValue Then inObjs.Item(i).ZOrder += 1
        Next i
    End Sub
    ''' <summary>
    ''' Lowers each passed object by one step; an object already at Short.MinValue is left as is, so
    ''' repeated calls never push a value below the 16-bit range.
    ''' </summary>
    Public Sub DecreaseZOrder(ByVal inObjs As cGraphicObjects)
        Dim i As Integer
        For i = 0 To inObjs.Count - 1
            If inObjs.Item(i).ZOrder > Short.MinValue Then inObjs.Item(i).ZOrder -= 1
        Next i
    End Sub
    ''' <summary>
    ''' Mirror of SetZOrderToTop: with model values 2, 5 and 3 every passed object at 2 or above
    ''' becomes 1, so it sorts first and is drawn underneath the rest.
    ''' </summary>
    Public Sub SetZOrderToBotttom(ByVal inObjs As cGraphicObjects)
        Dim i, MinZ As Integer
        ' Starting at Short.MaxValue means an empty model sends every passed object to
        ' Short.MaxValue - 1 unless it was already lower.
        MinZ = Short.MaxValue
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).ZOrder >= Short.MinValue Then
                MinZ = Math.Min(MinZ, myObjs.Item(i).ZOrder)
            End If
        Next i
        For i = 0 To inObjs.Count - 1
            If inObjs.Item(i).ZOrder >= MinZ Then inObjs.Item(i).ZOrder = MinZ - 1
        Next i
    End Sub

    ''' <summary>
    ''' Makes every object visible, including ones whose Alive flag is false; drawing still skips
    ''' those because it checks Alive as well.
    ''' </summary>
    Public Overridable Function ShowAll() As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Visible = True
        Next i
    End Function
    ''' <summary>
    ''' Visibility follows each object's own Selected flag rather than membership of mySelObjs, so
    ''' an object flagged selected but missing from the list is still shown.
    ''' </summary>
    Public Overridable Function ShowSelected() As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Visible = myObjs.Item(i).Selected
        Next i
    End Function
    ''' <summary>
    ''' Inverse of ShowSelected: each object's visibility is set to the opposite of its Selected
    ''' flag, so flagged objects are hidden and all others shown.
    ''' </summary>
    Public Overridable Function HideSelected() As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Visible = Not myObjs.Item(i).Selected
        Next i
    End Function
    ''' <summary>
    ''' Deletion is only a flag: each member of the selected list is marked not alive but remains in
    ''' both lists, and drawing, hit testing and mouse forwarding skip it from then on.
    ''' </summary>
    Public Overridable Function DeleteSelected() As Boolean
        Dim i As Integer
        For i = 0 To mySelObjs.Count - 1
            mySelObjs(i).Alive = False
        Next
    End Function
    ''' <summary>
    ''' Empties the object list only; the selected, pending and focus references are left as they
    ''' were.
    ''' </summary>
    Public Overridable Function Initialize() As Boolean
        myObjs.Clear()
    End Function
    Public Property GrObjects() As cGraphicObjects
        Get
            GrObjects = myObjs
        End Get
        Set(ByVal Value As cGraphicObjects)
            myObjs = Value
        End Set
    End Property
    ''' <summary>
    ''' Gives the pending hits gathered by the last SelectAtPoint or SelectInRectangle so a caller
    ''' can inspect them before merging.
    ''' </summary>
    Public Function NewSelection() As cGraphicObjects
        NewSelection = myNewSelection
    End Function
    ''' <summary>
    ''' Appends every pending hit to the selected list without setting any Selected flag, so flags
    ''' and list agree only if the caller sets the flags.
    ''' </summary>
    Public Function AddNewSelectionToSelection() As Boolean
        Dim i As Integer
        For i = 0 To myNewSelection.Count - 1
            mySelObjs.Add(myNewSelection.Item(i))
        Next i
    End Function
    ''' <summary>
    ''' Appends only pending hits whose Selected flag is already true, so it depends on those flags
    ''' having been set before it runs.
    ''' </summary>
    Public Function UpdateSelectionFromNewSelection() As Boolean
        Dim i As Integer
        For i = 0 To myNewSelection.Count - 1
            If myNewSelection.Item(i).Selected Then
                mySelObjs.Add(myNewSelection.Item(i))
            End If
        Next i
    End Function
    ''' <summary>
    ''' Marks each alive object in the given list as selected and appends it; objects whose Alive
    ''' flag is false are skipped. The returned value is the whole selected list, not just the
    ''' additions.
    ''' </summary>
    Public Function AddToSlection(ByVal inList As cGraphicObjects) As cGraphicObjects
        Dim i As Integer
        For i = 0 To inList.Count - 1
            If inList.Item(i).Alive Then
                inList.Item(i).Selected = True
                mySelObjs.Add(inList.Item(i))
            End If
        Next i
        AddToSlection = mySelObjs
    End Function
    ''' <summary>
    ''' Index-based overload into GrObjects: an index at or beyond Count is ignored, and, unlike the
    ''' list overload, the Alive flag is not checked before selecting.
    ''' </summary>
    Public Function AddToSlection(ByVal inObjID As Integer) As cGraphicObjects
        If inObjID < Me.GrObjects.Count Then
            Me.GrObjects.Item(inObjID).Selected = True
            mySelObjs.Add(Me.GrObjects.Item(inObjID))
        End If
    End Function
    'Show
    Public Overridable Function GenerateProjectedView(ByVal inViewSet As sViewSettings) As FunctionResponse
        '
        'Generate screen (drawing) coordinates for all
        'model element. 
        '
        ' Note: Only entities ara supposted to be drawn.
        '       These coordinates should automatically generate other
        '       screen drawing coordinates such as buttons.
        '       This way, specialised models may add such items (as nneded) efficiently
        '
        UpdateBounds()
        ' The base version only refreshes the projected bounds through UpdateBounds and reports OK
        ' regardless of what that produced.
        GenerateProjectedView = FunctionResponse.OK
    End Function
    Public Overridable Function UpdateBounds() As sGMBounds
        Dim i, Count As Integer
        Dim myTempBounds, OldBounds As sBounds2D
        ' This fresh value is immediately replaced by the current ProjectedBounds, so the merge
        ' below starts from the existing extent rather than from empty bounds.
        myTempBounds = New sBounds2D(1.0)
        Count = -1
        myTempBounds = ProjectedBounds
        ' Kept so the previous extent can be restored when the merged result fails its validity
        ' check.
        OldBounds = myTempBounds
        ' Each alive object's projected bounds are folded in with Update; dead objects do not
        ' contribute, but because the start is the old extent, space once covered by removed
        ' objects stays included.
        For i = 0 To Me.GrObjects.Count - 1
            If Me.GrObjects(i).Alive Then
                Count += 1
                myTempBounds.Update(Me.GrObjects.Item(i).ProjectedBounds)
            End If
        Next i
        ' Bounds that fail IsValid after merging are discarded in favour of the previous extent,
        ' so ProjectedBounds is never replaced by an invalid value here.
        If Not myTempBounds.IsValid Then myTempBounds = OldBounds
        ProjectedBounds = myTempBounds
        ' The merged 2D bounds are returned in the Proj member; no other member of the result is
        ' filled in by this method.
        UpdateBounds.Proj = myTempBounds
    End Function
    ''' <summary>
    ''' Shifts each object in the selected list through its own Move using Dx and Dy, with zero for
    ''' Z.
    ''' </summary>
    Public Overridable Sub MoveSelected(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double, ByVal IsAbsolute As Boolean)
        Dim i, Count As Integer
        ' Walks the selected list rather than the Selected flags, so objects flagged selected but
        ' absent from mySelObjs do not move.
        Count = Me.SelectedObjects.Count
        For i = 0 To Count - 1
            Me.SelectedObjects.Item(i).Move(Dx, Dy, 0.0)
        Next i
    End Sub
    Public Overridable Function SelectedBounds() As sBounds2D
        Dim i, Count As Integer
        ' Starts from New sBounds2D(1.0) and folds in the projected bounds of every object whose
        ' Selected flag is set, whether or not it is alive.
        SelectedBounds = New sBounds2D(1.0)
        Count = 0
        For i = 0 To Me.GrObjects.Count - 1
            If Me.GrObjects.Item(i).Selected Then
                SelectedBounds.Update(Me.GrObjects.Item(i).ProjectedBounds)
            End If
        Next i
    End Function
    Public Overridable Function GetUniqueObjectID(ByVal inObj As cGraphicObject) As String
        ' The base model supplies no identifier and returns an empty string.
        GetUniqueObjectID = ""
    End Function
    ''' <summary>
    ''' Collects the distinct DisplayTag values in first-seen order, starting at index 1; index 0 is
    ''' never filled. With tags A, B, A, C the result holds A, B, C at indexes 1 to 3 and its upper
    ''' bound is 3.
    ''' </summary>
    Public Overridable Function GetUniqueDisplayTags() As String()
        Dim NObjects, i, Count, k As Integer
        Dim Occured As Boolean
        Dim UTags() As String
        NObjects = myObjs.Count - 1
        Count = 0
        ' An empty model therefore returns a one-element array whose only slot is the unused index
        ' 0.
        ReDim UTags(Count)
        For i = 0 To NObjects
            Occured = False
            ' Linear search over the tags found so far; under Option Compare Text, "a" and "A"
            ' count as the same tag, and the first spelling seen is the one kept.
            For k = 1 To Count
                If myObjs(i).DisplayTag = UTags(k) Then
                    Occured = True
                    Exit For
                End If
            Next k
            If Not Occured Then
                Count += 1
                ' The array grows by one slot per new tag, keeping earlier entries.
                ReDim Preserve UTags(Count)
                UTags(Count) = myObjs.Item(i).DisplayTag
            End If
        Next i
        GetUniqueDisplayTags = UTags
    End Function

    'Events
    Public Overrides Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim i As Integer
        ' Z-order painting: ZOrder values and list indexes are copied into parallel arrays, and
        ' Array.Sort orders the indexes by their z values so lower values paint first and higher
        ' ones paint over them.
        If myUseZOrder Then
            Dim Count As Integer
            Count = myObjs.Count - 1
            Dim PaintZOrders(), PaintOrders() As Integer
            Dim j, k As Integer
            ' For an empty model Count is -1 and these arrays have no elements, so nothing is
            ' drawn.
            ReDim PaintZOrders(Count)
            ReDim PaintOrders(Count)
            For i = 0 To Count
                PaintZOrders(i) = myObjs(i).ZOrder
                PaintOrders(i) = i
            Next i
            ' Array.Sort with a keys array reorders the items array to match; for z-orders 3, 1, 2
            ' the paint order becomes indexes 1, 2, 0. The sort is not stable, so objects with
            ' equal ZOrder may paint in either order.
            System.Array.Sort(PaintZOrders, PaintOrders)
            For j = 0 To Count
                k = PaintOrders(j)
                ' Dead or hidden objects keep their place in the sort but are not drawn.
                If myObjs(k).Alive And myObjs(k).Visible Then myObjs(k).Draw2D(inPaper, inViewer)
            Next j
        Else
            ' Without z-ordering, the collection's own Draw2D decides the order and which objects
            ' to paint.
            myObjs.Draw2D(inPaper, inViewer)
        End If
    End Function
    ''' <summary>
    ''' Forwards the press to every alive object in list order; because the arguments are passed
    ''' ByRef, any change one object makes to them is seen by the objects after it.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive Then
                myObjs.Item(i).OnMouseDown(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Only alive objects that are Moveable or Sizeable receive move events; others never see the
    ''' pointer moving.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And (myObjs.Item(i).Moveable Or myObjs.Item(i).Sizeable) Then
                myObjs.Item(i).OnMouseMove(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Forwards the release to every alive object in list order, with the same shared ByRef
    ''' arguments as the press.
    ''' </summary>
    Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive Then
                myObjs.Item(i).OnMouseUp(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Forwards hover to every alive object in list order.
    ''' </summary>
    Public Overrides Sub OnMouseHover(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive Then
                myObjs.Item(i).OnMouseHover(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Forwards double-clicks to every alive object in list order.
    ''' </summary>
    Public Overrides Sub OnDoubleClick(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim i As Integer

        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive Then
                myObjs.Item(i).OnDoubleClick(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    ''
    '' Object Selection
    ''
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim i As Integer
        Dim maxpry As Integer = -1
        Dim IsSelected As Boolean
        Dim MinZOrder As Integer = -100000
        ' The pending list is emptied first, so a miss leaves it empty.
        myNewSelection.Clear()
        i = myObjs.Count - 1
        ' With z-ordering, indexes are sorted by ZOrder as in Draw2D and walked from the highest
        ' value down, so the topmost drawn object is tested first; the first hit ends the search
        ' whatever AllowMultiSelect says.
        If myUseZOrder Then
            i = myObjs.Count - 1
            Dim Count As Integer
            Count = myObjs.Count - 1
            Dim PaintZOrders(), PaintOrders() As Integer
            Dim j, k As Integer
            ReDim PaintZOrders(Count)
            ReDim PaintOrders(Count)
            For j = 0 To Count
                PaintZOrders(j) = myObjs(j).ZOrder
                PaintOrders(j) = j
            Next j
            System.Array.Sort(PaintZOrders, PaintOrders)
            For i = i To 0 Step -1
                k = PaintOrders(i)
                If myObjs(k).Alive And myObjs(k).Visible And myObjs(k).Selectable Then
                    If myObjs(k).SelectAtPoint(inX, inY) Then
                        myNewSelection.Add(myObjs(k))
                        Exit For
                    End If
                End If
            Next i
        Else
            ' Without z-ordering, the list is walked from last to first, so later objects are
            ' tested before earlier ones.
            For i = i To 0 Step -1
                If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selectable Then
                    If myObjs.Item(i).SelectAtPoint(inX, inY) Then
                        myNewSelection.Add(myObjs.Item(i))
                        ' With multiselect on, every hit under the point is collected, topmost
                        ' first.
                        If Not myAllowMultiselect Then
                            Exit For
                        End If
                    End If
                End If
            Next i
        End If
    End Function
    ''' <summary>
    ''' Collects every alive, visible object whose own test accepts the rectangle into the pending
    ''' list; unlike SelectAtPoint it does not check Selectable and never stops early.
    ''' </summary>
    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        Dim i As Integer
        Dim IsInSelection As Boolean
        myNewSelection.Clear()
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible Then
                If myObjs.Item(i).SelectInRectangle(inX1, inY1, inX2, inY2) Then
                    myNewSelection.Add(myObjs.Item(i))
                End If
            End If
        Next i
    End Function
    ''' <summary>
    ''' Clears the Selected flag on every object, alive or not, and empties the selected list so
    ''' both views agree.
    ''' </summary>
    Public Overridable Function ClearSelection() As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Selected = False
        Next i
        mySelObjs.Clear()
    End Function
    ''' <summary>
    ''' Rebuilds the selected list from scratch with the alive, visible, selectable objects; objects
    ''' outside that set keep whatever Selected flag they had.
    ''' </summary>
    Public Overridable Function SelectAll() As Boolean
        Dim i As Integer
        mySelObjs.Clear()
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selectable Then
                myObjs.Item(i).Selected = True
                mySelObjs.Add(myObjs.Item(i))
            End If
        Next i
    End Function
    Public Overridable Function InvertSelection() As Boolean
        Dim i As Integer
        ' Only alive, visible, selectable objects toggle; with three such objects where one is
        ' selected, the other two become selected and the first is cleared.
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selectable Then
                myObjs.Item(i).Selected = Not (myObjs.Item(i).Selected)
            End If
        Next i
        ' The list is then rebuilt from alive, visible objects whose flag is set; this step does
        ' not check Selectable, so a non-selectable object that was already flagged is included
        ' too.
        mySelObjs.Clear()
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selected Then
                mySelObjs.Add(myObjs.Item(i))
            End If
        Next i
    End Function
    ''' <summary>
    ''' Adds matching objects to the existing selection rather than replacing it; the ClassName
    ''' comparison ignores case under Option Compare Text.
    ''' </summary>
    Public Overridable Function SelectByClass(ByVal inClass As String) As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selectable Then
                If myObjs.Item(i).ClassName = inClass Then
                    myObjs.Item(i).Selected = True
                    mySelObjs.Add(myObjs.Item(i))
                End If
            End If
        Next i
    End Function
    ''' <summary>
    ''' Adds objects whose DisplayTag matches to the existing selection; the comparison ignores
    ''' case, so "Wall" and "WALL" both match.
    ''' </summary>
    Public Overridable Function SelectByDisplayTag(ByVal inTag As String) As Boolean
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Visible And myObjs.Item(i).Selectable Then
                If myObjs.Item(i).DisplayTag = inTag Then
                    myObjs.Item(i).Selected = True
                    mySelObjs.Add(myObjs.Item(i))
                End If
            End If
        Next i
    End Function
    Public Overridable Function SelectedObjects() As cGraphicObjects
        SelectedObjects = mySelObjs
    End Function
    Public Overridable Property CurrentObject() As cGraphicObject
        Get
            CurrentObject = myFocusObj
        End Get
        Set(ByVal Value As cGraphicObject)
            myFocusObj = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the most recently appended entry of the selected list, or Nothing when the list is
    ''' empty.
    ''' </summary>
    Public Overridable Function LastSelectedObject() As cGraphicObject
        If mySelObjs.Count > 0 Then
            LastSelectedObject = mySelObjs.Item(mySelObjs.Count - 1)
        Else
            LastSelectedObject = Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the earliest appended entry of the selected list, or Nothing when the list is empty.
    ''' </summary>
    Public Overridable Function FirstSelectedObject() As cGraphicObject
        If mySelObjs.Count > 0 Then
            FirstSelectedObject = mySelObjs.Item(0)
        Else
            FirstSelectedObject = Nothing
        End If
    End Function
    ''' <summary>
    ''' Appends every alive object whose Selected flag is set to the selected list, without emptying
    ''' the list first.
    ''' </summary>
    Public Overridable Sub UpdateSelectedObjectsList()
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            If myObjs.Item(i).Alive And myObjs.Item(i).Selected Then
                mySelObjs.Add(myObjs.Item(i))
            End If
        Next i
    End Sub
    ''
    '' Object(s) Transformation
    ''
    Public Overrides Sub FitInRectangle(ByVal inRect As sRectangle2D, Optional ByVal LockAspect As Boolean = True)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).FitInRectangle(inRect, LockAspect)
        Next i
    End Sub
    ''' <summary>
    ''' Scales every object, alive or not, through its own Scale with the same factors.
    ''' </summary>
    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Scale(Sx, Sy, Sz)
        Next i
    End Sub
    ''' <summary>
    ''' Shifts every object, alive or not, through its own Move by the same offsets.
    ''' </summary>
    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        Dim i As Integer
        For i = 0 To myObjs.Count - 1
            myObjs.Item(i).Move(Dx, Dy, Dz)
        Next i
    End Sub
    ''
    '' Geometry import/Export (OSNAP)
    ''
    Public Overrides Function GetSnapPoints() As sPoints2D
        Dim i, Count, Size As Integer
        Dim myPnts As sPoints2D
        Count = myObjs.Count - 1
        Size = Count * 10
        myPnts = New sPoints2D(0)
        For i = 0 To Count
            If myObjs(i).Alive Then
                If Not myObjs(i).Selected Then
                    myPnts.Add(myObjs(i).GetSnapPoints)
                End If
            End If
        Next i
        myPnts.RemoveDuplicates()
        GetSnapPoints = myPnts
    End Function
    Public Overrides Function GetSnapLines() As sLines2D
        Dim i, Count As Integer
        Dim myLines As New sLines2D
        myLines = Nothing
        Count = myObjs.Count - 1
        ' Lines are gathered under the same filter as snap points: alive objects that are not
        ' selected.
        For i = 0 To Count
            If myObjs(i).Alive Then
                If Not myObjs(i).Selected Then
                    myLines.Add(myObjs(i).GetSnapLines)
                End If
            End If
        Next i
        GetSnapLines = myLines
    End Function
    ''
    '' Save/Load
    ''
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

    End Function
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

    End Function

    ''
    '' Import/Export
    ''
    Public Overridable Function SavetoXML(ByVal inFile As String) As FunctionResponse
    End Function
    Public Overridable Function LoadFromXML(ByVal inFile As String) As FunctionResponse
    End Function
    Public Overridable Function SavetoDXF(ByVal inFile As String, ByVal inScaleFactor As Double) As FunctionResponse
    End Function
    Public Overridable Function LoadFromDXF(ByVal inFile As String) As FunctionResponse
    End Function
    Public Overridable Function SavetoDWG(ByVal inFile As String, ByVal inScaleFactor As Double) As FunctionResponse
    End Function
    Public Overridable Function LoadFromDWG(ByVal inFile As String) As FunctionResponse
    End Function
    ''
    '' Entitites Operations
    ''
    'This will replicate the objects in the list and return the copies
    Public Overridable Function EntReplicateLinear(ByVal inList As cGraphicObjects, _
                                              ByVal inNumber As Integer, _
                                              ByVal inDx As Double, _
                                              ByVal inDy As Double, _
                                              ByVal inDelOriginal As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                              ByVal inUndoID As String) As cGraphicEntities
        ' Returns only the new copies; none of them is put into GrObjects here, so the caller
        ' decides where they go.
        Dim NvObjs As New cGraphicEntities
        Dim i, k, Count As Integer
        Dim newobj As cGraphicObject
        Count = inList.Count
        ' When both offsets are zero, no copies are made and an empty collection is returned.
        If inDx <> 0 Or inDy <> 0 Then
            Dim DeletedObjs As New cGraphicEntities
            Dim ReplicatedOriginals As New cGraphicEntities
            For i = 0 To Count - 1
                ' Copy k of each original sits k steps from it; with inNumber 3 and inDx 10 the
                ' copies are shifted by 10, 20 and 30.
                For k = 1 To inNumber
                    newobj = inList(i).Clone()
                    newobj.Move(inDx * k, inDy * k, 0.0)
                    NvObjs.Add(newobj)
                    ReplicatedOriginals.Add(newobj)
                    ' With inDelOriginal the source is only flagged not alive; it stays in its
                    ' lists so an undo entry can refer to it.
                    If inDelOriginal Then
                        inList(i).Alive = False
                        DeletedObjs.Add(inList(i))
                    End If
                    newobj.Selected = inSelectNew
                Next k
            Next i
            ' An undo entry is written only when copies exist and an ID was supplied.
            If NvObjs.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Replicate.ToString, DeletedObjs, ReplicatedOriginals)
            End If

        End If
        EntReplicateLinear = NvObjs
    End Function
    'This will replicate the objects in the list around a point and return the copies
    Public Overridable Function EntReplicateRadial(ByVal inList As cGraphicObjects, _
                                              ByVal inNumber As Integer, _
                                              ByVal inDTheta As Double, _
                                              ByVal inX0 As Double, _
                                              ByVal inY0 As Double, _
                                              ByVal inDelOriginal As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                              ByVal inUndoID As String) As cGraphicEntities
        ' Returns only the new copies; none of them is put into GrObjects here.
        Dim NvObjs As New cGraphicEntities
        Dim i, k, Count As Integer
        Dim newobj As cGraphicObject
        Count = inList.Count
        ' A zero step angle makes no copies and returns an empty collection.
        If inDTheta <> 0 Then
            Dim DeletedObjs As New cGraphicEntities
            Dim ReplicatedOriginals As New cGraphicEntities
            For i = 0 To Count - 1
                For k = 1 To inNumber
                    newobj = inList(i).Clone()
                    ' Each clone is moved so the pivot sits at the origin, rotated by -inDTheta *
                    ' k, then moved back; with inNumber 2 and inDTheta 30 the copies are turned by
                    ' -30 and -60 about (inX0, inY0).
                    newobj.Move(-inX0, -inY0, 0.0)
                    newobj.RotateZ(-inDTheta * k)
                    newobj.Move(inX0, inY0, 0.0)
                    NvObjs.Add(newobj)
                    ReplicatedOriginals.Add(newobj)
                    If inDelOriginal Then
                        inList(i).Alive = False
                        DeletedObjs.Add(inList(i))
                    End If
                    newobj.Selected = inSelectNew
                Next k
            Next i
            ' An undo entry is written only when copies exist and an ID was supplied.
            If NvObjs.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Replicate.ToString, DeletedObjs, ReplicatedOriginals)
            End If
        End If
        EntReplicateRadial = NvObjs
    End Function
    'This will convert 2D elements in the selection to lines
    Public Overridable Function EntConvertToLines(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inUndoID As String) As cGraphicEntities
        ' Each source becomes one line entity per edge of its polylines, or of its polygons when
        ' it has no polylines; sources that give no edges are left untouched.
        Dim i, Count As Integer
        Dim Ent As cGraphicObject
        Dim Entities As New cGraphicEntities
        Count = inList.Count
        If Count > 0 Then
            Dim OrgSelection As New cGraphicObjects, RepSelections As New cGraphicObjects
            For i = 0 To Count - 1
                Ent = inList(i)
                ' Any failure for one source, including a source that is not a cGraphicEntity,
                ' skips just that source and the loop continues.
                Try
                    ' Polygons
                    Dim myent As cGraphicEntity = Ent
                    Dim myPgons, Pgons As sPolygons2D, mypLine, PLine As sPolyLines2D, myline, line As sLines2D
                    Dim k As Integer
                    Dim LGr As cGrEntLine
                    Pgons = myent.GetPolygons
                    PLine = myent.GetPolylines
                    line = Nothing
                    ' Polylines take priority; polygon edges are used only when the entity reports
                    ' no polylines.
                    If PLine.Count() > 0 Then
                        line = PLine.GetLines()
                    ElseIf Pgons.Count() > 0 Then
                        line = Pgons.GetLines()
                    End If
                    If line.Count > 0 Then
                        ' The geometry collections are indexed from 1 to Count.
                        For k = 1 To line.Count()
                            LGr = New cGrEntLine(line(k).Pt1.X, _
                                                 line(k).Pt1.Y, _
                                                 line(k).Pt2.X, _
                                                 line(k).Pt2.Y)
                            LGr.Selected = inSelectNew
                            ' Every new line takes the source entity's draw properties, so the
                            ' converted pieces look like the original.
                            LGr.DrawProperties = myent.DrawProperties
                            Entities.Add(LGr)
                            RepSelections.Add(LGr)
                        Next k
                        ' Alive is set to Not inDeleteConverted, so with deletion off a previously
                        ' dead source also becomes alive again.
                        Ent.Alive = Not inDeleteConverted
                        OrgSelection.Add(Ent)
                    End If
                Catch ex As Exception
                End Try
            Next i
            ' The sources are the undo targets and the new lines the parameter list; for Convert,
            ' UndoEnitityOperation revives the targets and kills the objects in its first
            ' parameter.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Convert.ToString, OrgSelection, RepSelections)
            End If
        End If
        EntConvertToLines = Entities
    End Function
    'This will convert 2D elements in the selection to polylines
    Public Overridable Function EntConvertToPolyLines(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inUndoID As String) As cGraphicEntities
        Dim i, Count As Integer
        Dim Ent As cGraphicObject
        Dim Entities As New cGraphicEntities
        Count = inList.Count
        If Count > 0 Then
            Dim OrgSelection As New cGraphicObjects, RepSelections As New cGraphicObjects
            For i = 0 To Count - 1
                Ent = inList.Item(i)
                Try
                    ' Polygons
                    Dim myent As cGraphicEntity = Ent
                    Dim myPgons, Pgons As sPolygons2D, mypLine, PLine As sPolyLines2D, myline, line As sLines2D
                    Dim k As Integer
                    Dim LGr As cGrEntLine
                    Dim PlGr As cGrEntPolyLine
                    Dim PLne As sPolyLine2D
                    '
                    'Polylines are copied, polygons are opened into polylines
                    Pgons = myent.GetPolygons
                    PLine = myent.GetPolylines
                    If PLine.Count() > 0 Then
                        For k = 1 To PLine.Count()
                            PlGr = New cGrEntPolyLine(PLine(k))
                            PlGr.Selected = inSelectNew
                            PlGr.DrawProperties = myent.DrawProperties
                            Entities.Add(PlGr)
                            RepSelections.Add(PlGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    ElseIf Pgons.Count() > 0 Then
                        ' Each polygon's point list becomes an open polyline through the same
                        ' points, one entity per polygon.
                        For k = 1 To Pgons.Count
                            PLne = New sPolyLine2D(Pgons(k).Points.Points)
                            PlGr = New cGrEntPolyLine(PLne)
                            PlGr.Selected = inSelectNew
                            PlGr.DrawProperties = myent.DrawProperties
                            Entities.Add(PlGr)
                            RepSelections.Add(PlGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    End If
                Catch ex As Exception
                End Try
            Next i
            ' Same undo layout as the line conversion: sources as targets, new polylines as the
            ' first parameter.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Convert.ToString, OrgSelection, RepSelections)
            End If
        End If
        EntConvertToPolyLines = Entities
    End Function
    'This will convert 2D elements in the selection to polygons
    Public Overridable Function EntConvertToPolygons(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inUndoID As String) As cGraphicEntities
        Dim i, Count As Integer
        Dim Ent As cGraphicObject
        Dim Entities As New cGraphicEntities
        Count = inList.Count
        If Count > 0 Then
            Dim OrgSelection As New cGraphicObjects, RepSelections As New cGraphicObjects
            For i = 0 To Count - 1
                Ent = inList.Item(i)
                Try
                    ' Polygons
                    Dim myent As cGraphicEntity = Ent
                    Dim myPgons, Pgons As sPolygons2D, mypLine, PLine As sPolyLines2D, myline, line As sLines2D
                    Dim k As Integer
                    Dim LGr As cGrEntLine
                    Dim PlGr As cGrEntPolyLine
                    Dim PlyGr As cGrEntPolygon
                    Dim PLne As sPolyLine2D
                    '
                    'Polygons are copied, polylines are closed into polygons
                    Pgons = myent.GetPolygons
                    PLine = myent.GetPolylines
                    If Pgons.Count() > 0 Then
                        For k = 1 To Pgons.Count
                            PlyGr = New cGrEntPolygon(Pgons(k))
                            PlyGr.Selected = inSelectNew
                            PlyGr.DrawProperties = myent.DrawProperties
                            Entities.Add(PlyGr)
                            RepSelections.Add(PlyGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    ElseIf PLine.Count() > 0 Then
                        ' Each polyline's point list is turned into a polygon through the same
                        ' points, and these converted shapes are set to be filled.
                        For k = 1 To PLine.Count()
                            PLne = PLine(k)
                            PlyGr = New cGrEntPolygon(PLne.Points.Points)
                            PlyGr.Selected = inSelectNew
                            PlyGr.DrawProperties = myent.DrawProperties
                            PlyGr.Filled = True
                            Entities.Add(PlyGr)
                            RepSelections.Add(PlyGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    End If
                Catch ex As Exception
                End Try
            Next i
            ' Same undo layout as the other conversions: sources as targets, new polygons as the
            ' first parameter.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Convert.ToString, OrgSelection, RepSelections)
            End If
        End If
        EntConvertToPolygons = Entities
    End Function
    'This will convert 2D elements in the selection to polyCurves
    Public Overridable Function EntConvertToCurves(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inUndoID As String) As cGraphicEntities
        Dim i, Count As Integer
        Dim Ent As cGraphicObject
        Dim Entities As New cGraphicEntities
        Count = inList.Count
        If Count > 0 Then
            Dim OrgSelection As New cGraphicObjects, RepSelections As New cGraphicObjects
            For i = 0 To Count - 1
                Ent = inList.Item(i)
                Try
                    ' Polygons
                    Dim myent As cGraphicEntity = Ent
                    Dim myPgons, Pgons As sPolygons2D, mypLine, PLine As sPolyLines2D, myline, line As sLines2D
                    Dim k As Integer
                    Dim LGr As cGrEntLine
                    Dim PlGr As cGrEntCurveGeneral
                    Dim PLne As sPolyLine2D
                    Dim myCrvGr As cGrEntCurveClosed
                    '
                    'Polylines become open curves, polygons become closed curves
                    Pgons = myent.GetPolygons
                    PLine = myent.GetPolylines
                    If PLine.Count() > 0 Then
                        For k = 1 To PLine.Count
                            ' Each polyline's points seed an open cardinal curve through the same
                            ' points.
                            PlGr = New cGrEntCurveGeneral(PLine(k).Points.Points, CurveTypes.Cardinal)
                            PlGr.Selected = inSelectNew
                            PlGr.DrawProperties = myent.DrawProperties
                            Entities.Add(PlGr)
                            RepSelections.Add(PlGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    ElseIf Pgons.Count() > 0 Then
                        For k = 1 To Pgons.Count
                            ' Each polygon's points seed a closed curve, which is set to be
                            ' filled.
                            myCrvGr = New cGrEntCurveClosed(Pgons(k).Points.Points)
                            myCrvGr.Selected = inSelectNew
                            myCrvGr.DrawProperties = myent.DrawProperties
                            myCrvGr.Filled = True
                            Entities.Add(myCrvGr)
                            RepSelections.Add(myCrvGr)
                        Next k
                        OrgSelection.Add(Ent)
                        myent.Alive = Not inDeleteConverted
                    End If
                Catch ex As Exception
                End Try
            Next i
            ' Same undo layout as the other conversions: sources as targets, new curves as the
            ' first parameter.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Convert.ToString, OrgSelection, RepSelections)
            End If
        End If
        EntConvertToCurves = Entities
    End Function
    Public Overridable Function EntCombineStraightLines(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inTol As Double, _
                                          ByVal inUndoID As String) As cGraphicEntities
        Dim Ent As cGraphicEntity
        Dim Entities As New cGraphicEntities
        ' The caller's tolerance becomes the point-merge tolerance for the join below; the reset
        ' at the end runs on every path, including inputs of the wrong size.
        cApp.Tol.SetPointMerge(inTol)
        ' Exactly two objects are required; any other count returns an empty collection.
        If inList.Count = 2 Then
            Dim FirstLine As New sLine2D, SecondLine As New sLine2D
            Dim myEnt As cGrEntLine, myEnt2 As cGrEntLine
            Dim myPline As sPolyLine2D, myNentity As cGrEntLine
            Dim LinesCount As Integer
            Try
                LinesCount = 0
                ' Only objects whose ClassName is GREntLine count, matched without regard to case;
                ' anything else leaves LinesCount below 2 and nothing is produced.
                Select Case inList.Item(0).ClassName
                    Case "GREntLine"
                        myEnt = inList.Item(0)
                        FirstLine = myEnt.Line
                        ' The first line's own draw properties are kept here so the combined line
                        ' can inherit them.
                        FirstLine.DrawProps = FirstLine.DrawProperties
                        LinesCount += 1
                End Select
                Select Case inList.Item(1).ClassName
                    Case "GREntLine"
                        myEnt2 = inList.Item(1)
                        SecondLine = myEnt2.Line
                        LinesCount += 1
                End Select
                If LinesCount = 2 Then
                    myPline = New sPolyLine2D(FirstLine)
                    ' The second line is appended to a polyline started from the first; a result
                    ' other than OK means they could not be joined and nothing is produced.
                    If myPline.CheckAndAdd(SecondLine) = FunctionResponse.OK Then
                        myPline.RemoveIntermediatePoints()
                        ' A single line is made only when the joined polyline comes down to
                        ' exactly two points after RemoveIntermediatePoints; if three points
                        ' remain, nothing is produced.
                        If myPline.Points.Count() = 2 Then
                            myNentity = New cGrEntLine(myPline.Points(1), myPline.Points(2))
                            myNentity.DrawProperties = FirstLine.DrawProps
                            Entities.Add(myNentity)
                            ' With deletion on, both source lines are flagged not alive only after
                            ' the combined line exists.
                            If inDeleteConverted Then
                                inList.Item(0).Alive = False
                                inList.Item(1).Alive = False
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors are reported to the user in a message box instead of being passed to the
                ' caller.
                MsgBox(ex.Message)
            End Try
            ' Both inputs are recorded as undo targets and the new line as the replacement, under
            ' the Combine operation.
            If Entities.Count > 0 And inUndoID <> "" Then
                Dim OrgList As New cGraphicObjects, RepSelection As New cGraphicObjects
                Dim i As Integer
                For i = 0 To Entities.Count - 1
                    RepSelection.Add(Entities.Item(i))
                Next i
                For i = 0 To inList.Count - 1
                    OrgList.Add(inList.Item(i))
                Next i
                UndoList.AddNew(inUndoID, BasicEntOperations.Combine.ToString, OrgList, RepSelection)
            End If
        End If
        cApp.Tol.ReSetPointMerge()
        EntCombineStraightLines = Entities
    End Function
    Public Overridable Function EntCombinePolyLines(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inTol As Double, _
                                          ByVal inUndoID As String) As cGraphicEntities
        Dim Ent As cGraphicEntity
        Dim Entities As New cGraphicEntities
        ' The caller's tolerance becomes the point-merge tolerance used by CheckAndAdd; it is
        ' reset after the join whatever the outcome.
        cApp.Tol.SetPointMerge(inTol)
        If inList.Count = 2 Then
            Dim FirstLine As New sPolyLine2D(0), SecondLine As New sPolyLine2D(0)
            Dim myEnt, myEnt2 As cGraphicEntity
            Dim myEnt3 As cGrEntLine, myEnt4 As cGrEntPolyLine
            Dim myEnt5 As cGrEntLine, myEnt6 As cGrEntPolyLine
            Dim myPline As sPolyLine2D, myNentity As cGrEntPolyLine
            Dim LinesCount As Integer
            Try
                LinesCount = 0
                ' Either slot may hold a GREntLine or a GrEntPolyLine, matched without regard to
                ' case; a line is first wrapped in a polyline so both kinds join the same way.
                Select Case inList.Item(0).ClassName
                    Case "GREntLine"
                        myEnt3 = inList.Item(0)
                        FirstLine = New sPolyLine2D(myEnt3.Line)
                        FirstLine.DrawProps = myEnt3.DrawProperties
                    Case "GrEntPolyLine"
                        myEnt4 = inList.Item(0)
                        FirstLine = myEnt4.PLine
                        ' Only the first object's draw properties are recorded, so the combined
                        ' polyline looks like the first input.
                        FirstLine.DrawProps = myEnt4.DrawProperties
                End Select
                Select Case inList.Item(1).ClassName
                    Case "GREntLine"
                        myEnt5 = inList.Item(1)
                        SecondLine = New sPolyLine2D(myEnt5.Line)
                    Case "GrEntPolyLine"
                        myEnt6 = inList.Item(1)
                        SecondLine = myEnt6.PLine
                End Select
                ' A slot of any other class keeps its empty starting polyline and fails this
                ' check, so nothing is produced.
                If FirstLine.Points.Count() > 0 And SecondLine.Points.Count() > 0 Then
                    ' The second path is appended onto the first in place; only an OK result
                    ' creates the new polyline entity.
                    If FirstLine.CheckAndAdd(SecondLine) = FunctionResponse.OK Then
                        myNentity = New cGrEntPolyLine(FirstLine)
                        myNentity.DrawProperties = FirstLine.DrawProps
                        Entities.Add(myNentity)
                        If inDeleteConverted Then
                            inList.Item(0).Alive = False
                            inList.Item(1).Alive = False
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
        cApp.Tol.ReSetPointMerge()
        ' Both inputs are recorded as undo targets and the new polyline as the replacement; with
        ' no result no entry is written.
        If Entities.Count > 0 And inUndoID <> "" Then
            Dim OrgList As New cGraphicObjects, RepSelection As New cGraphicObjects
            Dim i As Integer
            For i = 0 To Entities.Count - 1
                RepSelection.Add(Entities.Item(i))
            Next i
            For i = 0 To inList.Count - 1
                OrgList.Add(inList.Item(i))
            Next i
            UndoList.AddNew(inUndoID, BasicEntOperations.Combine.ToString, OrgList, RepSelection)
        End If
        EntCombinePolyLines = Entities
    End Function
    Public Overridable Function EntJoinLinesToGetPolylines(ByVal inList As cGraphicObjects, _
                                          ByVal inDeleteConverted As Boolean, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inTol As Double, _
                                              ByVal inUndoID As String) As cGraphicEntities
        Dim Count As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        ' The caller's tolerance becomes the point-merge tolerance used while chaining lines into
        ' paths; it is reset before returning.
        cApp.Tol.SetPointMerge(inTol)
        If Count > 0 Then
            Dim Lines As New sLines2D(0), myGrLine As cGrEntLine, mySelLine As sLine2D
            Dim OrgList As New cGraphicObjects, RepSelection As New cGraphicObjects
            Dim i, k As Integer
            For i = 0 To Count - 1
                Try
                    ' Objects that are not cGrEntLine fail this cast inside the Try and are
                    ' skipped entirely, so they are neither collected nor flagged.
                    myGrLine = inList(i)
                    mySelLine = myGrLine.Line
                    Lines.Add(mySelLine)
                    ' A line is flagged and recorded as an original as soon as its geometry is
                    ' collected, before any path has been built from it.
                    myGrLine.Alive = Not inDeleteConverted
                    OrgList.Add(myGrLine)
                Catch ex As Exception
                End Try
            Next i
            If Lines.Count > 0 Then
                Dim myPlines As sPolyLines2D, myGrPline As cGraphicEntity
                ' All collected lines are chained into as many separate paths as their connections
                ' allow.
                myPlines = Lines.GetPolylinePaths(True, True, True)
                For k = 1 To myPlines.Count()
                    myPlines.PLines(k).RemoveIntermediatePoints()
                    ' Each path becomes a polygon when closed, a plain line when it has exactly
                    ' two points, and a polyline otherwise; none takes over draw properties from
                    ' the sources.
                    If myPlines(k).IsClosed Then
                        myGrPline = New cGrEntPolygon(myPlines(k).Points.Points)
                    ElseIf myPlines(k).Points.Count = 2 Then
                        myGrPline = New cGrEntLine(myPlines(k).Points(1), myPlines(k).Points(2))
                    Else
                        myGrPline = New cGrEntPolyLine(myPlines(k))
                    End If
                    myGrPline.Selected = inSelectNew
                    Entities.Add(myGrPline)
                    RepSelection.Add(myGrPline)
                Next k
            End If
            ' The collected lines are the undo targets and the rebuilt entities the replacement,
            ' under the Combine operation.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Combine.ToString, OrgList, RepSelection)
            End If
        End If
        cApp.Tol.ReSetPointMerge()
        EntJoinLinesToGetPolylines = Entities
    End Function
    ''' <summary>
    ''' With inDuplicate each entity is cloned and the clone offset, and the clones are returned;
    ''' without it the originals are offset in place and the returned collection stays empty.
    ''' </summary>
    Public Overridable Function EntOffsetEntities(ByVal inList As cGraphicObjects, ByVal inOffset As Double, ByVal inDuplicate As Boolean, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim Obj As cGraphicObject
        Dim Ent As cGraphicEntity
        Dim Count As Integer
        Dim Entities As New cGraphicEntities
        Count = inList.Count
        If Count > 0 Then
            Dim i As Integer
            Dim NewEntity As cGraphicEntity
            Dim RepList As New cGraphicObjects
            For i = 0 To Count - 1
                Obj = inList(i)
                ' A failure on one entity, including one that is not a cGraphicEntity, skips it
                ' and the loop continues.
                Try
                    Ent = Obj
                    If inDuplicate Then
                        NewEntity = Ent.Clone
                        NewEntity.Offset(inOffset)
                        Entities.Add(NewEntity)
                        RepList.Add(NewEntity)
                    Else
                        Ent.Offset(inOffset)
                        RepList.Add(Ent)
                    End If
                Catch ex As Exception
                End Try
            Next i
            ' The entry stores the affected entities plus the duplicate flag and the offset
            ' distance; it is written whenever an ID is given, even if every entity failed.
            If inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Offset.ToString, RepList, New Object() {inDuplicate, inOffset})
            End If
        End If
        EntOffsetEntities = Entities
    End Function
    Public Overridable Function EntDevideLines(ByVal inList As cGraphicObjects, _
                                              ByVal inNSeg As Integer, _
                                              ByVal inSelectNew As Boolean, _
                                          ByVal inUndoID As String) As cGraphicEntities
        ' Each line is replaced by the pieces returned from DivideInEqualParts, which are read
        ' from index 1 up to the array's upper bound.
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        If NObjs > 0 Then
            Dim RepList As New cGraphicObjects, RepSelection As New cGraphicObjects
            Dim i, k As Integer
            For i = 0 To NObjs - 1
                Try
                    Dim Gline As cGrEntLine
                    Dim NewLine As sLine2D
                    Dim DLines() As sLine2D
                    Dim DGline As cGrEntLine
                    ' Objects that are not cGrEntLine fail this cast inside the Try and are
                    ' skipped.
                    Gline = inList(i)
                    NewLine = Gline.Line
                    DLines = NewLine.DivideInEqualParts(inNSeg)
                    For k = 1 To DLines.GetUpperBound(0)
                        DGline = New cGrEntLine(DLines(k))
                        DGline.Selected = True
                        Entities.Add(DGline)
                        RepSelection.Add(DGline)
                    Next k
                    ' The source line is flagged not alive only after all its pieces were created.
                    Gline.Alive = False
                    RepList.Add(Gline)
                Catch ex As Exception
                End Try
            Next i
            ' The split lines are the undo targets and the pieces the replacement, under the
            ' Devide operation.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.Devide.ToString, RepList, RepSelection)
            End If
        End If
        EntDevideLines = Entities
    End Function
    Public Overridable Function EntSplitLinesAtIntersection(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        ' The caller's tolerance becomes the point-merge tolerance for the intersection test; it
        ' is reset before returning, even when the count is not two.
        cApp.Tol.SetPointMerge(inTol)
        ' Exactly two lines are required; any other count returns an empty collection.
        If NObjs = 2 Then
            Try
                Dim LineEnt1, LineEnt2 As cGrEntLine
                Dim Line1, Line2 As sLine2D, Intersections() As sPoint2D, LinesList As sLines2D
                LineEnt1 = inList(0)
                LineEnt2 = inList(1)
                Line1 = LineEnt1.Line
                Line2 = LineEnt2.Line
                ReDim Intersections(1)
                ' Segments are intersected within their end points; parallel or missing crossings
                ' produce nothing.
                If mVectors.SegmentIntersection2D(Line1, Line2, Intersections) = LineLineChecks.Intersect Then
                    ' A single crossing is expected at index 1; any other upper bound produces
                    ' nothing.
                    If Intersections.GetUpperBound(0) = 1 Then
                        Dim RepList As New cGraphicObjects, RepSelection As New cGraphicObjects
                        LinesList = New sLines2D(4)
                        ' Each line is cut at the crossing into two pieces; for (0,0)-(2,0) and
                        ' (1,-1)-(1,1) the crossing is (1,0) and the four pieces are (0,0)-(1,0),
                        ' (1,0)-(2,0), (1,-1)-(1,0) and (1,0)-(1,1).
                        LinesList.Lines(1) = New sLine2D(Line1.Pt1, Intersections(1))
                        LinesList.Lines(2) = New sLine2D(Intersections(1), Line1.Pt2)
                        LinesList.Lines(3) = New sLine2D(Line2.Pt1, Intersections(1))
                        LinesList.Lines(4) = New sLine2D(Intersections(1), Line2.Pt2)
                        Dim i As Integer, NewLine As cGrEntLine
                        For i = 1 To 4
                            NewLine = New cGrEntLine(LinesList.Lines(i))
                            NewLine.Selected = inSelectNew
                            Entities.Add(NewLine)
                            RepSelection.Add(NewLine)
                        Next i
                        ' Both source lines are flagged not alive and recorded as undo targets,
                        ' with the four pieces as the replacement.
                        LineEnt1.Alive = False
                        LineEnt2.Alive = False
                        RepList.Add(LineEnt1)
                        RepList.Add(LineEnt2)
                        If inUndoID <> "" Then
                            UndoList.AddNew(inUndoID, BasicEntOperations.LineSplit.ToString, RepList, RepSelection)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        cApp.Tol.ReSetPointMerge()
        EntSplitLinesAtIntersection = Entities
    End Function
    ''' <summary>
    ''' Reports NotOK unless exactly two lines are given and their extended lines cross; on success
    ''' both lines end at the crossing.
    ''' </summary>
    Public Overridable Function EntTrimExtendLines(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inUndoID As String) As FunctionResponse
        Dim NObjs As Integer = inList.Count
        EntTrimExtendLines = FunctionResponse.NotOK
        If NObjs = 2 Then
            cApp.Tol.SetPointMerge(inTol)
            Try
                Dim LineEnt1, LineEnt2 As cGrEntLine
                Dim Line1, Line2 As sLine2D, Intersection As sPoint2D
                Dim RepList As cGraphicObjects
                RepList = New cGraphicObjects
                LineEnt1 = inList(0)
                LineEnt2 = inList(1)
                Line1 = LineEnt1.Line
                Line2 = LineEnt2.Line
                Intersection = Nothing
                ' The lines are treated as unbounded, so a crossing beyond either segment still
                ' counts.
                If mVectors.RayIntersection2D(Line1, Line2, Intersection) = LineLineChecks.Intersect Then
                    RepList.Add(LineEnt1)
                    RepList.Add(LineEnt2)
                    ' The line values are put into the undo parameters before either endpoint
                    ' moves; UndoEnitityOperation writes them back for LineTrimExtend.
                    If inUndoID <> "" Then
                        UndoList.AddNew(inUndoID, BasicEntOperations.LineTrimExtend.ToString, RepList, New Object() {Line1, Line2})
                    End If
                    ' The endpoint nearer the crossing moves onto it, so a line that stops short
                    ' is extended and one that runs past is trimmed. For (0,0)-(3,0) and
                    ' (5,-1)-(5,1) the crossing is (5,0): the first becomes (0,0)-(5,0), and the
                    ' second, equally far from both ends, moves its second end to give
                    ' (5,-1)-(5,0).
                    If Intersection.DistanceFromPoint(Line1.Pt1) < Intersection.DistanceFromPoint(Line1.Pt2) Then
                        Line1.Pt1 = Intersection
                    Else
                        Line1.Pt2 = Intersection
                    End If
                    If Intersection.DistanceFromPoint(Line2.Pt1) < Intersection.DistanceFromPoint(Line2.Pt2) Then
                        Line2.Pt1 = Intersection
                    Else
                        Line2.Pt2 = Intersection
                    End If
                    ' The edited values are assigned back to the entities, which is what changes
                    ' their geometry.
                    LineEnt1.Line = Line1
                    LineEnt2.Line = Line2
                    EntTrimExtendLines = FunctionResponse.OK
                End If
            Catch ex As Exception
            End Try
            cApp.Tol.ReSetPointMerge()
        End If
    End Function
    ''' <summary>
    ''' Same crossing search and undo record as EntTrimExtendLines, but a line's geometry is written
    ''' back only when it gets longer, so lines are extended and never trimmed.
    ''' </summary>
    Public Overridable Function EntExtendLineToLine(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inUndoID As String) As FunctionResponse
        Dim NObjs As Integer = inList.Count
        EntExtendLineToLine = FunctionResponse.NotOK
        If NObjs = 2 Then
            cApp.Tol.SetPointMerge(inTol)
            Try
                Dim LineEnt1, LineEnt2 As cGrEntLine
                Dim Line1, Line2 As sLine2D, Intersection As sPoint2D
                Dim RepList As cGraphicObjects
                RepList = New cGraphicObjects
                LineEnt1 = inList(0)
                LineEnt2 = inList(1)
                Line1 = LineEnt1.Line
                Line2 = LineEnt2.Line
                Intersection = Nothing
                If mVectors.RayIntersection2D(Line1, Line2, Intersection) = LineLineChecks.Intersect Then
                    RepList.Add(LineEnt1)
                    RepList.Add(LineEnt2)
                    If inUndoID <> "" Then
                        UndoList.AddNew(inUndoID, BasicEntOperations.LineTrimExtend.ToString, RepList, New Object() {Line1, Line2})
                    End If
                    ' The endpoint nearer the crossing is moved onto it, exactly as in
                    ' EntTrimExtendLines.
                    If Intersection.DistanceFromPoint(Line1.Pt1) < Intersection.DistanceFromPoint(Line1.Pt2) Then
                        Line1.Pt1 = Intersection
                    Else
                        Line1.Pt2 = Intersection
                    End If
                    If Intersection.DistanceFromPoint(Line2.Pt1) < Intersection.DistanceFromPoint(Line2.Pt2) Then
                        Line2.Pt1 = Intersection
                    Else
                        Line2.Pt2 = Intersection
                    End If
                    ' With (0,0)-(3,0) and (5,-1)-(5,1), the first grows from length 3 to 5 and is
                    ' updated, while the second would shrink from 2 to 1 and is left as it was.
                    If Line1.Length() > LineEnt1.Line.Length() Then LineEnt1.Line = Line1
                    If Line2.Length() > LineEnt2.Line.Length() Then LineEnt2.Line = Line2
                    EntExtendLineToLine = FunctionResponse.OK
                End If
            Catch ex As Exception
            End Try
            cApp.Tol.ReSetPointMerge()
        End If
    End Function
    ''' <summary>
    ''' Cuts one shape out of another when exactly two entities are given and each reports exactly
    ''' one polygon; otherwise an empty collection is returned.
    ''' </summary>
    Public Overridable Function EntSubstractShapes(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inDelOriginal As Boolean, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        If NObjs = 2 Then
            cApp.Tol.SetPointMerge(inTol)
            Dim RepList, OrgList As New cGraphicEntities
            Dim FirstIndex, SecondIndex As Integer
            ' The entity with the lower ZOrder comes first, and on equal values the original order
            ' is kept, so the shape drawn on top is cut out of the one beneath it.
            If inList.Item(0).ZOrder > inList.Item(1).ZOrder Then
                FirstIndex = 1
                SecondIndex = 0
            Else
                FirstIndex = 0
                SecondIndex = 1
            End If
            Dim FirstEnt As cGraphicEntity = inList(FirstIndex)
            Dim SecondEnt As cGraphicEntity = inList(SecondIndex)
            Dim FirstPgons As sPolygons2D = FirstEnt.GetPolygons
            Dim SecondPgons As sPolygons2D = SecondEnt.GetPolygons
            If FirstPgons.Count() = 1 And SecondPgons.Count() = 1 Then
                ' Subtraction can leave several separate pieces; each becomes its own new polygon
                ' entity.
                Dim SubRes As sPolygons2D = FirstPgons(1).Subtract(SecondPgons(1))
                If SubRes.Count() > 0 Then
                    If inDelOriginal Then
                        FirstEnt.Alive = False
                        SecondEnt.Alive = False
                    End If
                    ' Both originals are recorded as undo targets even when deletion is off; the
                    ' new pieces form the replacement list, matching how ShapeBoolean undo revives
                    ' targets and kills the first parameter.
                    RepList.Add(FirstEnt)
                    RepList.Add(SecondEnt)
                    Dim i As Integer
                    Dim mypPnts As sPoints2D, myEnt As cGrEntPolygon
                    For i = 1 To SubRes.Count()
                        ' The result points are duplicated before being handed to each new polygon
                        ' entity.
                        mypPnts = SubRes(i).Points.Duplicate
                        myEnt = New cGrEntPolygon(mypPnts.Points)
                        myEnt.Selected = inSelectNew
                        Entities.Add(myEnt)
                        OrgList.Add(myEnt)
                    Next i
                    If Entities.Count > 0 And inUndoID <> "" Then
                        UndoList.AddNew(inUndoID, BasicEntOperations.ShapeBoolean.ToString, RepList, OrgList)
                    End If
                End If
            End If
            cApp.Tol.ReSetPointMerge()
        End If
        EntSubstractShapes = Entities
    End Function
    ''' <summary>
    ''' Pools the edges of every polygon from every given entity, splits them where they cross, and
    ''' rebuilds the resulting paths as polyline entities.
    ''' </summary>
    Public Overridable Function EntSplitShapes(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inDelOriginal As Boolean, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        If NObjs > 0 Then
            cApp.Tol.SetPointMerge(inTol)
            Dim RepList, OrgList As New cGraphicEntities, Pgons As New sPolygons2D(0)
            Dim i As Integer
            Dim myEnt As cGraphicEntity
            For i = 0 To NObjs - 1
                myEnt = inList.Item(i)
                Dim mypgons As sPolygons2D = myEnt.GetPolygons
                ' Entities whose polygon list is Nothing are skipped, and only those that supplied
                ' polygons are flagged or recorded.
                If mypgons.Polygons IsNot Nothing Then
                    Pgons.Add(mypgons)
                    If inDelOriginal Then myEnt.Alive = False
                    RepList.Add(myEnt)
                End If
            Next i
            If Pgons.Count > 0 Then
                Dim CommonLines As New sLines2D
                Dim mylines As sLines2D
                Dim Count As Integer
                Count = Pgons.Count
                For i = 1 To Count
                    mylines = Pgons(i).GetLines
                    Dim k As Integer
                    For k = 1 To mylines.Count
                        ' Each edge is tagged with the 1-based number of its source polygon as
                        ' text before all edges are pooled.
                        mylines.Lines(k).Tag = i.ToString
                    Next k
                    CommonLines.Add(mylines)
                Next i
                ' Pooled edges are divided where they cross each other, so the paths built next
                ' break at every intersection.
                CommonLines.DevideForSelfIntersections(False)
                Count = CommonLines.Count

                Dim myPlines As sPolyLines2D
                Dim mypPnts As sPoints2D, PlGr As cGrEntPolyLine, p As Integer
                ' The split edges are chained into paths, and each path becomes a new polyline
                ' entity with its own duplicated points.
                myPlines = CommonLines.GetPolylinePaths(True, True, True)
                For p = 1 To myPlines.Count()
                    mypPnts = myPlines(p).Points.Duplicate
                    PlGr = New cGrEntPolyLine(mypPnts.Points)
                    PlGr.Selected = inSelectNew
                    OrgList.Add(PlGr)
                    Entities.Add(PlGr)
                Next p
            End If
            ' The sources are the undo targets and the new polylines the replacement, under the
            ' ShapeBoolean operation.
            If Entities.Count > 0 And inUndoID <> "" Then
                UndoList.AddNew(inUndoID, BasicEntOperations.ShapeBoolean.ToString, RepList, OrgList)
            End If
            cApp.Tol.ReSetPointMerge()
        End If
        EntSplitShapes = Entities
    End Function
    ''' <summary>
    ''' Collects the polygons of every given entity and merges them with MergeByParts; only when
    ''' that succeeds are new polygon entities made and the sources flagged.
    ''' </summary>
    Public Overridable Function EntMergeShapes(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inDelOriginal As Boolean, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        If NObjs > 0 Then
            cApp.Tol.SetPointMerge(inTol)
            Dim RepList, OrgList As New cGraphicEntities, MergeRes As cGraphicEntities
            Dim MergePgons As New sPolygons2D
            Dim i As Integer
            Dim myEnt As cGraphicEntity
            For i = 0 To NObjs - 1
                ' A failure on one entity, including one that is not a cGraphicEntity, skips it
                ' and the loop continues.
                Try
                    myEnt = inList.Item(i)
                    Dim mypgons As sPolygons2D = myEnt.GetPolygons
                    If mypgons.Polygons IsNot Nothing Then
                        MergePgons.Add(mypgons)
                        OrgList.Add(myEnt)
                    End If
                Catch ex As Exception
                End Try
            Next i
            If MergePgons.Count() > 0 Then
                ' A False result leaves the sources untouched and returns an empty collection.
                If MergePgons.MergeByParts(6.0) Then
                    For i = 1 To MergePgons.Count()
                        Dim mypPnts As sPoints2D, myPgonEnt As cGrEntPolygon
                        mypPnts = MergePgons(i).Points.Duplicate
                        myPgonEnt = New cGrEntPolygon(mypPnts.Points)
                        myPgonEnt.Selected = inSelectNew
                        Entities.Add(myPgonEnt)
                        RepList.Add(myPgonEnt)
                    Next i
                    ' Alive is set to Not inDelOriginal, so with deletion off any dead source
                    ' becomes alive again.
                    For i = 0 To OrgList.Count - 1
                        OrgList.Item(i).Alive = Not inDelOriginal
                    Next i
                    ' The sources are the undo targets and the merged polygons the replacement,
                    ' under the ShapeBoolean operation.
                    If Entities.Count > 0 And inUndoID <> "" Then
                        UndoList.AddNew(inUndoID, BasicEntOperations.ShapeBoolean.ToString, OrgList, RepList)
                    End If
                End If
            End If
            cApp.Tol.ReSetPointMerge()
        End If
        EntMergeShapes = Entities
    End Function
    ''' <summary>
    ''' Keeps only the overlap of two entities that each report exactly one polygon, in the order
    ''' given; each overlap piece becomes a new polygon entity.
    ''' </summary>
    Public Overridable Function EntIntersectShapes(ByVal inList As cGraphicObjects, ByVal inTol As Double, ByVal inDelOriginal As Boolean, ByVal inSelectNew As Boolean, ByVal inUndoID As String) As cGraphicEntities
        Dim NObjs As Integer = inList.Count
        Dim Entities As New cGraphicEntities
        If NObjs = 2 Then
            cApp.Tol.SetPointMerge(inTol)
            Dim RepList, OrgList As New cGraphicEntities
            Dim FirstIndex, SecondIndex As Integer

            FirstIndex = 0
            SecondIndex = 1

            Dim FirstEnt As cGraphicEntity = inList(FirstIndex)
            Dim SecondEnt As cGraphicEntity = inList(SecondIndex)
            Dim FirstPgons As sPolygons2D = FirstEnt.GetPolygons
            Dim SecondPgons As sPolygons2D = SecondEnt.GetPolygons
            If FirstPgons.Count() = 1 And SecondPgons.Count() = 1 Then
                ' Clipping the first polygon by the second can give several separate overlap
                ' pieces, or none when the shapes do not touch.
                Dim ISect As sPolygons2D = FirstPgons(1).ClipPolygon(SecondPgons(1))
                If ISect.Count() > 0 Then
                    Dim i As Integer
                    Dim mypPnts As sPoints2D, myEnt As cGrEntPolygon
                    For i = 1 To ISect.Count()
                        mypPnts = ISect(i).Points.Duplicate
                        myEnt = New cGrEntPolygon(mypPnts.Points)
                        Entities.Add(myEnt)
                        OrgList.Add(myEnt)
                    Next i
                    ' The sources are flagged only when some overlap exists; with deletion off
                    ' they are set alive.
                    FirstEnt.Alive = Not inDelOriginal
                    SecondEnt.Alive = Not inDelOriginal
                    RepList.Add(FirstEnt)
                    RepList.Add(SecondEnt)
                    ' The sources are the undo targets and the overlap pieces the replacement,
                    ' matching how ShapeBoolean undo revives and kills.
                    UndoList.AddNew(inUndoID, BasicEntOperations.ShapeBoolean.ToString, RepList, OrgList)
                End If
            End If
            cApp.Tol.ReSetPointMerge()
        End If
        EntIntersectShapes = Entities
    End Function

#Region "Undo"
    ''' <summary>
    ''' Replays an undo entry written by the Ent methods; the result is NotOK unless a branch below
    ''' completes and sets OK.
    ''' </summary>
    Public Function UndoEnitityOperation(ByVal inOp As cOperation) As FunctionResponse
        Dim Res As FunctionResponse = FunctionResponse.NotOK
        ' An empty operation type returns NotOK without attempting to parse it.
        If Not inOp.OperationType = "" Then
            Dim ntype As BasicEntOperations
            Try
                ' The stored type is the enum member's name as written by ToString, parsed back
                ' case-sensitively; an unknown name throws, is caught below, and leaves the result
                ' NotOK.
                ntype = System.Enum.Parse(GetType(BasicEntOperations), inOp.OperationType)
                Select Case ntype
                    Case BasicEntOperations.LineSplit

                    Case BasicEntOperations.LineTrimExtend
                        Dim Line1, Line2 As cGrEntLine, myline1, myline2 As sLine2D
                        ' The first two targets are the lines from the trim or extend, and the two
                        ' parameters are the line values stored before their endpoints moved.
                        Line1 = inOp.TargetObjets(0)
                        Line2 = inOp.TargetObjets(1)
                        myline1 = inOp.Parameters(0)
                        myline2 = inOp.Parameters(1)
                        ' Assigning the stored values restores both lines' geometry.
                        Line1.Line = myline1
                        Line2.Line = myline2
                        Res = FunctionResponse.OK
                    Case BasicEntOperations.Offset

                    Case BasicEntOperations.Replicate

                    Case BasicEntOperations.Convert, BasicEntOperations.ShapeBoolean
                        Dim grobjs As cBaseCollection, grobj As cGraphicObject
                        Dim i As Integer
                        grobjs = inOp.TargetObjets
                        ' Every target, meaning the sources of a conversion or boolean, is made
                        ' alive again.
                        For i = 0 To inOp.TargetObjets.Count - 1
                            grobj = inOp.TargetObjets(i)
                            grobj.Alive = True
                        Next i
                        Dim mygrobjs As cGraphicObjects, mygrobj As cGraphicObject
                        ' The first parameter holds the entities the operation created; each is
                        ' flagged not alive, which hides them without removing them from any list.
                        mygrobjs = inOp.Parameters(0)
                        For i = 0 To mygrobjs.Count - 1
                            mygrobj = mygrobjs.Item(i)
                            mygrobj.Alive = False
                        Next i
                        Res = FunctionResponse.OK
                    Case BasicEntOperations.Devide, BasicEntOperations.Combine

                End Select
            Catch ex As Exception
            End Try
        End If
        Return Res
    End Function
#End Region
End Class

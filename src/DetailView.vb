Option Compare Text

Imports CSINAControls

Partial Public Structure sDODrawingScalesList

  ''' <summary>
  ''' Each lists' own IDName is the unit tag ("In" or "SI"); Captions() returns these per list.
  ''' </summary>
  Public IDName As String

  ''' <summary>
  ''' Used from index 1; Items(1) is read straight after the first AddNew, so slot 0 stays unused.
  ''' </summary>
  Public Items() As sDODrawingScales

  Public ScalesID As Integer

  ''' <summary>
  ''' Fills list 1 (engineering), 2 (metric) and 3 (US architectural), each ordered from the
  ''' largest factor to the smallest. GetIndex depends on that order.
  ''' </summary>
  Public Sub New(ByVal inDef As Double)
    Me.AddNew("In", "Engineering")
    With Me.Items(1)
      ' The engineering factor is inches of model per inch of paper: 40 feet times 12 gives 480.
      .AddNew("1''=40'-0''", (12 * 40))
      .AddNew("1''=32'-0''", (12 * 32))
      .AddNew("1''=24'-0''", (12 * 24))
      .AddNew("1''=16'-0''", (12 * 16))
      .AddNew("1''=12'-0''", (12 * 12))
      .AddNew("1''=8'-0''", (12 * 8))
      .AddNew("1''=6'-0''", (12 * 6))
      .AddNew("1''=4'-0''", (12 * 4))
      .AddNew("1''=3'-0''", (12 * 3))
      .AddNew("1''=2'-0''", (12 * 2))
      .AddNew("1''=1'-6''", (12 * 1.5))
      .AddNew("1''=1'-0''", (12 * 1))
      .AddNew("1''=0'-6''", (12 * 0.5))
      .AddNew("1''=0'-3''", (12 / 4))
      .AddNew("1''=0'-2''", (12 / 6))
      .AddNew("1''=0'-1''", (12 / 12))
    End With


    Me.AddNew("SI", "Metric")
    With Me.Items(2)
      ' new should be bigger is closer the real size
      .AddNew("1:500", (500))
      .AddNew("1:400", (400))
      .AddNew("1:300", (300))
      .AddNew("1:200", (200))
      .AddNew("1:150", (150))
      .AddNew("1:100", (100))
      .AddNew("1:75", (75))
      .AddNew("1:50", (50))
      .AddNew("1:40", (40))
      .AddNew("1:25", (25))
      .AddNew("1:20", (20))
      .AddNew("1:15", (15))
      .AddNew("1:10", (10))
      .AddNew("1:5", (5))
      .AddNew("1:2", (2))
      .AddNew("1:1", (1))
    End With

    Me.AddNew("In", "US Architectural")
    With Me.Items(3)
      ' 1/32 inch representing 12 inches gives 12 * 32 = 384.
      .AddNew("1/32''=1'-0''", (12 * 32))
      .AddNew("1/16''=1'-0''", (12 * 16))
      .AddNew("1/8''=1'-0''", (12 * 8))
      .AddNew("1/4''=1'-0''", (12 * 4))
      .AddNew("1/2''=1'-0''", (12 * 2))
      .AddNew("1''= 1'-0''", (12 * 1))
      .AddNew("2''=1'-0''", (12 / 2))
      .AddNew("6''=1'-0''", (12 / 6))
      .AddNew("1'=1'-0''", (12 / 12))
    End With
    ' The engineering list is active until InitializeForUnits or ScalesID changes it.
    ScalesID = 1
  End Sub

  Public Function Count() As Integer
    If Me.Items Is Nothing Then
      Return 0
    Else
      ' The upper bound equals the number of lists because slot 0 is unused.
      Return Me.Items.GetUpperBound(0)
    End If
  End Function

  ''' <summary>
  ''' Looks the caption up in every list, then maps its factor to the nearest entry of the active
  ''' list. This turns a caption from another unit system into a local one. Example: "1:50" has
  ''' factor 50; with the engineering list active, 48 is within 5, so "1''=4'-0''" comes back. An
  ''' unknown caption leaves the factor at 0, which maps to the last entry.
  ''' </summary>
  Public Function FindMatchingScaleCaption(ByVal inCap As String) As String
    ' search the possible scales for a match to the names stored in my BaseView
    ' Find the closest to the real scale factor
    Dim I As Integer
    Dim tempItem As Integer

    Dim tempScaleFact As Double = 0.0
    Dim J As Integer
    For I = 1 To Me.Count
      For J = 1 To Items(I).Count
        If Items(I).Items(J).Caption = inCap Then
          tempScaleFact = Items(I).Items(J).Factor
          Exit For
        End If
      Next J
      ' The inner Exit For only leaves the J loop, so this check is what stops the outer search
      ' at the first list with a match.
      If tempScaleFact > 0 Then Exit For
    Next I
    tempItem = Me.GetIndex(tempScaleFact)
    FindMatchingScaleCaption = Me.Items(ScalesID).Items(tempItem).Caption
  End Function

  ''' <summary>
  ''' Returns the 1-based position of the caption in the active list, or 0 when it is absent (the
  ''' Integer default).
  ''' </summary>
  Public Function GetIndex(ByVal inCap As String) As Integer
    Dim lItems() As String = CurrentScaleList()
    Dim I As Integer
    Dim nIts As Integer

    nIts = lItems.GetUpperBound(0)
    For I = 1 To nIts
      If inCap = lItems(I) Then Return I
    Next I
  End Function

  ''' <summary>
  ''' Picks the closest scale in the active list, assuming factors are sorted from largest to
  ''' smallest. Inputs above the first factor give 1 and inputs below the last give the last
  ''' index. Otherwise a factor within 10% of the input wins. Failing that, the index just before
  ''' the first smaller factor is returned, which rounds toward the larger factor. Example in the
  ''' metric list: 60 has a delta of 6, and neither 75 nor 50 is that close. The first factor
  ''' below 60 is 50 at index 8, so the result is 7 (1:75).
  ''' </summary>
  Public Function GetIndex(ByVal inScaleFact As Double) As Integer
    Dim I As Integer
    Dim J As Integer
    Dim tempfact As Double

    Dim tempBound = Items(ScalesID).Count
    If inScaleFact > Items(ScalesID).Items(1).Factor Then
      Return 1
    ElseIf inScaleFact < Items(ScalesID).Items(tempBound).Factor Then
      Return tempBound
    End If
    Dim Delta As Double = (inScaleFact / 10.0)

    For I = 1 To tempBound
      If Math.Abs(inScaleFact - Me.Items(ScalesID).Items(I).Factor) <= Delta Then Return I
    Next I

    For J = 1 To tempBound
      tempfact = Items(ScalesID).Items(J).Factor
      If tempfact < inScaleFact Then
        Return J - 1
      End If
    Next J
  End Function

  ''' <summary>
  ''' Returns the index of the smallest factor that is not below the input, so an exact match
  ''' returns itself. Example: 60 in the metric list gives 7 (1:75). An input below the smallest
  ''' factor or equal to it gives the last index.
  ''' </summary>
  Public Function GetIndexForNextHigherFactor(ByVal inScaleFact As Double) As Integer
    Dim J As Integer
    Dim tempfact As Double
    Dim tempBound = Items(ScalesID).Count
    If inScaleFact > Items(ScalesID).Items(1).Factor Then
      Return 1
    ElseIf inScaleFact < Items(ScalesID).Items(tempBound).Factor Then
      Return tempBound
    End If

    For J = 1 To tempBound
      tempfact = Items(ScalesID).Items(J).Factor
      If tempfact < inScaleFact Then
        Return J - 1
      End If
    Next J
    Return tempBound
  End Function


  ''' <summary>
  ''' Tries the active list first, then any list, and returns 0 if no list has the caption.
  ''' </summary>
  Public Function GetFactor(ByVal inCap As String) As Double
    Dim I As Integer
    Dim J As Integer
    Dim K As Integer
    Dim lItems() As String = CurrentScaleList()
    Dim nIts As Integer

    nIts = lItems.GetUpperBound(0)
    For I = 1 To nIts
      If inCap = lItems(I) Then Return Me.Items(ScalesID).Items(I).Factor
    Next I

    ' try for a generic factor
    For J = 1 To Me.Count
      For K = 1 To Me.Items(J).Count
        If inCap = Me.Items(J).Items(K).Caption Then
          Return Me.Items(J).Items(K).Factor
        End If
      Next K
    Next J
  End Function

  ''' <summary>
  ''' An index out of range falls back to the first (largest) factor of the active list.
  ''' </summary>
  Public Function GetFactor(ByVal inIndex As Integer) As Double
    Dim bounds As Integer = Me.Items(ScalesID).Count
    If inIndex > 0 And inIndex <= bounds Then
      Return Me.Items(ScalesID).Items(inIndex).Factor
    Else
      Return Me.Items(ScalesID).Items(1).Factor
    End If
  End Function

  ''' <summary>
  ''' Searches only the active list and keeps inOldFact when the caption is not there.
  ''' </summary>
  Public Function GetFactor(ByVal inCap As String, ByVal inOldFact As Double) As Double
    Dim I As Integer
    Dim tempScaleFact As Double
    Dim lItems() As String = CurrentScaleList()
    Dim nIts As Integer

    nIts = lItems.GetUpperBound(0)
    For I = 1 To nIts
      If inCap = lItems(I) Then
        tempScaleFact = Me.Items(ScalesID).Items(I).Factor
        Exit For
      End If
    Next I
    If tempScaleFact > 0 Then Return tempScaleFact
    Return inOldFact
  End Function

  Public Function FindClosestScaleFact(ByVal inFact As Double) As Double
    Dim I As Integer
    I = Me.GetIndex(inFact)
    Return Me.Items(ScalesID).Items(I).Factor
  End Function

  Public Function FindClosestHigherScaleFact(ByVal inFact As Double) As Double
    Dim I As Integer
    I = Me.GetIndexForNextHigherFactor(inFact)
    Return Me.Items(ScalesID).Items(I).Factor
  End Function

  Public Function GetScaleCaption(ByVal inScaleFact As Double, _
              Optional ByVal inIncludeParenthesis As Boolean = True _
              ) As String
    Dim I As Integer
    Dim tempScale As String

    I = Me.GetIndex(inScaleFact)
    tempScale = Me.Items(ScalesID).Items(I).Caption
    ' By default the caption comes back wrapped, for example "(Scale = 1:50)".
    If inIncludeParenthesis Then tempScale = "(Scale = " & tempScale & ")"
    GetScaleCaption = tempScale
  End Function

  ''' <summary>
  ''' By default the result is 1-based with slot 0 empty, so 3 lists give indexes 0..3. Zero-based
  ''' gives 0..2.
  ''' </summary>
  Public Function Captions(Optional ByVal isZeroBased As Boolean = False) As String()
    Dim I As Integer
    Dim J As Integer
    Dim inBound As Integer
    Dim iOffSet As Integer = 0
    inBound = Me.Count
    If isZeroBased Then iOffSet = 1
    ReDim Captions(inBound - iOffSet)

    For I = 1 To inBound
      J = I - iOffSet
      Captions.SetValue(Me.Items(I).IDName, J)
    Next I
  End Function

  Default Public Property Item(ByVal Index As Integer) As sDODrawingScales
    Get
      Dim bounds As Integer = Me.Count

      If Index > 0 And Index <= bounds Then
        Return Me.Items(Index)
      Else
        ' An out-of-range read returns a fresh empty entry instead of throwing, and an
        ' out-of-range write is dropped.
        Return New sDODrawingScales()
      End If
    End Get
    Set(ByVal Value As sDODrawingScales)
      Dim bounds As Integer = Me.Count
      If Index > 0 And Index <= bounds Then
        Me.Items(Index) = Value
      End If
    End Set
  End Property

  Public Function CurrentScaleList(Optional ByVal isZeroBased As Boolean = False) As String()
    Return Me.Items(ScalesID).Captions(isZeroBased)
  End Function

  Public Sub InitializeForUnits(ByVal inUnitCode As Integer)
    Select Case inUnitCode
      ' Codes 1 to 4 choose the engineering list and anything else the metric one. List 3 is
      ' never chosen here.
      Case eDataBaseUnits.Eng_lb_in, eDataBaseUnits.Eng_lb_ft, eDataBaseUnits.Eng_Kip_in, eDataBaseUnits.Eng_Kip_ft
        'case imperial
        Me.ScalesID = 1
      Case Else
        'case metric
        Me.ScalesID = 2
    End Select
  End Sub

End Structure

#Region "cDetBaseView"

''' <summary>
''' used to contain information about a view created from a single flat-type survace area connected
''' </summary>
''' <remarks></remarks>
Public Class cDetBaseView
  Inherits cBaseObject
#Region "Member Variables"
  Private myDetObj As cDetailedObject
  Private myDetObjID As String
  Private myDetObjCap As String
  Private myDetObjType As MemberTypes

  Private myDetModelType As DetModelTypes                  ' to tell rebar, concrete, etc.

  Private myViewType As MemberDetViewTypes
  Private myViewSubType As String
  Private myScaleX As Double
  Private myScaleY As Double

  ' these are the details of the view that can be changed by the USER
  Private myViewLine As sLine3D                ' the start/end points of the corrd system of the view (used to move)
  Private myViewDir As sPoint3D                 ' the direction (abouve, below, left, right, etc)
  Private myViewBounds As sBounds3D

  Private myDetObjBounds As sBounds3D

  Private myIsGenerated As Boolean

  Private myIsCurrent As Boolean

  Private myIsModified As Boolean     ' if the base view has been modified from its originally stored state

  Private myIDTag As String           ' the name to show in the seperate views tabs

  Private myView2D As sView2D                  ' the actual 2d drawing info

  Private myGrEnts As cGraphicEntities

  Private myCopies As sSelectableList ' contains the views (IDs) of the current copies in the drawing

  Private myDescTarget As System.Windows.Forms.Control
  Private myImageTarget As System.Windows.Forms.Control
  Private WithEvents myPropGrid As ZENLELIXGridEditor

#End Region

#Region "Construn"

  ''' <summary>
  ''' Leaves myDetObj as Nothing. GetViewCopy and WriteToXML dereference it, so it has to be
  ''' assigned before either runs.
  ''' </summary>
  Public Sub New()
    XMLTag = "DetBaseView"
    myGrEnts = New cGraphicEntities
    myView2D = New sView2D("")
  End Sub

  ''' <summary>
  ''' New one for the DetBaseView
  ''' </summary>
  ''' <param name="inID">ID for the base view for the draw and  the bases</param>
  ''' <param name="inCap">Caption (typicaly the type name) of the object (RE 02 - looks like Beam BM 03-ST)</param>
  ''' <param name="inType">Member type</param>
  ''' <param name="inScaleX">Scale in the X (in punches)</param>
  ''' <param name="inScaleY">Scale in the Y (in punches)</param>
  ''' <param name="inViewBound">Bounds of the view in global coordinates</param>
  ''' <param name="inDetObj">Reference to the detailed member object</param>
  ''' <param name="inViewLine">The line showing the reordered base view coord sys when the object was selected</param>
  ''' <param name="inViewDir">The direction of the View</param>
  ''' <param name="inSubType">Used when deciding the boundaries of a surface and the deep beam variations (conc)</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal inID As String, ByVal inCap As String, ByVal inType As MemberDetViewTypes, _
                                    ByVal inScaleX As Double, ByVal inScaleY As Double, _
                                    ByVal inViewBound As sBounds3D, _
                                    ByVal inDetObj As cDetailedObject, ByVal inViewLine As sLine3D, ByVal inViewDir As sPoint3D, _
                                    Optional ByVal inSubType As String = "" _
                                  )
    ' inDetObj must not be Nothing. Its ID, type, caption and bounds are captured now and are
    ' not refreshed later.
    myDetObj = inDetObj
    Me.myDetObjID = inDetObj.IDName
    Me.myDetObjType = inDetObj.MemberType
    Me.myDetObjCap = inDetObj.Caption

    myDetObjBounds = inDetObj.Bounds()

    Me.IDName = inID
    Me.Caption = inCap

    Me.myViewType = inType
    Me.myViewSubType = inSubType
    Me.myScaleX = inScaleX
    Me.myScaleY = inScaleY
    Me.myViewBounds = inViewBound
    Me.myViewLine = inViewLine
    Me.myViewDir = inViewDir

    Me.myGrEnts = New cGraphicEntities
    XMLTag = "DetBaseView"
  End Sub

  ''' <summary>
  ''' A view of the whole detailed object (framing and layout plans of a sub model): the view
  ''' bounds are the object's bounds, with an empty view line and direction.
  ''' </summary>
  Public Sub New(ByVal inID As String, ByVal inCap As String, ByVal inType As MemberDetViewTypes, _
                                    ByVal inScaleX As Double, ByVal inScaleY As Double, _
                                    ByVal inDetObj As cDetailedObject)
    Me.New(inID, inCap, inType, inScaleX, inScaleY, inDetObj.Bounds(), inDetObj, New sLine3D, New sPoint3D)
  End Sub
#End Region

#Region "Member Methods"

  Public Sub AddToView2D(ByVal inView As sView2D)
    Me.myView2D.Add(inView)
  End Sub


#End Region

#Region "Member Properties"

  Public Property GrEntities() As cGraphicEntities
    Get
      Return myGrEnts
    End Get
    Set(ByVal value As cGraphicEntities)
      myGrEnts = value
    End Set
  End Property

  Public Property ViewLine() As sLine3D
    Get
      Return myViewLine
    End Get
    Set(ByVal value As sLine3D)
      myViewLine = value
    End Set
  End Property


  Public Property IsGenerated() As Boolean
    Get
      IsGenerated = Me.myIsGenerated
    End Get
    Set(ByVal Value As Boolean)
      Me.myIsGenerated = Value
    End Set
  End Property

  Public Property IsCurrent() As Boolean
    Get
      Return myIsCurrent
    End Get
    Set(ByVal value As Boolean)
      myIsCurrent = value
    End Set
  End Property

  ' if the base view has been modified from its originally stored state
  Public Property IsModified() As Boolean
    Get
      Return myIsModified
    End Get
    Set(ByVal value As Boolean)
      myIsModified = value
    End Set
  End Property

  Public Property ViewType() As MemberDetViewTypes
    Get
      Return myViewType
    End Get
    Set(ByVal value As MemberDetViewTypes)
      myViewType = value
    End Set
  End Property


  Public Property ViewDepth() As Double
    Get
      ' The view depth is stored as the Z maximum of the view bounds.
      Return Me.myViewBounds.MaxZ
    End Get
    Set(ByVal Value As Double)
      Me.myViewBounds.MaxZ = Value
    End Set
  End Property

  Public ReadOnly Property DetObjType() As MemberTypes
    Get
      Return Me.myDetObjType
    End Get
  End Property

  Public ReadOnly Property DetObjCaption() As String
    Get
      Return Me.myDetObjCap
    End Get
  End Property

  Public Property DetModelType() As DetModelTypes
    Get
      Return Me.myDetModelType
    End Get
    Set(ByVal Value As DetModelTypes)
      Me.myDetModelType = Value
    End Set
  End Property

  ' the name to show in the seperate views tabs
  Public Property IDTag() As String
    Get
      Return Me.myIDTag
    End Get
    Set(ByVal Value As String)
      Me.myIDTag = Value
    End Set
  End Property

  ''' <summary>
  ''' This property allow the user to reasing the boundary member to the base view
  ''' I coulf have truned it to a fucion but since we have a stream of them...
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DetailedObject() As cDetailedObject
    Get
      Return myDetObj
    End Get
    Set(ByVal value As cDetailedObject)
      ' Updates the ID and type only. DetObjCaption and DetObjBounds keep the values from the
      ' previous object, and Nothing here throws.
      Me.myDetObj = value
      Me.myDetObjID = Me.myDetObj.IDName
      Me.myDetObjType = Me.myDetObj.MemberType
    End Set
  End Property


  Public Function ChnageCaption(ByVal inOldCap As String, ByVal inNewCap As String) As FunctionResponse
    Dim Resp As FunctionResponse

    Try
      Dim tempnewcap As String
      tempnewcap = Me.Caption
      ' Only the first occurrence, the object's label, is changed ("1:Sect:1" gives "B1:Sect:1").
      tempnewcap = Replace(tempnewcap, inOldCap, inNewCap, 1, 1)

      Me.Caption = tempnewcap

      ' Any exception is swallowed. If this line fails, the Caption above has already been
      ' changed.
      Me.myView2D.Caption.MainText = Replace(Me.myView2D.Caption.MainText, inOldCap, inNewCap, 1, 1)
    Catch ex As Exception
      ' just ignore the whole thing
    End Try
    Return Resp
  End Function

  ' Add each created view to this collection
  Public Property View2D() As sView2D
    Get
      Return Me.myView2D
    End Get
    Set(ByVal value As sView2D)
      Me.myView2D = value
    End Set
  End Property

  Public Property ViewBounds() As sBounds3D
    Get
      Return Me.myViewBounds
    End Get
    Set(ByVal value As sBounds3D)
      Me.myViewBounds = value
    End Set
  End Property

  Public Property ScaleX() As Double
    Get
      Return Me.myScaleX
    End Get
    Set(ByVal value As Double)
      Me.myScaleX = value
    End Set
  End Property

  Public Property ScaleY() As Double
    Get
      Return Me.myScaleY
    End Get
    Set(ByVal value As Double)
      Me.myScaleY = value
    End Set
  End Property

  Public Property SubType() As String
    Get
      Return Me.myViewSubType
    End Get
    Set(ByVal Value As String)
      Me.myViewSubType = Value
    End Set
  End Property

  Public Property ViewCopyList() As sSelectableList
    Get
      Return Me.myCopies
    End Get
    Set(ByVal Value As sSelectableList)
      Me.myCopies = Value

    End Set
  End Property

  Public Sub AddToViewCopyList(ByVal inView As cGrView2D)
    Me.myCopies.Add(inView.IDName, inView.IsCurrent, inView.BaseViewID)
  End Sub

  Public Sub AddToViewCopyList(ByVal inViewID As String, ByVal inDrgRef As String)
    Me.myCopies.Add(inViewID, True, inDrgRef)
  End Sub


  Public Function AssignViewPropsFromViewOpts() As FunctionResponse
    Me.myView2D.AssignDrawPropertiesFromViewOpts()
    Me.myView2D.AssignTextPropertiesFromViewOpts()
  End Function


  Public ReadOnly Property DetObjBounds() As sBounds3D
    Get
      Return myDetObjBounds
    End Get
  End Property

  ''' <summary>
  ''' Works on the result of Duplicate, so the copy's View2D is a different object from the base
  ''' view's. Draw and text properties are reapplied from the view options.
  ''' </summary>
  Public Function GetViewCopy(ByVal inCap As String) As cGrView2D
    ' this is called by the sheet view to get a copy of this base view
    Dim newView As cGrView2D

    newView = New cGrView2D
    With newView
      .View2D = Me.myView2D.Duplicate
      .BaseViewID = Me.IDName
      .Caption = inCap
      .View2D.AssignDrawPropertiesFromViewOpts()
      .View2D.AssignTextPropertiesFromViewOpts()


      .MemberType = Me.myDetObjType
      .ViewType = Me.myViewType
      ' Requires myDetObj to be set.
      .MemberMaterial = Me.myDetObj.MaterialType

      .IsCurrent = True

      ' and now also copy the related graphic entities 
      Dim i As Integer
      If myGrEnts.Count > 0 Then
        For i = 0 To Me.myGrEnts.Count - 1
          ' Only live entities are carried over, each through Clone.
          If myGrEnts.Item(i).Alive Then
            newView.DrawnEntities.Add(myGrEnts.Item(i).Clone, "")
          End If
        Next i
      End If
    End With
    Return newView
  End Function

  Public Function FinalizeView2D() As FunctionResponse
    ' set scales first
    Dim Resp As FunctionResponse
    Dim Bds As sBounds2D
    Me.myView2D.UpdateEntitiesList()

    Bds.MinX = Me.myViewBounds.MinX
    Bds.MinY = Me.myViewBounds.MinY
    Bds.MaxX = Me.myViewBounds.MaxX
    Bds.MaxY = Me.myViewBounds.MaxY

    Select Case Me.ViewType
      Case MemberDetViewTypes.Section, MemberDetViewTypes.SectionNoBars
        Me.myView2D = Me.myView2D.Duplicate
      Case Else
        Me.myView2D = Me.myView2D.Duplicate
    End Select
    ' reset the list
    Me.myView2D.UpdateEntitiesList()

    ' Divides geometry by the scale, so with ScaleX = 50 a 5000 unit length becomes 100. A zero
    ' scale gives infinite coordinates rather than an error, because this is Double division.
    Me.myView2D.Scale(1 / Me.myScaleX, 1 / Me.myScaleY)
    ' Bounds must be recomputed after scaling so the following Move uses the scaled minimum
    ' corner.
    Me.myView2D.ComputeBounds()

    ' Shifts the view so its lower-left corner sits at the origin.
    Me.myView2D.Move(-Me.myView2D.Bounds.MinX, -Me.myView2D.Bounds.MinY)

    Me.myView2D.ScaleX = Me.myScaleX
    Me.myView2D.ScaleY = Me.myScaleY
    Return Resp
  End Function

  ''' <summary>
  ''' Same as FinalizeView2D but with the given scales. myScaleX and myScaleY are left as they
  ''' were, so the view can end up with a different scale from the base view.
  ''' </summary>
  Public Function FinalizeView2D(ByVal inScaleX As Double, ByVal inScaleY As Double) As FunctionResponse
    ' set scales first
    Dim Resp As FunctionResponse
    Dim Bds As sBounds2D
    Me.myView2D.UpdateEntitiesList()

    Bds.MinX = Me.myViewBounds.MinX
    Bds.MinY = Me.myViewBounds.MinY
    Bds.MaxX = Me.myViewBounds.MaxX
    Bds.MaxY = Me.myViewBounds.MaxY

    Select Case Me.ViewType
      Case MemberDetViewTypes.Section, MemberDetViewTypes.SectionNoBars
        Me.myView2D = Me.myView2D.Duplicate
      Case Else
        Me.myView2D = Me.myView2D.Duplicate
    End Select
    ' reset the list
    Me.myView2D.UpdateEntitiesList()
    Me.myView2D.Scale(1 / inScaleX, 1 / inScaleY)
    Me.myView2D.ComputeBounds()

    Me.myView2D.Move(-Me.myView2D.Bounds.MinX, -Me.myView2D.Bounds.MinY)

    Me.myView2D.ScaleX = inScaleX
    Me.myView2D.ScaleY = inScaleY
    Return Resp
  End Function

  ''' <summary>
  ''' Shares the same myDetObj reference. Only IDTag is copied besides the constructor arguments,
  ''' so the clone has an empty graphics list. It also has no sub type, View2D, copy list or
  ''' flags. The bounds are reread from the detailed object.
  ''' </summary>
  Public Overrides Function Clone() As cBaseObject
    Dim newObj As cDetBaseView
    newObj = New cDetBaseView(IDName, Caption, Me.ViewType, _
                                    Me.ScaleX, Me.ScaleY, Me.ViewBounds, _
                                    myDetObj, Me.ViewLine, Me.myViewDir)
    newObj.IDTag = Me.IDTag

    Return newObj
  End Function


  ' This is the code that used to be in cDetailForm

  Public Overridable Property PropertyGrid() As ZENLELIXGridEditor
    Get
      Return myPropGrid
    End Get
    Set(ByVal value As ZENLELIXGridEditor)
      myPropGrid = value
    End Set
  End Property

  Public Overridable Property DescriptionLabel() As System.Windows.Forms.Control
    Get
      Return myDescTarget
    End Get
    Set(ByVal value As System.Windows.Forms.Control)
      myDescTarget = value
    End Set
  End Property

  Public Overridable Function UpdateEditorGrid() As FunctionResponse
    Return FunctionResponse.OK
  End Function

  Public Overridable Function UpdateFromEditorGrid() As FunctionResponse
    Return FunctionResponse.OK
  End Function

  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    inFile.WriteNodeStart(Me.XMLTag, inTabs)
    inFile.WriteValueLine("IDName", Me.IDName, inTabs + 1)
    inFile.WriteValueLine("Caption", Me.Caption, inTabs + 1)

    inFile.WriteValueLine("DetObjID", Me.myDetObjID, inTabs + 1)
    inFile.WriteValueLine("DetObjType", Me.myDetObjType.ToString, inTabs + 1)
    ' Writes the caption of the current myDetObj, not the one cached at construction, so
    ' myDetObj must be set.
    inFile.WriteValueLine("DetObjCap", Me.myDetObj.Caption, inTabs + 1)

    inFile.WriteValueLine("DetModelType", Me.myDetModelType.ToString, inTabs + 1)

    inFile.WriteValueLine("ViewType", Me.myViewType.ToString, inTabs + 1)
    inFile.WriteValueLine("ScaleX", cApp.DblToStr(Me.myScaleX), inTabs + 1)
    inFile.WriteValueLine("ScaleY", cApp.DblToStr(Me.myScaleY), inTabs + 1)
    ' Optional values are written only when non-empty or True, so a reader has to default the
    ' missing ones.
    If Me.IDTag <> "" Then
      inFile.WriteValueLine("IDTag", Me.IDTag, inTabs + 1)
    End If
    If Me.myViewSubType <> "" Then
      inFile.WriteValueLine("ViewSubType", Me.myViewSubType, inTabs + 1)
    End If

    If Me.myIsGenerated Then
      inFile.WriteValueLine("IsGenerated", Me.myIsGenerated.ToString, inTabs + 1)
    End If
    If Me.myIsCurrent Then
      inFile.WriteValueLine("IsCurrent", Me.myIsCurrent.ToString, inTabs + 1)
    End If
    If Me.myIsModified Then
      inFile.WriteValueLine("IsModified", Me.myIsModified, inTabs + 1)
    End If

    If Me.Tag IsNot Nothing Then
      inFile.WriteValueLine("Tag", CStr(Me.Tag), inTabs + 1)
    End If

    Me.myViewLine.WriteToXML(inFile, inTabs + 1, "ViewLine")
    Me.myViewDir.WriteToXML(inFile, inTabs + 1, "ViewDir")
    Me.myViewBounds.WriteToXML(inFile, inTabs + 1, "ViewBounds")
    Me.myDetObjBounds.WriteToXML(inFile, inTabs + 1, "DetObjBounds")
    ' The 2D view is stored only for generated views.
    If Me.myIsGenerated Then
      Me.myView2D.WriteToXML(inFile, inTabs + 1)
    End If

    ' The node is written whenever there are entities, even if none are alive, and only live
    ' ones go inside.
    If Me.myGrEnts.Count > 0 Then
      inFile.WriteNodeStart("GREntities", inTabs + 1)
      Dim i As Integer
      For i = 0 To Me.myGrEnts.Count - 1
        If Me.myGrEnts.Item(i).Alive Then
          Me.myGrEnts.Item(i).WriteToXML(inFile, inTabs + 2)
        End If
      Next
      inFile.WriteNodeEnd("GREntities", inTabs + 1)
    End If

    inFile.WriteNodeEnd(Me.XMLTag, inTabs)

  End Function

  ''' <summary>
  ''' Reads back what WriteToXML writes, up to inEndTag. The detailed object itself is not in the
  ''' file: the collection that holds the view points it at its object (DetailedObject). Values
  ''' written only when set keep their defaults when absent.
  ''' </summary>
  Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Do Until inFile.EOF
      inFile.ReadNextLine()
      Select Case inFile.TagText
        Case "IDName" : Me.IDName = inFile.ValString
        Case "Caption" : Me.Caption = inFile.ValString
        Case "DetObjID" : Me.myDetObjID = inFile.ValString
        Case "DetObjType" : Me.myDetObjType = CType([Enum].Parse(GetType(MemberTypes), inFile.ValString), MemberTypes)
        Case "DetObjCap" : Me.myDetObjCap = inFile.ValString
        Case "DetModelType" : Me.myDetModelType = CType([Enum].Parse(GetType(DetModelTypes), inFile.ValString), DetModelTypes)
        Case "ViewType" : Me.myViewType = CType([Enum].Parse(GetType(MemberDetViewTypes), inFile.ValString), MemberDetViewTypes)
        Case "ScaleX" : Me.myScaleX = inFile.ValDouble
        Case "ScaleY" : Me.myScaleY = inFile.ValDouble
        Case "IDTag" : Me.IDTag = inFile.ValString
        Case "ViewSubType" : Me.myViewSubType = inFile.ValString
        Case "IsGenerated" : Me.myIsGenerated = inFile.ValBool
        Case "IsCurrent" : Me.myIsCurrent = inFile.ValBool
        Case "IsModified" : Me.myIsModified = inFile.ValBool
        Case "Tag" : Me.Tag = inFile.ValString
        Case "ViewLine" : Me.myViewLine = New sLine3D(inFile.AttributesDouble(","))
        Case "ViewDir" : Me.myViewDir = New sPoint3D(inFile.AttributesDouble(","))
        Case "ViewBounds" : Me.myViewBounds = New sBounds3D(inFile.AttributesDouble(","))
        Case "DetObjBounds" : Me.myDetObjBounds = New sBounds3D(inFile.AttributesDouble(","))
        Case "View2D" : Me.myView2D.ReadFromXML(inFile, inFile.TagTextEnd)
        Case "GREntities" : Me.myGrEnts.ReadFromXML(inFile, inFile.TagTextEnd)
        Case inEndTag : Exit Do
      End Select
    Loop
    Return True
  End Function


  Public Overridable Function UpdateTreeNode(ByVal inNode As System.Windows.Forms.TreeNode) As FunctionResponse
    inNode.Text = Me.Caption
    ' Tag holds the view itself so a tree selection can get back to it.
    inNode.Tag = Me
    Return FunctionResponse.OK
  End Function



#End Region

End Class

#End Region


#Region "cDetBaseViews"

''' <summary>
''' used to contain information about a view created from a single flat-type survace area connected
''' </summary>
''' 
Public Class cDetBaseViews
  Inherits cBaseCollection

#Region "Construn"

  Public Sub New()
    XMLTag = "DetBaseViews"
  End Sub

#End Region

#Region "Extra Member Properties"

  ''' <summary>
  ''' Returns all the visible Captions for a specific Type of views
  ''' </summary>
  ''' <param name="inType">What view type</param>
  ''' <value></value>
  ''' <returns>String array with the caption of all the serching views</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Captions(ByVal inType As MemberDetViewTypes) As String()
    Get
      ' The result is 1-based with slot 0 empty: two matches give an array of length 3. With no
      ' match the array stays Nothing.
      Dim outCaptions() As String
      Dim cnt As Integer = 0
      Dim I As Integer

      For I = 0 To Me.Count - 1
        If Me.Item(I).ViewType = inType Then
          cnt = cnt + 1
          ReDim Preserve outCaptions(cnt)
          outCaptions(cnt) = Me.Item(I).Caption
        End If
      Next I

      Captions = outCaptions
    End Get
  End Property

#End Region

#Region "Collection Methods"

  Public Function Add(ByVal inObj As cDetBaseView, _
                        Optional ByVal inKey As String = "") As cDetBaseView

    If inKey = "" Then inKey = inObj.IDName
    Me.List.Add(inObj)
    ' An empty IDName becomes the 1-based list position after adding, so the third view gets
    ' "3".
    If inObj.IDName = "" Then inObj.IDName = CStr(Me.List.Count)
    Return inObj
  End Function


  ''' <summary>
  ''' To remove an object from the collection by  index (BaseViewsCurrentItem)
  ''' </summary>
  ''' <param name="Index">index is from with 0 to bounds</param>
  ''' <remarks></remarks>
  Public Overloads Sub Remove(ByVal Index As Integer)
    ' Indexes outside 0..Count-1 are ignored silently.
    If Index > (Me.Count - 1) Or Index < 0 Then
    Else
      Me.List.RemoveAt(Index)
    End If
  End Sub


  ' seems incorrect  (from the seetings of view line in detailform i think)
  Public Sub SetDetObject(ByVal inObj As cDetailedObject)
    Dim I As Integer
    For I = 0 To Me.Count - 1
      ' Dead views keep their old object.
      If Me.Item(I).Alive Then Me.Item(I).DetailedObject = inObj
    Next I
  End Sub

#End Region

#Region "Extra Methods"


  Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cDetBaseView
    Get
      Return CType(Me.List.Item(Index), cDetBaseView)
    End Get
  End Property

  ''' <summary>
  ''' The default form by view type gives the Captions of that type, so that BaseViews(i) gives a
  ''' view and BaseViews(MemberDetViewTypes.Section) the section captions.
  ''' </summary>
  Default Public Shadows ReadOnly Property Item(ByVal inType As MemberDetViewTypes) As String()
    Get
      Return Captions(inType)
    End Get
  End Property

  ''' <summary>
  ''' Gets a base view by ID
  ''' </summary>
  ''' <param name="inID">Base view ID </param>
  ''' <param name="inCheckAlive">Optional bool to include or not the deleted views</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetBaseView(ByVal inID As String, _
                              Optional ByVal inCheckAlive As Boolean = True) As cDetBaseView
    Dim I As Integer

    For I = 0 To Me.Count - 1
      If inCheckAlive = True Then
        If Me.Item(I).Alive Then
          If Me.Item(I).IDName = inID Then Return CType(Me.List.Item(I), cDetBaseView)
        End If
      Else
        If Me.Item(I).IDName = inID Then Return CType(Me.List.Item(I), cDetBaseView)
      End If
    Next I
  End Function

  ''' <summary>
  ''' Sets a base view by ID
  ''' </summary>
  ''' <param name="inID">Baseview ID</param>
  ''' <param name="inView">Values to be used to add</param>
  ''' <param name="inCheckAlive">Option to inlude the dead views in search </param>
  ''' <remarks></remarks>
  Public Overloads Sub SetBaseView(ByVal inID As String, ByVal inView As cDetBaseView, _
                              Optional ByVal inCheckAlive As Boolean = True)
    Dim I As Integer

    For I = 0 To Me.Count - 1
      If inCheckAlive = True Then
        If Me.Item(I).Alive Then
          If Me.Item(I).IDName = inID Then Me.List.Item(I) = inView
        End If
      Else
        If Me.Item(I).IDName = inID Then Me.List.Item(I) = inView
      End If
    Next I
  End Sub

  ''' <summary>
  ''' sets a base view by index (0 to N-1)
  ''' </summary>
  ''' <param name="inID">BaseView index 0 to N-1</param>
  ''' <param name="inView">Values to be used to add at the index location</param>
  ''' <remarks></remarks>
  Public Overloads Sub SetBaseView(ByVal inID As Integer, ByVal inView As cDetBaseView)
    ' Indexes outside 0..Count-1 are ignored.
    If inID >= 0 And inID <= Me.Count - 1 Then
      Me.List.Item(inID) = inView
    End If
  End Sub


#End Region


  Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    inFile.WriteNodeStart(Me.XMLTag, inTabs)

    If Me.Caption <> "" Then
      ' Written at the same depth as the node start; only the indentation differs.
      inFile.WriteValueLine("Caption", Me.Caption, inTabs)
    End If

    Dim I As Integer
    For I = 0 To Me.Count - 1
      ' Dead views are not saved, so after a reload the positions of later views shift down.
      If Me.Item(I).Alive Then
        Me.Item(I).WriteToXML(inFile, inTabs + 1)
      End If
    Next I

    inFile.WriteNodeEnd(Me.XMLTag, inTabs)
  End Function


  ''' <summary>
  ''' Reads until EOF, the given end tag or the closing tag of this collection. Each DetBaseView
  ''' node is parsed by a new view and then added.
  ''' </summary>
  Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    Dim nextString As String
    Dim tempBase As cDetBaseView
    While Not inFile.EOF()
      inFile.ReadNextLine()
      nextString = inFile.TagText
      If nextString = "IDName" Then
        Me.IDName = inFile.ValString
      ElseIf nextString = "Caption" Then
        Me.Caption = inFile.ValString
      ElseIf nextString = "DetBaseView" Then
        tempBase = New cDetBaseView
        tempBase.ReadFromXML(inFile, inFile.TagTextEnd)
        Me.Add(tempBase, "")
      ElseIf nextString = inEndTag Then

        Exit While
      ElseIf nextString = "/" & XMLTag Then
        Exit While
      End If
    End While
  End Function


End Class

#End Region

' Holds detailed sub models in an array indexed by DetModelTypes value and runs whole-model
' operations by looping over those slots. The SubModel indexer, also reached as Item,
' DetailedSubModel and DetailingSubModel, guards the upper bound, but most loops index mySubModels
' directly from 0 to its upper bound, so the array must exist first. GetRebarCage and
' GetConcreteSurfaces build the geometric model, which regenerates the cages of active sub models,
' before they collect per-slot results. WriteToXML and ReadFromXML persist the factors, base views
' and sub models, and ConnectToPreviousModel carries base views and per-slot links over from an
' earlier model.
Option Compare Text

Public Class cDetailedModel
    Inherits cDetailedObject
    '================================================================================================
    ' A detailed model is the only detailed object that is not a sub-object to a detailed model.
    ' It holds the various sub models under a detailed object
    ' In addition, it holds the needed information to perform coordinate transforms from the
    ' model to the sub model
    '================================================================================================
    Protected mySubModels() As cDetailedSubModel

    ' In addition, includes factors to take care of unit transformation
    ' Note the difference between factor and scale. Factor is needed only to adjust
    ' object coordinates.  Scale includes, in addition, the scaling needed when
    ' coordinates and views axis vectors are transformed to polylines
    Public FactorLength As Double
    ''' <summary>
    ''' Read from and written to XML under the tag FactForce; nothing else in this class uses it.
    ''' </summary>
    Public FactorForce As Double

    '   Other properties
    Private myIsGenerated As Boolean = False

    Property IsGenerated() As Boolean
        Get
            IsGenerated = myIsGenerated
        End Get
        Set(ByVal Value As Boolean)
            myIsGenerated = Value
        End Set
    End Property


    '   Model functions..
    Public Overridable Function CheckQuickDetailingNeeded() As Boolean

    End Function

    ''' <summary>
    ''' Maps a slot type to its display caption; any DetModelTypes value not listed here returns
    ''' Nothing.
    ''' </summary>
    Public Function SubModelCaption(ByVal inID As DetModelTypes) As String
        Select Case inID
            Case DetModelTypes.BeamsHRS
                Return "Steel Beams"
            Case DetModelTypes.BeamsRC
                Return "RC Beams"
            Case DetModelTypes.ColumnsHRS
                Return "Steel Columns"
            Case DetModelTypes.ColumnsRC
                Return "RC Columns"
            Case DetModelTypes.Footings
                Return "Footings"
            Case DetModelTypes.Frame
                Return "Frames"
            Case DetModelTypes.Main
                Return "Main"
            Case DetModelTypes.Mats
                Return "Mats"
            Case DetModelTypes.Slabs
                Return "Slabs"
            Case DetModelTypes.WallGroup
                Return "Walls"
        End Select
    End Function

    ''' <summary>
    ''' The enum's integer value is the array index, so slot order follows DetModelTypes. Past the
    ''' last slot the getter returns Nothing and the setter does nothing: with slots 0 to 10, ID 11
    ''' reads as Nothing. The array must already be allocated, and the ID must not be negative.
    ''' </summary>
    Default Property SubModel(ByVal inID As DetModelTypes) As cDetailedSubModel
        Get
            Dim myID As Integer = inID
            If myID <= mySubModels.GetUpperBound(0) Then
                Return mySubModels(myID)
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal Value As cDetailedSubModel)
            Dim myID As Integer = inID
            If myID <= mySubModels.GetUpperBound(0) Then
                mySubModels(myID) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Item, DetailedSubModel and DetailingSubModel are the names the callers use for the same slot
    ''' as SubModel.
    ''' </summary>
    Public Property Item(ByVal inID As DetModelTypes) As cDetailedSubModel
        Get
            Return SubModel(inID)
        End Get
        Set(ByVal Value As cDetailedSubModel)
            SubModel(inID) = Value
        End Set
    End Property

    Public Property DetailedSubModel(ByVal inID As DetModelTypes) As cDetailedSubModel
        Get
            Return SubModel(inID)
        End Get
        Set(ByVal Value As cDetailedSubModel)
            SubModel(inID) = Value
        End Set
    End Property

    Public Property DetailingSubModel(ByVal inID As DetModelTypes) As cDetailedSubModel
        Get
            Return SubModel(inID)
        End Get
        Set(ByVal Value As cDetailedSubModel)
            SubModel(inID) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the upper bound, not the number of slots: an array of 0 to 10 gives 10, and no array
    ''' gives 0.
    ''' </summary>
    Public Function SubModelCount() As Integer
        If mySubModels IsNot Nothing Then
            Return mySubModels.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only the object count is checked; an empty slot is not active.
    ''' </summary>
    Public Function IsSubModelActive(ByVal inID As DetModelTypes) As Boolean
        ' Also False when inID is past the last slot, because SubModel then returns Nothing and
        ' the function falls through to its default.
        If SubModel(inID) IsNot Nothing AndAlso SubModel(inID).DetObjects.Count > 0 Then Return True
    End Function

    ''' <summary>
    ''' Builds a fresh cGeometricModel on each call. For every active slot (non-null and holding
    ''' objects), it regenerates that sub model's rebar cage and then adds each of its detail
    ''' objects under an empty key.
    ''' </summary>
    Public Function GetGeometricModel() As cGeometricModel
        Dim nElts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim tSubModel As cDetailedSubModel
        Dim myGeoModel As New cGeometricModel

        nElts = mySubModels.GetUpperBound(0)
        For i = 0 To nElts
            ' The Integer loop counter is passed where a DetModelTypes is expected; the slot index
            ' and the enum value are the same number.
            If IsSubModelActive(i) Then
                tSubModel = SubModel(i)
                tSubModel.GenerateRebarCage()
                For j = 0 To tSubModel.DetObjects.Count - 1
                    myGeoModel.GeomObjects.Add(tSubModel.DetObjects.Item(j), "")
                Next j
            End If
        Next i

        GetGeometricModel = myGeoModel
    End Function

    ''' <summary>
    ''' Hands out the array itself, so assigning an element through the result changes this model's
    ''' slots.
    ''' </summary>
    Public Function GetSubModels() As cDetailedSubModel()
        Return mySubModels
    End Function

    ''' <summary>
    ''' Calls every slot without a null check, so every slot must hold a sub model when this runs.
    ''' </summary>
    Public Overridable Sub DefineDefaultViews()

        Dim nElts As Integer
        Dim i As Integer

        nElts = mySubModels.GetUpperBound(0)
        For i = 0 To nElts
            mySubModels(i).DefineDefaultViews()
        Next i

    End Sub

    ''' <summary>
    ''' Concatenates each sub model's base views, in slot order, into a new collection. This model's
    ''' own myBaseViews are not included, and every slot must be non-null.
    ''' </summary>
    Public Overridable Function GetBaseViews() As cDetBaseViews
        Dim nElts As Integer
        Dim iElts As Integer
        Dim i As Integer
        Dim j As Integer
        Dim tBaseViews As cDetBaseViews
        Dim tBaseView As cDetBaseView
        Dim colBaseViews As New cDetBaseViews()

        nElts = mySubModels.GetUpperBound(0)
        For i = 0 To nElts
            tBaseViews = mySubModels(i).GetBaseViews()
            For j = 0 To tBaseViews.Count - 1
                colBaseViews.Add(tBaseViews.Item(j), "")
            Next j
        Next i
        Return colBaseViews
    End Function

    ''' <summary>
    ''' Clears this model's sub-model base views and takes over inModel's own base views. It then
    ''' links each slot to inModel's slot of the same index when both exist and their ModelType
    ''' matches.
    ''' </summary>
    Function ConnectToPreviousModel(ByVal inModel As cDetailedModel) As FunctionResponse

        Dim nElts As Integer
        Dim nEltsPrev As Integer
        Dim j As Integer
        Dim i As Integer
        Dim myResponse As FunctionResponse = FunctionResponse.OK
        Dim myActivity As cActivity
        Dim mySubActivity As cActivity

        ' The sub-activity is made current, and its caption is rewritten per slot below so the log
        ' shows which type is being connected.
        myActivity = cApp.ActivityLog.AddToCurrent("Connecting Views to Model")
        mySubActivity = cApp.ActivityLog.AddToCurrent(" ")
        cApp.ActivityLog.CurrentActivity = mySubActivity

        ' Here nEltsPrev holds this model's upper bound; it is reassigned to inModel's upper bound
        ' further down.
        nEltsPrev = mySubModels.GetUpperBound(0)

        Dim tSubModel As cDetailedSubModel
        Dim PreSubModel As cDetailedSubModel

        ' We transfer views even if Quick detailing is selected
        ' This case should always be followed by "RefillViews" and never just "RefreshModel"

        ' This is necessary in case the quick detailing mode has changed
        For j = 0 To nEltsPrev
            mySubModels(j).BaseViews.Clear()
        Next j
        ' Each of inModel's base views gets its DetailedObject set to this model before it is
        ' added to this model's BaseViews.
        For j = 0 To inModel.BaseViews.Count - 1
            inModel.BaseViews.Item(j).DetailedObject = Me
            BaseViews.Add(inModel.BaseViews.Item(j), "")
        Next j

        nElts = mySubModels.GetUpperBound(0)
        nEltsPrev = inModel.mySubModels.GetUpperBound(0)

        For i = 0 To nElts
            mySubActivity.Caption = " " & CType(i, DetModelTypes).ToString
            mySubActivity.ChangeStatus(FunctionResponse.None)

            ' inModel.SubModel returns Nothing for an index past inModel's last slot. Models with
            ' different slot counts therefore link only on shared indexes, and only when the types
            ' agree.
            tSubModel = SubModel(i)
            PreSubModel = inModel.SubModel(i)

            If tSubModel IsNot Nothing AndAlso _
                    PreSubModel IsNot Nothing AndAlso _
                    tSubModel.ModelType = PreSubModel.ModelType Then
                tSubModel.ConnectToPreviousModel(PreSubModel)
            End If

        Next i


        ' myResponse never changes from OK, so both activities and the caller always see OK.
        mySubActivity.ChangeStatus(myResponse)
        myActivity.ChangeStatus(myResponse)
        Return myResponse
    End Function

    ''' <summary>
    ''' The story, file and grid members below have empty bodies in this class and return Nothing, 0
    ''' or the enum default until overridden.
    ''' </summary>
    Public Overridable Function StoryName(ByVal inID As Integer) As String
    End Function

    Public Overridable Function StoryElevation(ByVal inID As Integer) As Double
    End Function

    Public Overridable Function Storys() As sEDStorys
    End Function

    Public Overridable Function GenerateMainModelFromFile(ByVal inFile As String) As FunctionResponse

    End Function

    Public Overridable Function GenerateMainModelDirectly(ByVal inMod As Object) As FunctionResponse

    End Function


    ''' <summary>
    ''' Clears the detail objects of every slot. Each Clear sits in its own Try, so an empty slot or
    ''' a failing Clear is skipped and the rest are still cleared; the array itself must exist.
    ''' </summary>
    Public Overridable Function UpdateForCurrentPrefs() As FunctionResponse
        Dim nElts As Integer
        Dim i As Integer

        nElts = mySubModels.GetUpperBound(0)
        For i = 0 To nElts
            Try
                mySubModels(i).DetObjects.Clear()
            Catch ex As Exception

            End Try
        Next i
    End Function

    Public Overridable Sub InitializeSubModels()

    End Sub

    Public Overridable Sub GenerateSubModels()

    End Sub

    Public Overridable Function GenerateAdditionalSDObjets() As FunctionResponse

    End Function

    Public Overridable Function GetPlanGridLinesAccrossLine(ByVal inLine As sLine2D) As sGridLines2D

    End Function

    Public Overridable Function GetPlanGridSystems() As sGridSystems2D

    End Function

    Public Overridable Function GetPlabGridSystems(ByVal inB As sBounds2D) As sGridSystems2D

    End Function

    Public Overridable Function GetSDModel() As Object

    End Function

    Public Overridable Function GetLowestStoryID(ByVal inMembType As DetModelTypes, ByVal inObjSeqID As String) As Integer

    End Function

    ''' <summary>
    ''' Uses the same per-slot Try pattern as UpdateForCurrentPrefs: a slot that throws, including
    ''' an empty one, is skipped.
    ''' </summary>
    Public Function AssignViewPropsFromViewOpts() As FunctionResponse
        Dim i As Integer
        Dim nElts As Integer
        nElts = mySubModels.GetUpperBound(0)

        For i = 0 To nElts
            Try
                mySubModels(i).AssignViewPropsFromViewOpts()
            Catch ex As Exception

            End Try
        Next i

    End Function

    ''' <summary>
    ''' Unlike the Try-guarded loops, a null slot here throws and stops the remaining slots from
    ''' being cleared.
    ''' </summary>
    Public Overridable Sub ClearBaseViews()
        Dim nElts As Integer
        Dim i As Integer

        nElts = mySubModels.GetUpperBound(0)
        For i = 0 To nElts
            mySubModels(i).ClearBaseViews()
        Next i
    End Sub


    ''' <summary>
    ''' First builds and transforms the geometric model, which regenerates the rebar cages of active
    ''' sub models. It then gathers each non-null slot's cage and divides coordinates, polyline
    ''' Factor and Dia by FactorLength.
    ''' </summary>
    Overrides Function GetRebarCage() As sRebarPlines3D
        Dim i As Integer
        Dim j As Integer
        Dim nElts As Integer
        Dim fact As Double
        Dim tGeoModel As cGeometricModel

        tGeoModel = GetGeometricModel()
        tGeoModel.Transform()

        nElts = mySubModels.GetUpperBound(0)

        Dim allMeshInfos As New sRebarPlines3D(0)
        For i = 0 To nElts
            If mySubModels(i) IsNot Nothing Then allMeshInfos.Add(mySubModels(i).GetRebarCage)
        Next i

        fact = FactorLength
        ' A zero FactorLength is treated as 1, so the divisions below never produce infinite or
        ' NaN values.
        If fact = 0 Then fact = 1
        ' Items is 1-based here. Coordinates, Factor and Dia all shrink by the same factor: with
        ' FactorLength 12, a Dia of 6 becomes 0.5 and a Factor of 1 becomes 1/12.
        For j = 1 To allMeshInfos.Count
            allMeshInfos.Items(j).PLine.Scale(1 / fact, 1 / fact, 1 / fact)
            allMeshInfos.Items(j).PLine.Factor = allMeshInfos.Items(j).PLine.Factor / fact
            allMeshInfos.Items(j).Dia = allMeshInfos.Items(j).Dia / fact
        Next
        Return allMeshInfos
    End Function

    ''' <summary>
    ''' The geometric model is built and transformed before the surfaces are collected. Empty slots
    ''' are skipped.
    ''' </summary>
    Overrides Function GetConcreteSurfaces() As sGMAreas
        Dim i As Integer
        Dim nElts As Integer
        Dim tGeoModel As cGeometricModel

        tGeoModel = GetGeometricModel()
        tGeoModel.Transform()

        ' The function name serves as the accumulator, and each non-null slot's areas are appended
        ' in slot order. Unlike GetRebarCage, no FactorLength scaling is applied.
        GetConcreteSurfaces = New sGMAreas
        nElts = mySubModels.GetUpperBound(0)

        For i = 0 To nElts
            If mySubModels(i) IsNot Nothing Then GetConcreteSurfaces.AddAreas(mySubModels(i).GetConcreteSurfaces())
        Next i
    End Function

    Function WriteRebarCageToFile(ByVal inFile As String) As FunctionResponse

    End Function

    ''' <summary>
    ''' Writes Caption, IDName, both factors and the base views, then every sub model one tab
    ''' deeper, all inside this model's XMLTag.
    ''' </summary>
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        inFile.WriteNodeStart(XMLTag, inTabs)
        inFile.WriteValueLine("Caption", Caption, inTabs + 1)
        inFile.WriteValueLine("IDName", IDName, inTabs + 1)

        ' The tags FactLength and FactForce must match the Case labels in ReadFromXML, not the
        ' field names.
        inFile.WriteValueLine("FactLength", FactorLength, inTabs + 1)
        inFile.WriteValueLine("FactForce", FactorForce, inTabs + 1)
        ' Base Views
        myBaseViews.WriteToXML(inFile, inTabs + 1)

        If mySubModels IsNot Nothing Then
            Dim nMmb As Integer
            ' Write a list of submodels
            nMmb = mySubModels.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To nMmb
                Try
                    SubModel(i).WriteToXML(inFile, inTabs + 1)
                Catch ex As Exception
                    ' A slot whose write throws, including an empty slot, is skipped so later sub
                    ' models are still written.
                    Continue For
                End Try
            Next i
        End If

        inFile.WriteNodeEnd(XMLTag, inTabs)

    End Function

    ''' <summary>
    ''' A model without slots gets 11 (0 to 10) before reading; one whose constructor made its sub
    ''' models keeps them, so a type the file lacks keeps its empty sub model, as every slot must
    ''' hold one. Each sub model tag creates its subclass and stores it in the slot of its
    ''' ModelType, so a later tag of the same type replaces an earlier one. Reading stops at
    ''' inEndTag or at end of file.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim nSubMmbs As Integer = 10
        If mySubModels Is Nothing Then ReDim mySubModels(nSubMmbs)

        ' A line whose tag matches no Case is passed over without effect.
        While Not inFile.EOF

            inFile.ReadNextLine()
            ' Option Compare Text makes these tag matches case-insensitive.
            Select Case inFile.TagText

                Case "IDName"
                    IDName = inFile.ValString
                Case "Caption"
                    Caption = inFile.ValString

                Case "FactLength"
                    FactorLength = inFile.ValDouble()
                Case "FactForce"
                    FactorForce = inFile.ValDouble()
                    ' Base views
                Case "DetBaseViews"
                    ' Each nested reader gets the current TagTextEnd as its end tag. The views it
                    ' reads are then pointed back at this model as their DetailedObject.
                    myBaseViews.ReadFromXML(inFile, inFile.TagTextEnd)
                    Dim i As Integer
                    For i = 0 To myBaseViews.Count - 1
                        myBaseViews.Item(i).DetailedObject = Me
                    Next i

                Case "DetailedSubModel"
                    Dim tSubModel As New cDetailedSubModel()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' A ModelType past the last slot is dropped silently by the SubModel setter.
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelMain"
                    Dim tSubModel As New cDetailedSubModel()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelSlabs"
                    Dim tSubModel As New cDetSubModelSlabs()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' Slabs, BeamsRC, Mats and Footings are flagged both ToBeDetailed and
                    ' IsDetailed after reading; UpdateTreeNode shows only sub models with
                    ' IsDetailed set.
                    tSubModel.ToBeDetailed = True
                    tSubModel.IsDetailed = True
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelBeamsRC"
                    Dim tSubModel As New cDetSubModelBeamsRC()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    tSubModel.ToBeDetailed = True
                    tSubModel.IsDetailed = True
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelMats"
                    Dim tSubModel As New cDetSubModelMats()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    tSubModel.ToBeDetailed = True
                    tSubModel.IsDetailed = True
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelFootings"
                    Dim tSubModel As New cDetSubModelFootings()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    tSubModel.ToBeDetailed = True
                    tSubModel.IsDetailed = True
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelTendons"
                    Dim tSubModel As New cDetSubModelTendons()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    ' Tendons get only IsDetailed forced; ToBeDetailed keeps whatever the sub
                    ' model's own reader set.
                    tSubModel.IsDetailed = True
                    SubModel(tSubModel.ModelType) = tSubModel

                ' From here on no flags are forced, so these sub models appear in the tree only if
                ' IsDetailed is already True after reading.
                Case "DetSubModelColumnsRC"
                    Dim tSubModel As New cDetSubModelColumnsRC()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelWallGroup"
                    Dim tSubModel As New cDetSubModelWallGroups()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                ' The WallStack tag creates cDetSubModelWallStacks, and its slot also comes from
                ' the ModelType it read.
                Case "DetSubModelWallStack"
                    Dim tStack As New cDetSubModelWallStacks()
                    tStack.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tStack.ModelType) = tStack

                Case "DetSubModelFrame"
                    Dim tSubModel As New cDetSubModelFrames()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelBeamsHRS"
                    Dim tSubModel As New cDetSubModelBeamsHRS()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                Case "DetSubModelColumnsHRS"
                    Dim tSubModel As New cDetSubModelColumnsHRS()
                    tSubModel.ReadFromXML(inFile, inFile.TagTextEnd)
                    SubModel(tSubModel.ModelType) = tSubModel

                ' This label comes last, so an inEndTag equal to an earlier label would be handled
                ' by that label instead and would not end the loop.
                Case inEndTag
                    Exit While

            End Select

        End While

    End Function

    ''' <summary>
    ''' Fills inNode with this model's caption and sets the model itself as Tag. It then adds child
    ''' nodes for live base views and for detailed sub models, passing inAddBaseViews on to each sub
    ''' model.
    ''' </summary>
    Public Overrides Function UpdateTreeNode(ByVal inNode As System.Windows.Forms.TreeNode, Optional ByVal inAddBaseViews As Boolean = True) As FunctionResponse
        Dim tNode As System.Windows.Forms.TreeNode
        Dim nNodes As Integer
        Dim i As Integer
        Dim nElts As Integer
        Dim j As Integer
        Dim tSubModel As cDetailedSubModel
        Dim tSubNode As System.Windows.Forms.TreeNode

        inNode.Text = Caption
        inNode.Tag = Me

        If myBaseViews IsNot Nothing And inAddBaseViews Then
            nNodes = myBaseViews.Count
            For i = 0 To nNodes - 1
                If myBaseViews.Item(i).Alive Then
                    tNode = inNode.Nodes.Add(myBaseViews.Item(i).Caption)
                    ' The suffix uses the collection index, dead views included, so names can skip
                    ' numbers: if view 0 is not Alive, the first node is named after the parent
                    ' plus _BV1.
                    tNode.Name = inNode.Name & "_BV" & i
                    myBaseViews.Item(i).UpdateTreeNode(tNode)
                End If
            Next i
        End If

        If mySubModels IsNot Nothing Then
            nElts = mySubModels.GetUpperBound(0)
            For j = 0 To nElts
                If mySubModels(j) IsNot Nothing AndAlso mySubModels(j).IsDetailed Then
                    ' The node starts with empty text and is filled by the sub model. Its name
                    ' carries the slot index, so slot 2 under a node named M becomes M_SM2.
                    tSubNode = inNode.Nodes.Add("")
                    tSubNode.Name = inNode.Name & "_SM" & j
                    mySubModels(j).UpdateTreeNode(tSubNode, inAddBaseViews)
                End If
            Next j
        End If

        Return FunctionResponse.OK

    End Function


    ''' <summary>
    ''' For each point 1 to nTot of x and y, asks every slab object for provided reinforcement and
    ''' writes the values into the output arrays at that point's index. Returns True if any point
    ''' was found in any slab.
    ''' </summary>
    Public Function GetProvidedReinforcementSlab(ByVal nTot As Integer, _
                                             ByRef x() As Double, ByRef y() As Double, _
                                             ByRef T1() As Double, ByRef T2() As Double, _
                                             ByRef B1() As Double, ByRef B2() As Double, _
                                             ByRef T1ang() As Double, ByRef T2ang() As Double, ByRef B1ang() As Double, ByRef B2ang() As Double, _
                                             ByRef T1Cover() As Double, ByRef T2Cover() As Double, ByRef B1Cover() As Double, ByRef B2Cover() As Double) As Boolean

        Dim tSubModel As cDetSubModelSlabs
        Dim i As Integer
        Dim tModel As cDetObjectSlab
        Dim tProvided As sSlabProvidedReinf
        Dim allProv() As sSlabProvidedReinf
        Dim nProv As Integer
        Dim j As Integer
        Dim ind As Integer

        ' CType throws if the Slabs slot holds another type. A slot that is empty or past the last
        ' returns Nothing, and the function returns False.
        tSubModel = CType(SubModel(DetModelTypes.Slabs), cDetSubModelSlabs)

        If tSubModel IsNot Nothing Then
            ' Hits are stored from index 1, so the array holds at most nTot*2 hits across all
            ' slabs.
            ReDim allProv(nTot * 2)
            ind = 0
            For i = 0 To tSubModel.DetObjects.Count - 1
                tModel = CType(tSubModel.DetObjects.Item(i), cDetObjectSlab)
                ' Runs once per slab, before that slab's nTot point queries.
                tModel.UpdatedComputedAstProfile()
                For j = 1 To nTot
                    tProvided = tModel.GetProvidedReinforcement(x(j), y(j))
                    If tProvided.Found Then
                        ' IDNo records which point a hit belongs to, because hits are packed
                        ' densely in allProv.
                        tProvided.IDNo = j
                        ind = ind + 1
                        allProv(ind) = tProvided
                    End If
                Next j
            Next i

            If ind > 0 Then
                ' Hits are applied in the order found, so a point found in several slabs keeps the
                ' last slab's values. With nTot 3, if slab A hits points 1 and 3 and slab B hits
                ' point 3, entry 3 ends with B's values. Points with no hit keep their incoming
                ' values.
                For i = 1 To ind
                    j = allProv(i).IDNo
                    T1(j) = allProv(i).T1
                    T2(j) = allProv(i).T2
                    B1(j) = allProv(i).B1
                    B2(j) = allProv(i).B2

                    T1ang(j) = allProv(i).T1ang
                    T2ang(j) = allProv(i).T2ang
                    B1ang(j) = allProv(i).B1ang
                    B2ang(j) = allProv(i).B2ang

                    T1Cover(j) = allProv(i).T1Cover
                    T2Cover(j) = allProv(i).T2Cover
                    B1Cover(j) = allProv(i).B1Cover
                    B2Cover(j) = allProv(i).B2Cover
                Next i
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Uses the same two-pass scheme as GetProvidedReinforcementSlab for the BeamsRC slot. It
    ''' queries only objects that are both IsMaster and IsDetailed and fills only T1, B1 and their
    ''' covers.
    ''' </summary>
    Public Function GetProvidedReinforcementBeam(ByVal nTot As Integer, _
                                             ByRef x() As Double, ByRef y() As Double, _
                                             ByRef T1() As Double, _
                                             ByRef B1() As Double, _
                                             ByRef T1Cover() As Double, _
                                             ByRef B1Cover() As Double) As Boolean

        Dim tSubModel As cDetSubModelBeamsRC
        Dim i As Integer
        Dim tModel As cDetObjBeamRC
        Dim tProvided As sBeamProvidedReinf
        Dim allProv() As sBeamProvidedReinf
        Dim nProv As Integer
        Dim j As Integer
        Dim ind As Integer

        tSubModel = CType(SubModel(DetModelTypes.BeamsRC), cDetSubModelBeamsRC)

        If tSubModel IsNot Nothing Then
            ReDim allProv(nTot * 2)
            ind = 0
            For i = 0 To tSubModel.DetObjects.Count - 1
                ' The item is assigned to a cDetObjBeamRC by implicit conversion, which throws if
                ' the collection holds another type.
                tModel = tSubModel.DetObjects.Item(i)
                If tModel.IsMaster And tModel.IsDetailed Then
                    tModel.UpdateProvidedProfile()
                    For j = 1 To nTot
                        tProvided = tModel.GetProvidedReinforcement(x(j), y(j))
                        If tProvided.Found Then
                            tProvided.IDNo = j
                            ind = ind + 1
                            allProv(ind) = tProvided
                        End If
                    Next j
                End If
            Next i

            If ind > 0 Then
                For i = 1 To ind
                    ' As in the slab version, later hits for the same point overwrite earlier
                    ' ones, and points not found keep their incoming values.
                    j = allProv(i).IDNo
                    T1(j) = allProv(i).T1
                    B1(j) = allProv(i).B1

                    T1Cover(j) = allProv(i).T1Cover
                    B1Cover(j) = allProv(i).B1Cover
                Next i
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
End Class

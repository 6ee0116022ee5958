' The base for detailed structural objects: it keeps detailing flags and identifiers, owns a
' collection of base views, and hands out copies of those views. Before copying, it generates
' rebars and then view content on demand. A caption change is passed to every base view before the
' object's own caption changes. WriteToXML saves flags only when set, along with the object
' bounds, similar-object bounds for masters, local objects and base views. ReadFromXML clears the
' flags first and reads the same tags back in any order.
Option Compare Text
Imports System.Windows.Forms
Public Class cDetailedObject
	Inherits cGeometricObject
#Region "Private Variables"
	Private myIsDetailed As Boolean = False
	Private myIsCurrent As Boolean = False
	Private myMembType As MemberTypes = MemberTypes.User
	Private myIsRebarGenerated As Boolean = False
	Private myToBeDetailed As Boolean = True
	''' <summary>
	''' New objects start as masters and as to be detailed. ReadFromXML sets both False, so a read
	''' object is either only if its file says so.
	''' </summary>
	Private myIsMaster As Boolean = True
	Private myMasterID As String
	Private mySequenceID As String
	Private myStoryID As Integer
	Private myMatType As DetMaterialTypes
	Private myParent As cBaseObject
	Private myCapPrev As String
	''' <summary>
	''' Holds the bounds read from the ObjectBounds tag; once an object has been read, WriteToXML
	''' saves these instead of calling Bounds.
	''' </summary>
	Private myPrevBounds As sBounds3D
	''' <summary>
	''' Holds the similar-object bounds read from the SimilarObjects node; a master read from a file
	''' writes them back as read.
	''' </summary>
	Private myPrevSimilarBounds As sBounds3DList
	''' <summary>
	''' Set by ReadFromXML and cleared by no member of this class, so once set it marks the object
	''' as loaded from then on.
	''' </summary>
	Private myIsRead As Boolean

#End Region
	''' <summary>
	''' Bar marks come from this schedule through UpdateRebarSchedule, and InitializeRebarSchedule
	''' replaces it with an empty one.
	''' </summary>
	Protected myRebarSched As sRebarSchedule
	Protected myBOQRC As sSDBOQRC
	Protected myBOQHRS As sSDBOQHRS
	Protected myMatProps As sMatPropRC
	''' <summary>
	''' Created in the constructor. Derived constructors reach it too, because a VB constructor
	''' without an explicit MyBase.New call still runs the parameterless base constructor.
	''' </summary>
	Protected myBaseViews As cDetBaseViews
	Protected myHas3DView As Boolean = False
	Protected my3DModelScale As Double = 1
#Region "New Code"
	Public Sub New()
		MyBase.New()
		myBaseViews = New cDetBaseViews
	End Sub

	Public Property StoryID() As Integer
		Get
			StoryID = myStoryID
		End Get
		Set(ByVal Value As Integer)
			myStoryID = Value
		End Set
	End Property
	Public Property ToBeDetailed() As Boolean
		Get
			Return myToBeDetailed
		End Get
		Set(ByVal Value As Boolean)
			myToBeDetailed = Value
		End Set
	End Property
	Public Property IsMaster() As Boolean
		Get
			Return myIsMaster
		End Get
		Set(ByVal Value As Boolean)
			myIsMaster = Value
		End Set
	End Property
	Public Property MasterID() As String
		Get
			Return myMasterID
		End Get
		Set(ByVal Value As String)
			myMasterID = Value
		End Set
	End Property
	Public Property SequenceID() As String
		Get
			Return mySequenceID
		End Get
		Set(ByVal Value As String)
			mySequenceID = Value
		End Set
	End Property

    Public Property CaptionPrevious() As String
        Get
            Return myCapPrev
        End Get
        Set(ByVal Value As String)
            myCapPrev = Value
        End Set
    End Property

    Public Property MaterialType() As DetMaterialTypes
        Get
            MaterialType = myMatType
        End Get
        Set(ByVal Value As DetMaterialTypes)
            myMatType = Value
        End Set
    End Property

	Public Property BaseViews() As cDetBaseViews
		Get
			BaseViews = myBaseViews
		End Get
		Set(ByVal Value As cDetBaseViews)
			myBaseViews = Value
		End Set
	End Property


	Public Overridable Property IsDetailed() As Boolean
		Get
			IsDetailed = myIsDetailed
		End Get
		Set(ByVal Value As Boolean)
			myIsDetailed = Value
		End Set
	End Property
	Public Overridable Property IsCurrent() As Boolean
		Get
			IsCurrent = myIsCurrent
		End Get
		Set(ByVal Value As Boolean)
			myIsCurrent = Value
		End Set
	End Property

	Public Overridable Property IsRebarGenerated() As Boolean
		Get
			IsRebarGenerated = myIsRebarGenerated
		End Get
		Set(ByVal Value As Boolean)
			myIsRebarGenerated = Value
		End Set
	End Property

	Public Overrides Property Caption() As String
		Get
			Caption = MyBase.Caption
		End Get
		Set(ByVal Value As String)
			' The comparison follows Option Compare Text, so a change in letter case only, such as
			' "b1" to "B1", counts as no change and nothing is renamed.
			If Value <> MyBase.Caption Then
				Dim I As Integer
				' This local copy of the old caption shadows the field. It is stored through
				' CaptionPrevious, and each base view is given the old and new captions before the
				' base caption changes.
				Dim myCapPrev As String = MyBase.Caption
				Me.CaptionPrevious = myCapPrev
				For I = 0 To myBaseViews.Count - 1
					myBaseViews.Item(I).ChnageCaption(myCapPrev, Value)
				Next I
				MyBase.Caption = Value
			End If
		End Set
	End Property
	''' <summary>
	''' Returns a one-element array whose single entry is Nothing.
	''' </summary>
	Public Overridable Function GetSimilarDetObjDetailsList(ByVal inZeroBased As Boolean) As String()
		Dim arr(0) As String
		Return arr
	End Function
	Public Overridable Sub SetSimilarObjList(ByVal inList As String)

	End Sub
	''' <summary>
	''' Zero-based requests get Nothing and others get a one-element array holding Nothing. As a
	''' result, AssignCaptionToSimilarObjects, which asks for zero-based IDs, finds nothing at this
	''' level.
	''' </summary>
	Public Overridable Function GetSimilarDetObjIDs(ByVal inZeroBased As Boolean, Optional ByVal inIncludeSelf As Boolean = False) As String()
		If inZeroBased = True Then Return Nothing
		Dim arr(0) As String
		Return arr
	End Function
	Public Overridable Function GetPreviousSimilarObjBoundsList() As sBounds3DList
		Return myPrevSimilarBounds
	End Function
	''' <summary>
	''' Labels inNode with the caption and tags it with this object, then adds a child for each
	''' alive base view, each filled by that view's own UpdateTreeNode.
	''' </summary>
	Public Overridable Function UpdateTreeNode(ByVal inNode As TreeNode, Optional ByVal inAddBaseViews As Boolean = True) As FunctionResponse
		Dim nd As TreeNode
		Dim I As Integer, cNt As Integer
		inNode.Text = Caption
		inNode.Tag = Me
		If Not (myBaseViews Is Nothing) And inAddBaseViews = True Then
			cNt = myBaseViews.Count
			For I = 0 To cNt - 1
				If myBaseViews.Item(I).Alive = True Then
					nd = inNode.Nodes.Add(myBaseViews.Item(I).Caption)
					' Names use the view's index among all views, dead ones included. For example,
					' under node "M4", the views at 0 and 2, with 1 dead, become "M4_BV0" and
					' "M4_BV2".
					nd.Name = inNode.Name & "_BV" & CStr(I)
					myBaseViews.Item(I).UpdateTreeNode(nd)
				End If
			Next I
		End If
		Return FunctionResponse.OK
	End Function
	''' <summary>
	''' Builds the view with this object as its owner, adds it under an empty key and returns it so
	''' the caller can work with it.
	''' </summary>
	Public Overridable Function AddNewBaseView(ByVal inID As String, ByVal inCap As String, _
	  ByVal inType As MemberDetViewTypes, ByVal inScaleX As Double, ByVal inScaleY As Double, _
	  ByVal inViewBound As sBounds3D, ByVal inViewLine As sLine3D, ByVal inViewDir As sPoint3D, Optional ByVal inSubType As String = "") As cDetBaseView
		Dim aView As New cDetBaseView(inID, inCap, inType, inScaleX, inScaleY, inViewBound, Me, inViewLine, inViewDir, inSubType)
		myBaseViews.Add(aView, "")
		Return aView
	End Function
    Public Overridable Function GenerateNewView(ByRef inView As cDetBaseView) As FunctionResponse

    End Function

    Public Overridable Sub ResetBaseViewsForUpdating()

    End Sub

    ''' <summary>
    ''' Looks up the base view by ID, returning Nothing when it is absent, and makes sure the
    ''' object's rebars exist before any view generation.
    ''' </summary>
    Public Function GetNewViewCopy(ByVal inBaseID As String, ByVal inCap As String) As cGrView2D
        Dim aView As cDetBaseView
        aView = myBaseViews.GetBaseView(inBaseID, True)
        If Not aView Is Nothing Then
            If Me.IsRebarGenerated = False Then Me.GenerateRebars()
            ' A zero X scale counts as not generated, so such a view is generated again even if it
            ' is flagged as generated.
            If aView.View2D.ScaleX = 0 Then aView.IsGenerated = False
            ' Generation, finalizing and marking happen together, so a later call copies the
            ' stored view without redoing them unless the view is modified.
            If aView.IsGenerated = False Or aView.IsModified = True Then
                GenerateNewView(aView)
                aView.FinalizeView2D()
                aView.IsGenerated = True
            End If
            Return aView.GetViewCopy(inCap)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds an existing drawing view from its base view while keeping its position, edited flag
    ''' and previous bounds. Returns NotOK when the base view ID is not found.
    ''' </summary>
    Public Function GetUpdatedViewCopy(ByRef inView As cGrView2D) As FunctionResponse
        Dim aView As cDetBaseView
        Dim cBVID As String = inView.BaseViewID
        aView = myBaseViews.GetBaseView(cBVID, True)
        If aView Is Nothing Then Return FunctionResponse.NotOK
        ' The position here, and the edited flag and previous bounds below, are saved before
        ' View2D is replaced and put back afterwards.
        Dim qX As Double = inView.X0
        Dim qY As Double = inView.Y0
        If Me.IsRebarGenerated = False Then Me.GenerateRebars()
        If aView.IsGenerated = False Then GenerateNewView(aView) : aView.IsGenerated = True
        ' Finalized at the drawing view's own scales, so the duplicate matches the scale at which
        ' that view is placed.
        aView.FinalizeView2D(inView.View2D.ScaleX, inView.View2D.ScaleY)
        Dim qBPrev As sBounds2D = inView.View2D.BoundsPrev
        Dim qEd As Boolean = inView.View2D.Edited
        Dim qView2D As sView2D = aView.View2D.Duplicate
        qView2D.SynchorizeWithEditedView(inView.View2D)
        inView.View2D = qView2D
        inView.BaseViewID = aView.IDName
        inView.MoveView(qX, qY)
        inView.Edited = qEd
        inView.PreviousBounds = qBPrev
        inView.IsCurrent = True
        inView.AssignViewPropsFromViewOpts()
        Return FunctionResponse.OK
    End Function
    Public Overridable Property MemberType() As MemberTypes
        Get
            Return myMembType
        End Get
        Set(ByVal Value As MemberTypes)
            myMembType = Value
        End Set
    End Property
    ''' <summary>
    ''' GetNewViewCopy and GetUpdatedViewCopy call this whenever IsRebarGenerated is False. This
    ''' base version neither generates anything nor sets that flag.
    ''' </summary>
    Public Overridable Function GenerateRebars() As FunctionResponse

    End Function
    ''' <summary>
    ''' WriteToXML saves this for objects not read from a file; here it returns the default bounds.
    ''' </summary>
    Public Overridable Function Bounds() As sBounds3D

    End Function
    Public Overridable Function PlaneBounds() As sBounds2D

    End Function
    Public Property PreviousBounds() As sBounds3D
        Get
            Return myPrevBounds
        End Get
        Set(ByVal value As sBounds3D)
            myPrevBounds = value
        End Set
    End Property
    Public Overridable Property Parent() As cBaseObject
        Get
            Return myParent
        End Get
        Set(ByVal value As cBaseObject)
            myParent = value
        End Set
    End Property

	Public Function GetRebarSchedule() As sRebarSchedule
		Return myRebarSched
	End Function
	Public Overridable Function GenerateNewGroup(ByVal inType As DetModelTypes, ByVal inCap As String, ByVal inObjList() As String) As FunctionResponse

	End Function
	Public Overridable Function GetMatProps() As sMatPropRC
		Return myMatProps
	End Function

	''' <summary>
	''' Returns the bar mark that the schedule assigns for inNos bars of shape inRebar.
	''' </summary>
	Public Overridable Function UpdateRebarSchedule(ByVal inRebar As sRebarShape, ByVal inNos As Integer) As String
		Return myRebarSched.AssignBarMark(inRebar, inNos)
	End Function

	Public Overridable Function AddToBOQRC() As FunctionResponse

	End Function

	Public Overridable Function GetRebarCage() As sRebarPlines3D
		Return New sRebarPlines3D(0)
	End Function
	Public Overridable Function GetConcreteSurfaces() As sGMAreas
		Return New sGMAreas(0)
	End Function
	''' <summary>
	''' Returns NotOK here, telling callers that this level does not apply edited rebars.
	''' </summary>
	Public Overridable Function ApplyEditedRebarsToCurrent() As FunctionResponse
		Return FunctionResponse.NotOK
	End Function

	''' <summary>
	''' Only a master passes its caption on. Each similar ID is matched against SequenceID in
	''' inObjs, case-insensitively, and the first matching object takes the caption through its own
	''' setter.
	''' </summary>
	Public Overridable Sub AssignCaptionToSimilarObjects(ByVal inCap As String, ByVal inObjs As cDetailedObjects)
		If Me.IsMaster = True Then
			Dim I As Integer, J As Integer
			Dim strArr() As String = Me.GetSimilarDetObjIDs(True, False)
			If strArr Is Nothing = False Then
				For I = 0 To strArr.GetUpperBound(0)
					For J = 0 To inObjs.Count - 1
						If inObjs.Item(J).SequenceID = strArr(I) Then inObjs.Item(J).Caption = inCap : Exit For
					Next J
				Next I
			End If
		End If
	End Sub
	Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
		With inFile
			.WriteNodeStart(XMLTag, inTabs)
			.WriteValueLine("MemberType", Me.MemberType.ToString, inTabs + 1)
			If Me.IDName <> "" Then .WriteValueLine("IDName", Me.IDName, inTabs + 1)
			If Me.Caption <> "" Then .WriteValueLine("Caption", Me.Caption, inTabs + 1)
			' Flags are written only when True, which ReadFromXML matches by setting them False
			' before reading.
			If Me.IsMaster = True Then .WriteValueLine("IsMaster", Me.IsMaster.ToString, inTabs + 1)
			If Me.IsDetailed = True Then .WriteValueLine("IsDetailed", Me.IsDetailed.ToString, inTabs + 1)
			If myMasterID <> "" Then .WriteValueLine("MasterID", myMasterID.ToString, inTabs + 1)
			If mySequenceID <> "" Then .WriteValueLine("SequenceID", mySequenceID.ToString, inTabs + 1)
			' A StoryID of 0 or below is not saved, so on reading the field keeps what it held,
			' which is 0 for a new object.
			If myStoryID > 0 Then .WriteValueLine("StoryID", myStoryID.ToString, inTabs + 1)
			If myCapPrev <> "" Then .WriteValueLine("CapPrev", myCapPrev.ToString, inTabs + 1)
			If myMatType <> DetMaterialTypes.None Then .WriteValueLine("MatType", myMatType.ToString, inTabs + 1)
			If myIsRebarGenerated = True Then .WriteValueLine("IsRebarGen", myIsRebarGenerated.ToString, inTabs + 1)
			If myToBeDetailed = True Then .WriteValueLine("IsToDetail", myToBeDetailed.ToString, inTabs + 1)

			' An object read from a file has no source data to give its bounds from (a column stack's
			' centre line, a wall group's panels, a beam's level): it writes the bounds it was read with.
			If myIsRead Then myPrevBounds.WriteToXML(inFile, inTabs + 1, "ObjectBounds") Else Me.Bounds.WriteToXML(inFile, inTabs + 1, "ObjectBounds")
			Me.WriteSimilarObjectInfoToXML(inFile, inTabs + 1)

			.WriteNodeStart("LocalObjects", inTabs + 1)
			WriteLocalObjectsToXML(inFile, inTabs + 2)
			.WriteNodeEnd("LocalObjects", inTabs + 1)

			myBaseViews.WriteToXML(inFile, inTabs + 1)
			.WriteNodeEnd(XMLTag, inTabs)
		End With
		Return True
	End Function

	''' <summary>
	''' Reads back what WriteToXML writes, up to inEndTag or this object's closing tag. Flags that
	''' are written only when True start False. The bounds written are those of the run that saved
	''' the object, so they come back as PreviousBounds, which synchronizing matches against the
	''' current bounds, and are written again as they were read. The base views read are pointed at
	''' this object.
	''' </summary>
	Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
		Dim I As Integer
		myIsRead = True
		myIsMaster = False
		myIsDetailed = False
		myIsRebarGenerated = False
		myToBeDetailed = False
		With inFile
			Do Until .EOF
				.ReadNextLine()
				Select Case .TagText
					' Enum.Parse throws on a name that is not a MemberTypes member, which ends the
					' read with an exception.
					Case "MemberType" : Me.MemberType = CType([Enum].Parse(GetType(MemberTypes), .ValString), MemberTypes)
					Case "IDName" : Me.IDName = .ValString
					' This goes through the Caption setter, which renames base views already read
					' and sets CaptionPrevious to the caption held before; a later CapPrev tag
					' replaces that value.
					Case "Caption" : Me.Caption = .ValString
					Case "IsMaster" : myIsMaster = .ValBool
					Case "IsDetailed" : myIsDetailed = .ValBool
					Case "MasterID" : myMasterID = .ValString
					Case "SequenceID" : mySequenceID = .ValString
					Case "StoryID" : myStoryID = .ValInteger
					Case "CapPrev" : myCapPrev = .ValString
					Case "MatType" : myMatType = CType([Enum].Parse(GetType(DetMaterialTypes), .ValString), DetMaterialTypes)
					Case "IsRebarGen" : myIsRebarGenerated = .ValBool
					Case "IsToDetail" : myToBeDetailed = .ValBool
					' The comma-separated attribute values become the previous bounds, not the
					' current ones.
					Case "ObjectBounds" : myPrevBounds = New sBounds3D(.AttributesDouble(","))
					Case "SimilarObjects" : ReadSimilarObjectsFromXML(inFile, .TagTextEnd)
					Case "LocalObjects" : ReadLocalObjectsFromXML(inFile, .TagTextEnd)
					Case "DetBaseViews"
						myBaseViews.ReadFromXML(inFile, .TagTextEnd)
						For I = 0 To myBaseViews.Count - 1
							' Runs after the whole DetBaseViews node is read and reassigns the
							' owner of every view in the collection, including any added before
							' the read.
							myBaseViews.Item(I).DetailedObject = Me
						Next I
					' Stops at the caller's end tag or at this object's own closing tag, whichever
					' comes first.
					Case inEndTag : Exit Do
					Case "/" & XMLTag : Exit Do
				End Select
			Loop
		End With
		Return True
	End Function

	''' <summary>
	''' Starts an empty rebar schedule, so bar marks are assigned from the first again.
	''' </summary>
	Protected Sub InitializeRebarSchedule()
		myRebarSched = New sRebarSchedule(0)
	End Sub

	Protected Overridable Sub WriteLocalObjectsToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)

	End Sub
	Protected Overridable Sub ReadLocalObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
		' An object that reads no local objects of its own passes over the node, so that its tags
		' are not taken for the object's.
		Do Until inFile.EOF
			inFile.ReadNextLine()
			If inFile.TagText = inEndTag Then Exit Do
		Loop
	End Sub

	''' <summary>
	''' Only masters write similar bounds. For an object not read from a file, the bounds of each
	''' similar object found in the parent model are appended to the list first.
	''' </summary>
	Private Sub WriteSimilarObjectInfoToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer)
		If Me.IsMaster = True Then
			Try
				Dim I As Integer
				' An object read from a file writes the similar objects it was read with.
				Dim tBnds As sBounds3DList = myPrevSimilarBounds
				If Not myIsRead Then
					' Parent is converted to cDetailedSubModel; if it is another type, the
					' conversion throws and the catch below leaves the node unwritten.
					Dim aMod As cDetailedSubModel = Parent
					Dim strArr() As String = Me.GetSimilarDetObjIDs(True, False)
					Dim objs As cDetailedObjects = aMod.GetObjectsForSeqIDList(strArr)
					For I = 0 To objs.Count - 1 : tBnds.Add(objs.Item(I).Bounds) : Next I
				End If
				If tBnds.Count > 0 Then
					With inFile
						.WriteNodeStart("SimilarObjects", inTabs)
						' The list is indexed from 1 to Count.
						For I = 1 To tBnds.Count
							tBnds.Items(I).WriteToXML(inFile, inTabs + 1, "Bounds")
						Next I
						.WriteNodeEnd("SimilarObjects", inTabs)
					End With
				End If
			Catch ex As Exception

			End Try
		End If

	End Sub

	''' <summary>
	''' Clears the previous similar bounds, then adds one for each Bounds tag until inEndTag,
	''' passing over any other tag.
	''' </summary>
	Private Sub ReadSimilarObjectsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
		Dim aTag As String
		Dim bnd As sBounds3D
		myPrevSimilarBounds = Nothing
		With inFile
			Do Until .EOF
				.ReadNextLine()
				aTag = .TagText
				Select Case aTag
					Case Is = "Bounds"
						bnd = New sBounds3D(.AttributesDouble(","))
						myPrevSimilarBounds.Add(bnd)
					Case Is = inEndTag
						Exit Do
				End Select
			Loop
		End With
	End Sub

    Public Overridable Function GenerateRebarCage() As FunctionResponse

    End Function

#End Region

End Class

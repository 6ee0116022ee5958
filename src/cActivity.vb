' Records a tree of activities as nested cActivity objects and reports progress on an optional
' form label. cActivityLog holds the top-level list and a current activity: ActivityStart adds a
' root at level 0, and AddToCurrent adds children under it, each child one level deeper than its
' parent. cActivity calls back into the shared cApp.ActivityLog for row numbers and label text, so
' that instance must exist before children are added. PopulateTreeView and UpdateGridDisplay walk
' the tree depth-first. Option Compare Text makes the string comparisons below case-insensitive.
Option Compare Text
Option Explicit On
Option Strict On

Public Class cActivityLog
    ''' <summary>
    ''' Holds only the root activities; each cActivity keeps its own children in a separate list.
    ''' </summary>
    Private myActs As New cActivities
    Private myCurrAct As cActivity
    ''' <summary>
    ''' Row counter handed out by AddRow, reset to 0 whenever a display grid is assigned.
    ''' </summary>
    Private myCurrRow As Integer
    Private myForm As Windows.Forms.Form
    Private myGrid As CSINAControls.ZENLELIXGridEditor
    ''' <summary>
    ''' Optional; every write to the label first checks it for Nothing.
    ''' </summary>
    Private myMessageLabel As Windows.Forms.Label
#Region " PROPERTIES "
    Public Property LogForm() As Windows.Forms.Form
        Get
            Return myForm
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            myForm = Value
        End Set
    End Property
    Public Property MessageLabel() As Windows.Forms.Label
        Get
            Return myMessageLabel
        End Get
        Set(ByVal Value As Windows.Forms.Label)
            myMessageLabel = Value
        End Set
    End Property
    Public Property DisplayControl() As CSINAControls.ZENLELIXGridEditor
        Get
            Return myGrid
        End Get
        Set(ByVal Value As CSINAControls.ZENLELIXGridEditor)
            myGrid = Value
            With myGrid
            End With
            ' Assigning a grid resets the counter that AddRow returns to 0.
            myCurrRow = 0
        End Set
    End Property
#End Region
#Region " METHODS "
    Public Function ActivityStart(ByVal inCap As String) As cActivity
        ' The new root also becomes the current activity, so later AddToCurrent calls attach
        ' beneath it.
        myCurrAct = myActs.AddNew(inCap)
        myCurrAct.LevelID = 0
        Call AddRow(myCurrAct)
        If (Not myMessageLabel Is Nothing) Then
            myMessageLabel.Text = "Detailing: " & inCap
            myMessageLabel.Refresh()
        End If
        Return myCurrAct
    End Function
    ''' <summary>
    ''' The child's own AddNew writes "Detailing: Parent - inCap" first; this method then overwrites
    ''' it with "Detailing: inCap".
    ''' </summary>
    Public Function AddToCurrent(ByVal inCap As String) As cActivity
        If (Not myCurrAct Is Nothing) Then
            Dim nAct As cActivity = myCurrAct.AddNew(inCap)
            If (Not myMessageLabel Is Nothing) Then
                myMessageLabel.Text = "Detailing: " & inCap
                myMessageLabel.Refresh()
            End If
            Return nAct
        Else
            ' With no current activity, a placeholder parent named "New Activity" becomes current.
            ' It is never added to myActs, so it and its children are absent from PopulateTreeView
            ' and UpdateGridDisplay.
            myCurrAct = New cActivity("New Activity")
            Dim nAct As cActivity = myCurrAct.AddNew(inCap)
            If (Not myMessageLabel Is Nothing) Then
                myMessageLabel.Text = myCurrAct.Caption & ":" & inCap
                myMessageLabel.Refresh()
            End If
            Return nAct
        End If

    End Function
    ''' <summary>
    ''' There is no Nothing check here, so ActivityStart or CurrentActivity must have set a current
    ''' activity first. The label is written before AddNew, so AddNew's "Detailing: Parent - inCap"
    ''' text is what remains.
    ''' </summary>
    Public Function AddToCurrent(ByVal inCap As String, ByVal inType As ActivityLogTypes) As cActivity
        If (Not myMessageLabel Is Nothing) Then
            myMessageLabel.Text = "Detailing: " & inCap
            myMessageLabel.Refresh()
        End If
        Dim nAct As cActivity = myCurrAct.AddNew(inCap)
        nAct.ActivityType = inType
        Return nAct
    End Function
    ''' <summary>
    ''' Returns Nothing when there is no current activity. Otherwise the label ends as
    ''' "Parent:inCap", for example "Import:Orders", after AddNew's own text.
    ''' </summary>
    Public Function AddToCurrent(ByVal inCap As String, ByVal inDesc As String) As cActivity
        If (Not myCurrAct Is Nothing) Then
            Dim nAct As cActivity = myCurrAct.AddNew(inCap, inDesc)
            If (Not myMessageLabel Is Nothing) Then
                myMessageLabel.Text = myCurrAct.Caption & ":" & inCap
                myMessageLabel.Refresh()
            End If
            Return nAct
        Else
            Return Nothing
        End If
    End Function
    Public Property CurrentActivity() As cActivity
        Get
            Return myCurrAct
        End Get
        Set(ByVal Value As cActivity)
            myCurrAct = Value
        End Set
    End Property
    Public Sub PopulateTreeView(ByVal inTree As Windows.Forms.TreeView)
        Dim i As Integer
        Dim nNode As Windows.Forms.TreeNode
        For i = 0 To myActs.Count - 1
            ' Node text joins the caption and the status enum name, for example "Import =None";
            ' the Tag keeps the activity itself.
            nNode = inTree.Nodes.Add(myActs(i).Caption & " =" & myActs(i).Status.ToString)
            nNode.Tag = myActs(i)
            nNode.Expand()
            myActs(i).PopulateTreeViewNode(nNode)
        Next i
    End Sub
    ''' <summary>
    ''' Visits each root in insertion order, giving it a row and then recursing through its subtree.
    ''' </summary>
    Public Function UpdateGridDisplay() As FunctionResponse
        Dim i As Integer
        Dim res As FunctionResponse
        For i = 0 To myActs.Count - 1
            Call AddRow(myActs(i))
            myActs(i).UpdateGridDisplay()
        Next i
        Return res
    End Function
    Public Function AddRow(ByVal inAct As cActivity) As Integer
        ' Returns the counter without changing it; nothing here advances it, so each caller gets
        ' the same value, 0 once DisplayControl has been set.
        Return myCurrRow
    End Function
    Public Sub UpdateActivityStatusDisplay(ByVal inAct As cActivity)
        ' Reads the shared cApp.ActivityLog rather than Me.
        If (cApp.ActivityLog.MessageLabel Is Nothing) Then Exit Sub
        If (Not cApp.ActivityLog.CurrentActivity Is Nothing) Then
            Dim jCap As String = cApp.ActivityLog.CurrentActivity.Caption
            ' If current is "Load" and inAct is "Load" (or "load", since comparison ignores case),
            ' the label reads "Detailing: Load". If inAct is "Step", it reads "Detailing: Load -
            ' Step".
            If (jCap = inAct.Caption) Then
                jCap = ""
            Else
                jCap = jCap & " - "
            End If
            cApp.ActivityLog.MessageLabel.Text = "Detailing: " & jCap & inAct.Caption
        Else
            cApp.ActivityLog.MessageLabel.Text = "Detailing: " & inAct.Caption
        End If
        cApp.ActivityLog.MessageLabel.Refresh()
    End Sub
#End Region
End Class 'cActivityLog
Public Class cActivity
    Inherits cBaseObject
    ''' <summary>
    ''' A new activity starts with status None and type Wait until set otherwise.
    ''' </summary>
    Private myStatus As FunctionResponse = FunctionResponse.None
    Private myType As ActivityLogTypes = ActivityLogTypes.Wait
    Private myActs As New cActivities
    Private myRowID As Integer
    Private myLevelID As Integer
    Public Sub New(ByVal inCap As String)
        MyBase.New()
        Me.Caption = inCap
    End Sub

#Region " METHODS "
    Public Function AddNew(ByVal inCap As String) As cActivity
        Dim nAct As cActivity = myActs.AddNew(inCap)
        ' Depth comes from the parent. For example, a root at 0 gives a child at 1 and a
        ' grandchild at 2.
        nAct.LevelID = Me.LevelID + 1
        nAct.RowID = cApp.ActivityLog.AddRow(nAct)
        If (Not cApp.ActivityLog.MessageLabel Is Nothing) Then
            cApp.ActivityLog.MessageLabel.Text = "Detailing: " & Me.Caption & " - " & inCap
            cApp.ActivityLog.MessageLabel.Refresh()
        End If

        Return nAct
    End Function
    ''' <summary>
    ''' Same steps as the single-caption overload, except that the stored activity also carries the
    ''' description.
    ''' </summary>
    Public Function AddNew(ByVal inCap As String, ByVal inDesc As String) As cActivity
        Dim nAct As cActivity = myActs.AddNew(inCap, inDesc)
        nAct.LevelID = Me.LevelID + 1
        nAct.RowID = cApp.ActivityLog.AddRow(nAct)
        If (Not cApp.ActivityLog.MessageLabel Is Nothing) Then
            cApp.ActivityLog.MessageLabel.Text = "Detailing: " & Me.Caption & " - " & inCap
            cApp.ActivityLog.MessageLabel.Refresh()
        End If

        Return nAct
    End Function
    Public Property LevelID() As Integer
        Get
            Return myLevelID
        End Get
        Set(ByVal Value As Integer)
            myLevelID = Value
        End Set
    End Property
    Public Property RowID() As Integer
        Get
            Return myRowID
        End Get
        Set(ByVal Value As Integer)
            myRowID = Value
        End Set
    End Property
    Public Property Status() As FunctionResponse
        Get
            Return myStatus
        End Get
        Set(ByVal Value As FunctionResponse)
            myStatus = Value
        End Set
    End Property
    Public Property ActivityType() As ActivityLogTypes
        Get
            Return myType
        End Get
        Set(ByVal Value As ActivityLogTypes)
            myType = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the Status setter, this also refreshes the shared label so the change is shown.
    ''' </summary>
    Public Sub ChangeStatus(ByVal inVal As FunctionResponse)
        myStatus = inVal
        Call cApp.ActivityLog.UpdateActivityStatusDisplay(Me)
    End Sub
    Public Function UpdateGridDisplay() As FunctionResponse
        ' Takes this activity's row before its children's rows, giving a parent-first, depth-first
        ' order.
        myRowID = cApp.ActivityLog.AddRow(Me)
        Dim i As Integer
        Dim res As FunctionResponse
        For i = 0 To myActs.Count - 1
            myActs(i).UpdateGridDisplay()
        Next i
        Return res
    End Function
    Public Sub PopulateTreeViewNode(ByVal inNode As Windows.Forms.TreeNode)
        Dim i As Integer
        Dim nNode As Windows.Forms.TreeNode
        For i = 0 To myActs.Count - 1
            nNode = inNode.Nodes.Add(myActs(i).Caption & " =" & myActs(i).Status.ToString)
            ' An activity logged with a description and no status (an object count) shows the description.
            If myActs(i).Status = FunctionResponse.None And Trim(myActs(i).Description) <> "" Then nNode.Text = myActs(i).Caption & " =" & myActs(i).Description
            nNode.Tag = myActs(i)
            nNode.Expand()
            ' Recursion adds grandchildren beneath the new node, so the tree view mirrors the
            ' whole activity tree.
            myActs(i).PopulateTreeViewNode(nNode)
        Next i
    End Sub
#End Region
End Class 'cActivity
Public Class cActivities
    Inherits System.Collections.CollectionBase
    Public Sub New()
        MyBase.New()

    End Sub

#Region " METHODS "
    ''' <summary>
    ''' Scans the whole list on each read, counting the items whose inherited Alive flag is set.
    ''' </summary>
    Public ReadOnly Property AliveCount() As Integer
        Get
            Dim i As Integer
            Dim jMax As Integer = Me.Count - 1
            Dim ic As Integer = 0
            For i = 0 To jMax
                If (Me.Item(i).Alive) Then ic = ic + 1
            Next i
            Return ic
        End Get
    End Property

    Public Function Add(ByVal inObj As cActivity, Optional ByVal inKey As String = "") As cActivity
        If (inKey = "") Then inKey = inObj.IDName
        Me.List.Add(inObj)
        ' IDName becomes the 1-based position at insertion. For example, the third item added gets
        ' "3".
        inObj.IDName = CStr(Me.List.Count)
        Return inObj
    End Function
    Public Function AddNew(ByVal inCap As String) As cActivity
        Dim nObj As New cActivity(inCap)
        ' Items go onto the end of the list, so index order matches insertion order.
        Me.List.Add(nObj)
        Return nObj
    End Function
    Public Function AddNew(ByVal inCap As String, ByVal inDesc As String) As cActivity
        Dim nObj As New cActivity(inCap)
        nObj.Description = inDesc
        Me.List.Add(nObj)
        Return nObj
    End Function
    Public Sub Remove(ByVal Index As Integer)
        ' An index outside 0 to Count-1 is ignored with no error.
        If Index > Count - 1 Or Index < 0 Then
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As cActivity
        Get
            ' Casts the stored object back to cActivity; an index out of range raises from the
            ' underlying list.
            Item = CType(List.Item(Index), cActivity)
        End Get
    End Property
#End Region
End Class 'cActivities

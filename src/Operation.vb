Option Compare Text
Option Explicit On 
Option Strict On
Public Class cOperation
    Inherits cBaseObject
    'every operation which is defined in the builder is stored in this class, (.Scripting)
    'These Operations have many properties such as
    'Target objects , the objects to apply this operation on ,
    'Operation Type ,like Delete object, Eample Operatıon : Delete this object,
    'Operation Parameters: the scripts related to objects ,
    'Operation ID: the User Defined Operation and Run ID , which every thıng is stored with ıt.
    Public Sub New(ByVal inID As String, ByVal inObjs As cBaseCollection, ByVal ParamArray inParam() As Object)
        Dim i As Integer

        IDName = inID
        ' A Nothing inObjs throws here; items are added one by one to this operation's own
        ' collection, so later adds or removes on inObjs leave the targets unchanged.
        For i = 0 To inObjs.Count - 1
            myObjects.Add(inObjs(i), "")
        Next
        ' Keeps the same array; with no extra arguments it is empty, not Nothing.
        myParams = inParam
    End Sub
    ''' <summary>
    ''' Same as the constructor above but also sets the type, which the other leaves as Nothing.
    ''' </summary>
    Public Sub New(ByVal inID As String, ByVal inType As String, ByVal inObjs As cBaseCollection, ByVal ParamArray inParam() As Object)
        Dim i As Integer

        IDName = inID
        myOpType = inType
        For i = 0 To inObjs.Count - 1
            myObjects.Add(inObjs(i), "")
        Next
        myParams = inParam
    End Sub
    Private myOpType As String
    Private myObjects As New cBaseCollection
    Private myParams() As Object
    Public Property OperationType() As String
        Get
            Return myOpType
        End Get
        Set(ByVal Value As String)
            myOpType = Value
        End Set
    End Property
    Public Property TargetObjets() As cBaseCollection
        Get
            Return myObjects
        End Get
        Set(ByVal Value As cBaseCollection)
            Dim i As Integer
            ' Assigning appends to the current targets; existing ones are kept.
            For i = 0 To Value.Count - 1
                myObjects.Add(Value(i), "")
            Next
        End Set
    End Property
    Public Property Parameters() As Object()
        Get
            ' Returns the stored array, so element changes by callers alter this operation.
            Return myParams
        End Get
        Set(ByVal Value As Object())
            myParams = Value
        End Set
    End Property
End Class
Public Class cOperations
    Inherits cBaseCollection
    Public Function AddNew(ByVal inID As String, ByVal inObjs As cBaseCollection, ByVal ParamArray inParam() As Object) As cOperation
        ' An Object() passed to a ParamArray goes through as that array, so the parameters are not
        ' wrapped a second time.
        Dim newOp As New cOperation(inID, inObjs, inParam)
        List.Add(newOp)
        Return newOp
    End Function
    Public Function AddNew(ByVal inID As String, ByVal inType As String, ByVal inObjs As cBaseCollection, ByVal ParamArray inParam() As Object) As cOperation
        Dim newOp As New cOperation(inID, inType, inObjs, inParam)
        List.Add(newOp)
        Return newOp
    End Function
    Public Function Add(ByVal inObj As cOperation, Optional ByVal inKey As String = "") As cOperation
        If inKey = "" Then
            inKey = inObj.IDName
        End If
        List.Add(inObj)
        ' An unnamed operation is named after the new count, for example "5" for the fifth.
        If inObj.IDName = "" Then
            inObj.IDName = CStr(List.Count)
        End If
        Return inObj
    End Function
    Public Shadows Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then
            Exit Sub
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As cOperation
        Get
            Item = CType(List.Item(Index), cOperation)
        End Get
    End Property
End Class

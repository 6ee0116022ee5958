' Keeps an ordered, 0-based collection of geometric objects and fans batch operations out to them.
' Every batch method walks the list in order and skips items whose Alive is False. RenderOnOGL
' also skips items that are not Visible. Add appends an object and gives it an IDName from the
' list count only when it has none. UpdateBounds hands the same bounds, by reference, to each live
' item in turn.
Option Compare Text

Public Class cGeometricObjects : Inherits cBaseCollection

    Public Property ParamEditorGrid() As CSINAControls.ZENLELIXGridEditor
        Get

        End Get
        Set(ByVal Value As CSINAControls.ZENLELIXGridEditor)

        End Set
    End Property

    Sub New()
        MyBase.New()    'cBaseCollection.New
    End Sub

    Public Shadows Function Add(ByVal inObj As cGeometricObject, Optional ByVal inKey As String = "") As cGeometricObject
        If inKey = "" Then inKey = inObj.IDName
        MyBase.List.Add(inObj)
        ' An existing IDName is kept. An unnamed object becomes 4 when it is the fourth entry,
        ' which can repeat a name left behind after a Remove.
        If inObj.IDName = "" Then inObj.IDName = List.Count
        Return inObj
    End Function

    Public Shadows Sub Remove(ByVal Index As Integer)
        ' Positions outside 0 to Count - 1 are ignored.
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        MyBase.List.RemoveAt(Index)
    End Sub

    Public Shadows ReadOnly Default Property Item(ByVal Index As Integer) As cGeometricObject
        Get
            Return List(Index)
        End Get
    End Property

    Public Function GenerateLocalMesh(ByVal inMeshType As MeshTypes, ByVal inForView As sViewSettings) As cGeomMesh
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            ' Each live item builds its own local mesh with the same mesh type and view settings.
            Me.Item(i).GenerateLocalMesh(inMeshType, inForView)
        Next i
    End Function

    Public Sub Transform()
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).Transform()
        Next i
    End Sub

    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).TransformByMatrix(inMat)
        Next i
    End Function

    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).ProjectByMatrix(inMat)
        Next i
    End Function

    Public Overridable Sub UpdateBounds(ByRef inBound As sGMBounds, Optional ByVal ReCompute As Boolean = True)
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            ' The same ByRef bounds and ReCompute flag go to every live item in list order.
            Me.Item(i).UpdateBounds(inBound, ReCompute)
        Next i    
    End Sub


    Public Sub SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double)
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            ' Every live item is tested; the loop does not stop at the first hit.
            Me.Item(i).SelectAtPoint(inXp, inYp)
        Next i
    End Sub

    Public Sub SelectAll()
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            ' Items that are not Alive keep their current Selected state, here and in
            ' ClearSelected.
            Me.Item(i).Selected = True
        Next i
    End Sub

    Public Sub ClearSelected()
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).Selected = False
        Next i
    End Sub

    Public Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).Move(Dx, Dy, Dz)
        Next i
    End Sub

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Alive = False Then Continue For
            Me.Item(i).Draw2D(inPaper, inViewer)
        Next i
    End Function

    'RenderOnOGL
    Public Overridable Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        For i As Integer = 0 To Me.Count - 1
            ' And evaluates both Alive and Visible, and an item must have both to be rendered.
            If Not (Me.Item(i).Alive And Me.Item(i).Visible) Then Continue For
            Me.Item(i).RenderOnOGL(inViewer)
        Next i
    End Function

    Public Function WriteToXML(ByVal inFileNo As Integer, ByVal inIndent As String) As Boolean
        
    End Function

End Class

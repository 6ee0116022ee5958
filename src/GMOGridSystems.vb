' Builds and holds a grid system of up to three sets of grid lines, and a collection of such
' systems. GenerateOrtho fills the three sets with captioned lines along X, lines along Y and Z
' levels. It also appends plain lines tagged GridLine to MeshGlobal at each level. Drawing, point
' and rectangle selection and clearing then work on MeshGlobal, not on the held sets. The
' collection gives each added system an IDName equal to the list count right after the add, while
' its Remove and Item use 0-based positions.
Option Compare Text

Public Class cGMOGridSystem : Inherits cGeometricObject

    Private myLins1 As sGmGridLines
    Private myLins2 As sGmGridLines
    Private myLins3 As sGmGridLines
    Private mySysType As GridSystemTypes

    Property GridSystemType() As GridSystemTypes
        Get
            Return mySysType
        End Get
        Set(ByVal Value As GridSystemTypes)
            mySysType = Value
        End Set
    End Property

    ''' <summary>
    ''' Indices 1, 2 and 3 map to the X lines, Y lines and Z levels that GenerateOrtho fills. Any
    ''' other index reads back the type's default value, and a write to it is ignored.
    ''' </summary>
    Shadows Property GridLines(ByVal inID As Integer) As sGmGridLines
        Get
            Select Case inID
                Case 1
                    Return myLins1
                Case 2
                    Return myLins2
                Case 3
                    Return myLins3
                Case Else
            End Select
        End Get
        Set(ByVal Value As sGmGridLines)
            Select Case inID
                Case 1
                    myLins1 = Value
                Case 2
                    myLins2 = Value
                Case 3
                    myLins3 = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' An orthogonal grid: inNx lines along Y at X = 0, inDx, 2 inDx ... (captions 1, 2, 3 ...),
    ''' inNy lines along X at Y = 0, inDy ... (captions A, B, C ...) and inNz levels at Z = 0,
    ''' inDz ... . Each line is also put in the global mesh at every level, as a GridLine.
    ''' </summary>
    Function GenerateOrtho(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double, _
                           ByVal inNx As Integer, ByVal inNy As Integer, ByVal inNz As Integer) As FunctionResponse
        ' Length of the lines that cross the other axis. With inDx = 5 and inNx = 4, the X lines
        ' sit at 0, 5, 10 and 15, and every Y line runs to 15. Math.Max stops a count of 0 or 1
        ' from giving a negative length.
        Dim dMaxX As Double = inDx * Math.Max(inNx - 1, 0)
        Dim dMaxY As Double = inDy * Math.Max(inNy - 1, 0)
        mySysType = GridSystemTypes.Ortho
        ' The three sets are replaced, not extended, so a second call discards the grid lines held
        ' from the earlier call.
        myLins1 = New sGmGridLines(0)
        myLins2 = New sGmGridLines(0)
        myLins3 = New sGmGridLines(0)
        Dim oGL As sGmGridLine
        For i As Integer = 1 To inNx
            oGL = New sGmGridLine(CStr(i), "x", inDx * (i - 1), 0)
            oGL.StartPt = New sGMPoint(inDx * (i - 1), 0, 0)
            oGL.EndPt = New sGMPoint(inDx * (i - 1), dMaxY, 0)
            myLins1.Add(oGL)
        Next
        For j As Integer = 1 To inNy
            ' Captions cycle from A to Z: j = 1 gives Chr(65), 'A'; j = 26 gives 'Z'; and j = 27
            ' starts again at 'A'.
            oGL = New sGmGridLine(Chr(64 + ((j - 1) Mod 26) + 1), "y", inDy * (j - 1), 0)
            oGL.StartPt = New sGMPoint(0, inDy * (j - 1), 0)
            oGL.EndPt = New sGMPoint(dMaxX, inDy * (j - 1), 0)
            myLins2.Add(oGL)
        Next
        For k As Integer = 1 To inNz
            ' Levels carry only a caption and a coordinate; no start or end point is set for them.
            oGL = New sGmGridLine(CStr(k), "z", inDz * (k - 1), 0)
            myLins3.Add(oGL)
        Next

        ' At least one level is used, so inNz = 0 still places the X and Y lines at Z = 0.
        Dim nLevels As Integer = Math.Max(inNz, 1)
        ' The upper bound equals the total line count and slot 0 stays empty, because n is
        ' incremented before each store. For example, 4 X lines, 3 Y lines and 2 levels give bound
        ' 14, filled from 1 to 14.
        Dim oLines((inNx + inNy) * nLevels) As sGMLine
        Dim n As Integer = 0
        For k As Integer = 1 To nLevels
            Dim dZ As Double = inDz * (k - 1)
            For i As Integer = 1 To inNx
                n += 1
                oLines(n) = New sGMLine(inDx * (i - 1), 0, dZ, inDx * (i - 1), dMaxY, dZ, "GridLine")
            Next
            For j As Integer = 1 To inNy
                n += 1
                oLines(n) = New sGMLine(0, inDy * (j - 1), dZ, dMaxX, inDy * (j - 1), dZ, "GridLine")
            Next
        Next
        ' These mesh lines are the ones that Draw2D and the selection methods below work on; the
        ' held sets above are not drawn by this class.
        MeshGlobal.AddLines(oLines)
        Return FunctionResponse.OK
    End Function

    Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        MeshGlobal.Draw2D(inPaper, inViewer, False)
    End Function

    Function SelectLinesAtPoint2D(ByVal inX As Single, ByVal inY As Single) As sGMLines
        Return MeshGlobal.Lines.SelectAtPoint2D(inX, inY)
    End Function

    ''' <summary>
    ''' The rectangle corners are taken in device coordinates.
    ''' </summary>
    Function SelectLinesByRectangle(ByVal inX1 As Single, ByVal inY1 As Single, _
                                                    ByVal inX2 As Single, ByVal inY2 As Single) As sGMLines
        Return MeshGlobal.Lines.SelectInRect2D(inX1, inY1, inX2, inY2, CoordinateTypes.Device)
    End Function

    Sub ClearSelection()
        MeshGlobal.ClearSelection()
    End Sub

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

    End Function

End Class
Public Class cGMOGridSystems : Inherits cBaseCollection
    
    Sub New()
        MyBase.New()    'cBaseCollection.New
    End Sub

    Public Function AddNew(Optional ByVal inKey As String = "") As cGMOGridSystem
        Dim newSys As New cGMOGridSystem
        If inKey = "" Then inKey = newSys.IDName
        MyBase.List.Add(newSys)
        ' IDName becomes the count after the add, so the third system gets 3. Names are not
        ' renumbered on Remove, so removing one of three systems and then adding another gives 3
        ' again.
        newSys.IDName = List.Count
        Return newSys
    End Function

    Public Shadows Function Add(ByVal inObj As cGMOGridSystem, Optional ByVal inKey As String = "") As cGMOGridSystem
        If inKey = "" Then inKey = inObj.IDName
        MyBase.List.Add(inObj)
        inObj.IDName = List.Count
        Return inObj
    End Function

    Public Shadows Sub Remove(ByVal Index As Integer)
        ' Out-of-range positions are ignored. Positions here are 0-based, unlike IDName.
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        MyBase.List.RemoveAt(Index)
    End Sub

    Public Shadows ReadOnly Default Property Item(ByVal Index As Integer) As cGMOGridSystem
        Get
            Return List(Index)
        End Get
    End Property

End Class

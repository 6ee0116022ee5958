Option Compare Text
Option Explicit On
Imports CSINAControls
Imports System.Drawing

Partial Public Class cGeometricObject
    Inherits cGraphicObject

#Region "Class Members "
    Private myEnts As cGeomEntities
    Private mySubObjects As cGeometricObjects
    Private myBounds As sGMBounds

    'added for connection and load modeling
    Private myGMOEnumCode, myGMOClass, myGMOType, myGMOCode As String
    Protected myOrigin As sOriginPoint
    Protected myCLRep As sObjCLRep

    Protected myMeshLocal, myMeshGlobal As cGeomMesh
    Protected myWBLocal, myWBGlobal As cGeomMesh '3D Meshes associated with global of model
    'for now wire frame and local that same
    'as a non visual object, the object only manages one parameters list
    Protected myGeomParams, myLoadParams, myUserParams As sObjParams
    Private myInternalCall As Boolean

    'Matrices, alows all transformation to set then replayed only once when drawing for performance
    Private myMatrix As sMatrix

    Private WithEvents myObjGrid As ZENLELIXGridEditor
    Private myDescControl As System.Windows.Forms.Control
    Private Shared myObjDataLib As cGeometricObjects

#End Region

#Region " Constructors , Destructors"

    Public Sub New()
        Call Initialize(0, 0)
    End Sub

    Public Sub New(ByVal inRefPtCount As Integer)
        Call Initialize(inRefPtCount, 0)
    End Sub

    Public Sub New(ByVal inRefPtCount As Integer, ByVal inParamCount As Integer)
        Call Initialize(inRefPtCount, inParamCount)
    End Sub

    Private Shared Function FindWholeName(ByVal inExp As String, ByVal inName As String) As Integer
        Dim Pos As Integer = InStr(inExp, inName, CompareMethod.Text)
        Do While Pos > 0
            If (Pos = 1 OrElse Not Char.IsLetterOrDigit(inExp(Pos - 2))) AndAlso _
               (Pos - 1 + inName.Length >= inExp.Length OrElse Not Char.IsLetterOrDigit(inExp(Pos - 1 + inName.Length))) Then
                Return Pos
            End If
            Pos = InStr(Pos + 1, inExp, inName, CompareMethod.Text)
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' Parameter and reference point arrays get count + 1 slots, and slot 0 is never used. Every
    ''' loop in this class runs from 1 to GetUpperBound(0).
    ''' </summary>
    Public Sub Initialize(ByVal inRefPtCount As Integer, ByVal inParamCount As Integer)

        myMatrix = sMatrix.Identity()
        myMeshGlobal = New cGeomMesh()
        myMeshLocal = New cGeomMesh()
        myWBLocal = New cGeomMesh
        myWBGlobal = New cGeomMesh
        mySubObjects = New cGeometricObjects()
        Me.Alive = True

        'base object does not have entities

        myGeomParams.Params = New sObjParam(inParamCount) {}
        myCLRep.RefPoints = New sGMPoint(inRefPtCount) {}
        ' This tag is the one the library loader matches as "GeometricObject".
        MyBase.XMLTag = "GeometricObject"

    End Sub
#End Region

#Region "Basic Properties "
    Public Property GMOType() As String
        Get
            Return Me.myGMOType
        End Get
        Set(ByVal value As String)
            Me.myGMOType = value
        End Set
    End Property

    Public Property GMOClass() As String
        Get
            Return Me.myGMOClass
        End Get
        Set(ByVal value As String)
            Me.myGMOClass = value
        End Set
    End Property

    Public Property GMOCode() As String
        Get
            Return Me.myGMOCode
        End Get
        Set(ByVal value As String)
            Me.myGMOCode = value
        End Set
    End Property

    Public Property ObjectEnumCode() As String
        Get
            Return Me.myGMOEnumCode
        End Get
        Set(ByVal value As String)
            Me.myGMOEnumCode = value
        End Set
    End Property

    Public ReadOnly Property GMEntities() As cGeomEntities
        Get
            Return Me.myEnts
        End Get
    End Property

    Public Overloads ReadOnly Property SubObjects() As cGeometricObjects
        Get
            Return Me.mySubObjects
        End Get
    End Property

    Public Property GeomParams() As sObjParams
        Get
            Return Me.myGeomParams
        End Get

        Set(ByVal value As sObjParams)

            Me.myGeomParams = value
        End Set

    End Property

    ''' <summary>
    ''' The setter starts at slot 1 and updates every parameter whose IDName matches. An unknown ID
    ''' changes nothing and raises nothing.
    ''' </summary>
    Default Public Overloads Property GeomParamValue(ByVal inId As String) As Object
        Get
            Return Me.myGeomParams(inId)
        End Get
        Set(ByVal value As Object)

            Dim ind As Integer
            If Not (Me.myGeomParams.Params Is Nothing) Then
                For ind = 1 To Me.myGeomParams.Params.GetUpperBound(0)
                    If Me.myGeomParams.Params(ind).IDName = inId Then
                        Me.myGeomParams.Params(ind).Value = value
                    End If
                Next ind
            End If
        End Set
    End Property

    Public Property GMOEnumCode() As String
        Get
            Return myGMOEnumCode
        End Get
        Set(ByVal value As String)
            myGMOEnumCode = value
        End Set
    End Property

    Public Overridable Property RefPoints() As sGMPoint()
        Get
            Return myCLRep.RefPoints
        End Get
        Set(ByVal value As sGMPoint())
            myCLRep.RefPoints = value
        End Set
    End Property

    ''' <summary>
    ''' The grid is passed on to sub-objects so they edit through the same control.
    ''' </summary>
    Public Overrides Property PropertyGrid() As CSINAControls.ZENLELIXGridEditor
        Get
            Return Me.myObjGrid
        End Get
        Set(ByVal value As CSINAControls.ZENLELIXGridEditor)
            Me.myObjGrid = value

            Me.mySubObjects.ParamEditorGrid = value

        End Set
    End Property

    Public Overrides Property DescriptionLabel() As System.Windows.Forms.Control
        Get
            Return Me.myDescControl
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            Me.myDescControl = Value
        End Set
    End Property

#End Region

#Region "Geometric Properties "

#Region "Graphics Porperties Members"

    Public Property OriginPoint() As sOriginPoint
        Get
            Return Me.myOrigin
        End Get
        Set(ByVal value As sOriginPoint)
            myOrigin = value
        End Set
    End Property

    Public ReadOnly Property MeshLocal() As cGeomMesh
        Get
            Return Me.myMeshLocal
        End Get
    End Property

    Public ReadOnly Property MeshGlobal() As cGeomMesh
        Get
            Return Me.myMeshGlobal
        End Get
    End Property

    Public ReadOnly Property WireBoxLocal() As cGeomMesh
        Get
            Return Me.myWBLocal
        End Get
    End Property

    Public ReadOnly Property WireBoxGlobal() As cGeomMesh
        Get
            Return Me.myWBGlobal
        End Get
    End Property

    Public Function AssignCLPath(ByVal inPath As sGMCLPath) As Long
        Me.myCLRep.CLPath = inPath
    End Function

    ''' <summary>
    ''' names(0) is left empty so each name keeps the same index as its parameter.
    ''' </summary>
    Public ReadOnly Property GeomParamNames() As String()
        Get
            Dim inInd As Integer
            Dim numParams As Integer = Me.myGeomParams.Params.GetUpperBound(0)
            Dim names As String()
            ReDim names(numParams)
            For inInd = 1 To numParams
                names(inInd) = Me.myGeomParams.Params(inInd).IDName
            Next
            Return names
        End Get

    End Property
#End Region

#Region "Methods"

    Public Overridable Function SetIdentityMatrix() As FunctionResponse
        'resets any transformations to the object
        myMatrix = sMatrix.Identity()


    End Function

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        Me.myOrigin.Point.Move(Dx, Dy, Dz)
        myTransHistory.AddStep("Move", "Global", Dx, Dy, Dz)

        'build transformation matrix (accumulated matrix, since resetting origin 'would reset in local but vertices stay in model)
        myMatrix = sMatrix.Translation(Dx, Dy, Dz)

        'transform local to model
        Me.Transform()

    End Sub

    Public Overridable Sub RotateX(ByVal Angle As Double)
        Me.myOrigin.Rot.X = Me.myOrigin.Rot.X + Angle
        myTransHistory.AddStep("Rotate", "Global", Angle, 0, 0)
        ' Rot.X accumulates Angle exactly as passed in. Only the matrix gets Angle divided by
        ' cApp.PI180, so origin rotation and the mesh use different units of the same angle.
        myMatrix = sMatrix.RotationX(Angle / cApp.PI180)
        'transform local to model
        Me.Transform()

    End Sub
    Public Overridable Sub RotateY(ByVal Angle As Double)
        Me.myOrigin.Rot.Y = Me.myOrigin.Rot.Y + Angle
        myTransHistory.AddStep("Rotate", "Global", 0, Angle, 0)
        Me.myMatrix = sMatrix.RotationY(Angle / cApp.PI180)
        'transform local to model
        Me.Transform()

    End Sub
    Public Overrides Sub RotateZ(ByVal Angle As Double)
        Me.myOrigin.Rot.Z = Me.myOrigin.Rot.Z + Angle
        myTransHistory.AddStep("Rotate", "Global", 0, 0, Angle)
        myMatrix = sMatrix.RotationZ(Angle / cApp.PI180)
        'transform local to model
        Me.Transform()
    End Sub

    Public Overrides Sub Scale(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        myTransHistory.AddStep("Scale", "Global", Dx, Dy, Dz)
        ' This multiplies into myMatrix. Transform leaves myMatrix at identity, so only this scale
        ' step is applied.
        myMatrix.Scale(Dx, Dy, Dz)
        'transform local to model
        Me.Transform()
    End Sub

    ''' <summary>
    ''' The local meshes are rewritten in place, so each Move, Rotate or Scale is baked into the
    ''' local vertices at once. myMatrix is then reset to identity so the next call applies only its
    ''' own step.
    ''' </summary>
    Public Overridable Sub Transform()

        'Transform the base entities in local so that the multiplying 'matrix is applied first and the accumulated second
        'This is equivalent to transforming from local, to Originpt rotation, to 3Dview rotation, then translate 3Dview Origin to Global X,Y,Z

        myMeshLocal.TransformByMatrix(myMatrix)
        myWBLocal.TransformByMatrix(myMatrix)

        'reset global and rendering matrix
        myMatrix = sMatrix.Identity()

    End Sub

    ''' <summary>
    ''' The global meshes are rebuilt from a fresh copy of the local ones on every call. Calling
    ''' this again with a new view matrix therefore never compounds earlier view transforms.
    ''' </summary>
    Public Overridable Function TransformByMatrix _
           (ByVal inMat As sMatrix) As FunctionResponse

        myMeshGlobal = myMeshLocal.CopyEntities(myMeshGlobal)
        myWBGlobal = myWBLocal.CopyEntities(myWBGlobal)

        myMeshGlobal.TransformByMatrix(inMat)
        myWBGlobal.TransformByMatrix(inMat)

        'transform order is important - no change!!

    End Function

    Public Overridable Function ProjectByMatrix _
           (ByVal inMat As sMatrix) As Boolean

        myMeshGlobal.ProjectByMatrix(inMat)
        myWBGlobal.ProjectByMatrix(inMat)

    End Function

    Public Overridable Function Update3DMeshFrom2D() As FunctionResponse


    End Function


    ''' <summary>
    ''' The result is also cached in myBounds.
    ''' </summary>
    Public Overridable Function ComputeBounds() As sGMBounds

        myBounds = myMeshGlobal.ComputeBounds()

        Return myBounds

    End Function

    ''' <summary>
    ''' With ReCompute False, inBound is returned unchanged.
    ''' </summary>
    Public Overridable Sub UpdateBounds(ByRef inBound As sGMBounds, Optional ByVal ReCompute As Boolean = True)

        If ReCompute Then
            myMeshGlobal.UpdateBounds(inBound)
        End If

    End Sub

    Public Overrides Function Draw2D _
      (ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        'draw object in on memory graphics associated with bitmap of viewing port
        myMeshGlobal.Draw2D(inPaper, inViewer, False)

        If Me.Selected Then
            myWBGlobal.Draw2D(inPaper, inViewer, False)
        Else
            'draw wire box
            myWBGlobal.Draw2D(inPaper, inViewer, True)
        End If

    End Function

    ''' <summary>
    ''' Only the global wire box is hit-tested. A miss leaves Selected as it was and returns False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        'wire box is what is used for hit test
        If myWBGlobal.SelectByPoint(inX, inY) Then
            Me.Selected = True
            Return True
        End If

    End Function

    Public Function SelectByRectangle(ByVal inX1 As Single, ByVal inY1 As Single, _
    ByVal inX2 As Single, ByVal inY2 As Single) As Boolean

    End Function

    ''' <summary>
    ''' The number of reference points (slots 1 to n) picks the placement: 0 keeps the model as is,
    ''' 1 translates, 2 aligns local X to the 1-to-2 direction, and 3 or more use the plane of
    ''' points 1 to 3. Points past the third never affect orientation.
    ''' </summary>
    Private Sub LocateGlobalMeshFromRefPoints()

        Dim angle As Double
        Dim numPoints As Integer = Me.RefPoints.GetUpperBound(0)
        Dim locMat As sMatrix
        Dim loc1 As sPoint3D
        Dim lin As sGMLine


        '-By default origin is 2nd point
        '-Origin supported X and Z for a 2 point object, and X,Z and W for all bigger objects
        'Also, object must be initially oriented to the X-Y plane with the Z pointing up (0 deg Y rotation)
        'This is consistent with created members for rotation about Z an Y pointing up when looking at Object Y-Z plane (Plan view)
        ' For objects more than two points, you are actually looking at the object from the Y-Z plane
        ' with Y pointing to the object left, and zero W rotation is also for Y to be to the left (Plan view)
        Dim refPtsLoc As New sGMPoints(3)
        Dim Wvec As sVector3
        'axis matrix - Use for Polygon and Isometric
        'Create local axis mat
        locMat = sMatrix.Identity()

        Select Case numPoints
            Case 0
                'echo the base model (nothing to do)
            Case 1
                'move to ref point
                loc1 = Me.RefPoints(1).Model
                locMat = sMatrix.Translation(loc1.X, loc1.Y, loc1.Z)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)
            Case 2
                'create rotation matrix to align current model to first line
                'note current is always drawn in the plane, Z vertical
                lin = New sGMLine(Me.RefPoints(1), Me.RefPoints(2), "")
                Wvec = lin.GetDirectionVector()
                Dim Xvec As New sVector3(1, 0, 0)
                locMat = mVectors.GetMatrixForVectorAToVectorB(Xvec, Wvec)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)
                'Now move to the ref points
                loc1 = Me.RefPoints(1).Model
                locMat = sMatrix.Translation(loc1.X, loc1.Y, loc1.Z)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)
            Case Else
                'calculate plane from the first three reference points
                refPtsLoc.Points(1) = Me.RefPoints(1).Duplicate
                refPtsLoc.Points(2) = Me.RefPoints(2).Duplicate
                refPtsLoc.Points(3) = Me.RefPoints(3).Duplicate
                ' The first three points are duplicated before being moved into the XY plane, so
                ' the object's own reference points stay in model coordinates.
                Wvec = mVectors.PlaneNormal(refPtsLoc.Points(1), refPtsLoc.Points(2), refPtsLoc.Points(3), True)
                locMat = mVectors.GetMatrixForVectorToGlobalZ(Wvec)
                refPtsLoc.TransformByMatrix(locMat)
                'rotate in the XY plane
                lin = New sGMLine(refPtsLoc.Points(2), refPtsLoc.Points(1), "")
                ' The in-plane angle is measured from point 2 toward point 1 after the plane is
                ' laid flat. The mesh turns by PI minus that angle. For example, a line at PI/2
                ' gives a PI/2 turn and a line at PI gives none.
                angle = lin.GetAngleAboutZ
                angle = Math.PI - angle
                locMat = sMatrix.RotationZ(angle)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)
                'rotate back to vector position
                locMat = mVectors.GetMatrixForGlobalZToVector(Wvec)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)
                'now move to second point of column
                loc1 = Me.RefPoints(2).Model

                locMat = sMatrix.Translation(loc1.X, loc1.Y, loc1.Z)
                Me.myMeshGlobal.TransformByMatrix(locMat)
                Me.myWBGlobal.TransformByMatrix(locMat)

        End Select


    End Sub

    ''' <summary>
    ''' Zero-length spans are only logged, and the function still returns OK. L and L1 are set from
    ''' points 1 to 2, and L2 from points 2 to 3. The 1-to-3 distance is checked but never stored. A
    ''' span under cApp.Tol.PointMerge leaves the earlier L values unchanged.
    ''' </summary>
    Public Overridable Function CheckReferencePoints() As FunctionResponse

        Dim numPoints As Integer
        Dim CurLin As sGMLine
        Try

            'Also set length of object so that object wire box is always consistent even when undefined
            numPoints = RefPoints.GetUpperBound(0)
            ' Index 0 is unused, so an upper bound above 1 means at least two reference points.
            If numPoints > 1 Then
                CurLin = New sGMLine(RefPoints(1), RefPoints(2), "")
                If CurLin.Length(CoordinateTypes.Model) < cApp.Tol.PointMerge Then
                    cApp.HandleException(Nothing, "cGeometricObject.ZeroLength12", "Zero length between Reference Points 1 and 2", _
                                         ExceptionActions.AddToLog, ExceptionLevels.Serious)
                Else
                    Me("L") = CurLin.Length(CoordinateTypes.Model)
                    Me("L1") = CurLin.Length(CoordinateTypes.Model)
                End If
            End If

            If numPoints > 2 Then
                CurLin = New sGMLine(RefPoints(2), RefPoints(3), "")
                If CurLin.Length(CoordinateTypes.Model) < cApp.Tol.PointMerge Then
                    cApp.HandleException(Nothing, "cGeometricObject.ZeroLength23", "Zero length between Reference Points 2 and 3", _
                                         ExceptionActions.AddToLog, ExceptionLevels.Serious)

                Else
                    Me("L2") = CurLin.Length(CoordinateTypes.Model)
                End If
                CurLin = New sGMLine(RefPoints(1), RefPoints(3), "")
                If CurLin.Length(CoordinateTypes.Model) < cApp.Tol.PointMerge Then
                    cApp.HandleException(Nothing, "cGeometricObject.ZeroLength13", "Zero length between Reference Points 1 and 3", _
                                         ExceptionActions.AddToLog, ExceptionLevels.Serious)
                End If
            End If

            Return FunctionResponse.OK

        Catch ex As Exception
            cApp.HandleException(ex, "cGeometricObject.InvalidPoints", "Invalid Refernce Points", _
                                 ExceptionActions.AddToLog, ExceptionLevels.Serious)
            Return FunctionResponse.NotOK
        End Try

    End Function


#End Region

#Region "Params Grid Properties Members"

    Public Function AddParameters(ByVal inID As String, _
                                  ByVal inCap As String, _
                                  ByVal inVal As Object, _
                                  ByVal inParamType As DataTypes, _
                                  Optional ByVal inDesc As String = "") As sObjParam


        Dim paramCount As Integer

        If Me.myGeomParams.Params Is Nothing Then
            paramCount = 1
            ' When there are no parameters yet, the array is sized to 1, so the first parameter
            ' goes in slot 1 and slot 0 stays empty.
            ReDim myGeomParams.Params(paramCount)
        Else
            paramCount = myGeomParams.Params.GetUpperBound(0) + 1
            ReDim Preserve myGeomParams.Params(paramCount)
        End If


        With Me.myGeomParams.Params(paramCount)
            .Label = inCap
            .ParamType = inParamType
            .IDName = inID
            .Value = inVal
            .Desc = inDesc
        End With

        Return myGeomParams.Params(paramCount)


    End Function

    Public Overrides Function UpdateFromEditorGrid() As FunctionResponse

        'Readparameters from grid

    End Function

    Public Overrides Function UpdateEditorGrid() As FunctionResponse

        'update Grid with parameters

    End Function

    Public Overridable Function WriteParamtersToGrid() As FunctionResponse
        'used to write parameters from reference points to parameter grid when editing

        Dim ind, Count As Integer
        Dim inGrid As ZENLELIXGridEditor
        Dim RowInd As Integer

        ' While the grid is rebuilt, the RowEnter handler is told to skip, so rebuilding does not
        ' overwrite the description control.
        Me.myInternalCall = True

        'reference the vitual grid associated with the view
        inGrid = Me.PropertyGrid


        'first reset the grid to its initialization state
        InitializePropGrid(inGrid)

        'start adding valid rows to grid
        RowInd = 0

        'Add to Grid
        Call AddRowToPropGrid(inGrid, RowInd, "Identification", "", False, True, 0, False)
        Call AddRowToPropGrid(inGrid, RowInd, "Object Category", Me.ClassCategory, False, False, 0, True)
        Call AddRowToPropGrid(inGrid, RowInd, "ID Name", Me.IDName, False, False, 0, True)
        Call AddRowToPropGrid(inGrid, RowInd, "Label", Me.Caption, True, False, 0, True)
        With inGrid
            .Rows(1).Tag = "The main object category"
            .Rows(2).Tag = "A unique name assigned by the program to current object"
            .Rows(3).Tag = "Editable label assigned to this object"
        End With

        Call AddRowToPropGrid(inGrid, RowInd, "Parameters", "", False, True, 0, False)
        Count = Me.myGeomParams.Params.GetUpperBound(0)
        For ind = 1 To Count
            ' The description is tagged on the current row index before the parameter row is
            ' added. The tag has to be placed in this order to land on the row that shows the
            ' parameter.
            inGrid.Rows(RowInd).Tag = Me.myGeomParams.Params(ind).Desc
            Call AddRowToPropGrid(inGrid, RowInd, _
                         Me.myGeomParams.Params(ind).Label, _
                         FormatProp(Me.myGeomParams.Params(ind).Value, Me.myGeomParams.Params(ind).ParamType, False, False), _
                         Me.myGeomParams.Params(ind).Editable, False, 0, True)

        Next ind

        myInternalCall = False
    End Function

    ''' <summary>
    ''' This depends on the row layout written by WriteParamtersToGrid. The label is read from row
    ''' 3, column 2, and parameter ind from row 4 + ind, so the first parameter is in row 5. Rows
    ''' added or reordered there must be matched here.
    ''' </summary>
    Public Overridable Function ReadParamtersFromGrid() As FunctionResponse

        Dim ind, Count, CurRow, paramInd As Integer
        Dim inGrid As ZENLELIXGridEditor

        'reference the vitual grid associated with the view
        inGrid = Me.PropertyGrid
        Count = Me.myGeomParams.Params.GetUpperBound(0)
        CurRow = 4
        Me.Caption = inGrid(3, 2).Value

        For ind = 1 To Count
            paramInd = ind
            myGeomParams.Params(paramInd).Value = GetValidParameterValue(CType(inGrid.Item(CurRow + ind, 2).Value, String), ind)
        Next ind
        CurRow = CurRow + Count + 1


    End Function

    ''' <summary>
    ''' Only a DataType of "Number" is checked, and Option Compare Text makes that match
    ''' case-insensitive. Every violated bound is logged. If any bound fails, or the text is not
    ''' numeric and CDbl throws, the previous value is kept and nothing is raised.
    ''' </summary>
    Private Function GetValidParameterValue(ByVal inText As String, ByVal inIndex As Integer) As String
        'should be value
        ' if data type is number then check if it is numeric then
        ' set the maximum allowed for value
        Dim ind, checkCount As Integer
        Dim minVals(), maxVals() As Double
        Dim numVal As Double

        With Me.myGeomParams.Params(inIndex)

            Select Case .DataType
                Case "Number"
                    Try
                        numVal = CDbl(inText)
                        minVals = Me.GetCheckValsFromList(.MinVal)
                        maxVals = Me.GetCheckValsFromList(.MaxVal)
                        For ind = 1 To minVals.GetUpperBound(0)
                            If numVal < minVals(ind) Then
                                cApp.HandleException(Nothing, "cGeometricObject.GreaterThan", .Label & " should be greater than " & minVals(ind), _
                                                     ExceptionActions.AddToLog, ExceptionLevels.Serious)

                                checkCount = checkCount + 1

                            End If
                        Next
                        For ind = 1 To maxVals.GetUpperBound(0)
                            If numVal > maxVals(ind) Then
                                cApp.HandleException(Nothing, "cGeometricObject.LessThan", .Label & " should be less than " & maxVals(ind), _
                                 ExceptionActions.AddToLog, ExceptionLevels.Serious)
                                checkCount = checkCount + 1
                            End If
                        Next
                        If checkCount = 0 Then
                            ' The accepted value is stored as text produced by Double.ToString, so
                            ' it follows the current culture's number format.
                            Return numVal.ToString
                        Else
                            cApp.HandleException(Nothing, "cGeometricObject.NotValid", .Label & " is not a valid value " & inText, _
                             ExceptionActions.AddToLog, ExceptionLevels.Serious)
                            Return .Value
                        End If
                    Catch ex As Exception
                        cApp.HandleException(Nothing, "cGeometricObject.NotValid", .Label & " is not a valid value " & inText, _
                         ExceptionActions.AddToLog, ExceptionLevels.Serious)
                        Return .Value
                    End Try

                Case Else
                    Return inText
            End Select

        End With

    End Function

    ''' <summary>
    ''' A comma-separated list gives one bound per item in slots 1 to n, and each item may be an
    ''' expression over parameter names. For example, "0, L/2" gives numVals(1) = 0 and numVals(2) =
    ''' half of L. An empty list gives only slot 0, so no bound is checked.
    ''' </summary>
    Private Function GetCheckValsFromList(ByVal inList As String) As Double()
        Dim ind, strCount As Integer
        Dim delmString As String = ","
        Dim strVals As String()
        Dim numVals() As Double
        'Parses a text string for the values and expressions and
        'evaluates and returns the valid values from the list as an array

        If inList <> "" Then
            strVals = inList.Split(delmString.ToCharArray)
            strCount = strVals.GetUpperBound(0)
            ReDim numVals(0 To strCount + 1)
            For ind = 0 To strCount
                numVals(ind + 1) = Me.GetValueFromExpression(strVals(ind), Me.GeomParamNames)
            Next
        Else
            ReDim numVals(0)
        End If
        Return numVals

    End Function


    ''' <summary>
    ''' Parameter names are matched case-insensitively by position. Name ind is replaced by
    ''' Params(ind).Value, which relies on GeomParamNames and Params sharing the same 1-based order.
    ''' </summary>
    Private Function GetValueFromExpression(ByVal inExp As String, _
                                            ByVal inVarIDs As String()) As Double

        Dim numVars, VarLen, ExpLen, Pos, ind As Integer
        Dim curVal As String

        numVars = inVarIDs.GetUpperBound(0)
        If Not inExp = "" Then
            'first scan string and replace variables with code names
            ExpLen = inExp.Length
            'replace all function names so that they no longer interfere with replacements
            For ind = 1 To numVars
                'check to make sure that name is not part of a function name
                'for now assume not and operator to proceed
                VarLen = inVarIDs(ind).Length

                ' FindWholeName finds only the first occurrence, and each of the two passes replaces
                ' one occurrence per name. A name used a third time stays as text.
                Pos = FindWholeName(inExp, inVarIDs(ind))
                If Pos > 0 Then
                    'replace name with value
                    curVal = Me.myGeomParams.Params(ind).Value
                    'rep val has to be the order of the code names not the grid or BuId names
                    If VarLen < ExpLen Then
                        inExp = inExp.Remove(Pos - 1, VarLen)
                        inExp = inExp.Insert(Pos - 1, curVal)
                    Else
                        'replace entire string with current val
                        inExp = curVal
                    End If
                End If
            Next
            'Read names in expression
            ExpLen = inExp.Length
            'replace all function names so that they no longer interfere with replacements
            For ind = 1 To numVars
                'check to make sure that name is not part of a function name
                'for now assume not and operator to proceed
                VarLen = inVarIDs(ind).Length
                Pos = FindWholeName(inExp, inVarIDs(ind))
                If Pos > 0 Then
                    'replace name with value
                    curVal = Me.myGeomParams.Params(ind).Value
                    'rep val has to be the order of the code names not the grid or BuId names
                    If VarLen < ExpLen Then
                        inExp = inExp.Remove(Pos - 1, VarLen)
                        inExp = inExp.Insert(Pos - 1, curVal)
                    Else
                        'replace entire string with current val
                        inExp = curVal
                    End If
                End If
            Next

        End If

        Dim expValue As Double

        cApp.ExpEvaluator.Expression = inExp
        'Convert the string to a double
        expValue = Val(cApp.ExpEvaluator.Value())
        Return expValue

    End Function


    Public Overridable Function GenerateFromParameters() As FunctionResponse
        'update the 3D mesh given the changes in the parameters

    End Function

    Public Overridable Function InitalizeParameters() As FunctionResponse
        'Override to provide class specific initialization
        'Initialize set to match part from object XMl library

        If Me.InitializeFromObjectLibrary(Me) Then
            'In object library change drawing details depending on class
            'in case of sections with parameters given already
        End If

    End Function


    Public Overridable Function GenerateLocalMesh(ByVal inMeshType As MeshTypes, _
                                            ByVal inForView As sViewSettings) As cGeomMesh

        'Generate3D Mesh from 2D and Section Points
        ' - used if object is changed or its points or sections points are changed

    End Function


    Public Overridable Function GetLocalMesh() As cGeomMesh

        Return myMeshLocal

    End Function

    Public Overridable Function GetGlobalMesh() As cGeomMesh

        Return myMeshGlobal
    End Function

    Public Overridable Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse

        myMeshGlobal.RenderOnOGL(inViewer)

    End Function
#End Region

#End Region

#Region "Data File Properties Members "

    Public Overrides Function Clone() As cBaseObject

    End Function
#End Region

#Region "Data File Methods Members"

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        Dim ind As Integer
        Dim NumPoints As Integer = Me.myCLRep.RefPoints.GetUpperBound(0)
        Dim inMat As String

        With inFile
            'write object information
            .WriteNodeStart(Me.XMLTag, inTabs)
            .WriteValueLine("ClassGroup", Me.ClassCategory, inTabs + 1)
            .WriteValueLine("ClassName", Me.ClassName, inTabs + 1)
            .WriteValueLine("IDName", Me.IDName, inTabs + 1)
            .WriteValueLine("Type", Me.GMOType, inTabs + 1)
            .WriteValueLine("Code", Me.GMOCode, inTabs + 1)
            .WriteValueLine("EnumCode", Me.GMOEnumCode, inTabs + 1)
            .WriteValueLine("Caption", Me.Caption, inTabs + 1)
            'write instance of a material that is associated with object - If it exists
            'otherwise use the dfault material of the object that is associated with the class library
            'object
            inMat = CType(Me("MatID"), String)
            ' MatID is written only when it is set. Otherwise the class library's default material
            ' applies on load.
            If Not inMat = "" Then
                .WriteValueLine("MatID", inMat, inTabs + 1)
            End If
            Me.Images.WriteToXML(inFile, inTabs + 1)
            Me.myGeomParams.WriteToXML(inFile, inTabs + 1)
            .WriteNodeStart("RefPoints", inTabs + 1)
            ' Reference points are written from slot 1 in model coordinates, so slot 0 is never
            ' saved.
            For ind = 1 To NumPoints
                Me.myCLRep.RefPoints(ind).Model.WriteToXML(inFile, inTabs + 2)
            Next
            .WriteNodeEnd("RefPoints", inTabs + 1)
            Me.myMeshGlobal.WriteToXML(inFile, inTabs + 1)
            myTransHistory.WriteToXML(inFile, inTabs + 1)

            .WriteNodeEnd(XMLTag, inTabs)
        End With

    End Function

    ''' <summary>
    ''' Reads the reference points that WriteToXML writes (one Point3D line each, model
    ''' coordinates) up to inEndTag.
    ''' </summary>
    Public Sub ReadRefPointsFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String)
        myCLRep.RefPoints = ReadRefPointsFromXMLLib(inFile, inEndTag)
    End Sub

    ''' <summary>
    ''' The reference points up to inEndTag, 1-based (slot 0 unused).
    ''' </summary>
    Private Shared Function ReadRefPointsFromXMLLib(ByRef inFile As cXMLFile, ByVal inEndTag As String) As sGMPoint()
        Dim outPts(0) As sGMPoint
        Dim N As Integer = 0
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Point3D"
                    N += 1
                    ReDim Preserve outPts(N)
                    outPts(N) = New sGMPoint(0, 0, 0)
                    outPts(N).Model.FromAttrPairList(inFile.AttributesPairString(","))
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return outPts
    End Function

    ''' <summary>
    ''' Reading stops at inEndTag, at this object's own closing tag, or at end of file. Unknown tags
    ''' are skipped, and for tags sharing a value the first matching Case wins.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

        Dim tagVal As String

        Do While Not inFile.EOF
            'read first or next line
            inFile.ReadNextLine()
            tagVal = inFile.TagText
            Select Case tagVal
                ' The stored IDName is applied to Caption, not IDName, so the program's own ID is
                ' kept.
                Case "IDName"
                    'IDName is no longer editable by user
                    Me.Caption = inFile.ValString()
                Case "Caption"
                    Me.Caption = inFile.ValString()
                Case "Type"
                    Me.GMOType = inFile.ValString()
                Case "Code"
                    Me.GMOCode = inFile.ValString()
                Case "EnumCode"
                    Me.GMOEnumCode = inFile.ValString()
                Case Images.XMLTag
                    Me.Images.ReadFromXML(inFile, "/" & Images.XMLTag)
                Case Me.myGeomParams.XMLTag
                    Me.myGeomParams.ReadFromXML(inFile, "/" & Me.myGeomParams.XMLTag)
                Case "RefPoints"
                    Me.ReadRefPointsFromXML(inFile, "/RefPoints")
                Case Me.myMeshGlobal.XMLTag
                    Me.myMeshGlobal.ReadFromXML(inFile, "/" & Me.myMeshGlobal.XMLTag)
                    ' add history ReadFromXml
                Case myTransHistory.XMLTag
                    myTransHistory.ReadFromXML(inFile, "/" & myTransHistory.XMLTag)

                Case inEndTag
                    Exit Do
                Case ("/" & Me.XMLTag)
                    Exit Do
            End Select
        Loop

    End Function


#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Each row's Tag holds its help text, which is copied to the description control when a user
    ''' enters the row.
    ''' </summary>
    Private Sub myObjGrid_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles myObjGrid.RowEnter
        'Change Help description for current item
        Dim inRow As Integer
        Dim inCol As Integer

        If Not Me.myInternalCall Then
            inRow = Me.myObjGrid.Row
            inCol = Me.myObjGrid.Col

            If Me.myDescControl IsNot Nothing Then
                Me.myDescControl.Text = CType(Me.myObjGrid.Rows(inRow).Tag, String)
            End If
        End If

    End Sub
#End Region


    ''' <summary>
    ''' Each call replaces the shared library for every instance. Templates are plain
    ''' cGeometricObject instances that carry only the class name and data read from the file.
    ''' </summary>
    Public Overloads Shared Function LoadObjParamsLibraryFromXML(ByVal inFile As String) As FunctionResponse

        Dim CurTag As String
        Dim CurFile As cXMLFile
        Dim CurObj As cGeometricObject

        'open file
        CurFile = New cXMLFile(inFile, OpenMode.Input)
        'assign a global connection library

        myObjDataLib = New cGeometricObjects()

        Do While Not CurFile.EOF
            'read first or next line
            CurFile.ReadNextLine()
            CurTag = CurFile.TagText
            Select Case CurTag
                'could add all other property types or could build with just two - value and objtype
                'do when and if needed
                Case "GeometricObject"
                    CurObj = New cGeometricObject
                    cGeometricObject.ReadObjFromLibrary(CurFile, CurObj, "/GeometricObject")
                    myObjDataLib.Add(CurObj, "")
                Case "/GeometricObjects"
                    Exit Do
            End Select
        Loop

        'close file
        CurFile.CloseFile()


    End Function

    Private Shared Function ReadObjFromLibrary(ByRef inFile As cXMLFile, _
                                               ByVal inObj As cGeometricObject, _
                                               ByVal inEndTag As String) As Boolean

        Dim CurTag As String
        Dim ParamsIn As sObjParams

        Do While Not inFile.EOF
            'read first or next line
            inFile.ReadNextLine()
            CurTag = inFile.TagText

            Select Case CurTag
                Case "ClassName"
                    inObj.ClassName = inFile.ValString
                Case "IDName"
                    inObj.IDName = inFile.ValString
                ' Both "Caption" and "Label" tags set the caption, so either spelling in the
                ' library file works.
                Case "Caption", "Label"
                    inObj.Caption = inFile.ValString
                Case "Type"
                    inObj.GMOType = inFile.ValString
                Case "Code"
                    inObj.GMOCode = inFile.ValString
                Case "ClassGroup"
                    inObj.ClassCategory = inFile.ValString
                Case "ObjParameters"
                    ParamsIn = New sObjParams
                    ' The end tag is built from the tag just read, so it always closes the same
                    ' element.
                    ParamsIn.ReadFromXML(inFile, "/" & inFile.TagText)
                    inObj.GeomParams = ParamsIn
                Case "RefPoints"
                    'Check if reference points  are needed - probably not a good idea for it might get over written
                    inObj.RefPoints = ReadRefPointsFromXMLLib(inFile, "/RefPoints")
                Case inEndTag
                    Exit Do
                Case ("/" & inObj.XMLTag)
                    Exit Do
            End Select
        Loop


    End Function


    ''' <summary>
    ''' The first template whose ClassName matches wins, and Option Compare Text makes the match
    ''' case-insensitive. Points and parameters are duplicated so edits to the object never reach
    ''' the shared template. With no library or no match, this returns False and leaves the object
    ''' untouched.
    ''' </summary>
    Public Shared Function InitializeFromObjectLibrary(ByVal inObj As cGeometricObject) As Boolean

        Dim Ind, numPts, ptInd As Integer
        Dim NewPoints() As sGMPoint

        If Not (myObjDataLib Is Nothing) Then
            'search class list for first matching class name then assign properties to the propertlibrary object
            For Ind = 0 To myObjDataLib.Count - 1
                If inObj.ClassName = myObjDataLib.Item(Ind).ClassName Then

                    ' only the class type parameters should exist in this class.
                    'the caption, code and class category are set to the objects caption
                    inObj.Caption = myObjDataLib.Item(Ind).Caption
                    inObj.GMOCode = myObjDataLib.Item(Ind).GMOCode
                    inObj.ClassCategory = myObjDataLib.Item(Ind).ClassCategory
                    'assign a reference points of the same number as the library object
                    numPts = myObjDataLib.Item(Ind).RefPoints.GetUpperBound(0)
                    ReDim NewPoints(numPts)
                    For ptInd = 1 To numPts
                        NewPoints(ptInd) = myObjDataLib.Item(Ind).RefPoints(ptInd).Duplicate
                    Next
                    inObj.RefPoints = NewPoints
                    'clip at first match
                    inObj.GeomParams = myObjDataLib(Ind).GeomParams.Duplicate
                    Return True
                End If
            Next
        End If

    End Function


    ''' <summary>
    ''' Library reference points are always converted from "Inch". Parameters convert according to
    ''' their own ConvertUnits.
    ''' </summary>
    Public Overloads Shared Function ConvertUnitsInObjectLibrary(ByVal inLengthUnit As String, _
                                                                 ByVal inForceUnit As String, _
                                                                 ByVal inTempUnit As String, _
                                                                 Optional ByVal inApproxFactors As Boolean = False) As FunctionResponse
        'Convert units of reference points and internal parameters inside the Custom object library
        Dim ind, numPoints As Integer
        Dim pt As Integer
        Dim rPoints() As sGMPoint

        If Not (myObjDataLib Is Nothing) Then
            For ind = 0 To myObjDataLib.Count - 1
                'convert parameter values
                myObjDataLib.Item(ind).GeomParams.ConvertUnits(inLengthUnit, inForceUnit, _
                                                             inTempUnit, inApproxFactors)
                'convert reference points values
                rPoints = myObjDataLib.Item(ind).RefPoints
                numPoints = rPoints.GetUpperBound(0)
                For pt = 1 To numPoints
                    rPoints(pt).ConvertUnits("Inch", inLengthUnit, inApproxFactors)
                Next
                myObjDataLib.Item(ind).RefPoints = rPoints
            Next
        End If

    End Function


End Class 'cGeometricObject

' Holds a 3D geometric model: one current grid system plus a list of geometric objects, layered
' over the base graphic model's own objects (GrObjects). View changes build up a pending matrix
' through Move, RotateX/Y/Z and Scale. Transform then pushes that matrix into the current grid
' system and every geometric object. SetView resets the matrix, regenerates the mesh and applies
' the rotations for the chosen projection. Selection, mouse, snap and drawing calls run the base
' class, before or after, and repeat the work over the geometric objects. Option Compare Text
' makes every string match here case-insensitive.
Option Compare Text
Imports System.Drawing.Drawing2D

Public Class cGeometricModel
    Inherits SelteVo.cGraphicModel

    'Properties:
    '-----------
    Dim myOrigin As sOriginPoint
    Dim myGridSystems As New cGMOGridSystems
    ''' <summary>
    ''' The grid system that Transform, ProjectByMatrix, GenerateMesh and the drawing calls act on;
    ''' other members of myGridSystems are left untouched by those calls.
    ''' </summary>
    Dim myCurrGridSys As cGMOGridSystem
    Dim myObjects As New cGeometricObjects
    Dim myBounds As sGMBounds
    Dim mySelLines As sGMLines
    ''' <summary>
    ''' Pending transform, reset to identity by SetIdentityMatrix and combined by Move, RotateX/Y/Z
    ''' and Scale; nothing changes in the geometry until Transform applies it.
    ''' </summary>
    Dim myMatrix As sMatrix
    ''' <summary>
    ''' Projection applied to each geometric object after it is moved or dragged in MoveSelected,
    ''' MoveSelectedRadial and OnMouseMove.
    ''' </summary>
    Dim myProjMatrix As sMatrix
    '----------------------------------
    Public Sub New()
        MyBase.new()

        ' The default grid system is created through the collection, so it is both a member of
        ' GridSystems and the current one.
        myCurrGridSys = myGridSystems.AddNew()
        myCurrGridSys.Caption = "Global (Default)"
        Me.Caption = "Model1"
        Me.XMLTag = "GeometricModel"
        myMatrix = sMatrix.Identity
        ' Also appends the axis notation object to myObjects, so a new model does not start with
        ' an empty object list.
        InitializeDefaultGridSystem(GridSystemTypes.Ortho)
    End Sub
    Public Overrides Function Initialize() As Boolean
        ' The old collections are cleared before being replaced, so a caller still holding an
        ' earlier GridSystems or GeomObjects reference sees an empty collection rather than stale
        ' items.
        myObjects.Clear()
        myGridSystems.Clear()
        myGridSystems = New cGMOGridSystems()
        myCurrGridSys = myGridSystems.AddNew()
        myCurrGridSys.Caption = "Global (Default)"
        myObjects = New cGeometricObjects()
        myMatrix = sMatrix.Identity()
        InitializeDefaultGridSystem(GridSystemTypes.Ortho)

    End Function
    Public ReadOnly Property GridSystems() As cGMOGridSystems
        Get
            Return myGridSystems
        End Get
    End Property
    Public Property CurrentGridSystem() As cGMOGridSystem
        Get
            Return myCurrGridSys
        End Get
        Set(ByVal Value As cGMOGridSystem)
            ' Any grid system is accepted; there is no check that it belongs to GridSystems.
            myCurrGridSys = Value
        End Set
    End Property
    Public Property GeomObjects() As cGeometricObjects
        Get
            Return myObjects
        End Get
        Set(ByVal Value As cGeometricObjects)
            myObjects = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new collection with the alive geometric objects first, then the alive base graphic
    ''' objects, each in index order; dead objects of either kind are left out.
    ''' </summary>
    Public Function GetAliveObjects() As cGraphicObjects
        Dim r As New cGraphicObjects
        Dim i As Integer
        For i = 0 To GeomObjects.Count - 1
            If GeomObjects.Item(i).Alive Then r.Add(GeomObjects.Item(i))
        Next i
        For i = 0 To GrObjects.Count - 1
            If GrObjects.Item(i).Alive Then r.Add(GrObjects.Item(i))
        Next i
        Return r
    End Function
    Public Overrides Function GetSnapLines() As sLines2D
        ' Starts from the base class lines and appends the snap lines of each alive geometric
        ' object; unlike GetSnapPoints, duplicates are kept.
        Dim r As sLines2D = MyBase.GetSnapLines
        Dim i As Integer
        For i = 0 To GeomObjects.Count - 1
            If GeomObjects.Item(i).Alive Then
                r.Add(GeomObjects.Item(i).GetSnapLines)
            End If
        Next i
        Return r
    End Function
    Public Overrides Function GetSnapPoints() As sPoints2D
        Dim r As sPoints2D = MyBase.GetSnapPoints
        Dim i As Integer
        For i = 0 To GeomObjects.Count - 1
            If GeomObjects.Item(i).Alive Then
                r.Add(GeomObjects.Item(i).GetSnapPoints)
            End If
        Next i
        ' Duplicates are removed only after all sources are merged, so a point shared by two
        ' objects, or by an object and a base graphic object, appears once.
        r.RemoveDuplicates()
        Return r
    End Function
    Public Function InitializeDefaultGridSystem(ByVal inType As SelteVo.GridSystemTypes) As FunctionResponse
        ' Only Ortho builds a grid; Cylindrical and ObliqueXY leave the current grid system as it
        ' is.
        Select Case inType
            Case GridSystemTypes.Ortho
                myCurrGridSys.GenerateOrtho(1, 1, 1, 5, 5, 2)
            Case GridSystemTypes.Cylindrical
            Case GridSystemTypes.ObliqueXY
        End Select
        ' Runs for every type, and each call appends another axis notation object.
        myObjects.Add(New cGMOAxisNotation(4, 0.1))

    End Function
    Private Function GetObjectForTypeTag(ByVal inType As String) As cGeometricObject
    End Function
    Public Function AddObjectByTypeAndCords(ByVal inType As String, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inZ1 As Double, _
                                            ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ2 As Double, _
                                            ByVal inX3 As Double, ByVal inY3 As Double, ByVal inZ3 As Double) As cGeometricObject

    End Function
    Public Function AddObjectByType(ByVal inType As String) As SelteVo.FunctionResponse
    End Function
    Public Function AssignObject(ByVal inType As String) As Boolean
    End Function


    'Selection and Grips
    Public Overrides Function UpdateFromEditorGrid() As SelteVo.FunctionResponse
        'If Editor Grid has been validated then take data for current object
        If CurrentObject IsNot Nothing Then
            CurrentObject.UpdateFromEditorGrid()
            Return FunctionResponse.OK
        End If
        Return FunctionResponse.NotOK
    End Function
    Public Overrides Sub UpdateSelectedObjectsList()
        ' The base class fills SelectedObjects first; alive, selected geometric objects are then
        ' appended after its entries.
        MyBase.UpdateSelectedObjectsList()
        Dim i As Integer
        For i = 0 To myObjects.Count - 1
            If myObjects.Item(i).Alive And myObjects.Item(i).Selected Then
                SelectedObjects.Add(myObjects.Item(i))
            End If
        Next i
    End Sub
    Public Overridable Function Update3DModelFrom2D() As SelteVo.FunctionResponse
        Dim i As Integer
        ' Runs for every object, alive or not.
        For i = 0 To myObjects.Count - 1
            myObjects.Item(i).Update3DMeshFrom2D()
        Next i
    End Function
    Public Function SetView(ByVal inViewSet As sViewSettings) As FunctionResponse
        Dim myTempX As Double, myTempY As Double

        ' Starting from identity keeps earlier view rotations from compounding into this one.
        SetIdentityMatrix()

        'Reorient the model
        GenerateMesh()
        UpdateBounds()
        Select Case inViewSet.ProjType
            Case ProjectionTypes.None

            Case ProjectionTypes.Perspective

                'First Center Object
                myTempX = myBounds.Model.WidthX / 2
                ' Shifting by minus half the X and Y widths puts the middle of a model whose
                ' bounds begin at the origin onto the Z axis; for example a 10 by 4 model moves by
                ' (-5, -2, 0).
                myTempY = myBounds.Model.WidthY / 2
                Move(-myTempX, -myTempY, 0)
                Transform()
                ' The centring is applied on its own and the matrix is then reset, so the
                ' rotations that follow act on the already centred geometry instead of being
                ' combined with the shift.
                SetIdentityMatrix()

                'Transform to Isometric Rotation
                RotateX(90)
                RotateY(-35)
                RotateX(-40)
                ' After this Transform myMatrix still holds the three rotations, and
                ' GenerateProjectedView calls Transform again with that matrix.
                Transform()
            Case ProjectionTypes.ModelXY

            Case ProjectionTypes.Planner
                Select Case inViewSet.ViewPlane
                    Case ViewPlanes.XY
                        ' The XY plane keeps identity, so Transform only reapplies an unchanged
                        ' matrix; YZ turns the model 90 degrees about X first. Other planes fall
                        ' to Case Else and change nothing after the mesh and bounds steps.
                        SetIdentityMatrix()
                        Transform()

                    Case ViewPlanes.YZ
                        SetIdentityMatrix()
                        RotateX(90)
                        Transform()
                    Case Else
                End Select
        End Select

    End Function
    Public Overridable Function GenerateMesh() As cGeomMesh
        ' Only the current grid system gets a mesh, and it is built from the application's view
        ' settings rather than from the settings passed to SetView.
        myCurrGridSys.GenerateLocalMesh(MeshTypes.Lines, cApp.ViewSettings)

    End Function
    Public Function SetIdentityMatrix() As SelteVo.FunctionResponse
        myMatrix = sMatrix.Identity()
    End Function
    Public Overloads Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        ' Move, RotateZ and Scale put the new matrix on the right of myMatrix, while RotateX and
        ' RotateY put it on the left, so which step acts first depends on this order and on
        ' sMatrix's convention.
        myMatrix = sMatrix.Multiply(myMatrix, sMatrix.Translation(Dx, Dy, Dz))
    End Sub
    Public Sub RotateX(ByVal Angle As Double)
        ' Angle is in degrees and is converted before the rotation matrix is built.
        myMatrix = sMatrix.Multiply(sMatrix.RotationX(cApp.DegToRadSingle(Angle)), myMatrix)
    End Sub
    Public Sub RotateY(ByVal Angle As Double)
        myMatrix = sMatrix.Multiply(sMatrix.RotationY(cApp.DegToRadSingle(Angle)), myMatrix)
    End Sub
    Public Overrides Sub RotateZ(ByVal Angle As Double)
        myMatrix = sMatrix.Multiply(myMatrix, sMatrix.RotationZ(cApp.DegToRadSingle(Angle)))
    End Sub
    Public Function Scale(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double) As Boolean
        myMatrix = sMatrix.Multiply(myMatrix, sMatrix.Scaling(Dx, Dy, Dz))

    End Function

    Public Function TransformIdentity() As SelteVo.FunctionResponse
        ' Applies identity to the current grid system and objects; myMatrix itself is not read or
        ' changed.
        Dim mat As New sMatrix
        mat = sMatrix.Identity()
        myCurrGridSys.TransformByMatrix(mat)
        myObjects.TransformByMatrix(mat)
    End Function

    Public Function Transform() As SelteVo.FunctionResponse
        myCurrGridSys.TransformByMatrix(myMatrix)
        myObjects.TransformByMatrix(myMatrix)
    End Function
    Public Function SetViewProjection(ByVal inViewSet As sViewSettings) As SelteVo.FunctionResponse
        Select Case inViewSet.ProjType
            Case ProjectionTypes.None
            Case ProjectionTypes.Perspective
            Case ProjectionTypes.ModelXY
            Case ProjectionTypes.Planner
        End Select
    End Function

    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        ' Projects only the current grid system and the geometric objects; other grid systems and
        ' base graphic objects are not projected here.
        myCurrGridSys.ProjectByMatrix(inMat)
        myObjects.ProjectByMatrix(inMat)
    End Function

    '---------------------------------------------------------------
    'Implement/Over-ride Graphic Model Base Class behavior
    'for what the Selected Objects Collection will contain
    '-----------------------------------------------------------------
    Public Property ModelBounds() As sBounds3D
        Get
            ' SetView reads the widths of this same value to centre the model.
            Return myBounds.Model
        End Get
        Set(ByVal Value As sBounds3D)
            myBounds.Model = Value
        End Set
    End Property
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' The base class handles its own objects first. Geometric objects are then tested from the
        ' highest index down and only the first hit is added to NewSelection, so overlapping
        ' objects yield one pick, the one latest in the list.
        MyBase.SelectAtPoint(inX, inY)

        Dim i As Integer

        For i = myObjects.Count - 1 To 0 Step -1
            If myObjects.Item(i).Alive And myObjects.Item(i).Visible _
                    And myObjects.Item(i).Selectable Then
                If myObjects.Item(i).SelectAtPoint(inX, inY) Then
                    NewSelection.Add(myObjects.Item(i))
                    Exit For
                End If
            End If
        Next i

    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        ' Unlike SelectAtPoint, every alive, visible, selectable object reporting a hit inside the
        ' rectangle is added to NewSelection.
        MyBase.SelectInRectangle(inX1, inY1, inX2, inY2)

        Dim i As Integer

        For i = myObjects.Count - 1 To 0 Step -1
            If myObjects.Item(i).Alive And myObjects.Item(i).Visible _
                    And myObjects.Item(i).Selectable Then
                If myObjects.Item(i).SelectInRectangle(inX1, inY1, inX2, inY2) Then
                    NewSelection.Add(myObjects.Item(i))

                End If
            End If
        Next i

    End Function
    Public Overrides Function SelectAll() As Boolean
        MyBase.SelectAll()

        Dim i As Integer

        For i = myObjects.Count - 1 To 0 Step -1
            If myObjects.Item(i).Alive And myObjects.Item(i).Visible _
                    And myObjects.Item(i).Selectable Then
                ' Select-all style methods skip NewSelection: they mark each qualifying object
                ' Selected and add it straight to SelectedObjects.
                myObjects.Item(i).Selected = True
                SelectedObjects.Add(myObjects.Item(i))
            End If
        Next i

    End Function
    Public Overrides Function SelectByClass(ByVal inClass As String) As Boolean
        MyBase.SelectByClass(inClass)

        Dim i As Integer

        For i = myObjects.Count - 1 To 0 Step -1
            ' The class name match is case-insensitive under Option Compare Text.
            If myObjects.Item(i).Alive And myObjects.Item(i).Visible _
                    And myObjects.Item(i).Selectable _
                    And myObjects.Item(i).ClassName = inClass Then

                myObjects.Item(i).Selected = True
                SelectedObjects.Add(myObjects.Item(i))
            End If
        Next i

    End Function
    Public Overrides Function SelectByDisplayTag(ByVal inTag As String) As Boolean
        MyBase.SelectByDisplayTag(inTag)
        Dim i As Integer

        For i = myObjects.Count - 1 To 0 Step -1
            ' The display tag match is case-insensitive under Option Compare Text.
            If myObjects.Item(i).Alive And myObjects.Item(i).Visible _
                    And myObjects.Item(i).Selectable _
                    And myObjects.Item(i).DisplayTag = inTag Then

                myObjects.Item(i).Selected = True
                SelectedObjects.Add(myObjects.Item(i))
            End If
        Next i

    End Function
    Public Overrides Function ClearSelection() As Boolean
        myCurrGridSys.ClearSelection()
        Dim i As Integer
        ' Clears the flag on every object, including dead or hidden ones, before the base class
        ' clears its own selection state.
        For i = 0 To myObjects.Count - 1
            myObjects.Item(i).Selected = False
        Next i

        MyBase.ClearSelection()

    End Function
    Public Overrides Sub MoveSelected(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double, ByVal IsAbsolute As Boolean)
        Dim i, n As Integer
        Dim myTempMatrix As sMatrix

        'Do it for all objects
        myTempMatrix = sMatrix.Identity()
        ' Selected geometric objects are moved, then run through an identity transform and a
        ' myProjMatrix projection, the same pair used after every change in this class. Base
        ' graphic objects only need Move. Alive is not checked here.
        n = myObjects.Count - 1
        For i = 0 To n
            If myObjects.Item(i).Selected Then
                myObjects.Item(i).Move(Dx, Dy, Dz)
                myObjects.Item(i).TransformByMatrix(myTempMatrix)
                myObjects.Item(i).ProjectByMatrix(myProjMatrix)
            End If
        Next i

        n = GrObjects.Count - 1
        For i = 0 To n
            If GrObjects.Item(i).Selected Then
                GrObjects.Item(i).Move(Dx, Dy, Dz)
            End If
        Next i

    End Sub
    Public Sub MoveSelectedRadial(ByVal Rz As Double, ByVal Dr As Double, ByVal Dz As Double)
        Dim i, n As Integer
        Dim tX, tY, tR As Double

        Dim myTempMatrix As sMatrix

        'Do it for all objects
        myTempMatrix = sMatrix.Identity()
        n = myObjects.Count - 1
        For i = 0 To n
            If myObjects.Item(i).Selected Then
                ' Rz turns each selected object about Z, Dr pushes it radially and Dz shifts it
                ' along Z.
                myObjects.Item(i).RotateZ(Rz)
                myObjects.Item(i).TransformByMatrix(myTempMatrix)
                ' Dr then moves it away from the Z axis, through the middle of its turned bounds.
                With myObjects.Item(i).ComputeBounds().Model : tX = .MidX() : tY = .MidY() : End With
                ' tR is the distance of the bounds midpoint from the Z axis, and scaling (tX, tY)
                ' to length Dr gives the radial step. For a midpoint at (3, 4), tR is 5 and a Dr
                ' of 10 moves the object by (6, 8, Dz). On the axis tR is 0, tX and tY stay 0, and
                ' only Dz is applied.
                tR = Math.Sqrt(tX ^ 2 + tY ^ 2)
                If tR > 0 Then tX = Dr * tX / tR : tY = Dr * tY / tR
                myObjects.Item(i).Move(tX, tY, Dz)
                myObjects.Item(i).TransformByMatrix(myTempMatrix)
                myObjects.Item(i).ProjectByMatrix(myProjMatrix)
            End If
        Next i

        n = GrObjects.Count - 1
        For i = 0 To n
            If GrObjects.Item(i).Selected Then
                GrObjects.Item(i).RotateZ(Rz)
                ' Base graphic objects take the midpoint from their projected bounds, so their
                ' radial direction is measured in projected coordinates.
                With GrObjects.Item(i).ProjectedBounds : tX = .MidX() : tY = .MidY() : End With
                tR = Math.Sqrt(tX ^ 2 + tY ^ 2)
                If tR > 0 Then tX = Dr * tX / tR : tY = Dr * tY / tR
                GrObjects.Item(i).Move(tX, tY, Dz)
            End If
        Next i


    End Sub

    '-----------------------------------------------
    'Drawing and Rendering related commands
    '-----------------------------------------------
    Public Overrides Function GenerateProjectedView(ByVal inViewSet As sViewSettings) As SelteVo.FunctionResponse
        'Reorient the model

        SetView(inViewSet)
        ' Applies myMatrix as SetView left it, after SetView's own Transform calls.
        Transform()
        SetViewProjection(inViewSet)

    End Function
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As SelteVo.cGraphicViewerGDI) As Boolean
        ' Painting order sets stacking: grid first, geometric objects over it, base class objects
        ' on top.
        myCurrGridSys.Draw2D(inPaper, inViewer)
        myObjects.Draw2D(inPaper, inViewer)
        MyBase.Draw2D(inPaper, inViewer)

    End Function
    Public Overridable Function RenderOnOGL(ByVal inViewer As SelteVo.cGraphicViewrOGL) As SelteVo.FunctionResponse
        myCurrGridSys.RenderOnOGL(inViewer)
        myObjects.RenderOnOGL(inViewer)
        ' Cleared after each render, so a request to apply display tags lasts for one OpenGL pass.
        cApp.ApplyDisplayTags = False
    End Function
    Public Overrides Sub OnMouseDown(ByRef inArgs As SelteVo.sMouseMovement, ByVal inDrawMode As SelteVo.GrViewerModes)
        Dim i As Integer
        ' Mouse down and up reach every object, alive or not; OnMouseMove filters by Alive and
        ' Moveable.
        For i = 0 To myObjects.Count - 1
            myObjects.Item(i).OnMouseDown(inArgs, inDrawMode)
        Next i
        For i = 0 To GrObjects.Count - 1
            GrObjects.Item(i).OnMouseDown(inArgs, inDrawMode)
        Next i

    End Sub
    Public Overrides Sub OnMouseMove(ByRef inArgs As SelteVo.sMouseMovement, ByVal inDrawMode As SelteVo.GrViewerModes)
        Dim i, n As Integer
        Dim myTempMatrix As sMatrix

        'Do it for all objects
        myTempMatrix = sMatrix.Identity()
        n = myObjects.Count - 1
        For i = 0 To n
            If myObjects.Item(i).Alive And myObjects.Item(i).Moveable Then
                myObjects.Item(i).OnMouseMove(inArgs, inDrawMode)
                ' Only objects whose Selected flag is set after their own OnMouseMove handling are
                ' re-transformed and reprojected.
                If myObjects.Item(i).Selected Then
                    myObjects.Item(i).TransformByMatrix(myTempMatrix)
                    myObjects.Item(i).ProjectByMatrix(myProjMatrix)
                End If
            End If
        Next i

        n = GrObjects.Count - 1
        For i = 0 To n
            If GrObjects.Item(i).Alive And GrObjects.Item(i).Moveable Then
                GrObjects.Item(i).OnMouseMove(inArgs, inDrawMode)
            End If
        Next i
    End Sub
    Public Overrides Sub OnMouseUp(ByRef inArgs As SelteVo.sMouseMovement, ByVal inDrawMode As SelteVo.GrViewerModes)
        Dim i As Integer
        For i = 0 To myObjects.Count - 1
            myObjects.Item(i).OnMouseUp(inArgs, inDrawMode)
        Next i
        For i = 0 To GrObjects.Count - 1
            GrObjects.Item(i).OnMouseUp(inArgs, inDrawMode)
        Next i

    End Sub
    Public Overrides Function SavetoXML(ByVal inFile As String) As SelteVo.FunctionResponse
        Dim f As New cXMLFile(inFile, OpenMode.Output)
        f.WriteHeaderLine()

        ' The whole model is written at indent level 0, right after the header.
        WriteToXML(f, 0)

        f.CloseFile()
    End Function
    Public Overrides Function LoadFromXML(ByVal inFile As String) As SelteVo.FunctionResponse
        Dim f As New cXMLFile(inFile, OpenMode.Input)

        ' Finally closes the file even when reading throws.
        Try
            ' Reading stops at the closing "/GeometricModel" line.
            ReadFromXML(f, "/" & XMLTag)
        Finally
            f.CloseFile()
        End Try
    End Function
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        Dim n = myObjects.Count
        Dim i As Integer

        'Write Node Start
        With inFile
            .WriteNodeStart(XMLTag, inTabs)

            'This current object metadata
            .WriteValueLine("Caption", Caption, inTabs + 1)

            'Now write each geometric object
            .WriteValueLine("ObjectCount", n.ToString, inTabs + 1)
            If myObjects.Count > 0 Then
                For i = 1 To n - 1
                    myObjects.Item(i).WriteToXML(inFile, inTabs + 1)
                Next i
            End If

            'Write Node End
            .WriteNodeEnd(XMLTag, inTabs)

        End With

        Return True

    End Function
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim myTag As String
        Dim n As Integer
        Dim myClassGroup As String
        Dim myClassName As String

        Dim myGObject As cGeometricObject

        ' Objects read are appended to myObjects without clearing it, so loading into a model that
        ' already holds objects keeps them.
        Do While Not inFile.EOF
            inFile.ReadNextLine()

            myTag = inFile.TagText
            Select Case myTag
                'Object Properties Here
                Case "Caption"
                    Caption = inFile.ValString
                Case "ObjectCount"
                    ' The count is stored, but the loop is driven by the end tag, not by this
                    ' number.
                    n = inFile.ValInteger
                Case "GeometricObject"
                    ' A GeometricObject block must give ClassGroup and then ClassName on its next
                    ' two lines. If either is missing, or no instance is returned, the remaining
                    ' lines of the block fall through to this Select Case, where unmatched tags
                    ' are ignored.
                    inFile.ReadNextLine()
                    If inFile.TagText = "ClassGroup" Then
                        myClassGroup = inFile.ValString
                        inFile.ReadNextLine()
                        If inFile.TagText = "ClassName" Then
                            myClassName = inFile.ValString
                            myGObject = cApp.CurrentApp.GetNewObjectInstance(myClassGroup, myClassName)
                            If myGObject IsNot Nothing Then
                                myGObject.ReadFromXML(inFile, "/GeometricObject")
                                myObjects.Add(myGObject)
                            End If
                        End If

                    End If
                ' inEndTag comes from the caller; the "/GeometricModel" form also ends the loop,
                ' so reading stops at the model's own closing tag either way.
                Case inEndTag, "/" & XMLTag
                    Exit Do


            End Select
        Loop

    End Function

    '----------------------------------------------------------
    'Properties
    '-----------
    Public Overrides Property Caption() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overrides Function SelectedBounds() As sBounds2D
        Dim i, j As Integer

        ' Starts from the base class selection bounds and widens them with the projected bounds of
        ' each selected geometric object, alive or not.
        Dim bnds As sBounds2D = MyBase.SelectedBounds

        'Walk Through ProjObjects and get Selected ones and adjust the bounds
        '--------------------------------------------------------------------

        'Initialize Bounds to Zero:
        j = 0

        For i = 0 To myObjects.Count - 1
            If myObjects.Item(i).Selected Then
                bnds.Update(myObjects.Item(i).ProjectedBounds)
            End If
        Next i


        Return bnds
    End Function
    Public Overrides Function GetUniqueDisplayTags() As String()
        ' Each object tag is appended with ReDim Preserve, one slot at a time, when no earlier
        ' entry matches. Option Compare Text makes tags differing only in letter case count once.
        ' Each check scans the array, so cost grows with tags times objects.
        Dim i, j, endI, endJ As Integer
        Dim myFound As Boolean
        'get the grid system display tags.
        Dim myTags() As String = MyBase.GetUniqueDisplayTags()

        'now add distinct tags for objects
        endI = myTags.GetUpperBound(0)
        endJ = myObjects.Count - 1
        For j = 0 To endJ
            myFound = False
            For i = 1 To endI
                If myObjects.Item(j).DisplayTag = myTags(i) Then
                    myFound = True
                    Exit For
                End If
            Next i
            If Not myFound Then
                endI += 1
                ReDim Preserve myTags(endI)
                myTags(endI) = myObjects.Item(j).DisplayTag
            End If
        Next j

        'return the unique display tags
        Return myTags
    End Function
End Class

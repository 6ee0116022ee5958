Option Compare Text

''' <summary>
''' Root of every object a graphic model holds (entities, views, models, detailed objects). It adds
''' to cBaseObject the drawing state (draw and text properties, visibility, selection, ghosting,
''' z-order), the transform record (global and local transforms and their history), the sizing
''' handles, the property grid and the overridable drawing, hit-test, transform and mouse members
''' that the derived classes replace. Transforms applied here only update the record; derived
''' classes move their own geometry and call MyBase.
''' </summary>
Public Class cGraphicObject
    Inherits cBaseObject

#Region " Members "
    Protected myDrawProps As sDrawProperties
    Protected myTextProps As sTextProperties
    Protected myTransGlobal As sTransforms2D
    Protected myTransLocal As sTransforms2D
    Protected myTransHistory As cTransformHistory
    ''' <summary>
    ''' Grid that shows this object's properties; its PropertyChanged events are handled by the
    ''' derived classes.
    ''' </summary>
    Protected WithEvents myPropGrid As CSINAControls.ZENLELIXGridEditor

    Private myProjBounds As sBounds2D
    Private mySelected As Boolean
    Private myGhost As Boolean
    Private myVisible As Boolean
    Private myMoveable As Boolean
    Private mySizeable As Boolean
    Private mySelectable As Boolean
    Private myShowCaption As Boolean
    Private myShowNodes As Boolean
    Private myZOrder As Integer
    Private myLevelID As String
    Private myDispTag As String
    Private mySizingHandles As cSizingHandles
    Private myImages As cGrEntImages
    Private myDescLabel As System.Windows.Forms.Control
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        ClassCode = "GraphicObject"
        ClassName = "GraphicObject"
        XMLTag = "GraphicObject"
        myDrawProps = New sDrawProperties(Color.Black, 1)
        myTextProps = New sTextProperties(Color.Black, "Arial", 8)
        Call SetTransformsGlobal(0, 0, 0, 1, 1)
        Call SetTransformsLocal(0, 0, 0, 1, 1)
        myTransHistory = New cTransformHistory
        myVisible = True
        myMoveable = True
        mySizeable = True
        mySelectable = True
        myLevelID = ""
        myDispTag = ""
    End Sub

    ''' <summary>
    ''' Gives the object a fresh unique ID from its current ClassCode; derived constructors call it
    ''' after they set their class names.
    ''' </summary>
    Public Sub Initialize()
        IDName = cApp.GenerateUniqueObjectID(Me)
    End Sub
#End Region

#Region " Properties "
    Public Overridable Property Selected() As Boolean
        Get
            Return mySelected
        End Get
        Set(ByVal Value As Boolean)
            mySelected = Value
            ' A deselected object lets go of any grabbed sizing handle.
            If Not Value AndAlso mySizingHandles IsNot Nothing Then mySizingHandles.DeselectAll()
        End Set
    End Property

    Public Overridable Property Ghost() As Boolean
        Get
            Return myGhost
        End Get
        Set(ByVal Value As Boolean)
            myGhost = Value
        End Set
    End Property

    Public Overridable Property Visible() As Boolean
        Get
            Return myVisible
        End Get
        Set(ByVal Value As Boolean)
            myVisible = Value
        End Set
    End Property

    Public Property Moveable() As Boolean
        Get
            Return myMoveable
        End Get
        Set(ByVal Value As Boolean)
            myMoveable = Value
        End Set
    End Property

    Public Property Sizeable() As Boolean
        Get
            Return mySizeable
        End Get
        Set(ByVal Value As Boolean)
            mySizeable = Value
        End Set
    End Property

    Public Property Selectable() As Boolean
        Get
            Return mySelectable
        End Get
        Set(ByVal Value As Boolean)
            mySelectable = Value
        End Set
    End Property

    Public Property ShowCaption() As Boolean
        Get
            Return myShowCaption
        End Get
        Set(ByVal Value As Boolean)
            myShowCaption = Value
        End Set
    End Property

    Public Property ShowNodes() As Boolean
        Get
            Return myShowNodes
        End Get
        Set(ByVal Value As Boolean)
            myShowNodes = Value
        End Set
    End Property

    ''' <summary>
    ''' Paint order inside a model that draws by z-order: higher values are drawn later, on top.
    ''' </summary>
    Public Property ZOrder() As Integer
        Get
            Return myZOrder
        End Get
        Set(ByVal Value As Integer)
            myZOrder = Value
        End Set
    End Property

    Public Property LevelID() As String
        Get
            Return myLevelID
        End Get
        Set(ByVal Value As String)
            myLevelID = Value
        End Set
    End Property

    ''' <summary>
    ''' Display layer name; models select and show objects by it.
    ''' </summary>
    Public Overridable Property DisplayTag() As String
        Get
            Return myDispTag
        End Get
        Set(ByVal Value As String)
            myDispTag = Value
        End Set
    End Property

    Public Property DrawProperties() As sDrawProperties
        Get
            Return myDrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            myDrawProps = Value
        End Set
    End Property

    Public Overridable Property TextProperties() As sTextProperties
        Get
            Return myTextProps
        End Get
        Set(ByVal Value As sTextProperties)
            myTextProps = Value
        End Set
    End Property

    ''' <summary>
    ''' Bounds of the object in projected (drawing) coordinates. The base keeps what was set last;
    ''' derived classes recompute it from their geometry.
    ''' </summary>
    Public Overridable Property ProjectedBounds() As sBounds2D
        Get
            Return myProjBounds
        End Get
        Set(ByVal Value As sBounds2D)
            myProjBounds = Value
        End Set
    End Property

    Public Property TransformsGlobal() As sTransforms2D
        Get
            Return myTransGlobal
        End Get
        Set(ByVal Value As sTransforms2D)
            myTransGlobal = Value
        End Set
    End Property

    Public Property TransformsLocal() As sTransforms2D
        Get
            Return myTransLocal
        End Get
        Set(ByVal Value As sTransforms2D)
            myTransLocal = Value
        End Set
    End Property

    ''' <summary>
    ''' Handles shown on a selected object for resizing; made on first use.
    ''' </summary>
    Public ReadOnly Property SizingHandles() As cSizingHandles
        Get
            If mySizingHandles Is Nothing Then mySizingHandles = New cSizingHandles
            Return mySizingHandles
        End Get
    End Property

    ''' <summary>
    ''' Images attached to the object; made on first use.
    ''' </summary>
    Public ReadOnly Property Images() As cGrEntImages
        Get
            If myImages Is Nothing Then myImages = New cGrEntImages
            Return myImages
        End Get
    End Property

    Public Overridable Property PropertyGrid() As CSINAControls.ZENLELIXGridEditor
        Get
            Return myPropGrid
        End Get
        Set(ByVal Value As CSINAControls.ZENLELIXGridEditor)
            myPropGrid = Value
        End Set
    End Property

    Public Overridable Property DescriptionLabel() As System.Windows.Forms.Control
        Get
            Return myDescLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            myDescLabel = Value
        End Set
    End Property
#End Region

#Region " Transforms "
    Public Sub SetTransformsGlobal(ByVal inDx As Double, ByVal inDy As Double, ByVal inRz As Double, _
                                   ByVal inSx As Double, ByVal inSy As Double)
        myTransGlobal.Dx = inDx
        myTransGlobal.Dy = inDy
        myTransGlobal.Rz = inRz
        myTransGlobal.Sx = inSx
        myTransGlobal.Sy = inSy
    End Sub

    Public Sub SetTransformsLocal(ByVal inDx As Double, ByVal inDy As Double, ByVal inRz As Double, _
                                  ByVal inSx As Double, ByVal inSy As Double)
        myTransLocal.Dx = inDx
        myTransLocal.Dy = inDy
        myTransLocal.Rz = inRz
        myTransLocal.Sx = inSx
        myTransLocal.Sy = inSy
    End Sub

    ''' <summary>
    ''' Moves the global origin of the object. Dz is recorded in the history only.
    ''' </summary>
    Public Overridable Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        myTransGlobal.Dx += Dx
        myTransGlobal.Dy += Dy
        myTransHistory.AddStep("Move", "Global", Dx, Dy, Dz)
    End Sub

    ''' <summary>
    ''' Scales about the global origin: the origin offset and the scale factors are multiplied.
    ''' </summary>
    Public Overridable Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        myTransGlobal.Dx *= Sx
        myTransGlobal.Dy *= Sy
        myTransGlobal.Sx *= Sx
        myTransGlobal.Sy *= Sy
        myTransHistory.AddStep("Scale", "Global", Sx, Sy, Sz)
    End Sub

    ''' <summary>
    ''' Rotates about the global origin by Angle degrees, turning the same way as sPoint2D.Rotate.
    ''' The global Rz is the angle the geometry is turned back by when it is drawn (see
    ''' cGrEntRebarShape), so it goes down by Angle.
    ''' </summary>
    Public Overridable Sub RotateZ(ByVal Angle As Double)
        Dim tPt As New sPoint2D(myTransGlobal.Dx, myTransGlobal.Dy)
        tPt.Rotate(Angle)
        myTransGlobal.Dx = tPt.X
        myTransGlobal.Dy = tPt.Y
        myTransGlobal.Rz -= Angle
        myTransHistory.AddStep("Rotate", "Global", 0, 0, Angle)
    End Sub

    ''' <summary>
    ''' Turns the object about its own reference point; the local Rz accumulates the angle and is
    ''' applied to the local geometry (see cGrEntRectangle.GenerateMesh).
    ''' </summary>
    Public Overridable Sub RotateZLocal(ByVal Angle As Double)
        myTransLocal.Rz += Angle
        myTransHistory.AddStep("Rotate", "Local", 0, 0, Angle)
    End Sub

    Public Overridable Sub MirrorXLocal()
        myTransLocal.Rz = -myTransLocal.Rz
        myTransLocal.Sy = -myTransLocal.Sy
        myTransHistory.AddStep("Mirror", "LocalX", 0, 0, 0)
    End Sub

    Public Overridable Sub MirrorYLocal()
        myTransLocal.Rz = -myTransLocal.Rz
        myTransLocal.Sx = -myTransLocal.Sx
        myTransHistory.AddStep("Mirror", "LocalY", 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Mirrors about the global X axis: the origin goes to the other side of it.
    ''' </summary>
    Public Overridable Sub MirrorXGlobal()
        myTransGlobal.Dy = -myTransGlobal.Dy
        myTransGlobal.Rz = -myTransGlobal.Rz
        myTransGlobal.Sy = -myTransGlobal.Sy
        myTransHistory.AddStep("Mirror", "GlobalX", 0, 0, 0)
    End Sub

    Public Overridable Sub MirrorYGlobal()
        myTransGlobal.Dx = -myTransGlobal.Dx
        myTransGlobal.Rz = -myTransGlobal.Rz
        myTransGlobal.Sx = -myTransGlobal.Sx
        myTransHistory.AddStep("Mirror", "GlobalY", 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Reflects the origin about inLine.
    ''' </summary>
    Public Overridable Sub MirrorAboutLine(ByVal inLine As sLine2D)
        Dim tDx As Double = inLine.Pt2.X - inLine.Pt1.X
        Dim tDy As Double = inLine.Pt2.Y - inLine.Pt1.Y
        Dim tL2 As Double = tDx * tDx + tDy * tDy
        If tL2 > 0 Then
            Dim tT As Double = ((myTransGlobal.Dx - inLine.Pt1.X) * tDx + (myTransGlobal.Dy - inLine.Pt1.Y) * tDy) / tL2
            Dim tFx As Double = inLine.Pt1.X + tT * tDx
            Dim tFy As Double = inLine.Pt1.Y + tT * tDy
            myTransGlobal.Dx = 2 * tFx - myTransGlobal.Dx
            myTransGlobal.Dy = 2 * tFy - myTransGlobal.Dy
            myTransGlobal.Rz = 2 * inLine.AngleDeg - myTransGlobal.Rz
        End If
        myTransHistory.AddStep("Mirror", "Line", inLine.Pt1.X, inLine.Pt1.Y, inLine.AngleDeg)
    End Sub

    ''' <summary>
    ''' Fits the object's projected bounds into inRect: it is moved to the rectangle corner and
    ''' scaled to its size, by the smaller factor in both directions when LockAspect is set.
    ''' </summary>
    Public Overridable Sub FitInRectangle(ByVal inRect As sRectangle2D, Optional ByVal LockAspect As Boolean = True)
        Dim tB As sBounds2D = Me.ProjectedBounds
        Dim tW As Double = tB.MaxX - tB.MinX
        Dim tH As Double = tB.MaxY - tB.MinY
        Dim tSx As Double = 1
        Dim tSy As Double = 1
        If tW > 0 Then tSx = inRect.Width / tW
        If tH > 0 Then tSy = inRect.Height / tH
        If LockAspect Then
            tSx = Math.Min(tSx, tSy)
            tSy = tSx
        End If
        Call Me.Move(-tB.MinX, -tB.MinY, 0)
        Call Me.Scale(tSx, tSy, 1)
        Call Me.Move(inRect.X1, inRect.Y1, 0)
    End Sub

    Public Overridable Sub ScaleToFitRectangle(ByVal inRect As sRectangle2D, Optional ByVal KeepAspectRatio As Boolean = True)
        Call Me.FitInRectangle(inRect, KeepAspectRatio)
    End Sub

    ''' <summary>
    ''' Sizes the object so its bounds span the rectangle whose diagonal is the reference line.
    ''' </summary>
    Public Overridable Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        Dim tRect As New sRectangle2D(Math.Min(inX1, inX2), Math.Min(inY1, inY2), Math.Abs(inX2 - inX1), Math.Abs(inY2 - inY1))
        Call Me.FitInRectangle(tRect, LockAspect)
    End Sub

    ''' <summary>
    ''' Moves sizing handle inIndex by a delta.
    ''' </summary>
    Public Overridable Sub MoveHandle(ByVal inIndex As Integer, ByVal Dx As Double, ByVal Dy As Double)
        If inIndex >= 0 And inIndex < Me.SizingHandles.Count Then
            Dim tPt As sPoint2D = Me.SizingHandles(inIndex).GetPoint
            Call Me.MoveHandleTo(inIndex, tPt.X + Dx, tPt.Y + Dy)
        End If
    End Sub

    Public Overridable Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)
        If inIndex >= 0 And inIndex < Me.SizingHandles.Count Then
            Me.SizingHandles(inIndex).SetPosition(X, Y)
        End If
    End Sub
#End Region

#Region " Drawing and selection "
    ''' <summary>
    ''' The base object has no geometry of its own and draws nothing.
    ''' </summary>
    Public Overridable Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Hit test against the projected bounds, widened by the mouse pick tolerance.
    ''' </summary>
    Public Overridable Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        Dim tB As sBounds2D = Me.ProjectedBounds
        Dim tTol As Double = cApp.Tol.MousePickModel
        If inX >= tB.MinX - tTol And inX <= tB.MaxX + tTol And inY >= tB.MinY - tTol And inY <= tB.MaxY + tTol Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Selected when the projected bounds lie wholly inside the rectangle (in either corner order).
    ''' </summary>
    Public Overridable Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        Dim tB As sBounds2D = Me.ProjectedBounds
        If tB.MinX >= Math.Min(inX1, inX2) And tB.MaxX <= Math.Max(inX1, inX2) And _
           tB.MinY >= Math.Min(inY1, inY2) And tB.MaxY <= Math.Max(inY1, inY2) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Corners and centre of the projected bounds.
    ''' </summary>
    Public Overridable Function GetSnapPoints() As sPoints2D
        Dim tB As sBounds2D = Me.ProjectedBounds
        Dim tPts As New sPoints2D(0)
        tPts.Add(New sPoint2D(tB.MinX, tB.MinY))
        tPts.Add(New sPoint2D(tB.MaxX, tB.MinY))
        tPts.Add(New sPoint2D(tB.MaxX, tB.MaxY))
        tPts.Add(New sPoint2D(tB.MinX, tB.MaxY))
        tPts.Add(New sPoint2D((tB.MinX + tB.MaxX) / 2, (tB.MinY + tB.MaxY) / 2))
        Return tPts
    End Function

    ''' <summary>
    ''' Edges of the projected bounds.
    ''' </summary>
    Public Overridable Function GetSnapLines() As sLines2D
        Dim tB As sBounds2D = Me.ProjectedBounds
        Dim tLns As New sLines2D(0)
        tLns.Add(New sLine2D(tB.MinX, tB.MinY, tB.MaxX, tB.MinY))
        tLns.Add(New sLine2D(tB.MaxX, tB.MinY, tB.MaxX, tB.MaxY))
        tLns.Add(New sLine2D(tB.MaxX, tB.MaxY, tB.MinX, tB.MaxY))
        tLns.Add(New sLine2D(tB.MinX, tB.MaxY, tB.MinX, tB.MinY))
        Return tLns
    End Function

    ''' <summary>
    ''' The base object writes nothing to a drawing file.
    ''' </summary>
    Public Overridable Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
        Return FunctionResponse.OK
    End Function
#End Region

#Region " Mouse "
    Public Overridable Sub OnMouseDown(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub

    ''' <summary>
    ''' A selected, moveable object follows the mouse.
    ''' </summary>
    Public Overridable Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If Me.Selected And Me.Moveable Then
            Call Me.Move(inArgs.DeltaX, inArgs.DeltaY, 0)
        End If
    End Sub

    Public Overridable Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub

    Public Overridable Sub OnMouseHover(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub

    Public Overridable Sub OnDoubleClick(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub
#End Region

#Region " Property grid "
    ''' <summary>
    ''' Fills the property grid with the identity rows.
    ''' </summary>
    Public Overridable Function UpdateEditorGrid() As FunctionResponse
        Dim tRow As Integer
        If Me.PropertyGrid Is Nothing Then Return FunctionResponse.NotOK
        Call InitializePropGrid(Me.PropertyGrid)
        tRow = 0
        Call AddRowToPropGrid(Me.PropertyGrid, tRow, "Object Code", Me.ClassCode, False, False, 0, True)
        Call AddRowToPropGrid(Me.PropertyGrid, tRow, "ID Name", Me.IDName, False, False, 0, True)
        Call AddRowToPropGrid(Me.PropertyGrid, tRow, "Label", Me.Caption, True, False, 0, True)
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Edits reach the object through PropertyChanged as they are made, so there is nothing left
    ''' to read back here.
    ''' </summary>
    Public Overridable Function UpdateFromEditorGrid() As FunctionResponse
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Applies one edited property-grid row to the object: the label, the display layer, or the
    ''' bounds (start X/Y move the object, width/height scale it about its start corner).
    ''' </summary>
    Public Overridable Sub PropertyChanged(ByVal inPropName As String, ByVal inOldValue As Object, ByVal inNewValue As Object)
        Dim tOld As Double = Val(CStr(inOldValue))
        Dim tNew As Double = Val(CStr(inNewValue))
        Dim tB As sBounds2D
        Select Case inPropName
            Case "Label", "Caption"
                Me.Caption = CStr(inNewValue)
            Case "Display Layer"
                Me.DisplayTag = CStr(inNewValue)
            Case "Start-X"
                Call Me.Move(tNew - tOld, 0, 0)
            Case "Start-Y"
                Call Me.Move(0, tNew - tOld, 0)
            Case "Width"
                If tOld <> 0 And tNew > 0 Then
                    tB = Me.ProjectedBounds
                    Call Me.Move(-tB.MinX, -tB.MinY, 0)
                    Call Me.Scale(tNew / tOld, 1, 1)
                    Call Me.Move(tB.MinX, tB.MinY, 0)
                End If
            Case "Height"
                If tOld <> 0 And tNew > 0 Then
                    tB = Me.ProjectedBounds
                    Call Me.Move(-tB.MinX, -tB.MinY, 0)
                    Call Me.Scale(1, tNew / tOld, 1)
                    Call Me.Move(tB.MinX, tB.MinY, 0)
                End If
        End Select
    End Sub
#End Region

#Region " Copy "
    ''' <summary>
    ''' A new object of the same class, filled by writing this one to XML and reading it back.
    ''' </summary>
    Public Overrides Function Clone() As cBaseObject
        Dim tObj As cBaseObject
        Try
            tObj = CType(Activator.CreateInstance(Me.GetType), cBaseObject)
        Catch ex As Exception
            Return Nothing
        End Try
        Call cApp.CloneObject(Me, tObj)
        Return tObj
    End Function
#End Region

End Class

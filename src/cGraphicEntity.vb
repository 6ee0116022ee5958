' Base class for drawable entities whose geometry is held in four 2D collections: points, lines,
' polygons and polylines. Move, scale, rotate, mirror and offset are passed on to these
' collections, in most cases after the base object has applied them. X0/Y0 tracks a reference
' location that serves as the pivot for local rotation. Drawing picks one set of draw properties
' from the ghost and selection state, pushes it into every collection, and then draws each
' collection. Hit tests, bounds and snap points walk the same four collections. A guard flag stops
' the property-grid change handler from acting while the grid is being rebuilt.
Option Compare Text

Public Class cGraphicEntity
    Inherits cGraphicObject

    ''' <summary>
    ''' The geometry collections are indexed from 1, as every loop over them here shows.
    ''' </summary>
    Protected myPoints As sPoints2D
    Protected myLines As sLines2D
    Protected myPgs As sPolygons2D
    Protected myPLs As sPolyLines2D
    ''' <summary>
    ''' Reference location: Move and mouse drags shift it, RotateZ turns it about the origin,
    ''' reading ProjectedBounds resets it to the bounds centre, and RotateZLocal pivots about it.
    ''' </summary>
    Protected myX0 As Double
    Protected myY0 As Double
    ''' <summary>
    ''' Used in place of the normal draw properties when the entity is selected, not sizeable, and
    ''' has at most one sizing handle.
    ''' </summary>
    Protected mySelDrawProps As sDrawProperties
    ''' <summary>
    ''' Stored and exposed through ScaleFactor; none of the transforms in this class read it.
    ''' </summary>
    Protected myScaleFact As Double
    Protected myEditable As Boolean

    Private myRefPoint3D As sOriginPoint
    ''' <summary>
    ''' True only while UpdateEditorGrid is filling the grid.
    ''' </summary>
    Private myInternalCall As Boolean

    ''' <summary>
    ''' Starts with empty geometry, scale factor 1, and selection shown in blue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call InitializeMesh()
        myScaleFact = 1
        mySelDrawProps = New sDrawProperties(Color.Blue, 2)
    End Sub

    Public Property RefPoint3D() As sOriginPoint
        Get
            Return Me.myRefPoint3D
        End Get
        Set(ByVal Value As sOriginPoint)
            Me.myRefPoint3D = Value
        End Set
    End Property

#Region " Properties "

    Public Property SelectedDrawProps() As sDrawProperties
        Get
            Return Me.mySelDrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            Me.mySelDrawProps = Value
        End Set
    End Property

    Public Overridable Property ScaleFactor() As Double
        Get
            Return Me.myScaleFact
        End Get
        Set(ByVal value As Double)
            Me.myScaleFact = value
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return Me.myEditable
        End Get
        Set(ByVal Value As Boolean)
            Me.myEditable = Value
        End Set
    End Property

    Public Property X0() As Double
        Get
            Return Me.myX0
        End Get
        Set(ByVal Value As Double)
            Me.myX0 = Value
        End Set
    End Property

    Public Property Y0() As Double
        Get
            Return Me.myY0
        End Get
        Set(ByVal Value As Double)
            Me.myY0 = Value
        End Set
    End Property

#End Region

#Region " Procedures & Functions "

    'Return the arrow start sArrowHead, 
    'esp for line entities.
    Public Overridable Function GetArrowStart() As sArrowHead


    End Function

    'Return the arrow end sArrowHead, 
    'esp for line entities.
    Public Overridable Function GetArrowEnd() As sArrowHead


    End Function

    'Set the start arrowead.
    Public Overridable Sub SetArrowStart(ByVal inVal As sArrowHead)
    End Sub

    'Set the end arrowead.
    Public Overridable Sub SetArrowEnd(ByVal inVal As sArrowHead)
    End Sub

    'Reverse the direction of the object
    'All arrow entities should override this.
    Public Overridable Sub ReverseDirection()
    End Sub

    ''' <summary>
    ''' Empties the four geometry collections, ready for GenerateMesh to rebuild them.
    ''' </summary>
    Public Sub InitializeMesh()
        myPoints = New sPoints2D(0)
        myLines = New sLines2D(0)
        myPgs = New sPolygons2D(0)
        myPLs = New sPolyLines2D(0)
    End Sub

    Public Sub AddToPoints(ByVal inPts As sPoints2D)
        Me.myPoints.Add(inPts)
    End Sub

    Public Sub AddToPoints(ByVal inPt As sPoint2D)
        Me.myPoints.Add(inPt)
    End Sub

    Public Sub AddToLines(ByVal inLins As sLines2D)
        Me.myLines.Add(inLins)
    End Sub

    Public Sub AddToLines(ByVal inLin As sLine2D)
        Me.myLines.Add(inLin)
    End Sub

    Public Sub AddToPolygons(ByVal inPgs As sPolygons2D)
        Me.myPgs.Add(inPgs)
    End Sub

    Public Sub AddToPolygons(ByVal inPg As sPolygon2D)
        Me.myPgs.Add(inPg)
    End Sub

    Public Sub AddToPolylines(ByVal inPls As sPolyLines2D)
        Me.myPLs.Add(inPls)
    End Sub

    Public Sub AddToPolylines(ByVal inPL As sPolyLine2D)
        Me.myPLs.Add(inPL)
    End Sub

    'offsets by inOffset.
    Public Overridable Sub Offset(ByVal inOffset As Double)
        Dim i As Integer

        For i = 1 To Me.myPgs.Count

        Next

        For i = 1 To Me.myPLs.Count

        Next

        For i = 1 To Me.myLines.Count
            ' Each line is replaced by its offset copy; the side and sign of the offset follow
            ' GetOffsetLine. Polygons and polylines are not changed here.
            Me.myLines.Lines(i) = Me.myLines.Lines(i).GetOffsetLine(inOffset)
        Next

    End Sub

    Public Overridable Sub Offset(ByVal inOffset As Double, ByVal inPt As sPoint2D)
        Dim i As Integer

        For i = 1 To Me.myPgs.Count

        Next

        For i = 1 To Me.myPLs.Count

        Next

        For i = 1 To Me.myLines.Count
            ' Performs the same per-line replacement as the single-argument overload.
            Me.myLines.Lines(i) = Me.myLines.Lines(i).GetOffsetLine(inOffset)
        Next
    End Sub

    'This function applies the global angle 
    'transformations to the object
    'geometries.
    Public Overridable Sub ApplyGlobalTransforms()
        Dim myTrans As sTransforms2D
        Dim myCosRz As Double
        Dim mySinRz As Double

        ' Rotation about the global origin by Rz degrees comes before the translation by Dx, Dy,
        ' so the translation is applied along the global axes and is not itself rotated.
        myTrans = Me.TransformsGlobal
        ' The angle is converted from degrees once, and the same cosine and sine are shared by all
        ' four collections.
        myCosRz = System.Math.Cos(cApp.DegToRadDouble(myTrans.Rz))
        mySinRz = System.Math.Sin(cApp.DegToRadDouble(myTrans.Rz))

        Call Me.myPoints.Rotate(myCosRz, mySinRz)
        Call Me.myPgs.Rotate(myCosRz, mySinRz)
        Call Me.myPLs.Rotate(myCosRz, mySinRz)
        Call Me.myLines.Rotate(myCosRz, mySinRz)

        Call Me.myPoints.Move(myTrans.Dx, myTrans.Dy)
        Call Me.myPgs.Move(myTrans.Dx, myTrans.Dy)
        Call Me.myPLs.Move(myTrans.Dx, myTrans.Dy)
        Call Me.myLines.Move(myTrans.Dx, myTrans.Dy)

    End Sub

    'Returns the polygons in the object.
    Public Overridable Function GetPolygons() As sPolygons2D
        Dim i As Integer

        'specify the Parent ID of the region
        'to be the ID of this objects
        For i = 1 To Me.myPgs.Count
            ' Every polygon is stamped on each call, so the IDs stay current even after the
            ' entity's IDName changes.
            Me.myPgs.Polygons(i).ParentID = Me.IDName
        Next

        Return Me.myPgs

    End Function

    Public Overridable Function GetPolylines() As sPolyLines2D
        Return Me.myPLs
    End Function

    Public Overridable Function GetLines() As sLines2D
        Return Me.myLines
    End Function

    Public Overridable Function GetPoints() As sPoints2D
        Return Me.myPoints
    End Function

    Public Overrides Function UpdateEditorGrid() As FunctionResponse
        Dim myRow As Integer
        Dim myCount As Integer

        ' Set before rebuilding and cleared afterwards, so change events raised while the rows are
        ' being added are ignored by PropertyChanged.
        Me.myInternalCall = True

        With Me.PropertyGrid
            'Initialize the Grid
            Call InitializePropGrid(Me.PropertyGrid)

            'Object Type
            myRow = 0
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Object Type", "Graphic Entity", False, False, 0, True)
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Object Code", Me.ClassCode, False, False, 0, True)

            'Object ID
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "ID Name", Me.IDName, False, False, 0, True)
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "", "", False, False, 0, True)

            'Object Data
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Label", Me.Caption, True, False, 0, True)

            ' The layer row is left out when the display tag is empty.
            If (Me.DisplayTag <> "") Then
                Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Display Layer", Me.DisplayTag, True, False, 0, True)
            End If

            'Show the location and size/bounds.
            Dim myBounds3 As sBounds2D = Me.ProjectedBounds
            ' Adds the heading row above the four bound values that follow.
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Bounds" & myCount, "", False, True, 0, False)
            ' Start is the minimum corner. All four values are formatted as lengths.
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Start-X", FormatProp(myBounds3.MinX, DataTypes.Length, False, False), True, False, 0, True)
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Start-Y", FormatProp(myBounds3.MinY, DataTypes.Length, False, False), True, False, 0, True)
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Width", FormatProp(myBounds3.Width(), DataTypes.Length, False, False), True, False, 0, True)
            Call AddRowToPropGrid(Me.PropertyGrid, myRow, "Height", FormatProp(myBounds3.Height(), DataTypes.Length, False, False), True, False, 0, True)
        End With

        Me.myInternalCall = False

    End Function

    Public Overrides Sub RotateZ(ByVal Angle As Double)
        Dim myCosT As Double
        Dim mySinT As Double
        Dim i As Integer
        Dim myPt As sPoint2D

        ' The base object rotates first, then the geometry rotates about the global origin, not
        ' about X0/Y0 (compare RotateZLocal).
        MyBase.RotateZ(Angle)
        myCosT = System.Math.Cos(cApp.DegToRadDouble(Angle))
        mySinT = System.Math.Sin(cApp.DegToRadDouble(Angle))

        Call Me.myPgs.Rotate(myCosT, mySinT)
        Call Me.myPLs.Rotate(myCosT, mySinT)
        Call Me.myLines.Rotate(myCosT, mySinT)
        Call Me.myPoints.Rotate(myCosT, mySinT)

        ' Each sizing handle turns about its own reference rather than being carried around the
        ' origin with the geometry.
        For i = 0 To (Me.SizingHandles.Count - 1)
            Call Me.SizingHandles(i).RotateZLocal(Angle)
        Next

        ' X0/Y0 is rotated by the same angle, passed unchanged to sPoint2D.Rotate, so that it
        ' stays with the rotated geometry.
        myPt = New sPoint2D(myX0, myY0)
        myPt.Rotate(Angle)
        myX0 = myPt.X
        myY0 = myPt.Y

    End Sub

    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        ' The geometry is scaled about the global origin. X0/Y0 is not scaled and only realigns
        ' the next time ProjectedBounds is read.
        MyBase.Scale(Sx, Sy, Sz)

        Call Me.myPgs.Scale(Sx, Sy)
        Call Me.myPLs.Scale(Sx, Sy)
        Call Me.myLines.Scale(Sx, Sy)
        Call Me.myPoints.Scale(Sx, Sy)

    End Sub

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        ' The base object, the reference point and all four collections receive the same delta,
        ' which keeps them consistent.
        MyBase.Move(Dx, Dy, Dz)

        Me.myX0 += Dx
        Me.myY0 += Dy

        Call Me.myPgs.Move(Dx, Dy)
        Call Me.myPLs.Move(Dx, Dy)
        Call Me.myLines.Move(Dx, Dy)
        Call Me.myPoints.Move(Dx, Dy)

    End Sub

    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        Dim myCosT As Double
        Dim mySinT As Double
        Dim i As Integer

        MyBase.RotateZLocal(Angle)

        ' Shifts so that X0/Y0 is at the origin, rotates, then shifts back, which rotates about
        ' X0/Y0. For example, with X0, Y0 = (2,3), a point at (3,3) moves to (1,0), is rotated,
        ' and is then moved back by (2,3).
        Call Me.myPgs.Move(-myX0, -myY0)
        Call Me.myPLs.Move(-myX0, -myY0)
        Call Me.myLines.Move(-myX0, -myY0)
        Call Me.myPoints.Move(-myX0, -myY0)

        myCosT = System.Math.Cos(cApp.DegToRadDouble(Angle))
        mySinT = System.Math.Sin(cApp.DegToRadDouble(Angle))

        Call Me.myPgs.Rotate(myCosT, mySinT)
        Call Me.myPLs.Rotate(myCosT, mySinT)
        Call Me.myLines.Rotate(myCosT, mySinT)
        Call Me.myPoints.Rotate(myCosT, mySinT)

        Call Me.myPgs.Move(myX0, myY0)
        Call Me.myPLs.Move(myX0, myY0)
        Call Me.myLines.Move(myX0, myY0)
        Call Me.myPoints.Move(myX0, myY0)


        ' Each handle is turned in place by the same angle.
        For i = 0 To (Me.SizingHandles.Count - 1)
            Call Me.SizingHandles(i).RotateZLocal(Angle)
        Next

    End Sub

    Public Overrides Sub MirrorXLocal()

        Call MyBase.MirrorXLocal()

        ' After the base object mirrors its own state, each collection is flipped about the
        ' entity's local X axis.
        Call Me.myPgs.FlipAboutAxis(FlipAxisTypes.LocalX, False)
        Call Me.myPLs.FlipAboutAxis(FlipAxisTypes.LocalX, False)
        Call Me.myLines.FlipAboutAxis(FlipAxisTypes.LocalX, False)
        Call Me.myPoints.FlipAboutAxis(FlipAxisTypes.LocalX, False)

    End Sub

    Public Overrides Sub MirrorYLocal()

        Call MyBase.MirrorYLocal()

        ' Same as MirrorXLocal, but about the local Y axis.
        Call Me.myPgs.FlipAboutAxis(FlipAxisTypes.LocalY, False)
        Call Me.myPLs.FlipAboutAxis(FlipAxisTypes.LocalY, False)
        Call Me.myLines.FlipAboutAxis(FlipAxisTypes.LocalY, False)
        Call Me.myPoints.FlipAboutAxis(FlipAxisTypes.LocalY, False)

    End Sub

    Public Overrides Sub MirrorXGlobal()

        Call MyBase.MirrorXGlobal()

        ' These flips are about the global axes rather than the local ones.
        Call Me.myPgs.FlipAboutAxis(FlipAxisTypes.GlobalX, False)
        Call Me.myPLs.FlipAboutAxis(FlipAxisTypes.GlobalX, False)
        Call Me.myLines.FlipAboutAxis(FlipAxisTypes.GlobalX, False)
        Call Me.myPoints.FlipAboutAxis(FlipAxisTypes.GlobalX, False)

    End Sub

    Public Overrides Sub MirrorYGlobal()

        Call MyBase.MirrorYGlobal()

        Call Me.myPgs.FlipAboutAxis(FlipAxisTypes.GlobalY, False)
        Call Me.myPLs.FlipAboutAxis(FlipAxisTypes.GlobalY, False)
        Call Me.myLines.FlipAboutAxis(FlipAxisTypes.GlobalY, False)
        Call Me.myPoints.FlipAboutAxis(FlipAxisTypes.GlobalY, False)

    End Sub

    Public Overrides Sub MirrorAboutLine(ByVal inLine As sLine2D)

        Call MyBase.MirrorAboutLine(inLine)

        ' Each collection is flipped across inLine. The second argument here is True, where the
        ' axis flips pass False.
        Call Me.myPgs.FlipAboutLine(inLine, True)
        Call Me.myPLs.FlipAboutLine(inLine, True)
        Call Me.myLines.FlipAboutLine(inLine, True)
        Call Me.myPoints.FlipAboutLine(inLine, True)

    End Sub

    ''' <summary>
    ''' Tests polygons, then polylines, then lines, then points, and stops at the first hit, marking
    ''' the entity selected. A miss returns False and leaves Selected as it was.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        'Define local variables to be used during the call
        Dim myLine As sLine2D

        'Polygons
        For i As Integer = 1 To Me.myPgs.Count
            'Check if the region has filled polygon.
            If Me.myPgs(i).DrawProps.Filled Then
                'Call the regular select at point
                If Me.myPgs(i).SelectAtPoint(inX, inY) Then
                    Me.Selected = True : Return True
                End If
            Else
                'check if an edge is clicked
                For j As Integer = 1 To Me.myPgs(i).Points.Count - 1
                    ' An unfilled polygon responds only on its edges, each joining two consecutive
                    ' vertices. For example, with 4 points the edges 1-2, 2-3 and 3-4 are tested.
                    myLine = New sLine2D(Me.myPgs(i).Points(j), Me.myPgs(i).Points(j + 1))
                    If myLine.SelectAtPoint(inX, inY) Then
                        Me.Selected = True : Return True
                    End If
                Next
            End If
        Next

        'Polylines
        For i As Integer = 1 To Me.myPLs.Count
            'Call the regular select at point
            If Me.myPLs(i).SelectAtPoint(inX, inY) Then
                Me.Selected = True : Return True
            End If
        Next

        'Lines
        For i As Integer = 1 To Me.myLines.Count
            Dim OtherLine As sLine2D
            OtherLine = Me.myLines(i)
            If OtherLine.SelectAtPoint(inX, inY) Then
                Me.Selected = True : Return True
            End If
        Next

        'Points
        For i As Integer = 1 To Me.myPoints.Count
            If Me.myPoints(i).SelectAtPoint(inX, inY) Then
                Me.Selected = True : Return True
            End If
        Next

        'Return the failure
        Return False

    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        ' New bounds are grown by every piece of geometry. The entity is picked only if it lies
        ' wholly inside the rectangle, edges inclusive; for example, X bounds 2 to 5 fit inside 0
        ' to 5.
        Dim myBounds As New sBounds2D(0)
        Call Me.UpdateBounds(myBounds, True)

        If ((myBounds.MinX >= inX1 And myBounds.MaxX <= inX2) AndAlso (myBounds.MinY >= inY1 And myBounds.MaxY <= inY2)) Then
            Me.Selected = True : Return True
        Else
            Return False
        End If


    End Function

    Public Overrides Sub OnMouseDown(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
    End Sub

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)

        ' A drag moves only the geometry and X0/Y0. Unlike Move, it does not call the base
        ' object's Move.
        If (Me.Selected) Then
            Call Me.myPgs.Move(inArgs.DeltaX, inArgs.DeltaY)
            Call Me.myPLs.Move(inArgs.DeltaX, inArgs.DeltaY)
            Call Me.myLines.Move(inArgs.DeltaX, inArgs.DeltaY)
            Call Me.myPoints.Move(inArgs.DeltaX, inArgs.DeltaY)
            Me.myX0 += inArgs.DeltaX
            Me.myY0 += inArgs.DeltaY
        End If

    End Sub

    Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)

    End Sub

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim GhostedProperties As sDrawProperties

        ' Ghost styling overrides everything, including selection. A selected entity that is
        ' sizeable or has more than one sizing handle keeps its normal draw properties. Any other
        ' selected entity switches to the selection properties.
        If Me.Ghost Then
            GhostedProperties = New sDrawProperties(Color.LightGray, 1, Color.LightGray, True, False)
            Call Me.myPgs.SetDrawProps(GhostedProperties)
            Call Me.myLines.SetDrawProps(GhostedProperties)
            Call Me.myPLs.SetDrawProps(GhostedProperties)
            Call Me.myPoints.SetDrawProps(GhostedProperties)
        Else
            If (Me.Selected) Then
                If (Me.Sizeable Or Me.SizingHandles.Count > 1) Then
                    Call Me.myPgs.SetDrawProps(Me.DrawProperties)
                    Call Me.myLines.SetDrawProps(Me.DrawProperties)
                    Call Me.myPLs.SetDrawProps(Me.DrawProperties)
                    Call Me.myPoints.SetDrawProps(Me.DrawProperties)
                Else
                    ' Only the fill flag is copied, so a filled shape stays filled while its
                    ' colour and width come from the selection properties.
                    Me.mySelDrawProps.Filled = Me.myDrawProps.Filled
                    Call Me.myPgs.SetDrawProps(Me.SelectedDrawProps)
                    Call Me.myLines.SetDrawProps(Me.SelectedDrawProps)
                    Call Me.myPLs.SetDrawProps(Me.SelectedDrawProps)
                    Call Me.myPoints.SetDrawProps(Me.SelectedDrawProps)
                End If
            Else
                Call Me.myPgs.SetDrawProps(Me.DrawProperties)
                Call Me.myLines.SetDrawProps(Me.DrawProperties)
                Call Me.myPLs.SetDrawProps(Me.DrawProperties)
                Call Me.myPoints.SetDrawProps(Me.DrawProperties)
            End If
        End If

        ' Lines are drawn first, then polygons, polylines and points, so points paint over
        ' everything else.
        Call Me.myLines.Draw2D(inPaper, inViewer)
        Call Me.myPgs.Draw2D(inPaper, inViewer)
        Call Me.myPLs.Draw2D(inPaper, inViewer)
        Call Me.myPoints.Draw2D(inPaper, inViewer)

    End Function

    Public Overrides Property ProjectedBounds() As sBounds2D
        Get
            ' Recomputes the bounds, stores them in the base, and centres X0/Y0 on them. For
            ' example, bounds 0 to 10 by 0 to 4 give X0 = 5 and Y0 = 2, so reading this property
            ' changes state.
            Dim myBounds As New sBounds2D(0)
            Call Me.UpdateBounds(myBounds, True)
            MyBase.ProjectedBounds = myBounds
            Me.myX0 = (myBounds.MinX + myBounds.MaxX) / 2
            Me.myY0 = (myBounds.MinY + myBounds.MaxY) / 2
            Return myBounds
        End Get
        Set(ByVal Value As sBounds2D)
            MyBase.ProjectedBounds = Value
        End Set
    End Property

    ''' <summary>
    ''' Calls each piece's own UpdateBounds on the same inBound in turn, so the caller supplies the
    ''' starting bounds and receives the combined result.
    ''' </summary>
    Public Overridable Sub UpdateBounds(ByRef inBound As sBounds2D, Optional ByVal ReCompute As Boolean = True)

        For i As Integer = 1 To Me.myPgs.Count
            Call Me.myPgs.Polygons(i).UpdateBounds(inBound)
        Next

        For i As Integer = 1 To Me.myPLs.Count
            Call Me.myPLs.PLines(i).UpdateBounds(inBound)
        Next

        For i As Integer = 1 To Me.myLines.Count
            Call Me.myLines.Lines(i).UpdateBounds(inBound)
        Next

        For i As Integer = 1 To Me.myPoints.Count
            Call Me.myPoints.Points(i).UpdateBounds(inBound)
        Next

    End Sub

    'Returns the snap points of the object.
    Public Overrides Function GetSnapPoints() As sPoints2D
        'Define local variables to be used during the call
        Dim myPts As New sPoints2D

        ' Collects every vertex of every polygon and polyline, both ends of each line, and each
        ' standalone point.
        For i As Integer = 1 To Me.myPgs.Count
            Call myPts.Add(Me.myPgs.Polygons(i).Points)
        Next

        For i As Integer = 1 To Me.myPLs.Count
            Call myPts.Add(Me.myPLs.PLines(i).Points)
        Next

        For i As Integer = 1 To Me.myLines.Count
            Call myPts.Add(Me.myLines.Lines(i).Pt1)
            Call myPts.Add(Me.myLines.Lines(i).Pt2)
        Next

        For i As Integer = 1 To Me.myPoints.Count
            Call myPts.Add(Me.myPoints(i))
        Next

        'Pass them back
        Return myPts

    End Function

    'Returns the snap lines of the object.
    Public Overrides Function GetSnapLines() As sLines2D
        Dim myLns As sLines2D

        For i As Integer = 1 To Me.myPgs.Count
            ' Polygons and polylines contribute their edges through GetLines, while standalone
            ' lines are added as they are.
            Call myLns.Add(Me.myPgs.Polygons(i).GetLines)
        Next

        For i As Integer = 1 To Me.myPLs.Count
            Call myLns.Add(Me.myPLs.PLines(i).GetLines)
        Next

        For i As Integer = 1 To Me.myLines.Count
            Call myLns.Add(myLines.Lines(i))
        Next

        'Pass them back
        Return myLns

    End Function

#End Region


    Private Sub PropertyGrid_PropertyChanged(ByVal sender As Object, ByVal e As CSINAControls.PropEventArgs) Handles myPropGrid.PropertyChanged
        ' Ignores events raised while UpdateEditorGrid is filling the grid. Any other edit goes to
        ' the base PropertyChanged with its name, old value and new value.
        If (Me.myInternalCall = True) Then Exit Sub
        Call MyBase.PropertyChanged(e.PropName, e.OldValue, e.NewValue)
    End Sub

End Class

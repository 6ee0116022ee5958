' Holds one 3D point in three coordinate spaces (model, projected and device pixels), plus a
' growable collection of such points that applies each point operation to every element. Geometry
' edits act on Model. ProjectByMatrix then fills Proj from Model and copies Proj X and Y into
' Device, while CopyModelToProj copies Model into Proj and leaves Device alone. Hit checks,
' clipping and bounds read whichever space the caller names, so device-based work depends on a
' prior projection. The collection keeps its array 1-based with slot 0 left out, and clipping,
' purging and duplicate removal rebuild the array from the points that pass, in their original
' order. Option Compare Text makes string comparisons here, such as XML tags and sort keys, ignore
' case.
Option Compare Text

Imports System.Drawing
Imports System.Math




Partial Public Structure sGMPoint

    Public IDName As String                    'Identifier of this object
    ''' <summary>
    ''' Moves, scales, rotations, matrix transforms, XML reads and unit conversion all edit this;
    ''' the matrix methods set its W to 1 when it is 0.
    ''' </summary>
    Public Model As sPoint3D                   'This is the real coordinates of the point in Meters
    ''' <summary>
    ''' Only ProjectByMatrix and CopyModelToProj write this, so it keeps old values after Model
    ''' changes until one of them runs again.
    ''' </summary>
    Public Proj As sPoint3D                     'This is the projected coordinates of the point.
    ''' <summary>
    ''' Only ProjectByMatrix sets this, from Proj X and Y narrowed to Single; device hit checks and
    ''' clipping read it.
    ''' </summary>
    Public Device As PointF                     'The actual pixel coordinates
    Public Assignments As sObjectAsignments
    Public DrawProps As sDrawProperties
    ''' <summary>
    ''' Scale multiplies this by the X factor only.
    ''' </summary>
    Public Dia As Double                        'Just used for a bubble


    ''' <summary>
    ''' Purge, RemoveDuplicates and the collection's Draw2D keep or draw only points with this True;
    ''' the X, Y, Z constructor sets it, while the array constructor and default structures leave it
    ''' False.
    ''' </summary>
    Public Alive As Boolean
    Public Selected As Boolean
    Public DispTag As String
    Public Tag As String

#Region " Constructors "

    ''' <summary>
    ''' Index 0 of inVars is skipped and X, Y, Z come from indices 1, 2, 3, so an array with upper
    ''' bound 1 sets only X; Alive stays False.
    ''' </summary>
    Public Sub New(ByVal inVars() As Double) 'This contructor assumes that array variables are in order of X, Y then Z.

        Dim UB As Double
        UB = inVars.GetUpperBound(0)

        If UB > 0 Then Me.Model.X = inVars(1)
        If UB > 1 Then Me.Model.Y = inVars(2)
        If UB > 2 Then Me.Model.Z = inVars(3)


    End Sub

    ''' <summary>
    ''' A live point at (inX, inY, inZ) in model coordinates.
    ''' </summary>
    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double, Optional ByVal inDispTag As String = "")
        Me.Model = New sPoint3D(inX, inY, inZ)
        Me.DispTag = inDispTag
        Me.Alive = True
    End Sub

    ''' <summary>
    ''' Returns the structure by value, so the caller gets its own copy of the value-type fields;
    ''' any reference-type field would still be shared.
    ''' </summary>
    Public Function Duplicate() As sGMPoint
        Return Me
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' X, Y and Z read and write Model only, never Proj or Device.
    ''' </summary>
    Public Property X() As Double
        Get
            Return Me.Model.X
        End Get
        Set(ByVal value As Double)
            Me.Model.X = value
        End Set
    End Property
    Public Property Y() As Double
        Get
            Return Me.Model.Y
        End Get
        Set(ByVal value As Double)
            Me.Model.Y = value
        End Set
    End Property
    Public Property Z() As Double
        Get
            Return Me.Model.Z
        End Get
        Set(ByVal value As Double)
            Me.Model.Z = value
        End Set
    End Property

#End Region

#Region " Casting Functions "

    ''' <summary>
    ''' Copies Model X, Y and Z only; W, Proj and Device are not carried over.
    ''' </summary>
    Public Function ToVector3() As sVector3
        Dim outPt As sVector3

        outPt.X = Me.Model.X
        outPt.Y = Me.Model.Y
        outPt.Z = Me.Model.Z

        Return outPt

    End Function

    Public Function ToVector2() As Vector2
        Dim outPt As Vector2

        outPt.X = Me.Model.X
        outPt.Y = Me.Model.Y

        Return outPt

    End Function

    Public Function ToPoint2D() As sPoint2D
        Dim outPt As New sPoint2D(X, Y)

        Return outPt

    End Function

#End Region

#Region " Point Operators  "

    Public Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Me.Model.X += inDX
        Me.Model.Y += inDy
        Me.Model.Z += inDz

    End Sub
    ''' <summary>
    ''' Each axis is multiplied about the origin, not about the point itself; Dia follows the X
    ''' factor only, so factors (2,1,1) double the bubble while (1,2,1) leave it.
    ''' </summary>
    Public Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Me.Model.X *= inDX
        Me.Model.Y *= inDy
        Me.Model.Z *= inDz

        Me.Dia *= inDX

    End Sub

    ''' <summary>
    ''' Expects a cosine/sine pair: with CX = cos θ and CY = sin θ the point turns clockwise by θ
    ''' about the origin, e.g., CX=0, CY=1 sends (1,0) to (0,-1). X and Y are saved first because
    ''' the new Y still needs the unrotated X.
    ''' </summary>
    Public Sub RotateAboutZ(ByVal CX As Double, ByVal CY As Double)
        Dim tX As Double
        Dim tY As Double

        tX = Me.Model.X
        tY = Me.Model.Y

        Me.Model.X = tX * CX + tY * CY
        Me.Model.Y = -tX * CY + tY * CX

    End Sub
    ''' <summary>
    ''' Same pattern in the Z-X plane: Z' = Z·Cz − X·CX and X' = Z·CX + X·Cz, so Cz=0, CX=1 sends
    ''' (1,0,0) to (0,0,-1).
    ''' </summary>
    Public Sub RotateAboutY(ByVal Cz As Double, ByVal CX As Double)

        Dim inX As Double
        Dim LocZ As Double

        inX = Me.Model.X
        LocZ = Me.Model.Z

        Me.Model.Z = LocZ * Cz - inX * CX
        Me.Model.X = LocZ * CX + inX * Cz
    End Sub
    ''' <summary>
    ''' Y' = Y·Cy − Z·Cz and Z' = Y·Cz + Z·Cy, so Cy=0, Cz=1 sends (0,1,0) to (0,0,1); for the same
    ''' sine this turns the opposite way to RotateAboutZ.
    ''' </summary>
    Public Sub RotateAboutX(ByVal Cy As Double, ByVal Cz As Double)
        Dim inY As Double
        Dim LocZ As Double

        LocZ = Me.Model.Z
        inY = Me.Model.Y

        Me.Model.Y = inY * Cy - LocZ * Cz
        Me.Model.Z = inY * Cz + LocZ * Cy

    End Sub


    ''' <summary>
    ''' Device is left unchanged here, so device-based checks still see the last projected values.
    ''' </summary>
    Public Sub CopyModelToProj()
        Me.Proj = Me.Model
    End Sub

#End Region

#Region " Matrix Operations "

    ''' <summary>
    ''' X' = X·M11 + Y·M12 + Z·M13 + W·M41, and Y and Z likewise use rows 2 and 3 with M42 and M43;
    ''' e.g., an identity 3x3 with M41=5 moves (1,2,3) to (6,2,3). A W of 0 becomes 1 so the
    ''' translation applies, and it stays 1. Temporaries make all three outputs use the original
    ''' coordinates.
    ''' </summary>
    Public Sub TransformByMatrix(ByVal inMat As sMatrix)

        If Me.Model.W = 0.0 Then Me.Model.W = 1.0

        Dim tX As Double
        Dim tY As Double
        Dim tZ As Double

        tX = Me.Model.X * inMat.M11 + Me.Model.Y * inMat.M12 + Me.Model.Z * inMat.M13 + Me.Model.W * inMat.M41
        tY = Me.Model.X * inMat.M21 + Me.Model.Y * inMat.M22 + Me.Model.Z * inMat.M23 + Me.Model.W * inMat.M42
        tZ = Me.Model.X * inMat.M31 + Me.Model.Y * inMat.M32 + Me.Model.Z * inMat.M33 + Me.Model.W * inMat.M43

        Me.Model.X = tX
        Me.Model.Y = tY
        Me.Model.Z = tZ


    End Sub
    ''' <summary>
    ''' M43 picks the mode: when it is non-zero each projected coordinate gains the Model X, Y or W
    ''' divided by M43, times Model Z. Example: identity 3x3, M43=2, Model (4,0,2) with W 1 gives
    ''' Proj (8,0,3). When M43 is 0 only the 3x3 part applies. M41 and M42 are read in neither
    ''' branch.
    ''' </summary>
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim WPT As Double           'Use this for normalizing the projection.

        WPT = inMat.M43

        If WPT <> 0.0 Then
            ' W becomes 1 only in this branch, and the change stays on the point.
            If Me.Model.W = 0.0 Then Me.Model.W = 1.0

            'This is the standard Projection Coordinates: 
            'Requires that X,y and Z are in range -1 to +1
            Me.Proj.X = Me.Model.X * inMat.M11 + Me.Model.Y * inMat.M12 + Me.Model.Z * inMat.M13 + (Me.Model.X / WPT) * Me.Model.Z
            Me.Proj.Y = Me.Model.X * inMat.M21 + Me.Model.Y * inMat.M22 + Me.Model.Z * inMat.M23 + (Me.Model.Y / WPT) * Me.Model.Z
            Me.Proj.Z = (Me.Model.X * inMat.M31 + Me.Model.Y * inMat.M32 + Me.Model.Z * inMat.M33 + (Me.Model.W / WPT) * Me.Model.Z)


        Else
            'This one just uses the x and y coordinates.
            Me.Proj.X = Me.Model.X * inMat.M11 + Me.Model.Y * inMat.M12 + Me.Model.Z * inMat.M13
            Me.Proj.Y = Me.Model.X * inMat.M21 + Me.Model.Y * inMat.M22 + Me.Model.Z * inMat.M23
            Me.Proj.Z = (Me.Model.X * inMat.M31 + Me.Model.Y * inMat.M32 + Me.Model.Z * inMat.M33)
        End If

        ' Narrowed from Double to Single by the PointF fields.
        Me.Device.X = Me.Proj.X
        Me.Device.Y = Me.Proj.Y


    End Function

#End Region

#Region " Point Positioning/ Hit Check Logic"

    ''' <summary>
    ''' The corners become an origin plus width and height, e.g., (10,20) and (30,50) give a 20 by
    ''' 30 rectangle; sRectangle2D does the inside test. Device is the default space, so it needs
    ''' ProjectByMatrix to have run.
    ''' </summary>
    Public Function CheckWithinRectangle2D(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As Boolean
        Dim inRect As New sRectangle2D(inX1, inY1, inX2 - inX1, inY2 - inY1)

        Select Case CoordType
            Case CoordinateTypes.Device
                Return inRect.CheckPointInside(Me.Device)
            Case CoordinateTypes.Projected
                Return inRect.CheckPointInside(Me.Proj)
            Case Else
                Return inRect.CheckPointInside(Me.Model)

        End Select


    End Function

    ''' <summary>
    ''' Same space choice as the corner overload: any CoordType other than Device or Projected uses
    ''' Model.
    ''' </summary>
    Public Function CheckWithinRectangle2D(ByVal inRect As sRectangle2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As Boolean

        Select Case CoordType
            Case CoordinateTypes.Device
                Return inRect.CheckPointInside(Me.Device)
            Case CoordinateTypes.Projected
                Return inRect.CheckPointInside(Me.Proj)
            Case Else
                Return inRect.CheckPointInside(Me.Model)

        End Select


    End Function

    ''' <summary>
    ''' Inclusive 3D test on Model coordinates; when the distance exceeds inTol the function falls
    ''' through and returns the default False.
    ''' </summary>
    Public Function CheckOnPoint(ByVal inPt As sGMPoint, ByVal inTol As Double) As Boolean


        If DistanceFromPoint(inPt) <= inTol Then Return True


    End Function

    Public Function CheckOnLine(ByRef Line1 As sGMLine, ByVal inTol As Double) As Boolean
        Return CheckPointOnLine(Line1, Me, inTol)
    End Function

    ''' <summary>
    ''' Ignores Z: the segment ends and this point are flattened to Single PointF values in the
    ''' model XY plane before measuring; the test is inclusive, otherwise the default False is
    ''' returned.
    ''' </summary>
    Public Function CheckOnLineXY(ByRef Line1 As sGMLine, ByVal inTol As Double) As Boolean
        Dim inPt1, inPt2, inPt As PointF
        Dim Dist As Double

        inPt1 = New PointF(Line1.Pt1.Model.X, Line1.Pt1.Model.Y)
        inPt2 = New PointF(Line1.Pt2.Model.X, Line1.Pt2.Model.Y)

        inPt = New PointF(Me.Model.X, Me.Model.Y)

        Dist = PointDistFromLineSegment2D(inPt, inPt1, inPt2)

        If Dist <= inTol Then Return True


    End Function

    Public Function CheckOnAreaVertices(ByVal inArea As sGMArea, ByRef inTol As Double) As Boolean

    End Function

    Public Function CheckOnAreaBoundary(ByVal inArea As sGMArea, ByRef inTol As Double) As Boolean

    End Function

    Public Function CheckInsideAreaXY(ByVal inArea As sGMArea) As Boolean

    End Function

    Public Function CheckInsideArea(ByVal inArea As sGMArea) As Boolean

    End Function

    Public Function CheckInsidePrism(ByVal inPrism As sGMPrism) As Boolean

    End Function

    Public Function CheckOnPlane(ByVal inPlane As sPlane, ByRef inTol As Double) As Boolean

    End Function


    ''' <summary>
    ''' Euclidean distance in Model space, e.g., (0,0,0) to (3,4,0) gives 5; Proj and Device are
    ''' ignored.
    ''' </summary>
    Public Function DistanceFromPoint(ByVal inPt As sGMPoint) As Double

        Dim dist As Double

        dist = Sqrt((Me.Model.X - inPt.Model.X) ^ 2 + (Me.Model.Y - inPt.Model.Y) ^ 2 + (Me.Model.Z - inPt.Model.Z) ^ 2)

        Return dist
    End Function

    Public Function DistanceFromRay(ByVal inLine As sGMLine) As Double

    End Function

    Public Function DistanceFromRayXY(ByVal inLine As sGMLine) As Double

    End Function

    Public Function DistanceFromLine(ByVal inLine As sGMLine) As Double

    End Function

    Public Function DistanceFromLineXY(ByVal inLine As sGMLine) As Double

    End Function


    Public Function DistanceFromPlane(ByVal inPlane As sPlane) As Double

    End Function

#End Region

#Region " Bounding Box and Outline Members "
    ''' <summary>
    ''' Only widens the bounds, so the caller must seed them with mins above and maxes below any
    ''' expected value; zeros, for example, would always keep the origin inside. Device has no Z, so
    ''' that choice returns with no change.
    ''' </summary>
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)

        Dim pt As sPoint3D

        Select Case CoordType
            Case CoordinateTypes.Model
                pt = Me.Model
            Case CoordinateTypes.Projected
                pt = Me.Proj
            Case Else
                Exit Sub

        End Select

        inBound.MinX = Min(inBound.MinX, pt.X)
        inBound.MinY = Min(inBound.MinY, pt.Y)
        inBound.MinZ = Min(inBound.MinZ, pt.Z)

        inBound.MaxX = Max(inBound.MaxX, pt.X)
        inBound.MaxY = Max(inBound.MaxY, pt.Y)
        inBound.MaxZ = Max(inBound.MaxZ, pt.Z)



    End Sub


    ''' <summary>
    ''' Projected values are narrowed to Single before comparing; any other CoordType leaves the
    ''' bounds unchanged. The default here is Device, while the collection's overload passes Model.
    ''' </summary>
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device)

        Select Case CoordType
            Case CoordinateTypes.Projected
                'Uses the projected coordinates
                inBound.MinX = Min(inBound.MinX, CSng(Me.Proj.X))
                inBound.MinY = Min(inBound.MinY, CSng(Me.Proj.Y))
                inBound.MaxX = Max(inBound.MaxX, CSng(Me.Proj.X))
                inBound.MaxY = Max(inBound.MaxY, CSng(Me.Proj.Y))
            Case CoordinateTypes.Device
                'Uses the device coordinates
                inBound.MinX = Min(inBound.MinX, Me.Device.X)
                inBound.MinY = Min(inBound.MinY, Me.Device.Y)
                inBound.MaxX = Max(inBound.MaxX, Me.Device.X)
                inBound.MaxY = Max(inBound.MaxY, Me.Device.Y)
            Case CoordinateTypes.Model
                'Uses the model coordinates
                inBound.MinX = Min(inBound.MinX, Me.Model.X)
                inBound.MinY = Min(inBound.MinY, Me.Model.Y)
                inBound.MaxX = Max(inBound.MaxX, Me.Model.X)
                inBound.MaxY = Max(inBound.MaxY, Me.Model.Y)
        End Select



    End Sub

#End Region

#Region " Object Specific Methods "

    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean


    End Function


#End Region

#Region " File Handling Routines "

    ''' <summary>
    ''' Reads lines until EOF, the given end tag or &lt;/PointObject&gt;, setting Model X, Y or Z
    ''' from &lt;X&gt;, &lt;Y&gt; and &lt;Z&gt; lines and passing over any other tag. It updates
    ''' this point and also returns a copy of it.
    ''' </summary>
    Public Function ReadFromXML(ByVal inFile As cXMLFile, Optional ByVal EndTag As String = "</Point>") As sGMPoint

        Do Until inFile.EOF

            inFile.ReadNextLine()

            Select Case inFile.Tag
                Case Is = ""
                Case Is = "<X>"
                    Me.Model.X = inFile.ValDouble
                Case Is = "<Y>"
                    Me.Model.Y = inFile.ValDouble
                Case Is = "<Z>"
                    Me.Model.Z = inFile.ValDouble
                Case Is = "</PointObject>"
                    Exit Do
                Case Is = EndTag
                    Exit Do
            End Select

        Loop

        Return Me

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        ' All three Model coordinates go on one GMPoint line as attributes, formatted with
        ' Double.ToString.
        inFile.WriteAttributeLine("GMPoint", inTabs, "X", Me.Model.X.ToString, "Y", Model.Y.ToString, "Z", Model.Z.ToString)



    End Function

#End Region

#Region " Unit Conversion "

    ''' <summary>
    ''' Only Model is converted, through the application's unit converter; Proj and Device keep
    ''' old-unit values until the point is projected again.
    ''' </summary>
    Public Function ConvertUnits(ByVal inOldUnit As String, ByVal inNewUnit As String, Optional ByVal inApproxFactors As Boolean = False) As FunctionResponse
        Me.Model.X = cApp.WorkUnits.ConvertLength(inOldUnit, inNewUnit, Me.Model.X, inApproxFactors)
        Me.Model.Y = cApp.WorkUnits.ConvertLength(inOldUnit, inNewUnit, Me.Model.Y, inApproxFactors)
        Me.Model.Z = cApp.WorkUnits.ConvertLength(inOldUnit, inNewUnit, Me.Model.Z, inApproxFactors)
    End Function

#End Region

End Structure


''' <summary>
''' Kept 1-based: the loops start at index 1 and never read slot 0, so the array's upper bound
''' equals the number of points.
''' </summary>
Public Structure sGMPoints

    Public IDName As String
    Public Points() As sGMPoint
    Public Tag As String

    ''' <summary>
    ''' Allocates slots 0..nPoints, so Count is nPoints at once; those points are default structures
    ''' with Alive False, which Purge would drop and Draw2D skips.
    ''' </summary>
    Public Sub New(ByVal nPoints As Integer)

        ReDim Me.Points(nPoints)

    End Sub

#Region " Indexers "

    ''' <summary>
    ''' The upper bound is the point count because slot 0 is left out; a Nothing array returns the
    ''' default 0, so For 1 To Count loops do nothing.
    ''' </summary>
    Public Function Count() As Integer

        If Me.Points IsNot Nothing Then Return Me.Points.GetUpperBound(0)

    End Function

    ''' <summary>
    ''' Indexes the array directly, with 1 as the first point. The getter returns a copy of the
    ''' structure, so changes to the returned value do not reach the stored point; write back
    ''' through the setter or Points(i).
    ''' </summary>
    Default Public Property Item(ByVal inID As Integer) As sGMPoint
        Get
            Return Me.Points(inID)
        End Get
        Set(ByVal value As sGMPoint)
            Me.Points(inID) = value
        End Set
    End Property

#End Region

#Region " Object Operators  "

    ''' <summary>
    ''' Cloning an array of structures copies the point values, so the duplicate's points can be
    ''' edited without touching this collection.
    ''' </summary>
    Public Function Duplicate() As sGMPoints
        Dim outPts As sGMPoints

        outPts = Me
        If Me.Points IsNot Nothing Then outPts.Points = Me.Points.Clone

        Return outPts
    End Function

    ''' <summary>
    ''' The returned point is a separate copy of the one stored.
    ''' </summary>
    Public Function AddNew(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double, Optional ByVal inDispTag As String = "") As sGMPoint
        Dim NewPt As New sGMPoint(inX, inY, inZ, inDispTag)
        Add(NewPt)
        Return NewPt
    End Function

    ''' <summary>
    ''' Grows the array by one on each call; on a Nothing array Count is 0, so ReDim Preserve
    ''' creates slots 0 and 1.
    ''' </summary>
    Public Sub Add(ByVal inPt As sGMPoint)
        Dim CurPts As Integer = Me.Count() + 1

        ReDim Preserve Points(CurPts)
        Me.Points(CurPts) = inPt

    End Sub

    ''' <summary>
    ''' Appends inPts(1..n) after the current points; with an empty or Nothing source nAdd is 0 and
    ''' the array keeps its size.
    ''' </summary>
    Public Sub Add(ByVal inPts As sGMPoints)
        Dim i As Integer
        Dim nAdd As Integer
        Dim nCurPts As Integer

        nAdd = inPts.Count()

        nCurPts = Me.Count()

        ReDim Preserve Me.Points(nCurPts + nAdd)

        For i = 1 To nAdd
            Me.Points(nCurPts + i) = inPts(i)
        Next i


    End Sub

    ''' <summary>
    ''' Takes a plain array in the same 1-based layout, so inPts(0) is never copied; an array with
    ''' upper bound 3 adds three points. A Nothing Points array is allocated fresh at the source's
    ''' size.
    ''' </summary>
    Public Sub AddPoints(ByVal inPts() As sGMPoint)
        Dim i, nCurPts As Integer
        Dim nAdd As Integer

        nAdd = inPts.GetUpperBound(0)

        If Me.Points Is Nothing Then
            ReDim Me.Points(nAdd)
            nCurPts = 0
        Else
            nCurPts = Count()
            ReDim Preserve Me.Points(nCurPts + nAdd)
        End If

        For i = 1 To nAdd
            Me.Points(nCurPts + i) = inPts(i)
        Next i


    End Sub

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)

        Dim i As Integer

        ' Points(i) is the array element itself, so Move changes the stored point, unlike a call
        ' made through Item.
        For i = 1 To Count()
            Me.Points(i).Move(inDx, inDy, inDz)
        Next i

    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).Scale(inDx, inDy, inDz)
        Next i

    End Sub


    ''' <summary>
    ''' Every point gets the same pair, so the whole set turns about the origin, not about its own
    ''' centre.
    ''' </summary>
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).RotateAboutZ(inCx, inCy)
        Next i

    End Sub

#End Region

#Region " Matrix Operations "

    Public Sub TransformByMatrix(ByVal inMat As sMatrix)

        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).TransformByMatrix(inMat)
        Next i


    End Sub


    Public Sub CopyModelToProj()

        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).CopyModelToProj()
        Next i

    End Sub


#End Region

#Region " Bounding Box Members "

    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)

        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).UpdateBounds3D(inBound, CoordType)
        Next i


    End Sub


    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)

        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).UpdateBounds2D(inBound, CoordType)
        Next i

    End Sub

#End Region

#Region " Clipping "

    ''' <summary>
    ''' Keeps, in original order, only points whose Device coordinates pass the corner test, then
    ''' replaces Points with them; the ByRef corners are not changed. If no point passes, only slot
    ''' 0 remains.
    ''' </summary>
    Public Sub ClipInRectangle2D(ByRef inX1 As Double, ByRef inY1 As Double, ByRef inX2 As Double, ByRef inY2 As Double)

        Dim i As Integer
        Dim UB As Integer = Me.Count
        Dim nClipPts As Integer
        Dim outPts(UB) As sGMPoint

        For i = 1 To UB
            If Me.Points(i).CheckWithinRectangle2D(inX1, inY1, inX2, inY2, CoordinateTypes.Device) Then
                nClipPts += 1
                outPts(nClipPts) = Me.Points(i).Duplicate
            End If
        Next i

        ' Shrinks the scratch array, sized for every point, down to the kept count.
        ReDim Preserve outPts(nClipPts)
        Me.Points = outPts

    End Sub

#End Region

#Region " Sorting "

    ''' <summary>
    ''' Bubble sort in place on Model X, Y or Z, returning a clone of the sorted array. c records
    ''' the last swap, so the next pass stops just before it, and c = 0 ends the loop. Example,
    ''' ascending X 3,1,2: pass one gives 1,3,2 then 1,2,3 with c=2; pass two checks only the first
    ''' pair, swaps nothing, and stops.
    ''' </summary>
    Public Function SortByCordinate(Optional ByRef inSortBy As String = "X", Optional ByRef Descending As Boolean = False) As sGMPoint()

        Dim i As Integer
        Dim c As Integer
        Dim uLimit As Integer
        Dim temp As Integer
        Dim curPt As sGMPoint
        Dim outSort() As sGMPoint
        Dim v1, v2 As Double

        uLimit = Me.Count


        temp = 1
        c = uLimit
        Do
            uLimit = c - 1
            c = 0
            For i = temp To uLimit
                curPt = Me.Points(i).Duplicate
                Select Case inSortBy

                    Case "X"
                        v1 = curPt.Model.X
                        v2 = Me.Points(i + 1).Model.X
                    Case "Y"
                        v1 = curPt.Model.Y
                        v2 = Me.Points(i + 1).Model.Y
                    Case "Z"
                        v1 = curPt.Model.Z
                        v2 = Me.Points(i + 1).Model.Z

                End Select
                ' Xor flips the test for Descending, which also makes equal neighbours swap in
                ' descending order.
                If (v1 > v2) Xor Descending Then
                    Me.Points(i) = Me.Points(i + 1).Duplicate
                    Me.Points(i + 1) = curPt.Duplicate
                    c = i
                End If
            Next i
        Loop While c

        ' With a Nothing Points array, Nothing is returned.
        If Me.Points IsNot Nothing Then outSort = Me.Points.Clone
        Return outSort

    End Function

#End Region

#Region " Remove "

    ''' <summary>
    ''' Keeps the first point of each cluster: all points are revived, then each surviving point
    ''' marks later points within inTol (3D Model distance) dead, and Purge removes them. A point
    ''' already marked dead removes nothing, so with A near B and B near C but A far from C, B goes
    ''' and C stays.
    ''' </summary>
    Public Sub RemoveDuplicates(ByVal inTol As Double)

        Dim i, j As Integer
        Dim cnt As Integer

        cnt = Me.Count

        For i = 1 To cnt
            Me.Points(i).Alive = True
        Next i

        For i = 1 To cnt
            If Me.Points(i).Alive Then
                For j = i + 1 To cnt
                    If Me.Points(j).Alive Then
                        If Me.Points(i).CheckOnPoint(Me.Points(j), inTol) Then Me.Points(j).Alive = False

                    End If
                Next j

            End If

        Next i

        Me.Purge()

    End Sub

    ''' <summary>
    ''' Copies the Alive points, in order, into a new 1-based array; dead points, default ones
    ''' included, are dropped.
    ''' </summary>
    Public Sub Purge()
        Dim i As Integer
        Dim cnt As Integer = Me.Count
        Dim nKeep As Integer
        Dim outPts(cnt) As sGMPoint

        For i = 1 To cnt
            If Me.Points(i).Alive Then
                nKeep += 1
                outPts(nKeep) = Me.Points(i).Duplicate
            End If
        Next i

        ReDim Preserve outPts(nKeep)

        Me.Points = outPts

    End Sub

#End Region

#Region " Hit Check Logic (Positioning) "

#End Region

#Region " Projection Methods "

    ''' <summary>
    ''' Fills Proj and Device for every point, which device-based clipping, hit checks and bounds
    ''' rely on.
    ''' </summary>
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean

        Dim i As Integer

        For i = 1 To Count()
            Me.Points(i).ProjectByMatrix(inMat)

        Next i

    End Function

#End Region

#Region " Object Specific Methods "

    ''' <summary>
    ''' Each point must be both Alive and visible before the point's own Draw2D is called.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inPen As System.Drawing.Pen, _
                           ByVal inBrush As System.Drawing.Brush, ByVal inViewer As cGraphicViewerGDI, _
                           Optional ByVal SetDrawProps As Boolean = True) As Boolean

        Dim i As Integer

        For i = 1 To Me.Count
            If Me.Points(i).Alive And Me.Points(i).DrawProps.Visible Then
                Points(i).Draw2D(inPaper, inViewer)
            End If
        Next i

    End Function

#End Region

End Structure

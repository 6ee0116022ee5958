''' <summary>
''' Models a circle by its center P0 and radius Rad, and turns it into point lists for drawing. It
''' can give a full ring of evenly spaced points, which can be closed and, for a few point counts,
''' rotated. It can also give an open arc between two angles given in degrees. Both point generators
''' only read P0 and Rad, so they can be called in any order and never change the circle. The
''' constructor sets the Alive flag, which IsAlive reads and writes; because the type is a
''' structure, setting IsAlive on a copy leaves the original unchanged.
''' </summary>
Public Structure sCircle2D
    Implements iGraphicEntity2D

    Dim P0 As sPoint2D          'Center point of circle
    Dim Rad As Double           'Radius of circle
    Dim DrawProps As sDrawProperties   'drawing properties
    ''' <summary>
    ''' Only the three-argument constructor sets this True; a circle made with New sCircle2D() or
    ''' left uninitialized starts with it False.
    ''' </summary>
    Dim Alive As Boolean        'Has this entity been deleted

    ''' <summary>
    ''' A live circle of radius inRad about (inX, inY).
    ''' </summary>
    Public Sub New(ByVal inRad As Double, ByVal inX As Double, ByVal inY As Double)
        Rad = inRad
        P0 = New sPoint2D(inX, inY)
        ' DrawProps is not set here and keeps its default value.
        Alive = True
    End Sub

    '***************************************
    'Points
    '***************************************
    Public Function GetPoints(Optional ByVal inNPoints As Integer = 16, Optional ByVal inCloseLast As Boolean = True, Optional ByVal isCCW As Boolean = True) As sPoints2D

        'Get the points representing this entity based on the number requested
        '///////////////////////////////////////////////////////////////////
        Dim angleIncr As Double             'increment of the angle
        Dim i As Integer                    'loop counter
        Dim MyPoints As sPoints2D
        Dim j As Double, K As Double        'temp x & y values

        ' The list is filled from index 1 upward, as the loop and the closing step below rely on.
        MyPoints = New sPoints2D(inNPoints)

        'Find how much to increment each time
        '/////////////////////////////////////////////////////////////////////////////////
        If isCCW = True Then
            ' A full turn is split evenly: with 4 points the step is pi/2, so points fall at 0,
            ' 90, 180 and 270 degrees from +X about the center. With a count of 0 the division
            ' gives infinity, but the loop below then runs no times.
            angleIncr = 2 * Math.PI / inNPoints
        Else
            ' A negative step walks round the circle in the opposite angular direction, starting
            ' from the same first point.
            angleIncr = -2 * Math.PI / inNPoints
        End If

        'Set the points values
        'we find the j & k point positions then construct the point
        '//////////////////////////////////////////////////////////////////////
        For i = 1 To inNPoints

            ' Point i sits at angle step*(i-1), so the first point is always (center X + radius,
            ' center Y) before any rotation.
            j = Me.P0.X + Me.Rad * System.Math.Cos(angleIncr * (i - 1))
            K = Me.P0.Y + Me.Rad * System.Math.Sin(angleIncr * (i - 1))
            MyPoints.Item(i) = New sPoint2D(j, K)

        Next i

        'close the last point if requested (i.e. set to first point)
        '/////////////////////////////////////////////////////////////////
        If inCloseLast Then
            ' Grows the list by one slot and repeats the first point there, so a 16-point ring
            ' comes back with 17 points, the last equal to the first.
            ReDim Preserve MyPoints.Points(inNPoints + 1)
            MyPoints.Points(inNPoints + 1) = MyPoints.Points(1)
        End If

        'Now rotate the points based on the number of sides so that there
        'is a vertex of the polygon that points in the -Y direction
        '///////////////////////////////////////////////////////////////////
        Select Case inNPoints
            ' Only counts 3, 4, 5 and 8 are rotated; any other count keeps its first point at
            ' angle 0. The closing point was added before this step, so it is part of the list
            ' passed to Rotate.
            Case 3
                MyPoints.Rotate(30.0#)
            Case 4
                MyPoints.Rotate(45.0#)
            Case 5
                MyPoints.Rotate(-18.0#)
            Case 8
                MyPoints.Rotate(22.5#)
        End Select

        Return MyPoints
    End Function
    ''' <summary>
    ''' Draws an arc from inStartAng to inEndAng (in degrees)
    ''' using inNPoints
    ''' </summary>
    Public Function GetPoints(ByVal inStartAng As Double, ByVal inEndAng As Double, Optional ByVal inNPoints As Integer = 16) As sPoints2D
        ' Counts below 3 are raised to 3, which also keeps the divisor on the next line at 2 or
        ' more.
        If inNPoints < 3 Then inNPoints = 3
        ' Both end angles are included, so the span is cut into inNPoints - 1 steps: 0 to 90 with
        ' 4 points gives 30 degree steps at 0, 30, 60 and 90. A start larger than the end gives a
        ' negative step and walks the other way.
        Dim dAng As Double = (inEndAng - inStartAng) / (inNPoints - 1)
        Dim MyPoints As New sPoints2D(inNPoints)
        Dim R As Double, S As Double, T As Double
        For i As Integer = 1 To inNPoints
            ' Angles here are in degrees and are converted to radians for each point, unlike the
            ' full-ring overload, which steps in radians directly.
            T = cApp.DegToRadDouble(inStartAng + dAng * (i - 1))
            R = Me.P0.X + Me.Rad * System.Math.Cos(T)
            S = Me.P0.Y + Me.Rad * System.Math.Sin(T)
            MyPoints.Item(i) = New sPoint2D(R, S)
        Next

        ' Arcs are returned open: no closing point is added and no rotation is applied.
        Return MyPoints
    End Function

    '***************************************
    'Interface To iGraphicEntity
    ' All of these must be declared as public or return an error
    'The Draw is different in the graphic viewer implementation
    '***************************************
    Public Function CompareTo(ByVal obj As Object) As Integer Implements iGraphicEntity2D.CompareTo

    End Function

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip1(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip2(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            DisplayTag = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D

    End Function

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            DrawProperties = New sDrawProperties
        End Get
        Set(ByVal Value As sDrawProperties)

        End Set
    End Property

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        EntityType = CStr(4)
    End Function

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move

    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML

    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale

    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            TextProperties = New sTextProperties
        End Get
        Set(ByVal Value As sTextProperties)

        End Set
    End Property

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds

    End Sub

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile

    End Function

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML

    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            ' Backed by the Alive field that the constructor sets.
            IsAlive = Me.Alive
        End Get
        Set(ByVal Value As Boolean)
            Me.Alive = Value
        End Set
    End Property

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub

    Public Property Tag() As String Implements iGraphicEntity2D.Tag
        Get
            Tag = ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get
            Edited = False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub
    Public Property ArrowEnd As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get

        End Get
        Set
        End Set
    End Property
    Public Property ArrowStart As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get

        End Get
        Set
        End Set
    End Property
End Structure

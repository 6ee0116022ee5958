' Models a 3D line segment as a value type that holds two sGMPoint endpoints plus tags, draw
' properties and a live flag. It can be built from two points, from six coordinates or from an
' sLine2D. Most transforms, bounds and projection calls simply forward to both endpoints, and the
' geometry helpers compute their results from the endpoints' Model coordinates.
' DivideByPointsOnLine cuts the line in plan through sLine2D and uses PointAlongPlan to put Z back
' on each piece. WriteToXML and ReadFromXML save and restore the endpoints and tags, and with
' Option Compare Text the tag names in ReadFromXML match regardless of case.
Option Compare Text
Option Strict Off
Option Explicit On
Imports CSINAControls

Public Structure sGMLine

    ''' <summary>
    ''' An extrnal indentifier.
    ''' </summary>
    Public IDName As String

    ''' <summary>
    ''' The two endpoints; every geometric member reads or changes these, so their order sets the
    ''' line's direction.
    ''' </summary>
    Dim Pt1, Pt2 As sGMPoint

    Dim Assignments As sObjectAsignments
    Dim DrawProps As sDrawProperties
    Dim Alive As Boolean
    Dim Selected As Boolean

    Public MembTag, DispTag As String
    Public Factor As Double

    Public Tag, XMLTag As String

    ''' <summary>
    ''' Starts a live, visible line drawn blue at width 1; the other fields keep their default
    ''' values.
    ''' </summary>
    Sub New(ByVal inP1 As sGMPoint, ByVal inP2 As sGMPoint, _
        Optional ByVal inDispTag As String = "")

        Pt1 = inP1
        Pt2 = inP2

        DrawProps.LineColor = Color.Blue
        DrawProps.LineWidth = 1
        DrawProps.Visible = True

        Alive = True
        DispTag = inDispTag

    End Sub
    ''' <summary>
    ''' Both endpoints take the 2D line's LevelZ as Z, so the result is flat; Factor is copied from
    ''' the first point's Dia.
    ''' </summary>
    Sub New(ByVal inLine As sLine2D)

        Pt1 = inLine.Pt1.ToGMPoint()
        Pt2 = inLine.Pt2.ToGMPoint()
        DispTag = inLine.DisplayTag
        Tag = inLine.Tag
        DrawProps = inLine.DrawProperties

        Pt1.Z = inLine.LevelZ
        Pt2.Z = inLine.LevelZ

        Factor = inLine.Pt1.Dia
        Alive = True

    End Sub

    ''' <summary>
    ''' Assigning Me copies every field, since sGMLine is a structure; the endpoints are then
    ''' replaced by their own Duplicate results so the copy keeps no endpoint state shared with this
    ''' line.
    ''' </summary>
    Function Duplicate() As sGMLine

        Dim outLin As sGMLine = Me

        outLin.Pt1 = Pt1.Duplicate()
        outLin.Pt2 = Pt2.Duplicate()

        Return outLin

    End Function

    ''' <summary>
    ''' Device and Projected lengths use X and Y only, while Model also uses Z; for example Model
    ''' endpoints (0,0,0) and (3,4,12) give 13. A value outside the three cases returns 0.
    ''' </summary>
    Function Length(Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model) As Double

        Select Case CoordType
            Case CoordinateTypes.Device
                Return Math.Sqrt((Pt1.Device.X - Pt2.Device.X) ^ 2 + (Pt1.Device.Y - Pt2.Device.Y) ^ 2)

            Case CoordinateTypes.Model
                Return Math.Sqrt((Pt1.Model.X - Pt2.Model.X) ^ 2 + (Pt1.Model.Y - Pt2.Model.Y) ^ 2 + (Pt1.Model.Z - Pt2.Model.Z) ^ 2)

            Case CoordinateTypes.Projected
                Return Math.Sqrt((Pt1.Proj.X - Pt2.Proj.X) ^ 2 + (Pt1.Proj.Y - Pt2.Proj.Y) ^ 2)

        End Select

    End Function
    ''' <summary>
    ''' Runs from Pt1 to Pt2 in Model coordinates and keeps the line's length.
    ''' </summary>
    Function ToVector() As sVector3

        Return sVector3.Subtract(Pt2.Model.ToVector3(), Pt1.Model.ToVector3())

    End Function
    Function ToLine2D() As sLine2D
        Dim outLin = New sLine2D(Pt1.ToPoint2D(), Pt2.ToPoint2D())
        outLin.DispTag = Me.DispTag
        outLin.Tag = Me.Tag

        Return outLin

    End Function

    ''' <summary>
    ''' With isCW the points are swapped if needed so that Model X does not decrease from Pt1 to
    ''' Pt2; otherwise the same is done for Model Y. A zero difference leaves the order as it is.
    ''' </summary>
    Sub SetLineDirection(Optional ByRef isCW As Boolean = True)

        If isCW Then
            'CW from down is + X
            If Pt2.Model.X - Pt1.Model.X < 0 Then SwapPoints()
        Else
            'CCW from down is +Y
            If Pt2.Model.Y - Pt1.Model.Y < 0 Then SwapPoints()
        End If
    End Sub
    Sub SwapPoints()

        Dim tPt1 As sGMPoint = Pt1
        Pt1 = Pt2
        Pt2 = tPt1

    End Sub

    ''' <summary>
    ''' Pushes the ends outward along the line's own direction, and negative values pull them in. As
    ''' absolute distances, a line from (0,0,0) to (10,0,0) with inDx1 = 2 and inDx2 = 3 becomes
    ''' (-2,0,0) to (13,0,0). With isRelative the values are fractions of the line, so 0.5 moves Pt1
    ''' to (-5,0,0). The result is a modified copy, and this line is left unchanged.
    ''' </summary>
    Function ExpandShrink(ByVal inDx1 As Double, ByVal inDx2 As Double, Optional ByVal isRelative As Boolean = False) As sGMLine

        Dim lineLength As Double = Me.Length(CoordinateTypes.Model)
        Dim dx As Double = (Pt2.Model.X - Pt1.Model.X)
        Dim dy As Double = (Pt2.Model.Y - Pt1.Model.Y)
        Dim dz As Double = (Pt2.Model.Z - Pt1.Model.Z)

        Dim outL = Me
        If isRelative Then
            outL.Pt1.Model.X = Pt1.Model.X - (dx) * inDx1
            outL.Pt1.Model.Y = Pt1.Model.Y - (dy) * inDx1
            outL.Pt1.Model.Z = Pt1.Model.Z - (dz) * inDx1

            outL.Pt2.Model.X = Pt2.Model.X + (dx) * inDx2
            outL.Pt2.Model.Y = Pt2.Model.Y + (dy) * inDx2
            outL.Pt2.Model.Z = Pt2.Model.Z + (dz) * inDx2

        Else
            outL.Pt1.Model.X = Pt1.Model.X - (dx) * (inDx1 / lineLength)
            outL.Pt1.Model.Y = Pt1.Model.Y - (dy) * (inDx1 / lineLength)
            outL.Pt1.Model.Z = Pt1.Model.Z - (dz) * (inDx1 / lineLength)

            outL.Pt2.Model.X = Pt2.Model.X + (dx) * (inDx2 / lineLength)
            outL.Pt2.Model.Y = Pt2.Model.Y + (dy) * (inDx2 / lineLength)
            outL.Pt2.Model.Z = Pt2.Model.Z + (dz) * (inDx2 / lineLength)

        End If
        Return outL

    End Function
    ''' <summary>
    ''' Linear interpolation in X and Y: from (0,0) to (4,2), inY = 1 gives 0 + (4/2)*1 = 2. If the
    ''' Y span is within Tol.PointMerge, Pt1.X is returned instead.
    ''' </summary>
    Function GetXForY(ByRef inY As Double) As Double

        Dim dy As Double
        Dim dx As Double

        dy = Pt2.Y - Pt1.Y
        dx = Pt2.X - Pt1.X

        If Math.Abs(dy) <= Tol.PointMerge Then
            Return Pt1.X
        Else
            Return Pt1.X + (dx / dy) * (inY - Pt1.Y)
        End If

    End Function
    ''' <summary>
    ''' Same interpolation as GetXForY, giving Z from Y, with Pt1.Z returned when the Y span is
    ''' within tolerance.
    ''' </summary>
    Function GetZForY(ByRef inY As Double) As Double

        Dim dy As Double
        Dim dz As Double

        dy = Pt2.Y - Pt1.Y
        dz = Pt2.Z - Pt1.Z

        If Math.Abs(dy) <= Tol.PointMerge Then
            Return Pt1.Z
        Else
            Return Pt1.Z + (dz / dy) * (inY - Pt1.Y)
        End If

    End Function
    ''' <summary>
    ''' From (0,·,1) to (10,·,6), inX = 4 gives 1 + 0.5*4 = 3; a nearly vertical span in X returns
    ''' Pt1.Z.
    ''' </summary>
    Function GetZForX(ByRef inX As Double) As Double

        Dim dx As Double
        Dim dz As Double

        dx = Pt2.X - Pt1.X
        dz = Pt2.Z - Pt1.Z

        If Math.Abs(dx) <= Tol.PointMerge Then
            Return Pt1.Z
        Else
            Return Pt1.Z + (dz / dx) * (inX - Pt1.X)
        End If

    End Function

    Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)

        Pt1.Move(inDX, inDy, inDz)
        Pt2.Move(inDX, inDy, inDz)

    End Sub
    Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)

        Pt1.Scale(inDX, inDy, inDz)
        Pt2.Scale(inDX, inDy, inDz)

    End Sub

    ''' <summary>
    ''' Takes the cosine and sine of the angle, as the overload below computes them, and applies
    ''' them to each endpoint.
    ''' </summary>
    Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)

        Pt1.RotateAboutZ(CX, CY)
        Pt2.RotateAboutZ(CX, CY)

    End Function
    Function RotateAboutZ(ByVal inAngle As Double)

        Dim CX As Double
        Dim CY As Double

        'This angle is in degrees
        CX = Math.Cos(inAngle / PI180)
        CY = Math.Sin(inAngle / PI180)

        Pt1.RotateAboutZ(CX, CY)
        Pt2.RotateAboutZ(CX, CY)

    End Function

    ''' <summary>
    ''' Each of the next three members applies the same step to both endpoints, so the two always
    ''' stay in the same coordinate state.
    ''' </summary>
    Sub CopyModelToProj()

        Pt1.CopyModelToProj()
        Pt2.CopyModelToProj()

    End Sub
    Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean

        Pt1.ProjectByMatrix(inMat)
        Pt2.ProjectByMatrix(inMat)

    End Function
    Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean

        Pt1.TransformByMatrix(inMat)
        Pt2.TransformByMatrix(inMat)

    End Function

    ''' <summary>
    ''' True when X increases from Pt1 to Pt2, or, if the X difference is within Tol.PointMerge,
    ''' when Y does not decrease. For example (0,0) to (0.0,5) is true, and (5,0) to (0,0) is false.
    ''' </summary>
    Function CheckLineIsAlongPositiveX() As Boolean

        If Pt2.Model.X - Pt1.Model.X > 0 Then
            Return True

        ElseIf Math.Abs(Pt2.Model.X - Pt1.Model.X) < Tol.PointMerge Then
            If Pt2.Model.Y - Pt1.Model.Y >= 0 Then
                Return True
            Else
                Return False
            End If

        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' The line counts as inside only when both endpoints are; And evaluates both checks every
    ''' time.
    ''' </summary>
    Function CheckWithinRectangle2D(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, _
                             Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As Boolean

        If _
            Pt1.CheckWithinRectangle2D(inX1, inY1, inX2, inY2, CoordType) And _
            Pt2.CheckWithinRectangle2D(inX1, inY1, inX2, inY2, CoordType) _
        Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Tested by IsEqual on Model coordinates; a zero-length line passes this test and the two
    ''' below.
    ''' </summary>
    Function IsAlongX() As Boolean

        If _
            IsEqual(Pt1.Model.Z, Pt2.Model.Z) And _
            IsEqual(Pt1.Model.Y, Pt2.Model.Y) _
        Then
            Return True
        Else
            Return False
        End If

    End Function
    Function IsAlongZ() As Boolean

        If _
            IsEqual(Pt1.Model.X, Pt2.Model.X) And _
            IsEqual(Pt1.Model.Y, Pt2.Model.Y) _
        Then
            Return True
        Else
            Return False
        End If

    End Function
    Function IsAlongY() As Boolean

        If _
            IsEqual(Pt1.Model.Z, Pt2.Model.Z) And _
            IsEqual(Pt1.Model.X, Pt2.Model.X) _
        Then
            Return True
        Else
            Return False
        End If

    End Function

    Function CheckOnPlane(ByVal inPlane As sPlane, ByVal inTol As Double) As Boolean

    End Function
    'Linear

    Function IsParallelToLine(ByVal inLine As sGMLine, ByVal inTol As Double) As Boolean

    End Function
    Function IsNormalToLine(ByVal inLine As sGMLine, ByVal inTol As Double) As Boolean

    End Function
    Function IsSameAsLine(ByVal inLine As sGMLine, ByVal inTol As Double) As Boolean

    End Function

    Function DevideByPoint(ByVal inPt As sGMPoint, ByVal outLins As sGMLines, _
                            ByVal inTol As Double) As Boolean

    End Function
    Function DevideByPointXY(ByVal inPt As sGMPoint, ByVal outLins As sGMLines, _
                            ByVal inTol As Double) As Boolean

    End Function
    Function DevideByLine(ByVal inPt As sGMPoint, ByVal outLins As sGMLines, _
                            ByVal inTol As Double) As Boolean

    End Function
    Function DevideByLineXY(ByVal inPt As sGMPoint, ByVal outLins As sGMLines, _
                            ByVal inTol As Double) As Boolean

    End Function

    Function ClipByPlane(ByVal inPlane As sPlane, ByVal outLin As sGMLine, _
                            Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Function ClipByXAxis(ByVal outLin As sGMLine, _
                            Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Function ClipByYAxis(ByVal outLin As sGMLine, _
                            Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function
    Function ClipByZAxis(ByVal outLin As sGMLine, _
                            Optional ByVal inGetUpper As Boolean = True) As Boolean

    End Function

    Function ClipByRectangle2D(ByVal inRect As sRectangle2D, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function
    Function ClipByAreaXY(ByVal inArea As sGMArea, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function
    Function ClipByCircleXY(ByVal inCirc As sCircle2D, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function

    Function ClipByPrism(ByVal inPrism As sGMPrism, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function
    Function ClipByBounds(ByVal inBound As sBounds3D, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function
    Function ClipByBounds(ByVal inBound As sBounds2D, ByVal outLins As sGMLines, _
                            Optional ByVal inGetInside As Boolean = True) As Boolean

    End Function

    ''' <summary>
    ''' The line is drawn with its own DrawProps.
    ''' </summary>
    Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse

        With inViewer
            .RenderLine(Me, Me.DrawProps)

        End With

    End Function

    Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True) As Boolean

        inViewer.DrawLine(inPaper, Me)

    End Function

    ''' <summary>
    ''' Both endpoints are passed the same bound in turn, so the bound reflects the whole segment in
    ''' the chosen coordinate type.
    ''' </summary>
    Sub UpdateBounds3D(ByRef inBound As sBounds3D, _
                    Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)

        Pt1.UpdateBounds3D(inBound, CoordType)
        Pt2.UpdateBounds3D(inBound, CoordType)

    End Sub
    Sub UpdateBounds2D(ByRef inBound As sBounds2D, _
                    Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)

        Pt1.UpdateBounds2D(inBound, CoordType)
        Pt2.UpdateBounds2D(inBound, CoordType)

    End Sub


    ''' <summary>
    ''' For (0,0,0) to (3,4,0) the outputs are 0.6, 0.8 and 0, and the returned point holds the
    ''' components (3,4,0) with the length 5 in W. When the length is 0 the output arguments keep
    ''' whatever values the caller passed in.
    ''' </summary>
    Function GetDirectionCosines(ByRef outA31 As Double, ByRef outA32 As Double, _
                                ByRef outA33 As Double) As sPoint3D

        Dim result As sPoint3D
        'Returns the direction of a vector from dP1 to dP2 and the length of the line

        Dim X As Double 'x projection
        Dim Y As Double 'y projection
        Dim Z As Double  'z projection
        Dim R As Double 'length of line

        X = Pt2.Model.X - Pt1.Model.X
        Y = Pt2.Model.Y - Pt1.Model.Y
        Z = Pt2.Model.Z - Pt1.Model.Z

        R = System.Math.Sqrt(X ^ 2 + Y ^ 2 + Z ^ 2)

        If R = 0 Then
            'Same point
        Else
            outA31 = X / R
            outA32 = Y / R
            outA33 = Z / R
        End If

        With result
            .X = X
            .Y = Y
            .Z = Z
            .W = R
        End With

        Return result

    End Function
    ''' <summary>
    ''' The locals start at 0, so a zero-length line gives a zero vector.
    ''' </summary>
    Function GetDirectionVector() As sVector3

        Dim A31, A32, A33 As Double
        GetDirectionCosines(A31, A32, A33)

        Dim Vec As sVector3

        Vec.X = A31
        Vec.Y = A32
        Vec.Z = A33

        Return Vec

    End Function
    ''' <summary>
    ''' The local names hide the endpoint fields and hold only their Model coordinates; the plan X
    ''' and Y components go to CalculateAngle2D.
    ''' </summary>
    Function GetAngleAboutZ() As Double

        Dim X As Double 'x projection
        Dim Y As Double 'y projection

        Dim Pt1 = Me.Pt1.Model
        Dim Pt2 = Me.Pt2.Model

        X = Pt2.X - Pt1.X
        Y = Pt2.Y - Pt1.Y

        Return CalculateAngle2D(X, Y)

    End Function

    ''' <summary>
    ''' (0,0,0) and (4,2,6) give (2,1,3); the new point's tag is empty and no other endpoint data is
    ''' carried over.
    ''' </summary>
    Function GetMidPoint() As sGMPoint

        Dim X, Y, Z As Double

        X = (Pt1.Model.X + Pt2.Model.X) / 2
        Y = (Pt1.Model.Y + Pt2.Model.Y) / 2
        Z = (Pt1.Model.Z + Pt2.Model.Z) / 2

        Dim outPt As New sGMPoint(X, Y, Z, "")
        Return outPt

    End Function

    ''' <summary>
    ''' The line from (inX1, inY1, inZ1) to (inX2, inY2, inZ2), as New(inP1, inP2).
    ''' </summary>
    Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inZ1 As Double, _
            ByVal inX2 As Double, ByVal inY2 As Double, ByVal inZ2 As Double, _
            Optional ByVal inDispTag As String = "")
        ' Shares the draw settings and Alive flag of the two-point constructor.
        Me.New(New sGMPoint(inX1, inY1, inZ1), New sGMPoint(inX2, inY2, inZ2), inDispTag)
    End Sub

    ''' <summary>
    ''' Cuts the line in plan at the given points (1-based; those off the line or on its ends are
    ''' passed over) and returns the pieces from Pt1 to Pt2 in slots 1..n, each a copy of this
    ''' line, with Z taken along the line.
    ''' </summary>
    Function DivideByPointsOnLine(ByVal inPts() As sGMPoint) As sGMLine()
        ' Slot 0 of tPts is never filled, which matches the 1-based arrays that
        ' sLine2D.DivideByPointsOnLine takes and returns. A Nothing input leaves only slot 0, so
        ' no cut points are passed on.
        Dim tLin As sLine2D = ToLine2D()
        Dim tPts(0) As sPoint2D
        If inPts IsNot Nothing Then
            ReDim tPts(inPts.GetUpperBound(0))
            For i As Integer = 1 To inPts.GetUpperBound(0)
                tPts(i) = inPts(i).Model.ToPoint2D
            Next
        End If
        Dim tParts() As sLine2D = tLin.DivideByPointsOnLine(tPts)
        Dim tLen As Double = tLin.Length
        ' Each piece is a copy of this line, so it keeps the tags and draw properties; only its
        ' endpoints are replaced, with Z found along the original line.
        Dim tOut(tParts.GetUpperBound(0)) As sGMLine
        For i As Integer = 1 To tParts.GetUpperBound(0)
            tOut(i) = Me.Duplicate
            tOut(i).Pt1 = PointAlongPlan(tLin, tLen, tParts(i).Pt1)
            tOut(i).Pt2 = PointAlongPlan(tLin, tLen, tParts(i).Pt2)
        Next
        Return tOut
    End Function

    ''' <summary>
    ''' The point of this line over inPt (which lies on the plan line inLin of length inLen).
    ''' </summary>
    Private Function PointAlongPlan(ByVal inLin As sLine2D, ByVal inLen As Double, ByVal inPt As sPoint2D) As sGMPoint
        ' f is the plan fraction of the way from the start. With a plan length of 10, a point 4
        ' from the start and Z running from 2 to 7, this gives 2 + 0.4*5 = 4. A zero plan length
        ' gives f = 0, so Z = Pt1.Z.
        Dim f As Double = 0
        If inLen > 0 Then f = inLin.Pt1.DistanceFromPoint(inPt) / inLen
        ' Starting from a copy of Pt1 keeps that point's other data; only its Model X, Y and Z are
        ' set.
        Dim tPt As sGMPoint = Pt1.Duplicate
        tPt.Model.X = inPt.X
        tPt.Model.Y = inPt.Y
        tPt.Model.Z = Pt1.Model.Z + f * (Pt2.Model.Z - Pt1.Model.Z)
        Return tPt
    End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes, up to inEndTag.
    ''' </summary>
    Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Tags that are not listed are skipped. Fields whose tags do not appear keep their current
        ' values, because WriteToXML leaves out an empty IDName, DispTag or Tag. Reading stops at
        ' inEndTag or end of file, and the result is True in both cases.
        Alive = True
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName" : IDName = inFile.ValString
                Case "Pt1" : Pt1.Model.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Pt2" : Pt2.Model.FromAttrPairList(inFile.AttributesPairString(","))
                Case "DispTag" : DispTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                ' This is checked after the named cases, so an end tag spelled like one of them
                ' would be read as that field instead.
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        ' The default tag name is stored back into this structure, so later writes reuse it.
        If XMLTag = "" Then XMLTag = "GMLine"

        With inFile

            .WriteNodeStart(XMLTag, inTabs)

            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)

            'Line data
            .WriteAttributeLine( _
                "Pt1", inTabs + 1, "X", DblToStr(Pt1.X), "Y", DblToStr(Pt1.Y), "Z", DblToStr(Pt1.Z) _
            )

            ' Both endpoints are written as X, Y and Z attributes formatted by DblToStr, and
            ' ReadFromXML parses them back as comma-separated pairs.
            .WriteAttributeLine( _
               "Pt2", inTabs + 1, "X", DblToStr(Pt2.X), "Y", DblToStr(Pt2.Y), "Z", DblToStr(Pt2.Z) _
           )

            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)

            .WriteNodeEnd(XMLTag, inTabs)
        End With

    End Function


End Structure

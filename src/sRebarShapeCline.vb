Public Structure sRebarShapeCline
    Public CLine As sLine2D
    Public BarShape As sRebarShape
#Region "Class Methods"
    Public Function Duplicate() As sRebarShapeCline
        'this function clones the object
        Duplicate = New sRebarShapeCline
        Duplicate.CLine = CLine.Duplicate
        Duplicate.BarShape = BarShape
    End Function
    '----------------------------------------
    Public Function GetElevationPLine() As sPolyLine2D
        GetElevationPLine = New sPolyLine2D
        Dim L As Double = CLine.Length
        ' The shape is rebuilt as a straight bar as long as the centerline, keeping its current
        ' end codes.
        BarShape.MakeStraight(BarShape.StartCode, BarShape.EndCode, L)
        GetElevationPLine = BarShape.GetElevationViewPline
        GetElevationPLine.RemoveIntermediatePoints()

    End Function
    '----------------------------------------
    Public Function Get3DPLine() As sGMPline
        'this function will generate a 3d pline from the bar shape,
        'assume positionerd per centerline
        Dim ang As Double
        'call the base pline
        Get3DPLine = New sGMPline(GetElevationPLine)
        'transform to actual orientation
        If BarShape.FlipX Then
            ' Mirroring is done before the rotations so it acts on the bar's own elevation
            ' coordinates.
            Get3DPLine.MirrorAboutX()
        End If
        If BarShape.FlipY Then
            Get3DPLine.MirrorAboutY()
        End If
        'rotate to the XY plane
        Get3DPLine.RotateAboutX(0, 1)
        'next rotate about z per centerline angle
        ang = -CLine.AngleRad()
        ' The centerline angle is passed negated, as cosine and sine; for example 30 degrees
        ' becomes cos 0.866, sin -0.5.
        Get3DPLine.RotateAboutZ(Math.Cos(ang), Math.Sin(ang))
        'next move the Pline to centerline location
        Get3DPLine.Move(CLine.Pt1.X, CLine.Pt1.Y, CLine.LevelZ)
        'next assign the factor as bar diamter so the scaling can be removed
        Get3DPLine.Factor = BarShape.Dia

    End Function
#End Region
End Structure

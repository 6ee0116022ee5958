''' <summary>
''' A 2-D box, the plan sibling of sBounds3D. New(0) (or any single value) gives an empty box: Min
''' starts at the largest Single and Max at the smallest, so the first point or bound that updates it
''' replaces both. Near and Far hold an extent across the plane (depth), set and read by callers only.
''' </summary>
Public Structure sBounds2D

    Public MinX As Double
    Public MinY As Double
    Public MaxX As Double
    Public MaxY As Double

    Public Near As Double
    Public Far As Double

    Public Sub New(ByVal inDummy As Double)
        MinX = System.Single.MaxValue
        MinY = System.Single.MaxValue
        MaxX = System.Single.MinValue
        MaxY = System.Single.MinValue
    End Sub

    ''' <summary>
    ''' Two opposite corners in any order; they are sorted into Min and Max.
    ''' </summary>
    Public Sub New(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double)
        MinX = Math.Min(inX1, inX2)
        MinY = Math.Min(inY1, inY2)
        MaxX = Math.Max(inX1, inX2)
        MaxY = Math.Max(inY1, inY2)
    End Sub

    ''' <summary>
    ''' Absolute, like sBounds3D.ComputeSize, so an empty box (Min above Max) reads as very large.
    ''' </summary>
    Public Function Width() As Double
        Return Math.Abs(MaxX - MinX)
    End Function

    Public Function Height() As Double
        Return Math.Abs(MaxY - MinY)
    End Function

    Public Function AverageSize() As Double
        Return (Width() + Height()) / 2.0#
    End Function

    Public Function MidX() As Double
        Return (MaxX + MinX) / 2.0#
    End Function

    Public Function MidY() As Double
        Return (MaxY + MinY) / 2.0#
    End Function

    Public Function GetMidPoint() As sPoint2D
        Return New sPoint2D(MidX, MidY)
    End Function

    ''' <summary>
    ''' False for an empty box (never updated) or one holding a value that is not a finite number.
    ''' </summary>
    Public Function IsValid() As Boolean
        If Double.IsNaN(MinX) Or Double.IsNaN(MinY) Or Double.IsNaN(MaxX) Or Double.IsNaN(MaxY) Then Return False
        If Double.IsInfinity(MinX) Or Double.IsInfinity(MinY) Or Double.IsInfinity(MaxX) Or Double.IsInfinity(MaxY) Then Return False
        Return MinX <= MaxX And MinY <= MaxY
    End Function

    ''' <summary>
    ''' Widens this box to hold inBound as well; an empty inBound changes nothing.
    ''' </summary>
    Public Sub Update(ByVal inBound As sBounds2D)
        If Not inBound.IsValid Then Exit Sub
        MinX = Math.Min(MinX, inBound.MinX)
        MinY = Math.Min(MinY, inBound.MinY)
        MaxX = Math.Max(MaxX, inBound.MaxX)
        MaxY = Math.Max(MaxY, inBound.MaxY)
    End Sub

    ''' <summary>
    ''' The edges count as inside.
    ''' </summary>
    Public Function CheckPointInside(ByVal inPt As sPoint2D) As Boolean
        Return inPt.X >= MinX And inPt.X <= MaxX And inPt.Y >= MinY And inPt.Y <= MaxY
    End Function

    ''' <summary>
    ''' True when the boxes share any area or touch.
    ''' </summary>
    Public Function CheckOverlap(ByVal inBound As sBounds2D) As Boolean
        If inBound.MinX > MaxX Or inBound.MaxX < MinX Then Return False
        If inBound.MinY > MaxY Or inBound.MaxY < MinY Then Return False
        Return True
    End Function

    ''' <summary>
    ''' True when either end of the line is in the box or the line crosses one of its sides.
    ''' </summary>
    Public Function CheckLineIntersectsOrInside(ByVal inLine As sLine2D) As Boolean
        If CheckPointInside(inLine.Pt1) Or CheckPointInside(inLine.Pt2) Then Return True
        Dim tSides As sLines2D = New sPolygon2D(ToRectangle).GetLines
        For i As Integer = 1 To tSides.Count
            If inLine.CheckIntersectionWithLine(tSides(i)) = LineLineChecks.Intersect Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Which ninth of the box holds the point: thirds across (Left, Mid, Right) and up (Bot, Mid,
    ''' Top). With inCheckX False the column is not told (TopAuto, MidAuto, BotAuto); with
    ''' inCheckY False the row is taken as Mid; with neither, FullAuto. A point outside gives None.
    ''' </summary>
    Public Function CheckPointStatus(ByVal inPt As sPoint2D, ByVal inCheckX As Boolean, ByVal inCheckY As Boolean) As BoxAlignTypes
        If Not CheckPointInside(inPt) Then Return BoxAlignTypes.None
        If Not inCheckX And Not inCheckY Then Return BoxAlignTypes.FullAuto

        Dim tCol As Integer = 1
        If inCheckX Then
            If inPt.X < MinX + Width() / 3.0# Then
                tCol = 0
            ElseIf inPt.X > MaxX - Width() / 3.0# Then
                tCol = 2
            End If
        End If
        Dim tRow As Integer = 1
        If inCheckY Then
            If inPt.Y < MinY + Height() / 3.0# Then
                tRow = 2
            ElseIf inPt.Y > MaxY - Height() / 3.0# Then
                tRow = 0
            End If
        End If

        If Not inCheckX Then
            Select Case tRow
                Case 0 : Return BoxAlignTypes.TopAuto
                Case 2 : Return BoxAlignTypes.BotAuto
                Case Else : Return BoxAlignTypes.MidAuto
            End Select
        End If
        ' TopLeft..TopRight, MidLeft..MidRight and BotLeft..BotRight each follow their Auto member.
        Select Case tRow
            Case 0 : Return CType(BoxAlignTypes.TopLeft + tCol, BoxAlignTypes)
            Case 2 : Return CType(BoxAlignTypes.BotLeft + tCol, BoxAlignTypes)
            Case Else : Return CType(BoxAlignTypes.MidLeft + tCol, BoxAlignTypes)
        End Select
    End Function

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double)
        MinX += inDx
        MaxX += inDx
        MinY += inDy
        MaxY += inDy
    End Sub

    ''' <summary>
    ''' About the origin; a negative factor keeps Min below Max.
    ''' </summary>
    Public Sub Scale(ByVal inSx As Double, ByVal inSy As Double)
        Dim tX1 As Double = MinX * inSx
        Dim tX2 As Double = MaxX * inSx
        Dim tY1 As Double = MinY * inSy
        Dim tY2 As Double = MaxY * inSy
        MinX = Math.Min(tX1, tX2)
        MaxX = Math.Max(tX1, tX2)
        MinY = Math.Min(tY1, tY2)
        MaxY = Math.Max(tY1, tY2)
    End Sub

    ''' <summary>
    ''' Each side moves out by inDx (inDy); relative values are fractions of the width (height), so
    ''' 0.1 makes the box 1.2 times as wide about the same centre. Negative values shrink it.
    ''' </summary>
    Public Sub Inflate(ByVal inDx As Double, ByVal inDy As Double, Optional ByVal IsRelative As Boolean = True)
        Dim tDx As Double = inDx
        Dim tDy As Double = inDy
        If IsRelative Then
            tDx = inDx * Width()
            tDy = inDy * Height()
        End If
        MinX -= tDx
        MaxX += tDx
        MinY -= tDy
        MaxY += tDy
    End Sub

    ''' <summary>
    ''' As sRectangle2D.AdjustByMargins: the margins are taken off the inside, as distances when
    ''' Absolute, else as fractions of the width and height.
    ''' </summary>
    Public Sub AdjustByMargins(ByVal inMargins As sMargins2D)
        Dim tW As Double = Width()
        Dim tH As Double = Height()
        If inMargins.Absolute Then
            MinX += inMargins.Left
            MinY += inMargins.Bottom
            MaxX -= inMargins.Right
            MaxY -= inMargins.Top
        Else
            MinX += inMargins.Left * tW
            MinY += inMargins.Bottom * tH
            MaxX -= inMargins.Right * tW
            MaxY -= inMargins.Top * tH
        End If
    End Sub

    Public Function ToRectangle() As sRectangle2D
        Return New sRectangle2D(MinX, MinY, Width, Height)
    End Function

    Public Function WriteAttributesToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "MinX", cApp.DblToStr(MinX), "MinY", cApp.DblToStr(MinY), _
                                  "MaxX", cApp.DblToStr(MaxX), "MaxY", cApp.DblToStr(MaxY))
        Return True
    End Function

End Structure

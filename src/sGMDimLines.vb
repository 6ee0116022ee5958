' Stores dimension lines and keeps them in a growable list that starts at index 1. Each sGMDimLine
' carries a text label, a centre line, a third point and display settings, but its move, scale,
' rotate, projection and bounds operations act on CLine alone. sGMDimLines owns an array whose
' slot 0 is never used: Count returns the upper bound, additions append after it, and every loop
' runs from 1. The collection passes each operation on to every entry. Bounds skip entries that
' are not Alive, and drawing also skips entries that are not visible.
Option Explicit On
Imports CSINAControls.cGeneral3D
Imports CSINAControls
'Export data structure for dim lines
Public Structure sGMDimLine
    Dim TextPt As sGMText
    Dim CLine As sGMLine
    Dim Pt3 As sGMPoint
    Dim MarkType As String
    Dim AddTick As Boolean
    Dim HorAlign As HorAlignTypes
    Dim MembTag As String
    Dim Plane As String
    Dim ShowMarkOn As String 'A,B,C,D
    Dim DispTag As String '//added 05/18/07
    Dim Text As String
    Dim Alive As Boolean
    Dim Selected As Boolean
    Dim DrawProps As sDrawProperties
    Dim TickSize As Double 'new//4/28/08
    Dim MarkSize As Double 'new//4/28/08
    Dim Tag As String

    ''' <summary>
    ''' Returning Me gives a field-by-field copy of the structure; fields of reference type are
    ''' shared with the original.
    ''' </summary>
    Public Function Duplicate() As sGMDimLine
        Return Me
    End Function
    Public Sub Move(ByVal inDX As Double, ByVal inDy As Double, _
                    ByVal inDz As Double)
        ' Only CLine moves; TextPt and Pt3 keep their coordinates.
        CLine.Move(inDX, inDy, inDz)
    End Sub
    Public Sub Scale(ByVal inDX As Double, ByVal inDy As Double, _
                    ByVal inDz As Double)
        CLine.Scale(inDX, inDy, inDz)
    End Sub
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        CLine.RotateAboutZ(CX, CY)
    End Function
    Public Sub CopyModelToProj()
        CLine.CopyModelToProj()
    End Sub
    ''' <summary>
    ''' Projects only the centre line.
    ''' </summary>
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        CLine.ProjectByMatrix(inMat)
    End Function

    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
    End Function
    ''' <summary>
    ''' Bounds are taken from CLine only, so the label and Pt3 do not extend them.
    ''' </summary>
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, _
            Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        CLine.UpdateBounds3D(inBound, CoordType)
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, _
            Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        CLine.UpdateBounds2D(inBound, CoordType)
    End Sub

    Public Function CheckWithinRectangle2D(ByVal inX1 As Double, ByVal inY1 As Double, _
                                     ByVal inX2 As Double, ByVal inY2 As Double, _
                Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As Boolean

    End Function
    Public Function WriteToXML(ByVal inFileNo As Integer, _
            ByVal inIndent As String) As Boolean
    End Function

    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, _
            ByVal inViewer As cGraphicViewerGDI) As Boolean
    End Function
End Structure

Public Structure sGMDimLines
    ''' <summary>
    ''' Entries live at indices 1 through the upper bound; slot 0 holds a default value that no
    ''' method here reads or writes.
    ''' </summary>
    Dim DimLines() As sGMDimLine
    ''' <summary>
    ''' Reserves slots 1..inCount with default entries, so New(3) yields an array of upper bound 3
    ''' and Count() = 3.
    ''' </summary>
    Sub New(ByVal inCount As Integer)
        ReDim DimLines(inCount)
    End Sub
    ''' <summary>
    ''' The upper bound equals the number of entries because slot 0 is spare; a Nothing array gives
    ''' 0 without allocating one.
    ''' </summary>
    Public Function Count() As Integer
        If DimLines IsNot Nothing Then
            Return DimLines.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function
    Public Function Duplicate() As sGMDimLines
        Dim UB As Integer
        Dim Temp As New sGMDimLines
        ' Copying Me copies the array reference too, so the ReDim below is what gives the copy its
        ' own array instead of sharing the original's.
        Temp = Me
        If DimLines IsNot Nothing Then
            UB = DimLines.GetUpperBound(0)
            ReDim Temp.DimLines(UB)
            ' Each entry is copied through its own Duplicate; slot 0 of the new array stays
            ' default.
            For Ind As Integer = 1 To UB
                Temp.DimLines(Ind) = DimLines(Ind).Duplicate()
            Next
        End If
        Return Temp
    End Function
    ''' <summary>
    ''' inLins uses the same layout: its slot 0 is ignored and it must not be Nothing. Example:
    ''' existing upper bound 2 and inLins upper bound 3 resize the array to 5 and fill slots 3..5
    ''' from inLins(1..3).
    ''' </summary>
    Public Sub AddDimLines(ByVal inLins() As sGMDimLine)
        Dim i As Integer
        Dim newub As Integer = inLins.GetUpperBound(0)
        ' With no array yet, i = 0 makes the copy fill slots 1..newub directly.
        If DimLines Is Nothing Then
            ReDim DimLines(newub)
            i = 0
        Else
            i = DimLines.GetUpperBound(0)
            ReDim Preserve DimLines(i + newub)
        End If
        For Ind As Integer = 1 To newub
            DimLines(i + Ind) = inLins(Ind)
        Next
    End Sub
    Public Sub AddDimLine(ByVal inLin As sGMDimLine)
        Dim i As Integer

        ' The first entry goes to slot 1, which leaves slot 0 spare as the other methods expect.
        If DimLines Is Nothing Then
            i = 1
            ReDim DimLines(i)
        Else
            ' Grows by one and writes after the last entry, e.g. upper bound 4 becomes 5 and the
            ' new line lands in slot 5.
            i = DimLines.GetUpperBound(0) + 1
            ReDim Preserve DimLines(i)
        End If
        DimLines(i) = inLin
    End Sub
    Public Sub Move(ByVal inDx As Double, _
                                        ByVal inDy As Double, _
                                        ByVal inDz As Double)
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                ' Calling through the array element changes the stored entry itself, not a copy,
                ' which is why the loops index DimLines(i) directly.
                DimLines(i).Move(inDx, inDy, inDz)
            Next
        End If
    End Sub
    Public Sub Scale(ByVal inDx As Double, _
                    ByVal inDy As Double, _
                    ByVal inDz As Double)
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                DimLines(i).Scale(inDx, inDy, inDz)
            Next
        End If
    End Sub
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer
        ' Count() returns 0 for a Nothing array, so the loop body never runs in that case and
        ' never indexes a missing array.
        For i = 1 To Count()
            DimLines(i).RotateAboutZ(inCx, inCy)
        Next
    End Sub
    ''' <summary>
    ''' inBound is passed ByRef and each Alive entry widens it; dead entries are left out so removed
    ''' lines do not enlarge the extent.
    ''' </summary>
    Public Overloads Sub UpdateBounds3D(ByRef inBound As sBounds3D, _
                                        Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                If DimLines(i).Alive Then DimLines(i).UpdateBounds3D(inBound, CoordType)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The default here is Projected, while a single sGMDimLine defaults to Model, so the
    ''' coordinates used by default depend on which level is called.
    ''' </summary>
    Public Overloads Sub UpdateBounds2D(ByRef inBound As sBounds2D, _
                                        Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected)
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                If DimLines(i).Alive Then DimLines(i).UpdateBounds2D(inBound, CoordType)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs on every entry, Alive or not, so a line that is made Alive again still has projected
    ''' coordinates matching its model ones.
    ''' </summary>
    Public Sub CopyModelToProj()
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                DimLines(i).CopyModelToProj()
            Next
        End If
    End Sub
    Public Overloads Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                DimLines(i).TransformByMatrix(inMat)
            Next
        End If
    End Function
    Public Overloads Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                DimLines(i).ProjectByMatrix(inMat)
            Next
        End If
    End Function

    Public Overloads Function Draw2D(ByVal inPaper As System.Drawing.Graphics, _
            ByVal inPen As System.Drawing.Pen, _
            ByVal inBrush As System.Drawing.Brush, _
            ByVal inViewer As cGraphicViewerGDI, _
            Optional ByVal SetDrawProps As Boolean = True) As Boolean
        Dim i As Integer
        If DimLines IsNot Nothing Then
            For i = 1 To DimLines.GetUpperBound(0)
                ' Both Alive and DrawProps.Visible must hold; each entry draws through its own
                ' Draw2D with the shared viewer.
                If DimLines(i).Alive And DimLines(i).DrawProps.Visible Then
                    DimLines(i).Draw2D(inPaper, inViewer)
                End If
            Next
        End If
    End Function
    Public Function SelectInRect2D(ByVal inX1 As Double, ByVal inY1 As Double, _
                                    ByVal inX2 As Double, ByVal inY2 As Double, _
                                    Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As sGMLines

    End Function
    Public Function SelectAtPoint2D(ByVal inX As Double, ByVal inY As Double) As sGMLines

    End Function
    'added 5-28-07
    Public Sub ClearSelection()
        Dim i As Integer
        If DimLines IsNot Nothing Then
            ' Resets every entry, including ones that are not Alive.
            For i = 1 To DimLines.GetUpperBound(0)
                DimLines(i).Selected = False
            Next
        End If
    End Sub
    Public Function WriteToXML(ByVal inFileNo As Integer, _
            ByVal inIndent As String) As Boolean
    End Function

End Structure

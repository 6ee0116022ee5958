' Keeps a growable 1-based array of sGMCallOut values and forwards moving, scaling, rotation,
' matrix transformation, projection and model-to-projected copying to each element in turn. Bounds
' updates skip callouts that are not Alive, and drawing also skips invisible ones. Index 0 is
' never visited by the loops, and Count reports the upper bound. Because this is a structure,
' assigning it copies only the array reference, so Duplicate builds a copy with its own array and
' duplicated elements.
Imports System.Drawing

Public Structure sGMCallOuts
    Dim Callouts() As sGMCallOut
#Region "Initialization"

    ''' <summary>
    ''' Creates slots 0 through inCount, so Count immediately returns inCount even though every
    ''' element still holds its default value.
    ''' </summary>
    Sub New(ByVal inCount As Integer)
        ReDim Callouts(inCount)
    End Sub

#End Region
#Region "Overloaded Properties and Methods"

    ''' <summary>
    ''' A missing array counts as zero, so loops bounded by Count run no iterations.
    ''' </summary>
    Public Function Count() As Integer
        If Callouts IsNot Nothing Then
            Return Callouts.GetUpperBound(0)
        End If
        Return 0
    End Function

    Default Public Property Item(ByVal Index As Integer) As sGMCallOut
        Get
            ' An out-of-range read returns Nothing, which for a structure type is its default
            ' value rather than an error.
            If Index > 0 And Index <= Count() Then
                Return Callouts(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As sGMCallOut)
            If Index > 0 And Index <= Count() Then
                Callouts(Index) = Value
            ElseIf Index >= 0 Then
                ' Writing past Count grows the array up to Index and leaves any gap slots at their
                ' default. For example, with Count 3, setting Item(6) gives slots 0 to 6 with
                ' slots 4 and 5 empty. Negative indexes are ignored.
                If Callouts Is Nothing OrElse Index > Count() Then ReDim Preserve Callouts(Index)
                Callouts(Index) = Value
            End If
        End Set
    End Property

#End Region
#Region "Commands"

    Public Function Duplicate() As sGMCallOuts
        Dim i As Integer

        ' Assigning Me copies every field, and the array is then replaced so the copy shares no
        ' array with the original.
        Duplicate = Me
        If Not Callouts Is Nothing Then
            Dim n As Integer
            n = Callouts.GetUpperBound(0)
            ReDim Duplicate.Callouts(n)
            For i = 1 To n
                With Duplicate
                    .Callouts(i) = Callouts(i).Duplicate
                End With
            Next i
        End If

    End Function


    ''' <summary>
    ''' Expects a 1-based source array, and its index 0 is not copied. New items go after the
    ''' existing ones. For example, three existing callouts plus an incoming upper bound of 2 fill
    ''' slots 4 and 5.
    ''' </summary>
    Public Sub AddDCallouts(ByVal inLins() As sGMCallOut)
        Dim n, nOld, i As Integer
        n = inLins.GetUpperBound(0)
        If Callouts Is Nothing Then
            ReDim Callouts(n)
            nOld = 0
        Else
            nOld = Callouts.GetUpperBound(0)
            ReDim Preserve Callouts(nOld + n)
        End If
        For i = 1 To n
            Callouts(nOld + i) = inLins(i)
        Next i
    End Sub
    ''' <summary>
    ''' The first call creates slots 0 and 1 and fills slot 1. Each later call grows the array by
    ''' one with ReDim Preserve.
    ''' </summary>
    Public Sub AddCallout(ByVal inLin As sGMCallOut)
        Dim n As Integer

        If Callouts Is Nothing Then
            n = 1
            ReDim Callouts(n)
        Else
            n = Callouts.GetUpperBound(0) + 1
            ReDim Preserve Callouts(n)
        End If
        Callouts(n) = inLin

    End Sub

    Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        If Me.Callouts IsNot Nothing Then
            Dim n As Integer
            Dim i As Integer
            n = Callouts.GetUpperBound(0)
            For i = 1 To n
                Callouts(i).Move(inDx, inDy, inDz)
            Next

        End If
    End Sub
    Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        If Me.Callouts IsNot Nothing Then
            Dim n As Integer
            Dim i As Integer
            n = Callouts.GetUpperBound(0)
            For i = 1 To n
                Callouts(i).Scale(inDx, inDy, inDz)
            Next

        End If
    End Sub
    ''' <summary>
    ''' The loop is bounded by Count, so an empty collection is handled without a separate Nothing
    ''' check.
    ''' </summary>
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer
        For i = 1 To Count()
            Callouts(i).RotateAboutZ(inCx, inCy)
        Next i

    End Sub
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        If Me.Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Me.Callouts.GetUpperBound(0)
            For i = 1 To n
                If Me.Callouts(i).Alive Then
                    Me.Callouts(i).UpdateBounds3D(inBound, CoordType)
                End If
            Next
        End If
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected)
        If Me.Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Me.Callouts.GetUpperBound(0)
            For i = 1 To n
                If Me.Callouts(i).Alive Then
                    Me.Callouts(i).UpdateBounds2D(inBound, CoordType)
                End If
            Next
        End If
    End Sub

    Public Sub CopyModelToProj()
        If Me.Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Me.Callouts.GetUpperBound(0)
            For i = 1 To n
                Me.Callouts(i).CopyModelToProj()
            Next
        End If

    End Sub
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean

        If Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Callouts.GetUpperBound(0)
            For i = 1 To n
                Callouts(i).TransformByMatrix(inMat)
            Next
        End If
    End Function

    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        If Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Callouts.GetUpperBound(0)
            For i = 1 To n
                Callouts(i).ProjectByMatrix(inMat)
            Next
        End If
    End Function


    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inPen As Pen, ByVal inBrush As Brush, _
                ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True) As Boolean

        If Me.Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Me.Callouts.GetUpperBound(0)
            For i = 1 To n

                ' A callout is drawn only when it is both Alive and visible. Each one draws itself
                ' using the viewer.
                If Me.Callouts(i).Alive And Me.Callouts(i).DrawProps.Visible Then
                    Me.Callouts(i).Draw2D(inPaper, inViewer)
                End If
            Next
        End If

    End Function

    Public Function SelectInRect2D(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As sGMLines

    End Function

    Public Function SelectAtPoint2D(ByVal inX As Double, ByVal inY As Double) As sGMLines

    End Function
    ''' <summary>
    ''' Clears the Selected flag on every callout, whether it is alive or not.
    ''' </summary>
    Public Sub ClearSelection()
        If Me.Callouts IsNot Nothing Then
            Dim n, i As Integer
            n = Me.Callouts.GetUpperBound(0)
            For i = 1 To n
                Me.Callouts(i).Selected = False
            Next
        End If

    End Sub


#End Region
#Region "Save and Read"

    Public Function WriteToXML(ByVal inFileNo As Integer, ByVal inIndent As String) As Boolean

    End Function

#End Region

End Structure

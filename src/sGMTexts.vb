' Represents placed text labels and a collection of them that starts at index 1. An sGMText
' anchors its string at a single point, and its move, scale, rotate, projection and bounds
' operations all act on that point, while Angle, alignment and TextProps describe how it is drawn.
' sGMTexts keeps its entries from index 1 with slot 0 spare, and its Count allocates that spare
' slot when the array is Nothing, so every loop and AddTexts can run on an empty collection.
' Bounds skip entries that are not Alive, and drawing also skips texts whose TextProps are not
' visible.
Option Explicit On
Public Structure sGMText
    Dim Text As String
    Dim Point As sGMPoint
    Dim Angle As Double
    Dim LToR As Boolean
    Dim VAlign As VerAlignTypes
    Dim HAlign As HorAlignTypes
    Dim TextProps As sTextProperties
    Dim MembTag As String
    Dim Alive As Boolean
    Dim Selected As Boolean
    Dim DispTag As String '//added 05/18/07
    ''' <summary>
    ''' Places the text at the midpoint of inLine with the line's angle about Z, so the label
    ''' follows the line it describes; HAlign, LToR and TextProps keep their defaults, and Alive is
    ''' set True so the label counts in bounds and drawing.
    ''' </summary>
    Public Sub New(ByVal inText As String, ByVal inLine As sGMLine, ByVal inDispTag As String, Optional ByVal inVAlign As VerAlignTypes = VerAlignTypes.FullAuto)
        Angle = inLine.GetAngleAboutZ()
        Point = inLine.GetMidPoint()
        VAlign = inVAlign
        Text = inText
        DispTag = inDispTag
        Alive = True
    End Sub
    Public Function Duplicate() As sGMText
        Dim Temp As New sGMText
        ' Temp = Me replaces the new instance with a field-by-field copy of this one.
        Temp = Me
        Return Temp
    End Function
    Public Sub CopyModelToProj()
        Point.CopyModelToProj()
    End Sub
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Point.ProjectByMatrix(inMat)
    End Function
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Point.TransformByMatrix(inMat)
    End Function
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Point.UpdateBounds3D(inBound, CoordType)
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Point.UpdateBounds2D(inBound, CoordType)
    End Sub
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
    End Function
    Public Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Point.Scale(inDX, inDy, inDz)
    End Sub
    Public Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        Point.Move(inDX, inDy, inDz)
    End Sub
    ''' <summary>
    ''' Only the anchor point rotates about (CX, CY); Angle keeps its value.
    ''' </summary>
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        Point.RotateAboutZ(CX, CY)
    End Function
End Structure
Public Structure sGMTexts
    Dim Texts() As sGMText
    Dim Tag As String
    ''' <summary>
    ''' Side effect: a Nothing array becomes one with only the spare slot 0, so later calls and
    ''' ReDim Preserve find an array; the result is 0 either way.
    ''' </summary>
    Public Function Count() As Integer
        If Texts IsNot Nothing Then
            Return Texts.GetUpperBound(0)
        Else
            Dim UB As Integer = -1
            ReDim Texts(UB + 1)
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Index is untyped and goes straight to the array; entries run from 1 to Count().
    ''' </summary>
    Default Public Property Item(ByVal Index) As sGMText
        Get
            Return Texts(Index)
        End Get
        Set(ByVal value As sGMText)
            Texts(Index) = value
        End Set
    End Property
    Public Function Duplicate() As sGMTexts
        Dim UB As Integer
        Dim Temp As New sGMTexts
        Temp = Me
        If Texts IsNot Nothing Then
            UB = Texts.GetUpperBound(0)
            ' A fresh array keeps the copy from sharing the original's storage after Temp = Me
            ' copied the reference.
            ReDim Temp.Texts(UB)
            For Ind As Integer = 1 To UB
                Temp.Texts(Ind) = Texts(Ind).Duplicate
            Next
        End If
        Return Temp
    End Function
    ''' <summary>
    ''' Appends inAr(1..newub) after the last entry and skips inAr(0); Count() runs first, so an
    ''' empty collection has an array before ReDim Preserve. Example: 2 existing texts plus an array
    ''' of upper bound 3 give upper bound 5.
    ''' </summary>
    Public Sub AddTexts(ByVal inAr() As sGMText)
        Dim newub As Integer = inAr.GetUpperBound(0)
        Dim ub As Integer = Count()
        ReDim Preserve Texts(ub + newub)
        For Ind As Integer = 1 To newub
            Texts(ub + Ind) = inAr(Ind)
        Next
    End Sub
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).Move(inDx, inDy, inDz)
        Next
    End Sub
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double, ByVal inDz As Double)
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).Scale(inDx, inDy, inDz)
        Next
    End Sub
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double) 'added 5-22-07
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).RotateAboutZ(inCx, inCy)
        Next
    End Sub
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        For i = 1 To Count()
            If Texts(i).Alive Then Texts(i).UpdateBounds3D(inBound, CoordType)
        Next
    End Sub
    ''' <summary>
    ''' The default here is Projected, while a single sGMText defaults to Model.
    ''' </summary>
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected)
        Dim i As Integer
        For i = 1 To Count()
            If Texts(i).Alive Then Texts(i).UpdateBounds2D(inBound, CoordType)
        Next
    End Sub
    ''' <summary>
    ''' Runs on every entry, Alive or not.
    ''' </summary>
    Public Sub CopyModelToProj()
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).CopyModelToProj()
        Next
    End Sub
    Public Overloads Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).TransformByMatrix(inMat)
        Next
    End Function
    Public Overloads Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        For i = 1 To Count()
            Texts(i).ProjectByMatrix(inMat)
        Next
    End Function
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inPen As System.Drawing.Pen, ByVal inBrush As System.Drawing.Brush, ByVal inViewer As cGraphicViewerGDI, Optional ByVal SetDrawProps As Boolean = True, Optional ByVal DrawInvisible As Boolean = False) As Boolean
        Dim i As Integer
        For i = 1 To Count()
            ' Both Alive and TextProps.Visible must hold; SetDrawProps and DrawInvisible go to
            ' each text unchanged.
            If Texts(i).Alive And Texts(i).TextProps.Visible Then Texts(i).Draw2D(inPaper, inViewer, SetDrawProps, DrawInvisible)
        Next
    End Function
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMPlines
    End Function
    Public Sub ClearSelection()
        Dim i As Integer
        ' Resets every entry from 1, including ones that are not Alive.
        For i = 1 To Count()
            Texts(i).Selected = False
        Next
    End Sub
End Structure

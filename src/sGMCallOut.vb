' Holds one callout: a marker point, a text anchor and a set of points, plus the flags and tags
' that control how it is drawn and edited. Each geometric operation is passed on to those parts in
' turn, and the MovePoints and ScalePoints flags decide whether Points takes part. The bounds
' updates read only the marker point, so a callout's extent comes from MarkPt alone.
Option Explicit On
Public Structure sGMCallOut
    Dim MarkPt As sGMPoint
    Dim TextPt As sGMText
    Dim Points As sGMPoints
    Dim COType As CallOutTypes
    Dim MarkType As DimMarkerTypes
    Dim DrawProps As sDrawProperties
    Dim MembTag As String
    Dim DispTag As String '//added 05/18/07
    Dim ScalePoints As Boolean
    Dim MovePoints As Boolean
    Dim ShowMarkOn As String 'A,B,C,D //5/24/07
    Dim Alive As Boolean
    Dim Selected As Boolean
    Dim Tag As String

    ''' <summary>
    ''' Returning Me from a structure gives a field-by-field copy; any field of reference type
    ''' inside it is shared with the original rather than copied.
    ''' </summary>
    Public Function Duplicate() As sGMCallOut
        Return Me
    End Function
    ''' <summary>
    ''' MarkPt and the text anchor always move. Points moves only when MovePoints is set.
    ''' </summary>
    Public Sub Move(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        MarkPt.Move(inDX, inDy, inDz)
        TextPt.Point.Move(inDX, inDy, inDz)
        If MovePoints Then Points.Move(inDX, inDy, inDz) 'MovePoints ADDED 7/3/07
    End Sub
    ''' <summary>
    ''' Points are scaled only when ScalePoints is set; otherwise only the mark and the text anchor
    ''' change.
    ''' </summary>
    Public Sub Scale(ByVal inDX As Double, ByVal inDy As Double, ByVal inDz As Double)
        MarkPt.Scale(inDX, inDy, inDz)
        TextPt.Point.Scale(inDX, inDy, inDz)
        If ScalePoints Then Points.Scale(inDX, inDy, inDz)
    End Sub
    ''' <summary>
    ''' The ScalePoints flag, not MovePoints, decides whether Points rotate.
    ''' </summary>
    Public Function RotateAboutZ(ByRef CX As Double, ByRef CY As Double)
        MarkPt.RotateAboutZ(CX, CY)
        TextPt.Point.RotateAboutZ(CX, CY)    'ADDED 10-BTH-07
        If ScalePoints Then Points.RotateAboutZ(CX, CY)
    End Function
    ''' <summary>
    ''' Copies model to projected coordinates for all three parts with no flag check, so Points
    ''' stays in step even when it was not moved or scaled.
    ''' </summary>
    Public Sub CopyModelToProj()
        MarkPt.CopyModelToProj()
        TextPt.Point.CopyModelToProj()
        Points.CopyModelToProj()
    End Sub
    Public Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
    End Function
    Public Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
    End Function
    ''' <summary>
    ''' Only MarkPt contributes, so the text anchor and Points never widen the bounds.
    ''' </summary>
    Public Sub UpdateBounds3D(ByRef inBound As sBounds3D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        MarkPt.UpdateBounds3D(inBound, CoordType)
    End Sub
    Public Sub UpdateBounds2D(ByRef inBound As sBounds2D, Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        MarkPt.UpdateBounds2D(inBound, CoordType)
    End Sub
    Public Function CheckWithinRectangle2D(ByVal inX1 As Double, ByVal inY1 As Double, _
                                        ByVal inX2 As Double, ByVal inY2 As Double, _
                                        Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Device) As Boolean

    End Function
    Public Function WriteToXML(ByVal inFileNo As Integer, _
                                    ByVal inIndent As String) As Boolean
    End Function
    Public Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
    End Function
End Structure

''' <summary>
''' Holds grid lines as value records, each with a caption, direction, two coordinates, end points
''' and display flags, kept in a 1-based array that grows by one on each Add. AddNew builds a line
''' with default flags through the sGmGridLine constructor and appends it through Add. Duplicate on
''' the collection calls each line's Duplicate, so the end points are duplicated as well.
''' </summary>
Public Structure sGmGridLine
    Dim IDName As String
    Dim Caption As String
    Dim Direction As String 'x, y, r
    Dim Cord1 As Double 'either line number or radius
    Dim Cord2 As Double 'either Angle or #
    Dim StartPt As sGMPoint
    Dim EndPt As sGMPoint
    Dim Bubble As String 'start or end
    Dim Snap As Boolean
    Dim Glue As Boolean
    Dim GridType As String 'primary or secondary
    Dim Selctable As Boolean 'can it be selected
    Dim Selected As Boolean 'is it currently selected
    Dim Deletable As Boolean 'can it be deleted
    Dim Alive As Boolean
    Dim Tag As String
    Sub New(ByVal inCap As String, ByVal inDir As String, ByVal inCord1 As Double, _
                           ByVal inCord2 As Double)
        Caption = inCap : Direction = inDir
        Cord1 = inCord1 : Cord2 = inCord2
        ' A new line starts with its bubble at the start, snapping on, gluing off, and set as
        ' selectable, deletable, alive and primary.
        Bubble = "Start" : Snap = True : Glue = False
        Selctable = True : Deletable = True : Alive = True
        GridType = "Primary"
    End Sub 'New

    Function Duplicate() As sGmGridLine
        Duplicate = Me

        Duplicate.StartPt = Me.StartPt.Duplicate
        Duplicate.EndPt = Me.EndPt.Duplicate
    End Function
End Structure
Public Structure sGmGridLines
    Dim IDName As String
    Dim Lines() As sGmGridLine
    Dim Tag As String
    Sub New(ByVal inCount As Integer)
        'generates the live size grid lines array
        ReDim Lines(inCount)
    End Sub
    ''' <summary>
    ''' Grows the array by one on each call with ReDim Preserve. Starting from Nothing, the first
    ''' line goes to index 1, leaving slot 0 unused, the same as after New. The return value is a
    ''' separate copy of the structure, so changing it does not change the stored line.
    ''' </summary>
    Function Add(ByRef inLine As sGmGridLine) As sGmGridLine
        Dim LastLine As Integer
        If Lines Is Nothing Then
            LastLine = 1
            ReDim Lines(LastLine)
        Else
            LastLine = Lines.GetUpperBound(0) + 1
            ReDim Preserve Lines(LastLine)
        End If
        Lines(LastLine) = inLine
        Return inLine
    End Function
    Function AddNew(ByVal inCap As String, ByVal inDir As String, ByVal inCord1 As Double, _
                           ByVal inCord2 As Double) As sGmGridLine
        Dim NewLine As New sGmGridLine(inCap, inDir, inCord1, inCord2)
        AddNew = Add(NewLine)
    End Function
    Function Duplicate() As sGmGridLines
        Duplicate = Me
        ' A collection with no array is returned as a plain value copy.
        If Lines Is Nothing Then Return Duplicate
        Dim LastL As Integer = Lines.GetUpperBound(0)
        Duplicate.Lines = Nothing
        ReDim Duplicate.Lines(LastL)

        For ii As Integer = 1 To LastL
            Duplicate.Lines(ii) = Me.Lines(ii).Duplicate
        Next ii

    End Function

End Structure

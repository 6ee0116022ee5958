''' <summary>
''' Holds a page's width and height, plus an optional grid given as a spacing and a count along each
''' axis.
''' </summary>
Public Structure sPageSetup
    Public Width As Double
    Public Height As Double
    Public GridX As Double
    Public GridY As Double
    Public GridNX As Integer
    Public GridNY As Integer

    ''' <summary>
    ''' This constructor leaves the grid spacing and counts at zero.
    ''' </summary>
    Public Sub New(ByVal inW As Double, ByVal inH As Double)
        Width = inW
        Height = inH
    End Sub

    ''' <summary>
    ''' Assigns each argument unchanged to the matching field, in declaration order, with no range
    ''' or sign checks.
    ''' </summary>
    Public Sub New(ByVal inW As Double, ByVal inH As Double, ByVal inDx As Double, ByVal inDy As Double, ByVal inNx As Integer, ByVal inNy As Integer)
        Width = inW
        Height = inH
        GridX = inDx
        GridY = inDy
        GridNX = inNx
        GridNY = inNy
    End Sub
End Structure

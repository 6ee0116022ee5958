''' <summary>
''' The constraint applied to the next point drawn in the viewer (DrawType) with its values: a
''' fixed length and/or angle (degrees), or fixed offsets Dx and Dy. AutoOff turns the constraint
''' off after one drawing.
''' </summary>
Public Structure sDrawConstraintData
    Public DrawType As GrDrawContraintTypes
    Public Length As Double
    Public Angle As Double
    Public Dx As Double
    Public Dy As Double
    Public AutoOff As Boolean

    ''' <summary>
    ''' True while a constraint is set.
    ''' </summary>
    Public ReadOnly Property IsActive() As Boolean
        Get
            Return DrawType <> GrDrawContraintTypes.None
        End Get
    End Property
End Structure

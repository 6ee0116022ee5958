''' <summary>
''' A geometric object whose parameterless constructor passes 2 to the cGeometricObject constructor
''' and then calls GenerateFromParameters. The other constructor takes two numbers and three
''' captions that default to X, Y and Z.
''' </summary>
Friend Class cGMOAxisNotation : Inherits cGeometricObject

    Sub New()
        MyBase.New(2)
        GenerateFromParameters()
    End Sub

    Sub New(ByVal inLx As Double, ByVal inBx As Double, _
                          Optional ByVal inCap1 As String = "X", _
                          Optional ByVal inCap2 As String = "Y", _
                          Optional ByVal inCap3 As String = "Z")

    End Sub

    Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, _
                                ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        
    End Function

    Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        
    End Function

End Class

Option Compare Text

Imports CSIDDServicesDLL

Public Class cDetModelUser
    Inherits cDetailedModel

    ''' <summary>
    ''' Starts with a one-slot sub-model array, holding only index 0.
    ''' </summary>
    Public Sub New()
        ReDim mySubModels(0)
    End Sub

End Class

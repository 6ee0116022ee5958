Option Compare Text

Imports CSIDDServicesDLL

Public Class cDetModelUser
    Inherits cDetailedModel

    ''' <summary>
    ''' Starts with a one-slot sub-model array, holding only index 0: the main sub model, which the
    ''' model's loops over its sub models expect to find there.
    ''' </summary>
    Public Sub New()
        ReDim mySubModels(0)
        mySubModels(DetModelTypes.Main) = New cDetailedSubModel("Main", DetModelTypes.Main)
    End Sub

End Class

' Holds one named variable with its variant type and untyped value.
Option Explicit On 
Option Strict On
Friend Class CVariable
	Public Name As String
	Public VarType_Renamed As VariantType
	Public Value As Object
End Class

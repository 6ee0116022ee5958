' A column detailed object; its GetSimilarList returns a one-element array whose only entry is
' Nothing.
Option Compare Text
Public Class cDetObjectColumn
	Inherits cDetailedObject
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal inCap As String)
		Me.Caption = inCap
	End Sub

	Public Overridable Function GetSimilarList() As String()
		Dim strArr(0) As String
		Return strArr
	End Function

End Class

' A beam detailed object that adds only a constructor setting the caption.
Option Compare Text
Public Class cDetObjectBeam
	Inherits cDetailedObject
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal inCap As String)
		Me.Caption = inCap
	End Sub
End Class

''' <summary>
''' Mouse drawing event arguments derived from System.EventArgs, exposing read-only X and Y values
''' and a MouseClicks path property.
''' </summary>
Public Class eaMouseDrawingEventArgs
  Inherits System.EventArgs

  Public Sub New(ByVal inX As Single, ByVal inY As Single)


  End Sub

  Public Property MouseClicks() As sPath2D
    Get
    End Get
    Set(ByVal value As sPath2D)
    End Set
  End Property

  Private myX As Double

  Public ReadOnly Property X() As Double
    Get
      Return myX
    End Get
  End Property

  Private myY As Double

  Public ReadOnly Property Y() As Double
    Get
      Return myY
    End Get
  End Property
End Class

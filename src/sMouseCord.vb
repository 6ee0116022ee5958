''' <summary>
''' One mouse position in the viewer: device pixels (XDev, YDev), drawing coordinates after
''' snapping (X, Y) and before it (XRaw, YRaw), with the button and key held, and whether the
''' position is in use.
''' </summary>
Public Structure sMouseCord
    Public XDev As Integer
    Public YDev As Integer
    Public X As Double
    Public Y As Double
    Public XRaw As Double
    Public YRaw As Double
    Public Active As Boolean
    Public Key As System.Windows.Forms.Keys
    Public Button As System.Windows.Forms.MouseButtons
End Structure

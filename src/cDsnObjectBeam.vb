''' <summary>
''' Adds no members; all behaviour comes unchanged from cDesignedObject.
''' </summary>
Public Class cDsnObjectBeam
    Inherits cDesignedObject

End Class

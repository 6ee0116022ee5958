''' <summary>
''' Member-free subclass of cDesignedObject, using its base behaviour unchanged.
''' </summary>
Public Class cDsnObjectWall
    Inherits cDesignedObject

End Class

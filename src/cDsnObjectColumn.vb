''' <summary>
''' Declares no members of its own and inherits everything from cDesignedObject.
''' </summary>
Public Class cDsnObjectColumn
    Inherits cDesignedObject

End Class

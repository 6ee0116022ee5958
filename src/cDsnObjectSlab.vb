''' <summary>
''' Adds nothing to cDesignedObject; every member is inherited as is.
''' </summary>
Public Class cDsnObjectSlab
    Inherits cDesignedObject

End Class

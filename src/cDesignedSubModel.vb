''' <summary>
''' Detailed object holding one cDesignedObjects collection, created empty per instance and
''' replaceable through DsnObjects.
''' </summary>
Public Class cDesignedSubModel
    Inherits cDetailedObject

    Private myObjs As New cDesignedObjects

    Property DsnObjects() As cDesignedObjects
        Get
            DsnObjects = myObjs
        End Get
        Set(ByVal value As cDesignedObjects)
            myObjs = value
        End Set
    End Property


End Class

''' <summary>
''' Holds three designed sub models, for beams, columns and wall piers. Each is Nothing until
''' assigned.
''' </summary>
Public Class cDesignedModel
    Inherits cDetailedObject

    ''' <summary>
    ''' Backing field for BeamModel; the property reads and writes it with no checks, so a caller
    ''' can also set it back to Nothing.
    ''' </summary>
    Private myBeamModel As cDesignedSubModel
    Private myColModel As cDesignedSubModel
    Private myWallPierModel As cDesignedSubModel

    Property BeamModel() As cDesignedSubModel
        Get
            BeamModel = myBeamModel
        End Get
        Set(ByVal value As cDesignedSubModel)
            myBeamModel = value
        End Set
    End Property

    ''' <summary>
    ''' ColumnModel is backed by myColModel, and its setter replaces any earlier sub model without
    ''' validation.
    ''' </summary>
    Property ColumnModel() As cDesignedSubModel
        Get
            ColumnModel = myColModel
        End Get
        Set(ByVal value As cDesignedSubModel)
            myColModel = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other two properties, the setter accepts any value, Nothing included.
    ''' </summary>
    Property WallPierModel() As cDesignedSubModel
        Get
            WallPierModel = myWallPierModel
        End Get
        Set(ByVal value As cDesignedSubModel)
            myWallPierModel = value
        End Set
    End Property


End Class

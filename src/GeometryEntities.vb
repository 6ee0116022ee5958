''' <summary>
''' Declares three classes that derive from cBaseObject. The first two add no members. The third
''' keeps point, line and area collections in private fields that its empty constructor never sets.
''' </summary>
Public Class cGeomEntity
    Inherits cBaseObject

#Region "Attributes"

#End Region

#Region "Constructors & Destructors"

#End Region

#Region "Methods"
    ' Methods
#End Region

End Class
Public Class cGeomEntities
    Inherits cBaseObject

#Region "Attributes"

#End Region

#Region "Constructors & Destructors"

#End Region

#Region "Methods"
    ' Methods
#End Region

End Class
Public Class cGeomEntitiesSpecial
    Inherits cBaseObject

#Region "Attributes"
    ''' <summary>
    ''' These three fields are private, and no code in this class reads or writes them.
    ''' </summary>
    Dim myPoints As sGMPoints
    Dim myLines As sGMLines
    Dim myAreas As sGMAreas
#End Region

#Region "Constructors & Destructors"
    Public Sub New()
    End Sub
#End Region

#Region "Method"

#End Region

End Class

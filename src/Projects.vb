Option Compare Text
Option Explicit On 
Option Strict On
''' <summary>
''' A class-level Dim is private, so derived classes such as cProjectModeler cannot reach myClient.
''' </summary>
Public Class cProject
    Inherits cBaseObject
    ' this is a base class for current open poject
    'this class containes information needed to describe an speciffic project,
    ' such as client which has ordered this object ,
    ' the contractors names and the architector , all the data needed in a project
    Dim myClient As String
End Class
''' <summary>
''' It holds no members beyond those of cBaseObject.
''' </summary>
Public Class cProjects
    Inherits cBaseObject
    'this a collection of projects which is inserted to the database
End Class
''' <summary>
''' myGMModels is private, so neither subclasses nor callers can reach it.
''' </summary>
Public Class cProjectModeler
    Inherits cProject
    ' this ia minature of a project consisting of Geometric models
    ' if project has been decided to be shared via internet or Local Network ,it will be embedded in an stand alone database File
    ' then this project will be exported in download folder in which every aspects of it will be saved , Images , Geometry , Dimentional Domain, Etc..
    Private myGMModels As cGeometricModels

End Class

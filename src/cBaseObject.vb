Option Compare Text
Option Strict On
Option Explicit On

''' <summary>
''' Common base for named objects. Derived classes change ClassCode, ClassName and XMLTag after
''' MyBase.New has set these defaults.
''' </summary>
Public Class cBaseObject

    Private myName As String
    Private myClassCat As String 'groups classes together
    Private myClassName As String 'Defines the class Name (Hierarchy)
    Private myClassCode As String
    Private myUserID As String
    Private myCaption As String
    Private myDesc As String
    Private myAlive As Boolean
    Private myXMLTag As String
    ''' <summary>
    ''' Holds a reference to the given object, so changes made to that object are seen through Tag.
    ''' </summary>
    Private myTag As Object 'pointer for linkage

    ''' <summary>
    ''' Creates a new instance of a basic base object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        myClassCode = "Base"
        myClassName = "BaseObject"
        myAlive = True
        ' Runs inside the base constructor, before any derived constructor body, so
        ' GenerateUniqueObjectID receives Me with derived fields not yet set. The result can later
        ' be replaced through IDName.
        myName = cApp.GenerateUniqueObjectID(Me)
        myXMLTag = "BaseObject"
    End Sub

#Region "Basic Data Items"

    ''' <summary>
    ''' Gets or sets the Object Identification. This can be arbitrary, however it must 
    ''' be unique within the scope of its collection.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDName() As String
        Get
            Return myName
        End Get
        Set(ByVal Value As String)
            myName = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a reference indicator such as a plan Or Key.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Caption() As String
        Get
            Return myCaption
        End Get
        Set(ByVal Value As String)
            myCaption = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the optional Description information
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Description() As String
        Get
            Return myDesc
        End Get
        Set(ByVal Value As String)
            myDesc = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets the existance boolean on the item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Alive() As Boolean
        Get
            Return myAlive
        End Get
        Set(ByVal Value As Boolean)
            myAlive = Value
        End Set
    End Property
#End Region
#Region "Class name & Code"

    ''' <summary>
    ''' Gets or sets the Class Category name for GUI organization of classes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClassCategory() As String
        Get
            ' When the category is unset, ClassName is used. Nothing equals "" under VB string
            ' comparison, so a never-set category also falls back. The fallback is stored here, so
            ' changing ClassName after the first read leaves the category unchanged.
            If myClassCat = "" Then
                myClassCat = myClassName
            End If
            Return myClassCat
        End Get
        Set(ByVal Value As String)
            myClassCat = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the fully qualified class structure to get this object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClassName() As String
        Get
            Return myClassName
        End Get
        Set(ByVal Value As String)
            myClassName = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets a special ID for the Class
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClassCode() As String
        Get
            Return myClassCode
        End Get
        Set(ByVal Value As String)
            myClassCode = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Gets or sets the tag name used for this object's XML storage
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XMLTag() As String
        Get
            Return myXMLTag
        End Get
        Set(ByVal Value As String)
            myXMLTag = Value
        End Set
    End Property
    ''' <summary>
    ''' Generic pointer for unforeseen linkage
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tag() As Object
        Get
            Return myTag
        End Get
        Set(ByVal Value As Object)
            myTag = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes the object's self to a XML file
    ''' </summary>
    ''' <param name="inFile">XML File Reference</param>
    ''' <param name="inTabs">Tabs counter</param>
    ''' <returns>Boolean valid write</returns>
    ''' <remarks></remarks>
    Public Overridable Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

    End Function
    ''' <summary>
    ''' Gets the object stored information from a XML File.  This
    ''' process assumes the Opening Tag has been read from the stream.
    ''' </summary>
    ''' <param name="inFile">XML File Reference</param>
    ''' <param name="inEndTag">String End Tag Reference</param>
    ''' <returns>Boolean success</returns>
    ''' <remarks>The way to use this function is If x.ReadFromXML(MyFile,"ENDTAG") Then...</remarks>
    Public Overridable Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean

    End Function
    ''' <summary>
    ''' Creates a new instance of this object without the collection items
    ''' </summary>
    ''' <returns>cBaseObject new instance</returns>
    ''' <remarks>This Function just creates the new instance but does
    ''' not call CopyValues.</remarks>
    Public Overridable Function Clone() As cBaseObject

    End Function

    ''' <summary>
    ''' Creates a NEW instance of this object and only populates the differences
    ''' </summary>
    ''' <param name="inObj">cbaseObject Given Object</param>
    ''' <returns>cBaseObject new instance</returns>
    ''' <remarks></remarks>
    Public Overridable Function Difference(ByVal inObj As cBaseObject) As cBaseObject
    End Function

End Class 'End Class cBaseObject

Option Compare Text
Option Strict On
Option Explicit On

''' <summary>
''' The cBaseCollection class provides the base functionality for collections in The NA library.
''' </summary>
''' <remarks>
''' This can be overridden by the developer to make strongly typed collections
''' but otherwise is a base supplier of functionality.
''' </remarks>
Public Class cBaseCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Unlike cBaseObject, no IDName is generated for a collection. It stays Nothing until it is
    ''' assigned.
    ''' </summary>
    Private myName As String
    Private myType As String
    Private myCaption As String
    Private myDesc As String
    Private myAlive As Boolean
    Private myXMLTag As String
    Private myClassName As String
    Private myClassCode As String
    ''' <summary>
    ''' Protected so derived collections can adjust it directly. It counts successful adds and is
    ''' not the number of items held.
    ''' </summary>
    Protected mySerialCount As Integer

    ''' <summary>
    ''' Creates a new instance of the cBaseCollection List Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        myClassCode = "Collection"
        myClassName = "BaseCollection"
        myAlive = True
        myXMLTag = "BaseCollection"
    End Sub

    'IDName and code
#Region "Data Properties"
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
    ''' A serial count on adds
    ''' this ensures unique id names
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SerialCount() As Integer
        Get
            Return mySerialCount
        End Get
        Set(ByVal Value As Integer)
            mySerialCount = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the type of objects that can be stored in this collection.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjectType() As String
        Get
            Return myType
        End Get
        Set(ByVal Value As String)
            myType = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a reference indicator such as a plan Or Key.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Caption() As String
        Get
            Return myCaption
        End Get
        Set(ByVal Value As String)
            myCaption = Value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the status of on or off of the collection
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
    ''' Returns the number of Alive items in the collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AliveCount() As Integer
        Get
            Dim cnt As Integer
            Dim i As Integer

            cnt = 0
            For i = 0 To Count - 1
                ' Me(i) goes through Item, which casts each entry to cBaseObject. An entry of
                ' another type throws InvalidCastException. An empty collection gives 0.
                If Me(i).Alive Then
                    cnt = cnt + 1
                End If
            Next

            Return cnt
        End Get
    End Property
#End Region
#Region "Functions"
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
#End Region
#Region "Collection Functionality"
    ' A collection class is really a wrapper to the contained collection class.
    ' This lets you add functionality or behavior that doesn't already exist
    ' in the contained collection, or modify the behavior of existing functions.

    ' The collection classes in VB - Collection and Array - are good suppliers of a
    ' decent amount of functionality. You can write a collection class that encapsulates
    ' another collection as a data member, and expose properties and functions that
    ' call through to the contained collection. You get whatever members you feel are
    ' important, you say how to manipulate the collection, and you let the existing
    ' collection handle the details of storing the members.


    ' Usually, when building a collection class, you want to scope it to be a
    ' collection of a certain type. You trade off the flexibility of the more
    ' general-purpose collection classes (Collection and Array) for the clarity of
    ' scoped code. You know the type of the objects just by looking at the type
    ' of the collection.

    ' You can create collections by encapsulating an existing collection class
    ' in the .NET Framework

    ' Tricks: in the .NET Framework  these three namespaces host several 
    'Collections, for example the System.Collections namespace hosts
    ' ArrayList, Hashtable, SortedList, Stack, etc.
    ' The System.Collections.Specialized namespace hosts HybridDictionary,
    ' ListDictionary, NameObjectCollectionBase, NameObjectCollection,
    ' NameValuesCollection, idctionaryBase, Queue, Specialized, StringDictionary,
    ' StringCollection, StringEnumerator.  The system.collections.objectmodel
    ' namespace hosts Collection and ReadOnlyCollection

    ' In This class we will implement our collection through the System.Collections.CollectionBase

    ''' <summary>
    ''' Creates a deep copy of the collection
    ''' </summary>
    ''' <param name="inCloneMembers">Clones the members as well</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function Clone(ByVal inCloneMembers As Boolean) As cBaseCollection

    End Function
    ''' <summary>
    ''' Adds a item to the collection and returns the object
    ''' </summary>
    ''' <param name="inObj">cBaseObject Given object</param>
    ''' <param name="inKey">string optional key (future use)</param>
    ''' <returns>cBaseObject object added
    ''' </returns>
    ''' <remarks></remarks>
    Public Overridable Function Add(ByVal inObj As cBaseObject, Optional ByVal inKey As String = "") As cBaseObject
        'you could add a key here
        List.Add(inObj)
        ' Incremented only after List.Add returns. CollectionBase rejects Nothing with
        ' ArgumentNullException, so a failed add leaves the count unchanged. Removals never
        ' decrement it: after 3 adds and 1 remove, Count is 2 and SerialCount is 3.
        SerialCount = SerialCount + 1
        Return inObj
    End Function
    ''' <summary>
    ''' Add a new cBaseObject to the Collection and return the object reference
    ''' </summary>
    ''' <returns>cBaseObject new object</returns>
    ''' <remarks></remarks>
    Public Overridable Function AddNew(Optional ByVal inKey As String = "") As cBaseObject
        ' Always creates a plain cBaseObject, not a derived type. Its IDName comes from the
        ' cBaseObject constructor, not from inKey or SerialCount.
        Dim tmpObj As New cBaseObject
        List.Add(tmpObj)
        SerialCount = SerialCount + 1
        Return tmpObj
    End Function
    ''' <summary>
    ''' Deletes a collection item from a given index
    ''' </summary>
    ''' <param name="Index">Integer item index</param>
    ''' <remarks></remarks>
    Public Overridable Sub Remove(ByVal Index As Integer)
        'you could check for item existance here and provide an error response
        If Index > (Count - 1) Or Index < 0 Then

        Else
            ' Indexes outside 0 to Count - 1 are ignored without error, including any index on an
            ' empty collection. RemoveAt moves every later item down one place.
            List.RemoveAt(Index)
        End If

        'this saves code on the part of the caller
        'it is up to the program construction or how much 
        'trust is put in the hands of your end users to provide this kind of user friendliness

        'alternatively you could make this a function or have it pass back
        'a ZENLELIX response class object for the end use to handle
    End Sub


    ''' <summary>
    ''' Returns a object item using the item index
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>This function is the DEFAULT Property of the class</remarks>
    Default Public Overridable ReadOnly Property Item(ByVal Index As Integer) As cBaseObject
        Get
            ' Unlike Remove and SetItem, there is no range check here. An index outside 0 to Count
            ' - 1 throws ArgumentOutOfRangeException from the underlying list.
            Return DirectCast(List.Item(Index), cBaseObject)
        End Get
    End Property
    ''' <summary>
    ''' Find an Item in the collection by the Caption
    ''' </summary>
    ''' <param name="inCap">String caption to search</param>
    ''' <returns>cBaseObject Given Object</returns>
    ''' <remarks>This is the first item found</remarks>
    Public Overridable Function FindByCaption(ByVal inCap As String) As cBaseObject
        Dim i As Integer

        ' Option Compare Text makes the match case-insensitive, so "Plan A" finds "PLAN A". When
        ' nothing matches, or the collection is empty, the function returns Nothing.
        For i = 0 To Count - 1
            If Me(i).Caption = inCap Then
                Return DirectCast(List.Item(i), cBaseObject)
            End If
        Next i
    End Function
    ''' <summary>
    ''' Searches for a item in the collection by its ID 
    ''' </summary>
    ''' <param name="inID">String Given ID Name</param>
    ''' <returns>cBaseObject Given Object</returns>
    ''' <remarks>This is the first item found</remarks>
    Public Overridable Function FindByIDName(ByVal inID As String) As cBaseObject
        Dim i As Integer
        For i = 0 To Count - 1
            ' Case-insensitive under Option Compare Text, so IDs that differ only by case count as
            ' the same ID for this lookup. Returns Nothing when there is no match.
            If Me(i).IDName = inID Then
                Return DirectCast(List.Item(i), cBaseObject)
            End If
        Next i
    End Function
    ''' <summary>
    ''' Set an Item in the collection by Index
    ''' </summary>
    ''' <param name="Index">Integer value for the array position</param>
    ''' <param name="inObj">cBaseObject given item</param>
    ''' <remarks></remarks>
    Public Overridable Sub SetItem(ByVal Index As Integer, ByVal inObj As cBaseObject)
        ' Replaces an existing item only. Index = Count is rejected, so this cannot append. An
        ' out-of-range index is ignored. SerialCount is not changed.
        If Index >= 0 And Index < Count Then
            List.Item(Index) = inObj
        End If
    End Sub
    ''' <summary>
    ''' Inserts or adjusts an item in the collection
    ''' </summary>
    ''' <param name="Index">Integer index for the given object</param>
    ''' <param name="inObj">cBaseObject0 given item</param>
    ''' <remarks></remarks>
    Public Overridable Sub InsertItemAfter(ByVal Index As Integer, ByVal inObj As cBaseObject)
        ' Index must name an existing item, so nothing is inserted into an empty collection and
        ' nothing can go before item 0. With Count = 3 and Index = 2, the item lands at 3, the
        ' end. SerialCount is not incremented here, unlike Add.
        If Index >= 0 And Index < Count Then
            'set the All attribute to the desired value
            List.Insert(Index + 1, inObj)
        End If
    End Sub
    ''' <summary>
    ''' Removes a Member.
    ''' </summary>
    ''' <param name="Index">Index of the item to be removed.</param>
    ''' <remarks></remarks>
    Public Overridable Sub RemoveItemAt(ByVal Index As Integer)
        ' Same range rule as Remove: an out-of-range index is ignored rather than raising an
        ' error.
        If Index >= 0 And Index < Count Then
            List.RemoveAt(Index)
        End If
    End Sub
#End Region

End Class 'End Class cBaseCollection

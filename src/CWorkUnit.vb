Option Compare Text
Option Explicit On 
Option Strict On
''' <summary>
''' Holds caption, label, factor and decimals for one display unit; nothing here converts values.
''' </summary>
Public Class CWorkUnit
    'this is a basic unit modifier , contains Decimal Value For Every Variable inserted to Detailer
    'The main Core of Software Works on SI system, So there is noth way for kech Enetr any parameter in any other system than SI
    'So there is no even in this case
    ' also displaying value in any other system rather than SI can be acheieved using this class
    ' Every WorkUnit has a base unit for example in length measurment, The base unit will be meter,
    ' for each unit one caption ,The caption itself has a Decimal value attached to it for user to decide on his preferede scale

    Private myName As String
    Private myCaption As String
    Private myLabel As String
    Private myFactor As Double
    Private myDecimals As Short
    Private myFormat As String

    ''' <summary>
    ''' Sets every field except myFormat and returns the same instance, so it can be chained
    ''' directly after New.
    ''' </summary>
    Function Create(ByRef name1 As String, ByRef cap1 As String, ByRef Label1 As String, ByRef fact As Double, ByRef decimal1 As Short) As CWorkUnit
        myName = name1
        myCaption = cap1
        myLabel = Label1
        myFactor = fact
        myDecimals = decimal1
        Return Me
    End Function
    Public Property Label() As String
        Get
            Return myLabel
        End Get
        Set(ByVal value As String)
            myLabel = value
        End Set
    End Property
    Public Property Decimals() As Short
        Get
            Return myDecimals
        End Get
        Set(ByVal Value As Short)
            ' No range check; negative values are stored as given.
            myDecimals = Value
        End Set
    End Property
    Public Property Factor() As Double
        Get
            Return myFactor
        End Get
        Set(ByVal Value As Double)
            ' Zero or negative factors are accepted without check.
            myFactor = Value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return myCaption
        End Get
        Set(ByVal Value As String)
            myCaption = Value
        End Set
    End Property
End Class

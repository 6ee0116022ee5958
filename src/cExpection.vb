Option Strict On
Option Explicit On

''' <summary>
''' Exception object built on cBaseObject, so it gets the generated IDName, Alive = True and the
''' base XML and class defaults, plus a severity level.
''' </summary>
Public Class cExpection
    Inherits cBaseObject

    ''' <summary>
    ''' Until Level is set, this holds the ExceptionLevels member whose value is zero.
    ''' </summary>
    Private myLevel As ExceptionLevels
#Region "cExpection: Constructors"
    ''' <summary>
    ''' Creates a new instance of cException Empty
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New
    End Sub

    'loader
    ''' <summary>
    ''' Creates a new instance of cExpection with a Caption
    ''' </summary>
    ''' <param name="inCap">String</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal inCap As String)
        MyBase.New
        ' Set after MyBase.New, so a unique IDName already exists and the caption only labels the
        ' object.
        Caption = inCap
    End Sub

#End Region
#Region "cExpection : Properties"
    ''' <summary>
    ''' Verbosity level of the exception
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Level() As ExceptionLevels
        Get
            Return myLevel
        End Get
        Set(ByVal Value As ExceptionLevels)
            myLevel = Value
        End Set
    End Property
#End Region


End Class 'End Class cExpection

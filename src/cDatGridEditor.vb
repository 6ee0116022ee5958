' Wraps a ZENLELIXGridEditor in a cBaseObject, so a grid carries the base object's IDName, caption
' and XML fields, and exposes it through the Grid property.
Option Strict On
Option Explicit On

Imports CSINAControls

Public Class cDatGridEditor
    Inherits cBaseObject

    ''' <summary>
    ''' Because the field is declared WithEvents, each assignment through Grid moves any Handles
    ''' clauses on it from the old grid to the new one.
    ''' </summary>
    Private WithEvents myGrid As ZENLELIXGridEditor

    ''' <summary>
    ''' The empty body still runs the parameterless cBaseObject constructor, which sets the defaults
    ''' and a generated IDName.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property Grid() As ZENLELIXGridEditor
        Get
            Return myGrid
        End Get
        Set(ByVal Value As ZENLELIXGridEditor)
            myGrid = Value
        End Set
    End Property

    Public Function AddRow(ByVal inGrid As ZENLELIXGridEditor, ByRef inRow As Integer, Optional ByVal AllowEdit As Boolean = True, Optional ByVal IsNode As Boolean = False, Optional ByVal Level As Integer = 0) As FunctionResponse

    End Function

End Class

''' <summary>
''' Base class for designed objects. Its three overridable hooks (design output, report pages,
''' section-cut editing) have empty bodies here, so they return False, Nothing or the enum default
''' unless a subclass overrides them. FormatData and ConvertDataToModelUnits both send a value and
''' its DataTypes through cApp.WorkUnits: the first converts and formats a number, the second
''' converts from detailed to model units.
''' </summary>
Public Class cDesignedObject
    Inherits cBaseObject


    Public Overridable Function ComputeDesignOutput() As Boolean

    End Function


    Public Overridable Function GenerateReportPages() As cReportPages

    End Function


    Public Overridable Function EditSectionCuts(ByVal inForm As fCDGenDataGridEditor) As FunctionResponse

    End Function


    ''' <summary>
    ''' Each listed case passes its own type straight to ConvertUnitAndFormatNumber; a DataTypes
    ''' value not listed falls through the Select, and the function returns Nothing.
    ''' </summary>
    Protected Function FormatData(ByVal inVal As Double, ByVal inType As DataTypes) As String

        Select Case inType

            Case DataTypes.GenNumber
                ' takes the current preferences
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.GenNumber)
            Case DataTypes.Length
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.Length)
            Case DataTypes.XSSize
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.XSSize)
            Case DataTypes.Stress
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.Stress)
            Case DataTypes.RebarArea
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.RebarArea)
            Case DataTypes.RebarAreaPerL
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.RebarAreaPerL)
            Case DataTypes.RebarSpacing
                Return cApp.WorkUnits.ConvertUnitAndFormatNumber(inVal, DataTypes.RebarSpacing)
        End Select

    End Function


    ''' <summary>
    ''' Only five types are handled; any other value, such as RebarAreaPerL or RebarSpacing, leaves
    ''' the Select and returns 0, the Double default.
    ''' </summary>
    Protected Function ConvertDataToModelUnits(ByVal inVal As Double, ByVal inType As DataTypes) As Double

        Select Case inType

            Case DataTypes.GenNumber
                ' takes the current preferences
                Return cApp.WorkUnits.ConvertUnitFromDetToModel(inVal, DataTypes.Angle)
            Case DataTypes.Length
                Return cApp.WorkUnits.ConvertUnitFromDetToModel(inVal, DataTypes.Length)
            Case DataTypes.XSSize
                Return cApp.WorkUnits.ConvertUnitFromDetToModel(inVal, DataTypes.XSSize)
            Case DataTypes.Stress
                Return cApp.WorkUnits.ConvertUnitFromDetToModel(inVal, DataTypes.Stress)
            Case DataTypes.RebarArea
                Return cApp.WorkUnits.ConvertUnitFromDetToModel(inVal, DataTypes.RebarArea)

        End Select


    End Function

End Class

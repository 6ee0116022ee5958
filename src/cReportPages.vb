Option Compare Text

''' <summary>
''' The report pages a design object produces, indexed from 0.
''' </summary>
Public Class cReportPages
    Inherits cBaseCollection

    Public Sub New()
        MyBase.New()
        ClassCode = "ReportPages"
        ClassName = "ReportPages"
        XMLTag = "ReportPages"
    End Sub

    ''' <summary>
    ''' A new letter-size landscape page (11 by 8.5 inches) with half-inch margins and the report
    ''' header. It is not added to the list; Add does that.
    ''' </summary>
    Public Function NewDesignOutPage() As cReportPage
        Return New cReportPage(11, 8.5, New sMargins2D(0.5, 0.5, 0.5, 0.5, True), StdReportPageStyles.SingleView)
    End Function

End Class

Option Compare Text

Imports CSINAControls
Imports System.Runtime.InteropServices

Module mDetailing

    ''' <summary>
    ''' Arguments are separated by "|" rather than spaces. An empty command line yields one empty
    ''' element.
    ''' </summary>
    Private Function GetCommandLineArgs() As String()
        Dim sArray() As String
        Dim sArg As String
        Dim sParser As String = "|"
        sArg = Command()
        sArray = sArg.Split(sParser.ToCharArray)
        Return sArray
    End Function

    Friend Function InitializeDetailer() As FunctionResponse
        ' ProgName is matched case-insensitively under Option Compare Text; any unknown name, like
        ' "Detailer", gets the stand-alone detailer.
        Select Case cAppDet.DetActivation.ProgName
            Case "SAFE"
                cAppDet.Detailer = New cDetailerSAFE
            Case "ETABS"
                cAppDet.Detailer = New cDetailerETABS

            Case "Detailer"

                cAppDet.Detailer = New cDetailerStandAlone

            Case Else
                cAppDet.Detailer = New cDetailerStandAlone
        End Select

        Try
            cAppDet.Detailer.StartApplication()
        Catch ex As System.Exception
            ' Routing depends on the exception's exact message text, so changing that text in
            ' StartApplication moves it to the generic branch.
            Select Case ex.Message
                Case "Resource Files Not Found."
                    cApp.HandleException(ex, "mDetailing.MissingResources", _
                    "Resource Files Could not be opened. ZentaTia will Exit Now. If this Error occurs repeatedly, please contact ZENLELIX for support", ExceptionActions.ShowMessageAndLog, _
                    ExceptionLevels.Fatal)
                Case Else
                    cApp.HandleException(ex, "mDetailing.InitializeApplication", _
                    "Could not Initialize the Program. ZentaTia will Exit Now. If this Error occurs repeatedly, please contact ZENLELIX for support", ExceptionActions.ShowMessageAndLog, _
                    ExceptionLevels.Fatal)
            End Select
            ' Both branches log the error as fatal; the caller is expected to stop when NotOK is
            ' returned.
            Return FunctionResponse.NotOK
        End Try
        Return FunctionResponse.OK
    End Function

End Module

Option Compare Text

''' <summary>
''' Help wiring shared by the dialogs.
''' </summary>
Module mDetHelp

    ''' <summary>
    ''' Points inHelpProvider at the application help file (cApp.HelpFilePath) and makes F1 on
    ''' inForm open topic inTopicID. When the help file is not there, F1 help is switched off for
    ''' the form instead, so pressing it never tries to open a missing file.
    ''' </summary>
    Public Sub SetSafeHelp(ByVal inForm As Form, ByVal inHelpProvider As HelpProvider, ByVal inTopicID As Integer)
        If cApp.HelpFilePath <> "" AndAlso System.IO.File.Exists(cApp.HelpFilePath) Then
            inHelpProvider.HelpNamespace = cApp.HelpFilePath
            inHelpProvider.SetHelpNavigator(inForm, HelpNavigator.TopicId)
            inHelpProvider.SetHelpKeyword(inForm, inTopicID.ToString)
            inHelpProvider.SetShowHelp(inForm, True)
        Else
            inHelpProvider.SetShowHelp(inForm, False)
        End If
    End Sub

End Module

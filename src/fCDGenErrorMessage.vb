' A dialog that shows a run-time error message, lets the user expand a details pane with the
' exception's message and stack trace, and can save the error to a file. The creator calls
' SetMessage before the form is shown. SetMessage stores the inputs and may replace the message,
' action and level with a catalogue entry from cApp.ErrorMessages. Form_Load then calls
' InitializeDisplay, which picks the icon and text from those stored values. The save path goes
' from btnSave_Click to SaveErrorFile, and a failure is reported through cApp.HandleException.
Option Compare Text
Option Strict Off
Option Explicit On 

Public Class fCDGenErrorMessage
    ''' <summary>
    ''' Filled by SetMessage and read later when the form loads, saves or shows details.
    ''' </summary>
    Dim myEx As Exception
    Dim myMsg As String
    Dim myMsgID As String
    Dim myAction As ExceptionActions
    Dim myLevel As ExceptionLevels
    Dim myUserAct As String

    Public Sub SetMessage(ByVal inEx As Exception, ByVal inMsgID As String, ByVal inMsg As String, ByVal inAction As ExceptionActions, ByVal inLevel As ExceptionLevels, ByVal inUserAction As String)
        myEx = inEx
        myMsgID = inMsgID
        myUserAct = inUserAction
        myMsg = inMsg
        myAction = inAction
        myLevel = inLevel

        Dim oReply As sErrorMessage
        oReply = New sErrorMessage
        Try
            ' The catalogue entry wins only when its Caption is non-empty; otherwise, or if the
            ' lookup throws, the caller's message, action and level are kept.
            oReply = cApp.ErrorMessages.GetMessage(inMsgID)
            If oReply.Caption <> "" Then
                myMsg = oReply.Caption
                myAction = oReply.Action
                myLevel = oReply.Level
            End If
        Catch ex As Exception
            'don't throw any errors, just do default
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    
    Private Sub InitializeDisplay()
        Dim iIcon As Integer
        Try
        Catch ex As Exception
            'don't throw any errors, just do default
        End Try

        ' With no exception there is nothing for the details pane to show, so the button is
        ' disabled.
        If myEx Is Nothing Then
            btnDetails.Enabled = False
        End If

        iIcon = 0
        ' Levels with no case, such as Warning, keep index 0, the same as None; for example
        ' Serious maps to 3, the same icon as Fatal.
        Select Case myLevel
            Case ExceptionLevels.None
                iIcon = 0
            Case ExceptionLevels.Information
                iIcon = 1
            Case ExceptionLevels.Question
                iIcon = 2
            Case ExceptionLevels.Fatal, ExceptionLevels.Serious
                iIcon = 3
        End Select
        lblIcon.ImageIndex = iIcon

        lblMsg.Text = myMsg

        Me.Text = "Detailer - Error Message"

    End Sub

    Private Sub fCDGenErrorMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SetMessage must have been called before the form loads, or the label is empty and icon 0
        ' is shown.
        InitializeDisplay()
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sFile As String
        Dim oError As Exception
        With dlgSave
            .Title = " Save Error Meesage File"
            .FileName = "None"
            .DefaultExt = ".CEMF"
            .InitialDirectory = cApp.AppPath
            .Filter = "Error Message Files (*.CEMF)|*.CEMF|All files (*.*)|*.*"
            ' The save runs only when the user confirms the dialog, and a write failure is
            ' reported as a warning instead of leaving the click handler.
            If dlgSave.ShowDialog() = DialogResult.OK Then
                Try
                    sFile = .FileName
                    SaveErrorFile(sFile)
                Catch ex As Exception
                    oError = ex
                    cApp.HandleException(oError, "MainDetailing.SaveProjectAs", "Unable to Save Drawings to file.", ExceptionActions.ShowMessageAndLog, ExceptionLevels.Warning)
                End Try
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes a RunTimeErrorMessage node with MsgID and Message. The Exception text is added only
    ''' when an exception was given. Exceptions raised while writing are passed on to btnSave_Click
    ''' after the file is closed.
    ''' </summary>
    Private Sub SaveErrorFile(ByVal inFile As String)
        Dim oXML As cXMLFile
        Dim ex As Exception
        Try
            oXML = New cXMLFile(inFile, OpenMode.Output)
            With oXML
                ' Indent level 0 is the root node and level 1 nests each value inside it.
                .WriteNodeStart("RunTimeErrorMessage", 0)
                .WriteValueLine("MsgID", myMsgID, 1)
                .WriteValueLine("Message", myMsg, 1)
                If Not myEx Is Nothing Then
                    .WriteValueLine("Exception", myEx.ToString, 1)
                End If
                .WriteNodeEnd("RunTimeErrorMessage", 0)
            End With
        Catch ex
            'let the caller report the error
            Throw
        Finally
            ' oXML is still Nothing if the constructor threw, so the close is skipped in that
            ' case.
            If Not oXML Is Nothing Then
                oXML.CloseFile()
            End If
        End Try
    End Sub

    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        ' The button caption holds the toggle state; 360 and 166 are the expanded and collapsed
        ' heights, and grpMain is refitted to the new client area less 8.
        If btnDetails.Text = "Show Details" Then
            Me.Height = 360
            txtDetails.Visible = True
            grpMain.Height = Me.ClientSize.Height - 8
            btnDetails.Text = "Hide Details"

            ' Cleared first so that, without an exception, the pane is empty rather than showing
            ' old text.
            txtDetails.Text = ""
            If Not myEx Is Nothing Then
                txtDetails.Text = myEx.Message
                txtDetails.Text &= ControlChars.NewLine
                txtDetails.Text &= myEx.StackTrace
            End If
        Else
            Me.Height = 166

            txtDetails.Visible = False
            grpMain.Height = Me.ClientSize.Height - 8
            btnDetails.Text = "Show Details"
        End If

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    End Sub

    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
End Class

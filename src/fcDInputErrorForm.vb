' Shows an input error message in a small popup near a screen point, and closes on a click on the
' form or its label or on Escape. Callers set InputErrorMessage, TextPoint and TextPtLeft before
' showing it, because Load reads them to size and place the window. If the window would run past
' the right edge of the primary screen's working area, it is moved so that its right edge sits at
' TextPtLeft.X.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Public Class fcDInputErrorForm
    Private Sub InputErrorForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    Private Sub Me_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

    End Sub

    Private Sub InputErrorForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim myKey As Short
        myKey = CShort(Asc(e.KeyChar))
        ' 27 is the Escape key code.
        If myKey = 27 Then
            Me.Close()
        End If
    End Sub

    Public InputErrorMessage As String
    Public TextPoint As System.Drawing.Point
    Public TextPtLeft As System.Drawing.Point
    Private Sub InputErrorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.HelpButton = False
        Label1.Text = Me.InputErrorMessage
        If Label1.Width > Me.Width Then
            Me.Width = CInt(Label1.Width + 3 * dpi_ScaleX)
        End If
        ' Adds the border and title height to 1.25 label heights, so a 20-pixel label with 30
        ' pixels of borders gives a 55-pixel form.
        Me.Height = CInt(Me.Height - Me.ClientSize.Height + 1.25 * Me.Label1.Height)

        Me.Left = Me.TextPoint.X
        Me.Top = Me.TextPoint.Y
        If Me.Left + Me.Width > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
            Me.Left = Me.TextPtLeft.X - Me.Width
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        Me.Close()
    End Sub
End Class

' Builds a dialog at run time from a cDetPreferance, which is either read from an XML file through
' FormFile or passed in through DetPrefernce; each setter rebuilds the display. InitializeDisplay
' registers the form and its error provider with the application, adds the generated controls,
' finds the Ok and Cancel buttons by caption inside the first control, and sizes the client area
' around that control. UserResponse reports Cancel unless the Ok button was clicked, and
' FormClosing clears the form's registration. Option Compare Text makes the caption and unit
' string tests ignore case.
Option Compare Text
Option Explicit On
Option Infer Off
Imports System
Imports System.Windows.Forms
Public Class frmRCDGeneralXMLBasedForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        ' The default response, so closing by the Cancel button, Escape or the window's close box
        ' reports Cancel; only myOK_Click changes it.
        myResp = UserResponseTypes.Cancel

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Not created here but taken from the generated controls in InitializeDisplay; assigning them
    ''' links the Click handlers below.
    ''' </summary>
    Private WithEvents myOK As System.Windows.Forms.Button
    Private WithEvents myCancel As System.Windows.Forms.Button

    Private myResp As UserResponseTypes
    Private myFileName As String
    Private myPref As cDetPreferance 'master pref for this form

    Public Property FormFile() As String
        Get
            Return Me.myFileName
        End Get
        Set(ByVal Value As String)
            Me.myFileName = Value
            ' Each assignment rebuilds the display at once.
            Me.InitializeDisplay()
        End Set
    End Property
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Private myHelpTopic As Short
    Public Property HelpTopicID() As Short
        Get
            Return Me.myHelpTopic
        End Get
        Set(ByVal Value As Short)
            Me.myHelpTopic = Value
        End Set
    End Property

    Public Property DetPrefernce() As cDetPreferance
        Get
            Return Me.myPref
        End Get
        Set(ByVal Value As cDetPreferance)
            Me.myPref = Value
            ' If FormFile is non-empty, the rebuild reads the file again and replaces the
            ' preference just assigned.
            Me.InitializeDisplay()
        End Set
    End Property

    Public Function UserResponse() As UserResponseTypes
        Return Me.myResp
    End Function


    Private Function InitializeDisplay() As FunctionResponse
        'Program the form to read itself from the .xml file 
        'to store a preference object
        cAppDet.CurrentXMLForm = Me
        'give application access to controls error provider
        cApp.ErrorProvider = Me.erpMain

        ' A Nothing file name also compares equal to "" in VB, so either case skips the file and
        ' keeps any preference already set.
        If Me.myFileName <> "" Then
            Dim myXMLFile As New cXMLFile(Me.myFileName, OpenMode.Input)



            Me.myPref = New cDetPreferance
            'this pref object can now feed the contents of
            'form and give the form access to its own preferences if need be
            myPref.ReadFromXML(myXMLFile, "/Prefernece")
            myXMLFile.CloseFile()

        End If
        ' With no preference, nothing is built and the form stays as designed.
        If Me.myPref Is Nothing Then

        Else
            Me.SuspendLayout()
            'display the controls
            Dim cWins As cWinControls = myPref.GetControls(Me.HelpProvider1)
            If cWins IsNot Nothing Then
                Dim i As Integer
                For i = 0 To cWins.Count - 1
                    ' A control that fails to add is skipped, so the rest still appear.
                    Try
                        Me.Controls.Add(cWins(i))
                    Catch ex As System.Exception

                    End Try
                Next i
            End If

            Dim k As Integer
            For k = 0 To myPref.SubPrefs.Count - 1
            Next

            Me.ResumeLayout(True)


            Dim myContainer As Control
            ' The first control on the form is treated as the container for all buttons; with no
            ' controls, Item(0) throws.
            myContainer = Me.Controls.Item(0)

            Dim PositionCount As Integer
            PositionCount = Me.Controls.Item(0).Controls.Count - 1
            Dim j As Integer
            ' Only direct children of the container are searched, and if several captions match,
            ' the last one wins.
            For j = 0 To PositionCount
                'Container is first control 
                If Me.Controls.Item(0).Controls.Item(j).Text = "Ok" Then
                    Me.myOK = Me.Controls.Item(0).Controls.Item(j)
                End If
                If Me.Controls.Item(0).Controls.Item(j).Text = "Cancel" Then
                    Me.myCancel = Me.Controls.Item(0).Controls.Item(j)
                    ' Makes Escape press the generated Cancel button.
                    Me.CancelButton = Me.myCancel
                End If
            Next j

            Me.Text = myPref.Caption

            Dim myWidth As Integer, myHeight As Integer

            ' The height uses the container's old Top before it is moved, so a 300 by 200
            ' container at Top 20 gives a 308 by 224 client area, leaving a 4-pixel margin at the
            ' top and 20 pixels below once it sits at (4, 4).
            myWidth = myContainer.Width + 8
            myHeight = myContainer.Height + myContainer.Top + 4

            Me.ClientSize = New Drawing.Size(myWidth, myHeight)
            myContainer.Top = 4
            myContainer.Left = 4
            'adjust for special handling of Unit form group
            Select Case myPref.GetEnumCategory()
                ' Selects the first tab when the main unit is US and the second tab otherwise; the
                ' container's first child must be a TabControl or the cast throws.
                Case "DetDimUnitFormatCombined"
                    Dim MainUnit As String
                    MainUnit = cAppDet.PrefSets.GetPrefValUnitMain(DetDimensionUnitMain.MainUnits).ToString
                    Dim tc As TabControl = CType(Me.Controls(0).Controls(0), TabControl)
                    Select Case MainUnit
                        Case "US"
                            tc.SelectedIndex = 0
                        Case Else
                            tc.SelectedIndex = 1
                    End Select


            End Select



            Me.Controls(0).Text = ""
            Me.Refresh()

        End If

    End Function
    Public Function RefreshControlsFromPrefs() As FunctionResponse
        ' Throws if neither FormFile nor DetPrefernce has produced a preference.
        myPref.RefreshControlValue()

    End Function
    Private Sub myCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myCancel.Click
        Me.Close()
    End Sub

    Private Sub myOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myOK.Click
        ' The only place the response becomes OK.
        myResp = UserResponseTypes.OK
        Me.Close()
    End Sub

    Private Sub frmRCDGeneralXMLBasedForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'remove cross reference to this from for  
        cAppDet.CurrentXMLForm = Nothing
    End Sub

    Private Sub frmRCDGeneralXMLBasedForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = cApp.AppIcon
        ' Uses the help topic stored through HelpTopicID at load time.
        mDetHelp.SetSafeHelp(Me, Me.HelpProvider1, Me.myHelpTopic)
    End Sub
End Class

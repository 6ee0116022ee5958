''' <summary>
''' A dialog that shows the detailing preferences for one member type as tab pages and records
''' whether the user pressed OK or Cancel. SetObjectType must be called before the form is shown. It
''' stores the type, collects the slab and beam main preferences into a temporary list, saves each
''' one's values to a named buffer and builds the tabs. The Restore button reads those buffers back
''' and rebuilds the tabs. OK and Cancel only set the response exposed by UserResponse and close the
''' form, while Load applies the help topic, so HelpTopicID should be set before showing.
''' </summary>
Public Class fCDPrefGenObject
#Region "Variables"
    Private myOptID As Integer
    Private myCalledInternal As Boolean
    ''' <summary>
    ''' Starts as Cancel, so closing the form any other way than OK reports Cancel.
    ''' </summary>
    Private myUserResp As UserResponseTypes = UserResponseTypes.Cancel
    Private myObjType As RCMemberTypes
    Private myTempPrefs As cDetPreferences = New cDetPreferences
    Private myHelpTopic As Short
#End Region
    Private Sub fCDPrefGenObject_Load(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles MyBase.Load
        'set up the error provider so that the form style notes can be displayed
        cApp.ErrorProvider = erpMain

        myCalledInternal = True
        myCalledInternal = False
        Dim myWidth As Integer = 807
        Dim myHeight As Integer = 635
        'set the form icon
        Me.Icon = cApp.AppIcon
        Me.HelpButton = True
        Me.Width = myWidth
        Me.Height = myHeight
        ' Uses whatever HelpTopicID held when the form loaded.
        SetSafeHelp(Me, Me.HelpProvider1, myHelpTopic)

        Me.Refresh()
    End Sub


#Region "Properties"
    Public Property HelpTopicID() As Short
        Get
            Return myHelpTopic
        End Get
        Set(ByVal value As Short)
            myHelpTopic = value
        End Set
    End Property


    Public Sub SetObjectType(ByVal inType As RCMemberTypes)
        Dim i As Integer
        myObjType = inType
        ' Only the slab and beam main preferences are buffered, whatever type is passed in.
        myTempPrefs.Add(cAppDet.PrefSets.Memb.GetMainPreference _
                        (DetPrefOptsMain.DetPrefOptsMainSlab), "")
        myTempPrefs.Add(cAppDet.PrefSets.Memb.GetMainPreference _
                        (DetPrefOptsMain.DetPrefOptsMainBeam), "")
        For i = 0 To myTempPrefs.Count - 1
            ' Keys follow the add order, so the slab gets "TempPref0" and the beam gets
            ' "TempPref1". btnRestore reads the same keys.
            myTempPrefs.Item(i).SaveValsInBuffer("TempPref" & i)
        Next i

        Call RefreshDisplay(myObjType)
    End Sub


    Public ReadOnly Property UserResponse() As UserResponseTypes
        Get
            UserResponse = myUserResp
        End Get
    End Property
#End Region

#Region "Private Helper Functions"
    Private Function RefreshDisplay(ByVal inType As RCMemberTypes) As Boolean
        Dim myMainPref As cDetPreferance
        ' Only these four member types select a preference.
        Select Case inType
            Case RCMemberTypes.Beams
                myMainPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainBeam)
            Case RCMemberTypes.Slabs
                myMainPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainSlab)
            Case RCMemberTypes.Mats
                myMainPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainMat)
            Case RCMemberTypes.Footings
                myMainPref = cAppDet.PrefSets.Memb.GetMainPreference(DetPrefOptsMain.DetPrefOptsMainFooting)
        End Select

        Me.Text = " " & myMainPref.Caption

        Dim i As Integer
        Dim j As Integer
        Dim myWin As cWinControls
        ' Clearing first lets this run again from Restore without duplicating pages.
        Me.tabMain.TabPages.Clear()
        For i = 0 To myMainPref.SubPrefs.Count - 1
            myWin = myMainPref.SubPrefs.Item(i).GetControls(Me.HelpProvider1)

            ' A sub-preference whose GetControls returns Nothing adds no tab.
            If Not (myWin Is Nothing) Then
                For j = 0 To myWin.Count - 1
                    Try

                        tabMain.TabPages.Add(myWin.Item(j))
                        ' Holds the index of the last page added for this sub-preference, so pages
                        ' added at 2 and 3 leave "3". A failed add is skipped silently and leaves
                        ' Tag unchanged.
                        myMainPref.SubPrefs.Item(i).Tag = CStr(tabMain.TabPages.Count - 1)
                    Catch ex As Exception

                    End Try
                Next j

            End If
        Next i
    End Function


    Private Sub btnOK_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnOK.Click

        ' Only records the response; no preference values are written here.
        myUserResp = UserResponseTypes.OK
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel does not reload the buffered values; only Restore does.
        myUserResp = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim i As Integer
        For i = 0 To myTempPrefs.Count - 1
            myTempPrefs.Item(i).ReadValsFromBuffer("TempPref" & i)
        Next i
        ' Rebuilds the tabs so the controls show the restored values.
        Call RefreshDisplay(myObjType)
    End Sub


#End Region

End Class

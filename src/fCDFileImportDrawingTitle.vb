' Lets the user pick a DXF drawing and previews the view read from it on a sheet outline sized
' from the drawing setup preferences. On OK it hands that view and its layer view options to the
' caller. btnOpen sets myFileName and calls OpenFileAndPreview, which fills myView and myVOpts;
' cmdOK and cmdEdit then work on myView. While the form is open the application undo list is
' swapped for a fresh one, and the list captured when the form was created is put back on closing.
Partial Public Class fCDFileImportDrawingTitle
    Private myFileName As String
    Private myView As cGrView2D
    Private myClinetArea As cGrEntRectangle
    Private myEditable As Boolean
    Private myClearGrid As Boolean
    Private myBusy As Boolean
    Private myLayerList As sSelectableList
    Private myEntList As sSelectableList
    Private myVOpts As sViewOptions
    ''' <summary>
    ''' Starts as Cancel, so a form closed any way other than through cmdOK reports Cancel to the
    ''' caller.
    ''' </summary>
    Private myUserResp As UserResponseTypes = UserResponseTypes.Cancel
    Private myViewer As cGraphicViewerGDI
    ''' <summary>
    ''' Captured when the form is created, before Load replaces cApp.UndoList, so FormClosing can
    ''' put the main list back.
    ''' </summary>
    Private myMainUndoList As cOperations = cApp.UndoList
    Private myWidth As Double
    Private myHeight As Double
    Private myMargin As sMargins2D
    Private myAdjustForMargin As Boolean = False

    Sub New()
        InitializeComponent()
    End Sub
    Private WithEvents myReader As cDXFReader
    Public ReadOnly Property Userresponse() As UserResponseTypes
        Get
            Return myUserResp
        End Get
    End Property
    Private Sub fCDFileImportDrawingTitle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives the dialog its own undo list; the one held in myMainUndoList is restored in
        ' FormClosing.
        cApp.UndoList = New cOperations
        cApp.CurrentTextSizeInInch = 0.2
        myViewer = New cGraphicViewerGDI(picMain)
        Dim txt As String = cApp.WorkUnits.LengthName
        Me.Icon = cApp.AppIcon
        HelpButton = True
        ' Sheet size and margins are read once here, and AddOuLineEntities uses them for every
        ' file opened while the form stays up.
        myWidth = cAppDet.PrefMain.Drg.Setup.GetWidth
        myHeight = cAppDet.PrefMain.Drg.Setup.GetHeight
        myMargin = cAppDet.PrefMain.Drg.Setup.Margins
        mDetHelp.SetSafeHelp(Me, hlpMain, 812)
    End Sub
    ''' <summary>
    ''' Needs a file to have been read first, since myView is Nothing until OpenFileAndPreview
    ''' succeeds.
    ''' </summary>
    ReadOnly Property GetTitleView() As sView2D
        Get
            Return myView.View2D
        End Get
    End Property
    ReadOnly Property GetClinetRectangle() As sRectangle2D
        Get
            Return myClinetArea.ToRectangle2D
        End Get
    End Property
    Private Sub AddOuLineEntities(ByVal inMod As cGraphicModel)
        Dim dp As sDrawProperties
        Dim dpc As sDrawProperties
        Dim th As Double
        Dim myVU As New cGrView2D
        ' The whole sheet drawn as a dashed border that cannot be selected, moved by half its
        ' width and height.
        Dim outRect As New cGrEntRectangle(myWidth, myHeight)
        dp = New sDrawProperties(Color.Black, 1, _
                                  Color.White, True, False)
        dp.LineStyle = Drawing2D.DashStyle.Dash
        outRect.Selectable = False
        outRect.Move(myWidth / 2, myHeight / 2, 0)
        outRect.DrawProperties = dp
        inMod.GrObjects.Add(outRect, "")
        ' The client area is the sheet less both side margins and the title block width, e.g. 11
        ' wide, margins 0.5, title block 2 gives 8; height 8.5 less 0.5 and 0.5 gives 7.5, then it
        ' is moved by (4.5, 4.25).
        Dim wid As Double = myWidth - myMargin.Left - myMargin.Right - cAppDet.PrefMain.Drg.Setup.TitleBlockWid
        th = myHeight - myMargin.Top - myMargin.Bottom
        Dim myClinetArea As New cGrEntRectangle(wid, th)
        dpc = New sDrawProperties(Color.Blue, 1, _
                                 Color.FromArgb(100, 220, 220, 220), True, True)
        myClinetArea.Editable = True
        myClinetArea.Move(wid / 2 + myMargin.Left, th / 2 + myMargin.Bottom, 0)
        myClinetArea.DrawProperties = dpc
        ' The local shadows the field, so this assignment is what GetClinetRectangle later reads.
        Me.myClinetArea = myClinetArea
        inMod.GrObjects.Add(myClinetArea, "")
    End Sub

    ''' <summary>
    ''' Reads myFileName through myReader and shows the view read over the sheet outline. The view
    ''' and the view options made from its layers are what cmdOK takes.
    ''' </summary>
    Private Sub OpenFileAndPreview()
        myReader = New cDXFReader
        ' On a failed read the previous view, options and preview are left as they were.
        If myReader.ReadNativeModel(myFileName) <> FunctionResponse.OK Then Exit Sub
        myVOpts = myReader.GetViewOptionsFromLayers
        myView = myReader.GetView2D
        Dim aModel As New cGraphicModel
        AddOuLineEntities(aModel)
        aModel.GrObjects.Add(myView, "")
        myViewer.GraphicModel = aModel
        myViewer.ResetView(True)
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        With dlgOpen
            .Title = " Select Drawing File "
            .FileName = "None"
            .DefaultExt = ".DXF"
            .InitialDirectory = cApp.AppPath
            .Filter = "Drawing Files (*.DXF)|*.DXF"
            If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
                lblFile.Text = .FileName
                myFileName = .FileName
                OpenFileAndPreview()
            End If
        End With
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If myView IsNot Nothing Then
            myView.ComputeBounds()
            ' Layer options reach the application's list only on OK, so a cancelled import leaves
            ' that list unchanged.
            cApp.ViewOptions.Add(myVOpts)
            ' The entities keep the properties read with them (layer colours, MTEXT heights and
            ' alignments) rather than take the layers' view options, which hold no text settings.
            myView.View2D.AssignEntityTagToDisplayTag()
            myUserResp = UserResponseTypes.OK
            Me.Close()

        Else
            MsgBox("No View is Available. Select and Open File to Import View.", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub fCDFileImportDrawingTitle_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs for OK, Cancel and the window's close box alike.
        cApp.UndoList = myMainUndoList
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        myUserResp = UserResponseTypes.Cancel
        Me.Close()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            Dim dlgEdit As New fCDEditorText
            Dim tempInput, Input2, tempOutput As cGrView2D
            ' The editor works on a clone, so the dialog itself does not change myView.
            tempInput = CType(myView.Clone, cGrView2D)
            ' Input2 is copied before PrepareForEditing, so it keeps the view as it was read.
            Input2 = CType(tempInput.Clone, cGrView2D)
            tempInput.PrepareForEditing()
            dlgEdit.GRView2D = tempInput
            dlgEdit.ShowDialog()
            tempOutput = dlgEdit.GRView2D
            ' On any response but OK the edited copy is marked not alive and the unedited copy is
            ' added to the preview model.
            If dlgEdit.UserResponse <> UserResponseTypes.OK Then
                tempOutput.Alive = False
                myViewer.GraphicModel.GrObjects.Add(Input2, "")

            End If
            dlgEdit.Dispose()
        Catch ex As Exception
        End Try

    End Sub

End Class

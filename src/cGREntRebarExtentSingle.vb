Option Compare Text
Option Explicit On

Imports System.Windows.Forms

Imports System.Drawing



Imports SelteVo.MiscFunctions.Misc


''' <summary>
''' represents both top and bottom rebars fir a single rebar extent
''' </summary>
Friend Class cGREntRebarExtentSingle
    Inherits cGraphicEntity

    ''' <summary>
    ''' the description of the bars extent and call
    ''' </summary>
    Private myCO As sLineDotCall
    Private myExt As sRebarExtentSingle

    Private myLineTag, myCOTag As String

    Private myCL As sLine2D
    Private myBound As sBounds2D
    Private myRefPt As sPoint2D
    Private myOldRefPt As sPoint2D
    ''' <summary>
    ''' the current viewer
    ''' </summary>
    Private myViewer As cGraphicViewerGDI

    ''' <summary>
    ''' True to show the X,Y cordinates of the sizing handles in Det units
    ''' False to show the X,Y cordinates of the sizing handles in Layout units
    ''' </summary>
    Protected myShowCordsInDetUnits As Boolean = True

    Private myDetObj As cDetObjBeamRC

    ''' <summary>
    ''' The extent of a beam's bar, drawn with its call from (inX0, inY0) at the view's scale.
    ''' </summary>
    Public Sub New(ByVal inExt As sRebarExtentSingle, ByVal inScaleFact As Double, ByVal inLineTag As String, _
                   ByVal inCOTag As String, ByVal inX0 As Double, ByVal inY0 As Double, ByVal inBeam As cDetObjBeamRC)
        MyBase.New()
        myExt = inExt
        myScaleFact = inScaleFact
        myLineTag = inLineTag
        myCOTag = inCOTag
        myRefPt = New sPoint2D(inX0, inY0)
        ' The bar's own origin; GenerateRebarCall lifts it to the stacked call Y for the editor.
        myOldRefPt = New sPoint2D(inExt.Origin.Point.X, inExt.Origin.Point.Y)
        myDetObj = inBeam
        GenerateRebarCall()
        InitializeSizingHandles()
        LocateHandles()
    End Sub

    ''' <summary>
    ''' Dragging an end handle moves that end of the bar along X.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If SizingHandles.IsAnySelected Then MoveHandleTo(SizingHandles.SelectedIndex, inArgs.SnapX(inArgs.X), 0)
    End Sub

    ''' <summary>
    ''' Handle Bar1 sets X1 and Bar2 sets X2 (X in viewer units), and the bar goes back to the beam.
    ''' </summary>
    Public Overrides Sub MoveHandleTo(ByVal inIndex As Integer, ByVal X As Double, ByVal Y As Double)
        If inIndex = SizingHandleIDs.Bar1 Then
            myExt.SetDistancesX1X2(X * myScaleFact, myExt.X2)
        Else
            myExt.SetDistancesX1X2(myExt.X1, X * myScaleFact)
        End If
        GenerateRebarCall()
        LocateHandles()
        myExt.SetDistances(myExt.X1, myOldRefPt.Y)
        myDetObj.UpdateTopBotRebarExtent(myExt, myExt.ParentTag)
    End Sub

    Public Function GetRebarExtent() As sRebarExtentSingle
        Return myExt
    End Function

    Private Function GenerateRebarCall() As FunctionResponse

        Dim tLine As sLine2D
        Dim tScaleFact As Double = myScaleFact
        Dim tCO As sLineDotCall
        Dim i As Integer
        ' The line is built at y = 0 and lifted to myRefPt.Y before scaling.
        tLine = New sLine2D(myExt.X1, 0, myExt.X2, 0)
        ' Bar length is the extent span; X1 = 100 and X2 = 700 give 600.
        myExt.Rebar("L") = myExt.X2 - myExt.X1
        myExt.SetDistances(myExt.X1 + myRefPt.X, myRefPt.Y)

        tCO = myExt.GetCalloutInElevation(0, 0, 0, SurfaceLocations.Top)
        ''''extent call out drawn in local coord system, needs to have points move to global location
        If Not tCO.CallOut.PointsGlobal Then
            tCO.CallOut.Points.Move(tCO.CallOut.MarkPt.X, tCO.CallOut.MarkPt.Y)
            tCO.CallOut.PointsGlobal = True
        End If
        ''''move lines to settings
        tLine.Move(0, myRefPt.Y)

        ' Line and callout are built in detail units and scaled to viewer units last. myCL
        ' therefore holds viewer units, which Draw2D multiplies back by myScaleFact.
        tLine.Scale(1 / tScaleFact, 1 / tScaleFact)
        tCO.Scale(1 / tScaleFact, 1 / tScaleFact)
        tCO.Lines.AssignDispTag(myLineTag)
        tCO.CallOut.Tag = myCOTag

        ' Replaces the previous callout and centerline.
        myCO = tCO
        myCL = tLine
        'set the properties of the leader lines 
        For i = 1 To myCO.Lines.Count
            ' Only lines with a display tag receive the myLineTag properties.
            If myCO.Lines.PLines(i).DispTag <> "" Then
                myCO.Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myLineTag, OutputDevices.GDIPlus)
                myCO.Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(myLineTag, OutputDevices.GDIPlus)
            End If
        Next
        ''''set the properties of the call out 
        myCO.CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(myCOTag, OutputDevices.GDIPlus)
        myCO.CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(myCOTag, OutputDevices.GDIPlus)

    End Function

    ''' <summary>
    ''' Only Bar1 and Bar2 get handles; the other SizingHandleIDs have no item and must not be
    ''' indexed.
    ''' </summary>
    Private Sub InitializeSizingHandles()
        SizingHandles.Clear()
        cApp.SizingHandleSize = 0.1
        ''''add sizing handles for the two bars
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)

        Dim iStrip As Integer
        For iStrip = 0 To SizingHandles.Count - 1
            SizingHandles.Item(iStrip).DrawProperties = New sDrawProperties(Color.Black, 1, Color.Cyan, True)
        Next
    End Sub


    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        'if the drawing is zoomed to see the sizing handles then check if any is hit
        If SizingHandles.IsAnyVisible Then
            SizingHandles.SelectAtPoint(inX, inY)
        End If

        If SizingHandles.IsAnySelected Then
            Selected = True
            Return True
        ElseIf myCO.SelectAtPoint(inX, inY) Then
            Selected = True
            Return True
        End If

    End Function


    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    End Function

    ''' <summary>
    ''' Return true if anything that caused this call to be selected, should cause it to be treated as double clicked
    ''' </summary>
    ''' <param name="inArgs"></param>
    ''' <param name="inDrawMode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnDoubleClick(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        ' '''''''''''test if the combo box is able to be used
        If Selected AndAlso myCBO IsNot Nothing Then
            ' '' reload the list
            myCBO.Items.Clear()
            Dim strDesig() As String
            strDesig = (cApp.RebarSet.Designations(True))
            myCBO.Items.AddRange(strDesig)

            For i As Integer = 0 To strDesig.GetUpperBound(0)
                ' The entry of the bar's own size is preselected, compared case-insensitively
                ' under Option Compare Text; after the Clear above, no match means nothing is
                ' selected. Only the bar size is edited here, as there is no count box.
                If strDesig(i) = myExt.BarDesig Then
                    myCBO.SelectedIndex = i
                    Exit For
                End If
            Next

            myCBO.Visible = True
            ' '' inform ourself that the text box is able to be used
            myCBOVisible = True
            ' Reset so that the mouse-up ending this double-click does not commit.
            myCBOCanHide = False

        End If '' if the combo box is selected

    End Sub

    ''' <summary>
    ''' Does sizing handle editing to the Dowel ID if true
    ''' </summary>
    Private myCBOVisible As Boolean = False

    ''' <summary>
    ''' Prevents the combobox from closing on the same mouse up as it did on.  
    ''' </summary>
    Private myCBOCanHide As Boolean = False

    ''' <summary>
    ''' Contains the list of Possible
    ''' </summary>
    Private WithEvents myCBO As ComboBox

    ''' <summary>
    ''' overridden mouse up calls update so that edits may be made
    ''' </summary>
    ''' <param name="inArgs">arguments for the mouse movement</param>
    Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Try
            'update only if the combo box is visible and we want to update
            If myCBOVisible Then
                ' Two-phase close. The first mouse-up after the double-click only arms
                ' myCBOCanHide, and the next one commits the edit and hides the combo.
                If myCBOCanHide Then
                    UpdateAfterEdit()
                    myCBOVisible = False
                    If myCBO IsNot Nothing Then
                        myCBO.Visible = False
                        myCBO = Nothing
                    End If
                End If
                ''''used to prevent updating on same mouse up that triggered the double click
                If Not myCBOCanHide Then
                    myCBOCanHide = True
                End If
            End If
        Catch ex As System.Exception

        End Try

    End Sub


    ''' <summary>
    ''' represents the locations or measured and the labels for them
    ''' </summary>
    Private Enum SizingHandleIDs
        ''' <summary>
        ''' Values index SizingHandles, where only Bar1 (0) and Bar2 (1) are created.
        ''' </summary>
        Bar1 = 0
        Bar2
        CallMark
        CallP1
        CallText
        None
    End Enum

    Public Overrides Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Selected = Value
        End Set
    End Property

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tText As String
        Dim tLen As Double
        Dim tCLCent As sPoint2D
        Dim tDrawObjProperty As sDrawProperties
        Dim tTextProperties As sTextProperties
        Dim SizeHandle As sPoint2D
        Dim iHandles As Integer

        myViewer = inViewer
        If Me.Selected Then
            ' myCBO is assigned only here, so double-click editing needs a prior selected
            ' redraw.
            myCBO = inViewer.ComboBox1
            myCO.CallOut.TextPt.Alive = Not myCBOVisible
            myCO.Draw2D(inPaper, inViewer)
            ''''draw the sizing handles for the flip line
            tTextProperties = New sTextProperties(Color.Blue, "Arial", 0)
            tDrawObjProperty = New sDrawProperties(Color.Black, 1, Color.WhiteSmoke, False)
            tTextProperties.VAlign = VerAlignTypes.Top
            For iHandles = 0 To SizingHandles.Count - 1
                SizeHandle = SizingHandles.Item(iHandles).GetPoint
                ' Labels sit half a handle above each handle, and coordinates times
                ' myScaleFact are in detail units.
                SizeHandle.Y += cApp.SizingHandleSize / 2
                If myShowCordsInDetUnits Then
                    tText = "X=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.X * myScaleFact)
                Else
                    tText = "X=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.X * myScaleFact, True)
                End If
                inViewer.DrawTextAtPoint(inPaper, tText, tTextProperties, SizeHandle, True, tDrawObjProperty)
            Next
            ' myCL is in viewer units, so tLen * myScaleFact gives detail units; at scale 40 a
            ' 15-unit line shows 600.
            tLen = myCL.Length()
            If myShowCordsInDetUnits Then
                tText = "L=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(tLen * myScaleFact)
            Else
                tText = "L=" & cApp.WorkUnits.FormatLengthCords(tLen * myScaleFact, True)
            End If
            tCLCent = myCL.GetMidPoint
            ' Label alignment flips with the sign of CallDy, and zero is treated like a
            ' negative value.
            If myExt.CallDy > 0 Then
                tTextProperties.VAlign = VerAlignTypes.Bot
            Else
                tTextProperties.VAlign = VerAlignTypes.Top
            End If
            inViewer.DrawTextAtPoint(inPaper, tText, tTextProperties, tCLCent, True, tDrawObjProperty)
            LocateComboBox()
            ' Forces the handles visible on each selected draw so that SelectAtPoint tests
            ' them.
            SizingHandles.SetVisible(True)

            SizingHandles.Draw2D(inPaper, inViewer)
        Else
            ''''restore active control for overlap
            myCO.CallOut.TextPt.Alive = True
            myCO.Draw2D(inPaper, inViewer)
        End If
    End Function

    ''' <summary>
    ''' Locates the ID Combo Box ( myCBO)  at the point perpendicular to the selected point
    ''' </summary>
    Private Function LocateComboBox() As FunctionResponse
        Try

            Dim tX, tY As Double
            Dim tDevX, tDevY As Single
            ' The combo is placed at callout point Item(1), centered vertically on it and
            ' offset by the PicBox position.
            tX = myCO.CallOut.Points.Item(1).X
            tY = myCO.CallOut.Points.Item(1).Y

            tDevX = myViewer.ProjectedToDeviceX(tX)
            tDevY = myViewer.ProjectedToDeviceY(tY)


            tDevX += myViewer.PicBox.Left
            tDevY += (myViewer.PicBox.Top - myCBO.Height / 2)
            myCBO.Width = 75
            myCBO.Location = New Point(CInt(tDevX), CInt(tDevY))
            myCBO.Focus()


        Catch ex As System.Exception
            Dim ds As Double = myScaleFact
        End Try

    End Function
    Private Function LocateHandles() As FunctionResponse

        Dim tScaleFact As Double = myScaleFact
        Dim tBar1X, tBar2X As Double
        Dim tBar1Y As Double

        ''''get the CL location
        tBar1X = myCL.Pt1.X
        tBar2X = myCL.Pt2.X
        tBar1Y = myCL.Pt1.Y

        ''''place the sizing handles for  bar 1
        SizingHandles.Item(SizingHandleIDs.Bar1).SetPosition(tBar1X, tBar1Y)
        ''''place the sizing handles for bar 2
        SizingHandles.Item(SizingHandleIDs.Bar2).SetPosition(tBar2X, tBar1Y)


    End Function
    ''' <summary>
    ''' gets the designation from the comboBox 
    ''' </summary>
    Private Sub UpdateAfterEdit()
        ' There is no Try here, so an exception reaches the Catch in OnMouseUp before
        ' myCBOVisible is cleared, and the combo stays shown.
        If myCBO IsNot Nothing Then
            Dim tText As String
            Dim CallDesig As String
            Dim strDesig As String

            CallDesig = myCBO.Text
            'extract call marking and redraw
            strDesig = cApp.RebarSet.GetBarDesignation(CallDesig)
            If strDesig <> "" Then
                myExt.BarDesig = strDesig
                GenerateRebarCall()

                ''''assign y cordinate of the call
                myExt.SetDistances(myExt.X1, myOldRefPt.Y)

                myDetObj.UpdateTopBotRebarExtent(myExt, myExt.ParentTag)

            Else
                tText = "Can not interpret '" & CallDesig & "' as valid Rebar Size."
                tText &= vbCrLf & vbCrLf
                tText &= "Previous value will be retained."
                cApp.ShowMsgBox(tText)
            End If
        End If
    End Sub

End Class

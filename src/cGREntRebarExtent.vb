Option Compare Text
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports SelteVo.MiscFunctions.Misc
Imports System.Math

Friend Class cGREntRebarExtent
    Inherits cGraphicEntity

    'member vars
    Private myRE As sRebarExtentStrip
    Private myCall As sLineDotCall

    ''' <summary>
    ''' returns associated region
    ''' </summary>
    Private myRegion As cDetRegionSlab
    Private myDrawTag, myTxtTag As String
    Private myCL As sLine2D
    Private myBound As sBounds2D

    ''' <summary>
    ''' Vertical shift of the callout in viewer units, equal to -myBound.MinY / myScaleFact; it
    ''' is fixed at construction.
    ''' </summary>
    Private myYOffset As Double

    ''' <summary>
    ''' True to show the X,Y cordinates of the sizing handles in Det units
    ''' False to show the X,Y cordinates of the sizing handles in Layout units
    ''' </summary>
    Protected myShowCordsInDetUnits As Boolean = True

    ''' <summary>
    ''' Does sizing handle editing to the Dowel ID if true
    ''' </summary>
    Private myCBOVisible As Boolean = False

    ''' <summary>
    ''' Prevents the combobox from closing on the same mouse up as it did on.  
    ''' </summary>
    Private myCBOCanHide As Boolean = False
    ''' <summary>
    ''' Current viewer 
    ''' </summary>
    Private myViewer As cGraphicViewerGDI

    ''' <summary>
    ''' Contains the label in the Combo box 
    ''' </summary>
    Private WithEvents myTB As TextBox

    ''' <summary>
    ''' Contains the list of Possible
    ''' </summary>
    Private WithEvents myCBO As ComboBox

    ''' <summary>
    ''' enumeration for handles on this object
    ''' </summary>
    Private Enum SizingHandleIDs
        ''' <summary>
        ''' Values are indexes into SizingHandles and must match the AddNew order in
        ''' InitializeSizingHandles. Bar21 and Bar22 (5 and 6) exist only for a two-line
        ''' callout, and None has no handle.
        ''' </summary>
        Bar11 = 0
        Bar12 = 1
        CallP1
        CallP2
        CallBar
        Bar21
        Bar22
        None
    End Enum

    Public Event CallModified(ByVal sender As cGREntRebarExtent, ByVal outExt As sRebarExtentStrip)

    ''' <summary>
    ''' inExt must hold an sRebarExtentStrip or CType throws. Fields are assigned before
    ''' InitializeSizingHandles because handle placement reads myRE, myCL and myYOffset, and the
    ''' handle count depends on myCall.Lines.Count.
    ''' </summary>
    Public Sub New(ByVal inExt As iRebarExtent, ByVal inCall As sLineDotCall, ByVal inRegion As cDetRegionSlab, ByVal inScaleFact As Double, ByVal inCL As sLine2D, ByVal inRBound As sBounds2D)
        Dim i As Integer
        myRE = CType(inExt, sRebarExtentStrip)
        myCall = inCall
        myScaleFact = inScaleFact
        myRegion = inRegion
        myCL = inCL
        myBound = inRBound
        ''''''sets the  offset of the call so it is placed below the region
        myYOffset = -myBound.MinY / myScaleFact
        ' This offset, in viewer units, is also added to the handle Y values in LocateHandles
        ' and reapplied after each regeneration in UpdateAfterEdit. myScaleFact must be set
        ' first and nonzero. For example, MinY = -120 at scale 40 gives 3.
        myCall.Move(0, myYOffset)
        For i = 1 To myCall.Lines.Count
            If myCall.Lines.PLines(i).DispTag <> "" Then
                ' myDrawTag keeps the last nonempty line tag; UpdateAfterEdit applies it to
                ' every regenerated line.
                myDrawTag = myCall.Lines.PLines(i).DispTag
                myCall.Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myCall.Lines.PLines(i).DispTag, OutputDevices.GDIPlus)
                myCall.Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.Lines.PLines(i).DispTag, OutputDevices.GDIPlus)
            End If
        Next
        myCall.CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)
        myCall.CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)

        myTxtTag = myCall.CallOut.DisplayTag
        ' The entity is not dragged as a whole; changes go through the handles and the combo
        ' edit.
        Moveable = False
        InitializeSizingHandles()
    End Sub

    Public Property DetRegion() As cDetRegionSlab
        Get
            Return myRegion
        End Get
        Set(ByVal Value As cDetRegionSlab)
            myRegion = Value
        End Set
    End Property

    Private Sub InitializeSizingHandles()
        SizingHandles.Clear()
        ' This writes the application-wide handle size, which Draw2D also uses to offset the
        ' coordinate labels by half a handle.
        cApp.SizingHandleSize = 0.1
        ''''add sizing handles for the bar 1
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        ''''add leader line
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.Locked)
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.Locked)
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Circle, SizingDirectionTypes.AlongXY)
        ''''add sizing handles for the bar 2
        If myCall.Lines.Count = 2 Then
            SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
            SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        End If
        Dim iStrip As Integer
        For iStrip = 0 To SizingHandles.Count - 1
            SizingHandles.Item(iStrip).DrawProperties = New sDrawProperties(Color.Black, 1, Color.Cyan, True)
        Next
        ''''ecc handle properties
        SizingHandles.Item(2).DrawProperties = New sDrawProperties(Color.Black, 1, Color.Wheat, True)
        SizingHandles.Item(3).DrawProperties = New sDrawProperties(Color.Black, 1, Color.Wheat, True)
        LocateHandles()
    End Sub


    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        'if the drawing is zoomed to see the sizing handles then check if any is hit
        If SizingHandles.IsAnyVisible Then
            SizingHandles.SelectAtPoint(inX, inY)
        End If

        ' A handle hit or a callout hit selects the entity; otherwise the function returns
        ' False without clearing Selected.
        If SizingHandles.IsAnySelected Then
            Selected = True
            Return True
        ElseIf myCall.SelectAtPoint(inX, inY) Then
            Selected = True
            Return True
        End If

    End Function

    ''' <summary>
    ''' Return true if anything that caused this call to be selected, should cause it to be treated as double clicked
    ''' </summary>
    ''' <param name="inArgs"></param>
    ''' <param name="inDrawMode"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnDoubleClick(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Dim CallDesig As String
        Dim strDesig() As String
        Dim CallNumber, i As Integer
        ' myCBO is assigned only by Draw2D while selected and is cleared after each committed
        ' edit, so a double-click works only after a selected redraw.
        If Selected AndAlso myCBO IsNot Nothing Then
            ' The shared boxes take the bar's own size and count (a slab editing call-out may
            ' show no count) only here, when its edit opens, so a bar picked while another bar's
            ' boxes are open leaves that bar's values in them.
            CallDesig = myRE.BarDesig
            CallNumber = myRE.NumbBarsTot
            'load all possible designations
            myCBO.Items.Clear()
            strDesig = (cApp.RebarSet.Designations(True))
            myCBO.Items.AddRange(strDesig)
            ' Option Compare Text makes this match case-insensitive; with no match, nothing is
            ' selected after the Clear above.
            For i = 0 To strDesig.GetUpperBound(0)
                If strDesig(i) = CallDesig Then
                    myCBO.SelectedIndex = i
                    Exit For
                End If
            Next
            myTB.Text = CStr(CallNumber)
            myTB.Visible = True
            myCBO.Visible = True
            myCBOVisible = True
            ' Reset so that the mouse-up of this double-click does not close the editor.
            myCBOCanHide = False
            'prevents the spinner buttons in the combo from triggering events
            myViewer.SkipTextBoxEvents = True
            LocateComboBox()
            myViewer.RefreshDisplay()
        End If
    End Sub

    ''' <summary>
    ''' overridden mouse up calls update so that edits may be made
    ''' </summary>
    ''' <param name="inArgs">arguments for the mouse movement</param>
    Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Try
            'update only if the combo box is visible and we want to update
            If myCBOVisible Then
                ' Two-phase close. The mouse-up that ends the double-click only arms
                ' myCBOCanHide further down, and the next mouse-up commits the edit and hides
                ' both controls. The flag is tested before it is set, which is what stops the
                ' first mouse-up from committing.
                If myCBOCanHide Then
                    UpdateAfterEdit()
                    myCBOVisible = False
                    'enables the spinner buttons on the text box to trigger events
                    myViewer.SkipTextBoxEvents = False
                    If myCBO IsNot Nothing Then
                        myCBO.Visible = False
                        myCBO = Nothing
                    End If
                    If myTB IsNot Nothing Then
                        myTB.Visible = False
                        myTB = Nothing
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
    ''' Draws the offset line the reference line(s) and the call out
    ''' </summary>
    ''' <param name="inPaper"></param>
    ''' <param name="inViewer"></param>
    ''' <returns></returns>
    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tDrawObjProperty As sDrawProperties
        Dim tTextProperties As sTextProperties
        Dim SizeHandle As sPoint2D
        Dim iHandles As Integer
        Dim tText As String
        ' Kept for LocateComboBox, which converts positions to device pixels through this
        ' viewer.
        myViewer = inViewer
        If Me.Selected Then
            ' The viewer's shared combo and text box are borrowed on every selected draw.
            myCBO = inViewer.ComboBox1
            myTB = inViewer.TextBox
            ' only set an active control if the text isnt being modified
            myCall.CallOut.TextPt.Alive = Not myCBOVisible
            myCall.Draw2D(inPaper, inViewer)
            ''''draw the sizing handles for the flip line
            tTextProperties = New sTextProperties(Color.Blue, "Arial", 0)
            tDrawObjProperty = New sDrawProperties(Color.Black, 1, Color.WhiteSmoke, False)
            For iHandles = 0 To SizingHandles.Count - 1
                SizeHandle = SizingHandles.Item(iHandles).GetPoint
                ' Bar ends get an X label, leader ends a Y label, and CallBar both. Values
                ' times myScaleFact are in detail units, so X = 2.5 at scale 40 shows 100.
                ' Each label sits half a handle above or below its handle.
                Select Case iHandles
                    Case SizingHandleIDs.Bar11, SizingHandleIDs.Bar12
                        tTextProperties.VAlign = VerAlignTypes.Bot
                        If myShowCordsInDetUnits Then
                            tText = "X=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.X * myScaleFact)
                        Else
                            tText = "X=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.X * myScaleFact, True)
                        End If
                        SizeHandle.Y -= cApp.SizingHandleSize / 2
                    Case SizingHandleIDs.Bar21, SizingHandleIDs.Bar22
                        tTextProperties.VAlign = VerAlignTypes.Top
                        If myShowCordsInDetUnits Then
                            tText = "X=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.X * myScaleFact)
                        Else
                            tText = "X=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.X * myScaleFact, True)
                        End If
                        SizeHandle.Y += cApp.SizingHandleSize / 2
                    Case SizingHandleIDs.CallBar
                        tTextProperties.VAlign = VerAlignTypes.Bot
                        If myShowCordsInDetUnits Then
                            tText = "X=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.X * myScaleFact)
                            tText = tText & ", Y=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.Y * myScaleFact)
                        Else
                            tText = "X=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.X * myScaleFact, True)
                            tText = tText & ", Y=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.Y * myScaleFact, True)
                        End If
                        SizeHandle.Y -= cApp.SizingHandleSize / 2
                    Case SizingHandleIDs.CallP1
                        tTextProperties.VAlign = VerAlignTypes.Top
                        If myShowCordsInDetUnits Then
                            tText = "Y=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.Y * myScaleFact)
                        Else
                            tText = "Y=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.Y * myScaleFact, True)
                        End If
                        SizeHandle.Y += cApp.SizingHandleSize / 2
                    Case SizingHandleIDs.CallP2
                        tTextProperties.VAlign = VerAlignTypes.Bot
                        If myShowCordsInDetUnits Then
                            tText = "Y=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(SizeHandle.Y * myScaleFact)
                        Else
                            tText = "Y=" & cApp.WorkUnits.FormatLengthCords(SizeHandle.Y * myScaleFact, True)
                        End If
                        SizeHandle.Y -= cApp.SizingHandleSize / 2
                End Select
                inViewer.DrawTextAtPoint(inPaper, tText, tTextProperties, SizeHandle, True, tDrawObjProperty)
            Next
            SizingHandles.Draw2D(inPaper, inViewer)

            ' This runs on every selected redraw, so the controls follow the current
            ' projection; the combo takes focus unless the user is typing in the text box.
            LocateComboBox()
        Else
            ''''restore active control for overlap
            myCall.CallOut.TextPt.Alive = True
            myCall.Draw2D(inPaper, inViewer)
        End If
    End Function

    ''' <summary>
    ''' Locates the ID Combo Box ( myCBO)  at the point perpendicular to the selected point
    ''' </summary>
    Private Function LocateComboBox() As FunctionResponse
        Try

            Dim tX, tY As Single
            Dim tMidY As Double
            Dim tCallOffX, tCLX, tRefPt As Double
            Dim tY1, tY2 As Double
            Dim tBarX1, tBarX2 As Double
            Dim tText As String
            tY1 = SizingHandles.Item(SizingHandleIDs.CallP2).GetPoint.Y
            tY2 = SizingHandles.Item(SizingHandleIDs.CallP1).GetPoint.Y
            tCallOffX = myCall.CallOut.TextOffset.X
            tCLX = myCL.Pt1.X / myScaleFact
            tBarX1 = myRE.Bar1X1 / myScaleFact
            tBarX2 = myRE.Bar1X2 / myScaleFact
            ' Fraction CallX along bar 1. With Bar1X1 = 0, Bar1X2 = 400, scale 40 and CallX
            ' 0.5 this is 0 + 10 * 0.5 = 5 viewer units.
            tRefPt = tBarX1 + (tBarX2 - tBarX1) * myRE.CallX
            tText = myCall.CallOut.TextPt.Text
            ' The callout text offset X acts as a fraction along the leader from CallP1 (0) to
            ' CallP2 (1). With CallP2 at Y = 1, CallP1 at Y = 3 and offset 0.25 this gives 1 +
            ' 2 * 0.75 = 2.5.
            tMidY = tY1 + (tY2 - tY1) * (1 - tCallOffX)
            tX = myViewer.ProjectedToDeviceX(tRefPt)
            tY = myViewer.ProjectedToDeviceY(tMidY)
            tX += myViewer.PicBox.Left
            ' Device coordinates are shifted by the PicBox position and by half the combo
            ' height, so the combo centers on tMidY.
            tY += (myViewer.PicBox.Top - myCBO.Height / 2)
            myCBO.Width = 75
            myCBO.Location = New Point(CInt(tX), CInt(tY))
            If Not myTB.Focused Then myCBO.Focus()
            myTB.Width = 50
            ' The text box sits left of the combo with a 10-pixel gap (60 offset, 50 wide).
            myTB.Left = CInt(tX - 60)
            myTB.Top = CInt(tY)
            myTB.Height = myCBO.Height

        Catch ex As System.Exception
            Dim ds As Double = myScaleFact
        End Try

    End Function

    ''' <summary>
    ''' gets the designation from the comboBox 
    ''' </summary>
    Private Sub UpdateAfterEdit()
        Try
            Dim CallNumber As String
            Dim CallDesig As String
            Dim strDesig As String
            Dim tNumb As Integer
            Dim i As Integer
            Dim tMessage As String
            Dim tYOff As Double
            CallNumber = myTB.Text
            CallDesig = myCBO.Text
            'extract call marking and redraw
            strDesig = cApp.RebarSet.GetBarDesignation(CallDesig)
            ' CInt rounds halves to even, so "2.5" gives 2 and "3.5" gives 4. Text it cannot
            ' convert throws, the Catch below absorbs it, no message is shown and the previous
            ' values stay.
            tNumb = CInt(CallNumber)
            ' Both values must be valid. An empty designation or a count of zero or less
            ' leaves myRE unchanged, and the message lists every failing part.
            If strDesig <> "" And tNumb > 0 Then
                tYOff = myYOffset
                myRE.BarDesig = strDesig
                myRE.NumbBarsTot = tNumb
                ' Regenerated at a fixed surface and layer, replacing the shifted callout set
                ' up in the constructor.
                myCall = myRE.GetCalloutInPlan(myRE.CallX, myRE.BarY, myRE.BarDy, SurfaceLocations.Bottom, RebarStripLayerTypes.StripA)
                myCall.CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)
                For i = 1 To myCall.Lines.Count
                    myCall.Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myDrawTag, OutputDevices.GDIPlus)
                    myCall.Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(myDrawTag, OutputDevices.GDIPlus)
                Next
                ' Scale before moving, because the generated callout is in detail units while
                ' myYOffset is already in viewer units. With scale 40 and offset 3, moving
                ' first would shrink the shift to 3 / 40 = 0.075.
                myCall.Scale(1 / myScaleFact, 1 / myScaleFact)
                myCall.Move(0, tYOff)
                myRegion.UpdateRebarExtent(myRE, CStr(Tag))
            Else
                tMessage = "Can not interpret '" & CallNumber & "-" & CallDesig & "' as valid Rebar call."
                tMessage &= vbCrLf
                'if were here then either the desig or quanity is invalid
                If tNumb <= 0 Then
                    tMessage &= " Invalid number of bars."
                End If
                If strDesig = "" Then
                    tMessage &= " Invalid bar size."
                End If
                tMessage &= vbCrLf & vbCrLf
                tMessage &= "Previous values will be retained."
                cApp.ShowMsgBox(tMessage)
            End If


        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Locates the handles for the rebar extent
    ''' </summary>
    ''' <returns></returns>
    Private Function LocateHandles() As FunctionResponse
        Dim tScaleFact As Double = myScaleFact
        Dim tYoffset As Double = myYOffset
        Dim tCLX, tCLY, tCallY As Double
        Dim tLBar1X, tRBar1X, tRefPt As Double
        Dim tLBar1Y, tRBar1Y, tRBarY As Double

        ''''get the CL location
        tCLX = myCL.Pt1.X / myScaleFact
        tCLY = myCL.Pt1.Y / myScaleFact
        tCallY = myRE.CLine.Pt1.Y / myScaleFact
        ' Handle Y values add the callout line's own Y to the same below-region shift that was
        ' applied to myCall.
        tYoffset += tCallY

        tLBar1X = tCLX + myRE.Bar1X1 / tScaleFact
        tRBar1X = tCLX + myRE.Bar1X2 / tScaleFact
        tRefPt = tLBar1X + (tRBar1X - tLBar1X) * myRE.CallX
        ' The leader ends sit BarDy inside each side: CallP1 at YLeft - BarDy and CallP2 at
        ' -YRight + BarDy.
        tLBar1Y = tYoffset + (myRE.YLeft - myRE.BarDy) / tScaleFact
        tRBar1Y = tYoffset + (-myRE.YRight + myRE.BarDy) / tScaleFact
        ' BarY is a fraction from -YRight (0) to YLeft (1), in detail units before scaling.
        ' With YLeft = YRight = 200, BarY 0.25 and scale 40 this gives (-200 + 400 * 0.25) /
        ' 40 = -2.5, plus the offset.
        tRBarY = tYoffset + (-myRE.YRight + (myRE.YLeft + myRE.YRight) * myRE.BarY) / tScaleFact

        ''''place the sizing handles for bar 1
        SizingHandles.Item(SizingHandleIDs.Bar11).SetPosition(tLBar1X, tRBarY)
        SizingHandles.Item(SizingHandleIDs.Bar12).SetPosition(tRBar1X, tRBarY)

        ''''place the sizing handles for Call Leader
        SizingHandles.Item(SizingHandleIDs.CallP1).SetPosition(tRefPt, tLBar1Y)
        SizingHandles.Item(SizingHandleIDs.CallP2).SetPosition(tRefPt, tRBar1Y)
        SizingHandles.Item(SizingHandleIDs.CallBar).SetPosition(tRefPt, tRBarY)

        ''''sets handles for the second top-bottom bars if any
        If myCall.Lines.Count = 2 And SizingHandles.Count > SizingHandleIDs.CallBar + 1 Then
            ' Bar 2 handles sit 4 detail units higher in Y than bar 1, which at scale 40 is
            ' 0.1, one handle width. The count test keeps Bar21 and Bar22 from being indexed
            ' when only five handles exist.
            Dim tOff As Double = 4 / tScaleFact
            tLBar1X = tCLX + myRE.Bar2X1 / tScaleFact
            tRBar1X = tCLX + myRE.Bar2X2 / tScaleFact
            ''''place the sizing handles for bar 2
            SizingHandles.Item(SizingHandleIDs.Bar21).SetPosition(tLBar1X, tRBarY + tOff)
            SizingHandles.Item(SizingHandleIDs.Bar22).SetPosition(tRBar1X, tRBarY + tOff)
        End If
    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
    End Function

End Class '' end cGREntRebarExtent

' Shows a beam's stirrup run in elevation as a call-out, with two square handles at the ends of
' the run's centre line, and lets the user edit the bar size and bar count in place. The
' constructor brings the call-out into drawing units, styles it and places the handles. Draw2D
' must run before any edit, because it captures the viewer and the viewer's shared combo box and
' text box. A double-click then fills and shows those boxes. A later mouse-up commits the values
' through UpdateAfterEdit, which rebuilds the call-out and passes the changed extent to the beam.
Option Compare Text
Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Friend Class cGREntRebarStirrups
    Inherits cGraphicEntity
    ''' <summary>
    ''' The values follow the order in which InitializeSizingHandles adds the handles, so CallP1 is
    ''' index 0 and CallP2 is index 1, and both are used directly as handle indices.
    ''' </summary>
    Private Enum SizingHandleIDs
        CallP1
        CallP2

        None
    End Enum

    Private myRE As sRebarExtentStirrup
    Private myCall As sLineDotCall
    Private myBeam As cDetObjBeamRC
    Private myDrawTag As String
    Private myTxtTag As String
    Private myCL As sLine2D 'elevation
    Private myBound As sBounds2D 'elevation 
    ''' <summary>
    ''' Held in drawing units: the bound's MinY divided by the scale factor, reused when the
    ''' call-out is rebuilt after an edit.
    ''' </summary>
    Private myYOffset As Double 'elevation
    Protected myShowCordsInDetUnits As Boolean = True
    ''' <summary>
    ''' The two flags run a two-step close: OnDoubleClick sets visible and not-hideable, the first
    ''' mouse-up after that only makes the boxes hideable, and the next mouse-up commits and hides
    ''' them.
    ''' </summary>
    Private myCBOVisible As Boolean = False
    Private myCBOCanHide As Boolean = False
    ''' <summary>
    ''' Captured in Draw2D; OnDoubleClick and LocateComboBox rely on it being set.
    ''' </summary>
    Private myViewer As cGraphicViewerGDI

    ''' <summary>
    ''' These point at the viewer's shared controls only after a selected draw; OnMouseUp sets them
    ''' back to Nothing once it has committed the edit.
    ''' </summary>
    Private WithEvents myTB As TextBox
    Private WithEvents myCBO As ComboBox

    Public Event CallModified(sender As cGREntRebarStirrups, _
                              outExt As sRebarExtentStirrup)

    Public Sub New(ByVal inExt As iRebarExtent, _
                   ByVal inCall As sLineDotCall, _
                   ByVal inBeam As cDetObjBeamRC, _
                   ByVal inScaleFact As Double, _
                   ByVal inCL As sLine2D, _
                   ByVal inRBound As sBounds2D)
        MyBase.New()
        myRE = inExt
        myCall = inCall
        myScaleFact = inScaleFact
        myBeam = inBeam
        myCL = inCL
        myBound = inRBound
        ' The call-out is moved first and then scaled down; UpdateAfterEdit repeats this order so
        ' that a rebuilt call-out lands in the same place.
        myYOffset = myBound.MinY / myScaleFact
        myCall.Move(0, myYOffset)
        myCall.Scale(1 / myScaleFact, 1 / myScaleFact)
        myCL.Scale(1 / myScaleFact, 1 / myScaleFact)
        ' Each polyline with a display tag gets drawing and text styles from the view options for
        ' GDI+, and the last tagged line's tag is kept in myDrawTag to style every line of a
        ' rebuilt call-out.
        For i As Integer = 1 To myCall.Lines.Count
            If myCall.Lines.PLines(i).DispTag <> "" Then
                myDrawTag = myCall.Lines.PLines(i).DispTag
                myCall.Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myCall.Lines.PLines(i).DispTag, OutputDevices.GDIPlus)
                myCall.Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.Lines.PLines(i).DispTag, OutputDevices.GDIPlus)
            End If
        Next
        myCall.CallOut.DrawProperties = cApp.GetDrawPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)
        myCall.CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)
        myTxtTag = myCall.CallOut.DisplayTag
        MyBase.Moveable = False
        Call InitializeSizingHandles()
    End Sub

    Public Property DetObject() As cDetObjBeamRC
        Get
            Return myBeam
        End Get
        Set(value As cDetObjBeamRC)
            myBeam = value
        End Set
    End Property

    Private Sub InitializeSizingHandles()
        SizingHandles.Clear()
        ' This sets the handle size shared on cApp, so it also changes the label offset in Draw2D
        ' and anything else that reads SizingHandleSize.
        cApp.SizingHandleSize = 0.1
        ' Both handles start at the origin and get their real positions from LocateHandles at the
        ' end.
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        SizingHandles.AddNew(0, 0, cApp.SizingHandleSize, BasicShapeTypes.Square, SizingDirectionTypes.AlongX)
        For i As Integer = 0 To SizingHandles.Count - 1
            SizingHandles.Item(i).DrawProperties = New sDrawProperties(Color.Black, 1, Color.Cyan, True, True)
        Next
        Call LocateHandles()
    End Sub

    ''' <summary>
    ''' Handles are tested before the call-out, so a hit on a handle takes precedence; when neither
    ''' is hit, the function ends without a Return and yields False.
    ''' </summary>
    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        'check the sizing handles
        If (SizingHandles.IsAnyVisible) Then SizingHandles.SelectAtPoint(inX, inY)
        If SizingHandles.IsAnySelected() Then
            MyBase.Selected = True
            Return True
        End If
        If myCall.SelectAtPoint(inX, inY) Then
            MyBase.Selected = True
            Return True
        End If
    End Function

    Public Overrides Sub OnDoubleClick(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        If Selected Then
            If myCBO Is Nothing Then Return
            ' The shared boxes take the run's own values only here, when its edit opens (as
            ' cGREntRebarExtentSingle does), so a run picked while another bar's boxes are open
            ' leaves that bar's values in them.
            Dim myDesig As String = myRE.BarDesig
            ' The bar count is the centre-line length over the spacing, rounded by CInt, e.g. 3000
            ' over 250 gives 12; this value seeds the count box.
            Dim myNumbars As Integer = CInt(myRE.CLine.Length / myRE.Spacing)

            myCBO.Items.Clear()
            Dim myDesigs As String()
            myDesigs = cApp.RebarSet.Designations(True)
            myCBO.Items.AddRange(myDesigs)
            ' If no designation matches, nothing is selected after the Clear above.
            For i As Integer = 0 To myDesigs.GetUpperBound(0)
                If myDesigs(i) = myDesig Then
                    myCBO.SelectedIndex = i
                    Exit For
                End If
            Next
            myTB.Text = CStr(myNumbars)
            myTB.Visible = True
            myCBO.Visible = True
            myCBOVisible = True
            myCBOCanHide = False
            ' OnMouseUp sets this back to False when the boxes close.
            myViewer.SkipTextBoxEvents = True
            Call LocateComboBox()
            myViewer.RefreshDisplay()
        End If
    End Sub

    Public Overrides Sub OnMouseUp(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        Try
            ' Once the boxes are hidden and the references dropped, the next double-click needs
            ' another selected draw to pick the controls up again; any exception is absorbed,
            ' leaving the flags as far as they got.
            If myCBOVisible Then
                If myCBOCanHide Then
                    UpdateAfterEdit()
                    myCBOVisible = False
                    myViewer.SkipTextBoxEvents = False
                    If Not myCBO Is Nothing Then
                        myCBO.Visible = False
                        myCBO = Nothing
                    End If
                    If Not myTB Is Nothing Then
                        myTB.Visible = False
                        myTB = Nothing
                    End If
                End If
                If myCBOCanHide = False Then
                    myCBOCanHide = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function Draw2D(inPaper As System.Drawing.Graphics, _
                                     inViewer As cGraphicViewerGDI) As Boolean
        myViewer = inViewer
        If Selected Then
            myCBO = inViewer.ComboBox1
            myTB = inViewer.TextBox
            ' The call-out text is switched off while the edit boxes are showing, since they sit
            ' over the same run.
            myCall.CallOut.TextPt.Alive = Not myCBOVisible
            myCall.Draw2D(inPaper, inViewer)
            Dim myCoordTextProps As sTextProperties = New sTextProperties(Color.Blue, "Arial", 0)
            Dim myCoordDrawProps As sDrawProperties = New sDrawProperties(Color.Black, 1, Color.WhiteSmoke, False, True)
            ' Each handle is labelled with its X position turned back into model units by
            ' multiplying by the scale factor, e.g. 70 at scale 50 prints 3500, formatted either
            ' as a bar length in detailing units or as a coordinate.
            For i As Integer = 0 To SizingHandles.Count - 1
                Dim myPT As sPoint2D = SizingHandles.Item(i).GetPoint()
                Dim myTxt As String = ""
                Select Case i
                    Case SizingHandleIDs.CallP1, SizingHandleIDs.CallP2
                        myCoordTextProps.VAlign = VerAlignTypes.Bot
                        If myShowCordsInDetUnits Then
                            myTxt = "X=" & cApp.WorkUnits.ConvertUnitAndFormatBarLength(myPT.X * myScaleFact)
                        Else
                            myTxt = "X=" & cApp.WorkUnits.FormatLengthCords(myPT.X * myScaleFact, True)
                        End If
                        ' The bottom-aligned label anchor is moved half a handle size down from
                        ' the handle centre.
                        myPT.Y = myPT.Y - cApp.SizingHandleSize / 2
                End Select
                inViewer.DrawTextAtPoint(inPaper, myTxt, myCoordTextProps, myPT, True, myCoordDrawProps)
            Next
            SizingHandles.Draw2D(inPaper, inViewer)
            ' This runs on every selected draw, so the boxes follow pan and zoom; the count box
            ' keeps the focus while the user types in it.
            Call LocateComboBox()
        Else
            myCall.CallOut.TextPt.Alive = True
            myCall.Draw2D(inPaper, inViewer)
        End If
    End Function

    Private Function LocateComboBox() As FunctionResponse
        Try
            'place the combbox above the point
            Dim myY2 As Double = SizingHandles.Item(SizingHandleIDs.CallP2).GetPoint.Y
            Dim myY1 As Double = SizingHandles.Item(SizingHandleIDs.CallP1).GetPoint.Y
            Dim myTxtOff As Double = myCall.CallOut.TextOffset.X
            Dim myPercent As Double = 0.5
            Dim myX1 As Double = myRE.CLine.Pt1.X / myScaleFact
            Dim myX2 As Double = myRE.CLine.Pt2.X / myScaleFact
            Dim myX As Double = myX1 + (myX2 - myX1) * myPercent
            Dim myTxt As String = myCall.CallOut.TextPt.Text
            Dim myY As Double = myY2
            Dim myPX As Single = myViewer.ProjectedToDeviceX(myX)
            Dim myPY As Single = myViewer.ProjectedToDeviceY(myY)
            ' Device coordinates are relative to the picture box, so its offset within the parent
            ' is added; the combo box is raised by half its height to centre it on the point.
            myPX = myPX + myViewer.PicBox.Left
            myPY = myPY + (myViewer.PicBox.Top - myCBO.Height / 2)
            myCBO.Width = 75
            myCBO.Location = New Point(myPX, myPY)
            If Not myTB.Focused Then myCBO.Focus()
            ' The 50-pixel count box sits 60 pixels left of the combo box, leaving a 10-pixel gap,
            ' with the same top and height.
            myTB.Width = 50
            myTB.Left = myPX - 60
            myTB.Top = myPY
            myTB.Height = myCBO.Height
        Catch ex As Exception
            Dim myNumbars As Double = myScaleFact
        End Try
    End Function

    Private Function LocateHandles() As FunctionResponse
        Dim myScale As Double = myScaleFact
        Dim myTxtPos As Double = 0.4
        Dim myY, myCallXOff As Double
        myY = myYOffset
        myCallXOff = 0
        Dim myCLY As Double = myCL.Pt1.Y / myScaleFact
        Dim myCLLineY As Double = myRE.CLine.Pt1.Y / myScaleFact
        myY = myCLLineY
        ' The handles sit at the ends of the extent's centre line in drawing units, e.g. X 500 and
        ' 3500 at scale 50 give 10 and 70, at the height of the line's first point.
        Dim myX1 As Double = myCallXOff + myRE.CLine.Pt1.X / myScale
        Dim myX2 As Double = myCallXOff + myRE.CLine.Pt2.X / myScale
        Dim myX As Double = myX1 + (myX2 - myX1) * myTxtPos
        Dim myY2 As Double = myY
        SizingHandles.Item(0).SetPosition(myX1, myY2)
        SizingHandles.Item(1).SetPosition(myX2, myY2)
    End Function

    ''' <summary>
    ''' The body is empty, so a rectangle selection returns False and never picks this run.
    ''' </summary>
    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean

    End Function

    Private Sub UpdateAfterEdit()
        Try
            Dim myTxt As String = myTB.Text
            Dim myDesig2 As String = myCBO.Text
            ' The combo text is mapped to a designation, and an empty result marks an unknown
            ' size.
            Dim myDesig As String = cApp.RebarSet.GetBarDesignation(myDesig2)
            ' Text that CInt cannot convert raises an exception, which the Catch at the end
            ' absorbs, so nothing changes and no message appears.
            Dim myNumbars As Integer = CInt(myTxt)
            ' And evaluates both sides; a count of zero or less, or an empty designation, leaves
            ' the extent as it was and reports which part failed.
            If myDesig <> "" And myNumbars > 0 Then
                Dim myYOff As Double = myYOffset
                Dim myLW As Double = myRE.CLine.Length
                myRE.BarDesig = myDesig
                ' Spacing is the extent length divided by the count, e.g. 3000 over 12 bars gives
                ' 250. A count left as the run has it (as its call-out counts it) keeps the spacing.
                If myNumbars <> CInt(myLW / myRE.Spacing) Then myRE.Spacing = myLW / myNumbars
                ' The callout is rebuilt from the changed extent, restyled with the stored tag,
                ' and moved and scaled to drawing units as the constructor does before the beam
                ' is updated.
                myCall = myRE.GetCalloutInElevation(0, 0, 0, SurfaceLocations.None)
                myCall.CallOut.TextProperties = cApp.GetTextPropertiesFromViewOpts(myCall.CallOut.DisplayTag, OutputDevices.GDIPlus)
                For i As Integer = 1 To myCall.Lines.Count
                    myCall.Lines.PLines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myDrawTag, OutputDevices.GDIPlus)
                    myCall.Lines.PLines(i).TextProperties = cApp.GetTextPropertiesFromViewOpts(myDrawTag, OutputDevices.GDIPlus)
                Next
                myCall.Move(0, myYOff)
                myCall.Scale(1 / myScaleFact, 1 / myScaleFact)
                ' The beam receives the changed extent under the extent's parent tag.
                myBeam.UpdateWebRebarExtent(myRE, myRE.ParentTag)
            Else
                Dim myMsg As String
                myMsg = "Can not interpret '" & myTxt & "-" & myDesig2 & "' as valid Rebar call."
                myMsg = myMsg & vbCrLf
                ' Both reasons are appended when both parts fail.
                If myNumbars <= 0 Then myMsg = myMsg & " Invalid number of bars."
                If myDesig = "" Then myMsg = myMsg & " Invalid bar size."
                myMsg = myMsg & vbCrLf & vbCrLf
                myMsg = myMsg & "Previous values will be retained."
                cApp.ShowMsgBox(myMsg)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

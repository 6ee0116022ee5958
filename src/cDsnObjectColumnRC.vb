' Produces design output for a reinforced concrete column. GenerateReportPages builds one report
' page, with a typical elevation on the right and a summary table filled from the per-section
' results in myRes. GenerateRectangularRebarLayout places longitudinal bars around a rectangular
' section and rebuilds the tie polylines in myTiePlines. myADI feeds both paths, supplying the
' cover, stirrup rectangle, centre line and elevation polygons. Each inner tie is stored by
' AddTieBar, which appends a rotated and moved duplicate of a working polyline, so the order of
' the calls sets the order of the stored ties.
Option Compare Text
Option Explicit On
Option Strict On
Imports System.Math
Imports SelteVo.DrawingService

'************************************************************************************************************************
Partial Public Class cDsnObjectColumnRC
    Inherits cDsnObjectColumn


    ''' <summary>
    ''' Design input for this column: the elevation view reads its centre line and elevation
    ''' polygons, and the bar layout reads its cover and stirrup rectangle.
    ''' </summary>
    Private myADI As sEDColumnRC
    ''' <summary>
    ''' Per-section design results as display text; GenerateReportPages reads entries 1 and 2, so
    ''' both must be filled before a report is built.
    ''' </summary>
    Private myRes() As sXSDesignOutput
    ''' <summary>
    ''' Tie shapes for the section: slot 1 is the perimeter tie, and further slots hold the diamond
    ''' or the inner ties in the order they were added.
    ''' </summary>
    Private myTiePlines As sGMPlines


#Region "Public Properties and Overridden Functions"
#Region "Public Properties"
    ''' <summary>
    ''' Gets or sets myADI, the input that the layout and elevation methods read.
    ''' </summary>
    Public Property ADIBeam() As sEDColumnRC
        Get
            Return myADI
        End Get
        Set(ByVal theValue As sEDColumnRC)
            myADI = theValue
        End Set
    End Property

#End Region

#Region "Overridden Functions"

    ''' <summary>
    ''' Builds a single page. The elevation is scaled into a box on the right 30% of the client
    ''' area, a two-row table sits along the top, and a three-by-three summary table fills the left
    ''' 65%.
    ''' </summary>
    Public Overrides Function GenerateReportPages() As cReportPages

        Dim arep As New cReportPages
        Dim aPage As cReportPage = arep.NewDesignOutPage

        Dim cA As sRectangle2D = aPage.ClientArea
        Dim cX As Double = cA.X1
        Dim cY As Double = cA.Y1
        Dim cW As Double = cA.Width
        Dim cH As Double = cA.Height
        Dim clY As Double = cY + cH

        Dim aView As cGrView2D
        Dim aTbl As cGrEntTable

        Dim aVRect As sRectangle2D

        aView = New cGrView2D
        ' The box starts at 68% of the width and spans 30% of it, leaving a gap after the 65%
        ' summary table; its height is the client height less 2.
        aVRect = New sRectangle2D(CSng(cX + 0.68 * cW), cY, CSng(0.3 * cW), cH - 2)
        aVRect.Inflate(-0.1, -0.05)

        aView.View2D = GenViewElevationTypical
        aView.ScaleToFitRectangle(aVRect)
        aPage.GrViews.Add(aView)


        ' This top table covers the 2 units just below the client top edge clY and only receives
        ' its border and grid colours here.
        aTbl = aPage.Tables.AddNew(CSng(cX + 0.25 * cX), clY - 2, CSng(cW - 0.5 * cX), 2, 2, 3)

        With aTbl

            .SetBorderFormat(Color.Black, Color.Wheat)
            .SetVGridFormat(Color.Black)
            .SetHGridFormat(Color.Black)

        End With

        ' The summary table runs from the client bottom up to 2 below the top, where the top table
        ' begins. Row 1 is the header, and rows 2 and 3 show sections 1 and 2.
        aTbl = aPage.Tables.AddNew(cX, cY, CSng(0.65 * cW), clY - cY - 2, 3, 3)

        With aTbl

            .DefineColumn(1, 0.2, "", HorAlignTypes.Left)

            .DefineRow(1, 0.12, VerAlignTypes.Mid, "", "Section", "Summary")
            ' The header row gets a semi-transparent light grey fill (alpha 100 of 255).
            .SetRowFormat(1, Color.Black, Color.FromArgb(100, 200, 200, 200), 9, True, False, VerAlignTypes.Mid, True, 40)
            For cRow As Integer = 1 To 2
                ' Column 3 of each data row stacks the longitudinal results (location, required
                ' area, bars, provided area), then a blank line, then the transverse results, each
                ' on its own line.
                aTbl(cRow + 1, 3) = "Longitudinal:" & vbLf & myRes(cRow).Dist & vbLf & myRes(cRow).AstReq & vbLf & myRes(cRow).Bars & vbLf & myRes(cRow).AstProv _
                        & vbLf & vbLf & "Transverse:" & vbLf & myRes(cRow).AstVReq1 & vbLf & myRes(cRow).AstVReq2 & vbLf & myRes(cRow).Stirrups
            Next
        End With


        arep.Add(aPage)

        Return arep
    End Function

#End Region



#End Region


    ''' <summary>
    ''' Works with the origin at one corner of an inLX by inLY rectangle. It places four corner
    ''' bars, then intermediate bars in pairs on the bottom and top faces and on the left and right
    ''' faces. It then rebuilds myTiePlines with a perimeter tie and inner ties chosen by bar count
    ''' and section size.
    ''' </summary>
    Private Function GenerateRectangularRebarLayout(ByVal inLX As Double, ByVal inLY As Double, ByVal inXBars As String, ByVal inYBars As String,
                                                    Optional ByVal inCornerBars As String = "") As sEDPointRebars

        Dim n As Integer
        Dim nx As Integer, ny As Integer, nc As Integer
        Dim lb As Integer
        Dim xbars() As String
        Dim ybars() As String
        Dim cbars() As String

        Dim aID As Double
        Dim ndx, ndy As Double
        Dim i As Integer
        Dim s As Double
        Dim PR() As String
        Dim tpos As Double
        Dim sqtie As Boolean


        Dim localRebars As New sEDPointRebars()

        ' The expanded arrays are read from index 1, so the upper bound below is taken as the
        ' number of bars on that side.
        xbars = cApp.RebarSet.ExpandBarListToArray(inXBars)
        ybars = cApp.RebarSet.ExpandBarListToArray(inYBars)

        'REFER: Prog Manual Section HH-AUTO REINFORCEMENT STRATEGY
        'determine the number of bars on X and Y side
        nx = xbars.GetUpperBound(0) '= n1   x values nx = nb1
        ny = ybars.GetUpperBound(0) '= n2   y values ny = nb2

        ' With no corner list, the side lists are taken to include the corners: the first X bar is
        ' used at all four corners, and two bars are removed from each side count.
        If inCornerBars = "" Then
            'No Corner Bar Specified then Asssume One Corner Bar
            inCornerBars = "4-" & xbars(1)
            nx = nx - 2
            ny = ny - 2

        End If

        cbars = cApp.RebarSet.ExpandBarListToArray(inCornerBars)
        nc = cbars.GetUpperBound(0)
        ' Any corner list yields exactly four corner positions, so only its first four entries are
        ' placed.
        If nc > 0 Then nc = 4 'if more than 1 then 4

        'Define the number of rebars
        lb = 2 * (nx + ny) + nc
        ' Worked example: 4 X bars and 3 Y bars with no corner list give nx 2, ny 1 and nc 4, so
        ' lb = 2*(2+1)+4 = 10 bars.
        ReDim localRebars.Rebars(lb)
        ' PR keeps each bar's designation in the same slot order as the rebars.
        ReDim PR(lb)

        Dim cornRebar As sEDPointRebar

        'Generate the Corners then the bottom, top, left, and right sides top and bottom are replicates

        cornRebar = New sEDPointRebar(cbars(1), 0, 0)
        localRebars(1) = cornRebar

        cornRebar = New sEDPointRebar(cbars(2), inLX, 0)
        localRebars(2) = cornRebar

        cornRebar = New sEDPointRebar(cbars(3), inLX, inLY)
        localRebars(3) = cornRebar

        cornRebar = New sEDPointRebar(cbars(4), 0, inLY)
        localRebars(4) = cornRebar

        n = 4
        ' The side is divided into nx+1 equal gaps so the intermediate bars stay clear of the
        ' corners. In the example above the X pair sits at inLX/3 and 2*inLX/3, each with one bar
        ' at y 0 and one at y inLY.
        s = inLX / (nx + 1)
        For i = 1 To n
            PR(i) = cbars(i)
        Next

        'the lines assigned the labels to the bars based on what bar is it bottom, top, left or right side bar
        'these are the labels for the text only the values themselves are not affected by this
        For i = 1 To nx
            n = n + 1
            localRebars(n) = New sEDPointRebar(xbars(i), i * s, 0)
            PR(n) = xbars(i)

            n = n + 1
            localRebars(n) = New sEDPointRebar(xbars(i), i * s, inLY)
            PR(n) = xbars(i)

        Next

        s = inLY / (ny + 1)
        ' Same scheme on the left face (x 0) and right face (x inLX); in the example a single Y
        ' pair sits at inLY/2.
        For i = 1 To ny
            n = n + 1
            localRebars(n) = New sEDPointRebar(ybars(i), 0, i * s)
            PR(n) = ybars(i)

            n = n + 1
            localRebars(n) = New sEDPointRebar(ybars(i), inLX, i * s)
            PR(n) = ybars(i)

        Next

        'Define the Ties the same as the PBD-Dense Thrd Tie Layout
        Dim tieLocgloss As sRectangle2D

        'Shift parameter for the thrd tie layout to match the input tie dimensions...This is to be input

        aID = myADI.MatProps.CoverB
        ' The tie rectangle is taken from the cross-section, with the bottom cover used for all
        ' three cover arguments.
        tieLocgloss = myADI.XSection.GetStirrupRect(aID, aID, aID)

        Dim astrtie As sGMPline
        astrtie = New sGMPline

        Dim sDel As Double = 3 'maximum allowed spacing between two leg on one side
        Dim Rad As Double = 1.25 'tie radius
        Dim p1 As Double = 2.5 'short leg length
        ' When the other dimension is at most maxWidth4Rect, inner ties are closed rectangles;
        ' beyond it they become pairs of U shapes 24 long.
        Dim maxWidth4Rect As Double = 60

        Dim nt As Integer = 1
        ' Discards any earlier ties and starts again at slot 1 with the perimeter tie, so each
        ' call rebuilds myTiePlines.
        ReDim myTiePlines.Plines(nt)

        myTiePlines.Plines(1).MakeRectRoundLiped45XY(tieLocgloss.Width, tieLocgloss.Height, p1, Rad)

        ' The section counts as square when its sides differ by at most 1% of the width; for
        ' example, 40 by 40.3 is square.
        If Abs(tieLocgloss.Width - tieLocgloss.Height) <= tieLocgloss.Width * 0.01 Then
            'square column
            sqtie = False

            ' A square gets a diamond tie instead of side ties in two cases: one intermediate bar
            ' per side with a width over 2*sDel (6), or three bars per side. Other square layouts
            ' fall through to side ties.
            If (nx = 1) And (ny = 1) Then
                If tieLocgloss.Width > 2 * sDel Then
                    sqtie = True
                Else
                    sqtie = False
                End If
            ElseIf (nx = 3) And (ny = 3) Then
                sqtie = True
            End If

            If sqtie Then

                nt = nt + 1
                ReDim Preserve myTiePlines.Plines(nt)
                ' A side of 0.707 times the height makes the square's diagonal about equal to the
                ' height. Cosine and sine both -0.707 turn it by 225 degrees, and it is then moved
                ' to (width, height/2).
                Dim ws As Double = tieLocgloss.Height * 0.707
                Dim hs As Double = ws
                myTiePlines.Plines(nt).MakeRectRoundLiped45XY(ws, hs, p1, Rad)
                myTiePlines.Plines(nt).RotateAboutZ(-0.707, -0.707)
                myTiePlines.Plines(nt).Move(tieLocgloss.Width, tieLocgloss.Height / 2, 0)

            End If
        End If

        'Generate the Ties
        If Not sqtie Then 'generate ties in sides only for non-square columns
            'This does not cover many cases...when bars more than five....there may be cases ahead

            ndx = tieLocgloss.Width / (nx + 1)

            ' Inner ties across X are added only when the bar gap exceeds sDel. Width 20 with nx 2
            ' gives ndx 6.67, so ties are added; width 12 with nx 4 gives 2.4, so none are.
            If ndx > sDel Then

                ' Counts 1 and 3 get one L tie at mid-width; 2, 4 and 5 get one rectangle or a
                ' pair of U ties; other counts repeat ties along the side.
                Select Case nx

                    Case 1, 3
                        astrtie.MakeLRoundLippedXY(tieLocgloss.Height, 2 * p1, p1, Rad)
                        tpos = (0.5 * tieLocgloss.Width) - Rad
                        AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)

                    Case 2
                        If tieLocgloss.Height <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(ndx + Rad, tieLocgloss.Height, p1, Rad)
                            ' For nx 2 in width 20, the rectangle is placed at tpos = 2*6.67 +
                            ' 0.625 = 13.96 on the top face, turned 180 degrees.
                            tpos = (2 * ndx) + (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 180)
                        Else
                            astrtie.MakeURoundLippedXY(24, ndx + Rad, p1, Rad)
                            tpos = ndx - (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)

                            tpos = (2 * ndx) + (0.5 * Rad)
                            AddTieBar(astrtie, tpos, 0, -90)
                        End If

                    Case 4
                        If tieLocgloss.Height <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(ndx + Rad, tieLocgloss.Height, p1, Rad)
                            tpos = (3 * ndx) + (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 180)
                        Else
                            astrtie.MakeURoundLippedXY(24, ndx + Rad, p1, Rad)
                            tpos = (2 * ndx) - (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)

                            tpos = (3 * ndx) + Rad
                            AddTieBar(astrtie, tpos, 0, -90)
                        End If

                    Case 5
                        If tieLocgloss.Height <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(2 * ndx + Rad, tieLocgloss.Height, p1, Rad)
                            tpos = (4 * ndx) + (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 180)
                        Else
                            astrtie.MakeURoundLippedXY(24, 2 * ndx + Rad, p1, Rad)
                            tpos = (2 * ndx) - (0.5 * Rad)
                            AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)

                            tpos = (4 * ndx) + Rad
                            AddTieBar(astrtie, tpos, 0, -90)
                        End If

                    ' Case Else also takes nx of 0, where both loops run zero times. For larger
                    ' counts, L ties hang from the top face at bars 2, 6, 10 and so on, and rise
                    ' from the bottom face at bars 4, 8 and so on. Wide sections instead get U
                    ' pairs at bars 2, 5, 8 and so on.
                    Case Else
                        If tieLocgloss.Height <= maxWidth4Rect Then
                            For i = 2 To nx Step 4
                                astrtie.MakeLRoundLippedXY(tieLocgloss.Height, 2 * p1, p1, Rad)
                                tpos = (ndx * i) - Rad
                                AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)
                            Next

                            For i = 4 To nx Step 4
                                astrtie.MakeLRoundLippedXY(tieLocgloss.Height, 2 * p1, p1, Rad)
                                tpos = (ndx * i) + Rad
                                AddTieBar(astrtie, tpos, 0, 270)

                            Next

                        Else

                            For i = 2 To nx - 1 Step 3
                                astrtie.MakeURoundLippedXY(24, ndx + Rad, p1, Rad)

                                tpos = (ndx * i)
                                AddTieBar(astrtie, tpos, tieLocgloss.Height, 90)
                                ' Each U pair is placed at bar i from the top face and at bar i+1
                                ' from the bottom face, turned the opposite way.
                                AddTieBar(astrtie, tpos + ndx, 0, -90)

                            Next
                        End If


                End Select
            End If 'x end
            ''''''''''''''''''''''''''''''''''''''''''Y-Direction
            ndy = tieLocgloss.Height / (ny + 1)

            ' The Y direction mirrors the X logic with width and height swapped. Ties are placed
            ' from the left face (x 0) or, turned 180 degrees, from the right face (x width).
            If ndy > sDel Then

                Select Case ny

                    Case 1, 3
                        astrtie.MakeLRoundLippedXY(tieLocgloss.Width, 2 * p1, p1, Rad)
                        tpos = (0.5 * tieLocgloss.Height) - Rad
                        AddTieBar(astrtie, 0, tpos, 0)

                    Case 2
                        If tieLocgloss.Width <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(tieLocgloss.Width, ndy + Rad, p1, Rad)
                            tpos = (1 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)
                        Else
                            astrtie.MakeURoundLippedXY(24, ndy + Rad, p1, Rad)
                            tpos = (1 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)

                            tpos = (2 * ndy) + Rad
                            AddTieBar(astrtie, tieLocgloss.Width, tpos, 180)
                        End If

                    Case 4
                        If tieLocgloss.Width <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(tieLocgloss.Width, ndy + Rad, p1, Rad)
                            tpos = (2 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)
                        Else
                            astrtie.MakeURoundLippedXY(24, ndy + Rad, p1, Rad)
                            tpos = (2 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)

                            tpos = (3 * ndy) + Rad
                            AddTieBar(astrtie, tieLocgloss.Width, tpos, 180)
                        End If

                    Case 5
                        If tieLocgloss.Width <= maxWidth4Rect Then
                            astrtie.MakeRectRoundLiped45XY(tieLocgloss.Width, 2 * ndy + Rad, p1, Rad)
                            tpos = (2 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)
                        Else
                            astrtie.MakeURoundLippedXY(24, 2 * ndy + Rad, p1, Rad)
                            tpos = (2 * ndy) - (0.5 * Rad)
                            AddTieBar(astrtie, 0, tpos, 0)

                            tpos = (4 * ndy) + Rad
                            AddTieBar(astrtie, tieLocgloss.Width, tpos, 180)
                        End If

                    Case Else
                        'more than 5 bars
                        If tieLocgloss.Width <= maxWidth4Rect Then
                            For i = 2 To ny Step 4
                                astrtie.MakeLRoundLippedXY(tieLocgloss.Width, 2 * p1, p1, Rad)
                                tpos = (ndy * i) - Rad
                                AddTieBar(astrtie, 0, tpos, 0)
                            Next

                            For i = 4 To ny Step 4
                                astrtie.MakeLRoundLippedXY(tieLocgloss.Width, 2 * p1, p1, Rad)
                                tpos = (ndy * i) + Rad
                                AddTieBar(astrtie, tieLocgloss.Width, tpos, 180)
                            Next

                        Else

                            For i = 2 To ny - 1 Step 3
                                astrtie.MakeURoundLippedXY(24, ndy + Rad, p1, Rad)

                                tpos = (ndy * i)
                                AddTieBar(astrtie, 0, tpos, 0)
                                AddTieBar(astrtie, tieLocgloss.Width, tpos + ndy, 180)

                            Next

                        End If
                End Select
            End If 'y end
        End If

        Return localRebars
    End Function
    '*****************************************************************************************************
    ''' <summary>
    ''' Typical elevation of the column for the report page: its outline seen along a line just in
    ''' front of its base, from its base up to its height.
    ''' </summary>
    Private Function GenViewElevationTypical() As sView2D
        Dim aView As New sView2D("Typical Elevation")
        Dim aBase As sPoint2D = myADI.CLine.Pt1.ToPoint2D()
        ' The viewing line is 200 units long, centred on the base's X and 1 below its Y.
        Dim aLine As New sLine2D(aBase.X - 100, aBase.Y - 1, aBase.X + 100, aBase.Y - 1)
        Dim aPgs As sPolygons2D = myADI.GetPolygonsInElevation(aLine, 24)
        ' Tagged ColumnEle so the outline follows that display item's settings.
        aPgs.AssignDispTag(RCDetViewItems.ColumnEle.ToString)
        aView.Areas.Add(aPgs)
        Return aView
    End Function
    '*****************************************************************************************************
    Private Function AddTieBar(ByVal inTie As sGMPline, ByVal inDx As Double, ByVal inDy As Double, ByVal inRz As Double) As Boolean

        Dim i As Integer
        Dim cRz As Double
        Dim sRz As Double

        ' The new tie goes in slot Count + 1, so Count must match the last used slot; with only
        ' the perimeter tie stored, the new tie goes to slot 2.
        i = myTiePlines.Count
        ' RotateAboutZ takes the cosine and sine of the angle, so the degrees are converted first;
        ' 90 gives about 0 and 1.
        cRz = Cos(cApp.DegToRadDouble(inRz))
        sRz = Sin(cApp.DegToRadDouble(inRz))


        i = i + 1
        ReDim Preserve myTiePlines.Plines(i)

        myTiePlines.Plines(i) = inTie.Duplicate
        ' Rotation comes before the move, so the tie turns about its own origin, and inDx, inDy
        ' then set where that origin lands.
        myTiePlines.Plines(i).RotateAboutZ(cRz, sRz)
        myTiePlines.Plines(i).Move(inDx, inDy, 0)

    End Function

    ''' <summary>
    ''' One section's design results as ready-formatted text. The report uses Dist, AstReq, Bars and
    ''' AstProv for longitudinal steel, and AstVReq1, AstVReq2 and Stirrups for transverse steel.
    ''' </summary>
    Private Structure sXSDesignOutput
        'this is defined for layout comment requirement in grid
        Dim AstReq As String
        Dim AstProv As String
        Dim Bars As String
        Dim Dist As String
        Dim ValAstP As Double
        Dim ValBarList As String
        Dim BarDesig() As String
        Dim BarDia() As Double
        Dim AstVReq1 As String
        Dim AstVReq2 As String
        Dim AstVProv1 As String
        Dim AstVProv2 As String
        Dim Stirrups As String


    End Structure

End Class

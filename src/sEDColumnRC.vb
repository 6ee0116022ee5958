' Holds one reinforced concrete column read from XML and turns it into detailing geometry: plan
' and elevation outlines of its section, longitudinal bar positions with straight bar extents, tie
' shapes with their stirrup extents, section callouts and tie captions. ReadFromXML fills the
' identity, centre line, angle, section, material, rebar layout and design points.
' GenerateBarsInXS must then run before GetTiePlines, GetRebarCalls, GetEleBarCalloutCaption or
' the tie captions hold anything, and each call clears and rebuilds those collections. The
' rectangular and circular layout routines return the bars, push callouts into myPointCalls, and
' pass ties through AddTieBar into myTiePlines and TieBarExts, all in section coordinates that
' GenerateBarsInXS then shifts onto the column axis. Option Compare Text makes the string
' comparisons here case-insensitive, XML tag matching included.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Math

''' <summary>
''' Implements IComparable through CompareTo, which reports whether two columns are similar in
''' length, angle, section and design steel rather than whether they are identical or how they
''' order.
''' </summary>
Public Structure sEDColumnRC
    Implements IComparable

    ''' <summary>
    ''' Set from either a ModelID or an ObjectID tag; whichever comes later in the XML wins.
    ''' </summary>
    Public ModelID As Integer
    Public IDName As String
    Public Caption As String
    ''' <summary>
    ''' Read from XML only; CompareTo ignores it, as it does ModelID, IDName and Caption.
    ''' </summary>
    Public StoryID As Integer

    ''' <summary>
    ''' Pt1 gives the base elevation and plan position used by ZOffset, ToSDRCColumn and
    ''' GetPolygonsInPlan; Height uses only the Z difference, while AddTieBar sizes tie extents by
    ''' the full line length.
    ''' </summary>
    Public CLine As sLine3D
    ''' <summary>
    ''' Compared point by point on AstLong in CompareTo; both columns need the same number of points
    ''' to match.
    ''' </summary>
    Public DesignPts As sEDRCColDesignPoints
    ''' <summary>
    ''' Its X, Y and corner bar lists are the inputs; GenerateBarsInXS writes PointBars, and the
    ''' rectangular layout writes TotalBars.
    ''' </summary>
    Public RebarLayout As sEDXSRebarLayout
    Public MatProps As sMatPropRC
    Public XSection As sSDBeamXS
    ''' <summary>
    ''' One straight extent per longitudinal bar, rebuilt by GenerateBarsInXS and read by
    ''' GetEleBarCalloutCaption.
    ''' </summary>
    Public EleBarExts As sRebarExtents
    ''' <summary>
    ''' One stirrup extent per tie shape, appended by AddTieBar alongside the tie polylines.
    ''' </summary>
    Public TieBarExts As sRebarExtents
    ''' <summary>
    ''' Section rotation used by GetPolygonsInPlan; CompareTo requires it to be equal between
    ''' columns.
    ''' </summary>
    Public XSAngle As Double

    ''' <summary>
    ''' Tie outlines in section coordinates, written only by GenerateBarsInXS and its helpers and
    ''' exposed through GetTiePlines.
    ''' </summary>
    Private myTiePlines As sPolyLines2D
    ''' <summary>
    ''' Section callouts, each a label with the bar dots it points to; reset at the start of
    ''' GenerateBarsInXS.
    ''' </summary>
    Private myPointCalls As sLineDotCalls

    ''' <summary>
    ''' Caption of the form designation @ formatted spacing, set at the end of GenerateBarsInXS;
    ''' TransBarCapEnds is built the same way.
    ''' </summary>
    Public TransBarCapMid As String
    Public TransBarCapEnds As String

#Region " Get Functions "

    ''' <summary>
    ''' The base is Pt1.Z even when Pt2 is lower, whereas Height is unsigned.
    ''' </summary>
    Public Function ZOffset() As Double
        Return CLine.Pt1.Z
    End Function

    ''' <summary>
    ''' Abs makes the height independent of which end is stored first; a centre line with equal Z
    ''' values gives zero, and the bars generated from it then have zero length.
    ''' </summary>
    Public Function Height() As Double
        Return Abs(CLine.Pt2.Z - CLine.Pt1.Z)
    End Function

    ''' <summary>
    ''' Holds whatever the last GenerateBarsInXS call built; before any call it is the field's
    ''' default value.
    ''' </summary>
    Public Function GetTiePlines() As sPolyLines2D
        Return myTiePlines
    End Function

    Public Function GetRebarCalls() As sLineDotCalls
        Return myPointCalls
    End Function

    ''' <summary>
    ''' Joins the designation, mark and placement of every element bar into three pipe-separated
    ''' lists kept in step, so entry k of each list describes the same bar. With two bars each list
    ''' reads like A|B|, ending in a separator. GenerateRebarCall receives the marks before the
    ''' designations.
    ''' </summary>
    Public Function GetEleBarCalloutCaption() As String

        Dim nR As Integer, list1 As String, list2 As String, inList3 As String
        Dim r As Integer

        nR = EleBarExts.Count()
        list1 = "" : list2 = "" : inList3 = ""
        For r = 1 To nR
            list1 = list1 & EleBarExts(r).BarDesig & "|"
            list2 = list2 & EleBarExts(r).BarMark & "|"
            inList3 = inList3 & EleBarExts(r).BarPlace.ToString() & "|"
        Next r
        GetEleBarCalloutCaption = cAppDet.GenerateRebarCall(list2, list1, inList3, "|")
    End Function

    ''' <summary>
    ''' Reduces the column to the simpler model: plan centre from Pt1, the unsigned height and the
    ''' same section, with the location always Below.
    ''' </summary>
    Public Function ToSDRCColumn() As sSDRCColumn
        Dim retData As New sSDRCColumn
        With retData
            .Center = CLine.Pt1.ToPoint2D()
            .Height = Height()
            .Location = WallColLocationTypes.Below
            .XSection = XSection
        End With
        Return retData
    End Function

    Public Function GetPolygonsInPlan() As sPolygons2D
        ' Get the Polygons and Move it in plan so that it can be used when detailing sectional views
        Dim tPolygons As sPolygons2D
        tPolygons = XSection.GetPolygons(True)
        ' The section polygons are built about the local origin, so this turns them by
        ' -(XSAngle + 90) as the framing plans do and places them at the column's plan position.
        tPolygons.Rotate(-(XSAngle + 90))
        ' Moving after the rotation keeps the turn about the section's own origin; moving first
        ' would swing the outline around the plan origin instead.
        tPolygons.Move(CLine.Pt1.X, CLine.Pt1.Y)
        Return tPolygons
    End Function

    ''' <summary>
    ''' The column seen in elevation along inLine (X along the line from Pt1, Y from 0 up to its
    ''' height), when it stands partly in front of the line within inViewDepth.
    ''' </summary>
    Public Function GetPolygonsInElevation(inLine As sLine2D, inViewDepth As Double) As sPolygons2D
        ' The elevation band runs from 0 to Height, so the result is relative to the column base,
        ' not to ZOffset.
        Return mDetailingETABS.GetPolygonsInElevationFromPlan(GetPolygonsInPlan(), inLine, inViewDepth, 0, Height())
    End Function

#End Region

#Region " Read From XML "

    ''' <summary>
    ''' Reads the column until inEndTag: ids, story, CLine attribute line (X1, Y1, Z1, X2, Y2, Z2),
    ''' XSAngle, and the section, material, rebar layout and design point nodes.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        ' Each pass reads one line and dispatches on its tag. The nested readers are given their
        ' own end tag, so they consume their whole block and the loop resumes after it. Tags not
        ' listed are skipped.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ModelID", "ObjectID" : ModelID = inFile.ValInteger
                Case "IDName" : IDName = inFile.ValString
                Case "Caption" : Caption = inFile.ValString
                Case "StoryID" : StoryID = inFile.ValInteger
                ' The CLine attributes are split on commas into the six coordinates.
                Case "CLine" : CLine = New sLine3D(inFile.AttributesDouble(","))
                Case "XSAngle" : XSAngle = inFile.ValDouble
                Case "SDBeamXS" : XSection.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "RCMaterialProps" : MatProps.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "EDXSRebarLayout" : RebarLayout.ReadFromXML(inFile, inFile.TagTextEnd)
                Case "EDRCColDesignPoints" : DesignPts.ReadFromXML(inFile, inFile.TagTextEnd)
                ' Checked after the named tags, so an end tag equal to one of them would be read
                ' as that field instead of ending the loop.
                Case inEndTag
                    Exit Do
            End Select
        Loop
        ' Returns True in every case, including when the file ends before inEndTag is found.
        Return True
    End Function

#End Region

#Region " Column Layout Generations "

    ''' <summary>
    ''' Lays out the bars and ties of this column from RebarLayout and the section, centred on the
    ''' column axis: the bars into RebarLayout.PointBars and EleBarExts (straight bars the height of
    ''' the column, placed by their section position), the ties into the tie polylines and
    ''' TieBarExts, the section callouts into the rebar calls, and the tie captions. Bars sit
    ''' MatProps.CoverB in from the faces and ties half a unit outside them. A circular section
    ''' takes its bar list from BarsAlongX.
    ''' </summary>
    Public Function GenerateBarsInXS() As FunctionResponse
        ' The bar cover also sets the tie rectangle, which sits 0.5 closer to the faces.
        Dim cover As Double = MatProps.CoverB
        Dim bars As sEDPointRebars
        Dim r As Integer

        ' All four outputs are replaced first because the layout routines and AddTieBar append to
        ' them; without this, a second call would stack a second set of callouts, ties and bar
        ' extents.
        myPointCalls = New sLineDotCalls(0)
        myTiePlines = New sPolyLines2D(0)
        TieBarExts = New sRebarExtents(0)
        EleBarExts = New sRebarExtents(0)
        ' The circular layout puts the bars on a circle of diameter Depth - 2*cover centred on the
        ' origin, so it needs no shift; for Depth 24 and cover 2 the bar circle has radius 10.
        If XSection.SectionType = ADIBeamSectionTypes.Circular Then
            bars = GenerateCircularRebarLayout(XSection.Depth - 2 * cover, RebarLayout.XBarList)
        Else
            ' lx and ly are the distances between corner bar centres: BotB 18, Depth 24 and cover
            ' 2 give 14 and 20, and after the move below the corners sit at (-7,-10) and (7,10).
            Dim lx As Double = XSection.BotB - 2 * cover
            Dim ly As Double = XSection.Depth - 2 * cover
            bars = GenerateRectangularRebarLayout(lx, ly, RebarLayout.XBarList, RebarLayout.YBarList, RebarLayout.CornerBars)
            ' The layout starts at the first corner bar and the ties at the tie's corner; both are
            ' moved onto the centred section.
            bars.Move(-lx / 2, -ly / 2)
            ' The callouts were made in the same corner-based coordinates, so they take the same
            ' shift.
            myPointCalls.Move(-lx / 2, -ly / 2)
            ' This is the same rectangle the layout routine designs its ties in; the ties were
            ' built with their corner at the origin, so moving them by X1, Y1 puts them on it.
            Dim rtie As sRectangle2D = XSection.GetStirrupRect(cover - 0.5, cover - 0.5, cover - 0.5)
            myTiePlines.Move(rtie.X1, rtie.Y1)
            TieBarExts.Move(rtie.X1, rtie.Y1, 0.0)
        End If
        RebarLayout.PointBars = bars

        ' Every longitudinal bar takes the full column height as its length and is cut at both
        ' ends.
        Dim barL As Double = Height()
        For r = 1 To bars.Count()
            ' Diameter and area are looked up again for each bar, so circular bars, which their
            ' layout leaves without them, are filled here too.
            bars.Rebars(r).Dia = cApp.RebarSet.Dia(bars(r).Desig)
            bars.Rebars(r).Area = cApp.RebarSet.Area(bars(r).Desig)
            Dim barShape As New sRebarShape(bars(r).Desig, bars(r).Dia)
            barShape.MakeStraight(RebarEndCodes.Cut, RebarEndCodes.Cut, barL)
            ' The bar runs along local X, the column axis; its section position is Y, and X goes
            ' in the origin's Z slot (as GetCalloutInSection reads it).
            Dim barExt As New sRebarExtentSingle(barShape, 0.0, bars(r).Location.Y, bars(r).Location.X)
            ' X1 and X2 span the extent along the column axis from base to top.
            barExt.X1 = 0.0
            barExt.X2 = barL
            EleBarExts.Add(barExt)
        Next r

        ' Both captions go through the same lookups; GetTransBarDesig and GetTransBarSpacing do
        ' not read inLoc, so Mid and Ends come out identical.
        TransBarCapMid = GetTransBarDesig("Mid") & " @ " & cApp.WorkUnits.ConvertUnitAndFormatNumber(GetTransBarSpacing("Mid"), DataTypes.RebarSpacing)
        TransBarCapEnds = GetTransBarDesig("Ends") & " @ " & cApp.WorkUnits.ConvertUnitAndFormatNumber(GetTransBarSpacing("Ends"), DataTypes.RebarSpacing)
        Return FunctionResponse.OK
    End Function

    ''' <summary>
    ''' Builds the bar grid for an inLX by inLY rectangle. Corner bars go at (0,0), (inLX,0),
    ''' (inLX,inLY) and (0,inLY), then evenly spaced bars along the bottom, top, left and right
    ''' faces in that order, with callouts added along the way. It then designs the perimeter tie
    ''' and any cross ties in the tie rectangle through AddTieBar. Result slot k and eleBarList slot
    ''' k name the same bar.
    ''' </summary>
    Private Function GenerateRectangularRebarLayout(inLX As Double, inLY As Double, inXBars As String, inYBars As String, Optional inCornerBars As String = "") As sEDPointRebars
        Dim r As Integer, new_r As Integer, dX As Double, dY As Double, cover As Double
        Dim y As Double, sb As Double, spc As Double, maxTieExt As Double
        Dim nEleBars As Integer
        Dim eleBarList() As String
        Dim result As sEDPointRebars
        Dim nTieBars As Integer
        Dim xBarStack As Integer, yBarStack As Integer
        Dim calloutLine As sCallOut2D, dotCallList As sPoints2D
        Dim numberOfCornerBars As Integer
        Dim rtie As sRectangle2D
        Dim newRebarShape As sRebarShape, bval1 As Double, bval2 As Double, TbarSpc As Double
        Dim tieDia As Double, Tval2 As Double
        Dim lineDotCall1 As sLineDotCall, twoDotCallLine1 As String
        Dim tieBelowVGap As Double, xfrmMaxLen As Double, tieWithCrossTies As Boolean
        Dim nXBars As Integer, nYBars As Integer
        Dim xBarList() As String, yBarList() As String, cBarList() As String

        result = New sEDPointRebars
        xBarList = cApp.RebarSet.ExpandBarListToArray(inXBars)
        yBarList = cApp.RebarSet.ExpandBarListToArray(inYBars)
        ' The expanded arrays are used from index 1, so the upper bound is the number of bars in
        ' each list.
        nXBars = xBarList.GetUpperBound(0)
        nYBars = yBarList.GetUpperBound(0)
        ' With no corner list, the corners come from the first X designation and each face list is
        ' taken to include its two corners, so two bars come off each count: an X list expanding
        ' to 4 bars leaves nXBars = 2.
        If inCornerBars = "" Then
            inCornerBars = "4" & ChrW(45) & xBarList(1)
            nXBars = nXBars - 2
            nYBars = nYBars - 2
        End If
        cBarList = cApp.RebarSet.ExpandBarListToArray(inCornerBars)
        ' Any non-empty corner list counts as four corners; the loop below reads entries 1 to 4,
        ' so the list must expand to at least four.
        numberOfCornerBars = cBarList.GetUpperBound(0)
        If numberOfCornerBars > 0 Then numberOfCornerBars = 4

        ' Slots for four corners plus two faces of X bars and two faces of Y bars: nXBars 2 and
        ' nYBars 3 give 14. The same variable is reused later as a tie counter.
        nTieBars = 2 * (nXBars + nYBars) + numberOfCornerBars
        ReDim result.Rebars(nTieBars)
        ReDim eleBarList(nTieBars)
        dotCallList = New sPoints2D
        calloutLine = New sCallOut2D
        ' Callout offsets: spc is the sideways offset and y the distance of the corner callouts
        ' from their bar row.
        spc = 4.0
        y = 9.0

        For r = 1 To 4
            cBarList(r) = cApp.RebarSet.FindMatchingDesig(cBarList(r))
        Next r
        ' The corners go counter-clockwise from the origin; the callouts below rely on 1-2 being
        ' the bottom pair and 3-4 the top pair.
        r = 1 : result(r) = New sEDPointRebar(cBarList(1), 0.0, 0.0)
        r = 2 : result(r) = New sEDPointRebar(cBarList(2), inLX, 0.0)
        r = 3 : result(r) = New sEDPointRebar(cBarList(3), inLX, inLY)
        r = 4 : result(r) = New sEDPointRebar(cBarList(4), 0.0, inLY)
        For r = 1 To 4
            result.Rebars(r).Dia = cApp.RebarSet.Dia(result(r).Desig)
            result.Rebars(r).Area = cApp.RebarSet.Area(result(r).Desig)
        Next r

        dotCallList = New sPoints2D(2)
        dotCallList(1) = result(1).Location
        dotCallList(2) = result(2).Location
        dotCallList.Points(1).Dia = result(1).Dia
        dotCallList.Points(2).Dia = result(2).Dia
        ' The bottom pair is labelled with corner 1's designation for both dots and drawn y below.
        twoDotCallLine1 = "2-" & cBarList(1)
        calloutLine.MakeTwoDotCall(twoDotCallLine1, dotCallList(1), dotCallList(2), 0.0, -y)    ' Below the column first call
        lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
        myPointCalls.Add(lineDotCall1)

        dotCallList(1) = result(3).Location
        dotCallList(2) = result(4).Location
        dotCallList.Points(1).Dia = result(3).Dia
        dotCallList.Points(2).Dia = result(4).Dia
        ' The top pair is labelled with corner 3's designation and drawn y above.
        twoDotCallLine1 = "2-" & cBarList(3)
        calloutLine.MakeTwoDotCall(twoDotCallLine1, dotCallList(1), dotCallList(2), 0.0, y)    ' Above the column
        lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
        myPointCalls.Add(lineDotCall1)

        ' nEleBars is the running slot index for every bar added after the corners.
        nEleBars = 4                    ' Count the rebars in preparation for generating the nodes

        ' Bars are spaced evenly between the corner bars: inLX 14 with two X bars gives dX of
        ' about 4.67 and bars at 4.67 and 9.33.
        dX = inLX / (nXBars + 1)
        For r = 1 To nEleBars
            eleBarList(r) = cBarList(r)
        Next r
        For xBarStack = 1 To nXBars
            nEleBars = nEleBars + 1
            ' Designations are normalised in place, so the top face below reuses the matched
            ' names.
            xBarList(xBarStack) = cApp.RebarSet.FindMatchingDesig(xBarList(xBarStack))
            new_r = nEleBars
            result(new_r) = New sEDPointRebar(xBarList(xBarStack), xBarStack * dX, 0.0)
            eleBarList(new_r) = xBarList(xBarStack)
            result.Rebars(new_r).Dia = cApp.RebarSet.Dia(result(new_r).Desig)
            result.Rebars(new_r).Area = cApp.RebarSet.Area(result(new_r).Desig)
        Next
        ' Only a single mid-face bar gets its own callout, offset half of spc sideways and half of
        ' y below.
        If nXBars = 1 Then
            dotCallList.Points = New sPoint2D(1) {}
            dotCallList(1) = result(nEleBars).Location
            dotCallList.Points(1).Dia = result(nEleBars).Dia
            twoDotCallLine1 = xBarList(1)
            calloutLine = New sCallOut2D(twoDotCallLine1, dotCallList(1).X, dotCallList(1).Y, spc / 2, -1.0 * y / 2)
            lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
            myPointCalls.Add(lineDotCall1)
        End If

        For xBarStack = 1 To nXBars
            nEleBars = nEleBars + 1
            new_r = nEleBars
            ' The top face mirrors the bottom at the same X positions.
            result(new_r) = New sEDPointRebar(xBarList(xBarStack), xBarStack * dX, inLY)
            eleBarList(new_r) = xBarList(xBarStack)
            result.Rebars(new_r).Dia = cApp.RebarSet.Dia(result(new_r).Desig)
            result.Rebars(new_r).Area = cApp.RebarSet.Area(result(new_r).Desig)
        Next
        If nXBars = 1 Then
            dotCallList.Points = New sPoint2D(1) {}
            dotCallList(1) = result(nEleBars).Location
            dotCallList.Points(1).Dia = result(nEleBars).Dia
            twoDotCallLine1 = xBarList(1)
            calloutLine = New sCallOut2D(twoDotCallLine1, dotCallList(1).X, dotCallList(1).Y, spc / 2, y / 2)
            lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
            myPointCalls.Add(lineDotCall1)
        End If

        ' The same even spacing is used on the left and right faces, measured along inLY.
        dY = inLY / (nYBars + 1)
        For yBarStack = 1 To nYBars
            nEleBars = nEleBars + 1
            yBarList(yBarStack) = cApp.RebarSet.FindMatchingDesig(yBarList(yBarStack))
            new_r = nEleBars
            result(new_r) = New sEDPointRebar(yBarList(yBarStack), 0.0, yBarStack * dY)
            eleBarList(new_r) = yBarList(yBarStack)
            result.Rebars(new_r).Dia = cApp.RebarSet.Dia(result(new_r).Desig)
            result.Rebars(new_r).Area = cApp.RebarSet.Area(result(new_r).Desig)
        Next
        If nYBars = 1 Then
            dotCallList.Points = New sPoint2D(1) {}
            dotCallList(1) = result(nEleBars).Location
            dotCallList.Points(1).Dia = result(nEleBars).Dia
            twoDotCallLine1 = yBarList(1)
            ' The left face callout sits spc to the left of its bar; the right face callout below
            ' sits spc to the right.
            calloutLine = New sCallOut2D(twoDotCallLine1, dotCallList(1).X, dotCallList(1).Y, -1 * spc, 0)
            lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
            myPointCalls.Add(lineDotCall1)
        End If

        For yBarStack = 1 To nYBars
            nEleBars = nEleBars + 1
            new_r = nEleBars
            result(new_r) = New sEDPointRebar(yBarList(yBarStack), inLX, yBarStack * dY)
            eleBarList(new_r) = yBarList(yBarStack)
            result.Rebars(new_r).Dia = cApp.RebarSet.Dia(result(new_r).Desig)
            result.Rebars(new_r).Area = cApp.RebarSet.Area(result(new_r).Desig)
        Next
        If nYBars = 1 Then
            dotCallList.Points = New sPoint2D(1) {}
            dotCallList(1) = result(nEleBars).Location
            dotCallList.Points(1).Dia = result(nEleBars).Dia
            twoDotCallLine1 = yBarList(1)
            calloutLine = New sCallOut2D(twoDotCallLine1, dotCallList(1).X, dotCallList(1).Y, spc, 0)
            lineDotCall1 = New sLineDotCall(calloutLine, dotCallList)
            myPointCalls.Add(lineDotCall1)
        End If

        ' First Merge all the info
        For r = 1 To result.Count()
            ' Every slot, corners included, gets its diameter and area again from its final
            ' designation.
            result.Rebars(r).Dia = cApp.RebarSet.Dia(result(r).Desig)
            result.Rebars(r).Area = cApp.RebarSet.Area(result(r).Desig)
        Next r
        ' TotalBars is rebuilt from the designation array, in the same slot order as the result.
        RebarLayout.TotalBars = cApp.RebarSet.BarListForDesigArray(eleBarList)

        ' cover is reused as the 0.5 gap between bars and tie, so sb gives the same tie rectangle
        ' that GenerateBarsInXS uses to place the ties.
        cover = 0.5
        sb = MatProps.CoverB - cover
        rtie = XSection.GetStirrupRect(sb, sb, sb)
        nTieBars = 0

        ' Ties from any earlier design are dropped before AddTieBar starts appending.
        ReDim myTiePlines.PLines(nTieBars)      'ED241
        ReDim TieBarExts.Items(nTieBars)

        'Design the Ties according to the provided X & Y bar locations
        twoDotCallLine1 = GetTransBarDesig("Mid")
        ' Every tie here uses the Mid transverse designation from the preferences.
        tieDia = cApp.RebarSet.Dia(twoDotCallLine1)
        ' Tval2 is set below before it is read; TbarSpc and maxTieExt are the fixed offset and end
        ' length handed to every tie shape below.
        Tval2 = 12.0
        TbarSpc = 1.25
        maxTieExt = 2.5
        ' Largest bar spacing along a face left without a cross tie.
        xfrmMaxLen = 3.0

        ' Threshold on the far side of the tie: up to 60 a cross tie is a single closed rectangle
        ' or L, and beyond it a pair of U shapes from opposite faces.
        tieBelowVGap = 60
        ' Perimeter tie: one rectangular tie the full size of the tie rectangle, corner at the
        ' origin, unrotated.
        newRebarShape = New sRebarShape(twoDotCallLine1, tieDia)
        newRebarShape.MakeTieRect45End(rtie.Width, rtie.Height, maxTieExt, TbarSpc)
        AddTieBar(newRebarShape, 0, 0, 0)
        ' Square within 1 percent of the width: width 20 and height 20.1 differ by 0.1, under the
        ' 0.2 limit. Non-square sections leave tieWithCrossTies at its False default.
        If Abs(rtie.Width - rtie.Height) <= rtie.Width * 0.01 Then
            tieWithCrossTies = False
            ' On a square, one mid bar per face gets a diamond tie only if the width exceeds 6,
            ' three per face always does, and other counts fall through to straight cross ties.
            If nXBars = 1 And nYBars = 1 Then
                If rtie.Width > 2 * xfrmMaxLen Then
                    tieWithCrossTies = True
                Else
                    tieWithCrossTies = False
                End If
            ElseIf nXBars = 3 And nYBars = 3 Then
                tieWithCrossTies = True
            End If
            If tieWithCrossTies = True Then
                ' The diamond side joins the midpoints of two adjacent faces, about 0.707 of the
                ' side: height 20 gives 14.14 plus 0.5, so 14.64.
                bval1 = rtie.Height * 0.707 + cover
                bval2 = bval1
                newRebarShape = New sRebarShape(twoDotCallLine1, tieDia)
                newRebarShape.MakeTieRect45End(bval1, bval2, maxTieExt, TbarSpc)
                ' Placed 0.5 beyond the right face at mid-height and turned 225.
                AddTieBar(newRebarShape, rtie.Width + 0.5, rtie.Height / 2, 225)
            End If
        End If
        If tieWithCrossTies = False Then

            ' Cross ties across the width are added only when the tie width divided by (X bars +
            ' 1) exceeds xfrmMaxLen: width 15 with two X bars gives 5, so Case 2 runs, while width
            ' 9 gives 3 and adds nothing.
            dX = rtie.Width / (nXBars + 1)
            If (dX > xfrmMaxLen) Then

                Select Case nXBars
                    Case 1, 3
                        ' One or three X bars: a single L tie over the full height at mid-width,
                        ' turned 90 and placed from the top edge.
                        newRebarShape.MakeLRoundLippedXY(rtie.Height, 2 * maxTieExt, maxTieExt, TbarSpc)
                        bval1 = 0.5 * rtie.Width - TbarSpc
                        AddTieBar(newRebarShape, bval1, rtie.Height, 90)
                    Case 2
                        ' Two X bars: a closed tie dX + TbarSpc wide, spanning from dX - 0.625 to
                        ' 2dX + 0.625 after its 180 turn, when the height is at most 60; otherwise
                        ' two 24-long U ties from the top and bottom faces.
                        If rtie.Height <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(dX + TbarSpc, rtie.Height, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 2 * dX + 0.5 * TbarSpc, rtie.Height, 180)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, dX + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, dX - 0.5 * TbarSpc, rtie.Height, 90)
                            AddTieBar(newRebarShape, 2 * dX + 0.5 * TbarSpc, 0, -90)
                        End If
                    Case 4
                        If rtie.Height <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(dX + TbarSpc, rtie.Height, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 3 * dX + 0.5 * TbarSpc, rtie.Height, 180)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, dX + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 2 * dX - 0.5 * TbarSpc, rtie.Height, 90)
                            AddTieBar(newRebarShape, 3 * dX + TbarSpc, 0, -90)
                        End If
                    Case 5
                        If rtie.Height <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(2 * dX + TbarSpc, rtie.Height, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 4 * dX + 0.5 * TbarSpc, rtie.Height, 180)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, 2 * dX + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 2 * dX - 0.5 * TbarSpc, rtie.Height, 90)
                            AddTieBar(newRebarShape, 4 * dX + TbarSpc, 0, -90)
                        End If
                    Case Else
                        If rtie.Height <= tieBelowVGap Then
                            ' Six or more X bars, or none: with height up to 60, L ties alternate
                            ' from the top at bars 2, 6, 10 and from the bottom at bars 4, 8, 12;
                            ' otherwise U pairs go at bars 2, 5, 8. With no X bars these loops add
                            ' nothing.
                            For xBarStack = 2 To nXBars Step 4
                                newRebarShape.MakeLRoundLippedXY(rtie.Height, 2 * maxTieExt, maxTieExt, TbarSpc)
                                bval1 = dX * xBarStack - TbarSpc
                                AddTieBar(newRebarShape, bval1, rtie.Height, 90)
                            Next

                            For xBarStack = 4 To nXBars Step 4
                                newRebarShape.MakeLRoundLippedXY(rtie.Height, 2 * maxTieExt, maxTieExt, TbarSpc)
                                bval1 = dX * xBarStack + TbarSpc
                                AddTieBar(newRebarShape, bval1, 0, 270)
                            Next
                        Else

                            For xBarStack = 2 To nXBars - 1 Step 3
                                newRebarShape.MakeURoundLippedXY(24.0, dX + TbarSpc, maxTieExt, TbarSpc)
                                bval1 = dX * xBarStack
                                AddTieBar(newRebarShape, bval1, rtie.Height, 90)
                                AddTieBar(newRebarShape, bval1 + dX, 0, -90)
                            Next
                        End If
                End Select
            End If

            ' The Y direction repeats the same choices with width and height swapped: ties run
            ' across the width and the 60 limit is tested on the width.
            dY = rtie.Height / (nYBars + 1)
            If (dY > xfrmMaxLen) Then

                Select Case nYBars
                    Case 1, 3
                        ' An L tie across the full width at mid-height from the left face,
                        ' unrotated.
                        newRebarShape.MakeLRoundLippedXY(rtie.Width, 2 * maxTieExt, maxTieExt, TbarSpc)
                        Tval2 = 0.5 * rtie.Height - TbarSpc
                        AddTieBar(newRebarShape, 0, Tval2, 0)
                    Case 2
                        If rtie.Width <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(rtie.Width, dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, dY - 0.5 * TbarSpc, 0)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, dY - 0.5 * TbarSpc, 0)
                            AddTieBar(newRebarShape, rtie.Width, 2 * dY + TbarSpc, 180)
                        End If
                    Case 4
                        If rtie.Width <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(rtie.Width, dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, 2 * dY - 0.5 * TbarSpc, 0)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, 2 * dY - 0.5 * TbarSpc, 0)
                            AddTieBar(newRebarShape, rtie.Width, 3 * dY + TbarSpc, 180)
                        End If
                    Case 5
                        If rtie.Width <= tieBelowVGap Then
                            newRebarShape.MakeTieRect45End(rtie.Width, 2 * dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, 2 * dY - 0.5 * TbarSpc, 0)
                        Else
                            newRebarShape.MakeURoundLippedXY(24.0, 2 * dY + TbarSpc, maxTieExt, TbarSpc)
                            AddTieBar(newRebarShape, 0, 2 * dY - 0.5 * TbarSpc, 0)
                            AddTieBar(newRebarShape, rtie.Width, 4 * dY + TbarSpc, 180)
                        End If
                    Case Else
                        If rtie.Width <= tieBelowVGap Then
                            For yBarStack = 2 To nYBars Step 4
                                newRebarShape.MakeLRoundLippedXY(rtie.Width, 2 * maxTieExt, maxTieExt, TbarSpc)
                                Tval2 = dY * yBarStack - TbarSpc
                                AddTieBar(newRebarShape, 0, Tval2, 0)
                            Next
                            For yBarStack = 4 To nYBars Step 4
                                newRebarShape.MakeLRoundLippedXY(rtie.Width, 2 * maxTieExt, maxTieExt, TbarSpc)
                                Tval2 = dY * yBarStack + TbarSpc
                                AddTieBar(newRebarShape, rtie.Width, Tval2, 180)
                            Next
                        Else
                            For yBarStack = 2 To nYBars - 1 Step 3
                                newRebarShape.MakeURoundLippedXY(24.0, dY + TbarSpc, maxTieExt, TbarSpc)
                                Tval2 = dY * yBarStack
                                AddTieBar(newRebarShape, 0, Tval2, 0)
                                AddTieBar(newRebarShape, rtie.Width, Tval2 + dY, 180)
                            Next
                        End If
                End Select
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' GetTransBarDesig is the transverse rebar designation
    ''' </summary>
    ''' <param name="inLoc">like "Ends" or "Mid"</param>
    Private Function GetTransBarDesig(inLoc As String) As String
        ' Preferences decide the size: the enforced transverse size when EnforceMinAst is set,
        ' otherwise the preferred size, then mapped to the rebar set's matching designation.
        Dim barSelect As sDOPrefColumn
        barSelect = cAppDet.PrefMain.Memb.ColumnRC
        GetTransBarDesig = ""
        If barSelect.BarSelect.EnforceMinAst Then
            GetTransBarDesig = barSelect.BarSelect.EnfTransBarSize
        Else
            GetTransBarDesig = barSelect.BarSelect.PrefTSize
        End If
        GetTransBarDesig = cApp.RebarSet.FindMatchingDesig(GetTransBarDesig)
    End Function

    ''' <summary>
    ''' GetTransBarSpacing is the maximum spacing for transverse rebar
    ''' </summary>
    Private Function GetTransBarSpacing(inLoc As String) As Double
        Dim barSelect As sDOPrefColumn
        ' Starts at 12, but both branches overwrite it.
        GetTransBarSpacing = 12
        barSelect = cAppDet.PrefMain.Memb.ColumnRC
        If barSelect.BarSelect.EnforceMinAst Then
            GetTransBarSpacing = barSelect.BarSelect.EnfTransBarSp
        Else
            ' Takes the smaller of the section's least dimension and the maximum, then raises it
            ' to the minimum if it falls below: least dimension 16, maximum 12 and minimum 4 give
            ' 12.
            GetTransBarSpacing = Min(XSection.MinDimension(), barSelect.BarSelect.TMaxSpacing)
            GetTransBarSpacing = Max(GetTransBarSpacing, barSelect.BarSelect.TMinSpacing)
        End If
    End Function

    ''' <summary>
    ''' Appends one tie. Its elevation polyline is turned by inRz degrees about its own origin and
    ''' then moved to (inDx, inDy), and a stirrup extent along the column axis is built from the
    ''' same shape with the same offset and turn. Callers reuse a single shape object and reshape it
    ''' between calls, so the shape has to be read here at call time.
    ''' </summary>
    Private Function AddTieBar(inTie As sRebarShape, inDx As Double, inDy As Double, inRz As Double) As Boolean
        Dim r As Integer, newData As sRebarExtentStirrup, rCosZ As Double, rSinZ As Double
        Dim rebarEndExtension As Double, clineLength As Double

        ' Add the Plines Individually
        AddTieBar = False

        'The Start X, Y are initially ZERO
        r = myTiePlines.Count()
        rCosZ = Cos(cApp.DegToRadDouble(inRz))
        rSinZ = Sin(cApp.DegToRadDouble(inRz))
        r = r + 1

        ' Both arrays grow by one slot per call, so the tie polylines and tie extents gain entries
        ' together.
        ReDim Preserve myTiePlines.PLines(r)   'ED241
        myTiePlines.PLines(r) = inTie.GetElevationViewPline()
        myTiePlines.PLines(r).Rotate(rCosZ, rSinZ)
        myTiePlines.PLines(r).Move(inDx, inDy)

        ' The 12 end extension and a local axis from 0 to the centre line length put the tie
        ' extent along local X, like the element bars.
        rebarEndExtension = 12.0
        clineLength = CLine.Length()
        Dim clp0 As sLine3D = New sLine3D(0, 0, 0, clineLength, 0, 0)

        r = TieBarExts.Count() + 1
        ReDim Preserve TieBarExts.Items(r)
        'Define the Tie extent as a sRebarExtentStirrup
        newData = New sRebarExtentStirrup(inTie, rebarEndExtension, clp0)
        newData.Move(inDx, inDy, 0.0)
        newData.RotateZ(inRz)
        TieBarExts(r) = newData
    End Function

    ''' <summary>
    ''' Spaces the listed bars evenly on a circle of diameter inDia, starting on +X and going
    ''' counter-clockwise. It then adds one ring tie just outside them and one callout at the first
    ''' bar listing all the bars. Example: eight bars and inDia 20 give a 45 degree step, so bar 2
    ''' sits at about (7.07, 7.07).
    ''' </summary>
    Private Function GenerateCircularRebarLayout(inDia As Double, inBarList As String) As sEDPointRebars
        Dim dTheta As Double, maxR As Integer, r As Integer, rebarX As Double, rebarY As Double
        Dim radius As Double, rebarDesig As String
        Dim calloutLine As sCallOut2D
        Dim twoDotCallLine1 As String
        Dim tieDia As Double, dotCallList As sPoints2D, spc As Double, y As Double
        Dim barList() As String, expandedBars() As String
        Dim result As sEDPointRebars

        result = New sEDPointRebars
        expandedBars = cApp.RebarSet.ExpandBarListToArray(inBarList)
        maxR = expandedBars.GetUpperBound(0)
        ReDim barList(maxR)
        radius = inDia / 2
        ReDim result.Rebars(maxR)
        dTheta = 6.283185307179586 / maxR        ' This is 2 * Pi
        For r = 1 To maxR
            rebarX = radius * Cos(dTheta * (r - 1))
            rebarY = radius * Sin(dTheta * (r - 1))
            rebarDesig = expandedBars(r)
            ' Empty entries keep their designation unchanged instead of going through the match
            ' lookup.
            If rebarDesig <> "" Then
                rebarDesig = cApp.RebarSet.FindMatchingDesig(rebarDesig)
            End If
            result(r) = New sEDPointRebar(rebarDesig, rebarX, rebarY)
            barList(r) = rebarDesig
        Next r

        ' The ring tie is always the rebar set's match for #3, not the preferred size used for
        ' rectangular ties.
        twoDotCallLine1 = cApp.RebarSet.FindMatchingDesig("#3")
        tieDia = cApp.RebarSet.Dia(twoDotCallLine1)
        ' Earlier ties are cleared here as well; myTiePlines relies on the reset in
        ' GenerateBarsInXS.
        ReDim TieBarExts.Items(0)

        ' The ring radius sits one unit outside the bar circle.
        radius = radius + 1
        Dim newRebarShape As New sRebarShape(twoDotCallLine1, tieDia)
        newRebarShape.MakeRoundRing(radius)
        AddTieBar(newRebarShape, 0, 0, 0)

        spc = 4.0
        y = 9.0
        dotCallList = New sPoints2D(0)

        ' The callout label is the combined list of every bar designation, anchored at bar 1,
        ' offset spc sideways, with no dots attached.
        twoDotCallLine1 = cApp.RebarSet.BarListForDesigArray(barList)
        calloutLine = New sCallOut2D(twoDotCallLine1, result(1).Location.X, result(1).Location.Y, spc, 0)
        Dim lineDotCall1 As New sLineDotCall(calloutLine, dotCallList)
        myPointCalls.Add(lineDotCall1)

        Return result
    End Function

#End Region


    ' Define the Comparison function, needs to be implemented when Binary search or Sort is being used

    Public Function CompareTo(obj As Object) As Integer Implements System.IComparable.CompareTo
        ' We are not testing the identity, we are testing whether the other column is
        ' similar to this one. The local variables are prefixed with test nomenclature
        Dim retCompare As ObjectCompareResults = ObjectCompareResults.None
        ' Any failure, such as obj not converting to sEDColumnRC under Option Strict Off, drops
        ' into the Catch and leaves the result None.
        Try
            Dim objColumn As sEDColumnRC = obj
            Dim testLength As Double
            Dim testColumn As Boolean
            Dim testCount, pointCount As Integer
            testLength = cApp.Tol.PointMerge

            ' Only length and angle are checked at this level; plan position, story and ids play
            ' no part, so equal columns in different places still match.
            If (cApp.IsEqual(CLine.Length(), objColumn.CLine.Length())) And (cApp.IsEqual(XSAngle, objColumn.XSAngle)) Then
                testColumn = True
                ' The sections must match next; otherwise the result stays None.
                If cApp.CompareObjectsMatch(XSection, objColumn.XSection, False) Then
                    ' With no design points on either side the loop is skipped and testColumn
                    ' stays True, so the pair still counts as a partial match.
                    If DesignPts.Count() = objColumn.DesignPts.Count() Then
                        pointCount = DesignPts.Count()
                        For testCount = 1 To pointCount
                            ' Each point's AstLong is compared with the third argument set to 5
                            ' percent of this column's value, so 2.00 gives 0.10. The first point
                            ' that fails ends the loop.
                            If cApp.IsEqual(DesignPts.Items(testCount).AstLong, objColumn.DesignPts.Items(testCount).AstLong, DesignPts.Items(testCount).AstLong * 0.05) Then
                                testColumn = True
                            Else
                                testColumn = False
                                Exit For
                            End If
                        Next testCount
                    Else
                        testColumn = False
                    End If
                    If testColumn Then retCompare = ObjectCompareResults.PartailMatch
                End If
            End If
        Catch exc As Exception
            ' Do Nothing - come out of the function.
        End Try

        ' The result is either None or PartailMatch.
        Return retCompare
    End Function
End Structure

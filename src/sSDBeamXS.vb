' Holds the dimensions and section type of one beam cross section and turns them into geometry.
' GetPolygons and GetDimLines pick a parametric shape class for the section type, take its
' polygons or dimension lines, and shift them so a chosen reference point lands at the origin.
' GetStirrupRect, MinDimension and WidthAlongLine read the same fields. GetPolygons and
' GetDimLines write default values back into BotB, TopB, WebT and Depth, so later calls on the
' same instance see those values. Option Compare Text makes the XML tag matching in ReadFromXML
' case-insensitive.
Option Compare Text
''' <summary>
''' A beam cross section derived from both a generic shape and a section shape
''' </summary>
''' <remarks></remarks>
Public Structure sSDBeamXS
    Implements IComparable

    Public IDName As String                         'identifier name for cataloged precasting elements
    Public SectionType As ADIBeamSectionTypes        'relationship between the edge shape and the haunches used to construct the cross section
    ''' <summary>
    ''' When zero or negative, GetPolygons and ReadFromXML replace this with TopB. The
    ''' unmatched-type branch of GetPolygons replaces zero with 10.
    ''' </summary>
    Public BotB As Double
    ''' <summary>
    ''' Among the methods here, BotT is only scaled and stored in XML; no shape built here reads it.
    ''' </summary>
    Public BotT As Double
    Public Depth As Double
    Public Depth2 As Double                          'thickness of the web in case of tee beams
    Public TopB As Double
    Public TopT As Double
    ''' <summary>
    ''' Backing store for WebT. Scale multiplies it directly, so a stored value survives scaling
    ''' even while a rectangular section ignores it.
    ''' </summary>
    Private myWebT As Double
    ''' <summary>
    ''' For Rectangular the stored value is ignored and the result is the smaller of TopB and BotB,
    ''' e.g. TopB 300 and BotB 250 give 250. For other types the stored value is returned.
    ''' </summary>
    Public Property WebT() As Double
        Get
            If SectionType = ADIBeamSectionTypes.Rectangular Then
                ' Assigning to the property name inside Get sets the return value; myWebT is left
                ' unchanged.
                WebT = Math.Min(TopB, BotB)
            Else
                Return myWebT
            End If
        End Get
        Set(ByVal value As Double)
            myWebT = value
        End Set
    End Property

    Public Function GetPolygons(ByVal inIncludeFlanges As Boolean) As sPolygons2D
        Dim aXO As Double
        Dim aY0 As Double
        Dim aMembSect As cXSShapeParametric
        Dim aPolys As sPolygons2D
        Dim I As Integer
        'Set defaults for undefined shape properties
        If BotB <= 0 Then
            BotB = TopB
        End If
        If WebT <= 0 Then
            WebT = BotB
        End If
        ' Each branch sets the shape and the offsets aXO and aY0, which the final Move subtracts.
        ' The Circular branch sets no offsets, so both stay zero and the circle is not moved.
        Select Case SectionType
            Case ADIBeamSectionTypes.Rectangular
                If BotB = TopB Then
                    aMembSect = New cXSShapeParamRect(BotB, Depth)
                    aXO = BotB / 2
                    aY0 = Depth / 2
                Else
                    aMembSect = New cXSShapeParamTrepzoid(TopB, BotB, Depth)
                    ' A trapezoid is offset by half the wider of its two widths, e.g. TopB 400 and
                    ' BotB 300 give aXO 200.
                    aXO = Math.Max(BotB / 2, TopB / 2)
                    aY0 = Depth / 2
                End If
            Case ADIBeamSectionTypes.Circular
                aMembSect = New cXSShapeParamCircle(0, 0, Depth, 32)
            Case ADIBeamSectionTypes.Tee, ADIBeamSectionTypes.Rib
                If inIncludeFlanges Then
                    aMembSect = New cXSShapeParamTee(TopB, Depth, WebT, TopT, BotB, False)
                    aXO = Math.Max(BotB, TopB) / 2
                    aY0 = Depth / 2
                Else
                    ' The web-only tee uses WebT as its top width and a zero TopT, which leaves
                    ' just the web.
                    aMembSect = New cXSShapeParamTee(WebT, Depth, WebT, 0, BotB, False)
                    aXO = Math.Max(BotB, WebT) / 2
                    aY0 = Depth / 2
                End If
            Case ADIBeamSectionTypes.angle, ADIBeamSectionTypes.LSection
                If inIncludeFlanges Then
                    aMembSect = New cXSShapeParamL(TopB, Depth, WebT, TopT, BotB, False)
                    aXO = BotB / 2
                    aY0 = Depth / 2
                Else
                    aMembSect = New cXSShapeParamL(WebT, Depth, WebT, TopT, BotB, False)
                    aXO = BotB / 2
                    aY0 = Depth / 2
                End If
            Case ADIBeamSectionTypes.Isection
                If inIncludeFlanges Then
                    aMembSect = New cXSShapeParamI(TopB, Depth, BotB, TopT)
                    aXO = Math.Max(BotB, TopB) / 2
                    aY0 = Depth / 2
                Else
                    aMembSect = New cXSShapeParamRect(BotB, Depth)
                    aXO = BotB / 2
                    aY0 = Depth / 2
                End If
            Case ADIBeamSectionTypes.Upturn
                If inIncludeFlanges Then
                    aMembSect = New cXSShapeParamTee(TopB, Depth, WebT, TopT, BotB, True)
                    aXO = Math.Max(BotB, TopB) / 2
                    ' The upturned tee passes True as the last shape argument and raises its
                    ' reference point. With Depth 600 and TopT 150, aY0 is -150, so the Move
                    ' shifts the polygons up by 150.
                    aY0 = -Depth / 2 + TopT
                Else
                    aMembSect = New cXSShapeParamTee(WebT, Depth, WebT, 0, BotB, True)
                    aXO = Math.Max(BotB, WebT) / 2
                    aY0 = -Depth / 2 + TopT
                End If
            Case Else
                ' Unrecognised types fall back to a rectangle; zero sizes become 10 so the shape
                ' has area. These changes are written back into the fields.
                If BotB = 0 Then
                    BotB = 10
                End If
                If Depth = 0 Then
                    Depth = 10
                End If
                aMembSect = New cXSShapeParamRect(BotB, Depth)
                aXO = BotB / 2
                aY0 = Depth / 2
        End Select
        aPolys = aMembSect.Polygons
        ' The polygon collection is indexed from 1. Each polygon is checked and fixed before the
        ' collection is moved.
        For I = 1 To aPolys.Count
            aPolys(I).CheckAndFix()
        Next I

        aPolys.Move(-aXO, -aY0)
        GetPolygons = aPolys
    End Function

    ''' <summary>
    ''' Produces dimension lines with the same offset scheme as GetPolygons, using fewer shape
    ''' cases. Rib, L and Upturn use the rectangle in Case Else, and Tee is dimensioned as a BotB by
    ''' Depth rectangle. inDX is passed to the shape's own GetDimLines.
    ''' </summary>
    Public Function GetDimLines(ByVal inDX As Double, ByVal inDy As Double) As sDimLines2D
        Dim aXO As Double
        Dim aY0 As Double
        Dim aMembSect As cXSShapeParametric
        Dim aDims As sDimLines2D
        Select Case SectionType
            Case ADIBeamSectionTypes.Rectangular
                ' TopB is defaulted from BotB here, the reverse of GetPolygons, and the change is
                ' written back into the field.
                If TopB <= 0 Then TopB = BotB
                aMembSect = New cXSShapeParamRect(TopB, Depth)
                aXO = TopB / 2
                aY0 = Depth / 2
            Case ADIBeamSectionTypes.Circular
                aMembSect = New cXSShapeParamCircle(0, 0, Depth, 32)
                ' The horizontal offset is reduced by half of inDX, e.g. Depth 500 and inDX 40
                ' give aXO 230.
                aXO = Depth / 2 - inDX / 2
                aY0 = Depth / 2
            Case ADIBeamSectionTypes.Tee
                If TopB <= 0 Then TopB = BotB
                aMembSect = New cXSShapeParamRect(BotB, Depth)
                aXO = BotB / 2
                aY0 = Depth / 2
            Case ADIBeamSectionTypes.Isection
                aMembSect = New cXSShapeParamI(TopB, Depth, BotB, TopT)
                aXO = Math.Max(BotB, TopB) / 2
                aY0 = Depth / 2
            Case ADIBeamSectionTypes.angle
                ' No offsets are set for an angle, so its dimension lines are not moved.
                aMembSect = New cXSShapeParamL(TopB, Depth, BotB, TopT, False)
            Case Else
                aMembSect = New cXSShapeParamRect(BotB, Depth)
                aXO = BotB / 2
                aY0 = Depth / 2
        End Select
        aDims = aMembSect.GetDimLines(inDX)
        aDims.Move(-aXO, -aY0)
        GetDimLines = aDims
    End Function

    ''' <summary>
    ''' The fallback rectangle is measured from the section's lower-left corner: side covers come
    ''' off BotB and top and bottom covers come off Depth, each clamped to at least 1. Every Case
    ''' branch below recomputes Width and Height without that clamp, so only types with no branch
    ''' keep the clamped values.
    ''' </summary>
    Public Function GetStirrupRect(ByVal inCoverT As Double, ByVal inCoverB As Double, ByVal inCoverSide As Double) As sRectangle2D
        Dim aExt As Double
        Dim aRect As New sRectangle2D
        aRect.X1 = inCoverSide
        aRect.Y1 = inCoverB
        aRect.Width = BotB - 2 * aRect.X1
        aRect.Height = Depth - aRect.Y1 - inCoverT
        If aRect.Width <= 0 Then aRect.Width = 1
        If aRect.Height <= 0 Then aRect.Height = 1
        Select Case SectionType
            Case ADIBeamSectionTypes.Rectangular
                ' Rectangular coordinates are centred, matching GetPolygons. BotB 300, Depth 500,
                ' side cover 40 and top and bottom covers 50 give X1 -110, Y1 -200, width 220 and
                ' height 400.
                aRect.X1 = inCoverSide - BotB / 2
                aRect.Y1 = inCoverB - Depth / 2
                aRect.Width = BotB - 2 * inCoverSide
                aRect.Height = Depth - inCoverT - inCoverB
            Case ADIBeamSectionTypes.Tee
                ' aExt is how far TopB overhangs BotB on each side. With TopB 1000 and BotB 300 it
                ' is 350, so the stirrup starts 350 plus the side cover from the flange edge.
                aExt = (TopB - BotB) / 2
                aRect.X1 = aExt + inCoverSide
                aRect.Y1 = inCoverB
                aRect.Width = BotB - 2 * inCoverSide
                aRect.Height = Depth - inCoverT - inCoverB
            Case ADIBeamSectionTypes.Isection
                aExt = (TopB - BotB) / 2
                aRect.X1 = aExt + inCoverSide
                aRect.Y1 = inCoverB
                aRect.Width = BotB - 2 * inCoverSide
                aRect.Height = Depth - aRect.Y1 - inCoverT
            Case ADIBeamSectionTypes.angle
                aRect.X1 = inCoverSide
                aRect.Y1 = inCoverB
                aRect.Width = BotB - 2 * aRect.X1
                aRect.Height = Depth - aRect.Y1 - inCoverT
            Case ADIBeamSectionTypes.Circular
                ' The stirrup is the square inscribed in a circle of diameter Depth minus twice
                ' inCoverB, since 0.707 is about 1/√2. Depth 500 and cover 50 give a side of 282.8
                ' and X1 and Y1 of 108.6.
                aRect.Width = 0.707 * (Me.Depth - 2 * inCoverB)
                aRect.Height = aRect.Width
                aRect.X1 = (Me.Depth - aRect.Width) / 2
                aRect.Y1 = (Me.Depth - aRect.Height) / 2
        End Select
        GetStirrupRect = aRect
    End Function

    ''' <summary>
    ''' Starts from Single.MaxValue so only positive dimensions count. If none is positive, that
    ''' value is returned. WebT is read through the property, and BotT is not considered.
    ''' </summary>
    Public Function MinDimension() As Double
        Dim aDim As Double
        aDim = Single.MaxValue
        If Depth > 0 Then aDim = Math.Min(aDim, Depth)
        If Depth2 > 0 Then aDim = Math.Min(aDim, Depth2)
        If TopB > 0 Then aDim = Math.Min(aDim, TopB)
        If BotB > 0 Then aDim = Math.Min(aDim, BotB)
        If TopT > 0 Then aDim = Math.Min(aDim, TopT)
        If WebT > 0 Then aDim = Math.Min(aDim, WebT)
        Return aDim
    End Function

    ''' <summary>
    ''' Rotates the full flanged outline by the negative of the line's angle and returns the width
    ''' of the resulting bounds. Because this goes through GetPolygons, the same defaults are
    ''' written into the fields.
    ''' </summary>
    Public Function WidthAlongLine(ByVal inLine As sLine2D) As Double
        Dim aPolys As sPolygons2D
        Dim aPlanBnds As sBounds2D
        Dim aAngle As Double
        aPolys = GetPolygons(True)
        aAngle = inLine.AngleDeg
        aPolys.Rotate(-aAngle)
        aPlanBnds = New sBounds2D(0)
        aPolys.UpdateBounds(aPlanBnds)
        Return aPlanBnds.Width
    End Function

    ''' <summary>
    ''' Multiplies every dimension by inL (see sSDModel.Scale).
    ''' </summary>
    Public Sub Scale(ByVal inL As Double)
        BotB *= inL : BotT *= inL : Depth *= inL : Depth2 *= inL : TopB *= inL : TopT *= inL : myWebT *= inL
    End Sub

    ''' <summary>
    ''' Reads lines until inEndTag and fills the field named by each known tag; other tags are
    ''' skipped. It returns True only when the end tag is reached and is otherwise left at its
    ''' default False. An unparseable ShapeID becomes Rectangular.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        While inFile.EOF() = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "IDName"
                    IDName = inFile.ValString
                Case "ShapeID"
                    Try
                        SectionType = [Enum].Parse(GetType(ADIBeamSectionTypes), inFile.ValString)
                    Catch ex As Exception
                        SectionType = ADIBeamSectionTypes.Rectangular
                    End Try
                Case "BotB"
                    BotB = inFile.ValDouble
                Case "BotT"
                    BotT = inFile.ValDouble
                Case "Depth"
                    Depth = inFile.ValDouble
                Case "Depth2"
                    Depth2 = inFile.ValDouble
                Case "TopB"
                    TopB = inFile.ValDouble
                Case "WebT"
                    ' This goes through the WebT setter, so the value lands in myWebT.
                    WebT = inFile.ValDouble
                Case "TopT"
                    TopT = inFile.ValDouble
                Case inEndTag
                    ' A zero BotB takes TopB once all the tags are read, whatever their order.
                    If BotB = 0 Then
                        BotB = TopB
                    End If
                    ReadFromXML = True
                    Exit While
            End Select
        End While
    End Function
    ''' <summary>
    ''' Writes the same tag names that ReadFromXML accepts. WebT is written through its getter, so a
    ''' rectangular section stores the smaller of TopB and BotB.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        With inFile
            .WriteNodeStart(inTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            .WriteValueLine("ShapeID", SectionType.ToString(), inTabs + 1)
            .WriteValueLine("BotB", cApp.DblToStr(BotB), inTabs + 1)
            .WriteValueLine("BotT", cApp.DblToStr(BotT), inTabs + 1)
            .WriteValueLine("Depth", cApp.DblToStr(Depth), inTabs + 1)
            .WriteValueLine("Depth2", cApp.DblToStr(Depth2), inTabs + 1)
            .WriteValueLine("TopB", cApp.DblToStr(TopB), inTabs + 1)
            .WriteValueLine("WebT", cApp.DblToStr(WebT), inTabs + 1)
            .WriteValueLine("TopT", cApp.DblToStr(TopT), inTabs + 1)
            .WriteNodeEnd(inTag, inTabs)
        End With
    End Function

    ''' <summary>
    ''' Gives PartailMatch only when the type and TopB, TopT, Depth, Depth2 and BotB all match under
    ''' cApp.IsEqual, and None otherwise, including when obj cannot be cast. WebT, BotT and IDName
    ''' are not compared, and no ordering is produced.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim aResult As ObjectCompareResults = ObjectCompareResults.None
        Dim aOtherItem As sSDBeamXS
        Try
            aOtherItem = CType(obj, sSDBeamXS)
            If SectionType = aOtherItem.SectionType Then
                If cApp.IsEqual(TopB, aOtherItem.TopB) Then
                    If cApp.IsEqual(TopT, aOtherItem.TopT) Then
                        If cApp.IsEqual(Depth, aOtherItem.Depth) Then
                            If cApp.IsEqual(Depth2, aOtherItem.Depth2) Then
                                If cApp.IsEqual(BotB, aOtherItem.BotB) Then
                                    aResult = ObjectCompareResults.PartailMatch
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        CompareTo = aResult
    End Function
End Structure

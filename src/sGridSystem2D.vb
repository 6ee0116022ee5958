' Models a plan grid system as one 2D graphic entity: grid lines that carry only a Cord and a
' Direction until GenerateLinesForGridLines builds their geometry, plus optional dimension lines
' and extra lines. Generation works in the system's own axes: orthogonal lines, or rays and arcs
' for the cylindrical type. ToGlobal then places them in plan through Origin, so Origin, type,
' scale factor and the two flags must be set before generating. Draw2D and WriteToGraphicFile push
' the system's draw and text properties onto every member first. UpdateBounds uses the generated
' lines, falling back to Cord-based bounds when they give no valid box. WriteToXML and ReadFromXML
' round-trip the fields.
Option Compare Text

Imports System.Drawing

Partial Public Structure sGridSystem2D
    Implements iGraphicEntity2D, iCompare
    Public IDName As String

    ''' <summary>
    ''' Separate from the DisplayTag property, which reads and writes myDispTag; nothing in this
    ''' structure reads this field.
    ''' </summary>
    Public DispTag As String
    ''' <summary>
    ''' Node name used by WriteToXML, set to GridSystem2D when empty; sGridSystems2D.ReadFromXML
    ''' only recognises that name, so a system written under another tag is skipped when a
    ''' collection is read.
    ''' </summary>
    Public XMLTag As String

    ''' <summary>
    ''' Doubles the bubble room in orthogonal generation; the cylindrical generator does not read
    ''' it.
    ''' </summary>
    Public AddDimMargin As Boolean
    ''' <summary>
    ''' Read only by the orthogonal generator; cylindrical systems never get dimension lines from
    ''' generation.
    ''' </summary>
    Public AddDimesions As Boolean
    ''' <summary>
    ''' Chooses the generator in GenerateLinesForGridLines; only the constructor and ReadFromXML set
    ''' it.
    ''' </summary>
    Private myType As GridSystemTypes
    Private myGLs As sGridLines2D
    ''' <summary>
    ''' Rebuilt from scratch on every orthogonal generation, so lines given through SetDimLines last
    ''' only until the next GenerateLinesForGridLines.
    ''' </summary>
    Private myDLs As sDimLines2D
    ''' <summary>
    ''' Extra lines are drawn, moved, scaled, written and bounded with the grid lines and appended
    ''' by GetLines, but generation never touches them.
    ''' </summary>
    Private myLins As sLines2D
    ''' <summary>
    ''' Cache filled by UpdateBounds; GetBounds returns whatever was last stored, or the default
    ''' value before the first call.
    ''' </summary>
    Private myBounds As sBounds2D
    ''' <summary>
    ''' Used only by the Cord-based fallback in UpdateLocalModelBounds, not when the generated lines
    ''' already give valid bounds.
    ''' </summary>
    Private myMargins As sMargins2D
    Private myDispTag As String
    Private myOrigin As sOriginPoint
    Private myDrawProps As sDrawProperties
    Private myTextProps As sTextProperties
    ''' <summary>
    ''' A value of exactly 1 is replaced by 96 the first time lines are generated; the bounds
    ''' fallback divides by this factor.
    ''' </summary>
    Private myScaleFact As Double

    ''' <summary>
    ''' Carries over lines, dimension lines, extra lines, margins, type, scale factor, origin and
    ''' both flags; draw and text properties, tags and bounds take the constructor's values in the
    ''' copy.
    ''' </summary>
    Public Function Duplcate() As sGridSystem2D
        Dim oRet As New sGridSystem2D(myGLs.Duplicate, myMargins, myType, myScaleFact)
        oRet.Origin = Origin
        oRet.AddDimesions = AddDimesions
        oRet.AddDimMargin = AddDimMargin
        oRet.SetDimLines(myDLs.Duplicate)
        oRet.SetAddinalLines(myLins.Duplicate)
        Return oRet
    End Function

    ''' <summary>
    ''' Stores the factor only; it takes effect at the next GenerateLinesForGridLines or at the
    ''' bounds fallback in UpdateBounds.
    ''' </summary>
    Public Sub SetScaleFactor(ByVal inFact As Double)
        myScaleFact = inFact
    End Sub

    ''' <summary>
    ''' Setting the origin does not move existing geometry; call GenerateLinesForGridLines
    ''' afterwards to place the lines again.
    ''' </summary>
    Public Property Origin() As sOriginPoint
        Get
            Origin = myOrigin
        End Get
        Set(ByVal Value As sOriginPoint)
            myOrigin = Value
        End Set
    End Property

    Public ReadOnly Property SystemType() As GridSystemTypes
        Get
            SystemType = myType
        End Get
    End Property

    ''' <summary>
    ''' The added line gets no geometry until GenerateLinesForGridLines runs, and it also changes
    ''' the extents used by every other line.
    ''' </summary>
    Public Sub AddToGridLines(ByVal inGL As sGridLine2D)
        myGLs.Add(inGL)
    End Sub

    ''' <summary>
    ''' Keeps the lines whose plan line CLGlobal crosses or lies inside inB. CLGlobal is set by
    ''' generation and not by Move or Scale, so the test uses the generated position.
    ''' </summary>
    Public Function GetPlanGridLinesInBounds(ByVal inB As sBounds2D) As sGridLines2D
        GetPlanGridLinesInBounds = New sGridLines2D

        For lCount As Integer = 1 To myGLs.Count
            If inB.CheckLineIntersectsOrInside(myGLs(lCount).CLGlobal) = True Then
                GetPlanGridLinesInBounds.Add(myGLs(lCount))
            End If
        Next lCount
        ' With no match the array is still created, holding only the unused slot 0, so callers
        ' never get a missing array.
        If GetPlanGridLinesInBounds.Count = 0 Then ReDim GetPlanGridLinesInBounds.GridLines(0)

    End Function

    ''' <summary>
    ''' Builds a grid for a section along inLine. Each Primary line that crosses it becomes an X
    ''' line with the same caption, whose Cord is the distance from inLine.Pt1 to the crossing. For
    ''' example, a line from (0,0) to (10,0) crossed by lines A at x=3 and B at x=7 gives X lines A
    ''' at 3 and B at 7, then a Y guide line at 0.
    ''' </summary>
    Public Function GetPlanGridLinesAccrossLine(ByVal inLine As sLine2D) As sGridLines2D
        Dim nGL As Integer
        Dim iCount As Integer
        Dim aBodPts(0) As sPoint2D
        Dim dDist As Double
        Dim oGL As sGridLine2D
        Dim oGLs As sGridLines2D

        nGL = myGLs.Count
        iCount = 0
        ' Twice the line count leaves room for every crossing plus the guide line; with no grid
        ' lines the capacity and the count both stay 0.
        oGLs = New sGridLines2D(nGL * 2)

        For lCount As Integer = 1 To nGL

            oGL = myGLs(lCount)

            If oGL.GridType = GridLineTypes.Primary Then

                If inLine.CheckIntersectionWithLine(myGLs(lCount).CLGlobal, aBodPts) = LineLineChecks.Intersect Then

                    ' The intersection check fills aBodPts, and slot 1 is read as the crossing
                    ' point.
                    dDist = inLine.Pt1.DistanceFromPoint(aBodPts(1))
                    iCount += 1
                    oGLs(iCount) = New sGridLine2D(myGLs(lCount).Caption, GridLineDirections.X, dDist)
                    oGLs.GridLines(iCount).BubbleLoc = GridBubleLocations.AtEnd

                End If

            End If

        Next lCount

        If iCount > 0 Then

            ' The unnamed Y guide line at Cord 0 is added only when at least one crossing was
            ' found.
            iCount += 1
            oGLs(iCount) = New sGridLine2D("", GridLineDirections.Y, 0)
            oGLs.GridLines(iCount).GridType = GridLineTypes.Guide

        End If

        ' Trims the spare capacity; with no crossings only slot 0 remains.
        ReDim Preserve oGLs.GridLines(iCount)
        Return oGLs

    End Function

    ''' <summary>
    ''' Grid lines' CLine values fill slots 1..n in grid order, and the extra lines are appended
    ''' after them.
    ''' </summary>
    Public Function GetLines() As sLines2D
        Dim iNGL As Integer
        Dim oLins As sLines2D

        iNGL = GridLines.Count
        oLins = New sLines2D(iNGL)

        For lCount As Integer = 1 To iNGL
            oLins(lCount) = GridLines(lCount).CLine
        Next lCount

        For lCount As Integer = 1 To myLins.Count
            oLins.Add(myLins(lCount))
        Next lCount
        Return oLins

    End Function

    Public ReadOnly Property GridLines() As sGridLines2D
        Get
            GridLines = myGLs
        End Get
    End Property

    ''' <summary>
    ''' Replaces the lines without building geometry; call GenerateLinesForGridLines before drawing
    ''' or taking bounds.
    ''' </summary>
    Public Sub SetGridLines(ByVal inGLs As sGridLines2D)
        myGLs = inGLs
    End Sub

    Public ReadOnly Property DimLines() As sDimLines2D
        Get
            DimLines = myDLs
        End Get
    End Property

    Public Sub SetAddinalLines(ByVal inLins As sLines2D)
        myLins = inLins
    End Sub

    Public Sub SetDimLines(ByVal inGLs As sDimLines2D)
        myDLs = inGLs
    End Sub

    ''' <summary>
    ''' The bubble room is 2 × current text size in inches × scale factor. For example, text 0.125
    ''' in at factor 96 gives 2 × 0.125 × 96 = 24. Only the orthogonal generator uses this room.
    ''' Types other than Ortho and Cylindrical leave all geometry unchanged.
    ''' </summary>
    Public Sub GenerateLinesForGridLines()
        Dim dBufDist As Double

        ' This replacement is stored, so later bounds fallbacks also divide by 96.
        If myScaleFact = 1 Then
            myScaleFact = 96
        End If

        dBufDist = 2 * cApp.CurrentTextSizeInInch * myScaleFact

        Select Case myType
            Case GridSystemTypes.Ortho
                GenerateLinesForOrthoSystem(dBufDist)

            Case GridSystemTypes.Cylindrical
                GenerateLinesForCylidrical()
        End Select

    End Sub

    ''' <summary>
    ''' Backed by myDispTag, which the constructor sets to the GridLine view-item name.
    ''' </summary>
    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            DisplayTag = myDispTag
        End Get
        Set(ByVal Value As String)
            myDispTag = Value
        End Set
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements iCompare.CompareTo

    End Function

    ''' <summary>
    ''' Each grid line and extra line first takes the system's draw and text properties, and the
    ''' assignments are stored on the system's own lines. Dimension lines take their line colour,
    ''' fill colour and text colour from the text colour, are filled, and take its vertical
    ''' alignment.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        Dim lCount As Integer

        For lCount = 1 To myGLs.Count
            myGLs.GridLines(lCount).DrawProperties = myDrawProps
            myGLs.GridLines(lCount).TextProperties = myTextProps
            myGLs(lCount).Draw2D(inPaper, inViewer)
        Next lCount
        For lCount = 1 To myLins.Count
            myLins.Lines(lCount).DrawProperties = myDrawProps
            myLins.Lines(lCount).TextProperties = myTextProps
            myLins(lCount).Draw2D(inPaper, inViewer)
        Next lCount

        Dim oDL As sDimLine2D
        For lCount = 1 To myDLs.Count
            oDL = myDLs(lCount)
            oDL.DrawProps.LineColor = myTextProps.Color
            oDL.DrawProps.FillColor1 = myTextProps.Color
            oDL.DrawProps.Filled = True
            oDL.TextProps.Color = myTextProps.Color
            oDL.TextProps.VAlign = myTextProps.VAlign
            oDL.Draw2D(inPaper, inViewer)
        Next lCount


    End Function

    ''' <summary>
    ''' Labels the line with its length converted to working units. Lengths not above 10 × the
    ''' point-merge tolerance give an empty dimension line with no text, and callers add it anyway.
    ''' For example, a tolerance of 0.001 sets the threshold at 0.01.
    ''' </summary>
    Private Function GetDimensionLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As sDimLine2D
        Dim oLine As New sLine2D(inX1, inY1, inX2, inY2)
        Dim dLen As Double

        dLen = oLine.Length()
        If dLen > cApp.Tol.PointMerge * 10 Then
            Dim sBufTag As String
            sBufTag = cApp.WorkUnits.ConvertUnitAndFormatNumber(dLen, DataTypes.Length)

            Dim oDL As New sDimLine2D(sBufTag, oLine.Pt1, oLine.Pt2, oLine.Pt2)

            oDL.DrawProps.LineColor = myTextProps.Color
            oDL.DrawProps.FillColor1 = myTextProps.Color
            oDL.DrawProps.Filled = True
            oDL.TextProps.Color = myTextProps.Color
            oDL.TextProps.VAlign = myTextProps.VAlign

            GetDimensionLine = oDL
        Else
            GetDimensionLine = New sDimLine2D("")
        End If

    End Function

    Private Function WriteDimensionToGrFile(ByVal inGRF As cGraphicFileWriter, ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As FunctionResponse
        Dim oLine As New sLine2D(inX1, inY1, inX2, inY2)
        Dim dLen As Double

        dLen = oLine.Length()
        dLen *= myScaleFact

        If dLen > cApp.Tol.PointMerge * 10 Then
            Dim sBufTag As String
            sBufTag = cApp.WorkUnits.ConvertUnitAndFormatNumber(dLen, DataTypes.Length)

            Dim oDL As New sDimLine2D(sBufTag, oLine.Pt1, oLine.Pt2, oLine.Pt2)

            oDL.DrawProps.LineColor = myTextProps.Color
            oDL.DrawProps.FillColor1 = myTextProps.Color
            oDL.DrawProps.Filled = True
            oDL.TextProps.Color = myTextProps.Color
            oDL.TextProps.VAlign = myTextProps.VAlign

            inGRF.WriteDimLine2D(oDL)
        End If

    End Function

    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            DrawProperties = myDrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            myDrawProps = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cache from the last UpdateBounds and does not recompute it, so call UpdateBounds
    ''' after Move, Scale or generation.
    ''' </summary>
    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds
        GetBounds = myBounds
    End Function

    ''' <summary>
    ''' Moves only each grid line's CLine, not CLGlobal, CLLocal, StartPt, EndPt or Origin, so the
    ''' next generation rebuilds the lines at their original place.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        For lCount As Integer = 1 To myGLs.Count
            myGLs.GridLines(lCount).CLine.Move(inDx, inDy)
        Next

        For lCount As Integer = 1 To myDLs.Count
            myDLs.DimLines(lCount).Move(inDx, inDy)
        Next lCount
        For lCount As Integer = 1 To myLins.Count
            myLins.Lines(lCount).Move(inDx, inDy)
        Next lCount
    End Sub

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate

    End Sub

    ''' <summary>
    ''' Like Move, this changes only CLine among the grid-line geometry; regenerating discards the
    ''' scaling.
    ''' </summary>
    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        For lCount As Integer = 1 To myGLs.Count
            myGLs.GridLines(lCount).CLine.Scale(inDx, inDy)
        Next

        For lCount As Integer = 1 To myDLs.Count
            myDLs.DimLines(lCount).Scale(inDx, inDy)
        Next lCount
        For lCount As Integer = 1 To myLins.Count
            myLins.Lines(lCount).Scale(inDx, inDy)
        Next lCount
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function

    ''' <summary>
    ''' Its Color and VAlign also style every dimension line when drawing and writing.
    ''' </summary>
    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            TextProperties = myTextProps
        End Get
        Set(ByVal Value As sTextProperties)
            myTextProps = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds bounds from Cord values alone: X lines give the X range, Y lines the Y range, and T
    ''' lines use their own CLine. Cords outside ±1,000,000 are ignored.
    ''' </summary>
    Private Sub UpdateLocalModelBounds(ByRef inBound As sBounds2D)
        Dim iNGL As Integer
        Dim fDistLim As Double

        iNGL = myGLs.Count
        Dim oBounds As New sBounds2D(0)
        fDistLim = 1000000

        For lCount As Integer = 1 To iNGL
            If myGLs(lCount).Cord > -fDistLim And myGLs(lCount).Cord < fDistLim Then
                Select Case myGLs(lCount).Direction
                    Case GridLineDirections.X
                        oBounds.MinX = Math.Min(oBounds.MinX, myGLs(lCount).Cord)
                        oBounds.MaxX = Math.Max(oBounds.MaxX, myGLs(lCount).Cord)
                    Case GridLineDirections.Y
                        oBounds.MinY = Math.Min(oBounds.MinY, myGLs(lCount).Cord)
                        oBounds.MaxY = Math.Max(oBounds.MaxY, myGLs(lCount).Cord)
                    Case GridLineDirections.T
                        myGLs(lCount).CLine.UpdateBounds(oBounds)
                End Select
            End If
        Next lCount
        ' An axis whose span comes out above this limit takes inBound's range on that axis
        ' instead.
        If oBounds.Width > 3.4028234663852886E+37 Then
            oBounds.MinX = inBound.MinX
            oBounds.MaxX = inBound.MaxX
        End If
        If oBounds.Height > 3.4028234663852886E+37 Then
            oBounds.MinY = inBound.MinY
            oBounds.MaxY = inBound.MaxY
        End If

        ' Absolute margins are added as plain distances. For example, X cords 0 and 30 with Left =
        ' Right = 5 give X from -5 to 35. Otherwise sBounds2D applies the margins itself.
        If myMargins.Absolute = True Then
            oBounds.MinX -= myMargins.Left
            oBounds.MinY -= myMargins.Bottom
            oBounds.MaxX += myMargins.Right
            oBounds.MaxY += myMargins.Top
        Else
            Call oBounds.AdjustByMargins(myMargins)
        End If
        inBound.Update(oBounds)
    End Sub

    ''' <summary>
    ''' Does nothing when there are no grid lines, even if extra lines exist. Zero-length lines,
    ''' such as those not yet generated, are left out of the box.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        Dim iNGL As Integer

        iNGL = myGLs.Count
        If iNGL > 0 Then
            Dim oBounds As New sBounds2D(0)

            For lCount As Integer = 1 To iNGL
                If myGLs(lCount).CLine.Length > 0 Then
                    myGLs(lCount).CLine.UpdateBounds(oBounds)
                End If

            Next lCount

            For lCount As Integer = 1 To myLins.Count
                If myLins(lCount).Length > 0 Then
                    myLins(lCount).UpdateBounds(oBounds)
                End If

            Next lCount

            ' Only the Cord-based fallback is divided by the scale factor. For example, cords
            ' spanning 0..960 at factor 96 give 0..10, while bounds taken from generated lines are
            ' used as they are.
            If oBounds.IsValid() = False Then
                Call UpdateLocalModelBounds(oBounds)
                If myScaleFact <> 0 Then
                    Call oBounds.Scale(1 / myScaleFact, 1 / myScaleFact)
                End If
            End If
            ' The result is cached for GetBounds and also merged into the caller's bounds.
            myBounds = oBounds
            inBound.Update(oBounds)

        End If

    End Sub

    ''' <summary>
    ''' Applies the same property overrides as Draw2D, so the file output matches the screen.
    ''' </summary>
    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile
        Dim lCount As Integer

        For lCount = 1 To myGLs.Count
            myGLs.GridLines(lCount).DrawProperties = myDrawProps
            myGLs.GridLines(lCount).TextProperties = myTextProps
            myGLs(lCount).WriteToGraphicFile(inGRF)
        Next lCount
        For lCount = 1 To myLins.Count
            myLins.Lines(lCount).DrawProperties = myDrawProps
            myLins.Lines(lCount).TextProperties = myTextProps
            myLins.Lines(lCount).WriteToGraphicFile(inGRF)
        Next lCount

        Dim oDL As sDimLine2D
        For lCount = 1 To myDLs.Count
            oDL = myDLs(lCount)
            oDL.DrawProps.LineColor = myTextProps.Color
            oDL.DrawProps.FillColor1 = myTextProps.Color
            oDL.DrawProps.Filled = True
            oDL.TextProps.Color = myTextProps.Color
            oDL.TextProps.VAlign = myTextProps.VAlign
            oDL.WriteToGraphicFile(inGRF)
        Next lCount
    End Function

    ''' <summary>
    ''' Writes flags, scale factor, type, origin translation and rotation, margins, then the three
    ''' line collections; draw and text properties and the tags are not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML

        If XMLTag = "" Then XMLTag = "GridSystem2D"

        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("AddDimMargin", AddDimMargin, inTabs + 1)
            .WriteValueLine("AddDimesions", AddDimesions.ToString, inTabs + 1)
            .WriteValueLine("ScaleFactor", cApp.DblToStr(myScaleFact), inTabs + 1)
            .WriteValueLine("SysType", SystemType.ToString, inTabs + 1)
            ' Origin.Scale is not written; ReadFromXML creates a fresh origin when the one it
            ' starts with has a zero Scale.X.
            myOrigin.Point.WriteToXML(inFile, inTabs + 1, "Translation")
            myOrigin.Rot.WriteToXML(inFile, inTabs + 1, "Rotation")
            myMargins.WriteAttributesToXML(inFile, inTabs + 1, "Margins")
            myGLs.WriteToXML(inFile, inTabs + 1)
            myDLs.WriteToXML(inFile, inTabs + 1)
            myLins.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

#Region "Construction, line generation and reading"
    ''' <summary>
    ''' A system of the given grid lines, margins, type and drawing scale, at the origin, with no
    ''' dimension or additional lines yet, drawn as the view item Grid Lines.
    ''' </summary>
    Public Sub New(ByVal inGLs As sGridLines2D, ByVal inMargins As sMargins2D, ByVal inType As GridSystemTypes, ByVal inScaleFact As Double)
        myGLs = inGLs
        myMargins = inMargins
        myType = inType
        myScaleFact = inScaleFact
        myOrigin = New sOriginPoint(0)
        myDLs = New sDimLines2D(0)
        myLins = New sLines2D(0)
        myDispTag = RCDetViewItems.GridLine.ToString
    End Sub

    ''' <summary>
    ''' From the system's own axes to plan: turned by Origin.Rot.Z (degrees, counter-clockwise),
    ''' then moved to Origin.Point.
    ''' </summary>
    Private Function ToGlobal(ByVal inLine As sLine2D) As sLine2D
        Dim oLine As sLine2D = inLine.Duplicate
        If myOrigin.Rot.Z <> 0 Then oLine.Rotate(-myOrigin.Rot.Z)
        oLine.Move(myOrigin.Point.X, myOrigin.Point.Y)
        Return oLine
    End Function

    Private Function ToGlobal(ByVal inX As Double, ByVal inY As Double) As sPoint2D
        Dim oPt As New sPoint2D(inX, inY)
        If myOrigin.Rot.Z <> 0 Then oPt.Rotate(-myOrigin.Rot.Z)
        oPt.Move(myOrigin.Point.X, myOrigin.Point.Y)
        Return oPt
    End Function

    ''' <summary>
    ''' Sets the line of grid line inIndex in the system's axes (CLLocal) and in plan (CLGlobal,
    ''' CLine, StartPt and EndPt).
    ''' </summary>
    Private Sub SetGridLineGeometry(ByVal inIndex As Integer, ByVal inLocal As sLine2D)
        ' CLine starts equal to CLGlobal; Move and Scale later change only CLine, so CLGlobal
        ' keeps the generated plan position used by the bounds and crossing queries.
        Dim oGL As sGridLine2D = myGLs.GridLines(inIndex)
        oGL.CLLocal = inLocal
        oGL.CLGlobal = ToGlobal(inLocal)
        oGL.CLine = oGL.CLGlobal.Duplicate
        oGL.StartPt = oGL.CLine.Pt1
        oGL.EndPt = oGL.CLine.Pt2
        myGLs.GridLines(inIndex) = oGL
    End Sub

    ''' <summary>
    ''' The sorted distinct Cord values of the grid lines of one direction, in slots 1..n.
    ''' </summary>
    Private Function GetCords(ByVal inDir As GridLineDirections) As Double()
        ' Slot 0 is left unused. Each Cord is compared with every value already kept, and one
        ' within the point-merge tolerance is dropped, so the first one seen wins. For example, 6,
        ' 0, 6.0000001 and 3 with tolerance 0.001 give 0, 3 and 6 in slots 1..3. With no lines of
        ' that direction, only slot 0 is returned.
        Dim oCords(0) As Double
        Dim lN As Integer = 0
        For lCount As Integer = 1 To myGLs.Count
            If myGLs(lCount).Direction = inDir Then
                Dim dCord As Double = myGLs(lCount).Cord
                Dim bFound As Boolean = False
                For k As Integer = 1 To lN
                    If Math.Abs(oCords(k) - dCord) <= cApp.Tol.PointMerge Then bFound = True
                Next k
                If Not bFound Then
                    lN += 1
                    ReDim Preserve oCords(lN)
                    oCords(lN) = dCord
                End If
            End If
        Next lCount
        ' Sorts slots 1..lN only, so slot 0 stays out of the order.
        Array.Sort(oCords, 1, lN)
        Return oCords
    End Function

    ''' <summary>
    ''' X lines run up at x = Cord and Y lines across at y = Cord, each reaching inBufDist past the
    ''' outermost lines of the other direction (the room for the bubbles). With AddDimesions the
    ''' spacings are dimensioned half way into that room, and AddDimMargin doubles the room.
    ''' </summary>
    Private Sub GenerateLinesForOrthoSystem(ByVal inBufDist As Double)
        Dim oXs() As Double = GetCords(GridLineDirections.X)
        Dim oYs() As Double = GetCords(GridLineDirections.Y)
        Dim dBuf As Double = inBufDist
        If AddDimMargin Then dBuf *= 2
        Dim dMinX, dMaxX, dMinY, dMaxY As Double
        ' With no X cords both extents stay 0, so Y lines run from -dBuf to +dBuf; the same holds
        ' for Y.
        If oXs.GetUpperBound(0) > 0 Then dMinX = oXs(1) : dMaxX = oXs(oXs.GetUpperBound(0))
        If oYs.GetUpperBound(0) > 0 Then dMinY = oYs(1) : dMaxY = oYs(oYs.GetUpperBound(0))

        ' Example with X cords 0, 6, 12, Y cords 0, 8 and dBuf 24: the X line at 6 runs from
        ' (6,-24) to (6,32), and the Y line at 8 from (-24,8) to (36,8), both before ToGlobal.
        For lCount As Integer = 1 To myGLs.Count
            Dim dCord As Double = myGLs(lCount).Cord
            Select Case myGLs(lCount).Direction
                Case GridLineDirections.X
                    SetGridLineGeometry(lCount, New sLine2D(dCord, dMinY - dBuf, dCord, dMaxY + dBuf))
                Case GridLineDirections.Y
                    SetGridLineGeometry(lCount, New sLine2D(dMinX - dBuf, dCord, dMaxX + dBuf, dCord))
            End Select
        Next lCount

        ' Cleared even when AddDimesions is off, so regeneration always drops earlier dimension
        ' lines.
        myDLs = New sDimLines2D(0)
        If AddDimesions Then
            Dim oP1, oP2 As sPoint2D
            ' n distinct cords give n-1 spacing dimensions, and fewer than two give none. X
            ' spacings sit below the bottom line at dMinY - dBuf/2, and Y spacings sit left of the
            ' first line at dMinX - dBuf/2. With the example above, the dimensions run from
            ' (0,-12) to (6,-12) and from (6,-12) to (12,-12).
            For k As Integer = 1 To oXs.GetUpperBound(0) - 1
                oP1 = ToGlobal(oXs(k), dMinY - dBuf / 2)
                oP2 = ToGlobal(oXs(k + 1), dMinY - dBuf / 2)
                myDLs.Add(GetDimensionLine(oP1.X, oP1.Y, oP2.X, oP2.Y))
            Next k
            For k As Integer = 1 To oYs.GetUpperBound(0) - 1
                oP1 = ToGlobal(dMinX - dBuf / 2, oYs(k))
                oP2 = ToGlobal(dMinX - dBuf / 2, oYs(k + 1))
                myDLs.Add(GetDimensionLine(oP1.X, oP1.Y, oP2.X, oP2.Y))
            Next k
        End If
    End Sub

    ''' <summary>
    ''' X lines are rays at Cord degrees (counter-clockwise from the system's X axis) from the
    ''' smallest to the largest radius; Y lines are arcs of radius Cord over the angles of the rays
    ''' (the whole turn but a degree when there are fewer than two rays), drawn through the line's
    ''' curve segment.
    ''' </summary>
    Private Sub GenerateLinesForCylidrical()
        ' X cords are angles in degrees and Y cords are radii, both sorted and merged by GetCords.
        Dim oAngs() As Double = GetCords(GridLineDirections.X)
        Dim oRads() As Double = GetCords(GridLineDirections.Y)
        Dim dR1, dR2 As Double
        ' With no radii, dR1 and dR2 stay 0, so every ray has zero length.
        If oRads.GetUpperBound(0) > 0 Then dR1 = oRads(1) : dR2 = oRads(oRads.GetUpperBound(0))
        Dim dA1 As Double = 0
        Dim dA2 As Double = 359
        If oAngs.GetUpperBound(0) > 1 Then dA1 = oAngs(1) : dA2 = oAngs(oAngs.GetUpperBound(0))

        For lCount As Integer = 1 To myGLs.Count
            Dim dCord As Double = myGLs(lCount).Cord
            Select Case myGLs(lCount).Direction
                Case GridLineDirections.X
                    Dim dA As Double = cApp.DegToRadDouble(dCord)
                    ' For example, angle 90 with radii 5 to 20 gives a ray from about (0,5) to
                    ' (0,20) in local axes.
                    SetGridLineGeometry(lCount, New sLine2D(dR1 * Math.Cos(dA), dR1 * Math.Sin(dA), dR2 * Math.Cos(dA), dR2 * Math.Sin(dA)))
                Case GridLineDirections.Y
                    Dim oPts(3) As sPoint2D
                    ' Start, middle and end angles fill slots 1..3, and the arc line runs from
                    ' slot 1 to slot 3. For example, angles 0 to 90 at radius 10 give (10,0),
                    ' (7.07,7.07) and (0,10).
                    For k As Integer = 0 To 2
                        Dim dA As Double = cApp.DegToRadDouble(dA1 + (dA2 - dA1) * k / 2)
                        oPts(k + 1) = New sPoint2D(dCord * Math.Cos(dA), dCord * Math.Sin(dA))
                    Next k
                    Dim oArc As New sLine2D(oPts(1), oPts(3))
                    oArc.CurveSegment = New sCurveSegment(New sPoint2D() {oPts(0), oPts(1), oPts(2), oPts(3)}, CurveTypes.Circular)
                    oArc.HasCurve = True
                    SetGridLineGeometry(lCount, oArc)
            End Select
        Next lCount
    End Sub

    ''' <summary>
    ''' Reads back what WriteToXML writes, up to inEndTag.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim sList() As String
        ' Replaces an origin whose Scale.X is 0 with a new one before Translation and Rotation are
        ' read into it.
        If myOrigin.Scale.X = 0 Then myOrigin = New sOriginPoint(0)
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            ' Option Compare Text makes these tag matches ignore case. Unknown tags are skipped,
            ' and the loop ends at inEndTag or at the end of the file.
            Select Case inFile.TagText
                Case "AddDimMargin" : AddDimMargin = inFile.ValBool
                Case "AddDimesions" : AddDimesions = inFile.ValBool
                Case "ScaleFactor" : myScaleFact = inFile.ValDouble
                ' Enum.Parse throws if the stored name is not a GridSystemTypes member.
                Case "SysType" : myType = CType([Enum].Parse(GetType(GridSystemTypes), inFile.ValString), GridSystemTypes)
                Case "Translation" : myOrigin.Point.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Rotation" : myOrigin.Rot.FromAttrPairList(inFile.AttributesPairString(","))
                Case "Margins"
                    sList = inFile.AttributesPairString(",")
                    ' Any missing margin attribute reads as 0, and a missing Abs reads as False.
                    myMargins = New sMargins2D(cXMLFile.FindDblAttrFromPairList(sList, "L", 0), cXMLFile.FindDblAttrFromPairList(sList, "T", 0), _
                                               cXMLFile.FindDblAttrFromPairList(sList, "R", 0), cXMLFile.FindDblAttrFromPairList(sList, "B", 0), _
                                               cXMLFile.FindBoolAttrFromPairList(sList, "Abs", False))
                Case "GridLines2D" : myGLs.ReadFromXML(inFile, "/GridLines2D")
                Case "DimLines2D" : myDLs.ReadFromXML(inFile, "/DimLines2D")
                Case "Lines2D" : myLins.ReadFromXML(inFile, "/Lines2D")
                Case inEndTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function
#End Region

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip1(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip2(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        EntityType = GraphicEntityTypes.SpecialFittings
    End Function

    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub

    Public Property Tag() As String Implements iGraphicEntity2D.Tag
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property Edited() As Boolean Implements iGraphicEntity2D.Edited
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.CopyCurrentToPrevious

    End Sub

    Public Property ArrowEnd() As sArrowHead Implements iGraphicEntity2D.ArrowEnd
        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property

    Public Property ArrowStart() As sArrowHead Implements iGraphicEntity2D.ArrowStart
        Get

        End Get
        Set(ByVal Value As sArrowHead)

        End Set
    End Property

End Structure

' Holds one section-cut annotation and a growable list of 2D annotations, both built on the shared
' graphic-entity interfaces. The section cut keeps its cut line in drawing coordinates. Draw2D
' maps that line to device coordinates and turns the Graphics transform so the line runs along
' local +X from its first point. It then draws the line and a start and end mark, picking each
' mark type from the application's section-symbol preferences by the member tag. The list keeps
' its items in slots 1 to Count and passes drawing, moving, rotating, scaling and bounds to each
' one; it reads and writes XML by tag name, building each entity type as it meets its tag. Option
' Compare Text makes every string comparison here case-insensitive, including the Select Case on
' XML tag names.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Convert

''' <summary>
''' A Structure, so assigning it copies every field. Once it is stored in a list as iGraphicEntity2D
''' it is boxed, and calls made through the interface change that boxed copy.
''' </summary>
Public Structure sSectionCut2D
    Implements iGraphicEntity2D


    '*****************************************************
    '*****************************************************
    Public IDName As String
    Public BaseViewID As String
    Public Caption As String
    Public CLine As sLine2D         'drawing coords
    Public StartSymb As SectionMarkTypes
    Public EndSymb As SectionMarkTypes
    Public DrawProps As sDrawProperties
    Public TextProps As sTextProperties
    Public ModelType As DetModelTypes
    Public ViewDepth As Double   'in model coords,depth of view seen by this section cut
    Public Flipped As Boolean   'used to flip the members during display

    Public ScaleX As Double 'for scaling a view about its axis (when creating standard sections)
    Public ScaleY As Double 'for scaling a view about its axis (when creating standard sections)

    'these tags are used for accessing members back in zenlelix
    Public MembTag As String   'Used for accessing member for which this view section applies
    ''' <summary>
    ''' When not empty, drawn as a second, smaller line of text inside the circle of a CircTriLine
    ''' mark.
    ''' </summary>
    Public RefTag As String   'used to display a different configuration than Membtag
    Public DispTag As String 'Pointer to the drawn view in the main application that corresponds to this section
    ''' <summary>
    ''' Dead cuts are skipped by the list when it draws or writes XML.
    ''' </summary>
    Public Alive As Boolean
    Public XMLTag As String
    Public Tag As String
    '*****************************************************
    '*****************************************************

    Public Sub New(ByVal inCap As String, ByVal inModelType As DetModelTypes, ByVal inBaseViewID As String, ByVal inLine As sLine2D)
        ' Constructor that ties the cut to a model type and base view. It also sets MembTag, which
        ' chooses the symbol preferences at draw time.
        Caption = inCap
        CLine = inLine
        ModelType = inModelType
        ' A scale of 1 is the neutral default; WriteToXML leaves it out and ReadFromXML restores
        ' it.
        ScaleX = 1.0#
        ScaleY = 1.0#
        Alive = True
        StartSymb = SectionMarkTypes.Simple
        EndSymb = SectionMarkTypes.Simple
        BaseViewID = inBaseViewID
        ' Str puts a leading space before a non-negative number, so model type 3 gives " 3". CInt
        ' in DrawSectionLine still reads this back as 3.
        MembTag = Str(inModelType)
        ModelType = inModelType
    End Sub


    ''' <summary>
    ''' Constructor with explicit end symbols. MembTag stays empty, so DrawSectionLine uses
    ''' preference index 0.
    ''' </summary>
    Public Sub New(ByVal inStartSymb As SectionMarkTypes, ByVal inEndSymb As SectionMarkTypes, ByVal inCap As String, ByVal inLine As sLine2D)
        Caption = inCap
        CLine = inLine
        StartSymb = inStartSymb
        EndSymb = inEndSymb
        ScaleX = 1.0#
        ScaleY = 1.0#
        Alive = True
    End Sub

    ''' <summary>
    ''' Does all its work through DrawSectionLine, which draws nothing unless DrawProps.Visible is
    ''' set.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntity2D.Draw2D
        DrawSectionLine(inPaper, inViewer)
    End Function

    ''' <summary>
    ''' Works in a local frame whose origin is the device start point of the cut line and whose +X
    ''' axis runs along the line. Marks are therefore laid out with plain offsets: 0 is the start
    ''' and lineLength is the end, and negative Y is one side of the line.
    ''' </summary>
    Private Function DrawSectionLine(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean

        With CLine
            ' The angle is measured on the drawing-coordinate line and then negated for GDI+.
            ' Device Y runs downward, so Matrix.Rotate turns positive angles clockwise on screen.
            Dim dAng As Double = .AngleDeg()
            dAng = -dAng
            If DrawProps.Visible Then


                ' Only the device-space copy gives the on-screen length that places the end mark.
                Dim CL As sLine2D = inViewer.DeviceLineFromLine2D(CLine)
                ' d sets the mark width and sz sets its height, and both come from the same arrow
                ' size. With an arrow size of 10, the ticks are 5 apart and 20 long, and the
                ' caption sits at y = -25.
                Dim d As Double = cApp.GetBasicArrowSize
                Dim sz As Double
                Dim mat As Drawing2D.Matrix

                sz = cApp.GetBasicArrowSize()

                Dim lineLength As Double = CL.Length
                ' Font, brush and pen are created here and disposed at the end of the Visible
                ' block.
                Dim txtFont As Font = TextProps.GetFont()
                Dim Br As Brush = TextProps.GetBrush()
                Dim TextSize As SizeF
                Dim linePen As System.Drawing.Pen = DrawProps.GetPen
                Dim txt As String = Me.Caption
                If TextProps.AllCaps Then
                    txt = txt.ToUpper
                End If

                ' Matrix operations prepend by default, so points are turned about the local
                ' origin first and then shifted to Pt1.
                mat = New Drawing2D.Matrix()
                mat.Translate(CL.Pt1.X, CL.Pt1.Y)
                mat.Rotate(dAng)
                inPaper.Transform = mat

                'draw start mark
                Dim index As Integer
                ' An empty tag falls back to the first preference slot.
                If Me.MembTag = "" Then
                    index = 0
                Else
                    index = CInt(Me.MembTag)
                End If

                Dim l As sLine2D
                l = New sLine2D(0, 0, lineLength, 0)
                inPaper.DrawLine(linePen, l.Pt1F, l.Pt2F)

                ' The start mark type is read from the preference list at index, so the StartSymb
                ' field does not decide what is drawn here.
                Select Case cAppDet.PrefMain.Drg.Symbols.SectSymbStart(index)
                    Case SectionMarkTypes.None
                        ' Draws an upright tick at the start plus a slanted line from (d/2, 0) up
                        ' to the tick's top. Setting the pen width to 1 changes the shared pen, so
                        ' the end mark also uses width 1.
                        Dim nl As Integer = 2
                        Dim ls As sLines2D = New sLines2D(nl)
                        Dim dx As Double = d / 2
                        Dim dy As Double = -sz * 2
                        linePen.Width = 1
                        ls(1) = New sLine2D(0, 0, 0, dy)
                        ls(2) = New sLine2D(dx, 0, 0, dy)
                        For i As Integer = 1 To nl
                            inPaper.DrawLine(linePen, ls(i).Pt1F, ls(i).Pt2F)
                        Next i
                    ' Draws two parallel ticks d/2 apart. The caption's top-left corner goes at
                    ' (d/2, -2.5·sz), so its left edge lines up with the inner tick.
                    Case SectionMarkTypes.Simple
                        Dim nl As Integer = 2
                        Dim ls As sLines2D = New sLines2D(nl)
                        Dim dx As Double = d / 2
                        Dim dy As Double = -sz * 2
                        ls(1) = New sLine2D(0, 0, 0, dy)
                        ls(2) = New sLine2D(dx, 0, dx, dy)
                        For i As Integer = 1 To nl
                            inPaper.DrawLine(linePen, ls(i).Pt1F, ls(i).Pt2F)
                        Next i
                        dy = -sz * 2.5
                        Dim pt As PointF = New PointF(dx, dy)
                        inPaper.DrawString(txt, txtFont, Br, pt)
                    ' Both triangle styles share one routine. l1 only passes the anchor point (the
                    ' origin) and a stem length of 2·sz.
                    Case SectionMarkTypes.TriLine, SectionMarkTypes.CircTriLine
                        Dim dy As Double = -sz * 2
                        Dim l1 As sLine2D = New sLine2D(0, 0, 0, dy)
                        linePen.Width = 1
                        Me.DrawCicleTriangleTextMark(inPaper, inViewer, l1, linePen, Br, txtFont, d, cAppDet.PrefMain.Drg.Symbols.SectSymbStart(index))
                End Select
                'draw end mark
                Select Case cAppDet.PrefMain.Drg.Symbols.SectSymbEnd(index)
                    ' Mirror of the start mark: an upright tick at lineLength and a slanted line
                    ' from the inner point up to its top.
                    Case SectionMarkTypes.None
                        Dim nl As Integer = 2
                        Dim ls As sLines2D = New sLines2D(nl)
                        Dim dx As Double = d / 2
                        Dim dy As Double = -sz * 2
                        linePen.Width = 1
                        ls(1) = New sLine2D(lineLength - dx, 0, lineLength, dy)
                        ls(2) = New sLine2D(lineLength, 0, lineLength, dy)
                        For i As Integer = 1 To nl
                            inPaper.DrawLine(linePen, ls(i).Pt1F, ls(i).Pt2F)
                        Next i
                    ' Mirror of the Simple start mark, with the caption right-aligned to the inner
                    ' tick. With lineLength 200, dx 5 and a text width of 30, the text starts at x
                    ' = 165.
                    Case SectionMarkTypes.Simple
                        Dim nl As Integer = 2
                        Dim ls As sLines2D = New sLines2D(nl)
                        Dim dx As Double = d / 2
                        Dim dy As Double = -sz * 2
                        ls(1) = New sLine2D(lineLength - dx, 0, lineLength - dx, dy)
                        ls(2) = New sLine2D(lineLength, 0, lineLength, dy)
                        For i As Integer = 1 To nl
                            inPaper.DrawLine(linePen, ls(i).Pt1F, ls(i).Pt2F)
                        Next i
                        dy = -sz * 2.5
                        Dim pt As PointF = New PointF(dx, dy)
                        TextSize = inPaper.MeasureString(txt, txtFont)
                        pt = New PointF(lineLength - dx - TextSize.Width, dy)
                        inPaper.DrawString(txt, txtFont, Br, pt)
                    Case SectionMarkTypes.TriLine, SectionMarkTypes.CircTriLine
                        Dim dy As Double = -sz * 2
                        ' The end mark is anchored at the far end of the line in the local frame.
                        Dim l1 As sLine2D = New sLine2D(lineLength, 0, lineLength, dy)
                        linePen.Width = 1
                        Me.DrawCicleTriangleTextMark(inPaper, inViewer, l1, linePen, Br, txtFont, d, cAppDet.PrefMain.Drg.Symbols.SectSymbEnd(index))
                End Select

                ' The transform is reset so later drawing on the same Graphics is back in device
                ' coordinates. The matrix is disposed only after the Graphics no longer uses it.
                txtFont.Dispose()
                linePen.Dispose()
                Br.Dispose()
                inPaper.ResetTransform()
                mat.Dispose()
            End If
        End With

    End Function


    ''' <summary>
    ''' Draws a triangle-headed mark from the anchor inLine.Pt1 in the rotated frame. The pieces are
    ''' a stem, a right-angled triangle, the caption and, for CircTriLine, a circle with RefTag. All
    ''' sizes come from the measured size of "Z" in the caption font and a quarter of inMarkW.
    ''' inLine supplies only the anchor point and a minimum stem length.
    ''' </summary>
    Public Function DrawCicleTriangleTextMark(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, ByRef inLine As sLine2D, ByVal inPen As Pen, ByVal inBr As Brush, _
                            ByVal inFont As Font, ByRef inMarkW As Double, ByVal inType As SectionMarkTypes) As Boolean


        ' The size of one character is used as the unit for the circle radius and triangle size.
        Dim TextSize As SizeF = inPaper.MeasureString("Z", inFont)
        Dim dx As Double = 0.5 * TextSize.Width
        Dim dy As Double = TextSize.Height * 1.1
        Dim d As Double = inMarkW / 4
        Dim ln As Double = inLine.Length()
        Dim nl As Integer = 6
        Dim ls As sLines2D = New sLines2D(nl)
        Dim rad As Double
        Dim dx2 As Double

        Select Case inType
            ' Sets no geometry, so rad and dx2 stay 0. DrawSectionLine only passes the two
            ' triangle types.
            Case SectionMarkTypes.Simple


            Case SectionMarkTypes.CircTriLine
                ' The circle radius is the diagonal of half a character width by 1.1 character
                ' heights. The triangle half-width dx2 is √2·(rad + d), and the stem stops rad
                ' short of ln, at the circle edge. With dx 4, dy 11 and d 2.5: rad ≈ 11.7, dx2 ≈
                ' 20.1, ln ≥ 20.1, and the stem runs to y = -(ln - 11.7).
                rad = Math.Sqrt(dx ^ 2 + dy ^ 2)
                dx2 = Math.Sqrt(2 * (rad + d) ^ 2)
                If ln < dx2 Then ln = dx2
                ls(1) = New sLine2D(0, 0, 0, -(ln - rad))
            Case SectionMarkTypes.TriLine
                ' Without a circle the character box is narrowed to 80% and the triangle
                ' half-width is √2·rad. The stem is at least half that long and runs the full
                ' length ln.
                dx *= 0.8
                rad = Math.Sqrt(dx ^ 2 + dy ^ 2)
                dx2 = Math.Sqrt(2 * rad ^ 2)
                If ln < 0.5 * dx2 Then ln = 0.5 * dx2
                ls(1) = New sLine2D(0, 0, 0, -ln)

        End Select

        ' dx goes back to half a character width, because the 0.8 factor applied only to the
        ' TriLine sizing.
        dx = 0.5 * TextSize.Width
        ' The triangle's base spans ±dx2 at height -ln, and its two sides meet at the apex -(ln +
        ' dx2), which gives a right angle at the top.
        ls(2) = New sLine2D(-dx2, -ln, dx2, -ln)
        ls(3) = New sLine2D(-dx2, -ln, 0, -(ln + dx2))
        ls(4) = New sLine2D(0, -(ln + dx2), dx2, -ln)
        ' Only its start point (0, -ln) is used, as the circle centre.
        ls(5) = New sLine2D(0, -ln, -dx, -(ln + dy))
        dx = 0.5 * TextSize.Width * 0.75
        ' Only its first point is used, as the caption anchor: x = -0.375 of a character width, y
        ' = +ln.
        ls(6) = New sLine2D(-dx, ln, 0, 0)

        ' Moves every piece from the local origin onto the anchor, so the same shape serves the
        ' start mark (x = 0) and the end mark (x = lineLength).
        ls.Move(inLine.Pt1.X, inLine.Pt1.Y)
        ' Draws only ls(1) to ls(4), the stem and the triangle; ls(5) and ls(6) are used only as
        ' reference points.
        For i As Integer = 1 To nl - 2
            inPaper.DrawLine(inPen, ls(i).Pt1F, ls(i).Pt2F)
        Next

        If inType = SectionMarkTypes.CircTriLine Then
            ' DrawEllipse takes a bounding box, so the top-left corner is the centre minus rad on
            ' both axes.
            Dim x As Single = ls(nl - 1).Pt1.X - rad
            Dim y As Single = ls(nl - 1).Pt1.Y - rad
            inPaper.DrawEllipse(inPen, x, y, CSng(rad * 2), CSng(rad * 2))
        End If

        Dim x1 As Single = ls(nl).Pt1.X
        ' The Y of ls(6) is negated back to -ln plus the anchor offset. Subtracting one text
        ' height places the caption just above the circle centre, for example from y = -ln - h up
        ' to -ln for a start mark.
        Dim y1 As Single = -ls(nl).Pt1.Y - TextSize.Height

        Dim pt As PointF = New PointF(x1, y1)
        Dim txt As String = Me.Caption
        If TextProps.AllCaps Then txt = txt.ToUpper
        inPaper.DrawString(txt, inFont, inBr, pt)

        'Draw callout  ref tag over circle
        If inType = SectionMarkTypes.CircTriLine Then
            ' RefTag goes just below the circle centre, beneath the caption.
            If RefTag <> "" Then
                Dim tcall As sTextProperties = TextProps
                ' The text shrinks as RefTag gets longer: up to 5 characters gives size 8,
                ' otherwise 40 / length, never below 6. Six characters give 6.67, and eight
                ' characters give 5, which is raised to 6.
                If RefTag.Length <= 5 Then
                    tcall.Size = 8
                Else
                    tcall.Size = 40.0# / RefTag.Length
                End If
                If tcall.Size < 6 Then tcall.Size = 6
                tcall.Bold = False
                Dim font1 As Font = tcall.GetFont()
                Dim br1 As Brush = tcall.GetBrush()

                TextSize = inPaper.MeasureString(RefTag, font1)
                ' Moves left by 0.9 of half the RefTag width from the caption anchor, so the
                ' reference sits roughly centred under it.
                x1 = x1 - CSng(0.9 * (TextSize.Width / 2.0F))
                y1 = -ls(nl).Pt1.Y
                pt = New PointF(x1, y1)
                inPaper.DrawString(RefTag, font1, br1, pt)
                font1.Dispose()
                br1.Dispose()
            End If
        End If
    End Function

#Region "Interface Implementation for iGraphicEntity2D"


    Public Property DrawProperties() As sDrawProperties Implements iGraphicEntity2D.DrawProperties
        Get
            Return DrawProps
        End Get
        Set(ByVal Value As sDrawProperties)
            DrawProps = Value
        End Set
    End Property

    Public Function GetBounds() As sBounds2D Implements iGraphicEntity2D.GetBounds

    End Function

    ''' <summary>
    ''' Only the cut line moves. Marks and text are worked out from CLine at draw time, so they
    ''' follow it.
    ''' </summary>
    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Move
        CLine.Move(inDx, inDy)
    End Sub


    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntity2D.Rotate
        CLine.Rotate(inAngle)
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntity2D.Rotate
        CLine.Rotate(inCX, inCY)
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntity2D.Scale
        CLine.Scale(inDx, inDy)
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntity2D.ScaleToFitInRectangle

    End Sub

    Public Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean Implements iGraphicEntity2D.SelectAtPoint

    End Function

    Public Function SelectInRectangle(ByVal inRect As sRectangle2D) As Boolean Implements iGraphicEntity2D.SelectInRectangle

    End Function


    ''' <summary>
    ''' Only the cut line's endpoints extend the bounds; marks and caption text are not included.
    ''' </summary>
    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntity2D.UpdateBounds
        CLine.UpdateBounds(inBound)
    End Sub

    ''' <summary>
    ''' Writes optional fields only when they differ from the defaults that ReadFromXML sets up
    ''' front. Symbols and the cut line are always written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntity2D.WriteToXML
        If XMLTag = "" Then XMLTag = "SectionCut2D"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)

            If Caption <> "" Then .WriteValueLine("Caption", Caption, inTabs + 1)
            If IDName <> "" Then .WriteValueLine("IDName", IDName, inTabs + 1)
            If BaseViewID <> "" Then .WriteValueLine("BaseViewID", BaseViewID, inTabs + 1)
            If DispTag <> "" Then .WriteValueLine("DispTag", DispTag, inTabs + 1)
            If MembTag <> "" Then .WriteValueLine("MembTag", MembTag, inTabs + 1)
            If RefTag <> "" Then .WriteValueLine("RefTag", RefTag, inTabs + 1)
            If Tag <> "" Then .WriteValueLine("Tag", Tag, inTabs + 1)
            If ScaleX <> 1.0# Then .WriteValueLine("ScaleX", cApp.DblToStr(ScaleX), inTabs + 1)
            If ScaleY <> 1.0# Then .WriteValueLine("ScaleY", cApp.DblToStr(ScaleY), inTabs + 1)
            ' ReadFromXML trims this value before passing it to CBool.
            If Flipped Then .WriteValueLine("Flipped", Str(Flipped), inTabs + 1)
            If ViewDepth <> 0.0# Then .WriteValueLine("ViewDepth", cApp.DblToStr(ViewDepth), inTabs + 1)

            .WriteValueLine("StartSymb", StartSymb.ToString, inTabs + 1)
            .WriteValueLine("EndSymb", EndSymb.ToString, inTabs + 1)
            ' Both endpoints go on one attribute line as X1, Y1, X2, Y2, which ReadFromXML splits
            ' with AttributesPairString.
            .WriteAttributeLine("CLine", inTabs + 1, "X1", cApp.DblToStr(CLine.Pt1.X), "Y1", cApp.DblToStr(cApp.DblToStr(CLine.Pt1.Y)), "X2", cApp.DblToStr(CLine.Pt2.X), "Y2", cApp.DblToStr(cApp.DblToStr(CLine.Pt2.Y)))
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

    ''' <summary>
    ''' Reads back what WriteToXML writes, after the opening tag has been read. Fields WriteToXML
    ''' leaves out get their defaults (scale 1, not flipped, depth 0), and the cut is alive.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntity2D.ReadFromXML
        Dim tA() As String
        If XMLTag = "" Then XMLTag = "SectionCut2D"
        ScaleX = 1.0#
        ScaleY = 1.0#
        Flipped = False
        ViewDepth = 0.0#
        Alive = True
        ' Reads line by line; tags not named below are skipped. The loop also ends at end of file
        ' if no closing tag appears.
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption" : Caption = inFile.ValString
                Case "IDName" : IDName = inFile.ValString
                Case "BaseViewID" : BaseViewID = inFile.ValString
                Case "DispTag" : DispTag = inFile.ValString
                Case "MembTag" : MembTag = inFile.ValString
                Case "RefTag" : RefTag = inFile.ValString
                Case "Tag" : Tag = inFile.ValString
                Case "ScaleX" : ScaleX = inFile.ValDouble
                Case "ScaleY" : ScaleY = inFile.ValDouble
                Case "Flipped" : Flipped = CBool(inFile.ValString.Trim)
                Case "ViewDepth" : ViewDepth = inFile.ValDouble
                ' Enum.Parse throws if the stored name is not a SectionMarkTypes member.
                Case "StartSymb" : StartSymb = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "EndSymb" : EndSymb = CType([Enum].Parse(GetType(SectionMarkTypes), inFile.ValString), SectionMarkTypes)
                Case "CLine"
                    tA = inFile.AttributesPairString(",")
                    ' A missing coordinate attribute falls back to 0.
                    CLine.Pt1.X = cXMLFile.FindDblAttrFromPairList(tA, "X1", 0)
                    CLine.Pt1.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y1", 0)
                    CLine.Pt2.X = cXMLFile.FindDblAttrFromPairList(tA, "X2", 0)
                    CLine.Pt2.Y = cXMLFile.FindDblAttrFromPairList(tA, "Y2", 0)
                    CLine.Alive = True
                ' Stops at whichever closing tag comes first, the caller's or this cut's own.
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    Public Property TextProperties() As sTextProperties Implements iGraphicEntity2D.TextProperties
        Get
            Return TextProps
        End Get
        Set(ByVal Value As sTextProperties)
            TextProps = Value
        End Set
    End Property


    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
    End Function


    ''' <summary>
    ''' display tags are pointers to objects that are displayed elsewhere on the drawing
    ''' </summary>
    ''' <remarks>this is used mostlt for text boxes display of member block rotation</remarks>
    Public Property DisplayTag() As String Implements iGraphicEntity2D.DisplayTag
        Get
            Return DispTag
        End Get
        Set(ByVal Value As String)
            DispTag = Value
        End Set
    End Property

#End Region

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntity2D.ReadFromGraphicFile

    End Function

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntity2D.WriteToGraphicFile


    End Function

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntity2D.Clip

    End Sub

    Public Function EntityType() As String Implements iGraphicEntity2D.EntityType
        ' Returns the section-cut entity type, which callers can use to tell entity kinds apart.
        EntityType = ModelEntityTypes.tSectionCut2D
    End Function



    Public Property IsAlive() As Boolean Implements iGraphicEntity2D.IsAlive
        Get
            Return Alive
        End Get
        Set(ByVal Value As Boolean)
            Alive = Value
        End Set
    End Property

    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes) Implements iGraphicEntity2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D) Implements iGraphicEntity2D.FlipAboutLine

    End Sub


    ''' <summary>
    ''' Kept private; it exposes the public Tag field through the interface member of the same name.
    ''' </summary>
    Private Property Tag2() As String Implements iGraphicEntity2D.Tag
        Get
            Return Tag
        End Get
        Set(ByVal Value As String)
            Tag = Value
        End Set
    End Property

    Private Property Edited2() As Boolean Implements iGraphicEntity2D.Edited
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

''' <summary>
''' An ordered annotation list that uses slots 1 to Count; slot 0 is never counted or visited. Each
''' slot from 1 to Count must hold an item before any loop below runs, because every loop calls
''' members on Items(i).
''' </summary>
Public Structure sAnnotations2D
    Implements iGraphicEntities2D
    '********************************************
    '********************************************
    Public Items() As iGraphicEntity2D
    Public XMLTag As String
    '********************************************
    '********************************************

    Public Sub New(ByVal inCount As Integer)
        ReDim Items(inCount)
    End Sub

    ''' <summary>
    ''' The upper bound of the array, not its length, so slot 0 is excluded. After one Add to a
    ''' cleared list, Items runs from 0 to 1 and Count is 1.
    ''' </summary>
    Public Function Count() As Integer Implements iGraphicEntities2D.Count
        If Not Items Is Nothing Then
            Return Items.GetUpperBound(0)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Leaves only slot 0, so Count becomes 0.
    ''' </summary>
    Public Sub Clear()
        ReDim Items(0)
    End Sub


    ''' <summary>
    ''' Appends the other collection's items 1 to Count after the current last slot. With 3 items
    ''' and 2 added, Items is resized to 0 through 5 and the new items land in slots 4 and 5.
    ''' </summary>
    Public Sub Add(ByVal inAns As iGraphicEntities2D)
        Dim nn As Integer = inAns.Count
        Dim nn2 As Integer = Count()
        ReDim Preserve Items(nn2 + nn)
        For i As Integer = 1 To nn
            Items(nn2 + i) = inAns.Item(i)
        Next
    End Sub

    ''' <summary>
    ''' Grows the array by exactly one slot on each call.
    ''' </summary>
    Public Sub Add(ByVal inAns As iGraphicEntity2D)
        Dim i1 As Integer = Count()
        ReDim Preserve Items(i1 + 1)
        Items(i1 + 1) = inAns
    End Sub

    ''' <summary>
    ''' Builds a text box at the given point and angle. The display tag links it to a drawn view.
    ''' </summary>
    Public Sub AddNewPointText(ByVal inTxt As String, ByVal inRefPt As sPoint2D, ByVal inAng As Double, ByVal inDispTag As String)
        Dim t As sTextBox = New sTextBox(inTxt)
        t.RefPoint = inRefPt
        t.Angle = inAng
        t.DispTag = inDispTag

        Add(t)
    End Sub

    ''' <summary>
    ''' Dead items stay in the list but are not drawn.
    ''' </summary>
    Public Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean Implements iGraphicEntities2D.Draw2D
        For i As Integer = 1 To Count()
            If Items(i).IsAlive Then Items(i).Draw2D(inPaper, inViewer)
        Next

    End Function

    ''' <summary>
    ''' An index above Count returns Nothing. Index 0 returns whatever is in slot 0.
    ''' </summary>
    Public Function Item(ByVal Index As Integer) As iGraphicEntity2D Implements iGraphicEntities2D.Item
        If Index <= Count() Then Return Items(Index)
    End Function

    Public Sub Move(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Move
        For i As Integer = 1 To Count()
            Items(i).Move(inDx, inDy)
        Next
    End Sub

    ''' <summary>
    ''' i counts the items read so far. Each new item gets its own slot, the array is resized to
    ''' i+10, and it is cut back to i when the closing tag arrives.
    ''' </summary>
    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean Implements iGraphicEntities2D.ReadFromXML
        Dim i As Integer
        Dim nn As Integer

        ' i is 0 here, so this starts from the same empty state as Clear.
        ReDim Items(i)


        Do Until inFile.EOF() = True
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "Caption"

                ' Pre-sizes the array from the stored count. The per-item resizing below then
                ' replaces that size.
                Case "Count"
                    nn = inFile.ValInteger()
                    ReDim Items(nn)

                Case "Callout"
                    i = i + 1
                    ' The lower bound is always 0, so after the increment this test holds for
                    ' every item.
                    If i > Items.GetLowerBound(0) Then ReDim Preserve Items(i + 10)
                    ' The new structure is boxed into the interface slot, so the ReadFromXML call
                    ' fills the copy the list keeps. The child reads up to its own closing tag
                    ' before control returns here.
                    Items(i) = New sCallOut2D
                    Items(i).ReadFromXML(inFile, "/Callout")

                Case "TextBox"
                    i = i + 1
                    If i > Items.GetLowerBound(0) Then ReDim Preserve Items(i + 10)
                    Items(i) = New sTextBox("A")
                    Items(i).ReadFromXML(inFile, "/TextBox")

                Case "Symbol2D"
                    i = i + 1
                    If i > Items.GetLowerBound(0) Then ReDim Preserve Items(i + 10)
                    Items(i) = New sSymbol2D
                    Items(i).ReadFromXML(inFile, "/Symbol2D")

                Case "SectionCut2D"
                    i = i + 1
                    If i > Items.GetLowerBound(0) Then ReDim Preserve Items(i + 10)
                    Items(i) = New sSectionCut2D
                    Items(i).ReadFromXML(inFile, "/SectionCut2D")

                ' Trimming to i makes Count equal the number of items read.
                Case "/Annotations2D", inEndTag
                    ReDim Preserve Items(i)
                    Exit Do

            End Select
        Loop
    End Function

    Public Sub Rotate(ByVal inAngle As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            Items(i).Rotate(inAngle)
        Next
    End Sub

    Public Sub Rotate(ByVal inCX As Double, ByVal inCY As Double) Implements iGraphicEntities2D.Rotate
        For i As Integer = 1 To Count()
            Items(i).Rotate(inCX, inCY)
        Next
    End Sub

    Public Sub Scale(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.Scale
        For i As Integer = 1 To Count()
            Items(i).Scale(inDx, inDy)
        Next
    End Sub

    Public Sub ScaleToFitInRectangle(ByVal inRect As sRectangle2D, ByVal inKeepAspect As Boolean) Implements iGraphicEntities2D.ScaleToFitInRectangle

    End Sub

    ''' <summary>
    ''' Assigns through the interface on the boxed item, so the change stays in the list.
    ''' </summary>
    Public Sub SetItemDrawProperties(ByVal Index As Integer, ByVal inProps As sDrawProperties) Implements iGraphicEntities2D.SetItemDrawProperties
        Items(Index).DrawProperties = inProps
    End Sub

    Public Function RemoveDuplicates() As FunctionResponse Implements iGraphicEntities2D.RemoveDuplicates
        'not interested in removing duplicates as yet

        Return FunctionResponse.OK
    End Function

    Public Sub UpdateBounds(ByRef inBound As sBounds2D) Implements iGraphicEntities2D.UpdateBounds
        For i As Integer = 1 To Count()
            Items(i).UpdateBounds(inBound)
        Next
    End Sub


    ''' <summary>
    ''' The Count written includes dead items, but only live items are written. ReadFromXML sizes
    ''' the list from the items it actually reads.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean Implements iGraphicEntities2D.WriteToXML
        If XMLTag = "" Then XMLTag = "Annotations2D"
        Dim i As Integer
        Dim nn As Integer

        nn = Count()

        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("Count", nn, inTabs + 1)

            For i = 1 To nn
                If Items(i).IsAlive Then Items(i).WriteToXML(inFile, inTabs + 1)
            Next
            .WriteNodeEnd(XMLTag, inTabs)
        End With


    End Function

    Public Function ReadFromGraphicFile(ByVal inGRF As cGraphicFileReader) As FunctionResponse Implements iGraphicEntities2D.ReadFromGraphicFile
    End Function

    Public Function WriteToGraphicFile(ByVal inGRF As cGraphicFileWriter) As FunctionResponse Implements iGraphicEntities2D.WriteToGraphicFile

        For i As Integer = 1 To Count()
            If Items(i).IsAlive Then Items(i).WriteToGraphicFile(inGRF)
        Next

    End Function

    Public Sub SetItemTextProperties(ByVal Index As Integer, ByVal inProps As sTextProperties) Implements iGraphicEntities2D.SetItemTextProperties
        Items(Index).TextProperties = inProps
    End Sub

    ''' <summary>
    ''' Gives every item the same display tag, tying the whole set to one drawn view.
    ''' </summary>
    Public Sub AssignDispTag(ByVal inTag As String) Implements iGraphicEntities2D.AssignDispTag
        Dim n As Integer = Count()

        For i As Integer = 1 To n
            Items(i).DisplayTag = inTag
        Next
    End Sub

    Public Sub Clip(ByVal inBounds As sBounds2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub Clip(ByVal inPg As sPolygon2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub

    Public Sub Clip(ByVal inRect As sRectangle2D, ByVal inRetain As ClipReturnTypes) Implements iGraphicEntities2D.Clip

    End Sub


    Public Sub FlipAboutAxis(ByVal inAxis As FlipAxisTypes, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutAxis

    End Sub

    Public Sub FlipAboutLine(ByVal inLine As sLine2D, ByVal inFlipAsGroup As Boolean) Implements iGraphicEntities2D.FlipAboutLine

    End Sub

    ''' <summary>
    ''' Indexes outside 1 to Count are ignored without error.
    ''' </summary>
    Public Sub SetItem(ByVal Index As Integer, ByVal inVal As iGraphicEntity2D) Implements iGraphicEntities2D.SetItem
        If Index > 0 And Index <= Count() Then
            Items(Index) = inVal
        End If
    End Sub

    Public Sub CopyCurrentToPrevious(ByVal inDx As Double, ByVal inDy As Double) Implements iGraphicEntities2D.CopyCurrentToPrevious
        Dim n As Integer = Count()

        For i As Integer = 1 To n
            Items(i).CopyCurrentToPrevious(inDx, inDy)
        Next

    End Sub

    ''' <summary>
    ''' Sets both arrowheads on the item; items that do not use arrows may ignore these setters.
    ''' </summary>
    Public Sub SetItemArrowProperties(ByVal Index As Integer, ByVal inAr1 As sArrowHead, ByVal inAr2 As sArrowHead) Implements iGraphicEntities2D.SetItemArrowProperties
        Items(Index).ArrowStart = inAr1
        Items(Index).ArrowEnd = inAr2
    End Sub
End Structure

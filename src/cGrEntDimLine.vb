Option Compare Text

''' <summary>
''' A dimension entity holding one sDimLine2D: the dimension line from Pt1 to Pt2 with its arrows
''' and caption, and extension lines across to the parallel through Pt3. It is drawn with the
''' entity's draw and text properties (blue while selected) and picked on the dimension line.
''' </summary>
Public Class cGrEntDimLine
    Inherits cGraphicEntity

    ''' <summary>
    ''' Holds the dimension's geometry and arrows. Drawing, writing and GetDimLine2D take the draw
    ''' and text properties and display tag from the entity rather than from this value.
    ''' </summary>
    Private myDL As sDimLine2D

    Public Sub New()
        ' Uses the same starting value as ReadFromXML, so a dimension built empty and one about to
        ' be read begin alike.
        Me.New(New sDimLine2D("", 0, 0, 1, 0))
    End Sub

    Public Sub New(ByVal inDL As sDimLine2D)
        MyBase.New()
        ClassCode = "DimLine"
        ClassName = "GrEntDimLine"
        XMLTag = "DimensionLine"
        Call Initialize()
        ' From here the entity's own draw properties, text properties and tag are the ones used.
        ' Changing them on the entity shows up through GetDimLine2D without touching myDL.
        myDL = inDL
        Me.DrawProperties = inDL.DrawProps
        Me.TextProperties = inDL.TextProps
        Me.DisplayTag = inDL.DispTag
    End Sub

    ''' <summary>
    ''' A dimension from inPt1 to inPt2 with no extension lines.
    ''' </summary>
    Public Sub New(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inCaption As String)
        ' Passing inPt2 again as the third point puts the parallel through the line's own end.
        Me.New(New sDimLine2D(inCaption, inPt1, inPt2, inPt2))
    End Sub

    ''' <summary>
    ''' A dimension from inPt1 to inPt2 with extension lines to the parallel through inPt3.
    ''' </summary>
    Public Sub New(ByVal inPt1 As sPoint2D, ByVal inPt2 As sPoint2D, ByVal inPt3 As sPoint2D, ByVal inCaption As String)
        Me.New(New sDimLine2D(inCaption, inPt1, inPt2, inPt3))
    End Sub

#Region " Properties "

    ''' <summary>
    ''' The dimension line Pt1 - Pt2. Setting it keeps the extension lines as long as they were.
    ''' </summary>
    Public Property Line() As sLine2D
        Get
            Return myDL.GetLine
        End Get
        Set(ByVal Value As sLine2D)
            ' The offset is read before the points change, since it is measured from the current
            ' Pt1, Pt2 and Pt3.
            Dim tD As Double = myDL.GetOffset
            myDL.Pt1 = Value.Pt1
            myDL.Pt2 = Value.Pt2
            ' With a zero-length line or no offset, Pt3 stays on Pt2 and there are no extension
            ' lines.
            myDL.Pt3 = Value.Pt2
            Dim tDx As Double = Value.Pt2.X - Value.Pt1.X
            Dim tDy As Double = Value.Pt2.Y - Value.Pt1.Y
            Dim tL As Double = Math.Sqrt(tDx * tDx + tDy * tDy)
            If tL > 0 And tD <> 0 Then
                myDL.Pt3 = Value.Pt1
                ' Pt3 lies tD along the perpendicular (-Dy, Dx) / L from Pt1. For example, line
                ' (0,0)-(10,0) with tD = 2 gives Dx = 10, Dy = 0, L = 10, so Pt3 = (0, 2).
                myDL.Pt3.X = Value.Pt1.X - tD * tDy / tL
                myDL.Pt3.Y = Value.Pt1.Y + tD * tDx / tL
            End If
        End Set
    End Property

    ''' <summary>
    ''' The dimension as a value, carrying the entity's draw and text properties and layer.
    ''' </summary>
    Public Function GetDimLine2D() As sDimLine2D
        Dim tDL As sDimLine2D = myDL
        ' The entity's current settings overwrite those stored in the returned value, so callers
        ' and Draw2D see what the entity shows.
        tDL.DrawProps = Me.DrawProperties
        tDL.TextProps = Me.TextProperties
        tDL.DispTag = Me.DisplayTag
        Return tDL
    End Function

    Public Overrides Function GetArrowStart() As sArrowHead
        Return myDL.Arrow1
    End Function

    Public Overrides Function GetArrowEnd() As sArrowHead
        Return myDL.Arrow2
    End Function

    Public Overrides Sub SetArrowStart(ByVal inVal As sArrowHead)
        myDL.Arrow1 = inVal
    End Sub

    Public Overrides Sub SetArrowEnd(ByVal inVal As sArrowHead)
        myDL.Arrow2 = inVal
    End Sub

#End Region

#Region " Drawing and selection "

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean
        Dim tDL As sDimLine2D = GetDimLine2D()
        ' Ghost turns lines and text light grey. Selection only turns the line colour blue and
        ' leaves the text colour as set.
        If Me.Ghost Then
            tDL.DrawProps = New sDrawProperties(Color.LightGray, 1, Color.LightGray, True, False)
            tDL.TextProps.Color = Color.LightGray
        ElseIf Me.Selected Then
            tDL.DrawProps.LineColor = Color.Blue
        End If
        Return tDL.Draw2D(inPaper, inViewer)
    End Function

    Public Overrides Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' Only the hit test of the dimension value itself decides; polygons held by the base
        ' entity take no part.
        If myDL.SelectAtPoint(inX, inY) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    Public Overrides Function SelectInRectangle(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double) As Boolean
        If myDL.SelectInRectangle(New sRectangle2D(New sPoint2D(inX1, inY1), New sPoint2D(inX2, inY2))) Then
            Me.Selected = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' ReCompute is not used. The bounds are grown by the dimension value alone.
    ''' </summary>
    Public Overrides Sub UpdateBounds(ByRef inBound As sBounds2D, Optional ByVal ReCompute As Boolean = True)
        myDL.UpdateBounds(inBound)
    End Sub

    Public Overrides Function GetSnapPoints() As sPoints2D
        ' Only the two ends of the dimension line are offered for snapping, not Pt3.
        Dim tPts As New sPoints2D(0)
        tPts.Add(myDL.Pt1)
        tPts.Add(myDL.Pt2)
        Return tPts
    End Function

    Public Overrides Function WriteToGraphicFile(ByVal inGRFile As cGraphicFileWriter) As FunctionResponse
        Return GetDimLine2D().WriteToGraphicFile(inGRFile)
    End Function

#End Region

#Region " Transforms "

    Public Overrides Sub Move(ByVal Dx As Double, ByVal Dy As Double, ByVal Dz As Double)
        ' The base entity and the dimension value are both transformed so they stay together. Dz
        ' has no effect on the 2-D dimension.
        MyBase.Move(Dx, Dy, Dz)
        myDL.Move(Dx, Dy)
    End Sub

    Public Overrides Sub Scale(ByVal Sx As Double, ByVal Sy As Double, ByVal Sz As Double)
        MyBase.Scale(Sx, Sy, Sz)
        myDL.Scale(Sx, Sy)
    End Sub

    Public Overrides Sub RotateZ(ByVal Angle As Double)
        MyBase.RotateZ(Angle)
        myDL.Rotate(Angle)
    End Sub

    ''' <summary>
    ''' Local turns and mirrors are about the middle of the dimension line.
    ''' </summary>
    Public Overrides Sub RotateZLocal(ByVal Angle As Double)
        ' The midpoint is taken before any change. The dimension is shifted so the midpoint sits
        ' at the origin, turned, and shifted back; for example, Pt1 (0,0) and Pt2 (10,0) turn
        ' about (5,0).
        Dim tCx As Double = (myDL.Pt1.X + myDL.Pt2.X) / 2
        Dim tCy As Double = (myDL.Pt1.Y + myDL.Pt2.Y) / 2
        MyBase.RotateZLocal(Angle)
        myDL.Move(-tCx, -tCy)
        myDL.Rotate(Angle)
        myDL.Move(tCx, tCy)
    End Sub

    Public Overrides Sub MirrorXLocal()
        ' The dimension is flipped about its midpoint before the base entity mirrors its own data.
        Call MirrorLocal(FlipAxisTypes.GlobalX)
        MyBase.MirrorXLocal()
    End Sub

    Public Overrides Sub MirrorYLocal()
        Call MirrorLocal(FlipAxisTypes.GlobalY)
        MyBase.MirrorYLocal()
    End Sub

    Private Sub MirrorLocal(ByVal inAxis As FlipAxisTypes)
        Dim tCx As Double = (myDL.Pt1.X + myDL.Pt2.X) / 2
        Dim tCy As Double = (myDL.Pt1.Y + myDL.Pt2.Y) / 2
        ' Translate, flip about the global axis, translate back: a flip about the axis through the
        ' midpoint.
        myDL.Move(-tCx, -tCy)
        myDL.FlipAboutAxis(inAxis)
        myDL.Move(tCx, tCy)
    End Sub

    Public Overrides Sub MirrorXGlobal()
        MyBase.MirrorXGlobal()
        ' A global mirror is about the axis through the origin, so no shift is needed.
        myDL.FlipAboutAxis(FlipAxisTypes.GlobalX)
    End Sub

    Public Overrides Sub MirrorYGlobal()
        MyBase.MirrorYGlobal()
        myDL.FlipAboutAxis(FlipAxisTypes.GlobalY)
    End Sub

    Public Overrides Sub MirrorAboutLine(ByVal inLine As sLine2D)
        MyBase.MirrorAboutLine(inLine)
        myDL.FlipAboutLine(inLine)
    End Sub

    ''' <summary>
    ''' The line runs from the first to the second point; the extension lines keep their length.
    ''' </summary>
    Public Overrides Sub SizeByRefLine(ByVal inX1 As Double, ByVal inY1 As Double, ByVal inX2 As Double, ByVal inY2 As Double, Optional ByVal LockAspect As Boolean = True)
        ' Goes through the Line setter so the extension lines keep their offset. LockAspect is not
        ' used.
        Dim tL As sLine2D = myDL.GetLine
        tL.Pt1.X = inX1 : tL.Pt1.Y = inY1
        tL.Pt2.X = inX2 : tL.Pt2.Y = inY2
        Me.Line = tL
    End Sub

    Public Overrides Sub OnMouseMove(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)
        ' A drag moves the dimension only while it is selected and moveable. It moves by the mouse
        ' deltas through Move, so base and dimension move together.
        If Me.Selected And Me.Moveable Then
            Call Me.Move(inArgs.DeltaX, inArgs.DeltaY, 0)
        End If
    End Sub

#End Region

#Region " XML "

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        ' The entity's properties are written inside the nested DimLine2D node, not as separate
        ' lines of this node.
        Dim tDL As sDimLine2D = GetDimLine2D()
        tDL.XMLTag = "DimLine2D"
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("ScaleFactor", myScaleFact, inTabs + 1)
            tDL.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Tags other than ScaleFactor, DimLine2D and the end tags are skipped. True is returned even
    ''' if the file ends before the end tag.
    ''' </summary>
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim tDL As sDimLine2D
        Do While Not inFile.EOF
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case "ScaleFactor"
                    myScaleFact = inFile.ValDouble
                Case "DimLine2D"
                    tDL = New sDimLine2D("", 0, 0, 1, 0)
                    tDL.ReadFromXML(inFile, "/DimLine2D")
                    ' Each DimLine2D node replaces the held dimension and resets the entity's draw
                    ' properties, text properties and tag from it.
                    myDL = tDL
                    Me.DrawProperties = tDL.DrawProps
                    Me.TextProperties = tDL.TextProps
                    Me.DisplayTag = tDL.DispTag
                Case inEndTag, "/" & XMLTag
                    Exit Do
            End Select
        Loop
        Return True
    End Function

#End Region

End Class

' Holds an ordered, zero-indexed list of graphic entities, draws the live and visible ones in list
' order, and rebuilds the list from an XML stream. ReadFromXML clears the list and reads line by
' line. For each recognised shape tag it asks the application for a new instance, lets that
' instance read its own block, and appends it. Option Compare Text makes the tag matching in the
' Select Case case-insensitive.
Option Compare Text

Public Class cGraphicEntities
    Inherits cGraphicObjects

    Public Sub New()
    End Sub

#Region " Procedures and Functions "

    Public Overloads Function Add(ByVal inObj As cGraphicEntity, Optional ByVal inKey As String = "") As cGraphicEntity
        If (inKey = "") Then inKey = inObj.IDName
        Me.List.Add(inObj)
        ' An entity with no ID name gets the list count after insertion, which is its one-based
        ' position. For example, the third entity added gets "3".
        If (inObj.IDName = "") Then
            inObj.IDName = Me.List.Count
        End If
    End Function

    Public Sub Remove(ByVal Index As Integer)

        ' Indexes run from 0 to Count - 1, and any index outside that range is silently ignored
        ' rather than raising an error.
        If (Index > (Me.Count - 1) Or Index < 0) Then
            Exit Sub
        End If

        Me.List.RemoveAt(Index)

    End Sub

    Public Shadows Default ReadOnly Property Item(ByVal Index As Integer) As cGraphicEntity
        Get
            ' The cast assumes that only cGraphicEntity objects were put in the underlying list.
            Return CType(Me.List(Index), cGraphicEntity)
        End Get
    End Property

#End Region

#Region " Overrideable Procedures & Function "

    Public Overrides Function Draw2D(ByVal inPaper As System.Drawing.Graphics, ByVal inViewer As cGraphicViewerGDI) As Boolean

        ' Entities are drawn in list order, so later entities paint over earlier ones. Entities
        ' that are dead or hidden are skipped.
        For i As Integer = 0 To (Me.Count - 1)
            'If the valid entity and is visible.
            If (Me.Item(i).Alive And Me.Item(i).Visible) Then
                Call Me.Item(i).Draw2D(inPaper, inViewer)
            End If
        Next

    End Function

    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim myNewObj As cGraphicEntity

        ' Reading replaces the existing contents rather than merging with them.
        Call Me.Clear()

        Do While Not inFile.EOF
            'Initialize the old match flag..
            myNewObj = Nothing
            'Read the next line (bypass tags as needed)...
            inFile.ReadNextLine()
            'Check for tags...
            Select Case inFile.TagText
                Case "IDName"
                    Me.IDName = inFile.ValString

                Case "Caption"
                    Me.Caption = inFile.ValString

                Case "Line2D", "Line", "PLine", "Polyline", "Polyline2D", "Rectangle", "Trapezoid", _
                     "CircleInRect", "CircleByLine", "EllipseInRect", "EllipseCutY", _
                     "WedgeRounded", "FourPointBezier", "Polygon2D", _
                     "GeneralCurve", "ClosedCurve", _
                     "DimensionLine", "TextInRectangle", "RebarShapeStraight", "Ellipse", "DimLineMultiple", "GrEntImage"
                    ' The tag text is also the type name given to the application factory. If the
                    ' factory returns Nothing, the tag is skipped and reading goes on.
                    myNewObj = CType(cApp.CurrentApp.GetNewObjectInstance("GraphicEntity", inFile.TagText), cGraphicEntity)
                    If ((Not (myNewObj) Is Nothing)) Then
                        ' The child reads up to its own closing tag; for example, a Rectangle
                        ' reads until "/Rectangle". The outer loop then resumes after that block.
                        Call myNewObj.ReadFromXML(inFile, "/" & inFile.TagText)
                        Call Me.Add(myNewObj, "")
                    End If

                Case "COTextPointer", "COTwoDotCall"
                    myNewObj = CType(cApp.CurrentApp.GetNewObjectInstance("GraphicEntity", inFile.TagText), cGraphicEntity)
                    If ((Not (myNewObj) Is Nothing)) Then
                        Call myNewObj.ReadFromXML(inFile, "/" & inFile.TagText)
                        Call Me.Add(myNewObj, "")
                    End If

                ' Stops at the caller's end tag or at "/Shape2D", whichever comes first. Reaching
                ' end of file also ends the loop.
                Case inEndTag, "/Shape2D"
                    Exit Do

            End Select
        Loop


    End Function

#End Region


End Class

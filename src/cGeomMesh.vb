' Holds a geometric mesh as separate sets of points, lines, polylines, quads, tetras and rebars,
' together with its bounds, and forwards bulk operations to each set. Initialize empties
' everything, and the Add methods append arrays to one set. TransformByMatrix and ProjectByMatrix
' pass one matrix to lines, polylines, quads, tetras and rebars, but not to points. ComputeBounds
' builds fresh bounds through UpdateBounds and stores them. Draw2D and RenderOnOGL first set each
' entity's draw properties from its display tag, then let each set draw itself. Option Compare
' Text makes the DispTag tests case-insensitive.
Option Compare Text

Imports System.Drawing

Partial Public Class cGeomMesh : Inherits cBaseObject

    Private myPoints As sGMPoints
    Private myLines As sGMLines
    Private myPLines As sGMPlines
    Private myQuads As sGMAreas
    Private myTetras As sGMSolids
    ''' <summary>
    ''' Replaced only by Initialize and ComputeBounds; adding, transforming or projecting entities
    ''' leaves it as it was.
    ''' </summary>
    Private myBounds As sGMBounds
    Private myRebars As sRebarPlines3D

    Sub New()
        XMLTag = "GeomMesh"
        Initialize()
    End Sub

    ''' <summary>
    ''' Empties every set and the bounds.
    ''' </summary>
    Sub Initialize()
        ' Each set starts with size 0. The loops below read entries 1 to Count.
        myPoints = New sGMPoints(0)
        myLines = New sGMLines(0)
        myPLines = New sGMPlines(0)
        myQuads = New sGMAreas(0)
        myTetras = New sGMSolids(0)
        myRebars = New sRebarPlines3D(0)
        myBounds = New sGMBounds
        ' Device bounds are reset here, but UpdateBounds never fills them.
        myBounds.Model = New sBounds3D(0)
        myBounds.Proj = New sBounds2D(0)
        myBounds.Device = New sBounds2D(0)
    End Sub

    ''' <summary>
    ''' Bounds of all the sets from scratch (as UpdateBounds), with the model sizes worked out; they
    ''' are also kept as Bounds.
    ''' </summary>
    Function ComputeBounds() As sGMBounds
        ' Starting from empty bounds means entities removed since the last call no longer widen
        ' the result.
        Dim oBounds As New sGMBounds
        oBounds.Model = New sBounds3D(0)
        oBounds.Proj = New sBounds2D(0)
        oBounds.Device = New sBounds2D(0)
        UpdateBounds(oBounds)
        ' Sizes are worked out only after every set has been folded in.
        oBounds.ComputeSize()
        myBounds = oBounds
        Return oBounds
    End Function

    Shadows ReadOnly Property Bounds() As sGMBounds
        Get
            Return myBounds
        End Get
    End Property

    Property Points() As sGMPoints
        Get
            Return myPoints
        End Get
        Set(ByVal Value As sGMPoints)
            myPoints = Value
        End Set
    End Property

    Property Lines() As sGMLines
        Get
            Return myLines
        End Get
        Set(ByVal Value As sGMLines)
            myLines = Value
        End Set
    End Property

    Property PLines() As sGMPlines
        Get
            Return myPLines
        End Get
        Set(ByVal Value As sGMPlines)
            myPLines = Value
        End Set
    End Property

    Property Rebars() As sRebarPlines3D
        Get
            Return myRebars
        End Get
        Set(ByVal Value As sRebarPlines3D)
            myRebars = Value
        End Set
    End Property

    Property Quads() As sGMAreas
        Get
            Return myQuads
        End Get
        Set(ByVal Value As sGMAreas)
            myQuads = Value
        End Set
    End Property

    Property Tetras() As sGMSolids
        Get
            Return myTetras
        End Get
        Set(ByVal Value As sGMSolids)
            myTetras = Value
        End Set
    End Property

    Sub AddPoints(ByVal Value() As sGMPoint)

    End Sub

    Sub AddLines(ByVal Value() As sGMLine)
        myLines.AddLines(Value)
    End Sub

    Sub AddPLines(ByVal Value() As sGMPline)
        myPLines.AddPlines(Value)
    End Sub

    Sub AddRebars(ByVal Value() As sRebarPline3D)
        myRebars.Add(Value)
    End Sub

    Sub AddQuads(ByVal Value() As sGMArea)
        myQuads.AddAreas(Value)
    End Sub

    Sub AddTetras(ByVal Value() As sGMSolid)
        myTetras.AddSolids(Value)
    End Sub

    Function Clone() As cGeomMesh

    End Function

    Function CopyEntities(ByVal inMesh As cGeomMesh) As cGeomMesh
        ' Each set in inMesh is overwritten by Duplicate of this mesh's set. inMesh keeps its own
        ' points and bounds, and the same instance is returned.
        inMesh.Lines = myLines.Duplicate
        inMesh.PLines = myPLines.Duplicate
        inMesh.Quads = myQuads.Duplicate
        inMesh.Tetras = myTetras.Duplicate
        inMesh.Rebars = myRebars.Duplicate

        Return inMesh
    End Function

    Sub ClearSelection()
        ' Points and rebars are not cleared.
        myLines.ClearSelection()
        myPLines.ClearSelection()
        myQuads.ClearSelection()
        myTetras.ClearSelection()
    End Sub

    Function TransformByMatrix(ByVal inMat As sMatrix) As FunctionResponse
        myLines.TransformByMatrix(inMat)
        myPLines.TransformByMatrix(inMat)
        myQuads.TransformByMatrix(inMat)
        myTetras.TransformByMatrix(inMat)
        myRebars.TransformByMatrix(inMat)
    End Function

    Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        myLines.ProjectByMatrix(inMat)
        myPLines.ProjectByMatrix(inMat)
        myQuads.ProjectByMatrix(inMat)
        myTetras.ProjectByMatrix(inMat)
        myRebars.ProjectByMatrix(inMat)
    End Function

    Sub UpdateBounds(ByRef inBound As sGMBounds)
        ' Folds entities into the caller's bounds: the model extent from 3D coordinates and the
        ' projected extent from 2D ones. Only lines, polylines, quads and tetras take part; points
        ' and rebars add nothing, and Device is untouched.
        myLines.UpdateBounds3D(inBound.Model, CoordinateTypes.Model)
        myLines.UpdateBounds2D(inBound.Proj, CoordinateTypes.Projected)
        myPLines.UpdateBounds3D(inBound.Model, CoordinateTypes.Model)
        myPLines.UpdateBounds2D(inBound.Proj, CoordinateTypes.Projected)

        myQuads.UpdateBounds3D(inBound.Model, CoordinateTypes.Model)
        myQuads.UpdateBounds2D(inBound.Proj, CoordinateTypes.Projected)

        myTetras.UpdateBounds3D(inBound.Model, CoordinateTypes.Model)
        myTetras.UpdateBounds2D(inBound.Proj, CoordinateTypes.Projected)
End Sub

Function Draw2D(ByVal inPaper As Graphics, ByVal inViewer As cGraphicViewerGDI, _
                    Optional ByVal DrawInvisible As Boolean = False) As Boolean
        Dim cnt As Integer
        ' Draw properties are looked up anew on every call from each entity's DispTag for GDI+, so
        ' a change to the view options shows on the next draw.
        cnt = myLines.Count
        For i As Integer = 1 To cnt
            myLines.Lines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myLines.Lines(i).DispTag, OutputDevices.GDIPlus)
        Next
        ' Lines and polylines are drawn without DrawInvisible; only quads and tetras receive it.
        myLines.Draw2D(inPaper, inViewer, True)

        cnt = myPLines.Count
        For i As Integer = 1 To cnt
            myPLines.Plines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myPLines.Plines(i).DispTag, OutputDevices.GDIPlus)
        Next
        myPLines.Draw2D(inPaper, inViewer, True)

        cnt = myQuads.Count
        For i As Integer = 1 To cnt
            myQuads.Areas(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myQuads.Areas(i).DispTag, OutputDevices.GDIPlus)
        Next
        myQuads.Draw2D(inPaper, inViewer, True, DrawInvisible)

        cnt = myTetras.Count
        For i As Integer = 1 To cnt
            myTetras.Solids(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myTetras.Solids(i).DispTag, OutputDevices.GDIPlus)
            ' Each face takes its solid's properties, so all faces of a tetra draw in one style.
            For j As Integer = 1 To myTetras.Solids(i).Faces.Count
                myTetras.Solids(i).Faces.Areas(j).DrawProps = myTetras.Solids(i).DrawProps
            Next
        Next
        myTetras.Draw2D(inPaper, inViewer, True, DrawInvisible)

    End Function

    'RenderOnOGL
	Public Overridable Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        Dim cnt As Integer
        ' Tags are applied only when cApp.ApplyDisplayTags is set; otherwise entities keep
        ' whatever draw properties they already hold.
        If cApp.ApplyDisplayTags Then
            cnt = myLines.Lines.GetUpperBound(0)
            For i As Integer = 1 To cnt
                ' An entity tagged DrawProps, in any letter case, keeps its own properties. For
                ' lines, polylines and quads, the loop end comes from the array upper bound rather
                ' than from Count.
                If Not myLines.Lines(i).DispTag = "DrawProps" Then _
                    myLines.Lines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myLines.Lines(i).DispTag, OutputDevices.GDIPlus)
            Next
        End If
        myLines.RenderOnOGL(inViewer)

        If cApp.ApplyDisplayTags Then
            cnt = myPLines.Plines.GetUpperBound(0)
            For i As Integer = 1 To cnt
                If Not myPLines.Plines(i).DispTag = "DrawProps" Then _
                    myPLines.Plines(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myPLines.Plines(i).DispTag, OutputDevices.GDIPlus)
            Next
        End If
        myPLines.RenderOnOGL(inViewer)

        If cApp.ApplyDisplayTags Then
            cnt = myQuads.Areas.GetUpperBound(0)
            For i As Integer = 1 To cnt
                If Not myQuads.Areas(i).DispTag = "DrawProps" Then _
                    myQuads.Areas(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myQuads.Areas(i).DispTag, OutputDevices.GDIPlus)
            Next
        End If
        myQuads.RenderOnOGL(inViewer)

        If cApp.ApplyDisplayTags Then
            cnt = myTetras.Count
            For i As Integer = 1 To cnt
                If Not myTetras.Solids(i).DispTag = "DrawProps" Then _
                    myTetras.Solids(i).DrawProps = cApp.GetDrawPropertiesFromViewOpts(myTetras.Solids(i).DispTag, OutputDevices.GDIPlus)
            Next
        End If
        ' Rebars are not rendered by this method.
        myTetras.RenderOnOGL(inViewer)

    End Function

    Function SelectByPoint(ByVal inX As Double, ByVal inY As Double) As Boolean
        ' An upper bound above 0 means at least one hit, since slot 0 is unused. Quads are queried
        ' only when no line is hit. With no hit in either set, the function returns False.
        If myLines.SelectAtPoint2D(inX, inY).Lines.GetUpperBound(0) > 0 Then Return True
        Dim outAreas As sGMAreas = myQuads.SelectAtPoint2D(inX, inY)
        If outAreas.Areas.GetUpperBound(0) > 0 Then Return True
    End Function

    Function SelectByRectangle(ByVal inX1 As Single, ByVal inY1 As Single, _
                                                ByVal inX2 As Single, ByVal inY2 As Single) As Boolean
        
    End Function

    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        With inFile
            .WriteNodeStart(XMLTag, inTabs)
            .WriteValueLine("IDName", IDName, inTabs + 1)
            ' Only IDName and, when any exist, the quads are written; the other sets are not
            ' saved.
            If myQuads.Count > 0 Then myQuads.WriteToXML(inFile, inTabs + 1)
            .WriteNodeEnd(XMLTag, inTabs)
        End With
    End Function

End Class

' Keeps a growable list of polylines treated as closed areas, starting at index 1, with slot 0
' allocated but unused. Count reports the upper bound and, when the array is Nothing, first
' allocates a one-slot array, so later loops and ReDim Preserve calls always have an array to work
' on. Transforms, bounds, projection and drawing are passed on to each entry, with bounds and
' drawing limited to Alive entries. SelectAtPoint2D hit-tests each polyline as a filled polygon in
' device coordinates and toggles its selection, and WriteToXML emits the list as an Areas element.
Option Explicit On
Imports CSINAControls.cGeneral3D
Imports CSINAControls
Public Structure sGMPlines
#Region "Variables"
    'add ctor 
    Sub New(ByVal inCount As Integer)
        ' Reserves slots 1..inCount plus the spare slot 0.
        ReDim Plines(inCount)
    End Sub
    Dim Plines() As sGMPline


#End Region
#Region "Variable Access"
    ''' <summary>
    ''' Side effect: a Nothing array is replaced by one with upper bound 0, so after any call Plines
    ''' IsNot Nothing and the result is 0.
    ''' </summary>
    Public Function Count() As Integer
        If Plines IsNot Nothing Then
            Return Plines.GetUpperBound(0)
        Else
            Dim UB As Integer = -1
            ReDim Plines(UB + 1)
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Index is untyped and passed straight to the array, so valid entries run from 1 to Count(); 0
    ''' reaches the spare slot.
    ''' </summary>
    Default Public Property Item(ByVal Index) As sGMPline
        Get
            Return Plines(Index)
        End Get
        Set(ByVal value As sGMPline)
            Plines(Index) = value
        End Set
    End Property

#End Region
#Region "Hatching Application Functions"
    Public Function Duplicate() As sGMPlines
        Dim UB As Integer
        Dim Temp As New sGMPlines
        Temp = Me
        If Plines IsNot Nothing Then
            UB = Plines.GetUpperBound(0)
            ' A fresh array keeps the copy from sharing storage with the original after Temp = Me
            ' copied the reference.
            ReDim Temp.Plines(UB)
            For Ind As Integer = 1 To UB
                Temp.Plines(Ind) = Plines(Ind).Duplicate()
            Next
        End If
        Return Temp
    End Function
    ''' <summary>
    ''' Appends inAr(1..newub) after the last entry and skips inAr(0). Example: 3 existing entries
    ''' plus an array of upper bound 2 give upper bound 5, with slots 4 and 5 taken from inAr(1) and
    ''' inAr(2).
    ''' </summary>
    Public Sub AddPlines(ByVal inAr() As sGMPline)
        Dim i As Integer
        Dim newub As Integer = inAr.GetUpperBound(0)
        If Plines Is Nothing Then
            ReDim Plines(newub)
            i = 0
        Else
            i = Plines.GetUpperBound(0)
            ReDim Preserve Plines(i + newub)
        End If
        For Ind As Integer = 1 To newub
            Plines(i + Ind) = inAr(Ind)
        Next
    End Sub
    ''' <summary>
    ''' Merges another collection through its Count and default Item; inPLs arrives by value, so any
    ''' array its Count allocates belongs only to that local copy.
    ''' </summary>
    Public Sub AddPlines(ByVal inPLs As sGMPlines)
        Dim i As Integer
        Dim newub As Integer = inPLs.Count
        ' An empty source leaves this list unchanged, and a Nothing array stays Nothing.
        If newub > 0 Then
            If Plines Is Nothing Then
                ReDim Plines(newub)
                i = 0
            Else
                i = Plines.GetUpperBound(0)
                ReDim Preserve Plines(i + newub)
            End If
            For Ind As Integer = 1 To newub
                Plines(i + Ind) = inPLs(Ind)
            Next
        End If
    End Sub
    Public Sub AssignDispTag(ByVal inTag As String)
        Dim i As Integer
        ' Count() allocates when the array is Nothing, so the loop runs safely on an empty list
        ' and simply does nothing.
        Dim UB As Integer = Count()
        For i = 1 To UB
            Plines(i).DispTag = inTag
        Next
    End Sub
#End Region
#Region "Transformations"
    Public Sub Move(ByVal inDx As Double, _
                                        ByVal inDy As Double, _
                                        ByVal inDz As Double)
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).Move(inDx, inDy, inDz)
            Next
        End If
    End Sub
    Public Sub Scale(ByVal inDx As Double, _
                                        ByVal inDy As Double, _
                                        ByVal inDz As Double)
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).Scale(inDx, inDy, inDz)
            Next
        End If
    End Sub
    Public Sub RotateAboutZ(ByVal inCx As Double, ByVal inCy As Double)
        Dim i As Integer
        ' Count() guards the loop and, for a Nothing array, allocates the spare slot, so an empty
        ' list rotates nothing.
        For i = 1 To Count()
            Plines(i).RotateAboutZ(inCx, inCy)
        Next
    End Sub
#End Region
#Region "Draw and Graphics Related Functions"
    ''' <summary>
    ''' Only Alive entries widen the ByRef bounds.
    ''' </summary>
    Public Overloads Sub UpdateBounds3D(ByRef inBound As sBounds3D, _
                                        Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Model)
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                If Plines(i).Alive Then Plines(i).UpdateBounds3D(inBound, CoordType)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The default here is Projected, unlike the Model default of the bounds methods on single
    ''' elements.
    ''' </summary>
    Public Overloads Sub UpdateBounds2D(ByRef inBound As sBounds2D, _
                                        Optional ByVal CoordType As CoordinateTypes = CoordinateTypes.Projected)
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                If Plines(i).Alive Then Plines(i).UpdateBounds2D(inBound, CoordType)
            Next
        End If
    End Sub
    Public Sub CopyModelToProj()
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).CopyModelToProj()
            Next
        End If
    End Sub
    Public Overloads Function TransformByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).TransformByMatrix(inMat)
            Next
        End If
    End Function
    Public Overloads Function ProjectByMatrix(ByVal inMat As sMatrix) As Boolean
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).ProjectByMatrix(inMat)
            Next
        End If
    End Function
    ''' <summary>
    ''' SetDrawProps is passed through to each entry; only entries that are both Alive and
    ''' DrawProps.Visible are drawn.
    ''' </summary>
    Public Overloads Function Draw2D(ByVal inPaper As System.Drawing.Graphics, _
            ByVal inViewer As cGraphicViewerGDI, _
            Optional ByVal SetDrawProps As Boolean = True) As Boolean
        Dim i As Integer
        If Plines IsNot Nothing Then
            For i = 1 To Plines.GetUpperBound(0)
                If Plines(i).Alive And Plines(i).DrawProps.Visible Then
                    Plines(i).Draw2D(inPaper, inViewer, SetDrawProps)
                End If
            Next
        End If
    End Function
    

    Public Function RenderOnOGL(ByVal inViewer As cGraphicViewrOGL) As FunctionResponse
        ' Every entry from 1 to Count() is rendered, with no Alive or Visible test as in Draw2D.
        For Ind As Integer = 1 To Count()
            Plines(Ind).RenderOnOGL(inViewer)
        Next
    End Function
    ''' <summary>
    ''' Returns the polylines newly selected by a click at (inXp, inYp) in device coordinates, as a
    ''' new collection in the same layout starting at index 1.
    ''' </summary>
    Public Function SelectAtPoint2D(ByVal inXp As Double, ByVal inYp As Double) As sGMPlines
        'checks all objects and returns object found
        Dim rObject As Boolean
        Dim Ind As Integer, j As Integer, NumSelected As Integer
        Dim OutSel As New sGMPlines
        NumSelected = 0
        ' OutSel starts with only slot 0, so a click with no hit gives Count() = 0 on the result
        ' rather than a Nothing array.
        ReDim OutSel.Plines(NumSelected)
        If Plines IsNot Nothing Then
            Dim AcPts() As PointF
            ' One GraphicsPath is reused for all entries through Reset and disposed once after the
            ' loop.
            Dim GPpath As New Drawing2D.GraphicsPath()
            Dim UB As Integer = Plines.GetUpperBound(0)

            For Ind = 1 To UB
                GPpath.Reset()
                Dim PUB As Integer = Plines(Ind).Points.Count
                ' Points start at index 1 but the PointF array for AddPolygon starts at 0, so
                ' point j goes to index j - 1; a polyline of 4 points fills AcPts(0..3).
                ReDim AcPts(PUB - 1)
                For j = 1 To PUB
                    AcPts(j - 1) = Plines(Ind).Points(j).Device
                Next
                ' AddPolygon closes the outline and IsVisible tests the filled interior, so a
                ' click anywhere inside the area counts, not just a click on an edge.
                GPpath.AddPolygon(AcPts)
                rObject = GPpath.IsVisible(CSng(inXp), CSng(inYp))
                ' A hit toggles selection: an area already selected is deselected and left out of
                ' the result, and an unselected one is selected and appended. Example: clicking
                ' inside unselected area 1 and selected area 2 selects 1, deselects 2 and returns
                ' one entry.
                If Plines(Ind).Selected Then
                    If rObject Then Plines(Ind).Selected = False
                Else
                    If rObject Then
                        Plines(Ind).Selected = True
                        NumSelected += 1
                        ReDim Preserve OutSel.Plines(NumSelected)
                        OutSel.Plines(NumSelected) = Plines(Ind)
                    End If
                End If
            Next
            GPpath.Dispose()
        End If
        Return OutSel
    End Function
    'added 5-28-07
    Public Sub ClearSelection()
        Dim i As Integer
        If Plines IsNot Nothing Then
            ' Resets every entry from 1, Alive or not.
            For i = 1 To Plines.GetUpperBound(0)
                Plines(i).Selected = False
            Next
        End If
    End Sub
#End Region
#Region " XML Transfer functions "
    ''' <summary>
    ''' Writes an Areas element to the file open under inFileNo: a count line one tab in, then each
    ''' entry wrapped in Area tags one tab in, with the entry writing its own content at that same
    ''' indent. With inIndent of one tab, AreaCount and Area sit at two tabs.
    ''' </summary>
    Public Function WriteToXML(ByVal inFileNo As Integer, _
                                ByVal inIndent As String) As Boolean
        Dim newindent As String = inIndent & ControlChars.Tab
        ' Count() allocates when needed, so an empty list still writes AreaCount 0 and the closing
        ' tag.
        Dim numAreas As Integer = Count()
        PrintLine(inFileNo, inIndent & "<Areas>")
        PrintLine(inFileNo, inIndent & ControlChars.Tab & "<AreaCount>" & numAreas & "</AreaCount>")
        For i As Integer = 1 To numAreas
            PrintLine(inFileNo, newindent & "<Area>")
            Plines(i).WriteToXML(inFileNo, newindent)
            PrintLine(inFileNo, newindent & "</Area>")
        Next
        PrintLine(inFileNo, inIndent & "</Areas>")
    End Function
#End Region
End Structure

' Stands in for AutoCAD's COM automation server ("AutoCAD.Application"), a CAD program that can't be had here.
' It has only the members cDWGWriter and fCDFileExportDrawings call. It keeps the layers, line types and
' entities it is given and, on SaveAs, writes them to a plain text file, one line each, in place of a DWG.
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace AutoCAD

    <ProgId("AutoCAD.Application")>
    Public Class AcadApplication
        Public ReadOnly Property ActiveDocument As New AcadDocument

        ''' <summary>
        ''' Empty in this stub, so nothing closes. AutoCAD's Quit ends the application session.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class AcadDocument
        Public ReadOnly Property Layers As New AcadLayers
        Public ReadOnly Property Linetypes As New AcadLineTypes
        Public ReadOnly Property ModelSpace As New AcadModelSpace

        Public Sub SaveAs(ByVal inFileName As String)
            Using tOut As New IO.StreamWriter(inFileName)
                tOut.WriteLine("AutoCAD stand-in drawing")
                For Each tLay As AcadLayer In Layers.Items
                    tOut.WriteLine("LAYER " & tLay.Name & " " & Convert.ToString(tLay.Color, CultureInfo.InvariantCulture))
                Next
                For Each tName As String In Linetypes.Names
                    tOut.WriteLine("LINETYPE " & tName)
                Next
                For Each tEnt As AcadEntity In ModelSpace.Items
                    tOut.WriteLine(tEnt.ToString())
                Next
            End Using
        End Sub
    End Class

    Public Class AcadLayer
        Public Name As String
        Public Color As Object
    End Class

    Public Class AcadLayers
        Public Items(-1) As AcadLayer

        Public Function Add(ByVal inName As String) As AcadLayer
            Dim tLay As New AcadLayer
            tLay.Name = inName
            tLay.Color = 7
            ReDim Preserve Items(Items.Length)
            Items(Items.Length - 1) = tLay
            Return tLay
        End Function
    End Class

    Public Class AcadLineTypes
        Public Names(-1) As String

        ''' <summary>
        ''' This stub ignores inFile and quietly skips a name already in Names. AutoCAD's
        ''' Linetypes.Load reads the definition from the given .lin file and raises an error for a
        ''' linetype that is already loaded.
        ''' </summary>
        Public Sub Load(ByVal inName As String, ByVal inFile As String)
            If Array.IndexOf(Names, inName) < 0 Then
                ReDim Preserve Names(Names.Length)
                Names(Names.Length - 1) = inName
            End If
        End Sub
    End Class

    Public Class AcadColor
        Public ColorIndex As Integer
    End Class

    ''' <summary>One entity: its kind, its points as x,y,z triples, and the properties the caller sets.</summary>
    Public Class AcadEntity
        Public Kind As String
        Public Coordinates As Double()
        Public Text As String = ""
        Public Size As Double
        Public Layer As String = "0"
        Public Linetype As String = "CONTINUOUS"
        Public Closed As Boolean
        Public Rotation As Double
        Public Height As Double
        Public AttachmentPoint As Integer
        Public ReadOnly TrueColor As New AcadColor

        ''' <summary>
        ''' In this stub only Kind, Layer, Linetype, the coordinates, Size, Closed and Text reach
        ''' the saved file. Rotation, Height, AttachmentPoint and TrueColor are kept on the entity
        ''' but never written, while an AutoCAD drawing stores them with the entity.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim tPts(Coordinates.Length - 1) As String
            For i As Integer = 0 To Coordinates.Length - 1
                tPts(i) = Coordinates(i).ToString("0.####", CultureInfo.InvariantCulture)
            Next
            Dim tLine As String = Kind & " " & Layer & " " & Linetype & " " & String.Join(",", tPts)
            If Size <> 0 Then tLine &= " size=" & Size.ToString("0.####", CultureInfo.InvariantCulture)
            If Closed Then tLine &= " closed"
            If Text <> "" Then tLine &= " text=" & Text
            Return tLine
        End Function
    End Class

    Public Class AcadModelSpace
        Public Items(-1) As AcadEntity

        Private Function AddEntity(ByVal inKind As String, ByVal inCoords As Double(), Optional ByVal inSize As Double = 0, Optional ByVal inText As String = "") As AcadEntity
            Dim tEnt As New AcadEntity
            tEnt.Kind = inKind
            tEnt.Coordinates = inCoords
            tEnt.Size = inSize
            tEnt.Text = inText
            ReDim Preserve Items(Items.Length)
            Items(Items.Length - 1) = tEnt
            Return tEnt
        End Function

        Public Function AddPoint(ByVal inPt As Double()) As AcadEntity
            Return AddEntity("POINT", inPt)
        End Function

        Public Function AddLine(ByVal inPt1 As Double(), ByVal inPt2 As Double()) As AcadEntity
            Dim tPts(inPt1.Length + inPt2.Length - 1) As Double
            inPt1.CopyTo(tPts, 0)
            inPt2.CopyTo(tPts, inPt1.Length)
            Return AddEntity("LINE", tPts)
        End Function

        Public Function Add3DPoly(ByVal inPts As Double()) As AcadEntity
            Return AddEntity("POLYLINE", inPts)
        End Function

        Public Function AddCircle(ByVal inCenter As Double(), ByVal inRadius As Double) As AcadEntity
            Return AddEntity("CIRCLE", inCenter, inRadius)
        End Function

        Public Function AddText(ByVal inText As String, ByVal inPt As Double(), ByVal inHeight As Double) As AcadEntity
            Return AddEntity("TEXT", inPt, inHeight, inText)
        End Function

        Public Function AddMText(ByVal inPt As Double(), ByVal inWidth As Double, ByVal inText As String) As AcadEntity
            Return AddEntity("MTEXT", inPt, inWidth, inText)
        End Function
    End Class

End Namespace

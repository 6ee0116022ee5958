' Writes an empty DXF CLASSES section to an already open file number, as pairs of group-code and
' value lines.
#Region "Option Statements"
Option Compare Text
Option Strict On
Option Explicit On
#End Region

Partial Public Class cDXFWriter
    Inherits cGraphicFileWriter

    Private Sub Make2CLASSES(ByRef f2n As Integer)

            PrintLine(f2n, "  0") : PrintLine(f2n, "SECTION")

            PrintLine(f2n, "  2") : PrintLine(f2n, "CLASSES")

            ' Nothing is written between the section name and ENDSEC, so the section holds no
            ' class entries.
            PrintLine(f2n, "  0") : PrintLine(f2n, "ENDSEC")

    End Sub
End Class

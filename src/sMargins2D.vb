''' <summary>
''' Margins on the four sides of a rectangle or bounds: distances when Absolute, otherwise
''' fractions of the width (Left, Right) and height (Top, Bottom). See sRectangle2D.AdjustByMargins.
''' </summary>
Public Structure sMargins2D

    Public Left As Double
    Public Top As Double
    Public Right As Double
    Public Bottom As Double
    Public Absolute As Boolean

    ''' <summary>
    ''' In the order left, top, right, bottom, as Windows Forms' Padding.
    ''' </summary>
    Public Sub New(ByVal inLeft As Double, ByVal inTop As Double, ByVal inRight As Double, ByVal inBottom As Double, ByVal inAbsolute As Boolean)
        Left = inLeft
        Top = inTop
        Right = inRight
        Bottom = inBottom
        Absolute = inAbsolute
    End Sub

    ''' <summary>
    ''' One attribute line: L, T, R, B and Abs.
    ''' </summary>
    Public Function WriteAttributesToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer, ByVal inTag As String) As Boolean
        inFile.WriteAttributeLine(inTag, inTabs, "L", cApp.DblToStr(Left), "T", cApp.DblToStr(Top), _
                                  "R", cApp.DblToStr(Right), "B", cApp.DblToStr(Bottom), "Abs", Absolute.ToString)
        Return True
    End Function

End Structure

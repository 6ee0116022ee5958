''' <summary>
''' The moves (Dx, Dy), turn about Z in degrees (Rz) and scales (Sx, Sy) applied to a graphic object.
''' </summary>
Public Structure sTransforms2D

    Public Dx As Double
    Public Dy As Double
    Public Rz As Double
    Public Sx As Double
    Public Sy As Double

    ''' <summary>
    ''' One attribute line, Transforms2D, with Dx, Dy, Rz, Sx and Sy.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteAttributeLine("Transforms2D", inTabs, "Dx", cApp.DblToStr(Dx), "Dy", cApp.DblToStr(Dy), _
                                  "Rz", cApp.DblToStr(Rz), "Sx", cApp.DblToStr(Sx), "Sy", cApp.DblToStr(Sy))
        Return True
    End Function

End Structure

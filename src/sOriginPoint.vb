''' <summary>
''' A placement holding a translation, a rotation per axis, a normal and a scale, plus a UseNormal
''' flag. It is written out as an OriginPoint XML node with one attribute line per vector. Both
''' constructors set the scale to 1 on every axis and leave the normal at zero and UseNormal False.
''' The first constructor ignores its argument and zeroes position and rotation.
''' </summary>
Public Structure sOriginPoint
    Public Point As sPoint3D
    Public Rot As sPoint3D
    Public Normal As sPoint3D
    Public Scale As sPoint3D

    Public UseNormal As Boolean

    Public Sub New(ByVal inDef As Double)
        Point.X = 0
        Point.Y = 0
        Point.Z = 0

        Rot.X = 0
        Rot.Y = 0
        Rot.Z = 0

        Scale.X = 1#
        Scale.Y = 1#
        Scale.Z = 1#
    End Sub

    Public Sub New(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double, _
    ByVal inRX As Double, ByVal inRY As Double, ByVal inRZ As Double)
        Point.X = inX
        Point.Y = inY
        Point.Z = inZ

        Rot.X = inRX
        Rot.Y = inRY
        Rot.Z = inRZ

        Scale.X = 1#
        Scale.Y = 1#
        Scale.Z = 1#
    End Sub

    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean

        ' Values are formatted with Double.ToString, which follows the current culture's number
        ' format.
        inFile.WriteNodeStart("OriginPoint", inTabs)

        inFile.WriteAttributeLine("Translation", inTabs + 1, _
          "X", Point.X.ToString, _
          "Y", Point.Y.ToString, _
          "Z", Point.Z.ToString)

        inFile.WriteAttributeLine("Rotation", inTabs + 1, _
          "X", Rot.X.ToString, _
          "Y", Rot.Y.ToString, _
          "Z", Rot.Z.ToString)


        inFile.WriteAttributeLine("Normal", inTabs + 1, _
          "X", Normal.X.ToString, _
          "Y", Normal.Y.ToString, _
          "Z", Normal.Z.ToString)

        inFile.WriteAttributeLine("Scale", inTabs + 1, _
          "X", Scale.X.ToString, _
          "Y", Scale.Y.ToString, _
          "Z", Scale.Z.ToString)

        inFile.WriteNodeEnd("OriginPoint", inTabs)

    End Function

End Structure

''' <summary>
''' Holds one rebar polyline in 3D with its member type, location, detailing and model member IDs,
''' ID count and diameter. Duplicate copies the polyline through its own Duplicate and the other
''' fields by assignment.
''' </summary>
Public Structure sRebarPline3D
    Public PLine As sGMPline
    Public MembType As Rebar3DMemberType
    Public RebarLocation As Rebar3DLocation
    Public ModelMembID() As Integer
    Public ModelMembIDCount As Integer
    Public DetMembID As Integer
    Public Dia As Double
#Region "Class Methods"
    Public Function Duplicate() As sRebarPline3D
        'this function clones the object
        Duplicate = New sRebarPline3D
        Duplicate.PLine = PLine.Duplicate
        Duplicate.MembType = MembType
        Duplicate.DetMembID = DetMembID
        Duplicate.Dia = Dia
        Duplicate.MembType = MembType
        Duplicate.ModelMembID = ModelMembID
        Duplicate.RebarLocation = RebarLocation
        Duplicate.ModelMembIDCount = ModelMembIDCount
    End Function
#End Region

End Structure

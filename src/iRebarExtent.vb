''' <summary>
''' One placed set of bars (a strip, a rib run, a single bar or a set of stirrups) as the rebar
''' lists hold it. Distances are along the parent member; the callouts draw it in plan, section and
''' elevation. Reading and writing come from IXMLRead.
''' </summary>
Public Interface iRebarExtent
    Inherits IXMLRead

    Property ExtType() As String
    Property IDName() As String
    Property Tag() As String
    Property ParentTag() As String
    Property Alive() As Boolean
    Property HideInExtents() As Boolean
    Property LevelID() As Integer
    Property Origin() As sOriginPoint
    ReadOnly Property Bounds() As sBounds3D
    Property FlipX() As Boolean
    Property FlipY() As Boolean

    Property BarDesig() As String
    Property BarDia() As Double
    Property BarMark() As String
    Property BarMark2() As String
    Property BarPlace() As RebarPlacementCodes
    Property BarPlace2() As RebarPlacementCodes
    Default Property RebarParamValue(ByVal inID As String) As Double

    Function Duplicate() As iRebarExtent
    Function LocateInGlobal() As FunctionResponse
    Sub Move(ByVal inDX As Double, ByVal inDY As Double, ByVal inDZ As Double)
    Sub RotateZ(ByVal inRz As Double)
    Sub SetRotations(ByVal inRx As Double, ByVal inRy As Double, ByVal inRz As Double)
    Sub SetDistances(ByVal inX As Double)
    Sub SetDistances(ByVal inX As Double, ByVal inY As Double)
    Sub SetDistances(ByVal inX As Double, ByVal inY As Double, ByVal inZ As Double)
    Sub SetDistancesX1X2(ByVal inX1 As Double, ByVal inX2 As Double)
    Function SelectAtPoint(ByVal inX As Double, ByVal inY As Double) As Boolean

    Function AssignBarMark(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String
    Function AssignBarMark2(ByVal inDetObj As cDetailedObject, ByVal inNos As Integer) As String
    Function SynchoriseWithPrevious(ByVal inPrev As iRebarExtent) As FunctionResponse

    Function GetCalloutInPlan(ByVal inCallX As Double, ByVal inBarY As Double, ByVal inDy As Double, _
                              ByVal inLocation As SurfaceLocations, ByVal inLayerID As RebarStripLayerTypes) As sLineDotCall
    Function GetCalloutInSection(ByVal inVPlane As sPlane, ByVal inVDepth As Double, _
                                 ByVal inCallX As Double, ByVal inDx As Double, ByVal inDy As Double) As sLineDotCall
    Function GetCalloutInElevation(ByVal inCallX As Double, ByVal inDx As Double, _
                                   ByVal inDy As Double, ByVal inLocation As SurfaceLocations) As sLineDotCall
End Interface

'********************************************************************************
' Class: sTrapezoid
'
' Description: Simple structure for dealing with trapezoids
'
'********************************************************************************

Public Structure sTrapezoid

    ''' <summary>
    ''' Describes an isosceles trapezoid by its height and its top and bottom widths. ToPolygon
    ''' builds it as a closed five-point polygon centered on the origin, with the bottom edge at
    ''' -Height/2 and the last point repeating the first.
    ''' </summary>
    Public TopB As Double
    Public BotB As Double
    Public Height As Double

    Public Sub New(ByVal inH As Double, ByVal inTopB As Double, ByVal inBotB As Double)
        Height = inH
        TopB = inTopB
        BotB = inBotB
    End Sub

    Public Function ToPolygon() As sPolygon2D
        Dim MyPg As New sPolygon2D(5)

        MyPg.Points(1) = New sPoint2D(-0.5 * BotB, -0.5 * Height)
        MyPg.Points(2) = New sPoint2D(-0.5 * TopB, 0.5 * Height)
        MyPg.Points(3) = New sPoint2D(0.5 * TopB, 0.5 * Height)
        MyPg.Points(4) = New sPoint2D(0.5 * BotB, -0.5 * Height)
        MyPg.Points(5) = New sPoint2D(-0.5 * BotB, -0.5 * Height)

        Return MyPg
    End Function
End Structure

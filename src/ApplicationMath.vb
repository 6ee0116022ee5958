Public Structure sTolerences
    Public MousePickDevice As Double
    'Tolerance in pixels for searching for objects
    'at a given pick point.

    Public PointMerge As Double
    'Tolerance in model units for determining when
    'two points are the same.

    Public MousePickModel As Double
    'Tolerance in model units for searching for objects
    'at a given pick point.

    Public DoubleDigits As Integer
    'Number of digits to display for a double floating point
    'value in a dialog. This is the value used here and inside ZENLELIX's
    'class modules, NOT the value at ZentaTia.exe level!!!

    Public GDIShapeFactor As Double
    'Factor for converting from model units to points.

    Public MinDx As Double
    Public MinDy As Double
    Public MinLength As Double
    'Minimum values to be used when computing delta
    'X, delta Y, and length (specified in model units).

    Public MinMouseMove As Double
    'Minimum value for the change in two adjacent mouse
    'coordinate values that will operated on. Specified
    'in model units.

    Public LineIntersect As Double

    'Meshing Length
    Public MeshLength As Double

    Dim myTempPointMerge As Double
    ''' <summary>
    ''' Only one earlier value is kept, so a second SetPointMerge before ReSetPointMerge loses the
    ''' first original. Pair each call with exactly one ReSetPointMerge. Because this is a
    ''' structure, calling it on a copy leaves the original untouched.
    ''' </summary>
    Public Sub SetPointMerge(ByVal inTol As Double)
        'The original PointMerge value is stored and the input
        'PointMerge tolerence value is made active.

        myTempPointMerge = PointMerge
        PointMerge = inTol
    End Sub

    ''' <summary>
    ''' Without an earlier SetPointMerge, this sets PointMerge to 0, the default of the saved field.
    ''' </summary>
    Public Sub ReSetPointMerge()
        'The original PointMerge value is reset as active.
        'This undoes a previous SetPointMerge.

        PointMerge = myTempPointMerge
    End Sub
End Structure
Public Structure sMouseMovement
    Public Button As MouseButtons ' Used for storing which button is pressed
    '.... when the mouse is moved and sent to the MakeMove subroutine in the
    'viewer.

    Public DownX As Double
    Public DownY As Double
    'X,Y Location where the button was pressed

    Public OldX As Double
    Public OldY As Double
    'Previous X,Y mouse click location
    '.. for computing deltas.

    Public X As Double
    Public Y As Double
    'Current X,Y mouse click location

    Public XRaw As Double
    Public YRaw As Double
    'X/Y Location with no snap-correction

    Public UpX As Double
    Public UpY As Double
    'X/Y Location where button was let go

    Public SnapIsOn As Boolean
    'Flag denoting whether or not the grid snap is on.

    Public Viewer As cGraphicViewerGDI
    'Graphic viewer object used for getting snap X and Y values.

    Public Key As Keys
    'Key pressed at time of mouse move

    Public Tag As Double
    'Extra tag used for identifying types of movement

    Public Sub New(ByVal inDnX As Double, ByVal inDnY As Double, _
                ByVal inButton As MouseButtons)
        ' Only the down point and the button are set. Every other field starts at 0, and Viewer
        ' starts as Nothing.
        DownX = inDnX
        DownY = inDnY
        Button = inButton
    End Sub

    Public Function DeltaX() As Double
        DeltaX = X - OldX
    End Function

    Public Function DeltaY() As Double
        DeltaY = Y - OldY
    End Function

    Public Function DeltaX(ByVal inX As Double) As Double
        'Makes sure that the graph is rounded to the
        'snap interval.

        Dim deltX As Double

        ' This starts from XRaw, not the snapped X, so the pointer's own snap does not add to the
        ' snapped position. The result is a step: inX plus the result equals the snapped position.
        deltX = XRaw - OldX
        DeltaX = inX + deltX
        ' Viewer must be set whenever SnapIsOn is True. SnapX and SnapY need it in every case.
        If Me.SnapIsOn Then
            DeltaX = Viewer.SnapXToGrid(DeltaX)
        End If

        DeltaX = DeltaX - inX
    End Function

    Public Function DeltaY(ByVal inY As Double) As Double
        'Makes sure that the graph is rounded to the
        'snap interval.

        Dim deltY As Double

        deltY = YRaw - OldY
        DeltaY = inY + deltY
        If Me.SnapIsOn Then
            DeltaY = Viewer.SnapYToGrid(DeltaY)
        End If

        DeltaY = DeltaY - inY
    End Function

    Public Function SnapX(ByVal inX As Double) As Double
        SnapX = Me.Viewer.SnapXToGrid(inX)
    End Function

    Public Function SnapY(ByVal inY As Double) As Double
        SnapY = Me.Viewer.SnapYToGrid(inY)
    End Function
End Structure

' A slab detailed object that carries slab tolerances, plan-view bounds and slab preferences. Most
' of its members are overridable hooks that do nothing or return their type's default at this
' level.
Option Compare Text
Public Class cDetObjectSlab
	Inherits cDetailedObject
	''' <summary>
	''' Each slab starts with the application's main slab tolerances, taken when the object is
	''' built, and DetailingTol reads and replaces them.
	''' </summary>
	Protected myDetTol As sDetTolSlabs = cAppDet.PrefMain.Tol.Slabs
	''' <summary>
	''' This is the plan-view extent that PlanViewBounds returns as it stands.
	''' </summary>
	Protected myPlanViewBounds As sBounds2D
    Protected myDetPref As sDOPrefSlab
	Public Sub New()
		MyBase.New()

	End Sub
    Public Sub New(ByVal inCap As String)
        MyBase.New()
        Me.Caption = inCap
    End Sub

    Public Property DetailingTol() As sDetTolSlabs
        Get
            DetailingTol = myDetTol
        End Get
        Set(ByVal Value As sDetTolSlabs)
            myDetTol = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the base class's myMatProps, so this property and GetMatProps share one
    ''' value.
    ''' </summary>
    Public Property MatProps() As sMatPropRC
        Get
            MatProps = myMatProps
        End Get
        Set(ByVal Value As sMatPropRC)
            myMatProps = Value
        End Set
    End Property

    ''' <summary>
    ''' Here the getter gives Nothing and the setter discards the value, so only an override stores
    ''' a slab object.
    ''' </summary>
    Public Overridable Property SDSlabObject() As sSDSlabObject
        Get
            Return Nothing
        End Get
        Set(ByVal Value As sSDSlabObject)

        End Set
    End Property
    Public Overridable Function GenerateRebarPlanForEditing() As FunctionResponse

    End Function
    Public Overridable Function UpdateRebarsAfterEditing() As FunctionResponse

    End Function
    Public Overridable Function UpdateRebarsAfterEditingCancelled() As FunctionResponse

    End Function
    ''' <summary>
    ''' This gives Nothing at this level, so callers must allow for there being no current region.
    ''' </summary>
    Public Overridable ReadOnly Property CurrentDetRegion() As cDetRegionSlab
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable Function GetDetRegions() As sDetailRegions

    End Function
    Public Overridable Function GetProvidedReinforcement(ByVal inX As Double, ByVal inY As Double) As sSlabProvidedReinf

    End Function
    Public Overridable Function GetDetRegionList(ByVal inZeroBased As Boolean, ByVal inLayer As RebarStripLayerTypes) As sSelectableList

    End Function
    Public Overridable Sub SetDetRegion(ByVal inIndex As Integer)

    End Sub
    ''' <summary>
    ''' Returns False here, as an empty Boolean function does, and leaves outDetQuad untouched.
    ''' </summary>
    Public Overridable Function CheckAndGetDetQuadsOnRight(ByVal inDetQuad As sDetailTrapezoid, ByVal outDetQuad As sDetailTrapezoids) As Boolean

    End Function
    Public Overridable Function CheckAndGetDetQuadsOnLeft(ByVal inDetQuad As sDetailTrapezoid, ByVal outDetQuad As sDetailTrapezoids) As Boolean

    End Function
    Public Overridable Function PlanViewBounds() As sBounds2D
        Return myPlanViewBounds
    End Function

    Public Overridable ReadOnly Property DetPref() As sDOPrefSlab
        Get
            Return myDetPref
        End Get
    End Property

    Public Overridable Function SynchronizeWithPrevious(ByVal inObj As cDetObjectSlab) As FunctionResponse

    End Function

    ''' <summary>
    ''' The three overloads take a strip with distances, a strip with X and Y coordinates, or
    ''' coordinates alone, and here each returns its type's default.
    ''' </summary>
    Public Overridable Function GetRebarStripAstPoints(ByVal inStripID As Integer, ByVal inDist() As Double) As sSDAstPointsTB

    End Function
    Public Overridable Function GetRebarStripAstPoints(ByVal inStripID As Integer, ByVal inX() As Double, ByVal inY() As Double) As sSDAstPointsTB

    End Function
    Public Overridable Function GetRebarAstPoints(ByVal inX() As Double, ByVal inY() As Double) As sSDAstPointsTB

    End Function

    ''' <summary>
    ''' Overrides the base hover handler with no action, so hovering over a slab changes nothing at
    ''' this level.
    ''' </summary>
    Public Overrides Sub OnMouseHover(ByRef inArgs As sMouseMovement, ByVal inDrawMode As GrViewerModes)

    End Sub

	Public Overridable Sub UpdatedComputedAstProfile()

	End Sub

End Class

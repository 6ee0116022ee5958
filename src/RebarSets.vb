Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports CSINAControls
''' <summary>
''' Holds the parts of a bar callout as text; the constructor stores the given callout in Barcall
''' and leaves every other field Nothing.
''' </summary>
Public Structure sRebarCallParts
    Dim Barcall, BarSize, Nbars, Spacing, Mark As String
    Dim Sufix, Prefix As String
    Public Sub Parse()
    End Sub
    Public Sub New(ByVal inBarCall As String)
        Me.Barcall = inBarCall.Clone

    End Sub
End Structure
Public Structure sRebarCSI
    Public Name As String
    Public Alive As Boolean
    Public Area As Double           'in square in
    Public Diameter As Double       ' in nominal diameter in
    Public UnitType As Integer      ' 0= in's, 1=mm 2=no good units (u in name)
    Public RType As RebarSetTypesZENLELIX
    ''' <summary>
    ''' Builds a new structure with each of the six fields set from this one; SortByArea uses it
    ''' when swapping entries.
    ''' </summary>
    Public Function Duplicate() As sRebarCSI
        Dim obj As New sRebarCSI
        obj.Name = Me.Name
        obj.Alive = Me.Alive
        obj.Area = Me.Area
        obj.Diameter = Me.Diameter
        obj.UnitType = Me.UnitType
        obj.RType = Me.RType
        Duplicate = obj
    End Function
End Structure
Public Structure sRebarSetZENLELIX
    Public BarSizes() As sRebarCSI
    Public NumberBarSizes As Integer
    Public NumberBarTypes As Integer
    Public BarSizeTypes() As String
    Public BarSamples() As String   'Sample BarCallout
    Public BarSizeTypeUnit() As Integer
    Public TotalBarSizes As Integer     'includes inBarSizes + SizeTypes
    ''' <summary>
    ''' Bubble sort of BarSizes(1) through BarSizes(NumberBarSizes) by Area, ascending unless
    ''' Descending is True; BarSizes(0) is never touched.
    ''' </summary>
    Public Sub SortByArea(Optional ByRef Descending As Boolean = False)
        Dim TempB As sRebarCSI
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim LSwitch As Double
        Dim LCompare As Double
        I = Me.NumberBarSizes
        Do
            K = I - 1
            I = 0
            For J = 1 To K
                TempB = BarSizes(J).Duplicate
                LSwitch = TempB.Area
                ' Example, ascending with areas 0.6, 0.2, 0.4: the first pass swaps at J=1 and J=2
                ' to give 0.2, 0.4, 0.6 with I=2, then the next pass checks only J=1 and stops.
                LCompare = BarSizes(J + 1).Area
                ' The comparison binds before Xor, so Descending inverts the test.
                If LSwitch > LCompare Xor Descending Then
                    BarSizes(J) = BarSizes(J + 1).Duplicate
                    BarSizes(J + 1) = TempB.Duplicate
                    I = J
                End If
            Next
        Loop While I <> 0
    End Sub
    Public Function GetBarNames(ByVal inZeroBAsed As Boolean) As String()
        Dim I As Integer
        Dim inBar As Integer
        inBar = 0
        If inZeroBAsed Then inBar = 1
        Dim Names() As String
        ' BarSizes is read 1-based. With 3 sizes, zero-based gives Names(0..2); otherwise
        ' Names(0..3), with Names(0) left Nothing.
        ReDim Names(NumberBarSizes - inBar)
        ' Reads BarSizes from index 1, so BarSizes(0) is skipped here as in SortByArea.
        For I = 1 To NumberBarSizes
            Names(I - inBar) = BarSizes(I).Name
        Next
        GetBarNames = Names
    End Function
End Structure

''' <summary>
''' Compares itself with another object and gives an ObjectCompareResults value (CompareTo, from
''' IComparable).
''' </summary>
Public Interface iCompare
    Inherits IComparable
End Interface

' Shared helpers used across the program. They write a form's control tree to XML through
' cXMLFile, edit and de-duplicate 1-based Double arrays, compute angles, convert between delimited
' strings and arrays, format property-grid values, convert colors, do arc and chord geometry, and
' set the screen DPI scale. Most array helpers treat index 0 as unused and keep data from index 1
' up to the upper bound. Option Compare Text makes every string comparison in the module
' case-insensitive, including the Select Case string matches in FormatProp. InitializeDPIScale
' must run before dpi_ScaleX and dpi_ScaleY are read, because both stay 0 until then.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports CSINAControls


Module modGeneral
#Region "DLL Imports"
    Declare Function GetDC Lib "USER32" Alias "GetDC" (ByVal hWnd As Integer) As Integer
    Declare Function GetDeviceCaps Lib "gdi32" (ByVal hDC As Integer, ByVal iCapabilitiy As Integer) As Integer
    Declare Function ReleaseDC Lib "USER32" Alias "ReleaseDC" (ByVal hWnd As Integer, ByVal hDC As Integer) As Integer

#End Region

    ''' <summary>
    ''' Screen scale factors relative to 96 dpi, filled by InitializeDPIScale; they read 0 until
    ''' that runs.
    ''' </summary>
    Public dpi_ScaleX As Double
    Public dpi_ScaleY As Double

    ''' <summary>
    ''' Writes a Preference root node with the form caption, the form name as EnumType and the form
    ''' size. Each top-level control is then written as a SubPref node at indent level 1, and
    ''' WriteControlToXML recurses into its children.
    ''' </summary>
    Public Function WriteFormControlsToXML(ByVal inForm As Form, ByVal inFile As String) As FunctionResponse

        'First open an XML file and write the file start
        Dim outXML As New cXMLFile(inFile, OpenMode.Output)
        outXML.WriteNodeStart("Preference", 0)
        outXML.WriteValueLine("FormCaption", inForm.Text, 1)
        outXML.WriteValueLine("EnumType", inForm.Name, 1)
        outXML.WriteValueLine("CreateControls", "true", 1)
        outXML.WriteAttributeLine("Size", 1, New String() {"W", inForm.Width.ToString, "H", inForm.Height.ToString})

        'Write each of the form controls
        Dim indx As Integer
        For indx = 0 To inForm.Controls.Count - 1
            ' Each child subtree is written in full before the next sibling, so the XML nesting
            ' follows the control hierarchy.
            WriteControlToXML(inForm.Controls.Item(indx), outXML, 1, "SubPref")
        Next 'indx

        'Write the end of the file
        outXML.WriteNodeEnd("Preference", 0)
        outXML.CloseFile()
    End Function

    ''' <summary>
    ''' Writes one control as an inTag node: its type name, name, text, location and size, then its
    ''' children one indent level deeper. The Text value is written twice, once as Text and once as
    ''' Desc.
    ''' </summary>
    Public Function WriteControlToXML(ByVal inCtrl As Control, _
                                      ByVal inXML As cXMLFile, _
                                      ByVal inTab As Integer, _
                                      ByVal inTag As String)

        inXML.WriteNodeStart(inTag, inTab)
        inXML.WriteValueLine("ClassName", inCtrl.GetType.Name, inTab + 1)
        inXML.WriteValueLine("IDName", inCtrl.Name, inTab + 1)
        inXML.WriteValueLine("Text", inCtrl.Text, inTab + 1)
        inXML.WriteValueLine("Desc", inCtrl.Text, inTab + 1)
        inXML.WriteAttributeLine("Location", inTab + 1, New String() {"X", inCtrl.Left.ToString, "Y", inCtrl.Top.ToString})
        inXML.WriteAttributeLine("Size", inTab + 1, New String() {"W", inCtrl.Width.ToString, "H", inCtrl.Height.ToString})

        Dim indx As Integer
        For indx = 0 To inCtrl.Controls.Count - 1
            ' Child controls are always tagged SubPref, whatever tag the parent used.
            WriteControlToXML(inCtrl.Controls.Item(indx), inXML, inTab + 1, "SubPref")
        Next indx

        inXML.WriteNodeEnd(inTag, inTab)
    End Function

#Region "Array Modifiers"
#Region "Dimension1"
#Region "Double"
    ''' <summary>
    ''' Joins two 1-based arrays; index 0 of each input is skipped. The result has upper bound max1
    ''' + max2 and an unused slot 0. For example, {_,1,2} and {_,3} give {0,1,2,3}.
    ''' </summary>
    Public Function AddArrays(ByVal inAr1() As Double, _
                              ByVal inAr2() As Double) As Double()

        Dim indx As Integer
        Dim max1 As Integer = inAr1.GetUpperBound(0)
        Dim max2 As Integer = inAr2.GetUpperBound(0)

        Dim outAr(max1 + max2) As Double
        For indx = 1 To max1
            outAr(indx) = inAr1(indx)
        Next indx

        For indx = 1 To max2
            outAr(max1 + indx) = inAr2(indx)
        Next indx

        AddArrays = outAr
    End Function

    ''' <summary>
    ''' Removes values that match within cApp.Tol.PointMerge. Index 0 is ignored and the result
    ''' stays 1-based, sized to the number of values kept.
    ''' </summary>
    Public Function RemoveDuplicatesFromArray(ByVal inAr() As Double, _
                                              Optional ByVal IsSorted As Boolean = True) As Double()

        Dim iCur As Integer
        Dim max As Integer = inAr.GetUpperBound(0)
        Dim outAr(max) As Double


        ' An upper bound of 0 or 1 holds at most one used value, so a copy is returned unchanged.
        If max <= 1 Then
            outAr = CType(inAr.Clone(), Double())
        Else
            If IsSorted Then
                outAr(1) = inAr(1)
                iCur = 1

                For indx = 2 To max
                    ' In sorted mode each input is compared only with the last value kept, not
                    ' with the previous input. With a tolerance of 0.001, the input 1, 1.0008,
                    ' 1.0016 keeps 1 and 1.0016, because 1.0016 is 0.0016 from the kept 1.
                    If Not cApp.IsEqual(outAr(iCur), inAr(indx), cApp.Tol.PointMerge) Then
                        iCur = iCur + 1
                        outAr(iCur) = inAr(indx)
                    End If
                Next 'indx

                ' Shrinks the array to the iCur kept values; Preserve keeps them in place.
                ReDim Preserve outAr(iCur)
            Else
                outAr(1) = inAr(1)
                iCur = 1

                For indx = 2 To max
                    ' Unsorted input: each value is compared with every value kept so far.
                    Dim isDup As Boolean = False
                    ' Every kept value is checked, so near-equal values need not be adjacent. The
                    ' cost grows with the square of the array length.
                    For jndx = 1 To iCur
                        If cApp.IsEqual(outAr(jndx), inAr(indx), cApp.Tol.PointMerge) Then isDup = True
                    Next 'jndx
                    If Not isDup Then
                        iCur = iCur + 1
                        outAr(iCur) = inAr(indx)
                    End If
                Next 'indx

                ReDim Preserve outAr(iCur)
            End If
        End If

        RemoveDuplicatesFromArray = outAr
    End Function

    Public Function InsertItemInArray(ByVal inAr() As Double, _
                                      ByVal Index As Integer, _
                                      ByVal inVal As Double)
    End Function

#End Region

    ''' <summary>
    ''' Removes exact duplicates from any one-dimensional array and keeps the first occurrence of
    ''' each value in its original order. Matching uses Equals and GetHashCode through the
    ''' Hashtable, with no tolerance. Elements must not be Nothing, because Hashtable rejects null
    ''' keys.
    ''' </summary>
    Public Function DeleteDuplicates(ByVal arr As Array) As Array
        If arr.Rank <> 1 Then
            Throw New ArgumentException _
               ("Multiple-dimension arrays are not supported")
        End If
        ' The capacity of twice the length leaves room so the table does not have to grow while
        ' items are added.
        Dim table As Hashtable _
             = New Hashtable(arr.Length * 2)

        Dim item As Object
        Dim list As ArrayList = New ArrayList
        For Each item In arr
            If Not table.Contains(item) Then
                list.Add(item)
                table.Add(item, Nothing)
            End If
        Next

        ' ToArray with the source element type returns an array of the same type as the input, for
        ' example Double() rather than Object().
        Return list.ToArray(arr.GetType.GetElementType)
    End Function
#End Region

#End Region

#Region "Math"

    ''' <summary>
    ''' When both differences are 0, the xDiff test first sets PI/2 and the yDiff test then
    ''' overwrites it with 0, so 0 is returned.
    ''' </summary>
    Public Function CalculateAngle2D(ByVal xDiff As Double, _
                    ByVal yDiff As Double) As Double
        'Inputs: xDiff, difference in X
        '        yDiff, difference in x
        '
        'Output: Angle in radians from the positive X axis,
        '       in the range of 0 to 2PI (counter-
        '       clockwise direction). If xDiff is and
        '       yDiff is 0, then 0 is returned.
        '
        '
        'Declare variables.
        Dim x As Double

        If xDiff = 0 Then
            If yDiff >= 0 Then
                x = Math.PI / 2
            Else
                x = 3 * Math.PI / 2
            End If
        End If

        If yDiff = 0 Then
            If xDiff >= 0 Then
                x = 0
            Else
                x = Math.PI
            End If
        End If

        If xDiff <> 0 And yDiff <> 0 Then
            ' Atan alone only returns values between -PI/2 and PI/2, so the signs pick the
            ' quadrant. For xDiff = -1 and yDiff = 1, Atan gives -PI/4; its absolute value is
            ' PI/4, and PI - PI/4 = 3PI/4.
            x = Math.Atan(yDiff / xDiff)

            'On first quadrant; add nothing
            If xDiff > 0 And yDiff > 0 Then x = Math.Abs(x)

            'On second quadrant; add PI
            If xDiff < 0 And yDiff > 0 Then x = Math.PI - Math.Abs(x)

            'On third quadrant; add PI
            If xDiff < 0 And yDiff < 0 Then x = Math.PI + Math.Abs(x)

            'On fourth quadrant; add 2PI
            If xDiff > 0 And yDiff < 0 Then x = 2 * Math.PI - Math.Abs(x)
        End If

        CalculateAngle2D = x

    End Function

#End Region

#Region "String Functions"
    ''' <summary>
    ''' Joins elements 1 through the upper bound with inSep between them, each formatted by
    ''' cApp.DblToStr. For {_,1,2,3} and "," the result is those three values separated by commas.
    ''' </summary>
    Public Function ConvertArrayToList(ByVal inAr() As Double, _
                                       ByVal inSep As String) As String
        'This function takes in a dimension 1 array, and converts it
        'to a delimited list (or single string) of values separated by inSep.

        Dim max As Integer
        Dim curStr As String = ""

        If inAr IsNot Nothing Then
            max = inAr.GetUpperBound(0)

            For indx = 1 To max - 1
                curStr = curStr & cApp.DblToStr(inAr(indx)) & inSep
            Next 'indx

            curStr = curStr & cApp.DblToStr(inAr(max))

            ConvertArrayToList = curStr
        Else
            'no valid input array - do nothing
            ConvertArrayToList = ""
        End If
    End Function

    ''' <summary>
    ''' Splits on any single character found in inSep, not on inSep as a whole string. Each piece is
    ''' converted to Double by implicit conversion. For "1.5,2" the result is {0,1.5,2} with upper
    ''' bound 2. An empty list returns a one-element array holding 0.
    ''' </summary>
    Public Function GetDblArrayFromList(ByVal inList As String, _
                                        ByVal inSep As String) As Double()
        'This subroutine will pull a 1 dimensional array of Double values
        'from an input string. Values in the string are
        'separated by the inSep

        Dim outAr(0) As Double
        Dim indx As Integer
        If inList <> "" Then
            Dim vals() As String = inList.Split(inSep.ToCharArray)
            Dim Count As Integer = vals.GetUpperBound(0)

            'Initialize the return array
            ReDim outAr(Count + 1)

            For indx = 0 To Count
                outAr(indx + 1) = vals(indx)
            Next

        End If

        GetDblArrayFromList = outAr
    End Function

    ''' <summary>
    ''' Parses a list of non-negative integers separated by spaces or commas, where a slash expands
    ''' a range from the previous value. The values fill index 1 upward and index 0 stays 0. For
    ''' "1,3/5 8" the result is {0,1,3,4,5,8}.
    ''' </summary>
    Public Function ParseListToArray(ByRef given1 As String) As Integer()
        'returns the values contained therein as an array of values.

        'Parses the members of a string and returns the integer value of each member
        '      Inputs: given1 - String to be parsed
        '      Output: Integer array of the values found

        Dim N As Integer
        Dim j As Integer
        Dim limit As Integer
        Dim strChar As String
        Dim newString As String
        Dim strNum As String
        Dim k As Integer
        Dim lowValue As Integer
        Dim highValue As Integer
        Dim nextnum As Integer
        Dim num As Integer
        Dim Count As Integer
        Dim long_Renamed() As Integer

        ' N is never assigned, so the array starts with upper bound 0 and grows one slot per value
        ' found.
        ReDim long_Renamed(N)

        ' The appended space makes every number and range end at a space. The range scan below
        ' stops only at a space and relies on this.
        newString = RTrim$(given1) & " "
        Dim FinalValue As Integer = 0

        If newString <> "" Then
            'Get length of string
            limit = Len(newString)

            'Check each character
            For j = 1 To limit
                strChar = Mid$(newString, j, 1)
                Select Case Asc(strChar)
                    ' The allowed codes are space, comma, slash and the digits 0 to 9. Any other
                    ' character ends the parse at once and returns the still-empty array, so a
                    ' dash never reaches the range branch below.
                    Case 32, 44, 47, 48, 49, 50, 51, 52, 53, _
                                54, 55, 56, 57
                        'OK
                    Case Else
                        FinalValue = -1
                        ParseListToArray = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(long_Renamed)
                        Exit Function
                End Select 'Asc(strChar)
            Next 'j

            'OK, start processing values
            k = k + 1
            Count = 1

            While k <= limit
                strChar = Mid$(newString, k, 1)

                Select Case Asc(strChar)
                    Case 32, 44
                        k = k + 1
                    ' A number runs until a space, slash or comma, or past the end of the string.
                    ' Val turns its digits into the value.
                    Case 48, 49, 50, 51, 52, 53, 54, 55, 56, 57
                        'value found....
                        'find end of value
                        j = k
                        Do
                            j = j + 1
                            strChar = Mid$(newString, j, 1)
                        Loop Until strChar = " " Or strChar = "/" Or strChar = "," Or j > limit

                        lowValue = j - k
                        strNum = Mid$(newString, k, lowValue)
                        num = Val(strNum)

                        'OK...value found in String
                        'Check if array needs to be resized
                        If UBound(long_Renamed) < Count Then
                            ReDim Preserve long_Renamed(Count)
                        End If
                        long_Renamed(Count) = num
                        Count = Count + 1 'count

                        k = j
                    ' The range end is the text from just after the slash up to the next space.
                    ' Values from the previous entry plus 1 through that end are appended. If the
                    ' range comes first, the previous entry is slot 0, so "/3" yields 1, 2 and 3.
                    Case 45, 47
                        ''Range found...
                        'find end of range
                        j = k
                        Do
                            j = j + 1
                            strChar = Mid$(newString, j, 1)
                        Loop Until strChar = " "
                        lowValue = j - (k + 1)
                        strNum = Mid$(newString, k + 1, lowValue)

                        'previous value
                        highValue = long_Renamed(Count - 1)

                        'get end of range value
                        nextnum = Val(strNum)

                        For num = highValue + 1 To nextnum
                            'OK...new value found in String
                            'Check if array needs to be resized
                            If UBound(long_Renamed) < Count Then
                                ReDim Preserve long_Renamed(Count)
                            End If
                            long_Renamed(Count) = num
                            Count = Count + 1
                        Next 'num
                        k = j
                    Case Else
                        FinalValue = -1
                        ParseListToArray = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(long_Renamed)
                        Exit Function
                End Select 'Asc(strChar)
            End While

            FinalValue = Count - 1
        End If

        ParseListToArray = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(long_Renamed)
    End Function

#End Region

#Region "Angle and Length Conversions"

    ''' <summary>
    ''' Angles are in degrees. Exact multiples of 90 get exact cosines and sines, with no leftover
    ''' like 6E-17 from the trig functions. The Double match is exact, so 90.0000001 takes the trig
    ''' branch.
    ''' </summary>
    Public Function DirectionCosinesForAngle( _
                ByRef inAng As Double, _
                ByRef outCX As Double, _
                ByRef outCY As Double)
        'This subroutine takes an angle and returns the Cos and sin of the angle

        Select Case inAng
            Case 0, 360
                outCX = 1
                outCY = 0
            Case 90
                outCX = 0
                outCY = 1
            Case 180
                outCX = -1
                outCY = 0
            Case 270
                outCX = 0
                outCY = -1
            Case Else
                outCX = Math.Cos(cApp.DegToRadDouble(inAng))
                outCY = Math.Sin(cApp.DegToRadDouble(inAng))
        End Select
    End Function

    ''' <summary>
    ''' Rounds X1 to the nearest multiple of inDiv; a remainder of exactly half goes down. For 7 and
    ''' 5 the remainder 2 gives 5; for 8 the remainder 3 gives 10. For -7, FPMod gives 3, so the
    ''' result is (-2 + 1) * 5 = -5.
    ''' </summary>
    Public Function SnapToDivision(ByRef X1 As Double, _
            ByRef inDiv As Double) As Double

        ' The remainder is held as a Single, so it keeps only single precision before the
        ' comparison with half the division.
        Dim remain As Single
        remain = FPMod(X1, inDiv)
        If remain > (inDiv / 2) Then
            SnapToDivision = (Int(X1 / inDiv) + 1) * inDiv
        Else
            SnapToDivision = Int(X1 / inDiv) * inDiv
        End If
    End Function

    ''' <summary>
    ''' Int rounds toward negative infinity, so the result takes the sign of inDiv. FPMod(-1, 3) =
    ''' -1 - (-1 * 3) = 2.
    ''' </summary>
    Public Function FPMod(ByRef inMain As Double, _
        ByRef inDiv As Double) As Double
        'finds the mod (remainder) of a floating
        'point mod. For example 5.3 / 3 = 1.8.
        'fpmod(5.3, 3) = .3

        FPMod = inMain - (Int(inMain / inDiv) * inDiv)
    End Function

#End Region

#Region "Property Grid Functions"

    ''' <summary>
    ''' Leaves 40 pixels aside and splits the rest 60/40 between columns 1 and 2. A 240-pixel grid
    ''' gives 120 and 80. Column 0 is left as it is.
    ''' </summary>
    Public Function InitializePropGrid(ByVal inGrid As ZENLELIXGridEditor) As FunctionResponse
        With inGrid
            Dim Width As Double = .Width - 40
            .Columns.Item(1).Width = 0.6 * Width
            .Columns.Item(2).Width = 0.4 * Width
        End With
    End Function

    Public Function AddRowToPropGrid(ByVal inGrid As ZENLELIXGridEditor, _
                         ByRef inRow As Integer, _
                         ByVal inDat1 As Object, _
                         ByVal inDat2 As Object, _
                         Optional ByVal AllowEdit As Boolean = True, _
                         Optional ByVal IsNode As Boolean = False, _
                         Optional ByVal Level As Integer = 0, _
                         Optional ByVal IsCollapse As Boolean = True) As FunctionResponse

    End Function

    ''' <summary>
    ''' Numeric types go through CSng and "####0.00", which keeps at least one integer digit and two
    ''' decimals, so 3.14159 becomes 3.14. RebarAreaPerL keeps three decimals.
    ''' </summary>
    Public Function FormatProp(ByVal inVal As Object, ByVal inType As DataTypes, Optional ByVal isConvertUnits As Boolean = False, Optional ByVal inAddUnits As Boolean = False) As String
        Select Case inType
            Case DataTypes.GenString
                FormatProp = CStr(inVal)
            Case DataTypes.Length
                FormatProp = Format(CSng(inVal), "####0.00")
            Case DataTypes.Stress
                FormatProp = Format(CSng(inVal), "####0.00")
            Case DataTypes.XSSize
                FormatProp = Format(CSng(inVal), "####0.00")
            Case DataTypes.Angle
                FormatProp = Format(CSng(inVal), "####0.00") & " Deg"
            Case DataTypes.YesNo
                ' Option Compare Text makes these matches case-insensitive, so "yes" and "true"
                ' also give Yes. "-1" is the numeric form of True; every other value gives No.
                Select Case CStr(inVal)
                    Case "Yes", "YES", "Y", "-1", "True", "TRUE"
                        FormatProp = "Yes"
                    Case Else
                        FormatProp = "No"
                End Select
            Case DataTypes.RebarArea
                FormatProp = Format(CSng(inVal), "####0.00")
            Case DataTypes.RebarAreaPerL
                FormatProp = Format(CSng(inVal), "##0.000")
            Case Else
                FormatProp = CStr(inVal)
        End Select
    End Function

    ''' <summary>
    ''' Same formatting as the DataTypes overload, with the type given by its name. Option Compare
    ''' Text also makes the type-name match case-insensitive.
    ''' </summary>
    Public Function FormatProp(ByVal inVal As Object, ByVal inType As String, Optional ByVal isConvertUnits As Boolean = False, Optional ByVal inAddUnits As Boolean = False) As String
        Select Case inType
            Case "GenString"
                FormatProp = CStr(inVal)
            Case "Length"
                FormatProp = Format(CSng(inVal), "####0.00")
            Case "Stress"
                FormatProp = Format(CSng(inVal), "####0.00")
            Case "XSSize"
                FormatProp = Format(CSng(inVal), "####0.00")
            Case "Angle"
                FormatProp = Format(CSng(inVal), "####0.00") & " Deg"
            Case "YesNo"
                Select Case CStr(inVal)
                    Case "Yes", "YES", "Y", "-1", "True", "TRUE"
                        FormatProp = "Yes"
                    Case Else
                        FormatProp = "No"
                End Select
            Case "RebarArea"
                FormatProp = Format(CSng(inVal), "####0.00")
            Case "RebarAreaPerL"
                FormatProp = Format(CSng(inVal), "##0.000")
            Case Else
                FormatProp = CStr(inVal)
        End Select
    End Function

    Public Function FormatData(ByVal inVal As Double, ByVal inType As DataTypes) As String

    End Function

    ''' <summary>
    ''' Reads a grid cell as text. For Length, XSSize and Angle an empty cell becomes "0", so a
    ''' later numeric conversion has a number to work with. Other types return the text unchanged,
    ''' even when it is empty.
    ''' </summary>
    Public Function FromFlexGrid(ByVal inGrid As ZENLELIXGridEditor, ByVal inRow As Integer, ByVal inCol As Integer, ByVal inType As DataTypes) As String
        Dim outStr As String = CStr(inGrid.ItemVal(inRow, inCol))
        Select Case inType
            Case DataTypes.GenString
                FromFlexGrid = outStr
            Case DataTypes.Length
                If outStr = "" Then outStr = "0"
                FromFlexGrid = outStr
            Case DataTypes.XSSize
                If outStr = "" Then outStr = "0"
                FromFlexGrid = outStr
            Case DataTypes.Angle
                If outStr = "" Then outStr = "0"
                FromFlexGrid = outStr
            Case Else
                FromFlexGrid = outStr
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Splits a color packed as R + G*256 + B*65536; the results come back through the ByRef
    ''' arguments. For 16744512, B = 255, the remainder 32832 gives G = 128 and R = 64.
    ''' </summary>
    Public Function ColorToRGB(ByVal inClr As Integer, ByRef outR As Integer, _
                                ByRef outG As Integer, ByRef outB As Integer) As Boolean

        outB = inClr \ 65536
        outG = (inClr Mod 65536) \ 256
        outR = (inClr Mod 65536) Mod 256

    End Function

    Public Function DegToRad(ByVal inAng As Double) As Double
        'converts an angle in degrees to an angle in radians
        DegToRad = inAng / (180 / System.Math.PI)
        Exit Function
    End Function
    Public Function RadToDeg(ByVal inAng As Double) As Double
        'converts an angle in radians to an angle in degrees
        RadToDeg = inAng * (180 / System.Math.PI)
        Exit Function
    End Function

    ''' <summary>
    ''' Takes the radius and the chord length and returns the arc height above the chord. B/(2R) is
    ''' the sine of the half angle, and Atan(p/Sqrt(1-p²)) is its arcsine. For R = 10 and B = 10 the
    ''' half angle is PI/6, so the height is 10*(1 - 0.866) = 1.34. A chord longer than 2R gives
    ''' NaN.
    ''' </summary>
    Public Function ChordHeightForRB(ByVal inR As Double, ByVal inB As Double) As Double
        Dim incAngle As Double
        Dim PrimaryValue As Double

        PrimaryValue = inB / (2 * inR)
        incAngle = 2 * Math.Atan(PrimaryValue / Math.Sqrt(1 - (PrimaryValue * PrimaryValue)))

        ChordHeightForRB = inR * (1 - System.Math.Cos((incAngle / 2)))
    End Function
    ''' <summary>
    ''' Same arcsine step as ChordHeightForRB; returns the full angle in radians that the chord
    ''' subtends. R = 10 and B = 10 give PI/3.
    ''' </summary>
    Public Function ChordAngleForRB(ByVal inR As Double, ByVal inB As Double) As Double
        Dim incAngle As Double
        Dim PrimaryValue As Double

        PrimaryValue = inB / (2 * inR)
        incAngle = 2 * Math.Atan(PrimaryValue / Math.Sqrt(1 - (PrimaryValue * PrimaryValue)))

        ChordAngleForRB = incAngle
    End Function
    ''' <summary>
    ''' Inverse of ChordHeightForRB: R = (h² + B²/4) / (2h). B = 10 and h = 1.34 give about 10. A
    ''' height of half the chord is a semicircle, and the formula also yields B/2 there. A height of
    ''' 0 divides by zero.
    ''' </summary>
    Public Function ArcRforChordBArchH(ByVal inChordB As Double, ByVal inArcH As Double) As Double
        If inArcH = inChordB / 2 Then Return inChordB / 2

        Return (inArcH ^ 2 + inChordB ^ 2 / 4) / (2 * inArcH)

    End Function

#Region "ColorFunctions"
    ''' <summary>
    ''' Maps a ColorTypes value to a Color. Unmatched values fall to Case Else and leave the result
    ''' as the default, Color.Empty.
    ''' </summary>
    Public Function ColorFromColorTypes(ByVal inColor As Integer) As Color
        'Gets the color values to match with the color type
        Select Case CType(inColor, ColorTypes)
            Case ColorTypes.clrBlack : ColorFromColorTypes = Color.Black
            Case ColorTypes.clrGreyLight : ColorFromColorTypes = Color.LightGray
            Case ColorTypes.clrGrey : ColorFromColorTypes = Color.Gray
            Case ColorTypes.clrGreyDark : ColorFromColorTypes = Color.FromArgb(80, 80, 80)
            Case ColorTypes.ClrRedLight : ColorFromColorTypes = Color.LightPink
            Case ColorTypes.clrRed : ColorFromColorTypes = Color.Red
            Case ColorTypes.ClrRedDark : ColorFromColorTypes = Color.DarkRed
            Case ColorTypes.ClrYellowLight : ColorFromColorTypes = Color.LightYellow
            Case ColorTypes.ClrYellow : ColorFromColorTypes = Color.Yellow
            Case ColorTypes.ClrYellowDark : ColorFromColorTypes = Color.DarkOrange
            Case ColorTypes.ClrGreenLight : ColorFromColorTypes = Color.LightGreen
            Case ColorTypes.clrGreen : ColorFromColorTypes = Color.Green
            Case ColorTypes.ClrGreenDark : ColorFromColorTypes = Color.DarkGreen
            Case ColorTypes.ClrPurpleLight : ColorFromColorTypes = Color.LightSalmon
            Case ColorTypes.ClrPurple : ColorFromColorTypes = Color.Purple
            Case ColorTypes.ClrPurpleDark : ColorFromColorTypes = Color.DarkSalmon
            ' Select Case takes the first matching case, so ClrYellowDark is caught above and
            ' yields DarkOrange.
            Case ColorTypes.ClrYellowDark : ColorFromColorTypes = Color.LightPink
            Case ColorTypes.ClrOrange : ColorFromColorTypes = Color.Orange
            Case ColorTypes.ClrOrangeDark : ColorFromColorTypes = Color.DarkOrange
            Case ColorTypes.ClrBrownLight : ColorFromColorTypes = Color.LightGoldenrodYellow
            Case ColorTypes.ClrBrown : ColorFromColorTypes = Color.Brown
            Case ColorTypes.ClrBrownDark : ColorFromColorTypes = Color.DarkGoldenrod
            Case ColorTypes.ClrBlueLight : ColorFromColorTypes = Color.LightBlue
            Case ColorTypes.clrBlue : ColorFromColorTypes = Color.Blue
            Case ColorTypes.ClrBlueDark : ColorFromColorTypes = Color.DarkBlue
            Case ColorTypes.ClrCyanLight : ColorFromColorTypes = Color.LightCyan
            Case ColorTypes.ClrCyan : ColorFromColorTypes = Color.Cyan
            Case ColorTypes.ClrCyanDark : ColorFromColorTypes = Color.DarkCyan
            Case ColorTypes.ClrSeaLight : ColorFromColorTypes = Color.SeaGreen
            Case ColorTypes.ClrSea : ColorFromColorTypes = Color.LightCoral
            Case ColorTypes.ClrSeaDark : ColorFromColorTypes = Color.Coral
            Case ColorTypes.clrWhite : ColorFromColorTypes = Color.White
            Case Else
        End Select
    End Function
#End Region

    Public Sub InitializeDPIScale()
        ' The scale is the screen's logical pixels per inch divided by 96, the 100% scale, so 144
        ' dpi gives 1.5. A Graphics on the screen (window handle 0) gives the dpi on Windows and
        ' under Mono alike, where the user32/gdi32 calls do not exist.
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            dpi_ScaleX = g.DpiX / 96
            dpi_ScaleY = g.DpiY / 96
        End Using

    End Sub

    ''' <summary>
    ''' Items 0 to 32 are tried. Indexes past the item count throw and are caught, so shorter
    ''' toolbars are fine, and items past 32 are not changed. A white transparent key becomes the
    ''' light grey 240,240,240.
    ''' </summary>
    Public Sub FixToolBarTranspareantColor(ByVal inTB As ToolStrip)
        For indx = 0 To 32
            Try
                If inTB.Items(indx).ImageTransparentColor = Color.White Then
                    inTB.Items(indx).ImageTransparentColor = Color.FromArgb(240, 240, 240)
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
End Module

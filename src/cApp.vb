' Holds the program's process-wide state in shared fields (tolerances, paths, design-code objects,
' palette, view options, status-bar panels, activity log) and supplies the helpers that read it:
' angle and tolerance math, number and color text conversions, view-option lookups by display tag,
' object cloning and diffing through temporary XML files, WinForms dpi layout, and exception
' reporting. Constructing a cApp fills the tolerances, PI180, the palette, AppPath and AppIcon and
' resets the object-ID counters, so the degree conversions and the two-argument IsEqual depend on
' it having run. Forms pass through ConfromFormToZENLELIXStandards, which scales the form and then
' lets StandardForm recurse through its controls. Errors go from HandleException into LogException
' and then to either a message box or the error dialog. Under Option Compare Text, string tests
' with =, Select Case and InStr in this class ignore case.
Option Compare Text

Imports CSINAControls

''' <summary>
''' Almost all members are Shared, yet the instance constructor writes many of them. Building a
''' second cApp therefore resets Tol, AppColors and the view options, and it restarts object-ID
''' numbering.
''' </summary>
Public Class cApp

    Inherits cBaseObject

    'Application Constants

    Public Shared ForRelease As Boolean
    ''' <summary>
    ''' When set and ForRelease is not, HandleException opens the error dialog even for actions that
    ''' only ask to log.
    ''' </summary>
    Public Shared ForTesting As Boolean
    ''' <summary>
    ''' Filled by the constructor. PointMerge is the tolerance the two-argument IsEqual uses, and
    ''' DoubleDigits is the rounding the one-argument DblToStr uses.
    ''' </summary>
    Public Shared Tol As sTolerences
    ''' <summary>
    ''' Holds degrees per radian, about 57.29578. It stays 0 until the constructor runs, and the
    ''' four angle conversions divide or multiply by it.
    ''' </summary>
    Public Shared PI180 As Double
    Public Shared ViewSettings As sViewSettings

    Public Shared OutputDevice As OutputDevices
    Public Shared Quotes As String


    ''' <summary>
    ''' Order matters here: i is still 0 for the first two ReDim calls and only then becomes 20 for
    ''' the palette.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Dim i As Integer

        Tol.MousePickDevice = 10
        Tol.MousePickModel = 0.01
        Tol.PointMerge = 0.0001
        ' Four digits means DblToStr(1.234567) gives "1.2346".
        Tol.DoubleDigits = 4

        Tol.GDIShapeFactor = 50

        SizingHandleSize = 0.1
        SizingHandleRegen = False
        ViewTagType = 0

        ' 4 * Atan(1) is pi, so this is 180 / 3.14159 = 57.29578. DegToRadDouble(90) then returns
        ' 90 / 57.29578 = 1.5708.
        PI180 = 180 / (4.0 * Math.Atan(1.0))

        ' Because i is 0, only slot 0 exists. GenerateUniqueObjectID searches from index 1, so the
        ' ID table starts empty and every key counts again from 1.
        ReDim myObjIdCounts(i)
        ExpEvaluator = New CExpression
        ' Leaves only slot 0 in the view-option items; the lookups below read from index 1.
        ReDim myViewOptions.Items(i)

        Call InitializeDefaultViewOptions()

        i = 20
        ' The palette has 21 slots. Slot 0 stays at the default Color value and 1 to 20 are filled
        ' below, so callers index it from 1.
        ReDim AppColors(i)
        AppColors(1) = System.Drawing.Color.Black
        AppColors(2) = System.Drawing.Color.DarkBlue
        AppColors(3) = System.Drawing.Color.Blue
        AppColors(4) = System.Drawing.Color.Green
        AppColors(5) = System.Drawing.Color.Red
        AppColors(6) = System.Drawing.Color.Yellow
        AppColors(7) = System.Drawing.Color.Cyan
        AppColors(8) = System.Drawing.Color.Magenta
        AppColors(9) = System.Drawing.Color.Orange
        AppColors(10) = System.Drawing.Color.SeaGreen
        AppColors(11) = System.Drawing.Color.SkyBlue
        AppColors(12) = System.Drawing.Color.LightBlue
        AppColors(13) = System.Drawing.Color.LightGreen
        AppColors(14) = System.Drawing.Color.LightGray
        AppColors(15) = System.Drawing.Color.SpringGreen
        AppColors(16) = System.Drawing.Color.SteelBlue
        AppColors(17) = System.Drawing.Color.RosyBrown
        AppColors(18) = System.Drawing.Color.YellowGreen
        AppColors(19) = System.Drawing.Color.SeaShell
        AppColors(20) = System.Drawing.Color.SeaShell

        ' The application base directory. FindObjectsDifference appends "\" and a file name to it.
        AppPath = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase

        ' A throwaway error form is created only to copy its icon, and that icon is later stamped
        ' on each standardized form. The form itself is disposed at once.
        With New fCDGenErrorMessage
            AppIcon = .Icon
            .Dispose()
        End With

        Call InitializeDPIScale()

    End Sub

    Public Shared Sub InitializeDefaultViewOptions()

    End Sub

    Public Shared CurrentApp As cApp
    ''' <summary>
    ''' TempPath gets "a.xml" appended with no separator in CloneObject, so it has to end with a
    ''' path separator.
    ''' </summary>
    Public Shared AppPath, TempPath, DataPath, ImagesPath, HelpFilePath, _
    ResurcePath As String
    Public Shared WorkUnits As CWorkUnits
    Public Shared DesignCodeRC As cDsnCodeConcRC
    Public Shared DesignCodeSteel As cDesignCodeSteel
    Public Shared RebarSet As cRebarSetZENLELIX
    Public Shared CurrentUnitsType As WorkUnitTypes
    Public Shared CurrentRebarType As RebarSetTypesZENLELIX
    ''' <summary>
    ''' A 1-based palette filled by the constructor; slot 0 is unused.
    ''' </summary>
    Public Shared AppColors() As System.Drawing.Color
    ''' <summary>
    ''' The divisor in GetTextEmSize, GetBasicArrowSize and GetBasicLineThickness. At 0 the double
    ''' division gives infinity, which only GetTextEmSize clamps, to 72.
    ''' </summary>
    Public Shared CurrentPaperCordForOneInch As Double
    Public Shared CurrentTextSizeInInch As Double
    Public Shared CurrentArrowSizeInInch As Double
    Public Shared CurrentLineThicknessInInch As Double

    Public Shared CurrDimLineProps As sDimLineProps
    Public Shared CurrDrawScale As Double

    Public Shared GraphicViewer As cGraphicViewerGDI
    Public Shared GraphicsPaper As System.Drawing.Graphics
    Public Shared PrintDocDrg, PrintDocRpt, PrintDocView As System.Drawing.Printing.PrintDocument
    Public Shared GrPathFlatNess As Single


    Public Shared UndoList As cOperations
    Public Shared ActivityLog As cActivityLog

    Public Shared ErrorMessages As sErrMsgGroups
    Public Shared LocalLanguage As LocalLanguages
    Public Shared UserInterfaceLevel As UserInterfaceLevels
    Public Shared UserInterfaceStyle As UserInterfaceStyle
    Public Shared UserAction As UserResponseTypes
    Public Shared StatusPanel As StatusBar
    ''' <summary>
    ''' The coordinate update functions write only to panels that are set. They then refresh
    ''' StatusPanel, which repaints all of them.
    ''' </summary>
    Public Shared StatusPanelX, StatusPanelY, StatusPanelW, StatusPanelH As StatusBarPanel

    Public Shared AppIcon As System.Drawing.Icon

    Public Shared ErrorProvider As ErrorProvider
    ''' <summary>
    ''' Set to 0.1 by the constructor.
    ''' </summary>
    Public Shared SizingHandleSize As Double
    Public Shared SizingHandleRegen As Boolean

    Public Shared ViewTagType As Integer '0 Disp Tag, 1 Alt Tag
    Public Shared ApplyDisplayTags As Boolean
    Friend Shared ExpEvaluator As CExpression

#Region "View options"
    ''' <summary>
    ''' Item slots run from 1 to Count. Slot 0 is never read by the lookups.
    ''' </summary>
    Private Shared myViewOptions, myDefViewOPts As sViewOptions

    Public Shared Property ViewOptions() As sViewOptions
        Get
            Return myViewOptions
        End Get
        Set(ByVal Value As sViewOptions)
            myViewOptions = Value
        End Set
    End Property

    Public Shared Property ViewOptionsDefault() As sViewOptions
        Get
            Return myDefViewOPts
        End Get
        Set(ByVal Value As sViewOptions)
            myDefViewOPts = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends at index Count + 1. ReDim Preserve keeps every earlier entry and leaves slot 0
    ''' unused.
    ''' </summary>
    Public Shared Sub AddViewOption(ByVal Value As sViewOption)

        Dim NewIndx As Integer = ViewOptions.Count + 1
        ReDim Preserve myViewOptions.Items(NewIndx)
        myViewOptions.Item(NewIndx) = Value

    End Sub

    ''' <summary>
    ''' Scans entries 1 to Count and takes the first one whose DispTag matches, ignoring case.
    ''' Printer gets PrintProps and GDIPlus gets DrawProps. Any other device value skips a match and
    ''' keeps scanning. An empty list or a failed search returns the same default: black, width 1.0,
    ''' light blue, True, True.
    ''' </summary>
    Public Shared Function GetDrawPropertiesFromViewOpts(ByVal inDispTag As String, ByVal inDevice As OutputDevices) As sDrawProperties

        Dim i As Integer
        Dim mx As Integer = ViewOptions.Count

        If mx > 0 Then
            For i = 1 To mx
                If ViewOptions.Item(i).DispTag = inDispTag Then
                    Select Case inDevice
                        Case OutputDevices.Printer
                            ' The entry's LayerName is copied into its stored PrintProps before
                            ' returning, so the result names the layer even when the props were
                            ' set without one.
                            ViewOptions.Items(i).PrintProps.Layer = ViewOptions.Item(i).LayerName
                            Return ViewOptions.Item(i).PrintProps
                        Case OutputDevices.GDIPlus
                            ViewOptions.Items(i).DrawProps.Layer = ViewOptions.Item(i).LayerName
                            Return ViewOptions.Item(i).DrawProps
                    End Select
                End If
            Next i
            ' Reached when no entry matched or the device was neither Printer nor GDIPlus.
            Dim X As New sDrawProperties(Color.Black, 1.0, Color.LightBlue, True, True)
            Return X
        Else
            Dim X As New sDrawProperties(Color.Black, 1.0, Color.LightBlue, True, True)
            Return X
        End If

    End Function

    ''' <summary>
    ''' Uses the same first-match search as the draw-property lookup but copies no layer name. It
    ''' falls back to black 8-point Arial.
    ''' </summary>
    Public Shared Function GetTextPropertiesFromViewOpts(ByVal inDispTag As String, ByVal inDevice As OutputDevices) As sTextProperties

        Dim i As Integer
        Dim mx As Integer = ViewOptions.Count

        If mx > 0 Then
            For i = 1 To mx
                If ViewOptions.Item(i).DispTag = inDispTag Then
                    Select Case inDevice
                        Case OutputDevices.Printer
                            Return ViewOptions.Item(i).TextPrint
                        Case OutputDevices.GDIPlus
                            Return ViewOptions.Item(i).TextDraw
                    End Select
                End If
            Next i
            Dim X As New sTextProperties(Color.Black, "Arial", 8)
            Return X
        Else
            Dim X As New sTextProperties(Color.Black, "Arial", 8)
            Return X
        End If

    End Function

    ''' <summary>
    ''' Only entries with HasArrows count. A tag that matches an entry without arrows keeps
    ''' searching and can end on the Simple default.
    ''' </summary>
    Public Shared Function GetArrow1PropsFromViewOpts(ByVal inDispTag As String) As sArrowHead

        Dim mx As Integer = ViewOptions.Count

        If mx > 0 Then
            For i As Integer = 1 To mx
                If ViewOptions.Item(i).HasArrows Then
                    If ViewOptions.Item(i).DispTag = inDispTag Then
                        Return ViewOptions.Item(i).Arrow1
                    End If
                End If
            Next i
            Dim X As New sArrowHead(ArrowHeadTypes.Simple)
            Return X
        Else
            Dim X As New sArrowHead(ArrowHeadTypes.Simple)
            Return X
        End If

    End Function

    ''' <summary>
    ''' Mirrors GetArrow1PropsFromViewOpts but returns the second arrow head.
    ''' </summary>
    Public Shared Function GetArrow2PropsFromViewOpts(ByVal inDispTag As String) As sArrowHead

        Dim mx As Integer = ViewOptions.Count

        If mx > 0 Then
            For i As Integer = 1 To mx
                If ViewOptions.Item(i).HasArrows Then
                    If ViewOptions.Item(i).DispTag = inDispTag Then
                        Return ViewOptions.Item(i).Arrow2
                    End If
                End If
            Next i
            Dim X As New sArrowHead(ArrowHeadTypes.Simple)
            Return X
        Else
            Dim X As New sArrowHead(ArrowHeadTypes.Simple)
            Return X
        End If

    End Function

    ''' <summary>
    ''' ViewTagType 0 gives every object the shared default tag. Any other value builds a per-type
    ''' tag from the numeric ObjectType value, a colon and Str(inObjType). Str keeps a leading space
    ''' for non-negative numbers, so type 5 ends in ": 5".
    ''' </summary>
    Public Shared Function MakeObjectDispTag(ByVal inObjType As Integer) As String
        Dim [cStr] As String
        If ViewTagType = 0 Then
            [cStr] = CStr(VIEW_TAGS.DefaultTag)
        Else
            [cStr] = ViewTagTypes.ObjectType & ":" & Str(inObjType)
        End If
        Return [cStr]
    End Function
#End Region



    ''' <summary>
    ''' Both visibility accessors go through sViewOptions' default property, keyed by display tag.
    ''' </summary>
    Public Shared Sub SetViewOptionVisible(ByVal inDispTag As String, ByVal inVal As Boolean)

        myViewOptions(inDispTag) = inVal

    End Sub

    Public Shared Function GetViewOptionVisible(ByVal inDispTag As String) As Boolean

        Return myViewOptions(inDispTag)

    End Function

    ''' <summary>
    ''' Matching ignores case, so "bs-8110-97" gives BS_810_97. Any unknown or empty code falls back
    ''' to ACI_318_02.
    ''' </summary>
    Public Shared Function DesignCodeRCEnum(ByVal inCode As String) As DesignCodesRC

        Select Case inCode
            Case "ACI-318-02"
                Return DesignCodesRC.ACI_318_02

            Case "ACI-318-99"
                Return DesignCodesRC.ACI_318_99

            Case "BS-8110-97"
                Return DesignCodesRC.BS_810_97

            Case Else
                Return DesignCodesRC.ACI_318_02

        End Select

    End Function

    ''' <summary>
    ''' Several names map to each level; for example, "Moderate" and "intermediate" both give
    ''' Intermediate. Empty or unknown text gives None.
    ''' </summary>
    Public Shared Function SeismicLevelEnum(ByVal inLevel As String) As DesignSeismicLevels

        Select Case inLevel
            Case "Low", "Ordinary"
                Return DesignSeismicLevels.Low

            Case "Intermediate", "Moderate"
                Return DesignSeismicLevels.Intermediate

            Case "High", "Severe", "Special"
                Return DesignSeismicLevels.High

            Case Else
                Return DesignSeismicLevels.None

        End Select

    End Function

#Region "Tolerences"

    ''' <summary>
    ''' Needs the constructor to have set PI180. With PI180 still 0, a non-zero angle divides to
    ''' infinity and 0 divides to NaN.
    ''' </summary>
    Public Shared Function DegToRadDouble(ByVal inAng As Double) As Double
        Return inAng / PI180
    End Function

    Public Shared Function RadToDegDouble(ByVal inAng As Double) As Double
        Return inAng * PI180
    End Function

    ''' <summary>
    ''' Computed in Double, then narrowed to Single with CSng, so precision drops to about 7 digits.
    ''' </summary>
    Public Shared Function DegToRadSingle(ByVal inAng As Double) As Single
        Return CSng(inAng / PI180)
    End Function

    Public Shared Function RadToDegSingle(ByVal inAng As Double) As Single
        Return CSng(inAng * PI180)
    End Function

    ''' <summary>
    ''' The test is inclusive. With inTol 0.0001, 1.0 and 1.0001 compare equal, while 1.0 and
    ''' 1.00011 do not.
    ''' </summary>
    Public Shared Function IsEqual(ByVal inVal1 As Double, ByVal inVal2 As Double, ByVal inTol As Double) As Boolean
        If Math.Abs(inVal1 - inVal2) <= inTol Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Uses Tol.PointMerge, which is 0.0001 after construction. Before that it is 0, and only
    ''' exactly equal values match.
    ''' </summary>
    Public Shared Function IsEqual(ByVal inVal1 As Double, ByVal inVal2 As Double) As Boolean
        If Math.Abs(inVal1 - inVal2) <= Tol.PointMerge Then Return True
        Return False
    End Function

    'Returns true if a<=b else returns false 
    Public Shared Function IsLess(ByVal inVal1 As Double, ByVal inVal2 As Double) As Boolean
        ' No tolerance applies, so IsLess(1.0, 0.99999) is False. A NaN on either side also gives
        ' False.
        If inVal2 - inVal1 >= 0 Then Return True
        Return False
    End Function

    'Returns true if a>=b else returns false 
    Public Shared Function IsGreater(ByVal inVal1 As Double, ByVal inVal2 As Double) As Boolean
        ' Like IsLess, there is no tolerance, and NaN gives False.
        If inVal1 - inVal2 >= 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' IEEERemainder returns -1, 0 or 1 for a divisor of 2. For example, IEEERemainder(3, 2) is -1
    ''' and IEEERemainder(5, 2) is 1. Only even numbers, negatives included, give 0.
    ''' </summary>
    Public Shared Function IsEven(ByVal inNumber As Integer) As Boolean
        If Math.IEEERemainder(inNumber, 2) = 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Both bounds are strict, and NaN fails both comparisons, so it counts as invalid. Infinity is
    ''' also rejected.
    ''' </summary>
    Public Shared Function IsCordValid(ByVal inVal As Double) As Boolean
        If inVal > -3.4028234663852885E+36 And inVal < 3.4028234663852885E+36 Then Return True
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Clones by writing inObj to TempPath plus "a.xml" and reading the file back into outObj at
    ''' the root path "/" plus inObj's XMLTag. outObj must already exist and accept that tag. The
    ''' file is kept unless ForRelease is set. Any exception gives NotOK after a best-effort close,
    ''' and outObj may be left partly filled.
    ''' </summary>
    Public Shared Function CloneObject(ByRef inObj As cBaseObject, ByRef outObj As cBaseObject) As FunctionResponse

        Dim TempFile As String = cApp.TempPath & "a.xml"
        Dim TempXmlFile As cXMLFile = Nothing

        Try
            TempXmlFile = New cXMLFile(TempFile, OpenMode.Output)
            inObj.WriteToXML(TempXmlFile, 0)
            TempXmlFile.CloseFile()
            TempXmlFile = New cXMLFile(TempFile, OpenMode.Input)
            outObj.ReadFromXML(TempXmlFile, "/" & inObj.XMLTag)
            TempXmlFile.CloseFile()
            If ForRelease Then Kill(TempFile)
            Return FunctionResponse.OK
        Catch Ex As Exception
            If TempXmlFile IsNot Nothing Then
                Try
                    TempXmlFile.CloseFile()
                Catch
                End Try
            End If
            Return FunctionResponse.NotOK
        End Try

    End Function

    ''' <summary>
    ''' Same write-then-read round trip for graphic entities, except the read uses the fixed root
    ''' path "/TheEndOFFile" instead of the object's tag.
    ''' </summary>
    Public Shared Function CloneObject(ByRef inObj As iGraphicEntity2D, ByRef outObj As iGraphicEntity2D) As FunctionResponse

        Dim TempXmlFile As cXMLFile = Nothing
        Try
            Dim TempFile As String = cApp.TempPath & "a.xml"
            TempXmlFile = New cXMLFile(TempFile, OpenMode.Output)
            inObj.WriteToXML(TempXmlFile, 0)
            TempXmlFile.CloseFile()
            TempXmlFile = New cXMLFile(TempFile, OpenMode.Input)
            outObj.ReadFromXML(TempXmlFile, "/TheEndOFFile")
            TempXmlFile.CloseFile()
            If ForRelease Then Kill(TempFile)
            Return FunctionResponse.OK
        Catch Ex As Exception
            If TempXmlFile IsNot Nothing Then
                Try
                    TempXmlFile.CloseFile()
                Catch
                End Try
            End If
            Return FunctionResponse.NotOK
        End Try

    End Function

    'Obj ID
    Private Shared myObjIDCount As Integer
    ''' <summary>
    ''' Holds one counter per key, with keys in slots 1 to upper bound. Slot 0 stays empty, so index
    ''' 0 means "not found" below.
    ''' </summary>
    Private Shared myObjIdCounts() As sIDCount

    Private Structure sIDCount
        Dim Key As String
        Dim Count As Integer
    End Structure

    ''' <summary>
    ''' Returns the key followed by a per-key running count. For example, the first object with
    ''' ClassCode "Beam" gets "Beam1", the next "Beam2", and an object with no class code gets
    ''' "Obj1". Counters live only in memory, and the constructor's ReDim clears them.
    ''' </summary>
    Public Shared Function GenerateUniqueObjectID(ByVal inObj As cBaseObject) As String

        Dim jntID As Integer
        Dim i As Integer
        Dim mykey As String
        Dim Mx As Integer

        ' A Nothing ClassCode also equals "" in VB string comparison, so it uses "Obj" as well.
        If inObj.ClassCode <> "" Then
            mykey = inObj.ClassCode
        Else
            mykey = "Obj"
        End If

        If Not (myObjIdCounts Is Nothing) Then
            ' Covers the case where the table was never allocated, for example when no cApp was
            ' constructed.
            Mx = myObjIdCounts.GetUpperBound(0)
        Else
            Mx = 0
            ReDim myObjIdCounts(Mx)
        End If

        ' jntID starts at 0 and the loop never visits slot 0, so it stays 0 only when the key is
        ' new.
        For i = 1 To Mx
            If myObjIdCounts(i).Key = mykey Then
                jntID = i
                Exit For
            End If
        Next i

        If jntID > 0 Then
            myObjIdCounts(jntID).Count += 1

            Return (myObjIdCounts(jntID).Key & myObjIdCounts(jntID).Count.ToString)
        Else
            ' A new key is appended at the end with count 1, which keeps the keys unique.
            Mx += 1
            ReDim Preserve myObjIdCounts(Mx)
            myObjIdCounts(Mx).Key = mykey
            myObjIdCounts(Mx).Count = 1

            Return (myObjIdCounts(Mx).Key & myObjIdCounts(Mx).Count.ToString)
        End If


    End Function

#Region "String Utility functions"

    ''' <summary>
    ''' Double.Parse uses the current culture and throws on empty or non-numeric text. Only a parsed
    ''' NaN is turned into 0.
    ''' </summary>
    Public Shared Function StringToNumber(ByVal inVal As String) As Double

        Dim tValue As Double
        tValue = Double.Parse(inVal)
        If Double.IsNaN(tValue) Then tValue = 0
        Return tValue

    End Function

    ''' <summary>
    ''' Math.Round rounds halves to even, so 0.5 with 0 digits gives "0" and 1.5 gives "2". ToString
    ''' also drops trailing zeros, so 1.50 gives "1.5".
    ''' </summary>
    Public Shared Function DblToStr(ByVal inVal As Double, ByVal inDigits As Integer) As String

        'Current Culture
        Return Math.Round(inVal, inDigits).ToString

    End Function

    Public Shared Function DblToStr(ByVal inVal As Double) As String

        'Current Culture
        Return Math.Round(inVal, Tol.DoubleDigits).ToString

    End Function

    ''' <summary>
    ''' Rewrites every separator to the culture's decimal separator. In a culture using ",", "2.5"
    ''' becomes "2,5"; in a "." culture, "2,5" becomes "2.5". Empty and Nothing come back unchanged.
    ''' </summary>
    Public Shared Function CorrectForRegionalDecimal(ByVal inStr As String) As String

        Dim rtStr As String = inStr

        If inStr <> "" Then
            Dim Sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If Sep = "." Then
                'replace , if exists with .
                If rtStr.IndexOf(",") >= 0 Then
                    rtStr = rtStr.Replace(",", ".")
                End If
            Else
                'replace . if exists with ,
                If rtStr.IndexOf(".") >= 0 Then
                    rtStr = rtStr.Replace(".", ",")
                End If
            End If

            Return rtStr
        Else
            Return rtStr
        End If

    End Function

    ''' <summary>
    ''' The format "00#" pads each channel to three digits. Color (5, 120, 255) gives
    ''' "R005G120B255", the 12-character form that StringRGBToColor reads back.
    ''' </summary>
    Public Shared Function ColorRGBToStr(ByVal inColor As System.Drawing.Color) As String

        Return "R" & Format(inColor.R, "00#") & "G" & _
        Format(inColor.G, "00#") & "B" & Format(inColor.B, "00#")

    End Function

    ''' <summary>
    ''' Gives a 16-character string such as "A255R005G120B255", the other fixed length
    ''' StringRGBToColor accepts.
    ''' </summary>
    Public Shared Function ColorARGBToStr(ByVal inColor As System.Drawing.Color) As String
        Return "A" & Format(inColor.A, "00#") & "R" & Format(inColor.R, "00#") & _
        "G" & Format(inColor.G, "00#") & "B" & Format(inColor.B, "00#")
    End Function

    ''' <summary>
    ''' Produces spreadsheet-style letters for 1 to 702. For example, 1 gives "A" and 26 gives "Z".
    ''' For 27, (27 - 1) \ 26 = 1 gives prefix "A" and (27 - 1) Mod 26 = 0 gives "A", so the result
    ''' is "AA". 702 gives "ZZ".
    ''' </summary>
    Public Shared Function IntegerToAlpabet(ByVal inVal As Integer) As String
        Dim Modular As Integer = (inVal - 1) \ 26
        Dim prefix As String
        If Modular = 0 Then
            prefix = ""
        Else
            prefix = Chr(64 + Modular)
        End If
        Return prefix & Chr(65 + (inVal - 1) Mod 26)

    End Function

    ''' <summary>
    ''' Length picks the format. At 12 characters, three digits are read after each letter at
    ''' offsets 1, 5 and 9. At 16, alpha comes first. Any other non-empty text goes through CInt as
    ''' a packed ARGB integer. A channel over 255 leaves the result Black. Empty text returns Black,
    ''' and non-numeric digits make CInt throw.
    ''' </summary>
    Public Shared Function StringRGBToColor(ByVal inVal As String) As System.Drawing.Color
        Dim CurrentColor As Color = Color.Black
        Dim r, g, b, a As Integer
        If inVal <> "" Then
            If Len(inVal) = 12 Then
                r = CInt(inVal.Substring(1, 3))
                g = CInt(inVal.Substring(5, 3))
                b = CInt(inVal.Substring(9, 3))
                If r < 256 And g < 256 And b < 256 Then
                    CurrentColor = Color.FromArgb(r, g, b)
                End If

            ElseIf Len(inVal) = 16 Then
                a = CInt(inVal.Substring(1, 3))
                r = CInt(inVal.Substring(5, 3))
                g = CInt(inVal.Substring(9, 3))
                b = CInt(inVal.Substring(13, 3))
                If a < 256 And r < 256 And g < 256 And b < 256 Then
                    CurrentColor = Color.FromArgb(a, r, g, b)
                End If
            Else
                CurrentColor = Color.FromArgb(CInt(inVal))
            End If
        End If

        Return CurrentColor

    End Function

#End Region

#Region "3D drawing & display functions"

    ''' <summary>
    ''' Scales by the current text size, divides by paper units per inch and converts inches to
    ''' points, then clamps the result to 2 through 72. For example, a size of 0.1 in with
    ''' inTextSize 10 and 1 paper unit per inch gives 0.1 * 72 = 7.2 points.
    ''' </summary>
    Public Shared Function GetTextEmSize(ByVal inTextSize As Double) As Double

        'Text Size is in points
        Dim tVal As Double = CurrentTextSizeInInch * inTextSize / 10
        tVal = tVal / CurrentPaperCordForOneInch
        tVal = tVal * 72
        If tVal < 2 Then tVal = 2
        If tVal > 72 Then tVal = 72
        Return tVal

    End Function

    ''' <summary>
    ''' Converts the arrow size from inches into paper units times 100; 0.125 in on a paper of 1
    ''' unit per inch gives 12.5. No clamp is applied.
    ''' </summary>
    Public Shared Function GetBasicArrowSize() As Double

        Dim aVal As Double = CurrentArrowSizeInInch

        aVal = 100 * aVal / CurrentPaperCordForOneInch

        Return aVal

    End Function

    ''' <summary>
    ''' Uses the same scaling as the arrow size, applied to the current line thickness.
    ''' </summary>
    Public Shared Function GetBasicLineThickness() As Double

        Dim lVal As Double = CurrentLineThicknessInInch

        lVal = 100 * lVal / CurrentPaperCordForOneInch

        Return lVal

    End Function

    ''' <summary>
    ''' Inverts each RGB channel and keeps alpha. When all three inverted channels exceed 230, the
    ''' result is capped at grey 230, so black becomes (230, 230, 230) rather than white. A mostly
    ''' dark color with one bright channel still inverts fully.
    ''' </summary>
    Public Shared Function InvertColor(ByVal inColor As Color) As Color

        Dim Rv As Integer = 255 - inColor.R
        Dim gv As Integer = 255 - inColor.G
        Dim bv As Integer = 255 - inColor.B
        Dim av As Integer = inColor.A
        If Rv > 230 And gv > 230 And bv > 230 Then
            Rv = 230
            gv = 230
            bv = 230
        End If

        Return Color.FromArgb(av, Rv, gv, bv)

    End Function

#End Region

#Region "Value Conversion & Getting functions"
    Public Shared Function BooleanToChecked(ByRef inVal As Boolean) As CheckState

        If inVal = True Then
            Return CheckState.Checked
        Else
            Return CheckState.Unchecked
        End If

    End Function

    ''' <summary>
    ''' Only 1, the Checked state, gives True; an indeterminate value of 2 gives False.
    ''' </summary>
    Public Shared Function CheckedToBoolean(ByRef inVal As Short) As Boolean

        If inVal = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Any "Y" anywhere counts, ignoring case, so "yes", "Y" and even "Maybe" give True. Text
    ''' without one, including Nothing, falls through to the default False.
    ''' </summary>
    Public Shared Function YesNoToBoolean(ByRef inVal As String) As Boolean

        If InStr(inVal, "Y") > 0 Then Return True

    End Function

    Public Shared Function BooleanToYesNo(ByRef inVal As Boolean) As String

        If inVal = True Then
            Return "Yes"
        Else
            Return "No"
        End If

    End Function

    ''' <summary>
    ''' inObj1's CompareTo result is read as an ObjectCompareResults value. Exact mode accepts only
    ''' ExactMatch; otherwise PartailMatch is accepted too. A Nothing inObj1 throws.
    ''' </summary>
    Public Shared Function CompareObjectsMatch(ByVal inObj1 As IComparable, ByVal inObj2 As IComparable, Optional ByVal ExactMatch As Boolean = False) As Boolean

        Dim Cres As ObjectCompareResults = inObj1.CompareTo(inObj2)

        If ExactMatch Then
            If Cres = ObjectCompareResults.ExactMatch Then
                Return True
            End If
        Else
            If Cres = ObjectCompareResults.ExactMatch Or Cres = ObjectCompareResults.PartailMatch Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Runs only when all three objects share the same non-empty XMLTag; otherwise it returns NotOK
    ''' and leaves outObj untouched. Both inputs are written to temporary files under AppPath,
    ''' loaded as sXMLRoot trees, and merged with FindTotalChange. The result is written to a third
    ''' file and read into outObj. The temp files are left on disk, and exceptions are not caught
    ''' here.
    ''' </summary>
    Public Shared Function FindObjectsDifference(ByVal inObj1 As cBaseObject, ByVal inObj2 As cBaseObject, _
                                    ByVal outObj As cBaseObject) As FunctionResponse

        If inObj1.XMLTag = inObj2.XMLTag And inObj1.XMLTag = outObj.XMLTag AndAlso _
        inObj1.XMLTag <> "" Then

            Dim Temp1 As String = AppPath & "\" & "DiffTemp1" & ".tmp"
            Dim Temp2 As String = AppPath & "\" & "DiffTemp2" & ".tmp"
            Dim TempF As String = AppPath & "\" & "DiffTemp3" & ".tmp"

            Dim TempXmlFile As New cXMLFile(Temp1, OpenMode.Output)
            inObj1.WriteToXML(TempXmlFile, 0)
            TempXmlFile.CloseFile()
            TempXmlFile = New cXMLFile(Temp2, OpenMode.Output)
            inObj2.WriteToXML(TempXmlFile, 0)
            TempXmlFile.CloseFile()

            Dim Root1 As New sXMLRoot(Temp1, inObj1.XMLTag)
            Dim Root2 As New sXMLRoot(Temp2, inObj2.XMLTag)

            Dim RootF As sXMLRoot = Root1.FindTotalChange(Root2)
            RootF.WriteToXMLFile(TempF)

            TempXmlFile = New cXMLFile(TempF, OpenMode.Input)
            outObj.ReadFromXML(TempXmlFile, "\" & inObj1.XMLTag)
            TempXmlFile.CloseFile()

            Return FunctionResponse.OK
        End If

        Return FunctionResponse.NotOK

    End Function

#End Region

#Region "Text Point Formatting functions"

    ''' <summary>
    ''' Get returns the stored array itself, so changes a caller makes to its elements are seen by
    ''' every other reader.
    ''' </summary>
    Public Shared Property TextSizes() As Double()
        Get
            Return myTextSizes
        End Get
        Set(ByVal Value As Double())
            myTextSizes = Value
        End Set
    End Property

#End Region

#Region "Status and error commands"

    ''' <summary>
    ''' Refresh repaints the panel at once, so the caption shows even while a long operation blocks
    ''' the message loop. Returning Nothing from a Boolean function always yields False.
    ''' </summary>
    Public Shared Function UpdateStatus(ByVal inCap As String, ByVal inLevel As StatusLevelTypes) As Boolean

        If Not (cApp.StatusPanel Is Nothing) Then
            cApp.StatusPanel.Text = inCap
            cApp.StatusPanel.Refresh()
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Each value goes through DblToStr with 2 digits, so 3.14159 shows as "X = 3.14". The function
    ''' always returns False.
    ''' </summary>
    Public Shared Function UpdateXYCordStatus(ByVal inX As Double, ByVal inY As Double) As Boolean

        If Not (cApp.StatusPanelX Is Nothing) AndAlso Not (cApp.StatusPanelY Is Nothing) Then
            cApp.StatusPanelX.Text = "X = " & cApp.DblToStr(inX, 2)
            cApp.StatusPanelY.Text = "Y = " & cApp.DblToStr(inY, 2)
            cApp.StatusPanel.Refresh()
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Works like UpdateXYCordStatus but shows the extents with "Dx =" and "Dy =" labels.
    ''' </summary>
    Public Shared Function UpdateWHCordStatus(ByVal inW As Double, ByVal inH As Double) As Boolean

        If Not (cApp.StatusPanelW Is Nothing) AndAlso Not (cApp.StatusPanelH Is Nothing) Then
            cApp.StatusPanelW.Text = "Dx = " & cApp.DblToStr(inW, 2)
            cApp.StatusPanelH.Text = "Dy = " & cApp.DblToStr(inH, 2)
            cApp.StatusPanel.Refresh()
        End If

        Return Nothing

    End Function

#End Region
    Public Overridable Function GetNewObjectInstance(ByVal inCategory As String, _
        ByVal inCode As String) As cBaseObject

        Return Nothing

    End Function

#Region "Forms Creation And validation"

    'Validate Text Box entry
    Public Shared Function ValidateTextBox(ByVal inTb As System.Windows.Forms.Control, _
    ByVal inDataType As DataTypes, ByRef outErrMsg As String) As Boolean

        ' This overload checks only that the text is non-empty, whatever the data type.
        outErrMsg = ""
        If inTb.Text.Length = 0 Then
            outErrMsg = "Value is Required."
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Numeric types are parsed with the current culture, and both bounds are inclusive. With min 0
    ''' and max 10, "10" passes and "10.5" fails with "Maximum value is 10". Text that does not
    ''' parse fails with the numeric-value message.
    ''' </summary>
    Public Shared Function ValidateTextBox(ByVal inTb As System.Windows.Forms.Control, _
    ByVal inDataType As DataTypes, ByVal inMinVal As Double, ByVal inMaxVal As Double, ByRef outErrMsg As String) As Boolean

        outErrMsg = ""
        If inTb.Text.Length = 0 Then
            outErrMsg = "Value is required."
            Return False
        End If
        ' String, true/false and yes/no types are checked only for being non-empty.
        ' Whitespace-only text passes.
        Select Case inDataType
            Case DataTypes.GenString, DataTypes.TrueFalse, DataTypes.YesNo

            Case Else
                Try
                    Dim inNo As Double
                    Dim inStr As String
                    inStr = inTb.Text
                    inNo = Double.Parse(inStr)
                    If inNo < inMinVal Then
                        outErrMsg = "Minimum value is " & inMinVal.ToString
                        Return False
                    ElseIf inNo > inMaxVal Then
                        outErrMsg = "Maximum value is " & inMaxVal.ToString
                        Return False
                    End If
                Catch ex As Exception
                    outErrMsg = "A numerical value is required."
                    Return False
                End Try
        End Select
        Return True
    End Function

    ''' <summary>
    ''' inCount picks the minimum digit count. For example, count 150 with ID 7 and prefix "C" gives
    ''' "C007". The pattern only pads, so ID 1234 with count 50 still gives "1234". Counts of 100000
    ''' or more pad to eight digits.
    ''' </summary>
    Public Shared Function FormatSeqNumber(ByVal inPrefex As String, ByVal inID As Integer, ByVal inCount As Integer) As String

        Dim StrFormat As String
        Select Case inCount
            Case Is < 10
                StrFormat = "#"
            Case 10 To 99
                StrFormat = "0#"
            Case 100 To 999
                StrFormat = "00#"
            Case 1000 To 9999
                StrFormat = "000#"
            Case 10000 To 99999
                StrFormat = "0000#"
            Case Else
                StrFormat = "0000000#"

        End Select
        Return inPrefex & Format(inID, StrFormat)
    End Function

    ''' <summary>
    ''' Replaces each character that is invalid in file names, then each invalid in paths, with "-".
    ''' For example, "a/b:c" becomes "a-b-c". Empty text or Nothing becomes "Temp".
    ''' </summary>
    Public Shared Function GetValidFileName(ByVal inName As String) As String
        'Returns a valid windows file Name
        If inName = "" Then inName = "Temp"
        Dim InvalidFileCh() As Char = System.IO.Path.GetInvalidFileNameChars
        Dim InvalidPathCh() As Char = System.IO.Path.GetInvalidPathChars
        Dim i, imx As Integer

        Dim InvCh As Char
        Dim NewCh As String = "-"

        imx = InvalidFileCh.GetUpperBound(0)
        For i = 0 To imx
            InvCh = InvalidFileCh(i)
            If inName.IndexOf(InvCh) >= 0 Then
                inName = inName.Replace(InvCh, NewCh)
            End If
        Next i

        imx = InvalidPathCh.GetUpperBound(0)
        For i = 0 To imx
            InvCh = InvalidPathCh(i)
            If inName.IndexOf(InvCh) >= 0 Then
                inName = inName.Replace(InvCh, NewCh)
            End If
        Next i

        Return inName
    End Function

    Public Shared Sub ConfromFormToZENLELIXStandards(ByVal inForm As System.Windows.Forms.Form)

        ' Hidden while it is resized, moved and restyled, and shown again only at the end.
        inForm.Visible = False

        ' A fixed-size dialog laid out with AutoScaleMode.Inherit is first scaled from its 6 x 13
        ' design font to the font it runs with, so a taller font (Mono's) still fits its captions;
        ' the screen's dpi is left to the scaling below. Sizable forms size themselves to the screen.
        If inForm.AutoScaleMode = Windows.Forms.AutoScaleMode.Inherit And inForm.FormBorderStyle <> FormBorderStyle.Sizable Then
            inForm.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
            inForm.AutoScaleDimensions = New SizeF(6 * dpi_ScaleX, 13 * dpi_ScaleY)
        End If

        ' The form is scaled by dpi factors and then centered on the primary screen's working
        ' area. With a 1920-wide area and a 600-wide form, Left is (1920 - 600) / 2 = 660.
        inForm.Width = (inForm.Width) * dpi_ScaleX
        inForm.Height = (inForm.Height) * dpi_ScaleY
        inForm.Left = ((Screen.PrimaryScreen.WorkingArea.Width - inForm.Width) / 2)
        inForm.Top = ((Screen.PrimaryScreen.WorkingArea.Height - inForm.Height) / 2)

        inForm.AutoScaleMode = Windows.Forms.AutoScaleMode.Inherit

        inForm.ControlBox = True
        inForm.MaximizeBox = False
        inForm.MinimizeBox = False
        inForm.HelpButton = True

        inForm.Icon = AppIcon

        ' Scales and restyles every child control recursively after the form itself has been
        ' sized.
        cApp.StandardForm(inForm)

        inForm.Visible = True

    End Sub

    ''' <summary>
    ''' Each control is checked against every listed type, so a type derived from a listed one is
    ''' handled by each block that matches. TabPage derives from Panel, for example, so tab pages
    ''' take the Panel branch. Controls of unlisted types are not resized, but their children are
    ''' still visited.
    ''' </summary>
    Public Shared Sub StandardForm(ByVal parent As Control)

        ' myStdCBO is never displayed. Its Height is the standard combo height used for buttons
        ' and grid rows.
        Dim Comboh As Integer = myStdCBO.Height
        Dim x As Control
        Dim grpBox As GroupBox
        Dim btn As Button
        Dim truckCombo As ComboBox
        Dim chk As CheckBox
        Dim lbl As Label
        Dim j As Integer
        Dim rdo As RadioButton
        Dim txtBox As TextBox
        Dim RichTxtBox As RichTextBox
        Dim tabletxt As DataGridView
        Dim tabScreen As TabControl
        Dim pic As PictureBox
        Dim lsBox As ListBox
        Dim trView As TreeView
        Dim numUpVD As NumericUpDown
        Dim pnl As Panel

        For Each x In parent.Controls
            grpBox = TryCast(x, GroupBox)
            If Not grpBox Is Nothing Then
                grpBox.Width = (grpBox.Width * dpi_ScaleX)
                grpBox.Height = (grpBox.Height * dpi_ScaleY)
                grpBox.Left = grpBox.Left * dpi_ScaleX
                grpBox.Top = grpBox.Top * dpi_ScaleY
                grpBox.ForeColor = System.Drawing.Color.DarkBlue
            End If

            pnl = TryCast(x, Panel)
            If Not pnl Is Nothing Then
                pnl.Width = (pnl.Width * dpi_ScaleX)
                pnl.Height = (pnl.Height * dpi_ScaleY)
                pnl.Left = pnl.Left * dpi_ScaleX
                pnl.Top = pnl.Top * dpi_ScaleY
                pnl.ForeColor = System.Drawing.Color.DarkBlue
            End If

            btn = TryCast(x, Button)
            If Not btn Is Nothing Then
                btn.Width = (btn.Width * dpi_ScaleX)
                ' A button of exactly 22 pixels snaps to the standard combo height instead of
                ' being scaled, and one already at that height is left alone. Comboh is the
                ' height of myStdCBO, a default combo box.
                If btn.Height = 22 Then btn.Height = Comboh Else If btn.Height <> Comboh Then btn.Height = (btn.Height * dpi_ScaleY)
                btn.Left = btn.Left * dpi_ScaleX
                btn.Top = btn.Top * dpi_ScaleY
                btn.UseVisualStyleBackColor = True
                btn.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            rdo = TryCast(x, RadioButton)
            If Not rdo Is Nothing Then
                rdo.Width = (rdo.Width * dpi_ScaleX)
                rdo.Height = (rdo.Height * dpi_ScaleY)
                rdo.Left = rdo.Left * dpi_ScaleX
                rdo.Top = rdo.Top * dpi_ScaleY
                rdo.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            chk = TryCast(x, CheckBox)
            If Not chk Is Nothing Then
                chk.Width = (chk.Width * dpi_ScaleX)
                chk.Height = (chk.Height * dpi_ScaleY)
                chk.Left = chk.Left * dpi_ScaleX
                chk.Top = chk.Top * dpi_ScaleY
                chk.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            truckCombo = TryCast(x, ComboBox)
            If Not truckCombo Is Nothing Then
                truckCombo.Width = (truckCombo.Width * dpi_ScaleX)
                truckCombo.Height = (truckCombo.Height * dpi_ScaleY)
                truckCombo.Left = truckCombo.Left * dpi_ScaleX
                truckCombo.Top = truckCombo.Top * dpi_ScaleY
                truckCombo.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            lbl = TryCast(x, Label)
            If Not lbl Is Nothing Then
                lbl.Width = (lbl.Width * dpi_ScaleX)
                lbl.Height = lbl.Height * dpi_ScaleY
                ' A bordered label always moves. A borderless top-left label moves only if its
                ' trimmed Tag reads "Align_Me", ignoring case. Any other alignment always moves.
                ' Width, height and Top scale in every case.
                If lbl.BorderStyle <> BorderStyle.None Then
                    lbl.Left = lbl.Left * dpi_ScaleX
                ElseIf (lbl.TextAlign = ContentAlignment.TopLeft) Then
                    If StrComp(Trim(CStr(lbl.Tag)), "Align_Me", CompareMethod.Text) = 0 Then
                        lbl.Left = lbl.Left * dpi_ScaleX
                    End If
                Else
                    lbl.Left = lbl.Left * dpi_ScaleX
                End If
                lbl.Top = lbl.Top * dpi_ScaleY
                lbl.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            txtBox = TryCast(x, TextBox)
            If Not txtBox Is Nothing Then
                txtBox.Width = (txtBox.Width * dpi_ScaleX)
                txtBox.Height = (txtBox.Height * dpi_ScaleY)
                txtBox.Left = txtBox.Left * dpi_ScaleX
                txtBox.Top = txtBox.Top * dpi_ScaleY
                txtBox.ForeColor = System.Drawing.SystemColors.ControlText

                ' Every TextBox is switched to multiline. A single-line TextBox fixes its height
                ' from its font, while a multiline one accepts an explicit height.
                txtBox.Multiline = True
            End If

            RichTxtBox = TryCast(x, RichTextBox)
            If Not RichTxtBox Is Nothing Then
                RichTxtBox.Width = (RichTxtBox.Width * dpi_ScaleX)
                RichTxtBox.Height = (RichTxtBox.Height * dpi_ScaleY)
                RichTxtBox.Left = RichTxtBox.Left * dpi_ScaleX
                RichTxtBox.Top = RichTxtBox.Top * dpi_ScaleY
                RichTxtBox.ForeColor = System.Drawing.SystemColors.ControlText
            End If

            tabletxt = TryCast(x, DataGridView)
            If Not tabletxt Is Nothing Then
                tabletxt.Width = (tabletxt.Width * dpi_ScaleX)
                tabletxt.Height = (tabletxt.Height * dpi_ScaleY)
                tabletxt.Left = tabletxt.Left * dpi_ScaleX
                tabletxt.Top = tabletxt.Top * dpi_ScaleY
                For j = 0 To tabletxt.Columns.Count - 1
                    tabletxt.Columns(j).Width = (tabletxt.Columns(j).Width * dpi_ScaleX)
                Next j
                ' RowTemplate affects only rows added later, and rows already in the grid keep
                ' their height.
                tabletxt.RowTemplate.Height = Comboh
            End If

            tabScreen = TryCast(x, TabControl)
            ' The tab control's size is scaled here, while its pages go through the Panel branch
            ' on recursion.
            If Not tabScreen Is Nothing Then
                tabScreen.Width = (tabScreen.Width * dpi_ScaleX)
                tabScreen.Height = (tabScreen.Height * dpi_ScaleY)
            End If

            pic = TryCast(x, PictureBox)
            If Not pic Is Nothing Then
                pic.Width = (pic.Width) * dpi_ScaleX
                pic.Height = (pic.Height) * dpi_ScaleY
                pic.Left = pic.Left * dpi_ScaleX
                pic.Top = pic.Top * dpi_ScaleY
            End If

            lsBox = TryCast(x, ListBox)
            If Not lsBox Is Nothing Then
                lsBox.Width = (lsBox.Width) * dpi_ScaleX
                lsBox.Height = (lsBox.Height) * dpi_ScaleY
                lsBox.Left = lsBox.Left * dpi_ScaleX
                lsBox.Top = lsBox.Top * dpi_ScaleY
            End If

            trView = TryCast(x, TreeView)
            If Not trView Is Nothing Then
                trView.Width = (trView.Width) * dpi_ScaleX
                trView.Height = (trView.Height) * dpi_ScaleY
                trView.Left = trView.Left * dpi_ScaleX
                trView.Top = trView.Top * dpi_ScaleY
            End If

            numUpVD = TryCast(x, NumericUpDown)
            If Not numUpVD Is Nothing Then
                numUpVD.Width = (numUpVD.Width) * dpi_ScaleX
                numUpVD.Height = (numUpVD.Height) * dpi_ScaleY
                numUpVD.Left = numUpVD.Left * dpi_ScaleX
                numUpVD.Top = numUpVD.Top * dpi_ScaleY

            End If

            ' Children are placed relative to their container, so each level is scaled
            ' independently as the recursion descends.
            If x.Controls.Count > 0 Then StandardForm(x)
        Next x

    End Sub

    Public Shared Sub ValidateTextBoxZENLELIX(ByRef x As Form, ByVal sender As System.Object, _
    ByVal minval As Double, ByVal maxval As Double)

    End Sub

    ''' <summary>
    ''' Names are matched ignoring case. Any other name returns Nothing.
    ''' </summary>
    Public Shared Function GetImageFromResources(ByVal inName As String) As Image

        Select Case inName
            Case "Company Logo.jpg"
                Return My.Resources.imgCompany_Logo
            Case "Slab_Opening_Image.jpg"
                Return My.Resources.imgSlab_Opening_Image
            Case "Drawing_Stamp_2.jpg"
                Return My.Resources.Drawing_Stamp_2
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Standard cursors are returned directly. The others are built from resource byte arrays
    ''' through a MemoryStream. A type with no case leaves inBytes Nothing, and the MemoryStream
    ''' constructor then throws ArgumentNullException.
    ''' </summary>
    Public Shared Function GetCursorFromResources(ByVal inType As GrCursorTypes) As Cursor

        Dim inBytes As Byte()

        Select Case inType

            Case GrCursorTypes.DefaultType
                Return Cursors.Default

            Case GrCursorTypes.DrawPlus
                Return Cursors.Cross

            Case GrCursorTypes.MoveX
                inBytes = My.Resources.MoveX

            Case GrCursorTypes.MoveXY
                inBytes = My.Resources.MoveXY

            Case GrCursorTypes.NotMoveable
                inBytes = My.Resources.NotMoveable

            Case GrCursorTypes.Pan
                inBytes = My.Resources.miPan

            Case GrCursorTypes.Previous
                Return Cursors.Default

            Case GrCursorTypes.SizeRotate
                inBytes = My.Resources.RotateHandle

            Case GrCursorTypes.SizeX
                inBytes = My.Resources.SizeX

            Case GrCursorTypes.SizeXY
                inBytes = My.Resources.SizeXY

            Case GrCursorTypes.SizeY
                inBytes = My.Resources.SizeY

            Case GrCursorTypes.Wait
                Return Cursors.WaitCursor

            Case GrCursorTypes.ZoomWin
                inBytes = My.Resources.miZoomWindow

        End Select

        Dim Outstr As New System.IO.MemoryStream(inBytes)
        Return New Cursor(Outstr)

    End Function

    Public Shared Function GetFullFilePathFromResources(ByVal inName As String) As String

        Return Nothing

    End Function

#End Region

#Region "Exception handling"

    Public Shared Sub HandleException(ByVal inEx As System.Exception, ByVal inMsgID As String, _
        ByVal inMsg As String, ByVal inAction As ExceptionActions)

        ' ForRelease takes precedence and shows only inMsg, dropping the message ID. Otherwise, a
        ' dialog appears only for the ShowMessage actions or when ForTesting is set. The log
        ' actions also add the message to the activity log.
        LogException(inEx, inMsgID, inMsg, inAction)
        If ForRelease Then
            ShowErrorMessage(inEx, inMsg)
        ElseIf inAction = ExceptionActions.ShowMessage Or _
        inAction = ExceptionActions.ShowMessageAndLog Or ForTesting Then
            ' This overload always passes the Information level. The dialog is modal, and it is
            ' disposed once it closes.
            Dim f As New fCDGenErrorMessage
            f.SetMessage(inEx, inMsgID, inMsg, inAction, _
            ExceptionLevels.Information, "")
            f.ShowDialog()
            f.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Follows the same routing as the overload above, except the caller chooses the exception
    ''' level shown in the dialog.
    ''' </summary>
    Public Shared Sub HandleException(ByVal inEx As System.Exception, ByVal inMsgID As String, _
    ByVal inMsg As String, ByVal inAction As ExceptionActions, ByVal inLevel As ExceptionLevels)

        LogException(inEx, inMsgID, inMsg, inAction)
        If ForRelease Then
            ShowErrorMessage(inEx, inMsg)
        ElseIf inAction = ExceptionActions.ShowMessage Or _
        inAction = ExceptionActions.ShowMessageAndLog Or ForTesting Then
            Dim f As New fCDGenErrorMessage
            f.SetMessage(inEx, inMsgID, inMsg, inAction, inLevel, "")
            f.ShowDialog()
            f.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' For AddToLog and ShowMessageAndLog, adds inMsg to ActivityLog as a failed activity under
    ''' the current one (as a new top activity when there is none), described by the message ID
    ''' and the exception's message. Nothing is logged while ActivityLog is not set.
    ''' </summary>
    Private Shared Sub LogException(ByVal inEx As System.Exception, ByVal inMsgID As String, _
        ByVal inMsg As String, ByVal inAction As ExceptionActions)

        If inAction <> ExceptionActions.AddToLog And inAction <> ExceptionActions.ShowMessageAndLog Then Exit Sub
        If ActivityLog Is Nothing Then Exit Sub
        Dim tDesc As String = inMsgID
        If Not inEx Is Nothing Then tDesc = tDesc & ": " & inEx.Message
        Dim tAct As cActivity
        If ActivityLog.CurrentActivity Is Nothing Then
            tAct = ActivityLog.ActivityStart(inMsg)
            tAct.Description = tDesc
        Else
            tAct = ActivityLog.AddToCurrent(inMsg, tDesc)
        End If
        tAct.ChangeStatus(FunctionResponse.NotOK)

    End Sub

    Private Shared Sub ShowErrorMessage(ByVal inEx As System.Exception, ByVal inMsg As String)

        ' Some callers report a failed check with no exception, which gets the generic message.
        Dim ExName As String = ""
        ' Matching is on the exact type name, so a derived type such as
        ' InsufficientMemoryException gets the generic message.
        If Not inEx Is Nothing Then ExName = inEx.GetType.ToString
        Select Case ExName
            ' For these two exception types a fixed message replaces inMsg.
            Case "System.OutOfMemoryException", "System.StackOverflowException"
                MessageBox.Show("Detailer has run out of memory. Please close and reopen the model then rerun the detailing.", _
                "Detailer out of memory.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Case Else
                MessageBox.Show(inMsg, "Detailer error.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

    End Sub

    ''' <summary>
    ''' Created when the class loads and never shown; StandardForm reads only its Height.
    ''' </summary>
    Private Shared myStdCBO As New ComboBox
    Private Shared myTextSizes() As Double
    Private Shared myTextFonts() As String

    ''' <summary>
    ''' DefaultDesktopOnly shows the box on the default desktop with no owner window. Whatever the
    ''' user clicks, the zero value of UserResponseTypes is returned.
    ''' </summary>
    Public Shared Function ShowMsgBox(ByVal inMsg As String) As UserResponseTypes

        MessageBox.Show(inMsg, "SAFE", MessageBoxButtons.OK, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

        Return Nothing

    End Function

    ''' <summary>
    ''' Joins the two lines with a carriage return and line feed; otherwise it matches the
    ''' single-message overload.
    ''' </summary>
    Public Shared Function ShowMsgBox(ByVal inMsg1 As String, ByVal inMsg2 As String) As UserResponseTypes

        MessageBox.Show(inMsg1 & vbCrLf & inMsg2, "SAFE", MessageBoxButtons.OK, MessageBoxIcon.Information, _
            MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

        Return Nothing

    End Function

#End Region

End Class

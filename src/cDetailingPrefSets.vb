' Holds the user preferences as two preference sets: a general set built from several resource
' files, and a member detailing set chosen by design standard. One of the initializers must run
' first, because the indexer, the value getters and setters, and the XML readers all dereference
' these sets. The initializers read .CSFD resource files from the form-file path prefix and fill
' the sets. A saved project can then overlay values through UpdateFromProjectFile, and
' WriteValuesToXML writes both sets back out. Callers read single values through typed getters
' that use an enum member's name as the item key.
Option Compare Text
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Compatibility.VB6


''' <summary>
''' A collection of cDetailingPrefSet objects
''' </summary>
Public Class cDetailingPrefSets
    Inherits cBaseCollection

#Region " Declarations "
    ''' <summary>
    ''' Member detailing set; GetDetPrefVal reads its preferences by fixed position, and assigning
    ''' Memb replaces the set those getters read.
    ''' </summary>
    Private myDetPrefSet As cDetailingPrefSet
    ''' <summary>
    ''' General set, holding one preference per resource file listed in FileList; GetPrefValUnitMain
    ''' reaches the application's copy through the Gen property.
    ''' </summary>
    Private myGenPrefSet As cDetailingPrefSet
#End Region

    Public Sub New()
        ' Wraps both sets when written, and its closing form is one of the tags that ends
        ' ReadValuesFromXML.
        XMLTag = "UserPrefernces"
        Caption = "User Prefernces"
    End Sub

#Region "Properties"
    Property Memb() As cDetailingPrefSet
        Get
            Return myDetPrefSet
        End Get
        Set(ByVal Value As cDetailingPrefSet)
            myDetPrefSet = Value
        End Set
    End Property
    Property Gen() As cDetailingPrefSet
        Get
            Return myGenPrefSet
        End Get
        Set(ByVal Value As cDetailingPrefSet)
            myGenPrefSet = Value
        End Set
    End Property
#End Region

#Region " Methods - Initialization from Detailing Resource Definition Files "
    ''' <summary>
    ''' Order matters here. SetPrefValUnitMain writes into the DimensionUnitMain preference, which
    ''' exists only after the general set is loaded. The standard comes from cAppDet.DetActivation,
    ''' not from inAct; the rebar set is the set in use, as the Units page lists it.
    ''' </summary>
    Public Function InitializeFromSystemFiles(ByVal inAct As sDetAppActivation) As FunctionResponse
        ' Both loaders throw when a resource file cannot be opened, so a missing file stops
        ' initialization before the unit values below are set.
        InitializeMembPrefFromSystemFiles(inAct.DetStandards)
        InitializeGenPrefFromSystemFiles()

        Call SetPrefValUnitMain(DetDimensionUnitMain.DetStandard, cAppDet.DetActivation.DetStandards)
        Call SetPrefValUnitMain(DetDimensionUnitMain.RebarSet, cApp.RebarSet.GetCurrentSetTypeWithSample())
    End Function

#Region " Detailing Member dependent preferences "

    ''' <summary>
    ''' Picks one of three resource files by standard; any unlisted standard falls back to the US
    ''' file, so sFile is never left empty.
    ''' </summary>
    Public Function InitializeMembPrefFromSystemFiles(ByVal inCodes As DetStandards) As FunctionResponse
        Dim sFile As String = ""
        Select Case inCodes
            Case DetStandards.ACI_315_05 : sFile = "MainDetPrefsUSCodes.CSFD"
            Case DetStandards.BS_8666_05 : sFile = "MainDetPrefsBSCodes.CSFD"
            Case DetStandards.Indian : sFile = "MainDetPrefsISCodes.CSFD"
            Case Else : sFile = "MainDetPrefsUSCodes.CSFD"
        End Select
        ' The file name is appended to the prefix as is; no separator is added here.
        sFile = cAppDet.GetPathPrefixFormFile & sFile
        Dim XMLFile As New cXMLFile(sFile, OpenMode.Input)
        If XMLFile.IsFileOpen Then
            ' The new set replaces the old one only after the file has opened, so a failed open
            ' keeps the previous member set in place when the exception propagates.
            myDetPrefSet = New cDetailingPrefSet
            myDetPrefSet.XMLTag = "MemberDetailing"
            myDetPrefSet.ReadFromXML(XMLFile, "/PrefSet")
            XMLFile.CloseFile()
        Else
            Throw New System.Exception("Resource Files Not Found.")
        End If
        Return FunctionResponse.OK
    End Function

#End Region

#Region " General Detailing Preference "
    Public Function InitializeGenPrefFromSystemFiles() As FunctionResponse
        Dim I As Integer
        Dim inFile As cXMLFile
        Dim preffile As String
        ' Slots are indexed by DetPrefOptsMain value, so 67 slots cover values 0 to 66; unassigned
        ' slots stay Nothing.
        Dim FileList(66) As String
        Dim Pref As cDetPreferance
        ' Unlike the member loader, this replaces the general set before any file is read, so a
        ' missing file leaves it partly filled when the exception is thrown.
        myGenPrefSet = New cDetailingPrefSet
        myGenPrefSet.XMLTag = "General"

        'Add Preference files here

        FileList(DetPrefOptsMain.DetDimensionUnitMain) = "DimensionUnits.CSFD"
        FileList(DetPrefOptsMain.DetProjectInfo) = "ProjectInformation.CSFD"
        FileList(DetPrefOptsMain.DetDimensionFormatMetric) = "UnitFormatsCombined.CSFD"
        FileList(DetPrefOptsMain.DetViewPlaceOptsMain) = "ViewPlaceOptions.CSFD"


        ' Slots are walked in index order, so preferences join the set in DetPrefOptsMain value
        ' order, not in the order of the assignments above, and slot 0 is never read. In Visual
        ' Basic, Nothing equals an empty string, so unassigned slots are skipped.
        For I = 1 To FileList.GetUpperBound(0)
            preffile = FileList(I)
            If preffile <> "" Then
                preffile = cAppDet.GetPathPrefixFormFile & preffile

                inFile = New cXMLFile(preffile, OpenMode.Input)
                If inFile.IsFileOpen Then
                    Pref = New cDetPreferance
                    ' Each resource file holds one preference, ending at the /Prefernce closing
                    ' tag.
                    Pref.ReadFromXML(inFile, "/Prefernce")
                    inFile.CloseFile()
                    ' Position here does not matter to callers; MainPrefernce finds the preference
                    ' by its enum category.
                    myGenPrefSet.Preferences.Add(Pref, "")
                Else
                    Throw New System.Exception("Resource Files Not Found.")
                End If
            End If
        Next I
        Return FunctionResponse.OK
    End Function
#End Region

#End Region
    ''' <summary>
    ''' Overlays saved project values onto sets that initialization already built; ReadValuesFromXML
    ''' dereferences both sets, so calling this first fails. Reading ends at the closing tag of this
    ''' collection.
    ''' </summary>
    Public Function UpdateFromProjectFile(ByVal inFile As String) As FunctionResponse
        Dim ProjectFile As New cXMLFile(inFile, OpenMode.Input)
        ReadValuesFromXML(ProjectFile, "/" & XMLTag)
        ProjectFile.CloseFile()
        Return FunctionResponse.OK
    End Function

#Region " Binary Initialization "


#Region " Initialization from Detailing Resource Definition Files "
    ''' <summary>
    ''' Runs the same steps, in the same order, as InitializeFromSystemFiles, through the InBinary
    ''' loaders, which read the same .CSFD files.
    ''' </summary>
    Public Function InitializeFromSystemFilesInBinary(ByVal inAct As sDetAppActivation) As FunctionResponse
        InitializeMembPrefFromSystemFilesInBinary(inAct.DetStandards)
        InitializeGenPrefFromSystemFilesInBinary()

        Call SetPrefValUnitMain(DetDimensionUnitMain.DetStandard, cAppDet.DetActivation.DetStandards)
        Call SetPrefValUnitMain(DetDimensionUnitMain.RebarSet, cApp.RebarSet.GetCurrentSetTypeWithSample())
    End Function

#Region " Detailing Member dependent preferences "

    ''' <summary>
    ''' File choice, fallback and reading are the same as in InitializeMembPrefFromSystemFiles.
    ''' </summary>
    Public Function InitializeMembPrefFromSystemFilesInBinary(ByVal inCodes As DetStandards) As FunctionResponse
        Dim sFile As String = ""
        Select Case inCodes
            Case DetStandards.ACI_315_05 : sFile = "MainDetPrefsUSCodes.CSFD"
            Case DetStandards.BS_8666_05 : sFile = "MainDetPrefsBSCodes.CSFD"
            Case DetStandards.Indian : sFile = "MainDetPrefsISCodes.CSFD"
            Case Else : sFile = "MainDetPrefsUSCodes.CSFD"
        End Select
        sFile = cAppDet.GetPathPrefixFormFile & sFile
        Dim XMLFile As New cXMLFile(sFile, OpenMode.Input)
        If XMLFile.IsFileOpen Then
            myDetPrefSet = New cDetailingPrefSet
            myDetPrefSet.XMLTag = "MemberDetailing"
            myDetPrefSet.ReadFromXML(XMLFile, "/PrefSet")
            XMLFile.CloseFile()
        Else
            Throw New System.Exception("Resource Files Not Found.")
        End If
        Return FunctionResponse.NotOK
    End Function

#End Region

#Region " General Detailing Preference "
    Public Function InitializeGenPrefFromSystemFilesInBinary() As FunctionResponse
        Dim I As Integer
        Dim inFile As cXMLFile
        Dim preffile As String
        Dim FileList(66) As String
        Dim Pref As cDetPreferance

        myGenPrefSet = New cDetailingPrefSet
        myGenPrefSet.XMLTag = "General"

        'Add Preference files here

        FileList(DetPrefOptsMain.DetDimensionUnitMain) = "DimensionUnits.CSFD"
        FileList(DetPrefOptsMain.DetProjectInfo) = "ProjectInformation.CSFD"
        ' These assignments are in a different order from the other general loader, but the loop
        ' reads by slot index, so the resulting preference order is the same.
        FileList(DetPrefOptsMain.DetViewPlaceOptsMain) = "ViewPlaceOptions.CSFD"
        FileList(DetPrefOptsMain.DetDimensionFormatMetric) = "UnitFormatsCombined.CSFD"


        For I = 1 To FileList.GetUpperBound(0)
            preffile = FileList(I)
            If preffile <> "" Then
                preffile = cAppDet.GetPathPrefixFormFile & preffile

                inFile = New cXMLFile(preffile, OpenMode.Input)
                If inFile.IsFileOpen Then
                    Pref = New cDetPreferance
                    Pref.ReadFromXML(inFile, "/Prefernce")
                    inFile.CloseFile()
                    myGenPrefSet.Preferences.Add(Pref, "")
                Else
                    Throw New System.Exception("Resource Files Not Found.")
                End If
            End If
        Next I
        Return FunctionResponse.OK
    End Function
#End Region

#End Region

#End Region

#Region " Properties Indexer "
    ''' <summary>
    ''' Searches the general set before the member set, so a category present in both resolves to
    ''' the general one. The enum member name is compared with GetEnumCategory, ignoring case under
    ''' Option Compare Text. When neither set matches, the getter ends without a Return and yields
    ''' Nothing.
    ''' </summary>
    Default Property MainPrefernce(ByVal inEnum As DetPrefOptsMain) As cDetPreferance
        Get
            Dim iStart As Integer = myGenPrefSet.Preferences.Count - 1
            Dim iCtr As Integer
            Dim Pref As cDetPreferance
            Dim EnumPref As String

            For iCtr = 0 To iStart
                Pref = myGenPrefSet.Preferences.Item(iCtr)
                EnumPref = Pref.GetEnumCategory
                If inEnum.ToString = EnumPref Then
                    Return Pref
                End If
            Next

            iStart = myDetPrefSet.Preferences.Count - 1
            For iCtr = 0 To iStart
                Pref = myDetPrefSet.Preferences.Item(iCtr)
                EnumPref = Pref.GetEnumCategory
                If inEnum.ToString = EnumPref Then
                    Return Pref
                End If
            Next
        End Get
        Set(ByVal Value As cDetPreferance)

        End Set
    End Property
#End Region

#Region " Methods - Collection Methods "
    Overloads Function Add(ByVal inObj As cDetailingPrefSet, Optional ByVal inKey As String = "") As cDetailingPrefSet
        ' An object with no IDName gets the new list count as text, so the first object added
        ' becomes "1".
        If inKey = "" Then inKey = inObj.IDName
        List.Add(inObj)
        If inObj.IDName = "" Then inObj.IDName = CStr(List.Count)
    End Function
    Overloads Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored rather than raising an error.
        If Index > Me.Count - 1 Or Index < 0 Then
        Else
            List.RemoveAt(Index)
        End If
    End Sub
    Public ReadOnly Property Item(ByVal Index As Integer) As cDetailingPrefSet
        Get
            Return CType(List.Item(Index), cDetailingPrefSet)
        End Get
    End Property
#End Region

#Region " Methods - XML Methods "
    ''' <summary>
    ''' Writes the general set before the member set, both nested one tab level inside this
    ''' collection's tag; ReadValuesFromXML accepts them in either order.
    ''' </summary>
    Public Function WriteValuesToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteNodeStart(XMLTag, inTabs)
        myGenPrefSet.WriteValuesToXML(inFile, inTabs + 1)
        myDetPrefSet.WriteValuesToXML(inFile, inTabs + 1)
        inFile.WriteNodeEnd(XMLTag, inTabs)
    End Function
    ''' <summary>
    ''' Dispatches on each tag: a tag equal to a set's XMLTag hands reading to that set, passing
    ''' along the caller's end tag. The loop ends at inEndTag, at this collection's closing tag, or
    ''' at end of file. The Case tests read both sets' XMLTag values, so both sets must exist first.
    ''' </summary>
    Public Function ReadValuesFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Do While inFile.EOF = False
            inFile.ReadNextLine()
            Select Case inFile.TagText
                Case myGenPrefSet.XMLTag
                    myGenPrefSet.ReadValuesFromXML(inFile, inEndTag)
                Case myDetPrefSet.XMLTag
                    myDetPrefSet.ReadValuesFromXML(inFile, inEndTag)
                Case inEndTag
                    Exit Do
                Case "/" & XMLTag
                    Exit Do
            End Select
        Loop
    End Function
    Public Overrides Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
    End Function
    Public Overrides Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
    End Function

    'Sends the new Controls back to form
    Private Sub UpdateFormControlFromXML(ByVal inPref As cDetPreferance, ByVal inCtrl As System.Windows.Forms.Control, ByVal inHlpProv As System.Windows.Forms.HelpProvider)
        Dim sEnum As String
        Dim Pref As cDetPreferance
        Dim I As Integer
        ' The control's Name is the enum key. A matching control takes the preference's caption as
        ' its text and the description as its help, and is registered as the preference's current
        ' control. Children are visited recursively whether or not the parent matched, so a whole
        ' form can be passed in.
        sEnum = inCtrl.Name
        Pref = inPref.FindPreferncesForEnum(sEnum)
        If Not Pref Is Nothing Then
            inCtrl.Text = Pref.Caption
            inHlpProv.SetHelpString(inCtrl, Pref.Description)
            Pref.CurrentControl(sEnum) = inCtrl
        End If
        For I = 0 To inCtrl.Controls.Count - 1
            UpdateFormControlFromXML(inPref, inCtrl.Controls.Item(I), inHlpProv)
        Next I

    End Sub
#End Region

#Region " Retrieval of Preference Values "
    ''' <summary>
    ''' Each overload reads one member preference by fixed position in the member set. The member
    ''' resource file must therefore list them as Slab, Beam, Footing, Mat, BeamHRS, Column,
    ''' ColumnHRS, Wall at positions 0 to 7. The value is then looked up by the enum member name.
    ''' </summary>
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainSlab) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(0)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainBeam) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(1)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainBeamHRS) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(4)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainColumn) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(5)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainColumnHRS) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(6)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainWall) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(7)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function
    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainFooting) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(2)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function

    Public Function GetDetPrefVal(ByVal inEnum As DetPrefOptsMainMat) As Object
        Dim pref As cDetPreferance
        pref = myDetPrefSet.Preferences.Item(3)
        GetDetPrefVal = pref.Item(inEnum.ToString)
    End Function


    ''' <summary>
    ''' Writes into this instance's general set, keyed by the enum member name:
    ''' DetDimensionUnitMain.RebarSet stores under "RebarSet".
    ''' </summary>
    Public Sub SetPrefValUnitMain(ByVal inEnum As DetDimensionUnitMain, ByVal inVal As Object)
        Dim Pref As cDetPreferance
        Pref = myGenPrefSet.GetMainPreference(DetPrefOptsMain.DetDimensionUnitMain)
        Pref.Item(inEnum.ToString) = inVal
    End Sub

    ''' <summary>
    ''' Reads through cAppDet.PrefSets.Gen rather than this instance's own general set, so the
    ''' result is the application-wide value whichever instance is called.
    ''' </summary>
    Public Function GetPrefValUnitMain(ByVal inEnum As DetDimensionUnitMain) As Object
        Dim Pref As cDetPreferance
        Pref = cAppDet.PrefSets.Gen.GetMainPreference(DetPrefOptsMain.DetDimensionUnitMain)
        GetPrefValUnitMain = Pref.Item(inEnum.ToString)
    End Function

    Public Property PrefValUnitFormatMeter(ByVal inEnum As DetDimensionFormatMetric) As Object
        Get

            Dim Pref As cDetPreferance
            ' Values come from the combined unit format preference loaded from
            ' UnitFormatsCombined.CSFD.
            Pref = myGenPrefSet.GetMainPreference(DetPrefOptsMain.DetDimensionFormatMetric)
            PrefValUnitFormatMeter = Pref.Item(inEnum.ToString)

        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    Public Function GetPrefValProjInfo(ByVal inEnum As DetProjectInfo) As Object
        Dim Pref As cDetPreferance
        Pref = myGenPrefSet.GetMainPreference(DetPrefOptsMain.DetProjectInfo)

        GetPrefValProjInfo = Pref.Item(inEnum.ToString)
    End Function

    ''' <summary>
    ''' Values stored here are read back by GetPrefValProjInfo and written out with the general set
    ''' by WriteValuesToXML.
    ''' </summary>
    Public Sub SetPrefValProjInfo(ByVal inEnum As DetProjectInfo, ByVal inVal As Object)
        Dim Pref As cDetPreferance
        Pref = myGenPrefSet.GetMainPreference(DetPrefOptsMain.DetProjectInfo)
        Pref.Item(inEnum.ToString) = inVal
    End Sub

#End Region

End Class

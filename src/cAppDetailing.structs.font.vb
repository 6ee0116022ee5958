' Holds the activation settings an analysis program hands to the detailer, and derives from them
' the detailing standard, the rebar set and the paths of files kept beside the model. ReadFromXML
' fills fields from tag lines and then recomputes DetStandards, RebarSet and DetAvailable from
' DesignCodes and PreviousDetFile. The file-name helpers all build on GetFileNameModel.
' CompareWithPreviousDetailing combines GetFileNameBackup and GetModelXMLTag, so ProgName and the
' model name must be set before any of these give usable paths.
Option Compare Text

Public Structure sDetAppActivation
    Public ProgName As String
    Public ProgVersion As String

    Public ADIFileStamp As String 'Give the File Name WO Ext.
    Public DateStamp As String 'Same as the Model File Stamp on Date
    Private SourceFileName As String

    Public RunPurpose As String
    Public StartDetailing As Boolean

    Public DataBaseUnits As Integer
    Public PresentUnits As Integer

    Public DetStandards As DetStandards
    Public DesignCodes As String
    Public DesignUnits As String

    Public RebarSet As String 'Metric_1, ASTM, Metric_2, and Metric_3 required

    Public DetDesignCodeCap As String
    Public DetAvailable As Boolean
    Public DetCurrent As Boolean
    Public ReturnMessage As String

    Public PreviousDetFile As String 'This file name has a list of all other files in open state
    Public CurrentDetFile As String 'This file name has a list of all other files in open state
    Public Tag As String
    Public XMLTag As String

    ''' <summary>
    ''' The argument is unused; a structure cannot declare a parameterless constructor, so a dummy
    ''' parameter carries these defaults: a SAFE run under ACI 315 with ASTM bars and no previous
    ''' detailing.
    ''' </summary>
    Public Sub New(ByVal inDefault As Double)
        Me.RunPurpose = "Detailing"
        Me.ProgName = "SAFE"
        Me.RebarSet = "ASTM" 'plus Metric Bars

        Me.DetStandards = DetStandards.ACI_315_05
        Me.PreviousDetFile = ""
        Me.DataBaseUnits = 3
        Me.DetAvailable = False
    End Sub

    Public Function ReadFromXML(ByRef inFile As cXMLFile, ByVal inEndTag As String) As Boolean
        Dim bOK As Boolean
        Dim sTmpStr As String
        Me.RunPurpose = "Detailing"
        ' Reads one tag line per pass and skips tags not listed. The loop ends at inEndTag, at the
        ' activation's own close tag, or at end of file.
        Do Until inFile.EOF
            inFile.ReadNextLine()
            sTmpStr = inFile.TagText
            ' Option Compare Text makes these tag matches case-insensitive.
            Select Case sTmpStr
                Case "ProgName" : Me.ProgName = inFile.ValString
                Case "ProgVersion" : Me.ProgVersion = inFile.ValString

                Case "ADIFileStamp" : Me.DateStamp = inFile.ValString
                Case "DateStamp" : Me.DateStamp = inFile.ValString
                Case "SourceFileName" : Me.SourceFileName = inFile.ValString

                Case "StartDetailing" : Me.StartDetailing = inFile.ValBool

                Case "DataBaseUnits" : Me.DataBaseUnits = inFile.ValInteger
                Case "PresentUnits" : Me.PresentUnits = inFile.ValInteger

                Case "DesignCodes" : Me.DesignCodes = inFile.ValString
                Case "DetAvailable" : Me.DetAvailable = inFile.ValBool

                Case "DesignUnits" : Me.DesignUnits = inFile.ValString

                Case "DetDesignCodeCap" : Me.DetDesignCodeCap = inFile.ValString
                Case "DetCurrent" : Me.DetCurrent = inFile.ValBool
                Case "ReturnMessage" : Me.ReturnMessage = inFile.ValString
                Case "PreviousDetFile" : Me.PreviousDetFile = inFile.ValString


                Case "Tag" : Me.Tag = inFile.ValString


                Case inEndTag : Exit Do
                Case "/ZENLELIXDetAppActivation" : Exit Do


            End Select

        Loop

        ' An empty code list is treated as ACI, which leads below to ACI_315_05 and ASTM bars.
        If Me.DesignCodes = "" Then Me.DesignCodes = "ACI"

        ' Branches are tried in order and the first substring hit wins; a list naming none of
        ' these codes keeps ACI_315_05. For example, 'BS 8110-97' contains 'BS' and gives
        ' BS_8666_05, and 'IS 456-2000' reaches the third test and gives Indian.
        Me.DetStandards = DetStandards.ACI_315_05
        If Me.DesignCodes.IndexOf("ACI") >= 0 _
        Or Me.DesignCodes.IndexOf("RDF") >= 0 _
        Or Me.DesignCodes.IndexOf("UBC") >= 0 _
        Or Me.DesignCodes.IndexOf("NZS") >= 0 _
        Or Me.DesignCodes.IndexOf("CSA") >= 0 Then
            Me.DetStandards = DetStandards.ACI_315_05
        ElseIf Me.DesignCodes.IndexOf("BS") >= 0 _
        Or Me.DesignCodes.IndexOf("EURO") >= 0 Then
            Me.DetStandards = DetStandards.BS_8666_05
        ElseIf Me.DesignCodes.IndexOf("IS") >= 0 Then
            Me.DetStandards = DetStandards.Indian
        End If

        ' The bar set is chosen separately from the standard: ACI or UBC give ASTM, CSA gives
        ' Metric_3, and every other list, including BS, EURO and IS codes, gives Metric_1.
        If Me.DesignCodes.IndexOf("ACI") >= 0 Or Me.DesignCodes.IndexOf("UBC") >= 0 Then
            Me.RebarSet = "ASTM"
        ElseIf Me.DesignCodes.IndexOf("CSA") >= 0 Then
            Me.RebarSet = "Metric_3"
        Else
            Me.RebarSet = "Metric_1"
        End If

        If Me.RebarSet = "" Then Me.RebarSet = "ASTM"

        ' DetAvailable is derived, not kept: any value read from its tag is replaced by whether a
        ' previous detailing file is named.
        If Me.PreviousDetFile <> "" Then
            Me.DetAvailable = True
        Else
            Me.DetAvailable = False
        End If

        bOK = True
        Return bOK
    End Function

    ''' <summary>
    ''' Writes the fields one tab deeper inside a ZENLELIXDetAppActivation node, which ReadFromXML
    ''' reads back up to the matching close tag. StartDetailing, DetAvailable, DetCurrent,
    ''' ReturnMessage and Tag are not written.
    ''' </summary>
    Public Function WriteToXML(ByRef inFile As cXMLFile, ByVal inTabs As Integer) As Boolean
        inFile.WriteNodeStart("ZENLELIXDetAppActivation", inTabs)

        'System XML Tags
        inFile.WriteValueLine("ProgName", Me.ProgName, inTabs + 1)
        inFile.WriteValueLine("ProgVersion", Me.ProgVersion, inTabs + 1)
        inFile.WriteValueLine("ADIFileStamp", Me.DateStamp, inTabs + 1)
        inFile.WriteValueLine("DateStamp", Me.DateStamp, inTabs + 1)
        inFile.WriteValueLine("SourceFileName", Me.SourceFileName, inTabs + 1)

        inFile.WriteValueLine("DataBaseUnits", Me.DataBaseUnits, inTabs + 1)
        inFile.WriteValueLine("PresentUnits", Me.PresentUnits, inTabs + 1)

        inFile.WriteValueLine("DesignCodes", Me.DesignCodes, inTabs + 1)
        inFile.WriteValueLine("PreviousDetFile", Me.PreviousDetFile, inTabs + 1)
        inFile.WriteValueLine("DesignUnits", Me.DesignUnits, inTabs + 1)


        inFile.WriteValueLine("DetDesignCodeCap", Me.DetDesignCodeCap, inTabs + 1)

        inFile.WriteNodeEnd("ZENLELIXDetAppActivation", inTabs)
    End Function

    ''' <summary>
    ''' Accepts either the enum name or its hyphenated alias, case-insensitively under Option
    ''' Compare Text. Any other text, including empty, falls back to ACI_315_05.
    ''' </summary>
    Public Function GetDetStandards(ByVal inCap As String) As DetStandards
        Select Case inCap
            Case DetStandards.ACI_315_05.ToString, "ACI-305-05" : Return DetStandards.ACI_315_05

            Case DetStandards.BS_8666_05.ToString, "BS-8666-05" : Return DetStandards.BS_8666_05
            Case DetStandards.European.ToString : Return DetStandards.European

            Case DetStandards.Indian.ToString : Return DetStandards.Indian

            Case Else : Return DetStandards.ACI_315_05
        End Select

    End Function

    Public Function FormCaption() As String
        Select Case Me.ProgName
            Case "ETABS" : Return " ZentaTia - ETABS"
            Case "SAFE" : Return " ZentaTia - SAFE"
            Case Else : Return " ZentaTia"
        End Select
    End Function
    ''' <summary>
    ''' Names the root node of the model XML for the current program; any ProgName other than ETABS
    ''' or SAFE returns Nothing.
    ''' </summary>
    Public Function GetModelXMLTag() As String
        Select Case Me.ProgName
            Case "ETABS" : Return "ETABSDetailingModel"
            Case "SAFE" : Return "SAFEDetailingModel"
        End Select
    End Function
    ''' <summary>
    ''' Exposes the private SourceFileName, which ReadFromXML fills from the SourceFileName tag;
    ''' every path helper below derives from it.
    ''' </summary>
    Public Property GetFileNameModel() As String
        Get
            Return Me.SourceFileName
        End Get
        Set(ByVal value As String)
            Me.SourceFileName = value
        End Set
    End Property
    ''' <summary>
    ''' For example 'C:\Jobs\Slab1.fdb' gives 'Slab1'; an empty model name returns Nothing.
    ''' </summary>
    Public Function GetFileNameWOPathAndExt() As String
        Dim sGetFileName As String = System.IO.Path.GetFileName(Me.GetFileNameModel)
        If sGetFileName <> "" Then
            Return System.IO.Path.GetFileNameWithoutExtension(sGetFileName)
        End If
    End Function
    Public Function GetFilePath() As String
        If Me.GetFileNameModel <> "" Then
            Return System.IO.Path.GetDirectoryName(Me.GetFileNameModel)
        End If
    End Function
    ''' <summary>
    ''' Builds a sibling of the model file with a program-specific extension: for SAFE,
    ''' 'C:\Jobs\Slab1.fdb' gives 'C:\Jobs\Slab1.csbk'. Other ProgName values return Nothing, and
    ''' the drawings and return-message helpers follow the same pattern.
    ''' </summary>
    Public Function GetFileNameBackup() As String
        Dim sPath As String = Me.GetFilePath()
        Dim sName As String = Me.GetFileNameWOPathAndExt()
        Select Case Me.ProgName
            Case "ETABS" : Return sPath & "\" & sName & ".cebk"
            Case "SAFE" : Return sPath & "\" & sName & ".csbk"
        End Select
    End Function
    Public Function GetFileNameDrawings() As String
        Dim sPath As String = Me.GetFilePath()
        Dim sName As String = Me.GetFileNameWOPathAndExt()
        Select Case Me.ProgName
            Case "ETABS" : Return sPath & "\" & sName & ".cedb"
            Case "SAFE" : Return sPath & "\" & sName & ".csdb"
        End Select
    End Function
    Public Function GetFileNameReturnMessage() As String
        Dim sPath As String = Me.GetFilePath()
        Dim sName As String = Me.GetFileNameWOPathAndExt()
        Select Case Me.ProgName
            Case "ETABS" : Return sPath & "\" & sName & ".cedo"
            Case "SAFE" : Return sPath & "\" & sName & ".csdo"
        End Select
    End Function

    Public Function GetFileNameRebarCage() As String
        Dim sPath As String = cApp.TempPath
        Return sPath & "\" & "RebarCage.rbc"
    End Function
    ''' <summary>
    ''' Places an image in the model's folder with the model name as prefix: 'D:\img\plan.png' with
    ''' model 'C:\Jobs\Slab1.fdb' gives 'C:\Jobs\Slab1-plan.png'. Without a model it falls back to
    ''' the application folder and 'Temp1'.
    ''' </summary>
    Public Function GetFileNameImage(ByVal inOldFile As String) As String
        Dim sName As String = IO.Path.GetFileName(inOldFile)
        Dim sPath As String = Me.GetFilePath()
        Dim stnfileName As String = Me.GetFileNameWOPathAndExt()
        If sPath = "" Then sPath = cApp.AppPath
        If stnfileName = "" Then stnfileName = "Temp1"
        Return sPath & "\" & stnfileName & "-" & sName
    End Function
    ''' <summary>
    ''' Loads the current model and its backup as XML trees under the program's model tag, compares
    ''' them, sets DetCurrent and returns the message to show. Any failure while loading or
    ''' comparing, such as a missing backup file, counts as not current.
    ''' </summary>
    Public Function CompareWithPreviousDetailing() As String
        Dim sCurFile As String = Me.GetFileNameModel

        Dim sPrevFile As String = Me.GetFileNameBackup
        Dim sModelXMLTag As String = Me.GetModelXMLTag

        Try
            Dim sCurrentModel As New sXMLRoot(sCurFile, sModelXMLTag)
            Dim sPrevModel As New sXMLRoot(sPrevFile, sModelXMLTag)

            ' Only a Modified result marks the detailing out of date; every other revision code
            ' counts as a match.
            If sCurrentModel.Compare(sPrevModel) = RevisionCodes.Modified Then
                CompareWithPreviousDetailing = "Previous Detailing is available, but does NOT completely match with the current Model. " & vbCrLf _
                                    & vbCrLf & _
                                    "If you choose to 'Open and View Drawings', the program will operate in Display Mode. " & _
                                    "The Drawings will be disconnected from the model. "
                Me.DetCurrent = False

            Else
                CompareWithPreviousDetailing = "Previous Detailing is available and matches exactly with the current Model." _
                                 & vbCrLf & vbCrLf & _
                                 "Even if you choose to 'Open and View Drawings', all Editing features will be avaialble. "
                Me.DetCurrent = True
            End If
        Catch ex As System.Exception
            CompareWithPreviousDetailing = " Previous Model information is not available for comparison. It is recommended to re-run the detailing."
            Me.DetCurrent = False
        End Try
    End Function
    Public Function IsDetailingCurrent() As Boolean

    End Function

    ''' <summary>
    ''' Loads the preference sets for this activation's detailing standard and rebar set from the
    ''' program's preference files into cAppDet.PrefSets, which must already exist.
    ''' </summary>
    Public Sub InitialzePreferences()
        cAppDet.PrefSets.InitializeFromSystemFiles(Me)
    End Sub

End Structure

' Holds the bar-selection rules for five kinds of member (slab, mat, footing, column and wall),
' one structure each, which are filled from a cDetPreferance store and then brought into model
' units. For each structure the order is as follows: UpdateFromPrefs reads every rule field from
' the store by the string name of a matching preference enum member, and ConvertToModelUnits then
' rescales the length-valued fields through cApp.WorkUnits. For slab and mat, GetTypicalBarRules
' then copies the typical bar sizes and spacings into a sDOTypicalBarRule. Because these are
' structures, the methods change the instance they are called on, so calling them on a copy, such
' as a value returned by a property, leaves the stored rule unchanged.
Option Explicit On
'**********************************************************************************************
Public Structure sDOBarSelectRuleSlab
    ''' <summary>
    ''' The smallest and largest allowed bar sizes are held as size names rather than numbers, and
    ''' are read from the SmallestBarSize and LargestBarSize preferences.
    ''' </summary>
    Dim MinSizeM As String
    Dim MaxSizeM As String
    ''' <summary>
    ''' Bar-count limits are Integer in the slab and mat rules but Double in the footing, column and
    ''' wall rules, so a fractional preference value is rounded to a whole number only here and in
    ''' mat.
    ''' </summary>
    Dim MinBarNo As Integer
    Dim MaxBarNo As Integer
    ''' <summary>
    ''' Loaded from the MaxExcessArea preference; ConvertToModelUnits does not touch it.
    ''' </summary>
    Dim ExcessAst As Double
    ''' <summary>
    ''' MinSpacing, MaxSpacing, MinBarLen and OpeningsBarExtension are the only fields that
    ''' ConvertToModelUnits rescales. They therefore hold work units after UpdateFromPrefs and model
    ''' units after conversion.
    ''' </summary>
    Dim MinSpacing As Double
    Dim MaxSpacing As Double
    Dim MinBarLen As Double
    ''' <summary>
    ''' Column-strip and mid-strip top and bottom sizes; GetTypicalBarRules passes these four
    ''' straight through to the typical-bar rule.
    ''' </summary>
    Dim ColStripTopSize As String
    Dim ColStripBotSize As String
    Dim MidStripTopSize As String
    Dim MidStripBotSize As String
    Dim EnforceMinAst As Boolean
    ''' <summary>
    ''' The strip percentages are kept as loaded and are not passed on by GetTypicalBarRules.
    ''' </summary>
    Dim ColStripTopPercent As Double
    Dim ColStripBotPercent As Double
    Dim MidStripTopPercent As Double
    Dim MidStripBotPercent As Double
    ''' <summary>
    ''' Of the waffle, rib and opening settings, only OpeningsBarExtension goes through unit
    ''' conversion, so WaffleTopSlabBarSp keeps the value read from preferences.
    ''' </summary>
    Dim WaffleTopSlabBarSize As String
    Dim WaffleTopSlabBarSp As Double
    Dim RibTopBarSize As String
    Dim RibTopBarNo As Integer
    Dim RibBotBarSize As String
    Dim RibBotBarNo As Integer
    Dim RibStirrupSize As String
    ''' <summary>
    ''' RibStirrupNo is Double, while RibTopBarNo and RibBotBarNo are Integer.
    ''' </summary>
    Dim RibStirrupNo As Double
    Dim OpeningsBarSize As String
    Dim OpeningsEdgeBarNo As Integer
    Dim OpeningsBarExtension As Double

    '***** Typical Bars Rule *****
    Dim TopBarXDirSize As String
    ''' <summary>
    ''' ConvertToModelUnits does not rescale the typical-bar spacings; GetTypicalBarRules copies
    ''' them as they stand at the time of the call.
    ''' </summary>
    Dim TopBarXDirSp As Double
    Dim BotBarXDirSize As String
    Dim BotBarXDirSp As Double
    Dim TopBarYDirSize As String
    Dim TopBarYDirSp As Double
    Dim BotBarYDirSize As String
    Dim BotBarYDirSp As Double

    '************************************************************************************************
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        ' Each key is the name of a DetPrefOptsMainSlab member produced by ToString, so renaming
        ' an enum member changes the key looked up. Each value is converted implicitly to the
        ' field's type, so a stored value that cannot convert raises an error partway through,
        ' leaving the earlier fields already overwritten.
        With inPref
            MinSizeM = .Item(DetPrefOptsMainSlab.SmallestBarSize.ToString)
            MaxSizeM = .Item(DetPrefOptsMainSlab.LargestBarSize.ToString)
            MinBarNo = .Item(DetPrefOptsMainSlab.MinBarNo.ToString)
            MaxBarNo = .Item(DetPrefOptsMainSlab.MaxBarNo.ToString)
            ExcessAst = .Item(DetPrefOptsMainSlab.MaxExcessArea.ToString)
            MinSpacing = .Item(DetPrefOptsMainSlab.MinBarSp.ToString)
            MaxSpacing = .Item(DetPrefOptsMainSlab.MaxBarSp.ToString)
            MinBarLen = .Item(DetPrefOptsMainSlab.SmallestBarLength.ToString)
            ColStripTopSize = .Item(DetPrefOptsMainSlab.ColStripTop.ToString)
            ColStripBotSize = .Item(DetPrefOptsMainSlab.ColStripBot.ToString)
            MidStripTopSize = .Item(DetPrefOptsMainSlab.MidStripTop.ToString)
            MidStripBotSize = .Item(DetPrefOptsMainSlab.MidStripBot.ToString)
            EnforceMinAst = .Item(DetPrefOptsMainSlab.EnforceMinAst.ToString)
            ColStripTopPercent = .Item(DetPrefOptsMainSlab.ColStripTopPercent.ToString)
            ColStripBotPercent = .Item(DetPrefOptsMainSlab.ColStripBotPercent.ToString)
            MidStripTopPercent = .Item(DetPrefOptsMainSlab.MidStripTopPercent.ToString)
            MidStripBotPercent = .Item(DetPrefOptsMainSlab.MidStripBotPercent.ToString)
            WaffleTopSlabBarSize = .Item(DetPrefOptsMainSlab.WaffleTopSlabBarSize.ToString)
            WaffleTopSlabBarSp = .Item(DetPrefOptsMainSlab.WaffleTopSlabBarSp.ToString)
            RibTopBarSize = .Item(DetPrefOptsMainSlab.RibTopBarSize.ToString)
            RibTopBarNo = .Item(DetPrefOptsMainSlab.RibTopBarNo.ToString)
            RibBotBarSize = .Item(DetPrefOptsMainSlab.RibBotBarSize.ToString)
            RibBotBarNo = .Item(DetPrefOptsMainSlab.RibBotBarNo.ToString)
            RibStirrupSize = .Item(DetPrefOptsMainSlab.RibStirrupSize.ToString)
            RibStirrupNo = .Item(DetPrefOptsMainSlab.RibStirrupNo.ToString)
            OpeningsBarSize = .Item(DetPrefOptsMainSlab.OpeningsBarSize.ToString)
            OpeningsEdgeBarNo = .Item(DetPrefOptsMainSlab.OpeningsEdgeBarNo.ToString)
            OpeningsBarExtension = .Item(DetPrefOptsMainSlab.OpeningsBarExtension.ToString)
            TopBarXDirSize = .Item(DetPrefOptsMainSlab.TopBarXDirSize.ToString)
            TopBarXDirSp = .Item(DetPrefOptsMainSlab.TopBarXDirSp.ToString)
            BotBarXDirSize = .Item(DetPrefOptsMainSlab.BotBarXDirSize.ToString)
            BotBarXDirSp = .Item(DetPrefOptsMainSlab.BotBarXDirSp.ToString)
            TopBarYDirSize = .Item(DetPrefOptsMainSlab.TopBarYDirSize.ToString)
            TopBarYDirSp = .Item(DetPrefOptsMainSlab.TopBarYDirSp.ToString)
            BotBarYDirSize = .Item(DetPrefOptsMainSlab.BotBarYDirSize.ToString)
            BotBarYDirSp = .Item(DetPrefOptsMainSlab.BotBarYDirSp.ToString)
        End With
    End Function
    
    '------------------------------------------------------------------------------------------
    Public Sub ConvertToModelUnits()
        ' Each length is passed through cApp.WorkUnits and written back in place, so running this
        ' a second time without reloading feeds already converted values in again.
        MinSpacing = cApp.WorkUnits.ConvertToModelUnits(MinSpacing, DataTypes.Length)
        MaxSpacing = cApp.WorkUnits.ConvertToModelUnits(MaxSpacing, DataTypes.Length)
        MinBarLen = cApp.WorkUnits.ConvertToModelUnits(MinBarLen, DataTypes.Length)
        OpeningsBarExtension = cApp.WorkUnits.ConvertToModelUnits(OpeningsBarExtension, DataTypes.Length)
    End Sub

    '----------------------------------------------------------------------------------------------------------
    Public Function GetTypicalBarRules() As sDOTypicalBarRule
        ' Builds the rule from the field values current at the time of the call; later changes to
        ' this structure do not reach the returned rule.
        Dim bar As New sDOTypicalBarRule
        bar.TopXSize = Me.TopBarXDirSize
        bar.TopXSpacing = Me.TopBarXDirSp
        bar.TopYSize = Me.TopBarYDirSize
        bar.TopYSpacing = Me.TopBarYDirSp
        bar.BotXSize = Me.BotBarXDirSize
        bar.BotXSpacing = Me.BotBarXDirSp
        bar.BotYSize = Me.BotBarYDirSize
        bar.BotYSpacing = Me.BotBarYDirSp
        bar.EnforceMinAst = Me.EnforceMinAst
        ' The slab keeps separate column-strip and mid-strip sizes, so each of the four strip
        ' slots maps one to one onto its own field.
        bar.ColStripTopSize = Me.ColStripTopSize
        bar.MidStripTopSize = Me.MidStripTopSize
        bar.ColStripBotSize = Me.ColStripBotSize
        bar.MidStripBotSize = Me.MidStripBotSize
        Return bar
    End Function

End Structure
'***************************************************************************************************
Public Structure sDOBarSelectRuleMat
    ''' <summary>
    ''' The mat rule uses a single preferred top size and a single preferred bottom size in place of
    ''' strip sizes; GetTypicalBarRules spreads them over the strip slots.
    ''' </summary>
    Dim MinSizeM As String
    Dim MaxSizeM As String
    Dim MinBarNo As Integer
    Dim MaxBarNo As Integer
    Dim ExcessAst As Double
    Dim MinSpacing As Double
    Dim MaxSpacing As Double
    ''' <summary>
    ''' MaxBarLen is loaded from MaxBarLength but, unlike MinBarLen, is not passed through
    ''' ConvertToModelUnits.
    ''' </summary>
    Dim MaxBarLen As Double
    Dim MinBarLen As Double
    Dim PrefSizeT As String
    Dim PrefSizeB As String
    Dim EnforceMinAst As Boolean
    Dim TopBarPercent As Double
    Dim BotBarPercent As Double
    Dim OpeningsBarSize As String
    ''' <summary>
    ''' OpeningsEdgeBarNo is Double in the mat, footing and wall rules but Integer in the slab rule.
    ''' </summary>
    Dim OpeningsEdgeBarNo As Double
    Dim OpeningsBarExtension As Double

    '***** Typical Bars Rule *****
    Dim TopBarXDirSize As String
    Dim TopBarXDirSp As Double
    Dim BotBarXDirSize As String
    Dim BotBarXDirSp As Double
    Dim TopBarYDirSize As String
    Dim TopBarYDirSp As Double
    Dim BotBarYDirSize As String
    Dim BotBarYDirSp As Double

    '************************************************************************************************
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        ' Same keyed load as the slab version, but the keys are DetPrefOptsMainMat member names,
        ' and any value that cannot convert stops the load with the earlier fields already set.
        With inPref
            MinSizeM = .Item(DetPrefOptsMainMat.SmallestBarSize.ToString)
            MaxSizeM = .Item(DetPrefOptsMainMat.LargestBarSize.ToString)
            MinBarNo = .Item(DetPrefOptsMainMat.MinBarNo.ToString)
            MaxBarNo = .Item(DetPrefOptsMainMat.MaxBarNo.ToString)
            ExcessAst = .Item(DetPrefOptsMainMat.MaxExcessArea.ToString)
            MinSpacing = .Item(DetPrefOptsMainMat.MinBarSp.ToString)
            MaxSpacing = .Item(DetPrefOptsMainMat.MaxBarSp.ToString)
            MaxBarLen = .Item(DetPrefOptsMainMat.MaxBarLength.ToString)
            MinBarLen = .Item(DetPrefOptsMainMat.SmallestBarLength.ToString)
            PrefSizeT = .Item(DetPrefOptsMainMat.TopBarSize.ToString)
            PrefSizeB = .Item(DetPrefOptsMainMat.BotBarSize.ToString)
            EnforceMinAst = .Item(DetPrefOptsMainMat.EnforceMinAst.ToString)
            TopBarPercent = .Item(DetPrefOptsMainMat.TopBarPercent.ToString)
            BotBarPercent = .Item(DetPrefOptsMainMat.BotBarPercent.ToString)
            OpeningsBarSize = .Item(DetPrefOptsMainMat.OpeningsBarSize.ToString)
            OpeningsEdgeBarNo = .Item(DetPrefOptsMainMat.OpeningsEdgeBarNo.ToString)
            OpeningsBarExtension = .Item(DetPrefOptsMainMat.OpeningsBarExtension.ToString)
            TopBarXDirSize = .Item(DetPrefOptsMainMat.TopBarXDirSize.ToString)
            TopBarXDirSp = .Item(DetPrefOptsMainMat.TopBarXDirSp.ToString)
            BotBarXDirSize = .Item(DetPrefOptsMainMat.BotBarXDirSize.ToString)
            BotBarXDirSp = .Item(DetPrefOptsMainMat.BotBarXDirSp.ToString)
            TopBarYDirSize = .Item(DetPrefOptsMainMat.TopBarYDirSize.ToString)
            ' The Y-direction spacing keys are the members TopBarsYDirSp and BotBatYDirSp, whose
            ' names differ from the fields they fill, so searching by field name will not find
            ' these keys.
            TopBarYDirSp = .Item(DetPrefOptsMainMat.TopBarsYDirSp.ToString)
            BotBarYDirSize = .Item(DetPrefOptsMainMat.BotBarYDirSize.ToString)
            BotBarYDirSp = .Item(DetPrefOptsMainMat.BotBatYDirSp.ToString)
        End With
    End Function
    
    '------------------------------------------------------------------------------------------
    Public Sub ConvertToModelUnits()
        ' Converts the same four lengths as the slab rule; MaxBarLen and the typical-bar spacings
        ' stay as loaded.
        MinSpacing = cApp.WorkUnits.ConvertToModelUnits(MinSpacing, DataTypes.Length)
        MaxSpacing = cApp.WorkUnits.ConvertToModelUnits(MaxSpacing, DataTypes.Length)
        MinBarLen = cApp.WorkUnits.ConvertToModelUnits(MinBarLen, DataTypes.Length)
        OpeningsBarExtension = cApp.WorkUnits.ConvertToModelUnits(OpeningsBarExtension, DataTypes.Length)
    End Sub

    '----------------------------------------------------------------------------------------------------------
    Public Function GetTypicalBarRules() As sDOTypicalBarRule
        Dim bar As sDOTypicalBarRule
        bar.TopXSize = Me.TopBarXDirSize
        bar.TopXSpacing = Me.TopBarXDirSp
        bar.TopYSize = Me.TopBarYDirSize
        bar.TopYSpacing = Me.TopBarYDirSp
        bar.BotXSize = Me.BotBarXDirSize
        bar.BotXSpacing = Me.BotBarXDirSp
        bar.BotYSize = Me.BotBarYDirSize
        bar.BotYSpacing = Me.BotBarYDirSp
        bar.EnforceMinAst = Me.EnforceMinAst
        ' Both top strip slots take PrefSizeT and both bottom slots take PrefSizeB. With PrefSizeT
        ' set to size S and PrefSizeB set to size R, ColStripTopSize and MidStripTopSize both
        ' become S, and ColStripBotSize and MidStripBotSize both become R.
        bar.ColStripTopSize = Me.PrefSizeT
        bar.MidStripTopSize = Me.PrefSizeT
        bar.ColStripBotSize = Me.PrefSizeB
        bar.MidStripBotSize = Me.PrefSizeB
        Return bar
    End Function
End Structure
'***************************************************************************************************
Public Structure sDOBarSelectRuleFooting
    ''' <summary>
    ''' The footing rule has the same fields as the mat rule, except that the bar-count limits are
    ''' Double and the Y-direction spacing fields are named TopBarsYDirSp and BotBatYDirSp, matching
    ''' their preference keys.
    ''' </summary>
    Dim MinSizeM As String
    Dim MaxSizeM As String
    Dim MinBarNo As Double
    Dim MaxBarNo As Double
    Dim ExcessAst As Double
    Dim MinSpacing As Double
    Dim MaxSpacing As Double
    Dim MaxBarLen As Double
    Dim MinBarLen As Double
    Dim PrefSizeT As String
    Dim PrefSizeB As String
    Dim EnforceMinAst As Boolean
    Dim TopBarPercent As Double
    Dim BotBarPercent As Double
    Dim OpeningsBarSize As String
    Dim OpeningsEdgeBarNo As Double
    Dim OpeningsBarExtension As Double

    '***** Typical Bars Rule *****
    Dim TopBarXDirSize As String
    Dim TopBarXDirSp As Double
    Dim BotBarXDirSize As String
    Dim BotBarXDirSp As Double
    Dim TopBarYDirSize As String
    Dim TopBarsYDirSp As Double
    Dim BotBarYDirSize As String
    Dim BotBatYDirSp As Double

    '*****************************************************************************
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        ' Reads from DetPrefOptsMainFooting keys. This structure has no GetTypicalBarRules, so its
        ' typical-bar fields are not packed into a sDOTypicalBarRule here.
        With inPref
            MinSizeM = .Item(DetPrefOptsMainFooting.SmallestBarSize.ToString)
            MaxSizeM = .Item(DetPrefOptsMainFooting.LargestBarSize.ToString)
            MinBarNo = .Item(DetPrefOptsMainFooting.MinBarNo.ToString)
            MaxBarNo = .Item(DetPrefOptsMainFooting.MaxBarNo.ToString)
            ExcessAst = .Item(DetPrefOptsMainFooting.MaxExcessArea.ToString)
            MinSpacing = .Item(DetPrefOptsMainFooting.MinBarSp.ToString)
            MaxSpacing = .Item(DetPrefOptsMainFooting.MaxBarSp.ToString)
            MaxBarLen = .Item(DetPrefOptsMainFooting.MaxBarLength.ToString)
            MinBarLen = .Item(DetPrefOptsMainFooting.SmallestBarLength.ToString)
            PrefSizeT = .Item(DetPrefOptsMainFooting.TopBarSize.ToString)
            PrefSizeB = .Item(DetPrefOptsMainFooting.BotBarSize.ToString)
            EnforceMinAst = .Item(DetPrefOptsMainFooting.EnforceMinAst.ToString)
            TopBarPercent = .Item(DetPrefOptsMainFooting.TopBarPercent.ToString)
            BotBarPercent = .Item(DetPrefOptsMainFooting.BotBarPercent.ToString)
            OpeningsBarSize = .Item(DetPrefOptsMainFooting.OpeningsBarSize.ToString)
            OpeningsEdgeBarNo = .Item(DetPrefOptsMainFooting.OpeningsEdgeBarNo.ToString)
            OpeningsBarExtension = .Item(DetPrefOptsMainFooting.OpeningsBarExtension.ToString)
            TopBarXDirSize = .Item(DetPrefOptsMainFooting.TopBarXDirSize.ToString)
            TopBarXDirSp = .Item(DetPrefOptsMainFooting.TopBarXDirSp.ToString)
            BotBarXDirSize = .Item(DetPrefOptsMainFooting.BotBarXDirSize.ToString)
            BotBarXDirSp = .Item(DetPrefOptsMainFooting.BotBarXDirSp.ToString)
            TopBarYDirSize = .Item(DetPrefOptsMainFooting.TopBarYDirSize.ToString)
            TopBarsYDirSp = .Item(DetPrefOptsMainFooting.TopBarsYDirSp.ToString)
            BotBarYDirSize = .Item(DetPrefOptsMainFooting.BotBarYDirSize.ToString)
            BotBatYDirSp = .Item(DetPrefOptsMainFooting.BotBatYDirSp.ToString)
        End With
    End Function
    
    '------------------------------------------------------------------------------------------
    Public Sub ConvertToModelUnits()
        ' Rescales the same four lengths as slab and mat; MaxBarLen and the typical-bar spacings
        ' keep their loaded values.
        MinSpacing = cApp.WorkUnits.ConvertToModelUnits(MinSpacing, DataTypes.Length)
        MaxSpacing = cApp.WorkUnits.ConvertToModelUnits(MaxSpacing, DataTypes.Length)
        MinBarLen = cApp.WorkUnits.ConvertToModelUnits(MinBarLen, DataTypes.Length)
        OpeningsBarExtension = cApp.WorkUnits.ConvertToModelUnits(OpeningsBarExtension, DataTypes.Length)
    End Sub
End Structure
'********************************************************************************************************
Public Structure sDOBarSelectRuleColumn
    ''' <summary>
    ''' Column rules split into an L group and a T group, each with its own size range and spacing
    ''' range; only the L group carries bar-count limits.
    ''' </summary>
    Dim LMinSize As String
    Dim LMaxSize As String
    Dim LMinBarNo As Double
    Dim LMaxBarNo As Double
    Dim LMinSpacing As Double
    Dim LMaxSpacing As Double
    Dim TMinSpacing As Double
    Dim TMaxSpacing As Double
    Dim TMinSize As String
    Dim TMaxSize As String
    Dim PrefLSize As String
    Dim PrefTSize As String
    Dim EnforceMinAst As Boolean
    ''' <summary>
    ''' EnfTransBarSize, EnfTransBarSp and EnfLongBarPercent are read from the EnforceTransBarSize,
    ''' EnforceTransBarSp and LongBarPercent keys.
    ''' </summary>
    Dim EnfTransBarSize As String
    Dim EnfTransBarSp As Double
    Dim EnfLongBarPercent As Double
  
    '********************************************************************************************************
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        With inPref
            LMinSize = .Item(DetPrefOptsMainColumn.LSmallestBarSize.ToString)
            LMaxSize = .Item(DetPrefOptsMainColumn.LLargestBarSize.ToString)
            LMinBarNo = .Item(DetPrefOptsMainColumn.LMinBarNo.ToString)
            LMaxBarNo = .Item(DetPrefOptsMainColumn.LMaxBarNo.ToString)
            LMinSpacing = .Item(DetPrefOptsMainColumn.LMinBarSp.ToString)
            LMaxSpacing = .Item(DetPrefOptsMainColumn.LMaxBarSp.ToString)
            TMinSize = .Item(DetPrefOptsMainColumn.TSmallestBarSize.ToString)
            TMaxSize = .Item(DetPrefOptsMainColumn.TLargestBarSize.ToString)
            TMinSpacing = .Item(DetPrefOptsMainColumn.MinTransSp.ToString)
            TMaxSpacing = .Item(DetPrefOptsMainColumn.MaxTransSp.ToString)
            ' PrefLSize comes from the LongBarSize key and PrefTSize from TransBarSize, while the
            ' T spacing limits above come from MinTransSp and MaxTransSp.
            PrefLSize = .Item(DetPrefOptsMainColumn.LongBarSize.ToString)
            PrefTSize = .Item(DetPrefOptsMainColumn.TransBarSize.ToString)
            EnforceMinAst = .Item(DetPrefOptsMainColumn.EnforceMinAst.ToString)
            EnfTransBarSize = .Item(DetPrefOptsMainColumn.EnforceTransBarSize.ToString)
            EnfTransBarSp = .Item(DetPrefOptsMainColumn.EnforceTransBarSp.ToString)
            EnfLongBarPercent = .Item(DetPrefOptsMainColumn.LongBarPercent.ToString)
        End With
    End Function
    
    '------------------------------------------------------------------------------------------
    Public Sub ConvertToModelUnits()
        ' All five spacing values are rescaled, including EnfTransBarSp; the sizes and the
        ' percentage are not lengths and stay as loaded.
        LMinSpacing = cApp.WorkUnits.ConvertToModelUnits(LMinSpacing, DataTypes.Length)
        LMaxSpacing = cApp.WorkUnits.ConvertToModelUnits(LMaxSpacing, DataTypes.Length)
        TMinSpacing = cApp.WorkUnits.ConvertToModelUnits(TMinSpacing, DataTypes.Length)
        TMaxSpacing = cApp.WorkUnits.ConvertToModelUnits(TMaxSpacing, DataTypes.Length)
        EnfTransBarSp = cApp.WorkUnits.ConvertToModelUnits(EnfTransBarSp, DataTypes.Length)
    End Sub

End Structure
'********************************************************************************************************
Public Structure sDOBarSelectRuleWall
    ''' <summary>
    ''' Wall rules replace top and bottom sizes with horizontal, vertical and joint bar sizes, and
    ''' each is paired with a percentage field below.
    ''' </summary>
    Dim MinSizeM As String
    Dim MaxSizeM As String
    Dim MinBarNo As Double
    Dim MaxBarNo As Double
    Dim ExcessAst As Double
    Dim MinSpacing As Double
    Dim MaxSpacing As Double
    Dim MinBarLen As Double
    Dim HzBarSize As String
    Dim VtBarSize As String
    Dim JointBarSize As String
    Dim EnforceMinAst As Boolean
    Dim HzBarPercent As Double
    Dim VtBarPercent As Double
    Dim JointBarPercent As Double
    Dim OpeningsBarSize As String
    Dim OpeningsEdgeBarNo As Double
    ''' <summary>
    ''' Apart from the spacing limits and MinBarLen, MinDevLength is the only wall field that
    ''' ConvertToModelUnits rescales.
    ''' </summary>
    Dim MinDevLength As Double

    '*******************************************************************************************
    Public Function UpdateFromPrefs(ByVal inPref As cDetPreferance) As FunctionResponse
        ' Loaded by DetPrefOptsMainWall member name; the wall rule has no opening extension length
        ' and no typical-bar fields to fill.
        With inPref
            MinSizeM = .Item(DetPrefOptsMainWall.SmallestBarSize.ToString)
            MaxSizeM = .Item(DetPrefOptsMainWall.LargestBarSize.ToString)
            MinBarNo = .Item(DetPrefOptsMainWall.MinBarNo.ToString)
            MaxBarNo = .Item(DetPrefOptsMainWall.MaxBarNo.ToString)
            ExcessAst = .Item(DetPrefOptsMainWall.MaxExcessArea.ToString)
            MinSpacing = .Item(DetPrefOptsMainWall.MinBarSp.ToString)
            MaxSpacing = .Item(DetPrefOptsMainWall.MaxBarSp.ToString)
            MinBarLen = .Item(DetPrefOptsMainWall.SmallestBarLength.ToString)
            HzBarSize = .Item(DetPrefOptsMainWall.HzBarSize.ToString)
            VtBarSize = .Item(DetPrefOptsMainWall.VtBarSize.ToString)
            JointBarSize = .Item(DetPrefOptsMainWall.JointBarSize.ToString)
            EnforceMinAst = .Item(DetPrefOptsMainWall.EnforceMinAst.ToString)
            HzBarPercent = .Item(DetPrefOptsMainWall.HzBarPercent.ToString)
            VtBarPercent = .Item(DetPrefOptsMainWall.VtBarPercent.ToString)
            JointBarPercent = .Item(DetPrefOptsMainWall.JointBarPercent.ToString)
            OpeningsBarSize = .Item(DetPrefOptsMainWall.OpeningsBarSize.ToString)
            OpeningsEdgeBarNo = .Item(DetPrefOptsMainWall.OpeningsEdgeBarNo.ToString)
            MinDevLength = .Item(DetPrefOptsMainWall.MinDevLength.ToString)
        End With
    End Function
   
    '------------------------------------------------------------------------------------------
    Public Sub ConvertToModelUnits()
        ' Rescales the spacing limits, MinBarLen and MinDevLength in place, so each is in model
        ' units only after this has run once on freshly loaded values.
        MinSpacing = cApp.WorkUnits.ConvertToModelUnits(MinSpacing, DataTypes.Length)
        MaxSpacing = cApp.WorkUnits.ConvertToModelUnits(MaxSpacing, DataTypes.Length)
        MinBarLen = cApp.WorkUnits.ConvertToModelUnits(MinBarLen, DataTypes.Length)
        MinDevLength = cApp.WorkUnits.ConvertToModelUnits(MinDevLength, DataTypes.Length)
    End Sub
End Structure
'********************************************************************************************************

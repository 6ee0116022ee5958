''' <summary>
''' Member-free inheritance tree under cDesignCode: cDesignCodeSteel branches to HRS and CFS,
''' HRS_AISC splits into ASD and LRFD, and LRFD splits into _93 and _99.
''' </summary>
Public Class cDesignCodeSteel
    Inherits cDesignCode

End Class

Public Class cDsnCodeSteelHRS
    Inherits cDesignCodeSteel

End Class

Public Class cDsnCodeSteelHRS_AISC
    Inherits cDsnCodeSteelHRS


End Class

Public Class cDsnCodeSteelAISC_ASD
    Inherits cDsnCodeSteelHRS_AISC

End Class

Public Class cDsnCodeSteelAISC_LRFD
    Inherits cDsnCodeSteelHRS_AISC

End Class

Public Class cDsnCodeSteelAISC_LRFD_93
    Inherits cDsnCodeSteelAISC_LRFD


End Class

Public Class cDsnCodeSteelAISC_LRFD_99
    Inherits cDsnCodeSteelAISC_LRFD


End Class

Public Class cDsnCodeSteelCFS
    Inherits cDesignCodeSteel

End Class

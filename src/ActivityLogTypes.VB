Public Enum ActivityLogTypes
    None = 0
    Comment = 1
    Ready = 2
    NotOK = 3
    Fatal = 4
    Wait = 5
    Warning = 6
End Enum

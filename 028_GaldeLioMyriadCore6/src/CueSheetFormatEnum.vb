Public Enum CueSheetFormatEnum
    ''' <summary>
    ''' Unknown is the default 0, so an unset value never selects a real format.
    ''' </summary>
    Unknown = 0
    Myriad = 1
    DAO = 2
    PlayoutONE = 3
    CueSheet = 4
End Enum

Public Enum CueSheetFormatEnum
    ''' <summary>
    ''' Unknown is the default 0, so an unset value never selects a real format.
    ''' </summary>
    Unknown = 0
    Myriad = 1
    DAO = 2
    PlayoutONE = 3
    CueSheet = 4

    ' Members the callers use, numbered on from the ones above.
    CDStandardIndex = 5
    CDStandardTrack = 6
    CSV = 7
    CueSheetRCSBD = 8
    GaldeLioItemType = 9
    NoCueSheet = 10
    None = Unknown
    REAPER = 12
    ecLog = 13

End Enum

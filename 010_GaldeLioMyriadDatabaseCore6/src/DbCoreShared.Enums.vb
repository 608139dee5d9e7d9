' The playout modes of an hour and of the audio engine (QAE), and the kinds of favourites and
' jump sets, shared by the log, the scheduler and the playout programs.
Partial Public Class DbCoreShared

    ''' <summary>
    ''' An hour's mode is stored with its hour start item (Information1). Modes from
    ''' QaeOnAirControls on let the engine run the hour itself, so a chain stop cannot be set in
    ''' an hour on air in one of them.
    ''' </summary>
    Public Enum QaeModeEnum
        None = 0
        QueryLog = 1
        Off = 2
        NotInUse = 3
        NotRunning = 4
        Idle = 5
        Standby = 6
        Prepared = 7
        Playing = 8
        Recording = 9
        Fade = 10
        Towards = 11
        Manual = 12
        Live = 13
        LiveAssist = 14
        ManualAutoFade = 15
        HourEnd = 16
        QaeOnAirControls = 20
        AutoFade = 21
        _Auto = 22
        AutoTrimFadeEnabled = 23
        Automated = 24
        Automation = Automated
        PlayoutDefaultList = 25
        Stopped = 26
        Uninitialised = 27
        ' An item in a plain hour, outside any section with its own mode.
        Hour = None
    End Enum

    Public Enum FavouritesTypeEnum
        Undefined = 0
        Personal = 1
        [Shared] = 2
        Network = 3
        QuickPlay = 4
        Segment = 5
    End Enum

    Public Enum MediaItemJumpSetTypeEnum
        Personal = 0
        [Shared] = 1
    End Enum

End Class

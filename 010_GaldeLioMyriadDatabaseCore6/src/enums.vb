Option Explicit On
Option Strict On
Option Infer On

''' <summary>
''' Bit flags combined with Or; 4 and 8192 are unassigned, and an item with no flags is None.
''' </summary>
<Flags()>
Public Enum LogItemFlagsEnum
    None = 0
    NotDroppable = 1
    NotTrimmable = 2
    AutoFilled = 8
    HourScheduled = 16
    HourAdvertsMerged = 32
    HourSegEdited = 64
    HourInstantTrack = 128
    HourImported = 256
    RequestPosition = 512
    RequestFulfilled = 1024
    RequestUnmatched = 2048
    Locked = 4096
    HourEdited = 16384
    LegacyHourRunToTime = 32768
    ' Set on an advert break placeholder once its adverts are filled in.
    MediaItemCO = 65536
    AdvertsFilled = 131072
    DoNotDrop = NotDroppable
    AutoGenned = 262144
    PlayAudioEvenWhenNotAllowed = 524288
    DefaultCollisionFlags = HourScheduled Or HourAdvertsMerged
    DoesntWantAdvertLogMergeAtItsHourStart = 1048576
    ' Set on items with errors.
    HasErrors = 2097152
    DontMoveAdverts = HourAdvertsMerged
End Enum

''' <summary>
''' Empty (0) means no bits set; test other states with And or HasFlag, since Good Or SoftDeleted is
''' 6.
''' </summary>
<Flags()>
<ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
Public Enum LogItemStatusEnum
    Empty = 0
    Bad = 1
    Good = 2
    SoftDeleted = 4
    Dropped = 16
    PendingMedia = 32
    Played = 64
    UnknownExternalFile = 128
    ' A removed item is a soft-deleted one.
    Removed = SoftDeleted
    ' A simulcast item whose media is in the schedule.
    GoodInSchedule = Good
    ' A clock line with or without media.
    HasMedia = Good
    NoMedia = Bad
    ' Slots a new clock leaves for the scheduler to fill: the links around an advert break and the break itself.
    Advert_Break_Link_Pre_Advert_Break_SHOULD_BE_adgap_A_Single_Advert_Break = Bad
    ADVERT_ADVERT_BREAK_TO_BE_CALCULATED = Bad
    EverPlayed = Played
    Scheduled = 256
    Current = Good
    ' An item that can be played.
    Playable = Good
    ' A split break or group item: red (fixed) when it has an effective length, blue (floating) when not.
    Red = 512
    Blue = 1024
    Fixed = Red
    Floating = Blue
    Split = Red
    Compilable = Blue
    ' An advert break kept in the log as archived.
    ArchivedBreak = 2048
    ReadyToAir = Good
    ' An item the engine's auto trim shortened.
    Trimmed = 4096
End Enum

''' <summary>
''' Codes combine with Or, for example 1 Or 4096 = 4097.
''' </summary>
<Flags()>
Public Enum LogItemFailureCodeFlags
    None = 0
    <ComponentModel.Description("No available player")> NoAvailablePlayer = 1
    <ComponentModel.Description("AI script generation failed, check User History for details")> AiScriptGenerationFailed = 256
    <ComponentModel.Description("AI audio/media generation failed, check User History for details")> AiMediaGenerationFailed = 512
    <ComponentModel.Description("Command failed, check User History for details")> CommandFailed = 4096
    CommandProcessing = 8192
End Enum

Public Enum LogItemPlayingStateEnum
    None = 0
    Cued = 10
    Playing = 20
    NotPlayed = None
    NeverPlayed = None
    FullyCued = Cued
    NowPlaying = Playing
    PreCueCueingNextItem = 30
    PlayCommRequestedOrStarted = 40
    StartingEarlyNext = 50
    Completed = 60
    NotArmed = 70
End Enum

<ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
Public Enum LogItemChainTypeEnum
    ''' <summary>
    ''' Brackets are needed because Stop is a Visual Basic keyword.
    ''' </summary>
    [Stop] = 0
    Auto = 50
    Sweep = 100
    ' A stop is a break in the chain.
    Break = [Stop]
    ' One item runs on into the next.
    Segue = Auto
    ' The usual chain: one item runs on into the next.
    Normal = Auto
    Sweeper = Sweep
    Split = 150
    Bin = 200
    GoodNext = 250
    UseSweeperSet = 300
    ' The clock editor's names: a walk, or a new item that ignores what follows, stops; a
    ' recurring or synchronised item runs on; a fixed-duration item sweeps.
    Walk = [Stop]
    Ignores = [Stop]
    Recurring = Auto
    Synchronisation = Auto
    FixedDuration = Sweep
    ' The log and segue editors' names: an item that runs on (chains, plays, continues) is
    ' Auto; one that stops at its end is Stop; one played over, or that sweeps into the next
    ' (a voice over, an overlap, a link swept between two items, the song a voice link talks
    ' over), is Sweep.
    Chain = Auto
    Chained = Sweep
    NotChained = Auto
    NotSet = [Stop]
    Continuous = Auto
    Play = Auto
    Program = Auto
    Fixed = Auto
    LinkStartUncontrolledWithHook = Auto
    StopAtEnd = [Stop]
    Link = [Stop]
    _Stop = [Stop]
    Overlap = Sweep
    Voiceover = Sweep
    VoiceLinkBoundAhead = Sweep
    SongWithSpokenWord = Sweep
End Enum

Namespace Stations
<Flags>
Public Enum EnablerCodeFeaturesFlags
    None = 0

    PlayoutRemotePro = 1 << 0
    ''' <summary>
    ''' This name shares bit 2 with AnywherePro, so both test the same feature. False makes its use
    ''' a warning only, not a build error.
    ''' </summary>
    <Obsolete("Use AnywherePro flag instead", False)> AnywherePlayoutRemote = 1 << 1
    AnywherePro = 1 << 1
    AnywherePlus = 1 << 2
    AnywhereSelfHosted = 1 << 3
    AnywhereCloud = 1 << 4
    AIVoiceLinks = 1 << 5
    AutoImporter = 1 << 6
    OCP = 1 << 7
    SchedulePlus = 1 << 8
    ''' <summary>
    ''' Bit 1 &lt;&lt; 9 (512) is unused.
    ''' </summary>
    AnywhereNews = 1 << 10
    AnywhereSchedule = 1 << 11
    OCPPro = 1 << 12
    SplitBreaks = 1 << 13
    SplitGroups = 1 << 14
    AnywhereSync = 1 << 15
    MultiStationVoiceTracking = 1 << 16
    ListenerRequests = 1 << 17
    AiVoiceLink = AIVoiceLinks
    ScheduleEditing = SchedulePlus
    DaypartSplitting = SplitGroups
    FutureMoves = 1 << 18
    VoiceTrackPlaceHolderCartPlus = 1 << 19
    SchedulerEnabled = SchedulePlus
    AutoHook = 1 << 20
    ' Replicating with a remote database is its sync feature.
    Replication = AnywhereSync
    ' The media players shown beside a station's log window.
    MediaPlayers = 1 << 21
    ' The electronic programme guide a clock can feed.
    Epg = 1 << 22
End Enum
End Namespace

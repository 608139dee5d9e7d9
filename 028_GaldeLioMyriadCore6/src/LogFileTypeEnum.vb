Public Enum LogFileTypeEnum
    ''' <summary>
    ''' Unknown is the default 0.
    ''' </summary>
    Unknown = 0

    BasicAudio = 1
    CSVAudio = 2
    CSVLog = 3

    MyriadLogHoursXml = 13
    MyriadLogSectionXml = 14

    AdvertLog = 32
    MusicLog = 33

    LegacySerialLog = 39

    MyriadMainLog = 51
    MyriadMainLogJson = 55


    ''' <summary>
    ''' From here values are hex with their decimal in the trailing comment, e.g. &amp;H3F2 =
    ''' 1010. Keep both in step when adding members.
    ''' </summary>
    MyriadDatabaseStation = &H3E9     '1001   Ok - but can be assigned to an outdated version if opened by a previous code version.
    GenericText = &H3F2               '1010
    GenericTextIxdeLin = &H3F3   '1011
    GenericTextMediaFieldOnly = &H3F4 '1012   Legacy
    GenericTextCsv = &H3F7            '1015   Comma Separated File
    GenericTextTsv = &H3F8            '1016   Tab Separated File
    GenericTextPipe = &H3F9           '1017   Bar or Pipe Character Separated File

    EncoDADLog = &H3FD                '1021
    mAirListLog = &H3FF               '1023
    NexgenLog = &H402                 '1026
    PlayItLiveLog = &H407             '1031
    PlayoutONEMusicLog = &H411        '1041
    PlayoutONETrafficLog = &H412      '1042
    StationPlaylistLog = &H41B        '1051

    RcsLogXml = &H443                 '1091
    RcsZettaAsciiConLog = &H444       '1092

    WideOrbitAfrLog = &H4A7           '1191

    ' Members the callers use, numbered on from the ones above. The names file detection gives
    ' (by extension or content) stand for the formats the loader reads.
    Advertising = 1192
    ArchiveMyBroadcaster = 1193
    BCSLog = 1194
    CsvIdLog = MyriadCsv
    Dpl = 1196
    ErrorOrUnknown = Unknown
    IdLog = 1198
    Log = MyriadMainLogXML
    Mml = MyriadMainLogV1
    Mmlj = MyriadMainLogV2
    MyBroadcasterLogCsv = 1202
    MyBroadcasterLogRCSXML = 1203
    MyriadAdvertsLog = 1204
    MyriadCsv = 1205
    MyriadLog = 1206
    MyriadMainLogV1 = MyriadMainLog
    MyriadMainLogV2 = MyriadMainLogJson
    MyriadMainLogXML = 1209
    MyriadMainLogXMLPreviewUnscheduled = 1210
    MyriadMusicMixDropList = 1211
    P1MusicLog = 1212
    RCSBreaksXML = 1213
    RCSOnAirLog = 1214
    RCSXMLLog = 1215
    Schedule = MyriadMainLogXML
    ScheduleSchema = 1217
    Serial = 1218
    SimianInternational = AdvertLog
    Sonar30 = MusicLog
    SoundFirePdf = 1221
    XMLPlaylist = 1222

End Enum

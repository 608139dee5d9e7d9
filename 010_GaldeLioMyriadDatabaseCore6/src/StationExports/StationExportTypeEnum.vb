' Lists the kinds of station export, each with a display caption and an explicit number. It
' converts through EnumNameTypeConverter wherever TypeDescriptor conversion is used. Later names
' are aliases that share the numbers of earlier members. Because several names map to one value,
' converting a number back to text with Enum.ToString may yield any of them. Stored values are the
' explicit numbers, so they must not change.
Imports System.ComponentModel

Namespace StationExports
<ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
Public Enum StationExportTypeEnum
    Unknown = 0
    <Description("Myriad Playout Station (Direct)")> MyriadDatabaseStation = 1001
    ''' <summary>
    ''' The two Myriad log-file types use 51 and 32, well below the 1001–1191 range the other types
    ''' use.
    ''' </summary>
    <Description("Myriad Main/Music log file")> MyriadMainLogFile = 51
    <Description("Myriad Advert/Spot log file")> MyriadAdvertLogFile = 32
    <Description("Enco DAD log file")> EncoDADFile = 1021
    <Description("mAirList Playlist file")> mAirListPlaylistFile = 1023
    <Description("WideOrbit Automation For Radio")> WideOrbitAfrLogFile = 1191
    <Description("Nexgen log file")> NexgenLogFile = 1026

    <Description("PlayIt Live log file")> PlayItLiveFile = 1031
    <Description("PlayoutONE log file")> PlayoutONEMusicLogFile = 1041
    <Description("PlayoutONE Traffic log file")> PlayoutONETrafficLogFile = 1042
    <Description("RCS Zetta log file")> RcsZettaAsciiConLogFile = 1092
    <Description("Station Playlist log file")> StationPlaylistLogFile = 1051

    ''' <summary>
    ''' The generic text formats use 1010–1017, leaving gaps at 1013 and 1014.
    ''' </summary>
    <Description("Generic Text log file")> GenericTextFile = 1010
    <Description("Generic Text log file (IxdeLin format)")> GenericTextIxdeLinFile = 1011
    <Description("Generic Text log file (Media field only)")> GenericTextMediaFieldOnlyFile = 1012
    <Description("Generic CSV (comma separated) log file")> GenericTextCsvFile = 1015
    <Description("Generic TSV (tab separated) log file")> GenericTextTsvFile = 1016
    <Description("Generic Pipe '|' delimited log file")> GenericTextPipeFile = 1017

    ''' <summary>
    ''' Short names that the settings screens use for the members above.
    ''' </summary>
    MyriadDatabase = MyriadDatabaseStation
    EncoDAD = EncoDADFile
    mAirListPlaylist = mAirListPlaylistFile
    WideOrbitAfr = WideOrbitAfrLogFile
    Nexgen = NexgenLogFile
    PlayItLive = PlayItLiveFile
    PlayoutONE = PlayoutONEMusicLogFile
    PlayoutONETraffic = PlayoutONETrafficLogFile
    RcsZettaAsciiCon = RcsZettaAsciiConLogFile
    StationPlaylist = StationPlaylistLogFile
    GenericText = GenericTextFile
    GenericTextIxdeLin = GenericTextIxdeLinFile
    GenericTextMediaFieldOnly = GenericTextMediaFieldOnlyFile
    GenericTextCsv = GenericTextCsvFile
    GenericTextTsv = GenericTextTsvFile
    GenericTextPipe = GenericTextPipeFile
    ''' <summary>
    ''' This second alias set repeats targets. For example, MyriadDb and MyriadDatabase both equal
    ''' 1001.
    ''' </summary>
    MyriadDb = MyriadDatabaseStation
    EncoDadTxt = EncoDADFile
    NexGenCsv = NexgenLogFile
    PlayoutOneOnHourNow = PlayoutONETrafficLogFile
    RcsAsciiCon = RcsZettaAsciiConLogFile
    StationPlaylistEveryHourAdif314StationExport = StationPlaylistLogFile
    ''' <summary>
    ''' The six names from here on all equal GenericTextFile (1010), so a stored value cannot tell
    ''' them apart.
    ''' </summary>
    GenericTextEveryHour = GenericTextFile
    GenericTextOnHourNow = GenericTextFile
    GenericTextOnItemStart = GenericTextFile
    PlaylistTextEveryHour = GenericTextFile
    PlaylistTextOnHourNow = GenericTextFile
    PlaylistTextOnItemStart = GenericTextFile
End Enum
End Namespace

' Declares the shared enumerations for AI voice links, category prediction, string checks,
' collision kinds and date formats. Several members carry Description attributes that give display
' text. Some enums also declare alias members, which share the numeric value of an earlier member,
' so the alias and that member compare equal.
Imports System.ComponentModel

''' <summary>
''' Each member names which fields a voice link phrase refers to, and in what order. Values run from
''' 0 (None) through 29 with no gaps, so a stored integer maps back one to one.
''' </summary>
Public Enum AiVoiceLinkPhraseReferenceEnum
    None = 0
    Title = 1
    <Description("Title, Year")>
    TitleYear = 2
    <Description("Title, Artist")>
    TitleArtist = 3
    <Description("Title, Artist, Year")>
    TitleArtistYear = 4
    Artist = 5
    <Description("Artist, Title")>
    ArtistTitle = 6
    ArtistTitleYear = 7
    <Description("Artist, Year")>
    ArtistYear = 8
    <Description("Year, Title")>
    YearTitle = 9
    <Description("Year, Artist, Title")>
    YearTitleArtist = 10
    <Description("Year, Artist")>
    YearArtist = 11
    <Description("Year, Artist, Title")>
    YearArtistTitle = 12
    Time = 13
    <Description("Station Name")>
    StationName = 14
    <Description("Station Tagline")>
    StationTagLine = 15
    <Description("Station Name, Tagline")>
    StationNameTagLine = 16
    <Description("Station Tagline, Name")>
    StationTagLineName = 17
    <Description("Station Name, Time")>
    StationNameTime = 18
    <Description("Station Tagline, Time")>
    StationTagLineTime = 19
    <Description("Station Name, Tagline, Time")>
    StationNameTagLineTime = 20
    <Description("Station Tagline, Name, Time")>
    StationTagLineNameTime = 21
    <Description("Time, Station Name")>
    TimeStationName = 22
    <Description("Time, Station Tagline")>
    TimeStationTagLine = 23
    <Description("Time, Station Name, Tagline")>
    TimeStationNameTagLine = 24
    <Description("Time, Station Tagline, Name")>
    TimeStationTagLineName = 25
    PrevTitle = 26
    PrevArtist = 27
    NextTitle = 28
    NextArtist = 29
End Enum

''' <summary>
''' Failed (32768) and Ready (65536) sit far above the two pending values, leaving room between
''' them.
''' </summary>
Public Enum AiVoiceLinkStatusEnum
    <Description("Pending generation")>
    PendingScriptGeneration = 0
    <Description("Media needs generating")>
    PendingMediaGeneration = 1
    Failed = 32768
    Ready = 65536

    ' Names the voice link editor uses: a script with tags still to fill is generated in full, a
    ' finished script waits for its media, and validated media is ready.
    Autogenerate = PendingScriptGeneration
    ''' <summary>
    ''' Each alias takes an existing member's value rather than a new number, so converting a stored
    ''' integer gives back the original name. For example, 65536 converts to Ready, and
    ''' FileGeneratedValidated equals it.
    ''' </summary>
    ScriptOnly = PendingMediaGeneration
    FileGeneratedValidated = Ready
    ScriptMediaAudioValidated = Ready
    DoesntExist = Failed
End Enum

''' <summary>
''' YearNumbersOrScript (3) is the bitwise Or of YearNumbersOnly (1) and YearScript (2). NoYear is
''' zero, and Enum.HasFlag(NoYear) is true for any value, so test for it by equality instead.
''' </summary>
<Flags>
Public Enum AiVoiceLinkYearModeFlags
    <Description("No Year")>
    NoYear = 0
    <Description("Year numbers only")>
    YearNumbersOnly = 1
    <Description("Year as script")>
    YearScript = 2
    <Description("Year numbers or script")>
    YearNumbersOrScript = 3
End Enum

Public Enum CategoryAnalysisPredictionModeEnum
    Simple = 0
    Historical = 1
End Enum

''' <summary>
''' Numbering starts at 1, so a default or unset value of 0 matches no member.
''' </summary>
Public Enum CheckStringTypeEnum
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5
End Enum

Public Enum CollisionTypeEnum
    Soft = 0
    Hard = 1
End Enum

''' <summary>
''' Member values do not follow field order, so convert by name and not by position. For example,
''' dfHHMMSS is 3 while dfYYYYMMDDHHMM is 4.
''' </summary>
Public Enum DateFormatEnum
    dfYYYYMMDD = 0
    dfYYYYMMDDHHMMSS = 1
    dfYYYYMMDDHHMMSSFFF = 2
    dfHHMMSS = 3
    dfYYYYMMDDHHMM = 4
    dfHHMM = 5
    dfDDMMYYYYHHMMSS = 6
End Enum

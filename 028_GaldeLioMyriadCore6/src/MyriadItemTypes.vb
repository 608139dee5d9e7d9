Imports System.ComponentModel

''' <summary>
''' MediaItemTypes and MediaItemTypeFilterEnum take their values from here, so renumbering a
''' member renumbers them too. Gaps such as 12 and 15 to 20 are unassigned.
''' </summary>
Public Enum MyriadItemTypes
    Empty = 0

    <Description("Absolute time")> AbsoluteTime = 1

    <Description("Basic Media item")> BasicMediaItem = 2
    Link = 3
    Advert = 4
    Hardware = 5
    <Description("Station Rules")> StationRules = 6
    Song = 7
    Script = 8

    <Description("Voice Track")> VoiceLink = 9
    <Description("Voice Track Placeholder")> VTPlaceholder = 10

    Command = 11
    <Description("Split group")> SplitGroup = 13
    <Description("Split advert break")> SplitAdvert = 14

    AutoHook = 21

    <Description("Gap time")> GapTime = 24
    <Description("Soft time")> SoftTime = 25

    <Description("Reset time")> ResetTime = 31
    Clock = 32

    <Description("Wait")> Wait = 39

    'Internal media 
    <Description("News story")> NewsStory = 41
    <Description("News media item")> NewsMedia = 42
    <Description("News bulletin")> NewsBulletin = 43

    'SMS/Social
    Social = 51

    'Image Show
    ShowInformation = 91

    <Description("Hour start")> HourStart = 98

End Enum

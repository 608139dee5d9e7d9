' Describes how a media item's audio ends, with a Description label on each of the first five
' members. Later members are numbered on from 9, and several aliases equal NonSpecific (0).
Imports System.ComponentModel

Public Enum MediaEndingEnum
    <Description("Non-specific")> NonSpecific = 0
    <Description("Ends")> Ends = 1
    <Description("Fades")> Fades = 2
    <Description("Sustain")> Sustain = 4
    <Description("Slow fade")> SlowFade = 8

    ' Members the callers use, numbered on from the ones above.
    Auto = 9
    Cold = 10
    Cut = 11
    [Default] = NonSpecific
    Eom = 13
    Fade = Fades
    FadeAndExtro = 15
    Fast = 16
    InfinityIntro = 17
    LiveFade = 18
    LongFade = 19
    None = NonSpecific
    NotSet = NonSpecific
    QuickFade = 22
    ShortFadeSmooth = 23
    SoftStart = 24
    Timesout = 25
    ''' <summary>
    ''' ToNext shares the value 1 with Ends.
    ''' </summary>
    ToNext = Ends
    Track_C = 27
    Track_F = 28
    Track_LF = 29
    Undefined = 30
    Unknown = NonSpecific
    UseItemAttribute = 32

End Enum

Imports System.ComponentModel

''' <summary>
''' Numeric order does not follow timing order: IntroMid (5) sits below IntroStart (11).
''' </summary>
Public Enum MediaItemTimingPositionNotificationEnum
    None = 0
    MediaStart = 1
    MediaEnd = 2

    IntroStart = 11
    IntroMid = 5    'Backwards compatible, but MIDs should be associated with INTROs if possible (so changed to 11)
    IntroEnd = 12

    HookStart = 21
    HookEnd = 22

    Extro = 41

    ''' <summary>
    ''' Only the bounds of each range are named. Numbers inside, such as 10002, make
    ''' Enum.IsDefined return False.
    ''' </summary>
    NowPlayingStart = &H2711  '10001
    NowPlayingStartMax = &H4E1F   '19999

    NowPlayingEnd = &H4E21 '20001
    NowPlayingEndMax = &H752F '29999

End Enum

''' <summary>
''' Intro 11, Hook 21 and Extro 41 match IntroStart, HookStart and Extro in the notification
''' enum.
''' </summary>
Public Enum MediaItemTimingPointsEnum
    None = 0
    <Description("Overall")> MediaLength = 1

    'Reserved/allocated 02 to 10 - generally incoming pre-roll(forthcoming) items

    Intro = 11
    IntroMid = 5    'Backwards compatible, but MIDs should be associated with INTROs if possible (so changed to 11)

    'Reserved/allocated 13, 15, 16 and 20

    Hook = 21   'Hook = Start of hook

    'Reserved/allocated 22 to 40 inclusive

    Extro = 41

    'Reserved/allocated 42 to 999

    <Description("Loop")> LoopBase = &H3E8&           '1000
    ''' <summary>
    ''' LoopBase to LoopMax spans 1000 to 1999. Values between have no names of their own.
    ''' </summary>
    <Description("LoopMax")> LoopMax = &H7CF&         '1999

    <Description("Now Playing")> NowPlayingItemBase = &H7D0&    '2000   Sequential from 1+ items in the player/carousel
    ''' <summary>
    ''' NowPlayingItemBase to NowPlayingItemMax spans 2000 to 2999.
    ''' </summary>
    <Description("Now Playing Max")> NowPlayingItemMax = &HBB7&  '2999

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    BackTiming = 3000
    EndPoint = Extro
    ExtroEnd = 3002
    ExtroStart = Extro
    ExtroStartMarker = 3004
    FirstLoopStart = LoopBase
    HookEnd = 3006
    HookInfo = Hook
    HookMarker = 3008
    HookPoint = Hook
    HookStart = Hook
    IntroEnd = 3011
    IntroEndMarker = 3012
    IntroFinishPoint = IntroMid
    IntroIn = 3014
    IntroItem = MediaLength
    IntroMidMarker = 3016
    IntroMidTimingInfo = IntroMid
    IntroMiddle = 3018
    IntroSevenTeen = IntroMid
    IntroStart = Intro
    IntroStartPoint = Intro
    IntroTimingInfo = Intro
    IntroZero = 3023
    LoopAllSections = 3024
    LoopInfo = LoopBase
    LoopInfoStartMax = LoopMax
    LoopInfoStartMin = LoopBase
    LoopMarker = 3028
    NowPlayingInfo = NowPlayingItemBase
    NowPlayingItemMarker = 3030
    NpInfoStartMax = NowPlayingItemMax
    NpInfoStartMin = NowPlayingItemBase
    Outro = Extro
    Start = 3034
    StartPoint = MediaLength
    StopPlay = MediaLength
    Talk = IntroMid

End Enum

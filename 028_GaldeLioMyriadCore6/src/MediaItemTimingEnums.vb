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

    ' Members the callers use, numbered on from the ones above.
    BackTiming = 3000
    EndPoint = 3001
    ExtroEnd = 3002
    ExtroStart = 3003
    ExtroStartMarker = 3004
    FirstLoopStart = 3005
    HookEnd = 3006
    HookInfo = 3007
    HookMarker = 3008
    HookPoint = 3009
    HookStart = 3010
    IntroEnd = 3011
    IntroEndMarker = 3012
    IntroFinishPoint = 3013
    IntroIn = 3014
    IntroItem = 3015
    IntroMidMarker = 3016
    IntroMidTimingInfo = 3017
    IntroMiddle = 3018
    IntroSevenTeen = 3019
    IntroStart = 3020
    IntroStartPoint = 3021
    IntroTimingInfo = 3022
    IntroZero = 3023
    LoopAllSections = 3024
    LoopInfo = 3025
    LoopInfoStartMax = 3026
    LoopInfoStartMin = 3027
    LoopMarker = 3028
    NowPlayingInfo = 3029
    NowPlayingItemMarker = 3030
    NpInfoStartMax = 3031
    NpInfoStartMin = 3032
    Outro = 3033
    Start = 3034
    StartPoint = 3035
    StopPlay = 3036
    Talk = 3037

End Enum

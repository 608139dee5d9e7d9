Imports System.ComponentModel

''' <summary>
''' Each member equals its MyriadItemTypes value, so a cast in either direction keeps its
''' meaning. No member is 0, so a default value has no name.
''' </summary>
<ComponentModel.TypeConverter(GetType(Common6.EnumNameTypeConverter))>
Public Enum MediaItemTypes
    ''' <summary>
    ''' Only this member, VoiceLink and NewsMedia carry a Description. Each initializer must be a
    ''' constant expression, so the value is fixed from MyriadItemTypes when this enum is compiled.
    ''' </summary>
    <Description("Basic item")> BasicMediaItem = MyriadItemTypes.BasicMediaItem
    Link = MyriadItemTypes.Link
    Advert = MyriadItemTypes.Advert
    ''' <summary>
    ''' The underlying type here is Integer by default, so a MyriadItemTypes value outside the
    ''' Integer range would stop compilation.
    ''' </summary>
    Song = MyriadItemTypes.Song
    <Description("Voice track")> VoiceLink = MyriadItemTypes.VoiceLink
    <Description("News item")> NewsMedia = MyriadItemTypes.NewsMedia

    ' Members the callers use, with the values of the MyriadItemTypes members of the same name.
    Ad = MyriadItemTypes.Ad
    ''' <summary>
    ''' The members below take whatever values MyriadItemTypes gives them. Where two of those share
    ''' a value, the names here share it too, and ToString on that value may return either name.
    ''' </summary>
    AdCategory = MyriadItemTypes.AdCategory
    AdvertCategory = MyriadItemTypes.AdvertCategory
    AdvertItem = MyriadItemTypes.AdvertItem
    Advertisement = MyriadItemTypes.Advertisement
    AdvertisementSpot = MyriadItemTypes.AdvertisementSpot
    Advertisements = MyriadItemTypes.Advertisements
    All = MyriadItemTypes.All
    AllItems = MyriadItemTypes.AllItems
    Audio = MyriadItemTypes.Audio
    AudioAdverts = MyriadItemTypes.AudioAdverts
    AudioFile = MyriadItemTypes.AudioFile
    Awdio = MyriadItemTypes.Awdio
    BroadcastDotRadio = MyriadItemTypes.BroadcastDotRadio
    CartItem = MyriadItemTypes.CartItem
    Category = MyriadItemTypes.Category
    ComditialSegmentElement = MyriadItemTypes.ComditialSegmentElement
    Commercial = MyriadItemTypes.Commercial
    Composition = MyriadItemTypes.Composition
    Document = MyriadItemTypes.Document
    EventContent = MyriadItemTypes.EventContent
    Features = MyriadItemTypes.Features
    FillerContent = MyriadItemTypes.FillerContent
    HotSpot = MyriadItemTypes.HotSpot
    Instruction = MyriadItemTypes.Instruction
    Jingle = MyriadItemTypes.Jingle
    Jingles = MyriadItemTypes.Jingles
    LinkCategory = MyriadItemTypes.LinkCategory
    LinkItem = MyriadItemTypes.LinkItem
    ''' <summary>
    ''' This enum has no Flags attribute. A value formed with Or that equals no member, for example
    ''' one built from LinkTypeFilterMask, prints from ToString as a plain number.
    ''' </summary>
    LinkTypeFilterMask = MyriadItemTypes.LinkTypeFilterMask
    Links = MyriadItemTypes.Links
    LiveSegmentElement = MyriadItemTypes.LiveSegmentElement
    Location = MyriadItemTypes.Location
    Log = MyriadItemTypes.Log
    Marker = MyriadItemTypes.Marker
    Media = MyriadItemTypes.Media
    MediaFile = MyriadItemTypes.MediaFile
    MixPoint = MyriadItemTypes.MixPoint
    Movement = MyriadItemTypes.Movement
    Music = MyriadItemTypes.Music
    MusicTrack = MyriadItemTypes.MusicTrack
    MyriadTrafficSimulationNewsMedia = MyriadItemTypes.MyriadTrafficSimulationNewsMedia
    NetworkSchedule = MyriadItemTypes.NetworkSchedule
    News = MyriadItemTypes.News
    NewsCategory = MyriadItemTypes.NewsCategory
    NewsItem = MyriadItemTypes.NewsItem
    ''' <summary>
    ''' None, NotSet and [Nothing] are three names, and MyriadItemTypes decides whether they are one
    ''' value. A test for None matches NotSet only if MyriadItemTypes gives them the same number.
    ''' </summary>
    None = MyriadItemTypes.None
    NotSet = MyriadItemTypes.NotSet
    ''' <summary>
    ''' The brackets let the keyword Nothing serve as a member name. On the right it needs none
    ''' because it follows a dot, and callers can write MediaItemTypes.Nothing the same way.
    ''' </summary>
    [Nothing] = MyriadItemTypes.Nothing
    Other = MyriadItemTypes.Other
    PlayList = MyriadItemTypes.PlayList
    ProgrammeSegment = MyriadItemTypes.ProgrammeSegment
    RadioAudio = MyriadItemTypes.RadioAudio
    Recording = MyriadItemTypes.Recording
    SMS = MyriadItemTypes.SMS
    ScheduleOfProgrammes = MyriadItemTypes.ScheduleOfProgrammes
    Segment = MyriadItemTypes.Segment
    Show = MyriadItemTypes.Show
    SocialMedia = MyriadItemTypes.SocialMedia
    SongCategory = MyriadItemTypes.SongCategory
    SongEntry = MyriadItemTypes.SongEntry
    SongFilterMask = MyriadItemTypes.SongFilterMask
    SongItem = MyriadItemTypes.SongItem
    Songs = MyriadItemTypes.Songs
    SponsorCreditSegue = MyriadItemTypes.SponsorCreditSegue
    Spot = MyriadItemTypes.Spot
    Standard = MyriadItemTypes.Standard
    StationID = MyriadItemTypes.StationID
    StreamedSong = MyriadItemTypes.StreamedSong
    Sweep = MyriadItemTypes.Sweep
    Sweeper = MyriadItemTypes.Sweeper
    Symphony = MyriadItemTypes.Symphony
    TalkingBook = MyriadItemTypes.TalkingBook
    TalkingNewsBulletin = MyriadItemTypes.TalkingNewsBulletin
    Teaser = MyriadItemTypes.Teaser
    Track = MyriadItemTypes.Track
    TrackAudio = MyriadItemTypes.TrackAudio
    Tracks = MyriadItemTypes.Tracks
    Undefined = MyriadItemTypes.Undefined
    Unknown = MyriadItemTypes.Unknown
    UnsignedMic = MyriadItemTypes.UnsignedMic
    Video = MyriadItemTypes.Video
    VideoFillerContent = MyriadItemTypes.VideoFillerContent
    VideoInContent = MyriadItemTypes.VideoInContent
    VoiceTrack = MyriadItemTypes.VoiceTrack
    WebLink = MyriadItemTypes.WebLink
    Wideo = MyriadItemTypes.Wideo
    Winner = MyriadItemTypes.Winner
    ''' <summary>
    ''' mtSoundTrack and numberDroppable keep the lower-case spelling from MyriadItemTypes.
    ''' Enum.Parse is case-sensitive unless told to ignore case, so "MtSoundTrack" fails to parse.
    ''' </summary>
    mtSoundTrack = MyriadItemTypes.mtSoundTrack
    numberDroppable = MyriadItemTypes.numberDroppable

End Enum

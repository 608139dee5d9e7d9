Imports System.ComponentModel

''' <summary>
''' Each member equals its MyriadItemTypes value, so a cast in either direction keeps its
''' meaning. No member is 0, so a default value has no name.
''' </summary>
Public Enum MediaItemTypes
    <Description("Basic item")> BasicMediaItem = MyriadItemTypes.BasicMediaItem
    Link = MyriadItemTypes.Link
    Advert = MyriadItemTypes.Advert
    Song = MyriadItemTypes.Song
    <Description("Voice track")> VoiceLink = MyriadItemTypes.VoiceLink
    <Description("News item")> NewsMedia = MyriadItemTypes.NewsMedia
End Enum

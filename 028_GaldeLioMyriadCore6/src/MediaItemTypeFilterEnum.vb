''' <summary>
''' AllItems is -1, outside MyriadItemTypes, so it cannot collide. The other members copy
''' MyriadItemTypes values, so casts keep their meaning.
''' </summary>
Public Enum MediaItemTypeFilterEnum
    AllItems = -1

    BasicMediaItem = MyriadItemTypes.BasicMediaItem
    Link = MyriadItemTypes.Link
    Advert = MyriadItemTypes.Advert
    Song = MyriadItemTypes.Song

    NewsMedia = MyriadItemTypes.NewsMedia
    VoiceLink = MyriadItemTypes.VoiceLink

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    All = AllItems

End Enum

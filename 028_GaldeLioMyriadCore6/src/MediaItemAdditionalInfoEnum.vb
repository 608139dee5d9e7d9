''' <summary>
''' Two flag sets that choose which optional details to load with a media item.
''' MediaItemAdditionalInfoEnum is a Long, so its members can use bits above 31. Its first block
''' takes single bits up to &amp;H8000, and Full covers all sixteen low bits. Its later block adds
''' members on higher bits and many aliases that reuse an earlier value, so testing an alias tests
''' the same bit. MediaItemExtraInfoEnum is a separate Integer flag set with one detail.
''' </summary>
<Flags>
Public Enum MediaItemAdditionalInfoEnum As Long
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0001
    '[Unused]                   '0000 0000 0000 0000    0000 0000 0000 0010
    HasNotes = &H4&             '0000 0000 0000 0000    0000 0000 0000 0100 
    FullNotes = &H8&            '0000 0000 0000 0000    0000 0000 0000 1000

    FirstImage = &H10&          '0000 0000 0000 0000    0000 0000 0001 0000 
    AllImages = &H20&           '0000 0000 0000 0000    0000 0000 0010 0000
    Copyright = &H40&           '0000 0000 0000 0000    0000 0000 0100 0000

    CustomFields = &H80&        '0000 0000 0000 0000    0000 0000 1000 0000
    FullAttributes = &H100&     '0000 0000 0000 0000    0000 0001 0000 0000
    FirstReleaseYear = &H200&   '0000 0000 0000 0000    0000 0010 0000 0000

    Album = &H400&              '0000 0000 0000 0000    0000 0100 0000 0000
    AllDates = &H800&           '0000 0000 0000 0000    0000 1000 0000 0000
    ItemScheduling = &H1000&    '0000 0000 0000 0000    0001 0000 0000 0000
    PerStationAllAttributes = &H2000&    '0000 0000 0000 0000    0010 0000 0000 0000
    FirstCategory = &H4000&     '0000 0000 0000 0000    0100 0000 0000 0000
    ''' <summary>
    ''' ExtraFields has the same value as PerStationAllAttributes (&amp;H2000), as do the aliases
    ''' MusicBrainzId, AllAttributesStations and PerStationAttrs. A request for any one of them
    ''' therefore cannot be told apart from the others.
    ''' </summary>
    ExtraFields = &H2000&       '0000 0000 0000 0000    0010 0000 0000 0000

    MediaFormat = &H8000&       '0000 0000 0000 0000 1000 0000 0000 0000

    ''' <summary>
    ''' Full (65535) leaves out every member from AllRulesAttributes (65536) upward. For example,
    ''' Full And Cues is 0, so a caller who wants cues along with everything else must Or Cues in.
    ''' </summary>
    Full = &HFFFF&              '0000 0000 0000 0000 1111 1111 1111 1111

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    ALL = Full
    ''' <summary>
    ''' AccessedBy (1) and AllReadWrite (2) use the two low bits the first block left free, so both
    ''' fall inside Full.
    ''' </summary>
    AccessedBy = 1
    AlbumData = Album
    AlbumId = Album
    AlbumInfo = Album
    AlbumTitle = Album
    AlbumTitles = Album
    AllAttributesStations = PerStationAllAttributes
    AllInfo = Full
    AllReadWrite = 2
    AllRulesAttributes = 65536
    ArtistNames = 131072
    Artists = 262144
    Attributes = FullAttributes
    AttributesFull = FullAttributes
    AudioFormat = MediaFormat
    BasicItemFullInfo = 524288
    BinningLegacyData = 1048576
    Categories = FirstCategory
    ChartTitles = 2097152
    CopyrightArtists = Copyright
    CopyrightInfo = Copyright
    Cues = 4194304
    DeleteDateInfo = AllDates
    DeleteReason = 8388608
    DeletedDate = AllDates
    DeletedDateTime = AllDates
    DiffusionsData = 16777216
    Enhanced = 33554432
    Fades = 67108864
    FilePaths = 134217728
    ForPreview = 268435456
    FoundInDirectory = 536870912
    GetMoreInfo = 1073741824
    ''' <summary>
    ''' From here on, values pass Int32.MaxValue and carry the L suffix. GetQuickLog is bit 31
    ''' (2147483648), which fits only because the enum is declared As Long.
    ''' </summary>
    GetQuickLog = 2147483648L
    GetSongCompositionQuick = 4294967296L
    GroupContent = 8589934592L
    HasImageLocations = AllImages
    HotKeys = 17179869184L
    Image = FirstImage
    ImageAlbumDetails = Album
    ImageLocations = AllImages
    ImageLocationsNoVisualisations = AllImages
    Images = AllImages
    IncludeCoreAttributes = FullAttributes
    IncludeItemAttributes = FullAttributes
    IncludeMetadata = 34359738368L
    IncludeVoiceTracks = 68719476736L
    ItemAttributes = FullAttributes
    ItemData = 137438953472L
    ItemInTrashCan = 274877906944L
    ItemInfo = 549755813888L
    ItemMetaData = 1099511627776L
    ItemNotes = HasNotes
    ItemSchedule = ItemScheduling
    Levels = 2199023255552L
    Link = 4398046511104L
    LoadItemAttributes = FullAttributes
    LoadItemSchedulingBasic = ItemScheduling
    Location = 8796093022208L
    MediaCopyright = Copyright
    MusicBrainzId = ExtraFields
    NoteDocuments = FullNotes
    Notes = HasNotes
    NotesFull = FullNotes
    NotesInfo = HasNotes
    [Nothing] = None
    OriginalMediaLocation = 35184372088832L
    OrphanedMediaItems = 70368744177664L
    PacketItemInUseCount = 140737488355328L
    PerStationAttrs = PerStationAllAttributes
    PerStationCategories = FirstCategory
    Pointers = 281474976710656L
    ProductionEpisodes = 562949953421312L
    ReadExtendedCodes = 1125899906842624L
    Release = FirstReleaseYear
    Scheduling = ItemScheduling
    Song = 4503599627370496L
    Status = 9007199254740992L
    TechAndPlayrecCountLastSubcatSecondaryMedia = 18014398509481984L
    TrackCommands = 36028797018963968L
    Usage = 72057594037927936L
    _All = Full
    _Attributes = FullAttributes
    _RelatedMediaItems = 144115188075855872L
    includeAttributes = FullAttributes
    includeSchedulingAfterDate = ItemScheduling

End Enum

<Flags>
Public Enum MediaItemExtraInfoEnum
    None = 0                    '0000 0000 0000 0000    0000 0000 0000 0000

    ''' <summary>
    ''' MostRecentPlay is the only real bit here; _None is another name for 0.
    ''' </summary>
    MostRecentPlay = &H1&

    ' Members the callers use: other names for a member above share its value; new ones are numbered on.
    _None = None

End Enum

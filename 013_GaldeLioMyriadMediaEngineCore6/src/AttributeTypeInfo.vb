''' <summary>
''' Pairs an attribute type with a free description, and defines every attribute type number in one
''' enum. Most enum members are aliases that share a value with a primary member, so names with
''' equal numbers are the same value and compare equal: SCHTX, SubTypeTexture, TextureAttribute and
''' Characteristic3 all hold 25, the same as Texture. Most aliases carry a Description naming their
''' primary member. The enum is also tied to EnumNameTypeConverter. AttributeType holds one of these
''' values, and Description holds text set through the second constructor or the properties.
''' </summary>
Public Class AttributeTypeInfo
    ''' <summary>
    ''' Because many names share one value, Enum.ToString or Enum.GetName on such a value may return
    ''' any of its names. The Description attributes on the aliases give the primary name for code
    ''' that reads them.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
    Public Enum AttributesTypeEnum
        ''' <summary>
        ''' The primary types keep fixed numbers. 1 to 4 are the positional types, the
        ''' characteristics sit on the odd numbers 21 to 29, and Tag is 99. Changing a value here
        ''' also changes the value of every alias defined from it.
        ''' </summary>
        Category = 1
        Type = 2
        Gender = 3
        Era = 4
        Energy = 21
        Tempo = 23
        Texture = 25
        Mood = 27
        Burnout = 29
        Tag = 99

        ''' <summary>
        ''' Any attribute type, as the readers' filters take it (-1).
        ''' </summary>
        All = -1
        ''' <summary>
        ''' Nothing is a Visual Basic keyword, so the name needs brackets. It holds -1, like All,
        ''' and is described as All.
        ''' </summary>
        <ComponentModel.Description("All")> [Nothing] = All
        ''' <summary>No attribute type; a rule number whose type part is 0.</summary>
        Undefined = 0

        ' Names other parts of the program use for the members above. Types 1 to 4 are also the
        ' positional attributes that LogItem mirrors into Information(1 + type).
        <ComponentModel.Description("Category")> Categories = Category
        ''' <summary>
        ''' Each alias holds its primary member's number. Parsing "Rotation", for example, gives 1,
        ''' which equals Category.
        ''' </summary>
        <ComponentModel.Description("Category")> Base = Category
        <ComponentModel.Description("Category")> Main = Category
        <ComponentModel.Description("Category")> MainCategory = Category
        <ComponentModel.Description("Category")> System = Category
        <ComponentModel.Description("Type")> MediaItemGenericTypeItem = Type
        <ComponentModel.Description("Category")> GeneralCategory = Category
        <ComponentModel.Description("Category")> General = Category
        <ComponentModel.Description("Category")> Media = Category
        <ComponentModel.Description("Category")> MediaType = Category
        <ComponentModel.Description("Category")> [String] = Category
        <ComponentModel.Description("Category")> Rotation = Category
        <ComponentModel.Description("Category")> Attribute = Category
        <ComponentModel.Description("Category")> Attribute1 = Category
        <ComponentModel.Description("Era")> Attribute4 = Era
        <ComponentModel.Description("Era")> Band = Era
        <ComponentModel.Description("Era")> Produced = Era
        <ComponentModel.Description("Era")> MusicEra = Era
        <ComponentModel.Description("Tag")> Tags = Tag
        <ComponentModel.Description("Tag")> ItemTag = Tag
        <ComponentModel.Description("Tag")> TagCategory = Tag
        <ComponentModel.Description("Tag")> Special = Tag
        ''' <summary>The five characteristics, two apart from Energy (21) to Burnout (29).</summary>
        <ComponentModel.Description("Energy")> Characteristic1 = Energy
        <ComponentModel.Description("Tempo")> Characteristic2 = Tempo
        <ComponentModel.Description("Texture")> Characteristic3 = Texture
        <ComponentModel.Description("Mood")> Characteristic4 = Mood
        <ComponentModel.Description("Burnout")> Characteristic5 = Burnout
        ' The media library's names for the types it lists and searches.
        <ComponentModel.Description("Category")> MediaTypes = Category
        <ComponentModel.Description("Type")> SubTypeType = Type
        <ComponentModel.Description("Type")> Types = Type
        <ComponentModel.Description("Gender")> SubTypeGender = Gender
        <ComponentModel.Description("Gender")> Genders = Gender
        <ComponentModel.Description("Era")> SubTypeEra = Era
        <ComponentModel.Description("Era")> Eras = Era
        <ComponentModel.Description("Energy")> SubTypeEnergy = Energy
        <ComponentModel.Description("Tempo")> SubTypeBpmSpeed = Tempo
        <ComponentModel.Description("Texture")> SubTypeTexture = Texture
        <ComponentModel.Description("Mood")> SubTypeMoodType = Mood
        <ComponentModel.Description("Burnout")> BurnoutType = Burnout
        <ComponentModel.Description("Tag")> TagType = Tag

        ' Further types, numbered on below 99: rule numbers carry the type in two digits.
        Genre = 30
        Filter = 31
        <ComponentModel.Description("Category")> TitularGenre = Category
        ShowCategory = 33
        Style = 34
        Language = 35
        Region = 36
        ThemeCategory = 37
        GenreSubcategory = 38
        <ComponentModel.Description("Category")> Standard = Category
        Location = 40
        <ComponentModel.Description("Era")> Timeslot = Era
        Demographic = 42
        CustomHandling1 = 43
        CustomHandling2 = 44
        CustomHandling3 = 45
        CustomHandling4 = 46
        CustomHandling5 = 47
        CustomHandling6 = 48
        CustomHandling7 = 49
        LinkCategory = 50
        NewsCategory = 51
        AdCategory = 52
        FeatureCategory = 53
        Promotion = 54
        MixMinus = 55
        FirstArtist = 56
        SecondArtist = 57
        ThirdArtist = 58
        FourthArtist = 59
        FifthArtist = 60
        Orchestra = 61
        Custom = 62
        AllowsExactHour = 63
        AllowsExactTimeOfDay = 64
        AllowsExactDayOfWeek = 65
        ArtistGroupNonFU = 66
        ArtistNonFU = 67
        AlbumNonFU = 68
        ItemTitleNonFU = 69
        MediaItemNonFU = 70
        ArtistGroup = 71
        Artist = 72
        Album = 73
        DaysOfWeek = 74
        ExplicitLanguage = 75
        MiscCharacteristic = 76
        DjCompatibility = 77
        Sentiment = 78
        Adult = 79
        LocalInternational = 80
        Intensity = 81
        SegmentStation = 82
        CarrierAttribute = 83
        ProducerAttribute = 84
        GenreAttribute = 85
        InstrumentalVocalSound = 86
        SubjectAttribute = 87
        DayPart = 88
        ActiveVoice = 89
        Model = 90
        Station = 91
        ' The codes of an RCS Selector database that have no type of their own above.
        StationCuts = 92
        ArtistFormat = 93
        MusicFormat = 94
        Layout = 95
        Rate = 96
        <ComponentModel.Description("Gender")> ArtistGender = Gender
        <ComponentModel.Description("Type")> ArtistType = Type
        ''' <summary>
        ''' Unknown is 0. So are None, UnCategorised and Unformatted further down. All of them equal
        ''' Undefined, which is also the value of an AttributeType that was never set.
        ''' </summary>
        Unknown = Undefined
        <ComponentModel.Description("Region")> Regions = Region
        ''' <summary>
        ''' News holds 51, the value of NewsCategory, so it compares equal to it.
        ''' </summary>
        <ComponentModel.Description("NewsCategory")> News = NewsCategory

        ' Types that only imports and the item's own records use.
        MusicTemplate = 100
        <ComponentModel.Description("Category")> PacketItemType = Category
        CollisionsDetail = 102
        Other = 103
        <ComponentModel.Description("Artist")> Artists = Artist
        Talent = 104
        Feature = 105
        TrackCategory1 = 106
        TrackCategory2 = 107
        MarkerCategory = 108
        Advertiser = 109
        HourProfile = 110
        ImageColorType = 111
        <ComponentModel.Description("Category")> AttributeCategory = Category
        <ComponentModel.Description("Category")> CategoryLink = Category
        MyriadKeyedAttribute = 114
        StationStages = 115
        Toggle = 116
        FullText = 117
        versionInfo = 118
        UserDefined = 119
        util = 120
        ''' <summary>
        ''' ItemType and MusicStyle equal Type (2), but unlike most aliases they carry no
        ''' Description attribute.
        ''' </summary>
        ItemType = Type
        MusicStyle = Type
        ' Names the database screens use: the positional attributes as the log's Information
        ' slots name them, the import sheets' codes, and the characteristics.
        <ComponentModel.Description("Type")> Group = Type
        <ComponentModel.Description("Gender")> SubCategory = Gender
        <ComponentModel.Description("Era")> SubGroup = Era
        <ComponentModel.Description("Category")> AudioItems = Category
        <ComponentModel.Description("Type")> SCHT = Type
        <ComponentModel.Description("Gender")> SCHG = Gender
        <ComponentModel.Description("Era")> SCHE = Era
        ''' <summary>
        ''' Characteristic, in the singular, is Tag (99). It is not one of the characteristics from
        ''' 21 to 29.
        ''' </summary>
        <ComponentModel.Description("Tag")> Characteristic = Tag
        <ComponentModel.Description("Energy")> SCHC5 = Energy
        <ComponentModel.Description("Tempo")> SCHTE = Tempo
        <ComponentModel.Description("Texture")> SCHTX = Texture
        <ComponentModel.Description("Mood")> SCHMO = Mood
        <ComponentModel.Description("Burnout")> SCHBU = Burnout
        <ComponentModel.Description("Energy")> EnergyAttribute = Energy
        <ComponentModel.Description("Tempo")> TempoAttribute = Tempo
        <ComponentModel.Description("Texture")> TextureAttribute = Texture
        <ComponentModel.Description("Mood")> MoodAttribute = Mood
        None = Undefined
        UnCategorised = Undefined
        Unformatted = Undefined
        <ComponentModel.Description("Category")> Bookends = Category
        ''' <summary>The attribute types of the station's own lists: every type, as the readers' filters take it.</summary>
        Normal = All
        <ComponentModel.Description("Category")> classAttribute = Category
        <ComponentModel.Description("Era")> descriptionAttribute = Era
    End Enum

    ''' <summary>
    ''' Left at 0 (Undefined) when the parameterless constructor is used.
    ''' </summary>
    Public Property AttributeType As AttributesTypeEnum
    Public Property Description As String

    ''' <summary>
    ''' Leaves AttributeType as Undefined (0) and Description as Nothing, so both need setting
    ''' afterwards.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Stores both values as given, with no check. A number that has no enum member, such as 32, is
    ''' kept as it is.
    ''' </summary>
    Sub New(type As AttributesTypeEnum, description As String)

        Me.AttributeType = type
        Me.Description = description
    End Sub
End Class

' Defines the abstract base of every schedule rule and the numbering scheme that identifies each
' rule and each rejection reason the scheduler can report. A rule number is an area base plus an
' offset. GetRuleArea maps a number back to its area by fixed ranges, and RuleType subtracts that
' area to recover the offset. Shared lookups turn a number into its long description and the
' captions of its primary and secondary settings, and the instance properties call them with the
' rule's own RuleNumber. Concrete rules supply the number, name, summary and a string form of
' their settings, and announce edits through NotifyPropertyChanged.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Schedule.Rules
    ''' <summary>
    ''' Serialized under the contract name scheduleRule. The KnownType list lets
    ''' DataContractSerializer read a member declared as RuleBase back as one of these five
    ''' subclasses. A subclass missing from this list cannot be read through such a member unless
    ''' the serializer learns of it some other way.
    ''' </summary>
    <DataContract(Name:="scheduleRule")>
    <KnownType(GetType(NoRulesRule))>
    <KnownType(GetType(SeparationRule))>
    <KnownType(GetType(HourProtectionRule))>
    <KnownType(GetType(MinMaxRule))>
    <KnownType(GetType(FollowRule))>
    Public MustInherit Class RuleBase
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' The setters in this class raise it only when a value actually changes, and always
        ''' through NotifyPropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler _
     Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Link rule numbers span 30000 to 39999. GetRuleArea maps only 30000-30099 to LinkRules,
        ''' and the top of the span, 39900-39999, holds the link tag attribute numbers.
        ''' </summary>
        Friend Const LINK_RULES_BASE As Integer = 30000
        Friend Const LINK_RULES_MAX As Integer = 39999

        ''' <summary>
        ''' Song rule numbers span 70000 to 79999. The plain song rules use 70000-70099, and each
        ''' song sub-area below takes its own block of 100: title 70200, artist 70300, artist group
        ''' 70400, album 70600.
        ''' </summary>
        Friend Const SONG_RULES_BASE As Integer = 70000
        Friend Const SONG_RULES_MAX As Integer = 79999

        ''' <summary>
        ''' Base for the timing restrictions: the hour grid is 1101, start/end dates 1111 and
        ''' item-followed-by 1201. GetRuleArea has no case for them, so their area is Unknown (0)
        ''' and RuleType returns the whole number, e.g. 1101.
        ''' </summary>
        Const TIMING_RESTRICTIONS_BASE As Integer = 1000

        ' advert priority
        Const ADVERT_RULES_BASE As Integer = 40000
        ''' <summary>
        ''' The advertiser base also closes the advert range, because GetRuleArea maps 40000-40299
        ''' to AdvertRules. No case covers 40300 and above, so AdvertAdvertiserAlreadyInBreak
        ''' (40311) gets area Unknown, not AdvertiserRules.
        ''' </summary>
        Const ADVERT_ADVERTISER_RULES_BASE As Integer = 40300


        ' song 

        Const SONG_TITLE_RULES_BASE As Integer = 70200
        Const SONG_ARTIST_RULES_BASE As Integer = 70300
        Const SONG_ARTIST_GROUP_RULES_BASE As Integer = 70400
        Const SONG_ALBUM_RULES_BASE As Integer = 70600


        ' song attribute

        Friend Const SONG_ATTRIBUTE_RULES_BASE As Integer = 700000
        ''' <summary>
        ''' Song attribute numbers span 700000-799999. Each attribute kind owns a block of 100 at
        ''' 700000 + kind × 100: category 1, type 2, gender 3, era 4, energy 21, tempo 23, texture
        ''' 25, mood 27, burnout 29 and tag 99. GetRuleArea returns only SongAttributeRules for the
        ''' whole span.
        ''' </summary>
        Friend Const SONG_ATTRIBUTE_RULES_MAX As Integer = 799999

        ''' <summary>
        ''' Worked numbers for the category block: forced in clock is 700101, empty is 700105 and
        ''' min/max/sep/follow is 700112.
        ''' </summary>
        Const SONG_ATTRIBUTE_RULES_CATEGORY_BASE As Integer = 700100
        Const SONG_ATTRIBUTE_RULES_TYPE_BASE As Integer = 700200
        Const SONG_ATTRIBUTE_RULES_GENDER_BASE As Integer = 700300
        Const SONG_ATTRIBUTE_RULES_ERA_BASE As Integer = 700400
        ''' <summary>
        ''' The scaled attributes start at kind 21 and step by 200 (702100, 702300, 702500, 702700,
        ''' 702900), so each has 100 free numbers above its block.
        ''' </summary>
        Const SONG_ATTRIBUTE_RULES_ENERGY_BASE As Integer = 702100
        Const SONG_ATTRIBUTE_RULES_TEMPO_BASE As Integer = 702300
        Const SONG_ATTRIBUTE_RULES_TEXTURE_BASE As Integer = 702500
        Const SONG_ATTRIBUTE_RULES_MOOD_BASE As Integer = 702700
        Const SONG_ATTRIBUTE_RULES_BURNOUT_BASE As Integer = 702900

        ''' <summary>
        ''' Tag numbers in this block are 709901 (forced), 709902 (prevented) and 709912 (max in a
        ''' row).
        ''' </summary>
        Const SONG_ATTRIBUTE_RULES_TAG_BASE As Integer = 709900


        ' link
        Friend Const LINK_ATTRIBUTE_RULES_BASE As Integer = 300000
        ''' <summary>
        ''' Link attribute blocks mirror the song ones at 300000 + kind × 100 with the same kind
        ''' numbers. A link attribute number is therefore its song counterpart minus 400000, e.g.
        ''' SongTypeFollow 700214 and LinkTypeFollow 300214.
        ''' </summary>
        Friend Const LINK_ATTRIBUTE_RULES_MAX As Integer = 399999

        Const LINK_ATTRIBUTE_RULES_CATEGORY_BASE As Integer = 300100
        Const LINK_ATTRIBUTE_RULES_TYPE_BASE As Integer = 300200
        Const LINK_ATTRIBUTE_RULES_GENDER_BASE As Integer = 300300
        Const LINK_ATTRIBUTE_RULES_ERA_BASE As Integer = 300400
        Const LINK_ATTRIBUTE_RULES_ENERGY_BASE As Integer = 302100
        Const LINK_ATTRIBUTE_RULES_TEMPO_BASE As Integer = 302300
        Const LINK_ATTRIBUTE_RULES_TEXTURE_BASE As Integer = 302500
        Const LINK_ATTRIBUTE_RULES_MOOD_BASE As Integer = 302700
        Const LINK_ATTRIBUTE_RULES_BURNOUT_BASE As Integer = 302900

        ''' <summary>
        ''' Unlike the other link attribute bases, this one lies below 300000, inside the link-rules
        ''' span. The link tag numbers 39901, 39902 and 39912 therefore need the separate
        ''' 39900-39999 range in GetRuleArea to reach LinkAttributeRules.
        ''' </summary>
        Const LINK_ATTRIBUTE_RULES_TAG_BASE As Integer = 39900


        ' advert attribute
        Friend Const ADVERT_ATTRIBUTE_RULES_BASE As Integer = 400000
        ''' <summary>
        ''' Only the category block of the advert attribute span is used. GetRuleArea has no case
        ''' for 400000 and above, so AdvertWrongCategory (400101) has area Unknown.
        ''' </summary>
        Const ADVERT_ATTRIBUTE_RULES_CATEGORY_BASE As Integer = 400100

        ''' <summary>
        ''' Names the offset left after RuleType subtracts the area. 11 is a plain separation and 21
        ''' a plain hour protection, matching the +11 and +21 offsets used in every song and link
        ''' area. Other offsets, such as 12 for adjacent-day separation, convert to values with no
        ''' named member.
        ''' </summary>
        Public Enum RuleTypeEnum
            Unknown = 0
            Separation = 11
            HourProtection = 21
        End Enum

        ''' <summary>
        ''' Reasons a min/max rule rejects an item. The members are distinct bits, so several
        ''' reasons combine with Or, e.g. MinInRow Or Separation = 5, and HasFlag tests each one.
        ''' Unknown (0) is the empty set.
        ''' </summary>
        <Flags()>
        Public Enum MinMaxRuleReasonFlags
            Unknown = 0
            <Description("Minimum in a row")> MinInRow = 1
            <Description("Maximum in a row")> MaxInRow = 2
            <Description("Separation")> Separation = 4
            <Description("Not allowed")> NotAllowed = 8
        End Enum

        ''' <summary>
        ''' Each member's value is the base constant of its range, which is what lets RuleType
        ''' subtract an area from a rule number. GetRuleArea only ever returns Unknown, LinkRules,
        ''' AdvertRules, SongRules, the four song sub-areas, SongAttributeRules and
        ''' LinkAttributeRules.
        ''' </summary>
        Public Enum RuleAreaEnum
            Unknown = 0
            LinkRules = LINK_RULES_BASE
            AdvertRules = ADVERT_RULES_BASE
            AdvertiserRules = ADVERT_ADVERTISER_RULES_BASE
            SongRules = SONG_RULES_BASE
            ''' <summary>
            ''' Song sub-area members equal their block starts, e.g. SongTitleRules is 70200, which
            ''' GetRuleArea returns for any number from 70200 to 70299.
            ''' </summary>
            SongTitleRules = SONG_TITLE_RULES_BASE
            SongArtistRules = SONG_ARTIST_RULES_BASE
            SongArtistGroupRules = SONG_ARTIST_GROUP_RULES_BASE
            SongAlbumRules = SONG_ALBUM_RULES_BASE
            SongAttributeRules = SONG_ATTRIBUTE_RULES_BASE
            ''' <summary>
            ''' The per-kind members mark attribute blocks but are never produced by GetRuleArea. To
            ''' find the kind of an attribute rule, compare its number with these values, e.g.
            ''' 700214 lies in SongTypeAttributeRules (700200-700299).
            ''' </summary>
            SongCategoryAttributeRules = SONG_ATTRIBUTE_RULES_CATEGORY_BASE
            SongTypeAttributeRules = SONG_ATTRIBUTE_RULES_TYPE_BASE
            SongGenderAttributeRules = SONG_ATTRIBUTE_RULES_GENDER_BASE
            SongEraAttributeRules = SONG_ATTRIBUTE_RULES_ERA_BASE
            SongEnergyAttributeRules = SONG_ATTRIBUTE_RULES_ENERGY_BASE
            SongTempoAttributeRules = SONG_ATTRIBUTE_RULES_TEMPO_BASE
            SongTextureAttributeRules = SONG_ATTRIBUTE_RULES_TEXTURE_BASE
            SongMoodAttributeRules = SONG_ATTRIBUTE_RULES_MOOD_BASE
            SongBurnoutAttributeRules = SONG_ATTRIBUTE_RULES_BURNOUT_BASE
            SongTagAttributeRules = SONG_ATTRIBUTE_RULES_TAG_BASE

            LinkAttributeRules = LINK_ATTRIBUTE_RULES_BASE
            LinkCategoryAttributeRules = LINK_ATTRIBUTE_RULES_CATEGORY_BASE
            LinkTypeAttributeRules = LINK_ATTRIBUTE_RULES_TYPE_BASE
            LinkGenderAttributeRules = LINK_ATTRIBUTE_RULES_GENDER_BASE
            LinkEraAttributeRules = LINK_ATTRIBUTE_RULES_ERA_BASE
            LinkEnergyAttributeRules = LINK_ATTRIBUTE_RULES_ENERGY_BASE
            LinkTempoAttributeRules = LINK_ATTRIBUTE_RULES_TEMPO_BASE
            LinkTextureAttributeRules = LINK_ATTRIBUTE_RULES_TEXTURE_BASE
            LinkMoodAttributeRules = LINK_ATTRIBUTE_RULES_MOOD_BASE
            LinkBurnoutAttributeRules = LINK_ATTRIBUTE_RULES_BURNOUT_BASE
            LinkTagAttributeRules = LINK_ATTRIBUTE_RULES_TAG_BASE
        End Enum

        ''' <summary>
        ''' Every rule and rejection reason is an area base plus an offset. The separation family
        ''' uses the same offsets in each area: +11 any time, +12 previous/next day, +13 weekday,
        ''' +14 weekend, +16 nearest play. Each hour-protection form is its separation offset plus
        ''' 10 (+21 to +26), and +27 to +29 are drive time. Description attributes hold the display
        ''' text for each member.
        ''' </summary>
        Public Enum RuleNumberEnum
            <Description("No Rules")> NoRules = 0
            <Description("Too many items rejected, so only a summary of example items and their rejection reasons are shown")> TooManyItemsRejected = 1

            ''' <summary>
            ''' Like NoRules and TooManyItemsRejected, this has no area base, so GetRuleArea returns
            ''' Unknown for it.
            ''' </summary>
            <Description("Media Packet doesn't contain any schedulable Media Items")> PacketIsEmpty = 101

            <Description("Hour Restriction Grid")> HourRestriction = TIMING_RESTRICTIONS_BASE + 101
            <Description("Start/End Dates")> StartEndDateRestriction = TIMING_RESTRICTIONS_BASE + 111
            <Description("Item Followed By Attributes")> ItemFollowedByAttributesRestriction = TIMING_RESTRICTIONS_BASE + 201

            ' advert
            <Description("Advert already in this break")> AdvertAlreadyInBreak = ADVERT_RULES_BASE + 11
            <Description("Advertiser already in this break")> AdvertAdvertiserAlreadyInBreak = ADVERT_ADVERTISER_RULES_BASE + 11
            ''' <summary>
            ''' Capacity reasons use offsets +101 and +102, and collisions use +111 and +119. All of
            ''' these stay below 40300 and so fall in AdvertRules.
            ''' </summary>
            <Description("Break Full (max advert count)")> AdvertBreakFullMaxCount = ADVERT_RULES_BASE + 101
            <Description("Break Full (max advert duration)")> AdvertBreakFullMaxDuration = ADVERT_RULES_BASE + 102
            ''' <summary>
            ''' Soft and hard collisions are separate reasons, 40111 and 40119, with the top/tail
            ''' reason at 40121.
            ''' </summary>
            <Description("Advert Soft collision")> AdvertSoftCollision = ADVERT_RULES_BASE + 111
            <Description("Advert Hard collision")> AdvertHardCollision = ADVERT_RULES_BASE + 119
            <Description("Break already has advert with Top or Tail")> AdvertBreakAlreadyHasTopOrTail = ADVERT_RULES_BASE + 121

            ' advert attribute
            <Description("Advert wrong Category")> AdvertWrongCategory = ADVERT_ATTRIBUTE_RULES_CATEGORY_BASE + 1

            ' song
            <Description("Song Year forced in Clock")> SongYearForceClock = SONG_RULES_BASE + 5
            <Description("Song Ending forced in Clock")> SongEndingForceClock = SONG_RULES_BASE + 9

            ''' <summary>
            ''' Plain song rules: 70011 is separation, 70012-70016 are its day-window variants,
            ''' 70021-70026 the matching hour protections and 70027-70029 drive time. The title,
            ''' artist, artist group and album blocks below repeat exactly these offsets on their
            ''' own bases.
            ''' </summary>
            <Description("Song Separation")> SongSeparation = SONG_RULES_BASE + 11
            <Description("Song Previous/Next day (plus X) Separation")> SongAdjacentDaySeparation = SONG_RULES_BASE + 12
            <Description("Song Last/Next Weekday Separation")> SongLastNextWeekdaySeparation = SONG_RULES_BASE + 13
            <Description("Song Last/Next Weekend Separation")> SongLastNextWeekendSeparation = SONG_RULES_BASE + 14
            <Description("Song Nearest Play Separation (Dynamic Dayparting)")> SongNearestPlaySeparation = SONG_RULES_BASE + 16
            <Description("Song Hour Protection")> SongHourProtection = SONG_RULES_BASE + 21
            <Description("Song Previous/Next day (plus X) Hour Protection")> SongAdjacentDayHourProtection = SONG_RULES_BASE + 22
            <Description("Song Last/Next Weekday Hour Protection")> SongLastNextWeekdayHourProtection = SONG_RULES_BASE + 23
            <Description("Song Last/Next Weekend Hour Protection")> SongLastNextWeekendHourProtection = SONG_RULES_BASE + 24
            <Description("Song Nearest Play Hour Protection")> SongNearestPlayHourProtection = SONG_RULES_BASE + 26

            ''' <summary>
            ''' Drive-time hour protections have no separation counterpart. They exist for the song,
            ''' title, artist, artist group and album areas, but not for links.
            ''' </summary>
            <Description("Song DriveTime Hour Protection")> SongDriveTimeHourProtection = SONG_RULES_BASE + 27
            <Description("Song DriveTime Weekday Hour Protection")> SongDriveTimeWeekdayHourProtection = SONG_RULES_BASE + 28
            <Description("Song DriveTime Weekend Hour Protection")> SongDriveTimeWeekendHourProtection = SONG_RULES_BASE + 29

            ' song title
            <Description("Song Title Separation")> SongTitleSeparation = SONG_TITLE_RULES_BASE + 11
            <Description("Song Title Previous/Next day (plus X) Separation")> SongTitleAdjacentDaySeparation = SONG_TITLE_RULES_BASE + 12
            <Description("Song Title Last/Next Weekday Separation")> SongTitleLastNextWeekdaySeparation = SONG_TITLE_RULES_BASE + 13
            <Description("Song Title Last/Next Weekend Separation")> SongTitleLastNextWeekendSeparation = SONG_TITLE_RULES_BASE + 14
            <Description("Song Title Nearest Play Separation (Dynamic Dayparting)")> SongTitleNearestPlaySeparation = SONG_TITLE_RULES_BASE + 16
            <Description("Song Title Hour Protection")> SongTitleHourProtection = SONG_TITLE_RULES_BASE + 21
            <Description("Song Title Previous/Next day (plus X) Hour Protection")> SongTitleAdjacentDayHourProtection = SONG_TITLE_RULES_BASE + 22
            <Description("Song Title Last/Next Weekday Hour Protection")> SongTitleLastNextWeekdayHourProtection = SONG_TITLE_RULES_BASE + 23
            <Description("Song Title Last/Next Weekend Hour Protection")> SongTitleLastNextWeekendHourProtection = SONG_TITLE_RULES_BASE + 24
            <Description("Song Title Nearest Play Hour Protection")> SongTitleNearestPlayHourProtection = SONG_TITLE_RULES_BASE + 26

            <Description("Song Title DriveTime Hour Protection")> SongTitleDriveTimeHourProtection = SONG_TITLE_RULES_BASE + 27
            <Description("Song Title DriveTime Weekday Hour Protection")> SongTitleDriveTimeWeekdayHourProtection = SONG_TITLE_RULES_BASE + 28
            <Description("Song Title DriveTime Weekend Hour Protection")> SongTitleDriveTimeWeekendHourProtection = SONG_TITLE_RULES_BASE + 29


            ' song artist
            <Description("Song Artist Separation")> SongArtistSeparation = SONG_ARTIST_RULES_BASE + 11
            <Description("Song Artist Previous/Next day (plus X) Separation")> SongArtistAdjacentDaySeparation = SONG_ARTIST_RULES_BASE + 12
            <Description("Song Artist Last/Next Weekday Separation")> SongArtistLastNextWeekdaySeparation = SONG_ARTIST_RULES_BASE + 13
            <Description("Song Artist Last/Next Weekend Separation")> SongArtistLastNextWeekendSeparation = SONG_ARTIST_RULES_BASE + 14
            <Description("Song Artist Nearest Play Separation (Dynamic Dayparting)")> SongArtistNearestPlaySeparation = SONG_ARTIST_RULES_BASE + 16
            <Description("Song Artist Hour Protection")> SongArtistHourProtection = SONG_ARTIST_RULES_BASE + 21
            <Description("Song Artist Previous/Next day (plus X) Hour Protection")> SongArtistAdjacentDayHourProtection = SONG_ARTIST_RULES_BASE + 22
            <Description("Song Artist Last/Next Weekday Hour Protection")> SongArtistLastNextWeekdayHourProtection = SONG_ARTIST_RULES_BASE + 23
            <Description("Song Artist Last/Next Weekend Hour Protection")> SongArtistLastNextWeekendHourProtection = SONG_ARTIST_RULES_BASE + 24
            <Description("Song Artist Nearest Play Hour Protection")> SongArtistNearestPlayHourProtection = SONG_ARTIST_RULES_BASE + 26

            <Description("Song Artist DriveTime Hour Protection")> SongArtistDriveTimeHourProtection = SONG_ARTIST_RULES_BASE + 27
            <Description("Song Artist DriveTime Weekday Hour Protection")> SongArtistDriveTimeWeekdayHourProtection = SONG_ARTIST_RULES_BASE + 28
            <Description("Song Artist DriveTime Weekend Hour Protection")> SongArtistDriveTimeWeekendHourProtection = SONG_ARTIST_RULES_BASE + 29


            ' song artist group
            <Description("Song Artist Group Separation")> SongArtistGroupSeparation = SONG_ARTIST_GROUP_RULES_BASE + 11
            <Description("Song Artist Group Previous/Next day (plus X) Separation")> SongArtistGroupAdjacentDaySeparation = SONG_ARTIST_GROUP_RULES_BASE + 12
            <Description("Song Artist Group Last/Next Weekday Separation")> SongArtistGroupLastNextWeekdaySeparation = SONG_ARTIST_GROUP_RULES_BASE + 13
            <Description("Song Artist Group Last/Next Weekend Separation")> SongArtistGroupLastNextWeekendSeparation = SONG_ARTIST_GROUP_RULES_BASE + 14
            <Description("Song Artist Group Nearest Play Separation (Dynamic Dayparting)")> SongArtistGroupNearestPlaySeparation = SONG_ARTIST_GROUP_RULES_BASE + 16
            <Description("Song Artist Group Hour Protection")> SongArtistGroupHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 21
            <Description("Song Artist Group Previous/Next day (plus X) Hour Protection")> SongArtistGroupAdjacentDayHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 22
            <Description("Song Artist Group Last/Next Weekday Hour Protection")> SongArtistGroupLastNextWeekdayHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 23
            <Description("Song Artist Group Last/Next Weekend Hour Protection")> SongArtistGroupLastNextWeekendHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 24
            <Description("Song Artist Group Nearest Play Hour Protection")> SongArtistGroupNearestPlayHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 26

            <Description("Song Artist Group DriveTime Hour Protection")> SongArtistGroupDriveTimeHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 27
            <Description("Song Artist Group DriveTime Weekday Hour Protection")> SongArtistGroupDriveTimeWeekdayHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 28
            <Description("Song Artist Group DriveTime Weekend Hour Protection")> SongArtistGroupDriveTimeWeekendHourProtection = SONG_ARTIST_GROUP_RULES_BASE + 29


            ' song ALBUM
            <Description("Song Album Separation")> SongAlbumSeparation = SONG_ALBUM_RULES_BASE + 11
            <Description("Song Album Previous/Next day (plus X) Separation")> SongAlbumAdjacentDaySeparation = SONG_ALBUM_RULES_BASE + 12
            <Description("Song Album Last/Next Weekday Separation")> SongAlbumLastNextWeekdaySeparation = SONG_ALBUM_RULES_BASE + 13
            <Description("Song Album Last/Next Weekend Separation")> SongAlbumLastNextWeekendSeparation = SONG_ALBUM_RULES_BASE + 14
            <Description("Song Album Nearest Play Separation (Dynamic Dayparting)")> SongAlbumNearestPlaySeparation = SONG_ALBUM_RULES_BASE + 16
            <Description("Song Album Hour Protection")> SongAlbumHourProtection = SONG_ALBUM_RULES_BASE + 21
            <Description("Song Album Previous/Next day (plus X) Hour Protection")> SongAlbumAdjacentDayHourProtection = SONG_ALBUM_RULES_BASE + 22
            <Description("Song Album Last/Next Weekday Hour Protection")> SongAlbumLastNextWeekdayHourProtection = SONG_ALBUM_RULES_BASE + 23
            <Description("Song Album Last/Next Weekend Hour Protection")> SongAlbumLastNextWeekendHourProtection = SONG_ALBUM_RULES_BASE + 24
            <Description("Song Album Nearest Play Hour Protection")> SongAlbumNearestPlayHourProtection = SONG_ALBUM_RULES_BASE + 26

            <Description("Song Album DriveTime Hour Protection")> SongAlbumDriveTimeHourProtection = SONG_ALBUM_RULES_BASE + 27
            <Description("Song Album DriveTime Weekday Hour Protection")> SongAlbumDriveTimeWeekdayHourProtection = SONG_ALBUM_RULES_BASE + 28
            <Description("Song Album DriveTime Weekend Hour Protection")> SongAlbumDriveTimeWeekendHourProtection = SONG_ALBUM_RULES_BASE + 29


            ' song attribute
            <Description("Song Category forced in Clock")> SongCategoryForceClock = SONG_ATTRIBUTE_RULES_CATEGORY_BASE + 1
            ''' <summary>
            ''' Attribute offsets within a kind's block are +1 forced in clock, +2 prevented in
            ''' clock (tags only), +5 empty (category only), +12 min/max/separation in a row and +14
            ''' follow.
            ''' </summary>
            <Description("Song Category was empty")> SongCategoryEmpty = SONG_ATTRIBUTE_RULES_CATEGORY_BASE + 5

            <Description("Song Type forced in Clock")> SongTypeForceClock = SONG_ATTRIBUTE_RULES_TYPE_BASE + 1

            <Description("Song Gender forced in Clock")> SongGenderForceClock = SONG_ATTRIBUTE_RULES_GENDER_BASE + 1

            <Description("Song Era forced in Clock")> SongEraForceClock = SONG_ATTRIBUTE_RULES_ERA_BASE + 1

            ''' <summary>
            ''' Enum order does not affect values: tag sits among the other kinds here but its
            ''' number, 709901, comes from the tag base.
            ''' </summary>
            <Description("Song Tag forced in Clock")> SongTagForceClock = SONG_ATTRIBUTE_RULES_TAG_BASE + 1
            <Description("Song Energy forced in Clock")> SongEnergyForceClock = SONG_ATTRIBUTE_RULES_ENERGY_BASE + 1
            <Description("Song Tempo forced in Clock")> SongTempoForceClock = SONG_ATTRIBUTE_RULES_TEMPO_BASE + 1
            <Description("Song Texture forced in Clock")> SongTextureForceClock = SONG_ATTRIBUTE_RULES_TEXTURE_BASE + 1
            <Description("Song Mood forced in Clock")> SongMoodForceClock = SONG_ATTRIBUTE_RULES_MOOD_BASE + 1
            <Description("Song Burnout forced in Clock")> SongBurnoutForceClock = SONG_ATTRIBUTE_RULES_BURNOUT_BASE + 1
            ''' <summary>
            ''' Prevented-in-clock exists only for tags, at 709902 for songs and 39902 for links.
            ''' </summary>
            <Description("Song Tag Prevented in Clock")> SongTagPreventedClock = SONG_ATTRIBUTE_RULES_TAG_BASE + 2

            ''' <summary>
            ''' Category has no separate Follow number; its +12 number also covers follow, as its
            ''' description says. Type, gender, era and the scaled attributes split min/max/sep
            ''' (+12) from follow (+14).
            ''' </summary>
            <Description("Song Category Min/Max/Sep/Follow in a row")> SongCategoryMinMaxSep = SONG_ATTRIBUTE_RULES_CATEGORY_BASE + 12
            <Description("Song Type Min/Max/Sep in a row")> SongTypeMinMaxSep = SONG_ATTRIBUTE_RULES_TYPE_BASE + 12
            <Description("Song Type Follow")> SongTypeFollow = SONG_ATTRIBUTE_RULES_TYPE_BASE + 14

            <Description("Song Gender Min/Max/Sep in a row")> SongGenderMinMaxSep = SONG_ATTRIBUTE_RULES_GENDER_BASE + 12
            <Description("Song Gender Follow")> SongGenderFollow = SONG_ATTRIBUTE_RULES_GENDER_BASE + 14

            <Description("Song Era Min/Max/Sep in a row")> SongEraMinMaxSep = SONG_ATTRIBUTE_RULES_ERA_BASE + 12
            <Description("Song Era Follow")> SongEraFollow = SONG_ATTRIBUTE_RULES_ERA_BASE + 14

            ''' <summary>
            ''' These sit directly on the attribute base (700002 and 700004) rather than in a kind's
            ''' block, so they belong to no single attribute kind.
            ''' </summary>
            <Description("Song Characteristic Min/Max/Sep in a row")> SongCharacteristicMinMaxSep = SONG_ATTRIBUTE_RULES_BASE + 2
            <Description("Song Characteristic Follow in a row")> SongCharacteristicFollow = SONG_ATTRIBUTE_RULES_BASE + 4

            <Description("Song Energy Min/Max/Sep in a row")> SongEnergyMinMaxSep = SONG_ATTRIBUTE_RULES_ENERGY_BASE + 12
            <Description("Song Energy Follow")> SongEnergyFollow = SONG_ATTRIBUTE_RULES_ENERGY_BASE + 14
            <Description("Song Tempo Min/Max/Sep in a row")> SongTempoMinMaxSep = SONG_ATTRIBUTE_RULES_TEMPO_BASE + 12
            <Description("Song Tempo Follow")> SongTempoFollow = SONG_ATTRIBUTE_RULES_TEMPO_BASE + 14
            <Description("Song Texture Min/Max/Sep in a row")> SongTextureMinMaxSep = SONG_ATTRIBUTE_RULES_TEXTURE_BASE + 12
            <Description("Song Texture Follow")> SongTextureFollow = SONG_ATTRIBUTE_RULES_TEXTURE_BASE + 14
            <Description("Song Mood Min/Max/Sep in a row")> SongMoodMinMaxSep = SONG_ATTRIBUTE_RULES_MOOD_BASE + 12
            <Description("Song Mood Follow")> SongMoodFollow = SONG_ATTRIBUTE_RULES_MOOD_BASE + 14
            <Description("Song Burnout Min/Max/Sep in a row")> SongBurnoutMinMaxSep = SONG_ATTRIBUTE_RULES_BURNOUT_BASE + 12
            <Description("Song Burnout Follow")> SongBurnoutFollow = SONG_ATTRIBUTE_RULES_BURNOUT_BASE + 14
            ''' <summary>
            ''' Besides forced and prevented, tags have only this max-in-a-row rule, 709912.
            ''' </summary>
            <Description("Song Tag Max in a row")> SongTagMax = SONG_ATTRIBUTE_RULES_TAG_BASE + 12

            ' link
            <Description("Link Year forced in Clock")> LinkYearForceClock = LINK_RULES_BASE + 5
            <Description("Link Ending forced in Clock")> LinkEndingForceClock = LINK_RULES_BASE + 9

            ''' <summary>
            ''' Link rules reuse the song offsets on base 30000 and stop at nearest-play hour
            ''' protection (30026).
            ''' </summary>
            <Description("Link Separation")> LinkSeparation = LINK_RULES_BASE + 11
            <Description("Link Previous/Next day (plus X) Separation")> LinkAdjacentDaySeparation = LINK_RULES_BASE + 12
            <Description("Link Last/Next Weekday Separation")> LinkLastNextWeekdaySeparation = LINK_RULES_BASE + 13
            <Description("Link Last/Next Weekend Separation")> LinkLastNextWeekendSeparation = LINK_RULES_BASE + 14
            <Description("Link Nearest Play Separation (Dynamic Dayparting)")> LinkNearestPlaySeparation = LINK_RULES_BASE + 16
            ' The rule editors' names for the separations above.
            TrackTitleSeparationDays = SongTitleSeparation
            ''' <summary>
            ''' Each alias has the same value as the member it names, so it gets the same
            ''' descriptions and captions. Enum.ToString and Enum.GetName return only one name for a
            ''' shared value, so they cannot tell an alias from its target.
            ''' </summary>
            TrackArtistSeparationDays = SongArtistSeparation
            LinkSeparationDays = LinkSeparation
            TrackTitleSeparationDaysAdjacent = SongTitleAdjacentDaySeparation
            TrackArtistSeparationDaysAdjacent = SongArtistAdjacentDaySeparation
            ' A separation for item types with no rule base of their own: SMS, and any other.
            <Description("SMS Separation")> SmsSeparation = 90011
            ''' <summary>
            ''' SameAnyTime is the bare separation offset with no area base. GetRuleArea maps it to
            ''' Unknown (0), so RuleType returns 11, which is RuleTypeEnum.Separation.
            ''' </summary>
            <Description("Separation")> SameAnyTime = 11
            <Description("Link Hour Protection")> LinkHourProtection = LINK_RULES_BASE + 21
            <Description("Link Previous/Next day (plus X) Hour Protection")> LinkAdjacentDayHourProtection = LINK_RULES_BASE + 22
            <Description("Link Last/Next Weekday Hour Protection")> LinkLastNextWeekdayHourProtection = LINK_RULES_BASE + 23
            <Description("Link Last/Next Weekend Hour Protection")> LinkLastNextWeekendHourProtection = LINK_RULES_BASE + 24
            <Description("Link Nearest Play Hour Protection")> LinkNearestPlayHourProtection = LINK_RULES_BASE + 26


            ' Link attribute
            <Description("Link Category forced in Clock")> LinkCategoryForceClock = LINK_ATTRIBUTE_RULES_CATEGORY_BASE + 1
            ''' <summary>
            ''' Link category empty is 300105, matching SongCategoryEmpty at 700105 minus 400000.
            ''' </summary>
            <Description("Link Category was empty")> LinkCategoryEmpty = LINK_ATTRIBUTE_RULES_CATEGORY_BASE + 5

            <Description("Link Type forced in Clock")> LinkTypeForceClock = LINK_ATTRIBUTE_RULES_TYPE_BASE + 1

            <Description("Link Gender forced in Clock")> LinkGenderForceClock = LINK_ATTRIBUTE_RULES_GENDER_BASE + 1

            <Description("Link Era forced in Clock")> LinkEraForceClock = LINK_ATTRIBUTE_RULES_ERA_BASE + 1

            <Description("Link Energy forced in Clock")> LinkEnergyForceClock = LINK_ATTRIBUTE_RULES_ENERGY_BASE + 1
            <Description("Link Tempo forced in Clock")> LinkTempoForceClock = LINK_ATTRIBUTE_RULES_TEMPO_BASE + 1
            <Description("Link Texture forced in Clock")> LinkTextureForceClock = LINK_ATTRIBUTE_RULES_TEXTURE_BASE + 1
            <Description("Link Mood forced in Clock")> LinkMoodForceClock = LINK_ATTRIBUTE_RULES_MOOD_BASE + 1
            <Description("Link Burnout forced in Clock")> LinkBurnoutForceClock = LINK_ATTRIBUTE_RULES_BURNOUT_BASE + 1

            ''' <summary>
            ''' Link tag numbers are 39901, 39902 and, further down, 39912, all in the 39900-39999
            ''' range that GetRuleArea maps to LinkAttributeRules.
            ''' </summary>
            <Description("Link Tag forced in Clock")> LinkTagForceClock = LINK_ATTRIBUTE_RULES_TAG_BASE + 1
            <Description("Link Tag prevented in Clock")> LinkTagPreventedClock = LINK_ATTRIBUTE_RULES_TAG_BASE + 2

            <Description("Link Category Min/Max/Sep/Follow in a row")> LinkCategoryMinMaxSep = LINK_ATTRIBUTE_RULES_CATEGORY_BASE + 12
            <Description("Link Type Min/Max/Sep in a row")> LinkTypeMinMaxSep = LINK_ATTRIBUTE_RULES_TYPE_BASE + 12
            <Description("Link Type Follow")> LinkTypeFollow = LINK_ATTRIBUTE_RULES_TYPE_BASE + 14

            <Description("Link Gender Min/Max/Sep in a row")> LinkGenderMinMaxSep = LINK_ATTRIBUTE_RULES_GENDER_BASE + 12
            <Description("Link Gender Follow")> LinkGenderFollow = LINK_ATTRIBUTE_RULES_GENDER_BASE + 14

            <Description("Link Era Min/Max/Sep in a row")> LinkEraMinMaxSep = LINK_ATTRIBUTE_RULES_ERA_BASE + 12
            <Description("Link Era Follow")> LinkEraFollow = LINK_ATTRIBUTE_RULES_ERA_BASE + 14

            <Description("Link Characteristic Min/Max/Sep in a row")> LinkCharacteristicMinMaxSep = LINK_ATTRIBUTE_RULES_BASE + 2
            <Description("Link Characteristic Follow in a row")> LinkCharacteristicFollow = LINK_ATTRIBUTE_RULES_BASE + 4

            <Description("Link Energy Min/Max/Sep in a row")> LinkEnergyMinMaxSep = LINK_ATTRIBUTE_RULES_ENERGY_BASE + 12
            <Description("Link Energy Follow")> LinkEnergyFollow = LINK_ATTRIBUTE_RULES_ENERGY_BASE + 14
            <Description("Link Tempo Min/Max/Sep in a row")> LinkTempoMinMaxSep = LINK_ATTRIBUTE_RULES_TEMPO_BASE + 12
            <Description("Link Tempo Follow")> LinkTempoFollow = LINK_ATTRIBUTE_RULES_TEMPO_BASE + 14
            <Description("Link Texture Min/Max/Sep in a row")> LinkTextureMinMaxSep = LINK_ATTRIBUTE_RULES_TEXTURE_BASE + 12
            <Description("Link Texture Follow")> LinkTextureFollow = LINK_ATTRIBUTE_RULES_TEXTURE_BASE + 14
            <Description("Link Mood Min/Max/Sep in a row")> LinkMoodMinMaxSep = LINK_ATTRIBUTE_RULES_MOOD_BASE + 12
            <Description("Link Mood Follow")> LinkMoodFollow = LINK_ATTRIBUTE_RULES_MOOD_BASE + 14
            <Description("Link Burnout Min/Max/Sep in a row")> LinkBurnoutMinMaxSep = LINK_ATTRIBUTE_RULES_BURNOUT_BASE + 12
            <Description("Link Burnout Follow")> LinkBurnoutFollow = LINK_ATTRIBUTE_RULES_BURNOUT_BASE + 14
            <Description("Link Tag Max in a row")> LinkTagMax = LINK_ATTRIBUTE_RULES_TAG_BASE + 12

            ''' <summary>
            ''' Bases of the per-attribute rule numbers: the scheduler adds the attribute type times 100
            ''' and the rule's own offset, e.g. CutsCharacteristicFollow + 2 * 100 + 14 = SongTypeFollow.
            ''' </summary>
            CutsCharacteristicFollow = SONG_ATTRIBUTE_RULES_BASE
            ''' <summary>
            ''' These six bases share just two values, 700000 and 300000, which equal
            ''' SongAttributeRules and LinkAttributeRules. Used directly as a rule number, each
            ''' lands in its attribute area with RuleType 0.
            ''' </summary>
            CutsRequiredCharacteristic = SONG_ATTRIBUTE_RULES_BASE
            CutsRemoveCharacteristic = SONG_ATTRIBUTE_RULES_BASE
            LinksCharacteristicFollow = LINK_ATTRIBUTE_RULES_BASE
            LinksRequiredCharacteristic = LINK_ATTRIBUTE_RULES_BASE
            LinksRemoveCharacteristic = LINK_ATTRIBUTE_RULES_BASE
            ''' <summary>
            ''' Frequency limits use song offsets +31 and +32 (70031 and 70032), inside SongRules.
            ''' None of the lookups below list them, so their long description and primary caption
            ''' come from EnumFunctions.EnumDescription and their secondary caption is empty.
            ''' </summary>
            <Description("Song Min Frequency")> SongMinFrequency = SONG_RULES_BASE + 31
            <Description("Song Max Frequency")> SongMaxFrequency = SONG_RULES_BASE + 32
        End Enum

        ''' <summary>
        ''' RuleCategory, RuleType, IsSchedulePlusRule, ExtendedDescription and both setting
        ''' captions are recomputed from this number on each read. Only this and IsBreakable are
        ''' data members; MusicTypeFilterCode, ConflictNumber and IsSchedulePlusRule are not written
        ''' by the serializer.
        ''' </summary>
        <DataMember>
        Public MustOverride Property RuleNumber As RuleNumberEnum

        ''' <summary>
        ''' ToString joins RuleName and Summary with the breakable text.
        ''' </summary>
        Public MustOverride ReadOnly Property RuleName As String
        Public MustOverride ReadOnly Property Summary As String
        ''' <summary>
        ''' Each subclass exchanges all its settings as one string through this pair; the format of
        ''' that string belongs to the subclass.
        ''' </summary>
        Public MustOverride Sub SetSettings(value As String)
        Public MustOverride Function GetSettings() As String

        Public MustOverride Function GetCopy() As RuleBase

        ''' <summary>
        ''' The area of the rule number and the number within that area. With the music type filter
        ''' they say which rule of a set a clock's own rule replaces.
        ''' </summary>
        Public ReadOnly Property RuleCategory As RuleAreaEnum
            Get
                ' Calls GetRuleArea on every read, so the value follows any change to RuleNumber,
                ' e.g. 70311 (SongArtistSeparation) gives SongArtistRules.
                Return GetRuleArea(RuleNumber)
            End Get
        End Property

        ''' <summary>
        ''' The offset of the rule number within its area, computed on the underlying integers.
        ''' SongArtistHourProtection 70321 minus SongArtistRules 70300 gives 21, HourProtection.
        ''' SongTypeFollow 700214 minus SongAttributeRules 700000 gives 214, because attribute
        ''' numbers map only to the whole attribute area. A number in no area keeps its full value,
        ''' since Unknown is 0.
        ''' </summary>
        Public ReadOnly Property RuleType As RuleTypeEnum
            Get
                Return CType(RuleNumber - RuleCategory, RuleTypeEnum)
            End Get
        End Property

        ''' <summary>
        ''' The music type a rule is limited to; 0 is every type.
        ''' </summary>
        Public Property MusicTypeFilterCode As Integer

        ''' <summary>
        ''' Protected, so rules are created only as one of the concrete subclasses.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Protected Friend, so subclasses and other code in the assembly can raise change
        ''' notifications. Every setter here goes through it, including for the derived HasConflict.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            ' Sender is Me and the name is passed as a literal string. Renaming a property
            ' therefore needs its NotifyPropertyChanged argument renamed too, or bound views stop
            ' updating.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' New rules start breakable. DataContractSerializer builds objects without running
        ''' constructors or field initializers, so a deserialized rule takes IsBreakable from its
        ''' data, and it is False if that member is absent.
        ''' </summary>
        Private _IsBreakable As Boolean = True
        <DataMember>
        Public Property IsBreakable As Boolean
            Get
                Return _IsBreakable
            End Get
            Set(ByVal value As Boolean)
                ' The value is compared before it is assigned, so setting the same value raises no
                ' event.
                If Not _IsBreakable.Equals(value) Then
                    _IsBreakable = value
                    NotifyPropertyChanged("IsBreakable")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps a rule number to its area by fixed numeric ranges. The ranges are disjoint, so case
        ''' order does not change the result. Numbers outside all of them return Unknown: timing
        ''' restrictions, advertiser and advert attribute numbers, SmsSeparation, SameAnyTime and
        ''' the numbers below 1000.
        ''' </summary>
        Public Shared Function GetRuleArea(ruleNumber As RuleNumberEnum) As RuleAreaEnum
            Dim retVal As RuleAreaEnum
            Select Case ruleNumber
                ' Each song and link block is 100 wide, so 70100-70199 and 70500-70599 belong to
                ' no case and fall to Unknown.
                Case SONG_RULES_BASE To 70099
                    retVal = RuleAreaEnum.SongRules
                Case LINK_RULES_BASE To 30099
                    retVal = RuleAreaEnum.LinkRules
                ' The upper bound is the advertiser base minus 1, which is 40299.
                Case ADVERT_RULES_BASE To ADVERT_ADVERTISER_RULES_BASE - 1
                    retVal = RuleAreaEnum.AdvertRules
                Case SONG_TITLE_RULES_BASE To 70299
                    retVal = RuleAreaEnum.SongTitleRules
                Case SONG_ARTIST_RULES_BASE To 70399
                    retVal = RuleAreaEnum.SongArtistRules
                Case SONG_ARTIST_GROUP_RULES_BASE To 70499
                    retVal = RuleAreaEnum.SongArtistGroupRules
                Case SONG_ALBUM_RULES_BASE To 70699
                    retVal = RuleAreaEnum.SongAlbumRules
                ' The whole 700000-799999 span is one area here; the per-kind members of
                ' RuleAreaEnum are never returned.
                Case SONG_ATTRIBUTE_RULES_BASE To SONG_ATTRIBUTE_RULES_MAX
                    retVal = RuleAreaEnum.SongAttributeRules
                ' Two ranges: the main 300000-399999 block, and 39900-39999 where the link tag
                ' numbers live, e.g. LinkTagPreventedClock 39902 maps here.
                Case LINK_ATTRIBUTE_RULES_BASE To LINK_ATTRIBUTE_RULES_MAX, LINK_ATTRIBUTE_RULES_TAG_BASE To LINK_RULES_MAX
                    retVal = RuleAreaEnum.LinkAttributeRules
                Case Else
                    retVal = RuleAreaEnum.Unknown
            End Select
            Return retVal
        End Function

        Private _IsSchedulePlusRule As Boolean
        Public Property IsSchedulePlusRule As Boolean
            Get
                ' Recomputed from RuleNumber on every read and written into the backing field, so
                ' a value set through the setter lasts only until the next read. The song list
                ' covers the day-window, nearest-play, hour-protection and drive-time variants of
                ' song, title, artist and artist group, plus plain artist-group and album
                ' separation and the type, gender and era rules. Plain song, title and artist
                ' separation are not listed, so 70011 gives False and 70012 gives True.
                Select Case RuleNumber
                    Case RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongLastNextWeekdaySeparation, RuleNumberEnum.SongLastNextWeekendSeparation, RuleNumberEnum.SongNearestPlaySeparation, RuleNumberEnum.SongHourProtection, RuleNumberEnum.SongAdjacentDayHourProtection, RuleNumberEnum.SongLastNextWeekdayHourProtection, RuleNumberEnum.SongLastNextWeekendHourProtection, RuleNumberEnum.SongNearestPlayHourProtection, RuleNumberEnum.SongDriveTimeHourProtection, RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                        RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongTitleLastNextWeekdaySeparation, RuleNumberEnum.SongTitleLastNextWeekendSeparation, RuleNumberEnum.SongTitleNearestPlaySeparation, RuleNumberEnum.SongTitleHourProtection, RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleNumberEnum.SongTitleLastNextWeekdayHourProtection, RuleNumberEnum.SongTitleLastNextWeekendHourProtection, RuleNumberEnum.SongTitleNearestPlayHourProtection, RuleNumberEnum.SongTitleDriveTimeHourProtection, RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                         RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistLastNextWeekdaySeparation, RuleNumberEnum.SongArtistLastNextWeekendSeparation, RuleNumberEnum.SongArtistNearestPlaySeparation, RuleNumberEnum.SongArtistHourProtection, RuleNumberEnum.SongArtistAdjacentDayHourProtection, RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, RuleNumberEnum.SongArtistLastNextWeekendHourProtection, RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleNumberEnum.SongArtistDriveTimeHourProtection, RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                         RuleNumberEnum.SongArtistGroupSeparation, RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation, RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleNumberEnum.SongArtistGroupHourProtection, RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection, RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                         RuleNumberEnum.SongAlbumSeparation, RuleNumberEnum.SongTypeMinMaxSep, RuleNumberEnum.SongTypeFollow, RuleNumberEnum.SongGenderMinMaxSep, RuleNumberEnum.SongGenderFollow, RuleNumberEnum.SongEraMinMaxSep, RuleNumberEnum.SongEraFollow
                        _IsSchedulePlusRule = True
                    ' For links, the list covers the four day-window and nearest-play separations,
                    ' all five hour protections and the type, gender and era rules. Plain
                    ' LinkSeparation (30011) gives False.
                    Case RuleNumberEnum.LinkAdjacentDaySeparation, RuleNumberEnum.LinkLastNextWeekdaySeparation, RuleNumberEnum.LinkLastNextWeekendSeparation, RuleNumberEnum.LinkNearestPlaySeparation, RuleNumberEnum.LinkHourProtection, RuleNumberEnum.LinkAdjacentDayHourProtection, RuleNumberEnum.LinkLastNextWeekdayHourProtection, RuleNumberEnum.LinkLastNextWeekendHourProtection, RuleNumberEnum.LinkNearestPlayHourProtection, RuleNumberEnum.LinkTypeMinMaxSep, RuleNumberEnum.LinkTypeFollow, RuleNumberEnum.LinkGenderMinMaxSep, RuleNumberEnum.LinkGenderFollow, RuleNumberEnum.LinkEraMinMaxSep, RuleNumberEnum.LinkEraFollow
                        _IsSchedulePlusRule = True
                    Case Else
                        _IsSchedulePlusRule = False
                End Select
                Return _IsSchedulePlusRule
            End Get
            Set
                ' Compares against the stored field, which the getter may have just overwritten,
                ' so whether an event fires depends on whether the property was read since the
                ' last set.
                If Not _IsSchedulePlusRule.Equals(Value) Then
                    _IsSchedulePlusRule = Value
                    NotifyPropertyChanged("IsSchedulePlusRule")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Joins the three parts with single spaces. When IsBreakable is False the third part is
        ''' empty, so the string ends in a space.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0} {1} {2}", RuleName, Summary, If(IsBreakable, My.Resources.RuleResources.BreakableText, ""))
        End Function

        Public ReadOnly Property ExtendedDescription As String
            Get
                ' Passes this rule's number to the shared lookup, so the instance and shared forms
                ' always return the same text.
                Return GetExtendedDescription(RuleNumber)
            End Get
        End Property

        ''' <summary>
        ''' Long description of a rule number. Each separation, hour-protection and drive-time
        ''' variant of song, title, album, artist and artist group, and each link separation and
        ''' hour-protection variant, has its own resource text. Every other number goes to
        ''' EnumFunctions.EnumDescription. Aliases such as TrackTitleSeparationDays carry their
        ''' target's value and so get its text.
        ''' </summary>
        Public Shared Function GetExtendedDescription(ruleNumber As RuleNumberEnum) As String
            Dim retVal As String
            Select Case ruleNumber
                Case RuleNumberEnum.SongSeparation
                    retVal = My.Resources.RuleResources.RuleSongSeparationText
                Case RuleNumberEnum.SongAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleSongAdjacentDaySeparationText
                Case RuleNumberEnum.SongLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleSongLastNextWeekdaySeparationText
                Case RuleNumberEnum.SongLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleSongLastNextWeekendSeparationText
                Case RuleNumberEnum.SongNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleSongNearestPlaySeparationText
                Case RuleNumberEnum.SongHourProtection
                    ' This is the one case that reads its text from DatabaseResources rather than
                    ' RuleResources.
                    retVal = My.Resources.DatabaseResources.SongWillOnlyBeScheduledNotAlreadyInAnySelectedHourRangesText
                Case RuleNumberEnum.SongAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAdjacentDayHourProtectionText
                Case RuleNumberEnum.SongLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.SongLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongLastNextWeekendHourProtectionText
                Case RuleNumberEnum.SongNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongNearestPlayHourProtectionText
                Case RuleNumberEnum.SongDriveTimeHourProtection
                    retVal = My.Resources.RuleResources.RuleSongDriveTimeHourProtectionText
                Case RuleNumberEnum.SongDriveTimeWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongDriveTimeWeekdayHourProtectionText
                Case RuleNumberEnum.SongDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongDriveTimeWeekendHourProtectionText


                Case RuleNumberEnum.SongTitleSeparation
                    retVal = My.Resources.RuleResources.RuleSongTitleSeparationText
                Case RuleNumberEnum.SongTitleAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleSongTitleAdjacentDaySeparationText
                Case RuleNumberEnum.SongTitleLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleSongTitleLastNextWeekdaySeparationText
                Case RuleNumberEnum.SongTitleLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleSongTitleLastNextWeekendSeparationText
                Case RuleNumberEnum.SongTitleNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleSongTitleNearestPlaySeparationText
                Case RuleNumberEnum.SongTitleHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleHourProtectionText
                Case RuleNumberEnum.SongTitleAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleAdjacentDayHourProtectionText
                Case RuleNumberEnum.SongTitleLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.SongTitleLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleLastNextWeekendHourProtectionText
                Case RuleNumberEnum.SongTitleNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleNearestPlayHourProtectionText
                Case RuleNumberEnum.SongTitleDriveTimeHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleDriveTimeHourProtectionText
                Case RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleDriveTimeWeekdayHourProtectionText
                Case RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongTitleDriveTimeWeekendHourProtectionText


                Case RuleNumberEnum.SongAlbumSeparation
                    retVal = My.Resources.RuleResources.RuleSongAlbumSeparationText
                Case RuleNumberEnum.SongAlbumAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleSongAlbumAdjacentDaySeparationText
                Case RuleNumberEnum.SongAlbumLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleSongAlbumLastNextWeekdaySeparationText
                Case RuleNumberEnum.SongAlbumLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleSongAlbumLastNextWeekendSeparationText
                Case RuleNumberEnum.SongAlbumNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleSongAlbumNearestPlaySeparationText
                Case RuleNumberEnum.SongAlbumHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumHourProtectionText
                Case RuleNumberEnum.SongAlbumAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumAdjacentDayHourProtectionText
                Case RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.SongAlbumLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumLastNextWeekendHourProtectionText
                Case RuleNumberEnum.SongAlbumNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumNearestPlayHourProtectionText
                Case RuleNumberEnum.SongAlbumDriveTimeHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumDriveTimeHourProtectionText
                Case RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumDriveTimeWeekdayHourProtectionText
                Case RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongAlbumDriveTimeWeekendHourProtectionText


                Case RuleNumberEnum.SongArtistSeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistSeparationText
                Case RuleNumberEnum.SongArtistAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistAdjacentDaySeparationText
                Case RuleNumberEnum.SongArtistLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistLastNextWeekdaySeparationText
                Case RuleNumberEnum.SongArtistLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistLastNextWeekendSeparationText
                Case RuleNumberEnum.SongArtistNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistNearestPlaySeparationText
                Case RuleNumberEnum.SongArtistHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistHourProtectionText
                Case RuleNumberEnum.SongArtistAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistAdjacentDayHourProtectionText
                Case RuleNumberEnum.SongArtistLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.SongArtistLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistLastNextWeekendHourProtectionText
                Case RuleNumberEnum.SongArtistNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistNearestPlayHourProtectionText
                Case RuleNumberEnum.SongArtistDriveTimeHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistDriveTimeHourProtectionText
                Case RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistDriveTimeWeekdayHourProtectionText
                Case RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistDriveTimeWeekendHourProtectionText


                Case RuleNumberEnum.SongArtistGroupSeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupSeparationText
                Case RuleNumberEnum.SongArtistGroupAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupAdjacentDaySeparationText
                Case RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupLastNextWeekdaySeparationText
                Case RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupLastNextWeekendSeparationText
                Case RuleNumberEnum.SongArtistGroupNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupNearestPlaySeparationText
                Case RuleNumberEnum.SongArtistGroupHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupHourProtectionText
                Case RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupAdjacentDayHourProtectionText
                Case RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupLastNextWeekendHourProtectionText
                Case RuleNumberEnum.SongArtistGroupNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupNearestPlayHourProtectionText
                Case RuleNumberEnum.SongArtistGroupDriveTimeHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupDriveTimeHourProtectionText
                Case RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupDriveTimeWeekdayHourProtectionText
                Case RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleSongArtistGroupDriveTimeWeekendHourProtectionText


                ' Link entries stop at nearest-play hour protection, since no link drive-time
                ' numbers exist.
                Case RuleNumberEnum.LinkSeparation
                    retVal = My.Resources.RuleResources.RuleLinkSeparationText
                Case RuleNumberEnum.LinkAdjacentDaySeparation
                    retVal = My.Resources.RuleResources.RuleLinkAdjacentDaySeparationText
                Case RuleNumberEnum.LinkLastNextWeekdaySeparation
                    retVal = My.Resources.RuleResources.RuleLinkLastNextWeekdaySeparationText
                Case RuleNumberEnum.LinkLastNextWeekendSeparation
                    retVal = My.Resources.RuleResources.RuleLinkLastNextWeekendSeparationText
                Case RuleNumberEnum.LinkNearestPlaySeparation
                    retVal = My.Resources.RuleResources.RuleLinkNearestPlaySeparationText
                Case RuleNumberEnum.LinkHourProtection
                    retVal = My.Resources.RuleResources.RuleLinkHourProtectionText
                Case RuleNumberEnum.LinkAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.RuleLinkAdjacentDayHourProtectionText
                Case RuleNumberEnum.LinkLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.RuleLinkLastNextWeekdayHourProtectionText
                Case RuleNumberEnum.LinkLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.RuleLinkLastNextWeekendHourProtectionText
                Case RuleNumberEnum.LinkNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.RuleLinkNearestPlayHourProtectionText

                ' Attribute, advert, timing, frequency and SMS numbers take this path, e.g.
                ' SongTypeFollow (700214) and AdvertWrongCategory (400101).
                Case Else
                    retVal = EnumFunctions.EnumDescription(ruleNumber)
            End Select
            Return retVal
        End Function

        Public ReadOnly Property SettingCaption As String
            Get
                Return GetSettingCaption(RuleNumber)
            End Get
        End Property

        ''' <summary>
        ''' Caption for the primary setting, grouped by window kind across all song and link areas.
        ''' Plain separation and hour protection get the time-range text, and the adjacent-day,
        ''' weekday and weekend variants each get their own range text. Nearest-play separation gets
        ''' the dynamic-dayparting text, nearest-play hour protection and drive time share the
        ''' previous/next-play text, and other numbers fall back to EnumFunctions.EnumDescription.
        ''' </summary>
        Public Shared Function GetSettingCaption(ruleNumber As RuleNumberEnum) As String
            Dim retVal As String
            Select Case ruleNumber
                ' Plain variants of every area share one caption, e.g. SongAlbumSeparation 70611
                ' and LinkHourProtection 30021.
                Case RuleNumberEnum.LinkSeparation, RuleNumberEnum.LinkHourProtection, RuleNumberEnum.SongSeparation, RuleNumberEnum.SongHourProtection,
                    RuleNumberEnum.SongTitleSeparation, RuleNumberEnum.SongTitleHourProtection,
                    RuleNumberEnum.SongArtistSeparation, RuleNumberEnum.SongArtistHourProtection, RuleNumberEnum.SongArtistGroupSeparation, RuleNumberEnum.SongArtistGroupHourProtection, RuleNumberEnum.SongAlbumSeparation, RuleNumberEnum.SongAlbumHourProtection
                    retVal = My.Resources.RuleResources.TimeRangeText

                Case RuleNumberEnum.LinkAdjacentDaySeparation, RuleNumberEnum.LinkAdjacentDayHourProtection, RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongAdjacentDayHourProtection,
                    RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                    RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                    RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                    RuleNumberEnum.SongAlbumAdjacentDaySeparation, RuleNumberEnum.SongAlbumAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.TimeRangeDuringPreviousNextDaysText

                ' Nearest-play separation and nearest-play hour protection get different captions.
                ' The hour-protection one is shared with all drive-time variants further down.
                Case RuleNumberEnum.LinkNearestPlaySeparation, RuleNumberEnum.SongNearestPlaySeparation,
                    RuleNumberEnum.SongTitleNearestPlaySeparation, RuleNumberEnum.SongArtistNearestPlaySeparation, RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleNumberEnum.SongAlbumNearestPlaySeparation
                    retVal = My.Resources.RuleResources.TimeRangeForPreviousNextPlayDynamicDaypartingText

                Case RuleNumberEnum.LinkLastNextWeekdaySeparation, RuleNumberEnum.LinkLastNextWeekdayHourProtection,
                    RuleNumberEnum.SongLastNextWeekdaySeparation, RuleNumberEnum.SongLastNextWeekdayHourProtection,
                    RuleNumberEnum.SongTitleLastNextWeekdaySeparation, RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
                    RuleNumberEnum.SongArtistLastNextWeekdaySeparation, RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
                    RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation, RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
                    RuleNumberEnum.SongAlbumLastNextWeekdaySeparation, RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection
                    retVal = My.Resources.RuleResources.TimeRangeDuringPreviousNextWeekdayText

                Case RuleNumberEnum.LinkLastNextWeekendSeparation, RuleNumberEnum.LinkLastNextWeekendHourProtection, RuleNumberEnum.SongLastNextWeekendSeparation, RuleNumberEnum.SongLastNextWeekendHourProtection,
                    RuleNumberEnum.SongTitleLastNextWeekendSeparation, RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
                    RuleNumberEnum.SongArtistLastNextWeekendSeparation, RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                    RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
                    RuleNumberEnum.SongAlbumLastNextWeekendSeparation, RuleNumberEnum.SongAlbumLastNextWeekendHourProtection
                    retVal = My.Resources.RuleResources.TimeRangeDuringPreviousNextWeekendDayText

                Case RuleNumberEnum.LinkNearestPlayHourProtection, RuleNumberEnum.SongNearestPlayHourProtection, RuleNumberEnum.SongDriveTimeHourProtection, RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                    RuleNumberEnum.SongTitleNearestPlayHourProtection, RuleNumberEnum.SongTitleDriveTimeHourProtection, RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                    RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleNumberEnum.SongArtistDriveTimeHourProtection, RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                    RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                    RuleNumberEnum.SongAlbumNearestPlayHourProtection, RuleNumberEnum.SongAlbumDriveTimeHourProtection, RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                    retVal = My.Resources.RuleResources.TimeRangeForPreviousNextPlayText

                Case Else
                    retVal = EnumFunctions.EnumDescription(ruleNumber)
            End Select
            Return retVal
        End Function


        Public ReadOnly Property SecondarySettingCaption As String
            Get
                Return GetSecondarySettingCaption(RuleNumber)
            End Get
        End Property

        ''' <summary>
        ''' Caption for a second setting. It exists only for the adjacent-day variants (number of
        ''' days) and the nearest-play variants (number of plays), both separation and hour
        ''' protection. Every other number returns the empty string, drive time included, even
        ''' though drive time shares its primary caption with nearest-play hour protection.
        ''' </summary>
        Public Shared Function GetSecondarySettingCaption(ruleNumber As RuleNumberEnum) As String
            Dim retVal As String
            Select Case ruleNumber
                Case RuleNumberEnum.LinkAdjacentDaySeparation, RuleNumberEnum.LinkAdjacentDayHourProtection, RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongAdjacentDayHourProtection,
                    RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                    RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                    RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                    RuleNumberEnum.SongAlbumAdjacentDaySeparation, RuleNumberEnum.SongAlbumAdjacentDayHourProtection
                    retVal = My.Resources.RuleResources.NumberDaysEarlierAfterFromText
                Case RuleNumberEnum.LinkNearestPlaySeparation, RuleNumberEnum.LinkNearestPlayHourProtection, RuleNumberEnum.SongNearestPlaySeparation, RuleNumberEnum.SongNearestPlayHourProtection,
                    RuleNumberEnum.SongTitleNearestPlaySeparation, RuleNumberEnum.SongTitleNearestPlayHourProtection,
                    RuleNumberEnum.SongArtistNearestPlaySeparation, RuleNumberEnum.SongArtistNearestPlayHourProtection,
                    RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
                    RuleNumberEnum.SongAlbumNearestPlaySeparation, RuleNumberEnum.SongAlbumNearestPlayHourProtection
                    retVal = My.Resources.RuleResources.NumberPlaysToConsiderText
                Case Else
                    retVal = ""
            End Select
            Return retVal
        End Function

        ''' <summary>
        ''' The setter also raises HasConflict, since that property is computed from this one and
        ''' has no setter of its own to announce changes.
        ''' </summary>
        Private _ConflictNumber As Integer
        Public Property ConflictNumber As Integer
            Get
                Return _ConflictNumber
            End Get
            Set
                If Not _ConflictNumber.Equals(Value) Then
                    _ConflictNumber = Value
                    ' The field is updated before either event fires, so a handler of either event
                    ' already sees the new ConflictNumber and HasConflict.
                    NotifyPropertyChanged("ConflictNumber")
                    NotifyPropertyChanged("HasConflict")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any nonzero number counts as a conflict, negative ones included; only 0 means none.
        ''' </summary>
        Public ReadOnly Property HasConflict As Boolean
            Get
                Return ConflictNumber <> 0
            End Get
        End Property
    End Class


End Namespace

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Threading
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange

''' <summary>
''' What a media search (MyriadMedia.SearchMediaAsync) looks for: the basic text search, the
''' advanced filters, the attributes items must have, and how many results to return.
''' </summary>
<DataContract>
Public Class SearchMediaParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' How a date filter compares the item's date with its start and end dates.
    ''' </summary>
    Public Enum DateSearchTypeEnum
        Between = 0
        Before = 1
        After = 2
    End Enum

    ''' <summary>
    ''' None: the field must be empty; Any: it must hold something; Specific: it must match the value.
    ''' </summary>
    Public Enum FieldSearchTypeEnum
        None = 0
        Any = 1
        Specific = 2
    End Enum

    Public Enum AlbumSearchEnum
        None = 0
        Any = 1
        Specific = 2
    End Enum

    ''' <summary>
    ''' Whether an item needs all the required attributes or some of them; 0 joins them with AND.
    ''' </summary>
    Public Enum RequiredModeEnum
        AND_All = 0
        OR_Some = 1
    End Enum

    Private _AdvancedMode As Boolean
    <DataMember>
    Public Property AdvancedMode As Boolean
        Get
            Return _AdvancedMode
        End Get
        Set(value As Boolean)
            If _AdvancedMode = value Then Return
            _AdvancedMode = value
            NotifyPropertyChanged("AdvancedMode")
        End Set
    End Property

    Private _BasicSearchAlbumTitle As Boolean
    <DataMember>
    Public Property BasicSearchAlbumTitle As Boolean
        Get
            Return _BasicSearchAlbumTitle
        End Get
        Set(value As Boolean)
            If _BasicSearchAlbumTitle = value Then Return
            _BasicSearchAlbumTitle = value
            NotifyPropertyChanged("BasicSearchAlbumTitle")
        End Set
    End Property

    Private _BypassDateHourRestrictions As Boolean
    <DataMember>
    Public Property BypassDateHourRestrictions As Boolean
        Get
            Return _BypassDateHourRestrictions
        End Get
        Set(value As Boolean)
            If _BypassDateHourRestrictions = value Then Return
            _BypassDateHourRestrictions = value
            NotifyPropertyChanged("BypassDateHourRestrictions")
        End Set
    End Property

    Private _HasBoundItem As Boolean
    <DataMember>
    Public Property HasBoundItem As Boolean
        Get
            Return _HasBoundItem
        End Get
        Set(value As Boolean)
            If _HasBoundItem = value Then Return
            _HasBoundItem = value
            NotifyPropertyChanged("HasBoundItem")
        End Set
    End Property

    Private _HasDisplayAs As Boolean
    <DataMember>
    Public Property HasDisplayAs As Boolean
        Get
            Return _HasDisplayAs
        End Get
        Set(value As Boolean)
            If _HasDisplayAs = value Then Return
            _HasDisplayAs = value
            NotifyPropertyChanged("HasDisplayAs")
        End Set
    End Property

    Private _HasDisplayBy As Boolean
    <DataMember>
    Public Property HasDisplayBy As Boolean
        Get
            Return _HasDisplayBy
        End Get
        Set(value As Boolean)
            If _HasDisplayBy = value Then Return
            _HasDisplayBy = value
            NotifyPropertyChanged("HasDisplayBy")
        End Set
    End Property

    Private _HasItemFollowAttributes As Boolean
    <DataMember>
    Public Property HasItemFollowAttributes As Boolean
        Get
            Return _HasItemFollowAttributes
        End Get
        Set(value As Boolean)
            If _HasItemFollowAttributes = value Then Return
            _HasItemFollowAttributes = value
            NotifyPropertyChanged("HasItemFollowAttributes")
        End Set
    End Property

    Private _HasThrowDepth As Boolean
    <DataMember>
    Public Property HasThrowDepth As Boolean
        Get
            Return _HasThrowDepth
        End Get
        Set(value As Boolean)
            If _HasThrowDepth = value Then Return
            _HasThrowDepth = value
            NotifyPropertyChanged("HasThrowDepth")
        End Set
    End Property

    Private _IsHourRestricted As Boolean
    <DataMember>
    Public Property IsHourRestricted As Boolean
        Get
            Return _IsHourRestricted
        End Get
        Set(value As Boolean)
            If _IsHourRestricted = value Then Return
            _IsHourRestricted = value
            NotifyPropertyChanged("IsHourRestricted")
        End Set
    End Property

    Private _NoYear As Boolean
    <DataMember>
    Public Property NoYear As Boolean
        Get
            Return _NoYear
        End Get
        Set(value As Boolean)
            If _NoYear = value Then Return
            _NoYear = value
            NotifyPropertyChanged("NoYear")
        End Set
    End Property

    Private _SchedulingInhibited As Boolean
    <DataMember>
    Public Property SchedulingInhibited As Boolean
        Get
            Return _SchedulingInhibited
        End Get
        Set(value As Boolean)
            If _SchedulingInhibited = value Then Return
            _SchedulingInhibited = value
            NotifyPropertyChanged("SchedulingInhibited")
        End Set
    End Property

    Private _SearchAlbumTitle As Boolean
    <DataMember>
    Public Property SearchAlbumTitle As Boolean
        Get
            Return _SearchAlbumTitle
        End Get
        Set(value As Boolean)
            If _SearchAlbumTitle = value Then Return
            _SearchAlbumTitle = value
            NotifyPropertyChanged("SearchAlbumTitle")
        End Set
    End Property

    Private _SearchArtistName As Boolean
    <DataMember>
    Public Property SearchArtistName As Boolean
        Get
            Return _SearchArtistName
        End Get
        Set(value As Boolean)
            If _SearchArtistName = value Then Return
            _SearchArtistName = value
            NotifyPropertyChanged("SearchArtistName")
        End Set
    End Property

    Private _SearchArtists As Boolean
    <DataMember>
    Public Property SearchArtists As Boolean
        Get
            Return _SearchArtists
        End Get
        Set(value As Boolean)
            If _SearchArtists = value Then Return
            _SearchArtists = value
            NotifyPropertyChanged("SearchArtists")
        End Set
    End Property

    Private _SearchBound As Boolean
    <DataMember>
    Public Property SearchBound As Boolean
        Get
            Return _SearchBound
        End Get
        Set(value As Boolean)
            If _SearchBound = value Then Return
            _SearchBound = value
            NotifyPropertyChanged("SearchBound")
        End Set
    End Property

    Private _SearchEnding As Boolean
    <DataMember>
    Public Property SearchEnding As Boolean
        Get
            Return _SearchEnding
        End Get
        Set(value As Boolean)
            If _SearchEnding = value Then Return
            _SearchEnding = value
            NotifyPropertyChanged("SearchEnding")
        End Set
    End Property

    Private _SearchExternalReference As Boolean
    <DataMember>
    Public Property SearchExternalReference As Boolean
        Get
            Return _SearchExternalReference
        End Get
        Set(value As Boolean)
            If _SearchExternalReference = value Then Return
            _SearchExternalReference = value
            NotifyPropertyChanged("SearchExternalReference")
        End Set
    End Property

    Private _SearchIsSweeper As Boolean
    <DataMember>
    Public Property SearchIsSweeper As Boolean
        Get
            Return _SearchIsSweeper
        End Get
        Set(value As Boolean)
            If _SearchIsSweeper = value Then Return
            _SearchIsSweeper = value
            NotifyPropertyChanged("SearchIsSweeper")
        End Set
    End Property

    Private _SearchItemDescription As Boolean
    <DataMember>
    Public Property SearchItemDescription As Boolean
        Get
            Return _SearchItemDescription
        End Get
        Set(value As Boolean)
            If _SearchItemDescription = value Then Return
            _SearchItemDescription = value
            NotifyPropertyChanged("SearchItemDescription")
        End Set
    End Property

    Private _SearchItemDescriptionAdvanced As Boolean
    <DataMember>
    Public Property SearchItemDescriptionAdvanced As Boolean
        Get
            Return _SearchItemDescriptionAdvanced
        End Get
        Set(value As Boolean)
            If _SearchItemDescriptionAdvanced = value Then Return
            _SearchItemDescriptionAdvanced = value
            NotifyPropertyChanged("SearchItemDescriptionAdvanced")
        End Set
    End Property

    Private _SearchItemTitle As Boolean
    <DataMember>
    Public Property SearchItemTitle As Boolean
        Get
            Return _SearchItemTitle
        End Get
        Set(value As Boolean)
            If _SearchItemTitle = value Then Return
            _SearchItemTitle = value
            NotifyPropertyChanged("SearchItemTitle")
        End Set
    End Property

    Private _SearchItemTypeSongs As Boolean
    <DataMember>
    Public Property SearchItemTypeSongs As Boolean
        Get
            Return _SearchItemTypeSongs
        End Get
        Set(value As Boolean)
            If _SearchItemTypeSongs = value Then Return
            _SearchItemTypeSongs = value
            NotifyPropertyChanged("SearchItemTypeSongs")
        End Set
    End Property

    Private _SearchItemTypeLinks As Boolean
    <DataMember>
    Public Property SearchItemTypeLinks As Boolean
        Get
            Return _SearchItemTypeLinks
        End Get
        Set(value As Boolean)
            If _SearchItemTypeLinks = value Then Return
            _SearchItemTypeLinks = value
            NotifyPropertyChanged("SearchItemTypeLinks")
        End Set
    End Property

    Private _SearchItemTypeAdverts As Boolean
    <DataMember>
    Public Property SearchItemTypeAdverts As Boolean
        Get
            Return _SearchItemTypeAdverts
        End Get
        Set(value As Boolean)
            If _SearchItemTypeAdverts = value Then Return
            _SearchItemTypeAdverts = value
            NotifyPropertyChanged("SearchItemTypeAdverts")
        End Set
    End Property

    Private _SearchItemTypeOthers As Boolean
    <DataMember>
    Public Property SearchItemTypeOthers As Boolean
        Get
            Return _SearchItemTypeOthers
        End Get
        Set(value As Boolean)
            If _SearchItemTypeOthers = value Then Return
            _SearchItemTypeOthers = value
            NotifyPropertyChanged("SearchItemTypeOthers")
        End Set
    End Property

    Private _SearchMediaId As Boolean
    <DataMember>
    Public Property SearchMediaId As Boolean
        Get
            Return _SearchMediaId
        End Get
        Set(value As Boolean)
            If _SearchMediaId = value Then Return
            _SearchMediaId = value
            NotifyPropertyChanged("SearchMediaId")
        End Set
    End Property

    Private _SearchMediaIdAdvanced As Boolean
    <DataMember>
    Public Property SearchMediaIdAdvanced As Boolean
        Get
            Return _SearchMediaIdAdvanced
        End Get
        Set(value As Boolean)
            If _SearchMediaIdAdvanced = value Then Return
            _SearchMediaIdAdvanced = value
            NotifyPropertyChanged("SearchMediaIdAdvanced")
        End Set
    End Property

    Private _SearchMusicBrainzId As Boolean
    <DataMember>
    Public Property SearchMusicBrainzId As Boolean
        Get
            Return _SearchMusicBrainzId
        End Get
        Set(value As Boolean)
            If _SearchMusicBrainzId = value Then Return
            _SearchMusicBrainzId = value
            NotifyPropertyChanged("SearchMusicBrainzId")
        End Set
    End Property

    Private _SearchNotesAdvanced As Boolean
    <DataMember>
    Public Property SearchNotesAdvanced As Boolean
        Get
            Return _SearchNotesAdvanced
        End Get
        Set(value As Boolean)
            If _SearchNotesAdvanced = value Then Return
            _SearchNotesAdvanced = value
            NotifyPropertyChanged("SearchNotesAdvanced")
        End Set
    End Property

    Private _SearchOtherInfo As Boolean
    <DataMember>
    Public Property SearchOtherInfo As Boolean
        Get
            Return _SearchOtherInfo
        End Get
        Set(value As Boolean)
            If _SearchOtherInfo = value Then Return
            _SearchOtherInfo = value
            NotifyPropertyChanged("SearchOtherInfo")
        End Set
    End Property

    Public Property SearchCopyright As Boolean
    Public Property SearchNotes As Boolean
    Public Property SearchYears As Boolean

    Private _SearchSourceReference As Boolean
    <DataMember>
    Public Property SearchSourceReference As Boolean
        Get
            Return _SearchSourceReference
        End Get
        Set(value As Boolean)
            If _SearchSourceReference = value Then Return
            _SearchSourceReference = value
            NotifyPropertyChanged("SearchSourceReference")
        End Set
    End Property

    Private _SearchTimeStretchAllowed As Boolean
    <DataMember>
    Public Property SearchTimeStretchAllowed As Boolean
        Get
            Return _SearchTimeStretchAllowed
        End Get
        Set(value As Boolean)
            If _SearchTimeStretchAllowed = value Then Return
            _SearchTimeStretchAllowed = value
            NotifyPropertyChanged("SearchTimeStretchAllowed")
        End Set
    End Property

    Private _SearchTitles As Boolean
    <DataMember>
    Public Property SearchTitles As Boolean
        Get
            Return _SearchTitles
        End Get
        Set(value As Boolean)
            If _SearchTitles = value Then Return
            _SearchTitles = value
            NotifyPropertyChanged("SearchTitles")
        End Set
    End Property

    Private _SilentMode As Boolean
    <DataMember>
    Public Property SilentMode As Boolean
        Get
            Return _SilentMode
        End Get
        Set(value As Boolean)
            If _SilentMode = value Then Return
            _SilentMode = value
            NotifyPropertyChanged("SilentMode")
        End Set
    End Property

    Private _TimeStretchAllowed As Boolean
    <DataMember>
    Public Property TimeStretchAllowed As Boolean
        Get
            Return _TimeStretchAllowed
        End Get
        Set(value As Boolean)
            If _TimeStretchAllowed = value Then Return
            _TimeStretchAllowed = value
            NotifyPropertyChanged("TimeStretchAllowed")
        End Set
    End Property

    Private _UseAddedDate As Boolean
    <DataMember>
    Public Property UseAddedDate As Boolean
        Get
            Return _UseAddedDate
        End Get
        Set(value As Boolean)
            If _UseAddedDate = value Then Return
            _UseAddedDate = value
            NotifyPropertyChanged("UseAddedDate")
        End Set
    End Property

    Private _UseCategory As Boolean
    <DataMember>
    Public Property UseCategory As Boolean
        Get
            Return _UseCategory
        End Get
        Set(value As Boolean)
            If _UseCategory = value Then Return
            _UseCategory = value
            NotifyPropertyChanged("UseCategory")
        End Set
    End Property

    Private _UseDeleteDate As Boolean
    <DataMember>
    Public Property UseDeleteDate As Boolean
        Get
            Return _UseDeleteDate
        End Get
        Set(value As Boolean)
            If _UseDeleteDate = value Then Return
            _UseDeleteDate = value
            NotifyPropertyChanged("UseDeleteDate")
        End Set
    End Property

    Private _UseDurationAdvanced As Boolean
    <DataMember>
    Public Property UseDurationAdvanced As Boolean
        Get
            Return _UseDurationAdvanced
        End Get
        Set(value As Boolean)
            If _UseDurationAdvanced = value Then Return
            _UseDurationAdvanced = value
            NotifyPropertyChanged("UseDurationAdvanced")
        End Set
    End Property

    Private _UseEditedDate As Boolean
    <DataMember>
    Public Property UseEditedDate As Boolean
        Get
            Return _UseEditedDate
        End Get
        Set(value As Boolean)
            If _UseEditedDate = value Then Return
            _UseEditedDate = value
            NotifyPropertyChanged("UseEditedDate")
        End Set
    End Property

    Private _UseEndDate As Boolean
    <DataMember>
    Public Property UseEndDate As Boolean
        Get
            Return _UseEndDate
        End Get
        Set(value As Boolean)
            If _UseEndDate = value Then Return
            _UseEndDate = value
            NotifyPropertyChanged("UseEndDate")
        End Set
    End Property

    Private _UseHasItemFollowAttributes As Boolean
    <DataMember>
    Public Property UseHasItemFollowAttributes As Boolean
        Get
            Return _UseHasItemFollowAttributes
        End Get
        Set(value As Boolean)
            If _UseHasItemFollowAttributes = value Then Return
            _UseHasItemFollowAttributes = value
            NotifyPropertyChanged("UseHasItemFollowAttributes")
        End Set
    End Property

    Private _UseHasThrowDepth As Boolean
    <DataMember>
    Public Property UseHasThrowDepth As Boolean
        Get
            Return _UseHasThrowDepth
        End Get
        Set(value As Boolean)
            If _UseHasThrowDepth = value Then Return
            _UseHasThrowDepth = value
            NotifyPropertyChanged("UseHasThrowDepth")
        End Set
    End Property

    Private _UseHookDurationAdvanced As Boolean
    <DataMember>
    Public Property UseHookDurationAdvanced As Boolean
        Get
            Return _UseHookDurationAdvanced
        End Get
        Set(value As Boolean)
            If _UseHookDurationAdvanced = value Then Return
            _UseHookDurationAdvanced = value
            NotifyPropertyChanged("UseHookDurationAdvanced")
        End Set
    End Property

    Private _UseHourRestrictions As Boolean
    <DataMember>
    Public Property UseHourRestrictions As Boolean
        Get
            Return _UseHourRestrictions
        End Get
        Set(value As Boolean)
            If _UseHourRestrictions = value Then Return
            _UseHourRestrictions = value
            NotifyPropertyChanged("UseHourRestrictions")
        End Set
    End Property

    Private _UseItemType As Boolean
    <DataMember>
    Public Property UseItemType As Boolean
        Get
            Return _UseItemType
        End Get
        Set(value As Boolean)
            If _UseItemType = value Then Return
            _UseItemType = value
            NotifyPropertyChanged("UseItemType")
        End Set
    End Property

    Private _UseLongExtro As Boolean
    <DataMember>
    Public Property UseLongExtro As Boolean
        Get
            Return _UseLongExtro
        End Get
        Set(value As Boolean)
            If _UseLongExtro = value Then Return
            _UseLongExtro = value
            NotifyPropertyChanged("UseLongExtro")
        End Set
    End Property

    Private _UseMissingMedia As Boolean
    <DataMember>
    Public Property UseMissingMedia As Boolean
        Get
            Return _UseMissingMedia
        End Get
        Set(value As Boolean)
            If _UseMissingMedia = value Then Return
            _UseMissingMedia = value
            NotifyPropertyChanged("UseMissingMedia")
        End Set
    End Property

    Private _UseOrderByMostRested As Boolean
    <DataMember>
    Public Property UseOrderByMostRested As Boolean
        Get
            Return _UseOrderByMostRested
        End Get
        Set(value As Boolean)
            If _UseOrderByMostRested = value Then Return
            _UseOrderByMostRested = value
            NotifyPropertyChanged("UseOrderByMostRested")
        End Set
    End Property

    Private _UseSchedulingInhibited As Boolean
    <DataMember>
    Public Property UseSchedulingInhibited As Boolean
        Get
            Return _UseSchedulingInhibited
        End Get
        Set(value As Boolean)
            If _UseSchedulingInhibited = value Then Return
            _UseSchedulingInhibited = value
            NotifyPropertyChanged("UseSchedulingInhibited")
        End Set
    End Property

    Private _UseSearchContentType As Boolean
    <DataMember>
    Public Property UseSearchContentType As Boolean
        Get
            Return _UseSearchContentType
        End Get
        Set(value As Boolean)
            If _UseSearchContentType = value Then Return
            _UseSearchContentType = value
            NotifyPropertyChanged("UseSearchContentType")
        End Set
    End Property

    Private _UseSearchDurationRange As Boolean
    <DataMember>
    Public Property UseSearchDurationRange As Boolean
        Get
            Return _UseSearchDurationRange
        End Get
        Set(value As Boolean)
            If _UseSearchDurationRange = value Then Return
            _UseSearchDurationRange = value
            NotifyPropertyChanged("UseSearchDurationRange")
        End Set
    End Property

    Private _UseSearchYearRange As Boolean
    <DataMember>
    Public Property UseSearchYearRange As Boolean
        Get
            Return _UseSearchYearRange
        End Get
        Set(value As Boolean)
            If _UseSearchYearRange = value Then Return
            _UseSearchYearRange = value
            NotifyPropertyChanged("UseSearchYearRange")
        End Set
    End Property

    Private _UseStartDate As Boolean
    <DataMember>
    Public Property UseStartDate As Boolean
        Get
            Return _UseStartDate
        End Get
        Set(value As Boolean)
            If _UseStartDate = value Then Return
            _UseStartDate = value
            NotifyPropertyChanged("UseStartDate")
        End Set
    End Property

    Private _UseTimingDiscrepancies As Boolean
    <DataMember>
    Public Property UseTimingDiscrepancies As Boolean
        Get
            Return _UseTimingDiscrepancies
        End Get
        Set(value As Boolean)
            If _UseTimingDiscrepancies = value Then Return
            _UseTimingDiscrepancies = value
            NotifyPropertyChanged("UseTimingDiscrepancies")
        End Set
    End Property

    Private _UseCRTitle As Boolean
    <DataMember>
    Public Property UseCRTitle As Boolean
        Get
            Return _UseCRTitle
        End Get
        Set(value As Boolean)
            If _UseCRTitle = value Then Return
            _UseCRTitle = value
            NotifyPropertyChanged("UseCRTitle")
        End Set
    End Property

    Private _UseCRPerformer As Boolean
    <DataMember>
    Public Property UseCRPerformer As Boolean
        Get
            Return _UseCRPerformer
        End Get
        Set(value As Boolean)
            If _UseCRPerformer = value Then Return
            _UseCRPerformer = value
            NotifyPropertyChanged("UseCRPerformer")
        End Set
    End Property

    Private _UseCRComposer As Boolean
    <DataMember>
    Public Property UseCRComposer As Boolean
        Get
            Return _UseCRComposer
        End Get
        Set(value As Boolean)
            If _UseCRComposer = value Then Return
            _UseCRComposer = value
            NotifyPropertyChanged("UseCRComposer")
        End Set
    End Property

    Private _UseCRLyricist As Boolean
    <DataMember>
    Public Property UseCRLyricist As Boolean
        Get
            Return _UseCRLyricist
        End Get
        Set(value As Boolean)
            If _UseCRLyricist = value Then Return
            _UseCRLyricist = value
            NotifyPropertyChanged("UseCRLyricist")
        End Set
    End Property

    Private _UseCRPublisher As Boolean
    <DataMember>
    Public Property UseCRPublisher As Boolean
        Get
            Return _UseCRPublisher
        End Get
        Set(value As Boolean)
            If _UseCRPublisher = value Then Return
            _UseCRPublisher = value
            NotifyPropertyChanged("UseCRPublisher")
        End Set
    End Property

    Private _UseCRPromoter As Boolean
    <DataMember>
    Public Property UseCRPromoter As Boolean
        Get
            Return _UseCRPromoter
        End Get
        Set(value As Boolean)
            If _UseCRPromoter = value Then Return
            _UseCRPromoter = value
            NotifyPropertyChanged("UseCRPromoter")
        End Set
    End Property

    Private _UseCRLabel As Boolean
    <DataMember>
    Public Property UseCRLabel As Boolean
        Get
            Return _UseCRLabel
        End Get
        Set(value As Boolean)
            If _UseCRLabel = value Then Return
            _UseCRLabel = value
            NotifyPropertyChanged("UseCRLabel")
        End Set
    End Property

    Private _UseCRRecordingNo As Boolean
    <DataMember>
    Public Property UseCRRecordingNo As Boolean
        Get
            Return _UseCRRecordingNo
        End Get
        Set(value As Boolean)
            If _UseCRRecordingNo = value Then Return
            _UseCRRecordingNo = value
            NotifyPropertyChanged("UseCRRecordingNo")
        End Set
    End Property

    Private _UseCRISRC As Boolean
    <DataMember>
    Public Property UseCRISRC As Boolean
        Get
            Return _UseCRISRC
        End Get
        Set(value As Boolean)
            If _UseCRISRC = value Then Return
            _UseCRISRC = value
            NotifyPropertyChanged("UseCRISRC")
        End Set
    End Property

    Private _UseCRPRS As Boolean
    <DataMember>
    Public Property UseCRPRS As Boolean
        Get
            Return _UseCRPRS
        End Get
        Set(value As Boolean)
            If _UseCRPRS = value Then Return
            _UseCRPRS = value
            NotifyPropertyChanged("UseCRPRS")
        End Set
    End Property

    Private _UseCRLicense As Boolean
    <DataMember>
    Public Property UseCRLicense As Boolean
        Get
            Return _UseCRLicense
        End Get
        Set(value As Boolean)
            If _UseCRLicense = value Then Return
            _UseCRLicense = value
            NotifyPropertyChanged("UseCRLicense")
        End Set
    End Property

    Private _UseCRAddress As Boolean
    <DataMember>
    Public Property UseCRAddress As Boolean
        Get
            Return _UseCRAddress
        End Get
        Set(value As Boolean)
            If _UseCRAddress = value Then Return
            _UseCRAddress = value
            NotifyPropertyChanged("UseCRAddress")
        End Set
    End Property

    Private _UseCRCustom1 As Boolean
    <DataMember>
    Public Property UseCRCustom1 As Boolean
        Get
            Return _UseCRCustom1
        End Get
        Set(value As Boolean)
            If _UseCRCustom1 = value Then Return
            _UseCRCustom1 = value
            NotifyPropertyChanged("UseCRCustom1")
        End Set
    End Property

    Private _UseCRCustom2 As Boolean
    <DataMember>
    Public Property UseCRCustom2 As Boolean
        Get
            Return _UseCRCustom2
        End Get
        Set(value As Boolean)
            If _UseCRCustom2 = value Then Return
            _UseCRCustom2 = value
            NotifyPropertyChanged("UseCRCustom2")
        End Set
    End Property

    Private _UseCRCustom3 As Boolean
    <DataMember>
    Public Property UseCRCustom3 As Boolean
        Get
            Return _UseCRCustom3
        End Get
        Set(value As Boolean)
            If _UseCRCustom3 = value Then Return
            _UseCRCustom3 = value
            NotifyPropertyChanged("UseCRCustom3")
        End Set
    End Property

    Private _UseCRCustom4 As Boolean
    <DataMember>
    Public Property UseCRCustom4 As Boolean
        Get
            Return _UseCRCustom4
        End Get
        Set(value As Boolean)
            If _UseCRCustom4 = value Then Return
            _UseCRCustom4 = value
            NotifyPropertyChanged("UseCRCustom4")
        End Set
    End Property

    Private _UseCRMusicDuration As Boolean
    <DataMember>
    Public Property UseCRMusicDuration As Boolean
        Get
            Return _UseCRMusicDuration
        End Get
        Set(value As Boolean)
            If _UseCRMusicDuration = value Then Return
            _UseCRMusicDuration = value
            NotifyPropertyChanged("UseCRMusicDuration")
        End Set
    End Property

    Private _UseCRMusicDurationMin As Boolean
    <DataMember>
    Public Property UseCRMusicDurationMin As Boolean
        Get
            Return _UseCRMusicDurationMin
        End Get
        Set(value As Boolean)
            If _UseCRMusicDurationMin = value Then Return
            _UseCRMusicDurationMin = value
            NotifyPropertyChanged("UseCRMusicDurationMin")
        End Set
    End Property

    Private _UseCRMusicDurationMax As Boolean
    <DataMember>
    Public Property UseCRMusicDurationMax As Boolean
        Get
            Return _UseCRMusicDurationMax
        End Get
        Set(value As Boolean)
            If _UseCRMusicDurationMax = value Then Return
            _UseCRMusicDurationMax = value
            NotifyPropertyChanged("UseCRMusicDurationMax")
        End Set
    End Property

    Private _UseCRTotalDuration As Boolean
    <DataMember>
    Public Property UseCRTotalDuration As Boolean
        Get
            Return _UseCRTotalDuration
        End Get
        Set(value As Boolean)
            If _UseCRTotalDuration = value Then Return
            _UseCRTotalDuration = value
            NotifyPropertyChanged("UseCRTotalDuration")
        End Set
    End Property

    Private _UseCRTotalDurationMin As Boolean
    <DataMember>
    Public Property UseCRTotalDurationMin As Boolean
        Get
            Return _UseCRTotalDurationMin
        End Get
        Set(value As Boolean)
            If _UseCRTotalDurationMin = value Then Return
            _UseCRTotalDurationMin = value
            NotifyPropertyChanged("UseCRTotalDurationMin")
        End Set
    End Property

    Private _UseCRTotalDurationMax As Boolean
    <DataMember>
    Public Property UseCRTotalDurationMax As Boolean
        Get
            Return _UseCRTotalDurationMax
        End Get
        Set(value As Boolean)
            If _UseCRTotalDurationMax = value Then Return
            _UseCRTotalDurationMax = value
            NotifyPropertyChanged("UseCRTotalDurationMax")
        End Set
    End Property

    Private _BasicSearchText As String
    <DataMember>
    Public Property BasicSearchText As String
        Get
            Return _BasicSearchText
        End Get
        Set(value As String)
            If _BasicSearchText = value Then Return
            _BasicSearchText = value
            NotifyPropertyChanged("BasicSearchText")
        End Set
    End Property

    Private _ItemTitle As String
    <DataMember>
    Public Property ItemTitle As String
        Get
            Return _ItemTitle
        End Get
        Set(value As String)
            If _ItemTitle = value Then Return
            _ItemTitle = value
            NotifyPropertyChanged("ItemTitle")
        End Set
    End Property

    Private _ArtistName As String
    <DataMember>
    Public Property ArtistName As String
        Get
            Return _ArtistName
        End Get
        Set(value As String)
            If _ArtistName = value Then Return
            _ArtistName = value
            NotifyPropertyChanged("ArtistName")
        End Set
    End Property

    Private _AlbumTitle As String
    <DataMember>
    Public Property AlbumTitle As String
        Get
            Return _AlbumTitle
        End Get
        Set(value As String)
            If _AlbumTitle = value Then Return
            _AlbumTitle = value
            NotifyPropertyChanged("AlbumTitle")
        End Set
    End Property

    Private _ItemDescription As String
    <DataMember>
    Public Property ItemDescription As String
        Get
            Return _ItemDescription
        End Get
        Set(value As String)
            If _ItemDescription = value Then Return
            _ItemDescription = value
            NotifyPropertyChanged("ItemDescription")
        End Set
    End Property

    Private _Notes As String
    <DataMember>
    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            If _Notes = value Then Return
            _Notes = value
            NotifyPropertyChanged("Notes")
        End Set
    End Property

    Private _ExternalReference As String
    <DataMember>
    Public Property ExternalReference As String
        Get
            Return _ExternalReference
        End Get
        Set(value As String)
            If _ExternalReference = value Then Return
            _ExternalReference = value
            NotifyPropertyChanged("ExternalReference")
        End Set
    End Property

    Private _SourceReference As String
    <DataMember>
    Public Property SourceReference As String
        Get
            Return _SourceReference
        End Get
        Set(value As String)
            If _SourceReference = value Then Return
            _SourceReference = value
            NotifyPropertyChanged("SourceReference")
        End Set
    End Property

    Private _MusicBrainzId As String
    <DataMember>
    Public Property MusicBrainzId As String
        Get
            Return _MusicBrainzId
        End Get
        Set(value As String)
            If _MusicBrainzId = value Then Return
            _MusicBrainzId = value
            NotifyPropertyChanged("MusicBrainzId")
        End Set
    End Property

    Private _StationId As Integer
    <DataMember>
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If _StationId = value Then Return
            _StationId = value
            NotifyPropertyChanged("StationId")
        End Set
    End Property

    Private _AttributesStationId As Integer
    <DataMember>
    Public Property AttributesStationId As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If _AttributesStationId = value Then Return
            _AttributesStationId = value
            NotifyPropertyChanged("AttributesStationId")
        End Set
    End Property

    Private _Category As Integer
    <DataMember>
    Public Property Category As Integer
        Get
            Return _Category
        End Get
        Set(value As Integer)
            If _Category = value Then Return
            _Category = value
            NotifyPropertyChanged("Category")
        End Set
    End Property

    Private _FirstYear As Integer
    <DataMember>
    Public Property FirstYear As Integer
        Get
            Return _FirstYear
        End Get
        Set(value As Integer)
            If _FirstYear = value Then Return
            _FirstYear = value
            NotifyPropertyChanged("FirstYear")
        End Set
    End Property

    Private _LastYear As Integer
    <DataMember>
    Public Property LastYear As Integer
        Get
            Return _LastYear
        End Get
        Set(value As Integer)
            If _LastYear = value Then Return
            _LastYear = value
            NotifyPropertyChanged("LastYear")
        End Set
    End Property

    Private _FirstMediaIdAdvanced As Integer
    <DataMember>
    Public Property FirstMediaIdAdvanced As Integer
        Get
            Return _FirstMediaIdAdvanced
        End Get
        Set(value As Integer)
            If _FirstMediaIdAdvanced = value Then Return
            _FirstMediaIdAdvanced = value
            NotifyPropertyChanged("FirstMediaIdAdvanced")
        End Set
    End Property

    Private _LastMediaIdAdvanced As Integer
    <DataMember>
    Public Property LastMediaIdAdvanced As Integer
        Get
            Return _LastMediaIdAdvanced
        End Get
        Set(value As Integer)
            If _LastMediaIdAdvanced = value Then Return
            _LastMediaIdAdvanced = value
            NotifyPropertyChanged("LastMediaIdAdvanced")
        End Set
    End Property

    Private _OverrideFirstMediaId As Integer
    <DataMember>
    Public Property OverrideFirstMediaId As Integer
        Get
            Return _OverrideFirstMediaId
        End Get
        Set(value As Integer)
            If _OverrideFirstMediaId = value Then Return
            _OverrideFirstMediaId = value
            NotifyPropertyChanged("OverrideFirstMediaId")
        End Set
    End Property

    Private _OverrideLastMediaId As Integer
    <DataMember>
    Public Property OverrideLastMediaId As Integer
        Get
            Return _OverrideLastMediaId
        End Get
        Set(value As Integer)
            If _OverrideLastMediaId = value Then Return
            _OverrideLastMediaId = value
            NotifyPropertyChanged("OverrideLastMediaId")
        End Set
    End Property

    Private _LimitNumberOfResults As Integer
    <DataMember>
    Public Property LimitNumberOfResults As Integer
        Get
            Return _LimitNumberOfResults
        End Get
        Set(value As Integer)
            If _LimitNumberOfResults = value Then Return
            _LimitNumberOfResults = value
            NotifyPropertyChanged("LimitNumberOfResults")
        End Set
    End Property

    Private _OrderByMostRestedStationID As Integer
    <DataMember>
    Public Property OrderByMostRestedStationID As Integer
        Get
            Return _OrderByMostRestedStationID
        End Get
        Set(value As Integer)
            If _OrderByMostRestedStationID = value Then Return
            _OrderByMostRestedStationID = value
            NotifyPropertyChanged("OrderByMostRestedStationID")
        End Set
    End Property

    Private _OffSet As Integer?
    <DataMember>
    Public Property OffSet As Integer?
        Get
            Return _OffSet
        End Get
        Set(value As Integer?)
            If Nullable.Equals(_OffSet, value) Then Return
            _OffSet = value
            NotifyPropertyChanged("OffSet")
        End Set
    End Property

    Private _MinDurationAdvanced As Double
    <DataMember>
    Public Property MinDurationAdvanced As Double
        Get
            Return _MinDurationAdvanced
        End Get
        Set(value As Double)
            If _MinDurationAdvanced = value Then Return
            _MinDurationAdvanced = value
            NotifyPropertyChanged("MinDurationAdvanced")
        End Set
    End Property

    Private _MaxDurationAdvanced As Double
    <DataMember>
    Public Property MaxDurationAdvanced As Double
        Get
            Return _MaxDurationAdvanced
        End Get
        Set(value As Double)
            If _MaxDurationAdvanced = value Then Return
            _MaxDurationAdvanced = value
            NotifyPropertyChanged("MaxDurationAdvanced")
        End Set
    End Property

    Private _MinHookDurationAdvanced As Double
    <DataMember>
    Public Property MinHookDurationAdvanced As Double
        Get
            Return _MinHookDurationAdvanced
        End Get
        Set(value As Double)
            If _MinHookDurationAdvanced = value Then Return
            _MinHookDurationAdvanced = value
            NotifyPropertyChanged("MinHookDurationAdvanced")
        End Set
    End Property

    Private _MaxHookDurationAdvanced As Double
    <DataMember>
    Public Property MaxHookDurationAdvanced As Double
        Get
            Return _MaxHookDurationAdvanced
        End Get
        Set(value As Double)
            If _MaxHookDurationAdvanced = value Then Return
            _MaxHookDurationAdvanced = value
            NotifyPropertyChanged("MaxHookDurationAdvanced")
        End Set
    End Property

    Private _LongExtro As Double
    <DataMember>
    Public Property LongExtro As Double
        Get
            Return _LongExtro
        End Get
        Set(value As Double)
            If _LongExtro = value Then Return
            _LongExtro = value
            NotifyPropertyChanged("LongExtro")
        End Set
    End Property

    Private _SearchDuration As TimeSpan
    <DataMember>
    Public Property SearchDuration As TimeSpan
        Get
            Return _SearchDuration
        End Get
        Set(value As TimeSpan)
            If _SearchDuration = value Then Return
            _SearchDuration = value
            NotifyPropertyChanged("SearchDuration")
        End Set
    End Property

    Private _SearchDurationRange As TimeSpan
    <DataMember>
    Public Property SearchDurationRange As TimeSpan
        Get
            Return _SearchDurationRange
        End Get
        Set(value As TimeSpan)
            If _SearchDurationRange = value Then Return
            _SearchDurationRange = value
            NotifyPropertyChanged("SearchDurationRange")
        End Set
    End Property

    Private _CopyrightMusicDurationMin As TimeSpan
    <DataMember>
    Public Property CopyrightMusicDurationMin As TimeSpan
        Get
            Return _CopyrightMusicDurationMin
        End Get
        Set(value As TimeSpan)
            If _CopyrightMusicDurationMin = value Then Return
            _CopyrightMusicDurationMin = value
            NotifyPropertyChanged("CopyrightMusicDurationMin")
        End Set
    End Property

    Private _CopyrightMusicDurationMax As TimeSpan
    <DataMember>
    Public Property CopyrightMusicDurationMax As TimeSpan
        Get
            Return _CopyrightMusicDurationMax
        End Get
        Set(value As TimeSpan)
            If _CopyrightMusicDurationMax = value Then Return
            _CopyrightMusicDurationMax = value
            NotifyPropertyChanged("CopyrightMusicDurationMax")
        End Set
    End Property

    Private _CopyrightTotalDurationMin As TimeSpan
    <DataMember>
    Public Property CopyrightTotalDurationMin As TimeSpan
        Get
            Return _CopyrightTotalDurationMin
        End Get
        Set(value As TimeSpan)
            If _CopyrightTotalDurationMin = value Then Return
            _CopyrightTotalDurationMin = value
            NotifyPropertyChanged("CopyrightTotalDurationMin")
        End Set
    End Property

    Private _CopyrightTotalDurationMax As TimeSpan
    <DataMember>
    Public Property CopyrightTotalDurationMax As TimeSpan
        Get
            Return _CopyrightTotalDurationMax
        End Get
        Set(value As TimeSpan)
            If _CopyrightTotalDurationMax = value Then Return
            _CopyrightTotalDurationMax = value
            NotifyPropertyChanged("CopyrightTotalDurationMax")
        End Set
    End Property

    Private _AddedDateType As DateSearchTypeEnum
    <DataMember>
    Public Property AddedDateType As DateSearchTypeEnum
        Get
            Return _AddedDateType
        End Get
        Set(value As DateSearchTypeEnum)
            If _AddedDateType = value Then Return
            _AddedDateType = value
            NotifyPropertyChanged("AddedDateType")
        End Set
    End Property

    Private _AddedDateStart As Date = Date.Today
    <DataMember>
    Public Property AddedDateStart As Date
        Get
            Return _AddedDateStart
        End Get
        Set(value As Date)
            If _AddedDateStart = value Then Return
            _AddedDateStart = value
            NotifyPropertyChanged("AddedDateStart")
        End Set
    End Property

    Private _AddedDateEnd As Date = Date.Today
    <DataMember>
    Public Property AddedDateEnd As Date
        Get
            Return _AddedDateEnd
        End Get
        Set(value As Date)
            If _AddedDateEnd = value Then Return
            _AddedDateEnd = value
            NotifyPropertyChanged("AddedDateEnd")
        End Set
    End Property

    Private _EditedDateType As DateSearchTypeEnum
    <DataMember>
    Public Property EditedDateType As DateSearchTypeEnum
        Get
            Return _EditedDateType
        End Get
        Set(value As DateSearchTypeEnum)
            If _EditedDateType = value Then Return
            _EditedDateType = value
            NotifyPropertyChanged("EditedDateType")
        End Set
    End Property

    Private _EditedDateStart As Date = Date.Today
    <DataMember>
    Public Property EditedDateStart As Date
        Get
            Return _EditedDateStart
        End Get
        Set(value As Date)
            If _EditedDateStart = value Then Return
            _EditedDateStart = value
            NotifyPropertyChanged("EditedDateStart")
        End Set
    End Property

    Private _EditedDateEnd As Date = Date.Today
    <DataMember>
    Public Property EditedDateEnd As Date
        Get
            Return _EditedDateEnd
        End Get
        Set(value As Date)
            If _EditedDateEnd = value Then Return
            _EditedDateEnd = value
            NotifyPropertyChanged("EditedDateEnd")
        End Set
    End Property

    Private _DeleteDateType As DateSearchTypeEnum
    <DataMember>
    Public Property DeleteDateType As DateSearchTypeEnum
        Get
            Return _DeleteDateType
        End Get
        Set(value As DateSearchTypeEnum)
            If _DeleteDateType = value Then Return
            _DeleteDateType = value
            NotifyPropertyChanged("DeleteDateType")
        End Set
    End Property

    Private _DeleteDateStart As Date = Date.Today
    <DataMember>
    Public Property DeleteDateStart As Date
        Get
            Return _DeleteDateStart
        End Get
        Set(value As Date)
            If _DeleteDateStart = value Then Return
            _DeleteDateStart = value
            NotifyPropertyChanged("DeleteDateStart")
        End Set
    End Property

    Private _DeleteDateEnd As Date = Date.Today
    <DataMember>
    Public Property DeleteDateEnd As Date
        Get
            Return _DeleteDateEnd
        End Get
        Set(value As Date)
            If _DeleteDateEnd = value Then Return
            _DeleteDateEnd = value
            NotifyPropertyChanged("DeleteDateEnd")
        End Set
    End Property

    Private _StartDateType As DateSearchTypeEnum
    <DataMember>
    Public Property StartDateType As DateSearchTypeEnum
        Get
            Return _StartDateType
        End Get
        Set(value As DateSearchTypeEnum)
            If _StartDateType = value Then Return
            _StartDateType = value
            NotifyPropertyChanged("StartDateType")
        End Set
    End Property

    Private _StartDateStart As Date = Date.Today
    <DataMember>
    Public Property StartDateStart As Date
        Get
            Return _StartDateStart
        End Get
        Set(value As Date)
            If _StartDateStart = value Then Return
            _StartDateStart = value
            NotifyPropertyChanged("StartDateStart")
        End Set
    End Property

    Private _StartDateEnd As Date = Date.Today
    <DataMember>
    Public Property StartDateEnd As Date
        Get
            Return _StartDateEnd
        End Get
        Set(value As Date)
            If _StartDateEnd = value Then Return
            _StartDateEnd = value
            NotifyPropertyChanged("StartDateEnd")
        End Set
    End Property

    Private _EndDateType As DateSearchTypeEnum
    <DataMember>
    Public Property EndDateType As DateSearchTypeEnum
        Get
            Return _EndDateType
        End Get
        Set(value As DateSearchTypeEnum)
            If _EndDateType = value Then Return
            _EndDateType = value
            NotifyPropertyChanged("EndDateType")
        End Set
    End Property

    Private _EndDateStart As Date = Date.Today
    <DataMember>
    Public Property EndDateStart As Date
        Get
            Return _EndDateStart
        End Get
        Set(value As Date)
            If _EndDateStart = value Then Return
            _EndDateStart = value
            NotifyPropertyChanged("EndDateStart")
        End Set
    End Property

    Private _EndDateEnd As Date = Date.Today
    <DataMember>
    Public Property EndDateEnd As Date
        Get
            Return _EndDateEnd
        End Get
        Set(value As Date)
            If _EndDateEnd = value Then Return
            _EndDateEnd = value
            NotifyPropertyChanged("EndDateEnd")
        End Set
    End Property

    Private _OrderByMostRestedFromDateTimeUtc As Date
    <DataMember>
    Public Property OrderByMostRestedFromDateTimeUtc As Date
        Get
            Return _OrderByMostRestedFromDateTimeUtc
        End Get
        Set(value As Date)
            If _OrderByMostRestedFromDateTimeUtc = value Then Return
            _OrderByMostRestedFromDateTimeUtc = value
            NotifyPropertyChanged("OrderByMostRestedFromDateTimeUtc")
        End Set
    End Property

    Private _DateHourRestrictionsDateUtc As Date?
    <DataMember>
    Public Property DateHourRestrictionsDateUtc As Date?
        Get
            Return _DateHourRestrictionsDateUtc
        End Get
        Set(value As Date?)
            If Nullable.Equals(_DateHourRestrictionsDateUtc, value) Then Return
            _DateHourRestrictionsDateUtc = value
            NotifyPropertyChanged("DateHourRestrictionsDateUtc")
        End Set
    End Property

    Private _AlbumSearchType As AlbumSearchEnum
    <DataMember>
    Public Property AlbumSearchType As AlbumSearchEnum
        Get
            Return _AlbumSearchType
        End Get
        Set(value As AlbumSearchEnum)
            If _AlbumSearchType = value Then Return
            _AlbumSearchType = value
            NotifyPropertyChanged("AlbumSearchType")
        End Set
    End Property

    Private _ExternalReferenceSearchType As FieldSearchTypeEnum
    <DataMember>
    Public Property ExternalReferenceSearchType As FieldSearchTypeEnum
        Get
            Return _ExternalReferenceSearchType
        End Get
        Set(value As FieldSearchTypeEnum)
            If _ExternalReferenceSearchType = value Then Return
            _ExternalReferenceSearchType = value
            NotifyPropertyChanged("ExternalReferenceSearchType")
        End Set
    End Property

    Private _SourceReferenceSearchType As FieldSearchTypeEnum
    <DataMember>
    Public Property SourceReferenceSearchType As FieldSearchTypeEnum
        Get
            Return _SourceReferenceSearchType
        End Get
        Set(value As FieldSearchTypeEnum)
            If _SourceReferenceSearchType = value Then Return
            _SourceReferenceSearchType = value
            NotifyPropertyChanged("SourceReferenceSearchType")
        End Set
    End Property

    Private _MusicBrainzIdSearchType As FieldSearchTypeEnum
    <DataMember>
    Public Property MusicBrainzIdSearchType As FieldSearchTypeEnum
        Get
            Return _MusicBrainzIdSearchType
        End Get
        Set(value As FieldSearchTypeEnum)
            If _MusicBrainzIdSearchType = value Then Return
            _MusicBrainzIdSearchType = value
            NotifyPropertyChanged("MusicBrainzIdSearchType")
        End Set
    End Property

    Private _RequiredAttributesMode As RequiredModeEnum
    <DataMember>
    Public Property RequiredAttributesMode As RequiredModeEnum
        Get
            Return _RequiredAttributesMode
        End Get
        Set(value As RequiredModeEnum)
            If _RequiredAttributesMode = value Then Return
            _RequiredAttributesMode = value
            NotifyPropertyChanged("RequiredAttributesMode")
        End Set
    End Property

    Private _ItemType As MediaItemTypes
    <DataMember>
    Public Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MediaItemTypes)
            If _ItemType = value Then Return
            _ItemType = value
            NotifyPropertyChanged("ItemType")
        End Set
    End Property

    Private _SearchContentType As MediaContentTypesEnum
    <DataMember>
    Public Property SearchContentType As MediaContentTypesEnum
        Get
            Return _SearchContentType
        End Get
        Set(value As MediaContentTypesEnum)
            If _SearchContentType = value Then Return
            _SearchContentType = value
            NotifyPropertyChanged("SearchContentType")
        End Set
    End Property

    Private _Ending As MediaEndingEnum
    <DataMember>
    Public Property Ending As MediaEndingEnum
        Get
            Return _Ending
        End Get
        Set(value As MediaEndingEnum)
            If _Ending = value Then Return
            _Ending = value
            NotifyPropertyChanged("Ending")
        End Set
    End Property

    Private _AdditionalInfo As MediaItemAdditionalInfoEnum
    <DataMember>
    Public Property AdditionalInfo As MediaItemAdditionalInfoEnum
        Get
            Return _AdditionalInfo
        End Get
        Set(value As MediaItemAdditionalInfoEnum)
            If _AdditionalInfo = value Then Return
            _AdditionalInfo = value
            NotifyPropertyChanged("AdditionalInfo")
        End Set
    End Property

    Private _ExtraInfo As MediaItemExtraInfoEnum
    <DataMember>
    Public Property ExtraInfo As MediaItemExtraInfoEnum
        Get
            Return _ExtraInfo
        End Get
        Set(value As MediaItemExtraInfoEnum)
            If _ExtraInfo = value Then Return
            _ExtraInfo = value
            NotifyPropertyChanged("ExtraInfo")
        End Set
    End Property

    Private _Copyright As MediaCopyright = New MediaCopyright
    <DataMember>
    Public Property Copyright As MediaCopyright
        Get
            Return _Copyright
        End Get
        Set(value As MediaCopyright)
            If _Copyright Is value Then Return
            _Copyright = value
            NotifyPropertyChanged("Copyright")
        End Set
    End Property

    Private _AdditionalFields As List(Of String) = New List(Of String)
    <DataMember>
    Public Property AdditionalFields As List(Of String)
        Get
            Return _AdditionalFields
        End Get
        Set(value As List(Of String))
            If _AdditionalFields Is value Then Return
            _AdditionalFields = value
            NotifyPropertyChanged("AdditionalFields")
        End Set
    End Property

    Private _ForceItemTypes As List(Of MediaItemTypes)
    <DataMember>
    Public Property ForceItemTypes As List(Of MediaItemTypes)
        Get
            Return _ForceItemTypes
        End Get
        Set(value As List(Of MediaItemTypes))
            If _ForceItemTypes Is value Then Return
            _ForceItemTypes = value
            NotifyPropertyChanged("ForceItemTypes")
        End Set
    End Property

    Private _RequiredAttributes As ObservableCollection(Of ItemAttribute) = New ObservableCollection(Of ItemAttribute)
    <DataMember>
    Public Property RequiredAttributes As ObservableCollection(Of ItemAttribute)
        Get
            Return _RequiredAttributes
        End Get
        Set(value As ObservableCollection(Of ItemAttribute))
            If _RequiredAttributes Is value Then Return
            _RequiredAttributes = value
            NotifyPropertyChanged("RequiredAttributes")
        End Set
    End Property

    Private _AlternativeAttributes As List(Of List(Of ItemAttribute))
    <DataMember>
    Public Property AlternativeAttributes As List(Of List(Of ItemAttribute))
        Get
            Return _AlternativeAttributes
        End Get
        Set(value As List(Of List(Of ItemAttribute)))
            If _AlternativeAttributes Is value Then Return
            _AlternativeAttributes = value
            NotifyPropertyChanged("AlternativeAttributes")
        End Set
    End Property

    Private _MediaCustomFields As List(Of MassChangeCustomField)
    <DataMember>
    Public Property MediaCustomFields As List(Of MassChangeCustomField)
        Get
            Return _MediaCustomFields
        End Get
        Set(value As List(Of MassChangeCustomField))
            If _MediaCustomFields Is value Then Return
            _MediaCustomFields = value
            NotifyPropertyChanged("MediaCustomFields")
        End Set
    End Property

    Private _CancellationToken As CancellationToken
    <IgnoreDataMember>
    Public Property CancellationToken As CancellationToken
        Get
            Return _CancellationToken
        End Get
        Set(value As CancellationToken)
            If _CancellationToken.Equals(value) Then Return
            _CancellationToken = value
            NotifyPropertyChanged("CancellationToken")
        End Set
    End Property
    ''' <summary>
    ''' Every attribute of the search's station, as the search screens list them.
    ''' </summary>
    Public Property AllAttributes As ObservableCollection(Of StationAttribute)

    ''' <summary>
    ''' Whether the search screens offer the characteristics (energy to burnout), and the tags.
    ''' </summary>
    Public Property CanSearchCharacteristics As Boolean = True
    Public Property CanSearchTags As Boolean = True

    ''' <summary>
    ''' Turns every advanced filter (each Use... switch but the ordering) off and drops the
    ''' required attributes; the text search stays as it is.
    ''' </summary>
    Public ReadOnly Property ResetFiltersCommand As New Prism.Commands.DelegateCommand(AddressOf ResetFilters)

    Private Sub ResetFilters()
        For Each useSwitch In GetType(SearchMediaParams).GetProperties().Where(Function(p) p.Name.StartsWith("Use") AndAlso p.PropertyType Is GetType(Boolean) AndAlso p.CanWrite AndAlso
                                                                                    p.Name <> NameOf(UseOrderByMostRested))
            useSwitch.SetValue(Me, False)
        Next
        AlternativeAttributes = Nothing
    End Sub
End Class

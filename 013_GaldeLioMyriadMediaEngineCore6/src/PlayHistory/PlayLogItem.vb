' Records one observed playback as a flat entry that can be written to JSON under short keys:
' timing, media identity, titles, player and on-air state, and log and scheduler references. Most
' settable properties follow one pattern: compare with the stored field, assign, then raise
' PropertyChanged with a constant name, so bound views refresh only on real changes. Assigning
' MediaItem copies its id, length, types, title id or title text and first artist id into the
' plain fields, so the entry still describes the item once it is serialised. GetMetricProps and
' GetMetricMetrics turn the recorded state into a dictionary of string properties and a dictionary
' of numeric measures.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6.Media
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.json

Namespace PlayHistory
''' <summary>
''' Doesn't actually contain the player state, but reflects events observed.
''' </summary>
Public Class PlayLogItem
    Implements INotifyPropertyChanged
#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its type default except PlayRate, whose field initialiser sets it to
    ''' 1.0; a JSON deserializer can build entries through this parameterless form.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Runs the parameterless constructor first, then assigns through the MediaItem setter, so the
    ''' copied fields (MediaId, MediaLength, types, title and artist ids) are filled as part of
    ''' construction.
    ''' </summary>
    Public Sub New(mediaItem As MediaItem)
        Me.New
        Me.MediaItem = mediaItem
    End Sub
#End Region

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged synchronously on the caller's thread. Each setter passes its prp_
    ''' constant, and that constant must match the property name exactly, or bindings keyed by name
    ''' will not refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private Const prp_Reference As String = "Reference"
    ''' <summary>
    ''' DefaultValueHandling.Ignore on this and the other keyed properties leaves a member out of
    ''' the JSON when it equals its default. Zero ids, zero spans, DateTime.MinValue and False flags
    ''' are therefore not written, and they come back as defaults on reading.
    ''' </summary>
    <JsonProperty(PropertyName:="ref", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set(value As Integer)
            ' The equality guard means that assigning the current value again raises no event; the
            ' value-type setters below use the same check.
            If Not Me._Reference.Equals(value) Then
                Me._Reference = value
                Me.NotifyPropertyChanged(prp_Reference)
            End If
        End Set
    End Property
    Private _Reference As Integer

    Private Const prp_StationId As String = "StationId"
    <JsonProperty(PropertyName:="stnid", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not Me._StationId.Equals(value) Then
                Me._StationId = value
                Me.NotifyPropertyChanged(prp_StationId)
            End If
        End Set
    End Property
    Private _StationId As Integer

    Private Const prp_StartDateTimeUtc As String = "StartDateTimeUtc"
    ''' <summary>
    ''' The value is stored unchanged. ToString and the view model apply ToLocalTime to it, which
    ''' treats a Date of Unspecified kind as UTC.
    ''' </summary>
    <JsonProperty(PropertyName:="std", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property StartDateTimeUtc As Date
        Get
            Return _StartDateTimeUtc
        End Get
        Set(value As Date)
            If Not Me._StartDateTimeUtc.Equals(value) Then
                Me._StartDateTimeUtc = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_StartDateTimeUtc)
            End If
        End Set
    End Property
    Private _StartDateTimeUtc As Date

    Private Const prp_EndDateTimeUtc As String = "EndDateTimeUtc"
    <JsonProperty(PropertyName:="end", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property EndDateTimeUtc As Date
        Get
            Return _EndDateTimeUtc
        End Get
        Set(value As Date)
            If Not Me._EndDateTimeUtc.Equals(value) Then
                Me._EndDateTimeUtc = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_EndDateTimeUtc)
            End If
        End Set
    End Property
    Private _EndDateTimeUtc As Date

    Private Const prp_MediaLength As String = "MediaLength"
    ''' <summary>
    ''' Filled from the media item's length object when MediaItem is set; GetMetricProps divides
    ''' PlayedDuration by this span.
    ''' </summary>
    <JsonProperty(PropertyName:="mlen", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property MediaLength As TimeSpan
        Get
            Return _MediaLength
        End Get
        Set(value As TimeSpan)
            If Not Me._MediaLength.Equals(value) Then
                Me._MediaLength = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_MediaLength)
            End If
        End Set
    End Property
    Private _MediaLength As TimeSpan

    Private Const prp_PlayedDuration As String = "PlayedDuration"
    <JsonProperty(PropertyName:="pdur", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayedDuration As TimeSpan
        Get
            Return _PlayedDuration
        End Get
        Set(value As TimeSpan)
            If Not Me._PlayedDuration.Equals(value) Then
                Me._PlayedDuration = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PlayedDuration)
            End If
        End Set
    End Property
    Private _PlayedDuration As TimeSpan

    Private Const prp_PlayRate As String = "PlayRate"
    ''' <summary>
    ''' DefaultValue(1.0) makes the serializer treat 1.0 as the default, so a normal-speed rate is
    ''' omitted from JSON. The field initialiser restores 1.0 when the key is absent on reading,
    ''' while a rate of 0.0 is written out.
    ''' </summary>
    <DefaultValue(1.0)>
    <JsonProperty(PropertyName:="prate", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayRate As Double
        Get
            Return _PlayRate
        End Get
        Set(value As Double)
            If Not Me._PlayRate.Equals(value) Then
                Me._PlayRate = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PlayRate)
            End If
        End Set
    End Property
    Private _PlayRate As Double = 1.0

    Private Const prp_MediaId As String = "MediaId"
    <JsonProperty(PropertyName:="mid", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property MediaId As Integer
        Get
            ' Falls back to the attached media item's id while no id of its own is stored (zero);
            ' a non-zero stored id takes precedence. For example, _MediaId 0 with an item whose
            ' MediaId is 42 returns 42.
            If Me._MediaId = 0 And Me._MediaItem IsNot Nothing Then
                Return Me._MediaItem.MediaId
            Else
                Return Me._MediaId
            End If
        End Get
        Set(value As Integer)
            If Not Me._MediaId.Equals(value) Then
                Me._MediaId = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_MediaId)
            End If
        End Set
    End Property
    Private _MediaId As Integer

    Private Const prp_MediaItem As String = "MediaItem"
    <JsonProperty(PropertyName:="mitem", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property MediaItem As MediaItem
        Get
            Return Me._MediaItem
        End Get
        Friend Set(value As MediaItem)
            ' With no item held, the assignment always proceeds, even for Nothing, and the event
            ' fires; otherwise MediaItem.Equals decides whether anything changes.
            If Me._MediaItem Is Nothing OrElse Not Me._MediaItem.Equals(value) Then
                Me._MediaItem = value
                ' Assigning Nothing keeps the values copied earlier; only a non-null item
                ' overwrites them.
                If Me._MediaItem IsNot Nothing Then
                    With Me._MediaItem
                        Me.MediaId = .MediaId
                        ' MediaLength keeps its previous value when the item carries no length
                        ' object.
                        If .MediaLength IsNot Nothing Then Me.MediaLength = .MediaLength.Length
                        Me.ItemType = .ItemType
                        Me.ContentType = .ContentType
                        Me.ItemTitleId = .ItemTitleId
                        ' The title override is taken from SimpleTitle(False) only for items
                        ' without a title id. When the id is non-zero, any earlier override stays
                        ' as it was.
                        If .ItemTitleId = 0 Then Me.TitleOverride = .SimpleTitle(False)
                        If .Artists.Count > 0 Then
                            Me.FirstArtistId = .Artists.First.ArtistId
                        Else
                            ' Nothing converts to 0 for an Integer, so an item without artists
                            ' sets the artist id to zero, which JSON then omits.
                            Me.FirstArtistId = Nothing
                        End If
                    End With
                End If
                ' Announced after the copied fields, each of which has already raised its own
                ' event if its value changed.
                Me.NotifyPropertyChanged(PlayLogItem.prp_MediaItem)
            End If
        End Set
    End Property
    Private _MediaItem As MediaItem

    Private Const prp_ItemTitleId As String = "ItemTitleId"
    <JsonProperty(PropertyName:="titid", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ItemTitleId As Integer
        Get
            Return _ItemTitleId
        End Get
        Set(value As Integer)
            If Not Me._ItemTitleId.Equals(value) Then
                Me._ItemTitleId = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_ItemTitleId)
            End If
        End Set
    End Property
    Private _ItemTitleId As Integer

    Private Const prp_FirstArtistId As String = "FirstArtistId"
    <JsonProperty(PropertyName:="artid", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property FirstArtistId As Integer
        Get
            Return Me._FirstArtistId
        End Get
        Set(value As Integer)
            If Not Me._FirstArtistId.Equals(value) Then
                Me._FirstArtistId = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_FirstArtistId)
            End If
        End Set
    End Property
    Private _FirstArtistId As Integer

    Private Const prp_TitleOverride As String = "TitleOverride"
    <JsonProperty(PropertyName:="titov", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property TitleOverride As String
        Get
            Return _TitleOverride
        End Get
        Set(value As String)
            ' A stored Nothing always lets the assignment through and raises the event, even when
            ' the new value is also Nothing; MyriadLoginName's setter behaves the same way.
            If Me._TitleOverride Is Nothing OrElse Not Me._TitleOverride.Equals(value) Then
                Me._TitleOverride = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_TitleOverride)
            End If
        End Set
    End Property
    Private _TitleOverride As String

    Private Const prp_ItemType As String = "ItemType"
    <JsonProperty(PropertyName:="typ", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MediaItemTypes)
            If Me._ItemType <> value OrElse Not Me._ItemType.Equals(value) Then
                Me._ItemType = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_ItemType)
            End If
        End Set
    End Property
    Private _ItemType As MediaItemTypes

    Private Const prp_ContentType As String = "ContentType"
    <JsonProperty(PropertyName:="conttyp", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ContentType As MediaContentTypesEnum
        Get
            Return _ContentType
        End Get
        Set(value As MediaContentTypesEnum)
            If Me._ContentType <> value OrElse Not Me._ContentType.Equals(value) Then
                Me._ContentType = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_ContentType)
            End If
        End Set
    End Property
    Private _ContentType As MediaContentTypesEnum

    Private Const prp_PlayedLocationId As String = "PlayedLocationId"
    <JsonProperty(PropertyName:="plocid", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayedLocationId As Integer
        Get
            Return _PlayedLocationId
        End Get
        Set(value As Integer)
            If Not Me._PlayedLocationId.Equals(value) Then
                Me._PlayedLocationId = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PlayedLocationId)
            End If
        End Set
    End Property
    Private _PlayedLocationId As Integer

    Private Const prp_MyriadLoginName As String = "MyriadLoginName"
    <JsonProperty(PropertyName:="lgn", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property MyriadLoginName As String
        Get
            Return _MyriadLoginName
        End Get
        Set(value As String)
            If Me._MyriadLoginName Is Nothing OrElse Not Me._MyriadLoginName.Equals(value) Then
                Me._MyriadLoginName = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_MyriadLoginName)
            End If
        End Set
    End Property
    Private _MyriadLoginName As String

    <Flags>
    Public Enum OnAirModeFlags
        None = 0
        OnAir = 1
        AdvancedOnAir = 1 + 8
        AdvancedOnAirSplit = 1 + 8 + 16 'includes both advanced OBS and split indicator. Assume manual upload if zero.
    End Enum

    Private Const prp_OnAirMode As String = "OnAirMode"
    <JsonProperty(PropertyName:="oam", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property OnAirMode As OnAirModeFlags
        Get
            Return _OnAirMode
        End Get
        Set(value As OnAirModeFlags)
            If Not Me._OnAirMode.Equals(value) Then
                Me._OnAirMode = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_OnAirMode)
            End If
        End Set
    End Property
    Private _OnAirMode As OnAirModeFlags

    Private Const prp_ListMode As String = "ListMode"
    <JsonProperty(PropertyName:="lm", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ListMode As Boolean
        Get
            Return _ListMode
        End Get
        Set(value As Boolean)
            If Not Me._ListMode.Equals(value) Then
                Me._ListMode = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_ListMode)
            End If
        End Set
    End Property
    Private _ListMode As Boolean

    Private Const prp_PlayMode As String = "PlayMode"
    <JsonProperty(PropertyName:="plm", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayMode As MediaPlayerState.PlayModeEnum
        Get
            Return _PlayMode
        End Get
        Set(value As MediaPlayerState.PlayModeEnum)
            If Not Me._PlayMode.Equals(value) Then
                Me._PlayMode = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PlayMode)
            End If
        End Set
    End Property
    Private _PlayMode As MediaPlayerState.PlayModeEnum

    Private Const prp_SegmentType As String = "SegmentType"
    <JsonProperty(PropertyName:="st", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property SegmentType As MediaPlayerState.SegmentTypeEnum
        Get
            Return _SegmentType
        End Get
        Set(value As MediaPlayerState.SegmentTypeEnum)
            If Not Me._SegmentType.Equals(value) Then
                Me._SegmentType = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_SegmentType)
            End If
        End Set
    End Property
    Private _SegmentType As MediaPlayerState.SegmentTypeEnum

    Private Const prp_PreviewMode As String = "PreviewMode"
    <JsonProperty(PropertyName:="prm", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PreviewMode As Boolean
        Get
            Return _PreviewMode
        End Get
        Set(value As Boolean)
            If Not Me._PreviewMode.Equals(value) Then
                Me._PreviewMode = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PreviewMode)
            End If
        End Set
    End Property
    Private _PreviewMode As Boolean

    Private Const prp_PlayerNumber As String = "PlayerNumber"
    <JsonProperty(PropertyName:="pnum", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PlayerNumber As Integer
        Get
            Return _PlayerNumber
        End Get
        Set(value As Integer)
            If Not Me._PlayerNumber.Equals(value) Then
                Me._PlayerNumber = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PlayerNumber)
            End If
        End Set
    End Property
    Private _PlayerNumber As Integer

    Private Const prp_PositionIndex As String = "PositionIndex"
    <JsonProperty(PropertyName:="pidx", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property PositionIndex As Integer
        Get
            Return _PositionIndex
        End Get
        Set(value As Integer)
            If Not Me._PositionIndex.Equals(value) Then
                Me._PositionIndex = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_PositionIndex)
            End If
        End Set
    End Property
    Private _PositionIndex As Integer

#Region "Network Expansion - 2019"
    Private Const prp_LogReference As String = "LogReference"
    <JsonProperty(PropertyName:="lr", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property LogReference As Integer
        Get
            Return _LogReference
        End Get
        Set(value As Integer)
            If Not Me._LogReference.Equals(value) Then
                Me._LogReference = value
                Me.NotifyPropertyChanged(PlayLogItem.prp_LogReference)
            End If
        End Set
    End Property
    Private _LogReference As Integer

    Private Const prp_ExtSchedulerReference As String = "ExtSchedulerReference"
    <JsonProperty(PropertyName:="esr", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property ExtSchedulerReference As String
        Get
            Return _ExtSchedulerReference
        End Get
        Set(value As String)
            ' This setter and HardwareState's store the value with no change check and no
            ' PropertyChanged event, so bound views are not told when either one changes.
            Me._ExtSchedulerReference = value
        End Set
    End Property
    Private _ExtSchedulerReference As String

    Private Const prp_HardwareState As String = "HardwareState"
    <JsonProperty(PropertyName:="hws", DefaultValueHandling:=DefaultValueHandling.Ignore)>
    Public Property HardwareState As String
        Get
            Return _HardwareState
        End Get
        Set(value As String)
            Me._HardwareState = value
        End Set
    End Property
    Private _HardwareState As String

#End Region

    Public Overrides Function ToString() As String
        ' Formats the resource string with the item's title and the start time converted to local
        ' time. Without an attached media item it falls back to Object.ToString, which gives the
        ' type name.
        If Me._MediaItem IsNot Nothing Then
            Return String.Format(My.Resources.MediaResources.PlayLogItemStartedAtTimeText, Me._MediaItem.ItemTitle, Me._StartDateTimeUtc.ToLocalTime.ToString)
        Else
            Return MyBase.ToString
        End If
    End Function

#Region "Metrics"
    Public Function GetMetricProps() As IDictionary(Of String, String)
        ' The dictionary holds strings, so numeric, Boolean and enum values are converted to
        ' strings implicitly on Add. Add throws on a duplicate key, and each key below is added at
        ' most once.
        Dim mp As New Dictionary(Of String, String)
        ' Whole milliseconds as text; for example, 95 seconds played gives "95000".
        mp.Add("playedDuration", Me._PlayedDuration.TotalMilliseconds)
        mp.Add("PlayRate", Me.PlayRate)
        ' The ratio is added only when IsTimeNear returns False for these two spans with 0.1. It
        ' is a fraction, not a percentage: 90 s played of a 180 s item gives 0.5.
        If IsTimeNear(Me._PlayedDuration, Me._MediaLength, 0.1) = False Then
            mp.Add("playedPercent", Me._PlayedDuration.TotalSeconds / Me._MediaLength.TotalSeconds)
        End If
        ' Music content and AudioFile items are not written; any other value is added as its
        ' numeric code through CInt.
        If Me._ContentType <> MediaContentTypesEnum.Music Then
            mp.Add("contentType", CInt(Me._ContentType))
        End If
        If Me._ItemType <> MediaItemTypes.AudioFile Then
            mp.Add("itemType", CInt(Me._ItemType))
        End If
        ' The null-conditional guards against a missing item. Count used in an If is True for any
        ' non-zero count, so the flag is written only when the list has entries, and the indexer
        ' assignment cannot fail on an existing key.
        If Me._MediaItem?.NowPlayingItems IsNot Nothing Then
            If Me._MediaItem?.NowPlayingItems.Count Then
                mp.Item("hasNowPlayingItems") = True.ToString
            End If
        End If
        ' Each value is added only when it is non-zero or True, since If treats a non-zero value
        ' as True. fromLog records only that a log reference exists, not the reference itself.
        If Me._OnAirMode Then mp.Add("onAirMode", Me._OnAirMode)
        If Me._PreviewMode Then mp.Add("previewMode", Me._PreviewMode)
        If Me._ListMode Then mp.Add("listMode", Me._ListMode)
        If Me._PlayMode Then mp.Add("playMode", Me._PlayMode)
        If Me._SegmentType Then mp.Add("segmentType", Me._SegmentType)
        If Me._LogReference Then mp.Add("fromLog", True)
        Return mp
    End Function

    Public Function GetMetricMetrics() As IDictionary(Of String, Double)
        ' Holds numeric measures to accompany GetMetricProps. The count is added only for a
        ' non-empty list, so an item without now-playing entries yields an empty dictionary.
        Dim mm As New Dictionary(Of String, Double)
        If Me._MediaItem?.NowPlayingItems IsNot Nothing Then
            If Me._MediaItem?.NowPlayingItems.Count Then
                mm.Item("nowPlayingItemsCount") = Me._MediaItem?.NowPlayingItems.Count
            End If
        End If
        Return mm
    End Function
#End Region

End Class
End Namespace

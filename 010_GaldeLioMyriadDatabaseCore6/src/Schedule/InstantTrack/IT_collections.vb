' Keeps the settings for generating an Instant Track schedule and the per-station hour assignments
' as bindable objects. ItPresetSettings is serialised with Json.NET through its
' JsonProperty-marked members. It exposes its category weightings both whole and as song and link
' views, filtered by item type and ordered by category. Explicit setters raise PropertyChanged on
' a change or whenever the current object is Nothing, while the plain auto-properties raise
' nothing. ItScheduleAssignment pairs a station and an hour with an ItAssignmentItem, and a small
' extension turns any sequence into the ObservableCollection the weighting views return.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GaldeLio.MyriadCore6

Namespace Schedule.InstantTrack
''' <summary>
''' Settings used for generating an Instant Track schedule
''' </summary>
Friend Class ItPresetSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The members carry explicit values 1 and 3, so a stored or serialised mode is one of these
    ''' numbers.
    ''' </summary>
    Public Enum AvailableHourModes As Integer
        LiveAssist = 1
        AutoFade = 3
    End Enum

#Region "INotifyPropertyChanged implementation"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Starts as an empty collection so the filtering members have something to query before any
    ''' settings are loaded.
    ''' </summary>
    Private _CategoryWeightings As New ObservableCollection(Of AttributeWeighting)
    <Newtonsoft.Json.JsonProperty>
    Public Property CategoryWeightings As ObservableCollection(Of AttributeWeighting)
        Get
            Return _CategoryWeightings
        End Get
        Set(value As ObservableCollection(Of AttributeWeighting))
            ' Replacing the whole collection also notifies the two filtered views, since they are
            ' rebuilt from it on each read; adding to or removing from the collection itself
            ' raises none of these notifications from this class.
            If _CategoryWeightings Is Nothing OrElse Not _CategoryWeightings.Equals(value) Then
                _CategoryWeightings = value
                NotifyPropertyChanged("CategoryWeightings")
                NotifyPropertyChanged("SongCategoryWeightings")
                NotifyPropertyChanged("LinkCategoryWeightings")
            End If
        End Set
    End Property

    Public Function GetCategoryWeightingsForItemType(itemType As MediaItemTypes) As List(Of AttributeWeighting)
        ' Returns Nothing rather than an empty list when the collection is Nothing, because the
        ' null-conditional stops the whole chain.
        Return _CategoryWeightings?.Where(Function(c) c.ItemType = itemType).OrderBy(Function(c) c.ItemCategory).ToList
    End Function

    Public ReadOnly Property SongCategoryWeightings As ObservableCollection(Of AttributeWeighting)
        Get
            ' Each read builds a new collection from the current weightings, so edits made to the
            ' returned collection do not reach CategoryWeightings; Nothing is returned when the
            ' source is Nothing.
            Return _CategoryWeightings?.Where(Function(c) c.ItemType = MediaItemTypes.SongItem).OrderBy(Function(c) c.ItemCategory).ToObservableCollection
        End Get
    End Property

    Public ReadOnly Property LinkCategoryWeightings As ObservableCollection(Of AttributeWeighting)
        Get
            Return _CategoryWeightings?.Where(Function(c) c.ItemType = MediaItemTypes.LinkItem).OrderBy(Function(c) c.ItemCategory).ToObservableCollection
        End Get
    End Property

    Friend Function GetCategoryWeighting(itemType As MediaItemTypes, itemCategory As Integer) As AttributeWeighting
        ' Returns the first weighting matching both type and category, or Nothing when none
        ' matches; any later duplicates are ignored.
        Return CategoryWeightings.FirstOrDefault(Function(c) c.ItemType = itemType And c.ItemCategory = itemCategory)

    End Function

    ''' <summary>
    ''' Auto-property with a default of 2; changing it raises no PropertyChanged.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property AutoAddLinkInterval As Integer = 2

    Private _UseAutoAddLinkInterval As Boolean = True
    <Newtonsoft.Json.JsonProperty>
    Public Property UseAutoAddLinkInterval As Boolean
        Get
            Return _UseAutoAddLinkInterval
        End Get
        Set(value As Boolean)
            If Not _UseAutoAddLinkInterval.Equals(value) Then
                _UseAutoAddLinkInterval = value
                NotifyPropertyChanged("UseAutoAddLinkInterval")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The JsonProperty attribute is on the backing field, so Json.NET writes the field directly
    ''' and a loaded value raises no MinimumDuration notification; the default is 60 minutes.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Private _MinimumDuration As TimeSpan = TimeSpan.FromMinutes(60)
    Public Property MinimumDuration As TimeSpan
        Get
            Return _MinimumDuration
        End Get
        Set(value As TimeSpan)
            If Not _MinimumDuration.Equals(value) Then
                _MinimumDuration = value
                NotifyPropertyChanged("MinimumDuration")
            End If
        End Set
    End Property

    Private _UseMinArtistSeparation As Boolean = True
    <Newtonsoft.Json.JsonProperty>
    Public Property UseMinArtistSeparation As Boolean
        Get
            Return _UseMinArtistSeparation
        End Get
        Set(value As Boolean)
            If Not _UseMinArtistSeparation.Equals(value) Then
                _UseMinArtistSeparation = value
                NotifyPropertyChanged("UseMinArtistSeparation")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Defaults to one hour and, as an auto-property, raises no notification when changed.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property MinArtistSeparation As TimeSpan = TimeSpan.FromHours(1)

    Private _UseStartWithMediaId As Boolean = False
    <Newtonsoft.Json.JsonProperty>
    Public Property UseStartWithMediaId As Boolean
        Get
            Return _UseStartWithMediaId
        End Get
        Set(value As Boolean)
            If Not _UseStartWithMediaId.Equals(value) Then
                _UseStartWithMediaId = value
                NotifyPropertyChanged("UseStartWithMediaId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain auto-property defaulting to 1, with no change notification, unlike its Use flag.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property StartWithMediaId As Integer = 1


    Private _UseFinishWithMediaId As Boolean = False
    <Newtonsoft.Json.JsonProperty>
    Public Property UseFinishWithMediaId As Boolean
        Get
            Return _UseFinishWithMediaId
        End Get
        Set(value As Boolean)
            If Not _UseFinishWithMediaId.Equals(value) Then
                _UseFinishWithMediaId = value
                NotifyPropertyChanged("UseFinishWithMediaId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain auto-property defaulting to 2, with no change notification, unlike its Use flag.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property FinishWithMediaId As Integer = 2


    Private _UseStartAutoHook As Boolean = False
    <Newtonsoft.Json.JsonProperty>
    Public Property UseStartAutoHook As Boolean
        Get
            Return _UseStartAutoHook
        End Get
        Set(value As Boolean)
            If Not _UseStartAutoHook.Equals(value) Then
                _UseStartAutoHook = value
                NotifyPropertyChanged("UseStartAutoHook")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts with a new AutoHookParams instance so StartAutoHook is not Nothing until something
    ''' assigns Nothing to it.
    ''' </summary>
    Private _StartAutoHook As New AutoHookParams
    <Newtonsoft.Json.JsonProperty>
    Public Property StartAutoHook As AutoHookParams
        Get
            Return _StartAutoHook
        End Get
        Set(value As AutoHookParams)
            ' With no current instance, any assignment, even Nothing, raises the notification.
            If _StartAutoHook Is Nothing OrElse Not _StartAutoHook.Equals(value) Then
                _StartAutoHook = value
                NotifyPropertyChanged("StartAutoHook")
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonProperty>
    Public Property HourMode As AvailableHourModes = AvailableHourModes.AutoFade

End Class

''' <summary>
''' Holds the hour assignment for a specific date and station.
''' </summary>
Friend Class ItScheduleAssignment
    Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Public Property HourDateTimeUtc As Date
        Get
            Return _HourDateTimeUtc
        End Get
        Set(value As Date)
            If Not _HourDateTimeUtc.Equals(value) Then
                _HourDateTimeUtc = value
                NotifyPropertyChanged("HourDateTimeUtc")
            End If

        End Set
    End Property

    Public Property Assignment As ItAssignmentItem
        Get
            Return _Assignment
        End Get
        Set(value As ItAssignmentItem)
            ' With no current assignment, setting Nothing still raises Assignment.
            If _Assignment Is Nothing OrElse Not _Assignment.Equals(value) Then
                _Assignment = value
                NotifyPropertyChanged("Assignment")
            End If
        End Set
    End Property

    Public Sub New()
        'Empty for de-serialisation
    End Sub

    Public Sub New(stationId As Integer, hourDateTime As Date, assignment As ItAssignmentItem)
        Me.StationId = stationId
        ' The date is stored as given; nothing here converts it to UTC.
        Me.HourDateTimeUtc = hourDateTime
        Me.Assignment = assignment
    End Sub

    Public Overrides Function ToString() As String
        If Me.Assignment Is Nothing Then
            ' With no assignment only the hour is formatted, through the localised resource
            ' string.
            Return String.Format(My.Resources.DatabaseResources.ValueNoAssignmentText, Me.HourDateTimeUtc.ToString)
        Else
            Return String.Format("{0} {1}", Me.HourDateTimeUtc.ToString, Me.Assignment.ToString)
        End If
    End Function

    Private _StationId As Integer
    Private _HourDateTimeUtc As Date
    Private _Assignment As ItAssignmentItem
End Class

''' <summary>
''' The weightings' filtered and sorted views as the collections the settings expose.
''' </summary>
Friend Module ObservableCollectionExtensions
    ''' <summary>
    ''' Copies the sequence into a new ObservableCollection, which is how the song and link views
    ''' obtain a bindable collection.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function ToObservableCollection(Of T)(items As IEnumerable(Of T)) As ObservableCollection(Of T)
        Return New ObservableCollection(Of T)(items)
    End Function
End Module
End Namespace

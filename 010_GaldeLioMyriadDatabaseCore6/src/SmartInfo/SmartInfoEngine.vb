' Holds the state of a SmartInfo engine: the database it reads from, the selected station, the
' item on display, and the weather, traffic and custom-tab reports. Nearly every setter compares
' the new value with the stored one first. Only on a change does it store the value, raise
' PropertyChanged and, where one exists, a matching event. Setting MyriadDatabaseBasic re-binds
' the media events and refreshes the live read scripts. Setting StationId reloads station
' settings, the attributes id and station info, then raises StationChanged. Media action events
' evict items from a MemoryCache that is shared across the whole process.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Threading
Imports System.Media
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Timers
Imports System.Runtime.Caching
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.IO
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Traffic
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.Custom
Imports GaldeLio.Licensing6
Imports System.Security.Cryptography
Imports Prism.Commands
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web

Namespace SmartInfo
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public Class SmartInfoEngine
    Implements INotifyPropertyChanged, IDisposable
    ''' <summary>
    ''' Raised by NotifyPropertyChanged with the literal property name each setter passes, so
    ''' renaming a property also means updating its string.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler _
      Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Only assigned when the engine is built with isSharedInstance True; on other instances it
    ''' stays Nothing.
    ''' </summary>
    Friend SharedMetrics As ObjectWatcher
    Protected Friend _
      Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Built with True, so this instance alone gets an ObjectWatcher; as a Shared ReadOnly field it
    ''' is created once for the type.
    ''' </summary>
    Private Shared ReadOnly SharedInstance As New SmartInfoEngine(True)
#Region "Accessible Properties"
    Private _ConvertToPlainText As Boolean
    ''' <summary>
    ''' Convert the returned songfacts to plain text
    ''' </summary>
    Public Property ConvertToPlainText As Boolean
        Get
            Return _ConvertToPlainText
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other setters, this one neither checks for a change nor raises
            ' PropertyChanged, so bound views are not told of the new value.
            _ConvertToPlainText = value
        End Set
    End Property
#End Region
#Region "Accessible Properties"
    Private ReadOnly _EngineId As Integer

    Private _MyriadDatabaseBasic As MyriadDatabaseBase
    Private _MyriadDatabaseFull As MyriadDatabase = Nothing
    ''' <summary>
    ''' Declared WithEvents, so setting it to Nothing detaches _Media_ActionEvent from the old
    ''' media, and assigning a new MyriadMedia attaches it.
    ''' </summary>
    Private WithEvents _Media As MyriadMedia
    Private _StationId As Integer
    ''' <summary>
    ''' Holds the attributes id for the current station; the StationId setter sets it from the
    ''' database, or copies the station id when there is no database.
    ''' </summary>
    Private _AttributesStationId As Integer = 0
    Public Property MyriadDatabaseBasic() As MyriadDatabaseBase
        Get
            Return _MyriadDatabaseBasic
        End Get
        Set(ByVal value As MyriadDatabaseBase)
            ' On the first assignment the stored field is Nothing, so the block runs even when
            ' value is also Nothing; after that, Equals on the old object decides.
            If _MyriadDatabaseBasic Is Nothing OrElse Not _MyriadDatabaseBasic.Equals(value) Then
                ' Cleared before the cast so that a database of only the base type leaves no stale
                ' media handler attached.
                _Media = Nothing
                _MyriadDatabaseBasic = value
                ' TryCast yields Nothing when value is only a MyriadDatabaseBase, which also
                ' leaves StationInfo empty on the next station change.
                _MyriadDatabaseFull = TryCast(value, MyriadDatabase)
                If _MyriadDatabaseFull IsNot Nothing Then _Media = _MyriadDatabaseFull.Media
                RefreshLiveReadScripts()
                ' Raised after the refresh so that UI bound to the command re-queries CanExecute
                ' against the new database.
                RefreshLiveReadScriptsCommand.RaiseCanExecuteChanged()
                NotifyPropertyChanged("MyriadDatabaseBasic")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A nonzero MediaId takes precedence over MediaItem when building the cache key; when MediaId
    ''' is 0 and MediaItem is Nothing, nothing is evicted.
    ''' </summary>
    Private Sub _Media_ActionEvent(sender As MyriadMedia, e As MyriadMedia.MyriadMediaActionEventArgs) Handles _Media.ActionEvent
        If e.MediaId <> 0 Then
            RemoveSmartInfoItemFromMemoryCache(GetMediaItemInfoReference(CInt(e.MediaId)))
        ElseIf e.MediaItem IsNot Nothing Then
            RemoveSmartInfoItemFromMemoryCache(GetMediaItemInfoReference(e.MediaItem))
        End If
    End Sub

    Public Event StationChanged As StationChangedEventHandler

    Public Property StationId() As Integer
        Get
            Return _StationId
        End Get
        Set(Value As Integer)
            ' Assigning the same id does no work, so settings and info are not reloaded.
            If Not _StationId.Equals(Value) Then
                _StationId = Value
                ' PropertyChanged fires before settings, attributes id and info are reloaded, so
                ' its handlers still see the previous station's data; StationChanged below fires
                ' after.
                NotifyPropertyChanged("StationId")
                If _MyriadDatabaseBasic IsNot Nothing Then
                    ' Max(StationId, 0) keeps a negative id from reaching GetStationSettings: for
                    ' -1 it passes 0, while GetStationAttributesId receives the raw -1. Assigning
                    ' through the property can also rerun internet services setup.
                    StationSettings = _MyriadDatabaseBasic.GetStationSettings(Max(StationId, 0), True)
                    _AttributesStationId = _MyriadDatabaseBasic.GetStationAttributesId(_StationId)
                Else
                    StationSettings = Nothing
                    _AttributesStationId = StationId
                End If
                ' The null-conditional makes StationInfo Nothing whenever the database is not a
                ' full MyriadDatabase.
                StationInfo = _MyriadDatabaseFull?.GetStationInfo(_StationId)
                ' Raised last, so handlers see settings, attributes id and info for the new
                ' station all together.
                RaiseEvent StationChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Private _StationSettings As StationSettings
    Public Property StationSettings() As StationSettings
        Get
            Return _StationSettings
        End Get
        Set(value As StationSettings)
            ' As elsewhere, the first assignment always goes through, even with Nothing.
            If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(value) Then
                _StationSettings = value
                ' Once internet services have been set up, any settings change calls
                ' SetupInternetServices(True) again before notifying, so the services run on the
                ' new settings.
                If _IsInternetServicesSetup Then SetupInternetServices(True)
                NotifyPropertyChanged("StationSettings")
            End If
        End Set
    End Property
    Private _StationInfo As StationInfo

    Public Property StationInfo() As StationInfo
        Get
            Return _StationInfo
        End Get
        Set(value As StationInfo)
            If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
                _StationInfo = value
                NotifyPropertyChanged("StationInfo")
            End If
        End Set
    End Property

    Public Event SmartInfoChanged As SmartInfoChangedEventHandler

    Public Event SmartInfoUpdated As SmartInfoUpdatedEventHandler

    ''' <summary>
    ''' Does nothing while no item is shown; unlike SmartInfoChanged, it can be raised while the
    ''' item stays the same.
    ''' </summary>
    Public Sub TriggerSmartInfoUpdated()
        If _SmartInfo Is Nothing Then Return
        RaiseEvent SmartInfoUpdated(Me, New SmartInfoChangedEventArgs(_SmartInfo))
    End Sub

    Private _SmartInfo As SmartInfoItem

    ''' <summary>
    ''' The currently displayed Info
    ''' </summary>
    Public Property SmartInfo() As SmartInfoItem
        Get
            Return _SmartInfo
        End Get
        Protected Set(value As SmartInfoItem)
            If _SmartInfo Is Nothing OrElse Not _SmartInfo.Equals(value) Then
                Dim OldSmartInfo = _SmartInfo
                _SmartInfo = value
                NotifyPropertyChanged("SmartInfo")
                RaiseEvent SmartInfoChanged(Me, New SmartInfoChangedEventArgs(_SmartInfo))
                TriggerSmartInfoUpdated()
            End If
        End Set
    End Property

    Private _CurrentItemIsPinned As Boolean

    ''' <summary>
    ''' If true, the display will not change with different detections
    ''' </summary>
    Public Property CurrentItemIsPinned() As Boolean
        Get
            ' A stored flag only; this setter does not itself stop detections from changing
            ' SmartInfo.
            Return _CurrentItemIsPinned
        End Get
        Set(value As Boolean)
            If Not _CurrentItemIsPinned.Equals(value) Then
                _CurrentItemIsPinned = value
                NotifyPropertyChanged("CurrentItemIsPinned")
            End If
        End Set
    End Property

#End Region
#Region "Weather"
    Public Event SmartInfoWeatherChanged As SmartInfoWeatherChangedEventHandler

    Private _SmartInfoWeatherReport As Weather.WeatherReport
    Public Property SmartInfoWeatherReport() As Weather.WeatherReport
        Get
            Return _SmartInfoWeatherReport
        End Get
        Private Set(Value As Weather.WeatherReport)
            If _SmartInfoWeatherReport Is Nothing OrElse Not _SmartInfoWeatherReport.Equals(Value) Then
                _SmartInfoWeatherReport = Value
                NotifyPropertyChanged("SmartInfoWeatherReport")
                RaiseEvent SmartInfoWeatherChanged(Me, New SmartInfoWeatherChangedEventArgs(_SmartInfoWeatherReport))
            End If
        End Set
    End Property

#End Region

#Region "Traffic"
    ''' <summary>
    ''' Starts at Loading until a traffic read sets a level.
    ''' </summary>
    Private _TrafficInfoLevel As SmartInfoItem.InformationLevelEnum = SmartInfoItem.InformationLevelEnum.Loading
    Public Property TrafficInfoLevel() As SmartInfoItem.InformationLevelEnum
        Get
            Return _TrafficInfoLevel
        End Get
        Set(Value As SmartInfoItem.InformationLevelEnum)
            If Not _TrafficInfoLevel.Equals(Value) Then
                _TrafficInfoLevel = Value
                NotifyPropertyChanged("TrafficInfoLevel")
            End If
        End Set
    End Property

    Public Event SmartInfoTrafficChanged As SmartInfoTrafficChangedEventHandler

    Private _LatestTrafficReport As Traffic.TrafficReport
    Public Property LatestTrafficReport() As Traffic.TrafficReport
        Get
            Return _LatestTrafficReport
        End Get
        Set(ByVal value As Traffic.TrafficReport)
            If _LatestTrafficReport Is Nothing OrElse Not _LatestTrafficReport.Equals(value) Then
                _LatestTrafficReport = value
                NotifyPropertyChanged("LatestTrafficReport")
                ' The event carries the stored report, so handlers get the same object the
                ' property returns.
                RaiseEvent SmartInfoTrafficChanged(Me, New SmartInfoTrafficChangedEventArgs(_LatestTrafficReport))
            End If
        End Set
    End Property
    Private WithEvents _TrafficTimer As Timers.Timer
    ''' <summary>
    ''' Marks a traffic read as running, so a timer tick can tell one is already under way.
    ''' </summary>
    Private _ReadingTrafficInProgress As Boolean
    Private _TrafficProvider As ISmartInfoTrafficProvider
    Public Property TrafficProvider() As ISmartInfoTrafficProvider
        Get
            Return _TrafficProvider
        End Get
        Set(Value As ISmartInfoTrafficProvider)
            If _TrafficProvider Is Nothing OrElse Not _TrafficProvider.Equals(Value) Then
                _TrafficProvider = Value
                NotifyPropertyChanged("TrafficProvider")
            End If
        End Set
    End Property

#End Region
#Region "Custom Tab 1"
    ''' <summary>
    ''' Starts at Loading, like the traffic level, until the tab's provider reports.
    ''' </summary>
    Private _CustomTab1InfoLevel As SmartInfoItem.InformationLevelEnum = SmartInfoItem.InformationLevelEnum.Loading
    Public Property CustomTab1InfoLevel() As SmartInfoItem.InformationLevelEnum
        Get
            Return _CustomTab1InfoLevel
        End Get
        Set(Value As SmartInfoItem.InformationLevelEnum)
            If Not _CustomTab1InfoLevel.Equals(Value) Then
                _CustomTab1InfoLevel = Value
                NotifyPropertyChanged("CustomTab1InfoLevel")
            End If
        End Set
    End Property

    Public Event CustomTabReportUpdated As CustomTabReportUpdatedEventHandler

    Private _LatestCustomTab1Report As CustomTabReport
    Public Property LatestCustomTab1Report() As CustomTabReport
        Get
            Return _LatestCustomTab1Report
        End Get
        Set(ByVal value As CustomTabReport)
            If _LatestCustomTab1Report Is Nothing OrElse Not _LatestCustomTab1Report.Equals(value) Then
                _LatestCustomTab1Report = value
                NotifyPropertyChanged("LatestCustomTab1Report")
                ' Passes tab number 1 so that handlers of the shared CustomTabReportUpdated event
                ' can tell which tab changed.
                RaiseEvent CustomTabReportUpdated(Me, New CustomTabReportUpdatedEventArgs(1, _LatestCustomTab1Report))
            End If
        End Set
    End Property
    Private WithEvents _CustomTab1Timer As Timers.Timer
    Private _ReadingCustomTab1InProgress As Boolean
    Private _CustomTab1Provider As Custom.ISmartInfoCustomProvider
    Public Property CustomTab1Provider() As Custom.ISmartInfoCustomProvider
        Get
            Return _CustomTab1Provider
        End Get
        Set(Value As Custom.ISmartInfoCustomProvider)
            If _CustomTab1Provider Is Nothing OrElse Not _CustomTab1Provider.Equals(Value) Then
                _CustomTab1Provider = Value
                NotifyPropertyChanged("CustomTab1Provider")
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Starts as a new instance, so Settings is never Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private _Settings As New DatabaseSettings.SmartInfoSettings
    ''' <summary>
    ''' Gates the StationSettings setter; while False, settings changes do not touch internet
    ''' services.
    ''' </summary>
    Private _IsInternetServicesSetup As Boolean
    Public Property Settings() As DatabaseSettings.SmartInfoSettings
        Get
            Return _Settings
        End Get
        Set(ByVal Value As DatabaseSettings.SmartInfoSettings)
            If _Settings Is Nothing OrElse Not _Settings.Equals(Value) Then
                _Settings = Value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property
    ''' <summary>
    ''' MemoryCache.Default is process-wide, so every engine instance shares these entries and an
    ''' eviction from one affects all.
    ''' </summary>
    Private Shared ReadOnly _SharedMemoryCache As MemoryCache =
        MemoryCache.Default
    ''' <summary>
    ''' Defaults to True; the setter raises PropertyChanged only on a real change.
    ''' </summary>
    Private _DownloadItemInformation As Boolean = True
    Public Property DownloadItemInformation() As Boolean
        Get
            Return _DownloadItemInformation
        End Get
        Set(value As Boolean)
            If Not _DownloadItemInformation.Equals(value) Then
                _DownloadItemInformation = value
                NotifyPropertyChanged("DownloadItemInformation")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created at field initialization, so the command is bound to SelectArtistAsync before any
    ''' constructor body runs.
    ''' </summary>
    Private _SelectArtistCommand As New DelegateCommand(Of MyriadMediaEngineCore6.ArtistInfo)(AddressOf SelectArtistAsync)
    Public ReadOnly Property SelectArtistCommand() As DelegateCommand(Of MyriadMediaEngineCore6.ArtistInfo)
        Get
            Return _SelectArtistCommand
        End Get
    End Property
    ''' <summary>
    ''' Holds the running display update, paired with the cancellation source below so a newer
    ''' update can cancel an older one.
    ''' </summary>
    Private _UpdateDisplayTask As Task(Of SmartInfoItem)
    Private _DisplayCancellationSource As CancellationTokenSource
    ''' <summary>
    ''' Defaults to the Songfacts type of fact.
    ''' </summary>
    Private _SongfactsFactType As Songfacts.FactsTypeEnum = Songfacts.FactsTypeEnum.Songfacts
#Region "Periodic Weather Report"

    Private WithEvents _WeatherTimer As System.Timers.Timer
    Private _WeatherProviderHeading As String
    ''' <summary>
    ''' An initial count of 1 lets only one weather read hold the semaphore at a time.
    ''' </summary>
    Private ReadOnly _ReadingWeatherInProgressSemaphore As New SemaphoreSlim(1)
#End Region

#Region "Manage Live Read Scripts"
    Private _LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
    Private _SelectedLiveReadScript As MyriadDatabaseBase.LiveReadScriptInfo
    Private _SelectedLiveReadScriptText As String
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Set by Dispose so that repeated calls do no work twice.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls
#End Region
#Region "New Singleton Instance"
    ''' <summary>
    ''' Pass True only for an instance that should be watched by metrics; with False, SharedMetrics
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(isSharedInstance As Boolean)
        If isSharedInstance Then SharedMetrics = New ObjectWatcher(Me, True, True)
    End Sub
    ''' <summary>
    ''' Private, so outside code must choose isSharedInstance explicitly.
    ''' </summary>
    Private Sub New()
    End Sub
#End Region

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Namespace

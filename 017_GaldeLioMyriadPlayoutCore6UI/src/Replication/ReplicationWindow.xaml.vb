' Runs a dialog where the user chooses what to replicate with a remote playout database and then
' runs that replication. The choices are categories, direction, station, media id range and a
' scheduled-log hour range. Each choice is a bindable property that raises PropertyChanged only
' when its value changes. Some properties also raise notifications for the derived values
' SpecificStationIdIsEnabled, CanReplicateScheduledLog and ScheduledLogDateRangeSummary. The
' expected order is: the constructor; optionally SetReplicateMediaItems; LoadInformationAsync to
' supply the remote server details; then StartButton_Click. StartButton_Click connects to the
' remote either by profile or through a ResClient, turns the choices into ReplicationActionsFlags
' on a ReplicationClient, and runs it with a cancellable token. Client events go to a progress
' window and an AppLog. EditStationsButton_Click reuses the same two connection paths to read
' local and remote stations for a station-editing window.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Localisation
Imports System.Threading

Namespace Replication

    ''' <summary>
    ''' Interaction logic for ReplicationWindow.xaml
    ''' </summary>
    Partial Public Class ReplicationWindow

        Implements ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Bindings are matched on the string passed here, so renaming a property also means
        ''' changing every string that names it, or the UI stops refreshing for that property.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        ''' <summary>
        ''' Metrics watcher tied to this window. It is handed to both Prepare helpers and the
        ''' remote-profile helper, and it records the ReplicationResult event at the end of a run.
        ''' </summary>
        Private ReadOnly _WindowWatcher = New Common6.Metrics.WindowWatcher(Me)

        ''' <summary>
        ''' Chooses which media flag StartButton_Click adds. AllItems adds
        ''' ReplicateAllOrChangedMedia with an empty group name. ChangedMedia adds
        ''' ReplicateOnlyChangedMedia with a group name built from the remote connection.
        ''' </summary>
        Public Enum ReplicateMediaItemsModeEnum
            ''' <summary>
            ''' Replicates all items.
            ''' </summary>
            AllItems
            ''' <summary>
            ''' Replicates media that has changed since last upload to this database
            ''' </summary>
            ChangedMedia
        End Enum

        ''' <summary>
        ''' Generic title shown until RemotePlayoutServerDetails is assigned and replaces it with
        ''' one that names the remote description.
        ''' </summary>
        Private _WindowTitle As String = My.Resources.PlayoutStringResources.ReplicateInformationWithRemoteDatabaseText
        Public Property WindowTitle As String
            Get
                Return _WindowTitle
            End Get
            Set(value As String)
                ' Same pattern as the other reference-type setters: a null backing field always
                ' accepts the new value, and an equal value is ignored with no notification.
                If _WindowTitle Is Nothing OrElse Not _WindowTitle.Equals(value) Then
                    _WindowTitle = value
                    NotifyPropertyChanged("WindowTitle")
                End If
            End Set
        End Property

        Private _MyriadDatabase As MyriadDatabase
        Public Property MyriadDatabase As MyriadDatabase
            Get
                Return _MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                    _MyriadDatabase = value
                    ' Assigning a database also seeds the media range end with its MaxMediaId. It
                    ' resets the scheduled-log range to the next whole UTC hour; for example, at
                    ' 14:25 UTC the range becomes 15:00:00 to 15:59:59.
                    If _MyriadDatabase IsNot Nothing Then EndMediaId = _MyriadDatabase.DatabaseSettings.Media.MaxMediaId
                    ' At 23:xx UTC this adds 24 hours to midnight, so DateTime rolls the start
                    ' over to 00:00 of the next day.
                    _LogStartDateUtc = DateTime.UtcNow.Date.AddHours(CInt(DateTime.UtcNow.Hour) + 1)
                    _LogEndDateUtc = _LogStartDateUtc.AddHours(1).AddSeconds(-1)
                    ' The two log fields are written directly rather than through a property, so
                    ' the summary's notification has to be raised by hand here.
                    NotifyPropertyChanged("ScheduledLogDateRangeSummary")
                    NotifyPropertyChanged("MyriadDatabase")
                End If
            End Set
        End Property

        Private _DirectoryDatabase As DirectoryDatabase
        Public Property DirectoryDatabase As DirectoryDatabase
            Get
                Return _DirectoryDatabase
            End Get
            Set(value As DirectoryDatabase)
                If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                    _DirectoryDatabase = value
                    NotifyPropertyChanged("DirectoryDatabase")
                End If
            End Set
        End Property

        Private _CurrentUser As MyriadUser
        Public Property CurrentUser As MyriadUser
            Get
                Return _CurrentUser
            End Get
            Set(value As MyriadUser)
                If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                    _CurrentUser = value
                    NotifyPropertyChanged("CurrentUser")
                    ' CanReplicateScheduledLog reads the user's log permissions, so a user change
                    ' must refresh it as well.
                    NotifyPropertyChanged("CanReplicateScheduledLog")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty settings object so that ConnectByProfile and the address can be read
        ''' without null checks before LoadInformationAsync supplies the real details.
        ''' </summary>
        Private _RemotePlayoutServerDetails As RemoteDatabaseSettings = New RemoteDatabaseSettings

        Public Property RemotePlayoutServerDetails As RemoteDatabaseSettings
            Get
                Return _RemotePlayoutServerDetails
            End Get
            Set(value As RemoteDatabaseSettings)
                If _RemotePlayoutServerDetails Is Nothing OrElse Not _RemotePlayoutServerDetails.Equals(value) Then
                    _RemotePlayoutServerDetails = value
                    ' The window title follows the remote server; a missing description is
                    ' formatted as an empty string.
                    Me.WindowTitle = String.Format(My.Resources.PlayoutStringResources.ReplicateInformationWithRemoteDatabase0Text, If(_RemotePlayoutServerDetails?.Description, ""))
                    NotifyPropertyChanged("RemotePlayoutServerDetails")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set by LoadInformationAsync when at least one local playout station has the Replication
        ''' feature enabled.
        ''' </summary>
        Private _ShowSchedulePlusFeatures As Boolean
        Public Property ShowSchedulePlusFeatures As Boolean
            Get
                Return _ShowSchedulePlusFeatures
            End Get
            Set(value As Boolean)
                If Not _ShowSchedulePlusFeatures.Equals(value) Then
                    _ShowSchedulePlusFeatures = value
                    NotifyPropertyChanged("ShowSchedulePlusFeatures")
                End If
            End Set
        End Property
        ''' <summary>
        ''' InitializeComponent must run first so the XAML elements exist before the bound
        ''' properties raise notifications. database must not be null, because its Stations
        ''' collection is read directly below.
        ''' </summary>
        Public Sub New(database As MyriadDatabase, directory As DirectoryDatabase, currentUser As MyriadUser, stationId As Integer)

            ' This call is required by the designer.
            InitializeComponent()

            Me.MyriadDatabase = database
            Me.DirectoryDatabase = directory
            Me.CurrentUser = currentUser

            'Using Linq get enabled stations and add a generic "All Stations" item first.
            Dim stationInfos = Aggregate si In database.Stations.Values Where si.IsEnabled Into ToList()
            ' StationId -1 matches the meaning of SpecificStationId = -1: StartButton_Click
            ' applies a station only when the id is 0 or more, so picking this entry leaves the
            ' run unrestricted by station.
            Dim siall As New MyriadDatabaseCore6.StationInfo With {.StationId = -1, .IsEnabled = True, .StationName = "<" & DatabaseResources.AllStationsText & ">"}
            stationInfos.Insert(0, siall)
            Me.AllStationInfos = stationInfos

            ' Set after AllStationInfos so the bound selector already holds the list when the
            ' initial id arrives; pass -1 to select the synthetic entry.
            Me.SpecificStationId = stationId

        End Sub

        Protected Overrides Sub OnSourceInitialized(e As EventArgs)
            ' The background hook is applied only while the dark theme is active.
            If (TelerikMethods.Current.IsDarkTheme) Then
                BackgroundColourManager.HookWindowForBackground(Me)
            End If
        End Sub

        Private Sub ReplicationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' Applies the application culture to this window's elements once they are loaded.
            HelperWpf.SetFrameworkElementCulture(Me)
        End Sub

        ''' <summary>
        ''' Presets the form for a media replication: it ticks media items, forces AllItems mode,
        ''' and changes the direction only when one is supplied. StartButton_Click applies the given
        ''' ids only when UseMediaRange is True, and this method leaves UseMediaRange unchanged.
        ''' </summary>
        Public Sub SetReplicateMediaItems(startMediaId As Integer, endMediaId As Integer, direction As ReplicationDirectionEnum?)
            Me.ReplicateMediaItems = True
            Me.StartMediaId = startMediaId
            Me.EndMediaId = endMediaId
            Me.ReplicateMediaItemsMode = ReplicateMediaItemsModeEnum.AllItems
            If direction.HasValue Then
                Me.ReplicationDirection = direction.Value
            End If
        End Sub

        ''' <summary>
        ''' Cleared at the start of each run and set afterwards to the AppLog file name, which the
        ''' hyperlink opens.
        ''' </summary>
        Private _LastLogFileName As String
        Public Property LastLogFileName As String
            Get
                Return _LastLogFileName
            End Get
            Set(value As String)
                If _LastLogFileName Is Nothing OrElse Not _LastLogFileName.Equals(value) Then
                    _LastLogFileName = value
                    NotifyPropertyChanged("LastLogFileName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' WithEvents ties the Handles clause below to whichever client is currently assigned, so
        ''' setting the field to Nothing also stops LogEvent from firing into this window.
        ''' </summary>
        Private WithEvents _ReplicationClient As ReplicationClient
        ''' <summary>
        ''' Progress window of the current replication run; LogEvent appends to its event log and
        ''' the Finally block of StartButton_Click closes it.
        ''' </summary>
        Private _ProgressBarWindow As ProgressBarWindow

        ''' <summary>
        ''' Failed and Warning events show a modal message box and get a three-character prefix ("!!
        ''' " or "!  ") so log lines stay aligned. Success adds no prefix and no box. Every event,
        ''' empty text included, goes to the AppLog with the level name.
        ''' </summary>
        Private Sub _ReplicationClient_LogEvent(eventText As String, level As ReplicationClient.LogEventLevelEnum) Handles _ReplicationClient.LogEvent
            Dim logPrefix = String.Empty
            Select Case level
                Case ReplicationClient.LogEventLevelEnum.Failed
                    logPrefix = "!! "
                    MessageBox.Show(String.Format(My.Resources.GeneralResources.FailedValueText, eventText), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Case ReplicationClient.LogEventLevelEnum.Warning
                    logPrefix = "!  "
                    MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.WarningValueText, eventText), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Case ReplicationClient.LogEventLevelEnum.Success
            End Select
            ' In VB string comparison a Nothing string compares as empty, so only non-empty text
            ' reaches the progress log. The null-conditional covers events raised when no progress
            ' window exists.
            If eventText > "" Then Me._ProgressBarWindow?.AddToEventLog(logPrefix & eventText)
            Me._AppLog?.Add(AppLogItemStruct.SourceTypeEnum.Multimedia, level.EnumName, eventText)
        End Sub

        ''' <summary>
        ''' Bound progress object for the current run; it carries the run's CancellationTokenSource
        ''' and is set back to Nothing when the run ends.
        ''' </summary>
        Private _Progress As ProgressClass
        Public Property Progress As ProgressClass
            Get
                Return _Progress
            End Get
            Set(value As ProgressClass)
                If _Progress Is Nothing OrElse Not _Progress.Equals(value) Then
                    _Progress = value
                    NotifyPropertyChanged("Progress")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With DownloadOnly, each settings category takes its FromRemoteServer flag; any other
        ''' direction takes the ToRemoteServer flag. DownloadOnly and UploadOnly also add a one-way
        ''' restriction flag.
        ''' </summary>
        Private _ReplicationDirection As ReplicationDirectionEnum
        Public Property ReplicationDirection As ReplicationDirectionEnum
            Get
                Return _ReplicationDirection
            End Get
            Set(value As ReplicationDirectionEnum)
                If Not _ReplicationDirection.Equals(value) Then
                    _ReplicationDirection = value
                    NotifyPropertyChanged("ReplicationDirection")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps to ReplicateConfigurationFromRemoteServer with DownloadOnly and to
        ''' ReplicateConfigurationToRemoteServer otherwise. BothDirections is refused at start.
        ''' </summary>
        Private _ReplicateDirectorySettings As Boolean
        Public Property ReplicateDirectorySettings As Boolean
            Get
                Return _ReplicateDirectorySettings
            End Get
            Set(value As Boolean)
                If Not _ReplicateDirectorySettings.Equals(value) Then
                    _ReplicateDirectorySettings = value
                    NotifyPropertyChanged("ReplicateDirectorySettings")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Needs the directory setting StoreReplicationInformation; StartButton_Click offers to
        ''' switch that setting on, and the run is abandoned if the user declines.
        ''' </summary>
        Private _ReplicateDirectoryItems As Boolean
        Public Property ReplicateDirectoryItems As Boolean
            Get
                Return _ReplicateDirectoryItems
            End Get
            Set(value As Boolean)
                If Not _ReplicateDirectoryItems.Equals(value) Then
                    _ReplicateDirectoryItems = value
                    NotifyPropertyChanged("ReplicateDirectoryItems")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps to ReplicateDatabaseSettingsFromRemoteServer with DownloadOnly, otherwise to the
        ''' ToRemoteServer variant. Like the other settings categories, it cannot run with
        ''' BothDirections.
        ''' </summary>
        Private _ReplicateDatabaseSettings As Boolean
        Public Property ReplicateDatabaseSettings As Boolean
            Get
                Return _ReplicateDatabaseSettings
            End Get
            Set(value As Boolean)
                If Not _ReplicateDatabaseSettings.Equals(value) Then
                    _ReplicateDatabaseSettings = value
                    NotifyPropertyChanged("ReplicateDatabaseSettings")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Adds ReplicateArtistGroups whatever direction is chosen.
        ''' </summary>
        Private _ReplicateArtistGroups As Boolean
        Public Property ReplicateArtistGroups As Boolean
            Get
                Return _ReplicateArtistGroups
            End Get
            Set(value As Boolean)
                If Not _ReplicateArtistGroups.Equals(value) Then
                    _ReplicateArtistGroups = value
                    NotifyPropertyChanged("ReplicateArtistGroups")
                End If
            End Set
        End Property

        Private _ReplicateStationSettings As Boolean
        Public Property ReplicateStationSettings As Boolean
            Get
                Return _ReplicateStationSettings
            End Get
            Set(value As Boolean)
                If Not _ReplicateStationSettings.Equals(value) Then
                    _ReplicateStationSettings = value
                    NotifyPropertyChanged("ReplicateStationSettings")
                    ' The station selector is enabled by station, scheduling or scheduled-log
                    ' replication, so this setter must refresh SpecificStationIdIsEnabled as well.
                    NotifyPropertyChanged("SpecificStationIdIsEnabled")
                End If
            End Set
        End Property


        Private _ReplicateScheduling As Boolean
        Public Property ReplicateScheduling As Boolean
            Get
                Return _ReplicateScheduling
            End Get
            Set(value As Boolean)
                If Not _ReplicateScheduling.Equals(value) Then
                    _ReplicateScheduling = value
                    NotifyPropertyChanged("ReplicateScheduling")
                    ' Scheduling is one of the three inputs of SpecificStationIdIsEnabled, hence
                    ' the second notification.
                    NotifyPropertyChanged("SpecificStationIdIsEnabled")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stations offered in the selector: the synthetic "all stations" entry (id -1) first,
        ''' followed by every enabled local station.
        ''' </summary>
        Private _AllStationInfos As List(Of StationInfo)
        Public Property AllStationInfos As List(Of StationInfo)
            Get
                Return _AllStationInfos
            End Get
            Set(value As List(Of StationInfo))
                If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(value) Then
                    _AllStationInfos = value
                    NotifyPropertyChanged("AllStationInfos")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The station Id of the station and media item to replicate or -1 to replicate media/stations/schedules.
        ''' </summary>
        Private _SpecificStationId As Integer = -1
        ''' <summary>
        ''' A value of 0 or more makes StartButton_Click restrict the run to that station and its
        ''' attribute id. A value of -1 leaves the client's station defaults in place and is refused
        ''' when the scheduled log is ticked.
        ''' </summary>
        Public Property SpecificStationId As Integer
            Get
                Return _SpecificStationId
            End Get
            Set(value As Integer)
                If Not _SpecificStationId.Equals(value) Then
                    _SpecificStationId = value
                    NotifyPropertyChanged("SpecificStationId")
                End If
            End Set
        End Property

        'Specific station Id can be set if replicating for scheduling only.
        Public ReadOnly Property SpecificStationIdIsEnabled As Boolean
            Get
                ' True when any of the three station-scoped categories is ticked. Their setters
                ' raise this property's notification, because it has no setter of its own.
                Return Me.ReplicateScheduledLog Or Me.ReplicateScheduling Or Me.ReplicateStationSettings
            End Get
        End Property

        ''' <summary>
        ''' Defaults to changed-media replication; SetReplicateMediaItems switches it to AllItems.
        ''' </summary>
        Private _ReplicateMediaItemsMode As ReplicateMediaItemsModeEnum = ReplicateMediaItemsModeEnum.ChangedMedia
        Public Property ReplicateMediaItemsMode As ReplicateMediaItemsModeEnum
            Get
                Return _ReplicateMediaItemsMode
            End Get
            Set(value As ReplicateMediaItemsModeEnum)
                If Not _ReplicateMediaItemsMode.Equals(value) Then
                    _ReplicateMediaItemsMode = value
                    NotifyPropertyChanged("ReplicateMediaItemsMode")
                End If
            End Set
        End Property


        ''' <summary>
        ''' When ticked, StartButton_Click adds the flag chosen by ReplicateMediaItemsMode and sets
        ''' the media id range on the client.
        ''' </summary>
        Private _ReplicateMediaItems As Boolean
        Public Property ReplicateMediaItems As Boolean
            Get
                Return _ReplicateMediaItems
            End Get
            Set(value As Boolean)
                If Not _ReplicateMediaItems.Equals(value) Then
                    _ReplicateMediaItems = value
                    NotifyPropertyChanged("ReplicateMediaItems")
                End If
            End Set
        End Property

        ''' <summary>
        ''' When False, StartButton_Click ignores StartMediaId and EndMediaId and uses 1 up to the
        ''' database's MaxMediaId.
        ''' </summary>
        Private _UseMediaRange As Boolean
        Public Property UseMediaRange As Boolean
            Get
                Return _UseMediaRange
            End Get
            Set(value As Boolean)
                If Not _UseMediaRange.Equals(value) Then
                    _UseMediaRange = value
                    NotifyPropertyChanged("UseMediaRange")
                End If
            End Set
        End Property


        ''' <summary>
        ''' First media id of a user-chosen range; read only when UseMediaRange is True.
        ''' </summary>
        Private _StartMediaId As Integer
        Public Property StartMediaId As Integer
            Get
                Return _StartMediaId
            End Get
            Set(value As Integer)
                If Not _StartMediaId.Equals(value) Then
                    _StartMediaId = value
                    NotifyPropertyChanged("StartMediaId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Seeded from MaxMediaId whenever a database is assigned, and overwritten by
        ''' SetReplicateMediaItems.
        ''' </summary>
        Private _EndMediaId As Integer
        Public Property EndMediaId As Integer
            Get
                Return _EndMediaId
            End Get
            Set(value As Integer)
                If Not _EndMediaId.Equals(value) Then
                    _EndMediaId = value
                    NotifyPropertyChanged("EndMediaId")
                End If
            End Set
        End Property

        Private _ReplicateScheduledLog As Boolean
        Public Property ReplicateScheduledLog As Boolean
            Get
                Return _ReplicateScheduledLog
            End Get
            Set(value As Boolean)
                If Not _ReplicateScheduledLog.Equals(value) Then
                    _ReplicateScheduledLog = value
                    ' Three notifications are needed: the flag itself, the permission-gated
                    ' CanReplicateScheduledLog, and the station selector's enabled state.
                    NotifyPropertyChanged("ReplicateScheduledLog")
                    NotifyPropertyChanged("CanReplicateScheduledLog")
                    NotifyPropertyChanged("SpecificStationIdIsEnabled")
                End If
            End Set
        End Property

        Public ReadOnly Property CanReplicateScheduledLog As Boolean
            Get
                ' Returns the user's CanMassEditLog permission only while the log option is
                ' ticked. A missing user or permission in the null-conditional chain yields
                ' Nothing, which converts to False.
                Return If(_ReplicateScheduledLog, CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)
            End Get
        End Property

        'This is the date range for the scheduled log to replicate.
        Private _LogStartDateUtc As DateTime

        ''' <summary>
        ''' Both range ends are kept in UTC. They are converted to local time only for the summary
        ''' and the picker, and are passed to the client unchanged.
        ''' </summary>
        Private _LogEndDateUtc As DateTime

        Public ReadOnly Property ScheduledLogDateRangeSummary As String
            Get
                ' Shows both ends in local time using the short "g" date/time format, joined by
                ' the localised "to" text.
                Return String.Format(My.Resources.PlayoutStringResources.Value012Text, _LogStartDateUtc.ToLocalTime.ToString("g"), My.Resources.GeneralResources.ToText, _LogEndDateUtc.ToLocalTime.ToString("g"))
            End Get
        End Property

        ''' <summary>
        ''' The picker works in local time and allows whole hours only. Results are stored back as
        ''' UTC, and only when the dialog returns True; cancelling leaves the range as it was.
        ''' </summary>
        Private Sub SelectLogDateRangeButton_Click(sender As Object, e As RoutedEventArgs) Handles SelectLogDateRangeButton.Click
            Dim startDate = _LogStartDateUtc.ToLocalTime
            Dim endDate = _LogEndDateUtc.ToLocalTime
            If (SelectDateTimeRangeWindow.Show(Me, startDate, endDate, "", "Select date/time", New SelectDateTimeWindow.SelectDateTimeWindowParams() With {.TimeCanOnlySelectHours = True})) Then
                _LogStartDateUtc = startDate.ToUniversalTime
                _LogEndDateUtc = endDate.ToUniversalTime
                NotifyPropertyChanged("ScheduledLogDateRangeSummary")
            End If
        End Sub

        Private Sub ReplicationWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

            ' Closing is cancelled while a replication run is in progress, so the progress window
            ' and client are not left without their owner.
            If (Me.IsBusy = True) Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustWaitForProcessToCompleteBeforeYouCanCloseThisWindowText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                e.Cancel = True
                Return
            End If

        End Sub

        Private Sub ReplicationWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
            ' Drops references when the window unloads; clearing _ReplicationClient also detaches
            ' the WithEvents LogEvent handler.
            Me._AppLog = Nothing
            Me._Cts = Nothing
            Me._ReplicationClient = Nothing
            Me._MyriadDatabase = Nothing
            Me._DirectoryDatabase = Nothing
        End Sub

        ''' <summary>
        ''' Token source of the latest run. The same instance is attached to Progress, so the
        ''' progress window's cancel button signals this run.
        ''' </summary>
        Private _Cts As CancellationTokenSource

        Private _IsBusy As Boolean

        ''' <summary>
        ''' True from the start of validation-passed setup until the Finally block of
        ''' StartButton_Click; Closing checks it.
        ''' </summary>
        Public Property IsBusy As Boolean
            Get
                Return _IsBusy
            End Get
            Set(value As Boolean)
                If Not _IsBusy.Equals(value) Then
                    _IsBusy = value
                    NotifyPropertyChanged("IsBusy")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Created anew for each run; its file name becomes LastLogFileName.
        ''' </summary>
        Private _AppLog As MyriadMediaEngineCore6.AppLog

        Private Sub LastLogFileHyperlink_Click(sender As Object, e As RoutedEventArgs) Handles LastLogFileHyperlink.Click
            Try
                ' Opens the log file through the shell; any exception is caught and discarded.
                Process.Start(LastLogFileName)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reads the local playout stations and connects to the remote as an IReplicationPartner,
        ''' by profile or through a ResClient. It then reads the remote stations, shows both lists
        ''' in a modal station-editing window, and closes the remote database. The button stays
        ''' disabled until the Finally block, which also runs on every Exit Sub path.
        ''' </summary>
        Private Async Sub EditStationsButton_Click(sender As Object, e As RoutedEventArgs) Handles EditStationsButton.Click


            ' No cancel button, because the whole flow runs with CancellationToken.None or without
            ' a token.
            Dim progressBarWindow = New ProgressBarWindow(New ProgressClass(My.Resources.PlayoutStringResources.ReadingStationsEllipsisText) With {.ShowCancel = False})
            progressBarWindow.Owner = Me
            progressBarWindow.Show()

            Try

                Me.EditStationsButton.IsEnabled = False
                Using waitCursor As New WaitCursor
                    progressBarWindow.Progress.CurrentActionCaption = My.Resources.PlayoutStringResources.ReadingLocalStationsEllipsisText
                    ' Progress advances in fixed steps: 10 after the local read, 30 after
                    ' connecting, 50 after login and 100 once the remote station is open.
                    Dim stationInfos As List(Of StationInfo) = Await Me._MyriadDatabase.ReadStationInfosAsync(StationInfo.StationTypeEnum.MyriadPlayout, Nothing, False)
                    progressBarWindow.Progress.CurrentActionProgress = 10
                    progressBarWindow.Progress.CurrentActionCaption = My.Resources.PlayoutStringResources.ConnectingToRemoteDatabaseEllipsisText
                    Dim remoteDirectory As IReplicationPartner = Nothing
                    ' Both branches end with remoteDirectory set to a partner that supports
                    ' ReadStationsAsync and CloseDatabaseAsync.
                    If Me.RemotePlayoutServerDetails.ConnectByProfile Then
                        Dim partnerResult = Await PlayoutCoreShared.PrepareRemoteProfileMyriadDatabasePartnerAsync(Me.RemotePlayoutServerDetails,
                                                                                                                    Me.DirectoryDatabase.ProductInfo,
                                                                                                                    progressBarWindow.Progress,
                                                                                                                    Me._WindowWatcher,
                                                                                                                    CancellationToken.None,
                                                                                                                    False)
                        ' A non-empty FailOrExceptionMessage marks failure. The progress window is
                        ' closed before the message box is shown; the Finally block closes it
                        ' again and re-enables the button.
                        If partnerResult?.FailOrExceptionMessage > "" Then
                            progressBarWindow.Close()
                            MessageBox.Show(partnerResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If
                        remoteDirectory = partnerResult.Result
                    Else
                        Dim remoteResClient As ResClient = New ResClient(Nothing)
                        Dim addressAndPort As String = Me.RemotePlayoutServerDetails.GetComputerAddressAndPort()
                        ' The address and port come from the same settings object used for the
                        ' login credentials below.
                        Dim connectResult = Await remoteResClient.ConnectAsync(addressAndPort, False)
                        If connectResult.Result <> ConnectResultEnum.Success Then
                            MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.CouldNotConnectToRemoteServer0FailedWithResponse1Text, Me.RemotePlayoutServerDetails.GetComputerAddressAndPort(), EnumFunctions.EnumDescription(connectResult.Result)), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If

                        progressBarWindow.Progress.CurrentActionProgress = 30
                        progressBarWindow.Progress.CurrentActionCaption = My.Resources.PlayoutStringResources.LoggingInEllipsisText
                        Dim loginResult = Await remoteResClient.LoginAsync(Me.RemotePlayoutServerDetails.Username, Me.RemotePlayoutServerDetails.Password, Nothing, ClientApplicationTypeEnum.MyriadPlayout)
                        ' On login failure, the already connected client is disconnected before
                        ' the error is shown.
                        If loginResult?.FailOrExceptionMessage > "" Then
                            Await remoteResClient.DisconnectAsync()
                            progressBarWindow.Close()
                            MessageBox.Show(loginResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If

                        progressBarWindow.Progress.CurrentActionProgress = 50
                        progressBarWindow.Progress.CurrentActionCaption = DatabaseResources.OpeningRemoteStationEllipsisText
                        ' The remote station is opened with id 0 before the client is wrapped as a
                        ' replication partner.
                        Dim openResult = Await remoteResClient.OpenStationAsync(0)
                        If openResult?.FailOrExceptionMessage > "" Then
                            Await remoteResClient.DisconnectAsync()
                            progressBarWindow.Close()
                            MessageBox.Show(openResult.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Exit Sub
                        End If

                        progressBarWindow.Progress.CurrentActionProgress = 100
                        ' Hidden, not closed, so the same window can be shown again after the
                        ' station dialog while the remote database closes.
                        progressBarWindow.Hide()
                        remoteDirectory = New ResReplicationPartner(remoteResClient)
                    End If

                    Dim message = Await remoteDirectory.ReadStationsAsync(Nothing)
                    If message?.FailOrExceptionMessage > "" Then
                        ' On a failed station read the remote database is closed before the error
                        ' is reported.
                        Await remoteDirectory.CloseDatabaseAsync()
                        MessageBox.Show(message.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    End If

                    progressBarWindow.Progress.CurrentActionProgress = 100
                    Dim remoteStationInfos As List(Of StationInfo) = message.Result
                    Dim spw = New EditReplicationStationsWindow(Me.MyriadDatabase, remoteDirectory, stationInfos, remoteStationInfos)
                    spw.Owner = Me
                    ' The wait cursor override is suspended while the modal station window is open
                    ' and restored once it closes.
                    waitCursor.DisableCursorOverride = True
                    spw.ShowDialog()
                    waitCursor.DisableCursorOverride = False
                    progressBarWindow.Show()
                    Await remoteDirectory.CloseDatabaseAsync()
                End Using
            Catch ex As Exception
                ' Any exception in the flow ends up here, and the Finally block still closes the
                ' progress window.
                ReportError(My.Resources.PlayoutStringResources.ReadingInformationToDisplayStationsInformationWindowText, ex, False, False)
            Finally
                progressBarWindow.Close()
                Me.EditStationsButton.IsEnabled = True
            End Try

        End Sub

        ''' <summary>
        ''' Must run before StartButton_Click so that the real server details replace the empty
        ''' default. It also updates the title and enables the schedule-plus options only when the
        ''' feature query returns at least one station; a null result counts as none.
        ''' </summary>
        Public Async Function LoadInformationAsync(serverDetails As RemoteDatabaseSettings) As Task
            Me.RemotePlayoutServerDetails = serverDetails
            Dim connectionSettings = Await _MyriadDatabase.ReadAnyFeaturesEnabledStationsAsync(StationInfo.StationTypeEnum.MyriadPlayout, Stations.EnablerCodeFeaturesFlags.Replication)
            Me.ShowSchedulePlusFeatures = connectionSettings?.Result?.FirstOrDefault IsNot Nothing
        End Function

        ''' <summary>
        ''' Validates the choices, then builds a fresh AppLog, progress window and token source. It
        ''' prepares a ReplicationClient, ORs one flag per ticked category, adds range, station and
        ''' direction details, and awaits the run. A return value of 0 counts as success.
        ''' </summary>
        Private Async Sub StartButton_Click(sender As Object, e As RoutedEventArgs) Handles StartButton.Click

            'Check to see what we are about to replicate
            If Me.ReplicateDirectorySettings OrElse Me.ReplicateDirectoryItems OrElse
                    Me.ReplicateDatabaseSettings OrElse Me.ReplicateStationSettings OrElse
                    Me.ReplicateScheduledLog OrElse Me.ReplicateScheduling OrElse
                    Me.ReplicateArtistGroups OrElse
                    Me.ReplicateMediaItems Then

                If Me.ReplicateDirectoryItems Then
                    ' Directory item replication needs this setting. Answering Yes writes it
                    ' permanently to the directory database; No, the default button, abandons the
                    ' run.
                    If Me.DirectoryDatabase.DirectorySettings.StoreReplicationInformation = False Then
                        Dim msgBoxResult = MessageBox.Show(My.Resources.PlayoutStringResources.ToReplicateUsersContactsSecurityDatabaseSettingToStoreAdditionalInformationToAllowReplicationToOtherLocationsOptionMustBeTurnedBeTurnedOnText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
                        If msgBoxResult = MessageBoxResult.No Then Exit Sub
                        DirectoryDatabase.DirectorySettings.StoreReplicationInformation = True
                        DirectoryDatabase.WriteSettings(DirectoryDatabase.DirectorySettings)
                    End If
                End If

                'Must have upload or download only selected for settings
                If Me.ReplicateDirectorySettings OrElse Me.ReplicateDatabaseSettings OrElse Me.ReplicateStationSettings Then
                    ' Each settings category maps to either a FromRemoteServer or a ToRemoteServer
                    ' flag, so BothDirections is refused here instead of being treated as upload.
                    If Me.ReplicationDirection = ReplicationDirectionEnum.BothDirections Then
                        MessageBox.Show(My.Resources.PlayoutStringResources.ToReplicateSettingsMustSelectEitherDownloadOnlyOrUploadOnlyText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Exit Sub
                    End If
                End If

                ' The scheduled log is replicated for one station at a time, so the synthetic "all
                ' stations" id -1 is refused.
                If Me.ReplicateScheduledLog = True AndAlso Me.SpecificStationId < 0 Then
                    MessageBox.Show(My.Resources.ReplicationResources.YouCanOnlyReplicateScheduledLogForOneStationAtTimeErrorText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Sub
                End If

                'We are going to replicate so do it.

                Me.StartButton.IsEnabled = False
                ' From here on the window refuses to close until the Finally block resets IsBusy.
                Me.IsBusy = True
                Dim cts = New CancellationTokenSource
                Me._Cts = cts

                ' Clears the link to the previous run's log so a stale file is not offered while
                ' this run is going.
                Me.LastLogFileName = Nothing

                'Setup event log
                Me._AppLog = New AppLog
                ' Logs go to a "Replication" folder under the database's Logs location, tagged
                ' with the upper-case machine name, and are written to both the event log and the
                ' log file.
                Me._AppLog.SetupLogging(System.IO.Path.Combine(MyriadDatabase.FileLocations.Logs, "Replication"), My.Computer.Name.ToUpper, AppLog.FileFlags.EventLog Or AppLog.FileFlags.LogFile, True)

                ' The cancel button is wired to this run's token source, which is also passed to
                ' the prepare and replicate calls.
                Me.Progress = New Common6.ProgressClass(My.Resources.GeneralResources.ConnectingEllipsisText) With {.MultiLine = True, .MultiLineCaption = My.Resources.PlayoutStringResources.ReplicatingWithRemoteDatabaseText, .ShowCancel = True, .CancellationTokenSource = cts}
                Me._ProgressBarWindow = New ProgressBarWindow(Me.Progress) With {.Owner = Me, .ShowEventLog = True}
                HelperWpf.CenterOverElement(_ProgressBarWindow, Me)
                Me._ProgressBarWindow.Show()

                ' Declared outside the Try so the Finally block can disconnect it on every exit
                ' path.
                Dim remoteResClient As ResClient = Nothing
                ' Stays False on any early exit or exception, so the success message and a True
                ' metric appear only after a completed run.
                Dim replicationResult As Boolean

                Try

                    'Connect to replication database
                    Dim replicationClientResult As ObjectResult(Of ReplicationClient)
                    ' Both paths return an ObjectResult whose Result is the configured
                    ' ReplicationClient or Nothing on failure. Only the ResClient path creates a
                    ' connection this method must later disconnect.
                    If (Me.RemotePlayoutServerDetails.ConnectByProfile) Then
                        replicationClientResult = Await PlayoutCoreShared.PrepareLocalReplicationAsync(Me.RemotePlayoutServerDetails,
                                                                                                       Me._MyriadDatabase,
                                                                                                       Me._DirectoryDatabase,
                                                                                                       Me.SpecificStationId,
                                                                                                       Me.CurrentUser,
                                                                                                       Me._AppLog,
                                                                                                       Me.Progress,
                                                                                                       Me._WindowWatcher,
                                                                                                       cts.Token,
                                                                                                       False)
                    Else
                        'Instantiate a Res Client and Log in to it.
                        remoteResClient = New ResClient(ClientApplicationTypeEnum.MyriadPlayout)
                        replicationClientResult = Await PlayoutCoreShared.PrepareResReplicationAsync(Me.RemotePlayoutServerDetails,
                                                                                                    Me._MyriadDatabase,
                                                                                                    Me._DirectoryDatabase,
                                                                                                    Me.SpecificStationId,
                                                                                                    Me.CurrentUser,
                                                                                                    remoteResClient,
                                                                                                    Me._AppLog,
                                                                                                    Me.Progress,
                                                                                                    Me._WindowWatcher,
                                                                                                    cts.Token,
                                                                                                    False)

                        ' A cancel during preparation disconnects the client and leaves the
                        ' method; the Finally block still runs.
                        If cts.IsCancellationRequested = True Then
                            Await remoteResClient.DisconnectAsync()
                            Exit Sub
                        End If
                    End If

                    'Do replication
                    If replicationClientResult.Result Is Nothing Then
                        If replicationClientResult.FailOrExceptionMessage > "" Then
                            MessageBox.Show($"{replicationClientResult.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End If
                        ' Exit Sub inside the Try runs the Finally block and then leaves the
                        ' method, so the remote-close, metrics and log-link steps after End Try
                        ' are skipped.
                        Exit Sub
                    End If

                    ' Assigning through the WithEvents field starts routing the client's LogEvent
                    ' to this window.
                    Me._ReplicationClient = replicationClientResult.Result
                    'We do the replication client part first, then the remote data part. So when the remote one bombs
                    'we can easily throw an error without missing any out in the client.
                    With Me._ReplicationClient

                        'Do replication

                        If Me.ReplicateDirectorySettings Then .ReplicationActions = .ReplicationActions Or If(Me.ReplicationDirection = ReplicationDirectionEnum.DownloadOnly, ReplicationActionsFlags.ReplicateConfigurationFromRemoteServer, ReplicationActionsFlags.ReplicateConfigurationToRemoteServer)
                        ' Each ticked category ORs in its own flag. For example, database settings
                        ' plus artist groups with UploadOnly gives
                        ' ReplicateDatabaseSettingsToRemoteServer Or ReplicateArtistGroups, and
                        ' ReplicateToRemoteServerOnly is added further down.
                        If Me.ReplicateDirectoryItems Then .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateDirectory
                        If Me.ReplicateDatabaseSettings Then .ReplicationActions = .ReplicationActions Or If(Me.ReplicationDirection = ReplicationDirectionEnum.DownloadOnly, ReplicationActionsFlags.ReplicateDatabaseSettingsFromRemoteServer, ReplicationActionsFlags.ReplicateDatabaseSettingsToRemoteServer)
                        If Me.ReplicateArtistGroups Then .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateArtistGroups
                        If Me.ReplicateStationSettings Then .ReplicationActions = .ReplicationActions Or If(Me.ReplicationDirection = ReplicationDirectionEnum.DownloadOnly, ReplicationActionsFlags.ReplicateStationsFromRemoteServer, ReplicationActionsFlags.ReplicateStationsToRemoteServer)
                        If Me.ReplicateScheduling Then .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateScheduled
                        If Me.ReplicateMediaItems Then
                            Select Case Me.ReplicateMediaItemsMode
                                Case ReplicateMediaItemsModeEnum.AllItems
                                    ' Full media replication uses an empty group name.
                                    .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateAllOrChangedMedia
                                    .ReplicationGroupName = ""
                                Case ReplicateMediaItemsModeEnum.ChangedMedia
                                    .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateOnlyChangedMedia
                                    Dim replicationGroupName As String = "Manual"
                                    ' Changed-media tracking is keyed by group name: plain
                                    ' "Manual", or, for a remote with a connection number above 0,
                                    ' its AddressSummary plus "-Manual", giving for example
                                    ' "X-Manual".
                                    If Me.RemotePlayoutServerDetails IsNot Nothing AndAlso Me.RemotePlayoutServerDetails.ConnectionNumber > 0 Then replicationGroupName = Me.RemotePlayoutServerDetails.AddressSummary & "-" & replicationGroupName
                                    .ReplicationGroupName = replicationGroupName
                            End Select
                            If Me.UseMediaRange Then
                                ' Val then CInt turns the integer back into the same integer.
                                .MediaRangeStartId = CInt(Val(Me.StartMediaId))
                                .MediaRangeEndId = CInt(Val(Me.EndMediaId))
                            Else
                                ' Without a chosen range, the run covers ids 1 up to the
                                ' database's MaxMediaId as currently read.
                                .MediaRangeStartId = 1
                                .MediaRangeEndId = Me.MyriadDatabase.DatabaseSettings.Media.MaxMediaId
                            End If
                        End If

                        If Me.ReplicateScheduledLog Then
                            ' The UTC range chosen in the picker, or the default next-hour range,
                            ' is handed to the client unchanged.
                            .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateLog
                            .LogStartDateUtc = Me._LogStartDateUtc
                            .LogEndDateUtc = Me._LogEndDateUtc
                        End If

                        ' Applied only for a real station id. The attribute id is looked up from
                        ' the local database, and the same id becomes the single entry in
                        ' SpecificLocalStationIds.
                        If Me.SpecificStationId >= 0 Then
                            .LocalStationId = Me.SpecificStationId
                            .AttrStationId = Me.MyriadDatabase.GetStationAttributesId(.LocalStationId)
                            .SpecificLocalStationIds = New List(Of Integer)({Me.SpecificStationId})
                        End If

                        ' BothDirections adds neither one-way flag, leaving the run two-way.
                        Select Case Me.ReplicationDirection
                            Case ReplicationDirectionEnum.DownloadOnly
                                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateFromRemoteServerOnly
                            Case ReplicationDirectionEnum.UploadOnly
                                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateToRemoteServerOnly
                        End Select

                        'Get the result
                        Dim result = Await .ReplicateWithRemoteAsync(cts.Token)
                        ' The first "=" assigns and the second compares, so a return value of 0 is
                        ' recorded as success.
                        replicationResult = result = 0

                    End With

                Catch ex As Exception
                    ' Exceptions are reported and the Finally block still tears down the progress
                    ' window and busy state.
                    ReportError(My.Resources.PlayoutStringResources.ReplicatingWithRemoteStationText, ex, False)
                Finally
                    ' Runs on every exit from the Try, including Exit Sub and exceptions, so the
                    ' UI always returns to the idle state.
                    Me.Progress = Nothing
                    Me._ProgressBarWindow?.Close()
                    Me._ProgressBarWindow = Nothing
                    Me.StartButton.IsEnabled = True
                    Me.IsBusy = False
                    ' Only the ResClient path sets this; the client is disconnected unless it is
                    ' already disconnected.
                    If remoteResClient IsNot Nothing Then
                        If remoteResClient.ConnectionState <> ConnectionStateEnum.Disconnected Then
                            remoteResClient.DisconnectAsync()
                        End If
                        remoteResClient = Nothing
                    End If
                End Try

                'Now close remote database, if using a MyriadDatabaseReplicationPartner.  Note that in the try/catch/finally, the directory Is Not set to nothing, So this needs to be After that.
                If Me._ReplicationClient?.RemoteReplication IsNot Nothing AndAlso TypeOf Me._ReplicationClient.RemoteReplication Is MyriadDatabaseReplicationPartner Then Await Me._ReplicationClient.RemoteReplication.CloseDatabaseAsync()
                ' Clearing the field detaches LogEvent, so later events from this client no longer
                ' reach the window.
                Me._ReplicationClient = Nothing

                ' Records whether the run succeeded as a "Result" property of True or False.
                Me._WindowWatcher.TrackEvent("ReplicationResult", Common6.Metrics.GetPropertiesFromPairsArray({"Result", replicationResult.ToString}), Nothing)
                If replicationResult = True Then MessageBox.Show(My.Resources.PlayoutStringResources.SelectedInformationWasReplicatedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

                ' Points the hyperlink at this run's log file, or at an empty string when no
                ' AppLog exists.
                Me.LastLogFileName = If(Me._AppLog?.GetLogFileName, "")

            Else
                ' Reached when no category is ticked; nothing is connected or created.
                MessageBox.Show(My.Resources.ReplicationResources.YouMustSelectAtLeastOneTypeItemToReplicateWithRemoteStationText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

        End Sub

    End Class

End Namespace

' A WPF view that edits the settings of a replication task and converts them to and from a single
' ReplicationActions bit-flag value. The constructor deserializes the task's JSON parameter string
' into a ReplicationParameters object. InitialiseViewAsync fills the station and connection lists,
' then unpacks that object's flags, station, connection and media range into the bindable
' properties. ValidateTaskParams checks those properties and packs them back into the same object,
' so the view edits it in place. MyriadDatabase must be set before InitialiseViewAsync runs, and
' each setter raises PropertyChanged only when its value actually changes.
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.ModGeneral
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports System.ComponentModel
Imports System.Windows
Imports Newtonsoft.Json
Imports System.Threading.Tasks

''' <summary>
''' Bound by its XAML through INotifyPropertyChanged. It also serves the task editor through
''' IMyriadTaskView, which supplies the database, directory, user and parameters.
''' </summary>
Public Class CLReplicateMyriadTaskView : Implements INotifyPropertyChanged, IMyriadTaskView
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter passes NameOf(...) here, so renaming a property keeps its change notification
    ''' in step.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()

        Try
            ' The two-argument If falls back to default parameters when deserialization yields
            ' Nothing. Any exception from malformed JSON is caught below. On both paths
            ' _taskParams is non-null after construction.
            TaskParams = If(JsonConvert.DeserializeObject(Of CLReplicateMyriadTask.ReplicationParameters)(taskInfo?.ParamsString),
                            New CLReplicateMyriadTask.ReplicationParameters)
        Catch ex As Exception
            TaskParams = New CLReplicateMyriadTask.ReplicationParameters
        End Try

    End Sub

#Region "INTERFACE IMyriadTaskView"
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase

    Private _taskParams As CLReplicateMyriadTask.ReplicationParameters
    ''' <summary>
    ''' Exposed as the base type for the interface, but stored as ReplicationParameters. The
    ''' DirectCast in the setter throws InvalidCastException if another parameter subtype is
    ''' assigned.
    ''' </summary>
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _taskParams Is Nothing OrElse Not _taskParams.Equals(value) Then
                _taskParams = DirectCast(value, CLReplicateMyriadTask.ReplicationParameters)
                NotifyPropertyChanged(NameOf(TaskParams))
            End If
        End Set
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' The first four checks only read properties and throw a localized message before anything is
    ''' written. The checks after the With block starts run after the date strings, connection
    ''' number and cleared flags have already been stored. A failure there leaves _taskParams partly
    ''' updated.
    ''' </summary>
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        If Not _
            (ReplicateDirectorySettings OrElse ReplicateDirectoryItems OrElse ReplicateDatabaseSettings OrElse
             ReplicateStationSettings OrElse ReplicateScheduledLog OrElse ReplicateScheduling OrElse
             ReplicateArtistGroups OrElse ReplicateMediaItems) Then _
        Throw New Exception(My.Resources.ReplicationResources.YouMustSelectAtLeastOneTypeItemToReplicateWithRemoteStationText)

        If ConnectionNumber <= 0 Then _
        Throw New Exception(My.Resources.ReplicationResources.YouMustSelectDatabaseConnectionToUseForThisReplicationText)

        ' Directory, database and station settings are each copied one way only, so they need a
        ' direction. Directory items, artist groups, scheduling and media carry
        ' direction-independent flags and need none.
        If (ReplicateDirectorySettings OrElse ReplicateDatabaseSettings) Or ReplicateStationSettings Then
            If ReplicationDirection = ReplicationDirectionEnum.None Then _
                Throw New Exception(My.Resources.ReplicationResources.ToReplicateSettingsDownloadOrUploadOnlyText)
        End If

        ' -1 is the "all stations" entry that InitialiseViewAsync puts at the top of the station
        ' list. Scheduled-log replication therefore needs one real station chosen.
        If ReplicateScheduledLog AndAlso SpecificStationId < 0 Then _
            Throw New Exception(My.Resources.ReplicationResources.YouCanOnlyReplicateScheduledLogForOneStationAtTimeErrorText)

        With _taskParams
            .StartDateString = DOCStartUtc.Expression
            .EndDateString = DOCEndUtc.Expression
            .ConnectionNumber = ConnectionNumber
            ' Clearing to 0 rebuilds the flags from scratch on each call. Without it, bits loaded
            ' from the saved task would survive after the user unticks the matching option.
            .ReplicationActions = 0

            If ReplicateScheduledLog Then
                ' The dates are parsed and compared only for scheduled-log replication. The raw
                ' expression strings above are stored whatever is selected.
                Dim startDate As Date = ParseDate(DOCStartUtc.Expression)
                Dim endDate As Date = ParseDate(DOCEndUtc.Expression)

                ' CompareTo returns a positive value only when start is later than end, so an
                ' equal start and end passes this check.
                If startDate.CompareTo(endDate) > 0 Then _
                    Throw New ArgumentException(Localisation.My.Resources.GeneralResources.StartTimeCannotBeAfterEndTimeText)
                If Not _taskParams.HasValidDateRange Then _
                    Throw New ArgumentException(Localisation.My.Resources.GeneralResources.StartAndEndTimeAreInvalidText)
            End If

            ' This applies only when a custom range is in use. Equal ids, for example 5 to 5, are
            ' accepted as a one-item range.
            If ReplicateMediaItems AndAlso UseMediaRange AndAlso StartMediaId > EndMediaId Then _
                Throw New ArgumentException(My.Resources.DatabaseResources.StartMediaIdMustBeLessThanOrSameAsEndMediaIdText)

            If ReplicateDirectorySettings Then
                ' Download maps to the from-remote flag and any other direction to the to-remote
                ' flag. None cannot reach this point because of the direction check above.
                .ReplicationActions = .ReplicationActions Or
                                      If(CType(ReplicationDirection,
                                               ReplicationDirectionEnum) = ReplicationDirectionEnum.Download,
                                         ReplicationActionsFlags.ReplicateDirSettingsFromRemoteOnly,
                                         ReplicationActionsFlags.ReplicateDirSettingsToRemoteOnly)
            End If

            If ReplicateDirectoryItems Then
                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateDirItemsAllDirections
            End If

            If ReplicateDatabaseSettings Then
                .ReplicationActions = .ReplicationActions Or
                                      If(CType(ReplicationDirection,
                                               ReplicationDirectionEnum) = ReplicationDirectionEnum.Download,
                                         ReplicationActionsFlags.ReplicateDatabaseSettingsFromRemoteOnly,
                                         ReplicationActionsFlags.ReplicateDatabaseSettingsToRemoteOnly)
            End If

            If ReplicateArtistGroups Then
                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateArtistGroupsAllDirections
            End If

            If ReplicateStationSettings Then
                .ReplicationActions = .ReplicationActions Or
                                      If(CType(ReplicationDirection,
                                               ReplicationDirectionEnum) = ReplicationDirectionEnum.Download,
                                         ReplicationActionsFlags.ReplicateStationSettingsFromRemoteOnly,
                                         ReplicationActionsFlags.ReplicateStationSettingsToRemoteOnly)
            End If

            If ReplicateScheduling Then
                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateScheduleAllDirections
            End If

            If ReplicateMediaItems Then
                ' Exactly one of the two media flags is set, matching the mode chosen.
                ' InitialiseViewAsync tests AllItems first when reading them back.
                Select Case ReplicateMediaItemsMode
                    Case ReplicateMediaItemsModeEnum.AllItems
                        .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateMediaItemsAllDirections
                    Case ReplicateMediaItemsModeEnum.ChangedMedia
                        .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ReplicateChangedMediaItems
                End Select

                ' With a custom range the user's ids are stored. Otherwise the full span from 1 to
                ' the database's maximum media id is stored. InitialiseViewAsync treats exactly
                ' that pair as "no custom range" when reloading.
                If UseMediaRange Then
                    .StartMediaId = Val(StartMediaId)
                    .EndMediaId = Val(EndMediaId)
                Else
                    .StartMediaId = 1
                    .EndMediaId = MyriadDatabase.DatabaseSettings.Media.MaxMediaId
                End If
            End If

            If ReplicateScheduledLog Then
                ' This flag records scheduled-log replication. Its scope comes from the date
                ' strings and the station id stored alongside it.
                .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.WhereSpecified
            End If

            ' Stored whatever options are ticked. -1 stands for all stations, the default of the
            ' backing field.
            .StationId = SpecificStationId

            ' The direction bits are added last. For example, Upload with directory items and
            ' station settings gives ReplicateDirItemsAllDirections Or
            ' ReplicateStationSettingsToRemoteOnly Or ToRemote. None adds no direction bit, and
            ' InitialiseViewAsync reads that back as None.
            Select Case ReplicationDirection
                Case ReplicationDirectionEnum.Download
                    .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.FromMyriad
                Case ReplicationDirectionEnum.Upload
                    .ReplicationActions = .ReplicationActions Or ReplicationActionsFlags.ToRemote
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Widens the hosting window once the view is loaded. When FindParent finds no Window, for
    ''' example when the view is not hosted in one, the width is left alone.
    ''' </summary>
    Private Sub CLReplicateMyriadTaskView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim theWindow As Window = HelperWpf.FindParent(Of Window)(Me)

        If theWindow IsNot Nothing Then
            theWindow.Width = 780
        End If
    End Sub

    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            ' The Nothing test comes first so that Equals is never called on a null field. A
            ' non-null field replaced by Nothing still updates, because Equals(Nothing) is False.
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged(NameOf(DirectoryDatabase))
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged(NameOf(CurrentUser))
                ' CanReplicateScheduledLog reads the user's permissions, so bindings on it must
                ' refresh when the user changes.
                NotifyPropertyChanged(NameOf(CanReplicateScheduledLog))
            End If
        End Set
    End Property

    Private _ShowSchedulePlusFeatures As Boolean
    Public Property ShowSchedulePlusFeatures As Boolean
        Get
            Return _ShowSchedulePlusFeatures
        End Get
        Set(value As Boolean)
            If Not _ShowSchedulePlusFeatures.Equals(value) Then
                _ShowSchedulePlusFeatures = value
                NotifyPropertyChanged(NameOf(ShowSchedulePlusFeatures))
            End If
        End Set
    End Property

    ''' <summary>
    ''' ValidateTaskParams treats any value of 0 or less as "no connection chosen".
    ''' </summary>
    Private _ConnectionNumber As Integer
    Public Property ConnectionNumber As Integer
        Get
            Return _ConnectionNumber
        End Get
        Set(value As Integer)
            If Not _ConnectionNumber.Equals(value) Then
                _ConnectionNumber = value
                NotifyPropertyChanged(NameOf(ConnectionNumber))
            End If
        End Set
    End Property

    Private _AvailableConnections As List(Of RemoteDatabaseSettings)
    Public Property AvailableConnections As List(Of RemoteDatabaseSettings)
        Get
            Return _AvailableConnections
        End Get
        Set(value As List(Of RemoteDatabaseSettings))
            ' List(Of T).Equals compares references. Assigning a new list always updates and
            ' notifies, even when its contents are the same.
            If _AvailableConnections Is Nothing OrElse Not _AvailableConnections.Equals(value) Then
                _AvailableConnections = value
                NotifyPropertyChanged(NameOf(AvailableConnections))
            End If
        End Set
    End Property

    Private _ReplicationDirection As ReplicationDirectionEnum
    Public Property ReplicationDirection As ReplicationDirectionEnum
        Get
            Return _ReplicationDirection
        End Get
        Set(value As ReplicationDirectionEnum)
            If Not _ReplicationDirection.Equals(value) Then
                _ReplicationDirection = value
                NotifyPropertyChanged(NameOf(ReplicationDirection))
            End If
        End Set
    End Property

    Private _ReplicateDirectorySettings As Boolean
    Public Property ReplicateDirectorySettings As Boolean
        Get
            Return _ReplicateDirectorySettings
        End Get
        Set(value As Boolean)
            If Not _ReplicateDirectorySettings.Equals(value) Then
                _ReplicateDirectorySettings = value
                NotifyPropertyChanged(NameOf(ReplicateDirectorySettings))
            End If
        End Set
    End Property

    Private _ReplicateDirectoryItems As Boolean
    Public Property ReplicateDirectoryItems As Boolean
        Get
            Return _ReplicateDirectoryItems
        End Get
        Set(value As Boolean)
            If Not _ReplicateDirectoryItems.Equals(value) Then
                _ReplicateDirectoryItems = value
                NotifyPropertyChanged(NameOf(ReplicateDirectoryItems))
            End If
        End Set
    End Property

    Private _ReplicateDatabaseSettings As Boolean
    Public Property ReplicateDatabaseSettings As Boolean
        Get
            Return _ReplicateDatabaseSettings
        End Get
        Set(value As Boolean)
            If Not _ReplicateDatabaseSettings.Equals(value) Then
                _ReplicateDatabaseSettings = value
                NotifyPropertyChanged(NameOf(ReplicateDatabaseSettings))
            End If
        End Set
    End Property

    Private _ReplicateArtistGroups As Boolean
    Public Property ReplicateArtistGroups As Boolean
        Get
            Return _ReplicateArtistGroups
        End Get
        Set(value As Boolean)
            If Not _ReplicateArtistGroups.Equals(value) Then
                _ReplicateArtistGroups = value
                NotifyPropertyChanged(NameOf(ReplicateArtistGroups))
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
                NotifyPropertyChanged(NameOf(ReplicateStationSettings))
                ' SpecificStationIdIsEnabled depends on this flag, so its binding is refreshed
                ' here as well.
                NotifyPropertyChanged(NameOf(SpecificStationIdIsEnabled))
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
                NotifyPropertyChanged(NameOf(ReplicateScheduling))
                ' Same dependency as for station settings: scheduling also makes the station
                ' choice enabled.
                NotifyPropertyChanged(NameOf(SpecificStationIdIsEnabled))
            End If
        End Set
    End Property

    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return _AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            If _AllStationInfos Is Nothing OrElse Not _AllStationInfos.Equals(value) Then
                _AllStationInfos = value
                NotifyPropertyChanged(NameOf(AllStationInfos))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1, the "all stations" entry. It stays there when the saved parameters have no
    ''' StationId.
    ''' </summary>
    Private _SpecificStationId As Integer = -1
    Public Property SpecificStationId As Integer
        Get
            Return _SpecificStationId
        End Get
        Set(value As Integer)
            If Not _SpecificStationId.Equals(value) Then
                _SpecificStationId = value
                NotifyPropertyChanged(NameOf(SpecificStationId))
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when any of the three options that use a station scope is ticked. Each of their setters
    ''' raises this property's change so the station selector enables and disables itself.
    ''' </summary>
    Public ReadOnly Property SpecificStationIdIsEnabled As Boolean
        Get
            Return ReplicateScheduledLog Or ReplicateScheduling Or ReplicateStationSettings
        End Get
    End Property

    ''' <summary>
    ''' Chooses which of the two media flags ValidateTaskParams sets when media replication is
    ''' ticked.
    ''' </summary>
    Public Enum ReplicateMediaItemsModeEnum
        AllItems
        ChangedMedia
    End Enum

    ''' <summary>
    ''' Defaults to ChangedMedia. InitialiseViewAsync changes the mode only when a saved media flag
    ''' is present, so tasks without one keep this default.
    ''' </summary>
    Private _ReplicateMediaItemsMode As ReplicateMediaItemsModeEnum = ReplicateMediaItemsModeEnum.ChangedMedia
    Public Property ReplicateMediaItemsMode As ReplicateMediaItemsModeEnum
        Get
            Return _ReplicateMediaItemsMode
        End Get
        Set(value As ReplicateMediaItemsModeEnum)
            If Not _ReplicateMediaItemsMode.Equals(value) Then
                _ReplicateMediaItemsMode = value
                NotifyPropertyChanged(NameOf(ReplicateMediaItemsMode))
            End If
        End Set
    End Property

    Private _ReplicateMediaItems As Boolean
    Public Property ReplicateMediaItems As Boolean
        Get
            Return _ReplicateMediaItems
        End Get
        Set(value As Boolean)
            If Not _ReplicateMediaItems.Equals(value) Then
                _ReplicateMediaItems = value
                NotifyPropertyChanged(NameOf(ReplicateMediaItems))
            End If
        End Set
    End Property

    Private _UseMediaRange As Boolean
    Public Property UseMediaRange As Boolean
        Get
            Return _UseMediaRange
        End Get
        Set(value As Boolean)
            If Not _UseMediaRange.Equals(value) Then
                _UseMediaRange = value
                NotifyPropertyChanged(NameOf(UseMediaRange))
            End If
        End Set
    End Property

    Private _StartMediaId As Integer
    Public Property StartMediaId As Integer
        Get
            Return _StartMediaId
        End Get
        Set(value As Integer)
            If Not _StartMediaId.Equals(value) Then
                _StartMediaId = value
                NotifyPropertyChanged(NameOf(StartMediaId))
            End If
        End Set
    End Property

    Private _EndMediaId As Integer
    Public Property EndMediaId As Integer
        Get
            Return _EndMediaId
        End Get
        Set(value As Integer)
            If Not _EndMediaId.Equals(value) Then
                _EndMediaId = value
                NotifyPropertyChanged(NameOf(EndMediaId))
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
                NotifyPropertyChanged(NameOf(ReplicateScheduledLog))
                ' Both derived properties read this flag, so their bindings are refreshed with it.
                NotifyPropertyChanged(NameOf(CanReplicateScheduledLog))
                NotifyPropertyChanged(NameOf(SpecificStationIdIsEnabled))
            End If
        End Set
    End Property

    ''' <summary>
    ''' False whenever the scheduled-log option is off. Otherwise it follows the current user's
    ''' mass-edit-log permission, reached through null-conditional steps.
    ''' </summary>
    Public ReadOnly Property CanReplicateScheduledLog As Boolean
        Get
            If Not _ReplicateScheduledLog Then _
                Return False

            Return CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Needs MyriadDatabase to be set, because both it and its _MyriadDatabase backing field are
    ''' read here and in LoadInformationAsync. Property setters raise their notifications as the
    ''' saved values are copied in.
    ''' </summary>
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        ' Only enabled stations are offered for selection.
        Dim stationInfoList =
            MyriadDatabase.Stations.Values.Where(
                Function(s) _
                    s.IsEnabled).ToList()

        ' Synthetic entry with id -1, inserted at index 0 so it is the first choice. It matches
        ' the -1 meaning "all stations" used by SpecificStationId and by ValidateTaskParams.
        Dim allStationInfo = New StationInfo With {.StationId = -1, .IsEnabled = True, .StationName = $"<{My.Resources.DatabaseResources.AllStationsText}>"}

        stationInfoList.Insert(0, allStationInfo)
        AllStationInfos = stationInfoList

        ' Connections must be loaded before the connection number is chosen, because a new task
        ' takes the first available connection below.
        Await LoadInformationAsync()

        ' Without a stored StationId the selection stays at its current value, -1 on a fresh view.
        If _taskParams.StationId IsNot Nothing Then _
            SpecificStationId = Val(_taskParams.StationId)

        ConnectionNumber = _taskParams.ConnectionNumber

        ' For a new task, the first active connection replaces the stored number. A saved task
        ' keeps its own number, even if that connection is no longer listed.
        If isNew AndAlso AvailableConnections?.FirstOrDefault IsNot Nothing _
            Then ConnectionNumber = AvailableConnections.FirstOrDefault.ConnectionNumber

        StartMediaId = Val(_taskParams.StartMediaId)
        EndMediaId = Val(_taskParams.EndMediaId)

        ReplicateDirectoryItems = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateDirItemsAllDirections) <> 0
        ' Either media flag means media replication was on. The mode is decided separately further
        ' down.
        ReplicateMediaItems = ((_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateMediaItemsAllDirections) <> 0) OrElse ((_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateChangedMediaItems) <> 0)

        ' FromMyriad is tested first, so a value carrying both direction bits loads as Download.
        ' With neither bit the three directional settings are left unchanged, and the direction
        ' becomes None.
        If (_taskParams.ReplicationActions And ReplicationActionsFlags.FromMyriad) <> 0 Then
            ReplicationDirection = ReplicationDirectionEnum.Download

            ReplicateDirectorySettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateDirSettingsFromRemoteOnly) <> 0

            ReplicateDatabaseSettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateDatabaseSettingsFromRemoteOnly) <> 0

            ReplicateStationSettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateStationSettingsFromRemoteOnly) <> 0
        ElseIf (_taskParams.ReplicationActions And ReplicationActionsFlags.ToRemote) <> 0 Then
            ReplicationDirection = ReplicationDirectionEnum.Upload

            ReplicateDirectorySettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateDirSettingsToRemoteOnly) <> 0

            ReplicateDatabaseSettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateDatabaseSettingsToRemoteOnly) <> 0

            ReplicateStationSettings = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateStationSettingsToRemoteOnly) <> 0
        Else
            ReplicationDirection = ReplicationDirectionEnum.None
        End If

        ReplicateArtistGroups = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateArtistGroupsAllDirections) <> 0

        ReplicateScheduling = (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateScheduleAllDirections) <> 0

        ' AllItems wins if both media flags are set. With neither flag, the current mode is kept.
        If (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateMediaItemsAllDirections) <> 0 Then
            ReplicateMediaItemsMode = ReplicateMediaItemsModeEnum.AllItems
        ElseIf (_taskParams.ReplicationActions And ReplicationActionsFlags.ReplicateChangedMediaItems) <> 0 Then
            ReplicateMediaItemsMode = ReplicateMediaItemsModeEnum.ChangedMedia
        End If

        ReplicateScheduledLog = (_taskParams.ReplicationActions And ReplicationActionsFlags.WhereSpecified) <> 0

        ' The range is off only for exactly 1 to the database's maximum media id. Any other pair,
        ' for example 1 to 500 when the maximum is 1000, shows as a custom range.
        If StartMediaId = 1 AndAlso EndMediaId = MyriadDatabase.MaxMediaId Then
            UseMediaRange = False
        Else
            UseMediaRange = True
        End If
    End Function

    ''' <summary>
    ''' Fills two things the view shows: whether schedule-plus features apply, and the list of
    ''' remote connections to choose from.
    ''' </summary>
    Private Async Function LoadInformationAsync() As Task

        Dim r = Await _MyriadDatabase.ReadAnyFeaturesEnabledStationsAsync(StationInfo.StationTypeEnum.Playout, EnablerCodeFeaturesFlags.ScheduleEditing)
        ' True when at least one playout station has the schedule-editing feature enabled. A null
        ' result or an empty list gives False.
        ShowSchedulePlusFeatures = r?.Result?.FirstOrDefault IsNot Nothing

        ' Only active connections of the remote-schedule type are requested.
        Dim rSettingsList = Await _MyriadDatabase.ReadDatabaseConnectionsAsync(Of RemoteDatabaseSettings)(ConnectionTypeEnum.RemoteSchedule, isActive:=True)

        ' Turns a missing result or a missing message into an empty string, so one comparison
        ' covers both cases.
        Dim message = If(rSettingsList?.FailOrExceptionMessage, "")
        If message <> "" Then

            ' On failure the message is shown and AvailableConnections keeps its previous value,
            ' which is Nothing on first load. New tasks then get no default connection.
            MessageBox.Show(rSettingsList?.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
        Else
            AvailableConnections = rSettingsList?.Result
        End If
    End Function

End Class

' Runs a media engine that loads a settings profile, builds either local players from those
' settings or a connection to a remote engine that supplies its own players, creates one local
' audio recorder, and relays every player and recorder event upward as its own events. Settings
' must be loaded through LoadProfile before CreatePlayersAsync or CreateRecorders, because the
' local create methods return False while _Settings is Nothing. AddPlayer/RemovePlayer and
' AddRecorder/RemoveRecorder are the only places that subscribe and unsubscribe device events, so
' every collection change goes through them. Closing events feed thread-safe counters by item
' type, which SendMetrics reports and can reset. Play logs from local players and from the remote
' client collect in one locked list, and a one-shot timer announces them.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.SmoothStream6

''' <summary>
''' The LicenseProvider attribute is what the LicenseManager.IsLicensed calls in the constructor
''' check, through MediaEngineLicenseProvider.
''' </summary>
<LicenseProvider(GetType(MediaEngineLicenseProvider))>
Public Class MediaEngine : Implements INotifyPropertyChanged
    ''' <summary>
    ''' Every TrackEvent and TrackMetric call in this class goes through this single watcher, which
    ''' is built around this engine instance.
    ''' </summary>
    Private ReadOnly _MetricsWatcher As ObjectWatcher = New ObjectWatcher(Me)

#Region "Properties"

    ''' <summary>
    ''' Property Changed Event Notification Helpers
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter below that detects a real change calls this with its own property name, so
    ''' bindings refresh only on actual changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Plain auto-property: assigning it raises no PropertyChanged, unlike the backed properties in
    ''' this class, and it starts at -1.
    ''' </summary>
    Public Property StationId As Integer = -1

    ''' <summary>
    ''' Each engine starts with its own random Guid. When the remote client reports a configuration
    ''' update, its InstanceGuid replaces this one.
    ''' </summary>
    Private _InstanceGuid As Guid = Guid.NewGuid()

    Public Property InstanceGuid As Guid
        Get
            Return _InstanceGuid

        End Get
        Set(value As Guid)
            ' Guid is a value type, so Equals compares contents. Setting the same Guid again
            ' raises nothing.
            If Not _InstanceGuid.Equals(value) Then
                _InstanceGuid = value
                NotifyPropertyChanged("InstanceGuid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Public constant of 4 seconds, exposed for callers of the engine.
    ''' </summary>
    Public Const MIN_LOOPSTART_SECONDS As Integer = 4

    Private _Settings As MediaEngineSettings

    Public Property Settings As MediaEngineSettings
        Get
            Return _Settings

        End Get
        Set(value As MediaEngineSettings)
            ' The Nothing test comes first because calling Equals on a Nothing field would throw.
            ' The first assignment therefore always notifies, even when the new value is Nothing.
            If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                _Settings = value
                NotifyPropertyChanged("Settings")

            End If
        End Set
    End Property

    ''' <summary>
    ''' Shared across all engine instances. Whichever of CreateLocalPlayers or CreateLocalRecorders
    ''' runs first copies its settings' SSDebugMode into SmoothStreamSettings.Current once per
    ''' process, and later profiles never change it.
    ''' </summary>
    Private Shared SSDebugModeBeenSet As Boolean

    ''' <summary>
    ''' Both read-only properties pass straight through to shared AudioPlayer members on every read,
    ''' with no caching here.
    ''' </summary>
    ReadOnly Property SMXVersion As AudioPlayer.SMXVersionEnum
        Get
            Return AudioPlayer.SMXVersion()
        End Get
    End Property

    ReadOnly Property SMXDescription() As String
        Get
            Return AudioPlayer.SMXDescription
        End Get
    End Property

    Private _FallbackListIsRunning As Boolean

    Public Property FallbackListIsRunning() As Boolean
        Get
            Return _FallbackListIsRunning
        End Get
        Set(value As Boolean)
            ' FallbackListStateChanged is raised before PropertyChanged, so listeners of the
            ' dedicated event see the new state first.
            If Not _FallbackListIsRunning.Equals(value) Then
                _FallbackListIsRunning = value
                RaiseEvent FallbackListStateChanged(Me, New FallbackStateChangedArgs() With {.IsRunning = _FallbackListIsRunning})

                NotifyPropertyChanged("FallbackListIsRunning")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Payload for FallbackListStateChanged, carrying the state just stored.
    ''' </summary>
    Public Class FallbackStateChangedArgs : Inherits EventArgs
        Public IsRunning As Boolean
    End Class

    Public Event FallbackListStateChanged(sender As MediaEngine, e As FallbackStateChangedArgs)

#End Region

#Region "Loading and saving of MediaEngine profile stuff"

    Private _ProfileName As String
    Public Property ProfileName As String
        Get
            Return _ProfileName
        End Get
        Set(value As String)
            ' Same guard as Settings: the first assignment always notifies, and later ones notify
            ' only on a different string, compared case-sensitively by String.Equals.
            If _ProfileName Is Nothing OrElse Not _ProfileName.Equals(value) Then
                _ProfileName = value
                NotifyPropertyChanged("ProfileName")
            End If
        End Set
    End Property


    Private _ApplicationGuid As Guid
    Public Property ApplicationGuid As Guid
        Get
            Return _ApplicationGuid

        End Get
        Set(value As Guid)
            If Not _ApplicationGuid.Equals(value) Then
                _ApplicationGuid = value
                NotifyPropertyChanged("ApplicationGuid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This delegate is handed to each MediaPlayerLocal and to the remote client when they are
    ''' created, so it must be assigned before CreatePlayersAsync to reach them.
    ''' </summary>
    Public ResolveMediaLocationAsync As MediaPlayerBase.ResolveMediaLocationDelegateAsync

    ''' <summary>
    ''' Load a Profile and save this to the Settings
    ''' </summary>
    Function LoadProfile(applicationType As MediaEngineSettings.LoadProfileAppTypeEnum, loadProfileName As String, settingsFilenameSuffix As String, silentMode As Boolean) As Boolean
        ' Passing 0 for maxPlayers makes the full overload use the parameterless
        ' MediaEngineSettings constructor.
        Return LoadProfile(applicationType, loadProfileName, settingsFilenameSuffix, 0, 0, silentMode)
    End Function

    Function LoadProfile(applicationType As MediaEngineSettings.LoadProfileAppTypeEnum, loadProfileName As String, settingsFilenameSuffix As String, minPlayers As Integer, maxPlayers As Integer, silentMode As Boolean) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.AllLevel, String.Format("loadProfileName:{0}, suffix:{1}", loadProfileName, If(settingsFilenameSuffix, "")))

        ' In VB a Nothing string also compares equal to "" here, so a missing name and an empty
        ' name are both rejected before any settings object is built.
        If loadProfileName = "" Then
            ___BRDebug.ReportError(My.Resources.MediaResources.LoadingMediaEngineProfileBecauseNoProfilenameWasSuppliedText, "", silentMode)
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "no profilename specified")
            Return False
        End If

        'Load a new settings object
        Dim newSettings As MediaEngineSettings
        ' Only a positive maxPlayers selects the sized constructor. For example, (2, 8) builds New
        ' MediaEngineSettings(2, 8), while (2, 0) ignores minPlayers and uses the defaults.
        If maxPlayers > 0 Then
            newSettings = New MediaEngineSettings(minPlayers, maxPlayers)
        Else
            newSettings = New MediaEngineSettings()
        End If
        ' The profile is loaded into a fresh object, so a failed load leaves the current Settings
        ' and ProfileName untouched.
        If Not newSettings.LoadProfile(applicationType, loadProfileName, settingsFilenameSuffix, silentMode) Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "Engine settings could not be loaded")
            Return False
        End If

        ' Settings is swapped before ProfileName, so a ProfileName listener already sees the new
        ' settings. Both raise PropertyChanged.
        Settings = newSettings

        Me.ProfileName = loadProfileName

        ___BRDebug.ExitMethod2(DebugMode.AllLevel)
        Return True

    End Function


    ''' <summary>
    ''' List of MediaPlayers
    ''' </summary>
    ReadOnly Property MediaPlayers As MediaPlayers = New MediaPlayers

    ''' <summary>
    ''' This indicates, whether the players are local or remote
    ''' </summary>
    <Flags>
    Public Enum PlayerTypeEnum
        ''' <summary>
        ''' Flags enum with aliases. SmoothStream and ForSmoothStreamPreview equal Local (1), and
        ''' Remote and RemoteMediaEngineClient equal RemoteEngine (2), so Select Case on the base
        ''' values also matches the aliases.
        ''' </summary>
        <Description("Local")> Local = 1
        <Description("Remote Engine")> RemoteEngine = 2
        ''' <summary>Local players play through SmoothStream.</summary>
        <Description("Local")> SmoothStream = Local
        <Description("Local")> ForSmoothStreamPreview = Local
        <Description("Remote Engine")> Remote = RemoteEngine
        <Description("Remote Engine")> RemoteMediaEngineClient = RemoteEngine
    End Enum

    Private _PlayersType As PlayerTypeEnum
    ''' <summary>
    ''' The setter is private: only CreatePlayersAsync changes it, and it does so before any players
    ''' are created or any connection is attempted.
    ''' </summary>
    Public Property PlayersType As PlayerTypeEnum
        Get
            Return _PlayersType

        End Get
        Private Set(value As PlayerTypeEnum)
            If Not _PlayersType.Equals(value) Then
                _PlayersType = value
                NotifyPropertyChanged("PlayersType")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Handlers are attached only when the collection accepts the player, so a rejected or
    ''' duplicate entry never gets subscribed. Local players also feed play logs through their extra
    ''' event. RemovePlayer detaches exactly the same set of handlers.
    ''' </summary>
    Private Sub AddPlayer(playerindex As Integer, player As MediaPlayerBase)

        If player Is Nothing Then Return

        If Not _MediaPlayers.AddPlayer(playerindex, player) Then
            Return
        End If

        AddHandler player.PreviewActionEvent, AddressOf MediaPlayerPreviewActionEventHandler
        AddHandler player.ActionEvent, AddressOf MediaPlayerActionEventHandler

        If TypeOf player Is MediaPlayerLocal Then
            Dim localPlayer As MediaPlayerLocal = CType(player, MediaPlayerLocal)
            AddHandler localPlayer.ItemPlayLogAvailableEvent, AddressOf MediaPlayersItemPlayLogAvailableEventHandler
        End If

    End Sub
    ''' <summary>
    ''' The player is looked up before removal so its handlers can be detached first. After that,
    ''' the engine no longer receives its events even if other code still holds the object. A lookup
    ''' that yields Nothing ends the call.
    ''' </summary>
    Private Sub RemovePlayer(playerindex As Integer)

        Dim player As MediaPlayerBase
        player = _MediaPlayers.Players(playerindex)
        If player Is Nothing Then Return

        RemoveHandler player.PreviewActionEvent, AddressOf MediaPlayerPreviewActionEventHandler
        RemoveHandler player.ActionEvent, AddressOf MediaPlayerActionEventHandler

        If TypeOf player Is MediaPlayerLocal Then
            Dim localPlayer As MediaPlayerLocal = CType(player, MediaPlayerLocal)
            RemoveHandler localPlayer.ItemPlayLogAvailableEvent, AddressOf MediaPlayersItemPlayLogAvailableEventHandler
        End If

        _MediaPlayers.RemovePlayer(playerindex)

    End Sub


    Public Event PreviewActionEvent(sender As MediaEngine, player As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)

    ''' <summary>
    ''' A straight relay: the engine becomes the sender, and the original player travels as a
    ''' separate argument.
    ''' </summary>
    Private Sub MediaPlayerPreviewActionEventHandler(ByVal sender As MediaPlayerBase, ByVal e As MediaPlayerState.PlayerEventArgs)
        'Catch the event from the Local or Remote Player objects, and repost the event
        RaiseEvent PreviewActionEvent(Me, sender, e)
    End Sub

    Public Event ActionEvent(sender As MediaEngine, player As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)

    ''' <summary>
    ''' On Closing, the total count is always raised atomically. Per-type counts and durations skip
    ''' players in PreviewMode, so the total can exceed the sum of the per-type counts. For example,
    ''' two non-preview Music closings add 2 to that type's count and the sum of both
    ''' PlayedTimeReported values to its duration. Any exception in the tally is swallowed so that
    ''' the event is still republished.
    ''' </summary>
    Private Sub MediaPlayerActionEventHandler(sender As MediaPlayerBase, e As MediaPlayerState.PlayerEventArgs)

        If e IsNot Nothing Then
            Select Case e.Action
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closing

                    'Increment our number of items played
                    Threading.Interlocked.Increment(_MediaItemsPlayedCount)

                    Try
                        If e.MediaItem IsNot Nothing AndAlso
                            Not sender.PreviewMode Then

                            'Increment the count by media item type
                            If _MediaItemsByTypePlayedCount.ContainsKey(e.MediaItem.ItemType) Then
                                _MediaItemsByTypePlayedCount(e.MediaItem.ItemType) += 1
                            Else
                                _MediaItemsByTypePlayedCount.TryAdd(e.MediaItem.ItemType, 1)
                            End If

                            'And add the duration played
                            If sender IsNot Nothing AndAlso sender.State IsNot Nothing Then
                                If _MediaItemsByTypePlayedDuration.ContainsKey(e.MediaItem.ItemType) Then
                                    _MediaItemsByTypePlayedDuration(e.MediaItem.ItemType) += sender.State.PlayedTimeReported
                                Else
                                    _MediaItemsByTypePlayedDuration.TryAdd(e.MediaItem.ItemType, sender.State.PlayedTimeReported)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                ' Closed and PlayingListItemFinished do no bookkeeping here. They only reach the
                ' relay below.
                Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed

                Case MediaPlayerState.PlayerEventArgs.ActionEnum.PlayingListItemFinished
            End Select
        End If

        'Publish event upstream 
        RaiseEvent ActionEvent(Me, sender, e)
    End Sub

    ''' <summary>
    ''' A log is kept only if it has a positive duration and a start time past Date.MinValue. VB's
    ''' And evaluates both tests.
    ''' </summary>
    Private Sub MediaPlayersItemPlayLogAvailableEventHandler(playLog As PlayHistory.PlayLogItem)
        If playLog Is Nothing Then Exit Sub

        With playLog
            If .PlayedDuration > TimeSpan.Zero And .StartDateTimeUtc > Date.MinValue Then
                AddLocalPlayLog(playLog)
            End If
        End With
    End Sub

    ''' <summary>
    ''' These handle when the Player Ducking state is changed
    ''' </summary>
    Public Class PlayerDuckingStateChangedArgs : Inherits EventArgs
        ''' <summary>
        ''' Payload for PlayerDuckingStateChanged: the ducked state just stored.
        ''' </summary>
        Public IsDucked As Boolean
    End Class

    Public Event PlayerDuckingStateChanged(sender As MediaEngine, e As PlayerDuckingStateChangedArgs)


    Private _PlayersAreDucked As Boolean

    ''' <summary>
    ''' The setter is private, so SetPlayersDucked is the only way to change it. PropertyChanged
    ''' fires before PlayerDuckingStateChanged.
    ''' </summary>
    Public Property PlayersAreDucked() As Boolean
        Get
            Return _PlayersAreDucked
        End Get
        Private Set(value As Boolean)
            If Not _PlayersAreDucked.Equals(value) Then
                _PlayersAreDucked = value
                NotifyPropertyChanged("PlayersAreDucked")

                RaiseEvent PlayerDuckingStateChanged(Me, New PlayerDuckingStateChangedArgs() With {.IsDucked = _PlayersAreDucked})
            End If
        End Set
    End Property

    ''' <summary>
    ''' The scale factor is duckVolumePercent / 100 when ducking and always 1 when not. For example,
    ''' ducking at 20 gives 0.2, and unducking gives 1 whatever percent is passed. The loop runs
    ''' over a ToList snapshot, so changes to the collection meanwhile cannot break it. The engine
    ''' state and its event are updated only after every player has been set.
    ''' </summary>
    Public Sub SetPlayersDucked(isDucked As Boolean, duckVolumePercent As Double)
        Dim duckVolumeScaleFactor As Double = If(isDucked, duckVolumePercent / 100, 1)

        For Each mediaPlayer As MediaPlayerBase In MediaPlayers.Players.Values.ToList()
            mediaPlayer.DuckedVolumeScaleFactor = duckVolumeScaleFactor
            mediaPlayer.PlayerIsDucked = isDucked
        Next

        ' Update our state
        PlayersAreDucked = isDucked
    End Sub

    ''' <summary>
    ''' List of MediaRecorders.
    ''' Each Recorder can be either (1) local or (2) a remote SignalR client tuned to a remote
    ''' recording agent
    ''' </summary>
    ReadOnly Property MediaRecorders As MediaDevices = New MediaDevices

    ''' <summary>
    ''' The result is stored as a Double, and under VB conversion rules True becomes -1 and False 0.
    ''' Statistics go to the host only when recorder creation succeeded.
    ''' </summary>
    Public Function CreateRecorders(silentMode As Boolean) As Boolean
        Dim result As Boolean = CreateLocalRecorders(silentMode)

        ' Track the local MediaEngine event
        Dim metrics As Dictionary(Of String, Double) = New Dictionary(Of String, Double) From {
            {"result", result}
        }

        _MetricsWatcher.TrackEvent("CreateRecorders", Nothing, metrics)

        ' Send metrics to the MediaEngine host
        If result Then SendMetricsStatistics(GetPropertiesFromPairsArray("reason", "createRecorders"))

        Return result
    End Function

    ''' <summary>
    ''' Every device added here must be a MediaRecorderAudio, because DirectCast throws
    ''' InvalidCastException for any other type. Handlers are attached only after the collection
    ''' accepts the device.
    ''' </summary>
    Private Sub AddRecorder(recorderIndex As Integer, recorderDevice As MediaDeviceBase)

        If recorderDevice Is Nothing Then Exit Sub

        If Not _MediaRecorders.AddDevice(recorderIndex, recorderDevice) Then
            Exit Sub
        End If

        With DirectCast(recorderDevice, MediaRecorderAudio)
            AddHandler .PreviewActionEvent, AddressOf MediaRecorderPreviewActionEventHandler
            AddHandler .ActionEvent, AddressOf MediaRecorderActionEventHandler
        End With

    End Sub
    ''' <summary>
    ''' The handlers are detached inside the With block before the device leaves the collection,
    ''' mirroring AddRecorder.
    ''' </summary>
    Private Sub RemoveRecorder(recorderIndex As Integer)

        Dim recorder As MediaDeviceBase
        recorder = _MediaRecorders.Devices(recorderIndex)
        If recorder Is Nothing Then Exit Sub

        With DirectCast(recorder, MediaRecorderAudio)
            RemoveHandler .PreviewActionEvent, AddressOf MediaRecorderPreviewActionEventHandler
            RemoveHandler .ActionEvent, AddressOf MediaRecorderActionEventHandler

            _MediaRecorders.RemoveDevice(recorderIndex)

        End With

    End Sub


    Public Event PreviewRecorderActionEvent(sender As MediaEngine, recorderDevice As MediaDeviceBase, e As MediaRecorderAudio.RecorderEventArgs)

    ''' <summary>
    ''' A straight relay of the recorder's preview event, with the engine as sender.
    ''' </summary>
    Private Sub MediaRecorderPreviewActionEventHandler(ByVal sender As MediaRecorderAudio, e As MediaRecorderAudio.RecorderEventArgs)
        'Catch the event from the Local or Remote Recorder objects, and repost the event
        RaiseEvent PreviewRecorderActionEvent(Me, sender, e)
    End Sub

    Public Event RecorderActionEvent(sender As MediaEngine, recorderDevice As MediaDeviceBase, e As MediaRecorderAudio.RecorderEventArgs)

    ''' <summary>
    ''' On Closing, the total recorded count rises atomically. Per-type count and RecordedTimeActual
    ''' duration follow, with no preview filter, unlike players. Exceptions are swallowed so the
    ''' relay below still runs.
    ''' </summary>
    Private Sub MediaRecorderActionEventHandler(ByVal sender As MediaRecorderAudio, ByVal e As MediaRecorderAudio.RecorderEventArgs)

        If e IsNot Nothing Then
            Select Case e.Action
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.Closing
                    'Increment our number of items recorded
                    Threading.Interlocked.Increment(_MediaItemsRecordedCount)

                    Try
                        If e.MediaItem IsNot Nothing Then
                            'Increment the recorded count by media item type
                            If _MediaItemsByTypeRecordedCount.ContainsKey(e.MediaItem.ItemType) Then
                                _MediaItemsByTypeRecordedCount(e.MediaItem.ItemType) += 1
                            Else
                                _MediaItemsByTypeRecordedCount.TryAdd(e.MediaItem.ItemType, 1)
                            End If

                            'And add the record duration
                            If sender IsNot Nothing Then
                                If _MediaItemsByTypeRecordedDuration.ContainsKey(e.MediaItem.ItemType) Then
                                    _MediaItemsByTypeRecordedDuration(e.MediaItem.ItemType) += sender.RecordedTimeActual
                                Else
                                    _MediaItemsByTypeRecordedDuration.TryAdd(e.MediaItem.ItemType, sender.RecordedTimeActual)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
            End Select
        End If

        'Publish event upstream 
        RaiseEvent RecorderActionEvent(Me, sender, e)
    End Sub

    ''' <summary>
    ''' Return an available audio player, from the engine's configured playerorder
    ''' </summary>
    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemType As PlayerOrderSettings.ItemTypesEnum) As MediaPlayerBase
        ' These shorter overloads default the minimum status to Closed and do not skip players
        ' that hold a log reference.
        Return GetAvailablePlayerByItemType(mediaContentType, itemType, MediaPlayerState.StatusEnum.Closed, False)
    End Function

    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemTypeSettings As PlayerOrderSettings) As MediaPlayerBase
        Return GetAvailablePlayerByItemType(mediaContentType, itemTypeSettings, MediaPlayerState.StatusEnum.Closed)
    End Function

    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemType As PlayerOrderSettings.ItemTypesEnum, minimumStatus As MediaPlayerState.StatusEnum) As MediaPlayerBase
        Return GetAvailablePlayerByItemType(mediaContentType, itemType, minimumStatus, False)
    End Function

    ''' <summary>
    ''' With settings loaded, the search is limited to the player-order range configured for the
    ''' item type. Without settings, it spans players 1 to NumberPlayers.
    ''' </summary>
    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemType As PlayerOrderSettings.ItemTypesEnum, minimumStatus As MediaPlayerState.StatusEnum, skipPlayersWithLogReference As Boolean) As MediaPlayerBase
        If _Settings IsNot Nothing Then
            Dim sourceEngineTypeSettings As PlayerOrderSettings = _Settings.PlayerOrders.GetByItemType(itemType)
            Return GetAvailablePlayerByItemType(mediaContentType, sourceEngineTypeSettings, minimumStatus, skipPlayersWithLogReference)
        Else
            Return _MediaPlayers.GetAvailablePlayer(mediaContentType, minimumStatus, 1, _MediaPlayers.NumberPlayers, skipPlayersWithLogReference)
        End If
    End Function

    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemTypeSettings As PlayerOrderSettings, minimumStatus As MediaPlayerState.StatusEnum) As MediaPlayerBase
        Return GetAvailablePlayerByItemType(mediaContentType, itemTypeSettings, minimumStatus, False)
    End Function

    ''' <summary>
    ''' A Nothing itemTypeSettings widens the search to every player. Otherwise the configured
    ''' FirstPlayer and LastPlayer are passed on exactly as stored, and
    ''' MediaPlayers.GetAvailablePlayer does the actual choosing.
    ''' </summary>
    Function GetAvailablePlayerByItemType(mediaContentType As MediaContentTypesEnum, itemTypeSettings As PlayerOrderSettings, minimumStatus As MediaPlayerState.StatusEnum, skipPlayersWithLogReference As Boolean) As MediaPlayerBase
        If _MediaPlayers Is Nothing Then Return Nothing

        If itemTypeSettings IsNot Nothing Then
            Return _MediaPlayers.GetAvailablePlayer(mediaContentType, minimumStatus, itemTypeSettings.FirstPlayer, itemTypeSettings.LastPlayer, skipPlayersWithLogReference)
        Else
            Return _MediaPlayers.GetAvailablePlayer(mediaContentType, minimumStatus, 1, _MediaPlayers.NumberPlayers, skipPlayersWithLogReference)
        End If
    End Function

    ''' <summary>
    ''' Returns all the players for a given type
    ''' </summary>
    Function GetPlayersByItemType(mediaContentType As MediaContentTypesEnum, itemType As PlayerOrderSettings.ItemTypesEnum) As List(Of MediaPlayerBase)

        If _MediaPlayers Is Nothing Then Return Nothing

        With _MediaPlayers
            If .Players.Count <= 0 Then Return Nothing

            'Get the source player order setting
            Dim sourceEngineTypeSettings As PlayerOrderSettings = Settings.PlayerOrders.GetByItemType(itemType)
            If sourceEngineTypeSettings Is Nothing Then Return Nothing

            Dim players As New List(Of MediaPlayerBase)
            ' Both ends are passed through ToRange with limits 1 and Players.Count, and the step
            ' direction comes from the raw settings. For example, FirstPlayer 3 and LastPlayer 1
            ' give Step -1 and collect players 3, 2, 1 in that order. Players are looked up by key
            ' p.
            For p = ToRange(sourceEngineTypeSettings.FirstPlayer, 1, .Players.Count) To ToRange(sourceEngineTypeSettings.LastPlayer, 1, .Players.Count) Step IIf(sourceEngineTypeSettings.FirstPlayer > sourceEngineTypeSettings.LastPlayer, -1, 1)
                players.Add(.Players(p))
            Next p

            Return players
        End With
    End Function


    ''' <summary>
    ''' Get all (or the relevant) playerorder settings for a given itemtype
    ''' </summary>
    Function GetPlayerOrderByItemType(itemType As MyriadItemTypes) As PlayerOrderSettings
        Dim playerOrdersSettings As PlayerOrdersSettings = _Settings.PlayerOrders
        'Does it have a specific playerorder setting?
        Dim playerOrderSettings As PlayerOrderSettings = playerOrdersSettings.GetByItemType(itemType)
        If playerOrderSettings IsNot Nothing Then
            Return playerOrderSettings
        Else
            'Otherwise use the default player order for Media Items
            Return playerOrdersSettings.GetByItemType(PlayerOrderSettings.ItemTypesEnum.LogBasicMediaItem)
        End If
    End Function

    ''' <summary>
    ''' PlayersType is set before the attempt, so it stays changed even if creation fails. A remote
    ''' Success returns True and sends statistics. AlreadyConnected returns True but keeps the
    ''' connect result's details and sends nothing. Any other outcome, including a Nothing result,
    ''' is wrapped as given. Values other than Local and RemoteEngine return False and leave
    ''' PlayersType alone.
    ''' </summary>
    Public Async Function CreatePlayersAsync(playersType As PlayerTypeEnum, silentMode As Boolean) As Task(Of BooleanResult)
        Dim result As BooleanResult

        Select Case playersType
            Case PlayerTypeEnum.Local
                Me.PlayersType = PlayerTypeEnum.Local
                ' Error reporting is the inverse of silentMode.
                result = New BooleanResult(CreateLocalPlayers(Not silentMode))

            Case PlayerTypeEnum.RemoteEngine
                Me.PlayersType = PlayerTypeEnum.RemoteEngine
                Dim connectResult As EnumResult(Of ConnectResultEnum) = Await ConnectToRemoteEngineAsync(silentMode)

                If connectResult?.Result = ConnectResultEnum.Success Then
                    result = BooleanResult.TrueResult()

                    ' Send metrics to the MediaEngine host
                    SendMetricsStatistics(GetPropertiesFromPairsArray("reason", "createPlayers"))
                ElseIf connectResult?.Result = ConnectResultEnum.AlreadyConnected Then
                    result = New BooleanResult(connectResult) With {.Result = True}
                Else
                    result = New BooleanResult(connectResult)
                End If

            Case Else
                result = BooleanResult.FalseResult()
        End Select

        ' Track the MediaEngine event
        Dim metricProps As New Dictionary(Of String, String) From {
            {"result", CStr(result?.Result)},
            {"fullResult", result?.ToString()}
        }

        ' Tracked for every outcome. The result is recorded as text, both as the plain Boolean and
        ' as the full result string.
        _MetricsWatcher.TrackEvent("CreatePlayers", metricProps, Nothing)

        Return result
    End Function

    ''' <summary>
    ''' Players are torn down from the end until the collection is empty. In local mode, a player
    ''' still holding content is closed with source System before it is terminated, and then its
    ''' handlers are detached. An exception ends that collection's loop and is swallowed, so
    ''' recorder teardown and the remote disconnect still run.
    ''' </summary>
    Public Async Function TerminatePlayersAsync() As Task
        If _MediaPlayers IsNot Nothing Then
            Try
                With _MediaPlayers
                    While .Players.Count <> 0
                        Dim player As MediaPlayerBase = .Players(.Players.Count)

                        'Close anything still loaded in a local player
                        If PlayersType = PlayerTypeEnum.Local AndAlso player.State.HasContent Then
                            Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                        End If

                        Await player.TerminatePlayerAsync()
                        player = Nothing

                        ' Removal goes through RemovePlayer so the engine's handlers are detached.
                        ' Without that, the loop condition would never reach zero.
                        RemovePlayer(.Players.Keys.ElementAtOrDefault(.Players.Count - 1))
                    End While
                End With
            Catch ex As Exception

            End Try
        End If

        If _MediaRecorders IsNot Nothing Then
            Try
                With _MediaRecorders
                    While .Devices.Count <> 0
                        Dim recorder As MediaRecorderAudio = CType(.Devices(.Devices.Keys.ElementAtOrDefault(.Devices.Count - 1)), MediaRecorderAudio)

                        ' A recording in progress is abandoned, with source User, before the
                        ' recorder is terminated.
                        If recorder.MediaItem IsNot Nothing Then
                            recorder.AbandonRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.User)
                        End If

                        recorder.TerminateRecorder()
                        recorder = Nothing

                        RemoveRecorder(.Devices.Keys.ElementAtOrDefault(.Devices.Count - 1))
                    End While
                End With
            Catch ex As Exception

            End Try
        End If

        ' Disconnect runs last, but the client object stays assigned, so a later
        ' ConnectToRemoteEngineAsync reuses it instead of creating a new one.
        _RemoteMediaEngineClient?.Disconnect()
    End Function

    ''' <summary>
    ''' This builds one MediaPlayerLocal per configured player, numbered 1 to NumberPlayers, and
    ''' returns True whenever settings exist, including when NumberPlayers is 0 and the loop never
    ''' runs.
    ''' </summary>
    Private Function CreateLocalPlayers(reportErrors As Boolean) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.AllLevel)
        'Check to see if we have a valid settings object
        If _Settings Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "no settings loaded")
            Return False
        End If

        ' The local reference keeps the loop on one settings object while it reads NumberPlayers
        ' and Players.
        Dim settings As MediaEngineSettings = _Settings

        If Not SSDebugModeBeenSet Then
            SSDebugModeBeenSet = True
            SmoothStreamSettings.Current.DebugMode = settings.SmoothStream.SSDebugMode
        End If

        'Now create each player
        For playerNumber As Integer = 1 To settings.NumberPlayers
            ___BRDebug.Append("creating player " & playerNumber, DebugMode.AllLevel)

            ' The resolver is copied now. Reassigning ResolveMediaLocationAsync later does not
            ' reach players that already exist.
            Dim localPlayer As New MediaPlayerLocal With {
                .ResolveMediaLocationAsync = ResolveMediaLocationAsync
            }

            localPlayer.SetReportErrors(reportErrors)
            ' The player is fully initialised, first as a single player and then as a list player,
            ' before AddPlayer subscribes to its events. Each player number takes its own entry in
            ' settings.Players, and all media types are allowed.
            localPlayer.InitialisePlayer(playerNumber, settings.Players(playerNumber), MediaContentTypesEnum.AllMediaTypes, 100.0F, _Settings.SmoothStream)
            localPlayer.InitialiseListPlayer(reportErrors)

            AddPlayer(playerNumber, localPlayer)
        Next
        settings = Nothing
        ___BRDebug.ExitMethod2(DebugMode.AllLevel)
        Return True

    End Function

    ''' <summary>
    ''' Exactly one recorder, number 1, is created, bound to the device id in
    ''' settings.MediaDevices.RecordAudioUid. The method returns True whenever settings exist.
    ''' </summary>
    Private Function CreateLocalRecorders(silentMode As Boolean) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.AllLevel)
        'Check to see if we have a valid settings object
        If _Settings Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "no settings loaded")
            Return False
        End If

        Dim settings As MediaEngineSettings = _Settings

        If Not SSDebugModeBeenSet Then
            SSDebugModeBeenSet = True
            SmoothStreamSettings.Current.DebugMode = settings.SmoothStream.SSDebugMode
        End If

        'Now create each recorder
        For recorderNumber As Integer = 1 To 1
            ___BRDebug.Append("creating recorder " & recorderNumber, DebugMode.AllLevel)

            Dim localRecorder As New MediaRecorderAudio()
            ' The whole settings object and silentMode are passed to the recorder, and AddRecorder
            ' then subscribes its events.
            localRecorder.InitialiseRecorder(recorderNumber, settings.MediaDevices.RecordAudioUid, MediaContentTypesEnum.AllMediaTypes, _Settings, silentMode)

            AddRecorder(recorderNumber, localRecorder)
        Next
        settings = Nothing
        ___BRDebug.ExitMethod2(DebugMode.AllLevel)
        Return True

    End Function

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach automatically to whatever client this field
    ''' holds, including one assigned later.
    ''' </summary>
    Private WithEvents _RemoteMediaEngineClient As MediaEngineRemote

    Public Property RemoteMediaEngineClient As MediaEngineRemote
        Get
            Return _RemoteMediaEngineClient
        End Get
        Private Set(value As MediaEngineRemote)
            ' Same guard as the other reference-typed properties: the first assignment always
            ' notifies.
            If _RemoteMediaEngineClient Is Nothing OrElse Not _RemoteMediaEngineClient.Equals(value) Then
                _RemoteMediaEngineClient = value
                NotifyPropertyChanged("RemoteMediaEngineClient")
            End If
        End Set
    End Property

    Public Event EngineConnectedEvent(mediaEngine As MediaEngine, engineType As PlayerTypeEnum)
    ''' <summary>
    ''' Relayed with RemoteEngine as the engine type, since only the remote client raises this.
    ''' </summary>
    Private Sub _RemoteMediaEngineClient_ConnectedEvent(sender As MediaEngineRemote, e As EventArgs) Handles _RemoteMediaEngineClient.ConnectedEvent
        RaiseEvent EngineConnectedEvent(Me, PlayerTypeEnum.RemoteEngine)
    End Sub

    Public Event EngineMediaPlayersConfigurationUpdatedEvent(sender As MediaEngine, e As EventArgs)

    ''' <summary>
    ''' The remote configuration becomes the engine's own. Its InstanceGuid is adopted first. Then
    ''' every current player is removed through RemovePlayer, over a snapshot of the keys, and the
    ''' remote players are added under their Reference numbers.
    ''' </summary>
    Private Sub _RemoteMediaEngineClient_MediaPlayersConfigurationUpdatedEvent(sender As MediaEngineRemote, e As EventArgs) Handles _RemoteMediaEngineClient.MediaPlayersConfigurationUpdatedEvent
        InstanceGuid = _RemoteMediaEngineClient.InstanceGuid

        Dim updatedMediaPlayers As MediaPlayers = _RemoteMediaEngineClient.RemoteMediaPlayers
        If updatedMediaPlayers IsNot Nothing Then
            'Now delete the current players
            For Each playerReference As Integer In MediaPlayers.Players.Keys.ToList()
                RemovePlayer(playerReference)
            Next

            'Now add the new players
            For Each mediaPlayer As MediaPlayerBase In updatedMediaPlayers.Players.Values
                AddPlayer(mediaPlayer.Reference, mediaPlayer)
            Next
        End If

        ' Only Players, NumberPlayers and PlayerOrders are copied into the existing _Settings, so
        ' it must already be loaded. NumberPlayers is recalculated from the incoming list, so it
        ' always matches Players.
        Dim updatedSettings As MediaEngineSettings = _RemoteMediaEngineClient.MediaEngineSettings
        If updatedSettings IsNot Nothing Then
            'Swap the settings here as required
            With updatedSettings
                _Settings.Players = .Players
                _Settings.NumberPlayers = .Players.Count
                _Settings.PlayerOrders = .PlayerOrders
            End With
        End If

        ' Raised after the swap, so listeners see the new players and orders.
        RaiseEvent EngineMediaPlayersConfigurationUpdatedEvent(Me, e)

    End Sub

    Public Event EngineDisconnectedEvent(mediaEngine As MediaEngine, engineType As PlayerTypeEnum)

    Private Sub _RemoteMediaEngineClient_DisconnectedEvent(sender As MediaEngineRemote, e As EventArgs) Handles _RemoteMediaEngineClient.DisconnectedEvent
        RaiseEvent EngineDisconnectedEvent(Me, PlayerTypeEnum.RemoteEngine)
    End Sub

    ''' <summary>
    ''' Remote logs are appended under the same lock as local ones, with no 1024-entry trimming
    ''' here. Restarting the one-shot timer means one notification 250 ms later rather than one per
    ''' item.
    ''' </summary>
    Private Sub _RemoteMediaEngineClient_PlayLogsAvailableEvent(remotePlayLogs As List(Of PlayHistory.PlayLogItem)) Handles _RemoteMediaEngineClient.PlayLogsAvailableEvent
        ___BRDebug.EnterMethod2(DebugMode.AllLevel, "RemotePlaylogs available: " & If(remotePlayLogs Is Nothing, "nothing", remotePlayLogs.Count))

        If remotePlayLogs Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "No remote playlogs passed in")
            Return
        End If

        SyncLock PlayLogs
            For Each playitem As PlayHistory.PlayLogItem In remotePlayLogs
                PlayLogs.Add(playitem)
            Next

            _PlayLogNotifyTimer.AutoReset = False
            _PlayLogNotifyTimer.Start()

        End SyncLock
        ___BRDebug.ExitMethod2(DebugMode.AllLevel)

    End Sub

    ''' <summary>
    ''' The default address has no port, so ConnectToRemoteEngineAsync appends the default port for
    ''' the engine type.
    ''' </summary>
    Private _RemoteEngineAddress As String = "localhost"

    Public Property RemoteEngineAddress As String
        Get
            Return _RemoteEngineAddress
        End Get
        Set(value As String)
            If _RemoteEngineAddress Is Nothing OrElse Not _RemoteEngineAddress.Equals(value) Then
                _RemoteEngineAddress = value
                NotifyPropertyChanged("RemoteEngineAddress")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grpc is the default transport. It selects both the client type and the default port.
    ''' </summary>
    Private _RemoteEngineType As MediaEngineRemote.EngineTypeEnum = MediaEngineRemote.EngineTypeEnum.Grpc

    Public Property RemoteEngineType As MediaEngineRemote.EngineTypeEnum
        Get
            Return _RemoteEngineType
        End Get
        Set(value As MediaEngineRemote.EngineTypeEnum)
            If Not _RemoteEngineType.Equals(value) Then
                _RemoteEngineType = value
                NotifyPropertyChanged("RemoteEngineType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One client is created on first use and reused afterwards. ApplicationGuid is generated only
    ''' if still empty, so repeated connections from this engine present the same
    ''' ConnectionReference. The caller receives the result either way. Only the trace message
    ''' differs between success and failure.
    ''' </summary>
    Private Async Function ConnectToRemoteEngineAsync(silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
        ___BRDebug.EnterMethod2(DebugMode.AllLevel)

        If _RemoteMediaEngineClient Is Nothing Then
            ___BRDebug.Append("Creating new MediaEngineHost Client", DebugMode.AllLevel)
            RemoteMediaEngineClient = New MediaEngineRemote(RemoteEngineType) With {
                .ResolveMediaLocationAsync = ResolveMediaLocationAsync
            }
        End If

        Dim remoteClient As MediaEngineRemote = _RemoteMediaEngineClient

        If ApplicationGuid.Equals(Guid.Empty) Then
            ApplicationGuid = Guid.NewGuid()
        End If
        remoteClient.ConnectionReference = ApplicationGuid.ToString()

        'Add the default port if none was given
        Dim address As String = RemoteEngineAddress
        ' A colon anywhere counts as an explicit port. For example, "localhost" with Grpc becomes
        ' "localhost:9181" and with SignalR "localhost:9180", while "studio:5000" is used
        ' unchanged. Any other engine type gets no port added.
        If address.IndexOf(":", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            Select Case RemoteEngineType
                Case MediaEngineRemote.EngineTypeEnum.SignalR
                    address = address & ":" & ToInvariantString(9180)
                Case MediaEngineRemote.EngineTypeEnum.Grpc
                    address = address & ":" & ToInvariantString(9181)
            End Select
        End If

        ' The client raises ConnectedEvent and MediaPlayersConfigurationUpdatedEvent, which the
        ' handlers above use to fill MediaPlayers.
        Dim result As EnumResult(Of ConnectResultEnum) = Await remoteClient.ConnectAsync(address, silentMode)

        If result IsNot Nothing AndAlso result.Result = ConnectResultEnum.Success Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "OK")
            Return result
        End If

        ___BRDebug.ExitMethod2(DebugMode.AllLevel, "less than successful, " & result?.ToString())
        Return result
    End Function

#End Region

#Region "MediaEngine Playlogs"

    ''' <summary>
    ''' The list object doubles as the lock for every read and write in this region. Callers that
    ''' touch PlayLogs directly should lock on it too.
    ''' </summary>
    Private _PlayLogs As New List(Of PlayHistory.PlayLogItem)
    Public ReadOnly Property PlayLogs As List(Of PlayHistory.PlayLogItem)
        Get
            Return _PlayLogs

        End Get
    End Property

    ''' <summary>
    ''' Logs are appended under the lock and the oldest are dropped, so after each add the list
    ''' holds at most 1023 entries. For example, 1023 entries plus one new log makes 1024, and one
    ''' removal brings it back to 1023.
    ''' </summary>
    Public Sub AddLocalPlayLog(playLog As PlayHistory.PlayLogItem)
        ___BRDebug.EnterMethod2(DebugMode.AllLevel, "Playlog: " & If(playLog Is Nothing, "nothing", playLog.MediaId))
        If playLog Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.AllLevel, "No play log passed in")
            Return
        End If

        SyncLock PlayLogs
            PlayLogs.Add(playLog)

            'Keep the play log history under 1024 entries
            While PlayLogs.Count >= 1024
                PlayLogs.RemoveAt(0)
            End While

            ' The timer field is created with the instance, so normally this path is taken and
            ' bursts of logs produce one event. The direct raise below happens inside the lock.
            If _PlayLogNotifyTimer IsNot Nothing Then
                Try
                    _PlayLogNotifyTimer.AutoReset = False
                    _PlayLogNotifyTimer.Start()
                Catch ex As Exception

                End Try
            Else
                Try
                    If PlayLogs.Count > 0 Then
                        RaiseEvent NewPlayLogsAvailableEvent(Me, New NewPlayLogsAvailableEventArgs(PlayLogs.Count))
                    End If
                Catch ex As Exception

                End Try

            End If
        End SyncLock

        ___BRDebug.ExitMethod2(DebugMode.AllLevel)

    End Sub

    ''' <summary>
    ''' The timer has a 250 ms interval and is set to fire once on each start. It has no
    ''' SynchronizingObject, so Elapsed, and therefore NewPlayLogsAvailableEvent, runs on a
    ''' thread-pool thread.
    ''' </summary>
    Private WithEvents _PlayLogNotifyTimer As Timers.Timer = New Timers.Timer(250)

    Private Sub _PlayLogNotifyTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) _
        Handles _PlayLogNotifyTimer.Elapsed
        ' Nothing is raised when the list is empty, for instance after GetPlayLogs(True) emptied
        ' it before the timer fired.
        If PlayLogs.Count > 0 Then RaiseEvent NewPlayLogsAvailableEvent(Me, New NewPlayLogsAvailableEventArgs(PlayLogs.Count))
    End Sub

    ''' <summary>
    ''' Event payload that carries only how many logs are waiting, not the logs themselves. Callers
    ''' fetch those through GetPlayLogs.
    ''' </summary>
    Public NotInheritable Class NewPlayLogsAvailableEventArgs : Inherits EventArgs
        Public Sub New(ByRef playLogsCount As Integer)
            Count = playLogsCount
        End Sub
        Public Count As Integer
    End Class
    Public Event NewPlayLogsAvailableEvent(sender As MediaEngine, e As NewPlayLogsAvailableEventArgs)

    ''' <summary>
    ''' The copy is made before the optional clear, so the caller gets exactly the entries removed.
    ''' Returning inside SyncLock still releases the lock.
    ''' </summary>
    Public Function GetPlayLogs(clearPlayLogCache As Boolean) As List(Of PlayHistory.PlayLogItem)
        SyncLock PlayLogs
            Dim playCopy As List(Of PlayHistory.PlayLogItem) = New List(Of PlayHistory.PlayLogItem)(PlayLogs)
            If clearPlayLogCache Then PlayLogs.Clear()

            Return playCopy

        End SyncLock
    End Function

#End Region

#Region "License Checking"

    ''' <summary>
    ''' Product name passed to the evaluation and licence-install dialogs in the constructor.
    ''' </summary>
    Private Const PRODUCT_NAME As String = "BR.MyriadMediaEngineCore5"
    ''' <summary>
    ''' Shared across instances, so the runtime unlicensed message appears at most once per process.
    ''' </summary>
    Private Shared _licenseChecked As Boolean = False
    ''' <summary>
    ''' Remembers the last designer context handled, so another instance created in that same
    ''' context does not show the dialogs again.
    ''' </summary>
    Private Shared _lastDesignContext As LicenseContext

#End Region

    ''' <summary>
    ''' At design time, an unlicensed component in a new designer context shows the evaluation
    ''' dialog in a loop. Cancel throws LicenseException so the hosting form cannot be created,
    ''' Evaluation leaves the loop, and RequestLicense shows the install form, repeating while it
    ''' returns Nothing. At run time, an unlicensed first instance shows an error message box, and
    ''' construction then continues.
    ''' </summary>
    Public Sub New()

        If LicenseManager.CurrentContext.UsageMode = LicenseUsageMode.Designtime Then
            'We are in design time.

            'are we already licensed or are we seeing another instance of
            'this component instantiated by the designer?
            If Not LicenseManager.IsLicensed(GetType(MediaEngine)) AndAlso LicenseManager.CurrentContext IsNot _lastDesignContext Then

                Dim workLicense As EncryptedLicense = Nothing

                'was the control dropped on a form to activate it?
                'it was dropped, so now activate it.
                'ReSharper disable once ConditionIsAlwaysTrueOrFalse
                While workLicense Is Nothing
                    Dim monitor = New RegistryEvaluationMonitor("ME6EvaluationPassword")
                    Dim evalModalResult = New EvaluationDialog(monitor, PRODUCT_NAME).ShowDialog()

                    If evalModalResult = EvaluationDialogResult.Cancel Then
                        'They choose to exit the application
                        'throw a license exception so that the
                        'form that hosts this control is no longer creatable
                        Throw New LicenseException(GetType(MediaEngine), Me, "GaldeLio NE Component Not Licensed")
                    ElseIf evalModalResult = EvaluationDialogResult.Evaluation Then
                        'They chose the evaluation period of 30 days to get a "real" license
                        Exit While
                    ElseIf evalModalResult = EvaluationDialogResult.RequestLicense Then
                        'provide user with the correct instructions for getting a "real" license
                        Dim requestForm As EncryptedLicenseInstallForm = New EncryptedLicenseInstallForm()

                        'pass in the name of the product we are activating so that the license
                        'key picked is specific for the product
                        workLicense = requestForm.ShowDialog(New MediaEngineLicenseProvider(), workLicense, PRODUCT_NAME)

                    End If
                End While

                'save the last context we processed
                _lastDesignContext = LicenseManager.CurrentContext
            End If

        Else
            'When running the control, check the redistributable RTF license.
            If Not _licenseChecked AndAlso Not LicenseManager.IsLicensed(GetType(MediaEngine)) Then
                System.Windows.MessageBox.Show(My.Resources.MediaResources.AppWasCreatedUsingUnlicensedVersionGaldeLioMediaEngineText,
                                Localisation.My.Resources.GeneralResources.UnlicensedApplicationText, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End If
        End If

        ' Set in both modes once the first instance has finished, which suppresses the runtime
        ' check for all later instances.
        _licenseChecked = True
    End Sub

    ''' <summary>
    ''' Send all relevant metrics about the players and recorders of the Media Engine
    ''' </summary>
    Public Sub SendMetricsStatistics(sharedProps As Dictionary(Of String, String))

        With MediaPlayers
            'Gather stats
            Dim metricProps As New Dictionary(Of String, String)(sharedProps) From {
                    {"playersType", PlayersType.EnumName},
                    {"smxVersion", SMXVersion.EnumName}
                }

            Dim metricMetrics As New Dictionary(Of String, Double) From {
                    {"playersCount", .Players.Count}
                }

            'How many players of each type do we have?
            Dim playerTypeCounts = _Settings.PlayerOrders.MediaTypes.Select(Function(p) New With {
                                                                                .order = If(p.FirstPlayer > p.LastPlayer, "Descending", "Ascending"),
                                                                                .playerType = p.ItemType
                                                                            }
                                                                            )

            For Each playerType In playerTypeCounts
                metricProps.Add(String.Format("playerOrder.{0}", playerType.playerType.EnumName), playerType.order)
            Next

            ' Players are grouped by DeviceContentType, and each group adds one count metric. For
            ' example, three players of one content type give playerTypeCount.<type> = 3.
            Dim playerTypesCount = .Players.Values.GroupBy(Function(p) p.DeviceContentType, Function(p) p, Function(dType, a) New With {.dType = dType, .Group = a}).Select(Function(a) New With {.playerType = a.dType, .playerCount = a.Group.Count})
            For Each ptc In playerTypesCount
                metricMetrics.Add(String.Format("playerTypeCount.{0}", ptc.playerType.EnumName), ptc.playerCount)
            Next

            ' Only the first player in the dictionary's enumeration order is sampled. Its device
            ' name is recorded only when it is a local player wrapping a MediaPlayerAudio, with ""
            ' when there is no smooth player.
            Dim playerExample = .Players.Values.FirstOrDefault()
            If TypeOf playerExample Is MediaPlayerLocal Then
                Dim localPlayer = CType(playerExample, MediaPlayerLocal)
                If TypeOf localPlayer.SinglePlayer Is MediaPlayerAudio Then
                    Dim singleAudioPlayer = CType(localPlayer.SinglePlayer, MediaPlayerAudio)
                    metricProps("firstSoundDeviceName") = If(singleAudioPlayer.SmoothPlayer?.DeviceName, "")
                    singleAudioPlayer = Nothing
                End If
                localPlayer = Nothing
            End If

            'Track host event with metric values and properties
            _MetricsWatcher.TrackEvent("MediaPlayers.Statistics", metricProps, metricMetrics)
        End With

        With MediaRecorders
            'Track host event + properties in a single call
            Dim metricProps As New Dictionary(Of String, String)(sharedProps) From {
                    {"recordersType", PlayersType.EnumName}
                }

            Dim metricMetrics As New Dictionary(Of String, Double) From {
                    {"recordersCount", .Devices.Count}
                }

            'How many recorders do we have?
            Dim recorderTypesCount = .Devices.Values.GroupBy(Function(p) p.DeviceContentType, Function(p) p, Function(deviceType, a) New With {.deviceType = deviceType, .Group = a}).Select(Function(a) New With {.recorderType = a.deviceType, .recorderCount = a.Group.Count})
            For Each ptc In recorderTypesCount
                metricMetrics.Add(String.Format("recorderTypeCount.{0}", ptc.recorderType.EnumName), ptc.recorderCount)
            Next

            'Track host event with metric values and properties
            _MetricsWatcher.TrackEvent("MediaRecorders.Statistics", metricProps, metricMetrics)
        End With

    End Sub

#Region "MediaEngine Statistics"

    ''' <summary>
    ''' These counters accumulate from construction or from the last SendMetrics(True). The event
    ''' handlers above write them, and SendMetrics reads and resets them.
    ''' </summary>
    Private _MediaItemsPlayedCount As Integer = 0
    Private ReadOnly _MediaItemsByTypePlayedCount As ConcurrentDictionary(
        Of MyriadItemTypes, Integer) = New ConcurrentDictionary(Of MyriadItemTypes, Integer)
    Private ReadOnly _MediaItemsByTypePlayedDuration As ConcurrentDictionary(
        Of MyriadItemTypes, TimeSpan) = New ConcurrentDictionary(Of MyriadItemTypes, TimeSpan)
    Private _MediaItemsRecordedCount As Integer = 0
    Private ReadOnly _MediaItemsByTypeRecordedCount As ConcurrentDictionary(
        Of MyriadItemTypes, Integer) = New ConcurrentDictionary(Of MyriadItemTypes, Integer)
    Private ReadOnly _MediaItemsByTypeRecordedDuration As ConcurrentDictionary(
        Of MyriadItemTypes, TimeSpan) = New ConcurrentDictionary(Of MyriadItemTypes, TimeSpan)

    ''' <summary>
    ''' Per-type values are sent without sharedProps, and the totals with them. Durations are sent
    ''' in milliseconds. The duration total is the sum of the per-type durations. For example,
    ''' 60,000 ms of one type and 30,000 ms of another give ItemsPlayedDuration 90,000. The played
    ''' count total comes from the separate counter, which also includes preview plays.
    ''' </summary>
    Public Sub SendMetrics(clearCounters As Boolean, sharedProps As Dictionary(Of String, String))
        'Handle Media Items played by Type and duration

        Dim allPlayedDuration As TimeSpan
        For Each i As KeyValuePair(Of MyriadItemTypes, Integer) In _MediaItemsByTypePlayedCount
            _MetricsWatcher.TrackMetric(String.Format("ItemsPlayedCount.{0}", i.Key.EnumName), i.Value)
        Next
        _MetricsWatcher.TrackMetric("ItemsPlayedCount", _MediaItemsPlayedCount, sharedProps)

        For Each i As KeyValuePair(Of MyriadItemTypes, TimeSpan) In _MediaItemsByTypePlayedDuration
            _MetricsWatcher.TrackMetric(String.Format("ItemsPlayedDuration.{0}", i.Key.EnumName), i.Value.TotalMilliseconds)
            allPlayedDuration += i.Value
        Next
        _MetricsWatcher.TrackMetric("ItemsPlayedDuration", allPlayedDuration.TotalMilliseconds, sharedProps)


        'Handle Media Items recorded by Type and duration
        For Each i As KeyValuePair(Of MyriadItemTypes, Integer) In _MediaItemsByTypeRecordedCount
            _MetricsWatcher.TrackMetric(String.Format("ItemsRecordedCount.{0}", i.Key.EnumName), i.Value)
        Next
        _MetricsWatcher.TrackMetric("ItemsRecordedCount", _MediaItemsRecordedCount, sharedProps)

        ' A Dim without an initialiser starts at TimeSpan.Zero, so with no recordings the total
        ' sent is 0.
        Dim allRecordedDuration As TimeSpan
        For Each i As KeyValuePair(Of MyriadItemTypes, TimeSpan) In _MediaItemsByTypeRecordedDuration
            _MetricsWatcher.TrackMetric(String.Format("ItemsRecordedDuration.{0}", i.Key.EnumName), i.Value.TotalMilliseconds)
            allRecordedDuration += i.Value
        Next
        _MetricsWatcher.TrackMetric("ItemsRecordedDuration", allRecordedDuration.TotalMilliseconds, sharedProps)

        ' Reset happens only after everything has been sent. Interlocked.Exchange zeroes the
        ' totals atomically, and the dictionaries are emptied so that each item type starts again
        ' from nothing.
        If clearCounters Then
            Threading.Interlocked.Exchange(_MediaItemsPlayedCount, 0)
            _MediaItemsByTypePlayedCount.Clear()
            _MediaItemsByTypePlayedDuration.Clear()
            Threading.Interlocked.Exchange(_MediaItemsRecordedCount, 0)
            _MediaItemsByTypeRecordedCount.Clear()
            _MediaItemsByTypeRecordedDuration.Clear()
        End If

    End Sub

#End Region

End Class

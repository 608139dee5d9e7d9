Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication

''' <summary>
''' What the playout's windows share: whether a log hour or item may be edited, view items for log
''' items, the log clipboard, cueing a media item in a free player and setting up replication with
''' a remote database (by its profile) or a Remote Edit Server.
''' </summary>
Public Class PlayoutCoreShared

    ''' <summary>
    ''' The screen shape a layout was made for.
    ''' </summary>
    Public Enum ScreenAspectRatioEnum
        Undefined = 0
    End Enum

    ''' <summary>
    ''' CanEdit is 0, so a result tested as a Boolean is True when the hour cannot be edited.
    ''' </summary>
    Public Enum CanEditHourResultEnum
        CanEdit = 0
        Ok = CanEdit
        _CanEdit = CanEdit
        NoLog = 1
        HourHasPlayed = 2
        HourLocked = 3
    End Enum

#Region "Editing"

    ''' <summary>
    ''' An hour may be edited while it is not wholly in the past and its hour start is not locked.
    ''' </summary>
    Public Shared Function CanEditHourResult(log As ILog, hourUtc As Date, showMessage As Boolean) As CanEditHourResultEnum
        Dim result As CanEditHourResultEnum = CanEditHourResultEnum.CanEdit
        Dim hourStartUtc As Date = hourUtc.Date.AddHours(hourUtc.Hour)
        If log Is Nothing Then
            result = CanEditHourResultEnum.NoLog
        ElseIf hourStartUtc.AddHours(1) <= Date.UtcNow Then
            result = CanEditHourResultEnum.HourHasPlayed
        Else
            Dim hourStart As ILog.HourStartItem = log.ReadHourStartItem(hourStartUtc, True)
            If hourStart IsNot Nothing AndAlso (hourStart.HourFlags And LogItemFlagsEnum.Locked) <> 0 Then result = CanEditHourResultEnum.HourLocked
        End If
        If showMessage AndAlso result <> CanEditHourResultEnum.CanEdit AndAlso result <> CanEditHourResultEnum.NoLog Then
            MessageBox.Show(If(result = CanEditHourResultEnum.HourLocked, "This log hour is locked and cannot be edited.", "This log hour has played and cannot be edited."),
                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
        Return result
    End Function

    ''' <summary>
    ''' A log item may be edited while it is neither locked nor played, and, when asked, its hour may
    ''' be edited.
    ''' </summary>
    Public Shared Function IsLogItemEditable(item As LogItem, log As ILog, checkHour As Boolean, silentMode As Boolean) As Boolean
        If item Is Nothing Then Return False
        If (item.ItemFlags And LogItemFlagsEnum.Locked) <> 0 OrElse item.HasPlayed Then Return False
        If checkHour AndAlso CanEditHourResult(log, item.SequenceBaseDateTimeUtc, Not silentMode) <> CanEditHourResultEnum.CanEdit Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The view of a log item, with the category of its media item for the station's attributes.
    ''' </summary>
    Public Shared Function GetNewViewItem(database As MyriadDatabaseBase, itemTypeDetails As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass),
                                          item As LogItem, attributesStationId As Integer) As QaeLogItemViewModel
        Dim viewItem As New QaeLogItemViewModel(itemTypeDetails) With {.LogItem = item, .AttributesStationId = attributesStationId}
        If database IsNot Nothing AndAlso item?.MediaItem IsNot Nothing AndAlso viewItem.CategoryNumber > 0 Then
            viewItem.CategoryAttribute = database.GetStationAttribute(attributesStationId, item.MediaItem.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, viewItem.CategoryNumber)
        End If
        Return viewItem
    End Function

#End Region

#Region "Clipboard"

    ''' <summary>
    ''' The log items last copied, for pasting into a log.
    ''' </summary>
    Public Class MyriadClipboard
        Private ReadOnly _LogItems As New List(Of LogItem)

        Public ReadOnly Property LogItems As List(Of LogItem)
            Get
                Return _LogItems.ToList()
            End Get
        End Property

        Public ReadOnly Property HasLogItems As Boolean
            Get
                Return _LogItems.Count > 0
            End Get
        End Property

        Public Sub SetLogItems(items As IEnumerable(Of LogItem))
            _LogItems.Clear()
            If items IsNot Nothing Then _LogItems.AddRange(items)
        End Sub

        Public Sub ClearData()
            _LogItems.Clear()
        End Sub
    End Class

    Public Shared ReadOnly Property Clipboard As New MyriadClipboard

#End Region

#Region "Cueing"

    ''' <summary>
    ''' Cues the item (whole, or its extro or hook as the mode asks) in the player asked for, or in a
    ''' free one of the engine; the player, or Nothing when none is free or the cue fails.
    ''' </summary>
    Public Shared Async Function QuickCueMediaItemAsync(params As QuickPlayParams, silentMode As Boolean) As Task(Of MediaPlayerBase)
        If params?.Item Is Nothing OrElse params.MediaEngine Is Nothing Then Return Nothing
        Dim player As MediaPlayerBase = Nothing
        If params.ForcePlayerIndex > 0 Then
            params.MediaEngine.MediaPlayers.Players.TryGetValue(params.ForcePlayerIndex, player)
        Else
            player = params.MediaEngine.GetAvailablePlayerByItemType(params.Item.ContentType, params.PlayerItemTypeOrder)
        End If
        If player Is Nothing Then
            If Not silentMode Then MessageBox.Show(My.Resources.CommandResources.PlayerNoAvailablePlayersText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return Nothing
        End If
        Dim cued As Boolean
        Select Case params.PlayMode
            Case QuickPlayMediaModeEnum.Extro
                cued = Await player.CueItemSegmentAsync(params.Item, params.Item.Extro, MediaPlayerState.SegmentTypeEnum.Extro)
            Case QuickPlayMediaModeEnum.Hook
                cued = Await player.CueItemSegmentAsync(params.Item, params.Item.Hook, MediaPlayerState.SegmentTypeEnum.Hook)
            Case Else
                cued = Await player.CueItemAsync(params.Item)
        End Select
        If Not cued Then Return Nothing
        Return player
    End Function

    Public Shared Function QuickCueMediaItemAsync(mediaItem As MediaItem,
                                                  Optional playMode As QuickPlayMediaModeEnum = QuickPlayMediaModeEnum.FullItem,
                                                  Optional source As MediaEngCoreShared.PlayMediaSourceEnum = MediaEngCoreShared.PlayMediaSourceEnum.MediaList,
                                                  Optional playerOrder As PlayerOrderSettings.ItemTypesEnum = PlayerOrderSettings.ItemTypesEnum.Unknown,
                                                  Optional engine As MediaEngine = Nothing,
                                                  Optional database As MyriadDatabaseBase = Nothing,
                                                  Optional silentMode As Boolean = False) As Task(Of MediaPlayerBase)
        Return QuickCueMediaItemAsync(New QuickPlayParams(mediaItem, playMode, source, playerOrder, engine, database, 0), silentMode)
    End Function

#End Region

#Region "Replication"

    ''' <summary>
    ''' Opens the database of a profile on another computer as a replication partner: the profile's
    ''' directory first, where the settings' user must log in, then its database.
    ''' </summary>
    Public Shared Async Function PrepareRemoteProfileMyriadDatabasePartnerAsync(details As RemoteDatabaseSettings, productInfo As ProductInfo, progress As ProgressClass,
                                                                             watcher As Object, ct As CancellationToken, silentMode As Boolean) As Task(Of ObjectResult(Of IReplicationPartner))
        Try
            progress?.AddAction(details.ProfileName)
            Dim profileSettings As New SharedSettings
            If CInt(profileSettings.LoadProfile(details.ProfileName, False, SharedSettings.LoadProfileReportingLevelFlags.All)) <> -1 Then
                Return New ObjectResult(Of IReplicationPartner)(String.Format(My.Resources.PlayoutStringResources.MyriadDatabase0CouldNotBeOpenedText, details.ProfileName))
            End If

            Dim remoteDirectory As New DirectoryDatabase(productInfo)
            remoteDirectory.LoadProfile(details.ProfileName, silentMode)
            remoteDirectory.SqlConnectionSettings = New SqlConnectionSettings(profileSettings.FileLocations.SqlConnectionSettings.ConnectionString)
            If profileSettings.FileLocations.UseCustomDirectoryName AndAlso Not String.IsNullOrEmpty(profileSettings.FileLocations.CustomDirectoryName) Then
                remoteDirectory.DatabaseName = profileSettings.FileLocations.CustomDirectoryName
            End If
            If Not Await remoteDirectory.OpenDefaultDatabaseAsync(False, silentMode) Then
                Return New ObjectResult(Of IReplicationPartner)(MyriadDatabaseCore6.My.Resources.DatabaseResources.DirectoryDatabaseCouldNotBeOpenedText)
            End If
            ct.ThrowIfCancellationRequested()

            Dim loginContact As Contact = Await remoteDirectory.ValidateLoginWithOTPAsync(details.Username, details.Password, False, Nothing)
            If loginContact Is Nothing Then
                Return New ObjectResult(Of IReplicationPartner)(My.Resources.PlayoutStringResources.YouCouldNotBeLoggedIntoRemoteDirectoryDatabaseText)
            End If
            Dim remoteUser As New MyriadUser
            loginContact.CloneInto(remoteUser)
            remoteDirectory.CurrentUser = remoteUser

            Dim remoteDatabase As New MyriadDatabase(Nothing, profileSettings.FileLocations, remoteDirectory)
            If Not Await remoteDatabase.OpenDatabaseAsync(details.DatabaseName, profileSettings.FileLocations.SqlConnectionSettings.ConnectionString, Nothing) Then
                Return New ObjectResult(Of IReplicationPartner)(String.Format(My.Resources.PlayoutStringResources.MyriadDatabase0CouldNotBeOpenedText, details.DatabaseName))
            End If
            Return New ObjectResult(Of IReplicationPartner)(New MyriadDatabaseReplicationPartner(remoteDatabase, remoteDirectory) With {.MyriadUser = remoteUser})
        Catch ex As OperationCanceledException
            Return New ObjectResult(Of IReplicationPartner)(ex)
        Catch ex As Exception
            Return New ObjectResult(Of IReplicationPartner)(___BRDebug.ReportError($"opening the database of profile {details?.ProfileName}", ex, silentMode, False), ex)
        End Try
    End Function

    ''' <summary>
    ''' Replication between this database and that of a profile on another computer.
    ''' </summary>
    Public Shared Async Function PrepareLocalReplicationAsync(details As RemoteDatabaseSettings, database As MyriadDatabase, directory As DirectoryDatabase, localStationId As Integer,
                                                            user As MyriadUser, appLog As AppLog, progress As ProgressClass, watcher As Object,
                                                            ct As CancellationToken, silentMode As Boolean) As Task(Of ObjectResult(Of ReplicationClient))
        Dim remote = Await PrepareRemoteProfileMyriadDatabasePartnerAsync(details, directory?.ProductInfo, progress, watcher, ct, silentMode)
        If remote?.Result Is Nothing Then Return New ObjectResult(Of ReplicationClient)(remote)
        Dim local As New MyriadDatabaseReplicationPartner(database, directory) With {.MyriadUser = user}
        Return New ObjectResult(Of ReplicationClient)(New ReplicationClient(local, remote.Result, localStationId) With {.Progress = progress})
    End Function

    ''' <summary>
    ''' Replication between this database and a Remote Edit Server: the client connects to the
    ''' settings' address, logs in as the settings' user and opens the server's database.
    ''' </summary>
    Public Shared Async Function PrepareResReplicationAsync(details As RemoteDatabaseSettings, database As MyriadDatabase, directory As DirectoryDatabase, localStationId As Integer,
                                                          user As MyriadUser, client As ResClient, appLog As AppLog, progress As ProgressClass, watcher As Object,
                                                          ct As CancellationToken, silentMode As Boolean) As Task(Of ObjectResult(Of ReplicationClient))
        If details Is Nothing OrElse client Is Nothing Then Return New ObjectResult(Of ReplicationClient)(My.Resources.GeneralResources.NotConnectedText)
        Try
            Dim address As String = details.EffectiveComputerAddress
            If details.EffectiveComputerPort > 0 Then address &= ":" & details.EffectiveComputerPort.ToString(Globalization.CultureInfo.InvariantCulture)
            progress?.AddAction(address)
            Dim connected = Await client.ConnectAsync(address, silentMode)
            If connected.Result <> MyriadCore6.Connections.Responses.ConnectResultEnum.Success AndAlso connected.Result <> MyriadCore6.Connections.Responses.ConnectResultEnum.AlreadyConnected Then
                Return New ObjectResult(Of ReplicationClient)(If(connected.FailOrExceptionMessage > "", connected.FailOrExceptionMessage, connected.Result.ToString))
            End If
            ct.ThrowIfCancellationRequested()

            Dim login = Await client.LoginAsync(details.Username, details.Password, "", client.ApplicationType)
            If login Is Nothing OrElse Not login.Result Then Return New ObjectResult(Of ReplicationClient)(If(login?.FailOrExceptionMessage, My.Resources.GeneralResources.NotConnectedText))
            Dim opened = Await client.OpenDatabaseAsync()
            If opened Is Nothing OrElse Not opened.Result Then Return New ObjectResult(Of ReplicationClient)(If(opened?.FailOrExceptionMessage, My.Resources.GeneralResources.NotConnectedText))
            ct.ThrowIfCancellationRequested()

            Dim local As New MyriadDatabaseReplicationPartner(database, directory) With {.MyriadUser = user}
            Dim remote As New ResReplicationPartner(client) With {.MyriadUser = user}
            Return New ObjectResult(Of ReplicationClient)(New ReplicationClient(local, remote, localStationId) With {.Progress = progress})
        Catch ex As OperationCanceledException
            Return New ObjectResult(Of ReplicationClient)(ex)
        Catch ex As Exception
            Return New ObjectResult(Of ReplicationClient)(___BRDebug.ReportError("connecting to the Remote Edit Server for replication", ex, silentMode, False), ex)
        End Try
    End Function

#End Region

End Class

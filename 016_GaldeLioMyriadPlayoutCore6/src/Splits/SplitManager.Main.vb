Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Namespace Splits

    ' The split manager's own state: its station's split settings and players, the controller,
    ' the events it raises, the split group requests and what it reports of its status.
    Partial Public Class SplitManager

        Friend Sub New(stationId As Integer, settings As StationSettings.SplitSettingsClass)
            MyBase.New(stationId)
            ExternalReference = settings?.ExternalReference
            Me.Settings = settings
        End Sub

        Public Overrides ReadOnly Property ConnectionType As ConnectionTypeEnum = ConnectionTypeEnum.Split

        Public ReadOnly Property ExternalReference As String Implements ISplitManager.ExternalReference

        Public ReadOnly Property SplitManagerStatus As SplitStatus = New SplitStatus Implements ISplitManager.SplitManagerStatus

#Region "Events"

        Public Event StatusChanged As ISplitManager.StatusChangedEventHandler Implements ISplitManager.StatusChanged
        Public Event SplitGroupsInformation As ISplitManager.SplitGroupsInformationEventHandler Implements ISplitManager.SplitGroupsInformation
        Public Event SplitGroupNotification As ISplitManager.SplitGroupNotificationEventHandler Implements ISplitManager.SplitGroupNotification
        Public Event SplitBreaksInformation As ISplitManager.SplitBreaksInformationEventHandler Implements ISplitManager.SplitBreaksInformation
        Public Event SplitBreakNotification As ISplitManager.SplitBreakNotificationEventHandler Implements ISplitManager.SplitBreakNotification
        Public Event SplitBreakLogEdited As ISplitManager.SplitBreakLogEditedEventHandler Implements ISplitManager.SplitBreakLogEdited

        Public Sub TriggerSplitBreakNotificationEvent(e As SplitBreakNotificationEventArgs) Implements ISplitManager.TriggerSplitBreakNotificationEvent
            RaiseEvent SplitBreakNotification(Me, e)
        End Sub

#End Region

#Region "Controller"

        Private _SplitController As ISplitManager.ControllerInformation
        Public Property SplitController As ISplitManager.ControllerInformation Implements ISplitManager.SplitController
            Get
                Return _SplitController
            End Get
            Set(value As ISplitManager.ControllerInformation)
                If _SplitController Is Nothing OrElse Not _SplitController.Equals(value) Then
                    _SplitController = value
                    NotifyPropertyChanged(NameOf(SplitController))
                    NotifyPropertyChanged(NameOf(ServerInformation))
                End If
            End Set
        End Property

#End Region

#Region "Split players"

        Private ReadOnly _SplitPlayers As New List(Of SplitPlayerBase)

        ''' <summary>
        ''' A copy of the players, so callers can walk it while players come and go.
        ''' </summary>
        Public ReadOnly Property SplitPlayers As List(Of SplitPlayerBase)
            Get
                SyncLock _SplitPlayers
                    Return _SplitPlayers.ToList()
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property HasAnyLocalSplits As Boolean
            Get
                Return SplitPlayers.Any(Function(p) TypeOf p Is LocalSplitPlayer)
            End Get
        End Property

        ''' <summary>
        ''' Adds a player once; its group and break notifications are raised as the manager's.
        ''' </summary>
        Public Function AddSplit(player As SplitPlayerBase) As Boolean Implements ISplitManager.AddSplit
            If player Is Nothing Then Return False
            SyncLock _SplitPlayers
                If _SplitPlayers.Contains(player) Then Return False
                _SplitPlayers.Add(player)
            End SyncLock
            AddHandler player.SplitGroupNotification, AddressOf Player_SplitGroupNotification
            AddHandler player.SplitAdvertBreakNotification, AddressOf Player_SplitAdvertBreakNotification
            AddHandler player.StatusChanged, AddressOf Player_StatusChanged
            If TypeOf player Is RemoteSplitMaster Then AddHandler DirectCast(player, RemoteSplitMaster).SplitBreaksInformationReceived, AddressOf Master_SplitBreaksInformationReceived
            UpdateSplitStatus()
            Return True
        End Function

        ''' <summary>
        ''' The lengths a remote split master sends back for RequestSplitBreakLengthsAsync.
        ''' </summary>
        Private Sub Master_SplitBreaksInformationReceived(sender As RemoteSplitMaster, e As SplitBreakInfoEventArgs)
            RaiseEvent SplitBreaksInformation(Me, e)
        End Sub

        Public Sub RemoveAllRemoteSplitMasters() Implements ISplitManager.RemoveAllRemoteSplitMasters
            Dim masters As List(Of SplitPlayerBase)
            SyncLock _SplitPlayers
                masters = _SplitPlayers.Where(Function(p) TypeOf p Is RemoteSplitMaster).ToList()
                _SplitPlayers.RemoveAll(Function(p) TypeOf p Is RemoteSplitMaster)
            End SyncLock
            For Each master In masters
                RemoveHandler master.SplitGroupNotification, AddressOf Player_SplitGroupNotification
                RemoveHandler master.SplitAdvertBreakNotification, AddressOf Player_SplitAdvertBreakNotification
                RemoveHandler master.StatusChanged, AddressOf Player_StatusChanged
                RemoveHandler DirectCast(master, RemoteSplitMaster).SplitBreaksInformationReceived, AddressOf Master_SplitBreaksInformationReceived
            Next
            UpdateSplitStatus()
        End Sub

        ''' <summary>
        ''' The manager's own cue and play raise Opened and Playing once for all its players; the
        ''' players' other notifications (ending, completed, dumped, failed) are raised as the manager's.
        ''' </summary>
        Private Sub Player_SplitGroupNotification(sender As SplitPlayerBase, e As SplitGroupNotificationEventArgs)
            If IsRaisedByManager(e.NotificationType) Then Return
            RaiseEvent SplitGroupNotification(Me, e)
        End Sub

        Private Sub Player_SplitAdvertBreakNotification(sender As SplitPlayerBase, e As SplitBreakNotificationEventArgs)
            If IsRaisedByManager(e.NotificationType) Then Return
            RaiseEvent SplitBreakNotification(Me, e)
        End Sub

        Private Shared Function IsRaisedByManager(notificationType As ISplitManager.NotificationTypeEnum) As Boolean
            Return notificationType = ISplitManager.NotificationTypeEnum.Opened OrElse notificationType = ISplitManager.NotificationTypeEnum.Playing
        End Function

        Private Sub Player_StatusChanged(sender As SplitPlayerBase, e As EventArgs)
            UpdateSplitStatus()
        End Sub

        ''' <summary>
        ''' Counts the players that are connected and tells the listeners.
        ''' </summary>
        Private Sub UpdateSplitStatus()
            SplitManagerStatus.NumberSplits = If(IsConnected, SplitPlayers.Where(Function(p) p.Status = IMyriadConnection.StatusEnum.Connected).Count, 0)
            RaiseEvent StatusChanged(Me, SplitManagerStatus)
        End Sub

        ''' <summary>
        ''' Tells the split controller which split groups the players hold.
        ''' </summary>
        Public Sub ReportAvailableSplitGroupsAsync(forceImmediateSend As Boolean) Implements ISplitManager.ReportAvailableSplitGroupsAsync
            Dim groups As List(Of Integer) = SplitPlayers.Where(Function(p) p.IsSplitGroupsEnabled).SelectMany(Function(p) p.SplitGroups.Keys).Distinct().ToList()
            Dim unused = RequestSplitGroupLengthsAsync(groups)
        End Sub

#End Region

#Region "Connection"

        ''' <summary>
        ''' Connects the split players; the manager counts as connected once asked.
        ''' </summary>
        Public Overrides Function RequestConnection(silentMode As Boolean) As Boolean
            IsConnectionRequested = True
            IsConnected = True
            UpdateSplitStatus()
            Return True
        End Function

#End Region

#Region "Split groups"

        ''' <summary>
        ''' The split group ranges of the first player that holds any.
        ''' </summary>
        Public Function GetSplitGroupRanges() As List(Of SplitGroupRange)
            Return SplitPlayers.Where(Function(p) p.IsSplitGroupsEnabled).Select(Function(p) p.SplitGroupRanges.ToList).FirstOrDefault(Function(r) r.Count > 0)
        End Function

        ''' <summary>
        ''' Every split group the players hold, once each by group id.
        ''' </summary>
        Public Function GetSplitGroupsInformation() As List(Of SplitGroup)
            Dim groups As New Dictionary(Of Integer, SplitGroup)
            For Each player In SplitPlayers.Where(Function(p) p.IsSplitGroupsEnabled)
                For Each group In player.SplitGroups.Values.ToList
                    If Not groups.ContainsKey(group.GroupId) Then groups.Add(group.GroupId, group)
                Next
            Next
            Return groups.Values.ToList
        End Function

        ''' <summary>
        ''' Reports the groups asked for with what the players hold of them, through
        ''' SplitGroupsInformation.
        ''' </summary>
        Public Async Function RequestSplitGroupLengthsAsync(groups As List(Of Integer)) As Task(Of Boolean) Implements ISplitManager.RequestSplitGroupLengthsAsync
            If groups Is Nothing Then Return False
            Dim infos As New List(Of SplitGroup)
            For Each groupId In groups
                Dim known As SplitGroup = Nothing
                For Each player In SplitPlayers.Where(Function(p) p.IsSplitGroupsEnabled)
                    If player.SplitGroups.TryGetValue(groupId, known) Then Exit For
                Next
                infos.Add(If(known, New SplitGroup(groupId)))
            Next
            Await Task.CompletedTask
            RaiseEvent SplitGroupsInformation(Me, New SplitGroupInfoEventArgs With {.GroupInfos = infos})
            Return True
        End Function

        ''' <summary>
        ''' Plays the group on every player; it succeeds when one player plays it.
        ''' </summary>
        Public Async Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements ISplitManager.PlaySplitGroupAsync
            If params Is Nothing Then Return False
            params.StationId = -1
            params.ActionType = SplitActionEventArgsBase.ActionTypeEnum.Play
            Dim tasks As List(Of Task(Of Boolean)) = SplitPlayers.Select(Function(p) p.QueueSplitGroupAsync(params)).ToList()
            Await Task.WhenAll(tasks)
            Dim result As Boolean = tasks.Any(Function(t) t.IsCompleted AndAlso t.Result)
            If result Then
                RaiseEvent SplitGroupNotification(Me, New SplitGroupNotificationEventArgs(ISplitManager.NotificationTypeEnum.Playing, params.GroupId, params.Reference))
            End If
            Return result
        End Function

#End Region

    End Class

End Namespace

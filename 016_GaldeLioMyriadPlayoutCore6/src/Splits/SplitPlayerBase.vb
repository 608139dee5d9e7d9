' Holds one station's split state for derived players: the split group and advert break
' definitions, and the players loaded for each. Derived classes do the actual cue, play and dump
' work and send show and log information. This base routes group actions to them, answers lookups
' over the player lists and tracks which advert break is current from break notifications. Group
' players, group definitions, break players and break definitions each have their own lock object.
' Once an OnAir control is assigned, this node becoming controller triggers both send methods.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.CommonFunctions
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadDatabaseCore6.StationSettings
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Extensions
Imports GaldeLio.MyriadMediaEngineCore6.MediaDevice
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports System.ComponentModel

Namespace Splits
''' <summary>
''' Change notification goes through two channels: PropertyChanged for bindings and the typed events
''' below for split managers.
''' </summary>
Public MustInherit Class SplitPlayerBase

  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Some setters pass a string literal instead of NameOf, so renaming one of those properties
  ''' means updating its literal too.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(propName As String)

    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

  End Sub

  ''' <summary>
  ''' These three are assigned only in the constructor and cannot change afterwards.
  ''' </summary>
  Public ReadOnly MyriadDatabase As MyriadDatabase
  Public ReadOnly StationId As Integer
  Public ReadOnly AttributesStationId As Integer

#Region "Connection media manager"

  Public ReadOnly Property ExternalConnections As New List(Of IMyriadConnection)

  Public ReadOnly Property Settings As SplitSettingsClass

  ''' <summary>
  ''' The True default never shows, because the constructor always writes the backing field from its
  ''' splitBreaksEnabled argument; the same holds for IsSplitGroupsEnabled.
  ''' </summary>
  Public ReadOnly Property IsSplitBreaksEnabled As Boolean = True

  Public ReadOnly Property IsSplitGroupsEnabled As Boolean = True

#End Region

#Region "Overrides and calling"

  Private _OnAir As OnAirControl
  ''' <summary>
  ''' The handler is moved from the old control to the new one, so only the current control can
  ''' trigger the sends. Assigning Nothing while the value is already Nothing still raises
  ''' PropertyChanged, because the first test passes whenever the current value is Nothing.
  ''' </summary>
  Public Property OnAir As OnAirControl
    Get
      Return _OnAir
    End Get
    Set(ByVal value As OnAirControl)
      If _OnAir Is Nothing OrElse Not _OnAir.Equals(value) Then
        If _OnAir IsNot Nothing Then
          RemoveHandler _OnAir.IsControllerChangedEvent, AddressOf OnAir_IsControllerChangedEvent
        End If

        _OnAir = value

        If _OnAir IsNot Nothing Then
          AddHandler _OnAir.IsControllerChangedEvent, AddressOf OnAir_IsControllerChangedEvent
        End If

        NotifyPropertyChanged(NameOf(OnAir))
      End If
    End Set
  End Property
  ''' <summary>
  ''' Runs only when this node has just become controller, not when it has lost control. Both sends
  ''' start before either is awaited, so they run at the same time.
  ''' </summary>
  Private Async Sub OnAir_IsControllerChangedEvent(sender As OnAirControl)

    If Not sender.IsController Then
      Exit Sub
    End If

    Dim sendCurrentInfoTask = SendCurrentShowInfoAsync()
    Dim sendLogItemsTask = SendCurrentAndNextLogItemsAsync()
    Await Task.WhenAll(sendCurrentInfoTask, sendLogItemsTask)

  End Sub

#End Region

#Region "Split groups"

  ''' <summary>
  ''' SplitGroupPlayersLock guards SplitGroupPlayers. SplitGroupsLockObject guards SplitGroups and
  ''' SplitGroupRanges inside SetSplitGroups. The public properties hand out these live collections,
  ''' and reads through them take no lock.
  ''' </summary>
  Protected ReadOnly SplitGroupPlayersLock As New Object
  Protected ReadOnly SplitGroupPlayers As New List(Of SplitPlayerState)
  Protected ReadOnly SplitGroupsLockObject As New Object

  Private _SplitGroups As New Dictionary(Of Integer, SplitGroup)
  Public ReadOnly Property SplitGroups As Dictionary(Of Integer, SplitGroup)
    Get
      Return _SplitGroups
    End Get
  End Property
  ''' <summary>
  ''' When groupInfos is Nothing, neither ranges nor groups change and no event is raised. When only
  ''' groupRanges is Nothing, the old ranges stay and the groups are still replaced. For duplicate
  ''' GroupIds the first entry wins: ids 5, 7, 5 leave the first 5 and the 7.
  ''' </summary>
  Protected Sub SetSplitGroups(groupRanges As List(Of SplitGroupRange), groupInfos As List(Of SplitGroup))

    If groupInfos Is Nothing Then
      Exit Sub
    End If

    Dim groupsSnapshot As List(Of SplitGroup)

    SyncLock SplitGroupsLockObject

      If groupRanges IsNot Nothing Then
        SplitGroupRanges.Clear()
        SplitGroupRanges.AddRange(groupRanges)
      End If

      If groupInfos IsNot Nothing Then
        SplitGroups.Clear()
        For Each groupInfo In groupInfos
          If Not SplitGroups.ContainsKey(groupInfo.GroupId) Then
            SplitGroups.Add(groupInfo.GroupId, groupInfo)
          End If
        Next
      End If

      ' A copy of the groups is taken inside the lock, so handlers get a list that later calls do
      ' not change; the ranges are passed as the live list.
      groupsSnapshot = SplitGroups.Values.ToList

    End SyncLock

    ' The event is raised after the lock is released, so handlers run without holding
    ' SplitGroupsLockObject.
    RaiseEvent SplitGroupInformationUpdated(Me, SplitGroupRanges, groupsSnapshot)

  End Sub

  Private _SplitGroupRanges As New List(Of SplitGroupRange)
  Public ReadOnly Property SplitGroupRanges As List(Of SplitGroupRange)
    Get
      Return _SplitGroupRanges
    End Get
  End Property

  ''' <summary>
  ''' A groupId of 0 is treated as no group and always yields Nothing. Otherwise the first player
  ''' matching the group, the reference and the Cued status is returned.
  ''' </summary>
  Public Function GetExistingCuedPlayerByGroupIdAndReference(groupId As Integer, reference As Integer) As SplitPlayerState

    SyncLock SplitGroupPlayersLock
      If SplitGroupPlayers Is Nothing Then
        Return Nothing
      End If
      If groupId = 0 Then
        Return Nothing
      End If
      Return SplitGroupPlayers.FirstOrDefault(Function(p) p.SplitGroupId.Equals(groupId) AndAlso p.Reference.Equals(reference) AndAlso p.Status = MediaDeviceBase.StatusBaseEnum.Cued)
    End SyncLock

  End Function

  ''' <summary>
  ''' Same lookup as the cued version, but any status matches, so a playing or finished player can
  ''' be returned.
  ''' </summary>
  Public Function GetExistingPlayerByGroupIdAndReference(groupId As Integer, reference As Integer) As SplitPlayerState

    SyncLock SplitGroupPlayersLock
      If SplitGroupPlayers Is Nothing Then
        Return Nothing
      End If
      If groupId = 0 Then
        Return Nothing
      End If
      Return SplitGroupPlayers.FirstOrDefault(Function(p) p.SplitGroupId.Equals(groupId) AndAlso p.Reference.Equals(reference))
    End SyncLock

  End Function

  ''' <summary>
  ''' Unlike the two lookups above, this does not treat groupId 0 as special; HasSplitGroup alone
  ''' decides.
  ''' </summary>
  Public Overridable Function IsSplitGroupInAPlayer(groupId As Integer, reference As Integer) As Boolean

    SyncLock SplitGroupPlayersLock
      Return SplitGroupPlayers.Where(Function(s) s.HasSplitGroup(groupId, reference)).Any
    End SyncLock

  End Function

  ''' <summary>
  ''' The nested call takes SplitGroupPlayersLock again on the same thread, which SyncLock allows.
  ''' An override of IsSplitGroupInAPlayer is called here too. The result is True only if some
  ''' matching player has not yet reached its extro.
  ''' </summary>
  Public Overridable Function IsSplitGroupPreExtro(groupId As Integer, reference As Integer) As Boolean

    SyncLock SplitGroupPlayersLock
      If Not IsSplitGroupInAPlayer(groupId, reference) Then
        Return False
      End If
      Return SplitGroupPlayers.Where(Function(s) s.HasSplitGroup(groupId, reference) AndAlso Not s.HasReachedExtro).Any
    End SyncLock

  End Function

  Public Event SplitGroupInformationUpdated(sender As SplitPlayerBase, ranges As List(Of SplitGroupRange), groups As List(Of SplitGroup))

  Private _SplitGroupInformationReloadPending As Boolean
  ''' <summary>
  ''' Like the other flag setters, this notifies only on a real change, so setting the same value
  ''' twice raises one event.
  ''' </summary>
  Public Property SplitGroupInformationReloadPending As Boolean
    Get
      Return _SplitGroupInformationReloadPending
    End Get
    Set(ByVal value As Boolean)
      If Not _SplitGroupInformationReloadPending.Equals(value) Then
        _SplitGroupInformationReloadPending = value
        NotifyPropertyChanged(NameOf(SplitGroupInformationReloadPending))
      End If
    End Set
  End Property

  Public Event SplitGroupNotification(sender As SplitPlayerBase, e As SplitGroupNotificationEventArgs)
  Protected Sub TriggerSplitGroupNotification(sender As SplitPlayerBase, e As SplitGroupNotificationEventArgs)

    RaiseEvent SplitGroupNotification(sender, e)

  End Sub

#End Region

#Region "Split breaks"

  ''' <summary>
  ''' SplitAdvertBreakPlayersLock guards the break player list. SplitBreaksLockObject guards
  ''' AdvertBreaks, but only in SetSplitBreaks and GetAdvertBreaks.
  ''' </summary>
  Protected ReadOnly SplitAdvertBreakPlayersLock As New Object
  Protected ReadOnly SplitAdvertBreakPlayers As New List(Of SplitPlayerState)
  Private ReadOnly SplitBreaksLockObject As New Object

  ''' <summary>
  ''' Keyed by each break's ReferenceDateTimeUtc, so two breaks at the same instant cannot both be
  ''' held.
  ''' </summary>
  Private _AdvertBreaks As New Dictionary(Of Date, AdvertBreak)
  Public ReadOnly Property AdvertBreaks As Dictionary(Of Date, AdvertBreak)
    Get
      Return _AdvertBreaks
    End Get
  End Property
  ''' <summary>
  ''' Returns a copy taken under the lock, which callers can enumerate while the dictionary is being
  ''' replaced.
  ''' </summary>
  Public Function GetAdvertBreaks() As List(Of AdvertBreak)
    SyncLock SplitBreaksLockObject
      Return AdvertBreaks.Values.ToList
    End SyncLock
  End Function
  ''' <summary>
  ''' When breakInfos is Nothing, the old breaks stay. Duplicate reference times keep the first
  ''' entry. Unlike SetSplitGroups, no event is raised here; TriggerSplitBreakInformationUpdated is
  ''' a separate call.
  ''' </summary>
  Protected Sub SetSplitBreaks(breakInfos As List(Of AdvertBreak))

    If breakInfos Is Nothing Then
      Exit Sub
    End If

    SyncLock SplitBreaksLockObject

      AdvertBreaks.Clear()
      For Each gblock In breakInfos
        If Not AdvertBreaks.ContainsKey(gblock.ReferenceDateTimeUtc) Then
          AdvertBreaks.Add(gblock.ReferenceDateTimeUtc, gblock)
        End If
      Next

    End SyncLock

  End Sub

  Private _LoadedAdvertBreaksStartDateUtc As Date
  Public Property LoadedAdvertBreaksStartDateUtc As Date
    Get
      Return _LoadedAdvertBreaksStartDateUtc
    End Get
    Set(ByVal value As Date)
      If Not _LoadedAdvertBreaksStartDateUtc.Equals(value) Then
        _LoadedAdvertBreaksStartDateUtc = value
        NotifyPropertyChanged("LoadedAdvertBreaksStartDateUtc")
      End If
    End Set
  End Property
  Private _LoadedAdvertBreaksEndDateUtc As Date
  Public Property LoadedAdvertBreaksEndDateUtc As Date
    Get
      Return _LoadedAdvertBreaksEndDateUtc
    End Get
    Set(ByVal value As Date)
      If Not _LoadedAdvertBreaksEndDateUtc.Equals(value) Then
        _LoadedAdvertBreaksEndDateUtc = value
        NotifyPropertyChanged("LoadedAdvertBreaksEndDateUtc")
      End If
    End Set
  End Property

  Private _CurrentAdvertBreakDateTimeUtc As Date
  Public Property CurrentAdvertBreakDateTimeUtc As Date
    Get
      Return _CurrentAdvertBreakDateTimeUtc
    End Get
    Set(ByVal value As Date)
      If Not _CurrentAdvertBreakDateTimeUtc.Equals(value) Then
        _CurrentAdvertBreakDateTimeUtc = value
        NotifyPropertyChanged(NameOf(CurrentAdvertBreakDateTimeUtc))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The &gt;= test relies on the order of SplitPlayerState.StatusEnum: Loaded and every status
  ''' declared after it count as loaded.
  ''' </summary>
  Public Function GetAllLoadedBreaks() As List(Of SplitPlayerState)

    SyncLock SplitAdvertBreakPlayersLock
      Return SplitAdvertBreakPlayers.Where(Function(p) p.Status >= SplitPlayerState.StatusEnum.Loaded).ToList
    End SyncLock

  End Function
  Public Function GetRunningBreaks() As List(Of SplitPlayerState)

    SyncLock SplitAdvertBreakPlayersLock
      Return SplitAdvertBreakPlayers.Where(Function(p) p.Status = SplitPlayerState.StatusEnum.Playing).ToList
    End SyncLock

  End Function

  ''' <summary>
  ''' Nothing for a Date is Date.MinValue, so passing the default date always returns Nothing.
  ''' </summary>
  Public Function GetExistingPlayerByBreakDate(breakDateUtc As Date) As SplitPlayerState

    SyncLock SplitAdvertBreakPlayersLock
      If SplitAdvertBreakPlayers Is Nothing Then
        Return Nothing
      End If
      If breakDateUtc = Nothing Then
        Return Nothing
      End If
      Return SplitAdvertBreakPlayers.FirstOrDefault(Function(p) p.HasAdvertBreak(breakDateUtc))
    End SyncLock

  End Function

  Public Overridable Function IsAdvertBreakInAPlayer(breakDateUtc As Date) As Boolean

    SyncLock SplitAdvertBreakPlayersLock
      Return SplitAdvertBreakPlayers.Where(Function(s) s.HasAdvertBreak(breakDateUtc)).Any
    End SyncLock

  End Function

  ''' <summary>
  ''' The second query repeats the HasAdvertBreak test, so its answer holds even if the list changed
  ''' between the two lock acquisitions.
  ''' </summary>
  Public Overridable Function IsAdvertBreakPreExtro(breakDateUtc As Date) As Boolean

    If Not IsAdvertBreakInAPlayer(breakDateUtc) Then
      Return False
    End If

    SyncLock SplitAdvertBreakPlayersLock
      Return SplitAdvertBreakPlayers.Where(Function(s) s.HasAdvertBreak(breakDateUtc) AndAlso Not s.HasReachedExtro).Any
    End SyncLock

  End Function

  Public Event SplitBreakInformationUpdated(sender As SplitPlayerBase, breaks As List(Of AdvertBreak))
  Protected Sub TriggerSplitBreakInformationUpdated(breaks As List(Of AdvertBreak))

    RaiseEvent SplitBreakInformationUpdated(Me, breaks)

  End Sub

  Private _SplitBreakInformationReloadPending As Boolean
  Public Property SplitBreakInformationReloadPending As Boolean
    Get
      Return _SplitBreakInformationReloadPending
    End Get
    Set(ByVal value As Boolean)
      If Not _SplitBreakInformationReloadPending.Equals(value) Then
        _SplitBreakInformationReloadPending = value
        NotifyPropertyChanged("SplitBreakInformationReloadPending")
      End If
    End Set
  End Property

  Public Event SplitAdvertBreakNotification(sender As SplitPlayerBase, e As SplitBreakNotificationEventArgs)
  ''' <summary>
  ''' The current break is updated before the event is raised, so handlers see the new value.
  ''' Playing always takes the break's date. Opened takes it only when no break is playing.
  ''' Completed, Dumped and Failed move on only when nothing is playing.
  ''' </summary>
  Protected Sub TriggerSplitBreakNotification(sender As SplitPlayerBase, e As SplitBreakNotificationEventArgs)

    Select Case e.NotificationType
      Case ISplitManager.NotificationTypeEnum.Playing
        CurrentAdvertBreakDateTimeUtc = e.BreakDateUtc

      Case ISplitManager.NotificationTypeEnum.Opened
        If GetRunningBreaks.Any Then
          'do not change breaks.
        Else
          CurrentAdvertBreakDateTimeUtc = e.BreakDateUtc
        End If

      Case ISplitManager.NotificationTypeEnum.Completed, ISplitManager.NotificationTypeEnum.Dumped, ISplitManager.NotificationTypeEnum.Failed
        If GetRunningBreaks.Any Then
          'do not change breaks.
        Else
          ' This takes the first key later than the current one in the dictionary's enumeration
          ' order, which the code does not sort. It is the earliest such break only if breaks were
          ' supplied in time order. Example: current 10:00, keys 09:00, 10:00, 10:30, 11:00 gives
          ' 10:30.
          Dim nextBreak = AdvertBreaks.Where(Function(b) b.Key > CurrentAdvertBreakDateTimeUtc).FirstOrDefault
          ' With no later break, FirstOrDefault gives a default pair whose Key is Date.MinValue.
          ' That is not greater than Nothing, so the current break stays unchanged.
          If nextBreak.Key > Nothing Then
            CurrentAdvertBreakDateTimeUtc = nextBreak.Key
          End If
        End If

    End Select

    RaiseEvent SplitAdvertBreakNotification(sender, e)

  End Sub

#End Region

  ''' <summary>
  ''' The enabled flags are written to backing fields because the properties are ReadOnly
  ''' auto-properties.
  ''' </summary>
  Public Sub New(database As MyriadDatabase, stationId As Integer, attributesStationId As Integer, settings As SplitSettingsClass, splitBreaksEnabled As Boolean, splitGroupsEnabled As Boolean)
    MyriadDatabase = database
    Me.StationId = stationId
    Me.AttributesStationId = attributesStationId

    _Settings = settings
    _IsSplitBreaksEnabled = splitBreaksEnabled
    _IsSplitGroupsEnabled = splitGroupsEnabled

  End Sub

  Public MustOverride Function PlaySplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
  Public MustOverride Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
  Public MustOverride Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)

  Public MustOverride Function DumpAllSplitGroupsAsync() As Task(Of Boolean)

  ''' <summary>
  ''' Runs the group action the params name: cue, play or dump.
  ''' </summary>
  Public Function QueueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean)
    ' Any action type other than Cue, Play or Dump falls through to dumping every group, including
    ' values added to the enum later.
    Select Case params.ActionType
      Case SplitActionEventArgsBase.ActionTypeEnum.Cue
        Return CueSplitGroupAsync(params)
      Case SplitActionEventArgsBase.ActionTypeEnum.Play
        Return PlaySplitGroupAsync(params)
      Case SplitActionEventArgsBase.ActionTypeEnum.Dump
        Return DumpSplitGroupAsync(params)
      Case Else
        Return DumpAllSplitGroupsAsync()
    End Select
  End Function

  ''' <summary>
  ''' Break actions have no router like QueueSplitGroupAsync; callers pick the method themselves.
  ''' </summary>
  Public MustOverride Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
  Public MustOverride Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)
  Public MustOverride Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean)

  Public MustOverride Function DumpAllSplitBreaksAsync() As Task(Of Boolean)

  Public MustOverride ReadOnly Property Summary As String

  ''' <summary>
  ''' The OnAir controller handler runs these two concurrently, so implementations must tolerate
  ''' running side by side.
  ''' </summary>
  Public MustOverride Function SendCurrentAndNextLogItemsAsync() As Task
  Public MustOverride Function SendCurrentShowInfoAsync() As Task

  Public Event StatusChanged(sender As SplitPlayerBase, e As EventArgs)
  Private _Status As IMyriadConnection.StatusEnum
  Public Property Status As IMyriadConnection.StatusEnum
    Get
      Return _Status
    End Get
    Set(ByVal value As IMyriadConnection.StatusEnum)
      ' PropertyChanged is raised before StatusChanged here; ConnectionStatusIssueCaption raises
      ' them in the opposite order.
      If Not _Status.Equals(value) Then
        _Status = value

        NotifyPropertyChanged(NameOf(Status))

        RaiseEvent StatusChanged(Me, EventArgs.Empty)
      End If
    End Set
  End Property

  Private _ConnectionStatusIssueCaption As String
  Public Property ConnectionStatusIssueCaption As String
    Get
      Return _ConnectionStatusIssueCaption
    End Get
    Protected Set(ByVal value As String)
      ' When both the old and new values are Nothing, nothing happens. A change from Nothing to
      ' text, from text to Nothing or between different texts stores the value and raises both
      ' events.
      If _ConnectionStatusIssueCaption IsNot Nothing OrElse value IsNot Nothing Then
        If _ConnectionStatusIssueCaption Is Nothing OrElse Not _ConnectionStatusIssueCaption.Equals(value) Then
          _ConnectionStatusIssueCaption = value
          RaiseEvent StatusChanged(Me, EventArgs.Empty)
          NotifyPropertyChanged(NameOf(ConnectionStatusIssueCaption))
        End If
      End If
    End Set
  End Property

End Class
End Namespace

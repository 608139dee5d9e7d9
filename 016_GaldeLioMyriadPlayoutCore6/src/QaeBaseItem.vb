Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' How far an item of the engine has started: a main item whose secondary plays first waits for
''' that secondary before it counts as fully started.
''' </summary>
Public Enum QaeItemHasStartedEnum
    NotStarted
    WaitingForSecondary
    FullyStarted
End Enum

''' <summary>
''' One log item as the audio engine (QAE) plays it: cue levels, start, played positions, the
''' secondary item that may play over or before it, and the state change events the engine runs
''' on. Each kind of item (media, split, time, command...) does its own cue, play and close work.
''' </summary>
Partial Public MustInherit Class QaeBaseItem
    Implements INotifyPropertyChanged

#Region "Types"

    Public Enum QaeItemTypeEnum
        MediaItem
        SplitItem
        TimeItem
        CommandItem
        WaitingForGoItem
        HourStartItem
    End Enum

    Public Enum CueLevelEnum
        NotCued
        PartCued
        FullyCued
    End Enum

    Public Enum CueResultEnum
        Success
        CueOk
        TemporaryFailure
        Impossible
        FatallyFailed
    End Enum

    Public Enum CueNextItemNeededReasonEnum
        TimeRemainToNextReachedCueTime
        ItemStartedDoCue
        ImmediateCueOnItemPlay
        SplitLogItemEnding
    End Enum

    Public Enum StartNextItemNeededReasonEnum
        AbTimeTimeReached
        SplitItemEnded
        SplitItemFailedToStart
        SplitItemNetControlLost
        SplitItemNotWaitingForCompletion
    End Enum

    Public Class StateChangeEventArgs
        Inherits EventArgs

        Public Enum ChangeTypeEnum
            RequestToBePlayed
            StartedLevelChanged
            PositionChanged
            SecondaryPositionChanged
            PreCueNext
            CueNext
            StartNext
            Completed
            SecondaryStarted
            SecondaryCompleted
            ' The names the segue editor listens for.
            STARTED_EVENT = StartedLevelChanged
            PLAY_TO_POSITION = PositionChanged
            PLAYBACK_PLAY_TO_SEGUE = SecondaryPositionChanged
            PLAY_TO_START_NEXT_ITEM = StartNext
        End Enum

        Public Sub New(changeType As ChangeTypeEnum)
            Me.ChangeType = changeType
        End Sub

        Public ReadOnly Property ChangeType As ChangeTypeEnum
        ''' <summary>
        ''' Set when the current item may end before its length, so one item queued behind it is
        ''' enough.
        ''' </summary>
        Public Property CurrentItemMayBeShort As Boolean
    End Class

    Public Class StateChangeGoEventArgs
        Inherits StateChangeEventArgs

        Public Sub New(reason As QnxtAudioEngine.QaeGoReasonEnum)
            MyBase.New(ChangeTypeEnum.RequestToBePlayed)
            Me.Reason = reason
        End Sub

        Public ReadOnly Property Reason As QnxtAudioEngine.QaeGoReasonEnum
    End Class

    Public Class StateChangeSuccessEventArgs
        Inherits StateChangeEventArgs

        Public Sub New(changeType As ChangeTypeEnum, success As Boolean)
            MyBase.New(changeType)
            Me.Success = success
        End Sub

        Public ReadOnly Property Success As Boolean
    End Class

    Public Class StateChangePositionEventArgs
        Inherits StateChangeEventArgs

        Public Sub New(changeType As ChangeTypeEnum, playedTimeActual As TimeSpan, remainingTimeActual As TimeSpan)
            MyBase.New(changeType)
            Me.PlayedTimeActual = playedTimeActual
            Me.RemainingTimeActual = remainingTimeActual
        End Sub

        Public ReadOnly Property PlayedTimeActual As TimeSpan
        Public ReadOnly Property RemainingTimeActual As TimeSpan
    End Class

    Public Delegate Sub StateChangeEventEventHandler(sender As QaeBaseItem, e As StateChangeEventArgs)

#End Region

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

    Public Event StateChangeEvent As StateChangeEventEventHandler

    Protected Sub RaiseStateChange(e As StateChangeEventArgs)
        RaiseEvent StateChangeEvent(Me, e)
    End Sub

    Protected _LogItem As LogItem
    Protected _ParentQae As QnxtAudioEngine
    Protected _IsPausable As Boolean = True

    Protected Sub New(qaeType As QaeItemTypeEnum, logItem As LogItem, qae As QnxtAudioEngine)
        Me.QaeType = qaeType
        _LogItem = logItem
        _ParentQae = qae
    End Sub

    Public ReadOnly Property QaeType As QaeItemTypeEnum

    Public Property LogItem As LogItem
        Get
            Return _LogItem
        End Get
        Set(value As LogItem)
            If _LogItem IsNot value Then
                _LogItem = value
                NotifyPropertyChanged(NameOf(LogItem))
            End If
        End Set
    End Property

    Public ReadOnly Property ParentQae As QnxtAudioEngine
        Get
            Return _ParentQae
        End Get
    End Property

#Region "State"

    Protected _Timer As Timers.Timer
    Protected _HasPlayerCaption As Boolean
    ''' <summary>
    ''' 1 once the item's play has been counted; changed with Interlocked.
    ''' </summary>
    Protected _HasSignaledItemPlayedCount As Integer

    Private _CueLevel As CueLevelEnum = CueLevelEnum.NotCued
    Public Property CueLevel As CueLevelEnum
        Get
            Return _CueLevel
        End Get
        Set(value As CueLevelEnum)
            If _CueLevel <> value Then
                _CueLevel = value
                NotifyPropertyChanged(NameOf(CueLevel))
            End If
        End Set
    End Property

    Private _HasStarted As QaeItemHasStartedEnum = QaeItemHasStartedEnum.NotStarted
    ''' <summary>
    ''' Each change raises StartedLevelChanged, which the engine counts and times on.
    ''' </summary>
    Public Property HasStarted As QaeItemHasStartedEnum
        Get
            Return _HasStarted
        End Get
        Set(value As QaeItemHasStartedEnum)
            If _HasStarted <> value Then
                _HasStarted = value
                If value <> QaeItemHasStartedEnum.NotStarted Then HasEverBeenOnAir = True
                NotifyPropertyChanged(NameOf(HasStarted))
                RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.StartedLevelChanged))
            End If
        End Set
    End Property

    Public Property StartDateTimeUtc As Date
    Public Property HasEverBeenOnAir As Boolean
    Public Property IsCompleted As Boolean
    Public Property IsNextItemPreCued As Boolean
    Public Property IsNextItemCued As Boolean
    Public Property IsNextItemStarted As Boolean

    Public Property PlayedTime As TimeSpan
    Public Property RemainingTime As TimeSpan
    Public Property SecondaryRemainingTime As TimeSpan

    ''' <summary>
    ''' How long before its end the item asks for the next one to be precued: the station's
    ''' precue duration.
    ''' </summary>
    Public ReadOnly Property PreCueTime As TimeSpan
        Get
            Dim settings = _ParentQae?.Log?.StationSettings?.Qae
            If settings Is Nothing Then Return TimeSpan.FromSeconds(30)
            Return settings.PreCueDuration
        End Get
    End Property

    ''' <summary>
    ''' The time left before the engine moves on: while the item waits for a secondary that plays
    ''' first, the secondary's time is added.
    ''' </summary>
    Public ReadOnly Property EffectiveRemainingTime As TimeSpan
        Get
            If HasStarted = QaeItemHasStartedEnum.WaitingForSecondary AndAlso SecondaryQaeItem IsNot Nothing Then
                Return SecondaryQaeItem.RemainingTime + RemainingTime
            End If
            Return RemainingTime
        End Get
    End Property

    Public ReadOnly Property MediaId As Integer
        Get
            If _LogItem Is Nothing Then Return 0
            Return _LogItem.MediaId
        End Get
    End Property

    Public ReadOnly Property LogItemSequence As LogItemSequence
        Get
            Return _LogItem?.ItemSequence
        End Get
    End Property

    ''' <summary>
    ''' Whether the item's chain type counts in the engine's default list mode.
    ''' </summary>
    Public Overridable ReadOnly Property HasChainType As Boolean
        Get
            Return _LogItem IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The split item this item plays inside, and the one that follows it.
    ''' </summary>
    Public Property Splitter As QaeBaseItem
    Public Property NextSplitter As QaeBaseItem

    ''' <summary>
    ''' Set on an item that plays as another item's secondary.
    ''' </summary>
    Public Property IsSecondaryItem As Boolean

    ''' <summary>
    ''' The secondary plays before this item (a link into it) rather than over its end.
    ''' </summary>
    Public Property SecondaryPlayFirst As Boolean

    Private _SecondaryQaeItem As QaeBaseItem
    ''' <summary>
    ''' The item that plays with this one. Its start, positions and end are raised as this
    ''' item's Secondary... state changes.
    ''' </summary>
    Public Property SecondaryQaeItem As QaeBaseItem
        Get
            Return _SecondaryQaeItem
        End Get
        Set(value As QaeBaseItem)
            If _SecondaryQaeItem Is value Then Return
            If _SecondaryQaeItem IsNot Nothing Then
                RemoveHandler _SecondaryQaeItem.StateChangeEvent, AddressOf SecondaryStateChangeHandler
            End If
            _SecondaryQaeItem = value
            If value IsNot Nothing Then
                value.IsSecondaryItem = True
                AddHandler value.StateChangeEvent, AddressOf SecondaryStateChangeHandler
            End If
            NotifyPropertyChanged(NameOf(SecondaryQaeItem))
        End Set
    End Property

    Private Async Sub SecondaryStateChangeHandler(sender As QaeBaseItem, e As StateChangeEventArgs)
        Select Case e.ChangeType
            Case StateChangeEventArgs.ChangeTypeEnum.StartedLevelChanged
                If sender.HasStarted = QaeItemHasStartedEnum.FullyStarted Then
                    RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.SecondaryStarted))
                End If
            Case StateChangeEventArgs.ChangeTypeEnum.PositionChanged
                SecondaryRemainingTime = sender.RemainingTime
                Dim pe = TryCast(e, StateChangePositionEventArgs)
                RaiseStateChange(New StateChangePositionEventArgs(StateChangeEventArgs.ChangeTypeEnum.SecondaryPositionChanged,
                                                                  If(pe Is Nothing, sender.PlayedTime, pe.PlayedTimeActual),
                                                                  If(pe Is Nothing, sender.RemainingTime, pe.RemainingTimeActual)))
            Case StateChangeEventArgs.ChangeTypeEnum.Completed
                Dim success As Boolean
                Try
                    success = Await HandleSecondaryDoneAsync()
                Catch ex As Exception
                    ___BRDebug.ReportError("handling the end of a secondary item", ex, True, False)
                    success = False
                End Try
                RaiseStateChange(New StateChangeSuccessEventArgs(StateChangeEventArgs.ChangeTypeEnum.SecondaryCompleted, success))
        End Select
    End Sub

#End Region

#Region "Cue, play, close"

    Public Async Function CueAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
        If IsCompleted Then Return CueResultEnum.Impossible
        Return Await DoCueWorkAsync(level)
    End Function

    ''' <summary>
    ''' Starts the item: a secondary that plays first starts, and the item itself follows when it
    ''' ends (HandleSecondaryDoneAsync); else the item plays at once.
    ''' </summary>
    Public Async Function PlayAsync() As Task(Of CueResultEnum)
        If IsCompleted Then Return CueResultEnum.Impossible
        If SecondaryPlayFirst AndAlso SecondaryQaeItem IsNot Nothing Then
            Dim secondaryResult As CueResultEnum = Await SecondaryQaeItem.PlayAsync()
            If secondaryResult = CueResultEnum.Success Then
                If StartDateTimeUtc = Date.MinValue Then StartDateTimeUtc = Date.UtcNow
                HasStarted = QaeItemHasStartedEnum.WaitingForSecondary
                Return secondaryResult
            End If
        End If
        Dim result As CueResultEnum = Await DoPlaySelfWorkAsync()
        If result = CueResultEnum.Success Then
            If StartDateTimeUtc = Date.MinValue Then StartDateTimeUtc = Date.UtcNow
            HasStarted = QaeItemHasStartedEnum.FullyStarted
        End If
        Return result
    End Function

    ''' <summary>
    ''' Asks the engine to play this item now (the Go of a waiting item, a hardware trigger...).
    ''' </summary>
    Public Sub RequestToBePlayed(reason As QnxtAudioEngine.QaeGoReasonEnum)
        RaiseStateChange(New StateChangeGoEventArgs(reason))
    End Sub

    Public Sub Close(Optional closeLevel As MediaListPlayer.CloseItemLevelEnum = MediaListPlayer.CloseItemLevelEnum.All)
        DoCloseWorkAsync(closeLevel)
        CueLevel = CueLevelEnum.NotCued
    End Sub

    ''' <summary>
    ''' Fades the item out from the position given; an item with no audio of its own completes.
    ''' </summary>
    Public Overridable Async Function FadeOutAsync(position As TimeSpan, duration As TimeSpan, notifyVolume As Single, reason As MediaPlayerState.VolumeChangeReasonEnum) As Task
        Await Task.CompletedTask
        SetItemCompleted()
    End Function

    ''' <summary>
    ''' Pushes the log item's trims and offsets to where the item plays.
    ''' </summary>
    Public Overridable Sub UpdateTimingOverrides()
    End Sub

    Public Overridable Async Function UpdateVolumeChangesAsync() As Task
        Await Task.CompletedTask
    End Function

#End Region

#Region "Progress"

    ''' <summary>
    ''' Records the positions and raises PositionChanged; a negative secondary time is left out.
    ''' </summary>
    Protected Sub SetPlayedPositions(played As TimeSpan, remaining As TimeSpan, secondaryRemaining As Double)
        PlayedTime = played
        RemainingTime = remaining
        If secondaryRemaining >= 0 Then SecondaryRemainingTime = TimeSpan.FromSeconds(secondaryRemaining)
        RaiseStateChange(New StateChangePositionEventArgs(StateChangeEventArgs.ChangeTypeEnum.PositionChanged, played, remaining))
    End Sub

    Protected Sub PreCueNextItemNeeded(reason As CueNextItemNeededReasonEnum)
        If IsNextItemPreCued Then Return
        RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.PreCueNext))
    End Sub

    ''' <summary>
    ''' currentItemMayBeShort: the item may end before its length, so one queued item will do.
    ''' </summary>
    Protected Sub CueNextItemNeeded(reason As CueNextItemNeededReasonEnum, currentItemMayBeShort As Boolean)
        If IsNextItemCued Then Return
        RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.CueNext) With {.CurrentItemMayBeShort = currentItemMayBeShort})
    End Sub

    ''' <summary>
    ''' The next item went away: its slot is pre-cued again with whatever now follows.
    ''' </summary>
    Public Sub RePreCueNextItem()
        IsNextItemPreCued = False
        PreCueNextItemNeeded(CueNextItemNeededReasonEnum.ItemStartedDoCue)
    End Sub

    ''' <summary>
    ''' The next item went away: its slot is cued again with whatever now follows.
    ''' </summary>
    Public Sub ReCueNextItem()
        IsNextItemCued = False
        CueNextItemNeeded(CueNextItemNeededReasonEnum.ItemStartedDoCue, False)
    End Sub

    Protected Sub StartNextItemNeeded(reason As StartNextItemNeededReasonEnum)
        If IsNextItemStarted Then Return
        RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.StartNext))
    End Sub

    ''' <summary>
    ''' Ends the item once: its own completion work runs, then Completed is raised.
    ''' </summary>
    Public Sub SetItemCompleted()
        If IsCompleted Then Return
        IsCompleted = True
        DoCompletedWork()
        NotifyPropertyChanged(NameOf(IsCompleted))
        RaiseStateChange(New StateChangeEventArgs(StateChangeEventArgs.ChangeTypeEnum.Completed))
    End Sub

    Private Const COMPLETED_DELAY_MSEC As Integer = 250

    ''' <summary>
    ''' Ends the item a moment later, once the next item has had time to start.
    ''' </summary>
    Protected Async Sub SetItemCompletedDelay()
        Await Task.Delay(COMPLETED_DELAY_MSEC)
        SetItemCompleted()
    End Sub

#End Region

#Region "Factory"

    ''' <summary>
    ''' The kind of engine item a log item plays as.
    ''' </summary>
    Public Shared Function GetQaeItemType(logItem As LogItem) As QaeItemTypeEnum
        If logItem Is Nothing Then Return QaeItemTypeEnum.MediaItem
        Select Case logItem.ItemType
            Case MyriadItemTypes.Command
                Return QaeItemTypeEnum.CommandItem
            Case MyriadItemTypes.SplitGroup, MyriadItemTypes.SplitAdvert
                Return QaeItemTypeEnum.SplitItem
            Case MyriadItemTypes.AbsoluteTime
                Return QaeItemTypeEnum.TimeItem
            Case MyriadItemTypes.HourStart
                Return QaeItemTypeEnum.HourStartItem
            Case Else
                Return QaeItemTypeEnum.MediaItem
        End Select
    End Function

    Public Shared Function GetNewQaeItem(logItem As LogItem, qaeType As QaeItemTypeEnum, qae As QnxtAudioEngine) As QaeBaseItem
        Select Case qaeType
            Case QaeItemTypeEnum.SplitItem
                Return New QaeSplitItem(logItem, qae)
            Case QaeItemTypeEnum.TimeItem
                Return New QaeAbtimeItem(logItem, qae)
            Case QaeItemTypeEnum.CommandItem
                Return New QaeCommandItem(logItem, qae)
            Case QaeItemTypeEnum.WaitingForGoItem
                Return New QaeWaitingForGoItem(logItem, qae)
            Case QaeItemTypeEnum.HourStartItem
                Return New QaeHourStartItem(logItem, qae)
            Case Else
                Return New QaeMediaItem(logItem, qae)
        End Select
    End Function

    ''' <summary>
    ''' Whether this item already plays the log item (and its secondary the secondary's), so it
    ''' can be kept rather than replaced.
    ''' </summary>
    Public Function IsSameItem(logItem As LogItem, secondaryLogItem As LogItem) As Boolean
        If logItem Is Nothing OrElse _LogItem Is Nothing Then Return False
        If _LogItem.Reference <> logItem.Reference OrElse _LogItem.MediaId <> logItem.MediaId Then Return False
        Dim mySecondary As LogItem = SecondaryQaeItem?.LogItem
        If mySecondary Is Nothing OrElse secondaryLogItem Is Nothing Then Return mySecondary Is Nothing AndAlso secondaryLogItem Is Nothing
        Return mySecondary.Reference = secondaryLogItem.Reference AndAlso mySecondary.MediaId = secondaryLogItem.MediaId
    End Function

    Public Overrides Function ToString() As String
        Return $"{QaeType} Ref:{_LogItem?.Reference} MediaId:{MediaId} '{_LogItem?.ItemTitle}' CueLevel:{CueLevel} HasStarted:{HasStarted}"
    End Function

#End Region

#Region "Work each kind of item does"

    Protected MustOverride Function DoCueWorkAsync(level As CueLevelEnum) As Task(Of CueResultEnum)
    Protected MustOverride Function DoPlaySelfWorkAsync() As Task(Of CueResultEnum)
    Protected MustOverride Function HandleSecondaryDoneAsync() As Task(Of Boolean)
    Protected MustOverride Sub DoCloseWorkAsync(closeLevel As MediaListPlayer.CloseItemLevelEnum)
    Public MustOverride ReadOnly Property IsPausable As Boolean

    Protected Friend Overridable Sub DoCompletedWork()
    End Sub

    Protected Overridable Sub DoProcessActualLengthChanged()
    End Sub

    Public Overridable ReadOnly Property PlayerCaption As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property HasPlayerCaption As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable Property HasDuration As Boolean = True

    Public Overridable Sub TogglePlayPause()
    End Sub

    ''' <summary>
    ''' Takes the log item's new values while the item is in the engine.
    ''' </summary>
    Protected Friend Overridable Async Function UpdateItemAsync(item As LogItem, sweptItem As LogItem) As Task(Of Boolean)
        If item Is Nothing Then Return False
        LogItem = item
        Await Task.CompletedTask
        Return True
    End Function

#End Region

End Class

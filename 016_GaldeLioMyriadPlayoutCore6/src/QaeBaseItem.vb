Imports System.ComponentModel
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

    Public ReadOnly Property LogItem As LogItem
        Get
            Return _LogItem
        End Get
    End Property

    Public ReadOnly Property ParentQae As QnxtAudioEngine
        Get
            Return _ParentQae
        End Get
    End Property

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

#End Region

End Class

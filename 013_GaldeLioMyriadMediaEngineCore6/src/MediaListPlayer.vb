' Plays the items of a MediaList in order across a pool of media players. It keeps one current
' player, one cued next player, an occasional later player for very short next items, and a list
' of previous players whose tails may still sound. Cue, play, pause and stop come in through the
' public async methods and the Prism commands. Player events, list changes and section changes
' only set request flags, which a background engine loop reads whenever it is signalled or after
' at most 50 ms. On each pass the loop runs CheckListPlayerStatusAsync under a one-slot semaphore,
' which cues the next playable item and promotes it to current once the current player reaches its
' extro, unload or close. Played and remaining times are rebuilt from base times around the
' current item plus the current player's reported position, and state changes reach observers
' through INotifyPropertyChanged and the class's own events.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports GaldeLio.SmoothStream6
Imports Prism.Commands

Public Class MediaListPlayer
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Raises PropertyChanged on the calling thread. Each property setter below calls it only when
    ''' its stored value changes. StopListInternalAsync calls it directly for players whose backing
    ''' fields it writes without the setter.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Parameterless path for designers and bindings. It creates a fresh MediaPlayerState and
    ''' leaves MediaPlayers unset, so CanPlayList stays False and no player events are hooked until
    ''' MediaPlayers is assigned.
    ''' </summary>
    Public Sub New()
        'Called from designer, libraries etc
        State = New MediaPlayerState
        PlayRate = 1
    End Sub

    ''' <summary>
    ''' Assigns through the property setters, so the player set's ActionEvent handlers and, for
    ''' local players, the ItemPlayLogAvailableEvent handlers are hooked here. PlayRate keeps its
    ''' field default of 1.
    ''' </summary>
    Public Sub New(state As MediaPlayerState, players As MediaPlayers)
        Me.State = state
        Me.MediaPlayers = players
    End Sub

    ''' <summary>
    ''' Stores the flag and pushes it to each player currently in MediaPlayers. Call only once
    ''' MediaPlayers has been assigned, because the loop reads its Players collection directly.
    ''' </summary>
    Friend Sub SetReportErrors(value As Boolean)
        _ReportErrors = value
        For Each player In _MediaPlayers.Players.Values
            player.SetReportErrors(value)
        Next
    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private _ReportErrors As Boolean = True 'Set False by bindings for ListPanel.ListPlayer etc
    Private _State As MediaPlayerState
    Public Property State As MediaPlayerState
        Get
            Return _State
        End Get
        Private Set(value As MediaPlayerState)
            ' The Is Nothing test comes first so Equals is never called on a missing state.
            ' Assigning Nothing while the field is already Nothing still raises a notification.
            If _State Is Nothing OrElse Not _State.Equals(value) Then

                _State = value
                NotifyPropertyChanged(NameOf(State))
            End If
        End Set
    End Property

    Private _PlayRate As Single = 1 'Audio Pitch Coefficient - use 1 for NoDSP
    ''' <summary>
    ''' Read by CueItemInPlayerAsync when it builds ItemParams, where a value of exactly 1 is not
    ''' passed on. StopListInternalAsync resets it to 1 after each completed stop.
    ''' </summary>
    Public Property PlayRate As Single
        Get
            Return _PlayRate
        End Get
        Set(value As Single)
            If Not _PlayRate.Equals(value) Then
                _PlayRate = value
                NotifyPropertyChanged(NameOf(PlayRate))
            End If
        End Set
    End Property

    Private _MediaPlayers As MediaPlayers
    Public Property MediaPlayers As MediaPlayers
        Get
            Return _MediaPlayers
        End Get
        Set(value As MediaPlayers)

            ' Old handlers are removed before the field is replaced, so events from the previous
            ' player set stop reaching this list player. The same two events are then hooked on
            ' the new set, with the play-log event only on MediaPlayerLocal instances.
            If _MediaPlayers Is Nothing OrElse Not _MediaPlayers.Equals(value) Then
                If _MediaPlayers IsNot Nothing Then
                    For Each player As MediaPlayerBase In _MediaPlayers.Players.Values
                        RemoveHandler player.ActionEvent, AddressOf MediaPlayersActionEventHandler
                        If TypeOf player Is MediaPlayerLocal Then
                            RemoveHandler DirectCast(player, MediaPlayerLocal).ItemPlayLogAvailableEvent, AddressOf MediaPlayersItemPlayLogAvailableEventHandler
                        End If

                    Next
                End If
                _MediaPlayers = value

                If _MediaPlayers IsNot Nothing Then
                    For Each player As MediaPlayerBase In _MediaPlayers.Players.Values
                        AddHandler player.ActionEvent, AddressOf MediaPlayersActionEventHandler
                        If TypeOf player Is MediaPlayerLocal Then
                            AddHandler DirectCast(player, MediaPlayerLocal).ItemPlayLogAvailableEvent, AddressOf MediaPlayersItemPlayLogAvailableEventHandler
                        End If
                    Next
                End If

                NotifyPropertyChanged(NameOf(MediaPlayers))
                ' CanPlayList depends on MediaPlayers, so both commands re-query. BeginInvoke
                ' posts the refresh to the UI dispatcher because the setter may run on another
                ' thread. The null-conditional skips it when no WPF Application exists.
                Application.Current?.Dispatcher.BeginInvoke(New Action(
                Sub()
                    PlayCommand.RaiseCanExecuteChanged()
                    CueStopCommand.RaiseCanExecuteChanged()

                End Sub))
            End If
        End Set
    End Property

    Private _RaisePlayLogEvents As Boolean = True
    ''' <summary>
    ''' When False, play logs from local players are dropped in
    ''' MediaPlayersItemPlayLogAvailableEventHandler instead of being forwarded through
    ''' ItemPlayLogAvailableEvent.
    ''' </summary>
    Public Property RaisePlayLogEvents As Boolean
        Get
            Return _RaisePlayLogEvents
        End Get
        Set(value As Boolean)
            If Not _RaisePlayLogEvents.Equals(value) Then
                _RaisePlayLogEvents = value
                NotifyPropertyChanged(NameOf(RaisePlayLogEvents))
            End If
        End Set
    End Property
    Public Event ItemPlayLogAvailableEvent(playLog As PlayHistory.PlayLogItem)
    Private Sub MediaPlayersItemPlayLogAvailableEventHandler(playLog As PlayHistory.PlayLogItem)
        If RaisePlayLogEvents Then
            RaiseEvent ItemPlayLogAvailableEvent(playLog)
        End If

    End Sub 'MediaPlayersItemPlayLogAvailableEventHandler

    ''' <summary>
    ''' Shared handler for ActionEvent of every player in MediaPlayers, not only the current one, so
    ''' each case first tests which role the sender holds.
    ''' </summary>
    Private Sub MediaPlayersActionEventHandler(sender As MediaPlayerBase, playerEventArgs As MediaPlayerState.PlayerEventArgs)
        '=> handle events from mediaplayers and raise equivalent ActionEvents
        '=> and also check for when a player closes
        Select Case playerEventArgs.Action

            Case MediaPlayerState.PlayerEventArgs.ActionEnum.Closed, MediaPlayerState.PlayerEventArgs.ActionEnum.Closing
                Dim Message As String
                ' Closing and Closed both drop the player from every role it holds. The reference
                ' fields are cleared directly, without PropertyChanged, so
                ' CheckListPlayerStatusAsync and CueNextItemAsync treat those slots as empty.
                If _PreviousPlayers.Contains(sender) Then
                    Try
                        _PreviousPlayers.Remove(sender)
                    Catch ex As Exception
                    End Try
                End If 'If _PreviousPlayers.Contains(sender) Then

                If sender Is _CurrentMediaPlayer Then
                    _CurrentMediaPlayer = Nothing
                End If

                If sender Is _NextMediaPlayer Then
                    _NextMediaPlayer = Nothing
                End If

                ' A check is requested only on Closed, not on Closing, so the list moves on once
                ' the player has actually finished closing.
                If playerEventArgs.Action = MediaPlayerState.PlayerEventArgs.ActionEnum.Closed Then
                    Message = "Requesting ListPlayer Check due to item closing/closed"
                    ___BRDebug.Append(Message, DebugMode.High)
                    RequestCheckListPlayerStatus()
                End If

            Case MediaPlayerState.PlayerEventArgs.ActionEnum.PositionNotification
                ' Position notifications from any player are passed on unchanged, with this list
                ' player as sender.
                RaiseEvent ActionEvent(Me, playerEventArgs)
            Case MediaPlayerState.PlayerEventArgs.ActionEnum.Playing

                ' Only the current player counts, and only when its CurrentSection value is above
                ' 3. A check then lets CheckListPlayerStatusAsync re-evaluate cueing and promotion
                ' now that the current item has started.
                If sender Is _CurrentMediaPlayer AndAlso sender.State.CurrentSection > 3 Then
                    Dim Message = "Requesting ListPlayer Check due to item started Playing"
                    ___BRDebug.Append(Message, DebugMode.High)
                    RequestCheckListPlayerStatus()
                End If

            Case Else
                'nop


        End Select
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses for HookModeChangedEvent, TimingsUpdatedEvent
    ''' and ListChangedEvent follow whichever list is assigned and are dropped from the list it
    ''' replaces.
    ''' </summary>
    Private WithEvents _MediaList As MediaList
    Public Property MediaList() As MediaList
        Get
            ' Lazy creation goes through the setter, so the first read on an empty field raises
            ' PropertyChanged and refreshes the commands.
            If _MediaList Is Nothing Then Me.MediaList = New MediaList
            Return _MediaList
        End Get
        Set(ByVal value As MediaList)
            ' Compared by reference rather than Equals, so any different list instance swaps the
            ' handlers and notifies.
            If _MediaList IsNot value Then
                _MediaList = value
                NotifyPropertyChanged(NameOf(MediaList))
                ' Same dispatcher refresh as for MediaPlayers, because CanPlayList also reads the
                ' list and its item count.
                Application.Current?.Dispatcher.BeginInvoke(New Action(
                Sub()
                    PlayCommand.RaiseCanExecuteChanged()
                    CueStopCommand.RaiseCanExecuteChanged()
                End Sub))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hook mode changes alter the main lengths. Base times are rebuilt first and the live times
    ''' are derived from them afterwards; the order matters because UpdateCurrentTimes reads the
    ''' base fields.
    ''' </summary>
    Private Sub _MediaList_HookModeChangedEvent(sender As MediaList, e As EventArgs) Handles _MediaList.HookModeChangedEvent
        RecalculateBaseTimes()
        UpdateCurrentTimes()
    End Sub

    Public Event MediaListChangedEvent(mediaListPlayer As MediaListPlayer, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

    ''' <summary>
    ''' Same rebuild as for hook mode changes, for timing edits inside the list.
    ''' </summary>
    Private Sub _MediaList_TimingsUpdatedEvent(sender As MediaList, e As EventArgs) Handles _MediaList.TimingsUpdatedEvent
        RecalculateBaseTimes()
        UpdateCurrentTimes()
    End Sub

    'calculates the next playable item from the list after the current item (in loop mode also from the start of the list), noting any pause passed on the way
    Private Function GetNextPlayableItemIndex(ByRef nextItemIndex As Integer, ByRef pauseFound As Boolean) As Boolean
        ' Both out values are reset first, so callers never see results from an earlier call. The
        ' return value is True exactly when nextItemIndex has been set to a list position.
        nextItemIndex = -1
        pauseFound = False
        Dim Success As Boolean

        If _MediaList Is Nothing Then
            Return False
        Else
            '=================================================================
            With _MediaList
                Dim startingIndex As Integer = 0
                ' With no current item, the search starts at index 0. A current item that is no
                ' longer in the list ends the search, because there is no position to continue
                ' from.
                If _CurrentListItem Is Nothing Then
                    startingIndex = -1
                Else
                    startingIndex = .Items.IndexOf(_CurrentListItem) '_CurrentListItem might not be in the list (removed)
                    If startingIndex = -1 Then Return False 'no point looking
                End If

                For I = startingIndex + 1 To .Items.Count - 1

                    ' A pause only sets the flag and the scan goes on, so the flag records any
                    ' pause between the current item and the item found. A pause at index 0 does
                    ' not set the flag and goes to the media check instead.
                    If I > 0 And .Items(I).ListItemType = MediaListItem.ListItemTypeEnum.Pause Then
                        'set flag and continue to next
                        pauseFound = True

                    Else
                        Dim MediaItem As MediaItem = .Items(I)?.MediaItem
                        If MediaItem IsNot Nothing Then
                            ' The first entry of the item's flattened self-and-related set
                            ' decides. The item qualifies when that entry has a length and its
                            ' content is not known to be missing, so an unknown content state
                            ' still qualifies. Example: current at index 2, a pause at 3 and a
                            ' playable item at 4 give nextItemIndex 4 and pauseFound True.
                            Dim MediaItems As MediaItems = MediaItem.GetSelfAndRelatedAsFlattened(Nothing, Date.UtcNow, MediaItem.RequireAllRelatedMediaItemsToBeValid)
                            If MediaItems IsNot Nothing AndAlso MediaItems.Count > 0 Then
                                Dim SelectedMediaItem As MediaItem = MediaItems.FirstOrDefault
                                If SelectedMediaItem.HasLength And Not SelectedMediaItem.ContentExists = ContentExistsEnum.No Then
                                    nextItemIndex = I
                                    Return True
                                End If
                            End If
                        End If

                    End If
                Next I

                ' The loop-mode wrap pass tests only HasLength on each item. Example with five
                ' items and the current one at index 3: the forward pass looks at index 4, then
                ' this pass looks at 0 through 3, so a lone playable current item can be chosen
                ' again. With no current item, startingIndex is -1 and this pass does nothing.
                If _IsLoopMode Then
                    'look for item from beginning of list up to and including current list item
                    'prev search searches from after current item to end of list only
                    For I = 0 To startingIndex
                        If .Items(I).ListItemType = MediaListItem.ListItemTypeEnum.Pause Then
                            pauseFound = True
                        Else
                            If .Items(I).MediaItem.HasLength Then
                                nextItemIndex = I
                                Success = True
                                Exit For
                            End If
                        End If
                    Next I
                End If

                End With 'With _MediaList
            '=================================================================
        End If

        ' Reached only when the forward pass found nothing. Success stays False unless the wrap
        ' pass found an item.
        Return Success

    End Function 'GetNextPlayableItemIndex

    Private _PlayedTime As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' Elapsed time across the whole list, set only by UpdateCurrentTimes.
    ''' </summary>
    Public Property PlayedTime As TimeSpan
        Get
            Return _PlayedTime
        End Get
        Private Set(value As TimeSpan)
            If Not _PlayedTime.Equals(value) Then
                _PlayedTime = value
                NotifyPropertyChanged(NameOf(PlayedTime))
            End If
        End Set
    End Property

    Private _RemainingTime As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' Time left, including the list's extro while the list runs, or the list's total length while
    ''' it is stopped. Set only by UpdateCurrentTimes.
    ''' </summary>
    Public Property RemainingTime As TimeSpan
        Get
            Return _RemainingTime
        End Get
        Private Set(value As TimeSpan)
            If Not _RemainingTime.Equals(value) Then
                _RemainingTime = value
                NotifyPropertyChanged(NameOf(RemainingTime))
            End If
        End Set
    End Property

    Private _RemainingTimeToExtro As TimeSpan = TimeSpan.Zero
    Public Property RemainingTimeToExtro As TimeSpan
        Get
            Return _RemainingTimeToExtro
        End Get
        Private Set(value As TimeSpan)
            If Not _RemainingTimeToExtro.Equals(value) Then
                _RemainingTimeToExtro = value
                NotifyPropertyChanged(NameOf(RemainingTimeToExtro))
                ' RemainingTimeToExtroUp is computed from this field, so it is notified alongside
                ' it.
                NotifyPropertyChanged(NameOf(RemainingTimeToExtroUp))

            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of RemainingTimeToExtro, rounded by ModGeneral.RoundUpToSecond. It has no
    ''' backing field, so it changes only when RemainingTimeToExtro does.
    ''' </summary>
    Public ReadOnly Property RemainingTimeToExtroUp As TimeSpan
        Get
            Return ModGeneral.RoundUpToSecond(_RemainingTimeToExtro)
        End Get

    End Property

    Private _OverallPercentPlayed As Double
    Public Property OverallPercentPlayed As Double
        Get
            Return _OverallPercentPlayed
        End Get
        Private Set(value As Double)
            If Not _OverallPercentPlayed.Equals(value) Then
                _OverallPercentPlayed = value
                NotifyPropertyChanged(NameOf(OverallPercentPlayed))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Raised on every UpdateCurrentTimes call, even when none of the three values changed, unlike
    ''' the change-only PropertyChanged notifications.
    ''' </summary>
    Public Event PositionChangedActualEvent(playedTimeActual As TimeSpan, remainingTimeActual As TimeSpan, percentPlayedActual As Double)

    ''' <summary>
    ''' Main length of the list items before and after the current item, refreshed by
    ''' RecalculateBaseTimes. UpdateCurrentTimes adds the current player's live position to them.
    ''' </summary>
    Private _BaseTimeRemaining As TimeSpan = TimeSpan.Zero
    Private _BaseTimePlayed As TimeSpan = TimeSpan.Zero
    ''' <summary>
    ''' Builds the three totals from the base times and, while the list runs, from the current
    ''' player's reported state. While stopped they come straight from the list lengths. Needs
    ''' _MediaList to be set, because every branch reads it.
    ''' </summary>
    Private Sub UpdateCurrentTimes()

        Dim TotalPlayedTime As TimeSpan
        Dim TotalRemainingTimeToExtro As TimeSpan
        Dim TotalRemainingTime As TimeSpan

        If _IsListRunning Then
            ' Between players, for example after the current one has closed, only the base times
            ' and the list's extro length count.
            If _CurrentMediaPlayer Is Nothing Then
                TotalPlayedTime = _BaseTimePlayed
                TotalRemainingTimeToExtro = _BaseTimeRemaining
                TotalRemainingTime = TotalRemainingTimeToExtro + _MediaList.ExtroLength

            Else
                Dim PlayerStateSnapshot As MediaPlayerState = _CurrentMediaPlayer.State
                Dim CurrentPlayedTime = PlayerStateSnapshot.PlayedTimeReported
                Dim CurrentRemainingTimeToExtro = PlayerStateSnapshot.RemainingTimeToExtro
                Dim CurrentRemainingTime = PlayerStateSnapshot.RemainingTimeReported

                If _MediaList.Items.Count = 0 OrElse _CurrentListItem Is _MediaList.Items.LastOrDefault Then
                    'special case... item is last item in list, and will not hold here until done
                    'unfortunately the player will claim it is impact limited before the end, so have to bypass that
                    TotalRemainingTime = CurrentRemainingTime

                Else
                    If _CurrentListItem IsNot Nothing Then
                        ' For items other than the last, played time is capped at the item's
                        ' impact length, because play past that point overlaps the next item,
                        ' whose time is already in the base. Example: impact 180 s, reported
                        ' played 190 s and base played 120 s give PlayedTime 120 + 180 = 300 s.
                        CurrentPlayedTime = ModGeneral.Min(CurrentPlayedTime, _CurrentListItem.ImpactLength)
                    End If

                    'count the list tail playing of current item
                    TotalRemainingTime = _BaseTimeRemaining + CurrentRemainingTimeToExtro + _MediaList.ExtroLength

                End If

                ' Example: base played 120 s, base remaining 300 s, current played 30 s, 50 s to
                ' its extro and a 20 s list extro give PlayedTime 150 s, RemainingTimeToExtro 350
                ' s and RemainingTime 300 + 50 + 20 = 370 s.
                TotalPlayedTime = _BaseTimePlayed + CurrentPlayedTime
                TotalRemainingTimeToExtro = _BaseTimeRemaining + CurrentRemainingTimeToExtro
            End If


        Else
            TotalPlayedTime = TimeSpan.Zero
            TotalRemainingTime = _MediaList.TotalLength 'leave out extro/time because we are going to play the whole thing
            TotalRemainingTimeToExtro = _MediaList.MainLength

        End If

        PlayedTime = TotalPlayedTime
        RemainingTime = TotalRemainingTime
        RemainingTimeToExtro = TotalRemainingTimeToExtro
        ' Percentage of played time over played plus remaining, from the values just stored.
        ' Example: 150 s played and 370 s remaining give 100 × 150 / 520 ≈ 28.8.
        OverallPercentPlayed = 100 * (_PlayedTime.TotalSeconds / (_PlayedTime + _RemainingTime).TotalSeconds)
        RaiseEvent PositionChangedActualEvent(_PlayedTime, _RemainingTime, OverallPercentPlayed)

    End Sub

    ''' <summary>
    ''' Clears the pending timing request because this call satisfies it. While the list runs, the
    ''' base times are the main lengths before and after the current item, taken from the list.
    ''' While stopped, the whole main length counts as remaining.
    ''' </summary>
    Private Sub RecalculateBaseTimes()
        _UpdateTimingRequested = False

        If _IsListRunning Then
            _BaseTimePlayed = _MediaList.GetMainLengthBeforeItem(_CurrentListItem)
            _BaseTimeRemaining = _MediaList.GetMainLengthAfterItem(_CurrentListItem)
        Else
            _BaseTimeRemaining = _MediaList.MainLength
            _BaseTimePlayed = TimeSpan.Zero

        End If

    End Sub

    Public Event StatusChangeEvent(ByVal sender As MediaListPlayer, ByVal newStatus As MediaPlayerState.StatusEnum)
    Private _Status As MediaPlayerState.StatusEnum
    ''' <summary>
    ''' List-level status, separate from any player's status. It is set to Cued, Playing, Paused or
    ''' Closed by the methods below. StopListInternalAsync compares it with Closed to treat a second
    ''' stop as already done.
    ''' </summary>
    Public Property Status As MediaPlayerState.StatusEnum
        Get
            Return _Status
        End Get
        Protected Set(value As MediaPlayerState.StatusEnum)
            If value <> _Status Then
                _Status = value
                ___BRDebug.Append($"MediaListPlayer StatusChange: '{_Status.ToString}'", DebugMode.Medium)
                NotifyPropertyChanged(NameOf(Status))
                RaiseEvent StatusChangeEvent(Me, _Status)
            End If
        End Set
    End Property

    ''' <summary>
    ''' One slot, so at most one CheckListPlayerStatusAsync runs at a time. The engine loop takes it
    ''' with a zero wait and skips that pass's check when the slot is held.
    ''' </summary>
    Private ReadOnly _ListCheckingSemaphore As New SemaphoreSlim(1)
    Private _IsListRunning As Boolean
    ''' <summary>
    ''' Keeps the engine loop alive, because the loop exits once this is False. CueListAsync clears
    ''' the field directly during teardown, then sets the property once the first item is cued.
    ''' </summary>
    Public Property IsListRunning As Boolean
        Get
            Return _IsListRunning
        End Get
        Private Set(value As Boolean)
            If Not _IsListRunning.Equals(value) Then
                _IsListRunning = value
                NotifyPropertyChanged(NameOf(IsListRunning))
                ' Running state decides CanStopList and CanCueStopList, so the commands re-query
                ' on the dispatcher.
                Application.Current?.Dispatcher.BeginInvoke(New Action(
                Sub()
                    PlayCommand.RaiseCanExecuteChanged()
                    CueStopCommand.RaiseCanExecuteChanged()
                End Sub))
            End If
        End Set
    End Property

    Private _IsLoopMode As Boolean
    Public Property IsLoopMode As Boolean
        'set true to get list to keep simulating a live playout - ie when it reaches end of programmed items, playing random remaining recorded items with pauses to true live time
        Get
            Return _IsLoopMode
        End Get
        Set(value As Boolean)
            If Not _IsLoopMode.Equals(value) Then
                _IsLoopMode = value
                NotifyPropertyChanged(NameOf(IsLoopMode))
            End If
        End Set
    End Property


    Private _CurrentListItem As MediaListItem = Nothing
    ''' <summary>
    ''' List item whose player is CurrentMediaPlayer. GetNextPlayableItemIndex searches from its
    ''' position, and the base times split the list around it.
    ''' </summary>
    Public Property CurrentListItem As MediaListItem
        Get
            Return _CurrentListItem
        End Get
        Private Set(value As MediaListItem)
            If _CurrentListItem Is Nothing OrElse Not _CurrentListItem.Equals(value) Then
                _CurrentListItem = value
                NotifyPropertyChanged(NameOf(CurrentListItem))
            End If
        End Set
    End Property

    Private _NextListItem As MediaListItem = Nothing
    ''' <summary>
    ''' Item cued in NextMediaPlayer and promoted by MoveNextItemToCurrentAsync. It is cleared there
    ''' after promotion, and by list changes that touch it.
    ''' </summary>
    Public Property NextListItem As MediaListItem
        Get
            Return _NextListItem
        End Get
        Private Set(value As MediaListItem)
            If _NextListItem Is Nothing OrElse Not _NextListItem.Equals(value) Then
                _NextListItem = value
                NotifyPropertyChanged(NameOf(NextListItem))
            End If
        End Set
    End Property
    Private _PauseBeforeNext As Boolean = False 'set True when a pause was found before the next item, so MoveNextItemToCurrentAsync pauses instead of playing

    Private _LaterListItem As MediaListItem
    ''' <summary>
    ''' Item after a very short next item, cued ahead by CheckListPlayerStatusAsync into
    ''' _LaterMediaPlayer. That method and CueNextItemAsync write the field directly, so no
    ''' PropertyChanged is raised at those points.
    ''' </summary>
    Public Property LaterListItem As MediaListItem
        Get
            Return _LaterListItem
        End Get
        Private Set(value As MediaListItem)
            If _LaterListItem Is Nothing OrElse Not _LaterListItem.Equals(value) Then
                _LaterListItem = value
                NotifyPropertyChanged(NameOf(LaterListItem))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents, so the section, levels and reported-position handlers below follow
    ''' whichever player is current. Assigning the field directly, as several methods do, rewires
    ''' those handlers but raises no PropertyChanged.
    ''' </summary>
    Private WithEvents _CurrentMediaPlayer As MediaPlayerBase
    Public Property CurrentMediaPlayer As MediaPlayerBase
        Get
            Return _CurrentMediaPlayer
        End Get
        Private Set(value As MediaPlayerBase)
            If _CurrentMediaPlayer Is Nothing OrElse Not _CurrentMediaPlayer.Equals(value) Then
                _CurrentMediaPlayer = value
                NotifyPropertyChanged(NameOf(CurrentMediaPlayer))
            End If
        End Set
    End Property
    Private Sub _CurrentMediaPlayer_CurrentSectionChanged(sender As MediaPlayerBase, newSection As MediaPlayerState.CurrentSectionEnum) Handles _CurrentMediaPlayer.CurrentSectionChangedEvent
        ' Any section from Extro through Unload requests a check, so the next item can be cued
        ' and, at Unload, promoted. The range test relies on the enum's numeric order.
        If newSection >= MediaPlayerState.CurrentSectionEnum.Extro And newSection <= MediaPlayerState.CurrentSectionEnum.Unload Then
            'current item is nearly finished, so request a check of the list player status
            If _IsListRunning Then

                Dim Message = "Requesting ListPlayer Check due to current item reaching extro"
                ___BRDebug.Append(Message, DebugMode.High)
                RequestCheckListPlayerStatus()
            End If
        End If
    End Sub
    Public Event CurrentLevelsChanged(sender As MediaListPlayer, levels As LevelsStructure)
    ''' <summary>
    ''' Only the current player's levels are re-raised, with this list player as sender.
    ''' </summary>
    Private Sub _CurrentMediaPlayer_CurrentLevelsChanged(sender As MediaPlayerBase, levels As LevelsStructure) Handles _CurrentMediaPlayer.CurrentLevelsChanged
        RaiseEvent CurrentLevelsChanged(Me, levels)
    End Sub

    ''' <summary>
    ''' Each reported position from the current player refreshes the list-wide times, so the totals
    ''' move while an item plays.
    ''' </summary>
    Private Sub _CurrentMediaPlayer_PositionChangedReportedEvent(sender As MediaPlayerBase, e As GaldeLio.SmoothStream6.AudioPlayer.PositionChangedEventArgs) Handles _CurrentMediaPlayer.ReportedPositionChangedEvent
        UpdateCurrentTimes()
    End Sub

    Private WithEvents _NextMediaPlayer As MediaPlayerBase
    ''' <summary>
    ''' Holds the player cued for the next list item. CueNextItemAsync treats any non-Nothing value
    ''' as already cued and cues nothing new.
    ''' </summary>
    Public Property NextMediaPlayer As MediaPlayerBase
        Get
            Return _NextMediaPlayer
        End Get
        Private Set(value As MediaPlayerBase)
            If _NextMediaPlayer Is Nothing OrElse Not _NextMediaPlayer.Equals(value) Then
                _NextMediaPlayer = value
                NotifyPropertyChanged(NameOf(NextMediaPlayer))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Player holding LaterListItem. CueListAsync and StopListInternalAsync close it and clear it
    ''' together with the current and next players.
    ''' </summary>
    Private _LaterMediaPlayer As MediaPlayerBase
    ''' <summary>
    ''' Players that were current before a promotion and were not closing. They are kept so their
    ''' tails can be faded, paused, resumed or closed together. MediaPlayersActionEventHandler
    ''' removes each one when it reports Closing or Closed.
    ''' </summary>
    Private ReadOnly _PreviousPlayers As New List(Of MediaPlayerBase)
    Private _VolumeScaleFactorOverride As Double? 'nullable
    Public Property VolumeScaleFactorOverride As Double?
        Get
            Return _VolumeScaleFactorOverride
        End Get
        Set(value As Double?)
            ' Goes ahead whenever the old value is empty, so setting Nothing over Nothing still
            ' pushes to the players and notifies. Once a value is set, only a different value
            ' proceeds. Only MediaPlayerLocal players take the override, through their
            ' SinglePlayer.
            If Not _VolumeScaleFactorOverride.HasValue OrElse Not _VolumeScaleFactorOverride.Equals(value) Then
                _VolumeScaleFactorOverride = value

                If _MediaPlayers IsNot Nothing Then
                    For Each Player In _MediaPlayers.Players.Values
                        Dim LocalPlayer As MediaPlayerLocal = TryCast(Player, MediaPlayerLocal)
                        If LocalPlayer IsNot Nothing Then
                            LocalPlayer.SinglePlayer.VolumeScaleFactorOverride = _VolumeScaleFactorOverride
                        End If
                    Next
                End If

                NotifyPropertyChanged(NameOf(VolumeScaleFactorOverride))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised by MoveNextItemToCurrentAsync with the new current item's list index, which is -1 if
    ''' the item is no longer in the list.
    ''' </summary>
    Public Event PlayingItemChangedEvent(mediaListItemIndex As Integer, mediaListItem As MediaListItem)
    ''' <summary>
    ''' PreviewActionEvent lets handlers cancel a cue, pause, play or stop by setting Handled.
    ''' ActionEvent then reports the completed action with Handled already True, along with position
    ''' notifications forwarded from players.
    ''' </summary>
    Public Event PreviewActionEvent(ByVal sender As MediaListPlayer, e As MediaPlayerState.PlayerEventArgs)
    Public Event ActionEvent(ByVal sender As MediaListPlayer, e As MediaPlayerState.PlayerEventArgs)

    Private _EngineLoopTask As Task
    Private _StopEngineLoop As Boolean = False
    ''' <summary>
    ''' Created signalled, so the engine loop's first pass runs at once without waiting.
    ''' </summary>
    Private ReadOnly _EngineWorkRequested As New ManualResetEventSlim(True) 'Timeout=50
    Private _CheckListPlayerStatusRequested As Boolean = False
    Private _UpdateTimingRequested As Boolean = False
    ''' <summary>
    ''' The flag is set before the event, so the woken loop already sees it. A check requested while
    ''' one is running is kept, because CheckListPlayerStatusAsync clears the flag only at its
    ''' start.
    ''' </summary>
    Public Sub RequestCheckListPlayerStatus()
        _CheckListPlayerStatusRequested = True
        _EngineWorkRequested.Set()
    End Sub

    ''' <summary>
    ''' Same pattern for timing: the loop rebuilds the base and current times on its next pass.
    ''' </summary>
    Private Sub RequestUpdateItemTiming()
        _UpdateTimingRequested = True
        _EngineWorkRequested.Set()

    End Sub

    Public Function CanPlayList() As Boolean
        ' Needs at least one list item and at least one player. Whether the list is already
        ' running does not matter here.
        If _MediaList Is Nothing OrElse _MediaList.Items.Count <= 0 Then
            Return False
        ElseIf _MediaPlayers Is Nothing OrElse _MediaPlayers.Players.Count <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function CanStopList() As Boolean
        Return _IsListRunning
    End Function

    ''' <summary>
    ''' The close level is not consulted. A running list answers as for stopping; a stopped one
    ''' answers as for playing.
    ''' </summary>
    Public Function CanCueStopList(closeLevel As MediaListPlayer.CloseItemLevelEnum?) As Boolean
        If _IsListRunning Then
            Return CanStopList()
        Else
            Return CanPlayList()
        End If

    End Function

    ''' <summary>
    ''' Prism DelegateCommands do not re-query on their own, which is why setters and the
    ''' list-change handler call RaiseCanExecuteChanged on the dispatcher. StopCommand is not among
    ''' those refreshed.
    ''' </summary>
    Public Property PlayCommand As New DelegateCommand(AddressOf PlayListByUser, AddressOf CanPlayList)
    Public Property CueStopCommand As New DelegateCommand(Of MediaListPlayer.CloseItemLevelEnum?)(AddressOf CueStopList, AddressOf CanCueStopList)
    Public Property StopCommand As New DelegateCommand(AddressOf StopListCloseAsync, AddressOf CanStopList)

    Private Async Function CueNextItemAsync() As Task(Of Boolean)
        'find the next playable item in the list and cue it in an available player
        ___BRDebug.EnterMethod()
        ' Returns True without cueing when a next player already exists, so repeated checks do not
        ' cue twice. Otherwise it finds the next playable index, cues that item, and records the
        ' player, its list position, the item and whether a pause lay in between. False means
        ' nothing new was cued.
        If _MediaPlayers Is Nothing Then
            ___BRDebug.ExitMethod("No mediaPlayers")
            Return False
        Else
            If _MediaList Is Nothing OrElse _MediaList.Items.Count <= 0 Then
                ___BRDebug.ExitMethod("Empty list")
                Return False
            Else
                If Me._NextMediaPlayer IsNot Nothing Then
                    ___BRDebug.ExitMethod("Already cued")
                    Return True

                Else

                    Dim SelectedItemIndex As Integer, PauseFound As Boolean, SelectedListItem As MediaListItem
                    If Not GetNextPlayableItemIndex(SelectedItemIndex, PauseFound) Then
                        ___BRDebug.ExitMethod("No more items found")
                        Return False

                    Else
                        SelectedListItem = _MediaList.Items(SelectedItemIndex)
                        Dim NewPlayerIndex As Integer
                        Dim Success As Boolean = False
                        'never cue a pause item
                        NewPlayerIndex = Await CueItemInPlayerAsync(SelectedListItem)
                        ' CueItemInPlayerAsync returns 0 on failure, so any positive index counts
                        ' as cued.
                        If NewPlayerIndex > 0 Then Success = True

                        If Success Then
                            Me.NextMediaPlayer = _MediaPlayers.Players(NewPlayerIndex)
                            Me.NextMediaPlayer.PositionIndex = SelectedItemIndex
                            Me.NextListItem = SelectedListItem
                            ' Kept so MoveNextItemToCurrentAsync pauses at this item instead of
                            ' playing it.
                            _PauseBeforeNext = PauseFound
                            ' Clearing the later slot stops one list item from being held by both
                            ' the next and the later players.
                            If Me.NextListItem Is _LaterListItem Then
                                'shouldnt really happen, but occurred in testing
                                _LaterListItem = Nothing
                                _LaterMediaPlayer = Nothing
                            End If
                            ___BRDebug.ExitMethod("Successfully cued")
                        Else
                            ___BRDebug.ExitMethod("Failed to cue")
                        End If


                        Return Success
                    End If 'If Not GetNextPlayableItemIndex(SelectedItemIndex) Then

                End If 'If _NextMediaPlayer IsNot Nothing
            End If 'if list or empty
        End If 'If _MediaPlayers Is Nothing Then
    End Function 'CueNextItemAsync

    ''' <summary>
    ''' Tries first to reuse a player already cued with the same media id. Otherwise it takes an
    ''' available player for the item's effective content type and cues by content type. It returns
    ''' the player index, or 0 on any failure, since Return Nothing in an Integer function yields 0.
    ''' </summary>
    Private Async Function CueItemInPlayerAsync(item As MediaListItem) As Task(Of Integer)
        'Return Integer playerindex or 0 if failed
        ___BRDebug.EnterMethod2(DebugMode.Medium, "")

        Dim ForPlayItemIndex As Integer
        Dim Success As Boolean
        Dim Item1 = item
        ForPlayItemIndex = _MediaPlayers.GetPlayerIndexByMediaId(Item1.MediaItem.MediaId, 0, MediaPlayerState.StatusEnum.Cued)
        If ForPlayItemIndex > 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Medium, "found in " & CStr(ForPlayItemIndex))
            Return ForPlayItemIndex

        Else
            'Find an available player/media item to cue
            ForPlayItemIndex = _MediaPlayers.GetAvailablePlayerIndex(Item1.MediaItem.EffectiveContentType)
            If ForPlayItemIndex <= 0 Then
                ___BRDebug.ExitMethod2(DebugMode.Medium, "No available players")
                Return Nothing
            End If 'If ForPlayItemIndex <= 0 then

            Dim ItemParams = New MediaPlayerBase.ItemParams With {.SchedulerReference = item.SchedulerReference}
            ' Only a rate other than 1 is set, so ItemParams otherwise keeps its own default.
            If PlayRate <> 1 Then ItemParams.PlayRate = PlayRate

            Select Case Item1.MediaItem.ContentType

                ' Web streams are cued whole, with no section, hook or volume changes.
                Case MediaContentTypesEnum.AudioWebStream
                    Success = Await _MediaPlayers.Players(ForPlayItemIndex).CueItemAsync(Item1.MediaItem, ItemParams)
                    If Success Then
                        ___BRDebug.ExitMethod2(DebugMode.Medium, "cued in " & CStr(ForPlayItemIndex))
                        Return ForPlayItemIndex
                    Else
                        Item1 = Nothing
                        ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed")
                        Return Nothing
                    End If

                Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.AudioFile, MediaContentTypesEnum.Video, MediaContentTypesEnum.VideoCamera, MediaContentTypesEnum.VideoFile 'video and audio
                    ' ListItemType is a set of flags. A section item with section timing plays
                    ' that section; a hook item whose media has a hook longer than zero plays the
                    ' hook; anything else plays the whole media.
                    If (Item1.ListItemType And MediaListItem.ListItemTypeEnum.Section) > 0 AndAlso Item1.SectionTiming IsNot Nothing Then
                        Success = Await _MediaPlayers.Players(ForPlayItemIndex).CueItemSegmentAsync(Item1.MediaItem, Item1.SectionTiming, MediaPlayerState.SegmentTypeEnum.Other, ItemParams)
                        If Success Then
                            ' AddVolumeChangesAsync is an Async Sub, so the volume changes go on
                            ' in the background after this method has returned the index.
                            AddVolumeChangesAsync(_MediaPlayers.Players(ForPlayItemIndex), Item1.VolumeChanges)
                            ___BRDebug.ExitMethod2(DebugMode.Medium, "section cued in " & CStr(ForPlayItemIndex))
                            Return ForPlayItemIndex
                        End If

                    ElseIf (Item1.ListItemType And MediaListItem.ListItemTypeEnum.Hook) > 0 AndAlso Item1.MediaItem.Hook.Length > TimeSpan.Zero Then
                        Dim SegmentTiming = Item1.MediaItem.Hook
                        ' An extended hook starts at the hook start but runs to the end of the
                        ' media. Example: a hook from 30 s to 45 s in a 200 s item becomes 30 s to
                        ' 200 s.
                        If (Item1.ListItemType And MediaListItem.ListItemTypeEnum.ExtendedHook) = MediaListItem.ListItemTypeEnum.ExtendedHook Then
                            SegmentTiming.End = Item1.MediaItem.MediaLength.End 'play the whole media
                        End If
                        Success = Await _MediaPlayers.Players(ForPlayItemIndex).CueItemSegmentAsync(Item1.MediaItem, SegmentTiming, MediaPlayerState.SegmentTypeEnum.Hook, ItemParams)
                        If Success Then
                            AddVolumeChangesAsync(_MediaPlayers.Players(ForPlayItemIndex), Item1.VolumeChanges)
                            ___BRDebug.ExitMethod2(DebugMode.Medium, "hook cued in " & CStr(ForPlayItemIndex))
                            Return ForPlayItemIndex
                        End If

                    Else
                        Success = Await _MediaPlayers.Players(ForPlayItemIndex).CueItemAsync(Item1.MediaItem, ItemParams)
                        If Success Then
                            AddVolumeChangesAsync(_MediaPlayers.Players(ForPlayItemIndex), Item1.VolumeChanges)
                            ___BRDebug.ExitMethod2(DebugMode.Medium, "cued in " & CStr(ForPlayItemIndex))
                            Return ForPlayItemIndex
                        End If

                    End If

                ' Linked stations and collections are expanded into a temporary MediaList with
                ' this list's hook mode and cued as one list in a single player. A new Random is
                ' passed for the collection selection, and only a linked station passes its
                ' related station id.
                Case MediaContentTypesEnum.LinkedStation, MediaContentTypesEnum.Collection, MediaContentTypesEnum.CollectionRandom, MediaContentTypesEnum.CollectionSequential
                    Dim RelatedMediaItemStationId As Integer? = Nothing
                    If Item1.MediaItem.ContentType = MediaContentTypesEnum.LinkedStation Then RelatedMediaItemStationId = Item1.MediaItem.RelatedMediaItemStationId
                    Dim Random As New Random 'needed for collections
                    Dim MediaItems As MediaItems = Item1.MediaItem.GetSelfAndRelatedAsFlattened(Random, RelatedMediaItemStationId, Nothing, Nothing, Item1.MediaItem.RequireAllRelatedMediaItemsToBeValid)
                    If MediaItems Is Nothing OrElse MediaItems.Count = 0 Then
                        ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed to find list elements to cue")
                        Return Nothing
                    Else
                        Dim ItemList As New MediaList(MediaItems, False) With {.HookMode = Me.MediaList.HookMode}
                        If ItemParams Is Nothing Then ItemParams = New MediaPlayerBase.ItemParams With {.SchedulerReference = item.SchedulerReference}
                        ItemParams.ActionSource = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User
                        ItemParams.PlayMediaSource = MediaEngCoreShared.PlayMediaSourceEnum.Player
                        Success = Await _MediaPlayers.Players(ForPlayItemIndex).CueListAsync(ItemList, ItemParams)

                        If Success Then
                            ___BRDebug.ExitMethod2(DebugMode.Medium, "cued in " & CStr(ForPlayItemIndex))
                            Return ForPlayItemIndex
                        End If
                    End If
            End Select

            'failed - probably playFile doesnt exist
            Item1 = Nothing
            ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed")
            Return Nothing

        End If 'If ForPlayItemIndex > 0 Then

    End Function 'CueItemInPlayerAsync

    ''' <summary>
    ''' Applies the changes one at a time in list order, awaiting each. As an Async Sub it cannot be
    ''' awaited by callers, and its exceptions are not returned to them.
    ''' </summary>
    Private Async Sub AddVolumeChangesAsync(player As MediaPlayerBase, changes As List(Of VolumeChange))
        If player IsNot Nothing AndAlso changes IsNot Nothing AndAlso changes.Any Then
            For ChangeIndex = 0 To changes.Count - 1
                Dim vc = changes(ChangeIndex)
                Await player.AddOrUpdateVolumeChangeAsync(vc)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Promotes the cued next player to current, optionally starting it, then clears the next slots
    ''' and rebuilds the times. A pending pause turns a play request into a list-level pause, and
    ''' the next player is promoted without being started.
    ''' </summary>
    Private Async Function MoveNextItemToCurrentAsync(startAudioPlaying As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod()

        ' The next slots are copied to locals first, because MediaPlayersActionEventHandler or the
        ' list-change handler can clear the fields during the awaited play.
        Dim NextMediaPlayerLocal As MediaPlayerBase = _NextMediaPlayer
        Dim NextItemLocal As MediaListItem = _NextListItem
        If NextMediaPlayerLocal Is Nothing Then
            ___BRDebug.ExitMethod("No Next Media Player")
            Return False
        End If

        If _PauseBeforeNext Then
            _PauseBeforeNext = False
            startAudioPlaying = False 'do a pause here instead of starting to play
            Status = MediaPlayerState.StatusEnum.Paused
        End If

        Dim PlayOK As Boolean = False
        If startAudioPlaying Then
            PlayOK = Await NextMediaPlayerLocal.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
        Else
            PlayOK = True
        End If

        If PlayOK Then
            'the current player moves to the previous players unless it is already closing/closed
            Dim PlayerToCheck As MediaPlayerBase = CurrentMediaPlayer
            ' A player already closing or closed is not kept, since it has no tail left to manage.
            ' The Contains test keeps the same player from being added twice.
            If PlayerToCheck?.State IsNot Nothing AndAlso Not _PreviousPlayers.Contains(PlayerToCheck) Then
                If Not PlayerToCheck.State.ClosingInProgress AndAlso PlayerToCheck.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                    _PreviousPlayers.Add(PlayerToCheck)
                End If
            End If

            PlayerToCheck = NextMediaPlayerLocal
            CurrentMediaPlayer = PlayerToCheck
            Me.CurrentListItem = NextItemLocal
            If startAudioPlaying Then
                'the player may already be past its main section by the time it is promoted
                If PlayerToCheck?.State IsNot Nothing AndAlso PlayerToCheck.State.CurrentSection > MediaPlayerState.CurrentSectionEnum.Fade Then
                    Dim Message = "Requesting ListPlayer Check due to item starting but already close to extro"
                    ___BRDebug.Append(Message, DebugMode.High)
                    RequestCheckListPlayerStatus()
                End If
            End If

            ' The next slots are cleared only after promotion, so CheckListPlayerStatusAsync sees
            ' an empty next slot and cues the following item. Base times are rebuilt around the
            ' new current item before the live times are derived from them.
            Me.NextListItem = Nothing
            Me.NextMediaPlayer = Nothing
            RecalculateBaseTimes()
            UpdateCurrentTimes()
            RaiseEvent PlayingItemChangedEvent(_MediaList.Items.IndexOf(_CurrentListItem), _CurrentListItem)
            ___BRDebug.ExitMethod("Success")
            Return True
        Else
            ___BRDebug.ExitMethod("Failed")
            Return False
        End If

    End Function 'MoveNextItemToCurrentAsync

    ''' <summary>
    ''' Returns False when the list is not running or promotion fails. A fadeOutPreviousDuration of
    ''' TimeSpan.MinValue skips fading. Any other value fades each previous player over that
    ''' duration with FadeOutClose, starting from its actual played time.
    ''' </summary>
    Public Async Function PlayNextItemAsync(fadeOutPreviousDuration As TimeSpan) As Task(Of Boolean)
        'stop playing what is currently on and start playing the next cued item

        If Not _IsListRunning Then
            Return False
        Else
            'ensure the next item is cued
            If _NextMediaPlayer Is Nothing Then
                ' If cueing fails here, the promotion below finds no next player and returns
                ' False.
                Await CueNextItemAsync()
            End If 'if Nextmediaplayer is nothing

            If Await MoveNextItemToCurrentAsync(True) Then
                'any still playing others excluding the current one need to fade out and close off here

                If fadeOutPreviousDuration > TimeSpan.MinValue Then
                    If _PreviousPlayers.Any Then
                        ' ToList iterates a separate list, because fading can lead to Closing or
                        ' Closed events that remove players from _PreviousPlayers during the loop.
                        For Each Player In _PreviousPlayers.ToList
                            Await Player.FadeAsync(Player.State.PlayedTimeActual, fadeOutPreviousDuration, 0, MediaPlayerState.VolumeChangeReasonEnum.FadeOutClose)

                        Next Player

                    End If 'If _PreviousPlayers.Any Then
                End If

                Return True
            Else
                Return False
            End If

        End If 'If Not _IsListRunning

    End Function 'PlayNextItemAsync

    ''' <summary>
    ''' Starts the engine loop on a task. It runs while the list is running and no stop is
    ''' requested, handling status and timing requests in that order on each pass.
    ''' </summary>
    Friend Function StartEngineLoop() As Boolean
        ___BRDebug.Append("MediaListPlayer.StartEngineLoop", DebugMode.Medium)
        ' The async lambda is wrapped in a Task(Of Task) that is created without starting. Unwrap
        ' gives a task that completes when the loop itself ends, which StopListInternalAsync
        ' polls. Start then schedules it on the default scheduler, and the function returns False
        ' only if Start throws.
        Dim EngineLoopOuterTask = New Task(Of Task)(
        Async Function()
            ___BRDebug.Append("MediaListPlayer.DoEngineLoop Start", DebugMode.Medium)

            ' Cleared on entry so a stop flag left by an earlier stop does not end this run at
            ' once.
            _StopEngineLoop = False

            ' The loop runs only while the list is running, so callers must set IsListRunning
            ' before starting it, as CueListAsync does.
            Do While _IsListRunning AndAlso Not _StopEngineLoop
                If _CheckListPlayerStatusRequested Then
                    ___BRDebug.Append("Calling CheckListPlayerStatus as Requested", DebugMode.Medium)
                    Dim WaitOK = Await _ListCheckingSemaphore.WaitAsync(0) 'do not wait to enter, try again on the next pass if not granted
                    If WaitOK Then
                        Try
                            Await CheckListPlayerStatusAsync()

                        Catch ex As Exception
                            'continue, better than crashing

                        Finally
                            _ListCheckingSemaphore.Release()
                        End Try
                    End If

                End If 'If _CheckListPlayerStatusRequested

                ' Checked between the two requests because the status check can itself stop the
                ' list.
                If _StopEngineLoop Then
                    ___BRDebug.Append("exit due to StopEngineLoop as requested", DebugMode.Medium)
                    Exit Do
                End If 'If _StopEngineLoop

                If _UpdateTimingRequested Then
                    ___BRDebug.Append("Calling RecalculateBaseTimes/UpdateCurrentTimes as Requested", DebugMode.Medium)
                    ' RecalculateBaseTimes clears _UpdateTimingRequested itself.
                    RecalculateBaseTimes()
                    UpdateCurrentTimes()

                End If 'If _UpdateTimingRequested

                ' The event is reset only after both flags have been read. A request that
                ' arrives between a flag check and this Reset loses its signal, but its flag stays
                ' set, so the next pass picks it up within the 50 ms timeout.
                _EngineWorkRequested.Reset()

                Try
                    ' Returns early when a request sets the event, otherwise after 50 ms, so the
                    ' flags are read at least that often.
                    _EngineWorkRequested.Wait(50) 'timeout 50
                Catch ex As OperationCanceledException
                    Exit Do

                Catch ex As Exception
                    'Continue

                End Try

            Loop 'While _IsListRunning and Not _StopEngineLoop

            'cancel any checking request
            _CheckListPlayerStatusRequested = False

            'and timings request
            _UpdateTimingRequested = False
            ___BRDebug.Append("MediaListPlayer.DoEngineLoop Finish", DebugMode.Medium)

        End Function)
        _EngineLoopTask = EngineLoopOuterTask.Unwrap()

        Try
            EngineLoopOuterTask.Start()

            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function 'StartEngineLoop
    ''' <summary>
    ''' Starts the list from scratch. A running list is torn down first; then the first playable
    ''' item is cued, promoted to current without playing, and the engine loop is started. Returns
    ''' False if a preview handler cancels, nothing can be cued, promotion fails or the loop cannot
    ''' start.
    ''' </summary>
    Public Async Function CueListAsync(playRate As Single, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Medium, $"playRate:{playRate}, actionSource:{actionSource.ToString}")

        If _IsListRunning Then
            _IsListRunning = False 'so engine does not resume playing
            'stop current, next and later players
            If _CurrentMediaPlayer IsNot Nothing Then
                Await _CurrentMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _CurrentMediaPlayer = Nothing 'due to side effects should expect a remove from collection but prevent deadlock here
            End If 'if current mediaPlayer is not nothing
            If _NextMediaPlayer IsNot Nothing Then
                Await _NextMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _NextMediaPlayer = Nothing 'due to side effects should expect a remove from collection but prevent deadlock here
            End If 'if next mediaPlayer is not nothing
            If _LaterMediaPlayer IsNot Nothing Then
                Await _LaterMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                _LaterMediaPlayer = Nothing 'due to side effects should expect a remove from collection but prevent deadlock here
            End If

            ' Only previous players that are still Playing are closed here; paused or cued ones
            ' are left as they are.
            For Each Player In _PreviousPlayers.ToList
                If Player.State.Status = MediaPlayerState.StatusEnum.Playing Then Await Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

            Next Player

            ' With no current item, GetNextPlayableItemIndex starts again from index 0. The fields
            ' are written directly, so no PropertyChanged is raised for them here.
            _CurrentListItem = Nothing
            _NextListItem = Nothing
            _LaterListItem = Nothing

        End If

        ' The list's summary item is the subject of the Cued action shown to preview and action
        ' handlers.
        Dim Args As MediaPlayerState.PlayerEventArgs = New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Cued, Me.MediaList.SummaryMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource)
        RaiseEvent PreviewActionEvent(Me, Args)
        If Args.Handled Then
            ___BRDebug.ExitMethod2(DebugMode.Medium, "Cancelled")
            Return False
        End If ' If Args.Handled Then

        ' Set before cueing because CueItemInPlayerAsync reads PlayRate into the item parameters.
        Me.PlayRate = playRate
        If Await CueNextItemAsync() Then

            ' Must be True before StartEngineLoop, since the loop exits as soon as it reads False.
            IsListRunning = True
            Status = MediaPlayerState.StatusEnum.Cued
            Args.Handled = True
            RaiseEvent ActionEvent(Me, Args)
            ' Moving without playing makes the first item current in the Cued state. If a pause
            ' was found before it, Status becomes Paused instead.
            Dim QueuedOK = Await MoveNextItemToCurrentAsync(False)
            If Not QueuedOK Then
                ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed to PlayNextItem")
                Return False
            Else
                If StartEngineLoop() Then
                    ___BRDebug.ExitMethod2(DebugMode.Medium, "Successfully called StartEngineLoop")
                    Return True
                Else
                    ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed to StartEngineLoop")
                    Return False
                End If
            End If
        Else 'Cue fails but may have done some stuff
            ' Set through the property so observers and commands learn the list is not running
            ' even after a partial teardown.
            IsListRunning = False
            ___BRDebug.ExitMethod2(DebugMode.Medium, "Failed to CueNextItem")
            Return False
        End If

    End Function 'CueListAsync

    ''' <summary>
    ''' Pauses the current player, then each previous player still playing, so tails stop too.
    ''' Returns False without pausing when there is no current player, the list is not running or a
    ''' preview handler cancels. It also returns False when the current player fails to pause, and
    ''' then previous players are left playing.
    ''' </summary>
    Public Async Function PausePlaybackAsync(Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ___BRDebug.EnterMethod($"actionSource:{actionSource.ToString}")
        If _CurrentMediaPlayer Is Nothing Then
            ___BRDebug.ExitMethod("No currentMediaPlayer")
            Return False
        ElseIf Not _IsListRunning Then
            ___BRDebug.ExitMethod("List not running")
            Return False
        Else
            Dim Args As MediaPlayerState.PlayerEventArgs = New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Paused, Me.MediaList.SummaryMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource)
            RaiseEvent PreviewActionEvent(Me, Args)
            If Args.Handled Then
                ___BRDebug.ExitMethod("Cancelled")
                Return False
            Else
                Dim Answer As Boolean = Await _CurrentMediaPlayer.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                If Answer Then
                    Status = MediaPlayerState.StatusEnum.Paused
                    Args.Handled = True
                    RaiseEvent ActionEvent(Me, Args)

                    For Each Player In _PreviousPlayers.ToList
                        If Player.State.Status = MediaPlayerState.StatusEnum.Playing Then Await Player.PauseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                    Next Player

                    ___BRDebug.ExitMethod("Success")
                    Return True
                Else
                    ___BRDebug.ExitMethod("Failed")
                    Return False
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Three paths. A current player that is Paused or Cued is started. With no current player but
    ''' a running list and a cued next player, that next player is started. Otherwise the whole list
    ''' is cued and its first item started. A current player in any other status counts as already
    ''' playing and returns True.
    ''' </summary>
    Public Async Function PlayListAsync(actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
        ___BRDebug.EnterMethod($"actionSource:{actionSource.ToString}")

        Dim Args As MediaPlayerState.PlayerEventArgs = New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Playing, Me.MediaList.SummaryMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource)
        RaiseEvent PreviewActionEvent(Me, Args)
        If Args.Handled Then
            ___BRDebug.ExitMethod("Cancelled")
            Return False
        Else
            If _CurrentMediaPlayer IsNot Nothing Then
                If _CurrentMediaPlayer.State.Status = MediaPlayerState.StatusEnum.Paused Or _CurrentMediaPlayer.State.Status = MediaPlayerState.StatusEnum.Cued Then
                    Dim PlayingOK As Boolean = Await _CurrentMediaPlayer.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                    If PlayingOK Then
                        'current item is now in playing state
                        Status = MediaPlayerState.StatusEnum.Playing
                        Args.Handled = True
                        RaiseEvent ActionEvent(Me, Args)

                        'resume any paused previous players
                        For Each Player In _PreviousPlayers.ToList
                            If Player.State.Status = MediaPlayerState.StatusEnum.Paused Then Await Player.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                        Next Player

                        ___BRDebug.ExitMethod("Successfully started current item")
                        Return True
                    Else 'playing failed

                        ___BRDebug.ExitMethod("Failed to play current item")
                        Return False
                    End If 'If PlayingOK
                Else
                    ___BRDebug.ExitMethod("Already playing")
                    Return True
                End If 'If _CurrentMediaPlayer.State.Status = MediaPlayerState.StatusEnum.Paused Or _CurrentMediaPlayer.State.Status = MediaPlayerState.StatusEnum.Cued Then

            Else 'currentMediaPlayer is nothing...it is ok to play the nextMediaPlayer, if it exists
                If _IsListRunning AndAlso _NextMediaPlayer IsNot Nothing Then
                    ' Status is not changed on this path; only the action is reported.
                    Dim PlayOK As Boolean = Await _NextMediaPlayer.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                    If PlayOK Then
                        Args.Handled = True
                        RaiseEvent ActionEvent(Me, Args)
                        ___BRDebug.ExitMethod("Successfully played 'next' item")
                        Return True
                    Else
                        ___BRDebug.ExitMethod("Failed to play 'next' item")
                        Return False
                    End If

                Else
                    'list not running - start playing the list from the beginning

                    Dim CueOK As Boolean = Await CueListAsync(_PlayRate, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                    If Not CueOK Then
                        ___BRDebug.ExitMethod("Failed to cuelist")
                        Return False
                    ElseIf _CurrentMediaPlayer Is Nothing Then
                        'no point in calling another engine loop
                        Await StopListAsync(CloseItemLevelEnum.CloseAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                        ___BRDebug.ExitMethod("No current media player, list stopped")
                        Return False
                    Else
                        'start off the process
                        If Not Await _CurrentMediaPlayer.PlayAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) Then
                            ___BRDebug.ExitMethod("Failed to play current item")
                            Return False
                        End If
                        Status = MediaPlayerState.StatusEnum.Playing
                        Args.Handled = True
                        RaiseEvent ActionEvent(Me, Args)
                        ___BRDebug.ExitMethod("Successfully PlayedNextItem ")
                        Return True
                    End If 'If not CueOK

                End If 'If _IsListRunning AndAlso _NextMediaPlayer
            End If 'the current Media player is something

        End If 'If Args.Handled

    End Function 'PlayListAsync

    ''' <summary>
    ''' All and None are aliases of CloseAll and DontStop. In StopListInternalAsync only CloseAll
    ''' and CloseIfCued act on the current player, and other levels leave it as it is. The next,
    ''' later and previous players are closed whatever the level.
    ''' </summary>
    Public Enum CloseItemLevelEnum
        DontStop = 0
        CloseIfCued = 1
        CloseAll = 255
        ''' <summary>Stops the item at once, without its fade.</summary>
        ForcedStopNoFade = 2
        ''' <summary>Closes the item and dumps what it stands for (a split break or group).</summary>
        Dump = 3
        All = CloseAll
        None = DontStop
    End Enum

    Public Async Function StopListAsync(closeLevel As CloseItemLevelEnum, Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System) As Task(Of Boolean)
        ' Public stop. It passes True so the engine loop is waited for before players are closed.
        Return Await StopListInternalAsync(closeLevel, True, actionSource)

    End Function 'StopListAsync

    ''' <summary>
    ''' finishEngineLoop is False when called from CheckListPlayerStatusAsync, which runs inside the
    ''' engine loop; waiting there would mean waiting on the loop that made the call. Returns True
    ''' when there is nothing to stop or the list is already Closed.
    ''' </summary>
    Private Async Function StopListInternalAsync(closeLevel As CloseItemLevelEnum, finishEngineLoop As Boolean, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of Boolean)
        ___BRDebug.EnterMethod($"closeLeve:{closeLevel}, actionSource:{actionSource.ToString}")
        If _MediaPlayers Is Nothing Then
            ___BRDebug.ExitMethod("No MediaPlayers")
            Return True
        ElseIf _MediaList Is Nothing OrElse Me.Status = MediaPlayerState.StatusEnum.Closed Then
            ___BRDebug.ExitMethod("Empty medialist")
            Return True
        Else
            Dim Args As MediaPlayerState.PlayerEventArgs = New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Closed, Me.MediaList.SummaryMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource)
            RaiseEvent PreviewActionEvent(Me, Args)
            If Args.Handled Then
                ___BRDebug.ExitMethod("Cancelled")
                Return False
            Else
                ' Closing is reported to action handlers before any teardown, already marked
                ' Handled.
                RaiseEvent ActionEvent(Me, New MediaPlayerState.PlayerEventArgs(MediaPlayerState.PlayerEventArgs.ActionEnum.Closing, Me.MediaList.SummaryMediaItem, MediaPlayerState.PlayModeEnum.PlayAll, actionSource) With {.Handled = True})

                ' The stop flag is set before waiting, so the loop exits at its next check.
                _StopEngineLoop = True
                If _EngineLoopTask IsNot Nothing Then
                    If finishEngineLoop Then
                        ' Re-tests continuously and leaves the wait in one of three cases. These
                        ' are: the loop task has completed; every player reports Closed; or the
                        ' current player has run over 8 seconds since its first play yet has under
                        ' 1 second of actual play. Example: started 10 s ago with 0.4 s played
                        ' ends the wait.
                        Do
                            'exit when task finished running
                            If _EngineLoopTask Is Nothing OrElse _EngineLoopTask.IsCompleted Then Exit Do
                            If _MediaPlayers Is Nothing OrElse _MediaPlayers.GetAvailablePlayerCount(MediaPlayerState.StatusEnum.Closed) >= _MediaPlayers.NumberPlayers Then
                                'all players have closed
                                Exit Do

                            ElseIf _CurrentMediaPlayer IsNot Nothing AndAlso _CurrentMediaPlayer.State.IsPlaying Then
                                'current item playing for a while - stop waiting
                                Dim CurrentMediaPlayTime = DateTime.UtcNow - _CurrentMediaPlayer.FirstPlayStartDate
                                If CurrentMediaPlayTime.TotalSeconds > 8 And _CurrentMediaPlayer.State.PlayedTimeActual < TimeSpan.FromSeconds(1) Then Exit Do 'time out of wait for engine loop to finish
                            End If

                        Loop
                    End If

                    ' The task reference is dropped whether or not the loop finished, so a later
                    ' StartEngineLoop creates a fresh one.
                    _EngineLoopTask = Nothing
                End If

                IsListRunning = False

                If _CurrentMediaPlayer IsNot Nothing Then
                    Dim PlayerToClose As MediaPlayerBase = _CurrentMediaPlayer
                    ' The field is cleared before the awaited close, so the action handler's
                    ' sender tests no longer match this player while it closes.
                    _CurrentMediaPlayer = Nothing
                    Select Case closeLevel
                        Case CloseItemLevelEnum.CloseAll
                            ' CloseAll closes any status above Closed. CloseIfCued closes only a
                            ' cued item, leaving a playing one to run on. DontStop leaves it
                            ' untouched.
                            If PlayerToClose.State.Status > MediaPlayerState.StatusEnum.Closed Then Await PlayerToClose?.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

                        Case CloseItemLevelEnum.CloseIfCued
                            If PlayerToClose.State.Status = MediaPlayerState.StatusEnum.Cued Then Await PlayerToClose?.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

                        Case CloseItemLevelEnum.DontStop
                            'nop

                    End Select

                End If

                If _NextMediaPlayer IsNot Nothing Then
                    'stop next media player just in case
                    Dim PlayerToClose As MediaPlayerBase = _NextMediaPlayer
                    _NextMediaPlayer = Nothing
                    If PlayerToClose.State.Status > MediaPlayerState.StatusEnum.Closed Then Await PlayerToClose?.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                End If

                If _LaterMediaPlayer IsNot Nothing Then
                    'stop later media player just in case
                    Dim PlayerToClose As MediaPlayerBase = _LaterMediaPlayer
                    _LaterMediaPlayer = Nothing
                    If PlayerToClose.State.Status > MediaPlayerState.StatusEnum.Closed Then Await PlayerToClose?.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                End If

                For Each Player In _PreviousPlayers.ToList
                    Await Player?.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                Next Player

                'Setting to nothing clears the user interface as well
                CurrentListItem = Nothing
                NextListItem = Nothing
                _LaterListItem = Nothing


                PlayRate = 1 'reset to normal

                ' IsListRunning is now False, so both calls take their stopped branches and the
                ' times show the whole list again.
                RecalculateBaseTimes()
                UpdateCurrentTimes()

                Status = MediaPlayerState.StatusEnum.Closed

                ' The player fields were written directly above, so their notifications are raised
                ' here.
                NotifyPropertyChanged(NameOf(CurrentMediaPlayer))
                NotifyPropertyChanged(NameOf(NextMediaPlayer))

                Args.Handled = True
                RaiseEvent ActionEvent(Me, Args)
                ___BRDebug.ExitMethod("Success")
                Return True
            End If 'Args.Handled


        End If '_MediaList IsNot nothing

    End Function 'StopListInternalAsync
    ''' <summary>
    ''' Async Sub target for StopCommand, which has no awaitable form. It closes every player.
    ''' </summary>
    Private Async Sub StopListCloseAsync()
        Await StopListAsync(CloseItemLevelEnum.CloseAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
    End Sub

    ''' <summary>
    ''' Toggle behind CueStopCommand. A missing level means CloseAll; a running list stops at that
    ''' level, while a stopped one is cued without playing.
    ''' </summary>
    Public Async Sub CueStopList(closeLevel As CloseItemLevelEnum?)
        If Not closeLevel.HasValue Then closeLevel = CloseItemLevelEnum.CloseAll
        If _IsListRunning Then
            Await StopListAsync(closeLevel.Value, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

        Else
            Await CueListAsync(_PlayRate, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

        End If


    End Sub

    ''' <summary>
    ''' Play command entry, marked as user-sourced so preview handlers can tell it apart from system
    ''' plays.
    ''' </summary>
    Private Async Sub PlayListByUser()
        Await PlayListAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
    End Sub

    'Changes to MediaList are handled here, executed on the dispatcher thread
    Private Async Sub _MediaList_CollectionChanged(sender As MediaList, e As Specialized.NotifyCollectionChangedEventArgs) Handles _MediaList.ListChangedEvent

        ' Only removals, replacements and some moves carry OldItems; these can touch the current
        ' or the next item.
        If e.OldItems IsNot Nothing Then
            'the main thing is to close and remove a player, stopping the list item is a by product

            If e.Action = Specialized.NotifyCollectionChangedAction.Replace Then
                ' When every old item also appears among the new items, nothing this player tracks
                ' has changed. Handling then ends without raising MediaListChangedEvent or
                ' refreshing the commands.
                Dim ChangeOk As Boolean = True
                For Each itm In e.OldItems
                    If Not e.NewItems.Contains(itm) Then
                        ChangeOk = False
                        Exit For
                    End If
                Next
                If ChangeOk Then
                    Exit Sub
                End If
            End If 'If e.Action = Specialized.NotifyCollectionChangedAction.Replace Then


            ' Removing the current item stops the whole list. Its player is closed first only when
            ' it still plays that item's media id.
            If _IsListRunning AndAlso _CurrentListItem IsNot Nothing AndAlso e.OldItems.Contains(_CurrentListItem) Then
                If _CurrentMediaPlayer IsNot Nothing AndAlso _CurrentMediaPlayer.MediaId = _CurrentListItem.MediaItem.MediaId Then
                    Await _CurrentMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                End If
                Await StopListAsync(CloseItemLevelEnum.CloseAll, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)

            End If 'If _IsListRunning AndAlso _CurrentListItem IsNot Nothing AndAlso e.OldItems.Contains(_CurrentListItem) Then

            ' Rechecked after the stop above, which clears IsListRunning, so a stopped list skips
            ' this.
            If _IsListRunning AndAlso _NextListItem IsNot Nothing Then
                Dim RequestReCueOfNext As Boolean = False, IndexOfListItemInList = _MediaList.Items.IndexOf(_NextListItem)
                'if the change affects the next item, it needs to be cued again
                If IndexOfListItemInList >= 0 AndAlso e.OldStartingIndex = IndexOfListItemInList Then
                    RequestReCueOfNext = True
                End If

                If e.OldItems.Contains(_NextListItem) Then
                    RequestReCueOfNext = True
                End If

                If RequestReCueOfNext Then
                    ' The next player is closed only if it holds the same media. If the player
                    ' then reports Closing or Closed, MediaPlayersActionEventHandler clears
                    ' _NextMediaPlayer, so the requested check can cue afresh.
                    If _NextMediaPlayer IsNot Nothing AndAlso _NextMediaPlayer.MediaId = _NextListItem.MediaItem.MediaId Then
                        Await _NextMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                    End If
                    _NextListItem = Nothing
                    _PauseBeforeNext = False
                    Dim Message = "Requesting ListPlayer Check due to list change (1 of 2)"
                    ___BRDebug.Append(Message, DebugMode.High)
                    RequestCheckListPlayerStatus()
                End If

            End If 'If _IsListRunning AndAlso _NextListItem IsNot Nothing Then
        End If 'If e.OldItems IsNot Nothing Then

        RaiseEvent MediaListChangedEvent(Me, e)
        ' An insertion right after the current item becomes the new next item, so the cued next
        ' player is closed and a check cues again. Example: current at index 4 and items inserted
        ' at index 5.
        If _IsListRunning And Not e.NewItems Is Nothing Then
            If e.NewStartingIndex = _MediaList.Items.IndexOf(_CurrentListItem) + 1 Then

                'new item inserted straight after the current item
                If Not _NextMediaPlayer Is Nothing Then Await _NextMediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                Dim Message = "Requesting ListPlayer Check due to list change (2 of 2)"
                ___BRDebug.Append(Message, DebugMode.High)
                RequestCheckListPlayerStatus()
            End If
        End If

        'finished reporting on any changes, so refresh the commands
        If Application.Current IsNot Nothing Then
            ' Awaited on the dispatcher, unlike the setters' BeginInvoke, so the commands are
            ' refreshed before this handler finishes.
            Await Application.Current.Dispatcher.InvokeAsync(
            Sub()
                PlayCommand.RaiseCanExecuteChanged()
                CueStopCommand.RaiseCanExecuteChanged()
            End Sub)
        End If

    End Sub


    ''' <summary>
    ''' Runs on the engine loop under the semaphore, and clears the request flag first so a request
    ''' that arrives mid-check is kept for the next pass. It cues when no next player exists and the
    ''' current one is in Extro or later or is Empty. It plays when the current one is closed,
    ''' closing, or at Unload or beyond, and it also records whether the current one has finished.
    ''' </summary>
    Private Async Function CheckListPlayerStatusAsync() As Task
        'called when something happens to require a check to see if anything else needs to be cued or played

        _CheckListPlayerStatusRequested = False


        Dim NeedToPlay As Boolean = False, NeedToCue As Boolean = False, CurrentFinished As Boolean = False

        ' With no current player, the next one is played, after being cued first if none is cued
        ' yet.
        If _CurrentMediaPlayer Is Nothing Then
            NeedToPlay = True
            CurrentFinished = True
            If _NextMediaPlayer Is Nothing Then NeedToCue = True

        Else
            With _CurrentMediaPlayer.State

                If _NextMediaPlayer Is Nothing AndAlso (.CurrentSection >= MediaPlayerState.CurrentSectionEnum.Extro Or .CurrentSection = MediaPlayerState.CurrentSectionEnum.Empty) Then NeedToCue = True

                'these are actually distinct conditions
                If .Status <= MediaPlayerState.StatusEnum.Closed Or _CurrentMediaPlayer.State.ClosingInProgress Then
                    CurrentFinished = True
                    NeedToPlay = True
                ElseIf .CurrentSection >= MediaPlayerState.CurrentSectionEnum.Unload Then
                    NeedToPlay = True
                End If

            End With

        End If

        If NeedToCue Then
            ___BRDebug.Append($"CheckListPlayerStatus:needToCue: {NeedToCue.ToString},needToPlay: {NeedToPlay.ToString}, currentFinished: {CurrentFinished.ToString} calling CueNextItem", DebugMode.Medium)
            ' When nothing more can be cued and the current item has finished, the list ends.
            ' CloseIfCued applies only to the current player, and False keeps the stop from
            ' waiting on this loop. Returning here skips promotion and later-item cueing.
            If Not Await CueNextItemAsync() Then
                If NeedToPlay AndAlso CurrentFinished Then
                    Await StopListInternalAsync(CloseItemLevelEnum.CloseIfCued, False, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.System)
                End If
                Return
            End If

        End If

        If NeedToPlay Then
            ___BRDebug.Append($"CheckListPlayerStatus:needToCue: {NeedToCue.ToString},needToPlay: {NeedToPlay.ToString}, currentFinished: {CurrentFinished.ToString} calling PlayNextItem", DebugMode.Medium)
            ' Promotion starts the cued next player. With no next player it returns False and
            ' nothing changes.
            Await MoveNextItemToCurrentAsync(True)
        End If

        'a very short next item also needs the item after it cued in advance
        If NextListItem IsNot Nothing And LaterListItem Is Nothing Then

            ' Only separator items shorter than one second trigger this. The later item is the
            ' first valid non-pause item after the next one. Example: a next item at index 6 with
            ' 0.5 s impact cues the first such item from index 7 on. A next item at index 0 is
            ' skipped by the position test.
            If NextListItem.ImpactLength < TimeSpan.FromSeconds(1) And (NextListItem.ListItemType And MediaListItem.ListItemTypeEnum.Separator) <> 0 Then
                Dim NextItemListPosition As Integer = _MediaList.Items.IndexOf(NextListItem)
                If NextItemListPosition > 0 Then

                    Dim LaterListItem0 = _MediaList.Items.Skip(NextItemListPosition + 1).Where(Function(i) i.IsPause = False And i.IsValid).FirstOrDefault

                    If LaterListItem0 IsNot Nothing Then
                        ' A failed cue leaves both later slots empty, so a later check can try
                        ' again while LaterListItem is Nothing.
                        Dim LaterMediaPlayerIndex = Await CueItemInPlayerAsync(LaterListItem0)
                        If LaterMediaPlayerIndex > 0 Then
                            _LaterListItem = LaterListItem0
                            _LaterMediaPlayer = _MediaPlayers.Players(LaterMediaPlayerIndex)
                        End If

                    End If 'if LaterListItem0 IsNot nothing
                End If 'if NextItemListPosition > 0


            End If 'If NextListItem.ImpactLength < TimeSpan.FromSeconds(1) Then
        End If 'If NextListItem IsNot Nothing And LaterListItem Is Nothing Then
    End Function 'CheckListPlayerStatusAsync

End Class 'MediaListPlayer

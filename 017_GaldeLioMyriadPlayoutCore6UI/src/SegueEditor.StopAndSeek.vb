' Stops and seeks preview playback of a segue in the editor. StopPlaybackAsync puts the preview
' Qae into standby, closes each media player that is not already stopped, then clears state. Both
' the user-facing stop and the stop that prompts to save go through it. SeekSegueAsync refuses to
' seek while the recorder is actively recording, and otherwise tears down any playback in
' progress. It then restarts playback from the first item still running at the target time, moves
' each player to its offset, and plays the current Qae item, using the status captured before the
' teardown to decide the restart mode.
Imports System.Collections.Concurrent
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Helpers
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Units
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6.WpfClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.SegEdit
Imports GaldeLio.MyriadPlayoutCore6.SegEdit.QaeMedia
Imports GaldeLio.MyriadPlayoutCore6.SegEdit.Serialisation
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports System.Windows
Imports HelperWpf

Partial Public Class SegueEditor

    ''' <summary>
    ''' Stop playback of items, intended for use when user asks to stop preview
    ''' </summary>
    Private Async Sub StopPlaybackByUserAsync()

        ' Being an Async Sub, this cannot be awaited, so the stop may still be running after the
        ' caller returns.
        Await StopPlaybackAsync()

    End Sub

    Friend Async Function StopPlaybackAsync() As Task
        Const MethodName = "StopPlaybackAsync"
        ___BRDebug.EnterMethod2(DebugMode.SegueEditor, "", MethodName)

        UpdateUserLastActive()

        MetricsWatcher.TrackEvent("StopPlayback")

        ' Standby is requested first; the players that are still not in Stop status are then
        ' closed one at a time, each awaited before the next.
        _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.StopButton, True)

        For Each _Item As MediaPlayerBase In _PreviewMediaEngine.MediaPlayers.Players.Values.Where(Function(p) p.State.Status <> MediaPlayerState.StatusEnum.Stop)

            Await _Item.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)

        Next

        ' ClearState runs only after every non-stopped player has been closed.
        ClearState()

        ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "", MethodName)

    End Function


    ''' <summary>
    ''' Stop playback and prompt to continue save if it was edited
    ''' </summary>
    Private Async Function StopPlaybackPromptSaveAsync() As Task
        Const MethodName = "StopPlaybackPromptSaveAsync"
        ___BRDebug.EnterMethod2(DebugMode.SegueEditor, "", MethodName)

        MetricsWatcher.TrackEvent("StopPlaybackPromptSave")

        Await StopPlaybackAsync()

        ' The prompt appears only when IsEdited is set, and playback is already stopped whatever
        ' the answer; answering No leaves the edits unsaved.
        If IsEdited AndAlso TopMostMessageBox.Show(My.Resources.PlayoutStringResources.DoYouWantToSaveChangesToThisSegueQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then

            Await SaveSegueAsync()

        End If

        ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "", MethodName)

    End Function

    Public Async Function SeekSegueAsync(seekPosition As TimeSpan) As Task(Of Boolean)


        Const MethodName = "SeekSegueAsync"
        ___BRDebug.EnterMethod2(DebugMode.SegueEditor, String.Format("seekTo:{0}", seekPosition.ToString()), MethodName)

        UpdateUserLastActive()

        ' Metrics are tracked only for jumps outside roughly -0.1s to +0.5s of the current
        ' position. For example, from 10s a seek to 10.3s gives 0.3s and tracks nothing, while a
        ' seek to 12s gives 2s and tracks an event.
        Dim _SeekDifference = seekPosition - CurrentPosition
        If Not _SeekDifference.IsInRange(TimeSpan.FromSeconds(-0.1), TimeSpan.FromSeconds(0.5)) Then

            Dim _EventMetrics = New Dictionary(Of String, Double) From {{"seekDifference", _SeekDifference.TotalMilliseconds}, {"totalSegueLength", TotalSegueLength.TotalMilliseconds}, {"numberSegueItems", SegueItems.Count}}
            _MetricsWatcher.TrackEvent("SeekSegue", Nothing, _EventMetrics)

        End If

        ' The status is captured here so that the restart below uses the mode that was active
        ' before the teardown.
        Dim _CurrentStatus As StatusEnum = Status
        ' dont seek if recording
        If _CurrentStatus = StatusEnum.Recording AndAlso _Recorder IsNot Nothing AndAlso _Recorder.Status = Recorder.StatusEnum.Recording Then
            ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "recording", MethodName)
            Return False
        End If

        ' Any playing media items are closed and the Qae is put into standby, so playback restarts
        ' from a clean state rather than resuming mid-stream.
        If _CurrentStatus <> StatusEnum.Stopped Then
            For Each _SegueItem In SegueItems

                If _SegueItem?.QaeLogItemViewModel?.QaeItem IsNot Nothing Then

                    Dim _QaeMediaItem = TryCast(_SegueItem.QaeLogItemViewModel.QaeItem, QaeMediaItem)

                    If _QaeMediaItem?.MediaPlayer?.State.IsPlaying Then
                        Await _QaeMediaItem.MediaPlayer.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                    End If

                End If

            Next
            _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.StopButton, False)
            ClearState()
        End If

        ' Get last running item
        Dim _LastIndexRunning As Integer = -1
        ' This picks the first item, in SegueItems order, whose end lies after the seek position.
        ' For example, with items ending at 5s, 12s and 20s, a seek to 8s selects the second
        ' item's IndexInSegue.
        For Each _ActiveSegueItem In SegueItems
            If seekPosition < _ActiveSegueItem.EndTimeInSegue Then
                _LastIndexRunning = _ActiveSegueItem.IndexInSegue
                Exit For

            End If
            _ActiveSegueItem = Nothing
        Next

        ' A seek at or beyond the last item's end returns False, and any earlier playback has
        ' already been stopped by this point.
        If _LastIndexRunning < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "no items left running at that point", MethodName)
            Return False
        End If

        ' A seek made while stopped starts playback in Playing mode.
        If _CurrentStatus = StatusEnum.Stopped Then
            _CurrentStatus = StatusEnum.Playing
        End If

        Await StartPlaybackInternalAsync(_CurrentStatus, _LastIndexRunning, False)

        For Each _SegueItem In SegueItems
            If _SegueItem.QaeLogItemViewModel?.QaeItem IsNot Nothing Then
                Dim _QaeMediaItem = TryCast(_SegueItem.QaeLogItemViewModel.QaeItem, QaeMediaItem)

                If _QaeMediaItem?.MediaPlayer?.State.HasContent Then

                    ' Items that have already finished are closed and removed from the active
                    ' items. An item spanning the seek point is seeked relative to its own start,
                    ' so an item starting at 4s with a seek to 8s is moved to 4s.
                    If seekPosition > _SegueItem.EndTimeInSegue Then
                        ' Whilst we are here, close anything that is finished...
                        _QaeMediaItem.Close(MediaListPlayer.CloseItemLevelEnum.All)
                        _PreviewQae.RemoveItemFromActiveItems(_QaeMediaItem)

                    ElseIf seekPosition.IsInRange(_SegueItem.StartTimeInSegue, _SegueItem.EndTimeInSegue) Then

                        Await _QaeMediaItem.MediaPlayer.SeekPositionAsync(seekPosition - _SegueItem.StartTimeInSegue, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)

                    End If
                End If

                ' The secondary item is positioned using the times of the segue item that owns it
                ' as its primary Qae item, if one exists.
                Dim _VolEnvelopeQaeItem As QaeMediaItem = TryCast(_SegueItem.QaeLogItemViewModel.QaeItem.SecondaryQaeItem, QaeMediaItem)

                If _VolEnvelopeQaeItem?.MediaPlayer?.State.HasContent Then

                    Dim _VolItem = SegueItems.FirstOrDefault(Function(v) v.QaeLogItemViewModel?.QaeItem Is _VolEnvelopeQaeItem)
                    If _VolItem IsNot Nothing AndAlso seekPosition.IsInRange(_VolItem.StartTimeInSegue, _VolItem.EndTimeInSegue) Then
                        Await _VolEnvelopeQaeItem.MediaPlayer.SeekPositionAsync(seekPosition - _VolItem.StartTimeInSegue, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
                    End If
                End If

            End If
        Next

        ' CurrentPosition is updated only after every player has been positioned.
        CurrentPosition = seekPosition


        ' If there is no current Qae item, the method returns True without starting anything.
        If QaeCurrentItem IsNot Nothing Then
            ___BRDebug.Append("Starting playback", DebugMode.SegueEditor, DebugIndent.None)

            ' A CueOk result refreshes the commands' CanExecute states. Any other result puts the
            ' Qae back into standby and returns False.
            Select Case Await QaeCurrentItem.PlayAsync()

                Case QaeBaseItem.CueResultEnum.CueOk

                    PlaySegueCommand.RaiseCanExecuteChanged()
                    StopSeguePlaybackCommand.RaiseCanExecuteChanged()
                    StartNewVoiceLinkCommand.RaiseCanExecuteChanged()
                    StartNextItemCommand.RaiseCanExecuteChanged()
                    StopSegueRecordingCommand.RaiseCanExecuteChanged()
                    StopSegueCommand.RaiseCanExecuteChanged()
                    NotifyPropertyChanged(NameOf(CanStartNextItem))

                Case Else
                    ___BRDebug.Append("Failed to play, calling ChangeToStandby", DebugMode.SegueEditor, DebugIndent.None)
                    _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.StopButton, True)

                    ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "Failed to play", MethodName)
                    Return False

            End Select
        End If

        ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "success", MethodName)
        Return True


    End Function


End Class

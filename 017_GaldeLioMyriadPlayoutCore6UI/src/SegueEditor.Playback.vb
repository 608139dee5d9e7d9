' Starts and stops preview playback or recording of the segue editor's items through the preview
' Qae. StartPlaybackInternalAsync refuses overlapping starts, builds a LogItems list from
' SegueItems beginning at startIndex, and in remote mode syncs media and schedules peak-file
' loading. It then loads the list into _PreviewQae, sets the Qae mode, starts the engine loop and,
' when seekAndStart is set, seeks and plays the first item. _StartPlaybackInProgress is set once
' validation passes and is cleared on every later return path. StopSegueAsync sends a stop to
' StopPlaybackAsync or StopRecordingAsync according to Status.
#Region " Imports "

Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.SegueEditorItem.DragType
Imports GaldeLio.MyriadPlayoutCore6.SegueEditorItem.VectorModeType
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.Common6.My
Imports System.Net.Mail
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadPublicData.Core
Imports System.Threading.Tasks
Imports Prism.Events

#End Region

Partial Public Class SegueEditor

#Region "Start Playback Methods"

    ''' <summary>
    ''' * Start button will switch between Working each gridrow's PrerollQae and MainSegueQae
    ''' </summary>
    ''' <remarks></remarks>
    Private Async Function StartPlaybackInternalAsync(requestMode As StatusEnum,
                                                      startIndex As Integer,
                                                      seekAndStart As Boolean) As Task(Of Boolean)

        ' Each refusal returns False before EnterMethod, so nothing is logged and no flag changes;
        ' a start is refused while another start, a new link or a recording save is under way.
        If _StartPlaybackInProgress = True Then Return False

        If _StartNewLinkInProgress = True Then Return False
        If _SavingNewRecordingInProgress = True Then Return False

        ' A previous PlaybackInstance may not have stopped
        If _PreviewQae?.QaeState Is Nothing Then Return False
        ' EnterMethod pairs with the ExitMethod calls on each later return; the guards above skip
        ' both.
        EnterMethod("requestMode: " + requestMode.ToString)

        ' A previous PlaybackInstance may not have stopped
        If _PreviewQae.QaeState.Mode <> DbCoreShared.QaeModeEnum.Standby Then
            ' A Qae that is not in Standby is stopped before its active items are replaced further
            ' down.
            Append("PreviewQae is running, calling stop")
            Await StopPlaybackAsync()
        End If

        ' With 4 segue items and startIndex 1 the list holds items 1 to 3; a startIndex at or past
        ' the end gives an empty list, which the Count = 0 check below rejects.
        Dim segItemsToAddForPlayback As New List(Of SegueEditorItem)

        ' Add all items from startIndex in list (SegueItem).
        segItemsToAddForPlayback.AddRange(From i As SegueEditorItem In Me.SegueItems.Skip(startIndex) Select i)

        ' This check runs before _StartPlaybackInProgress is set, so refusing here leaves no state
        ' to undo.
        If IsSplitVoiceTrack AndAlso SelectedMultiStationVtStation Is Nothing Then
            MessageBox.Show(My.Resources.PlayoutStringResources.SplitVtMustSelectStationPromptText,
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)

            ExitMethod("No Split Station selected")
            Return False
        End If

        Dim logItemsToAddForPlayback As New LogItems

        ' Log items keep SegueItems order from startIndex, so index 0 is the item at startIndex;
        ' the mode choice, the split-VT handler and the seek below rely on that.
        For i As Integer = 0 To segItemsToAddForPlayback.Count - 1

            Dim segItemToAdd As SegueEditorItem = segItemsToAddForPlayback(i)

            logItemsToAddForPlayback.Add(segItemToAdd.LogItem)

        Next

        If logItemsToAddForPlayback.Count = 0 Then
            ExitMethod("No log items available in SegEdit")
            Return False
        End If

        ' When recording from the first segue item, the first log item is marked not trimmable.
        If requestMode = StatusEnum.Recording And startIndex = 0 Then
            If logItemsToAddForPlayback.Count >= 0 Then
                logItemsToAddForPlayback(0).IsTrimmable = False
            End If
        End If

        ' From here on every return path must clear this flag again, or later starts are refused
        ' at the first guard.
        _StartPlaybackInProgress = True

        ' FRAMEWORK
        If _RemoteMode Then

            Dim itemSyncList As New List(Of MyriadDatabaseBase.SyncMediaItemsStruct)

            ' Each item with a media item gets one sync entry typed by IndexInSegue: 0 is
            ' CurrentlyPlaying, 2 is NextFewItems, the recording index is CurrentlyRecording,
            ' otherwise Remainder with three or more segue items and NextFewItems with fewer.
            ' Example: two items, index 1 not recording, gives NextFewItems.
            For Each sei As SegueEditorItem In segItemsToAddForPlayback
                If sei?.LogItem?.MediaItem Is Nothing Then Continue For
                Dim syncType As MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.Remainder
                If sei.IndexInSegue = 0 Then
                    syncType = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.CurrentlyPlaying
                ElseIf sei.IndexInSegue = 2 Then
                    syncType = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.NextFewItems
                ElseIf sei.IndexInSegue = _RecordingSegueItemIndex Then
                    syncType = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.CurrentlyRecording
                ElseIf SegueItems.Count >= 3 Then ' Need 2 for NextFewItems and 1 is currently playing.
                    syncType = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.Remainder
                Else
                    syncType = MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.NextFewItems
                End If
                itemSyncList.Add(New MyriadDatabaseBase.SyncMediaItemsStruct(sei.LogItem.MediaItem, syncType))

            Next
            If itemSyncList.Count > 0 Then

                ' CheckingMediaPresent is true only while the sync call is awaited.
                CheckingMediaPresent = True
                ' We need to sync items so Preview Qae is ready when needed:

                Await _MyriadDatabase.CheckMediaItemsSyncedAsync(itemSyncList,
                                                                 MyriadDatabaseBase.CheckItemsSyncTypeEnum.AddToQueue)
                CheckingMediaPresent = False
            End If

            Dim missingPeakFiles As Boolean = False

            ' Every item is checked; one missing peak file is enough to trigger the timer.
            For Each segItem As SegueEditorItem In segItemsToAddForPlayback
                If SegueItemNeedsPeakFile(segItem, segItem.PeakFile) Then
                    missingPeakFiles = True
                End If
            Next

            If missingPeakFiles = True Then
                ' Kick off a requestItemsList
                _LoadPeakFilesTimer.Stop()
                _LoadPeakFilesTimer.Start()
            End If
            ' END FRAMEWORK
        End If

        ' Active items are loaded before the mode is set and before the engine loop starts.
        Await _PreviewQae.UpdateActiveItemsFromLogItemsAsync(logItemsToAddForPlayback, True)
        ' A Playing request takes the first log item's section mode, but a Recording section mode
        ' becomes Playing, so only a Recording request puts the Qae into Recording.
        If requestMode = StatusEnum.Playing Then
            ' It is possible that a section is playing and the second section
            ' starts just as we clicked Record. We must not force the Qae state to recording incorrectly.
            If logItemsToAddForPlayback(0).ParentSectionHourMode = DbCoreShared.QaeModeEnum.Recording Then
                _PreviewQae.SetStateMode(DbCoreShared.QaeModeEnum.Playing)
            Else
                _PreviewQae.SetStateMode(logItemsToAddForPlayback(0).ParentSectionHourMode)
            End If
        Else
            _PreviewQae.SetStateMode(DbCoreShared.QaeModeEnum.Recording)
        End If

        ' Subscribe to stateChange events for qaeItem for a voice track to check for punch events
        Dim qaeItem As QaeBaseItem

        ' For a split voice track recording with at least two log items, the state-change handler
        ' goes on the second log item's Qae item.
        If requestMode = StatusEnum.Recording AndAlso IsSplitVoiceTrack AndAlso logItemsToAddForPlayback.Count >= 2 Then
            qaeItem = _PreviewQae.GetQaeItem(logItemsToAddForPlayback(1).Reference, True)

            If qaeItem IsNot Nothing Then
                AddHandler qaeItem.StateChangeEvent, AddressOf SplitVTQaeItem_ItemStateChanged
            End If
        End If

        ' Make sure that in the case of the Recording Item, the peak file is shrunk
        ' to the correct length.
        For Each qaeItem In _PreviewQae.ActiveItems.GetAllItems()
            ' Each active item updates its volume changes before the engine loop starts.
            Await qaeItem.UpdateVolumeChangesAsync()
        Next

        ' Change the status immediatly, otherwise Engine Loop does not start...
        Append("Settings status to Playing")
        ' Status now holds requestMode, which StopSegueAsync later reads to choose the stop path.
        Status = requestMode
        Append("Starting Engine Loop")
        _PreviewQae.StartEngineLoop()

        ' If the engine holds no items after loading, the Qae goes to Standby with CliFailedToPlay
        ' and the start fails.
        If _PreviewQae.ActiveItems.ItemsCount < 1 Then
            ' ** No ItemsList at all to play...
            Append("No items found in engine, calling ChangeToStandby")
            _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.CliFailedToPlay, True)
            _StartPlaybackInProgress = False
            ExitMethod(String.Empty)
            Return False
        Else
            ' The promoted-item handler is called directly with the first active item, so the
            ' editor updates as if the Qae had promoted it.
            _PreviewQae_ActiveItemPromotedEvent(_PreviewQae,
                    New QaeBase.QaeItemEventArgs(_PreviewQae.ActiveItems.QaeItems(0)))
        End If

        If seekAndStart Then

            ' The displayed position is reset to zero before any seek.
            Me.CurrentPosition = TimeSpan.FromSeconds(0)

            Dim itemToStartWith As QaeBaseItem = Me._PreviewQae.ActiveItems.QaeItems(0)
            Dim qMediaItemToStartWith = TryCast(itemToStartWith, QaeMediaItem)

            ' A seek happens only when the first active item is the first log item, is a media
            ' item with a player, and _QaeCurrentItemSegueItemIndex lies inside SegueItems;
            ' otherwise the item plays from its current position.
            If logItemsToAddForPlayback.IndexOfLogReference(itemToStartWith.LogItem.Reference) = 0 AndAlso qMediaItemToStartWith?.MediaPlayer IsNot Nothing AndAlso
                IsInRange(_QaeCurrentItemSegueItemIndex, 0, SegueItems.Count - 1) Then

                Dim seekPosition As TimeSpan = SegueItems(_QaeCurrentItemSegueItemIndex).FirstActionTime

                If requestMode = StatusEnum.Playing Then
                    ' Worked numbers with FirstActionTime 30 s: Playing seeks to 28 s, Recording
                    ' with fixed timing to 27 s, otherwise 30 s minus PreviewTime, for example 25
                    ' s at 5 s. With no user the seek goes to 10 s before the segue.
                    seekPosition = SegueItems(_QaeCurrentItemSegueItemIndex).FirstActionTime - TimeSpan.FromSeconds(2)
                ElseIf requestMode = StatusEnum.Recording AndAlso
                    IsTimingEditable = False Then
                    seekPosition = SegueItems(_QaeCurrentItemSegueItemIndex).FirstActionTime - TimeSpan.FromSeconds(3)
                Else
                    If CurrentUser IsNot Nothing Then
                        seekPosition = SegueItems(_QaeCurrentItemSegueItemIndex).FirstActionTime - TimeSpan.FromSeconds(CurrentUser.Preferences.SegEdit.PreviewTime)
                    Else
                        seekPosition = SegueItems(_QaeCurrentItemSegueItemIndex).FirstActionTime - TimeSpan.FromSeconds(10)
                    End If

                End If
                ' Seek targets before the start are clamped: FirstActionTime of 1 s in Playing
                ' gives -1 s, which becomes 0.
                seekPosition = Max(seekPosition, TimeSpan.Zero)
                Append($"Seeking to  '{seekPosition.ToString}'")
                Await qMediaItemToStartWith.MediaPlayer.SeekPositionAsync(seekPosition, MediaPlayerState.PlayerEventArgs.ActionSourceEnum.UI)
            End If

            Append("Starting playback")
            ' PlayAsync runs whether or not a seek was made.
            Dim playResult As QaeBaseItem.CueResultEnum = Await itemToStartWith.PlayAsync

            If playResult = QaeBaseItem.CueResultEnum.Success Then
                ' The command states depend on the new Status and playback, so each is re-queried
                ' after a successful start.
                PlaySegueCommand.RaiseCanExecuteChanged()
                StopSeguePlaybackCommand.RaiseCanExecuteChanged()
                StartNewVoiceLinkCommand.RaiseCanExecuteChanged()
                StartNextItemCommand.RaiseCanExecuteChanged()
                StopSegueRecordingCommand.RaiseCanExecuteChanged()
                StopSegueCommand.RaiseCanExecuteChanged()

                NotifyPropertyChanged(NameOf(CanStartNextItem))
            Else

                ' A failed play puts the Qae into Standby with the same reason as an empty engine.
                Append("Failed to play, calling ChangeToStandby")
                _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.CliFailedToPlay, True)
                _StartPlaybackInProgress = False

                ExitMethod("Failed to play")
                Return False

            End If

            itemToStartWith = Nothing

        End If

        _StartPlaybackInProgress = False
        ExitMethod("Success")

        Return True

    End Function

#End Region

#Region " Stop Segue For User Stop Only"

    ''' <summary>
    ''' This is the one and only external call to stop playback. It should be called only by the user, from the user stop button.
    ''' </summary>
    Friend Async Sub StopSegueAsyncByUser()
        ' Being an Async Sub, the caller cannot await completion of the stop.
        Await StopSegueAsync()
    End Sub


    ''' <summary>
    ''' Stops playback regardless of current mode.
    ''' </summary>
    Public Async Function StopSegueAsync() As Task

        ' Any status other than Playing or Recording leaves playback untouched.
        Select Case Status
            Case StatusEnum.Playing
                Await StopPlaybackAsync()

            Case StatusEnum.Recording
                Await StopRecordingAsync()

            Case Else

        End Select

    End Function

#End Region

End Class

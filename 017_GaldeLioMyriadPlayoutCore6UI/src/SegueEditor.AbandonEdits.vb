' Abandons the segue editor's work and returns the segue to its live state. It takes the preview
' engine out of non-live mode, closes the preview players and abandons any recording. It then
' deletes or empties the media recorded for the item being recorded. Finally it either rereads the
' segue or, when nothing was edited, undoes what is already saved: it deletes the following voice
' track or clears every volume point and saves.
Partial Public Class SegueEditor
    Implements GongSolutions.Wpf.DragDrop.IDropTarget
    Implements ComponentModel.INotifyPropertyChanged
    Implements IDisposable
    ''' <summary>
    ''' Reverts the edit mode back to live and reloads the segue.
    ''' </summary>
    Private Async Sub AbandonEditsByUser()
        ' The user's activity is stamped first; because this is an Async Sub, the Boolean result
        ' of AbandonEditsAsync is discarded.
        UpdateUserLastActive()
        Await AbandonEditsAsync()
    End Sub
    Private Async Function AbandonEditsAsync() As Task(Of Boolean)
        If _PreviewQae?.QaeState Is Nothing OrElse
           _PreviewMediaEngine?.MediaPlayers?.Players Is Nothing OrElse
           Recorder Is Nothing OrElse
           _MyriadDatabase?.MediaBasic Is Nothing OrElse
           _Log Is Nothing Then Return False

        With _PreviewQae
            ' The mode is only changed when it is not already Live.
            If .QaeState.Mode <> DbCoreShared.QaeModeEnum.Live Then .ChangeToStandbyMode(IQae.ChangeModeReasonEnum.SegueEditor_SegueReset, True)
        End With

        ' Null entries are skipped, and each player is closed and awaited one after another.
        For Each MediaPlayer In _PreviewMediaEngine.MediaPlayers.Players.Values.Where(Function(x) x IsNot Nothing)
            Await MediaPlayer.CloseAsync(MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
        Next

        Dim SegueItem As SegueEditorItem = Nothing
        ' An index of -1 means nothing is being recorded, so SegueItem stays Nothing and the media
        ' cleanup below is skipped.
        If _RecordingSegueItemIndex >= 0 Then SegueItem = SegueItems(_RecordingSegueItemIndex)

        With Recorder
            ' Abandon is only requested when the recorder has been instantiated.
            If .Status <> MyriadMediaEngineCore6.MediaRecorderAudio.StatusEnum.NotInstantiated Then .AbandonRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.UserGestureStop)
        End With
        Status = StatusEnum.Stopped

        Dim WasRecording As Boolean = _RecordingSegueItemIndex >= 0

        If SegueItem IsNot Nothing Then
            If SegueItem.LogItem.ItemType = MyriadItemTypes.VoiceTrack Then
                ' For split voice tracks only the content of the selected station's media item is
                ' removed. Otherwise the whole media item is deleted, including from the cache.
                If IsSplitVoiceTrack Then
                    If SelectedMultiStationVtStation IsNot Nothing Then
                        Dim MediaItem = SegueItem.GetPerStationMediaItem(SelectedMultiStationVtStation.StationInfo.Model.StationId)
                        If MediaItem IsNot Nothing Then
                            Dim DeleteMediaResult = Await _MyriadDatabase.Media.RemoveItemContentAsync(MediaItem.MediaId)
                            ' A failed removal is deliberately ignored so the abandon can
                            ' continue.
                            If Not DeleteMediaResult.IsSuccess Then
                                ' Not much we can do about this, should rarely fail unless there is something very wrong with media engine, and we want to carry on anyway.
                            End If
                        End If
                    End If
                Else
                    Await _MyriadDatabase.Media.DeleteItemAsync(SegueItem.LogItem.MediaId, Nothing, New GaldeLio.MyriadDatabaseCore6.Media.DeleteItemParams(MyriadMedia.WriteMediaItemFlags.DeleteFromCache))
                End If
            End If

            Try
                If Not SegueItem.LogItem.IsVoiceLinkPlaceholder Then
                    DispatchService.Invoke(New Action(Sub()
                                                          SegueItem.MediaRemove(MediaItem.MediaDispositionEnum.Prerecorded)
                                                      End Sub))
                End If
            Catch
                ' ignore
            End Try
            _RecordingSegueItemIndex = -1
        End If

        ' Edits or a recording only need the segue reloaded from the log. With neither, the
        ' remaining branch undoes changes already saved to the log.
        If IsEdited OrElse WasRecording Then
            Await ReReadSegueAsync()
        Else
            ' The hour containing the first item's sequence base time must be editable, or nothing
            ' is changed.
            If PlayoutCoreShared.CanEditHourResult(_Log, SegueItems(0).LogItem.SequenceBaseDateTimeUtc, False) <> PlayoutCoreShared.CanEditHourResultEnum.CanEdit Then Return False
            If SegueItems.Count >= 2 AndAlso
               SegueItems(1).LogItem.ItemType = MyriadItemTypes.VoiceTrack Then
                If IsSplitVoiceTrack Then
                    ' Deleting a split voice track affects all stations, so the user must confirm;
                    ' the default button is No.
                    If HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.DeleteAllVoiceTracksPromptText, ___BRGeneral.GetApplicationTitle(), System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then Return False
                End If

                ' In split mode the delete resets the placeholder. Otherwise it removes the voice
                ' link's media item.
                Dim DeleteLogItemParams = New DeleteLogItemParams(SegueItems(1).LogItem.Reference, False)
                If IsSplitVoiceTrack Then
                    DeleteLogItemParams.ResetVoiceTrackPlaceHolder = True
                Else
                    DeleteLogItemParams.DeleteVoiceLinkMediaItem = True
                End If

                ' The first item's volume instructions and extro offset are cleared only after a
                ' successful delete; otherwise nothing is reread.
                If Await _Log.DeleteItemAsync(DeleteLogItemParams, False) Then
                    If IsSplitVoiceTrack Then
                        Await RemoveAllVolumePointsFromSegue()
                    Else
                        Try
                            DispatchService.Invoke(New Action(Sub()
                                                                  SegueItems(0).ResetVolumeInstructions()
                                                                  SegueItems(0).LogItem.ExtroOffset = Nothing
                                                                  SegueItems(0).LogItem.SaveNeeded = True
                                                              End Sub))
                        Catch
                            'ignore
                        End Try
                    End If
                    IsEdited = False
                    Await ReReadSegueAsync()
                End If
                Return True
            Else
                ' With no voice track following, abandoning means removing every volume point
                ' while a wait cursor shows.
                Using Cursor As New WaitCursor
                    Await RemoveAllVolumePointsFromSegue()
                End Using
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Items 0, 1 and 2, where present, are reset the same way. Their points are cleared and
    ''' written back under each item's semaphore, and their instructions are rebuilt. Each item's
    ''' original chain type is restored and the item is made droppable and marked for saving.
    ''' Timings are then recomputed and the segue saved.
    ''' </summary>
    Private Async Function RemoveAllVolumePointsFromSegue() As Task
        Dim SegueMainItem = SegueItems(0)
        ' Points are cleared and written to the log item while the semaphore is held; instructions
        ' are rebuilt from them only after release.
        Await SegueMainItem.VolumeInstructionPointSemaphore.WaitAsync
        If SegueMainItem.VolumeInstructionPoints IsNot Nothing Then SegueMainItem.VolumeInstructionPoints.Clear()
        SegueMainItem.LogItem.ExtroOffset = TimeSpan.Zero
        Await SegueMainItem.SetVolumePointsIntoLogItemAsync
        SegueMainItem.VolumeInstructionPointSemaphore.Release()
        SegueMainItem.CreateVolumeInstructionsFromPoints()
        SegueMainItem.LogItem.ChainType = SegueMainItem.OriginalChainType
        SegueMainItem.LogItem.IsDroppable = True
        SegueMainItem.LogItem.IsTrimmable = True
        SegueMainItem.LogItem.SaveNeeded = True

        If SegueItems.Count >= 2 Then
            Dim SegueVoiceLinkItem = SegueItems(1)
            ' The second item's start offset is cleared. In split mode a placeholder also loses
            ' its specific length.
            SegueVoiceLinkItem.LogItem.StartOffset = Nothing
            If IsSplitVoiceTrack Then
                If SegueVoiceLinkItem.LogItem.IsVoiceLinkPlaceholder Then
                    SegueVoiceLinkItem.LogItem.SpecificLength = Nothing
                End If
            End If
            Await SegueVoiceLinkItem.VolumeInstructionPointSemaphore.WaitAsync
            If SegueVoiceLinkItem.VolumeInstructionPoints IsNot Nothing Then SegueVoiceLinkItem.VolumeInstructionPoints.Clear()
            Await SegueVoiceLinkItem.SetVolumePointsIntoLogItemAsync
            SegueVoiceLinkItem.VolumeInstructionPointSemaphore.Release()
            SegueVoiceLinkItem.CreateVolumeInstructionsFromPoints()
            SegueVoiceLinkItem.LogItem.ChainType = SegueVoiceLinkItem.OriginalChainType
            SegueVoiceLinkItem.LogItem.IsDroppable = True
            SegueVoiceLinkItem.LogItem.IsTrimmable = True
            SegueVoiceLinkItem.LogItem.SaveNeeded = True
        End If

        ' With three or more items, SegueItems(1) has its extro offset zeroed, and SegueItems(2)
        ' has its points cleared without IsTrimmable being reset.
        If SegueItems.Count >= 3 Then
            Dim SegueNextItem = SegueItems(1)
            SegueNextItem.LogItem.ExtroOffset = TimeSpan.Zero
            SegueNextItem.LogItem.SaveNeeded = True

            Dim SegueNextVoiceLinkItem = SegueItems(2)
            Await SegueNextVoiceLinkItem.VolumeInstructionPointSemaphore.WaitAsync
            If SegueNextVoiceLinkItem.VolumeInstructionPoints IsNot Nothing Then SegueNextVoiceLinkItem.VolumeInstructionPoints.Clear()
            Await SegueNextVoiceLinkItem.SetVolumePointsIntoLogItemAsync
            SegueNextVoiceLinkItem.VolumeInstructionPointSemaphore.Release()
            SegueNextVoiceLinkItem.CreateVolumeInstructionsFromPoints()
            SegueNextVoiceLinkItem.LogItem.ChainType = SegueNextVoiceLinkItem.OriginalChainType
            SegueNextVoiceLinkItem.LogItem.IsDroppable = True
            SegueNextVoiceLinkItem.LogItem.SaveNeeded = True
        End If

        ' Timings are recomputed over a snapshot list of all items before the save is awaited.
        Await UpdateSegueItemTimingsAsync(SegueItems.ToList)
        Await SaveSegueInternalAsync(False)
    End Function
End Class

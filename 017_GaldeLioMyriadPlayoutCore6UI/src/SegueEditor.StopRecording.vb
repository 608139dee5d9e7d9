Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class SegueEditor
#Region "Recording"
    ''' <summary>
    ''' Returns False only when there is no recorder or no preview QAE object. It returns True
    ''' whether the recording was saved or discarded.
    ''' </summary>
    Friend Async Function StopRecordingAsync() As Task(Of Boolean)
        EnterMethod2(DebugMode.Verbose, "")
        If Recorder Is Nothing Then ExitMethod2(DebugMode.Verbose, "No Recorder object") : Return False
        If _PreviewQae Is Nothing Then ExitMethod2(DebugMode.Verbose, "No QAE object") : Return False
        Dim CustomEvent As New Dictionary(Of String, String)
        Dim CustomMetrics As New Dictionary(Of String, Double)
        ' This flag is cleared again on both the discard and the save path. It is cleared
        ' before the segue is re-read at the end.
        _SavingNewRecordingInProgress = True

        'Set it back to live audio
        Dim C As MediaRecorderAudio = Recorder
        If C.Status <> MediaRecorderAudio.StatusEnum.Stopped Then
            C.PauseRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.User)
        End If

        'Reselect live pot, in case it no longer has been selected on another device
        _PreviewQae.ChangeToStandbyMode(IQae.ChangeModeReasonEnum.RecordingStopped, True)

        If _PreviewMediaEngine?.MediaPlayers?.Players IsNot Nothing Then
            'Close all players so we dont block delete of media files
            For Each P In _PreviewMediaEngine.MediaPlayers.Players.Values.Where(Function(Player) Player IsNot Nothing)
                Await P.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Internal)
            Next
        End If

        Dim VoiceLinkItem As SegueEditorItem = Nothing
        ' Index 0 is excluded, which keeps the index - 1 lookup further down in range. Without
        ' a valid index, VoiceLinkItem stays Nothing and no segue item is updated.
        If _RecordingSegueItemIndex > 0 Then
            VoiceLinkItem = SegueItems(_RecordingSegueItemIndex)
            If VoiceLinkItem.LogItem.StartOffset.HasValue Then
                Dim StartOffset As TimeSpan = VoiceLinkItem.LogItem.StartOffset.Value
                ' A start offset of zero or more is tagged as starting second, and a negative
                ' one as starting first. The split voice track code below treats a missing
                ' offset as -1s, so it falls on the "first" side.
                If StartOffset >= TimeSpan.Zero Then
                    CustomEvent.Add("voiceLinkStartPosition", "startsSecond")
                Else
                    CustomEvent.Add("voiceLinkStartPosition", "startsFirst")
                End If
            End If
        End If


        ' The media item is captured before CloseAndSaveRecording so it can still be updated
        ' and written after the recorder has closed.
        Dim VoiceLinkMediaItem As MediaItem = C.MediaItem
        Dim DoSave As Boolean = False
        ' If the recorder was already stopped when this ran, DoSave stays False and the
        ' recording is treated as discarded without asking.
        If C.Status <> MediaRecorderAudio.StatusEnum.Stopped Then
            If C.RecordedTimeActual > TimeSpan.Zero Then
                'Ask if want to save
                ConfirmActionCaption = My.Resources.PlayoutStringResources.DoYouWantSaveThisVoiceLinkQuestionText
                ShowConfirmActions = True
                ' The result is cleared and the semaphore is created with a count of zero, so
                ' WaitAsync blocks until the confirm handling releases it. A result still left
                ' as Nothing counts as "don't save".
                _ConfirmResult = Nothing
                _ConfirmResultSemaphore = New SemaphoreSlim(0) 'Reset the semaphore for a new request
                'Wait for the confirm result to come through
                Await _ConfirmResultSemaphore.WaitAsync
                If _ConfirmResult.HasValue AndAlso _ConfirmResult.Value Then
                    DoSave = True
                Else
                    DoSave = False
                End If
                ShowConfirmActions = False
                ConfirmActionCaption = ""
                Await Task.Delay(100) 'To allow the recordviewer UI to process the button press
            Else
                'No point in the user asking to save as no time recorded
                DoSave = False
            End If
        End If

        Using WaitC As New WaitCursor
            ' Zero recorded time, a recorder that was already stopped, and a "No" answer all
            ' take this path. The method still returns True.
            If Not DoSave Then
                MetricsWatcher.TrackEvent("StopRecording", Metrics.GetPropertiesFromPairsArray("userCancelled", True.ToString), Nothing)
                _SavingNewRecordingInProgress = False
                Await AbandonEditsAsync()
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
                NotifyPropertyChanged(NameOf(CanStartNextItem))
                ExitMethod2(DebugMode.Verbose, "")
                Return True
            End If

            ' If closing and saving fails, nothing is written for the media item. The chain
            ' type, segue save and timing refresh below still run.
            If C.CloseAndSaveRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.User) Then
                CustomMetrics.Add("voiceLinkLength", VoiceLinkMediaItem.TotalLength.TotalMilliseconds)
                ' Both values are in milliseconds. For example, a 12s link in a 180s segue
                ' records 12000 and 192000.
                CustomMetrics.Add("totalSegueLength", (VoiceLinkMediaItem.TotalLength + TotalSegueLength).TotalMilliseconds)

                Dim m As MediaRange = _Media.ReadMediaRangeForId(VoiceLinkMediaItem.MediaId)
                If m IsNot Nothing Then
                    'Copy the media range custom colors to the media item
                    If m.Settings.BackColor.HasValue Then
                        VoiceLinkMediaItem.UseCustomColors = True
                        VoiceLinkMediaItem.BackColor = m.Settings.BackColor.Value
                    End If
                    If m.Settings.TextColor.HasValue Then
                        VoiceLinkMediaItem.UseCustomColors = True
                        VoiceLinkMediaItem.TextColor = m.Settings.TextColor.Value
                    End If
                Else
                    'Not editing a segue so use default colors in case the media located 
                    'is already located elsewhere in teh database and has odd colors set
                    VoiceLinkMediaItem.UseCustomColors = False
                    VoiceLinkMediaItem.BackColor = MediaItem.DefaultBackColor
                End If

                'Check to see if need to add a 'copy with process' task
                If _Log.StationSettings.SegueEditor.NormaliseNewLinks _
                    Or _Log.StationSettings.SegueEditor.AutoDetectVoiceLinkExtro Then

                    Progress = New GaldeLio.Common6.ProgressClass
                    ProgressVisible = True
                    ' With permanent processing, the audio file itself is rewritten. Otherwise
                    ' the file is left untouched and the Else branch stores the scanned levels
                    ' and a custom gain on the media item instead.
                    If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                        Dim CopyAudio As New CopyAudioFileNAudio(False)
                        AddHandler CopyAudio.ScanAudioStartEvent, AddressOf MediaFile_ScanAudioStartEvent
                        AddHandler CopyAudio.ScanAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                        AddHandler CopyAudio.ScanAudioEndEvent, AddressOf MediaFile_ScanAudioEndEvent
                        AddHandler CopyAudio.AddAudioStartEvent, AddressOf MediaFile_AddAudioStartEvent
                        AddHandler CopyAudio.AddAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                        AddHandler CopyAudio.AddAudioEndEvent, AddressOf MediaFile_ScanAudioEndEvent
                        If m IsNot Nothing AndAlso m.Settings.Normalisation.Mode <> NormaliseModeEnum.None AndAlso _Log.StationSettings.SegueEditor.NormaliseNewLinks Then
                            'Dont have an inbuilt option to do normalisation and copy in one, so do copy then do normalise scan
                            Dim SW As Stopwatch = Stopwatch.StartNew
                            Dim SWScan As New Stopwatch
                            CopyAudio.CopyDescription = $"{m.Settings.Normalisation.Summary}..."
                            If m.Settings.Normalisation.Mode = NormaliseModeEnum.Gain Then
                                CopyAudio.NormalisationMode = CopyAudioFileBase.NormaliseModeEnum.GainOnly
                            Else
                                CopyAudio.NormalisationMode = CopyAudioFileBase.NormaliseModeEnum.ScanAndNormalise
                            End If
                            CopyAudio.Normalise = True
                            CopyAudio.NormalisationdB = m.Settings.Normalisation.LeveldB
                            CopyAudio.AutoTop = False
                            ' ChangeExtension appends ".tmp" after the existing extension. For
                            ' example, "C:\Media\123.wav" becomes "C:\Media\123.wav.tmp", so
                            ' the file name before the suffix is unchanged.
                            Dim TempFilename As String = System.IO.Path.ChangeExtension(VoiceLinkMediaItem.MediaLocation, System.IO.Path.GetExtension(VoiceLinkMediaItem.MediaLocation) & ".tmp")
                            Dim Params As New CopyAudioFileParams() With {.DestFileAttributes = IO.FileAttributes.Temporary Or IO.FileAttributes.Normal, .DestinationFormat = VoiceLinkMediaItem.AudioFormat}

                            ' The processed audio goes to a side file first. Then the original
                            ' is deleted, and only after that is the side file renamed onto
                            ' the original name, since a rename fails if the target still
                            ' exists. If the copy does not return Ok, the original file is
                            ' left as recorded and no normalise metrics are added.
                            If CopyAudio.CopyAudioFile(VoiceLinkMediaItem.MediaLocation, TempFilename, Params, False) = CopyResultEnum.Ok Then
                                SW.Stop()
                                Try
                                    GeneralEx.DFSDelete(VoiceLinkMediaItem.MediaLocation)
                                    Try
                                        ' RenameFile takes only the new file name, not a path,
                                        ' so the file stays in the same folder.
                                        My.Computer.FileSystem.RenameFile(TempFilename, System.IO.Path.GetFileName(VoiceLinkMediaItem.MediaLocation))

                                        ' The peak file is regenerated because the audio was
                                        ' just rewritten. It is attached to a segue item only
                                        ' when a recording index is set.
                                        If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
                                            SWScan.Start()
                                            Dim PeakScanP As GaldeLio.Common6.ProgressItem = Nothing
                                            If Progress IsNot Nothing Then
                                                PeakScanP = New GaldeLio.Common6.ProgressItem(My.Resources.PlayoutStringResources.ScanningRecordingText)
                                                Progress.AddAction(PeakScanP)
                                            End If
                                            Dim Pf As PeakFile = _MyriadDatabase.Media.CreatePeakFile(VoiceLinkMediaItem, PeakScanP, True, False)
                                            SWScan.Stop()
                                            If _RecordingSegueItemIndex > 0 Then
                                                SegueItems(_RecordingSegueItemIndex).PeakFile = Pf
                                            End If
                                        End If


                                    Catch ex As Exception
                                        'Keep the item on the processed audio if it is still under its side file name
                                        If IO.File.Exists(TempFilename) Then VoiceLinkMediaItem.MediaLocation = TempFilename
                                        ReportError(ex.Message, ex, False)
                                    End Try
                                Catch ex As Exception
                                    ReportError(String.Format(My.Resources.PlayoutStringResources.DeletingOldFileValueErrorText, VoiceLinkMediaItem.MediaLocation), ex, False)
                                End Try
                                CustomEvent.Add("normaliseMode", CopyAudio.NormalisationMode.ToString)
                                CustomMetrics.Add("normaliseLevel", CopyAudio.NormalisePercentage)
                                ' SW stops when the copy completes, so this covers the
                                ' normalising copy only. The peak scan is timed separately and
                                ' stays at 0 when peak files are disabled.
                                CustomMetrics.Add("normaliseDuration", SW.ElapsedMilliseconds)
                                CustomMetrics.Add("peakScanDuration", SWScan.ElapsedMilliseconds)

                            End If
                        End If
                        ' This scan reads the file as it is now on disk, so it runs after any
                        ' normalised copy has replaced the original. Normalise is switched off
                        ' again because the same CopyAudio instance is reused.
                        If _Log.StationSettings.SegueEditor.AutoDetectVoiceLinkExtro Then
                            Dim SW As Stopwatch = Stopwatch.StartNew
                            CopyAudio.CopyDescription = My.Resources.PlayoutStringResources.AutoDetectingVoiceDurationEllipsisText
                            CopyAudio.Normalise = False
                            CopyAudio.AutoTop = False
                            ' The -1s value only matters if AutoFindExtro fails, and the
                            ' result is read only after an Ok return.
                            Dim FoundExtro As TimeSpan = TimeSpan.FromSeconds(-1)
                            ' The database threshold is converted from dB to a percentage and
                            ' then halved for this scan.
                            Dim ThresholdFromBottomPercentage = MultimediaApi.ConvertDecibelsToPercentage(_MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB) / 2
                            'Scan the voice link media at ThresholdFromBottomPercentage for extro

                            If CopyAudio.AutoFindExtro(VoiceLinkMediaItem.MediaLocation, ThresholdFromBottomPercentage, FoundExtro) = CopyResultEnum.Ok Then
                                SW.Stop()
                                'Successful scan for extro
                                If VoiceLinkItem IsNot Nothing Then
                                    'Update the extro offset
                                    Dim VoiceLinkLength As TimeSpan = VoiceLinkItem.LogItem.GetEffectiveAbsoluteExtro(VoiceLinkMediaItem)
                                    VoiceLinkMediaItem.Extro.SetStartAndEnd(FoundExtro, VoiceLinkMediaItem.MediaLength.End)
                                    If Not IsSplitVoiceTrack Then
                                        ' The offset counts back from the effective extro to
                                        ' the detected one. For example, 20.0s minus 18.5s
                                        ' gives 1.5s. OriginalExtroOffset is set to the same
                                        ' value. Split voice tracks skip this and update the
                                        ' following item's duck points further down.
                                        VoiceLinkItem.LogItem.ExtroOffset = VoiceLinkLength - FoundExtro
                                        VoiceLinkItem.OriginalExtroOffset = VoiceLinkItem.LogItem.ExtroOffset
                                    End If
                                    VoiceLinkItem.LogItem.SaveNeeded = True
                                End If
                                CustomMetrics.Add("extroDetectionResult", FoundExtro.TotalMilliseconds)
                                CustomMetrics.Add("extroDetectionDuration", SW.ElapsedMilliseconds)
                            End If
                        End If
                        RemoveHandler CopyAudio.ScanAudioStartEvent, AddressOf MediaFile_ScanAudioStartEvent
                        RemoveHandler CopyAudio.ScanAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                        RemoveHandler CopyAudio.ScanAudioEndEvent, AddressOf MediaFile_ScanAudioEndEvent
                        RemoveHandler CopyAudio.AddAudioStartEvent, AddressOf MediaFile_AddAudioStartEvent
                        RemoveHandler CopyAudio.AddAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                        RemoveHandler CopyAudio.AddAudioEndEvent, AddressOf MediaFile_ScanAudioEndEvent
                    Else
                        'Create a scan levels instance to handle the normalisation
                        Dim ScanLevels As New ScanFileForLevels
                        ' The threshold passed is 0.5 percent, converted to dB.
                        Dim r = ScanLevels.ScanFile(VoiceLinkMediaItem.MediaLocation, CSng(MultimediaApi.ConvertPercentageToDecibels(0.5)), Progress?.Actions?.LastOrDefault, Nothing) 'May contain levels 48000hz format if different format
                        If r?.Result Then
                            If ScanLevels.Levels IsNot Nothing Then
                                ' Levels are rounded to one decimal place before they are
                                ' stored.
                                VoiceLinkMediaItem.Levels = New MediaItemLevels(Nothing, ScanLevels.Levels.RoundValuesToDecimalPlaces(1))
                                If m IsNot Nothing AndAlso m.Settings.Normalisation.Mode <> NormaliseModeEnum.None AndAlso _Log.StationSettings.SegueEditor.NormaliseNewLinks Then
                                    ' Normalisation here is non-destructive. The gain is
                                    ' stored on the levels and the audio file is not changed.
                                    VoiceLinkMediaItem.Levels.CustomGaindB = MyriadMedia.GetCustomGainForLevels(m.Settings.Normalisation, VoiceLinkMediaItem.Levels.LevelsSummary)
                                    CustomEvent.Add("normaliseMode", m.Settings.Normalisation.Mode.ToString)
                                    CustomMetrics.Add("normaliseLeveldB", m.Settings.Normalisation.LeveldB)
                                End If
                            End If
                            If _Log.StationSettings.SegueEditor.AutoDetectVoiceLinkExtro Then
                                Dim SW As Stopwatch = Stopwatch.StartNew
                                ' The custom gain is passed in so the extro threshold is
                                ' judged at the level the item will play at. A result that is
                                ' Nothing or not greater than zero leaves the extro unchanged.
                                Using SE As New AutoExtroBydBCalculator(VoiceLinkMediaItem.MediaLocation, _MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB, VoiceLinkMediaItem?.Levels?.CustomGaindB, Nothing)
                                    AddHandler SE.ScanAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                                    Dim FoundExtro As TimeSpan? = SE.Scan()
                                    RemoveHandler SE.ScanAudioProgressEvent, AddressOf MediaFile_ScanAudioProgressEvent
                                    If FoundExtro IsNot Nothing AndAlso FoundExtro > TimeSpan.Zero Then
                                        SW.Stop()
                                        'Successful scan for extro
                                        If VoiceLinkItem IsNot Nothing Then
                                            'Update the extro offset
                                            Dim VoiceLinkLength As TimeSpan = VoiceLinkItem.LogItem.GetEffectiveAbsoluteExtro(VoiceLinkMediaItem)
                                            VoiceLinkMediaItem.Extro.SetStartAndEnd(FoundExtro.Value, VoiceLinkMediaItem.MediaLength.End)
                                            If Not IsSplitVoiceTrack Then
                                                VoiceLinkItem.LogItem.ExtroOffset = VoiceLinkLength - FoundExtro.Value
                                                VoiceLinkItem.OriginalExtroOffset = VoiceLinkItem.LogItem.ExtroOffset
                                            End If
                                            VoiceLinkItem.LogItem.SaveNeeded = True
                                        End If
                                        CustomMetrics.Add("extroDetectionResult", FoundExtro.Value.TotalMilliseconds)
                                        CustomMetrics.Add("extroDetectionDuration", SW.ElapsedMilliseconds)
                                    End If
                                    SE.Dispose()
                                End Using
                            End If
                        Else
                            'Cant know if had an error or was cancelled as if level wasnt found will not report cancel result
                            'So just dont flag that levels are set, then recompute them again
                        End If

                    End If
                End If

                Progress = Nothing
                ProgressVisible = False

                ' After the sync check, MediaLocation points at the synced file in the primary
                ' audio format. The attribute clearing and peak file update below use this new
                ' path.
                If _RemoteMode Then
                    'This checks the media file will be found in the remote sync location
                    Dim ItemArray As New List(Of MyriadDatabaseBase.SyncMediaItemsStruct) From {
                        New MyriadDatabaseBase.SyncMediaItemsStruct(VoiceLinkMediaItem, MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.AudioFileOnly)
                        }

                    CheckingMediaPresent = True
                    Await _MyriadDatabase.CheckMediaItemsSyncedAsync(ItemArray, MyriadDatabaseBase.CheckItemsSyncTypeEnum.ForRemotePlayout)
                    CheckingMediaPresent = False
                    'Update the media item with location in remote Sync
                    VoiceLinkMediaItem.MediaLocation = _MyriadDatabase.Media.GetItemFilename(VoiceLinkMediaItem.MediaId, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)
                End If
                WaitC.DisableCursorOverride = True
                If _MyriadDatabase.DatabaseSettings.Media.NewVoiceLinksPromptForExtRef Then
                    'Prompt the user to enter an external reference
                    Dim NewExtRef As String = VoiceLinkMediaItem.ExternalReference
                    If _MyriadDatabase.DatabaseSettings.Media.NewItemsAutoSetExtRef AndAlso String.IsNullOrWhiteSpace(NewExtRef) Then
                        'Get a suggestion for a new extref
                        NewExtRef = Await _MyriadDatabase.Media.GetSuggestedUniqueExternalReferenceAsync(VoiceLinkMediaItem)
                    End If
PromptForExtRef:
                    ' If the dialog is cancelled or the entry is blank, the media item's
                    ' external reference is left as it was, and any suggested value is not
                    ' applied.
                    If GoodInputbox.Show(My.Resources.PlayoutStringResources.EnterExternalReferenceForThisNewVoiceLinkColonText, NewExtRef, NewExtRef, My.Resources.PlayoutStringResources.NewVoiceLinkExternalReferenceText, Nothing) _
                        AndAlso Not String.IsNullOrWhiteSpace(NewExtRef) Then
                        'Validate the external reference
                        If _MyriadDatabase.DatabaseSettings.Media.ExternalReferencesMustBeUnique Then
                            'Verify not already in use
                            Dim MediaIds As List(Of Integer) = Await _MyriadDatabase.Media.ReadMediaIdsByExternalReferenceAsync(NewExtRef, VoiceLinkMediaItem.MediaId, False)
                            If MediaIds IsNot Nothing AndAlso MediaIds.Count Then
                                'External reference is already being used by one or  more media items
                                If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ExternalReference0AlreadyAssignedToMediaItems1DoYouWantReferenceToBeRemovedFromThoseItemsQuestionText,
                                                                 NewExtRef, vbTab & String.Join(vbCrLf & vbTab, MediaIds)),
                                                   GetApplicationTitle,
                                                   MessageBoxButton.YesNo,
                                                   MessageBoxImage.Question) = MessageBoxResult.No Then
                                    'User dont wants to use that extref, so prompt again for a different one
                                    GoTo PromptForExtRef
                                End If
                                For Each i In MediaIds
                                    ' Items the current user cannot edit keep the reference,
                                    ' so it can still appear on them after this.
                                    If DbCoreShared.CanEditMediaItem(i, CurrentUser, False) Then
                                        Await _MyriadDatabase.Media.SetItemExternalReferenceAsync(i, Nothing, False)
                                    End If
                                Next
                            End If
                        End If
                        VoiceLinkMediaItem.ExternalReference = NewExtRef
                    End If
                End If
                WaitC.DisableCursorOverride = False
                ' The item is written only after colours, levels, extro and external reference
                ' have all been set. It is flagged as a new item.
                _MyriadDatabase.Media.WriteItem(VoiceLinkMediaItem, MediaItemAdditionalInfoEnum.None, MyriadMedia.WriteMediaItemFlags.NewItem)
                ' The temporary attribute set on the processed copy and on its peak file is
                ' cleared only after the item has been saved.
                GeneralEx.ClearTemporaryFileAttribute(VoiceLinkMediaItem.MediaLocation)
                GeneralEx.ClearTemporaryFileAttribute(PeakFile.GetPeakFilename(VoiceLinkMediaItem.MediaLocation))

                If VoiceLinkMediaItem.ContentExists = ContentExistsEnum.Present Then
                    'If the user just renamed the file then peak file will think its present whereas
                    'We need to update its header to prevent false warning that was modifed and peakfile needs to be regenerated
                    PeakFile.UpdatePeakFileHeader(VoiceLinkMediaItem.MediaLocation, "")
                    If _RemoteMode Then
                        'Fix issue with ITM file showing as changed file in other instances needing rescan of peakfile
                        Await _MyriadDatabase.CheckMediaItemFileLastModifiedDateAsync(VoiceLinkMediaItem.MediaId)
                    End If
                End If

                MetricsWatcher.TrackEvent("StopRecording", CustomEvent, CustomMetrics)

            End If

            ' The item before the voice link is marked as a song with spoken word. Index - 1
            ' is at least 0 here.
            If _RecordingSegueItemIndex > 0 Then
                'Set voicelink text to default 'spokenword' text 
                SegueItems(_RecordingSegueItemIndex - 1).LogItem.ChainType = LogItemChainTypeEnum.SongWithSpokenWord
                SegueItems(_RecordingSegueItemIndex - 1).LogItem.SaveNeeded = True
            End If

            'Dont need file object as already saved to disk,  but we need the length and extro/intro settings set
            If IsSplitVoiceTrack AndAlso VoiceLinkMediaItem IsNot Nothing AndAlso IsTimingEditable Then
                'When split voice track then the indexes we need to update is one before for the new voicelink extro
                ' and one after for the new intro

                'Calculate the extro offset from end of voice track to start of following song
                Dim VLExtroOffset As TimeSpan = VoiceLinkMediaItem.Extro.Start - VoiceLinkMediaItem.MediaLength.Start
                Dim VLStartOffset As TimeSpan
                Dim NextItemIndex As Integer = _RecordingSegueItemIndex + 1
                Dim NextItem As SegueEditorItem = If(NextItemIndex < SegueItems.Count, SegueItems(NextItemIndex), Nothing)
                If NextItem IsNot Nothing Then
                    VLStartOffset = If(VoiceLinkItem.LogItem.StartOffset, TimeSpan.FromSeconds(-1))
                    'IncomingDuckPoint takes into account the voicelink specific length too 
                    Dim VLExtroOffsetIncomingDuckPoint As TimeSpan = VLExtroOffset
                    ' When the link starts first and has a specific length, that length is
                    ' removed from the duck point. For example, 18.3s minus 15.0s gives 3.3s.
                    If VLStartOffset < TimeSpan.Zero AndAlso VoiceLinkItem.LogItem.SpecificLength IsNot Nothing Then
                        'Reduce the duckpoint by the length of the voicelink from the extro offset
                        'Remove the difference in lengths to the normal end time
                        VLExtroOffsetIncomingDuckPoint = VLExtroOffset - VoiceLinkItem.LogItem.SpecificLength.Value
                    End If
                    Await AddPostSweptItemDuckPoints(NextItem, VLStartOffset, VLExtroOffsetIncomingDuckPoint, False)
                    NextItem.LogItem.SaveNeeded = True

                Else
                    'End of queue, so no scheduled item
                End If

            End If
            ' The segue is saved while the recording index is still set. Only then is the
            ' index reset to -1, meaning no recording is in progress.
            Await SaveSegueInternalAsync(True)
            _RecordingSegueItemIndex = -1


            'Rebuiild the recorderviewmodels as will now need to read new length
            For Each S In SegueItems.ToList
                If S.RecorderViewModel IsNot Nothing Then
                    S.RecorderViewModel = Nothing
                End If
            Next
            Await UpdateSegueItemTimingsAsync(SegueItems.ToList)

            ClearState()
        End Using
        C = Nothing

        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        NotifyPropertyChanged(NameOf(CanStartNextItem))
        _SavingNewRecordingInProgress = False
        ' The re-read happens after the saving flag is cleared, so the reloaded segue is not
        ' treated as still saving.
        Await ReReadSegueAsync()

        ExitMethod2(DebugMode.Verbose, "")
        Return True
    End Function

#End Region


End Class

' Starts recording a new voice link between the first two items of the segue editor. A chain of
' guard checks runs first: the feature enabler, the user's permission, edit rights for the hour,
' the item count, database references and locked items. Each failed check shows a warning, records
' a metrics event and returns. The method then stops preview playback, prepares the outcue item's
' chain type and optional fade points, picks or creates the media item to record into, and starts
' the recorder. The recording either fills the voice link already at index 1 or is inserted there
' as a new log item, and playback then starts in recording mode; if playback fails, the item at
' the recording index is removed and the recording is abandoned.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Windows
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.GenericExtensions
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.HtmlRenderer.Core.Utils
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadCoreShared
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Extensions
Imports GaldeLio.MyriadMediaEngineCore6.MediaRecorderBase.RecordingTranscriber.SttProviders
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.LibVlc
Imports GaldeLio.MyriadPlayoutCore6.STT.OpenVino
Imports GaldeLio.SmoothStream6
Imports CsvHelper
Imports GongSolutions.Wpf
Imports HtmlRenderer.WPF
Imports Microsoft.Win32
Imports Prism.Commands
Imports System.IO
Imports GongSolutions.Wpf.DragDrop
Imports System.Windows.Threading

Partial Public Class SegueEditor
    Implements IDropTarget, INotifyPropertyChanged, IDisposable

#Region "New link"

    ''' <summary>
    ''' Creates a new VT element with an appropriate name.
    ''' </summary>
    Private Async Sub StartNewVoiceLinkAsync()
        ' User activity is recorded before the reentry check, so an attempt that is ignored still
        ' counts as activity.
        UpdateUserLastActive()
        ' Because this is an Async Sub, callers cannot await it, so these two flags are what stop
        ' a second start from overlapping one that is still being set up.
        If _StartNewLinkInProgress OrElse _StartPlaybackInProgress Then
            Exit Sub
        End If
        ___BRDebug.EnterMethod2(DebugMode.SegueEditor, "")

        'Check enabler
        If StationEnabler IsNot Nothing AndAlso Not StationEnabler.VoiceTracking Then
            ' When the station enabler lacks voice tracking, the user is asked whether they want
            ' more information, with Yes as the default button; the method returns whatever they
            ' choose.
            Dim choice = MessageBox.Show(PlayoutStringResources.RecordingVoiceLinksOptionalFeatureRequiresMyriadStandardOrHigherWouldYouLikeMoreInformationQuestionText,
                                         GetApplicationTitle(),
                                         MessageBoxButton.YesNo,
                                         MessageBoxImage.Question,
                                         MessageBoxResult.Yes)
            If choice = MessageBoxResult.Yes Then
                ' Opens the feature information page through the shared URL command.
                Helpers.OpenUrlCommand.Execute("https://www.vendor.example/mv6feat")
            End If
            Exit Sub
        End If
        ' Metrics payload shared by every TrackEvent call below, for example a 95 second segue of
        ' three items gives totalSegueLength 95000 and numberSegueItems 3.
        Dim metricsParams As New Dictionary(Of String, Double) From {{"totalSegueLength", TotalSegueLength.TotalMilliseconds},
                                                                     {"numberSegueItems", SegueItems.Count}
                                                                    }
        ' Validate
        'if we are in remote mode then user must have 'CanRecordVoiceLinks' permission
        'If we are not in remote mode then any user can record VT - though they may still be prevented by other sorts of permission
        If _MyriadDatabase.CurrentUser IsNot Nothing AndAlso Not _MyriadDatabase.CurrentUser.MyriadPermissions.Log.CanRecordVoiceLinks Then
            ' A null current user skips this permission check entirely; only a known user who
            ' lacks CanRecordVoiceLinks is stopped here.
            HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YouDoNotHavePermissionsToRecordNewVoiceLinksIntoScheduledLogText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            MetricsWatcher.TrackEvent("StartNewVoiceLink", Metrics.GetPropertiesFromPairsArray("failedToRecord", "cantRecordVoiceLinks"), metricsParams)
            Exit Sub
        End If

        ' Edit rights are judged for the hour holding the outcue item's sequence time, and any
        ' result other than CanEdit is sent to metrics by its enum name.
        Dim canEditHourResult = PlayoutCoreShared.CanEditHourResult(_Log, SegueItems(0).LogItem.SequenceBaseDateTimeUtc, True)
        If canEditHourResult <> PlayoutCoreShared.CanEditHourResultEnum.CanEdit Then
            HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YouCannotRecordNewLinkHereBecauseYouDoNotHavePermissionsToEditThisHourText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            MetricsWatcher.TrackEvent("StartNewVoiceLink", Metrics.GetPropertiesFromPairsArray("failedToRecord", canEditHourResult.ToString), metricsParams)
            Exit Sub
        End If

        ' A link needs an outcue item and a following item to sit between.
        If SegueItems.Count < 2 Then
            HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YouCannotRecordNewLinkHereBecauseYouMustRecordBetweenTwoItemsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            MetricsWatcher.TrackEvent("StartNewVoiceLink", Metrics.GetPropertiesFromPairsArray("failedToRecord", "notEnoughItems"), metricsParams)
            Exit Sub
        End If
        ' A Reference of 0 marks an item with no database record, as the message shown says; Or
        ' evaluates both sides, which is fine here because the count check above guarantees two
        ' items.
        If SegueItems(0).LogItem.Reference = 0 Or SegueItems(1).LogItem.Reference = 0 Then
            HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YouCannotRecordNewLinkHereBecauseAtLeastOneTheseItemsHasNotBeenCreatedInDatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            MetricsWatcher.TrackEvent("StartNewVoiceLink", Metrics.GetPropertiesFromPairsArray("failedToRecord", "itemMissingReference"), metricsParams)
            Exit Sub
        End If
        ' Unless the station allows it, recording is blocked only when both neighbours are locked;
        ' one locked item on its own is accepted.
        If Not _Log.StationSettings.SegueEditor.AllowInsertVoiceLinksBetweenLockedItems Then
            If SegueItems(0).LogItem.IsLocked AndAlso SegueItems(1).LogItem.IsLocked Then
                HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.YouCannotRecordNewLinkHereBecauseBothItemsAreLockedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                MetricsWatcher.TrackEvent("StartNewVoiceLink", Metrics.GetPropertiesFromPairsArray("failedToRecord", "bothItemsLocked"), metricsParams)
                Exit Sub
            End If
        End If


        ' The log is cast to MyriadLog for the placeholder and VT media creation calls below; a
        ' log of any other type throws InvalidCastException here.
        Dim log = DirectCast(_Log, MyriadLog)

        ' The success event carries no properties, which separates it from the failure events that
        ' carry a failedToRecord reason.
        MetricsWatcher.TrackEvent("StartNewVoiceLink", Nothing, metricsParams)

        'Is this a split voice track recording
        Dim voiceLinkPlaceholder As SegueEditorItem = Nothing
        ' Stays Nothing unless item 1 is a placeholder; later steps use it to choose the media id,
        ' the maximum recording length, the title and whether the log item is filled from the
        ' media item.
        Dim voiceTrackPlaceholderParams As VoiceTrackPlaceholderParams = Nothing

        'If the player is doing preview playback then stop it and any logging
        If _PreviewQae.QaeState.Mode <> DbCoreShared.QaeModeEnum.NotRunning Then
            ___BRDebug.Append("PreviewQae is running, calling stop", DebugMode.SegueEditor, DebugIndent.None)
            ' Preview playback is stopped and awaited so the player is free for the recording
            ' playback started near the end.
            Await StopPlaybackAsync()
        End If

        'Deal with existing items - if this is a split voice track recording we could be sending it as preparation for multiple stations and stations may already have some elements set for the first (outcue) item
        'Ensure effective live status is off
        If IsSplitVoiceTrack AndAlso Not IsTimingEditable Then
            ' Split tracks whose timing cannot be edited keep a hook chain on the outcue; in every
            ' other case the outcue is set to Fixed, which the comment above ties to turning
            ' effective live status off.
            SegueItems(0).LogItem.ChainType = LogItemChainTypeEnum.LinkStartUncontrolledWithHook
        Else
            SegueItems(0).LogItem.ChainType = LogItemChainTypeEnum.Fixed
        End If

        ' Any exception while detecting the placeholder is swallowed, so the two variables keep
        ' whatever had been assigned before the failure.
        Try
            ' Any voice link item at index 1 becomes the target to record into, but only a
            ' placeholder supplies params and is rechained as bound ahead.
            If SegueItems(1).LogItem.ItemType = MyriadItemTypes.VoiceLink Then
                voiceLinkPlaceholder = SegueItems(1)
                If voiceLinkPlaceholder.LogItem.IsVoiceLinkPlaceholder Then
                    'Get voice track placeholder params
                    voiceTrackPlaceholderParams = voiceLinkPlaceholder.VoiceTrackPlaceholderParams
                    If voiceTrackPlaceholderParams Is Nothing Then
                        ' A placeholder with no stored params gets default ones, so the later
                        ' checks that look at the params see a non-null object.
                        voiceTrackPlaceholderParams = New VoiceTrackPlaceholderParams
                    End If

                    'Ensure chain type is bound ahead
                    voiceLinkPlaceholder.LogItem.ChainType = LogItemChainTypeEnum.VoiceLinkBoundAhead
                End If

            End If
        Catch ex As Exception

        End Try

        ' With no voice link to reuse, trailing items are trimmed down to two so the new link can
        ' be inserted at index 1 between them.
        If voiceLinkPlaceholder Is Nothing Then
            'Remove any items after item 0 so there are only two
            While SegueItems.Count > 2

                ' Removal runs directly on the UI thread or when there is no WPF application; from
                ' any other thread it is marshalled with Invoke, which blocks until it finishes,
                ' so the Count in the loop condition is up to date.
                If Application.Current Is Nothing OrElse Application.Current.Dispatcher.CheckAccess() Then
                    SegueItems.RemoveAt(SegueItems.Count - 1)
                Else
                    Application.Current.Dispatcher.Invoke(Sub()
                                                              SegueItems.RemoveAt(SegueItems.Count - 1)
                                                          End Sub)
                End If

            End While
        End If

        'Check if we need to fade out the outcue item to allow fast forward preview
        Dim outcueFadeItem = SegueItems(0)
        ' Songs and non-song items have separate auto-trim switches that decide whether the outcue
        ' is faded ahead of a voice link.
        Dim outCueFadeNeeded As Boolean = False
        Dim autoTrimSettings = _Log.StationSettings.AutoTrim
        If outcueFadeItem.LogItem.ItemType = MyriadItemTypes.Song Then
            outCueFadeNeeded = autoTrimSettings.AllowFadeItemsPreVoiceLinks
        Else
            outCueFadeNeeded = autoTrimSettings.AllowFadeNonSongItemsPreVoiceLinks
        End If

        If outCueFadeNeeded Then
            Try
                ' The semaphore serialises changes to this item's volume points, and Finally
                ' releases it even if the removal throws.
                Await outcueFadeItem.VolumeInstructionPointSemaphore.WaitAsync

                ' Every point with a Reference of 1000 or more is removed, and ToList takes a
                ' snapshot first so the collection is not changed while it is being enumerated.
                Dim pointsToDelete = outcueFadeItem.VolumeInstructionPoints.Where(Function(item) item.Reference >= 1000).ToList


                For Each item In pointsToDelete
                    If item.Reference >= 1000 Then
                        outcueFadeItem.RemoveVolumeInstructionPoint(item.Reference)
                    End If
                Next
            Catch ex As Exception

            Finally
                outcueFadeItem.VolumeInstructionPointSemaphore.Release()
            End Try

            'Add a new fade start point
            outcueFadeItem.SetAllPointsByTypeAutoGeneratedBySyncLock(MediaVolumePoint.PointTypeEnum.VolumeFadeStart, True) 'Ensures fade point at the end of the outcue is present
            ' Instructions are rebuilt from the updated points before being written into the log
            ' item, so the log item receives the new fade.
            outcueFadeItem.CreateVolumeInstructionsFromPoints()
            Await outcueFadeItem.SetVolumePointsIntoLogItemAsync()
        End If

        outcueFadeItem = Nothing
        'Work out VT media item
        Dim nextItem = SegueItems.LastOrDefault
        ' nextItem, the last item, supplies the start time and log item that anchor the new link;
        ' when a reused voice link kept extra items, it is the final one of those rather than
        ' index 1.
        Dim vtMediaItem As MediaItem = Nothing
        ' Only the separate-VT-per-station mode without audio data builds its media item here; all
        ' other cases fall through to the media id selection below.
        If voiceTrackPlaceholderParams IsNot Nothing AndAlso voiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.SeparateVtForEachStationWithoutAudioData Then


            'Get any per station media id
            Dim vtMediaStationId = StationId   'Some time in the future we might allow access to this from other stations if an option is set
            ' The selected multi-station entry, when one is chosen, overrides the editor's own
            ' station as the owner of the VT media.
            If voiceTrackPlaceholderParams IsNot Nothing AndAlso voiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.SeparateVtForEachStationWithoutAudioData AndAlso SelectedMultiStationVtStation IsNot Nothing Then
                vtMediaStationId = SelectedMultiStationVtStation.StationInfo.Model.StationId
            End If

            'Read or add per station vt arrangement
            Dim createItemResult = log.ReadOrCreateVtPlaceholderSplitStationItems(voiceLinkPlaceholder.LogItem, voiceTrackPlaceholderParams, nextItem.LogItem, vtMediaStationId, CurrentUser)
            ' Any non-empty failure message aborts; the in-progress flag has not been set yet, so
            ' returning here needs no reset.
            If createItemResult.FailOrExceptionMessage > "" Then
                HelperWpf.TopMostMessageBox.Show($"Failed to create Voice Track Media items: {createItemResult.FailOrExceptionMessage}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

                ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "Failed to create split station items")
                Exit Sub
            End If
            vtMediaItem = createItemResult.RecordingMediaItem
            ' The recording target is the database filename for this media id in the primary audio
            ' format.
            vtMediaItem.MediaLocation = _MyriadDatabase.Media.GetItemFilename(vtMediaItem.MediaId, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)
            If voiceLinkPlaceholder IsNot Nothing Then
                voiceLinkPlaceholder.LogItem.MediaItem = vtMediaItem
                voiceLinkPlaceholder.PerStationMediaListItem = createItemResult.PerStationMediaListItem
            End If
            ' The selected station entry is marked as having a voice track with this media id.
            If SelectedMultiStationVtStation IsNot Nothing Then
                SelectedMultiStationVtStation.VoiceTrackMediaId = vtMediaItem.MediaId
                SelectedMultiStationVtStation.HasVoiceTrackWithLength = True
            End If

        End If

        ' The flag is held while the recorder and log item are being set up, and every early
        ' return after this point clears it.
        _StartNewLinkInProgress = True
        ' The new link always sits at index 1, between the outcue item and the next item.
        _RecordingSegueItemIndex = 1

        If vtMediaItem Is Nothing Then

            'Check if we should use pre-existing media id
            Dim newMediaId As Integer

            ' Media id priority is the reused item's own id, then the placeholder params' existing
            ' id, then the first free voice link id; for example a placeholder with MediaId 0 and
            ' ExistingMediaId mode with id 5123 records into 5123.
            If voiceLinkPlaceholder?.LogItem IsNot Nothing AndAlso voiceLinkPlaceholder.LogItem.MediaId > 0 Then
                newMediaId = voiceLinkPlaceholder.LogItem.MediaId
            ElseIf voiceTrackPlaceholderParams IsNot Nothing AndAlso voiceTrackPlaceholderParams.MediaIdMode = VtPlaceholderMediaIdModeEnum.ExistingMediaId AndAlso voiceTrackPlaceholderParams.MediaId > 0 Then
                newMediaId = voiceTrackPlaceholderParams.MediaId
            Else
                'Create a new MediaItem with that id and record into
                newMediaId = _Media.FindFirstAvailableIdByItemType(MyriadItemTypes.VoiceLink, False, True, False)
            End If

            ' An id of 0 means none was available; the warning is shown only in remote mode, while
            ' local mode returns silently.
            If newMediaId = 0 Then
                If _RemoteMode Then
                    HelperWpf.TopMostMessageBox.Show(PlayoutStringResources.NoAvailableMediaIdsInVTRangeMessageText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

                End If
                _StartNewLinkInProgress = False
                ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "Failed to find available media Id")
                Exit Sub
            End If
            ' The VT media item is built for the chosen id relative to the next item's log item.
            vtMediaItem = log.GetNewVtMediaItem(newMediaId, nextItem.LogItem, False, CurrentUser)
        End If

        If _RemoteMode Then
            'make sure the media doesn't already exist
            'if it does exist no need to report an error message. All of this logic will get skipped later too.
            Dim mediaItemsToCheck = New List(Of MyriadDatabaseBase.SyncMediaItemsStruct) From {New MyriadDatabaseBase.SyncMediaItemsStruct(vtMediaItem, MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.AddOrUpdate)}
            ' CheckingMediaPresent is raised only for the duration of the check-only sync call
            ' that tests whether the media already exists.
            CheckingMediaPresent = True
            Await _MyriadDatabase.CheckMediaItemsSyncedAsync(mediaItemsToCheck, MyriadDatabaseBase.CheckItemsSyncTypeEnum.CheckOnly)
            CheckingMediaPresent = False
        End If

        Dim startRecordingParams = New AudioRecorderBase.RecordFileParams
        startRecordingParams.Filename = vtMediaItem.MediaLocation
        ' Only MaximumDuration mode caps the recording length; other duration modes leave it
        ' unset.
        If voiceTrackPlaceholderParams IsNot Nothing AndAlso voiceTrackPlaceholderParams.DurationMode = VtPlaceholderDurationModeEnum.MaximumDuration Then
            startRecordingParams.MaximumLength = voiceTrackPlaceholderParams.Duration
        End If
        ' The recorder waits for a marker instead of starting to capture at once.
        startRecordingParams.StartMode = AudioRecorderBase.RecordFileParams.StartModeEnum.WaitForMarker
        ' A level trigger percentage is set only when timing is editable and the user's
        ' preferences enable it, which is the same condition that later arms WaitForLevel.
        If IsTimingEditable Then
            If CurrentUser?.Preferences?.SegEdit IsNot Nothing Then
                If CurrentUser.Preferences.SegEdit.UseLevelTrigger Then
                    startRecordingParams.LevelTriggerPercent = CurrentUser.Preferences.SegEdit.LevelTriggerPercent
                End If
            End If
        End If

        If _RemoteMode Then
            'Always record as 16 bit CD quality (stereo) in remote mode
            'We will convert to AAC or Opus if needed for upload to a remote client from the primary format in the database
            startRecordingParams.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.Pcm16bit, AudioFormat.SamplerateEnum.cdQuality, AudioFormat.ChannelsEnum.Stereo)
        Else
            startRecordingParams.DestinationFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
        End If

        startRecordingParams.WritePeakFile = _MyriadDatabase.DatabaseSettings.Media.PeakFilesCreateWhileRecording
        If _PreviewMediaEngine.Settings.NewMedia.RecordMediaLocally Then
            ' Local recording writes into the system temp path.
            startRecordingParams.RecordingTemporaryPath = Path.GetTempPath
        End If
        ' If the recorder refuses to start, the flag is cleared and the method returns; nothing
        ' has been inserted yet, so no other cleanup is needed.
        If Not Recorder.RecordItem(vtMediaItem, startRecordingParams, MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.Gui) Then
            _StartNewLinkInProgress = False
            ___BRDebug.ExitMethod2(DebugMode.SegueEditor, $"Failed to start recording into {vtMediaItem.MediaId}")
            Exit Sub
        End If

        ' The media item is written to the database before any log item is filled or inserted.
        _Media.WriteItem(vtMediaItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.DetectBlankPeakWaveform)
        'If we are doing a split voice track form then there will already be an item for it in the hour so we can update that
        'otherwise we need to insert a new item
        If voiceLinkPlaceholder IsNot Nothing Then
            'Update logItem
            'Ensure we don't expand the single media item result set of the split child items into the table unless they actually merge back together
            'if that does happen any expanded item will be removed from the log by FindLogItemsUsingSplitMediaId
            If voiceTrackPlaceholderParams Is Nothing OrElse voiceTrackPlaceholderParams.MultiStationMode <> VtPlaceholderMultiStationModeEnum.SeparateVtForEachStationWithoutAudioData Then
                ' The log item is filled from the media item except in per-station mode without
                ' audio data, which follows the reason given above.
                MyriadLog.FillLogItemFromMediaItem(voiceLinkPlaceholder.LogItem, vtMediaItem, MediaItemTypes.VoiceLink, MyriadLog.FillLogItemChainTypeEnum.DoNotSet, _MyriadDatabase, StationId, AttributesStationId)
            End If
            ' A non-empty title from the params replaces the item title.
            If voiceTrackPlaceholderParams IsNot Nothing AndAlso voiceTrackPlaceholderParams.ItemTitle > "" Then voiceLinkPlaceholder.LogItem.ItemTitle = voiceTrackPlaceholderParams.ItemTitle
            If IsTimingEditable Then
                ' These settings match the ones given to a newly inserted link below, so both
                ' paths leave the item in the same being-created state.
                voiceLinkPlaceholder.LogItem.StartOffset = TimeSpan.FromSeconds(-1)
                voiceLinkPlaceholder.LogItem.IsBeingCreated = True
                voiceLinkPlaceholder.LogItem.SaveNeeded = True
                voiceLinkPlaceholder.StartTimeInSegue = nextItem.StartTimeInSegue
            End If
            ' A recorder view model and the recorder's peak file tie the live recording to the
            ' editor item.
            voiceLinkPlaceholder.RecorderViewModel = New MyriadDatabaseCore6.UI.MediaRecorderViewModel(Recorder, _MyriadDatabase)
            voiceLinkPlaceholder.PeakFile = Recorder.PeakFile
        Else
            'Add log item
            Dim item = _Log.GetNewLogItemFromMediaItem(vtMediaItem)

            ' The new item's sequence is placed directly after the outcue item.
            item.ItemSequence = _Log.GetInsertSequenceAfter(SegueItems(0).LogItem.ItemSequence, True, False)
            item.EstimatedStartDateTimeUtc = nextItem.LogItem.EstimatedStartDateTimeUtc
            ' Like a reused placeholder, the new link is chained bound ahead to the next item.
            item.ChainType = LogItemChainTypeEnum.VoiceLinkBoundAhead
            item.StartOffset = TimeSpan.FromSeconds(-1)
            item.IsBeingCreated = True
            item.SaveNeeded = True
            Dim viewItem = PlayoutCoreShared.GetNewViewItem(_MyriadDatabase, _Log?.MyriadItemTypeDetailsDictionary, item, _AttributesStationId)
            Dim voiceLink = New SegueEditorItem(viewItem)
            voiceLink.RecorderViewModel = New MyriadDatabaseCore6.UI.MediaRecorderViewModel(Recorder, _MyriadDatabase)
            voiceLink.PeakFile = Recorder.PeakFile
            voiceLink.StartTimeInSegue = nextItem.StartTimeInSegue
            voiceLink.IndexInSegue = _RecordingSegueItemIndex
            ' Inserting at index 1 shifts each later item up by one, for example the former item 1
            ' becomes item 2 and its IndexInSegue rises to match.
            SegueItems.Insert(_RecordingSegueItemIndex, voiceLink)

            For Each segueItem In SegueItems.Skip(_RecordingSegueItemIndex + 1)
                segueItem.IndexInSegue += 1
            Next
        End If
        ' The segue view is rebuilt from a snapshot of the current items.
        ResetSegueView(SegueItems.ToList)

        ' Setup is complete, so the flag is cleared before the recording playback starts.
        _StartNewLinkInProgress = False

        ' Playback starts in Recording status from position 0; the result decides whether the
        ' recording goes ahead or is undone.
        If Await StartPlaybackInternalAsync(StatusEnum.Recording, 0, True) Then

            If IsTimingEditable AndAlso CurrentUser IsNot Nothing Then
                With Recorder
                    If CurrentUser.Preferences?.SegEdit IsNot Nothing AndAlso CurrentUser.Preferences.SegEdit.UseLevelTrigger Then
                        ' With the level trigger enabled, the recorder is armed to wait for input
                        ' level.
                        .WaitForLevel(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.Internal)
                    End If

                End With
            End If
            ' The recording command is told to re-query whether it can run, now that recording has
            ' started.
            StartRecordingVoiceLinkCommand.RaiseCanExecuteChanged()
        Else
            'Remove the new vt
            If _RecordingSegueItemIndex >= 0 Then
                ' On failure, the item at the recording index is removed, which is either the
                ' inserted link or the reused voice link, using the same dispatcher rule as the
                ' trimming loop.
                If Application.Current Is Nothing OrElse Application.Current.Dispatcher.CheckAccess Then
                    SegueItems.RemoveAt(_RecordingSegueItemIndex)
                Else
                    Application.Current.Dispatcher.Invoke(Sub()
                                                              SegueItems.RemoveAt(_RecordingSegueItemIndex)
                                                          End Sub)
                End If

            End If
            ' The recording that had started is abandoned, so no capture is left running for a
            ' link that is no longer shown.
            Recorder.AbandonRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.Internal)
        End If
        ___BRDebug.ExitMethod2(DebugMode.SegueEditor, "")
    End Sub

#End Region

End Class

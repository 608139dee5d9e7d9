Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Prism.Commands

Partial Public Class SmoothEditWindow
    Inherits Window

    ''' <summary>
    ''' Progress of the window's long-running actions (import, scan, mixdown), shown in its progress
    ''' bar; created on first use.
    ''' </summary>
    Public ReadOnly Property Progress As ProgressClass
        Get
            If _Progress Is Nothing Then _Progress = New ProgressClass
            Return _Progress
        End Get
    End Property

    ''' <summary>
    ''' Writes a line about the editor to the debug log, headed by the calling method.
    ''' </summary>
    Private Sub Debug(Optional message As String = "", <CallerMemberName> Optional caller As String = "")
        ___BRDebug.Append("SmoothEditWindow." & caller & ": " & message, DebugMode.Normal, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Writes a line about an edit to the debug log at the level given (a <see cref="DebugMode"/> value).
    ''' </summary>
    Private Sub DebugEditing(message As String, Optional level As Integer = DebugMode.Normal, <CallerMemberName> Optional caller As String = "")
        ___BRDebug.Append("SmoothEditWindow." & caller & ": " & message, CType(level, DebugMode), DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Refreshes the enabled state of the transport and editing buttons.
    ''' </summary>
    Private Sub UpdateButtons()
        For Each Command As Prism.Commands.DelegateCommandBase In New Prism.Commands.DelegateCommandBase() {PlayPauseCommand, PlayStopCommand, StopPlaybackCommand, PlayBySpaceBarCommand, SeekStartCommand, SeekEndCommand,
                             SeekForwardCommand, SeekBackwardCommand, PlayHookCommand, PlayIntroCommand, PlayEndingCommand, FindExtroCommand,
                             ScanWaveformCommand, OpenFullEditCommand, SaveMediaItemCommand, SaveCloseCommand, ExportSectionToMediaItemCommand, ExternalEditorCommand}
            Command?.RaiseCanExecuteChanged()
        Next
        AudioEditorActionCommand?.RaiseCanExecuteChanged()
        SetRecordStatusButtons()
    End Sub

    Private Sub SetRecordStatusButtons()
        RecordActionCommand?.RaiseCanExecuteChanged()
    End Sub

    Private Sub UpdateZoomButtons()
        _ZoomCommand?.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Refreshes the position shown and the zoom buttons after the transport changed.
    ''' </summary>
    Private Sub UpdateWindow()
        If _AxEditor IsNot Nothing Then _AxEditor_ChangePosition(_AxEditor, Nothing)
        UpdateZoomButtons()
    End Sub

    ''' <summary>
    ''' Zooms the waveform (or the full editor, when it is open): in, out, onto the selection (Zoom), its
    ''' start or end, onto the selection with a second each side to resize it (Section), or the whole item.
    ''' </summary>
    Private Sub ZoomExecute(mode As SmoothEditZoomModeEnum?)
        If Not mode.HasValue OrElse _MediaItem Is Nothing Then Exit Sub
        If _OpenEditorMode = EditMediaTypeEnum.AxEditor AndAlso _AxEditor IsNot Nothing Then
            With _AxEditor.Editor
                Select Case mode.Value
                    Case SmoothEditZoomModeEnum.ZoomIn : .ZoomIn()
                    Case SmoothEditZoomModeEnum.ZoomOut : .ZoomOut()
                    Case SmoothEditZoomModeEnum.ZoomEntire : .ZoomFull()
                    Case Else : .Zoom(.Position.StartSelect, .Position.EndSelect)
                End Select
            End With
        ElseIf WaveformDisplayView IsNot Nothing Then
            With WaveformDisplayView
                Dim ViewStart = .CurrentViewStart
                Dim ViewLength = .CurrentViewLength
                Select Case mode.Value
                    Case SmoothEditZoomModeEnum.ZoomIn
                        .SetCurrentView(ViewStart + TimeSpan.FromTicks(ViewLength.Ticks \ 4), TimeSpan.FromTicks(ViewLength.Ticks \ 2))
                    Case SmoothEditZoomModeEnum.ZoomOut
                        .SetCurrentView(Max(TimeSpan.Zero, ViewStart - TimeSpan.FromTicks(ViewLength.Ticks \ 2)), TimeSpan.FromTicks(ViewLength.Ticks * 2))
                    Case SmoothEditZoomModeEnum.ZoomSelectionStart
                        .SetCurrentView(Max(TimeSpan.Zero, .HighlightStartTime - TimeSpan.FromTicks(ViewLength.Ticks \ 2)), ViewLength)
                    Case SmoothEditZoomModeEnum.ZoomSelectionEnd
                        .SetCurrentView(Max(TimeSpan.Zero, .HighlightStartTime + .HighlightLength - TimeSpan.FromTicks(ViewLength.Ticks \ 2)), ViewLength)
                    Case SmoothEditZoomModeEnum.ZoomSelection, SmoothEditZoomModeEnum.Zoom
                        If .HighlightLength > TimeSpan.Zero Then .SetCurrentView(.HighlightStartTime, .HighlightLength)
                    Case SmoothEditZoomModeEnum.Section
                        If .HighlightLength > TimeSpan.Zero Then .SetCurrentView(Max(TimeSpan.Zero, .HighlightStartTime - TimeSpan.FromSeconds(1)), .HighlightLength + TimeSpan.FromSeconds(2))
                    Case SmoothEditZoomModeEnum.ZoomEntire
                        .SetCurrentView(TimeSpan.Zero, _MediaItem.TotalLength)
                End Select
            End With
        End If
        UpdateZoomButtons()
    End Sub

    ''' <summary>
    ''' Plays the loop: it becomes the selection and is played from its start.
    ''' </summary>
    Private Async Sub PlayLoop(loopItem As MediaLoopTiming)
        If _MediaItem Is Nothing OrElse loopItem Is Nothing Then Return
        Await SeekToPositionAsync(loopItem.Start)
        SetSelection(loopItem.Start, loopItem.Length)
        PlayMode = PSQAudioEditorAx.PlayModeEnum.psFromTo
        If TransportStatus <> SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()
    End Sub

    ''' <summary>
    ''' Levels of the audio now playing, for the meters.
    ''' </summary>
    Public Property CurrentLevels As LevelsStructure
        Get
            Return _CurrentLevels
        End Get
        Set(value As LevelsStructure)
            _CurrentLevels = value
            NotifyPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Scans the audio for its peak levels and sets the custom play-gain to the most the peaks allow
    ''' (a tenth of a decibel below full scale).
    ''' </summary>
    Private Async Sub AutoDetectPlayGainAsync()
        If _MediaItem Is Nothing OrElse ViewModel Is Nothing Then Return
        If Not Await Dispatcher.InvokeAsync(Function() ScanMediaItemLevels()) Then Return
        ViewModel.UpdatePlayGainIndicators()
        If ViewModel.MaxCustomPlayGain >= 99 Then Return
        ViewModel.UseCustomPlayGain = True
        ViewModel.CustomPlayGain = CSng(Math.Floor((ViewModel.MaxCustomPlayGain - 0.1) * 10) / 10)
        ViewModel.UpdateLevelsFromPlayGain()
    End Sub

    ''' <summary>
    ''' Opens the item's audio file in the full audio editor. False when there is no file or it won't open.
    ''' </summary>
    Private Async Function ShowOpenFullEditorAsync() As Task(Of Boolean)
        If _AxEditor Is Nothing OrElse _MediaItem Is Nothing OrElse String.IsNullOrWhiteSpace(_MediaItem.MediaLocation) Then Return False
        ' The player lets go of the file first, so the editor can open and later save it.
        If _Player IsNot Nothing AndAlso _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Internal)
        End If
        Try
            _AxEditor.Editor.Open(_MediaItem.MediaLocation)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return False
        End Try
        If _EditorHost IsNot Nothing Then _EditorHost.Visibility = Visibility.Visible
        OpenEditorMode = EditMediaTypeEnum.AxEditor
        UpdateMarkers()
        UpdateButtons()
        UpdateZoomButtons()
        Return True
    End Function

    ''' <summary>
    ''' Restores the deleted version of the item being edited into the item given.
    ''' </summary>
    Private Function RestorePreviousVersionAsync(previousVersion As MyriadMedia.DeletedItemInfo, destMediaId As Integer) As Task(Of BooleanResult)
        Return _MyriadDatabase.Media.RestorePreviousVersionAsync(_MediaItem.MediaId, destMediaId, previousVersion.DeletionDateUtc, Progress)
    End Function

    ''' <summary>
    ''' Raises a property-changed event (its handlers, which may be none) for the property named.
    ''' </summary>
    Private Sub FireHandlerEvent(handler As PropertyChangedEventHandler, sender As Object, propName As String)
        handler?.Invoke(sender, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The player the window previews the item with: a local player of its own, set up like the
    ''' engine's preview player (or its first player).
    ''' </summary>
    Private Function CreateEditPlayer() As MediaPlayerLocal
        If _MediaEngine Is Nothing Then Return Nothing
        Dim settings = _MediaEngine.Settings
        Dim playerSettings As PlayerSettings = Nothing
        If settings IsNot Nothing Then
            Dim previewNumber As Integer = settings.PlayerOrders.GetByItemType(PlayerOrderSettings.ItemTypesEnum.PreviewItem).FirstPlayer
            If Not settings.Players.TryGetValue(previewNumber, playerSettings) Then settings.Players.TryGetValue(1, playerSettings)
        End If
        Dim localPlayer As New MediaPlayerLocal With {.ResolveMediaLocationAsync = _MediaEngine.ResolveMediaLocationAsync}
        localPlayer.SetReportErrors(False)
        localPlayer.InitialisePlayer(0, If(playerSettings, New PlayerSettings), MediaContentTypesEnum.AllMediaTypes, 100.0F, settings?.SmoothStream)
        localPlayer.InitialiseListPlayer(False)
        Return localPlayer
    End Function

    ''' <summary>
    ''' Scans the item's audio file into its peak (waveform) file, re-using a valid one unless forced,
    ''' and shows it. Runs off the UI thread; its progress shows in the window's progress bar.
    ''' </summary>
    Private Function ScanWaveform(forceScan As Boolean, silentMode As Boolean) As Boolean
        Dim item As MediaItem = _MediaItem
        If item Is Nothing OrElse String.IsNullOrWhiteSpace(item.MediaLocation) Then Return False
        Dim scanned As New PeakFile
        Dim peakFilename As String = ""
        Dim reporter = Dispatcher.Invoke(Function() New System.Progress(Of ProgressReason)(AddressOf OnScanProgressReported))
        If scanned.ScanAudioFile(item.MediaLocation, peakFilename, forceScan, reporter) <> PeakFile.PeakFileErrorEnum.FileNoError Then
            If Not silentMode Then
                Dispatcher.Invoke(Sub() MessageBox.Show(scanned.LastErrorDescription, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning))
            End If
            Return False
        End If
        Dispatcher.Invoke(Sub()
                              PeakFile = scanned
                              WaveformDisplayView.PeakFile = scanned
                              WaveformDisplayView.UpdateDisplay(True)
                              RefreshScanWaveformCommand()
                          End Sub)
        Return True
    End Function

    ''' <summary>
    ''' Creates the window's commands, each on the method it runs and the check that enables it.
    ''' </summary>
    Private Sub InitialiseCommands()
        _RunMediaUsedByReportCommand = New DelegateCommand(AddressOf RunMediaUsedByReport, AddressOf CanRunMediaUsedByReport)
        _RunScheduledLogMediaItemReportCommand = New DelegateCommand(AddressOf RunScheduledLogMediaItem, AddressOf CanRunScheduledLogMediaItem)
        _RunUserHistoryReportCommand = New DelegateCommand(AddressOf RunUserHistoryReport, AddressOf CanRunUserHistoryReport)
        _RunUserLegacyHistoryReportCommand = New DelegateCommand(AddressOf RunUserLegacyHistoryReport)
        _RunItemHistoryReportCommand = New DelegateCommand(AddressOf RunItemHistoryReport, AddressOf CanRunItemHistoryReport)
        _RunArtistHistoryReportCommand = New DelegateCommand(Of ArtistInfo)(AddressOf RunArtistHistoryReport, AddressOf CanRunArtistHistoryReport)
        _DisplayPlayLogsReportCommand = New DelegateCommand(AddressOf DisplayPlayLogsReport, AddressOf CanDisplayPlayLogsReport)
        _RunTestedLogItemsReportCommand = New DelegateCommand(AddressOf RunTestedLogItemsReport, AddressOf CanExecuteRunTestedLogItemsReport)
        _AddArtistCommand = New DelegateCommand(AddressOf AddArtist)
        _RemoveArtistCommand = New DelegateCommand(Of ArtistInfo)(AddressOf RemoveArtist)
        _ReplaceAudioCommand = New DelegateCommand(AddressOf ReplaceAudioAsync)
        _ImportFileCommand = New DelegateCommand(AddressOf ImportFileAsync)
        _ExportTransportFileCommand = New DelegateCommand(AddressOf ExportTransportFileAsync)
        _ExportMediaFileCommand = New DelegateCommand(AddressOf ExportMediaFileAsync)
        _ExportSectionToMediaItemCommand = New DelegateCommand(AddressOf ExportSectionToMediaItem)
        _AudioEditorActionCommand = New DelegateCommand(Of SmoothEditAudioEditorActionEnum?)(AddressOf ProcessAudioEditorAction, AddressOf CanExecuteAudioEditorAction)
        _NudgeLoopEndLeftCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf NudgeLoopEndLeft, AddressOf CanNudgeLoopEndLeft)
        _NudgeLoopEndRightCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf NudgeLoopEndRight, AddressOf CanNudgeLoopEndRight)
        _SetLoopStartCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf SetLoopStart)
        _SetLoopEndCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf SetLoopEnd)
        _ImportNowPlayingFromCueFileCommand = New DelegateCommand(AddressOf ImportNowPlayingFromCueFileAsync)
        _AddNowPlayingItemCommand = New DelegateCommand(AddressOf AddNewNowPlayingItem, AddressOf CanAddNowPlayingItem)
        _RemoveNowPlayingItemCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf RemoveNowPlayingItem)
        _PlayNowPlayingItemCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf PlayNowPlayingItem)
        _ZoomNowPlayingItemCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf ZoomNowPlayingItem)
        _NudgeNowPlayingItemStartLeftCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf NudgeNowPlayingItemStartLeft, AddressOf CanNudgeNowPlayingItemStartLeft)
        _NudgeNowPlayingItemStartRightCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf NudgeNowPlayingItemStartRight, AddressOf CanNudgeNowPlayingItemStartRight)
        _NudgeNowPlayingItemEndLeftCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf NudgeNowPlayingItemEndLeft, AddressOf CanNudgeNowPlayingItemEndLeft)
        _NudgeNowPlayingItemEndRightCommand = New DelegateCommand(Of MediaNowPlayingItemViewModel)(AddressOf NudgeNowPlayingItemEndRight, AddressOf CanNudgeNowPlayingItemEndRight)
        _ShowSchedulingRestrictionsCommand = New DelegateCommand(AddressOf ShowSchedulingRestrictions)
        _EditFutureMovesCommand = New DelegateCommand(AddressOf EditFutureMoves, AddressOf CanEditFutureMoves)
        _CopyArtistToDisplayByCommand = New DelegateCommand(AddressOf CopyArtistToDisplayBy)
        _CopyTitleToCopyrightTitleCommand = New DelegateCommand(AddressOf CopyTitleToCopyrightTitle)
        _CopyArtistToPerformerCommand = New DelegateCommand(AddressOf CopyArtistToPerformer)
        _SearchForISRCCommand = New DelegateCommand(AddressOf SearchForISRC, AddressOf CanSearchForISRC)
        _AddLoopCommand = New DelegateCommand(AddressOf AddNewLoop, AddressOf CanAddLoop)
        _RemoveLoopCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf RemoveLoop)
        _PlayLoopCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf PlayLoop)
        _ZoomLoopCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf ZoomLoop)
        _NudgeLoopStartLeftCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf NudgeLoopStartLeft, AddressOf CanNudgeLoopStartLeft)
        _NudgeLoopStartRightCommand = New DelegateCommand(Of MediaLoopTiming)(AddressOf NudgeLoopStartRight, AddressOf CanNudgeLoopStartRight)
        _PlayPauseCommand = New DelegateCommand(AddressOf PlayPauseToggleAsync, AddressOf CanPlayPause)
        _PlayHookCommand = New DelegateCommand(AddressOf PlayHook, AddressOf CanPlayHook)
        _PlayIntroCommand = New DelegateCommand(AddressOf PlayIntro, AddressOf CanPlayIntro)
        _PlayEndingCommand = New DelegateCommand(AddressOf PlayEnding)
        _SeekStartCommand = New DelegateCommand(AddressOf SeekStartAsync)
        _SeekEndCommand = New DelegateCommand(AddressOf SeekEndAsync)
        _StopPlaybackCommand = New DelegateCommand(AddressOf StopPlaybackAsync, AddressOf CanStopPlayback)
        _PlayBySpaceBarCommand = New DelegateCommand(AddressOf PlayBySpaceBar)
        _PlayStopCommand = New DelegateCommand(AddressOf PlayStopToggle)
        _SeekForwardCommand = New DelegateCommand(AddressOf SeekForward)
        _SeekBackwardCommand = New DelegateCommand(AddressOf SeekBackward)
        _RecordActionCommand = New DelegateCommand(AddressOf RecordAction)
        _FindExtroCommand = New DelegateCommand(AddressOf FindExtroAsync, AddressOf CanFindExtro)
        _ExternalEditorCommand = New DelegateCommand(AddressOf ExecuteExternalEditor, AddressOf CanExecuteExternalEditor)
        _CopyTitleToDisplayAsCommand = New DelegateCommand(AddressOf CopyTitleToDisplayAs)
        _SaveCloseCommand = New DelegateCommand(AddressOf SaveAndCloseAsync)
        _SaveMediaItemCommand = New DelegateCommand(AddressOf SaveMediaItem, AddressOf CanSaveMediaItem)
        _DeleteMediaItemCommand = New DelegateCommand(AddressOf DeleteMediaItem, AddressOf CanDeleteMediaItem)
        _PreviousMediaItemCommand = New DelegateCommand(AddressOf MoveToPreviousMediaItemAsync, AddressOf CanMoveToPreviousMediaItem)
        _NextMediaItemCommand = New DelegateCommand(AddressOf MoveToNextMediaItemAsync, AddressOf CanMoveToNextMediaItem)
        _ShowPreviousVersionsCommand = New DelegateCommand(AddressOf ShowPreviousVersionsAsync, AddressOf CanShowPreviousVersions)
        _ImportImageCommand = New DelegateCommand(AddressOf ImportImage)
        _RemoveImageCommand = New DelegateCommand(Of MediaImage)(AddressOf RemoveImage, AddressOf CanRemoveImage)
        _PasteImageCommand = New DelegateCommand(AddressOf PasteImage, AddressOf CanPasteImage)
        _NewContentTypeCommand = New DelegateCommand(Of MediaContentTypesEnum?)(AddressOf NewContentTypeAsync, AddressOf CanExecuteNewContentType)
        _SelectContentTypeCommand = New DelegateCommand(Of MediaContentTypesEnum?)(AddressOf ExecuteSelectContentType, AddressOf CanExecuteSelectContentType)
        _RemoveMediaListItemCommand = New DelegateCommand(Of MediaItemViewModel)(AddressOf RemoveMediaListItem)
        _SelectPerStationMediaItemCommand = New DelegateCommand(Of MediaItemViewModel)(AddressOf SelectPerStationMediaItem)
        _AddMediaListItemCommand = New DelegateCommand(AddressOf AddMediaListItem)
        _InstallWebView2RuntimeCommand = New DelegateCommand(AddressOf InstallWebView2Runtime)
        _OpenFullEditCommand = New DelegateCommand(AddressOf ExecuteOpenFullEdit, AddressOf CanExecuteOpenFullEdit)
        _ScanWaveformCommand = New DelegateCommand(AddressOf ScanWaveform, AddressOf CanScanWaveform)
        _DisplayWaveformCommand = New DelegateCommand(Of EditMediaTypeEnum?)(AddressOf DisplayWaveformAsync)
        _ZoomCommand = New DelegateCommand(Of SmoothEditZoomModeEnum?)(AddressOf ZoomExecute)
    End Sub

    ''' <summary>
    ''' Removes the loop from the item; its marker goes with it.
    ''' </summary>
    Private Sub RemoveLoop(loopItem As MediaLoopTiming)
        If _MediaItem Is Nothing OrElse loopItem Is Nothing Then Exit Sub
        _MediaItem.Loops.Remove(loopItem)
        IsEdited = True
        UpdateMarkers()
    End Sub

End Class

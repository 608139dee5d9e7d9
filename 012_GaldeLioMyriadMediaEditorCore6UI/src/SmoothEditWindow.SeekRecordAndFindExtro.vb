' Provides jogging, recording and automatic extro finding for the editing window. When a minidisc
' device is being edited, these actions drive an ActiveX audio editor. Otherwise seeking goes
' through a media player. The synchronous SeekBackward and RecordAction entry points only pick a
' step size or forward to their async counterparts. Each async seek clamps its target to the
' item's bounds and, on the ActiveX path, restarts playback under a shared transport lock.
' Recording toggles between starting and stopping based on the editor status, while extro finding
' saves pending edits and then scans the saved file.
Imports System.ComponentModel
Imports System.Windows
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports System.Windows.Input
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports MyriadMultiUserMode = GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase.MyriadMultiUserModeEnum
Imports PlayoutStringResources = GaldeLio.MyriadMediaEditorCore6.UI.My.Resources.PlayoutStringResources
Imports GaldeLio.Directory6

Partial Public Class SmoothEditWindow
	Inherits Window
	Implements INotifyPropertyChanged, IJogable

	Public Async Function SeekForwardAsync(ByVal seekAmount As TimeSpan) As Task Implements IJogable.SeekForwardAsync
		' A zero or negative amount does nothing, and SeekBackwardAsync handles the reverse
		' direction.
		If seekAmount <= TimeSpan.Zero Then Exit Function

		If _OpenEditorMode = EditMediaTypeEnum.MinidiscDevice Then
			'Editing minidisc
			With _AxEditor.Editor
				' Whether the editor is playing is captured before the move so that playback can
				' be restarted at the new position.
				Dim isPlaying As Boolean = (.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Play)

				' Any status above Play, other than about-to-stop, leaves the position unchanged.
				If .Status <= PSQAudioEditorAx.PSQAudioEditorStatus.Play Or .Status = AudioEditorStatusES.ES_PSQAUDIOEDITOR_PLAY_ABOUT_TO_STOP Then
					'.Status = 0 = ES_PSQAUDIOEDITOR_IDLE; .Status = 1 ES_PSQAUDIOEDITOR_PLAY
					.Position.Selected = False
					ToRange(.Position.CurrentPosition + _AxEditor.GetSamplesFromTime(seekAmount), 0, .Position.TotalSamples)
					' The seek amount is converted to samples and the target is clamped to
					' 0..TotalSamples, so a large seek near the end lands exactly on the last
					' sample.
					.Position.CurrentPosition = ToRange(.Position.CurrentPosition + _AxEditor.GetSamplesFromTime(seekAmount), 0, .Position.TotalSamples)
					If isPlaying Then
						' Play is issued under the lock shared with the other transport calls so
						' that they cannot interleave.
						SyncLock _AxEditorTransportLock
							_AxEditor.Play()
						End SyncLock
						UpdateButtons()
					End If
				End If
			End With

		Else
			'Editing media player
			If _Player.State.Status = MediaPlayerState.StatusEnum.Idle Then Exit Function
			With _Player
				' The target is the played time plus the amount, clamped between zero and the
				' media end; for example, a 5 s seek at 2:58 of a 3:00 item lands at 3:00.
				Await .SeekActualPositionAsync(ModGeneral.ToRange(.State.PlayedTimeActual + seekAmount, TimeSpan.Zero, .State.MediaItem.MediaLength.End))

			End With
		End If
	End Function

	Public Async Sub SeekBackward() Implements IJogable.SeekBackward
		Dim seekAmount As TimeSpan = TimeSpan.FromSeconds(1)
		' The default is 1 s, and Shift gives 5 s.
		If Keyboard.IsKeyDown(Key.LeftShift) Or Keyboard.IsKeyDown(Key.RightShift) Then seekAmount = TimeSpan.FromSeconds(5)
		' Ctrl is tested after Shift, so with both keys held Ctrl wins and gives 0.25 s.
		If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.RightCtrl) Then seekAmount = TimeSpan.FromSeconds(0.25)
		Await SeekBackwardAsync(seekAmount)
	End Sub

	Public Async Function SeekBackwardAsync(ByVal seekAmount As TimeSpan) As Task Implements IJogable.SeekBackwardAsync

		If seekAmount <= TimeSpan.Zero Then Exit Function

		If _OpenEditorMode = EditMediaTypeEnum.MinidiscDevice Then
			With _AxEditor
				Dim isPlaying As Boolean = (.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Play)
				If .Status <= PSQAudioEditorAx.PSQAudioEditorStatus.Play Or .Status = AudioEditorStatusES.ES_PSQAUDIOEDITOR_PLAY_ABOUT_TO_STOP Then
					With .Editor.Position
						.Selected = False
						' The lower clamp at 0 means seeking back 1 s from 0.5 s lands at the
						' start.
						.CurrentPosition = ToRange(.CurrentPosition - _AxEditor.GetSamplesFromTime(seekAmount), 0, .TotalSamples)
					End With
					If isPlaying Then
						SyncLock _AxEditorTransportLock
							_AxEditor.Play()
						End SyncLock
						UpdateButtons()
					End If
				End If
			End With
		Else
			' An idle player has no loaded item to seek within.
			If _Player.State.Status = MediaPlayerState.StatusEnum.Idle Then Exit Function

			With _Player
				Await .SeekActualPositionAsync(ModGeneral.ToRange(.State.PlayedTimeActual - seekAmount, TimeSpan.Zero, .State.MediaItem.MediaLength.End))
			End With
		End If
	End Function

	Private Async Sub RecordAction() Implements IJogable.RecordAction
		Await RecordActionAsync()
	End Sub

	Private Async Function RecordActionAsync() As Task
		If _OpenEditorMode <> EditMediaTypeEnum.MinidiscDevice Then
			' Outside minidisc mode the full editor must open first, and if it cannot, recording
			' is abandoned.
			If Not Await OpenFullEditorAsync(DetailsFlagsEnum.NoPrompt) Then Exit Function
		End If

		'Myriad 6.8.25
		If (_MediaItem.TotalLength < TimeSpan.Zero) Or (_MediaItem.ItemTitle = "") Then
			' A negative length or an empty title marks a fresh recording. The database copy is
			' re-read and initialised as a red-on-white, zero-length recording with the current
			' user as artist, then written without changing its modified date.
			Dim mi As MediaItem = _MyriadDatabase.Media.ReadItem(_MediaItem.MediaId, False)
			With mi
				.ContentType = MediaContentTypesEnum.Recording
				.MediaLocation = _MediaItem.MediaLocation
				.TotalLength = TimeSpan.Zero
				.MediaLength.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
				.BackColor = Media.Colors.Red
				.TextColor = Media.Colors.White
				.ItemTitle = NEW_MEDIA_STRING
				_MediaItem.ItemTitle = .ItemTitle
				Try
					' A failure while setting the artist is swallowed, so the item is still
					' written.
					If .Artists.Count <= 0 Then .AddArtist(0, "")
					.Artists(0).ArtistName = _CurrentUser.Name
					_MediaItem.Artists = .Artists
				Catch ex As Exception
				End Try

			End With
			Dim writeItemFlags As MyriadMedia.WriteMediaItemFlags = MyriadMedia.WriteMediaItemFlags.NoModifiedDate
			_MyriadDatabase.Media.WriteItem(mi, , writeItemFlags)
		End If
		' Status None starts a recording and Record stops it. Any other status changes nothing
		' here, but the record buttons are still refreshed afterwards.
		Select Case _AxEditor.Status

			Case PSQAudioEditorAx.PSQAudioEditorStatus.None
				_MediaItem.ContentExists = ContentExistsEnum.[New]
				Dim threshold As Short = 0
				If threshold > 0 Then
					_AxEditor.Editor.Recorder.AccuEnabled = True
					_AxEditor.Editor.Recorder.AccuAttackTime = 10
					_AxEditor.Editor.Recorder.AccuAttackLevel = CInt(ToRange(MultimediaApi.ConvertPercentageToDecibels(threshold), -92, 0))
					_AxEditor.Editor.Recorder.AccuReleaseLevel = -92
					_AxEditor.Editor.Recorder.AccuReleaseTime = 86400000  ' This is the time interval in milliseconds the recorder will wait before automatically stopping. In this case, it has been set as a whole day ((1000 * 60) * 60) * 24 = 86400000 milliseconds
				Else
					_AxEditor.Editor.Recorder.AccuEnabled = False
				End If
				Try
					_AxEditor.Editor.Record()
					'6.7.30 - default new recording to something as it has to be saved before use is up.
					If String.IsNullOrWhiteSpace(_MediaItem.ItemTitle) Then _MediaItem.ItemTitle = PlayoutStringResources.NewItemText

					TransportStatus = SmoothEditTransportStatusEnum.Recording

					SetAudioEdited()
					UpdateButtons()
				Catch ex As Exception
					' A failed start is reported as a soundcard problem, and the transport status
					' is left as it was.
					ReportError(PlayoutStringResources.StartingRecordingBecauseOfAProblemWithSoundcardErrorText, ex, False, False)
				End Try

			Case PSQAudioEditorAx.PSQAudioEditorStatus.Record
				Try
					' Stop errors are ignored so that the window still moves to Stopped and
					' recalculates its times.
					_AxEditor.Stop()
				Catch ex As Exception
				End Try
				TransportStatus = SmoothEditTransportStatusEnum.Stopped
				CheckAndUpdateTimes(True)

				UpdateButtons()
		End Select
		' The record buttons are refreshed through DispatchService after every branch.
		DispatchService.Invoke(AddressOf SetRecordStatusButtons)
	End Function

	Private Async Sub FindExtroAsync()
		If _OpenEditorMode = EditMediaTypeEnum.MinidiscDevice And _IsAudioEdited Then
			' The extro is found from the saved file, so unsaved minidisc edits must be saved
			' first; declining the prompt or a failed save ends the search.
			If MsgBox(PlayoutStringResources.ChangesMustBeSavedBeforeExtroDeterminedSaveNowPromptText, vbYesNo + vbQuestion) = MsgBoxResult.No Then Exit Sub
			If Not Await SaveMediaItemAsync() Then Exit Sub
		End If

		Dim autofindextrothreshold As Single = _MyriadDatabase.DatabaseSettings.Media.AutoExtroThresholddB
		_CopyAudioFile = New CopyAudioFileNAudio()
		With _CopyAudioFile
			.CopyDescription = PlayoutStringResources.FindingExtroEllipsisText
			Dim playGain As Single?
			' The custom play gain is passed when enabled, otherwise 0.
			If ViewModel.UseCustomPlayGain Then
				playGain = ViewModel.CustomPlayGain
			Else
				playGain = 0.0F
			End If

			Dim extro As TimeSpan
			' The file is scanned up to the media end against the database's dB threshold, and the
			' extro point comes back through the last argument.
			Dim status = .AutoFindExtroBydB(_MediaItem.MediaLocation, _MediaItem.MediaLength.End, autofindextrothreshold, playGain, extro)
			If status = CopyResultEnum.Success Then
				' A zero result keeps the existing extro; otherwise the extro runs from the found
				' point to the media end, and the timings are rechecked.
				If extro > TimeSpan.Zero Then
					_MediaItem.Extro.SetStartAndEnd(extro, _MediaItem.MediaLength.End)
					_MediaItem.CheckTimings()
				End If
			End If
		End With
		' The progress bar is hidden and the copier disposed whatever the scan returned.
		HideProgressBar()
		If _CopyAudioFile IsNot Nothing Then _CopyAudioFile.Dispose()
		_CopyAudioFile = Nothing

	End Sub

End Class

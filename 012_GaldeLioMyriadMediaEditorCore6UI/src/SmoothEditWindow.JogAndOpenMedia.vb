' Handles jog and shuttle controller input and transport commands by seeking and restarting
' playback, and loads a media item from the database into the editor. Jog and shuttle share one
' semaphore taken with Wait(0), so an event that arrives while another is still being handled is
' dropped rather than queued. Neither acts while playback is running. OpenMediaAsync clears the
' editor, reads the item, gives each station its advert lines and compares the stored length with
' the file's length. When the two differ it writes the header back, then displays the details.
' IsLoading stays true throughout and is reset before each return.
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.GeneralMethods
Imports GaldeLio.Common6.ProcessMethods
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.CoreWebView2Always
Imports GaldeLio.Common6.UI.WebView2
Imports GaldeLio.Common6.UI.WebView2DevTools.Dom
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.Rules
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6.UI.Common
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadAXWrappers.SmartSoundMx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.Utility.Core
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.MatchPointDevice
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
	Inherits System.Windows.Window
	Implements IJogable

	''' <summary>
	''' Moves one second in the given direction, then plays. Shuttle seeks nothing but still reaches
	''' Play.
	''' </summary>
	Public Async Sub DoJog(jog As IJogable.JogDirection) Implements IJogable.DoJog
		' Let's not worry about this being non-concurrent
		Dim lockTaken = _DoingJogShuffleSemaphore.Wait(0)

		If Not lockTaken Then
			Return
		End If

		Try
			' Returning inside the Try still runs Finally, so the semaphore is always released on
			' these early exits.
			If TransportStatus = SmoothEditTransportStatusEnum.Playing Then
				Return
			End If

			' The selection is collapsed to zero length at the current position before seeking.
			If HasMediaSelection Then

				SetSelection(CurrentPosition, TimeSpan.Zero)
			End If

			' At or before the start, a jog only starts playback, and only from Cued or Stopped.
			' It never seeks backwards past zero here.
			If CurrentPosition <= TimeSpan.Zero Then

				Select Case TransportStatus
					Case SmoothEditTransportStatusEnum.Cued, SmoothEditTransportStatusEnum.Stopped

						Play()
				End Select

				Return
			End If

			Select Case jog
				Case IJogable.JogDirection.Shuttle
				Case IJogable.JogDirection.Right

					Await SeekForwardAsync(TimeSpan.FromSeconds(1))
				Case IJogable.JogDirection.Left

					Await SeekBackwardAsync(TimeSpan.FromSeconds(1))
			End Select

			Play()
		Catch eX As Exception

		Finally
			_DoingJogShuffleSemaphore.Release()
		End Try
	End Sub

	''' <summary>
	''' The amount is treated as whole seconds: -3 seeks back 3 s and 5 seeks forward 5 s, then
	''' playback starts. OrElse means the semaphore is only tried when not playing, so an ignored
	''' call never takes the lock.
	''' </summary>
	Public Async Sub DoShuttleChanged(shuttleAmount As Integer) Implements IJogable.DoShuttleChanged
		' Let's not worry about this being non-concurrent
		If TransportStatus = SmoothEditTransportStatusEnum.Playing OrElse Not _DoingJogShuffleSemaphore.Wait(0) Then
			Return
		End If

		Try
			' A zero amount exits through Finally, releasing the lock without seeking or playing.
			If shuttleAmount = 0 Then
				Return
			End If

			If shuttleAmount < 0 Then

				Await SeekBackwardAsync(TimeSpan.FromSeconds(Math.Abs(shuttleAmount)))
			Else

				Await SeekForwardAsync(TimeSpan.FromSeconds(shuttleAmount))
			End If

			Play()
		Catch eX As Exception

		Finally
			_DoingJogShuffleSemaphore.Release()
		End Try
	End Sub

	''' <summary>
	''' DoShuttleChanged is an Async Sub, so this returns at its first await rather than when the
	''' seek finishes.
	''' </summary>
	Public Sub DoShuttleStart(shuttleAmount As Integer) Implements IJogable.DoShuttleStart
		DoShuttleChanged(shuttleAmount)
	End Sub

	''' <summary>
	''' Each shuttle change seeks and plays at once, so nothing is left to do when it ends.
	''' </summary>
	Public Sub DoShuttleFinish() Implements IJogable.DoShuttleFinish
	End Sub

	Public Sub DoPlayPause() Implements IMediaView.DoPlayPause
		PlayPauseToggleAsync()
	End Sub

	Public Sub DoPlayHook() Implements IMediaView.DoPlayHook
		PlayHook()
	End Sub

	Public Sub DoStop() Implements IMediaView.DoStop
		StopPlaybackByUser()
	End Sub

	''' <summary>
	''' Returns True once the item is displayed, and False if the id is invalid or the item cannot
	''' be read. openAudio can be rewritten on the way: ReplayAudio under OneContent playout becomes
	''' Audio, and NOT_SET on a new cart becomes Audio.
	''' </summary>
	Public Async Function OpenMediaAsync(editMediaId As Integer, mediaItemsIdList As List(Of Integer), openAudio As EditMediaTypeEnum, showBeforeWaveDisplay As Boolean) As Task(Of Boolean)
		Const Success = True
		Const Failure = False
		___BRDebug.EnterMethod()

		IsLoading = True

		' The editor is covered while clearing for every type except MATCHRECORDING.
		Await ClearDetailsAsync(DetailsFlagsEnum.NoPrompt Or IIf(openAudio <> EditMediaTypeEnum.MATCHRECORDING, DetailsFlagsEnum.CoverEditor, 0))

		UpdateCaption()

		If Not _MyriadDatabase.Media.IsMediaIdValid(editMediaId) Then
			IsLoading = False
			___BRDebug.ExitMethod("Invalid media Id")
			Return Failure
		End If

		Using New WaitCursor

			Dim mi As MyriadMediaEngineCore6.MediaItem
			Dim newItem As Boolean

			mi = _MyriadDatabase.Media.ReadEntireItem(editMediaId, False)

			If mi Is Nothing Then
				IsLoading = False
				___BRDebug.ExitMethod("Failed to read a media Item")
				Return Failure
			End If

			mi.IngestCategoryName = Nothing

			Dim advertLines As List(Of MyriadDatabaseCore6.Adverts.AdvertLine)

			' Advert lines are read once and split by StationId. A station with no matching lines
			' gets an empty collection.
			If mi.ItemType = MyriadCore6.MediaItemTypes.Advert Then
				advertLines = Await _MyriadDatabase.AdvertsStorage.ReadAllAdvertLinesAsync(mi.MediaId, Nothing, False)

				If ViewModel?.MediaItemPerStationDetails IsNot Nothing Then
					' Allocate all the advets to the stations
					For Each mipsd In ViewModel.MediaItemPerStationDetails
						Dim advertLinesLocal = New ObservableCollection(Of MyriadDatabaseCore6.Adverts.AdvertLine)(advertLines.Where(Function(al) al.StationId = mipsd.StationInfoViewModel.Model.StationId))

						mipsd.AdvertLines = advertLinesLocal
					Next
				End If
			End If

			' Convert any replay items to music items if the database is set to say replay items are to play out as music
			If mi.ContentType = MediaContentTypesEnum.ReplayAudio AndAlso
				MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.OneContent Then
				openAudio = EditMediaTypeEnum.Audio
			End If

			MediaItem = mi

			' Future moves are only looked up for schedulable items with schedule-plus enabled.
			' Otherwise the flag is cleared.
			If mi.IsItemTypeSchedulable AndAlso ViewModel.IsSchedulePlusEnabled Then
				Dim hasFutureMove = _MyriadDatabase.Media.ReadMediaItemHasFutureMoves(mi.MediaId)

				ViewModel.HasFutureMoves = CommonMethods.IsSuccess(hasFutureMove)
			Else
				ViewModel.HasFutureMoves = False
			End If

			MediaItemIdsList = mediaItemsIdList

			With _MediaItem
				If .MediaLocation > "" Then SetTemporaryFileAttribute(.MediaLocation)

				.CreateMarkersFromTiming()

				' A negative TotalLength marks a cart that has no audio yet. It gets defaults from
				' its media range and the primary format, and a database filename in Live mode.
				' Its length becomes zero, which oldLength then captures.
				If .TotalLength < TimeSpan.Zero Then
					' A new cart read from database

					.ContentType = MediaContentTypesEnum.AudioFile
					If .Guid.Equals(Guid.Empty) Then .Guid = Guid.NewGuid()

					Dim mediaRange = _MyriadDatabase.Media.ReadMediaRangeForId(.MediaId)
					If mediaRange IsNot Nothing Then
						.ItemType = mediaRange.ItemType
						.IsSweeper = mediaRange.IsSweeper
						If mediaRange.Settings.BackColor.HasValue Then .BackColor = mediaRange.Settings.BackColor.Value
						If mediaRange.Settings.TextColor.HasValue Then .TextColor = mediaRange.Settings.TextColor.Value
					End If

					.AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
					If MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.Live Then
						.MediaLocation = _MyriadDatabase.Media.GetItemFilename(editMediaId, .AudioFormat.FormatType)
					End If
					.TotalLength = TimeSpan.Zero
					If openAudio = EditMediaTypeEnum.NOT_SET Then openAudio = EditMediaTypeEnum.Audio
					newItem = True

					If _MediaItem.IsItemTypeSchedulable Then
						' New schedulable items have scheduling unblocked on every station when
						' the database setting asks for it.
						If MyriadDatabase.DatabaseSettings.Media.SetNewItemsToAllowedToSchedule Then
							If HasItems(ViewModel.MediaItemPerStationDetails) Then
								For Each mipsd In ViewModel.MediaItemPerStationDetails
									mipsd.MediaItemScheduling.SchedulingInhibited = False
								Next
							End If
						End If
					End If
				End If

				If .AudioFormat Is Nothing Then .AudioFormat = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy

				Dim oldLength = .TotalLength
				Dim duration As TimeSpanResult

				' Only AudioFile and ReplayAudio reread the file. An unreadable AudioFile gives -1
				' s.
				Select Case .ContentType
					Case MediaContentTypesEnum.AudioFile
						duration = MultimediaMethods.ReadAudioFileLength(.MediaLocation)

						.TotalLength = If(duration?.Result, TimeSpan.FromSeconds(-1))
					Case MediaContentTypesEnum.ReplayAudio
						If _MediaItem.MediaLocation > "" Then

							Dim voLength = MultimediaMethods.ReadAudioFileLength(_MediaItem.MediaLocation)

							If voLength.Result >= TimeSpan.Zero Then
								_MediaItem.TotalLength = If(voLength?.Result, TimeSpan.FromSeconds(-1))
							End If
						End If
				End Select

				' An item that had zero length and whose file could not be read stays at zero, so
				' it does not fall into the reset branch below.
				If oldLength = TimeSpan.Zero And .TotalLength < TimeSpan.Zero Then
					.TotalLength = TimeSpan.Zero
				End If

				If oldLength >= TimeSpan.Zero And .TotalLength >= TimeSpan.Zero Then
					' A file length that differs from the stored one beyond the 0.5 passed to
					' IsTimeNear moves end-anchored markers. The header is then rewritten, which
					' also clears newItem.
					If Not IsTimeNear(oldLength, .TotalLength, 0.5) Then
						' Need to update header row because TOTAL_LENGTH didn't match file length
						___BRDebug.Append("Updating Cart header due to length mismatch")

						' With an old length of 30 s, an end of 29.95 s or more, or of 0.05 s
						' or less, moves to the new length.
						If .MediaLength.End >= oldLength - TimeSpan.FromSeconds(0.05) Or .MediaLength.End.TotalSeconds <= 0.05 Then
							' it was to end of file to means it is changed now it has a length (from new drag & drop into wave)
							' OR it was zero so much so it is in the realm of confusion, so just make this and end of file

							.MediaLength.End = .TotalLength
						End If

						' This runs after MediaLength.End is updated, so an extro that gets moved
						' collapses onto the new end.
						If .Extro.Start >= oldLength - TimeSpan.FromSeconds(0.05) Or .Extro.Start.TotalSeconds <= 0.05 Then
							' Was END which was changed to Length, is now Length (drag and drop into wave)
							' OR it was close to 0, so make it 0 again

							.Extro.SetStartAndEnd(.MediaLength.End, .MediaLength.End)
						End If

						' Gives the header a title before it is written.
						If .ItemTitle = "" Then
							.ItemTitle = NEW_MEDIA_STRING
						End If

						_MyriadDatabase.Media.WriteItem(_MediaItem, Nothing, MyriadMedia.WriteMediaItemFlags.NoPopup Or MyriadMedia.WriteMediaItemFlags.DontGetIngestCategoryFilename)
						newItem = False
					End If
				Else
					' Reached when a previously non-zero item's file length could not be read. The
					' range is reset from zero, loops are dropped and the hook is emptied.
					.MediaLength.SetStartAndEnd(TimeSpan.Zero, .TotalLength)
					.Loops.Clear()
					.Hook.SetStartAndEnd(TimeSpan.Zero, TimeSpan.Zero)
				End If
			End With

			' When requested, the window is shown and the title box is focused before the waveform
			' is loaded.
			If showBeforeWaveDisplay Then
				Show()

				ItemTitleTextBox.Focus()
			End If

			' HasPreviousVersions is true only when recycling is enabled and the read returns any
			' earlier version.
			If _MyriadDatabase.DatabaseSettings.Media.RecycleDeletedMedia Then
				Dim deletedItemInfoResult = _MyriadDatabase.Media.ReadMediaItemPreviousVersions(editMediaId, 1, Nothing)

				If deletedItemInfoResult?.Result IsNot Nothing Then
					HasPreviousVersions = deletedItemInfoResult.Result.Any
				Else
					HasPreviousVersions = False
				End If
			Else
				HasPreviousVersions = False
			End If

			' MediaItem change is raised on the dispatcher before DisplayDetailsAsync, so bindings
			' see the new item first.
			Await Dispatcher.InvokeAsync(Sub() FireHandlerEvent(PropertyChangedEvent, Me, NameOf(MediaItem)))

			Await DisplayDetailsAsync(openAudio)

			HideProgressBar()

			Await Dispatcher.InvokeAsync(Sub() WaveformDisplayView.UpdateLayout())

			ViewModel.IsNewItem = newItem

			' The large content type selector appears only for a new cart that was not written
			' back above.
			If newItem Then ViewModel.ShowBigContentTypeSelector = True Else ViewModel.ShowBigContentTypeSelector = False

		End Using

		' Reached only on the success path. The failure returns reset IsLoading themselves.
		IsLoading = False

		___BRDebug.ExitMethod()
		Return Success
	End Function

End Class

' Adapts an SmxPlayer engine object to the PlayerBase contract, so the rest of the player code can
' drive it and hear back from it through CallBack. InitialiseSmoothStream must run first and
' create the engine player, because OpenMediaAsync throws while _smxPlayer is Nothing.
' SetDeviceUid checks and stores the target render device. OpenMediaAsync then resolves that
' device, opens the source, installs loops, applies a duration cap and gain, cues the start
' position and, for metadata-enabled streams, starts a polling timer. Play, pause, seek and close
' calls go straight to the engine, and its events are turned into CallBack calls. State about the
' open media lives in _OpenParams, _loops and _activeLoop, and the engine's Closed event resets
' all three.
Imports System.Threading

Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6

Imports NAudio

Friend Class SMX6PlayerWrapper
	Inherits PlayerBase
	Implements IDisposable

	''' <summary>
	''' Default queue sizing: InitialiseSmoothStream multiplies these two values into the engine's
	''' MaxQueueDuration, so 10 × 500 ms gives 5000 ms of queued audio.
	''' </summary>
	Private Const DEF_WAS_NUM_BUFFERS As Short = 10
	Private Const DEF_WAS_BUFFER_LENGTH As Integer = 500

	''' <summary>
	''' Loops supplied by the last successful open. Each item's Reference receives the handle that
	''' the engine returns from AddLoop, and SetActiveLoop matches on that handle later.
	''' </summary>
	Private _loops As New List(Of LoopItem)()
	''' <summary>
	''' The loop whose iterations the LoopStarted and LoopEnded handlers count. SetActiveLoop points
	''' it at an item in _loops, and the Closed handler replaces it with a fresh item.
	''' </summary>
	Private _activeLoop As New LoopItem

	''' <summary>
	''' Declared WithEvents so the Handles clauses below attach to whichever engine player is
	''' assigned here. Assigning Nothing in TerminateSmoothStream detaches them.
	''' </summary>
	Private WithEvents _smxPlayer As SmxPlayer

	Private _renderDevice As SmxDeviceInfo
	''' <summary>
	''' Assigned only after a successful OpenAsync, and cleared on open failure and on the Closed
	''' event. SamplesPlayed, SecondsPlayed and SeekMediaAsync treat Nothing as "no media open".
	''' </summary>
	Private _OpenParams As AudioPlayer.OpenAudioParams

	Private _metadataTimer As System.Windows.Threading.DispatcherTimer
	Private _typeName As String = Me.GetType().Name
	Private _DeviceUid As String
	Private _DeviceId As String
	''' <summary>
	''' Numeric part after the '|' in the device UID. OpenMediaAsync casts it straight to the
	''' engine's channel selection.
	''' </summary>
	Private _DeviceSubIndex As Integer = 0

	''' <summary>
	''' Re-entrancy guard for ReachedEndOfFile. A MediaEndReached callback that calls back into it
	''' is ignored until the first call returns.
	''' </summary>
	Private _ReachedEndInProgress As Boolean = False
	''' <summary>
	''' Backing field for MaximumDuration. Zero means the caller set no cap, and OpenMediaAsync then
	''' derives a cap for stream and line-in sources.
	''' </summary>
	Private _MaxDuration As TimeSpan = TimeSpan.Zero
	''' <summary>
	''' One-slot semaphore that serialises PausePlaybackAsync, so overlapping pause requests cannot
	''' both reach PauseAsync.
	''' </summary>
	Private ReadOnly PausingSemaphore As New SemaphoreSlim(1)

	''' <summary>
	''' Shared by every instance. A device ID is recorded here once its missing-device error has
	''' actually been reported, and later failures for that ID are then reported silently.
	''' </summary>
	Private Shared _ReportedMissingDevices As New Dictionary(Of String, Boolean)

	''' <summary>
	''' Token source for the most recent AudioEndReached background task. CloseMedia cancels it so
	''' that closing does not also raise MediaEndReached.
	''' </summary>
	Private _AudioEndReachedCTS As CancellationTokenSource

	Public Overrides ReadOnly Property EngineType As EngineTypeEnum
		Get
			Return EngineTypeEnum.Smx
		End Get
	End Property
	Public Overrides ReadOnly Property EngineName As String
		Get
			Return "GaldeLio SMX v6"
		End Get
	End Property

	Public Overrides ReadOnly Property Flags As EngineFlags
		Get
			Return EngineFlags.SupportsLooping Or EngineFlags.SupportsPlayRate
		End Get
	End Property

	''' <summary>
	''' Volume arrives on a 0–100 scale and is scaled, then clamped to 0..1 for the engine. For
	''' example, 80 with a scale factor of 1 gives 0.8, and 150 is clamped to 1. Nothing happens
	''' when no engine player exists.
	''' </summary>
	Protected Overrides Sub DoSetPlayVolumeWork(newVolume As Single)
		Dim scaledVolume = newVolume / 100.0 * VolumeScaleFactor

		scaledVolume = scaledVolume.ToRange(0, 1)

		_smxPlayer?.SetVolume(CType(scaledVolume, Single))
	End Sub

	''' <summary>
	''' Equals(Nothing) compares against the Double default of 0, so a requested gain of 0 becomes
	''' unity gain, 1.
	''' </summary>
	Protected Overrides Sub DoSetPlayGainWork(newGain As Double)
		If newGain.Equals(Nothing) Then
			newGain = 1
		End If

		If _smxPlayer IsNot Nothing Then
			_smxPlayer.PlayGain = CType(newGain, Single)
		End If

	End Sub

#Region "SMX Checks"

	''' <summary>
	''' Expects "deviceId|subIndex". For example, "abc|2" gives ID "abc" with sub-index 2, while
	''' "abc" alone gives sub-index 0, and Val yields 0 for a non-numeric suffix. An ID that is not
	''' among the current render devices returns False and leaves the stored device untouched. An
	''' empty value stores a Nothing ID, so OpenMediaAsync falls back to the default device.
	''' </summary>
	Public Overrides Function SetDeviceUid(value As String, silentMode As Boolean) As Boolean

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start SetDeviceUid: " & value, DebugMode.Trace, DebugIndent.IncreaseIndent)

		Dim deviceId = ""
		Dim deviceSubIndex = 0
		If Not String.IsNullOrWhiteSpace(value) Then
			Dim values = value.Split("|"c)
			deviceId = values(0)
			If values.Count > 1 Then
				deviceSubIndex = CInt(Val(values(1)))
			End If

			If deviceId > "" AndAlso
			   SmxDeviceEnumerator.RenderDevices.Where(Function(device) device.Id.Equals(deviceId)).FirstOrDefault() Is Nothing Then

				' The error is suppressed when the caller asked for silence, when any instance
				' already reported this ID, or when this instance does not report errors. Only a
				' reported error records the ID, so a silent failure leaves it to be reported by a
				' later reporting call.
				Dim shouldNotReportError = silentMode
				If _ReportedMissingDevices.ContainsKey(deviceId) Then
					shouldNotReportError = True
				Else
					If ReportErrors Then
						_ReportedMissingDevices.Add(deviceId, True)
					Else
						shouldNotReportError = True
					End If
				End If
				Dim critDetails = $"{String.Format(GaldeLio.Smx6.My.Resources.LanguageResources.ErrFindingRenderDeviceText, deviceId)}{vbCrLf}{vbCrLf}{GaldeLio.Smx6.My.Resources.LanguageResources.ErrDeviceNotFoundExplanationText}"
				___BRDebug.ReportError(critDetails, "", shouldNotReportError)
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit SetDeviceUid as invalid SMX Renderer Device Id specified", DebugMode.Trace, DebugIndent.DecreaseIndent)
				Return False
			End If
		Else
			deviceId = Nothing
		End If
		' Stores the raw string so DeviceUid returns exactly what the caller passed, sub-index
		' included.
		_DeviceUid = value
		_DeviceId = deviceId
		_DeviceSubIndex = deviceSubIndex
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish SetDeviceUid", DebugMode.Trace, DebugIndent.DecreaseIndent)
		Return True

	End Function


	Public Overrides ReadOnly Property DeviceUid As String
		Get
			Return _DeviceUid
		End Get
	End Property

	''' <summary>
	''' Engine levels are multiplied by 100, so 0.5 becomes 50. Returns Nothing when there is no
	''' engine player or when the level read throws.
	''' </summary>
	Friend Function GetCurrentLevels() As LevelsStructure
		If _smxPlayer Is Nothing Then
			Return Nothing
		End If
		Try
			Dim left As Single
			Dim right As Single

			_smxPlayer?.GetSourceLevels(left, right)
			Dim Levels As New LevelsStructure With {
				.LeftLevel = left * 100,
				.RightLevel = right * 100
				}
			Return Levels
		Catch ex As Exception

		End Try
		Return Nothing
	End Function


	''' <summary>
	''' Forwards end-of-media to CallBack unless there is no engine player, the player's state sits
	''' at or below Closing in the enum order, or a call is already in progress. Exceptions from the
	''' callback are swallowed, and the Finally block clears the flag so the next end can fire.
	''' </summary>
	Friend Sub ReachedEndOfFile(fromPositionUpdate As Boolean)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start ReachedEndOfFile: fromPositionUpdate:" & fromPositionUpdate, DebugMode.Trace, DebugIndent.IncreaseIndent)
		' Takes a local copy so a concurrent TerminateSmoothStream that clears the field cannot
		' leave a Nothing between the checks below.
		Dim player = _smxPlayer
		If player Is Nothing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Exit ReachedEndOfFile: no SMXPlayer", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Exit Sub
		End If
		If player.State <= Smx.PlayerStateEnum.Closing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Exit ReachedEndOfFile: SMXPlayer state: {player.State}", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Exit Sub
		End If
		If _ReachedEndInProgress Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Exit ReachedEndOfFile: already ReachedEndInProgress", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Exit Sub

		End If

		Try
			_ReachedEndInProgress = True

			If CallBack IsNot Nothing Then
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Calling CallBack.MediaEndReached fromPositionUpdate: {fromPositionUpdate}", DebugMode.Trace)
				CallBack.MediaEndReached(Me, New IPlayerCallback.MediaEndReachedEventArgs With {
				   .FromPositionUpdate = fromPositionUpdate
				  })
			End If
		Catch ex As Exception

		Finally
			_ReachedEndInProgress = False
		End Try
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish ReachedEndOfFile", DebugMode.Trace, DebugIndent.DecreaseIndent)
	End Sub

	''' <summary>
	''' For an MFStream opened with IndependentPlayTime, this counts elapsed play time rather than
	''' stream position. Samples are seconds × output frequency, so 2.5 s at 48000 Hz gives 120000.
	''' Any engine exception yields 0.
	''' </summary>
	Public Overrides ReadOnly Property SamplesPlayed As Long
		Get
			Try

				If _smxPlayer IsNot Nothing AndAlso _OpenParams IsNot Nothing Then
					If _OpenParams.AudioSourceType = SmxTypes.AudioSourceTypeEnum.MFStream AndAlso _OpenParams.IndependentPlayTime Then
						Return CType(_smxPlayer.TimePlaying.TotalSeconds * _smxPlayer.OutputFrequency, Long)
					Else
						Return CType(_smxPlayer.Position.TotalSeconds * _smxPlayer.OutputFrequency, Long)
					End If
				End If
			Catch ex As Exception
			End Try
			Return 0
		End Get
	End Property

	''' <summary>
	''' Uses the same play-time versus position choice as SamplesPlayed, but without the exception
	''' guard, and returns zero when no media is open.
	''' </summary>
	Public Overrides ReadOnly Property SecondsPlayed As TimeSpan
		Get
			If _smxPlayer IsNot Nothing AndAlso _OpenParams IsNot Nothing Then
				If _OpenParams.AudioSourceType = SmxTypes.AudioSourceTypeEnum.MFStream AndAlso _OpenParams.IndependentPlayTime Then
					Return _smxPlayer.TimePlaying
				Else
					Return _smxPlayer.Position
				End If
			Else
				Return TimeSpan.Zero
			End If

		End Get
	End Property

	Public ReadOnly Property CanSeek As Boolean
		Get
			' Returns False when no engine player exists.
			Return If(_smxPlayer?.CanSeek, False)
		End Get
	End Property

	Public ReadOnly Property State As Smx.PlayerStateEnum
		Get
			If _smxPlayer IsNot Nothing Then
				Return _smxPlayer.State
			Else
				Return Smx.PlayerStateEnum.Uninitialized
			End If
		End Get
	End Property

	Public ReadOnly Property SourceReaderState As ISmxSourceReader.ConnectionStateEnum
		Get
			Return If(_smxPlayer?.SourceReaderState, ISmxSourceReader.ConnectionStateEnum.Disconnected)
		End Get
	End Property

	''' <summary>
	''' The setter also pushes the value to a live engine player. OpenMediaAsync reapplies it for
	''' file sources on each open.
	''' </summary>
	Public Property MaximumDuration As System.TimeSpan
		Get
			Return _MaxDuration
		End Get
		Set
			_MaxDuration = Value
			If _smxPlayer IsNot Nothing Then _smxPlayer.MaxDuration = Value
		End Set
	End Property

#Region "Initialise"

	''' <summary>
	''' Returns 0 when a player is created or already present. If construction fails, it tears down
	''' and returns the exception's HResult. While Smx.IsInitialised is False, a new engine player
	''' is built even if one exists.
	''' </summary>
	Public Overrides Function InitialiseSmoothStream() As Integer

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start InitialiseSmoothStream", DebugMode.Trace, DebugIndent.IncreaseIndent)

		If Smx.IsInitialised AndAlso _smxPlayer IsNot Nothing Then

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit as already initialised", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Return 0

		End If

		Status = StatusEnum.Initialising

		Try
			_smxPlayer = New SmxPlayer(PlayerReference, $"{EngineName} Player {PlayerReference}") With {
			   .MaxQueueDuration = TimeSpan.FromMilliseconds(NumberWaveBuffers * WaveBufferLengthms),
			   .MaxDuration = MaximumDuration,
			   .PlayGain = CType(PlayGain, Single)
		  }

		Catch ex As Exception
			CallBack?.PlayerError(ex.HResult, "Couldn't Initialise SMX 6 Player")
			TerminateSmoothStream()
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit - Failed to InitWASPlayer ", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Return ex.HResult
		End Try

		' Self-assignment re-runs the base PlayVolume setter now that an engine player exists.
		PlayVolume = PlayVolume

		Status = StatusEnum.Running

		IsPlaying = False
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish InitialiseSmoothStream", DebugMode.Trace, DebugIndent.DecreaseIndent)
		Return 0

	End Function

	Public Overrides Function LoadAudioEngine() As Boolean
		Return True
	End Function

	''' <summary>
	''' Does nothing once Status is Closed. The timer is detached before the player is dropped, so
	''' ticks stop calling into it. The field is cleared before Dispose, so other members already
	''' see Nothing while disposal runs. Terminated is raised only after Status is Closed.
	''' </summary>
	Public Overrides Sub TerminateSmoothStream()
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start TerminateSmoothStream", DebugMode.Trace, DebugIndent.IncreaseIndent)

		If Status = StatusEnum.Closed Then

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit - already closed", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Exit Sub

		End If

		Status = StatusEnum.Closing

		If _metadataTimer IsNot Nothing Then
			_metadataTimer.Stop()
			RemoveHandler _metadataTimer.Tick, AddressOf MetadataTimerTick
			_metadataTimer = Nothing
		End If

		Dim player = _smxPlayer
		_smxPlayer = Nothing

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Disposing SMX Player", DebugMode.Trace)
		player?.Dispose()

		Status = StatusEnum.Closed
		IsPlaying = False
		If CallBack IsNot Nothing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Raising Terminated Callback", DebugMode.Trace)
			CallBack?.Terminated()
		End If

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish TerminateSmoothStream", DebugMode.Trace, DebugIndent.DecreaseIndent)
	End Sub
#End Region

#End Region

	''' <summary>
	''' Stops the timer around the metadata request and restarts it, so each 5-second interval
	''' counts from the last request. While metadata is disabled the timer keeps ticking without
	''' doing anything.
	''' </summary>
	Private Sub MetadataTimerTick(sender As Object, e As EventArgs)
		If Smx.EnableMfStreamMetadata Then
			_metadataTimer?.Stop()
			_smxPlayer?.AcquireMetadataAsync()
			_metadataTimer?.Start()
		End If
	End Sub
#Region "Open/Close Media"

	''' <summary>
	''' Invalid arguments or state throw InvalidOperationException, while open failures come back as
	''' an OpenMediaResult. On success the order is: resolve device, open the engine, record params,
	''' apply volume, add loops, set the duration cap, set gain, cue, then start the metadata timer.
	''' </summary>
	Public Overrides Async Function OpenMediaAsync(params As OpenMediaParams) As Task(Of OpenMediaResult)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start OpenMediaAsync", DebugMode.Trace, DebugIndent.IncreaseIndent)

		Dim paramsAsOpenParams = TryCast(params, AudioPlayer.OpenAudioParams)

		If paramsAsOpenParams Is Nothing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish OpenMediaAsync - no params", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Throw New InvalidOperationException("No OpenMediaParams supplied.")
		End If

		If System.Windows.Application.Current?.Dispatcher Is Nothing Then

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish OpenMediaAsync - no dispatcher", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Throw New InvalidOperationException("No dispatcher.")

		End If

		If _smxPlayer Is Nothing Then

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish OpenMediaAsync - not initialised", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Throw New InvalidOperationException("Player not initialised.")

		End If

		If String.IsNullOrWhiteSpace(params.MediaLocation) Then

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish OpenMediaAsync - source not found", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Throw New InvalidOperationException("Media not found.")

		End If

		' Cleared before opening, so a failed open leaves no loops from the previous media.
		_loops.Clear()

		Try
			Try
				If Not String.IsNullOrWhiteSpace(_DeviceId) Then
					' Exact ID match against the current device list. A device removed since
					' SetDeviceUid yields Nothing, which raises the ArgumentException below and is
					' returned as FailedToOpenPlayerDevice with its message.
					_renderDevice = SmxDeviceEnumerator.RenderDevices.Where(Function(device) device.Id.Equals(_DeviceId)).FirstOrDefault()
				Else
					_renderDevice = SmxDeviceEnumerator.ResolveDefaultRenderDevice()
				End If
				If _renderDevice Is Nothing Then
					Throw New ArgumentException($"The render device {_DeviceUid} was not found.")
				End If

				' The sub-index parsed in SetDeviceUid is cast directly to the channel enum. Rate,
				' pitch, retry and metadata options pass through from the caller's params.
				Dim openSourceParams As New SmxOpenSourceParams With {
				   .AudioSource = params.MediaLocation,
				   .SourceType = paramsAsOpenParams.AudioSourceType,
				   .OutputDevice = _renderDevice,
				   .Channels = CType(_DeviceSubIndex, SmxTypes.SmxChannelsEnum),
				   .OpenTimeout = Smx.OpenTimeout,
				   .Rate = paramsAsOpenParams.PlayRate,
				   .PreservePitch = paramsAsOpenParams.PreservePitch,
				   .ConnectRetryDelay = paramsAsOpenParams.ConnectRetryDelay,
				   .MaxConnectAttemptCount = paramsAsOpenParams.MaxConnectAttemptCount,
				   .IndependentPlayTime = paramsAsOpenParams.IndependentPlayTime,
				   .DiscardCueBuffersUntilPlay = paramsAsOpenParams.DiscardCueBuffersUntilPlay,
				   .ReadMetadata = paramsAsOpenParams.ReadMetadata
				  }

				Dim playerResult = Await _smxPlayer.OpenAsync(openSourceParams)

				' A non-zero engine result is a failure reported without an exception, and it
				' carries the composed details.
				If playerResult <> 0 Then
					Dim errDetails = $"calling OpenPlayer on the SMX 6 Engine for player {PlayerReference} to open the source '{params.MediaLocation}' returned {playerResult}"
					_OpenParams = Nothing
					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit OpenMediaAsync - " & errDetails, DebugMode.Trace, DebugIndent.DecreaseIndent)
					Return New OpenMediaResult(OpenMediaResultsEnum.FailedToOpenPlayerDevice, errDetails)
				End If

			Catch ex As TimeoutException

				' A direct timeout maps to the Timeout result, and _OpenParams is left as it was.
				' The composed text only goes to the debug file.
				Dim timeoutErrText = $"{String.Format(GaldeLio.Smx6.My.Resources.LanguageResources.ErrCallingOpenPlayerText, PlayerReference, params.MediaLocation)}{vbCrLf}"
				timeoutErrText &= $"{vbCrLf}"
				timeoutErrText &= $"{GaldeLio.Smx6.My.Resources.LanguageResources.ErrDeviceNotFoundExplanationText}"
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync - " & timeoutErrText, DebugMode.Trace, DebugIndent.DecreaseIndent)
				Return New OpenMediaResult(OpenMediaResultsEnum.Timeout)

			Catch aggex As AggregateException
				' Unwraps to the innermost exception. A Win32Exception with this particular native
				' code maps to CodecNotFound, an inner timeout maps to Timeout, and anything else
				' maps to OtherError.
				Dim ex = aggex.GetBaseException
				Dim aggErrText = $"{String.Format(GaldeLio.Smx6.My.Resources.LanguageResources.ErrCallingOpenPlayerText, PlayerReference, params.MediaLocation)}{vbCrLf}"
				aggErrText &= $"{vbCrLf}"
				aggErrText &= $"{GaldeLio.Smx6.My.Resources.LanguageResources.ErrDeviceNotFoundExplanationText}"
				Dim win32Ex = TryCast(ex, System.ComponentModel.Win32Exception)
				If win32Ex IsNot Nothing AndAlso win32Ex.NativeErrorCode = -1072868846 Then
					_OpenParams = Nothing
					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync - " & aggErrText, DebugMode.Trace, DebugIndent.DecreaseIndent)
					Return New OpenMediaResult(OpenMediaResultsEnum.CodecNotFound, aggErrText)
				ElseIf TypeOf ex Is TimeoutException Then
					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync - " & aggErrText, DebugMode.Trace, DebugIndent.DecreaseIndent)
					Return New OpenMediaResult(OpenMediaResultsEnum.Timeout)
				Else

					_OpenParams = Nothing
					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync - " & aggErrText, DebugMode.Trace, DebugIndent.DecreaseIndent)
					Return New OpenMediaResult(OpenMediaResultsEnum.OtherError, aggErrText)

				End If
			Catch ex As Exception
				Dim errText = $"{String.Format(GaldeLio.Smx6.My.Resources.LanguageResources.ErrCallingOpenPlayerText, PlayerReference, params.MediaLocation)}{vbCrLf}"
				errText &= $"{vbCrLf}"
				errText &= $"{GaldeLio.Smx6.My.Resources.LanguageResources.ErrDeviceNotFoundExplanationText}"

				_OpenParams = Nothing
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync - " & errText, DebugMode.Trace, DebugIndent.DecreaseIndent)
				' Returns the exception's own message rather than the composed text, which goes
				' only to the debug file.
				Return New OpenMediaResult(OpenMediaResultsEnum.FailedToOpenPlayerDevice, ex.Message)
			End Try

			' Params are recorded only once the open has succeeded. Volume is then reapplied to
			' the newly opened media.
			_OpenParams = paramsAsOpenParams
			DoSetPlayVolumeWork(PlayVolume)

			' Loops are installed only for FileUrl sources that supply at least one item.
			If _OpenParams.AudioSourceType = SmxTypes.AudioSourceTypeEnum.FileUrl AndAlso
			   params.LoopItems?.Any() = True Then

				_loops = New List(Of LoopItem)(params.LoopItems)

				' The end index passes through ToRange(0, Smx.MaxLoops), capping how many loops
				' reach the engine. With 5 loops and a limit of 3, indices 0–3 are added, and the
				' fifth item stays in _loops without an engine reference.
				For ptr = 0 To (_loops.Count - 1).ToRange(0, Smx.MaxLoops)

					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Added loop {_loops(ptr).StartTime} - {_loops(ptr).EndTime} x {_loops(ptr).MaxLoops} times", DebugMode.Trace)
					Dim reference As Integer
					' AddLoop takes a start and a length. A loop from 10 s to 25 s is sent as
					' start 10 s, length 15 s, and the engine's handle comes back through the
					' ByRef reference.
					_smxPlayer.AddLoop(_loops(ptr).StartTime, (_loops(ptr).EndTime - _loops(ptr).StartTime), CType(_loops(ptr).MaxLoops, UInteger), reference)
					_loops(ptr).Reference = reference

				Next

			End If

			Select Case _OpenParams.AudioSourceType
				Case SmxTypes.AudioSourceTypeEnum.FileUrl
					_smxPlayer.MaxDuration = MaximumDuration

				Case SmxTypes.AudioSourceTypeEnum.MFStream,
					 SmxTypes.AudioSourceTypeEnum.LineIn

					' With no caller cap, stream and line-in sources derive one as EndTime minus
					' StartTime floored at zero. For example, start 30 s and end 90 s gives 60 s.
					' With no positive EndTime, or a non-positive result, the cap is 12 hours.
					If MaximumDuration <= TimeSpan.Zero Then
						Dim d = TimeSpan.FromHours(12)
						If TypeOf params Is AudioPlayer.OpenAudioParams Then
							With DirectCast(params, AudioPlayer.OpenAudioParams)
								If .EndTime > TimeSpan.Zero Then
									d = .EndTime - ModGeneral.Max(.StartTime, TimeSpan.Zero)
								End If
							End With
						End If
						If d <= TimeSpan.Zero Then
							d = TimeSpan.FromHours(12)
						End If

						' The derived cap goes to the engine player only, so MaximumDuration stays
						' unset and later opens derive their own cap.
						_smxPlayer.MaxDuration = d
					End If

			End Select

			' Gain is floored at 0.1, so a stored gain of 0 reaches the engine as 0.1.
			_smxPlayer.PlayGain = CType(Math.Max(0.1, PlayGain), Single)

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Cueing player", DebugMode.Trace)

			' Positions the engine at the requested start before any playback call, so
			' StartPlaybackAsync begins from here.
			_smxPlayer.Cue(_OpenParams.StartTime)

			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Cued player", DebugMode.Trace)

			' The timer is created once and reused across opens. Its interval is reset and it is
			' restarted on each MFStream open.
			If paramsAsOpenParams.AudioSourceType = SmxTypes.AudioSourceTypeEnum.MFStream AndAlso Smx.EnableMfStreamMetadata Then
				If _metadataTimer Is Nothing Then
					_metadataTimer = New System.Windows.Threading.DispatcherTimer()
					AddHandler _metadataTimer.Tick, AddressOf MetadataTimerTick
				End If
				_metadataTimer.Interval = TimeSpan.FromSeconds(5)
				_metadataTimer.Start()
			End If

			Return New OpenMediaResult(OpenMediaResultsEnum.Ok)

		Catch ex As Exception
			' Catches failures from loop setup, cueing and the timer. The Finally block also runs
			' for the returns in the inner catch blocks.
			___BRDebug.AppendException(DebugMode.Trace, ex)
			Return New OpenMediaResult(OpenMediaResultsEnum.OtherError, ex.Message)
		Finally
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish OpenMediaAsync", DebugMode.Trace, DebugIndent.DecreaseIndent)
		End Try

	End Function

	''' <summary>
	''' Cancels any pending end-of-media task first, so a close is not reported as media end.
	''' Returns True only when the engine's Close returns 0. With no engine player, the comparison
	''' is Nothing and the function returns False, as it also does after an exception.
	''' </summary>
	Public Overrides Function CloseMedia() As Boolean
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start CloseMedia:", DebugMode.Trace, DebugIndent.IncreaseIndent)

		_AudioEndReachedCTS?.Cancel()
		_AudioEndReachedCTS = Nothing

		Try
			Return _smxPlayer?.Close() = 0
		Catch ex As Exception
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Error in CloseMedia:{ex.Message}", DebugMode.Trace, DebugIndent.Normal)
			CallBack?.PlayerError(ex.HResult, ex.Message)
		Finally
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish CloseMedia:", DebugMode.Trace, DebugIndent.DecreaseIndent)
		End Try

	End Function

#End Region

#Region "Loop functions"

	Public Overrides Function CompleteActiveLoop(jumpToLoopEnd As Boolean) As Boolean

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start {NameOf(CompleteActiveLoop)}", DebugMode.Trace, DebugIndent.IncreaseIndent)
		' Starts at 1 so any exception ends as False. A Reference of −1 counts as no active loop
		' and reports success. A missing engine player throws inside the Try and also returns
		' False.
		Dim result = 1
		Try
			If _activeLoop.Reference = -1 Then
				result = 0
			Else
				result = _smxPlayer.ExitLoop(If(jumpToLoopEnd, Smx.ExitLoopEnum.JumpToLoopEnd, Smx.ExitLoopEnum.JumpToLoopPos))
			End If
		Catch ex As Exception
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Error in {NameOf(CompleteActiveLoop)} : {ex.Message}", DebugMode.Trace, DebugIndent.DecreaseIndent)
		End Try
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish {NameOf(CompleteActiveLoop)}", DebugMode.Trace, DebugIndent.DecreaseIndent)
		Return result = 0

	End Function

	''' <summary>
	''' Returns the engine handle stored on the active loop, or −1 when no loop is active.
	''' </summary>
	Public Overrides Function GetActiveLoopReference() As Integer

		Return _activeLoop.Reference

	End Function

	Public Overrides Function GetActiveLoopDoneCount() As Integer
		' CurrentIteration is 1-based while a loop runs. With iteration 3 and MaxLoops 5, 2 loops
		' are done, and once the iteration passes MaxLoops the count is capped at MaxLoops.
		Return If(_activeLoop.CurrentIteration <= _activeLoop.MaxLoops, _activeLoop.CurrentIteration - 1, _activeLoop.MaxLoops)
	End Function

	''' <summary>
	''' Adopts the matching object from _loops, so the engine handle carries over. The counter is
	''' reset to 0 so LoopStarted can mark the first pass. With no match the function falls through
	''' and returns False.
	''' </summary>
	Public Overrides Function SetActiveLoop(loopInfo As LoopItem) As Boolean

		If _smxPlayer Is Nothing Or loopInfo Is Nothing Then Return False

		For Each lp As LoopItem In _loops
			If lp.Reference = loopInfo.Reference Then
				_activeLoop = lp
				_activeLoop.CurrentIteration = 0
				Return True
			End If
		Next

	End Function

	''' <summary>
	''' EndTimeReached is ignored here. The rest of the work runs on the thread pool so the engine's
	''' event returns immediately. Reasons other than end-of-file or max duration first raise
	''' PlayerError. MediaEndReached is skipped if CloseMedia cancelled this event's token, and each
	''' event replaces the stored source, so only the latest task can be cancelled.
	''' </summary>
	Private Sub _smxPlayer_AudioEndReached(sender As Object, e As SmxPlayerAudioEndReachedEventArgs) Handles _smxPlayer.AudioEndReached
		If Not e.Reason = SmxTypes.AudioEndReachedReasonEnum.EndTimeReached Then
			Dim cts = New CancellationTokenSource
			Dim token = cts.Token
			_AudioEndReachedCTS = cts
			Task.Run(Async Function()
						 Await Task.Yield()

						 SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start Player AudioEndReached", DebugMode.Trace, DebugIndent.IncreaseIndent)
						 SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Close reason: {e.Reason.ToString} ({e.ReasonDescription}), played duration {e.PlayedDuration.ToString}", DebugMode.Trace)

						 Select Case e.Reason
							 Case SmxTypes.AudioEndReachedReasonEnum.EndOfFileReached,
								  SmxTypes.AudioEndReachedReasonEnum.EndTimeReached,
								  SmxTypes.AudioEndReachedReasonEnum.MaxDurationReached
							 Case Else
								 CallBack?.PlayerError(e.Reason, e.ReasonDescription)
						 End Select

						 If Not token.IsCancellationRequested Then
							 CallBack?.MediaEndReached(Me, New IPlayerCallback.MediaEndReachedEventArgs(e.Reason))
						 End If

						 SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish Player AudioEndReached", DebugMode.Trace, DebugIndent.DecreaseIndent)

					 End Function)

		End If
	End Sub

	''' <summary>
	''' Resets all per-media state, so seek and sample counts see no media open until the next
	''' successful open.
	''' </summary>
	Private Sub _smxPlayer_Closed(sender As Object, e As SmxPlayerClosedEventArgs) Handles _smxPlayer.Closed

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start Player Closed", DebugMode.Trace, DebugIndent.IncreaseIndent)
		_activeLoop = New LoopItem
		_loops?.Clear()
		_renderDevice = Nothing
		_OpenParams = Nothing
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish Player Closed", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub

	Private Sub _smxPlayer_Cued(sender As Object, e As SmxPlayerCuedEventArgs) Handles _smxPlayer.Cued

	End Sub

	''' <summary>
	''' Records RepeatsCompleted + 1, so 2 completed repeats means iteration 3. The lock on the
	''' engine player is shared with LoopStarted.
	''' </summary>
	Private Sub _smxPlayer_LoopEnded(sender As Object, e As SmxLoopEndedEventArgs) Handles _smxPlayer.LoopEnded
		SyncLock _smxPlayer
			_activeLoop.CurrentIteration = CType(e.RepeatsCompleted + 1, Integer)
		End SyncLock

		CallBack?.LoopCompleted(Me, e)

	End Sub

	Private Sub _smxPlayer_LoopStarted(sender As Object, e As SmxLoopStartedEventArgs) Handles _smxPlayer.LoopStarted

		SyncLock _smxPlayer
			' Moves only from 0 to 1, so a loop restart does not overwrite the count written by
			' LoopEnded.
			If _activeLoop.CurrentIteration = 0 Then
				_activeLoop.CurrentIteration = 1
			End If
		End SyncLock

	End Sub

	Private Sub _smxPlayer_MetadataChanged(sender As Object, e As EventArgs) Handles _smxPlayer.MetadataChanged
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start SmxPlayer MetadataChanged", DebugMode.Trace, DebugIndent.IncreaseIndent)
		Dim metadata = _smxPlayer.Metadata
		' Formats each metadata pair as "key:value" on its own line for the log. The callback
		' receives the engine's collection itself.
		Dim metadataAsString = String.Join(Environment.NewLine, (From t In metadata Select $"{t.Item1}:{t.Item2}").ToArray)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"New Metadata: {metadataAsString}", DebugMode.Trace, DebugIndent.IncreaseIndent)

		CallBack?.OnStreamMetadata(_smxPlayer.Metadata)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish SmxPlayer MetadataChanged", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub

	Private Sub _smxPlayer_Opened(sender As Object, e As SmxPlayerOpenedEventArgs) Handles _smxPlayer.Opened

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start SmxPlayer Opened", DebugMode.Trace, DebugIndent.IncreaseIndent)

		' The engine's Opened event is reported to listeners as Initialised.
		CallBack?.Initialised()

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish SmxPlayer Opened", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub

	Private Sub _smxPlayer_Paused(sender As Object, e As SmxPlayerPausedEventArgs) Handles _smxPlayer.Paused

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start SmxPlayer Paused", DebugMode.Trace, DebugIndent.IncreaseIndent)

		IsPlaying = False

		If CallBack IsNot Nothing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Raising Pause Callback", DebugMode.Trace)
			CallBack?.Paused()
		End If


		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish SmxPlayer Paused", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub

	Private Sub _smxPlayer_Seeked(sender As Object, e As SmxPlayerSeekedEventArgs) Handles _smxPlayer.Seeked

	End Sub

	Private Sub _smxPlayer_Started(sender As Object, e As SmxPlayerStartedEventArgs) Handles _smxPlayer.Started

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start SmxPlayer Started", DebugMode.Trace, DebugIndent.IncreaseIndent)

		IsPlaying = True
		CallBack?.Playing()

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish SmxPlayer Started", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub

	Private Sub _smxPlayer_Stopped(sender As Object, e As SmxPlayerStoppedEventArgs) Handles _smxPlayer.Stopped

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start SmxPlayer Stopped", DebugMode.Trace, DebugIndent.IncreaseIndent)

		IsPlaying = False

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish SmxPlayer Stopped", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub
#End Region

#Region "On Get functions"

	''' <summary>
	''' Samples are duration × source frequency, so 3 minutes at 44100 Hz gives 7,938,000. Nothing
	''' returns 0 for an Integer when there is no player.
	''' </summary>
	Friend ReadOnly Property FileNumberSamples As Integer
		Get
			If _smxPlayer IsNot Nothing Then
				Return CType(_smxPlayer.Duration.TotalSeconds * _smxPlayer.SourceFrequency, Integer)
			End If
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' With no engine player the getter ends without a Return, so it yields the default zero
	''' TimeSpan.
	''' </summary>
	Friend ReadOnly Property AudioDuration As TimeSpan

		Get
			If _smxPlayer IsNot Nothing Then
				Return _smxPlayer.Duration
			End If

		End Get
	End Property

	Private disposedValue As Boolean

	''' <summary>
	''' Terminates the engine and drops the callback only on the first disposing call. disposedValue
	''' is set in every case.
	''' </summary>
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not disposedValue Then
			If disposing Then
				TerminateSmoothStream()

				CallBack = Nothing
			End If
		End If
		disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
		Dispose(True)
	End Sub

	''' <summary>
	''' This handler and the five below it share one body: they report the engine's current
	''' SourceReaderState, not data from their own event args.
	''' </summary>
	Private Sub _smxPlayer_BufferingEnded(sender As Object, e As SmxBufferingEndedEventArgs) Handles _smxPlayer.BufferingEnded
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

	Private Sub _smxPlayer_BufferingStarted(sender As Object, e As SmxBufferingStartedEventArgs) Handles _smxPlayer.BufferingStarted
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

	Private Sub _smxPlayer_ReconnectStarted(sender As Object, e As SmxConnectStartedEventArgs) Handles _smxPlayer.ReconnectStarted
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

	Private Sub _smxPlayer_Connected(sender As Object, e As SmxConnectEndedEventArgs) Handles _smxPlayer.Connected
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

	Private Sub _smxPlayer_ConnectFailed(sender As Object, e As SmxConnectFailedEventArgs) Handles _smxPlayer.ConnectFailed
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

	Private Sub _smxPlayer_ConnectStarted(sender As Object, e As SmxConnectStartedEventArgs) Handles _smxPlayer.ConnectStarted
		CallBack.SourceReaderConnectionStateChanged(_smxPlayer.SourceReaderState)
	End Sub

#End Region

#Region "Other functions"

	''' <summary>
	''' Awaits the engine's PlayAsync without setting IsPlaying, which is left to the Started event.
	''' Failures are reported through PlayerError and ReportError, the latter silenced when
	''' ReportErrors is off, and none propagate.
	''' </summary>
	Public Overrides Async Function StartPlaybackAsync() As Task

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Start StartPlaybackAsync", DebugMode.Trace, DebugIndent.IncreaseIndent)

		Try
			Dim playResult = Await _smxPlayer.PlayAsync()

		Catch ex As Exception
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Call to SMX 6 Play Failed: " & ex.Message, DebugMode.Error, DebugIndent.Normal)
			CallBack?.PlayerError(ex.HResult, ex.Message)
			___BRDebug.ReportError($"starting the SMX engine playing file '{If(String.IsNullOrWhiteSpace(_OpenParams?.MediaLocation), "Nofile", _OpenParams?.MediaLocation)}'", $"{ex.HResult.ToString} ({ex.HResult.ToString})", Not ReportErrors)
		Finally
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish StartPlaybackAsync", DebugMode.Trace, DebugIndent.DecreaseIndent)
		End Try

	End Function

	Public Overrides Async Function PausePlaybackAsync() As Task

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start PausePlaybackAsync", DebugMode.Trace, DebugIndent.IncreaseIndent)

		If _smxPlayer Is Nothing Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit as no SMX 6 Player", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Exit Function

		End If

		' The player is checked again after the wait because TerminateSmoothStream may have
		' cleared it meanwhile. Exit Function inside Try still runs Finally, so the semaphore is
		' always released.
		Await PausingSemaphore.WaitAsync()
		Try

			If _smxPlayer Is Nothing Then
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit as no SMX 6 Player", DebugMode.Trace, DebugIndent.DecreaseIndent)
				Exit Function

			End If

			If Not _smxPlayer.CanPause Then
				Exit Function

			End If

			' Skips when the engine is already paused or pausing, so a repeated request causes no
			' second PauseAsync.
			Select Case _smxPlayer.State
				Case Smx.PlayerStateEnum.Paused, Smx.PlayerStateEnum.Pausing
					Exit Function

			End Select

			Dim pausePlayerResult = Await _smxPlayer.PauseAsync()

			' A non-zero engine result is reported through PlayerError, not thrown.
			If pausePlayerResult <> 0 Then
				If CallBack IsNot Nothing Then
					SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Error Pausing Player", DebugMode.Trace)
					CallBack?.PlayerError(pausePlayerResult, "Error Pausing Player")
				End If
			End If

		Catch ex As Exception
			If CallBack IsNot Nothing Then
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Error Pausing Player", DebugMode.Trace)
				CallBack.PlayerError(ex.HResult, ex.Message)
			End If
		Finally
			PausingSemaphore.Release()
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish PausePlaybackAsync", DebugMode.Trace, DebugIndent.DecreaseIndent)

		End Try

	End Function

	Public Overrides Async Function SeekMediaAsync(newPosition As TimeSpan) As Task(Of Boolean)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start SeekMediaAsync " & newPosition.ToString(), DebugMode.Trace, DebugIndent.IncreaseIndent)
		If _smxPlayer Is Nothing OrElse _OpenParams Is Nothing Then
			Await Task.CompletedTask
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit SeekMediaAsync: No open player or no params", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Return False
		End If

		' Only FileUrl sources fall through to the seek. Streams, line-in and an unset source type
		' all return False.
		Select Case _OpenParams?.AudioSourceType
			Case SmxTypes.AudioSourceTypeEnum.FileUrl

			Case SmxTypes.AudioSourceTypeEnum.MFStream
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit SeekMediaAsync: Cannot seek a stream", DebugMode.Trace, DebugIndent.DecreaseIndent)
				Return False
			Case SmxTypes.AudioSourceTypeEnum.LineIn
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit SeekMediaAsync: Cannot seek a LineIn", DebugMode.Trace, DebugIndent.DecreaseIndent)
				Return False
			Case Else
				SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Exit SeekMediaAsync: Cannot seek a NULL Source type", DebugMode.Trace, DebugIndent.DecreaseIndent)
				Return False

		End Select

		' Returns True without seeking when the current position is already within the 0.05
		' tolerance passed to IsTimeNear.
		If ModGeneral.IsTimeNear(SecondsPlayed, newPosition, 0.05) Then
			SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish SeekMediaAsync: Already at that position", DebugMode.Trace, DebugIndent.DecreaseIndent)
			Return True
		End If

		Dim seekResult = _smxPlayer.Seek(newPosition)

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, $"Finish SeekMediaAsync Result:  {seekResult}", DebugMode.Trace, DebugIndent.DecreaseIndent)
		Return seekResult = 0

	End Function

#End Region

#Region "New"

	''' <summary>
	''' Loads the default settings profile and sets volume 100 and the buffer defaults before any
	''' engine player exists. The empty device fields make OpenMediaAsync use the default render
	''' device.
	''' </summary>
	Friend Sub New(shouldReportErrors As Boolean)
		MyBase.New
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Start New", DebugMode.Trace, DebugIndent.IncreaseIndent)
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Read Settings", DebugMode.Trace)
		SmoothStreamSettings.Current.LoadDefaultProfile(False)
		PlayVolume = 100
		NumberWaveBuffers = DEF_WAS_NUM_BUFFERS
		WaveBufferLengthms = DEF_WAS_BUFFER_LENGTH

		Me.ReportErrors = shouldReportErrors

		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Set DeviceIndex", DebugMode.Trace)

		_DeviceUid = ""
		_DeviceId = ""
		_DeviceSubIndex = 0
		SmoothStreamFn.AppendToSsDebugFile(_typeName, PlayerReference, "Finish New", DebugMode.Trace, DebugIndent.DecreaseIndent)

	End Sub
#End Region

End Class

' Stands in for a real media player: it keeps a MediaPlayerState in step with cue, play and close
' requests and raises the same action events through TriggerActionEvent, but produces no audio.
' Playback position is simulated from the wall clock. PlayItemAsync and PlayAsync record
' FirstPlayStartDate in UTC and start a one-shot 50 ms timer, and each tick derives played time,
' remaining time and percentage from that date and the item's TotalLength, then restarts the timer
' while the state reports playing. CloseAsync stops the timer and clears the item. Volume, fade,
' seek, segment, list and notification calls return completed tasks, some reporting True and
' others False, and change no state.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common
Imports GaldeLio.Common.Data.DataCopy
Imports GaldeLio.Common.IO
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState.SegmentTypeEnum

Namespace Splits

    Public Class SplitMediaPlayerEmulator
        Inherits MediaPlayerBase

#Region " Members "
        ''' <summary>
        ''' The timer is not started here, so nothing ticks until a play call. AutoReset is False,
        ''' so each Start yields one Elapsed event and the handler itself decides whether to start
        ''' it again; ticks therefore cannot overlap even if one runs long.
        ''' </summary>
        Public Sub New()
            ' Create an elapsed Play event trigger timer
            _PositionTimer = New Timers.Timer(50) With {.AutoReset = False}
            ' Force a state change to update all bindings
            State = New MediaPlayerState
        End Sub
        Private _ListHookMode As Boolean
#End Region

#Region " Properties "
#Region " Public "
        Public Overrides ReadOnly Property ListHookMode As Boolean
            Get
                Return _ListHookMode
            End Get
        End Property
        ''' <summary>
        ''' The change notification is raised only when the stored value actually differs, so
        ''' assigning the same Single again raises nothing.
        ''' </summary>
        Public Overrides Property DefaultVolume As Single
            Get
                Return _DefaultVolume
            End Get
            Set(value As Single)
                If Not _DefaultVolume.Equals(value) Then
                    _DefaultVolume = value
                    NotifyPropertyChanged(NameOf(DefaultVolume))
                End If
            End Set
        End Property
        ''' <summary>
        ''' The getter returns whatever was last assigned; the value affects no other state in this
        ''' class.
        ''' </summary>
        Public Overrides Property CurrentVolume As Single
            Get
                Return _CurrentVolume
            End Get
            Set(value As Single)
                ' Do nothing
                _CurrentVolume = value
            End Set
        End Property
        Private _CurrentVolume As Single

        Public Overrides Property PlayerIsMuted As Boolean
            Get
                Return _PlayerIsMuted
            End Get
            Set(value As Boolean)
                ' Do nothing
                _PlayerIsMuted = value
            End Set
        End Property
        Private _PlayerIsMuted As Boolean

        Public Overrides Property PlayerIsDucked As Boolean
            Get
                Return _PlayerIsDucked
            End Get
            Set(value As Boolean)
                ' Do nothing
                _PlayerIsDucked = value
            End Set
        End Property
        Private _PlayerIsDucked As Boolean

        ''' <summary>
        ''' Reports success at once and ignores fadeDuration; PlayerIsMuted is not changed by this
        ''' call or by UnMuteOutputAsync.
        ''' </summary>
        Public Overrides Function MuteOutputAsync(
            ByVal fadeDuration As TimeSpan) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        Public Overrides Function UnMuteOutputAsync(
            ByVal fadeDuration As TimeSpan) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' newDefaultVolume is not copied into DefaultVolume here, so the volume used to fill a
        ''' negative StartVolume comes only from the DefaultVolume property.
        ''' </summary>
        Public Overrides Sub InitialisePlayer(
            ByVal newReference As Integer,
            ByVal settings As PlayerSettings,
            ByVal newPlayerType As MyriadCore6.MediaContentTypesEnum,
            ByVal newDefaultVolume As Single,
            ByVal myriadSmoothStreamSettings As MyriadSmoothStreamSettings)

            ' Do nothing in the emulator

        End Sub
        Public Overrides Sub SetReportErrors(
            ByVal value As Boolean)

            ' Do nothing in the emulator

        End Sub
        Public Overrides Function TerminatePlayerAsync() _
            As Task

            Return Task.CompletedTask

        End Function

#Region " Player Functions "
        ''' <summary>
        ''' Reports success without changing State.
        ''' </summary>
        Public Overrides Function CompleteActiveLoopAsync(
            ByVal jumpToLoopEnd As Boolean) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
#Region " Volume Changes "
        ''' <summary>
        ''' Changes are accepted and discarded, so the two Get methods below still return a new
        ''' empty list even after this reports True.
        ''' </summary>
        Public Overrides Function AddOrUpdateVolumeChangeAsync(
            ByVal change As VolumeChange) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        Public Overrides Function RemoveVolumeChangeAsync(
            ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        Public Overrides Function GetVolumeChangeReferencesAsync() _
            As Task(Of List(Of Integer))

            Return Task.FromResult(Of List(Of Integer))(New List(Of Integer))

        End Function
        Public Overrides Function GetVolumeChangesAsync() _
            As Task(Of List(Of VolumeChange))

            Return Task.FromResult(Of List(Of VolumeChange))(New List(Of VolumeChange))

        End Function
#End Region

        ''' <summary>
        ''' Both fade calls report False and leave CurrentVolume untouched, so a caller can tell no
        ''' fade was applied.
        ''' </summary>
        Public Overrides Function FadeAsync(
            ByVal startTime As TimeSpan,
            ByVal duration As TimeSpan,
            ByVal notifyVolume As Single,
            ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function FadeToAsync(
            ByVal startTime As TimeSpan,
            ByVal duration As TimeSpan,
            ByVal toVolume As Single,
            ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function

#Region " Position Notifications "
        ''' <summary>
        ''' No notification is registered; position updates reach State only through
        ''' SetPlayedPositions in the timer handler.
        ''' </summary>
        Public Overrides Function AddPositionNotificationAsync(
            ByVal position As SmoothStream6.AudioPlayer.PositionNotification) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function RemovePositionNotificationAsync(
            ByVal notifyReference As Long,
            ByVal userData As Long) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
#End Region
        ''' <summary>
        ''' The event args are built before the reset so they carry the item and log reference being
        ''' closed, not the cleared values.
        ''' </summary>
        Public Overrides Function CloseAsync(
            Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                          MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                          ActionSourceEnum.APP) _
            As Task(Of Boolean)

            ' Build the event args
            Dim action As New MediaPlayerState.PlayerEventArgs(
                MediaPlayerState.PlayerEventArgs.ActionEnum.Close,
                State.MediaItem, MediaPlayerState.PlayModeEnum.Default,
                actionSource)
            ' Copied now because LogReference is set to 0 a few lines later.
            action.LogReference = LogReference

            ' Stop the position timer
            _PositionTimer.Stop()

            ' Reset the player
            LogReference = 0
            ' FirstPlayStartDate is left as it is, but a tick already in progress then exits at
            ' the MediaItem Is Nothing check and does not restart the timer.
            State.MediaItem = Nothing
            State.Status = MediaPlayerState.StatusEnum.Closed
            State.MediaEndReached = False

            ' Trigger the close event
            TriggerActionEvent(Me, action)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' Cueing sets the Cued status but neither sets FirstPlayStartDate nor starts the timer;
        ''' position tracking begins only with a later PlayAsync.
        ''' </summary>
        Public Overrides Function CueItemAsync(
            ByVal newMediaItem As MediaItem,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            ' A negative StartVolume is replaced with the default volume; the value is otherwise
            ' not used by this class.
            If params Is Nothing Then params = New ItemParams
            If params.StartVolume < 0 Then
                params.StartVolume = _DefaultVolume
            End If
            ' Stored so PlayAsync and CloseAsync can attach the same log reference to their events
            ' later.
            LogReference = params.LogReference

            State.MediaItem = newMediaItem
            State.Status = MediaPlayerState.StatusEnum.Cued
            State.MediaEndReached = False

            ' Build the event args
            Dim action As New MediaPlayerState.PlayerEventArgs(
                MediaPlayerState.PlayerEventArgs.ActionEnum.CueItem,
                newMediaItem, MediaPlayerState.PlayModeEnum.Default,
                params.ActionSource)
            action.PlayMediaSource = params.PlayMediaSource
            action.LogReference = params.LogReference
            action.ExtSchedulerReference = params.SchedulerReference

            TriggerActionEvent(Me, action)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' Reports success without touching State or the timer.
        ''' </summary>
        Public Overrides Function ReCueAsync(
            Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                          MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                          ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' Playing a new item restarts the simulated position at zero, because FirstPlayStartDate
        ''' is reset to the current UTC time before the timer starts.
        ''' </summary>
        Public Overrides Function PlayItemAsync(
            ByVal newMediaItem As MediaItem,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            If params Is Nothing Then params = New ItemParams
            If params.StartVolume < 0 Then
                params.StartVolume = _DefaultVolume
            End If
            LogReference = params.LogReference

            Dim action As MediaPlayerState.PlayerEventArgs

            State.MediaItem = newMediaItem
            State.Status = MediaPlayerState.StatusEnum.Playing
            State.MediaEndReached = False
            ' The timer handler measures played time from this value, so it must be set before the
            ' timer is started below.
            Me.FirstPlayStartDate = Date.UtcNow

            ' Build the event args
            action = New MediaPlayerState.PlayerEventArgs(
                MediaPlayerState.PlayerEventArgs.ActionEnum.PlayItem,
                newMediaItem, MediaPlayerState.PlayModeEnum.Default,
                params.ActionSource)
            action.PlayMediaSource = params.PlayMediaSource
            action.LogReference = params.LogReference
            action.ExtSchedulerReference = params.SchedulerReference

            ' Listeners receive the PlayItem event before the first position tick, which follows
            ' about 50 ms after the timer starts.
            TriggerActionEvent(Me, action)

            ' Start the position timer
            _PositionTimer.Start()

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' Resumes whatever item State holds and reuses the stored LogReference. It does not check
        ''' that an item is cued: with MediaItem Nothing the first tick exits early and the timer
        ''' stops.
        ''' </summary>
        Public Overrides Function PlayAsync(
            Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                          MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                          ActionSourceEnum.APP) _
            As Task(Of Boolean)

            State.Status = MediaPlayerState.StatusEnum.Playing
            ' Resetting the start date means play after a cue is counted from zero, not from any
            ' earlier play.
            Me.FirstPlayStartDate = Date.UtcNow

            ' Build the event args
            Dim action As New MediaPlayerState.PlayerEventArgs(
                MediaPlayerState.PlayerEventArgs.ActionEnum.PlayItem,
                State.MediaItem, MediaPlayerState.PlayModeEnum.Default,
                actionSource)
            action.LogReference = LogReference

            TriggerActionEvent(Me, action)

            ' Start the position timer
            _PositionTimer.Start()

            Return Task.FromResult(Of Boolean)(True)

        End Function
        ''' <summary>
        ''' Reports False and leaves the status as Playing, so the simulated position keeps
        ''' advancing.
        ''' </summary>
        Public Overrides Function PauseAsync(
            Optional ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                          MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                          ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        ''' <summary>
        ''' Segment cue and play both report False and leave State unchanged.
        ''' </summary>
        Public Overrides Function CueItemSegmentAsync(
            ByVal newMediaItem As MediaItem,
            ByVal segment As MediaTiming,
            ByVal segmentType As MediaPlayerState.SegmentTypeEnum,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function PlayItemSegmentAsync(
            ByVal newMediaItem As MediaItem,
            ByVal segment As MediaTiming,
            ByVal segmentType As MediaPlayerState.SegmentTypeEnum,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function

        ' Not Used in the Emulator
        Public Overrides Function CueListAsync(
            ByVal mediaList As MediaList,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        ' Not Used in the Emulator
        Public Overrides Function ListClearItemsAsync() _
            As Task

            Return Task.CompletedTask

        End Function
        ' Not Used in the Emulator
        Public Overrides Function PlayNextListItemAsync(
            ByVal fadeOutPreviousDuration As TimeSpan) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        ''' <summary>
        ''' All seek calls report False; the position stays driven by elapsed wall-clock time alone.
        ''' </summary>
        Public Overrides Function SeekItemAsync(
            ByVal newMediaItem As MediaItem,
            ByVal newPosition As TimeSpan,
            Optional params As ItemParams = Nothing) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function SeekActualPositionAsync(
            ByVal newPosition As TimeSpan,
            Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                     MyriadMediaEngineCore6.MediaPlayerState.
                     PlayerEventArgs.ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function SeekActualPercentAsync(
            ByVal seekPercentage As Double,
            Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                     MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                     ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function SeekPositionAsync(
            ByVal newPosition As TimeSpan,
            Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                     MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                     ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
        Public Overrides Function SeekPercentAsync(
            ByVal seekPercentage As Double,
            Optional actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum =
                     MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.
                     ActionSourceEnum.APP) _
            As Task(Of Boolean)

            Return Task.FromResult(Of Boolean)(False)

        End Function
#End Region
#End Region
#End Region

        ''' <summary>
        ''' Player Emulator Play Timer
        ''' </summary>
        Private WithEvents _PositionTimer As Timers.Timer

        ''' <summary>
        ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so this runs alongside the
        ''' play and close methods and reads State as it stands at that moment.
        ''' </summary>
        Private Sub _PositionTimer_Elapsed(sender As Object,
            e As Timers.ElapsedEventArgs) Handles _PositionTimer.Elapsed

            If State Is Nothing Then Exit Sub
            ' Date.MinValue is the default for an unset date, so this exits when no play has
            ' recorded a start time.
            If FirstPlayStartDate <= Date.MinValue Then
                ' No start date, play has not been started OR the player is not supported for position change
                Exit Sub
            Else

                With State
                    ' Calculate and set the times and positions
                    ' This is a bit of a kludge, but it should be sufficient to control the player
                    ' during 'emulation'
                    If .MediaItem Is Nothing Then
                        Exit Sub
                    ' A zero or negative length would make the tick ratio below divide by zero or
                    ' go negative, so such items get no position updates and the timer is not
                    ' restarted.
                    ElseIf .MediaItem.TotalLength <= TimeSpan.Zero Then
                        Exit Sub
                    End If

                    ' Example: TotalLength 3:00 and a start 45 s ago give playTime 0:45,
                    ' timeRemaining 2:15 and a percentage of 100 × 45/180 = 25. Tick counts are
                    ' Long values, and VB's / operator yields a Double, so the percentage is not
                    ' truncated.
                    Dim playTime As TimeSpan =
                        Date.UtcNow - FirstPlayStartDate
                    Dim timeRemaining As TimeSpan =
                        .MediaItem.TotalLength - playTime

                    ' Nothing clamps the values: 200 s into a 3:00 item gives a remaining time of
                    ' −0:20 and about 111 percent, and MediaEndReached is not set here. The timer
                    ' restarts after this only while State.IsPlaying is true.
                    .SetPlayedPositions(playTime, timeRemaining,
                                          100 * (playTime.Ticks / .MediaItem.TotalLength.Ticks))
                End With

                ' Reschedule
                If State.IsPlaying Then _PositionTimer.Start()

            End If
        End Sub

    End Class

End Namespace

Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6

''' <summary>
''' A player of one audio item at a time over the Smx engine. It opens, cues, plays, pauses, seeks
''' and closes the item between its start and end times, reports position, levels and markers
''' while playing, runs the item's volume changes, and turns the engine's callbacks into events.
''' </summary>
Partial Public Class AudioPlayer

  Private Const POSITION_INTERVAL_MS As Integer = 50

#Region " Events "

  Public Event AudioEndReachedEvent As AudioEndReachedEventEventHandler
  Public Event ConnectionStateChanged As ConnectionStateChangedEventHandler
  Public Event CurrentVolumeChangedEvent As CurrentVolumeChangedEventEventHandler
  Public Event CurrentVolumeScaleFactorChanged As CurrentVolumeScaleFactorChangedEventHandler
  Public Event EngineTypeChangedEvent As EngineTypeChangedEventEventHandler
  Public Event LevelChangedEvent As LevelChangedEventEventHandler
  Public Event LoopActivatedEvent As LoopActivatedEventEventHandler
  Public Event LoopCompletedEvent As LoopCompletedEventEventHandler
  Public Event LoopDiscardedEvent As LoopDiscardedEventEventHandler
  Public Event LoopRestartEvent As LoopRestartEventEventHandler
  Public Event PlayerError As PlayerErrorEventHandler
  Public Event PositionChangedEvent As PositionChangedEventEventHandler
  Public Event PositionNotifyEvent As PositionNotifyEventEventHandler
  Public Event StatusChangeEvent As StatusChangeEventEventHandler
  Public Event StreamMetadataChanged As StreamMetadataChangedEventHandler
  Public Event VolumeChangeNotifyEvent As VolumeChangeNotifyEventEventHandler
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Private Sub NotifyPropertyChanged(propertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub

#End Region

#Region " Fields "

  Private ReadOnly _CurrentEngine As SMX6PlayerWrapper
  Private _PlayerReference As Integer
  Private _EngineType As PlayerBase.EngineTypeEnum = PlayerBase.EngineTypeEnum.Smx
  Private _Status As StatusEnum = StatusEnum.Closed
  Private _OpenParams As OpenAudioParams
  Private _AudioFileName As String = ""
  Private _AudioStart As TimeSpan
  Private _AudioEnd As TimeSpan

  Private _OpenedFileCounter As Integer
  Private _LastOpenedFileCounter As Integer
  Private _rampCloseCanceller As New CancellationTokenSource

  Private ReadOnly _ListLock As New Object
  Private ReadOnly _VolumeChanges As New List(Of VolumeChange)
  Private ReadOnly _PositionNotifications As New List(Of PositionNotification)
  ''' <summary>The volume in force before a change that does not set it permanently.</summary>
  Private ReadOnly _VolumeBeforeChange As New Dictionary(Of VolumeChange, Single)

  Private _PositionTimer As Timer
  Private _PositionTickBusy As Integer
  Private _EndReported As Boolean
  Private _disposed As Boolean

#End Region

#Region " Construction "

  ''' <summary>
  ''' Makes the player and its Smx engine; the engine is initialised by the first open.
  ''' </summary>
  Public Sub New(reportErrors As Boolean)
    _CurrentEngine = New SMX6PlayerWrapper(reportErrors) With {.CallBack = Me}
  End Sub

  ''' <summary>
  ''' The engine version the suite plays with.
  ''' </summary>
  Public Shared Function SMXVersion() As SmxVersionEnum
    Return SmxVersionEnum.Smx6
  End Function

  Public Shared ReadOnly Property SMXDescription As String
    Get
      Return "GaldeLio SMX v6"
    End Get
  End Property

#End Region

#Region " Properties "

  Public Property PlayerReference As Integer
    Get
      Return _PlayerReference
    End Get
    Set(value As Integer)
      _PlayerReference = value
      _CurrentEngine.PlayerReference = value
    End Set
  End Property

  ''' <summary>
  ''' The kind of engine the owner asked for. The Smx engine plays every kind.
  ''' </summary>
  Public Property EngineType As PlayerBase.EngineTypeEnum
    Get
      Return _EngineType
    End Get
    Set(value As PlayerBase.EngineTypeEnum)
      If _EngineType = value Then Return
      _EngineType = value
      RaiseEvent EngineTypeChangedEvent()
    End Set
  End Property

  Public Property WaveBufferLengthms As Integer
    Get
      Return _CurrentEngine.WaveBufferLengthms
    End Get
    Set(value As Integer)
      _CurrentEngine.WaveBufferLengthms = value
    End Set
  End Property

  Public Property NumberWaveBuffers As Short
    Get
      Return _CurrentEngine.NumberWaveBuffers
    End Get
    Set(value As Short)
      _CurrentEngine.NumberWaveBuffers = value
    End Set
  End Property

  Public Property ReportErrors As Boolean
    Get
      Return _CurrentEngine.ReportErrors
    End Get
    Set(value As Boolean)
      _CurrentEngine.ReportErrors = value
    End Set
  End Property

  ''' <summary>The playback volume, 0 to 100.</summary>
  Public Property PlayVolume As Single
    Get
      Return _CurrentEngine.PlayVolume
    End Get
    Set(value As Single)
      If _CurrentEngine.PlayVolume.Equals(value) Then Return
      _CurrentEngine.PlayVolume = value
      RaiseEvent CurrentVolumeChangedEvent(Me, New VolumeChangedEventArgs(value))
      NotifyPropertyChanged(NameOf(PlayVolume))
    End Set
  End Property

  ''' <summary>The gain applied to the item, 1 being unity.</summary>
  Public Property PlayGain As Double
    Get
      Return _CurrentEngine.PlayGain
    End Get
    Set(value As Double)
      _CurrentEngine.PlayGain = value
    End Set
  End Property

  Public ReadOnly Property VolumeScaleFactor As Double
    Get
      Return _CurrentEngine.VolumeScaleFactor
    End Get
  End Property

  Public Property Status As StatusEnum
    Get
      Return _Status
    End Get
    Private Set(value As StatusEnum)
      If _Status = value Then Return
      _Status = value
      If value = StatusEnum.Playing Then
        StartPositionTimer()
      Else
        StopPositionTimer()
      End If
      RaiseEvent StatusChangeEvent(Me, value)
      NotifyPropertyChanged(NameOf(Status))
    End Set
  End Property

  ''' <summary>The location of the open item, or an empty string.</summary>
  Public ReadOnly Property AudioFileName As String
    Get
      Return _AudioFileName
    End Get
  End Property

  Public ReadOnly Property AudioStart As TimeSpan
    Get
      Return _AudioStart
    End Get
  End Property

  ''' <summary>The end time asked for at open, or else the end of the audio.</summary>
  Public ReadOnly Property AudioEnd As TimeSpan
    Get
      Return _AudioEnd
    End Get
  End Property

  Public ReadOnly Property SecondsPlayed As TimeSpan
    Get
      Return _CurrentEngine.SecondsPlayed
    End Get
  End Property

  Public ReadOnly Property SecondsRemain As TimeSpan
    Get
      Dim lRemain As TimeSpan = _AudioEnd - SecondsPlayed
      Return If(lRemain > TimeSpan.Zero, lRemain, TimeSpan.Zero)
    End Get
  End Property

  ''' <summary>
  ''' How far playback is between the item's start and end, 0 to 100.
  ''' </summary>
  Public ReadOnly Property PercentPlayed As Double
    Get
      Dim lLength As TimeSpan = _AudioEnd - _AudioStart
      If lLength <= TimeSpan.Zero Then Return 0
      Dim lPercent As Double = (SecondsPlayed - _AudioStart).TotalMilliseconds / lLength.TotalMilliseconds * 100
      Return Math.Min(100, Math.Max(0, lPercent))
    End Get
  End Property

  Public ReadOnly Property ActiveLoopReference As Integer
    Get
      Return _CurrentEngine.GetActiveLoopReference()
    End Get
  End Property

  Public ReadOnly Property ActiveLoopDoneCount As Integer
    Get
      Return _CurrentEngine.GetActiveLoopDoneCount()
    End Get
  End Property

  Public ReadOnly Property VolumeChanges As IEnumerable(Of VolumeChange)
    Get
      SyncLock _ListLock
        Return _VolumeChanges.ToList()
      End SyncLock
    End Get
  End Property

#End Region

#Region " Device "

  Public Function SetDeviceUid(value As String, silentMode As Boolean) As Boolean
    Return _CurrentEngine.SetDeviceUid(value, silentMode)
  End Function

  ''' <summary>
  ''' The name of the output device set through SetDeviceUid, or "" when none is set.
  ''' </summary>
  Public ReadOnly Property DeviceName As String
    Get
      Dim deviceId = If(_CurrentEngine.DeviceUid, "").Split("|"c)(0)
      If deviceId = "" Then Return ""
      Dim device = Smx6.SmxDeviceEnumerator.RenderDevices.FirstOrDefault(Function(d) d.Id.Equals(deviceId))
      Return If(device?.Name, "")
    End Get
  End Property

#End Region

#Region " Open / Cue / Play / Pause / Seek / Close "

  ''' <summary>
  ''' Opens an item, closing any item already open, and leaves it cued at its start time.
  ''' </summary>
  Public Async Function OpenAudioAsync(params As OpenAudioParams) As Task(Of OpenAudioResult)
    AppendToSsDebugFile("AudPlay", _PlayerReference, "Start OpenAudioAsync", DebugMode.Trace, DebugIndent.IncreaseIndent)
    Try
      If params Is Nothing OrElse String.IsNullOrWhiteSpace(params.MediaLocation) Then
        Return New OpenAudioResult(OpenAudioResultEnum.NoParams, "No media was given to open.")
      End If

      If params.AudioSourceType = SmxTypes.AudioSourceTypeEnum.FileUrl AndAlso Not IO.File.Exists(params.MediaLocation) Then
        Return New OpenAudioResult(OpenAudioResultEnum.FileNotFound, params.MediaLocation)
      End If

      If _Status <> StatusEnum.Closed Then
        Await CloseAudioAsync()
      End If

      If _CurrentEngine.Status <> PlayerBase.StatusEnum.Running Then
        Dim lInitResult As Integer = _CurrentEngine.InitialiseSmoothStream()
        If lInitResult <> 0 Then
          Return New OpenAudioResult(OpenAudioResultEnum.GeneralFailure, $"The Smx engine could not be initialised ({lInitResult}).")
        End If
      End If

      _OpenedFileCounter += 1
      _rampCloseCanceller = New CancellationTokenSource
      _EndReported = False

      Dim lOpenResult As PlayerBase.OpenMediaResult
      Try
        lOpenResult = Await _CurrentEngine.OpenMediaAsync(params)
      Catch ex As Exception
        Return New OpenAudioResult(OpenAudioResultEnum.EngineFailedToOpenFile, ex.Message)
      End Try

      Select Case lOpenResult.Result
        Case PlayerBase.OpenMediaResultsEnum.Ok
        Case PlayerBase.OpenMediaResultsEnum.FileNotFound
          Return New OpenAudioResult(OpenAudioResultEnum.FileNotFound, lOpenResult.ToString)
        Case PlayerBase.OpenMediaResultsEnum.Timeout
          Return New OpenAudioResult(OpenAudioResultEnum.Timeout, lOpenResult.ToString)
        Case Else
          Return New OpenAudioResult(OpenAudioResultEnum.EngineFailedToOpenFile, lOpenResult.ToString)
      End Select

      _OpenParams = params
      _AudioFileName = params.MediaLocation
      _AudioStart = If(params.StartTime > TimeSpan.Zero, params.StartTime, TimeSpan.Zero)
      Dim lDuration As TimeSpan = _CurrentEngine.AudioDuration
      _AudioEnd = If(params.EndTime > TimeSpan.Zero AndAlso (lDuration <= TimeSpan.Zero OrElse params.EndTime < lDuration), params.EndTime, lDuration)

      ' The first loop of the item is the one the engine watches first.
      Dim lFirstLoop As LoopItem = params.LoopItems?.OrderBy(Function(l) l.StartTime).FirstOrDefault()
      If lFirstLoop IsNot Nothing Then _CurrentEngine.SetActiveLoop(lFirstLoop)

      PlayVolume = params.StartingVolume
      Status = StatusEnum.Cued
      NotifyPropertyChanged(NameOf(AudioFileName))

      Return New OpenAudioResult(OpenAudioResultEnum.Complete)

    Finally
      AppendToSsDebugFile("AudPlay", _PlayerReference, "Finish OpenAudioAsync", DebugMode.Trace, DebugIndent.DecreaseIndent)
    End Try
  End Function

  ''' <summary>
  ''' Stops the open item and returns it to its start time. Returns False when nothing is open or
  ''' the engine cannot go back to the start.
  ''' </summary>
  Public Async Function CueAudioAsync() As Task(Of Boolean)
    If _Status = StatusEnum.Closed OrElse _OpenParams Is Nothing Then Return False

    If _CurrentEngine.State = Smx.PlayerStateEnum.Playing Then
      Await _CurrentEngine.PausePlaybackAsync()
    End If

    If Not ModGeneral.IsTimeNear(SecondsPlayed, _AudioStart, 0.05) Then
      If Not Await _CurrentEngine.SeekMediaAsync(_AudioStart) Then Return False
    End If

    ResetMarkers(_AudioStart)
    Status = StatusEnum.Cued
    Return True
  End Function

  Public Async Function PlayAudioAsync() As Task(Of Boolean)
    Select Case _Status
      Case StatusEnum.Closed
        Return False
      Case StatusEnum.Playing
        Return True
    End Select

    Await _CurrentEngine.StartPlaybackAsync()
    If _CurrentEngine.State = Smx.PlayerStateEnum.Playing Then
      Status = StatusEnum.Playing
      Return True
    End If
    Return False
  End Function

  Public Async Function PauseAudioAsync() As Task(Of Boolean)
    Select Case _Status
      Case StatusEnum.Closed
        Return False
      Case StatusEnum.Paused, StatusEnum.Cued, StatusEnum.Open
        Return True
    End Select

    Await _CurrentEngine.PausePlaybackAsync()
    If _CurrentEngine.State <> Smx.PlayerStateEnum.Playing Then
      Status = StatusEnum.Paused
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Moves playback to a position of the item; markers and volume changes after it are armed
  ''' again.
  ''' </summary>
  Public Async Function SeekTimeAsync(position As TimeSpan) As Task(Of Boolean)
    If _Status = StatusEnum.Closed Then Return False
    Dim lResult As Boolean = Await _CurrentEngine.SeekMediaAsync(position)
    If lResult Then
      _EndReported = False
      ResetMarkers(position)
    End If
    Return lResult
  End Function

  Public Async Function CloseAudioAsync() As Task
    _rampCloseCanceller.Cancel()
    StopPositionTimer()
    If _Status <> StatusEnum.Closed Then
      Await Task.Run(Function() _CurrentEngine.CloseMedia())
    End If
    SyncLock _ListLock
      _VolumeChanges.Clear()
      _PositionNotifications.Clear()
      _VolumeBeforeChange.Clear()
    End SyncLock
    _OpenParams = Nothing
    _AudioFileName = ""
    _AudioStart = TimeSpan.Zero
    _AudioEnd = TimeSpan.Zero
    Status = StatusEnum.Closed
  End Function

  ''' <summary>
  ''' Shuts the engine down; the player can open again afterwards.
  ''' </summary>
  Public Sub Terminate()
    _rampCloseCanceller.Cancel()
    StopPositionTimer()
    _CurrentEngine.TerminateSmoothStream()
    _OpenParams = Nothing
    _AudioFileName = ""
    Status = StatusEnum.Closed
  End Sub

#End Region

#Region " Loops "

  Public Function CompleteActiveLoop(jumpToLoopEnd As Boolean) As Boolean
    Return _CurrentEngine.CompleteActiveLoop(jumpToLoopEnd)
  End Function

#End Region

#Region " Volume "

  ''' <summary>
  ''' Scales the playback volume, at once or ramped over the given time.
  ''' </summary>
  Public Async Function SetPlaybackVolumeScaleFactor(scaleFactor As Double, rampTime As TimeSpan, raiseChangedEvent As Boolean) As Task
    If rampTime > TimeSpan.Zero AndAlso _Status = StatusEnum.Playing Then
      _LastOpenedFileCounter = _OpenedFileCounter
      Await RampCurrentVolumeScaleFactor(scaleFactor, rampTime)
    Else
      _CurrentEngine.VolumeScaleFactor = scaleFactor
    End If
    If raiseChangedEvent Then
      RaiseEvent CurrentVolumeScaleFactorChanged(Me, New VolumeScaleFactorChangedEventArgs(_CurrentEngine.VolumeScaleFactor))
    End If
  End Function

  ''' <summary>
  ''' Adds a volume change, replacing any change with the same reference.
  ''' </summary>
  Public Function AddVolumeChange(change As VolumeChange) As Boolean
    If change Is Nothing Then Return False
    SyncLock _ListLock
      _VolumeChanges.RemoveAll(Function(c) c.Reference = change.Reference)
      _VolumeChanges.Add(change)
      _VolumeChanges.Sort()
    End SyncLock
    Return True
  End Function

  Public Function RemoveVolumeChange(changeReference As Integer) As Boolean
    SyncLock _ListLock
      Return _VolumeChanges.RemoveAll(Function(c) c.Reference = changeReference) > 0
    End SyncLock
  End Function

  Public Function GetVolumeChangeReferences() As IEnumerable(Of Integer)
    SyncLock _ListLock
      Return _VolumeChanges.Select(Function(c) c.Reference).ToList()
    End SyncLock
  End Function

  ''' <summary>
  ''' Runs the volume changes at a position: a change sets the volume along its ramp from start to
  ''' end volume, and reports its start, its notify volume and its end.
  ''' </summary>
  Private Sub ProcessVolumeChanges(position As TimeSpan)
    Dim lNotices As New List(Of VolumeNotifyEventArgs)
    Dim lNewVolume As Single? = Nothing

    SyncLock _ListLock
      For Each lChange In _VolumeChanges.ToList()
        With lChange
          If position < .StartTime OrElse .NotifiedEnd Then Continue For

          If Not .NotifiedStart Then
            .NotifiedStart = True
            .Active = True
            If Not .SetVolumePermanently Then _VolumeBeforeChange(lChange) = PlayVolume
            lNotices.Add(New VolumeNotifyEventArgs(lChange, VolumeNotifyEventArgs.NotificationTypeEnum.ChangeStarted))
          End If

          Dim lVolume As Single
          If position >= .EndTime OrElse .Duration <= TimeSpan.Zero Then
            lVolume = .EndVolume
          Else
            Dim lFraction As Double = (position - .StartTime).TotalMilliseconds / .Duration.TotalMilliseconds
            lVolume = CSng(.StartVolume + (.EndVolume - .StartVolume) * lFraction)
          End If
          lNewVolume = lVolume

          If .NotifyVolume >= 0 AndAlso Not .Notified AndAlso
             ((.EndVolume <= .StartVolume AndAlso lVolume <= .NotifyVolume) OrElse
              (.EndVolume > .StartVolume AndAlso lVolume >= .NotifyVolume)) Then
            .Notified = True
            lNotices.Add(New VolumeNotifyEventArgs(lChange, VolumeNotifyEventArgs.NotificationTypeEnum.NotifyVolumeReached))
          End If

          If position >= .EndTime Then
            .Active = False
            .NotifiedEnd = True
            .Notified = True
            If Not .SetVolumePermanently AndAlso _VolumeBeforeChange.ContainsKey(lChange) Then
              lNewVolume = _VolumeBeforeChange(lChange)
              _VolumeBeforeChange.Remove(lChange)
            End If
            lNotices.Add(New VolumeNotifyEventArgs(lChange, If(.EndVolume <= 0,
                                                               VolumeNotifyEventArgs.NotificationTypeEnum.AudioCompleted,
                                                               VolumeNotifyEventArgs.NotificationTypeEnum.ChangeCompleted)))
            If .RemoveWhenComplete Then _VolumeChanges.Remove(lChange)
          End If
        End With
      Next
    End SyncLock

    If lNewVolume.HasValue Then PlayVolume = lNewVolume.Value
    For Each lNotice In lNotices
      RaiseEvent VolumeChangeNotifyEvent(Me, lNotice)
    Next
  End Sub

#End Region

#Region " Position notifications "

  Public Function AddPositionNotification(position As PositionNotification) As Boolean
    If position Is Nothing Then Return False
    SyncLock _ListLock
      position.Notified = SecondsPlayed > position.Position AndAlso _Status = StatusEnum.Playing
      _PositionNotifications.Add(position)
    End SyncLock
    Return True
  End Function

  ''' <summary>
  ''' Removes the notifications of a reference; a UserData of 0 removes them all, any other only
  ''' those carrying it.
  ''' </summary>
  Public Function RemovePositionNotification(notifyReference As Integer, userData As Integer) As Boolean
    SyncLock _ListLock
      Return _PositionNotifications.RemoveAll(Function(n) n.Reference = notifyReference AndAlso (userData = 0 OrElse n.UserData = userData)) > 0
    End SyncLock
  End Function

  Private Sub ProcessPositionNotifications(position As TimeSpan)
    Dim lDue As List(Of PositionNotification)
    SyncLock _ListLock
      lDue = _PositionNotifications.Where(Function(n) Not n.Notified AndAlso n.Position <= position).OrderBy(Function(n) n.Position).ToList()
      lDue.ForEach(Sub(n) n.Notified = True)
    End SyncLock
    For Each lNotification In lDue
      RaiseEvent PositionNotifyEvent(Me, New PositionNotifyEventArgs(lNotification))
    Next
  End Sub

  ''' <summary>
  ''' After a cue or seek, markers and volume changes after the new position are armed again.
  ''' </summary>
  Private Sub ResetMarkers(position As TimeSpan)
    SyncLock _ListLock
      For Each lNotification In _PositionNotifications
        If lNotification.Position >= position Then lNotification.Notified = False
      Next
      For Each lChange In _VolumeChanges
        If lChange.StartTime >= position Then
          lChange.NotifiedStart = False
          lChange.NotifiedEnd = False
          lChange.Notified = False
          lChange.Active = False
        End If
      Next
    End SyncLock
  End Sub

#End Region

#Region " Position timer "

  Private Sub StartPositionTimer()
    If _PositionTimer Is Nothing Then
      _PositionTimer = New Timer(AddressOf PositionTick, Nothing, POSITION_INTERVAL_MS, POSITION_INTERVAL_MS)
    End If
  End Sub

  Private Sub StopPositionTimer()
    _PositionTimer?.Dispose()
    _PositionTimer = Nothing
  End Sub

  ''' <summary>
  ''' While playing: reports the position and levels, raises the markers and volume changes that
  ''' are due, and reports the end when playback passes the item's end time.
  ''' </summary>
  Private Sub PositionTick(state As Object)
    If Interlocked.Exchange(_PositionTickBusy, 1) = 1 Then Return
    Try
      If _Status <> StatusEnum.Playing Then Return
      Dim lPosition As TimeSpan = SecondsPlayed

      RaiseEvent PositionChangedEvent(Me, New PositionChangedEventArgs(lPosition - _AudioStart, SecondsRemain, PercentPlayed))

      Dim lLevels As LevelsStructure = _CurrentEngine.GetCurrentLevels()
      RaiseEvent LevelChangedEvent(Me, New LevelChangedEventArgs(lLevels))

      ProcessPositionNotifications(lPosition)
      ProcessVolumeChanges(lPosition)

      If Not _EndReported AndAlso _OpenParams IsNot Nothing AndAlso _OpenParams.EndTime > TimeSpan.Zero AndAlso
         _OpenParams.AudioSourceType = SmxTypes.AudioSourceTypeEnum.FileUrl AndAlso lPosition >= _AudioEnd Then
        _CurrentEngine.ReachedEndOfFile(True)
      End If
    Catch ex As Exception
      AppendToSsDebugFile("AudPlay", _PlayerReference, $"Position update failed: {ex.Message}", DebugMode.Error, DebugIndent.Level0)
    Finally
      Interlocked.Exchange(_PositionTickBusy, 0)
    End Try
  End Sub

#End Region

#Region " IPlayerCallback "

  Private Sub Initialised() Implements IPlayerCallback.Initialised
    If _Status = StatusEnum.Closed Then Status = StatusEnum.Open
  End Sub

  Private Sub Playing() Implements IPlayerCallback.Playing
    If _Status <> StatusEnum.Closed Then Status = StatusEnum.Playing
  End Sub

  Private Sub Paused() Implements IPlayerCallback.Paused
    If _Status = StatusEnum.Playing Then Status = StatusEnum.Paused
  End Sub

  Private Sub Terminated() Implements IPlayerCallback.Terminated
    Status = StatusEnum.Closed
  End Sub

  ''' <summary>
  ''' The end is reported once per play through; a cue or seek allows it again.
  ''' </summary>
  Private Sub MediaEndReached(sender As PlayerBase, e As IPlayerCallback.MediaEndReachedEventArgs) Implements IPlayerCallback.MediaEndReached
    If _EndReported Then Return
    _EndReported = True
    RaiseEvent AudioEndReachedEvent(Me, e)
  End Sub

  Private Sub EnginePlayerError(errorCode As Integer, errorMessage As String) Implements IPlayerCallback.PlayerError
    RaiseEvent PlayerError(Me, New PlayerErrorEventArgs(errorCode, errorMessage))
  End Sub

  ''' <summary>
  ''' A loop end with repeats left restarts the loop; one played out completes it and makes the
  ''' next loop of the item active; one left early is discarded.
  ''' </summary>
  Private Sub LoopCompleted(sender As PlayerBase, e As SmxLoopEndedEventArgs) Implements IPlayerCallback.LoopCompleted
    Dim lArgs As New LoopEventArgs(CInt(e.LoopReference))
    Select Case e.LoopExitType
      Case Smx.LoopExitedType.None
        RaiseEvent LoopRestartEvent(Me, lArgs)
      Case Smx.LoopExitedType.PlayedToEnd
        RaiseEvent LoopCompletedEvent(Me, lArgs)
        Dim lNext As LoopItem = _OpenParams?.LoopItems?.Where(Function(l) l.Reference > e.LoopReference).OrderBy(Function(l) l.StartTime).FirstOrDefault()
        If lNext IsNot Nothing AndAlso _CurrentEngine.SetActiveLoop(lNext) Then
          RaiseEvent LoopActivatedEvent(Me, New LoopEventArgs(lNext.Reference))
        End If
      Case Else
        RaiseEvent LoopDiscardedEvent(Me, lArgs)
    End Select
  End Sub

  Private Sub OnStreamMetadata(metadata As List(Of Tuple(Of String, String))) Implements IPlayerCallback.OnStreamMetadata
    RaiseEvent StreamMetadataChanged(Me, metadata)
  End Sub

  Private Sub SourceReaderConnectionStateChanged(newState As ISmxSourceReader.ConnectionStateEnum) Implements IPlayerCallback.SourceReaderConnectionStateChanged
    RaiseEvent ConnectionStateChanged(Me, newState)
  End Sub

#End Region

#Region " IDisposable "

  Public Sub Dispose() Implements IDisposable.Dispose
    If _disposed Then Return
    _disposed = True
    _rampCloseCanceller.Cancel()
    StopPositionTimer()
    _CurrentEngine.Dispose()
  End Sub

#End Region

End Class

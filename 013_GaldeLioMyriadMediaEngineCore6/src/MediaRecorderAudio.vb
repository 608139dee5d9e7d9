Imports System.ComponentModel
Imports GaldeLio.Common6
Imports System.Runtime.Serialization
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.AudioRecorderBase

''' <summary>
''' Wraps a single AudioRecorder device. It mirrors the device's status, keeps the MediaItem's
''' length and extro in step with the recorded time, and lets listeners preview and cancel each
''' action.
''' </summary>
Public Class MediaRecorderAudio
    Inherits MediaDeviceBase


#Region "Properties"

#Region "Audio Recorder Wrapper Properties"

    Public Overrides ReadOnly Property MediaId As Integer
        Get
            ' Zero stands for no item being recorded.
            If _MediaItem Is Nothing Then Return 0
            Return _MediaItem.MediaId
        End Get
    End Property

    ''' <summary>
    ''' Holds the details of the audio file/s that will be used to record to
    ''' </summary>
    ''' <remarks></remarks>
    Private _RecordParams As RecordFileParams

    Private _RecordActionSource As RecorderEventArgs.ActionSourceEnum?

    Public Property RecordActionSource As RecorderEventArgs.ActionSourceEnum?
        Get
            Return _RecordActionSource
        End Get
        Private Set(value As RecorderEventArgs.ActionSourceEnum?)
            ' While no source is held, every assignment notifies, even assigning Nothing
            ' again.
            If Not _RecordActionSource.HasValue OrElse Not _RecordActionSource.Equals(value) Then
                _RecordActionSource = value
                NotifyPropertyChanged(NameOf(RecordActionSource))
            End If
        End Set
    End Property

    ''' <summary>
    ''' A standalone object / type created to hold starting position and other information
    ''' as set by the user
    ''' </summary>
    ''' <remarks></remarks>
    Private _MediaItem As MediaItem

    ''' <summary>
    ''' The Item currently being recorded (can be nothing)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Must be modified via the RecorderMediaItem method only</remarks>
    Public Property MediaItem() As MediaItem
        Get
            Return _MediaItem
        End Get
        Private Set(value As MediaItem)
            ' MediaId and HasContent derive from the item, so they are notified with it. While
            ' no item is held, every assignment notifies, even Nothing.
            If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                _MediaItem = value
                NotifyPropertyChanged(NameOf(MediaItem))
                NotifyPropertyChanged(NameOf(MediaId))
                NotifyPropertyChanged(NameOf(HasContent))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the most recent peak file (can be nothing)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PeakFile() As PeakFile
        Get
            ' Nothing before the device is created or after TerminateRecorder.
            If _SmoothRecorder Is Nothing Then Return Nothing
            Return _SmoothRecorder.PeakFile
        End Get
    End Property

#End Region

#Region "Status - Current action that the recorder is performing"

    ''' <summary>
    ''' Event that is raised when the recorder changes its state
    ''' </summary>
    ''' <param name="sender">The recorder object that has raised the event</param>
    ''' <param name="newStatus">The new status that the recorder object has just entered</param>
    ''' <param name="previousStatus">The recorder object's previous status</param>
    ''' <remarks></remarks>
    Public Event StatusChangeEvent(ByVal sender As MediaRecorderAudio, ByVal newStatus As StatusEnum, ByVal previousStatus As StatusEnum)

    ''' <summary>
    ''' The current status of the Recorder
    ''' </summary>
    ''' <remarks></remarks>
    Private _Status As StatusEnum
    ''' <summary>
    ''' Gets or sets the current status of the Recorder
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Value can only be set to a different value using the Play, Pause, Stop or Cue methods</remarks>
    ''' <returns></returns>
    Public Property Status() As StatusEnum
        Get
            Return _Status
        End Get
        Set(value As StatusEnum)
            If value <> _Status Then
                Dim oldStatus As StatusEnum = _Status

                _Status = value

                ' Clearing happens before the notifications and StatusChangeEvent. Listeners
                ' reacting to Closed therefore already see no item, no manual extro and zeroed
                ' positions.
                If _Status = StatusEnum.Closed Then
                    MediaItem = Nothing
                    _ExtroSetManually = False
                    SetRecordedPositions(Nothing, Nothing, Nothing)

                End If

                NotifyPropertyChanged(NameOf(Status))
                NotifyPropertyChanged(NameOf(IsRecording))

                RaiseEvent StatusChangeEvent(Me, _Status, oldStatus)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return True if Recorder is Recording
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsRecording As Boolean
        Get
            ' Paused, WaitingForLevel and Open all count as not recording.
            Return _Status = StatusEnum.Recording
        End Get
    End Property

    Public ReadOnly Property HasContent As Boolean
        Get
            Return _MediaItem IsNot Nothing
        End Get
    End Property


    Public Overrides Function GetStatus() As StatusBaseEnum
        ' This casts by number, so StatusEnum values must keep matching the StatusBaseEnum
        ' values they stand for.
        Return CType(Status, StatusBaseEnum)
    End Function

    Private _ClosingInProgress As Boolean
    ''' <summary>
    ''' Set to True once CloseAndSaveRecorder or AbandonRecording have been called and do not complete will the parent object set this to False.
    ''' Can be internally set to other types of recorders in the future.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClosingInProgress As Boolean
        Get
            Return _ClosingInProgress
        End Get
        Friend Set(value As Boolean)
            If Not _ClosingInProgress.Equals(value) Then
                _ClosingInProgress = value
                NotifyPropertyChanged(NameOf(ClosingInProgress))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Event raised when the CurrentSection property is set to a new CurrentSectionEnum value
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="newSection"></param>
    ''' <remarks></remarks>
    Public Event CurrentSectionChangedEvent(ByVal sender As MediaRecorderAudio, ByVal newSection As CurrentSectionEnum)

    ''' <summary>
    ''' Used to send an alert to user that the recording has not yet reached its first extro
    ''' </summary>
    ''' <remarks></remarks>
    Private _CurrentSection As CurrentSectionEnum
    ''' <summary>
    ''' Gets or (privately) sets an enum representing the particular section of the recording media this Recorder device is currently playing
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentSection As CurrentSectionEnum
        Get
            Return _CurrentSection
        End Get
        Private Set(value As CurrentSectionEnum)
            If Not _CurrentSection.Equals(value) Then
                _CurrentSection = value
                NotifyPropertyChanged(NameOf(CurrentSection))
                RaiseEvent CurrentSectionChangedEvent(Me, value)
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Recorder Settings"

    ''' <summary>
    ''' Object that performs and reports all recording functionality
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _SmoothRecorder As GaldeLio.SmoothStream6.AudioRecorder

#Region "Events and Properties"


#Region "Recording"
    'SmoothStream6
    Private Sub _SmoothRecorder_LevelsChanged(sender As AudioRecorderBase, e As LevelChangedEventArgs) Handles _SmoothRecorder.LevelsChanged
        CurrentLevels = e.Levels
    End Sub

    Private Sub _SmoothRecorder_PositionChangedEvent(sender As GaldeLio.SmoothStream6.AudioRecorderBase, e As GaldeLio.SmoothStream6.AudioRecorderBase.PositionChangedEventArgs) Handles _SmoothRecorder.PositionChangedEvent
        ' Updates are dropped while the device itself is closing, so a late position cannot
        ' refill an item that is being released.
        If e Is Nothing OrElse sender.Status = AudioRecorderBase.StatusEnum.Closing Then Return
        UpdatePosition(e.RecordedTimeActual, e.RemainingTimeActual, e.OverallPercentRecordedActual)
    End Sub

    Private Sub UpdatePosition(recordedTs As TimeSpan, remainTs As TimeSpan, percentRecorded As Double)
        ' With no item, the recorded time, remaining time and CurrentSection are left
        ' unchanged.
        If _MediaItem IsNot Nothing Then
            With _MediaItem
                .TotalLength = recordedTs
                .MediaLength.SetStartAndEnd(Nothing, .TotalLength)
                'keep extro to end of content 
                If _ExtroSetManually Then
                    .Extro.End = .MediaLength.End
                Else
                    .Extro.SetStartAndEnd(.MediaLength.End, .MediaLength.End)
                End If
            End With
            SetRecordedPositions(recordedTs, remainTs, percentRecorded)
        End If
    End Sub

    Private Sub _SmoothRecorder_PreviewSaveRecording(sender As AudioRecorderBase, e As AudioRecorderBase.PreviewSaveRecordingEventArgs) Handles _SmoothRecorder.PreviewSaveRecording
        RaiseEvent PreviewSaveRecordingEventHandler(Me, e)
    End Sub


    Private Sub _SmoothRecorder_RecorderError(sender As GaldeLio.SmoothStream6.AudioRecorderBase, e As GaldeLio.SmoothStream6.AudioRecorderBase.RecorderErrorEventArgs) Handles _SmoothRecorder.RecorderError
    End Sub

    Private Sub _SmoothRecorder_RecordingSaved(sender As AudioRecorderBase, e As AudioRecorderBase.RecordingSavedEventArgs) Handles _SmoothRecorder.RecordingSaved
        If _MediaItem IsNot Nothing Then
            With _MediaItem
                ' When the length read gives Nothing, TotalLength becomes minus one second.
                .TotalLength = If(MultimediaMethods.ReadAudioFileLength(e.Info.Filename)?.Result, TimeSpan.FromSeconds(-1))
                .MediaLength.SetStartAndEnd(Nothing, .TotalLength)
                .CreatedDateTime = e.Info.RecordingBegunUtc.ToLocalTime
                .ContentExists = ContentExistsEnum.Exists
            End With

            ' Saved is only applied and reported while MediaItem is still set.
            ' CloseAndSaveRecording clears the item straight after asking the recorder to
            ' save.
            RaiseEvent ActionEvent(Me, New RecorderEventArgs(RecorderEventArgs.ActionEnum.Saved, _MediaItem, RecorderEventArgs.ActionSourceEnum.System))
        End If
    End Sub

    Private Sub _SmoothRecorder_StatusChanged(sender As AudioRecorderBase, newStatus As AudioRecorderBase.StatusEnum, previousStatus As AudioRecorderBase.StatusEnum) Handles _SmoothRecorder.StatusChanged
        Select Case newStatus
            Case SmoothStream6.AudioRecorderBase.StatusEnum.Closed 'finished recording
                MediaItem = Nothing
                _ExtroSetManually = False

                ' If Status is already Closed, the setter below would see no change and skip
                ' its reset. The positions are cleared directly instead.
                If Status = StatusEnum.Closed Then
                    SetRecordedPositions(Nothing, Nothing, Nothing)
                Else
                    Status = StatusEnum.Closed
                End If

            Case AudioRecorderBase.StatusEnum.Open 'just finished opening
                Status = StatusEnum.Open
                ' Open is reported already handled and with no item, and it gets no preview.
                Dim args As New RecorderEventArgs(RecorderEventArgs.ActionEnum.Open, Nothing, RecorderEventArgs.ActionSourceEnum.System) With {.Handled = True}
                RaiseEvent ActionEvent(Me, args)
                UpdatePosition(_SmoothRecorder.RecordedTime, _SmoothRecorder.RemainingTime, _SmoothRecorder.PercentRecorded)

            Case AudioRecorderBase.StatusEnum.Paused 'just paused recording
                Status = StatusEnum.Paused
                UpdatePosition(_SmoothRecorder.RecordedTime, _SmoothRecorder.RemainingTime, _SmoothRecorder.PercentRecorded)

            Case AudioRecorderBase.StatusEnum.Recording 'just started recording
                Status = StatusEnum.Recording
                UpdatePosition(_SmoothRecorder.RecordedTime, _SmoothRecorder.RemainingTime, _SmoothRecorder.PercentRecorded)
                ' Only the first start sets CreatedDateTime, so resuming after a pause keeps
                ' the original time. RecordingSaved later overwrites it from
                ' RecordingBegunUtc.
                If _MediaItem IsNot Nothing AndAlso Not _MediaItem.CreatedDateTime.HasValue Then
                    _MediaItem.CreatedDateTime = sender.RecordingStartedUtc.ToLocalTime
                End If

            Case AudioRecorderBase.StatusEnum.WaitingForLevel 'currently waiting for input level
                Status = StatusEnum.WaitingForLevel
                UpdatePosition(_SmoothRecorder.RecordedTime, _SmoothRecorder.RemainingTime, _SmoothRecorder.PercentRecorded)
        End Select
    End Sub

#Region "RecordedTime"

    Private _RecordedTimeActual As TimeSpan
    ''' <summary>
    ''' The current recording recordedTime, to the millisecond
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RecordedTimeActual As TimeSpan
        Get
            Return _RecordedTimeActual
        End Get
        Private Set(value As TimeSpan)
            If Not _RecordedTimeActual.Equals(value) Then
                _RecordedTimeActual = value
                NotifyPropertyChanged(NameOf(RecordedTimeActual))
            End If
        End Set
    End Property

    Private _RemainingTimeActual As TimeSpan
    ''' <summary>
    ''' The remaining recordingTime until the current content has been recorded
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemainingTimeActual() As TimeSpan
        Get
            Return _RemainingTimeActual
        End Get
        Private Set(ByVal value As TimeSpan)
            If Not _RemainingTimeActual.Equals(value) Then
                _RemainingTimeActual = value
                NotifyPropertyChanged(NameOf(RemainingTimeActual))
            End If
        End Set
    End Property

    Private _OverallPercentRecordedActual As Double
    ''' <summary>
    ''' The percentage of the record time (not including pre and post extro) that is currently recorded
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OverallPercentRecordedActual As Double
        Get
            Return _OverallPercentRecordedActual
        End Get
        Private Set(value As Double)
            If Not _OverallPercentRecordedActual.Equals(value) Then
                _OverallPercentRecordedActual = value
                NotifyPropertyChanged(NameOf(OverallPercentRecordedActual))
            End If
        End Set
    End Property

#End Region


#End Region


#Region "Methods"

    ''' <summary>
    ''' Event that is raised by the recorder object when the recorded position changes
    ''' </summary>
    ''' <param name="sender">Recorder object that raised the event</param>
    ''' <param name="e">The recorded time, remaining time and percentage recorded</param>
    ''' <remarks></remarks>
    Public Event PositionChangedEvent(ByVal sender As MediaRecorderAudio, ByVal e As GaldeLio.SmoothStream6.AudioRecorderBase.PositionChangedEventArgs)

    ''' <summary>
    ''' Updates the TimeRecorded, TimeRemainingToRecord and OverallPercentRecorded properties for this MediaRecorderAudio object
    ''' </summary>
    ''' <param name="recordedTs"></param>
    ''' <param name="remainTs"></param>
    ''' <param name="percentRecorded"></param>
    ''' <remarks></remarks>
    Private Sub SetRecordedPositions(ByVal recordedTs As TimeSpan, ByVal remainTs As TimeSpan, ByVal percentRecorded As Double)

        'set each of the values this object exposes
        RecordedTimeActual = recordedTs
        ' Nothing passed for the two TimeSpans and the Double arrives as TimeSpan.Zero and 0.
        ' A reset therefore gives zero remaining time, which puts CurrentSection at PostExtro
        ' rather than Empty.
        RemainingTimeActual = remainTs
        OverallPercentRecordedActual = percentRecorded

        'need to find which one of the sub items are currently being played
        'and raise appropriate events if they are different from what is currently set

        Dim section As CurrentSectionEnum = CurrentSectionEnum.MainSection

        Dim pre As TimeSpan = TimeSpan.FromSeconds(10)
        Dim secondStagePre As TimeSpan = TimeSpan.FromSeconds(5)

        ' Thresholds work on remaining time. For example, 12 s remaining gives MainSection, 7
        ' s gives PreExtroFirstStage, 3 s gives PreExtroSecondStage, and 0 or less gives
        ' PostExtro. The 10 s and 5 s limits are fixed here and do not come from settings.
        If _RemainingTimeActual <= New TimeSpan(0) Then
            section = CurrentSectionEnum.PostExtro
        ElseIf _RemainingTimeActual < secondStagePre Then
            section = CurrentSectionEnum.PreExtroSecondStage
        ElseIf _RemainingTimeActual < pre Then
            section = CurrentSectionEnum.PreExtroFirstStage
        End If

        ' This is the only place that moves CurrentSection after construction. It only ever
        ' picks MainSection, one of the two PreExtro stages, or PostExtro.
        CurrentSection = section

        ' While a close or abandon is running, the zero reset must not reach
        ' PositionChangedEvent listeners. The properties above still raise their own change
        ' notifications.
        If Not _ClosingInProgress Then
            RaiseEvent PositionChangedEvent(Me, New AudioRecorderBase.PositionChangedEventArgs(recordedTs, remainTs, percentRecorded))
        End If

    End Sub

    Public Function GetExactCurrentPosition() As TimeSpan
        ' This needs InitialiseRecorder to have created the device, and it must run before
        ' TerminateRecorder.
        Return _SmoothRecorder.GetExactCurrentPosition
    End Function

    Private _ExtroSetManually As Boolean

    Public Function SetRecordingItemExtroStart(extroStart As TimeSpan) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, String.Format("recorderReference:{0}", _Reference))
        ' Any status other than Closed is taken to mean MediaItem is set. The flag keeps the
        ' start in place during later position updates until close, abandon or a failed start
        ' clears it.
        If Status = StatusEnum.Closed Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "not recording")
            Return False
        End If
        MediaItem.Extro.Start = extroStart
        _ExtroSetManually = True
        ___BRDebug.ExitMethod2(DebugMode.Recorder, "")
        Return True
    End Function

    ''' <summary>
    ''' Event raised before any action (e.g. Record) to enable a preview opportunity. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event PreviewActionEvent(sender As MediaRecorderAudio, e As RecorderEventArgs)

    ''' <summary>
    ''' Event raised when an action such as record / pause etc is performed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Public Event ActionEvent(ByVal sender As MediaRecorderAudio, ByVal e As RecorderEventArgs)

    ''' <summary>
    ''' Event raised when a preview file is to be saved
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PreviewSaveRecordingEventHandler(ByVal sender As MediaRecorderAudio, ByVal e As AudioRecorderBase.PreviewSaveRecordingEventArgs)

    ''' <summary>
    ''' Requests the Recorder device to prepare for an item to be recorded
    ''' </summary>
    ''' <returns>True if successful, False if not</returns>
    ''' <remarks></remarks>
    Public Function RequestRecordItem(ByVal params As RequestRecordItemParams, actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")

        'tell any listeners that we are about to request a recording so preview chance 
        Dim preCancel As New RecorderEventArgs(RecorderEventArgs.ActionEnum.RequestRecord, Nothing, actionSource)
        ' Pattern used by every action: a listener sets Handled on the preview to cancel. The
        ' same args object is then re-raised through ActionEvent with Handled set to True, so
        ' ActionEvent listeners always see Handled as True.
        RaiseEvent PreviewActionEvent(Me, preCancel)
        If preCancel.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        preCancel.Handled = True
        RaiseEvent ActionEvent(Me, preCancel)
        ___BRDebug.ExitMethod2(DebugMode.Recorder, "")

        Return True

    End Function


    ''' <summary>
    ''' Record a new item, specifying the source type
    ''' </summary>
    ''' <param name="item">A MediaItem object that will be filled with extended type values when recorded</param>
    ''' <param name="params"></param>
    ''' <returns>True if successfully recording, False if not (item or fileLocation empty, already recording etc)</returns>
    ''' <remarks></remarks>
    Public Function RecordItem(ByVal item As MediaItem, ByVal params As RecordFileParams,
                               actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")

        _MetricsWatcher.TrackEvent("RecordItem")

        If item Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "no item object")
            Return False
        End If
        If params Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "no params object")
            Return False
        End If

        ' At least one of params.Filename or item.MediaLocation must be non-blank. Filename
        ' falls back to MediaLocation further down.
        If String.IsNullOrWhiteSpace(params.Filename) And String.IsNullOrWhiteSpace(item.MediaLocation) Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "no filename")
            Return False
        End If

        ___BRDebug.Append($"mediaId: {item.MediaId}, filename: '{params.Filename}'", DebugMode.Recorder, DebugIndent.None)

        If Not _Initialised Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "not initialised")
            Return False
        End If

        If Not Status = StatusEnum.Closed Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Already recording")
            Return False
        End If

        'tell any listeners that we are about to record so preview chance 
        Dim preCancel As New RecorderEventArgs(RecorderEventArgs.ActionEnum.Recording, item, actionSource)
        RaiseEvent PreviewActionEvent(Me, preCancel)
        If preCancel.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        ' This writes into the caller's params object, so the caller sees Filename filled from
        ' MediaLocation afterwards.
        If String.IsNullOrWhiteSpace(params.Filename) Then
            params.Filename = item.MediaLocation
        End If

        ' State is set before RecordFile so that StatusChanged handlers, which read
        ' _MediaItem, find the item while the recorder opens.
        MediaItem = item
        _RecordParams = params
        RecordActionSource = actionSource

        Try
            Dim retVal As RecordFileReturnEnum = _SmoothRecorder.RecordFile(params)

            If retVal = RecordFileReturnEnum.Ok Then
                If item.AudioFormat Is Nothing Then
                    item.AudioFormat = params.DestinationFormat
                End If

                preCancel.Handled = True

                RaiseEvent ActionEvent(Me, preCancel)

                ___BRDebug.ExitMethod2(DebugMode.Recorder, "Success")
                Return True


            Else
                'report error, start a new one
                MediaItem = Nothing
                _RecordParams = Nothing
                RecordActionSource = Nothing
                _ExtroSetManually = False
                AbandonRecording(RecorderEventArgs.ActionSourceEnum.System)

                ___BRDebug.ReportError(My.Resources.MediaResources.StartingNewRecordingText, retVal.ToString, False)

                ___BRDebug.ExitMethod2(DebugMode.Recorder, "Failed:" & retVal.ToString)
                Return False
            End If

        Catch ex As Exception
            'report error, start a new one
            MediaItem = Nothing
            _RecordParams = Nothing
            RecordActionSource = Nothing
            _ExtroSetManually = False
            AbandonRecording(RecorderEventArgs.ActionSourceEnum.System)

            ___BRDebug.ReportError(My.Resources.MediaResources.StartingNewRecordingText, ex, False)

            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Failed:" & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lock in the Recorder on a particular input level
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WaitForLevel(ByVal actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")
        _MetricsWatcher.TrackEvent("WaitForLevel")

        If Not _Initialised Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "not initialised")
            Return False
        End If

        'tell any listeners that we are about to wait for level so preview chance 
        Dim args As New RecorderEventArgs(RecorderEventArgs.ActionEnum.WaitingForLevel, MediaItem, actionSource)
        RaiseEvent PreviewActionEvent(Me, args)
        If args.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        Dim success = _SmoothRecorder.WaitForLevel

        If success Then
            args.Handled = True
            RaiseEvent ActionEvent(Me, args)
        End If

        ___BRDebug.ExitMethod2(DebugMode.Recorder, CStr(IIf(success, "success", "failed")))
        Return success
    End Function

    ''' <summary>
    ''' Resumes recording from a usually paused state
    ''' </summary>
    ''' <param name="actionSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ResumeRecording(ByVal actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")
        _MetricsWatcher.TrackEvent("ResumeRecording")

        If Not _Initialised Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "not initialised")
            Return False
        End If

        'tell any listeners that we are about to record so preview chance 
        Dim args As New RecorderEventArgs(RecorderEventArgs.ActionEnum.Resuming, MediaItem, actionSource)
        RaiseEvent PreviewActionEvent(Me, args)
        If args.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        Dim success = _SmoothRecorder.ResumeRecording()

        If success Then
            args.Handled = True
            RaiseEvent ActionEvent(Me, args)
        End If

        ___BRDebug.ExitMethod2(DebugMode.Recorder, CStr(IIf(success, "success", "failed")))
        Return success
    End Function

    ''' <summary>
    ''' Pauses the Recorder
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PauseRecording(ByVal actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")
        _MetricsWatcher.TrackEvent("PauseRecording")

        If Not _Initialised Then
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "not initialised")
            Return False
        End If
        'tell any listeners that we are about to pause so prevent chance 
        Dim args As New RecorderEventArgs(RecorderEventArgs.ActionEnum.Paused, MediaItem, actionSource)
        RaiseEvent PreviewActionEvent(Me, args)
        If args.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        Dim success = _SmoothRecorder.PauseRecording()

        If success Then
            args.Handled = True
            RaiseEvent ActionEvent(Me, args)
        End If

        ___BRDebug.ExitMethod2(DebugMode.Recorder, CStr(IIf(success, "success", "failed")))
        Return success
    End Function

    ''' <summary>
    ''' Abandon recording the current item
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AbandonRecording(ByVal actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, "")
        _MetricsWatcher.TrackEvent("AbandonRecording")
        'tell any listeners that we are about to abandon so prevent chance 
        Dim args As New RecorderEventArgs(RecorderEventArgs.ActionEnum.Abandoned, MediaItem, actionSource)
        RaiseEvent PreviewActionEvent(Me, args)
        If args.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        ' Set before the device call so that position resets during the abandon are not
        ' broadcast.
        ClosingInProgress = True

        ' Abandoned is reported only when the device succeeds. The local reset, the Closed
        ' status and the Closed action below happen either way.
        Dim success = _SmoothRecorder.AbandonRecording

        If success Then
            args.Handled = True
            RaiseEvent ActionEvent(Me, args)
        End If

        MediaItem = Nothing
        _ExtroSetManually = False
        SetRecordedPositions(Nothing, Nothing, Nothing)
        ' This is cleared before Status changes. If the status really moves to Closed, the
        ' Status setter resets the positions again and that reset does raise one
        ' PositionChangedEvent with zero values.
        ClosingInProgress = False

        Status = StatusEnum.Closed

        args = New RecorderEventArgs(RecorderEventArgs.ActionEnum.Closed, Nothing, actionSource) With {.Handled = True}
        RaiseEvent ActionEvent(Me, args)

        ___BRDebug.ExitMethod2(DebugMode.Recorder, CStr(IIf(success, "success", "failed")))
        Return success

    End Function


    ''' <summary>
    ''' Close the current recording and save the file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseAndSaveRecording(ByVal actionSource As RecorderEventArgs.ActionSourceEnum) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Recorder, String.Format("recorderReference:{0}, actionSource:{1}", _Reference, actionSource))
        _MetricsWatcher.TrackEvent("CloseAndSaveRecording")
        ' No preview is raised for an already closed recorder. Reaching Closed is what the
        ' caller wants, so True is returned.
        If Status = StatusEnum.Closed Then 'treat this as a successful request, as the intent is to get to Closed state, so nothing to do but respond positively.
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "already closed")
            Return True
        End If

        Dim args As RecorderEventArgs = Nothing
        args = New RecorderEventArgs(RecorderEventArgs.ActionEnum.Closed, MediaItem, actionSource)

        'tell any listeners that we are about to close so prevent chance
        RaiseEvent PreviewActionEvent(Me, args)
        If args.Handled Then
            'we are aware and are taking appropriate action, so exit method
            ___BRDebug.ExitMethod2(DebugMode.Recorder, "Cancelled via preview Event")
            Return False
        End If

        ClosingInProgress = True
        ' Closing is reported already handled and cannot be cancelled. The only chance to
        ' cancel was the preview above.
        RaiseEvent ActionEvent(Me, New RecorderEventArgs(RecorderEventArgs.ActionEnum.Closing, MediaItem, actionSource) With {.Handled = True})

        Dim params As New CloseRecordingParams() With {.ClearTemporaryAttributes = False}
        ' The outcome of the save arrives separately through RecordingSaved. This method
        ' returns True once the close has been requested.
        _SmoothRecorder.CloseAndSaveRecording(params)

        MediaItem = Nothing
        _ExtroSetManually = False
        SetRecordedPositions(Nothing, Nothing, Nothing)

        ClosingInProgress = False
        Status = StatusEnum.Closed

        ' The preview args are reused, so the final Closed action carries the item as it was
        ' before the reset.
        args.Handled = True
        RaiseEvent ActionEvent(Me, args)

        ___BRDebug.ExitMethod2(DebugMode.Recorder, "Success")
        Return True
    End Function

#End Region

#Region "Constructor / Destructor"

    ''' <summary>
    ''' Sets up a new media player device object 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New
        ' This is the only place CurrentSection is set to Empty. Closing moves it to
        ' PostExtro, not back to Empty.
        CurrentSection = CurrentSectionEnum.Empty
    End Sub

    ''' <summary>
    ''' Object initializer that is called from the issuing object.  Required to avoid thread cross exceptions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitialiseRecorder(newReference As Integer, deviceUid As String, recorderDeviceType As MediaContentTypesEnum, settings As MediaEngineSettings, silentMode As Boolean)
        ___BRDebug.EnterMethod(String.Format("reference:{0}, deviceUid:{1}, recorderDeviceType: {2}", newReference, deviceUid, recorderDeviceType))
        ' A second call is ignored entirely, including the new settings and reference.
        If _Initialised Then
            ___BRDebug.ExitMethod("Already initialised")
            Return
        End If
        _MediaEngineSettings = settings

        Select Case recorderDeviceType
            ' Only this type creates a device and applies the buffer length.
            Case MediaContentTypesEnum.None 'file recorder, so don't need to actually init the card
                Reference = newReference
                DeviceContentType = recorderDeviceType

                _SmoothRecorder = New GaldeLio.SmoothStream6.AudioRecorder
                With _SmoothRecorder
                    .RecorderReference = Reference

                    'If remote session and waveInGetNumDevs() = 1 Then don't use a device, as it is the current computer's hardware device connected to a remote device 
                    .SetDeviceUid(If(System.Windows.SystemParameters.IsRemoteSession And MultimediaApi.waveInGetNumDevs = 1, Nothing, deviceUid), silentMode)
                    Dim val As TimeSpan

                    ' The 0.25 s default covers any BufferSize value not listed. Standard
                    ' gives 0.25 s, Extended 0.5 s and Large 1 s.
                    val = TimeSpan.FromSeconds(0.25)


                    Select Case _MediaEngineSettings.SmoothStream.BufferSize
                        Case SSBufferSizeEnum.Standard
                            val = TimeSpan.FromSeconds(0.25)
                        Case SSBufferSizeEnum.Extended
                            val = TimeSpan.FromSeconds(0.5)
                        Case SSBufferSizeEnum.Large
                            val = TimeSpan.FromSeconds(1)
                    End Select

                    .BufferLength = val


                End With
            Case Else
        End Select
        _Initialised = _SmoothRecorder IsNot Nothing
        ___BRDebug.ExitMethod()
    End Sub

    Public Sub TerminateRecorder()
        If Not _SmoothRecorder Is Nothing Then
            ' This goes straight to the device, so no preview or action events are raised and
            ' Status is not changed here. Clearing _Initialised allows InitialiseRecorder to
            ' run again.
            _SmoothRecorder.AbandonRecording()
            _SmoothRecorder = Nothing
        End If
        _Initialised = False
    End Sub
#End Region

    Private _MediaEngineSettings As MediaEngineSettings

    Protected _Initialised As Boolean = False

    Private _CurrentLevels As GaldeLio.Multimedia6.LevelsStructure

    ''' <summary>
    ''' Gets or sets the current output levels from the Recorder device
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentLevels As GaldeLio.Multimedia6.LevelsStructure
        Get
            Return _CurrentLevels
        End Get
        Protected Set(value As GaldeLio.Multimedia6.LevelsStructure)

            ' The dispatched delegate reads _CurrentLevels when it runs, not when it was
            ' queued. Several quick changes can each report the latest levels. Any exception
            ' from dispatching is swallowed, and that level update is lost.
            If Not _CurrentLevels.Equals(value) Then
                _CurrentLevels = value
                Try
                    DispatchService.InvokeAsync(
                        Sub()
                            NotifyPropertyChanged(NameOf(CurrentLevels))
                            RaiseEvent CurrentLevelsChanged(Me, _CurrentLevels)
                        End Sub
                    )
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property

    Public Event CurrentLevelsChanged(sender As MediaDeviceBase, levels As LevelsStructure)

#End Region

#End Region

#Region "Nested types"

    ''' <summary>
    ''' Because EmitDefaultValue is False, default values are left out when serialized. That
    ''' includes Action Closed (0), ActionSource System (0), Handled False, NewValue 0 and a
    ''' missing MediaItem.
    ''' </summary>
    <DataContract>
    Public Class RecorderEventArgs
        Inherits EventArgs

        <DataMember(EmitDefaultValue:=False)>
        Public Property Action As ActionEnum

        <DataMember(EmitDefaultValue:=False)>
        Public Property MediaItem As MediaItem

        Private _LogReference As Double
        <DataMember(EmitDefaultValue:=False)>
        Public Property LogReference As Double
            Get
                Return _LogReference
            End Get
            Set(value As Double)
                If Not _LogReference.Equals(value) Then
                    _LogReference = value
                End If
            End Set
        End Property

        Private _ExtSchedulerReference As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property ExtSchedulerReference As String
            Get
                Return _ExtSchedulerReference
            End Get
            Set(value As String)
                If _ExtSchedulerReference Is Nothing OrElse Not _ExtSchedulerReference.Equals(value) Then
                    _ExtSchedulerReference = value
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False)>
        Public Property NewValue As Long

        <DataMember(EmitDefaultValue:=False)>
        Public Property NewValue2 As Long

        <DataMember(EmitDefaultValue:=False)>
        Public Property Handled As Boolean

        <DataMember(EmitDefaultValue:=False)>
        Public Property ActionSource As ActionSourceEnum

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The constructors are Friend, so only this assembly can create action args.
        ''' </summary>
        Friend Sub New(newAction As ActionEnum, item As MediaItem, newSource As ActionSourceEnum)
            Action = newAction
            Me.MediaItem = item
            ActionSource = newSource
        End Sub

        Friend Sub New(newAction As ActionEnum, initialValue As Long, item As MediaItem, newSource As ActionSourceEnum)
            Action = newAction
            Me.MediaItem = item
            NewValue = initialValue
            ActionSource = newSource
        End Sub

        Public Overrides Function ToString() As String
            ' The not-applicable text is shown in place of a MediaId when no item is attached.
            Return String.Format("{0}, MediaId:{1}, Source:{2}", Action.ToString, If(_MediaItem Is Nothing, CObj(Global.GaldeLio.Localisation.My.Resources.GeneralResources.NotApplicableInitialsText), _MediaItem.MediaId), _ActionSource.ToString)
        End Function

        ''' <summary>
        ''' Names shared with StatusEnum carry the same numbers (Closed 0, Open 16, Paused 48,
        ''' WaitingForLevel 256, Recording 4096, Locked 255).
        ''' </summary>
        Public Enum ActionEnum As Integer
            Closed = 0
            Closing = 1
            Open = 16
            WaitingForLevel = 256
            Paused = 48
            Recording = 4096
            Locked = 255
            Resuming = 4097
            Saved = 8192
            Abandoned = 8193
            RequestRecord = 12288
            CurrentSectionChanged = 16385
            ' Names the recorder views use for the actions above, and the actions they add.
            RecordingStarted = Recording
            Resumed = Resuming
            ClosedAndSaved = Saved
            ClosedAndAbandoned = Abandoned
            Created = 20481
            SourceUpdated = 20482
            RecordingStatusChange = 20483
            ' The Schedule program's names: the recorder opened, recording started, a new
            ' recording asked for, abandoned, closed, and the recording saved.
            Init = Open
            Start = Recording
            StartNew = RequestRecord
            CancelNew = Abandoned
            ReadyForPlay = Closed
            Done = Saved
        End Enum

        Public Enum ActionSourceEnum As Integer
            System = 0
            User = 1
            SegueEditor = 2
            Recorder = System
            MediaRecorderViewModel = User
            Gui = User
            Internal = System
            UserGestureStop = User
        End Enum
    End Class

    Public Class RequestRecordItemParams
    End Class

    ''' <summary>
    ''' CurrentSection is driven only from remaining time in SetRecordedPositions.
    ''' </summary>
    Public Enum CurrentSectionEnum As Integer
        Empty = 0
        <Description("Before intro")>
        PreIntro = 1
        <Description("During intro")>
        DuringIntro = 2
        <Description("Main section")>
        MainSection = 3
        <Description("Approaching extro")>
        PreExtroFirstStage = 4
        <Description("Near extro")>
        PreExtroSecondStage = 5
        <Description("After extro")>
        PostExtro = 6
        ' Names the recorder views use: a recording starts, runs its intro, then its outro and
        ' fade.
        Start = PreIntro
        Intro = DuringIntro
        Outro = PostExtro
        FadeDown = 7
    End Enum

    ''' <summary>
    ''' The numbers matter because GetStatus casts them to StatusBaseEnum.
    ''' </summary>
    Public Enum StatusEnum As Integer
        Closed = 0
        Open = 16
        Paused = 48
        WaitingForLevel = 256
        Recording = 4096
        Locked = 255
        ' Passing states the recorder views show while a pause or resume takes effect.
        Pausing = 4098
        Resuming = 4097
        ' The segue editor's names for a recorder that is not recording or not set up.
        Idle = Closed
        Stopped = Closed
        NotInstantiated = Closed
    End Enum

#End Region


End Class

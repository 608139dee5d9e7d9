' Backs a WPF recorder panel by wrapping one MediaRecorderAudio and exposing bindable state
' (colour, overlay caption, remaining time, warning countdown, thumbnails, log reference) plus
' commands to record, pause, resume and close. The recorder's WithEvents handlers drive that
' state: status changes recolour the panel and refresh every binding, position changes recompute
' the countdowns, and action events re-query the instance commands on the UI dispatcher. Assigning
' MediaRecorder replays the status and position handlers so a newly attached recorder shows its
' current state at once. Close logic sits in shared methods that take the recorder as a parameter;
' the shared close commands call them directly, and the instance commands call them through
' CloseByUser.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6
Imports Prism.Commands

Public Class MediaRecorderViewModel : Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
''' <summary>
''' Raises PropertyChanged with the given name; a Nothing name is used by the status handler to tell
''' WPF that every property may have changed.
''' </summary>
Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
End Sub

    Private _MyriadDatabase As MyriadDatabaseBase
    Public Property MyriadDatabase As MyriadDatabaseBase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabaseBase)
            ' When the current value is Nothing the assignment and notification always happen,
            ' even if the new value is also Nothing.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents wires the Handles clauses below to whichever recorder instance is stored here, so
    ''' reassigning this field moves every handler to the new recorder.
    ''' </summary>
    Private WithEvents _MediaRecorder As MediaRecorderAudio
    Public Property MediaRecorder As MediaRecorderAudio
        Get
            Return _MediaRecorder
        End Get
        Set(value As MediaRecorderAudio)
            ' Compares by reference, so assigning the same recorder again does nothing, including
            ' no replay of the handlers.
            If _MediaRecorder IsNot value Then
                _MediaRecorder = value
                If _MediaRecorder IsNot Nothing Then
                    ' WithEvents only delivers future events, so the status handler is called by
                    ' hand with the current status as both new and previous to set colour and
                    ' overlay caption for the recorder just attached.
                    _MediaRecorder_StatusChangeEvent(_MediaRecorder, _MediaRecorder.Status, _MediaRecorder.Status)
                    ' The position handler reads everything from its sender and ignores the event
                    ' args, so Nothing is enough to initialise RemainingTimeUp and WarningSeconds.
                    _MediaRecorder_PositionChangedEvent(_MediaRecorder, Nothing)
                End If
                NotifyPropertyChanged("MediaRecorder")
                NotifyPropertyChanged("RecorderVisible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Translates recorder actions into UI refreshes: a save can change the log reference, and any
    ''' action that alters recording or lock state changes which commands are enabled.
    ''' </summary>
    Private Sub _MediaRecorder_ActionEvent(sender As Object, recorderEventArgs As MediaRecorderAudio.RecorderEventArgs) Handles _MediaRecorder.ActionEvent
        With recorderEventArgs
            Select Case .Action
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.ClosedAndSaved
                    ' Only a saved close gets this notification, because HasLogReference is
                    ' computed from the recorder's LogReference.
                    NotifyPropertyChanged("HasLogReference")
            End Select
            Select Case .Action
                Case MediaRecorderAudio.RecorderEventArgs.ActionEnum.ClosedAndSaved,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.ClosedAndAbandoned,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.RecordingStatusChange,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.Resumed,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.Locked,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.Paused,
                     MediaRecorderAudio.RecorderEventArgs.ActionEnum.RecordingStarted
                    ' Without a running WPF Application there is no dispatcher, so the refresh is
                    ' skipped rather than failing.
                    If Application.Current IsNot Nothing Then
                        ' BeginInvoke queues the refresh on the UI thread without blocking the
                        ' recorder, so bound controls re-query CanExecute on the thread that owns
                        ' them. The shared close commands are not refreshed here.
                        Application.Current.Dispatcher.BeginInvoke(New System.Action(Sub()
                                                                                         RecordCommand.RaiseCanExecuteChanged()
                                                                                         RecordActionCommand.RaiseCanExecuteChanged()
                                                                                         PauseCommand.RaiseCanExecuteChanged()
                                                                                         CloseCommand.RaiseCanExecuteChanged()
                                                                                     End Sub))
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Runs for every status transition and on attachment; the overlay caption is updated first so
    ''' it is already current when the all-properties notification goes out.
    ''' </summary>
    Private Sub _MediaRecorder_StatusChangeEvent(sender As MediaRecorderAudio, newStatus As MediaRecorderAudio.StatusEnum, previousStatus As MediaRecorderAudio.StatusEnum) Handles _MediaRecorder.StatusChangeEvent

        UpdateOverlayCaption()

        ' Colour map: Closed gives DarkRed, Pausing gives Gold, and every other status, including
        ' Recording, Resuming and Locked, gives Red.
        Select Case newStatus
            Case MediaRecorderAudio.StatusEnum.Closed
                RecorderColor = Colors.DarkRed
            Case MediaRecorderAudio.StatusEnum.Pausing
                RecorderColor = Colors.Gold
            Case Else
                RecorderColor = Colors.Red
        End Select
        ' A Nothing property name makes WPF re-read all bindings, which is how the computed
        ' read-only properties such as HasLogReference and the thumbnail paths get refreshed.
        NotifyPropertyChanged(Nothing)

    End Sub

    ''' <summary>
    ''' When a save is about to happen and it was not started from the recorder itself, or its
    ''' source is unknown, the user is asked through CloseByUser whether to keep or abandon the
    ''' recording.
    ''' </summary>
    Private Sub _MediaRecorder_PreviewSaveRecordingEventHandler(sender As MediaRecorderAudio, e As AudioRecorderBase.PreviewSaveRecordingEventArgs) Handles _MediaRecorder.PreviewSaveRecordingEventHandler
        If sender.RecordActionSource Is Nothing OrElse sender.RecordActionSource.Value <> MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.Recorder Then
            CloseByUser()
        End If
    End Sub

    Private _RecorderCaption As String
    Public Property RecorderCaption As String
        Get
            Return _RecorderCaption
        End Get
        Set(value As String)
            If _RecorderCaption Is Nothing OrElse Not _RecorderCaption.Equals(value) Then
                _RecorderCaption = value
                NotifyPropertyChanged("RecorderCaption")
            End If
        End Set
    End Property

    Private _RecorderColor As Color
    Public Property RecorderColor As Color
        Get
            Return _RecorderColor
        End Get
        Set(value As Color)
            If Not _RecorderColor.Equals(value) Then
                _RecorderColor = value
                NotifyPropertyChanged("RecorderColor")
            End If
        End Set
    End Property

    Private _RecorderVisible As Boolean
    Public Property RecorderVisible As Boolean
        Get
            Return _RecorderVisible
        End Get
        Set(value As Boolean)
            If Not _RecorderVisible.Equals(value) Then
                _RecorderVisible = value
                NotifyPropertyChanged("RecorderVisible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set only by the position handler, so the view cannot write it.
    ''' </summary>
    Private _RemainingTimeUp As TimeSpan
    Public Property RemainingTimeUp As TimeSpan
        Get
            Return _RemainingTimeUp
        End Get
        Private Set(value As TimeSpan)
            If Not _RemainingTimeUp.Equals(value) Then
                _RemainingTimeUp = value
                NotifyPropertyChanged("RemainingTimeUp")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Seconds of countdown shown to the user: until the intro ends during the start and intro
    ''' sections, until the recording ends during outro and fade-down, and zero otherwise.
    ''' </summary>
    Private _WarningSeconds As Short
    Public Property WarningSeconds As Short
        Get
            Return _WarningSeconds
        End Get
        Set(value As Short)
            If Not _WarningSeconds.Equals(value) Then
                _WarningSeconds = value
                NotifyPropertyChanged("WarningSeconds")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assumes _MediaRecorder is not Nothing; both callers only reach here with a recorder
    ''' attached. The caption is empty unless the recorder is Locked, in which case it carries the
    ''' locked text.
    ''' </summary>
    Private Sub UpdateOverlayCaption()
        With _MediaRecorder
            Dim caption As String = ""
            If .Status = MediaDeviceBase.StatusBaseEnum.Locked Then
                caption = My.Resources.DatabaseResources.LockedColonText & caption
            End If
            OverlayCaption = caption
        End With
    End Sub

    Private _OverlayCaption As String
    Public Property OverlayCaption As String
        Get
            Return _OverlayCaption
        End Get
        Set(value As String)
            If _OverlayCaption Is Nothing OrElse Not _OverlayCaption.Equals(value) Then
                _OverlayCaption = value
                ' VB string comparison treats Nothing as "", so both Nothing and "" give False
                ' here, and any non-empty caption gives True.
                HasOverlayCaption = value > ""
                NotifyPropertyChanged("OverlayCaption")
            End If
        End Set
    End Property

    Private _HasOverlayCaption As Boolean
    Public Property HasOverlayCaption As Boolean
        Get
            Return _HasOverlayCaption
        End Get
        Friend Set(value As Boolean)
            If Not _HasOverlayCaption.Equals(value) Then
                _HasOverlayCaption = value
                NotifyPropertyChanged("HasOverlayCaption")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True once the recorder holds a non-zero LogReference; it is refreshed after a saved close
    ''' and on every status change.
    ''' </summary>
    Public ReadOnly Property HasLogReference As Boolean
        Get
            If _MediaRecorder Is Nothing Then Return False
            Return _MediaRecorder.LogReference <> 0
        End Get
    End Property
    Public ReadOnly Property HasImageSmallThumbnail As Boolean
        Get
            ' VB's > "" treats Nothing as empty, so a missing thumbnail reads as False.
            Return ImageSmallThumbnail > ""
        End Get
    End Property
    ''' <summary>
    ''' Uses only the first image of the recorder's media item; Nothing comes back when the
    ''' recorder, the item, its image list or the first image's small thumbnail path is missing or
    ''' empty.
    ''' </summary>
    Public ReadOnly Property ImageSmallThumbnail As String
        Get
            If _MediaRecorder Is Nothing Then Return Nothing
            If _MediaRecorder.MediaItem Is Nothing Then Return Nothing
            If _MediaRecorder.MediaItem?.ImageLocations Is Nothing Then Return Nothing
            Dim mediaImages As ObservableCollection(Of MediaImage) = _MediaRecorder.MediaItem.ImageLocations
            If mediaImages.Count <= 0 Then Return Nothing
            With mediaImages(0)
                If .SmallThumbnailLocation > "" Then Return .SmallThumbnailLocation
            End With
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property HasImageMediumThumbnail As Boolean
        Get
            Return ImageMediumThumbnail > ""
        End Get
    End Property
    ''' <summary>
    ''' Same lookup as ImageSmallThumbnail, but it reads the first image's medium thumbnail path.
    ''' </summary>
    Public ReadOnly Property ImageMediumThumbnail As String
        Get
            If _MediaRecorder Is Nothing Then Return Nothing
            If _MediaRecorder.MediaItem Is Nothing Then Return Nothing
            If _MediaRecorder.MediaItem?.ImageLocations Is Nothing Then Return Nothing
            Dim mediaImages As ObservableCollection(Of MediaImage) = _MediaRecorder.MediaItem.ImageLocations
            If mediaImages.Count <= 0 Then Return Nothing
            With mediaImages(0)
                If .MediumThumbnailLocation > "" Then Return .MediumThumbnailLocation
            End With
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Being private, this stops the view model from being built without arguments.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' With a Nothing recorder nothing is set, so RecorderVisible stays False and the panel stays
    ''' hidden.
    ''' </summary>
    Private Sub New(mediaRecorder As MediaRecorderAudio)
        If mediaRecorder IsNot Nothing Then
            ' The property setter is used instead of the field so that the status and position
            ' replay runs.
            Me.MediaRecorder = mediaRecorder
            RecorderCaption = ""
            ' This runs after the setter's status replay, so it overwrites the status colour; the
            ' view shows Firebrick until the next status change.
            RecorderColor = Colors.Firebrick
            RecorderVisible = True
        End If
    End Sub
    Public Sub New(mediaRecorder As MediaRecorderAudio, database As MyriadDatabaseBase)
        Me.New(mediaRecorder)
        If mediaRecorder IsNot Nothing Then
            Me.MyriadDatabase = database
            ' Here the recorder is the same reference the chained constructor already stored, so
            ' the setter's reference check makes this a no-op; only the database assignment takes
            ' effect.
            Me.MediaRecorder = mediaRecorder
        End If
    End Sub

#Region "Close Commands"
    ''' <summary>
    ''' A single shared command for all view models: the recorder comes in as the command parameter,
    ''' and enablement uses the same check as the prompting close.
    ''' </summary>
    Private Shared _CloseAndSaveRecorderByUserCommand As DelegateCommand(Of MediaRecorderAudio) = New DelegateCommand(Of MediaRecorderAudio)(AddressOf CloseAndSaveRecorderByUser, AddressOf CanUserCloseRecorder)
    Public Shared ReadOnly Property CloseAndSaveRecorderByUserCommand As DelegateCommand(Of MediaRecorderAudio)
        Get
            Return _CloseAndSaveRecorderByUserCommand
        End Get
    End Property
    ''' <summary>
    ''' Saves without asking. A running recording is paused first, then closed and saved; a closed
    ''' recorder or a Nothing parameter is ignored.
    ''' </summary>
    Public Shared Sub CloseAndSaveRecorderByUser(recorder As MediaRecorderAudio)
        If recorder Is Nothing Then Exit Sub
        With recorder
            If .Status = MediaRecorderAudio.StatusEnum.Closed Then Exit Sub
            If .Status = MediaRecorderAudio.StatusEnum.Recording Then .PauseRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
            .CloseAndSaveRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
        End With
    End Sub

    ''' <summary>
    ''' Shared like the save command, but its execute method asks the user whether to save.
    ''' </summary>
    Private Shared _CloseRecorderByUserCommand As DelegateCommand(Of MediaRecorderAudio) = New DelegateCommand(Of MediaRecorderAudio)(AddressOf CloseRecorderByUser, AddressOf CanUserCloseRecorder)
    Public Shared ReadOnly Property CloseRecorderByUserCommand As DelegateCommand(Of MediaRecorderAudio)
        Get
            Return _CloseRecorderByUserCommand
        End Get
    End Property
    ''' <summary>
    ''' False for Nothing or Closed; otherwise defers to CanCloseRecorder, which also needs a media
    ''' item with length and a recorder that is not Locked.
    ''' </summary>
    Public Shared Function CanUserCloseRecorder(recorder As MediaRecorderAudio) As Boolean
        If recorder Is Nothing Then Return False
        If recorder.Status = MediaRecorderAudio.StatusEnum.Closed Then Return False
        Return CanCloseRecorder(recorder)
    End Function
    Public Shared Sub CloseRecorderByUser(recorder As MediaRecorderAudio)
        If recorder Is Nothing Then Exit Sub
        With recorder
            If .Status = MediaRecorderAudio.StatusEnum.Closed Then Exit Sub
            ' Pausing before the dialog stops the recording while the user decides, so the time
            ' shown in the question matches what would be saved.
            If .Status = MediaRecorderAudio.StatusEnum.Recording Then .PauseRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
            ' Yes is the default button, and only an explicit No abandons; any other result saves.
            ' The recorded time is formatted as minutes and seconds for the question text.
            If MessageBox.Show(String.Format(Localisation.My.Resources.GeneralResources.DoYouWantToSaveYourNewRecordingQuestionText, TrimmedTime(.RecordedTimeActual, TrimTimeParts.LMinsSecs)), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                .AbandonRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
            Else
                .CloseAndSaveRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Closing needs a media item that reports a length and a recorder that is neither Locked nor
    ''' Closed; a Nothing recorder cannot be closed.
    ''' </summary>
    Public Shared Function CanCloseRecorder(recorder As MediaRecorderAudio) As Boolean
        If recorder Is Nothing Then Return False
        With recorder
            If .MediaItem Is Nothing OrElse Not .MediaItem.HasLength Then Return False
            If .Status = MediaRecorderAudio.StatusEnum.Locked Then Return False
            If .Status = MediaRecorderAudio.StatusEnum.Closed Then Return False
        End With
        Return True
    End Function
    ''' <summary>
    ''' Instance close command bound to this view model's own recorder; its enablement is re-queried
    ''' from the action handler.
    ''' </summary>
    Property CloseCommand As DelegateCommand = New DelegateCommand(AddressOf CloseByUser, AddressOf CanUserClose)
    Public Overridable Function CanClose() As Boolean
        Return CanCloseRecorder(_MediaRecorder)
    End Function
    Public Overridable Function CanUserClose() As Boolean
        Return CanUserCloseRecorder(_MediaRecorder)
    End Function
    Private Sub CloseByUser()
        CloseRecorderByUser(_MediaRecorder)
    End Sub
#End Region

#Region "RecordCommand"
    Property RecordCommand As DelegateCommand = New DelegateCommand(AddressOf RecordByUser, AddressOf CanRecord)
    ''' <summary>
    ''' Starting a recording needs both a recorder and a database, and the recorder must be Closed.
    ''' </summary>
    Public Function CanRecord() As Boolean
        If _MediaRecorder Is Nothing Then Return False
        If _MyriadDatabase Is Nothing Then Return False
        Return _MediaRecorder.Status = MediaRecorderAudio.StatusEnum.Closed
    End Function
    Private Sub RecordByUser()
        If _MediaRecorder Is Nothing Then Exit Sub
        ' Asks the recorder to begin a new item, passing no item and naming this view model as the
        ' source of the action.
        _MediaRecorder.RequestRecordItem(Nothing, MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
    End Sub
#End Region
#Region "RecordActionCommand"
    Property RecordActionCommand As DelegateCommand = New DelegateCommand(AddressOf ExecuteRecordAction, AddressOf CanExecuteRecordActionCommand)
    ''' <summary>
    ''' Enabled unless there is no recorder, a close is in progress, or the recorder is Locked;
    ''' every other status, listed or not, falls through to True.
    ''' </summary>
    Public Overridable Function CanExecuteRecordActionCommand() As Boolean
        If _MediaRecorder Is Nothing Then Return False
        With _MediaRecorder
            If .ClosingInProgress Then Return False
            Select Case .Status
                Case MediaDeviceBase.StatusBaseEnum.Locked
                    Return False
                Case MediaRecorderAudio.StatusEnum.Recording, MediaRecorderAudio.StatusEnum.Closed, MediaRecorderAudio.StatusEnum.Resuming, MediaRecorderAudio.StatusEnum.Pausing
                    Return True
            End Select
        End With
        Return True
    End Function
    ''' <summary>
    ''' One toggle button: Closed starts recording, Resuming or Pausing resumes, and Recording goes
    ''' to the save-or-abandon prompt. Locked and any unlisted status do nothing.
    ''' </summary>
    Private Sub ExecuteRecordAction()
        If _MediaRecorder Is Nothing Then Exit Sub
        With _MediaRecorder
            Select Case .Status
                Case MediaRecorderAudio.StatusEnum.Closed
                    RecordByUser()
                Case MediaRecorderAudio.StatusEnum.Resuming, MediaRecorderAudio.StatusEnum.Pausing
                    .ResumeRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
                Case MediaRecorderAudio.StatusEnum.Recording
                    CloseByUser()
                Case MediaDeviceBase.StatusBaseEnum.Locked
                    ''NOOP
            End Select
        End With
    End Sub
#End Region
#Region "PauseCommand"
    Property PauseCommand As DelegateCommand = New DelegateCommand(AddressOf PauseByUser, AddressOf CanPause)
    ''' <summary>
    ''' Disabled without a media item that has length, when Locked, and while already Resuming or
    ''' Pausing; other statuses allow it.
    ''' </summary>
    Public Overridable Function CanPause() As Boolean
        If _MediaRecorder Is Nothing Then Return False
        With _MediaRecorder
            If .MediaItem Is Nothing OrElse Not .MediaItem.HasLength Then Return False
            If .Status = MediaDeviceBase.StatusBaseEnum.Locked Then Return False
            If .Status = MediaRecorderAudio.StatusEnum.Resuming Or .Status = MediaRecorderAudio.StatusEnum.Pausing Then Return False
        End With
        Return True
    End Function
    Private Sub PauseByUser()
        If _MediaRecorder Is Nothing Then Exit Sub
        _MediaRecorder.PauseRecording(MediaRecorderAudio.RecorderEventArgs.ActionSourceEnum.MediaRecorderViewModel)
    End Sub
#End Region

    ''' <summary>
    ''' Recomputes the countdowns from the sender each time the position moves; it is also called
    ''' with Nothing args when a recorder is attached.
    ''' </summary>
    Private Sub _MediaRecorder_PositionChangedEvent(sender As MediaRecorderAudio, e As AudioRecorderBase.PositionChangedEventArgs) Handles _MediaRecorder.PositionChangedEvent
        With sender
            RemainingTimeUp = RoundUpToSecond(.RemainingTimeActual)

            Dim seconds As Short = 0
            Select Case .CurrentSection
                Case MediaRecorderAudio.CurrentSectionEnum.Start, MediaRecorderAudio.CurrentSectionEnum.Intro
                    If .MediaItem IsNot Nothing Then
                        Dim t As TimeSpan = .MediaItem.Intro.End - .RecordedTimeActual
                        ' Math.Ceiling rounds a partial second up. For example, an intro ending at
                        ' 15 s with 12.3 s recorded gives 2.7 s and shows 3. Once past the intro
                        ' end the value becomes zero or negative, and a value over 32767 s would
                        ' make CShort throw OverflowException.
                        seconds = CShort(Math.Ceiling(t.TotalSeconds))
                    End If
                Case MediaRecorderAudio.CurrentSectionEnum.Outro, MediaRecorderAudio.CurrentSectionEnum.FadeDown
                    ' Counts down to the end of the recording: 4.2 s remaining shows 5.
                    seconds = CShort(Math.Ceiling(.RemainingTimeActual.TotalSeconds))
                Case Else
                    seconds = 0
            End Select
            WarningSeconds = seconds

        End With
    End Sub

End Class

' Configures the hosted audio editor control and the edit player, builds and tears down that
' control, and keeps the window's selection, playback position and edit flags in step with
' whichever editor view is open. SetupMediaDevices reads _AxEditor.Editor, so it relies on the
' control that LoadEditorControl creates and hosts in EditorHostGrid; the Unloaded handler later
' closes and disposes both. Selection flows in two directions: SetSelection pushes a time range
' into the active view, while WaveHighlightChanged reads the view's range back through
' SetSelectionProperties, which raises notifications and refreshes dependent commands. Setting
' IsAudioEdited to True also sets IsEdited, which pushes the flag to the view model and re-queries
' the save commands. The cut, copy and paste methods wrap synchronous editor calls between the
' doing-action flags and the progress bar.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.Integration
Imports System.Windows.Input
Imports System.Windows.Media.TextFormatting
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI.EditorWindows
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Smx6
Imports GaldeLio.SmoothStream6
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports Application = System.Windows.Application
Imports Image = System.Windows.Controls.Image
Imports ListView = System.Windows.Controls.ListView
Imports MessageBox = System.Windows.MessageBox
Imports MessageBoxButton = System.Windows.MessageBoxButton
Imports MessageBoxImage = System.Windows.MessageBoxImage
Imports MessageBoxResult = System.Windows.MessageBoxResult
Imports Panel = System.Windows.Controls.Panel
Imports PlayoutStringResources = GaldeLio.MyriadMediaEditorCore6.UI.My.Resources.PlayoutStringResources
Imports Point = System.Windows.Point
Imports Rectangle = System.Windows.Shapes.Rectangle
Imports SaveFileDialog = Microsoft.Win32.SaveFileDialog
Imports Thickness = System.Windows.Thickness
Imports TextBox = System.Windows.Controls.TextBox

' ReSharper disable UnusedParameter.Local
' ReSharper disable UseNullPropagation

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' Sets up the media devices needed for the display.
    ''' </summary>
    Private Sub SetupMediaDevices()

        ' Cached in the field because the player settings built at the end of this method read the
        ' same device UIDs.
        _MediaDevices = _MediaEngine.Settings.MediaDevices

        Dim smoothStreamSettings = _MediaEngine.Settings.SmoothStream

        With _AxEditor.Editor
            Debug("Settings Devices to " & _MediaDevices.RecordAudioUid & ", " & _MediaDevices.EditAudioUid)

            Dim smoothStreamRecordDeviceId = GetWaveInDeviceIdFromCaptureUid(_MediaDevices.RecordAudioUid)
            ' The editor's device number is one based, so wave-in device 0 becomes Num 1.
            .DeviceInput.Num = smoothStreamRecordDeviceId + 1S
            ' An empty name is only logged; setup carries on with whatever device the editor
            ' resolved.
            If .DeviceInput.Name = "" Then
                Debug("|1 DeviceInput.Name is an empty string")
            End If

            Dim smxRenderDeviceId = GetSMXRenderDeviceIdFromUid(_MediaDevices.EditAudioUid)

            ' Ids of 1000 or more are reduced by integer division before the lookup, so 1234 gives
            ' (1234 - 1000) \ 100 = 2; smaller ids are used unchanged as the RenderDevices Index
            ' to match.
            If smxRenderDeviceId >= 1000 Then
                smxRenderDeviceId = (smxRenderDeviceId - 1000) \ 100
            End If

            ' When the enumerator has no render devices, DeviceOutput.Num is left at whatever
            ' value it already had.
            If SmxDeviceEnumerator.RenderDevices IsNot Nothing AndAlso SmxDeviceEnumerator.RenderDevices.Count > 0 Then
                Dim smxRenderDevice = SmxDeviceEnumerator.RenderDevices.
                                        Where(Function(d) d.Index = smxRenderDeviceId).
                                        FirstOrDefault
                If smxRenderDevice IsNot Nothing Then
                    .DeviceOutput.Num = smxRenderDevice.WaveDeviceId + 1S ' IAudioEditor2Device.Num is one based
                Else
                    ' No render device with a matching Index, so the output number is set to 0
                    ' rather than kept from an earlier setup.
                    .DeviceOutput.Num = 0S
                End If
            End If

            If .DeviceOutput.Name = "" Then
                Debug("|2 DeviceOutput.Name is an empty string")
            End If

            Dim tempPath As String = System.IO.Path.GetTempPath()

            ' Precedence is a non-empty override first, then the configured path when
            ' UseTemporaryFilesPath is on, otherwise the system temp folder.
            If _TemporaryPathOverride > "" Then
                tempPath = _TemporaryPathOverride
            ElseIf _PlayoutSettings.AudioEditor.UseTemporaryFilesPath Then
                tempPath = _PlayoutSettings.AudioEditor.TemporaryFilesPath
            End If

            ' The editor gets a path with a trailing backslash, so "C:\Temp" becomes "C:\Temp\"
            ' while "C:\Temp\" is left as is.
            If tempPath.LastOrDefault() <> "\" Then
                tempPath = tempPath & "\"
            End If

            Debug("Setting Temporary Directory to " & tempPath)
            .TempDirectory = tempPath
        End With

        ' The player is given the id exactly as GetSMXRenderDeviceIdFromUid returns it, without
        ' the reduction applied to the editor output above.
        Dim playerSettings = New PlayerSettings(
            MediaDeviceTypeEnum.Render,
            _MediaDevices.EditAudioUid,
            GetSMXRenderDeviceIdFromUid(_MediaDevices.EditAudioUid),
            "Edit"
        )

        ' Initialised for audio content with the SmoothStream settings read at the start of this
        ' method.
        _Player.InitialisePlayer(-1, playerSettings, MediaContentTypesEnum.Audio, 100, smoothStreamSettings)

        ' Media stays open when playback reaches the end, and media locations are resolved through
        ' this window's async resolver.
        _Player.AutoCloseAtEnd = False
        _Player.ResolveMediaLocationAsync = AddressOf ResolveMediaLocationAsync

    End Sub

    ''' <summary>
    ''' Handle the deactivated and unloaded events.
    ''' </summary>
    Private Sub SmoothEditWindow_Deactivated(sender As Object, e As EventArgs) _
        Handles Me.Deactivated
        ' Set the status to smooth edit deactivated.
        If _HardwareManager IsNot Nothing Then
            ' Primary and secondary status lines are both set under the same "SmoothEditActivated"
            ' key, each with a one-second TimeSpan.
            _HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(MediaEditorStatusLine.PrimaryStatusLine, MediaEditorStatus.StandbySmoothDeactivated, TimeSpan.FromSeconds(1), "SmoothEditActivated")
            _HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(MediaEditorStatusLine.SecondaryStatusLine, MediaEditorStatus.StandbyReady, TimeSpan.FromSeconds(1), "SmoothEditActivated")
        End If
    End Sub
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Background hooking happens only under the dark theme; in the light theme nothing is done
        ' here.
        If TelerikMethods.Current.IsDarkTheme Then
            ' Hook this window to handle associated controls' background colour on theme changed.
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Public Property MediaCommandEditor As MediaCommandEditor
        Get
            Return _MediaCommandEditor
        End Get
        Set(value As MediaCommandEditor)
            ' A change notification is raised whenever the current editor is Nothing or differs
            ' from the value by Equals.
            If _MediaCommandEditor Is Nothing OrElse Not _MediaCommandEditor.Equals(value) Then
                _MediaCommandEditor = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Private Sub OnMonacoEditorTextChanged(ByVal text As String)
        ' Mirrors text from the Monaco editor into CommandTextBox so the rest of the window reads
        ' one text source.
        DirectCast(CommandTextBox, TextBox).Text = text
    End Sub

    ''' <summary>
    ''' The host and ActiveX control are created only once, but the colour block below runs on every
    ''' call so the palette is reapplied even to an existing control.
    ''' </summary>
    Private Sub LoadEditorControl()

        If _EditorHost Is Nothing Then
            _EditorHost = New WindowsFormsHost()
        End If

        If _AxEditor Is Nothing Then
            _AxEditor = New PSQAudioEditorAx

            With _AxEditor.Editor
                Dim scaleX = .ScaleX
                With scaleX
                    .Type = 2S
                    .Grid = False
                End With

                Dim scaleY = .ScaleY
                With scaleY
                    .Type = 3S
                    .Grid = False
                End With

                Debug("Disabling Mouse Marker Events")
                ' Marker mouse events are turned off on the new control before it is hosted.
                .MarkerMouseEventEnabled = False

                Debug("Setting Transform Parameters")
                With .Transform
                    .SmoothEnabled = True
                    .SmoothTime = 3
                End With
            End With

            ' The control is placed in the host and the host in the grid only when a new control
            ' was created, so repeated calls do not add the host twice.
            _EditorHost.Child = _AxEditor
            EditorHostGrid.Children.Add(_EditorHost)

        End If

        If _AxEditor IsNot Nothing Then
            ' Set the colours here to prevent the colour change when a new file is selected.
            With _AxEditor.Editor.Colors
                .PlayCursor = 0
                .Cursor = 0

                ' The waveform colour depends on the theme; the other colours below come from the
                ' Office2019 palette.
                If TelerikMethods.Current.IsDarkTheme Then
                    .DigitalWaveform = &HB0A090
                    .AnalogWaveform = &HB0A090
                Else
                    .DigitalWaveform = &HFF9BA3
                    .AnalogWaveform = &HFF9BA3
                End If

                .Cursor = Office2019Palette.Palette.MainForegroundColor.ToRgb()
                .PlayCursor = Office2019Palette.Palette.MainForegroundColor.ToRgb()
                .SelectDigitalWaveform = &HFFFFFF
                .SelectAnalogWaveform = &HFFFFFF
                .Background = Office2019Palette.Palette.MainBackgroundColor.ToRgb()
                .Scales = Office2019Palette.Palette.AlternativeBackgroundColor.ToRgb
                .Font = Office2019Palette.Palette.MainForegroundColor.ToRgb()
                ' Unlike the other palette colours, the selection background goes through
                ' ToRGBReversed rather than ToRgb.
                .SelectBackground = Office2019Palette.Palette.AccentBackgroundColor.ToRGBReversed()
                .RangeMarkerBackground = &HFFB0B0
            End With

        End If

    End Sub

    Public Property CloseDelegate As HandleCloseDelegate
        Get
            Return _CloseDelegate
        End Get
        Set(ByVal value As HandleCloseDelegate)
            _CloseDelegate = value
        End Set
    End Property

    Private Sub ClearMediaItemTempAttribute()
        ' Only audio and video items have their media file and, when PeakFile yields a name, its
        ' peak file cleared of the temporary attribute; other content types are left alone.
        If _MediaItem Is Nothing Then Return
        With _MediaItem
            Select Case .ContentType
                Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.Video
                    ClearTemporaryFileAttribute(.MediaLocation)

                    Dim peakFilename = PeakFile.GetPeakFilename(.MediaLocation)
                    If peakFilename > "" Then
                        ClearTemporaryFileAttribute(peakFilename)
                    End If
            End Select
        End With
    End Sub


    ''' <summary>
    ''' Teardown closes the editor only when its status is known, then disposes the editor, the
    ''' control and the host, so later LoadEditorControl calls start from nothing.
    ''' </summary>
    Private Sub SmoothEditWindow_Unloaded(sender As Object, e As RoutedEventArgs) _
        Handles Me.Unloaded
        If _ExternalEditorProcess IsNot Nothing Then
            ' Only the reference is dropped; the external process itself is not touched here.
            _ExternalEditorProcess = Nothing
        End If

        If _AxEditor IsNot Nothing Then
            If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Unknown Then
                _AxEditor.Editor.Close()
            End If
            _AxEditor.Editor.Dispose()
            _AxEditor.Dispose()
            _AxEditor = Nothing
        End If

        If _EditorHost IsNot Nothing Then
            EditorHostGrid.Children.Remove(_EditorHost)
            _EditorHost.Child = Nothing
            _EditorHost = Nothing
        End If


        ' Cleared through the property so PeakFile and HasPeakFile change notifications are
        ' raised.
        PeakFile = Nothing

        ' The command editor is disposed but the field keeps its reference.
        _MediaCommandEditor?.Dispose()
    End Sub

    Public Property PreviousMediaItemCommand() As DelegateCommand
        Get
            Return _PreviousMediaItemCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _PreviousMediaItemCommand = value
        End Set
    End Property

    Private Function CanMoveToPreviousMediaItem() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _MyriadDatabase?.Media Is Nothing Then Return False

        ' With an id list, moving back is allowed when the current id is past the first entry:
        ' list [5, 9, 12] with current 9 gives index 1, so True; current 5 gives 0, so False.
        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            Return MediaItemIdsList.IndexOf(_MediaItem.MediaId) > 0
        End If

        ' Without a list, the database is asked whether the id one below the current one exists.
        Dim prevId = _MediaItem.MediaId - 1
        Return _MyriadDatabase.Media.IsMediaIdValid(prevId)

    End Function

    Public Property NextMediaItemCommand() As DelegateCommand
        Get
            Return _NextMediaItemCommand
        End Get
        Set(ByVal value As DelegateCommand)
            _NextMediaItemCommand = value
        End Set
    End Property

    Private Function CanMoveToNextMediaItem() As Boolean
        If _MediaItem Is Nothing Then Return False
        If _MyriadDatabase?.Media Is Nothing Then Return False

        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            ' With list [5, 9, 12], current 12 has index 2, which is not below Count - 1 = 2, so
            ' moving forward is refused.
            Return MediaItemIdsList.IndexOf(_MediaItem.MediaId) < MediaItemIdsList.Count - 1
        End If

        ' Without a list, the id one above the current one is checked against the database.
        Dim nextId = _MediaItem.MediaId + 1
        Return _MyriadDatabase.Media.IsMediaIdValid(nextId)

    End Function

    Public Sub SetSelection(startTime As TimeSpan, duration As TimeSpan) Implements IJogable.SetSelection
        ' A negative duration or no loaded item is ignored; in any mode other than the two below
        ' nothing happens.
        If duration < TimeSpan.Zero OrElse _MediaItem Is Nothing Then Return

        If _OpenEditorMode = EditMediaTypeEnum.AudioEditor Then
            With _AxEditor.Editor
                .Position.Selected = True
                ' The audio editor works in samples, so start and end times are each converted,
                ' with the end taken as start plus duration.
                .Position.StartSelect = _AxEditor.GetSamplesFromTime(startTime)
                .Position.EndSelect = _AxEditor.GetSamplesFromTime(startTime + duration)
            End With
        ElseIf _OpenEditorMode = EditMediaTypeEnum.Waveform Then
            ' Dispatcher.Invoke runs the waveform update synchronously on the view's thread, so
            ' the call can come from another thread.
            WaveformDisplayView.Dispatcher.Invoke(Sub() WaveformDisplayView.SetSelectedItem(startTime, duration))
        End If

    End Sub

    Public Property HasMediaSelection As Boolean
        Get
            Return _HasMediaSelection
        End Get
        Private Set(value As Boolean)
            If Not _HasMediaSelection.Equals(value) Then
                _HasMediaSelection = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raises start, length and end notifications, flags a selection only when length is above
    ''' zero, and refreshes the loop and now-playing commands that depend on it.
    ''' </summary>
    Private Sub SetSelectionProperties(startTime As TimeSpan, length As TimeSpan)
        _SelectedStartTime = startTime
        NotifyPropertyChanged(NameOf(SelectedStartTime))

        _SelectedLength = length
        NotifyPropertyChanged(NameOf(SelectedLength))

        NotifyPropertyChanged(NameOf(SelectedEndTime))

        HasMediaSelection = length > TimeSpan.Zero

        AddLoopCommand.RaiseCanExecuteChanged()
        AddNowPlayingItemCommand.RaiseCanExecuteChanged()
    End Sub

    Public ReadOnly Property SelectedStartTime As TimeSpan
        Get
            Return _SelectedStartTime
        End Get
    End Property

    Public ReadOnly Property SelectedLength As TimeSpan
        Get
            Return _SelectedLength
        End Get
    End Property

    Public ReadOnly Property SelectedEndTime As TimeSpan
        Get
            ' Derived on each read, so a 2 s start with a 3 s length reports 5 s.
            Return _SelectedStartTime + _SelectedLength
        End Get
    End Property

    ''' <summary>
    ''' Start and end are each passed through ToRange against MediaLength and the length is rebuilt
    ''' from them; for a 0–60 s item, start 55 s with length 10 s gives end 65 s brought to 60 s, so
    ''' length 5 s.
    ''' </summary>
    Private Sub LimitSelectionToMediaLength()
        ' The selection start time.
        ' Set the selection start time to within the media length.
        Dim limitedStartTime = _SelectedStartTime.ToRange(MediaItem.MediaLength.Start, MediaItem.MediaLength.End)

        Dim limitedLength = (_SelectedStartTime + _SelectedLength).ToRange(MediaItem.MediaLength.Start, MediaItem.MediaLength.End) - limitedStartTime

        ' Pushed back through SetSelection, which drops the request when the rebuilt length is
        ' negative.
        SetSelection(limitedStartTime, limitedLength)

    End Sub


    Public Property CurrentPosition As TimeSpan
        Get
            Return _CurrentPosition
        End Get
        Private Set(ByVal value As TimeSpan)
            If Not _CurrentPosition.Equals(value) Then
                _CurrentPosition = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Public Property CurrentPositionProgress As Single
        Get
            Return _CurrentPositionProgress
        End Get
        Set(ByVal value As Single)
            If Not _CurrentPositionProgress.Equals(value) Then
                _CurrentPositionProgress = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Public Property CurrentPositionSection As MediaPlayerState.CurrentSectionEnum
        Get
            Return _CurrentPositionSection
        End Get
        Private Set(ByVal value As MediaPlayerState.CurrentSectionEnum)
            If Not _CurrentPositionSection.Equals(value) Then
                _CurrentPositionSection = value
                NotifyPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the active view's selection back into the window's properties, then refreshes zoom
    ''' buttons and the audio editor action command.
    ''' </summary>
    Public Sub WaveHighlightChanged()

        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Waveform
                Dim selectedStartTime = TimeSpan.Zero
                Dim selectedLength = TimeSpan.Zero

                If WaveformDisplayView.PeakFile IsNot Nothing Then
                    selectedStartTime = WaveformDisplayView.HighlightStartTime
                    selectedLength = WaveformDisplayView.HighlightLength

                    ' If the selection is less than 10 ms, set it to zero.
                    If selectedLength < TimeSpan.FromSeconds(0.01) Then
                        selectedLength = TimeSpan.Zero
                    End If
                Else
                    ' No media.
                    If _Player.State.Status <> MediaPlayerState.StatusEnum.Open Then
                        selectedStartTime = _Player.State.PlayedTimeActual
                    End If
                End If

                SetSelectionProperties(selectedStartTime, selectedLength)


            Case EditMediaTypeEnum.AudioEditor
                With _AxEditor.Editor.Position
                    ' Without an active range the start is the editor cursor and the length zero.
                    Dim selectedStartTime = _AxEditor.GetTimeFromSamples(.CurrentPosition)
                    Dim selectedLength = TimeSpan.Zero

                    ' A range counts only when it is flagged selected and its ends differ; its
                    ' length is converted from the sample difference.
                    If .Selected And (.StartSelect <> .EndSelect) Then
                        selectedStartTime = _AxEditor.GetTimeFromSamples(.StartSelect)
                        selectedLength = _AxEditor.GetTimeFromSamples(.EndSelect - .StartSelect)
                    End If

                    SetSelectionProperties(selectedStartTime, selectedLength)
                End With

            Case Else
                ' While the player reports Open the selection properties are left untouched in
                ' this mode.
                If _Player.State.Status <> MediaPlayerState.StatusEnum.Open Then
                    SetSelectionProperties(_Player.State.PlayedTimeActual, TimeSpan.Zero)
                End If
        End Select

        UpdateZoomButtons()

        ' BeginInvoke queues the command refresh on the application dispatcher, so it runs after
        ' this method returns.
        Application.Current.Dispatcher.BeginInvoke(Sub()
                                                       AudioEditorActionCommand.RaiseCanExecuteChanged()
                                                   End Sub)

    End Sub

    Public Sub AudioSelectAll()

        ' Selects from zero to the item's total length through the same SetSelection path as other
        ' callers.
        SetSelection(TimeSpan.Zero, _MediaItem.TotalLength)

    End Sub


#Region "Audio Edits"

    ''' <summary>
    ''' Copy events drive the progress bar: start and scan start show the description, progress
    ''' events update the percentage, and the end passes an empty description.
    ''' </summary>
    Private WithEvents _CopyAudioFile As CopyAudioFileNAudio

    Private Sub _CopyAudio_AddAudioEnd() _
        Handles _CopyAudioFile.AddAudioEndEvent

        DisplayProgressBar("")
    End Sub

    ''' <summary>
    ''' Add audio is reporting progress.
    ''' </summary>
    Private Sub _CopyAudioFile_AddAudioProgress(ByVal sender As Object, _
        ByVal e As CopyAudioFileBase.ProgressCancelEventArgs) _
        Handles _CopyAudioFile.AddAudioProgressEvent

        ' Add and scan progress both write the same percentage, so the bar restarts between the
        ' two phases.
        Progress.CurrentActionProgress = e.ProgressPercentage
    End Sub

    Private Sub _CopyAudioFile_AddAudioStart(ByVal sender As Object, _
        ByVal e As CancelEventArgs) _
        Handles _CopyAudioFile.AddAudioStartEvent

        DisplayProgressBar(_CopyAudioFile.CopyDescription)
    End Sub

    Private Sub _CopyAudioFile_ScanAudioProgress(ByVal sender As Object, _
        ByVal e As CopyAudioFileBase.ProgressCancelEventArgs) _
        Handles _CopyAudioFile.ScanAudioProgressEvent

        Progress.CurrentActionProgress = e.ProgressPercentage
    End Sub

    Private Sub _CopyAudio_ScanAudioStart(ByVal sender As Object, _
        ByVal e As CancelEventArgs) _
        Handles _CopyAudioFile.ScanAudioStartEvent

        ' The scan phase is told apart from the add phase only by the " (Scan)" suffix.
        DisplayProgressBar(_CopyAudioFile.CopyDescription & " (Scan)")
    End Sub

#End Region

    ''' <summary>
    ''' Peak file (for the audio file that is being edited or written to).
    ''' </summary>
    Private WithEvents _PeakFile As PeakFile

    Public Property PeakFile As PeakFile
        Get
            Return _PeakFile
        End Get
        Private Set(value As PeakFile)
            ' Notifies for both PeakFile and HasPeakFile; when the field is Nothing, any
            ' assignment notifies, including Nothing again.
            If _PeakFile Is Nothing OrElse Not _PeakFile.Equals(value) Then
                _PeakFile = value
                NotifyPropertyChanged()
                NotifyPropertyChanged(NameOf(HasPeakFile))
            End If
        End Set
    End Property

    Public ReadOnly Property HasPeakFile As Boolean
        Get
            Return _PeakFile IsNot Nothing
        End Get
    End Property

    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Private Set(ByVal value As Boolean)
            If _IsEdited.Equals(value) = False Then
                _IsEdited = value
                ' The view model is kept in step before the save commands are re-queried on the
                ' dispatcher.
                _ViewModel.IsEdited = value

                Application.Current.Dispatcher.BeginInvoke(Sub()
                                                               SaveCloseCommand.RaiseCanExecuteChanged()
                                                               SaveMediaItemCommand.RaiseCanExecuteChanged()
                                                           End Sub)

                NotifyPropertyChanged()
            End If
        End Set
    End Property

    Public Property IsAudioEdited As Boolean
        Get
            Return _IsAudioEdited
        End Get
        Private Set(value As Boolean)
            If _IsAudioEdited.Equals(value) = False Then
                _IsAudioEdited = value

                NotifyPropertyChanged()

                ' Setting True also marks the window edited; setting False leaves IsEdited as it
                ' is, which is why ClearEdits resets both.
                If value = True Then
                    IsEdited = True
                End If
            End If
        End Set
    End Property

    Public Sub SetTextEdited()
        ' Text changes set only the general flag, leaving IsAudioEdited unchanged.
        IsEdited = True
    End Sub

    Public Sub SetAudioEdited()
        IsEdited = True
        IsAudioEdited = True
    End Sub

    Public Sub ClearEdits()
        Debug()
        IsEdited = False
        IsAudioEdited = False
    End Sub

    Public Sub AudioCut()
        SetEditorDoingAction()
        ' The item is marked audio-edited before the cut runs, and Cut is synchronous, so the
        ' progress bar is hidden only once it finishes.
        SetAudioEdited()
        DisplayProgressBar(PlayoutStringResources.CuttingEllipsisText)

        _AxEditor.Editor.Cut()

        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioCopy()
        ' Copying leaves the audio unchanged, so no edit flag is set.
        SetEditorDoingAction()
        DisplayProgressBar(PlayoutStringResources.CopyingEllipsisText)

        _AxEditor.Editor.Copy()

        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioPaste()
        ' A zero or negative length for the editor's temp file is taken as nothing to paste; the
        ' method returns before any flags or progress are set.
        If GetFileLength(_AxEditor.Editor.TempFileName) <= 0 Then
            MsgBox(PlayoutStringResources.NothingOnTheClipboardToPasteText, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        With _AxEditor.Editor
            SetEditorDoingAction()
            SetAudioEdited()
            DisplayProgressBar(PlayoutStringResources.PastingEllipsisText)

            ' Use begin-end operations to improve the performance of the audio editor ActiveX.
            .BeginOperations()

            .Paste()

            .EndOperations()

            ' Markers are refreshed only after EndOperations, once the batched paste has
            ' completed.
            UpdateMarkers()
            HideProgressBar()
        End With

        ClearEditorDoingAction()
    End Sub

End Class

' ReSharper restore UnusedParameter.Local
' ReSharper restore UseNullPropagation

' Keeps a window's custom-field edits, audio device setup, embedded audio editor, selection state
' and peak-file state in step with its bindings. Custom field values flow from the observable
' display collection into _MediaItem.CustomFields. Selections go out through SetSelection to
' either the ActiveX editor (in samples) or the waveform display. WaveHighlightChanged reads them
' back and publishes them through SetSelectionProperties, which raises the change notifications
' and refreshes command availability. SetupMediaDevices reads _AxEditor.Editor, so
' LoadEditorControl has to have created the editor first; the Unloaded handler tears that editor
' and its host down again.
Imports System.CodeDom
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Smx6
Imports Telerik.Windows.Controls


Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged, IJogable

#Region "Custom Fields"
    ''' <summary>
    ''' Declared WithEvents so the two handlers below see every collection and item change raised by
    ''' the bound custom-field list.
    ''' </summary>
    Private WithEvents _CustomFieldsDisplay As TrulyObservableCollection(Of SmoothEditCustomFieldClass)

    ''' <summary>
    ''' Only Replace actions are written back, keyed by the integer value of each field's FieldType;
    ''' Add, Remove, Move and Reset actions leave _MediaItem.CustomFields untouched, and nothing is
    ''' written while no media item is loaded.
    ''' </summary>
    Private Sub _CustomFieldsDisplay_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _CustomFieldsDisplay.CollectionChanged
        If _MediaItem IsNot Nothing Then
            If e.Action = NotifyCollectionChangedAction.Replace Then
                For Each changedCustomField As SmoothEditCustomFieldClass In e.NewItems
                    ' Overwrites an existing key and adds a missing one, so Add is never reached
                    ' for a key already in the dictionary.
                    If _MediaItem.CustomFields.ContainsKey(CInt(changedCustomField.FieldType.FieldType)) Then
                        _MediaItem.CustomFields(CInt(changedCustomField.FieldType.FieldType)) = changedCustomField.Value
                    Else
                        _MediaItem.CustomFields.Add(CInt(changedCustomField.FieldType.FieldType), changedCustomField.Value)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any property change from an item marks the window as edited; copying the value into the
    ''' media item is left to the collection handler above.
    ''' </summary>
    Private Sub _CustomFieldsDisplay_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _CustomFieldsDisplay.ItemPropertyChangedEvent
        IsEdited = True
    End Sub

    Public Property CustomFieldsDisplay As TrulyObservableCollection(Of SmoothEditCustomFieldClass)
        Get
            ' While no database is attached the getter hands bindings Nothing, even if the backing
            ' collection holds items.
            If _MyriadDatabase Is Nothing Then
                Return Nothing
            Else
                Return _CustomFieldsDisplay
            End If
        End Get
        Private Set(Value As TrulyObservableCollection(Of SmoothEditCustomFieldClass))
            ' Notifies only when the instance differs by Equals; assigning Nothing while the field
            ' is already Nothing still notifies.
            If _CustomFieldsDisplay Is Nothing OrElse Not _CustomFieldsDisplay.Equals(Value) Then
                _CustomFieldsDisplay = Value
                NotifyPropertyChanged(NameOf(CustomFieldsDisplay))
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Maps the configured record and edit devices onto the editor's device numbers, chooses its
    ''' temporary directory, then initialises the edit player.
    ''' </summary>
    Private Sub SetupMediaDevices()
        _MediaDevices = My.Application.MediaEngine.Settings.MediaDevices
        Dim smoothStreamSettings As MyriadSmoothStreamSettings = My.Application.MediaEngine.Settings.SmoothStream
        With _AxEditor.Editor
            Debug.Append($"Settings Devices to {_MediaDevices.RecordAudioUid}, {_MediaDevices.EditAudioUid}")
            Dim InNum = SmoothStreamMethods.GetWaveInDeviceIdFromCaptureUid(_MediaDevices.RecordAudioUid)
            ' The editor numbers devices one above the wave-in id, so id 0 becomes 1 and an id of
            ' -1 becomes 0.
            .DeviceInput.Num = CShort(InNum + 1)

            Dim SMXOutNum = SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(_MediaDevices.EditAudioUid)
            ' Ids of 1000 or more are folded by integer division, e.g. 1203 gives (1203 - 1000) \
            ' 100 = 2, before being matched against the render devices' wave ids.
            If SMXOutNum >= 1000 Then
                SMXOutNum = (SMXOutNum - 1000) \ 100
            End If

            ' When no render devices are enumerated, DeviceOutput.Num keeps whatever value it
            ' already had.
            If SmxDeviceEnumerator.RenderDevices IsNot Nothing AndAlso
                SmxDeviceEnumerator.RenderDevices.Count > 0 Then
                Dim renderDevice = (From device As SmxDeviceInfo In SmxDeviceEnumerator.RenderDevices
                                    Where device.WaveDeviceId = SMXOutNum).FirstOrDefault
                If renderDevice IsNot Nothing Then
                    ' Same one-above offset as the input; when no device matches, 0 is written
                    ' instead.
                    .DeviceOutput.Num = CShort(renderDevice.WaveDeviceId + 1)
                Else
                    .DeviceOutput.Num = 0
                End If
            End If

            Dim newTempPath As String = Path.GetTempPath
            ' Precedence is the override path, then the configured path when its flag is set, then
            ' the system temp path; a Nothing override compares equal to "" and so is skipped.
            If _TemporaryPathOverride > "" Then
                newTempPath = _TemporaryPathOverride
            Else
                If My.Application.PlayoutSettings.AudioEditor.UseTemporaryFilesPath Then
                    newTempPath = My.Application.PlayoutSettings.AudioEditor.TemporaryFilesPath
                End If
            End If
            ' Guarantees a trailing backslash, e.g. "C:\Temp" becomes "C:\Temp\".
            If newTempPath.LastOrDefault <> "\" Then
                newTempPath &= "\"
            End If
            Debug.Append($"Setting Temporary Directory to {newTempPath}")
            .TempDirectory = newTempPath
        End With

        ' The player receives the unfolded id straight from GetSMXRenderDeviceIdFromUid, not the
        ' folded SMXOutNum used for the editor.
        Dim playerSettings As New PlayerSettings(MediaDeviceTypeEnum.Wasapi,
                                                 _MediaDevices.EditAudioUid,
                                                 SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(_MediaDevices.EditAudioUid),
                                                 "Edit")


        _Player.InitialisePlayer(-1, playerSettings, MediaContentTypesEnum.Audio, 100, smoothStreamSettings)
        ' Set after InitialisePlayer, together with the location resolver delegate.
        _Player.AutoCloseAtEnd = False
        _Player.ResolveMediaLocationAsync = AddressOf ResolveMediaLocationAsync
    End Sub


#Region "Media Editor"

    ''' <summary>
    ''' On losing focus, sets the activated line to Deactivated and the deactivated line to
    ''' Activated, both under the same key and with a one-second time span.
    ''' </summary>
    Private Sub SmoothEditWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        If _HardwareManager IsNot Nothing Then
            _HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(MediaEditorStatus.EditActivated, HardwareLineStateEnum.Deactivated, TimeSpan.FromSeconds(1), "SmoothEditActivated")
            _HardwareManager.SetHardwareStatusLines(Of MediaEditorStatus)(MediaEditorStatus.EditDeactivated, HardwareLineStateEnum.Activated, TimeSpan.FromSeconds(1), "SmoothEditActivated")
        End If
    End Sub

    Public Property MediaCommandEditor As MediaCommandEditor
        Get
            Return _MediaCommandEditor
        End Get
        Set(value As MediaCommandEditor)
            ' Notifies only on a change of instance, the same pattern as the other setters here.
            If _MediaCommandEditor Is Nothing OrElse Not _MediaCommandEditor.Equals(value) Then
                _MediaCommandEditor = value
                NotifyPropertyChanged(NameOf(MediaCommandEditor))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Mirrors the code editor's text into CommandTextBox.
    ''' </summary>
    Private Sub OnMonacoEditorTextChanged(text As String)
        CommandTextBox.Text = text
    End Sub

    ''' <summary>
    ''' Creates the Windows Forms host and the ActiveX editor only once, but re-applies the colour
    ''' block on every call, so calling it again picks up the current theme.
    ''' </summary>
    Private Sub LoadEditorControl()
        If _EditorHost Is Nothing Then
            _EditorHost = New System.Windows.Forms.Integration.WindowsFormsHost()
        End If

        If _AxEditor Is Nothing Then
            _AxEditor = New GaldeLio.MyriadAXWrappers.PSQAudioEditorAx()

            With _AxEditor.Editor
                .ScaleX.Type = 2
                .ScaleX.Grid = False
                .ScaleY.Type = 3
                .ScaleY.Grid = False
                Debug.Append($"Disabling Mouse Marker Events")
                'Disable ALL marker events.
                .MarkerMouseEventEnabled = False
                Debug.Append($"Setting Transform Parameters")
                .Transform.SmoothEnabled = True
                .Transform.SmoothTime = 3
            End With

            _EditorHost.Child = _AxEditor
            EditorHostGrid.Children.Add(_EditorHost)
        End If

        If _AxEditor IsNot Nothing Then
            With _AxEditor.Editor.Colors
                .PlayCursor = 0
                .Cursor = 0
                ' Waveform colours depend on the theme; the selected waveform colours below are
                ' the same for both themes.
                If TelerikMethods.Current.IsDarkTheme Then
                    .DigitalWaveform = &H998877
                    .AnalogWaveform = &H998877
                Else
                    .DigitalWaveform = &HFF9BA3
                    .AnalogWaveform = &HFF9BA3
                End If
                ' Cursor, font and background colours come from the Office2019 palette through
                ' ToRgb.
                .Cursor = HelperWpf.ToRgb(Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)
                .PlayCursor = HelperWpf.ToRgb(Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)
                .SelectDigitalWaveform = &HFFFFFF
                .SelectAnalogWaveform = &HFFFFFF
                .Background = HelperWpf.ToRgb(Telerik.Windows.Controls.Office2019Palette.Palette.MainBackgroundColor)
                .Scales = HelperWpf.ToRgb(Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor)
                .Font = HelperWpf.ToRgb(Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)
                ' The selection background is the only colour here converted with ToRgbReversed.
                .SelectBackground = HelperWpf.ToRgbReversed(Telerik.Windows.Controls.Office2019Palette.Palette.AccentBackgroundColor)
                .RangeMarkerBackground = &HFFB0B0
            End With


        End If
    End Sub


    Public Property CloseDelegate As HandleCloseDelegate


    ''' <summary>
    ''' For audio and video items only, clears the temporary-file attribute on the media file and,
    ''' when a peak filename is returned, on its peak file too.
    ''' </summary>
    Private Sub ClearMediaItemTempAttribute()
        If _MediaItem IsNot Nothing Then
            With _MediaItem
                Select Case .ContentType
                    Case MediaContentTypesEnum.Audio, MediaContentTypesEnum.Video
                        GeneralEx.ClearTemporaryFileAttribute(.MediaLocation)
                        Dim PeakFilename As String = PeakFile.GetPeakFilename(.MediaLocation)
                        If PeakFilename > "" Then
                            GeneralEx.ClearTemporaryFileAttribute(PeakFilename)
                        End If
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Closes the editor if it is still open, disposes the inner editor before its wrapper, then
    ''' removes the host from the grid and detaches its child.
    ''' </summary>
    Private Sub SmoothEditWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded

        If _ExternalEditorProcess IsNot Nothing Then
            _ExternalEditorProcess = Nothing
        End If

        If _AxEditor IsNot Nothing Then
            If _AxEditor.Status <> MyriadAXWrappers.PSQAudioEditorAx.PSQAudioEditorStatus.Closed Then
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

        ' Going through the PeakFile property also raises the PeakFile and HasPeakFile
        ' notifications.
        PeakFile = Nothing

        _MediaCommandEditor?.Dispose()

    End Sub

    Public Property PreviousMediaItemCommand As Prism.Commands.DelegateCommand

    ''' <summary>
    ''' With an id list, moving back is allowed only when the current id sits past index 0; an id
    ''' missing from the list gives IndexOf -1 and so False.
    ''' </summary>
    Private Function CanMoveToPreviousMediaItem() As Boolean
        If _MediaItem Is Nothing Then
            Return False
        End If

        If _MyriadDatabase?.Media Is Nothing Then
            Return False
        End If

        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            Return (MediaItemIdsList.IndexOf(_MediaItem.MediaId) > 0)
        Else
            ' Without a list, the previous item is the numeric id minus one, e.g. id 57 checks 56.
            Dim NewMediaId As Integer = _MediaItem.MediaId - 1
            Return _MyriadDatabase.Media.IsMediaIdValid(NewMediaId)
        End If
    End Function


    Public Property NextMediaItemCommand As Prism.Commands.DelegateCommand

    Private Function CanMoveToNextMediaItem() As Boolean
        If _MediaItem Is Nothing Then
            Return False
        End If

        If _MyriadDatabase?.Media Is Nothing Then
            Return False
        End If

        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            ' E.g. a list of 3 ids with the current one at index 2 gives 2 < 2, which is False; an
            ' id missing from the list gives -1 < 2, which is True.
            Return MediaItemIdsList.IndexOf(_MediaItem.MediaId) < MediaItemIdsList.Count - 1
        Else
            Dim NewMediaId As Integer = _MediaItem.MediaId + 1
            Return _MyriadDatabase.Media.IsMediaIdValid(NewMediaId)
        End If
    End Function

#Region "Audio Editor"

    ''' <summary>
    ''' Negative durations are ignored while zero is accepted; modes other than SmoothEdit and
    ''' Display do nothing.
    ''' </summary>
    Public Sub SetSelection(startTime As TimeSpan, duration As TimeSpan)
        If duration < TimeSpan.Zero Then Exit Sub
        If _MediaItem Is Nothing Then Exit Sub
        If _OpenEditorMode = EditMediaTypeEnum.SmoothEdit Then
            Dim audioEditor = _AxEditor.Editor
            audioEditor.Position.Selected = True
            audioEditor.Position.StartSelect = _AxEditor.GetSamplesFromTime(startTime)
            ' The end is start plus duration converted to samples, e.g. start 10 s and duration 5
            ' s mark samples up to 15 s.
            audioEditor.Position.EndSelect = _AxEditor.GetSamplesFromTime(startTime + duration)
        ElseIf _OpenEditorMode = EditMediaTypeEnum.Display Then
            With WaveFormDisplay
                ' The highlight is applied through the display's Dispatcher, so this method can be
                ' called from another thread.
                .Dispatcher.Invoke(Sub() .HighlightRange(startTime, duration))
            End With
        End If
    End Sub

    Public Property HasMediaSelection As Boolean
        Get
            Return _HasMediaSelection
        End Get
        Private Set(value As Boolean)
            If Not _HasMediaSelection.Equals(value) Then
                _HasMediaSelection = value
                NotifyPropertyChanged(NameOf(HasMediaSelection))
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stores both fields before raising the notifications, and notifies SelectedEndTime as well
    ''' because it is derived from them; HasMediaSelection is True only for a positive length.
    ''' </summary>
    Private Sub SetSelectionProperties(startTime As TimeSpan, length As TimeSpan)
        _SelectedStartTime = startTime
        NotifyPropertyChanged(NameOf(SelectedStartTime))
        _SelectedLength = length
        NotifyPropertyChanged(NameOf(SelectedLength))
        NotifyPropertyChanged(NameOf(SelectedEndTime))
        HasMediaSelection = length > TimeSpan.Zero
        ' The loop and now-playing commands depend on the selection, so their availability is
        ' refreshed here.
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
            ' E.g. a start of 12 s with a length of 3 s gives 15 s.
            Return _SelectedStartTime + _SelectedLength
        End Get
    End Property

#End Region


#End Region

#Region "Smooth Edit Player"

    Public Property CurrentPosition As TimeSpan
        Private Set(value As TimeSpan)
            If Not _CurrentPosition.Equals(value) Then
                _CurrentPosition = value
                NotifyPropertyChanged((NameOf(CurrentPosition)))
            End If
        End Set
        Get
            Return _CurrentPosition
        End Get
    End Property

    Public Property CurrentPositionProgress As Single
        Get
            Return _CurrentPositionProgress
        End Get
        Set(Value As Single)
            If Not _CurrentPositionProgress.Equals(Value) Then
                _CurrentPositionProgress = Value
                NotifyPropertyChanged(NameOf(CurrentPositionProgress))
            End If
        End Set
    End Property

    Public Property CurrentPositionSection As MediaPlayerState.CurrentSectionEnum
        Private Set(Value As MediaPlayerState.CurrentSectionEnum)
            If Not _CurrentPositionSection.Equals(Value) Then
                _CurrentPositionSection = Value
                NotifyPropertyChanged(NameOf(CurrentPositionSection))
            End If
        End Set
        Get
            Return _CurrentPositionSection
        End Get
    End Property

    ''' <summary>
    ''' Reads the current selection or cursor from whichever view is active, publishes it through
    ''' SetSelectionProperties, then updates the zoom buttons and command availability.
    ''' </summary>
    Public Sub WaveHighlightChanged()
        Dim startHighlight As TimeSpan
        Dim lengthHighlight As TimeSpan
        Select Case _OpenEditorMode
            Case EditMediaTypeEnum.Display
                Dim currentHighlightStartTime As TimeSpan = TimeSpan.Zero
                Dim currentHighlightLength As TimeSpan = TimeSpan.Zero
                If WaveFormDisplay.PeakFile IsNot Nothing Then
                    currentHighlightStartTime = WaveFormDisplay.HighlightStartTime
                    currentHighlightLength = WaveFormDisplay.HighlightLength
                    ' Highlights shorter than 10 ms count as no selection, leaving just the start
                    ' position.
                    If currentHighlightLength < TimeSpan.FromSeconds(0.01) Then
                        currentHighlightLength = TimeSpan.Zero
                    End If
                Else
                    ' Without a peak file there is no highlight, so the played position is used
                    ' while playing; when stopped the start stays zero.
                    If _Player.State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                        currentHighlightStartTime = _Player.State.PlayedTimeActual
                    End If
                End If
                SetSelectionProperties(currentHighlightStartTime, currentHighlightLength)
            Case EditMediaTypeEnum.SmoothEdit
                With _AxEditor.Editor.Position
                    'Need to translate things from the AXControl.
                    startHighlight = _AxEditor.GetTimeFromSamples(.CurrentPosition)
                    lengthHighlight = TimeSpan.Zero
                    ' A range is reported only when the Selected flag is set and the range has
                    ' width; otherwise the caret position is reported with zero length.
                    If (.Selected = True) And (.StartSelect <> .EndSelect) Then
                        startHighlight = _AxEditor.GetTimeFromSamples(.StartSelect)
                        ' The length is converted from the sample difference, e.g. a selection
                        ' from 44100 to 132300 samples becomes the time span for 88200 samples.
                        lengthHighlight = _AxEditor.GetTimeFromSamples(.EndSelect - .StartSelect)
                    End If
                    SetSelectionProperties(startHighlight, lengthHighlight)
                End With
            Case Else
                ' When stopped in these modes, the previous selection values stay as they were.
                If _Player.State.Status <> MediaPlayerState.StatusEnum.Stopped Then
                    SetSelectionProperties(_Player.State.PlayedTimeActual, TimeSpan.Zero)
                End If
        End Select
        UpdateZoomButtons()
        ' Queued asynchronously on the UI thread, so the command refresh runs after this method
        ' returns.
        Application.Current.Dispatcher.BeginInvoke(Sub()
                                                       AudioEditorActionCommand.RaiseCanExecuteChanged()
                                                   End Sub)
    End Sub

    Public Sub AudioSelectAll()
        ' Selects from zero for the item's full TotalLength through the normal mode-dependent
        ' path.
        SetSelection(TimeSpan.Zero, _MediaItem.TotalLength)
    End Sub

#End Region

#Region "Copy Audio"

    Private Sub _CopyAudio_AddAudioEnd() Handles _CopyAudioFile.AddAudioEndEvent
        ' When adding ends, DisplayProgressBar is called with an empty description.
        DisplayProgressBar("")
    End Sub

    Private Sub _CopyAudioFile_AddAudioProgress(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs) Handles _CopyAudioFile.AddAudioProgressEvent
        ' The scan phase and the add phase both report into the same CurrentActionProgress value.
        Progress.CurrentActionProgress = e.ProgressPercentage
    End Sub

    Private Sub _CopyAudioFile_AddAudioStart(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _CopyAudioFile.AddAudioStartEvent
        DisplayProgressBar(_CopyAudioFile.CopyDescription)
    End Sub

    Private Sub _CopyAudioFile_ScanAudioProgress(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs) Handles _CopyAudioFile.ScanAudioProgressEvent
        Progress.CurrentActionProgress = e.ProgressPercentage
    End Sub

    Private Sub _CopyAudio_ScanAudioStart(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _CopyAudioFile.ScanAudioStartEvent
        ' The scan phase reuses the copy description with " (Scan)" appended.
        DisplayProgressBar(_CopyAudioFile.CopyDescription & " (Scan)")
    End Sub


#End Region

#Region "PeakFile"

    Private WithEvents _PeakFile As PeakFile

    Public Property PeakFile As PeakFile
        Get
            Return _PeakFile
        End Get
        Private Set(value As PeakFile)
            ' Notifies HasPeakFile as well because it is derived from the field; assigning Nothing
            ' while already Nothing still notifies.
            If _PeakFile Is Nothing OrElse Not _PeakFile.Equals(value) Then
                _PeakFile = value
                NotifyPropertyChanged((NameOf(PeakFile)))
                NotifyPropertyChanged(NameOf(HasPeakFile))
            End If
        End Set
    End Property

    Public ReadOnly Property HasPeakFile As Boolean
        Get
            Return _PeakFile IsNot Nothing
        End Get
    End Property


#End Region


End Class

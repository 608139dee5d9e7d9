' Adds the audio-edit, import and export actions to an edit window built around an embedded audio
' editor control. Each change to the audio marks the window dirty through SetAudioEdited, which
' also sets IsEdited, pushes the flag to the view model and re-queries the save commands. Editing
' actions are wrapped in SetEditorDoingAction/ClearEditorDoingAction and
' DisplayProgressBar/HideProgressBar, so the editor commands are re-queried and progress is shown
' while work runs. Exports branch on the open mode: a media item's selected range is copied from
' its file on disk, while a pad item is saved from the editor's buffer. Sending a section to the
' pad exports to a temporary WAV and then builds a new MediaItem around that file.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Microsoft.Win32
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

    ''' <summary>
    ''' Item being edited. Its MediaLocation is the source file for media-mode exports, and its
    ''' title, artists and description seed new pad clips.
    ''' </summary>
    Private WithEvents _MediaItem As MediaItem
    Private _MyriadDatabase As MyriadDatabase
    Private _CurrentUser As MyriadUser
    ''' <summary>
    ''' Chooses the export path in ExportSectionToAudioFile: Media copies from the item's file, Pad
    ''' saves the editor's own content.
    ''' </summary>
    Private _OpenEditorMode As EditMediaTypeEnum

    Private WithEvents _ViewModel As SmoothEditViewModel

    ''' <summary>
    ''' Embedded editor control. Every cut, copy, paste, mix, delete, undo and save goes through its
    ''' Editor object.
    ''' </summary>
    Private WithEvents _AxEditor As PSQAudioEditorAx

    ''' <summary>
    ''' Without a selection, export refuses to run. The stored start and length set the time range
    ''' copied in media-mode exports.
    ''' </summary>
    Private _HasMediaSelection As Boolean
    Private _SelectedStartTime As TimeSpan
    Private _SelectedLength As TimeSpan

    ''' <summary>
    ''' Audio edits also set the general edited flag, but text edits leave the audio flag alone.
    ''' </summary>
    Private _IsEdited As Boolean
    Private _IsAudioEdited As Boolean

#Region " Configurable UndoBuffer "

#Region " Clipboard "

    ''' <summary>
    ''' Set only while a media-mode export runs. It is created and then disposed in the same
    ''' Try/Finally, so it is Nothing at all other times.
    ''' </summary>
    Private WithEvents _CopyAudioFile As CopyAudioFileNAudio

#End Region ' CLipboard

#End Region ' Configurable Undo Buffer

#Region "Signals Dirty"

    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Private Set(value As Boolean)
            ' The setter acts only on a real change, so repeated SetAudioEdited calls raise no
            ' extra notifications and queue no extra dispatcher work.
            If _IsEdited.Equals(value) = False Then
                _IsEdited = value
                _ViewModel.IsEdited = value
                ' The CanExecute re-query is posted to the application dispatcher, so it runs on
                ' the UI thread whichever thread set the flag.
                Application.Current.Dispatcher.BeginInvoke(
                    Sub()
                        SaveCloseCommand.RaiseCanExecuteChanged()
                        SaveMediaItemCommand.RaiseCanExecuteChanged()
                    End Sub
                    )
                NotifyPropertyChanged("IsEdited")
            End If
        End Set
    End Property

    Public Property IsAudioEdited As Boolean
        Get
            Return _IsAudioEdited
        End Get
        Private Set(value As Boolean)
            ' Setting this true also sets IsEdited. Setting it false leaves IsEdited as it is,
            ' which is why ClearEdits resets both flags.
            If _IsAudioEdited.Equals(value) = False Then
                _IsAudioEdited = value
                NotifyPropertyChanged("IsAudioEdited")
                If value Then
                    IsEdited = True
                End If
            End If
        End Set
    End Property

    Public Sub SetTextEdited()
        IsEdited = True
    End Sub

    Public Sub SetAudioEdited()
        IsEdited = True
        IsAudioEdited = True
    End Sub

    Public Sub ClearEdits()
        EnterMethod()
        IsEdited = False
        IsAudioEdited = False
        ExitMethod()
    End Sub

#End Region

#Region " Audio Edit Actions "

    ''' <summary>
    ''' A cut changes the audio, so the window is marked dirty before the editor runs it.
    ''' </summary>
    Public Sub AudioCut()
        SetEditorDoingAction()
        SetAudioEdited()
        DisplayProgressBar("Cutting...")
        _AxEditor.Editor.Cut()
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    ''' <summary>
    ''' A copy leaves the audio unchanged, so unlike cut it does not mark the window edited.
    ''' </summary>
    Public Sub AudioCopy()
        SetEditorDoingAction()
        DisplayProgressBar("Copying...")
        _AxEditor.Editor.Copy()
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioPaste()
        ' The editor's temporary file serves as the clipboard. A reported length of zero or less
        ' means there is nothing to paste.
        If GetFileLength(_AxEditor.Editor.TempFileName) <= 0 Then
            MsgBox("There is nothing on the Clipboard to Paste!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        With _AxEditor.Editor
            SetEditorDoingAction()
            SetAudioEdited()
            DisplayProgressBar("Pasting...")

            ' BeginOperations/EndOperations group the paste. Markers are refreshed only after the
            ' group has ended.
            .BeginOperations()
            .Paste()
            .EndOperations()

            UpdateMarkers()
            HideProgressBar()
            ClearEditorDoingAction()
        End With
    End Sub

    Public Sub AudioMixPaste()
        If GetFileLength(_AxEditor.Editor.TempFileName) <= 0 Then
            MessageBox.Show("There is nothing on the clipboard to paste", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        ' When no user is logged in, both levels default to -6 dB. Stored preferences are clamped
        ' to -92..0 dB, so a stored -120 becomes -92 and a stored +3 becomes 0.
        Dim originalVolume As Double = -6
        Dim newAudioVolume As Double = -6
        If _CurrentUser IsNot Nothing Then
            originalVolume = _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6).ToRange(-92, 0)
            newAudioVolume = _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6).ToRange(-92, 0)
        End If

        Dim transformWindow As New SmoothEditTransformWindow With {.Owner = Me}
        ' If the dialog returns False, the paste is abandoned before the window is marked dirty or
        ' any preference is written. Otherwise the same two variables passed to the dialog are
        ' saved back to the user's preferences.
        If transformWindow.MixPaste(originalVolume, newAudioVolume) = False Then
            HideProgressBar()
            Exit Sub
        End If

        SetEditorDoingAction()
        SetAudioEdited()
        DisplayProgressBar("Mix Pasting..")

        If _CurrentUser IsNot Nothing Then
            _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB") = originalVolume
            _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB") = newAudioVolume
        End If

        With _AxEditor.Editor
            .BeginOperations()
            ' Mix takes percentage levels, so both decibel values are converted first.
            .Mix(MultimediaApi.ConvertDecibelsToPercentage(originalVolume), MultimediaApi.ConvertDecibelsToPercentage(newAudioVolume))
            .EndOperations()
        End With
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioDeleteSelection()
        SetEditorDoingAction()
        SetAudioEdited()
        ' DeleteAll stays True only if every channel has Operation set. If any channel lacks it,
        ' the selection is silenced instead of removed from all channels.
        Dim DeleteAll As Boolean = True
        With _AxEditor.Editor
            For i As Integer = 1 To .Channels.Count
                .Channels.Num = i
                If .Channels.Operation = False Then
                    DeleteAll = False
                    Exit For
                End If
            Next i
        End With

        DisplayProgressBar("Deleting...")

        With _AxEditor

            If DeleteAll Then
                .Editor.DeleteSelect()
            Else
                .Editor.Transform.Silence()
            End If
        End With

        HideProgressBar()

        ' If one sample or fewer is left after the change, the view zooms to the full extent.
        If _AxEditor.Editor.Position.TotalSamples <= 1 Then
            _AxEditor.Editor.ZoomFull()
        End If
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioTrimToSelection()
        SetEditorDoingAction()
        SetAudioEdited()
        DisplayProgressBar("Trimming to selection...")
        With _AxEditor
            .Editor.BeginOperations()
            'Get all the users selection
            Dim startTime As TimeSpan
            Dim length As TimeSpan
            ' The selection is copied into locals before the first SetSelection call replaces it.
            startTime = SelectedStartTime
            length = SelectedLength

            ' Remove everything before now
            .SetSelection(TimeSpan.Zero, startTime)
            ' The first delete removes everything from zero up to the selection start, so the kept
            ' section now begins at zero and ends at length.
            .Editor.DeleteSelect()

            ' Remove everything after now
            .SetSelection(length, MediaItem.TotalLength - length)
            ' The second selection starts where the kept section now ends and covers the
            ' remainder. For example, with 10 s kept, it starts at 10 s.
            .Editor.DeleteSelect()

            .Editor.EndOperations()

            'now Select everything
            .SelectAll()
        End With
        HideProgressBar()

        If _AxEditor.Editor.Position.TotalSamples <= 1 Then
            _AxEditor.Editor.ZoomFull()
        End If
        ClearEditorDoingAction()
    End Sub

    ''' <summary>
    ''' Undo neither marks the window dirty nor flags the editor as busy, but like Redo it refreshes
    ''' the times and buttons afterwards.
    ''' </summary>
    Public Sub AudioUndo()
        _AxEditor.Editor.Undo()
        CheckAndUpdateTimes(False)
        UpdateButtons()
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Redo reapplies a change, so unlike Undo it marks the audio edited.
    ''' </summary>
    Public Sub AudioRedo()
        SetEditorDoingAction()
        SetAudioEdited()
        _AxEditor.Editor.Redo()
        CheckAndUpdateTimes(False)
        UpdateButtons()
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

#End Region

#Region "Import/Export"

    Public Property ReplaceAudioCommand As DelegateCommand



    Public Property ImportFileCommand As DelegateCommand



    Public Property ExportTransportFileCommand As DelegateCommand



    Public Property ExportMediaFileCommand As DelegateCommand


    ''' <summary>
    ''' The filename is passed ByRef. If it is empty, a save dialog asks for it and the chosen path
    ''' is handed back through the parameter. True is returned only after a successful copy or save,
    ''' and every failure path hides the progress bar.
    ''' </summary>
    Private Function ExportSectionToAudioFile(Optional ByRef filename As String = "") As Boolean
        If _HasMediaSelection = False Then
            MessageBox.Show("You must select a section of audio to export", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If filename = "" Then
            Dim saveFileDialog As New SaveFileDialog

            Dim suggestedFilename = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")

            ' Configure the file save dialog
            saveFileDialog.FileName = suggestedFilename & ".wav"
            saveFileDialog.DefaultExt = "wav"
            saveFileDialog.FilterIndex = 0
            saveFileDialog.Filter = "WAV Files|*.wav"
            saveFileDialog.Title = "Export a WAVE File"
            saveFileDialog.OverwritePrompt = True
            saveFileDialog.CheckPathExists = True

            ' Call the ShowDialog method to show the save as dialog
            Try

                If saveFileDialog.ShowDialog(Me) <> True Then
                    HideProgressBar()
                    Return False
                End If

            Catch ex As Exception
                ReportError("displaying the 'Save as' dialog window to determine the location to Export the transport file to ", ex, False)
                HideProgressBar()
                Return False
            End Try

            Try

                ' The overwrite was already confirmed by the dialog's OverwritePrompt, so an
                ' existing file is deleted before exporting. A failed delete aborts the export.
                If File.Exists(saveFileDialog.FileName) Then
                    File.Delete(saveFileDialog.FileName)
                End If

                filename = saveFileDialog.FileName
            Catch ex As Exception
                ReportError(String.Format("removing the existing file '{0}' before exporting the audio section", saveFileDialog.FileName), ex, False)
                HideProgressBar()
                Return False
            End Try
            saveFileDialog = Nothing
        End If

        ' This catches an empty name, whether it came from the caller or from the dialog.
        If filename = "" Then
            HideProgressBar()
            Return False
        End If

        Using New WaitCursor

            DisplayProgressBar("Exporting..")

            Select Case _OpenEditorMode
                ' We are editing the media file
                Case EditMediaTypeEnum.Media
                    ' Media mode copies from the item's file at MediaLocation, not from the
                    ' editor. It stops if that file reports no length.
                    If GetFileLength(_MediaItem.MediaLocation) <= 0 Then
                        HideProgressBar()
                        Return False
                    End If
                    _CopyAudioFile = New CopyAudioFileNAudio
                    Try
                        With _CopyAudioFile

                            .CopyDescription = "Exporting Section..."

                            Dim CopyParams As New CopyAudioFileParams

                            ' A copy of the item's own format is used, with only the container
                            ' forced to WAV and the WAV format tag set to None.
                            CopyParams.DestinationFormat = _MediaItem.AudioFormat.GetCopy
                            With CopyParams.DestinationFormat
                                .FormatType = AudioFormat.FormatTypeEnum.Wav
                                .WavFormatTag = AudioFormat.WavFormatTagsEnum.None
                            End With

                            CopyParams.StartTime = _SelectedStartTime
                            ' The end is start plus length. For example, a 5 s start with a 12 s
                            ' length copies 5 s to 17 s.
                            CopyParams.EndTime = _SelectedStartTime + _SelectedLength


                            IsWorking = True
                            Try
                                If .CopyAudioFile(_MediaItem.MediaLocation, filename,
                                                  CopyParams, False) = CopyResultEnum.Success Then
                                    IsWorking = False
                                    HideProgressBar()
                                    Return True
                                End If
                                IsWorking = False
                                HideProgressBar()
                                Return False
                            Catch ex As Exception
                                ReportError("exporting the audio section to a file", ex, False)
                                IsWorking = False
                                HideProgressBar()
                                Return False
                            End Try
                        End With
                    Finally
                        ' The Finally block runs even after the Returns inside the Try, so the
                        ' copier is always disposed and cleared.
                        If Not (_CopyAudioFile Is Nothing) Then
                            _CopyAudioFile.Dispose()
                            _CopyAudioFile = Nothing
                        End If
                    End Try


                ' We are editing the Pad item
                Case EditMediaTypeEnum.Pad
                    IsWorking = True
                    ' Playback is stopped unless the control reports SoundReady, and then the
                    ' editor's content is saved as WAV. The Finally block refreshes the highlight
                    ' and clears the working state on both success and error.
                    If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.SoundReady Then
                        _AxEditor.Stop()
                    End If
                    Try
                        _AxEditor.Editor.Save(filename, True, LanviVia.FormatTypeConstants.feWAV)
                        Return True
                    Catch ex As Exception
                        ReportError(String.Format("Exporting the section of the media item to the file '{0}'", filename), ex, False)
                        Return False
                    Finally
                        WaveHighlightChanged()
                        IsWorking = False
                        HideProgressBar()
                    End Try


            End Select
            ' Reached only when the mode is neither Media nor Pad.
            HideProgressBar()
            Return False
        End Using

    End Function


    Public Property ExportSectionToMediaItemCommand As DelegateCommand


    Private Sub ExportSectionToMediaItem()

        ' The call is not awaited, so control returns as soon as the async method yields.
        ExportSectionToMediaItemAsync()

    End Sub


    Public Sub ExportSectionToPad()
        ' Exports into a temporary WAV. If the export fails or is cancelled, nothing is added to
        ' the pad.
        Dim filename As String = GetTempFilename("wav")
        If ExportSectionToAudioFile(filename) = False Then
            Exit Sub
        End If

        Dim clipItem As New MediaItem
        ' Reads the clip's own metadata from the exported file. Blank fields are then filled from
        ' the source item.
        clipItem.ReadFromFile(filename, True, False)
        ' The first artist of the source is copied only when the clip's subtitle is blank and the
        ' source has at least one artist.
        If String.IsNullOrWhiteSpace(clipItem.ItemSubTitle) And _MediaItem.Artists.Count > 0 Then
            clipItem.Artists.Add(New ArtistInfo(_MediaItem.Artists.First))
        End If
        If String.IsNullOrWhiteSpace(clipItem.ItemDescription) Then
            clipItem.ItemDescription = _MediaItem.ItemDescription
        End If

        Dim newTitle = clipItem.ItemTitle
        If newTitle = "" Then
            newTitle = _MediaItem.ItemTitle
        End If

        ' Clips within 0.01 s of the start are labelled "From Start", then clips within 0.01 s of
        ' the end are labelled "To End", and all others show their start time. For example, a
        ' 0.005 s start gives "Clip (From Start) " followed by the title.
        If _SelectedStartTime <= TimeSpan.FromSeconds(0.01) Then
            newTitle = "Clip (From Start) " & newTitle
        Else
            If SelectedEndTime >= _MediaItem.MediaLength.End - TimeSpan.FromSeconds(0.01) Then
                newTitle = "Clip (To End) " & newTitle
            Else
                newTitle = "Clip (From " & _SelectedStartTime.TrimmedTime(TrimTimeParts.HoursMinsSecs) & "s) " & newTitle
            End If
        End If


        Dim inputBoxParams As New GoodInputBoxParams With {
                .MaxAnswerLength = 250
            }

        Dim text As String = String.Format("What do you want to call this {0} second long clip?", clipItem.TotalLength.ToString("g"))

        ' If the name is cancelled, or the written clip has no length, control falls through so
        ' that the temporary file is deleted.
        If GoodInputbox.Show(text, newTitle, newTitle, "Send section to Pad", inputBoxParams) Then
            IsWorking = True
            clipItem.ItemTitle = newTitle
            clipItem.MediaId = -3
            clipItem.WriteToFile(clipItem.MediaLocation, False)
            If clipItem.MediaLength.HasLength Then
                My.Application.PadMediaListPlayer.MediaList.AddItem(clipItem)
                IsWorking = False
                Exit Sub
            End If
        End If

        ' A failure to delete the temporary file is ignored.
        Try
            File.Delete(filename)
        Catch ex As Exception

        End Try
        IsWorking = False

    End Sub

    ''' <summary>
    ''' With mixInsert True, the file is mixed in at user-chosen levels through MixFromFile.
    ''' Otherwise it is pasted in whole through PasteFromFile. An empty filename opens a file picker
    ''' first.
    ''' </summary>
    Public Sub AudioInsertFile(mixInsert As Boolean, Optional filename As String = "")
        DisplayProgressBar("Insert File..")
        If filename = "" Then
            Dim openFileDialog As New OpenFileDialog

            ' Configure the open file dialog
            openFileDialog.Filter = "All Audio Files (*.ogg;*.mp2;*.mp3;*.wav)|*.ogg;*.mp2;*.mp3;*.wav|All Files (*.*)|*.*"
            openFileDialog.FilterIndex = 0
            openFileDialog.Title = "Select the file that you want to insert into this audio:"
            openFileDialog.CheckFileExists = True
            openFileDialog.DefaultExt = ""
            openFileDialog.FileName = ""

            ' Call the ShowDialog method to show the open file dialog
            If openFileDialog.ShowDialog(Me) <> True Then
                HideProgressBar()
                Exit Sub
            End If
            filename = openFileDialog.FileName
            openFileDialog = Nothing
        End If

        ' Refuses a file that reports zero or negative length before any editing starts.
        If GetFileLength(filename) <= 0 Then
            HideProgressBar()
            MessageBox.Show(String.Format("The file you chose '{0}' cannot be found", filename), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        If mixInsert Then

            Dim originalVolume As Double = -6
            Dim newAudioVolume As Double = -6
            If _CurrentUser IsNot Nothing Then
                originalVolume = _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6).ToRange(-92, 0)
                newAudioVolume = _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6).ToRange(-92, 0)
            End If

            Dim transformWindow As New SmoothEditTransformWindow With {.Owner = Me}
            ' The same level defaults, clamping and preference write-back as AudioMixPaste apply.
            ' A cancelled dialog skips the mix and leaves the audio unedited.
            If transformWindow.MixPaste(originalVolume, newAudioVolume) Then
                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB") = originalVolume
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB") = newAudioVolume
                End If

                Using New WaitCursor
                    SetAudioEdited()
                    SetEditorDoingAction()
                    _AxEditor.Editor.MixFromFile(MultimediaApi.ConvertDecibelsToPercentage(originalVolume), filename, MultimediaApi.ConvertDecibelsToPercentage(newAudioVolume))
                    ClearEditorDoingAction()
                End Using
            End If

        Else

            Using New WaitCursor
                SetAudioEdited()
                SetEditorDoingAction()
                With _AxEditor.Editor
                    .BeginOperations()
                    .PasteFromFile(filename)
                    .EndOperations()
                    ClearEditorDoingAction()
                End With
            End Using
        End If
        ' This runs whether or not the mix dialog was confirmed. It gives an untitled item a title
        ' taken from the inserted file's name.
        If _MediaItem.ItemTitle = "" Then
            _MediaItem.ItemTitle = "Inserted from " & Path.GetFileNameWithoutExtension(filename)
        End If

        HideProgressBar()

    End Sub


#End Region

#Region " Audio Editor Actions "

    ''' <summary>
    ''' Raises the busy flag and posts a re-query of the three editor commands. The
    ''' null-conditionals skip the re-query when there is no Application or dispatcher.
    ''' </summary>
    Private Sub SetEditorDoingAction()
        _EditorDoingAction = True
        Application.Current?.Dispatcher?.BeginInvoke(
            Sub()
                AudioEditorActionCommand.RaiseCanExecuteChanged()
                ScanWaveformCommand.RaiseCanExecuteChanged()
                OpenFullEditCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' Mirrors SetEditorDoingAction, clearing the busy flag and re-querying the same three
    ''' commands.
    ''' </summary>
    Private Sub ClearEditorDoingAction()
        _EditorDoingAction = False
        Application.Current?.Dispatcher?.BeginInvoke(
                Sub()
                    AudioEditorActionCommand.RaiseCanExecuteChanged()
                    ScanWaveformCommand.RaiseCanExecuteChanged()
                    OpenFullEditCommand.RaiseCanExecuteChanged()
                End Sub)
    End Sub

    Public Property AudioEditorActionCommand As DelegateCommand(Of Nullable(Of SmoothEditAudioEditorActionEnum))

    ''' <summary>
    ''' Set and cleared in pairs around each editor action through the two methods above.
    ''' </summary>
    Private _EditorDoingAction As Boolean

#End Region

End Class

' Provides the audio editing operations of the smooth edit window: mix-paste, delete, trim, undo
' and redo, exporting a selection to a WAV file or to the pad list, and inserting or mixing a file
' into the audio. Most edits run through the editor control held in _AxEditor. Each edit is
' bracketed by SetEditorDoingAction and ClearEditorDoingAction, so the busy flag is set before the
' work and the dependent commands re-query their state afterwards. SetAudioEdited marks the item
' as changed, and a progress bar is shown and hidden around the work. Mix levels are kept as
' per-user decibel preferences that both mix operations share.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Prism.Commands
Imports LanviVia
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Threading

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' Editor control declared WithEvents so the window can handle its events; its Editor object
    ''' holds the audio, the selection, channel flags and undo history that every edit here acts on.
    ''' </summary>
    Private WithEvents _AxEditor As PSQAudioEditorAx

#Region "Simple Edit operations"

    Public Sub AudioMixPaste()
        ' An empty or missing temp file from the editor means nothing has been copied or cut yet,
        ' so the paste stops before any busy state or edited flag is set.
        If GetFileLength(_AxEditor.Editor.TempFileName) <= 0 Then
            MessageBox.Show(PlayoutStringResources.ThereNothingOnClipboardToPasteText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return 'There's nothing in the clipboard
        End If

        ' Both levels default to -6 dB when there is no current user.
        Dim MixPasteOriginaldB As Double = -6
        Dim MixPasteNewAudiodB As Double = -6

        If _CurrentUser IsNot Nothing Then
            ' Stored preferences are clamped to -92..0 dB, so a saved value of 5 is used as 0 and
            ' -120 as -92.
            MixPasteOriginaldB = ToRange(_CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6), -92, 0)
            MixPasteNewAudiodB = ToRange(_CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6), -92, 0)
        End If

        Dim ted As New SmoothEditTransformWindow With {
            .Owner = Me
        }
        ' A cancelled level dialog returns before the item is marked edited.
        If ted.MixPaste(MixPasteOriginaldB, MixPasteNewAudiodB) = False Then
            Return
        End If

        SetEditorDoingAction()
        SetAudioEdited()
        DisplayProgressBar(PlayoutStringResources.MixPastingEllipsisText)
        If _CurrentUser IsNot Nothing Then
            ' Levels are saved as whole decibels through CInt, which rounds halves to even, so
            ' -6.5 is stored as -6 and -7.5 as -8.
            _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6) = CInt(MixPasteOriginaldB)
            _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6) = CInt(MixPasteNewAudiodB)
        End If


        With _AxEditor.Editor
            .BeginOperations()
            ' The editor mixes using percentages, so the decibel levels are converted first; the
            ' first argument sets the existing audio level and the second sets the clipboard audio
            ' level.
            .Mix(MultimediaApi.ConvertDecibelsToPercentage(MixPasteOriginaldB), MultimediaApi.ConvertDecibelsToPercentage(MixPasteNewAudiodB))
            .EndOperations()
        End With
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub

    Public Sub AudioDeleteSelection()
        SetEditorDoingAction()
        SetAudioEdited()
        Dim AllSelected As Boolean = True
        ' Channels are numbered from 1; setting Num selects which channel's Operation flag is read
        ' next.
        For i As Integer = 1 To _AxEditor.Editor.Channels.Count
            _AxEditor.Editor.Channels.Num = CShort(i)
            ' One channel that does not take part is enough to stop the scan.
            If _AxEditor.Editor.Channels.Operation = False Then
                AllSelected = False
                Exit For
            End If
        Next i
        DisplayProgressBar(PlayoutStringResources.DeletingEllipsisText)
        ' A real delete only happens when every channel is selected; otherwise the selection is
        ' silenced, which removes no samples, so the channels keep the same length.
        If AllSelected Then
            _AxEditor.Editor.DeleteSelect()
        Else
            _AxEditor.Editor.Transform.Silence()
        End If
        HideProgressBar()

        ' When little or nothing is left after the edit, the view is reset to show the whole file.
        If _AxEditor.Editor.Position.TotalSamples <= 1 Then
            _AxEditor.Editor.ZoomFull()
        End If

        ClearEditorDoingAction()
    End Sub

    Public Sub AudioTrimToSelection()
        SetEditorDoingAction()
        SetAudioEdited()
        DisplayProgressBar(PlayoutStringResources.TrimmingToSelectionEllipsisText)
        With _AxEditor
            .Editor.BeginOperations()
            ' Start and length are captured before any delete, because the deletes change the
            ' editor's selection.
            Dim SelStart As TimeSpan = SelectedStartTime
            Dim SelLength As TimeSpan = SelectedLength
            ' The first delete removes the audio before the selection, so the kept section then
            ' begins at zero and the second selection starts at SelLength.
            .SetSelection(TimeSpan.Zero, SelStart) : .Editor.DeleteSelect()
            .SetSelection(SelLength, MediaItem.TotalLength - SelLength) : .Editor.DeleteSelect()
            .Editor.EndOperations()
            ' Selecting everything afterwards leaves the remaining audio, which is the kept
            ' section, selected.
            .SelectAll()
        End With

        HideProgressBar()
        If _AxEditor.Editor.Position.TotalSamples <= 1 Then
            _AxEditor.Editor.ZoomFull()
        End If
        ClearEditorDoingAction()
    End Sub

    ''' <summary>
    ''' Times and button states are refreshed because undoing can change the audio length and what
    ''' can be undone next.
    ''' </summary>
    Public Sub AudioUndo()
        _AxEditor.Editor.Undo()
        CheckAndUpdateTimes(False)
        UpdateButtons()
        HideProgressBar()
    End Sub

    Public Sub AudioRedo()
        SetEditorDoingAction()
        ' A redo re-applies an edit, so the item is marked edited again and the busy state
        ' brackets it, as for the other edits.
        SetAudioEdited()
        _AxEditor.Editor.Redo()
        CheckAndUpdateTimes(False)
        UpdateButtons()
        HideProgressBar()
        ClearEditorDoingAction()
    End Sub


    Public Property ReplaceAudioCommand As DelegateCommand
    Public Property ImportFileCommand As DelegateCommand

    Public Property ExportTransportFileCommand As DelegateCommand

    Public Property ExportMediaFileCommand As DelegateCommand

    ''' <summary>
    ''' Writes the selected section to a WAV file and returns whether it succeeded. The filename is
    ''' passed ByRef, so when it is empty and the user picks a path in the save dialog, the caller
    ''' receives that path.
    ''' </summary>
    Private Function ExportSectionToAudioFile(Optional ByRef filename As String = "") As Boolean

        If _HasMediaSelection = False Then
            MessageBox.Show(PlayoutStringResources.MustSelectASectionOfAudioToExportText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        ' An empty filename opens a save dialog that suggests a name built from the media item's
        ' export title with a .wav extension.
        If filename = "" Then
            Dim dlgSave As New Microsoft.Win32.SaveFileDialog
            Dim suggestedFilename As String = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")
            dlgSave.FileName = suggestedFilename & ".wav"
            dlgSave.DefaultExt = "wav"
            dlgSave.FilterIndex = 0
            dlgSave.Filter = "WAV Files|*.wav"
            dlgSave.Title = PlayoutStringResources.ExportAWavFileText
            dlgSave.OverwritePrompt = True
            dlgSave.CheckPathExists = True

            Try
                If dlgSave.ShowDialog(Me) <> True Then
                    HideProgressBar()
                    Return False
                End If
            Catch ex As Exception
                ReportError(PlayoutStringResources.DisplayingSaveAsDialogToExportTransportFileToErrorText, ex, False, False)
                HideProgressBar()
                Return False
            End Try

            Try
                ' Any existing file at the chosen path is deleted before the export; a failure
                ' here is reported and the export is abandoned.
                If File.Exists(dlgSave.FileName) Then
                    File.Delete(dlgSave.FileName)
                End If
                filename = dlgSave.FileName
            Catch ex As Exception
                ReportError(String.Format(PlayoutStringResources.ExportingSectionOfMediaItemToFileValueErrorText, dlgSave.FileName), ex, False, False)
                HideProgressBar()
                Return False
            End Try
            dlgSave = Nothing
        End If

        If filename = "" Then
            HideProgressBar()
            Return False
        End If

        Using New WaitCursor
            DisplayProgressBar(PlayoutStringResources.ExportingText)

            ' The mode of the open item decides the source: music exports straight from the item's
            ' media file, and a transport file is saved from the editor's current audio.
            Select Case _OpenEditorMode
                Case EditMediaTypeEnum.Music
                    If GetFileLength(_MediaItem.MediaLocation) <= 0 Then
                        HideProgressBar()
                        ' Return Nothing in a Boolean function yields False.
                        Return Nothing
                    End If

                    'Export the selection in the wav file
                    _CopyAudioFile = New CopyAudioFileNAudio
                    Try
                        With _CopyAudioFile
                            .CopyDescription = PlayoutStringResources.ExportingSectionEllipsisText

                            Dim copyParams As New CopyAudioFileParams()
                            ' The destination keeps the item's audio format except that it is
                            ' forced to PCM WAV.
                            copyParams.DestinationFormat = _MediaItem.AudioFormat.GetCopy
                            With copyParams
                                With .DestinationFormat
                                    .FormatType = AudioFormat.FormatTypeEnum.Wav
                                    .WavFormatTag = AudioFormat.WavFormatTagsEnum.Pcm
                                End With
                                .StartTime = _SelectedStartTime
                                ' The end time is start plus length, so a selection at 12s lasting
                                ' 3s is copied from 12s to 15s.
                                .EndTime = _SelectedStartTime + _SelectedLength
                            End With

                            IsWorking = True
                            Try
                                If .CopyAudioFile(_MediaItem.MediaLocation, filename, copyParams, False) = CopyResultEnum.Succeeded Then
                                    IsWorking = False
                                    HideProgressBar()
                                    Return True
                                Else
                                    IsWorking = False
                                    HideProgressBar()
                                    Return False
                                End If
                            Catch ex As Exception
                                ReportError(PlayoutStringResources.ExportingAudioSectionToAFileErrorText, ex, False, False)
                                IsWorking = False
                                HideProgressBar()
                                Return False
                            End Try
                        End With
                    Finally
                        ' The copier is disposed and cleared on every exit path, including the
                        ' early returns inside the Try.
                        If _CopyAudioFile IsNot Nothing Then
                            _CopyAudioFile.Dispose()
                            _CopyAudioFile = Nothing
                        End If
                    End Try
                Case EditMediaTypeEnum.TransportFile
                    IsWorking = True
                    ' Playback is stopped before saving, unless the control reports that no sound
                    ' file exists.
                    If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.NoSoundfileExists Then
                        _AxEditor.Stop()
                    End If
                    Dim success As Boolean
                    Try
                        _AxEditor.Editor.Save(filename, True, FormatTypeConstants.ftDefault)
                        success = True
                    Catch ex As Exception
                        ReportError(String.Format(PlayoutStringResources.ExportingSectionOfMediaItemToFileValueErrorText, filename), ex, False, False)
                        success = False
                    Finally
                        ' Whether the save succeeds or throws, the waveform highlight is
                        ' refreshed, the busy flag cleared and the progress bar hidden before the
                        ' result is returned.
                        WaveHighlightChanged()
                        IsWorking = False
                        HideProgressBar()
                    End Try
                    Return success
            End Select
            ' Modes other than music and transport file export nothing and return False.
            HideProgressBar()
            Return False
        End Using
    End Function

    Public Property ExportSectionToMediaItemCommand As DelegateCommand

    Private Sub ExportSectionToMediaItem()
        ExportSectionToMediaItemAsync()
    End Sub

    Public Sub ExportSectionToPad()
        ' The section goes to a temp WAV that becomes the pad item's media file, so it is kept
        ' only when the item is added to the pad list.
        Dim filename As String = GetTempFilename("wav")
        If ExportSectionToAudioFile(filename) = False Then
            Exit Sub
        End If

        Dim padItem As New MediaItem()
        ' Metadata is read from the exported file first; an empty subtitle or description is then
        ' filled from the open item, taking only its first artist.
        padItem.ReadFromFile(filename, True, False)
        If String.IsNullOrWhiteSpace(padItem.ItemSubTitle) And _MediaItem.Artists.Count > 0 Then
            padItem.Artists.Add(New ArtistInfo(_MediaItem.Artists.First))
        End If
        If String.IsNullOrWhiteSpace(padItem.ItemDescription) Then padItem.ItemDescription = _MediaItem.ItemDescription

        Dim newTitle As String = padItem.ItemTitle
        If newTitle = "" Then newTitle = _MediaItem.ItemTitle

        ' Selection edges within 0.01s of the start or end count as touching them, so a selection
        ' starting at 0.005s gets the "from start" prefix.
        If _SelectedStartTime <= TimeSpan.FromSeconds(0.01) Then
            newTitle = PlayoutStringResources.ClipFromStartText & newTitle
        ElseIf SelectedEndTime >= _MediaItem.MediaLength.End - TimeSpan.FromSeconds(0.01) Then
            newTitle = PlayoutStringResources.ClipToEndText & newTitle
        Else
            ' Mid-item clips are prefixed with their start time in hours, minutes and seconds.
            newTitle = String.Format(PlayoutStringResources.ClipFrom0sText, TrimmedTime(_SelectedStartTime, TrimTimeParts.HoursMinsSecs)) & newTitle
        End If

        Dim InputBoxParams As New GaldeLio.Common6.UI.GoodInputBoxParams() With {.MaxAnswerLength = 250}
        ' The prompt shows the clip length and lets the user edit the proposed title, up to 250
        ' characters.
        If GaldeLio.Common6.UI.GoodInputbox.Show(String.Format(PlayoutStringResources.CallThisValueSecondLongClipPromptText, padItem.TotalLength.ToString("g")), newTitle, newTitle, PlayoutStringResources.SendSectionToPadText, InputBoxParams) Then
            IsWorking = True
            padItem.ItemTitle = newTitle
            padItem.MediaId = -3
            ' The edited title and id are written into the file before it is added to the list.
            padItem.WriteToFile(padItem.MediaLocation, False)
            ' Only an item with a measurable length is added; in that case the method returns so
            ' that the temp file is kept.
            If padItem.MediaLength.HasLength Then
                _PadMediaListPlayer.MediaList.AddItem(padItem)
                IsWorking = False
                Exit Sub
            End If
        End If
        ' A cancelled prompt or an empty item ends here, and the temp file is deleted, ignoring
        ' any error.
        Try : File.Delete(filename) : Catch ex As Exception : End Try
        IsWorking = False
    End Sub

    ''' <summary>
    ''' Inserts an audio file at the editor position, or mixes it in when mixInsert is True. An
    ''' empty filename opens a file picker; any file that is missing or empty is rejected.
    ''' </summary>
    Public Sub AudioInsertFile(mixInsert As Boolean, Optional ByVal filename As String = "")
        DisplayProgressBar(PlayoutStringResources.InsertFileText)
        If filename = "" Then
            Dim dlg As New Microsoft.Win32.OpenFileDialog
            dlg.Filter = "All Audio Files (*.ogg;*.mp2;*.mp3;*.wav)|*.ogg;*.mp2;*.mp3;*.wav|All Files (*.*)|*.*"
            dlg.FilterIndex = 0
            dlg.Title = PlayoutStringResources.SelectFileToInsertIntoThisAudioColonText
            dlg.CheckFileExists = True
            dlg.DefaultExt = ""
            dlg.FileName = ""
            If dlg.ShowDialog(Me) <> True Then
                HideProgressBar()
                Exit Sub
            End If
            filename = dlg.FileName
            dlg = Nothing
        End If

        If GetFileLength(filename) <= 0 Then
            HideProgressBar()
            MessageBox.Show(String.Format(PlayoutStringResources.FileYouChoseValueCannotBeFoundText, filename), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        Dim mustConvert As Boolean = False
        Dim ext As String = System.IO.Path.GetExtension(filename).ToLower
        ' Only .opus input is converted first; the extension is lower-cased, so ".OPUS" also
        ' matches.
        If ext = ".opus" Then mustConvert = True

        If mixInsert Then
            Dim MixPasteOriginaldB As Double = -6
            Dim MixPasteNewAudiodB As Double = -6

            If _CurrentUser IsNot Nothing Then
                MixPasteOriginaldB = ToRange(_CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6), -92, 0)
                MixPasteNewAudiodB = ToRange(_CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6), -92, 0)
            End If
            Dim ted As New SmoothEditTransformWindow With {
                    .Owner = Me
                }
            ' A cancelled level dialog skips the mix, hides the progress bar and leaves the
            ' title untouched.
            If ted.MixPaste(MixPasteOriginaldB, MixPasteNewAudiodB) Then

                If _CurrentUser IsNot Nothing Then
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteOriginaldB", -6) = CInt(MixPasteOriginaldB)
                    _CurrentUser.Preferences.SmoothEdit.CustomPreference("MixPasteNewAudiodB", -6) = CInt(MixPasteNewAudiodB)
                End If

                Using New WaitCursor
                    SetAudioEdited()
                    SetEditorDoingAction()

                    Dim filemix As String = filename
                    Dim tooriginal As String = Nothing
                    Try
                        If mustConvert Then
                            Using copier As New GaldeLio.Multimedia6.CopyAudioFileNAudio(False)
                                tooriginal = GetTempFilename("wav")
                                Dim copyParams As New GaldeLio.Multimedia6.CopyAudioFileParams With {
                                    .DestinationFormat = New GaldeLio.Multimedia6.AudioFormat(GaldeLio.Multimedia6.AudioFormat.FormatTypeEnum.Wav, GaldeLio.Multimedia6.AudioFormat.SamplerateEnum.SR_48K, MediaItem.AudioFormat.Channels)
                                }
                                ' The converted 48 kHz WAV keeps the item's channel count; if
                                ' conversion does not succeed, filemix still points at the
                                ' original file and that file is mixed instead.
                                If copier.CopyAudioFile(filename, tooriginal, copyParams, False) = CopyResultEnum.Succeeded Then filemix = tooriginal
                            End Using
                        End If
                        ' Errors from conversion or mixing are reported, and the busy flag is
                        ' still cleared below.
                        _AxEditor.Editor.MixFromFile(MultimediaApi.ConvertDecibelsToPercentage(MixPasteOriginaldB), filemix, MultimediaApi.ConvertDecibelsToPercentage(MixPasteNewAudiodB))
                    Catch ex As Exception
                        ReportError(PlayoutStringResources.InsertFileText, ex, False, False)
                    End Try

                    Try
                        ' The temp conversion file is removed on a best-effort basis, and any
                        ' error from the delete is ignored.
                        If tooriginal > "" Then GeneralEx.DFSDelete(tooriginal)
                    Catch ex As Exception
                    End Try

                    ClearEditorDoingAction()
                End Using
            Else
                HideProgressBar()
                Exit Sub
            End If
        Else
            Using New WaitCursor

                SetAudioEdited()
                SetEditorDoingAction()
                Dim filepaste As String = filename
                Dim tooriginal As String = Nothing
                Try
                    If mustConvert Then
                        Using copier As New GaldeLio.Multimedia6.CopyAudioFileNAudio(False)
                            tooriginal = GetTempFilename("wav")
                            Dim copyParams As New GaldeLio.Multimedia6.CopyAudioFileParams With {
                                .DestinationFormat = New GaldeLio.Multimedia6.AudioFormat(GaldeLio.Multimedia6.AudioFormat.FormatTypeEnum.Wav, GaldeLio.Multimedia6.AudioFormat.SamplerateEnum.SR_48K, MediaItem.AudioFormat.Channels)
                            }
                            ' As in the mix branch, a failed conversion falls back to pasting the
                            ' original file.
                            If copier.CopyAudioFile(filename, tooriginal, copyParams, False) = CopyResultEnum.Succeeded Then filepaste = tooriginal
                        End Using
                    End If

                    ' EndOperations sits in a Finally block, so the operation bracket is closed
                    ' even when the paste throws.
                    _AxEditor.Editor.BeginOperations()
                    Try
                        _AxEditor.Editor.PasteFromFile(filepaste)
                    Finally
                        _AxEditor.Editor.EndOperations()
                    End Try
                Catch ex As Exception
                    ReportError(PlayoutStringResources.InsertFileText, ex, False, False)
                End Try

                Try
                    If tooriginal > "" Then GeneralEx.DFSDelete(tooriginal)
                Catch ex As Exception
                End Try
                ClearEditorDoingAction()
            End Using
        End If


        ' An untitled item takes its title from the inserted file's name, so inserting
        ' "interview.mp3" uses "interview" in the title text.
        If _MediaItem.ItemTitle = "" Then _MediaItem.ItemTitle = String.Format(PlayoutStringResources.InsertedFromFilenameMediaTitleText, System.IO.Path.GetFileNameWithoutExtension(filename))
        HideProgressBar()
    End Sub

    ''' <summary>
    ''' Sets the busy flag, then queues a CanExecute re-check of the three editor commands on the UI
    ''' dispatcher. BeginInvoke only queues the work, so this can be called from any thread; with no
    ''' running application the raise is skipped.
    ''' </summary>
    Private Sub SetEditorDoingAction()
        _EditorDoingAction = True
        Application.Current?.Dispatcher?.BeginInvoke(
            Sub()
                Me.AudioEditorActionCommand.RaiseCanExecuteChanged()
                Me.ScanWaveformCommand.RaiseCanExecuteChanged()
                Me.OpenFullEditCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' Clears the busy flag and queues the same re-check as SetEditorDoingAction, so the commands
    ''' become available again once the dispatcher runs.
    ''' </summary>
    Private Sub ClearEditorDoingAction()
        _EditorDoingAction = False
        Application.Current?.Dispatcher?.BeginInvoke(
            Sub()
                Me.AudioEditorActionCommand.RaiseCanExecuteChanged()
                Me.ScanWaveformCommand.RaiseCanExecuteChanged()
                Me.OpenFullEditCommand.RaiseCanExecuteChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' The parameter is a nullable action enum, so the command can be invoked with no action
    ''' chosen.
    ''' </summary>
    Public Property AudioEditorActionCommand As DelegateCommand(Of SmoothEditAudioEditorActionEnum?)
#End Region


End Class

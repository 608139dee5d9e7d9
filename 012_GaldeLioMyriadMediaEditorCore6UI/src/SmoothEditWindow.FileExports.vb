' Two handlers export the media item being edited to a path the user picks. One writes a transport
' zip through the database's media service. The other saves the editor's audio as WAV, writes the
' item's details into that file and, when the item has now-playing entries and the setting allows
' it, writes a cue sheet. Both suggest a file name from the database's export-title setting and
' delete any existing file at the chosen path before writing. Both show a wait cursor while they
' work.
Imports System.IO
Imports System.Timers
Imports System.Windows
Imports System.Windows.Media.Animation
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements IJogable

#Region " Private Events "


    Private Async Sub ExportTransportFileAsync()

        ' Without a database this handler does nothing and gives no message.
        If _MyriadDatabase IsNot Nothing Then

            ' The export reads the item from the database by MediaId, so unsaved edits would not
            ' be included; the user must either save first or cancel.
            If IsEdited Then

                If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.BeforeThisCanBeExportedAsTransportFileMustBeSavedDoYouWantToSaveMediaItemNowQuestionText, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then

                    Exit Sub
                Else

                    ' If the save fails or is declined, the export stops.
                    If Not Await SaveMediaItemAsync() Then

                        Exit Sub
                    End If
                End If
            End If

            Dim SaveFileDialog As New Microsoft.Win32.SaveFileDialog With {
            .Filter = "Transport zip Files|*.zip"
        }

            Dim Filetitle As [String] = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")

            SaveFileDialog.FileName = Filetitle & ".zip"
            SaveFileDialog.DefaultExt = "zip"
            SaveFileDialog.FilterIndex = 0
            SaveFileDialog.Title = My.Resources.PlayoutStringResources.ExportATransportFileText
            SaveFileDialog.OverwritePrompt = True
            SaveFileDialog.CheckPathExists = True

            Try

                ' Cancelling the dialog ends the export; a failure while showing the dialog is
                ' reported and also ends it.
                If Not SaveFileDialog.ShowDialog(Me) Then Exit Sub
            Catch ex As Exception

                ReportError(My.Resources.PlayoutStringResources.DisplayingSaveAsDialogToExportTransportFileToErrorText, ex, False, False)

                Exit Sub
            End Try

            Try

                ' The dialog's overwrite prompt has already confirmed replacing the file. A failed
                ' delete is ignored and the export goes ahead.
                If File.Exists(SaveFileDialog.FileName) Then

                    File.Delete(SaveFileDialog.FileName)
                End If
            Catch ex As Exception

            End Try

            Using _WaitCursor As New WaitCursor

                DisplayProgressBar(My.Resources.PlayoutStringResources.ExportingEllipsisText)

                ' The window's Progress is passed through so the service can report progress.
                ' AudioFormat is filled only when the transport-format setting is on, otherwise it
                ' is Nothing.
                Dim ExportTransportFileParams As New MyriadMedia.ExportTransportFileParams With
            {
                .Progress = Progress,
                .AudioFormat = If(_MyriadDatabase.DatabaseSettings.Media.UseExportTransportFileFormat, _MyriadDatabase.DatabaseSettings.Media.ExportTransportFileAudioFormat, Nothing)
            }

                Try
                    ' Lets the window draw the progress bar and wait cursor before the long export
                    ' starts.
                    System.Windows.Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

                Await _MyriadDatabase.Media.ExportTransportFileAsync(_MediaItem.MediaId, SaveFileDialog.FileName, ExportTransportFileParams, False)

                HideProgressBar()
            End Using

            SaveFileDialog = Nothing
        End If
    End Sub


    Private Async Sub ExportMediaFileAsync()

        ' A zero or negative total length means there is no audio, so only a warning is shown.
        If _MediaItem.TotalLength <= TimeSpan.Zero Then

            MessageBox.Show(My.Resources.PlayoutStringResources.ThereIsNoMediaToExportText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)

        Else
            ' The WAV is saved from _AxEditor, so unless the window is already in Edit mode the
            ' full editor must open first; if that returns False the export stops.
            If _OpenEditorMode <> EditMediaTypeEnum.Edit Then

                If Not Await Me.OpenFullEditorAsync(DetailsFlagsEnum.None) Then Exit Sub
            End If

            Dim SaveFileDialog As New Microsoft.Win32.SaveFileDialog With {
            .Filter = "WAV Files|*.wav"
        }

            Dim Filetitle As [String] = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")

            SaveFileDialog.FileName = Filetitle & ".wav"
            SaveFileDialog.DefaultExt = "wav"
            SaveFileDialog.FilterIndex = 0
            SaveFileDialog.Title = My.Resources.PlayoutStringResources.ExportAWavFileText
            SaveFileDialog.OverwritePrompt = True
            SaveFileDialog.CheckPathExists = True

            Try

                If Not SaveFileDialog.ShowDialog(Me) Then Exit Sub
            Catch ex As Exception

                ReportError(My.Resources.PlayoutStringResources.DisplayingSaveAsDialogToExportMediaFileToErrorText, ex, False, False)

                Exit Sub
            End Try

            Try

                If File.Exists(SaveFileDialog.FileName) Then

                    File.Delete(SaveFileDialog.FileName)
                End If
            Catch ex As Exception

            End Try

            ' IsWorking stays set for the whole save and is cleared in the Finally block, whatever
            ' the outcome.
            IsWorking = True

            Using _WaitCursor As New WaitCursor

                ' Stops playback before the editor writes the file.
                If _AxEditor.Status Then _AxEditor.Stop()

                ' The editor writes only the audio here; the item's own details are added next by
                ' WriteToFile into that same file.
                _AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False

                Try

                    _AxEditor.Editor.Save(SaveFileDialog.FileName, False, LanviVia.FormatTypeConstants.SQFT_STEREO)

                    _MediaItem.WriteToFile(SaveFileDialog.FileName, False)

                    ' The cue file sits beside the WAV. For example, "D:\Out\Song.wav" gives
                    ' "D:\Out\Song.cue", and "wav" is passed as the referenced file type.
                    If _MediaItem.NowPlayingItems.Any AndAlso _MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then

                        MyriadMedia.WriteNowPlayingToCueFile(IO.Path.ChangeExtension(SaveFileDialog.FileName, "cue"), MyriadDatabase.DatabaseSettings.Media.ExportCueSheetFileFormat, IO.Path.GetExtension(SaveFileDialog.FileName).Replace(".", ""), _MediaItem.ItemTitle, _MediaItem.ArtistNames, _MediaItem.NowPlayingItems)
                    End If

                    ' Reached only when the audio, the details and any cue file were all written
                    ' without an exception.
                    MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ItemHasBeenExportedToValueText, SaveFileDialog.FileName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)

                Catch ex As Exception

                    ReportError(String.Format(My.Resources.PlayoutStringResources.ExportingMediaItemToValueErrorText, SaveFileDialog.FileName), ex, False, False)
                Finally

                    IsWorking = False
                End Try
            End Using

            SaveFileDialog = Nothing
        End If
    End Sub


#End Region
End Class

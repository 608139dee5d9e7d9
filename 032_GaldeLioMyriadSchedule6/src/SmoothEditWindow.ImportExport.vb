' Imports an audio file or a transport zip into the currently open media item, and exports that
' item either as a transport zip or as a WAV file. Import replaces the item: it confirms with the
' user, closes the player, deletes any stored copy, imports through the database media API and
' then reopens the item with OpenMediaAsync. Transport export saves unsaved edits first and lets
' the database write the zip. WAV export goes through the full audio editor control instead. All
' three methods share the window's IsWorking flag and progress bar, and they must be reset on
' every exit path.
#Region " Imports "

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Ink
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Xml.XPath
Imports LanviVia
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Smx6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.AudioMonitorCore6
Imports Pen = System.Windows.Ink.Stroke
Imports Brush = System.Windows.Media.Brush
Imports Microsoft.Win32

#End Region

Partial Class SmoothEditWindow : Inherits Window : Implements INotifyPropertyChanged
	
	Implements IJogable
	
	#Region " Methods "

	#Region " Load file"

	Private Async Sub ImportFileAsync()

		' AndAlso binds tighter than OrElse, so a missing database always exits. Otherwise the
		' warning is shown only when the item already has a length, title or artist, and answering
		' No exits.
		If _MyriadDatabase Is Nothing OrElse (_MediaItem.TotalLength > TimeSpan.Zero Or _MediaItem.ItemTitle > "" Or _MediaItem.ArtistNames > "") _
						AndAlso MessageBox.Show("This item will be completely erased and any entered information will be lost." & vbLf & vbLf & _
						"Are you sure you want to continue?", GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

		Dim fileName As String = ""
		Dim dialog As New OpenFileDialog
		' Each filter entry is a "description|patterns" pair. Every appended piece ends in a bar
		' so the next pair can follow it, and the final "All Files" entry closes the string.
		Dim audioFileFilter As String = "All importable files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.zip|"
		audioFileFilter &= "All audio files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;|"
		audioFileFilter &= MultimediaApi.GetImportFormatFilter(AudioFormat.FormatTypeEnum.Audio, "|")

		audioFileFilter &= "Transport files|*.zip|"

		audioFileFilter &= "All Files|*.*"
		With dialog
			.Filter = audioFileFilter
			.FilterIndex = 0
			.Title = "Select a file to import:"
			.CheckFileExists = True
			.DefaultExt = ""
			.FileName = ""
		End With

		If dialog.ShowDialog(Me) <> True Then Exit Sub
		fileName = dialog.FileName
		dialog = Nothing

		' An empty or unreadable file ends the import quietly, before anything in the database is
		' touched.
		If GetFileLength(fileName) <= 0 Then Exit Sub

		' The player is closed before the item's stored media is deleted and replaced below.
		If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
			Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
		End If


		IsWorking = True
		DisplayProgressBar("Importing...")

		' An existing stored item is deleted before importing into the same MediaId. If the delete
		' fails, the busy state and progress bar are undone and the import stops, so the old item
		' stays.
		If Await _MyriadDatabase.Media.ReadItemStatusAsync(_MediaItem.MediaId, False) IsNot Nothing Then
			If Await _MyriadDatabase.Media.DeleteItemAsync(_MediaItem.MediaId, Nothing, False) = False Then
				IsWorking = False
				HideProgressBar()
				Exit Sub
			End If
		End If

		' The case-insensitive extension picks the route. For example, "Show.ZIP" becomes ".zip"
		' and goes to transport import, while any other extension is imported and converted as a
		' media file.
		Select Case Path.GetExtension(fileName).ToLower
			Case ".zip"

				DisplayProgressBar("Importing...")
				Dim importParams As New MyriadMedia.ImportTransportFileParams With {.Flags = MyriadMedia.ImportTransportFileParams.ImportFlags.CreateShortDescription}
				importParams.Progress = Progress
				Await _MyriadDatabase.Media.ImportTransportFileAsync(_MediaItem.MediaId, fileName, importParams, False)
				HideProgressBar()

			Case Else
				Dim importParams = New MyriadMedia.ImportMediaFileParams() With {.Flags = MyriadMedia.ImportMediaFileParams.ImportFlags.ConvertFile _
																				 Or MyriadMedia.ImportMediaFileParams.ImportFlags.CreateShortDescription}
				With importParams
					.Progress = Progress
					' One progress action, the first in Progress.Actions, is shared by every
					' import stage. The scan stage only gets it when the settings ask for media to
					' be permanently processed during import.
					Dim progressItem = Progress.Actions.FirstOrDefault
					If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then .ScanFileProgress = progressItem
					.ImportFileProgress = progressItem
					.PostImportActionsProgress = progressItem
					.CreatePeakFileProgress = progressItem
				End With
				Await _MyriadDatabase.Media.ImportMediaFileAsync(_MediaItem.MediaId, fileName, importParams, False)

		End Select
		HideProgressBar()
		IsWorking = False

		' The item is reopened from the database so the editor shows the newly imported media and
		' details.
		Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, EditMediaTypeEnum.MediaItemType, False)


		Exit Sub

	End Sub

#End Region

#Region " File > Export a Transport File "

	''' <summary>
	''' export a transport file of the current item 
	''' </summary>
	''' <remarks>A transport file is a zip file that contains the wav, cue, and settings file 
	''' </remarks>
	Private Async Sub ExportTransportFileAsync()
		If _MyriadDatabase IsNot Nothing Then

			' Export reads the stored item by MediaId, so unsaved edits must be saved first.
			' Declining, or a failed save, cancels the export.
			If IsEdited Then
				If MessageBox.Show("Before this can be Exported as a Transport File, it must be saved" & vbLf & vbLf &
								  "Do you want to save the media item now?", GetApplicationTitle(),
								  MessageBoxButton.YesNo, MessageBoxImage.Warning) = MessageBoxResult.No Then Exit Sub

				If Await SaveMediaItemAsync() = False Then Exit Sub
			End If

			Dim dialog As New SaveFileDialog With {.Filter = "Transport zip Files|*.zip"}
			' The default name comes from the database's export-title settings for this item, with
			' ".zip" appended.
			Dim defaultFileName As String = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")
			dialog.FileName = defaultFileName & ".zip"
			dialog.DefaultExt = "zip"
			dialog.FilterIndex = 0
			dialog.Title = "Export a Transport File"
			dialog.OverwritePrompt = True
			dialog.CheckPathExists = True
			Try
				If dialog.ShowDialog(Me) <> True Then Exit Sub
			Catch Ex As Exception
				ReportError("displaying the 'Save as' dialog window to determine the location to Export the transport file to ", Ex, False)
				Exit Sub
			End Try

			Try
				' The user already confirmed overwriting through OverwritePrompt. Any error
				' deleting the old file is ignored here.
				If File.Exists(dialog.FileName) Then
					File.Delete(dialog.FileName)
				End If
			Catch Ex As Exception
			End Try

			Using New WaitCursor

				DisplayProgressBar("Exporting...")
				' A specific audio format is passed only when the settings enable a transport-file
				' format. Otherwise it is Nothing.
				Dim exportParams = New MyriadMedia.ExportTransportFileParams() With {.Progress = Progress, .AudioFormat = If(_MyriadDatabase.DatabaseSettings.Media.UseExportTransportFileFormat, _MyriadDatabase.DatabaseSettings.Media.ExportTransportFileAudioFormat, Nothing)}
				Try
					' Pumps pending window messages so the progress bar can draw before the export
					' is awaited.
					System.Windows.Forms.Application.DoEvents()
				Catch ex As Exception
				End Try
				Await _MyriadDatabase.Media.ExportTransportFileAsync(_MediaItem.MediaId, dialog.FileName, exportParams, False)
				HideProgressBar()

			End Using
			dialog = Nothing
		End If
	End Sub
#End Region

#Region " File > Export a media file "

	Private Async Sub ExportMediaFileAsync()

		' An item with zero or negative length has nothing to export.
		If _MediaItem.TotalLength <= TimeSpan.Zero Then
			MessageBox.Show("There is no media to export!", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
			Exit Sub
		End If
		' The WAV is written by the audio editor control, so the full editor must be open. If it
		' cannot be opened, the export stops.
		If _OpenEditorMode <> EditMediaTypeEnum.EditorType Then
			If Await OpenFullEditorAsync(DetailsFlagsEnum.None) = False Then Exit Sub
		End If

		Dim dialog As New SaveFileDialog With {.Filter = "WAV Files|*.wav"}
		Dim defaultFileName As String = _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(_MediaItem, "")
		dialog.FileName = defaultFileName & ".wav"
		dialog.DefaultExt = "wav"
		dialog.FilterIndex = 0
		dialog.Title = "Export a WAVE File"
		dialog.OverwritePrompt = True
		dialog.CheckPathExists = True
		Try
			If dialog.ShowDialog(Me) <> True Then Exit Sub
		Catch Ex As Exception
			ReportError("displaying the 'Save as' dialog window to determine the location to Export the media file to ", Ex, False)
			Exit Sub
		End Try

		Try
			If File.Exists(dialog.FileName) Then
				File.Delete(dialog.FileName)
			End If
		Catch Ex As Exception
		End Try

		IsWorking = True

		Using New WaitCursor
			Try
				' Playback in the editor is stopped before saving.
				If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Closed Then _AxEditor.Stop()


				' Extra info is switched off for the editor's save. The item's own details are
				' then written to the WAV by WriteToFile on the next line.
				_AxEditor.Editor.FileInfo.SaveExtraInfoEnabled = False
				Try
					_AxEditor.Editor.Save(dialog.FileName, False, FormatTypeConstants.ftWAV)
					_MediaItem.WriteToFile(dialog.FileName, False)
					' A cue sheet is written beside the WAV, with the same name and a ".cue"
					' extension, only when the item has now-playing entries and the settings ask
					' for cue sheet export.
					If _MediaItem.NowPlayingItems.Any AndAlso _MyriadDatabase.DatabaseSettings.Media.ExportCueSheetInformation Then
						MyriadMedia.WriteNowPlayingToCueFile(Path.ChangeExtension(dialog.FileName, "cue"), _MediaItem.NowPlayingItems)
					End If

					MessageBox.Show(String.Format("Your item has been exported to '{0}'", dialog.FileName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
				Catch Ex As Exception
					ReportError(String.Format("Exporting the media item to '{0}'", dialog.FileName), Ex, False)
				End Try

			Finally
				' Finally clears the busy state whether the save succeeded, failed, or the editor
				' threw while stopping.
				IsWorking = False
			End Try

		End Using
		dialog = Nothing

	End Sub

#End Region

	
#End Region
	
End Class

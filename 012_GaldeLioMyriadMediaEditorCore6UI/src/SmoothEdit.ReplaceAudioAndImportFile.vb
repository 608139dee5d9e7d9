' Two editor commands that fill the currently open media item with audio from a file the user
' picks. ReplaceAudioAsync swaps only the audio of the existing item, while ImportFileAsync
' deletes the item first and then imports either a transport .zip or an audio file under the same
' media ID. Both confirm before overwriting an item that has content, stop the player, show
' progress through the shared Progress object and IsWorking flag, and finally reopen the item
' through OpenMediaAsync.
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Automation
Imports GaldeLio.MyriadDatabaseCore6.Automation.Actions
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadDatabaseCore6.SampleType
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.Smx6
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.DragDrop
Imports Telerik.Windows.Data

Imports System.ComponentModel
Imports System.Timers
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Windows.Threading

Imports Telerik.Windows
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.Common6.UI

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged
    Implements IJogable

#Region "  Private Methods"

    Private Async Sub ReplaceAudioAsync()
        ' The prompt appears only when the item already holds something: a length above zero, a
        ' title or an artist name. For example, a blank item with zero length and empty title and
        ' artist goes straight to the file dialog. Answering No, or having no database, ends the
        ' method before anything is touched.
        If _MyriadDatabase Is Nothing OrElse (_MediaItem.TotalLength > TimeSpan.Zero Or _MediaItem.ItemTitle > "" Or _MediaItem.ArtistNames > "") AndAlso MessageBox.Show(String.Format(PlayoutStringResources.AudioForThisItemlBeErasedAndReplacedContinuePromptText, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        Dim importPath As String = ""
        Dim dialog As New Microsoft.Win32.OpenFileDialog

        ' Dialog filters are description|pattern pairs. The trailing bar lets the pairs from
        ' GetImportFormatFilter, which is also given "|" as its separator, be appended directly,
        ' and "All Files" closes the list.
        Dim filter As String = "All audio files|*.mp2;*.mp3;*.wav;*.wma;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;|"
        filter += MultimediaApi.GetImportFormatFilter(AudioFormat.FormatTypeEnum.FormatNone, "|")
        filter += "All Files|*.*"
        dialog.Filter = filter
        dialog.FilterIndex = 0
        dialog.Title = "Select a file to import:"
        dialog.CheckFileExists = True
        dialog.DefaultExt = ""
        dialog.FileName = ""
        Dim result? As Boolean = dialog.ShowDialog(Me)
        ' ShowDialog returns False when the user cancels. Inverting it turns a cancel into True,
        ' so the next line exits.
        If result IsNot Nothing Then result = Not result
        If result Then Return

        importPath = dialog.FileName
        dialog = Nothing

        ' A file reported with a length of zero or less is not imported, and nothing has changed
        ' by this point.
        If GetFileLength(importPath) <= 0 Then
            Return
        End If

        ' The current edit mode is captured before the editor is closed, so the item is reopened
        ' in the same mode after the import.
        Dim editMode As EditMediaTypeEnum = OpenEditorMode

        If _Player.State.Status <> MediaPlayerState.StatusEnum.ValueNone Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromEditor)
        End If
        ' The player and the editor both release the item's audio before ImportMediaFileAsync
        ' overwrites it.
        _AxEditor.Editor.Close()

        Me.IsWorking = True
        DisplayProgressBar(PlayoutStringResources.ReplacingAudioEllipsisText)
        Dim importParams As New ImportMediaFileParams With {.Flags = ImportMediaFileParams.ImportFlags.ImportAudio Or ImportMediaFileParams.ImportFlags.ImportCheckWavePrecision Or ImportMediaFileParams.ImportFlags.ImportSetNeedsRefresh}
        With importParams
            If _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
                .Flags = .Flags Or ImportMediaFileParams.ImportFlags.ImportAutoTop
            End If

            'Add monitoring for long-running actions to display progress to user on importing and processing of audio
            .Progress = Progress
            ' A single progress action is shared by every import stage. If Progress has no
            ' actions, each stage property receives Nothing. Scan progress is attached only when
            ' the database processes media permanently during import.
            Dim progressItem As ProgressItem = Progress.Actions.FirstOrDefault()
            If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                .ScanFileProgress = progressItem
            End If
            .ImportFileProgress = progressItem
            .PostImportActionsProgress = progressItem
            .CreatePeakFileProgress = progressItem
        End With

        ' The import runs through Task.Run, keeping the database work off the UI thread while the
        ' progress bar updates. The last argument, False, is passed the same way to every database
        ' call in this file.
        Dim importResult As MyriadMedia.ImportMediaFileResult = Await Task.Run(Of MyriadMedia.ImportMediaFileResult)(Async Function()
                                                                                 Return Await _MyriadDatabase.Media.ImportMediaFileAsync(_MediaItem.MediaId, importPath, importParams, False)
                                                                             End Function)
        ' The item is reopened only when the import succeeds. In both cases the progress bar is
        ' hidden and IsWorking is cleared afterwards.
        If importResult.Success Then
            Await Me.OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, editMode, False)
        End If

        Me.HideProgressBar()
        Me.IsWorking = False

    End Sub

    Private Async Sub ImportFileAsync()
        If _MyriadDatabase Is Nothing OrElse (_MediaItem.TotalLength > TimeSpan.Zero Or _MediaItem.ItemTitle > "" Or _MediaItem.ArtistNames > "") AndAlso MessageBox.Show(String.Format(PlayoutStringResources.AudioBeCompletelyErasedInfoLostContinuePromptText, vbLf), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        Dim importPath As String = ""
        Dim dialog As New Microsoft.Win32.OpenFileDialog

        ' The first filter adds .opus and .zip to the audio list, so transport files can be picked
        ' alongside audio files.
        Dim filter As String = "All importable files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.zip|"
        filter += "All audio files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;|"
        filter += MultimediaApi.GetImportFormatFilter(AudioFormat.FormatTypeEnum.FormatNone, "|")
        filter += "Transport files|*.zip|"
        filter += "All Files|*.*"
        dialog.Filter = filter

        dialog.FilterIndex = 0
        dialog.Title = GeneralResources.SelectAFileToImportColonText
        dialog.CheckFileExists = True
        dialog.DefaultExt = ""
        dialog.FileName = ""
        Dim result? As Boolean = dialog.ShowDialog(Me)
        If result IsNot Nothing Then result = Not result
        If result Then Return

        importPath = dialog.FileName

        dialog = Nothing

        If GetFileLength(importPath) <= 0 Then
            Return
        End If

        If _Player.State.Status <> MediaPlayerState.StatusEnum.ValueNone Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromEditor)
        End If
        Me.IsWorking = True
        DisplayProgressBar(GeneralResources.ImportingEllipsisText)

        ' Any existing record for this media ID is deleted before the import. If the delete fails,
        ' the busy state and progress bar are cleared and the import is abandoned.
        Dim mediaItemToReplace As ReadItemStatusResult = Await _MyriadDatabase.Media.ReadItemStatusAsync(_MediaItem.MediaId, False)
        If mediaItemToReplace IsNot Nothing Then
            Dim deleteResult As Boolean = Await _MyriadDatabase.Media.DeleteItemAsync(_MediaItem.MediaId, Nothing, False)
            If Not deleteResult Then
                Me.IsWorking = False
                Me.HideProgressBar()
                Return
            End If
        End If

        ' The extension is lowercased so that ".ZIP" and ".zip" both take the transport-file
        ' branch.
        Dim importExtension As String = IO.Path.GetExtension(importPath).ToLower()
        If importExtension = ".zip" Then
            DisplayProgressBar(GeneralResources.ImportingEllipsisText)
            ' Transport imports set only ImportSetNeedsRefresh and use Progress directly, with no
            ' per-stage progress items.
            Dim importParams As New ImportTransportFileParams With {.Flags = ImportTransportFileParams.ImportFlags.ImportSetNeedsRefresh, .Progress = Progress}

            Dim importResult As ImportMediaFileResult = Await _MyriadDatabase.Media.ImportTransportFileAsync(_MediaItem.MediaId, importPath, importParams, False)

            Me.HideProgressBar()
        Else
            ' Audio files are imported with the same flags and progress wiring as in
            ' ReplaceAudioAsync, but the call is awaited directly rather than through Task.Run.
            Dim importParams As New ImportMediaFileParams With {.Flags = ImportMediaFileParams.ImportFlags.ImportAudio Or ImportMediaFileParams.ImportFlags.ImportCheckWavePrecision Or ImportMediaFileParams.ImportFlags.ImportSetNeedsRefresh}
            With importParams
                If _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
                    .Flags = .Flags Or ImportMediaFileParams.ImportFlags.ImportAutoTop
                End If

                .Progress = Progress
                Dim progressItem As ProgressItem = Progress.Actions.FirstOrDefault()
                If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
                    .ScanFileProgress = progressItem
                End If
                .ImportFileProgress = progressItem
                .PostImportActionsProgress = progressItem
                .CreatePeakFileProgress = progressItem
            End With
            Dim importResult As ImportMediaFileResult = Await _MyriadDatabase.Media.ImportMediaFileAsync(_MediaItem.MediaId, importPath, importParams, False)
        End If

        Me.HideProgressBar()
        Me.IsWorking = False
        ' The item is always reopened in Normal mode here, unlike ReplaceAudioAsync, which reuses
        ' the previous mode and reopens only after a successful import.
        Await Me.OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, EditMediaTypeEnum.Normal, False)

    End Sub

#End Region

End Class

' Handles closing the edit window, stepping to a neighbouring media item and replacing an item's
' audio from a file. Each path shuts down the shared player and audio editor control, or clears
' the open item, before it changes what is loaded. Navigation and audio replacement then reload
' through OpenMediaAsync with the edit mode captured beforehand. Navigation prefers
' MediaItemIdsList to choose the neighbour and falls back to the numeric id plus or minus one.
' CloseMeAsync lets CloseDelegate turn a close into a hide.
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports Microsoft.Win32
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Multimedia6
Imports Telerik.Windows.Controls.Input
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Navigation
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports Telerik.Windows.Controls.RibbonView
Imports GaldeLio.SmoothStream6
Imports GaldeLio.AudioMonitorCore6
Imports Microsoft.Extensions.Logging
Imports WndInterop = System.Windows.Interop
Imports System.Threading.Tasks
Imports System.Windows.Controls
Imports System.Windows
Imports GaldeLio.Common6.CommonApi
Imports System.IO
Imports NetSparkle
Imports NetSparkle.Interfaces
Imports NetSparkle.Events
Imports NetSparkle.ReleaseNotes
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports GaldeLio.Smx6
Imports GaldeLio.Smx6.UI
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.Common6.ColorApi
Imports GaldeLio.Common6.DialogResultPopup
Imports System.Windows.Documents
Imports GaldeLio.Common6.ToastDialog
Imports GaldeLio.Common6.MainWindowLayout
Imports Prism.Ioc
Imports GaldeLio.MyriadMediaEngineCore6.AudioSubService
Imports GaldeLio.Common6.MainWindow
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Publishing6
Imports GaldeLio.Directory6.DirectortySearchEngine
Imports System.Windows.Automation
Imports GaldeLio.Common6.ValidatedParameterArgs
Imports Xceed.Wpf.Toolkit.Core.Utilities

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable


#Region "Close"


    ''' <summary>
    ''' Returns False when CloseDelegate asked for the window to be hidden, otherwise True. When
    ''' alreadyUnloading is True the window is cleaned up but Me.Close is not called again.
    ''' </summary>
    Public Async Function CloseMeAsync(alreadyUnloading As Boolean) As Task(Of Boolean)
        '''Closing the window will result in OnClosing being triggered
        BRDebug.EnterMethod()
        ' The player is closed and the editor stopped before the editor is closed and details are
        ' cleared.
        If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            Dim result = Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromTimer)
        End If

        If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Stopped Then
            _AxEditor.Stop()
        End If

        'Closing the editor doesn't seem to work the first time when the Editor popup is opened.
        Try
            ' A failed first Close is retried once, and a second failure is swallowed so the rest
            ' of the shutdown still runs.
            _AxEditor.Editor.Close()
        Catch
            Try
                _AxEditor.Editor.Close()
            Catch
                'weird TryCatch needed since it sometimes opens a send method error even on the second time
            End Try
        End Try

        Call ClearMediaItemTempAttribute()

        ' The current setting is saved and WebView2 errors are turned off while details are
        ' cleared, then restored inside the Using block.
        Dim showWebView2Errors = MediaCommandEditor.ShowWebView2Errors
        MediaCommandEditor.ShowWebView2Errors = False

        ' The editor mode and loaded flag are reset before ClearDetailsAsync runs.
        OpenEditorMode = EditMediaTypeEnum.Clear
        _IsLoaded = False

        Using New Common6.WaitCursor
            Await ClearDetailsAsync(DetailsFlagsEnum.NoPrompt)

            MediaCommandEditor.ShowWebView2Errors = showWebView2Errors

            ' The delegate can set HideWindow. The window is then hidden instead of closed and the
            ' caller gets False.
            If Me.CloseDelegate IsNot Nothing Then
                Dim ar As New CloseDelegateArgs
                CloseDelegate.Invoke(Me, ar)
                If ar.HideWindow Then
                    Me.Hide()        'Could cause a recursive loop with the double event problem.. so hide first
                    BRDebug.ExitMethod("window close cancelled by Delegate")
                    Return False
                End If
            End If

            If Not alreadyUnloading Then
                Me.Close()              'Causes event loop to bypass the override unless prevented.
            End If
        End Using
        BRDebug.ExitMethod()
        Return True
    End Function

#End Region

#Region "MoveMediaItem by ID"


    Private Async Sub MoveToPreviousMediaItemAsync()
        ' A True result from CancelHideAsync aborts navigation before anything is changed.
        If Await CancelHideAsync() Then Return
        Dim editMode = _OpenEditorMode
        ' This is the fallback when there is no list, or when the current item is first in the
        ' list or missing from it. Example: with list {10,50,70} and current 50, idx is 1 and the
        ' previous id is 10; with current 10, idx is 0 and the previous id stays 9.
        Dim previousId = _MediaItem.MediaId - 1

        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            Dim idx = MediaItemIdsList.IndexOf(_MediaItem.MediaId)
            If idx > 0 Then
                previousId = MediaItemIdsList(idx - 1)
            End If
        End If

        ' An invalid or non-editable target returns quietly, leaving the current item open.
        If Not _MyriadDatabase.Media.IsMediaIdValid(previousId) Then Return
        If Not DbCoreShared.CanEditMediaItem(previousId, _CurrentUser, False) Then Return
        ' WebView2 errors are suppressed for the reload that follows.
        MediaCommandEditor.ShowWebView2Errors = False
        ClearMediaItemTempAttribute()
        Await OpenMediaAsync(previousId, MediaItemIdsList, editMode, True)
    End Sub

    Private Async Sub MoveToNextMediaItemAsync()
        If Await CancelHideAsync() Then Return
        Dim editMode = _OpenEditorMode
        Dim nextId = _MediaItem.MediaId + 1

        If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
            Dim idx = MediaItemIdsList.IndexOf(_MediaItem.MediaId)
            ' IndexOf returns -1 for an id not in the list, which passes this test, so the first
            ' list entry is chosen. Example: list {10,50,70} with current 30 gives 10; current 70
            ' gives idx 2, which fails the test, so the next id is 71.
            If idx < MediaItemIdsList.Count - 1 Then
                nextId = MediaItemIdsList(idx + 1)
            End If
        End If

        If Not _MyriadDatabase.Media.IsMediaIdValid(nextId) Then Return
        If Not DbCoreShared.CanEditMediaItem(nextId, _CurrentUser, False) Then Return
        MediaCommandEditor.ShowWebView2Errors = False
        ClearMediaItemTempAttribute()
        Await OpenMediaAsync(nextId, MediaItemIdsList, editMode, True)
    End Sub

#End Region


#Region "Replace Audio"


    Private Async Sub ReplaceAudioAsync()
        If _MyriadDatabase Is Nothing Then Return
        ' The user is asked only when the item already has a length, title or artist. No is the
        ' default button, and answering No stops the replacement.
        If (_MediaItem.TotalLength > TimeSpan.Zero Or _MediaItem.ItemTitle > "" Or _MediaItem.ArtistNames > "") AndAlso MessageBox.Show("The audio for this item will be completely erased and replaced with the audio from another audio file." + ControlChars.Lf + ControlChars.Lf + "Are you sure you want to continue?", GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return

        Dim fullyQualifiedFilePath As String = ""

        Dim fileDialog As New OpenFileDialog
        ' The filter is made of label|pattern pairs. The fixed entry ends with a bar so that the
        ' appended format list starts a new pair.
        Dim FileFilterList = "All audio files|*.mp2;*.mp3;*.wav;*.wma;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;|"
        FileFilterList = FileFilterList + MultimediaApi.GetImportFormatFilter(AudioFormat.FormatTypeEnum.Audio, "|")
        FileFilterList = FileFilterList + "All Files|*.*"
        fileDialog.Filter = FileFilterList
        fileDialog.FilterIndex = 0
        fileDialog.Title = "Select a file to import:"
        fileDialog.CheckFileExists = True
        fileDialog.DefaultExt = ""
        fileDialog.FileName = ""

        If Not fileDialog.ShowDialog(Me) Then Return
        fullyQualifiedFilePath = fileDialog.FileName
        fileDialog = Nothing

        Dim fileSize = GetFileLength(fullyQualifiedFilePath)

        ' An empty or unreadable file stops here, before the player or editor is touched.
        If fileSize <= 0 Then
            Return
        End If

        ' The mode is captured now so the item reopens in the same mode after the import.
        Dim editMode = OpenEditorMode

        If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.FromTimer)
        End If

        _AxEditor.Editor.Close()
        IsWorking = True
        DisplayProgressBar("Replacing audio...")

        ' The flags are combined bitwise, and MoveToTop is added only when the database setting
        ' asks for it.
        Dim params As New MyriadMedia.ImportMediaFileParams With {
            .Flags = MyriadMedia.ImportMediaFileParams.ImportFlags.ReplaceAudio _
                   Or MyriadMedia.ImportMediaFileParams.ImportFlags.GetMetadata _
                   Or MyriadMedia.ImportMediaFileParams.ImportFlags.GetLyrics
            }
        If _MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
            params.Flags = params.Flags Or MyriadMedia.ImportMediaFileParams.ImportFlags.MoveToTop
        End If
        params.Progress = Progress
        ' Every import stage reports to the first progress action, which is Nothing if Progress
        ' has no actions. Scan progress is wired only when media is processed permanently during
        ' import.
        Dim firstAction = Progress.Actions.FirstOrDefault
        If _MyriadDatabase.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then
            params.ScanFileProgress = firstAction
        End If
        params.ImportFileProgress = firstAction
        params.PostImportActionsProgress = firstAction
        params.CreatePeakFileProgress = firstAction

        ' Task.Run runs the import off the UI thread and unwraps the returned task, so the await
        ' yields the BooleanResult itself.
        Dim result As BooleanResult = Await Task.Run(Function()
                                                         Return _MyriadDatabase.Media.ImportMediaFileAsync(_MediaItem.MediaId, fullyQualifiedFilePath, params)
                                                     End Function)

        ' A Nothing result counts as failure. The item is reloaded only on success, while the
        ' progress bar and IsWorking are reset in both cases.
        If result?.Result Then
            Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, editMode, False)
        End If
        HideProgressBar()
        IsWorking = False
    End Sub


#End Region

End Class

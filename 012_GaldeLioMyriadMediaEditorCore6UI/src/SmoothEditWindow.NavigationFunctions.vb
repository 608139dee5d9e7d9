' Guards and carries out leaving the media item open in the smooth editor window, either to close
' or hide the window or to step to a neighbouring item. CancelHideAsync is the shared gate: it
' returns True to abort and False to proceed, after stopping playback, offering to save edits,
' removing an unused placeholder item and clearing edits. CloseMeAsync tears down the player and
' editor control, then either hides the window at the close delegate's request or closes it. The
' two navigation handlers call the gate first and then reopen the editor on the previous or next
' id, taken from a prepared id list when one is set.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Interop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DebugSupport
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.AboutWindow
Imports GaldeLio.Smx6
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UserHandler
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.SmoothStream6

Partial Public Class SmoothEditWindow
    Inherits Window

    ''' <summary>
    ''' Cancels Closing and hide windo if window is beng kept pen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Async Function CancelHideAsync() As Task(Of Boolean)
        'If window is going to be hidden and kept open, we need to stop player and close mediaitem
        If _InhibitUnloading Then Return True
        ' The _InhibitUnloading check above stops a second call while one is still in progress.
        ' Each busy state below shows a warning and returns True so the caller keeps the current
        ' item; the guard is not set yet, so nothing needs resetting.
        If _IsLoading Then
            MessageBox.Show(PlayoutStringResources.MustWaitUntilMediaEditorFinishedOpeningMediaText,
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return True
        End If
        If _IsSaving Then
            MessageBox.Show(PlayoutStringResources.MustWaitUntilMediaEditorFinishedSavingMediaText,
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return True
        End If
        If _IsWorking Then
            MessageBox.Show(PlayoutStringResources.MustWaitUntilMediaEditorFinishedProcessingMediaText,
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return True
        End If
        ' Any recording, playback or busy state is stopped before the editor status is tested
        ' below.
        If _TransportStatus = SmoothEditTransportStatusEnum.Recording Then Await StopPlaybackAsync()

        If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Playing Then Await StopPlaybackAsync()
        If _AxEditor.Status = PSQAudioEditorAx.PSQAudioEditorStatus.Busy Then Await StopPlaybackAsync()

        '' prevent Closing until we work through it
        _InhibitUnloading = True
        ' If the editor still reports a status other than Closed, leaving is refused. The guard
        ' set just above is cleared again so a later attempt is not blocked at the top.
        If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Closed Then
            Select Case _AxEditor.Status
                Case PSQAudioEditorAx.PSQAudioEditorStatus.Recording
                    MessageBox.Show(PlayoutStringResources.CannotCloseWindowWhileAudioIsBeingRecordedText,
                                    GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Case Else
                    MessageBox.Show(PlayoutStringResources.CannotCloseThisWindowUntilEditorHasFinishedText,
                                    GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End Select
            _InhibitUnloading = False
            Return True
        End If

        ' Local reference to the current item, used both for the save prompt and for the
        ' placeholder check below.
        Dim MediaToSave As MediaItem = _MediaItem
        If MediaToSave IsNot Nothing Then
            Dim result As MessageBoxResult
            ' Only an edited item prompts, with Yes as the default. A failed save or Cancel aborts
            ' with the guard cleared; No or any other result continues without saving.
            If _IsEdited Then
                'user made some changes to Media so ask about saving the edits
                result = MessageBox.Show(String.Format(PlayoutStringResources.DoYouWantToSaveChangesYouMadeToMediaItem0QuestionText, _MediaItem.ToString()),
                                         GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                Select Case result
                    Case MessageBoxResult.Yes
                        'save edits
                        If Not Await SaveMediaItemAsync() Then
                            _InhibitUnloading = False
                            Return True
                        End If
                    Case MessageBoxResult.Cancel
                        _InhibitUnloading = False
                        Return True
                    Case MessageBoxResult.No
                        'ignore them and go on
                    Case Else
                        'ignore them and go on
                End Select
            End If
            ' Delete if temp AudioFile
            If MediaToSave.MediaId Then
                ' The integer MediaId is used as the condition above, so this runs for any nonzero
                ' id. An item with zero total length whose title still equals NEW_MEDIA_STRING
                ' counts as an unused placeholder and is deleted with the Bypass flag. Any
                ' exception is swallowed so leaving still proceeds.
                Try
                    Dim item = Await _MyriadDatabase.Media.ReadItemStatusAsync(MediaToSave.MediaId, False)
                    If item IsNot Nothing Then
                        If item.TotalLength = TimeSpan.Zero AndAlso
                        item.ItemTitle = NEW_MEDIA_STRING Then
                            _MyriadDatabase.Media.DeleteItemAsync(MediaToSave.MediaId, Nothing, New MyriadDatabaseCore6.Media.DeleteItemParams(MyriadMedia.WriteMediaItemFlags.Bypass))
                        End If
                    End If
                Catch ex As Exception
                    '' whatever the heck is going on here, just bag it and we'll delete the facility the next time
                    '' the maintenance schedule gets run.
                End Try
            End If
        End If
        ' Every path that set the guard clears it before returning. False tells the caller it may
        ' close or navigate, and ClearEdits runs only on this proceeding path.
        _InhibitUnloading = False
        ' Clear Edits so take back changes if go save this item we are closing
        ClearEdits()
        Return False
    End Function

    ''' <summary>
    ''' Close this Window (async)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Async Function CloseMeAsync(alreadyUnloading As Boolean) As Task(Of Boolean)
        ' Returns False when the window was only hidden at the delegate's request, and True
        ' otherwise. EnterMethod is paired with ExitMethod on both return paths.
        EnterMethod()

        If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User)
        If _AxEditor.Status <> PSQAudioEditorAx.PSQAudioEditorStatus.Closed Then
            _AxEditor.Stop()
        End If
        ' Closing the editor control is tried twice; a second failure is ignored so teardown
        ' continues.
        Try
            _AxEditor.Editor.Close()
        Catch ex As Exception
            Try
                _AxEditor.Editor.Close()
            Catch ex2 As Exception

            End Try
        End Try

        ClearMediaItemTempAttribute()
        ' WebView2 error display is switched off while details are cleared and restored
        ' afterwards. If MediaCommandEditor is Nothing, the saved value stays False and nothing is
        ' restored.
        Dim wasShowWebView2Errors As Boolean
        If MediaCommandEditor IsNot Nothing Then
            wasShowWebView2Errors = MediaCommandEditor.ShowWebView2Errors
            MediaCommandEditor.ShowWebView2Errors = False
        End If
        OpenEditorMode = EditMediaTypeEnum.Smooth
        _IsLoaded = False
        Using New WaitCursor
            Await ClearDetailsAsync(DetailsFlagsEnum.NoPrompt)
            If MediaCommandEditor IsNot Nothing Then MediaCommandEditor.ShowWebView2Errors = wasShowWebView2Errors
            ' The delegate can set HideWindow to keep the window alive but hidden instead of
            ' closing it. The item has already been cleared by this point.
            If CloseDelegate IsNot Nothing Then
                Dim e As New SmoothEditWindow.CloseDelegateArgs
                CloseDelegate.Invoke(Me, e)
                If e.HideWindow Then
                    Hide()
                    Dim s As String = "window close cancelled by Delegate"
                    ExitMethod(s)
                    Return False
                End If
            End If

            ' When called from an unload already under way, Close is skipped so closing is not
            ' requested a second time.
            If Not alreadyUnloading Then
                Close()
            End If
        End Using
        ExitMethod()
        Return True
    End Function


    Private Async Sub MoveToPreviousMediaItemAsync()
        ' False from CancelHideAsync means the current item was saved or discarded, so navigation
        ' may go on.
        If Not Await CancelHideAsync() Then
            Dim openMode As EditMediaTypeEnum = _OpenEditorMode
            ' The default target is the numerically previous id. With a prepared list {10, 25, 40}
            ' and current id 25, IndexOf gives 1 and the target becomes 10. At 10 (index 0), or
            ' for an id not in the list (index -1), the default id minus 1 is kept.
            Dim id As Integer = _MediaItem.MediaId - 1
            If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
                'when we get here and the ids list has at least one item, it meens we
                'are navigating through a list of ids prepared ahead.
                Dim currentIndex As Integer = MediaItemIdsList.IndexOf(_MediaItem.MediaId)
                If currentIndex > 0 Then
                    id = MediaItemIdsList(currentIndex - 1)
                End If
            End If
            ' The target opens only if it is a valid id the current user may edit. Otherwise the
            ' window stays as it is, although CancelHideAsync has already cleared the edits.
            If _MyriadDatabase.Media.IsMediaIdValid(id) AndAlso DbCoreShared.CanEditMediaItem(id, _CurrentUser, False) Then
                MediaCommandEditor.ShowWebView2Errors = False
                ClearMediaItemTempAttribute()
                Await OpenMediaAsync(id, MediaItemIdsList, openMode, True)
            End If
        End If
    End Sub

    Private Async Sub MoveToNextMediaItemAsync()
        If Not Await CancelHideAsync() Then
            Dim openMode As EditMediaTypeEnum = _OpenEditorMode
            ' This mirrors the previous-item logic. With {10, 25, 40}, at 25 the target is 40,
            ' while at 40 (the last index) it stays 41.
            Dim id As Integer = _MediaItem.MediaId + 1
            If MediaItemIdsList IsNot Nothing AndAlso MediaItemIdsList.Count > 0 Then
                'when we get here and the ids list has at least one item, it meens we
                'are navigating through a list of ids prepared ahead.
                Dim currentIndex As Integer = MediaItemIdsList.IndexOf(_MediaItem.MediaId)
                ' An id missing from the list gives index -1, which passes this test, so the
                ' target becomes the first entry, 10 in the example above.
                If currentIndex < MediaItemIdsList.Count - 1 Then
                    id = MediaItemIdsList(currentIndex + 1)
                End If
            End If
            ' This uses the same validity and permission gate as the previous-item handler, and
            ' WebView2 errors are silenced before the reopen.
            If _MyriadDatabase.Media.IsMediaIdValid(id) AndAlso DbCoreShared.CanEditMediaItem(id, _CurrentUser, False) Then
                MediaCommandEditor.ShowWebView2Errors = False
                ClearMediaItemTempAttribute()
                Await OpenMediaAsync(id, MediaItemIdsList, openMode, True)
            End If
        End If
    End Sub

End Class

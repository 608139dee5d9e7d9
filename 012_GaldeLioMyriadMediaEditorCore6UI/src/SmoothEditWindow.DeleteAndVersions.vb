' Deletes the media item open in this editor and restores earlier deleted versions of it. Deletion
' asks for confirmation, closes the player, shows a progress window and deletes through the
' database with a flag that keeps a previous version, then clears edits and hides or closes the
' window. Restoring lists the stored versions, lets the user pick one and a target media item,
' then restores on a background task. When the target is the open item, the editor and player are
' closed first and the item is reopened afterwards.
#Region "Imports"

Imports System.IO
Imports System.Web.UI
Imports System.Windows
Imports System.Windows.Automation.Peers
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Navigation
Imports Xceed.Wpf.Toolkit
Imports GaldeLio.Localisation
Imports GaldeLio.Common6.GlobalEnums
Imports Telerik.Windows.Controls.ReportView

#End Region

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

#Region "Properties and Variables"


#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns True only when the item was deleted; returns False if the user declines or the
    ''' database reports failure.
    ''' </summary>
    Private Async Function DeleteMediaItemAsync() As Task(Of Boolean)
        ___BRDebug.EnterMethod()

        ' The last argument makes No the default button.
        If System.Windows.MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.SureYouWantToDeleteItemValuePromptText, _MediaItem.MediaId), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            ___BRDebug.ExitMethod("User didn't want to delete")
            Return False
        End If

        ' Playback is closed before the delete so the player no longer has the item open.
        If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
        End If

        Dim progressWindow As New ProgressBarWindow
        With progressWindow
            With .Progress
                .MultiLine = True
                .MultiLineCaption = String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.DeletingMediaItemValueText, _MediaItem.MediaId.ToString())
                .ShowSuccess = True
            End With
            .Owner = Me
            .SetCenteredOverElement(Me)
            .Show()
            ' Setting Topmost to True and then back to False brings the progress window to the
            ' front without keeping it above other windows.
            .Topmost = True
            .Topmost = False
            .Focus()
        End With

        ' KeepPreviousVersion asks the delete to keep a copy of the item.
        Dim result As BooleanResult = Await _MyriadDatabase.Media.DeleteItemAsync(_MediaItem.MediaId, progressWindow.Progress, New MyriadDatabaseCore6.Media.DeleteItemParams(MyriadMedia.WriteMediaItemFlags.KeepPreviousVersion))
        ' If result is Nothing, result?.Result is Nothing, and the comparison is not True, so no
        ' warning is shown here.
        If result?.Result = False Then
            System.Windows.MessageBox.Show(String.Format("{0}", result?.FailOrExceptionMessage()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        End If

        ' The progress window is closed after any warning, whether or not the delete succeeded.
        progressWindow.Close()
        progressWindow = Nothing

        If result?.Result = False Then
            ___BRDebug.ExitMethod("Failed to delete")
            Return False
        End If

        ' Pending edits are cleared before leaving, and the window is closed only when
        ' CancelHideAsync returns False.
        ClearEdits()
        If Not Await CancelHideAsync() Then
            Await CloseMeAsync(False)
        End If

        ___BRDebug.ExitMethod("Item deleted")
        Return True
    End Function

    Private Async Sub ShowPreviousVersionsAsync()
        Dim result As ObjectResult(Of List(Of MyriadMedia.DeletedItemInfo))
        Dim items As Dictionary(Of String, Object)
        Dim mediaResult As ObjectResult(Of MediaItem)

        Using New WaitCursor
            ' The version list is read synchronously while the wait cursor is shown.
            result = _MyriadDatabase.Media.ReadMediaItemPreviousVersions(_MediaItem.MediaId, Nothing, Nothing)
        End Using

        ' A Nothing result gives a Nothing message, which compares as empty, so that case falls
        ' through to the check below.
        If result?.FailOrExceptionMessage() > "" Then
            System.Windows.MessageBox.Show(result.FailOrExceptionMessage(), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        If result?.Result Is Nothing OrElse result.Result.Count <= 0 Then
            System.Windows.MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.NoPreviousVersionsOfThisMediaItemAvailableText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        ' Reverses the list in place, so both the dialog order and the lookup below use the
        ' reversed order.
        result.Result.Reverse()
        items = New Dictionary(Of String, Object)
        For Each item As MyriadMedia.DeletedItemInfo In result.Result
            ' Entries are keyed by Path, so a repeated path keeps only the entry assigned last.
            items(item.Path) = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DeletedAtItemValueText, ModGeneral.ToLongDateTimeString(item.DeletionDateUtc.ToLocalTime()), item.SimpleTitle)
        Next

        Dim selectedKey = SelectItemWindow.Show(Me, items, Nothing)
        If selectedKey Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Info, "user cancelled")
            Return
        End If

        ' Maps the chosen path back to its version entry.
        Dim previousVersion As MyriadMedia.DeletedItemInfo = (From version In result?.Result Where version.Path = selectedKey).FirstOrDefault()
        If previousVersion Is Nothing Then Return

        Dim mediaId As Integer = _MediaItem.MediaId
        ' Yes restores into the current item, No lets the user pick a different media item, and
        ' Cancel stops.
        Dim answer As MessageBoxResult = System.Windows.MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.DoYouWantToRestorePreviousVersionThatWasDeletedSelectNoYouWantToImportIntoDifferentMediaItemText, previousVersion.DeletionDateUtc.ToLocalTime().ToLongDateString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
        If answer = MessageBoxResult.Cancel Then Return
        If answer = MessageBoxResult.No Then
            mediaId = DbCoreUIShared.BrowseForMediaId(_MyriadDatabase, _StationId, _CurrentUser, Me, mediaId, MediaContentTypesEnum.Audio)
            ' An id of 0 or less is treated as no selection; the user must also be allowed to edit
            ' the chosen item.
            If mediaId <= 0 OrElse Not DbCoreShared.CanEditMediaItem(mediaId, _CurrentUser, False) Then Return
        End If

        mediaResult = Await _MyriadDatabase.Media.ReadItemAsync(mediaId)
        ' Overwrite confirmation is asked only when the target item could be read and has a
        ' non-negative length; No is the default.
        If mediaResult?.Result IsNot Nothing AndAlso mediaResult.Result.TotalLength >= TimeSpan.Zero AndAlso System.Windows.MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.AreYouSureYouWantToOverwrite0QuestionText, mediaResult.ToString()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        Progress?.Actions?.Clear()
        DisplayProgressBar(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.RestoringPreviousVersionEllipsisText)
        Dim editorMode As EditMediaTypeEnum = _OpenEditorMode

        Try
            Try
                IsWorking = True

                ' The editor and player are closed only when the restore targets the open item.
                If mediaId.Equals(_MediaItem.MediaId) Then
                    _AxEditor.Editor.Close()
                    OpenEditorMode = EditMediaTypeEnum.Audio
                    If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                        Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
                    End If
                End If

                ' Task.Run unwraps the returned task, so this waits for the restore to finish off
                ' the UI thread.
                Dim restoreResult As BooleanResult = Await Task.Run(Function() RestorePreviousVersionAsync(previousVersion, mediaId))
                If restoreResult?.FailOrExceptionMessage() > "" Then
                    System.Windows.MessageBox.Show(String.Format("{0}", restoreResult.FailOrExceptionMessage()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    ' Returning here still runs the Finally block below.
                    Return
                End If

                If mediaId.Equals(_MediaItem.MediaId) Then
                    Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, editorMode, False)
                End If
            Catch ex As Exception
                ' Exceptions are shown to the user rather than left to escape this Async Sub.
                System.Windows.MessageBox.Show(ex.Message, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End Try
        Finally
            ' Always clears the working flag and progress state, including after an early Return
            ' or an exception.
            IsWorking = False
            HideProgressBar()
            Progress?.Actions?.Clear()
        End Try
    End Sub

#End Region

#Region "Classes"


#End Region

End Class

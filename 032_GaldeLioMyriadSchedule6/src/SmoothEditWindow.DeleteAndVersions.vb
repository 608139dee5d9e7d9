' Lets the editor window delete the media item it is editing, or restore a previously deleted
' version of that item, either into the same item or into another one the user picks. Deleting
' asks for confirmation, closes the player, and shows a progress window while the database deletes
' the item. It then clears edits and hides or closes the editor. Restoring reads the item's
' deleted versions and lets the user pick one by path. If the target is the open item, the editor
' and player are closed before the restore runs in the background, and the item is reopened
' afterwards. Both paths depend on the shared _MediaItem, _Player and _MyriadDatabase state, and
' restore also uses IsWorking and the window's progress bar.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.ConnectionManager
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Xceed.Wpf.Toolkit

Partial Public Class SmoothEditWindow
	Inherits System.Windows.Window
	Implements INotifyPropertyChanged, IJogable

#Region "Per-Media Item functions"

	''' <summary>
	''' Deletes the current Media Item (selected on the editor).
	''' </summary>
	Private Async Function DeleteMediaItemAsync() As Task(Of Boolean)
		Dim methodName As String = ___BRDebug.EnterMethod()

		' The default button is No, so pressing Enter cancels the delete instead of confirming it.
		If System.Windows.MessageBox.Show(String.Format("Are you sure you want to delete item {0}", _MediaItem.MediaId), GetApplicationTitle, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxResult.No) = System.Windows.MessageBoxResult.No Then
			Dim exitMethodText As String = "User didn't want to delete"
			___BRDebug.ExitMethod(exitMethodText)
			Return False
		End If
        ' The player is closed before the delete, so the player has let go of the item by the time
        ' the database removes it.
        If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
            Await _Player.CloseAsync()
        End If
		Dim win As New ProgressBarWindow()
		With win
			.Progress.MultiLine = True
			.Progress.MultiLineCaption = "Deleting Media Item " & _MediaItem.MediaId.ToString()
			.Progress.ShowSuccess = True
			.Owner = Me
			.SetCenteredOverElement(Me)
			.Show()
			' Setting Topmost on and then straight off brings the progress window to the front
			' without leaving it pinned above other windows.
			.Topmost = True : .Topmost = False
			.Focus()
		End With
		Dim ret As BooleanResult = Await _MyriadDatabase.Media.DeleteItemAsync(_MediaItem.MediaId, win.Progress)

		' A Nothing result is not counted as a failure, so it falls through to the success branch
		' below.
		If ret IsNot Nothing AndAlso ret.Result = False Then
			System.Windows.MessageBox.Show(String.Format("{0}", ret?.FailOrExceptionMessage), GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
		End If
		win.Close()
		win = Nothing
		If ret IsNot Nothing AndAlso ret.Result = False Then
			Dim exitMethodText As String = "Failed to delete"
			___BRDebug.ExitMethod(exitMethodText)
			Return False
		Else
			ClearEdits()
			' If CancelHideAsync returns False, the window is closed outright instead.
			If Await CancelHideAsync() = False Then
				Await CloseMeAsync()
			End If

			Dim exitMethodText As String = "Item deleted"
			___BRDebug.ExitMethod(exitMethodText)
			Return True
		End If
    End Function ' DeleteMediaItemAsync

    Private Async Sub ShowPreviousVersionsAsync()
        ' display a dialog box that shows the previous versions of this Media Item
        ' allows the user to choose to restore a previous version into the current Media Item

        Dim ret As ObjectResult(Of List(Of DeletedItemInfo))
        Using New WaitCursor
            ret = _MyriadDatabase.Media.ReadMediaItemPreviousVersions(_MediaItem.MediaId)
        End Using
		' The optional chaining yields Nothing when ret is Nothing, and VB treats Nothing as "" in
		' this comparison, so a missing result skips this branch. The next check then catches it.
		If ret?.FailOrExceptionMessage > "" Then
			System.Windows.MessageBox.Show(ret.FailOrExceptionMessage, GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
			Exit Sub
		ElseIf ret?.Result Is Nothing OrElse ret.Result.Count <= 0 Then
			System.Windows.MessageBox.Show("There are no previous versions of this Media item available.", GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
			Exit Sub
		End If

        ' Reverses the list in place, so the selection window shows the versions in the opposite
        ' order to how the database returned them.
        ret.Result.Reverse()
		Dim knownDeletedItems As New Dictionary(Of String, Object)
        ' Entries are keyed by path. If two versions share a path, the later one in the reversed
        ' list replaces the earlier one's caption.
        For Each kdi As DeletedItemInfo In ret.Result
            knownDeletedItems(kdi.Path) = String.Format("Deleted at: {0} - '{1}'", ModGeneral.ToLongDateTimeString(kdi.DeletionDateUtc.ToLocalTime), kdi.SimpleTitle)
        Next

        Dim selectedPath As String = SelectItemWindow.Show(Me, knownDeletedItems)
        If selectedPath Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Information, "user cancelled")
            Exit Sub
        End If

        ' The match ignores case, so a path returned with different casing still finds its
        ' version.
        Dim selectedDi As DeletedItemInfo = ret?.Result.Where(Function(x) String.Equals(x.Path, selectedPath, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        If selectedDi Is Nothing Then
            ' failsafe: shouldn't get here
            Exit Sub
        End If

        ' Starts as the open item's id, so answering Yes restores into the current item. Only a No
        ' answer replaces it with an id the user browses for.
        Dim previousVersionNumber As Integer = _MediaItem.MediaId

        Dim dr As MessageBoxResult = System.Windows.MessageBox.Show( _
                                                 String.Format("Do you want to restore the previous version that was deleted at {0} into this Media Item?" & vbCrLf & vbCrLf & "Select 'No' if you want to import into a different Media Item", selectedDi.DeletionDateUtc.ToLongDateString), _
                                                 GetApplicationTitle, System.Windows.MessageBoxButton.YesNoCancel, System.Windows.MessageBoxImage.Question)
        If dr = MessageBoxResult.Cancel Then
            Exit Sub
        ElseIf dr = MessageBoxResult.No Then
            previousVersionNumber = DbCoreUIShared.BrowseForMediaId(_MyriadDatabase, _StationId, _CurrentUser, Me, previousVersionNumber)
            ' An id of zero or less, or an item the current user may not edit, ends the restore
            ' with no further prompt.
            If previousVersionNumber <= 0 OrElse DbCoreShared.CanEditMediaItem(previousVersionNumber, _CurrentUser, False) = False Then
                Exit Sub
            End If
        End If
        Dim currentMi As ObjectResult(Of MediaItem) = Await _MyriadDatabase.Media.ReadItemAsync(previousVersionNumber)
        ' Asks before overwriting only when the target item can be read and its TotalLength is
        ' zero or more.
        If currentMi?.Result IsNot Nothing AndAlso currentMi.Result.TotalLength >= TimeSpan.Zero Then
            If System.Windows.MessageBox.Show( _
                                                     String.Format("Are you sure you want to overwrite {0}?", currentMi.ToString), _
                                                     GetApplicationTitle, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxResult.No) = MessageBoxResult.No Then
                Exit Sub
            End If
        End If
        Progress?.Actions?.Clear()
        DisplayProgressBar("Restoring previous version...")
        ' Saved before OpenEditorMode is reset below, so the reload can reopen the editor in the
        ' mode it was in.
        Dim oldOpenMode As EditMediaTypeEnum = _OpenEditorMode

        Try
            Me.IsWorking = True

            ' When restoring over the open item, the editor and player are closed first so they
            ' are not holding the item while it is replaced.
            If previousVersionNumber.Equals(_MediaItem.MediaId) Then
                ' clear editor
                _AxEditor.Editor.Close()
                Me.OpenEditorMode = EditMediaTypeEnum.None
                If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                    Await _Player.CloseAsync()
                End If
            End If

            ' Task.Run runs the restore away from the UI thread, so the window keeps responding
            ' while the progress bar is shown.
            Dim ret2 As BooleanResult = Await Task.Run(Async Function()
                                                           Return Await _MyriadDatabase.Media.RestorePreviousVersion(selectedPath, previousVersionNumber)
                                                       End Function)
			If ret2?.FailOrExceptionMessage > "" Then
				System.Windows.MessageBox.Show(String.Format("{0}", ret2.FailOrExceptionMessage), GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
				' Leaving from inside the Try still runs the Finally block, so IsWorking and the
				' progress bar are reset on failure too.
				Exit Sub
			End If


			' Only the open item needs reloading. A restore into another item leaves the editor as
			' it was.
			If previousVersionNumber.Equals(_MediaItem.MediaId) Then
				' reload editor
				Await OpenMediaAsync(_MediaItem.MediaId, MediaItemIdsList, oldOpenMode, False)
			End If

		Catch ex As Exception
			System.Windows.MessageBox.Show(String.Format("{0}", ex.Message), GetApplicationTitle, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
        Finally
            ' Runs on success, failure and exception alike, and clears the progress actions that
            ' were cleared before the restore started.
            Me.IsWorking = False
            HideProgressBar()
            Progress?.Actions?.Clear()
        End Try

    End Sub ' ShowPreviousVersionsAsync

#End Region

End Class

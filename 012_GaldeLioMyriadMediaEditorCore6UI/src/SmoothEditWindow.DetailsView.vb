' Resets the edit window and shows a media item in it. ClearDetailsAsync may offer to save pending
' edits, then swaps in an empty MediaItem and tears down the waveform, editor, player and
' temporary files; the bits in its flags change the prompt and whether the full editor opens
' afterwards. DisplayDetailsAsync shows the item already held in _MediaItem: it picks a display
' mode, draws the waveform, refreshes times, caption and buttons, then moves keyboard focus
' according to user preferences. Both methods read _CurrentUser preferences and end by asking the
' command editor to browse to the item on the dispatcher thread.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI


#Region "SmoothEditWindow"
Partial Public Class SmoothEditWindow : Inherits Window : Implements INotifyPropertyChanged, IJogable
#Region "New Details View"

    ''' <summary>
    ''' The method returns early, leaving the item and its edits in place, when the user cancels the
    ''' save question or when SaveMediaItemAsync reports failure.
    ''' </summary>
    Public Async Function ClearDetailsAsync(ByVal flags As DetailsFlagsEnum) As Task
        Dim DiscardText As String = My.Resources.PlayoutStringResources.DoYouWantToSaveChangesYouMadeToMediaItem0QuestionText
        Dim temp As String

        If _IsEdited Then
            temp = String.Format(DiscardText, _MediaItem.MediaId)
            ' The flags are tested bitwise; for example NoPrompt Or New gives a nonzero result
            ' here, so no dialog appears and unsaved edits are discarded.
            If (flags And DetailsFlagsEnum.NoPrompt) = 0 Then
                Select Case MessageBox.Show(temp, GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                    Case MessageBoxResult.Cancel : temp = "User cancelled save changes dialog" : Exit Function
                    Case MessageBoxResult.No ' do nothing
                    Case MessageBoxResult.Yes : If Await SaveMediaItemAsync() = False Then temp = "failed to save" : Exit Function
                    Case Else : ' do nothing
                End Select
            End If
        End If

        SelectedTimingEditor = Nothing
        ' Marker updates stay suppressed while the item, waveform and selection are replaced, and
        ' are re-enabled just before ClearEdits runs.
        InhibitUpdatingMarkers = True
        MediaItem = New MediaItem
        MediaItemIdsList = Nothing ' cease displaying any ‘here’
#Disable Warning CA2245 ' Do not assign a property to itself
        ' The advert lines of each per-station entry are cleared in place; the null-conditional
        ' calls skip missing entries or lists.
        If ViewModel?.MediaItemPerStationDetails IsNot Nothing Then
            For Each Item As MediaItemPerStationDetails In ViewModel.MediaItemPerStationDetails
                Item?.AdvertLines?.Clear()
            Next
        End If

#Enable Warning CA2245 ' Do not assign a property to itself
        PeakFile = Nothing
        ' The waveform view receives the new empty item with no peak file and is redrawn.
        WaveformDisplayView.MediaItem = _MediaItem
        WaveformDisplayView.PeakFile = Nothing
        WaveformDisplayView.UpdateDisplay(True)
        OpenEditorMode = EditMediaTypeEnum.Audio ' default to audio mode - can be overridden by user preferences
        SetSelectionProperties(TimeSpan.Zero, TimeSpan.Zero)
        UpdateCaption()
        HasPreviousVersions = False
        _AxEditor.Editor.Close()
        OpenEditorMode = EditMediaTypeEnum.Audio
        ' The player is closed only if it exists and is not already in the Closed state.
        If _Player IsNot Nothing Then If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then Await _Player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.None)
        PlayMode = PlayModeEnum.Edit
        ' A Nothing or empty path fails the > "" test, so this cleanup is skipped. Otherwise, only
        ' top-level files whose names contain "clipboard" in any letter case are deleted. Listing
        ' and delete errors are swallowed so that clearing can continue.
        If _TemporaryPathOverride > "" Then
            Try
                For Each File As String In IO.Directory.GetFiles(_TemporaryPathOverride, "*.*", IO.SearchOption.TopDirectoryOnly)
                    If File.IndexOf("clipboard", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        Try : IO.File.Delete(File)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
        ' The field is cleared even if the delete throws, so a later clear does not try that file
        ' again.
        If _TemporaryWavFile > "" Then
            Try : DFSDelete(_TemporaryWavFile)
            Catch ex As Exception
            End Try

            _TemporaryWavFile = Nothing
        End If
        If (flags And DetailsFlagsEnum.CoverEditor) = 0 AndAlso
            _CurrentUser IsNot Nothing AndAlso
            _CurrentUser.Preferences.SmoothEdit.OpenFullEditOnLoad Then

        End If
        InhibitUpdatingMarkers = False
        ClearEdits()
        UpdateButtons()
        ' The full editor opens only after all of the state above has been reset.
        If (flags And DetailsFlagsEnum.New) <> 0 Then
            Await OpenFullEditorAsync(flags)
        End If
        Await Application.Current.Dispatcher.InvokeAsync(Sub() _MediaCommandEditor?.BrowseToMediaItem())
    End Function

    ''' <summary>
    ''' The mode argument is resolved before the waveform is drawn. The times, caption, buttons and
    ''' item-type field states are refreshed only after that drawing has been awaited.
    ''' </summary>
    Private Async Function DisplayDetailsAsync(ByVal displayMode As EditMediaTypeEnum) As Task
        Using wc As New WaitCursor
            DebugEditing("displayMode:" & displayMode.ToString, 5)

            DebugEditing("Allow Edit Info:" & _AllowEditInformation, 5)
            If _AllowEditInformation Then
                Dim item As MediaItem = _MediaItem
            End If
            ' For example, a user whose OpenFullEditOnLoad preference is False gets Audio. A user
            ' with that preference set, or no user at all, gets Video.
            If displayMode = EditMediaTypeEnum.None Then
                If _CurrentUser Is Nothing Then : displayMode = EditMediaTypeEnum.Video
                ElseIf _CurrentUser.Preferences.SmoothEdit.OpenFullEditOnLoad Then : displayMode = EditMediaTypeEnum.Video
                Else : displayMode = EditMediaTypeEnum.Audio
                End If
            End If
            Await DisplayWaveformAsync(displayMode)
            Await Application.Current.Dispatcher.InvokeAsync(Sub() _MediaCommandEditor?.BrowseToMediaItem())
            DebugEditing("Calling CheckAndUpdateTimes")
            CheckAndUpdateTimes(False)
            UpdateCaption()
            UpdateButtons()
            ViewModel.SetCanChangeItemType() ' enable/disable fields depending on the item type
            Try
                ' Focus errors are ignored, so a failure here does not stop the preference-driven
                ' focus step below.
                ItemTitleTextBox.Focus() ' added 2016-01-22 to be able to navigate to the next items easier when focus is on the title.
            Catch ex As Exception
            End Try
            ' Only SelfDrive and MasterControl content move focus. SelfDrive focuses the editor
            ' host in Video mode, or otherwise the waveform view, and in each case only if that
            ' control is visible.
            If _CurrentUser IsNot Nothing AndAlso _CurrentUser.Preferences.SmoothEdit.SetFocusToMediaContentOnLoad Then
                Select Case _MediaItem.ContentType
                    Case MediaContentTypesEnum.SelfDrive
                        Try
                            If _OpenEditorMode = EditMediaTypeEnum.Video Then
                                If _EditorHost.Visibility = Visibility.Visible Then _EditorHost.Focus()
                            ElseIf WaveformDisplayView.Visibility = Visibility.Visible Then
                                WaveformDisplayView.Focus()
                            End If
                        Catch ex As Exception
                            If _OpenEditorMode = EditMediaTypeEnum.Video Then
                                If _EditorHost.Visibility = Visibility.Visible Then _EditorHost.Focus()
                            ElseIf WaveformDisplayView.Visibility = Visibility.Visible Then
                                WaveformDisplayView.Focus()
                            End If
                        End Try
                    Case MediaContentTypesEnum.MasterControl : Try : CommandTextBox.Focus() : Catch ex As Exception : End Try
                End Select
            End If
        End Using
        ' Title suggestions are switched on after the wait cursor has been disposed.
        ItemTitleTextBox.AllowSuggestions = True
    End Function
    ''' <summary>
    ''' As an Async Sub, this lets a caller start the waveform drawing without awaiting it, so that
    ''' caller cannot know when drawing finishes.
    ''' </summary>
    Private Async Sub DisplayWaveForm(displayMode As EditMediaTypeEnum?)
        Await DisplayWaveformAsync(displayMode)
    End Sub

#End Region
End Class
#End Region

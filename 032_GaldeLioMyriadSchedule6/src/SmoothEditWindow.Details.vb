Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Commands
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerState
Imports GaldeLio.MyriadMediaEngineCore6.Properties
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.Multimedia6
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports GaldeLio.Common6.WPF.Extensions

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region "Load and Save Media Item"

    ''' <summary>
    ''' Clear the Media item details, discarding edits if required.
    ''' </summary>
    Public Async Function ClearDetailsAsync(flags As DetailsFlagsEnum) As Task
        ___BRDebug.EnterMethod()
        Dim Result As Boolean
        If _IsEdited Then
            Dim Message As String
            Message = "Do you want to save the changes you made to the Media item " & _MediaItem.MediaId & "?"
            ' With NoPrompt the question is skipped and unsaved edits are discarded without
            ' saving.
            If (flags And DetailsFlagsEnum.NoPrompt) = DetailsFlagsEnum.NoPrompt Then
            Else
                Select Case MessageBox.Show(Message, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
                    Case MessageBoxResult.Yes
                        Result = Await SaveMediaItemAsync()
                        ' A failed save returns before anything is cleared, so the item and its
                        ' edits stay loaded.
                        If Result = False Then
                            ___BRDebug.ExitMethod("failed to save")
                            Return
                        End If
                    Case MessageBoxResult.No
                    ' Cancel also leaves the item and its edits untouched.
                    Case MessageBoxResult.Cancel
                        ___BRDebug.ExitMethod("User cancelled save changes dialog")
                        Return
                End Select
            End If

        End If

        SelectedTimingEditor = Nothing

        ' Stays True while the item, waveform, editor and player are reset, and is set back to
        ' False only after that teardown.
        InhibitUpdatingMarkers = True

        MediaItem = New MediaItem
        ' Keep track of list in case work in progress is restored
        MediaItemIdsList = Nothing

        ' Get the Remote Commentary Text Boxes, and clear them.
        If ViewModel?.MediaItemPerStationDetails IsNot Nothing Then
            For Each Details As MediaItemPerStationDetails In ViewModel.MediaItemPerStationDetails
                Details?.AdvertLines?.Clear()
            Next Details
        End If

        PeakFile = Nothing
        WaveFormDisplay.MediaItem = _MediaItem
        WaveFormDisplay.PeakFile = Nothing

        ' Erase the waveform so we can't play or configure anything.
        WaveFormDisplay.UpdateDisplay(True)
        OpenEditorMode = EditMediaTypeEnum.EditMediaTypeNone 'EditMediaTypeEnum.EditMediaTypeWaveform
        SetSelectionProperties(TimeSpan.Zero, TimeSpan.Zero)
        UpdateCaption()

        ' Make sure the WAVE file is closed.
        _AxEditor.Editor.Close()
        OpenEditorMode = EditMediaTypeEnum.EditMediaTypeNone

        If _Player IsNot Nothing Then
            ' CloseAsync is only awaited when the player is not already closed.
            If _Player.State.Status <> MediaPlayerState.StatusEnum.Closed Then
                Await _Player.CloseAsync()
            End If
        End If

        ' Playback goes back to waveform mode for the next item.
        PlayMode = PlayModeEnum.PlayModeWaveForm

        ' Tidy temporary files BUT only when nothing else should go wrong.
        If _TemporaryPathOverride > "" Then
            ' A missing or unreadable folder is ignored so clearing continues.
            Try
                For Each FileName As String In Directory.GetFiles(_TemporaryPathOverride, "*.*", SearchOption.TopDirectoryOnly)
                    ' The match is on the full path that GetFiles returns, case-insensitive; only
                    ' top-level files in the override folder whose path contains "clipboard" are
                    ' deleted.
                    If FileName.IndexOf("clipboard", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        Try
                            File.Delete(FileName)
                        Catch ex As Exception
                            ' If it fails FOR any reason, then whatever.....
                        End Try
                    End If
                Next
            Catch ex As Exception
                ' Again, just in case.
            End Try
        End If

        If _TemporaryWavFile > "" Then
            Try
                DFSDelete(_TemporaryWavFile)
            Catch ex As Exception
                ' We really dont care.
            End Try
            ' Cleared even if the delete failed, so the file is not tried again on the next clear.
            _TemporaryWavFile = Nothing
        End If
        ' Solution Make it optional to open or close Full Editor on Load.

        If (flags And DetailsFlagsEnum.CoverEditor) <> DetailsFlagsEnum.CoverEditor Then
            Dim TestOpen As Boolean
            If _CurrentUser IsNot Nothing Then
                TestOpen = _CurrentUser.Preferences.SmoothEdit.OpenFullEditOnLoad
            End If
        End If

        ' Allow the user to edit information.
        InhibitUpdatingMarkers = False

        ClearEdits()
        UpdateButtons()

        ' The New flag opens the full editor on the freshly cleared item.
        If (flags And DetailsFlagsEnum.New) <> 0 Then
            Await OpenFullEditorAsync(flags)
        End If

        ' Awaiting an empty dispatcher call lets work already queued at Normal priority run before
        ' this method completes.
        Await Application.Current.Dispatcher.InvokeAsync(
            Sub()
            End Sub)

        ___BRDebug.ExitMethod()
    End Function
#End Region

#Region "Progress Tracking."
    ' *** Displaying Timings.

    Private Async Function DisplayDetailsAsync(displayMode As EditMediaTypeEnum) As Task
        Const loggingTag As String = "displayMode:"

        ' Log the fact we called this.
        ___BRDebug.EnterMethod(loggingTag & displayMode.ToString)
        Dim WaitCursor As New WaitCursor
        Try
            ___BRDebug.Append("Allow Edit Info:" & _AllowEditInformation)
            If _AllowEditInformation Then
                Dim LocalMediaItem As MediaItem
                LocalMediaItem = _MediaItem
            End If

            ' Why do we overwrite the user selection here, EVERY TIME.
            If displayMode = EditMediaTypeEnum.EditMediaTypeDefault Then
                ' Mode parameter can override preference. but almost everything calls this routine with no/empty parameter 
                ' with an empty parameter look at the preference
                If _CurrentUser Is Nothing Then
                    displayMode = EditMediaTypeEnum.EditMediaTypeWaveform
                Else
                    ' SMOOTHEDIT
                    If _CurrentUser.Preferences.SmoothEdit.OpenFullEditOnLoad Then
                        displayMode = EditMediaTypeEnum.EditMediaTypeWaveform
                    Else
                        displayMode = EditMediaTypeEnum.EditMediaTypeNone   ' simple edit
                    End If
                End If
            End If

            Await DisplayWaveformAsync(displayMode)

            ' Make sure Timing Editors are visible at right times.
            Await Application.Current.Dispatcher.InvokeAsync(
                Sub()
                End Sub)

            ' Standard code from Item details
            ___BRDebug.Append("Calling CheckAndUpdateTimes")
            CheckAndUpdateTimes(False)
            UpdateCaption()
            UpdateButtons()

            SetCanChangeItemType()

            ' BSS-1615  * SmoothEdit should now default the focus to the Title field (this is the preferred behaviour, but if the user changes their preferences from Prompts, this special rule shall overrule those preferences and force the focus to the Title).
            Try
                ' Title gets focus first; the block below can move focus to the media content when
                ' that preference is set.
                ItemTitleTextBox.Focus()
            Catch ex As Exception
                ' just in case, we dont care
            End Try

            If _CurrentUser IsNot Nothing AndAlso _CurrentUser.Preferences.SmoothEdit.SetFocusToMediaContentOnLoad Then
                Select Case _MediaItem.ContentType
                    Case MediaContentTypesEnum.Audio
                        Try
                            Select Case _OpenEditorMode
                                Case EditMediaTypeEnum.EditMediaTypeWaveform
                                    ' Focus is only attempted on a visible control, because a
                                    ' hidden element cannot take keyboard focus.
                                    If _EditorHost.Visibility = Visibility.Visible Then
                                        _EditorHost.Focus()
                                    End If
                                Case Else
                                    If WaveFormDisplay.Visibility = Visibility.Visible Then
                                        WaveFormDisplay.Focus()
                                    End If
                            End Select
                        Catch ex As Exception
                            Select Case _OpenEditorMode
                                Case EditMediaTypeEnum.EditMediaTypeWaveform
                                    If _EditorHost.Visibility = Visibility.Visible Then
                                        _EditorHost.Focus()
                                    End If
                                Case Else
                                    If WaveFormDisplay.Visibility = Visibility.Visible Then
                                        WaveFormDisplay.Focus()
                                    End If
                            End Select
                        End Try
                    ' Image sequences put focus on the command box instead of a waveform.
                    Case MediaContentTypesEnum.ImageSequence
                        Try
                            CommandTextBox.Focus()
                        Catch ex As Exception
                        End Try
                End Select
            End If
        Finally
            ' Disposed in Finally so the wait cursor ends even when a step throws.
            WaitCursor?.Dispose()

        End Try
        ' Runs only when the Try block above finished without an exception.
        ItemTitleTextBox.AllowSuggestions = True

        ' Log exit.
        ___BRDebug.ExitMethod()
    End Function

    ''' <summary>
    ''' Callers cannot await this, and exceptions from DisplayWaveformAsync are raised on the
    ''' dispatcher instead of being returned.
    ''' </summary>
    Private Async Sub DisplayWaveForm(displayMode As EditMediaTypeEnum?)
        Await DisplayWaveformAsync(displayMode)
    End Sub

#End Region

End Class

' Keeps the editor window's command availability and focus in step with its state, and scans the
' current media item's audio levels. The refresh and update helpers only ask bound commands to
' re-query CanExecute, so they need to be called after anything those commands test has changed.
' The player predicates compare a player's media id with the window's _MediaItem, which must be
' set before they run. The level scan and OnScanProgressReported both work through the window's
' Progress object, and a successful scan stores its rounded summary on _MediaItem.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6

Partial Public Class SmoothEditWindow
    Inherits Window

    Private Sub RefreshScanWaveformCommand()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Maps scan progress notifications onto the window's progress bar. Started shows the bar with
    ''' the scanning text, Finished hides it, and Progress copies the current action's progress
    ''' value into the shared Progress object. Any other reason is ignored.
    ''' </summary>
    Private Sub OnScanProgressReported(p As ProgressReason)
        Select Case p.Reason
            Case ProgressReason.ReasonEnum.Started
                DisplayProgressBar(GeneralResources.ScanningFileEllipsisText)
            Case ProgressReason.ReasonEnum.Finished
                HideProgressBar()
            Case ProgressReason.ReasonEnum.Progress
                Progress.CurrentActionProgress = p.Progress.CurrentActionProgress
        End Select
    End Sub

    Private Sub RefreshScanWaveformCommandState()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub ClearEditsCallback()
        ClearEdits()
    End Sub

    Private Sub RefreshMediaItemNavigationCommands()
        NextMediaItemCommand.RaiseCanExecuteChanged()
        PreviousMediaItemCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub UpdateMediaItemNavigationCommands()
        NextMediaItemCommand.RaiseCanExecuteChanged()
        PreviousMediaItemCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub UpdateScanWaveformCommand()
        ScanWaveformCommand.RaiseCanExecuteChanged()
    End Sub

    Private Function IsActivePlayerForCurrentItem(p As MediaPlayerBase) As Boolean
        ' True only when the player holds the current item and is not playing. A paused or stopped
        ' player for the same item qualifies, but a playing one does not.
        Return p.MediaId = _MediaItem.MediaId And Not (p.State.Status = MediaPlayerState.StatusEnum.Playing)
    End Function

    Private Sub RefreshEditorCommands()
        AudioEditorActionCommand.RaiseCanExecuteChanged()
        ScanWaveformCommand.RaiseCanExecuteChanged()
        OpenFullEditCommand.RaiseCanExecuteChanged()
    End Sub

    Private Sub UpdateEditorCommands()
        AudioEditorActionCommand.RaiseCanExecuteChanged()
        ScanWaveformCommand.RaiseCanExecuteChanged()
        OpenFullEditCommand.RaiseCanExecuteChanged()
    End Sub

    Private Function IsPlayerForCurrentItem(p As MediaPlayerBase) As Boolean
        Return p.MediaId = _MediaItem.MediaId
    End Function

    ''' <summary>
    ''' Focuses the hosted editor only while it is visible. Any exception from the visibility check
    ''' or the focus call is caught and discarded so the caller carries on. FocusAxEditor2 to
    ''' FocusAxEditor8 behave the same way.
    ''' </summary>
    Private Sub FocusAxEditor1()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor2()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor3()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor4()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor5()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor6()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor7()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusAxEditor8()
        Try
            If _AxEditor.Visible Then
                _AxEditor.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function PlayerMatchesCurrentItem(p As MediaPlayerBase) As Boolean
        Return p.MediaId = _MediaItem.MediaId
    End Function

    ''' <summary>
    ''' Scans the current item's file for levels under a wait cursor. Returns True only when the
    ''' scan reports success and produces levels.
    ''' </summary>
    Private Function ScanMediaItemLevels() As Boolean
        Using waitCursor As New WaitCursor()
            Dim scanner As New ScanFileForLevels()
            ' Hands the first entry of Progress.Actions to the scanner, or Nothing when Actions is
            ' Nothing or empty. The threshold is 0.5 converted from a percentage to decibels.
            Dim result As BooleanResult = scanner.ScanFile(_MediaItem.MediaLocation, MultimediaApi.ConvertPercentageToDecibels(0.5), Progress.Actions?.FirstOrDefault(), Nothing)
            If result?.FailOrExceptionMessage() > "" Then
                ' Turns off the wait cursor's override before the warning box is shown.
                waitCursor.DisableCursorOverride = True
                MessageBox.Show(String.Format("{0}", result.FailOrExceptionMessage()), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If
            ' A failed scan, or one without levels, returns False here and leaves any existing
            ' _MediaItem.Levels unchanged. The warning above may already have been shown.
            If result?.Result = False OrElse scanner.Levels Is Nothing Then
                Return False
            End If
            ' Creates the Levels container on demand so the summary can be stored on an item that
            ' has none yet.
            If _MediaItem.Levels Is Nothing Then
                _MediaItem.Levels = New MediaItemLevels()
            End If
            ' Rounds the scanned values to one decimal place before storing them on the item.
            _MediaItem.Levels.LevelsSummary = scanner.Levels.RoundValuesToDecimalPlaces(1)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Event data for a close request. HideWindow starts as False, so handlers see False unless
    ''' something sets it.
    ''' </summary>
    Public Class CloseDelegateArgs
        Inherits EventArgs

        Public HideWindow As Boolean = False
    End Class

End Class

' Sets loop points, imports now-playing items from CUE files and plays them, opens a media packet
' from the categorisation tab, and launches the future moves editor for the open media item. The
' loop setters take the selection or the playhead, keep start at or before end, call CheckTimings,
' recue the player and refresh the four nudge commands. CUE import appends the same items to the
' model list and, wrapped as view models, to the tab's list, then refreshes the markers. Future
' moves editing needs a saved, unedited, schedulable item, and HasFutureMoves is re-read after the
' dialog closes.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI.ConsoleFader
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadAXWrappers.PSQAudioEditorAx
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.FutureMoves
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.LanviVia
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.Packets
Imports System.IO
Imports System.Windows
Imports GaldeLio.MyriadMediaEngineCore6.UI.SmoothEdit

Imports MyResources = GaldeLio.MyriadMediaEditorCore6.UI.My.Resources.PlayoutStringResources

Partial Public Class SmoothEditWindow

    #Region "Reimplement IJogable" ' ########################################################################################################################################

    Private Async Sub SetLoopStart(item As MediaLoopTiming)
        If TypeOf item Is MediaLoopTiming Then
            ' A selection's start takes priority over the playhead position.
            item.Start = If(HasMediaSelection, SelectedStartTime, CurrentPosition)
            ' Stops the loop from inverting. For example, moving start to 12.0s past an end of
            ' 10.0s gives end = min(12.5s, media end), which is 12.2s in a 12.2s file.
            If item.Start > item.End Then item.End = Min(item.Start.Add(TimeSpan.FromSeconds(0.5)), MediaItem.MediaLength.End)

            MediaItem.CheckTimings()
            ' Recues the item so the player uses the new loop timing.
            Await CueMediaItemIntoPlayerAsync(True, False)

            ' Both loop ends may have moved, so all four nudge commands re-query whether they can
            ' run.
            NudgeLoopStartLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopStartRightCommand.RaiseCanExecuteChanged()
            NudgeLoopEndLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopEndRightCommand.RaiseCanExecuteChanged()
        End If
    End Sub

    Private Async Sub SetLoopEnd(item As MediaLoopTiming)
        If TypeOf item Is MediaLoopTiming Then
            item.End = If(HasMediaSelection, SelectedEndTime, CurrentPosition)
            ' Mirrors SetLoopStart. An end of 3.0s set before a start of 5.0s moves start to
            ' max(2.5s, media start).
            If item.End < item.Start Then item.Start = Max(item.End.Subtract(TimeSpan.FromSeconds(0.5)), MediaItem.MediaLength.Start)

            MediaItem.CheckTimings()
            Await CueMediaItemIntoPlayerAsync(True, False)

            NudgeLoopStartLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopStartRightCommand.RaiseCanExecuteChanged()
            NudgeLoopEndLeftCommand.RaiseCanExecuteChanged()
            NudgeLoopEndRightCommand.RaiseCanExecuteChanged()
        End If
    End Sub

    #End Region ' ##################################################################################################################################################

    #Region "Now Playing Items Tab" ' ########################################################################################################################

    Private Async Sub ImportNowPlayingFromCueFileAsync()
        Dim FileOpenDialog As New Microsoft.Win32.OpenFileDialog() With {.Filter = "All CUE files|*.cue;|All Files|*.*", .FilterIndex = 0, .Title = "Select a file to import:", .CheckFileExists = True, .DefaultExt = "cue", .FileName = ""}
        ' The method returns early when the dialog is cancelled or the chosen file has no length.
        Dim Result As Boolean? = FileOpenDialog.ShowDialog(Me)
        If Result = False Then GoTo DoNowt
        Dim FilePath As String = FileOpenDialog.FileName

        ' Load the file.
        If GetFileLength(FilePath) <= 0 Then GoTo DoNowt

        ' The reader reports failure through the result's message rather than by throwing.
        Dim MyResult As ObjectResult(Of List(Of MediaNowPlayingItem)) = Await CUEFileReader.ReadItemsAsync(FilePath)
        If Not MyResult Is Nothing Then
            ' A failure message is shown as a warning, and nothing is imported.
            If MyResult.FailOrExceptionMessage > "" Then
                MessageBox.Show($"{MyResult.FailOrExceptionMessage}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Else
                ' A missing or empty list imports nothing and shows no message.
                If Not (MyResult.Result Is Nothing OrElse Not MyResult.Result.Any) Then
                    _MediaItem.NowPlayingItems.AddRange(MyResult.Result)
                    ' Items are wrapped in the same order, so the tab's list lines up with the
                    ' model list.
                    NowPlayingItems.AddRange(MyResult.Result.Select(Function(item) New MediaNowPlayingItemViewModel(item)))
                    _MediaItem.UpdateNowPlayingItemMarkers()
                    ' The marker id is 2000 plus the index of the last now-playing item. For
                    ' example, 3 existing items plus 2 imported gives a count of 5 and marker
                    ' 2004.
                    UpdateMarker(CType(2000 + _MediaItem.NowPlayingItems.Count - 1, MediaItemTimingPointsEnum))
                    NudgeNowPlayingItemStartLeftCommand.RaiseCanExecuteChanged()
                    NudgeNowPlayingItemStartRightCommand.RaiseCanExecuteChanged()
                    NudgeNowPlayingItemEndLeftCommand.RaiseCanExecuteChanged()
                    NudgeNowPlayingItemEndRightCommand.RaiseCanExecuteChanged()
                End If
                FileOpenDialog = Nothing
            End If
        End If

DoNowt:
    End Sub

    ''' <summary>
    ''' Plays only the item's range: it seeks to the item's start, selects start plus length, and
    ''' switches to selection play mode.
    ''' </summary>
    Private Async Sub PlayNowPlayingItem(item As MediaNowPlayingItemViewModel)
        If Not _MediaItem Is Nothing AndAlso Not item Is Nothing Then
            Await SeekToPositionAsync(item.Model.Start)
            SetSelection(item.Model.Start, item.Model.Length)
            PlayMode = MyriadAXWrappers.PSQAudioEditorAx.PlayModeEnum.Selection
            ' The call is a toggle, so it is guarded to avoid pausing playback that is already
            ' running.
            If Not TransportStatus = SmoothEditTransportStatusEnum.Playing Then PlayPauseToggleAsync()
        End If
    End Sub

    #End Region ' ############################################################################################################################################

    #Region "Categorisation Tab" ' ###########################################################################################################################

    Private Async Sub MediaEditorCategorisationControl_OnOpenMediaPacketClicked(sender As MediaEditorCategorisationControl, e As OpenMediaPacketEventArgs)
        ' A packet reference of 0 means there is no packet to open.
        If Not e Is Nothing AndAlso Not e.PacketReference = 0 Then Dim PacketWindow As MediaPacketWindow = Await PlayoutCoreUIShared.EditMediaPacketAsync(Me, _MyriadDatabase, e.StationId, _CurrentUser, e.PacketReference, Nothing, Nothing)
    End Sub

    #End Region ' ############################################################################################################################################

    #Region "Future Moves Madness" ' #########################################################################################################################

    Private Async Sub EditFutureMoves()
        ' The checks run in order: missing item, unsaved new item, unsaved edits, non-schedulable
        ' type. Each shows a warning and stops.
        If ViewModel?.MediaItem Is Nothing Then Exit Sub

        If ViewModel.IsNewItem Then
            MessageBox.Show(MyResources.YouNeedToSaveItemBeforeYouCanEditItsFutureMovesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        If ViewModel.IsEdited Then
            MessageBox.Show(MyResources.YouNeedToSaveChangesToThisItemBeforeYouCanEditItsFutureMovesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If
        If Not ViewModel.MediaItem.IsItemTypeSchedulable Then
            MessageBox.Show(MyResources.YouCanOnlyAddFutureMovesForSongsLinksText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        ' The busy cursor covers the database load. Leaving the Using block, including the jump to
        ' AllOver, disposes it.
        Using BusyCursor As New WaitCursor(Me)
            Dim MediaItemFutureMovesWindow As New MediaItemFutureMovesWindow(_MyriadDatabase) With {.Owner = Me}
            Dim FutureMovesLoaded As Boolean = Await MediaItemFutureMovesWindow.LoadMediaItemFutureMovesAsync(ViewModel.MediaItem.MediaId)
            If Not FutureMovesLoaded Then
                MediaItemFutureMovesWindow = Nothing
                GoTo AllOver
            End If

            ' Stops the cursor override so the modal dialog shows the normal cursor.
            BusyCursor.DisableCursorOverride = True

            MediaItemFutureMovesWindow.ShowDialog()

            ' The flag is re-read from the database because the dialog may have added or removed
            ' moves. When the item isn't schedulable or Schedule Plus is off, the flag is set to
            ' False.
            If ViewModel.MediaItem.IsItemTypeSchedulable AndAlso ViewModel.IsSchedulePlusEnabled Then
                Dim HasFutureMovesResult As BooleanResult = _MyriadDatabase.Media.ReadMediaItemHasFutureMoves(ViewModel.MediaItem.MediaId)
                ViewModel.HasFutureMoves = IsSuccess(HasFutureMovesResult)
            Else
                ViewModel.HasFutureMoves = False
            End If
        End Using

AllOver:
    End Sub

    #End Region ' ############################################################################################################################################

End Class

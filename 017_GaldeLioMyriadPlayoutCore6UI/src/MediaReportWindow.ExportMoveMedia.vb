' Adds two operator actions on the media items selected in the library grid: exporting their files
' to a chosen folder, either copied or converted to a chosen audio format, and moving them to new
' media ids from a chosen start. Both follow the same pattern. They check the selection and
' confirm with message boxes, then set IsBusy and show an owned ProgressBarWindow bound to a
' ProgressClass. They process items one at a time, awaiting each, and ask whether to continue
' after a failure. They then record a MetricsWatcher event, and a Finally block closes the
' progress window and clears IsBusy. Exceptions go to AppendException2 and are not rethrown.
Imports System.IO
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.Common6.UI.UISharedGeneral

''' <summary>
''' Presents a list of Media Items for the operator to perform further actions on
''' </summary>
Partial Public Class MediaReportWindow
    Inherits Window

    ''' <summary>
    ''' Only a useSpecificFormat of True opens the format chooser; Nothing or False copies each file
    ''' with its own extension. Every early exit uses Exit Try, so the Finally block still closes
    ''' the progress window, resets IsBusy and pairs ExitMethod2 with EnterMethod2.
    ''' </summary>
    Private Async Function ExportMediaFilesAsync(ByVal useSpecificFormat As Boolean?) As Task

        EnterMethod2(DebugMode.Normal, "")

        Dim progressWindow As ProgressBarWindow = Nothing

        Try

            ' If the library control, its view model or its media is missing, the method stops
            ' without a message.
            If (MediaLibraryControl?.ViewModel?.MyriadMedia Is Nothing) Then Exit Try

            If Not CanExportMediaFiles(useSpecificFormat) Then Exit Try

            Dim audioFormat As AudioFormat = Nothing
            Dim chosenPath As String = Nothing

            Dim invalidContentTypeCount As Integer
            Dim item As MediaItemViewModel

            'first scan all items are of the correct media type
            For Each item In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
                ' Ident items count as exportable alongside Audio; every other content type is
                ' counted as invalid.
                If item.ContentType <> MediaContentTypesEnum.Audio AndAlso item.ContentType <> MediaContentTypesEnum.Ident Then
                    invalidContentTypeCount += 1
                End If
            Next

            If invalidContentTypeCount <> 0 Then
                Dim invalidsText As String
                ' With a single selected item that is invalid, nothing would be left to export, so
                ' the user is warned and the export stops instead of being offered a partial
                ' export.
                If MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Count = 1 Then
                    invalidsText = PlayoutStringResources.SelectedMediaItemNotAnAudioMediaItemSoCannotBeExportedText
                    MessageBox.Show(invalidsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Exit Try
                End If

                ' For example, with 5 items selected and 2 invalid, the count 2 is formatted into
                ' the text, and the question below offers to export the other 3.
                If invalidContentTypeCount = 1 Then
                    invalidsText = PlayoutStringResources.OneOfSelectedMediaItemsNotAnAudioMediaItemText
                Else
                    invalidsText = String.Format(PlayoutStringResources.ValueItemsYouHaveSelectedAreNotAudioMediaItemsText, invalidContentTypeCount)

                End If
                ' The default button is No, so pressing Enter cancels. Yes continues with the
                ' invalid items still in the selection, and the export loop skips them.
                Select Case MessageBox.Show(
                            String.Format(PlayoutStringResources.ValueSoCannotBeExportedDoYouWantToExportOnlyAudioItemsAnywayQuestionText, invalidsText, Environment.NewLine),
                            GetApplicationTitle(),
                            MessageBoxButton.YesNo,
                            MessageBoxImage.Question,
                            MessageBoxResult.No)
                    Case MessageBoxResult.Yes

                    Case MessageBoxResult.No
                        Exit Try
                End Select

            End If

            chosenPath = BrowseForFolder.ShowDialog(Me, PlayoutStringResources.SelectDirectoryToExportMediaFilesToText, "")
            ' A cancelled or blank folder choice ends the export before anything is busy or shown.
            If String.IsNullOrWhiteSpace(chosenPath) Then Exit Try

            If useSpecificFormat.HasValue AndAlso useSpecificFormat.Value Then
                audioFormat = New AudioFormat
                ' audioFormat stays Nothing unless the chooser is accepted, and Nothing later
                ' selects a plain copy instead of a conversion. Cancelling the chooser ends the
                ' export.
                If Not MultimediaUIMethods.ShowFormatChooser(audioFormat, Me, AudioFormat.FormatTypeEnum.Default, AudioFormat.FormatChooserSectionEnum.All) Then
                    Exit Try
                End If
            End If

            IsBusy = True

            Dim progress As New ProgressClass

            progressWindow = New ProgressBarWindow
            progressWindow.Owner = Me
            progressWindow.Progress = progress
            progress.SetStarted()
            progress.CurrentActionCaption = PlayoutStringResources.ExportingMediaItemsEllipsisText

            progressWindow.Show()

            ' The selection is copied into a fixed array because each await lets the UI run, and
            ' the grid selection could change while the loop is still working through it.
            Dim mediaItemViewModels(MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Count - 1) As MediaItemViewModel
            MediaLibraryControl.SearchResultsRadGrid.SelectedItems.CopyTo(mediaItemViewModels, 0)

            Dim exportFileTitle As String
            Dim hasExported As Boolean
            Dim userHasChosenToStop As Boolean

            ' mediaItemCount holds the last index, not the number of items, so the loop condition
            ' uses <=.
            Dim mediaItemCount As Integer = mediaItemViewModels.Count - 1
            Dim mediaItemIndex As Integer
            Dim exportedCount As Integer

            While mediaItemIndex <= mediaItemCount
                Dim mediaItem = mediaItemViewModels(mediaItemIndex).MediaItem

                ' Items whose content is known to be missing, and items that are neither Audio
                ' nor Ident, are skipped. Other content states are still attempted, and
                ' skipping one does not move the progress bar.
                If mediaItem.ContentExists <> ContentExistsEnum.No AndAlso
                   (mediaItemViewModels(mediaItemIndex).ContentType = MediaContentTypesEnum.Audio OrElse
                    mediaItemViewModels(mediaItemIndex).ContentType = MediaContentTypesEnum.Ident) Then
                    progress.CurrentActionCaption = String.Format(PlayoutStringResources.Exporting0Of1MediaItemsEllipsisText, mediaItemIndex + 1, mediaItemViewModels.Count)

                    progress.CurrentActionCaption = String.Format(PlayoutStringResources.ExportingItem0Of1MediaItem2ToFileEllipsisText,
                                                                  mediaItemIndex + 1,
                                                                  mediaItemViewModels.Count,
                                                                  mediaItem.MediaId.ToString)

                    ' The file name comes from GetExportFiletitle plus an extension. When
                    ' converting, the extension matches the target format. When copying,
                    ' Path.GetExtension keeps the source file's extension including its dot, so a
                    ' MediaLocation ending in .wav gives a .wav file.
                    If audioFormat IsNot Nothing Then 'convert
                        exportFileTitle = Path.Combine(chosenPath, _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(mediaItem, "") & "." & MultimediaMethods.GetAudioFileExtension(audioFormat.FormatType))
                    Else 'copy
                        exportFileTitle = Path.Combine(chosenPath, _MyriadDatabase.DatabaseSettings.Media.GetExportFiletitle(mediaItem, "") & Path.GetExtension(mediaItem.MediaLocation))
                    End If

                    ' The export runs on the thread pool so the window stays responsive. The
                    ' lambda reads mediaItemIndex and exportFileTitle, which are not changed until
                    ' this await completes.
                    hasExported = Await Task.Run(Function()
                                                     Return mediaItemViewModels(mediaItemIndex).MediaFile.ExportToFile(exportFileTitle, audioFormat, MyriadDatabase, progress)
                                                 End Function)

                    ' The percentage uses floating division over all selected items. With 4 items,
                    ' finishing index 1 gives 2 / 4 * 100 = 50.
                    progress.CurrentActionProgress = (mediaItemIndex + 1) / mediaItemViewModels.Count * 100

                    If hasExported Then exportedCount += 1

                    ' A failed export prompts only when more items follow, and a failure on the
                    ' last item ends silently. For example, a failure at index 2 of 5 gives 5 - 2
                    ' - 1 = 2 remaining. That number includes items that may later be skipped.
                    If Not hasExported AndAlso mediaItemIndex < mediaItemViewModels.Count - 1 Then
                        'failed to export

                        Dim remainingItemCount = mediaItemViewModels.Count - mediaItemIndex - 1
                        Dim remainingText As String
                        If remainingItemCount = 1 Then
                            remainingText = PlayoutStringResources.DoYouWantToContinueExportingRemaining1MediaItemQuestionText
                        Else
                            remainingText = String.Format(PlayoutStringResources.DoYouWantToContinueExportingRemaining0MediaItemsQuestionText, remainingItemCount)
                        End If
                        ' The default button is Yes, so the export continues unless the user
                        ' explicitly chooses No.
                        Select Case MessageBox.Show(remainingText,
                                                    GetApplicationTitle(),
                                                    MessageBoxButton.YesNo,
                                                    MessageBoxImage.Question,
                                                    MessageBoxResult.Yes)
                            Case MessageBoxResult.Yes

                            Case MessageBoxResult.No
                                userHasChosenToStop = True

                        End Select

                    End If

                    ' Leaving the loop still reaches SetFinished, the metrics event and the
                    ' completion message, so a stopped run reports the items exported so far.
                    If userHasChosenToStop Then
                        Exit While
                    End If
                End If

                mediaItemIndex += 1
            End While

            progress.SetFinished()

            ' The caller type is worked out from the current stack trace. The integer counts are
            ' turned into strings by Visual Basic implicit conversion when the dictionary is
            ' filled.
            Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
            Dim eventProperties = New Dictionary(Of String, String) From {
                {"callerType", callerType.ToString},
                {"invalidContentTypeCount", invalidContentTypeCount},
                {"exportedCount", exportedCount}
            }

            MetricsWatcher.TrackEvent("ExportMediaFiles", eventProperties, Nothing)

            ' When the user, preferences or setting is missing, the lifted comparison yields
            ' Nothing, which the If treats as false, so the plain completion message is shown
            ' instead.
            If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True Then
                Select Case MessageBox.Show(
                        String.Format(PlayoutStringResources.ValueMediaItemsWereExportedTo122DoYouWantToOpenThisFolderInExplorerQuestionText, exportedCount, chosenPath, Environment.NewLine),
                        GetApplicationTitle(),
                        MessageBoxButton.YesNo,
                        MessageBoxImage.Question,
                        MessageBoxResult.Yes)
                    Case MessageBoxResult.Yes
                        Try
                            Using process As New Process
                                process.StartInfo.FileName = "explorer.exe"
                                ' The /root switch opens Explorer on the export folder, and the
                                ' quotes keep paths with spaces intact. Any failure to start
                                ' Explorer is swallowed so that it is not reported as an export
                                ' error.
                                process.StartInfo.Arguments = String.Format("/root,""{0}""", chosenPath)
                                process.Start()

                            End Using
                        Catch ex As Exception

                        End Try
                    Case MessageBoxResult.No
                End Select
            Else
                MessageBox.Show(
                    String.Format(PlayoutStringResources.YourMediaItemsHaveBeenExportedTo0Text, chosenPath),
                    GetApplicationTitle,
                    MessageBoxButton.OK,
                    MessageBoxImage.Information)
            End If

        Catch ex As Exception
            ' Because the exception is handled here, the awaiting caller always sees a completed
            ' task.
            AppendException2(ex)
        Finally
            ' progressWindow is still Nothing when the method exits before the export starts, so
            ' the check avoids a null reference.
            If progressWindow IsNot Nothing Then progressWindow.Close()
            IsBusy = False
            ExitMethod2(DebugMode.Normal, "")
        End Try

    End Function

    ''' <summary>
    ''' Moves each selected item to the id that ReadFirstAvailableId returns, searching from the
    ''' chosen start id for the first item and from each previous target after that. The permission
    ''' check runs before the Try, so its early return calls ExitMethod2 itself.
    ''' </summary>
    Private Async Function MoveMedia() As Task

        EnterMethod2(DebugMode.Normal, "")

        ' The selection is copied into a list so that items the user cannot edit can be removed
        ' from it without touching the grid.
        Dim selectedMediaItems As New List(Of MediaItemViewModel)
        Dim selectedItem As MediaItemViewModel

        For Each selectedItem In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            selectedMediaItems.Add(selectedItem)
        Next

        Dim cannotEditItems = GetCannotEditItems(selectedMediaItems)

        ' Yes continues without the uneditable items. No can first deselect those items in the
        ' grid, and then ends the method without moving anything.
        If cannotEditItems IsNot Nothing AndAlso cannotEditItems.Count > 0 Then
            Select Case MessageBox.Show(String.Format(PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteWillNotBeDeletedDoYouWantToContinueQuestionText, cannotEditItems.Count),
                                        GetApplicationTitle(),
                                        MessageBoxButton.YesNo,
                                        MessageBoxImage.Question,
                                        MessageBoxResult.No)
                Case MessageBoxResult.Yes

                Case MessageBoxResult.No
                    Select Case MessageBox.Show(PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText,
                                        GetApplicationTitle(),
                                        MessageBoxButton.YesNo,
                                        MessageBoxImage.Question,
                                        MessageBoxResult.No)
                        Case MessageBoxResult.Yes
                            cannotEditItems.ForEach(AddressOf UnselectGridItem)
                        Case MessageBoxResult.No
                    End Select

                    ExitMethod2(DebugMode.Normal, "user cancelled due to not having edit permissions to some items")
                    Return
            End Select

            ' Only the Yes path reaches this line, because the No path has already returned.
            cannotEditItems.ForEach(Sub(cei) selectedMediaItems.Remove(cei))
        End If

        Dim progressWindow As ProgressBarWindow = Nothing
        Dim progress As ProgressClass = Nothing

        Try

            ' A result of zero or less means the user made no choice, and the move is abandoned.
            Dim firstTargetMediaId = DbCoreUIShared.BrowseForMediaId(DirectCast(MediaLibraryControl.MyriadDatabase, MyriadDatabaseBase),
                                                                     MediaLibraryControl.StationId,
                                                                     MediaLibraryControl.CurrentUser,
                                                                     Me,
                                                                     0,
                                                                     MediaContentTypesEnum.Audio)

            If firstTargetMediaId <= 0 Then
                Exit Try
            End If

            ' The check assumes the items land on consecutive ids. For example, a start of 990
            ' with 15 items needs ids up to 990 + 14 = 1004, which is refused when MaxMediaId is
            ' 1000.
            If firstTargetMediaId + selectedMediaItems.Count - 1 > MediaLibraryControl.MyriadDatabase.MaxMediaId Then
                MessageBox.Show(String.Format(PlayoutStringResources.The0SelectedMediaItemsCannotBeMovedToMediawallStartingAtAsMaximumMediaIdIsText,
                                              selectedMediaItems.Count, firstTargetMediaId.ToInvariantString, MediaLibraryControl.MyriadDatabase.MaxMediaId.ToInvariantString),
                                GetApplicationTitle,
                                MessageBoxButton.OK,
                                MessageBoxImage.Warning)
                Exit Try
            End If

            ' Any id already in use within the target range triggers a warning, which defaults to
            ' No. If the user continues anyway, each item's actual target is still chosen through
            ' ReadFirstAvailableId in the loop.
            Dim notEmptyMediaItems = MediaLibraryControl.MyriadDatabase.Media.ReadIdsInUse(firstTargetMediaId,
                                                                                           firstTargetMediaId + selectedMediaItems.Count - 1,
                                                                                           False,
                                                                                           False)

            If notEmptyMediaItems IsNot Nothing AndAlso notEmptyMediaItems.Count > 0 Then

                Select Case MessageBox.Show(String.Format(PlayoutStringResources.ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToMoveMediaItemsAnywayQuestionText,
                                                           selectedMediaItems.Count, firstTargetMediaId, Environment.NewLine),
                                            GetApplicationTitle,
                                            MessageBoxButton.YesNo,
                                            MessageBoxImage.Exclamation,
                                            MessageBoxResult.No)
                    Case MessageBoxResult.Yes

                    Case MessageBoxResult.No
                        Exit Try
                End Select
            End If

            ' This is the last confirmation before items are moved, and it defaults to No.
            ' Cancelling here still passes through the Finally block, which is harmless because
            ' the progress objects are still Nothing.
            Select Case MessageBox.Show(String.Format(PlayoutStringResources.AreYouDefinitelySureYouWantStartThisMassMoveItemsThisProcessCannotBeUndoneText, selectedMediaItems.Count),
                            GetApplicationTitle,
                            MessageBoxButton.YesNo,
                            MessageBoxImage.Question,
                            MessageBoxResult.No)
                Case MessageBoxResult.Yes

                Case MessageBoxResult.No
                    Exit Try
            End Select

            IsBusy = True

            progress = New ProgressClass

            progressWindow = New ProgressBarWindow
            progressWindow.Owner = Me
            progressWindow.Progress = progress
            progress.SetStarted()
            progress.CurrentActionCaption = PlayoutStringResources.MovingMediaItemsEllipsisText

            progressWindow.Show()

            Dim moveOK As Boolean

            Dim finalIndex As Integer = selectedMediaItems.Count - 1
            Dim currentIndex As Integer
            Dim movedCount As Integer
            Dim newMediaId As Integer

            While currentIndex <= finalIndex
                Dim mediaItem = selectedMediaItems(currentIndex)

                newMediaId = MediaLibraryControl.MyriadDatabase.Media.ReadFirstAvailableId(firstTargetMediaId, False)
                progress.CurrentActionCaption = String.Format(PlayoutStringResources.MovingMediaItem0To1EllipsisText, mediaItem.MediaId, newMediaId)

                moveOK = Await MediaLibraryControl.MyriadDatabase.Media.MoveItemAsync(mediaItem.MediaId, newMediaId, Nothing, False)

                ' For example, with 8 items, finishing index 3 gives 4 / 8 * 100 = 50 percent.
                progress.CurrentActionProgress = (currentIndex + 1) / selectedMediaItems.Count * 100

                If moveOK Then
                    movedCount += 1
                Else
                    ' Choosing No leaves the whole Try block, so the metrics event for this run is
                    ' not recorded. The Finally block still finishes the progress and closes the
                    ' window.
                    Select Case MessageBox.Show(PlayoutStringResources.DoYouWantToContinueMovingRemainingMediaItemsQuestionText,
                                    GetApplicationTitle(),
                                    MessageBoxButton.YesNo,
                                    MessageBoxImage.Question,
                                    MessageBoxResult.Yes)
                        Case MessageBoxResult.Yes

                        Case MessageBoxResult.No
                            Exit Try
                    End Select
                End If

                ' The start id moves forward even after a failed move, so the next search starts
                ' from the id that the failed item would have taken.
                firstTargetMediaId = newMediaId

                currentIndex += 1
            End While

            ' This event is recorded only when the loop runs to the end, and movedCount counts
            ' only successful moves.
            Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace)
            Dim eventProperties = New Dictionary(Of String, String) From {
                {"callerType", callerType.ToString},
                {"movedItemCount", movedCount}
            }

            MetricsWatcher.TrackEvent("MoveMediaItems", eventProperties, Nothing)

        Catch ex As Exception
            AppendException2(ex)
        Finally
            ' Unlike the export, the move marks progress finished in the Finally block, so this
            ' also happens on a cancel or an exception once the progress object exists.
            If progress IsNot Nothing Then
                progress.SetFinished()
            End If
            If progressWindow IsNot Nothing Then
                progressWindow.Close()
            End If
            IsBusy = False
            ExitMethod2(DebugMode.Normal, "")
        End Try

    End Function

End Class

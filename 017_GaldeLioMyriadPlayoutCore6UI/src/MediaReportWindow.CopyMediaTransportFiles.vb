' Copies the media items selected in the library grid into a run of media ids the user chooses,
' and exports the same selection as zip transport files into a folder the user picks. Both
' routines first copy the grid's selected items into an array and then walk it. While they do, a
' ProgressClass instance drives a progress window owned by this window. Each reports a count to
' MetricsWatcher and passes any exception to AppendException2. Their Finally blocks close the
' progress window and clear IsBusy on every exit, including the early returns from the opening
' dialogs.
Imports System.Threading.Tasks
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Serialisers
Imports GaldeLio.MyriadCore6.Utils
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.SmoothStream6.Clients

''' <summary> Window to allow User to view and report on issues, such as missing media, with selected playlist. </summary>
Partial Public Class MediaReportWindow
    Inherits Window

    ''' <summary>
    ''' Copies each selected item in turn to a free media id found from the id the user browses to,
    ''' awaiting each copy before starting the next.
    ''' </summary>
    Private Async Function CopyMedia() As Task

        ' Declared outside the Try so Finally can reach them; they stay Nothing when the method
        ' leaves before copying starts, which the ?. calls in Finally allow for.
        Dim progressUI As Common6.UI.ProgressBarWindow = Nothing
        Dim progress As ProgressClass = Nothing
        Try
            Dim sourceFromMediaId As Integer = DbCoreUIShared.BrowseForMediaId(MediaLibraryControl.MyriadDatabase, MediaLibraryControl.StationId, MediaLibraryControl.CurrentUser, Me, 0, MyriadCore6.MediaContentTypesEnum.Audio)

            ' A result below 1 ends the method here, before any check or copy.
            If sourceFromMediaId < 1 Then
                Exit Function
            End If

            ' Sized from the selection count; with nothing selected the upper bound is -1, giving
            ' an empty array and a loop that never runs.
            Dim copyMediaItems As MediaItemViewModel() = New MediaItemViewModel(MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Count - 1) {}
            MediaLibraryControl.SearchResultsRadGrid.SelectedItems.CopyTo(copyMediaItems, 0)

            ' Checks that the whole block fits: starting at 100 with 5 items the last id is 104,
            ' so a MaxMediaId of 103 stops the copy before anything is written.
            If sourceFromMediaId + copyMediaItems.Count - 1 > MediaLibraryControl.MyriadDatabase.MaxMediaId Then
                ' cannot be copied
                MessageBox.Show(String.Format(PlayoutStringResources.The0SelectedMediaItemsCannotBeCopiedToMediawallStartingAtAsMaximumMediaIdIsText, copyMediaItems.Count, sourceFromMediaId.ToInvariantString(), MediaLibraryControl.MyriadDatabase.MaxMediaId.ToInvariantString()), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Function
            End If

            Dim usedMediaIds As List(Of Integer) = MediaLibraryControl.MyriadDatabase.Media.ReadIdsInUse(sourceFromMediaId, sourceFromMediaId + copyMediaItems.Count - 1, False, False)
            ' Any id already in use in that block makes the user confirm, with No as the default
            ' button; a Nothing list skips the question.
            If usedMediaIds IsNot Nothing AndAlso (usedMediaIds.Count > 0 AndAlso MessageBox.Show(String.Format(PlayoutStringResources.ThereAreNot0EmptyMediaItemsInContinuousSequenceStartingAt122DoYouWantToCopyMediaItemsAnywayQuestionText, copyMediaItems.Count, sourceFromMediaId, Environment.NewLine), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No) = MessageBoxResult.No) Then
                Exit Function
            End If

            IsBusy = True

            progress = New ProgressClass()
            progressUI = New Common6.UI.ProgressBarWindow With {
                .Owner = Me,
                .Progress = progress
            }
            progress.SetStarted()
            progress.CurrentActionCaption = PlayoutStringResources.CopyingMediaItemsEllipsisText
            progressUI.Show()

            Dim itemCount As Integer = copyMediaItems.Count - 1
            Dim copiedCount As Integer = 0
            Dim copyToMediaId As Integer
            For itemIndex As Integer = 0 To itemCount
                Dim copyMediaItem As MediaItemViewModel = copyMediaItems(itemIndex)

                ' what mediaId are we copying to?
                copyToMediaId = MediaLibraryControl.MyriadDatabase.Media.ReadFirstAvailableId(sourceFromMediaId, False)

                ' The caption shows the source id and the target id just read for it.
                progress.CurrentActionCaption = String.Format(PlayoutStringResources.CopyingMediaItem0To1EllipsisText, copyMediaItem.MediaId, copyToMediaId)

                ' CopyItemAsync reports into the same progress object, and its Boolean result
                ' drives both the prompt below and the copied count.
                Dim itemCopied As Boolean = Await MediaLibraryControl.MyriadDatabase.Media.CopyItemAsync(copyMediaItem.MediaId, copyToMediaId, progress, False)
                ' This is measured after the current item counts as done. With 4 items, it reads
                ' 100 after the last one.
                progress.CurrentActionProgress = (itemIndex + 1) / copyMediaItems.Count * 100
                If Not itemCopied Then
                    ' Answering No leaves the method at once, so no metrics event is sent, though
                    ' Finally still closes the progress window.
                    If MessageBox.Show(PlayoutStringResources.DoYouWantToContinueCopyingRemainingMediaItemsQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                        Exit Function
                    End If
                End If

                If itemCopied Then
                    copiedCount += 1
                End If
                ' The next item's lookup starts from the id this item was given, whether or not
                ' its copy succeeded.
                sourceFromMediaId = copyToMediaId
            Next

            ' The caller type comes from a fresh stack trace and is sent with the number of items
            ' actually copied.
            Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
            Dim properties As New Dictionary(Of String, String) From {
                {"callerType", callerType.ToString()},
                {"copiedItemCount", CStr(copiedCount)}
            }
            MetricsWatcher.TrackEvent("CopyMediaItems", properties, Nothing)
        Catch ex As Exception
            AppendException2(ex)
        Finally
            progress?.SetFinished()
            progressUI?.Close()
            IsBusy = False
        End Try

    End Function

    ''' <summary>
    ''' Writes one zip transport file per selected item into a folder the user picks, asking after a
    ''' failure whether to go on.
    ''' </summary>
    Private Async Function ExportTransportFiles() As Task

        Dim progressUI As Common6.UI.ProgressBarWindow = Nothing
        Try
            ' A missing control, view model or media object ends the method without any message.
            If MediaLibraryControl?.ViewModel?.MyriadMedia Is Nothing Then
                Exit Function
            End If

            If Not CanExportTransportFiles() Then
                Exit Function
            End If

            Dim outputFolder As String = Common6.UI.BrowseForFolder.ShowDialog(Me, "Select the directory to export Transport Files to", "")
            If String.IsNullOrWhiteSpace(outputFolder) Then
                Exit Function
            End If

            IsBusy = True

            Dim progress As New ProgressClass()
            progressUI = New Common6.UI.ProgressBarWindow With {
                .Owner = Me,
                .Progress = progress
            }
            progress.SetStarted()
            progress.CurrentActionCaption = PlayoutStringResources.CreatingTransportFilesEllipsisText
            progressUI.Show()

            Dim copyMediaItems As MediaItemViewModel() = New MediaItemViewModel(MediaLibraryControl.SearchResultsRadGrid.SelectedItems.Count - 1) {}
            MediaLibraryControl.SearchResultsRadGrid.SelectedItems.CopyTo(copyMediaItems, 0)

            ' Held in a local so the lambda given to Task.Run reads this one reference.
            Dim database = _MyriadDatabase

            Dim itemCount As Integer = copyMediaItems.Count - 1
            Dim createdCount As Integer = 0
            For itemIndex As Integer = 0 To itemCount
                Dim copyMediaItem = copyMediaItems(itemIndex).MediaItem

                progress.CurrentActionCaption = String.Format(PlayoutStringResources.ExportingItem0Of1MediaItem2ToTransportFileEllipsisText, itemIndex + 1, copyMediaItems.Count, copyMediaItem.MediaId.ToString())

                ' export transport item
                Dim copyToFile As String = System.IO.Path.Combine(outputFolder, database.DatabaseSettings.Media.GetExportFiletitle(copyMediaItem, "") & ".zip")
                ' The export runs on the thread pool so the window stays responsive.
                Dim itemOK As Boolean = Await Task.Run(Function() database.Media.ExportTransportFile(copyMediaItem.MediaId, copyToFile, New MyriadMedia.ExportTransportFileParams With {.Item = copyMediaItem}))
                ' Counted after each item whatever its result, so a failed export still advances
                ' the bar.
                progress.CurrentActionProgress = (itemIndex + 1) / copyMediaItems.Count * 100

                If itemOK Then
                    createdCount += 1
                End If

                ' Only a failure before the last item prompts; with 5 items (itemCount 4), a
                ' failure at index 1 leaves 4 - 1 = 3 remaining, and the singular text is used
                ' only when exactly one remains.
                If Not itemOK AndAlso itemIndex < itemCount Then
                    Dim remainingItemCount As Integer = itemCount - itemIndex
                    Dim question As String
                    If remainingItemCount = 1 Then
                        question = PlayoutStringResources.DoYouWantToContinueCreatingRemaining1TransportFileQuestionText
                    Else
                        question = String.Format(PlayoutStringResources.DoYouWantToContinueCreatingRemainingTransportFilesQuestionText, remainingItemCount)
                    End If

                    If MessageBox.Show(question, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.No Then
                        ' Exit For, unlike the copy routine's exit, still reaches the metrics
                        ' event and the completion message.
                        Exit For
                    End If
                End If
            Next

            ' Marked finished before the modal result dialogs below are shown.
            progress.SetFinished()
            Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
            Dim properties As New Dictionary(Of String, String) From {
                {"callerType", callerType.ToString()},
                {"createdCount", CStr(createdCount)}
            }
            MetricsWatcher.TrackEvent("ExportTransportFiles", properties, Nothing)

            ' Comparing a null-propagated chain with True gives Nothing when any part is missing,
            ' which If treats as False, so such a user gets the plain information message.
            If _CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True Then
                If MessageBox.Show(String.Format(PlayoutStringResources.ValueTransportFilesWereCreatedIn1223Text, createdCount, outputFolder, Environment.NewLine, PlayoutStringResources.DoYouWantToOpenThisFolderInExplorerQuestionText), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
                    Try
                        ' open Windows Explorer at this folder
                        Using fileExplorer As New Process
                            fileExplorer.StartInfo.FileName = "explorer.exe"
                            ' The path is wrapped in quotes so a folder name with spaces reaches
                            ' Explorer as one argument.
                            fileExplorer.StartInfo.Arguments = $"/root,""{outputFolder}"""
                            ' End Using disposes only this Process object; the Explorer window it
                            ' started keeps running.
                            fileExplorer.Start()
                        End Using
                    Catch ex As Exception
                        ' well, try
                    End Try
                End If
            Else
                MessageBox.Show(String.Format(PlayoutStringResources.YourTransportItemsHaveBeenExportedTo0Text, outputFolder), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        Catch ex As Exception
            AppendException2(ex)
        Finally
            ' progress is local to the Try, so this block only closes the window and clears
            ' IsBusy.
            progressUI?.Close()
            IsBusy = False
        End Try

    End Function

End Class

' Two grid actions on the media report window: copying attribute values from one station to other
' stations, and deleting many media items at once. Both read the rows selected in the search
' results grid and ask what to do about rows returned by GetCannotEditItems. They then confirm
' with the user and run the long operation asynchronously behind a ProgressBarWindow that offers
' cancel. The copy path builds a placeholder item for CopyMediaItemAttributesWindow and passes the
' user's choices to MediaItemAttributeCopier. The delete path removes items one at a time and then
' refreshes the window state on the dispatcher.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Threading.Tasks
Imports System.Collections.Generic
Imports System.Linq
Imports pr = GaldeLio.MyriadPlayoutCore6.UI.My.Resources.PlayoutStringResources
Imports dr = GaldeLio.MyriadPlayoutCore6.UI.My.Resources.DatabaseResources
Imports gr = GaldeLio.Multimedia6.UI.My.Resources.MultimediaStringResources

Partial Public Class MediaReportWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Methods"

    ''' <summary>
    ''' Async Sub, so callers cannot await it; errors from the copy itself are caught below and
    ''' shown in a message box.
    ''' </summary>
    Private Async Sub CopyItemAttributesToOtherStationsAsync()

        Dim items As List(Of MediaItemViewModel)
        Dim selectedMediaItems As New List(Of MediaItemViewModel)

        ' Copies the grid selection into a local list so later filtering does not change which
        ' rows stay selected in the grid.
        For Each item In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            selectedMediaItems.Add(CType(item, MediaItemViewModel))
        Next

        items = GetCannotEditItems(selectedMediaItems)

        ' Answering No cancels the whole action, and a second prompt can deselect the blocked
        ' rows. Answering Yes drops them from the local list only, so they stay selected in the
        ' grid.
        If items IsNot Nothing AndAlso items.Count > 0 Then
            If MessageBox.Show(String.Format(pr.ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeChangedDoYouWantToContinueQuestionText,
                                             items.Count),
                               GetApplicationTitle(),
                               MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                If MessageBox.Show(pr.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                    items.ForEach(AddressOf UnselectGridItem)
                End If

                Exit Sub

            Else
                items.ForEach(Sub(x)
                                  selectedMediaItems.Remove(x)
                              End Sub)
            End If
        End If

        ' Also reached when every selected item was on the cannot-edit list and was removed above.
        If selectedMediaItems Is Nothing OrElse selectedMediaItems.Count = 0 Then
            MessageBox.Show(pr.YouMustSelectAtLeastOneItemBeforeYouCanUseMassChangeText,
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Take(2) stops the Distinct scan early; any count other than 1 means mixed types. For
        ' example, types A, A, B give distinct A, B, so the count is 2 and the copy is refused.
        If selectedMediaItems.Select(Function(x) x.ItemType).Distinct.Take(2).ToList.Count <> 1 Then
            'could be a DPE and a traffic item!
            MessageBox.Show(pr.YouCanOnlyCopyCategoryAndOrAttributesFromOneStationToAnotherForMultipleItemsTheyAreAllSameItemTypeText,
                            GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' Attributes are read for the station the library control is currently showing, and that
        ' station is also the copy source passed to the copier.
        Dim stationId As Integer = MediaLibraryControl.AttributesStationId
        ' Placeholder item that holds the union of attribute types across the selection, each with
        ' value 0. For example, items with types {3,5} and {5,7} give a source with 3, 5 and 7, so
        ' the dialog offers every type any item has.
        Dim formSourceItem As New MediaItem With {.ItemType = selectedMediaItems.FirstOrDefault.ItemType}

        'get combined attribute types
        For Each mi In selectedMediaItems
            For Each attr In mi.MediaItem.GetAttributesForStation(stationId)
                If Not formSourceItem.HasAttributeType(stationId, attr.AttributeType) Then
                    formSourceItem.AddAttribute(stationId, attr.AttributeType, 0)
                End If
            Next
        Next

        ' The dialog receives the window's _StationId, which can differ from the stationId read
        ' from the library control above.
        Dim copyWindow As New CopyMediaItemAttributesWindow(MyriadDatabase, formSourceItem, _StationId) With {
            .Owner = Me
        }

        Dim result = copyWindow.ShowDialog

        ' ShowDialog returns a nullable Boolean; only an explicit True continues, and Nothing or
        ' False does nothing.
        If result IsNot Nothing AndAlso result.Value Then
            Dim copier As New MediaItemAttributeCopier(_MyriadDatabase)
            ' The token source is created here so the progress window's cancel button can stop the
            ' copier through the token passed below.
            Dim progress As New ProgressClass With {
                  .ShowCancel = True,
                  .CancellationTokenSource = New CancellationTokenSource
            }
            Dim progressWindow As New ProgressBarWindow(progress) With {
                .Owner = Me
            }

            progressWindow.Show()

            Try
            ' Only attribute types ticked in the dialog are copied, identified by their type
            ' codes.
            Dim sourceTypes = copyWindow.SourceMediaItemAttributes.Where(Function(x) x.Selected).Select(Function(y) y.AttributeTypeCode).ToList
            Dim copyResult = Await copier.CopyItemAttributesAsync(selectedMediaItems.Select(Function(x) x.MediaItem).ToList,
                                                                  sourceTypes,
                                                                  stationId,
                                                                  copyWindow.SelectedStationIds,
                                                                  True,
                                                                  progress, progress.CancellationTokenSource.Token)
            ' Closed before the result prompts so the progress window does not stay on top of
            ' them.
            progressWindow.Close()

            If copyResult.Warnings.Any Then
                If MessageBox.Show(String.Format(pr.ValueItemsWereUpdatedThereWereSomeWarningsReportedWouldYouLikeToSeeListWarningsQuestionText,
                                                 copyResult.ChangedItems.Count),
                                   GetApplicationTitle(),
                                   MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
                    ' Warnings are written one per line to a temporary text file, which is then
                    ' opened with its associated program. Any failure in this step is ignored, so
                    ' the copy result stands either way.
                    Dim txtFile As String = GetTempFilename("txt")
                    Try
                        File.WriteAllText(txtFile, String.Join(vbCrLf, copyResult.Warnings))
                        System.Diagnostics.Process.Start(txtFile)
                    Catch ex As Exception
                    End Try
                End If
            Else
                MessageBox.Show(String.Format(pr.ValueItemsWereUpdatedText,
                                              copyResult.ChangedItems.Count),
                                GetApplicationTitle(),
                                MessageBoxButton.OK,
                                MessageBoxImage.Information)
            End If
            Catch ex As Exception
                ' The progress window is closed on error as well, since the success path closes it
                ' only after the await completes.
                progressWindow.Close()
                MessageBox.Show(ex.Message,
                                GetApplicationTitle(),
                                MessageBoxButton.OK,
                                MessageBoxImage.Error)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Every early Exit Try jumps past the Catch to the dispatcher cleanup at the end, so the busy
    ''' state and the search count are refreshed even when the user backs out.
    ''' </summary>
    Private Async Sub ExecuteMassDelete()
        EnterMethod2(DebugMode.Trace, "")

        ' Declared outside the Try so the cleanup can close it. It stays Nothing when the user
        ' aborts before deletion starts, which is why the cleanup uses ?.Close.
        Dim progressWindow As ProgressBarWindow = Nothing

        Try

            Dim items As List(Of MediaItemViewModel)
            Dim itemCount As Integer
            Dim multipleItem = pr.MediaItemsPluralText
            Dim newLine = Environment.NewLine
            Dim appTitle As String = GetApplicationTitle()
            Dim message As String
            Dim messagePart2 As String
            Dim messagePart3 As String
            Dim messagePart4 As String
            Dim selectedMediaItems As New List(Of MediaItemViewModel)

            For Each item In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
                selectedMediaItems.Add(CType(item, MediaItemViewModel))
            Next

            ' Same permission filtering as the copy action, but here the aborted path leaves
            ' through Exit Try rather than Exit Sub.
            items = GetCannotEditItems(selectedMediaItems)

            If items IsNot Nothing AndAlso items.Count > 0 Then
                If MessageBox.Show(String.Format(pr.ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteWillNotBeDeletedDoYouWantToContinueQuestionText,
                                                 items.Count),
                                   GetApplicationTitle(),
                                   MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then

                    If MessageBox.Show(pr.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                        items.ForEach(AddressOf UnselectGridItem)
                    End If

                    Exit Try

                Else

                    items.ForEach(Sub(x)
                                      selectedMediaItems.Remove(x)
                                  End Sub)

                End If

            End If

            If selectedMediaItems Is Nothing OrElse selectedMediaItems.Count = 0 Then
                MessageBox.Show(pr.YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMassDeleteFeatureText,
                                GetApplicationTitle(),
                                MessageBoxButton.OK,
                                MessageBoxImage.Exclamation)
                Exit Try

            Else

                itemCount = selectedMediaItems.Count

                ' A single item gets one confirmation that names it. Several items get four
                ' prompts in a row, alternating YesNo and OKCancel, each defaulting to the
                ' negative answer, and any refusal aborts.
                If itemCount = 1 Then
                    If MessageBox.Show(String.Format(pr.AreYouSureYouWantToDeleteThisItem0QuestionText, selectedMediaItems.FirstOrDefault.MediaItem?.ToString),
                                       GetApplicationTitle(),
                                       MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then

                        Exit Try

                    End If
                Else
                    ' These two parts are reused as format arguments in every multi-item prompt
                    ' below.
                    messagePart2 = pr.ThisWillPermanentlyRemoveAllMediaAssociatedInformationText
                    messagePart3 = pr.CannotBeUndoneTextUpper

                    message = String.Format(pr.AreYouSureYouWantToDelete0SelectedMediaItemsText,
                                            itemCount, newLine, messagePart2, messagePart3)

                    messagePart4 = String.Format(pr.AreYouReallySureYouWantToDeleteThe0SelectedMediaItemsText,
                                                 itemCount, newLine, messagePart2, messagePart3)

                    If MessageBox.Show(Me, message, appTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        Exit Try

                    End If

                    If MessageBox.Show(Me, messagePart4, appTitle, MessageBoxButton.OKCancel, MessageBoxImage.Question, MessageBoxResult.Cancel) = MessageBoxResult.Cancel Then
                        Exit Try

                    End If

                    ' messagePart4 is reused for each later prompt because each one is shown
                    ' before the next is built.
                    messagePart4 = String.Format(pr.NoHonestlyAreYouAbsolutelyPositiveThatYouWantToDeleteSelectedMediaItemsText,
                                                 itemCount, newLine, messagePart2, messagePart3)

                    If MessageBox.Show(Me, messagePart4, appTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        Exit Try

                    End If

                    ' The argument order differs from the earlier prompts, with newLine first and
                    ' multipleItem added; it must match this resource's placeholders.
                    messagePart4 = String.Format(pr.OkLastChanceDontGoRunningToYourEngineerOrGaldeLioIfYouGetThisWrongAbsolutelyPositiveThatYouWantToDeleteText,
                                                 newLine, itemCount, multipleItem, messagePart2, messagePart3)

                    If MessageBox.Show(Me, messagePart4, appTitle, MessageBoxButton.OKCancel, MessageBoxImage.Question, MessageBoxResult.Cancel) = MessageBoxResult.Cancel Then
                        Exit Try

                    End If

                End If

            End If

            ' Set only after all confirmations pass and cleared in the dispatched cleanup.
            IsBusy = True
            ' itemCount is converted to String for the metrics dictionary.
            Dim evt As New Dictionary(Of String, String) From {{"itemCount", itemCount}}
            MetricsWatcher.TrackEvent("massDelete", evt, Nothing)

            ' No token source here; cancel is checked through progress.Cancel between items, so a
            ' delete already in progress completes.
            Dim progress As New ProgressClass(pr.MassDeleteText) With {.ShowCancel = True}
            progressWindow = New ProgressBarWindow(progress) With {
                .Owner = Me
            }

            progressWindow.Show()
            progressWindow.Progress.SetStarted()

            ' Sized to itemCount, since at most every selected item can be deleted.
            Dim deletedItems As New List(Of MediaItemViewModel)(itemCount)
            Dim itemIndex As Integer
            Dim lastItem As Integer = itemCount - 1
            Dim mediaItem As MediaItemViewModel
            Dim result As BooleanResult

            For itemIndex = 0 To lastItem

                If progress.Cancel Then Exit For

                mediaItem = selectedMediaItems(itemIndex)
                progressWindow.Progress.CurrentActionCaption = String.Format(dr.DeletingMediaItemValueText, mediaItem.MediaId.ToString)
                ' Permissions are ignored on the database call because items the user may not edit
                ' were already removed from the list above.
                result = Await MediaLibraryControl.MyriadDatabase.Media.DeleteItemAsync(mediaItem.MediaId,
                                                                                        Nothing,
                                                                                        New Media.DeleteItemParams(flags:=MyriadMedia.WriteMediaItemFlags.IgnorePermissions)).ConfigureAwait(False)

                ' A failed delete shows its message and the loop moves on to the next item.
                ' Failures do not advance the bar, so it can finish below 100.
                If result Is Nothing OrElse result?.Result = False Then
                    MessageBox.Show(String.Format("{0}", result?.FailOrExceptionMessage),
                                    GetApplicationTitle(),
                                    MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                Else
                    ' Division gives a Double before scaling. For example, the third of four items
                    ' gives (2+1)/4*100 = 75.
                    progressWindow.Progress.CurrentActionProgress = ((itemIndex + 1) / itemCount) * 100
                    deletedItems.Add(mediaItem)
                End If

            Next

        Catch ex As Exception
            ' Reports the error with False as the last argument and falls through to the same
            ' cleanup as the other paths.
            ReportError(pr.MassDeletingSelectedMediaItemsText, ex, False)
        End Try

        ' Queued on the dispatcher and not awaited. It refreshes the result count, closes any
        ' progress window, reapplies attribute permissions, and clears IsBusy and ItemsChanged.
        DispatchService.InvokeAsync(Sub()
                                        MediaLibraryControl.PopulateSearchResultsCountAndLabel()
                                        progressWindow?.Close()
                                        SetAttributesPermissions()
                                        IsBusy = False
                                        ItemsChanged = False
                                    End Sub)

        ExitMethod2(DebugMode.Trace, "")
    End Sub

#End Region

End Class

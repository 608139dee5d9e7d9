' Exports the media library's currently filtered items to a CSV file chosen by the user, and
' starts a mass change on the items selected in the search grid. The export builds the whole CSV
' in memory and writes the file only if every row converts without error; otherwise it reports up
' to five errors and creates no file. Both the view model and the window are flagged busy for the
' duration, and the flags are always cleared in a Finally block, including on early exits. The
' mass change first filters out items the user may not edit, then opens a modal changer window
' after it has initialised.
Imports System.Windows
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.WindowLibrary
Imports Telerik.Windows.Controls
Imports Telerik.Windows
Imports System.Globalization
Imports Microsoft.Win32
Imports System.IO
Imports Localisation = GaldeLio.MyriadPlayoutCore6.UI.My.Resources

Partial Public Class MediaReportWindow
    Inherits Window

#Region " Export "

    Public Async Sub ExportToCSVAsync()
        Dim sfg As New SaveFileDialog
        Dim filterindex As Integer = 1
        Dim InitialDirectory As String = ""
        sfg.Filter = "CSV File (*.csv)|*.csv"
        sfg.FilterIndex = IIf(filterindex = -1, 1, filterindex)
        If InitialDirectory > "" AndAlso CheckDirectoryIsValid(InitialDirectory, True) = CheckDirectoryResultsEnum.Success Then
            sfg.InitialDirectory = InitialDirectory
        End If
        sfg.Title = Localisation.My.Resources.GeneralResources.ExportToWhichFileQuestionText
        sfg.OverwritePrompt = True
        sfg.FileName = "*.csv"
        sfg.DefaultExt = "csv"
        Dim FileName As String
        ' A failure while showing the dialog is reported and the export ends before any busy state
        ' is set.
        Try
            If sfg.ShowDialog(Me) <> True Then
                Exit Sub
            Else
                FileName = sfg.FileName
            End If
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText, ex, False)
            Exit Sub
        End Try
        sfg = Nothing

        Dim mediaLibraryViewModel = MediaLibraryControl.ViewModel
        Dim errors As New List(Of String)
        mediaLibraryViewModel.IsBusy = True
        Me.IsBusy = True

        Try

            ' Rows go to an in-memory StringWriter, so a partial file is never left on disk when
            ' some rows fail.
            Using streamWriter As New StringWriter()
                Using csvWriter As New CsvHelper.CsvWriter(streamWriter, New CsvHelper.Configuration.CsvConfiguration(CultureInfo.InvariantCulture) With {
                     .HasHeaderRecord = True,
                     .Delimiter = ","
                     })

                    ' The header comes from the ExportMediaItem type's members; NextRecordAsync
                    ' ends the header row so the first record starts on a new line.
                    csvWriter.WriteHeader(GetType(ExportMediaItem))
                    Await csvWriter.NextRecordAsync()

                    ' The export takes the filtered display items rather than the grid selection,
                    ' so it matches what the list shows.
                    For Each mi In MediaLibraryControl.ViewModel.FilteredDisplayItems
                        ' A failure on one item is recorded with its media ID and the loop carries
                        ' on, so every failing item is collected.
                        Try
                            csvWriter.WriteRecord(New ExportMediaItem(mi))
                            Await csvWriter.NextRecordAsync()
                        Catch ex As Exception
                            errors.Add(String.Format(My.Resources.PlayoutStringResources.MediaItem0Colon1Text, mi.MediaId, ex.Message))
                        End Try
                    Next
                    If errors.Count = 0 Then
                        File.WriteAllText(FileName, streamWriter.ToString())
                    Else

                        ' At most five errors are listed: with 8 errors, 5 are shown and the
                        ' "first errors" message gets both counts; with 3 errors, all are shown
                        ' and the shorter message is used.
                        Dim firstvisible As Integer = If(errors.Count > 5, 5, errors.Count)
                        Dim mesg As String
                        If firstvisible = errors.Count Then
                            mesg = String.Format(My.Resources.PlayoutStringResources.ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenErrorsAreShownBelow22Text, FileName, errors.Count, Environment.NewLine)
                        Else
                            mesg = String.Format(My.Resources.PlayoutStringResources.ThereWasAnProblemExportingMediaItemsToFile0ItemsCouldNotBeWrittenFirstErrorsAreShownBelow33Text, FileName, errors.Count, firstvisible, Environment.NewLine)
                        End If
                        For i As Integer = 0 To firstvisible - 1
                            mesg &= String.Format("• {0}{1}", errors(i), Environment.NewLine)
                        Next
                        mesg &= String.Format(My.Resources.DatabaseResources.ValueValueTheFileWasNotCreatedText, Environment.NewLine)
                        MessageBox.Show(Me, mesg, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        ' Leaving here still runs the Finally block, so both busy flags are
                        ' cleared even though no file was written.
                        Exit Sub
                    End If

                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.ExportingMediaItemsToFileValueErrorText, FileName), ex, False)
            Exit Sub
        Finally
            mediaLibraryViewModel.IsBusy = False
            Me.IsBusy = False
        End Try
        mediaLibraryViewModel = Nothing

        MessageBox.Show(String.Format(My.Resources.DatabaseResources.YourCSVFileHasBeenWrittenToValueText, FileName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

    End Sub

#End Region

#Region " Mass Change "

    Private Async Sub StartMassChange(stationId As Integer)

        Dim massChangeList As New List(Of MediaItemViewModel)
        ' Each selected grid row is added to the list as a MediaItemViewModel.
        For Each itm In MediaLibraryControl.SearchResultsRadGrid.SelectedItems
            massChangeList.Add(itm)
        Next

        Dim cannotChange = GetCannotEditItems(massChangeList)
        If Not cannotChange Is Nothing AndAlso cannotChange.Count > 0 Then
            ' No is the default. Answering No cancels the whole mass change; a second question
            ' first asks whether the uneditable items should be deselected in the grid.
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ThereAre0ItemsThatYouDoNotHavePermissionToEditDeleteTheseWillNotBeChangedDoYouWantToContinueQuestionText, cannotChange.Count), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                If MessageBox.Show(My.Resources.PlayoutStringResources.DoYouWantItemsThatYouDontHavePermissionToEditToBeDeSelectedQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then

                    cannotChange.ForEach(AddressOf UnselectGridItem)
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                ' Answering Yes keeps the selection but drops the uneditable items from the list
                ' to be changed.
                cannotChange.ForEach(Sub(x) massChangeList.Remove(x))
            End If

        End If

        ' This also catches the case where every selected item was uneditable and has just been
        ' removed.
        If massChangeList Is Nothing OrElse massChangeList.Count = 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.YouMustSelectAtLeastOneItemBeforeYouCanUseMassChangeText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
            Exit Sub
        End If

        Dim massChangeWin As New MediaMassChangerWindow(massChangeList, MediaLibraryControl.MyriadDatabase, stationId)
        massChangeWin.Owner = Me
        ' Initialisation is awaited first, so the dialog only opens once its data is ready; Owner
        ' keeps it modal over this window.
        Await massChangeWin.InitialiseAsync()
        massChangeWin.ShowDialog()

    End Sub

#End Region

End Class

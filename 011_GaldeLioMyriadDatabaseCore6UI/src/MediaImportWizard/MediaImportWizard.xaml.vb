' Drives the wizard window's import lifecycle: timing and running the import, writing a dated HTML
' report beside pruned older ones, and storing the chosen import settings as user preferences.
' Closing is blocked while IsBusy is set, asks for confirmation while unfinished items remain,
' then deletes temporary files and saves window preferences. Dropped files are loaded through a
' cancellation source held in _LoadingListCts, which is cleared after each load. CancelImporting
' sets _ImportCancelled, which DoImportAsync reads after RunImportAsync returns, and moves the
' wizard to the results page. RebuildPreviewAsync unconfirms every item and recomputes destination
' media IDs.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Documents
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard

Namespace MediaImportWizard

    Partial Public Class MediaImportWizardWindow
        Inherits Window

        ''' <summary>
        ''' The stopwatch covers only RunImportAsync, so report saving and preference writing are
        ''' not part of the elapsed time passed to TrackMetrics.
        ''' </summary>
        Private Async Function DoImportAsync() As Task
            Using wc As New WaitCursor(Me)
                IsBusy = True

                Dim sw As Stopwatch = Stopwatch.StartNew()

                Dim tcr As Common6.IntegerResult = Await RunImportAsync()

                sw.Stop()

                ' A cancelled import leaves without saving a report, storing settings or recording
                ' metrics.
                If _ImportCancelled Then
                    IsBusy = False
                    Return
                End If

                Dim destinationPath As String = Path.Combine(Profiles.GetLocalProfileDirectory(ViewModel.Importer.ProfileName, "Myriad v6"), "ImportWizardReports")

                If Not Directory.Exists(destinationPath) Then
                    ' A failure here is ignored; SaveReport will then fail on the missing folder
                    ' and be reported by the handler below.
                    Try
                        Directory.CreateDirectory(destinationPath)
                    Catch ex As Exception

                    End Try
                Else
                    'Delete old import reports to reclaim space
                    For Each filePath As String In My.Computer.FileSystem.GetFiles(destinationPath, FileIO.SearchOption.SearchTopLevelOnly, $"{My.Resources.DatabaseResources.ImportReportFilenamePrefixText}-*.html")
                        ' Only top-level files matching the report prefix pattern are checked; a
                        ' report last written 31 days ago is deleted, one written 29 days ago is
                        ' kept.
                        If New FileInfo(filePath).LastWriteTimeUtc + TimeSpan.FromDays(30) < Date.UtcNow Then
                            Try
                                File.Delete(filePath)
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                End If

                ' The timestamp has minute resolution, so two imports finished within the same
                ' minute share a file name.
                Dim outputFilePath As String = Path.Combine(destinationPath, $"{My.Resources.DatabaseResources.ImportReportFilenamePrefixText}-{Now.ToString("yyyy-MM-dd-HHmm")}.html")

                Try
                    ViewModel.Importer.SaveReport(outputFilePath, False)
                Catch ex As Exception
                    wc.DisableCursorOverride = True
                    ReportError(String.Format(My.Resources.DatabaseResources.SavingImportReportResultsFileToValueErrorText, outputFilePath), ex, False, True)
                End Try

                'Save import settings in user config settings
                If ViewModel.Importer.CurrentUser IsNot Nothing Then
                    ' Each CustomPreference call pairs a key with a default and is assigned the
                    ' importer's current value; the NormalisationdB default is -4 when
                    ' NormalisationMode is 0 and -8 otherwise.
                    With ViewModel.Importer.CurrentUser.Preferences.MediaItems
                        .CustomPreference("ImportWizard.Separator1", "-") = ViewModel.Importer.Separator1
                        .CustomPreference("ImportWizard.Separator2", "_") = ViewModel.Importer.Separator2
                        .CustomPreference("ImportWizard.MediaIdAllocationType", 3) = CInt(ViewModel.Importer.MediaAllocationType)
                        .CustomPreference("ImportWizard.NormalisationdB", If(ViewModel.Importer.NormalisationMode = 0, -4, -8)) = CInt(ViewModel.Importer.NormalisationdB)
                        .CustomPreference("ImportWizard.AudioFormat", New Multimedia6.AudioFormat().LegacySerialisation) = ViewModel.Importer.AudioFormat.LegacySerialisation
                        .CustomPreference("ImportWizard.MediaIdOffset", 0) = ViewModel.Importer.MediaIdOffset
                        .CustomPreference("ImportWizard.IlmCheckExisting", True) = ViewModel.Importer.IlmCheckExisting
                        .CustomPreference("ImportWizard.PoolCheckExisting", True) = ViewModel.Importer.PoolCheckExisting
                    End With
                    ViewModel.Importer.CurrentUser.Preferences.SavePreferences(False)
                End If

                ' Reached only for imports that were not cancelled.
                TrackMetrics(sw.Elapsed)

                IsBusy = False
            End Using
        End Function

        Private Async Function FinishImportAsync() As Task
            Await Task.CompletedTask
        End Function

        ''' <summary>
        ''' Because this handler is Async Sub, e.Cancel must be set before the first Await; once the
        ''' handler yields, the window has already read the flag and proceeds to close.
        ''' </summary>
        Private Async Sub MediaImportWizardWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

            ' Closing is refused outright while an import, list load or preview rebuild has the
            ' window busy.
            If IsBusy Then
                e.Cancel = True
                Return
            End If

            ' Confirmation is asked only when items are queued and the import has not completed;
            ' answering No keeps the window open.
            If Not _ImportComplete AndAlso ViewModel.Importer.ImportItems.Any Then
                If MessageBox.Show(My.Resources.DatabaseResources.AreYouSureYouWantToCancelThisImportQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                    e.Cancel = True
                    Return
                End If
            End If

            If Not e.Cancel Then
                'do some closing/finishing stuff here
                IsBusy = True
                ' Everything from here runs after the close has already been allowed.
                Using cursor As New GaldeLio.Common6.WaitCursor()
                    Await FinishImportAsync()
                End Using

                IsBusy = False
            End If

            'Delete temp files
            For Each tempFile As String In _TempFiles
                Try
                    ' Errors are swallowed so one locked file does not stop deletion of the rest
                    ' or the preference save below.
                    File.Delete(tempFile)
                Catch ex As Exception

                End Try
            Next

            'save preferences
            Dim prefs As Preferences = MyriadDatabase?.CurrentUser?.Preferences

            ' With no database or no current user, no window preferences are saved.
            If prefs IsNot Nothing Then
                ' The skip-first-page preference is only ever switched on here, and only when it
                ' was off when the window opened.
                If _prevSkipFirstPage = False AndAlso SkipFirstPage Then
                    prefs.MediaItems.ImportWizardSkipFirstPage = True
                End If
                prefs.MediaItems.ImportWizardSetItemType = ViewModel.Importer.SetItemType
                prefs.MediaItems.ImportWizardItemType = ViewModel.Importer.ItemType
                prefs.SavePreferences(True)
            End If

        End Sub

        Private Async Sub FilesListView_Drop(sender As Object, e As DragEventArgs) Handles FilesListView.Drop
            Dim dropData As DataObject = CType(e.Data, DataObject)

            'Disallow the user from dropping
            'non-file data in the list ... not
            'that anybody will.
            If dropData IsNot Nothing AndAlso dropData.ContainsFileDropList Then
                Dim filesList As Specialized.StringCollection = dropData.GetFileDropList()

                ' An empty drop returns before any loading flags are set.
                If filesList Is Nothing OrElse filesList.Count <= 0 Then Return

                IsLoadingList = True

                ' A fresh source per drop lets the load be cancelled through _LoadingListCts; it
                ' is disposed and cleared in Finally so the next drop starts clean.
                _LoadingListCts = New CancellationTokenSource

                Try
                    Await ViewModel.Importer.AddFilesAsync(filesList.Cast(Of String)(), False, _LoadingListCts.Token)

                Catch ex As Exception
                    ReportError(ex.Message, ex, False)
                Finally
                    IsBusy = False
                    IsLoadingList = False
                    _LoadingListCts?.Dispose()
                    _LoadingListCts = Nothing
                End Try
            End If
        End Sub

        Private Async Sub CancelImporting()
            If MessageBox.Show(My.Resources.DatabaseResources.DoYouWantToStopImportQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return

            ' DoImportAsync checks this flag once RunImportAsync returns and then skips the report
            ' and settings save.
            _ImportCancelled = True

            ViewModel.Importer.CancelImport()

            ' Makes the command re-evaluate whether it can still run now that cancellation has
            ' started.
            CancelImportingCommand.RaiseCanExecuteChanged()

            'Put last page to be visited back into the
            'current page path so it can be marked as
            'complete. 
            Dim destinationPage As MediaImportWizardPage = CurrentPage

            ' FirstOrDefault yields Nothing if no page has the results type.
            CurrentPage = Pages.Where(Function(p) p.PageType = MediaImportWizardPageEnum.ImportResultsPage).FirstOrDefault()

            ' The page being left is passed so its status can be updated along with the results
            ' page.
            UpdatePageStatuses(destinationPage, CurrentPage, True)

            Dim args As New WizardNavigationArgs With {.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage, .IsForward = True}

            Await OnEnteredPageAsync(args)
        End Sub

        Private Async Function RebuildPreviewAsync() As Task
            Using _wc As New WaitCursor(Me)
                Dim pbar As New ProgressBarWindow(ViewModel.Importer.CreateSummaryProgress) With {.Owner = Me}

                Try
                    IsBusy = True

                    HelperWpf.EnsureWindowIsOnScreen(pbar)

                    ' ToList takes a snapshot so every item is unconfirmed before the summary is
                    ' recomputed.
                    _ViewModel.ImportItems.ToList().ForEach(Sub(item) item.Confirmed = False)

                    Await ViewModel.Importer.CreateSummaryAsync(MediaImporter.CreateSummaryEnum.AllocatingDestinationMediaIds, True, True, False, 0)
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.AllocatingDestinationMediaIdsText, ex, False)
                Finally
                    ' The progress window is closed even when allocation fails.
                    pbar.Close()
                    IsBusy = False
                End Try

                ' Returns focus to the wizard after the progress window has closed.
                Focus()
            End Using
        End Function

    End Class

End Namespace

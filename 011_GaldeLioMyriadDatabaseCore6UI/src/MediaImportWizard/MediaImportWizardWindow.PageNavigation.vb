Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.Common6.UI.Safe
Imports GaldeLio.Common6.UI.Safe.Windows
Imports GaldeLio.Common6.Utilities
Imports GaldeLio.MyriadDatabaseCore6.UI.The_first_few_wizard_pages
Imports GaldeLio.MyriadMediaEngineCore6.UI.Safe.Windows
Imports GaldeLio.MyriadPublicData.Core
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media.Animation

Namespace MediaImportWizard
Partial Public Class MediaImportWizardWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Constants"


#End Region

#Region "Member Variables"


#End Region

#Region "Constructors"


#End Region

#Region "Properties"


#End Region

#Region "Methods"

    Private Async Function OnLeavingPageAsync(args As WizardNavigationArgs) As Task

        Await Task.CompletedTask

        If args.IsForward Then
            ' Forward wizard navigation.

            Select Case CurrentPage.PageType
                Case MediaImportWizardPageEnum.EntryPage
                    ' Proceed to Media Files Page.
                    args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage


                ' In AudioCartWavCartMode the Audio Options page is skipped; the backward branch
                ' for Media Destination must make the same test or Back will land on a page that
                ' was never shown.
                Case MediaImportWizardPageEnum.ImportMediaFilesPage
                    ' Proceed to Audio Options Page.

                    If _MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = Multimedia6.MultimediaPlayoutModeEnum.AudioCartWavCartMode Then
                        args.DestinationPage = MediaImportWizardPageEnum.MediaDestinationPage
                    Else
                        args.DestinationPage = MediaImportWizardPageEnum.AudioOptionsPage
                    End If

                Case MediaImportWizardPageEnum.AudioOptionsPage
                    ' Proceed to Media Destination Page.
                    args.DestinationPage = MediaImportWizardPageEnum.MediaDestinationPage

                ' This test must stay in step with the backward branch for the Summary page, so
                ' Back returns to whichever page Next came from.
                Case MediaImportWizardPageEnum.MediaDestinationPage
                    ' Proceed to Find Duplicates page if there are any existing media assets,
                    ' and to Summary page otherwise.

                    If Await MyriadDatabaseHasMediaAsync() Then
                        ' Database has existing media.
                        ' Import data may include duplicate media references that must be cleaned up.

                        args.DestinationPage = MediaImportWizardPageEnum.FindDuplicatesPage
                    Else
                        ' Database has no existing media.
                        ' We know nothing in our import data can be a duplicate of anything.

                        args.DestinationPage = MediaImportWizardPageEnum.SummaryPage
                    End If

                Case MediaImportWizardPageEnum.FindDuplicatesPage
                    ' Proceed to Summary Page.
                    args.DestinationPage = MediaImportWizardPageEnum.SummaryPage


                ' Cancelling leaves the user on the Summary page; the import only starts when
                ' there are items, at least one is good and the user answers Yes.
                Case MediaImportWizardPageEnum.SummaryPage
                    ' Proceed to Importing page if appropriate.

                    If Not _ViewModel.ImportItems.Any() OrElse ViewModel.Importer.GoodItemCount = 0 Then
                        ' vbLf is passed into the resource text as its line break.
                        Dim message = String.Format(
                            My.Resources.DatabaseResources.ThereNothingToImportEitherBecauseNoneMediaFilesCouldBeFoundOrStatusInvalidErrorText,
                            vbLf)
                        MessageBox.Show(Me, message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        args.Cancel = True
                    Else
                        ' N0 formats the count with group separators and no decimals, so 12345
                        ' shows as 12,345 in an English culture.
                        If MessageBox.Show(Me,
                                           String.Format(My.Resources.DatabaseResources.BeginImportingValueItemsQuestionText,
                                                         ViewModel.Importer.GoodItemCount.ToString("N0")),
                                           GetApplicationTitle(),
                                           MessageBoxButton.YesNo,
                                           MessageBoxImage.Question) = MessageBoxResult.No Then
                            args.Cancel = True
                        End If
                    End If

                    ' A cancelled move keeps whatever DestinationPage already held, since it is
                    ' not assigned on this path.
                    If args.Cancel Then Exit Select

                    ' Move to the importing page.
                    args.DestinationPage = MediaImportWizardPageEnum.ImportingPage

                Case MediaImportWizardPageEnum.ImportingPage
                    ' Proceed to Import Results page.
                    args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage


                ' No destination is assigned, so args keeps the DestinationPage it was created
                ' with.
                Case MediaImportWizardPageEnum.ImportResultsPage
                    ' Nowhere left to go.


            End Select

        Else
            ' Backward wizard navigation.

            Select Case CurrentPage.PageType
                ' No destination is assigned, so args keeps the DestinationPage it was created
                ' with.
                Case MediaImportWizardPageEnum.EntryPage
                    ' Can't go back any further.


                Case MediaImportWizardPageEnum.ImportMediaFilesPage
                    ' Go back to the beginning (Entry Page).
                    args.DestinationPage = MediaImportWizardPageEnum.EntryPage


                Case MediaImportWizardPageEnum.AudioOptionsPage
                    ' Got back to the media files page.
                    args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage


                Case MediaImportWizardPageEnum.MediaDestinationPage
                    ' Conditionally go back to media files or audio options page.

                    If _MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = Multimedia6.MultimediaPlayoutModeEnum.AudioCartWavCartMode Then
                        ' There is no audio options page, go back to media import page.
                        args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage
                    Else
                        args.DestinationPage = MediaImportWizardPageEnum.AudioOptionsPage
                    End If

                Case MediaImportWizardPageEnum.FindDuplicatesPage
                    ' Go back to media destination page as that where we got here from.
                    args.DestinationPage = MediaImportWizardPageEnum.MediaDestinationPage


                Case MediaImportWizardPageEnum.SummaryPage
                    ' Back to Find Duplicates page if needs be, go to Media Destination page otherwise.

                    If Await MyriadDatabaseHasMediaAsync() Then
                        ' Database has existing media.
                        ' Import data may include duplicate media references that must be cleaned up.

                        args.DestinationPage = MediaImportWizardPageEnum.FindDuplicatesPage
                    Else
                        ' Database has no existing media.
                        ' We know nothing in our import data can be a duplicate of anything.

                        args.DestinationPage = MediaImportWizardPageEnum.MediaDestinationPage
                    End If

                Case MediaImportWizardPageEnum.ImportingPage
                    ' Back to the Summary page.
                    args.DestinationPage = MediaImportWizardPageEnum.SummaryPage


                ' Back from the results page returns to the Importing page.
                Case MediaImportWizardPageEnum.ImportResultsPage
                    ' There is basically no such thing as going back to the Results page as far as
                    ' the user is concerned so let's redirect back to the Importing page which is
                    ' where they really came from anyway.
                    args.DestinationPage = MediaImportWizardPageEnum.ImportingPage

            End Select

        End If

        ' Cleared on every path, including a cancelled move.
        IsBusy = False
    End Function

    ''' <summary>
    ''' Checks if the Media Table exists and contains any Media entries.
    ''' </summary>
    ''' <returns>True if database has any media, false if no media.</returns>
    Private Async Function MyriadDatabaseHasMediaAsync() As Task(Of Boolean)
        ' Starts as True and is only replaced after the query succeeds, so any failure while
        ' connecting or querying, including a missing Media table, counts as having media and
        ' routes the wizard through the Find Duplicates page.
        Dim valueToReturn As Boolean = True

        Try
            Using tempConnection As SqlConnection = Await ViewModel.Importer.MyriadDatabase.GetNewDbConnectionAsync(False)
                ' TOP 1 reads at most one row, so the check costs the same however large the table
                ' is.
                Using command As New SqlCommand("SELECT Top 1 ([MediaId]) FROM [Media]", tempConnection)
                    Dim objectResult = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)

                    ' ExecuteScalar gives Nothing when no row comes back, so an empty Media table
                    ' yields False here.
                    Dim withMedia = objectResult IsNot Nothing AndAlso objectResult > 0
                    valueToReturn = withMedia
                End Using
            End Using

        Catch ex As Exception

        End Try

        Return valueToReturn
    End Function

    ''' <summary>
    ''' Sets the buttons for the page just entered and starts its work: the summary is built on
    ''' the way forward into the summary page, and the import runs on the importing page, which
    ''' then moves on to the results page by itself.
    ''' </summary>
    Private Async Function OnEnteredPageAsync(args As WizardNavigationArgs) As Task
        BackIsVisible = args.DestinationPage <> MediaImportWizardPageEnum.EntryPage AndAlso args.DestinationPage <> MediaImportWizardPageEnum.ImportResultsPage
        BackIsEnabled = BackIsVisible
        NextIsVisible = args.DestinationPage <> MediaImportWizardPageEnum.ImportResultsPage
        CancelIsVisible = NextIsVisible
        FinishIsVisible = Not NextIsVisible
        NextIsEnabled = args.DestinationPage <> MediaImportWizardPageEnum.ImportMediaFilesPage OrElse ViewModel.ImportItems.HasItems
        IsSidePanelVisible = args.DestinationPage = MediaImportWizardPageEnum.EntryPage

        Select Case args.DestinationPage
            Case MediaImportWizardPageEnum.SummaryPage
                If args.IsForward Then Await RebuildPreviewAsync()
            Case MediaImportWizardPageEnum.ImportingPage
                BackIsEnabled = False
                NextIsEnabled = False
                Await DoImportAsync()
                ' A stopped import has already been taken to the results page by CancelImporting.
                If _ImportCancelled Then Return
                Dim leavingPage = CurrentPage
                CurrentPage = Pages.FirstOrDefault(Function(p) p.PageType = MediaImportWizardPageEnum.ImportResultsPage)
                UpdatePageStatuses(leavingPage, CurrentPage, True)
                Await OnEnteredPageAsync(New WizardNavigationArgs With {.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage, .IsForward = True})
            Case MediaImportWizardPageEnum.ImportResultsPage
                _ImportComplete = True
        End Select
    End Function

    Private Async Sub NextButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles NextButton.Click

        Dim args As New WizardNavigationArgs With {.IsForward = True}
        ' Captured before leaving, because CurrentPage is replaced below and both pages are needed
        ' to update the page statuses.
        Dim oldPage = CurrentPage
        Await OnLeavingPageAsync(args)
        If args.Cancel = False Then

            ' If no page in Pages has the destination type, CurrentPage becomes Nothing.
            CurrentPage = Pages.Where(
                Function(p)
                    Return p.PageType = args.DestinationPage
                End Function).FirstOrDefault()

            UpdatePageStatuses(oldPage, CurrentPage, args.IsForward)

            ' Notify of change of media wizard pages.
            Await OnEnteredPageAsync(args)

        End If

    End Sub

    Private Async Sub BackButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles BackButton.Click

        ' IsForward is not set here, so this relies on it being False for OnLeavingPageAsync to
        ' take the backward branch.
        Dim args As New WizardNavigationArgs
        Dim oldPage = CurrentPage
        Await OnLeavingPageAsync(args)
        If args.Cancel = False Then

            ' If no page in Pages has the destination type, CurrentPage becomes Nothing.
            CurrentPage = Pages.Where(
                Function(p)
                    Return p.PageType = args.DestinationPage
                End Function).FirstOrDefault()

            UpdatePageStatuses(oldPage, CurrentPage, args.IsForward)

            ' Notify of change of media wizard pages.
            Await OnEnteredPageAsync(args)

        End If
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub OnClose(sender As Object, e As EventArgs)
        ' A list still loading is stopped; focus goes back to the owner, and a failure there is
        ' ignored.
        _LoadingListCts?.Cancel()
        Try
            Owner?.Activate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A step of the header is dimmed while it is disabled.
    ''' </summary>
    Private Sub Step_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        CType(sender, UIElement).Opacity = If(CBool(e.NewValue), 1.0, 0.4)
    End Sub

    ''' <summary>
    ''' A step of the header takes the wizard back to its page: the media files (steps 1 and 2),
    ''' the duplicates (3) or the summary (7). Pages ahead are only reached with Next.
    ''' </summary>
    Private Async Sub CircleOpacityMask_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim stepPage As MediaImportWizardPageEnum
        Select Case CType(sender, FrameworkElement).Name
            Case "Step1", "Step2"
                stepPage = MediaImportWizardPageEnum.ImportMediaFilesPage
            Case "Step3"
                stepPage = MediaImportWizardPageEnum.FindDuplicatesPage
            Case "Step7"
                stepPage = MediaImportWizardPageEnum.SummaryPage
            Case Else
                Return
        End Select
        If IsBusy OrElse Not BackIsEnabled OrElse CurrentPage Is Nothing OrElse stepPage >= CurrentPage.PageType Then Return

        Dim oldPage = CurrentPage
        CurrentPage = Pages.FirstOrDefault(Function(p) p.PageType = stepPage)
        UpdatePageStatuses(oldPage, CurrentPage, False)
        Await OnEnteredPageAsync(New WizardNavigationArgs With {.DestinationPage = stepPage})
    End Sub

    ''' <summary>
    ''' Each list source loads its list: a file from this computer, or from the Dropbox folder on
    ''' it, through the list file dialog; a database through the other-database menu.
    ''' </summary>
    Private Sub LoadListFromFile_Checked(sender As Object, e As RoutedEventArgs)
        If LoadListCommand.CanExecute() Then LoadListCommand.Execute()
    End Sub

    Private Sub LoadListFromDropbox_Checked(sender As Object, e As RoutedEventArgs)
        If LoadListCommand.CanExecute() Then LoadListCommand.Execute()
    End Sub

    Private Sub LoadListFromDatabase_Checked(sender As Object, e As RoutedEventArgs)
        LoadOtherDatabaseMenu.PlacementTarget = CType(sender, UIElement)
        LoadOtherDatabaseMenu.IsOpen = True
    End Sub

    ''' <summary>
    ''' Text details first: items are titled from the file's own text rather than its name.
    ''' </summary>
    Private Sub ImportIntoDB_Checked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.ItemTitling = MyriadDatabaseCore6.MediaImportWizard.MediaImportItem.ItemTitlingEnum.FromFile
    End Sub

    Private Sub ImportIntoDB_Unchecked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.ItemTitling = MyriadDatabaseCore6.MediaImportWizard.MediaImportItem.ItemTitlingEnum.FromFilename
    End Sub

    ''' <summary>
    ''' Media details first: the list's columns named like a custom field are written to the items.
    ''' </summary>
    Private Sub ImportMediaInfo_Checked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.DynamicListFieldsEnabled = True
    End Sub

    Private Sub ImportMediaInfo_Unchecked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.DynamicListFieldsEnabled = False
    End Sub

    ''' <summary>
    ''' Segue details: the extro and top points are found in the audio as it is imported.
    ''' </summary>
    Private Sub ImportLibraryInfo_Checked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.AutoExtro = True
        ViewModel.Importer.AutoTop = True
    End Sub

    Private Sub ImportLibraryInfo_Unchecked(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.AutoExtro = False
        ViewModel.Importer.AutoTop = False
    End Sub

    Private Sub File_DragOver(sender As Object, e As DragEventArgs)
        FilesListView_DragOver(sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' A list file dropped on the path box is added like files dropped on the list.
    ''' </summary>
    Private Sub CsvPath_Drop(sender As Object, e As DragEventArgs)
        FilesListView_Drop(sender, e)
        e.Handled = True
    End Sub

    Private Sub BrowseCsv_Click(sender As Object, e As RoutedEventArgs)
        If LoadListCommand.CanExecute() Then LoadListCommand.Execute()
    End Sub

    ''' <summary>
    ''' Moving the source files after the import puts each in the Imported folder beside it; the
    ''' box shows that folder for the first item.
    ''' </summary>
    Private Sub BrowseFolder_Click(sender As Object, e As RoutedEventArgs)
        ViewModel.Importer.PostImportAction = MyriadDatabaseCore6.MediaImportWizard.PostImportActionEnum.MoveToImported
        Dim firstFile = ViewModel.ImportItems.Select(Function(i) i.MediaFilePath).FirstOrDefault(Function(f) f > "")
        PostImportFolderPath.Text = If(firstFile Is Nothing, "Imported", IO.Path.Combine(IO.Path.GetDirectoryName(firstFile), "Imported"))
    End Sub

    ''' <summary>
    ''' The import page shows what is about to be imported, and how.
    ''' </summary>
    Private Sub Page3_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If Not CBool(e.NewValue) OrElse _ViewModel Is Nothing Then Return
        Dim importer = ViewModel.Importer
        ImportTime.Text = Now.ToString("g")
        MediaMode.Text = EnumDescription(importer.MediaAllocationType)
        SourceFiles.Text = String.Join(vbCrLf, ViewModel.ImportItems.Select(Function(i) i.MediaFilePath))
        MyriadDatabaseTitle.Text = MyriadDatabase?.DatabaseName
        DatabaseSettings.Text = EnumDescription(MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode)
        Dim listFiles = importer.ImportItems.Select(Function(i) i.ListFileRow?.ListFile).Where(Function(f) f IsNot Nothing).Distinct.ToList
        TextLists.Text = String.Join(vbCrLf, listFiles.Select(Function(f) f.FileInfo.FullName))
        FieldMapping.Text = String.Join(vbCrLf, listFiles.SelectMany(Function(f) f.Headers).Where(Function(h) h.FieldId.HasValue).Select(Function(h) $"{h.Caption} = {h.FieldId.Value}").Distinct)
    End Sub

    ''' <summary>
    ''' The import sets and playlists page: a choice made there changes what the summary and the
    ''' commands show.
    ''' </summary>
    Private Sub Page4_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If CBool(e.NewValue) Then ImportSetChoiceChanged()
    End Sub

    Private Sub SelectImportSet_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ImportSetChoiceChanged()
    End Sub

    Private Sub ImportSetNoPlaylistSelected_Checked(sender As Object, e As RoutedEventArgs)
        ImportSetChoiceChanged()
    End Sub

    Private Sub ImportSetToExistingPlaylist_Checked(sender As Object, e As RoutedEventArgs)
        ImportSetChoiceChanged()
    End Sub

    Private Sub ImportSetPlaylist_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ImportSetChoiceChanged()
    End Sub

    Private Sub ImportSetToNewPlaylist_Checked(sender As Object, e As RoutedEventArgs)
        ImportSetChoiceChanged()
    End Sub

    Private Sub ImportSetChoiceChanged()
        NotifyPropertyChanged("SummaryText")
        HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
    End Sub

#End Region


End Class
End Namespace

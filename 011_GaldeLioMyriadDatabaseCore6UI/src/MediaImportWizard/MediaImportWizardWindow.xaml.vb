' Backs a multi-page media import wizard window: Prism DelegateCommands exposed as properties pair
' with private execute and can-execute methods that open dialogs, change the importer's item list,
' or save and show an HTML import report. Most state is reached through ViewModel.Importer, and a
' window-level IsBusy flag gates the add, remove, save-list and load-list commands. Long actions
' set IsBusy to True, do their work under a WaitCursor, then set it back to False, and each IsBusy
' change asks a helper to refresh command states. Pages are built once as an ordered list of
' descriptors, and the wizard ends when ImportResult is set, which marks the import complete and
' closes the window.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports Prism.Commands

Namespace MediaImportWizard
Partial Public Class MediaImportWizardWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Variables"
#End Region

#Region "Controls"
#End Region

#Region "Commands"
#Region "SaveReportCommand"
    ''' <summary>
    ''' Writes the report to a new temporary .html path and hands that path to Process.Start. The
    ''' path goes into _TempFiles before the Try, so it is recorded even when saving the report
    ''' fails. Any failure, whether saving or launching, is shown with the opening-report error
    ''' text.
    ''' </summary>
    Private Sub ViewReport()
        Dim FileName = GetTempFilename(".html")
        _TempFiles.Add(FileName)
        Try
            ViewModel.Importer.SaveReport(FileName, False)
            Process.Start(FileName)
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningImportReportErrorText, ex, False)
        End Try
    End Sub

    Public ReadOnly Property SaveReportCommand As DelegateCommand
        Get
            Return _SaveReportCommand
        End Get
    End Property

    Private Sub SaveReport()
        Dim saveDialog As New Microsoft.Win32.SaveFileDialog With {
            .Filter = "HTML Files|*.html"}
        With saveDialog
            ' The proposed name is the localized prefix followed by a yyyy-MM-dd-HHmm stamp. The
            ' stamp only goes down to the minute, so two saves in the same minute propose the same
            ' name.
            .FileName = String.Format("{0}-{1}.html", My.Resources.DatabaseResources.ImportReportFilenamePrefixText, Now.ToString("yyyy-MM-dd-HHmm"))
            .DefaultExt = "*.html"
            .Title = My.Resources.DatabaseResources.SaveImportReportAsText
            .AddExtension = True
            .CheckPathExists = True
        End With
        With saveDialog
            ' ShowDialog returns a nullable Boolean, and If treats Nothing like False, so a
            ' dismissed dialog saves nothing.
            If .ShowDialog(Me) Then
                Try
                    ViewModel.Importer.SaveReport(.FileName, False)
                    ' If any link in the ?. chain is missing, the comparison yields Nothing rather
                    ' than True. The show-in-Explorer prompt therefore appears only when the
                    ' preference is explicitly True.
                    If ViewModel.Importer.CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport = True Then
                        If MessageBox.Show(
                            String.Format(My.Resources.DatabaseResources.ImportReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText, .FileName, vbCrLf), GetApplicationTitle(),
                                MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                            Try
                                ' The /select, switch opens the containing folder with the saved
                                ' file highlighted. The path is quoted so that spaces survive.
                                ' Launch failures are swallowed so that a report that saved
                                ' correctly is never shown as an error.
                                Process.Start("explorer.exe", $"/select,""{ .FileName}""")
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    ReportError("saving the Import Report", ex, False)
                End Try
            End If
        End With
    End Sub
#End Region

#Region "ShowAudioBrowser"
    Public ReadOnly Property ShowAudioBrowserCommand As DelegateCommand
        Get
            Return _ShowAudioBrowserCommand
        End Get
    End Property

    ''' <summary>
    ''' Opens the media browser modally, positioned at the importer's current StartMediaId.
    ''' StartMediaId is replaced only when the dialog returns True, so cancelling leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub ShowAudioBrowser()
        Dim FindDialog As New MediaBrowserDialog(MyriadDatabase, ViewModel.Importer.StationInfo.StationId, ViewModel.Importer.CurrentUser,
               ViewModel.Importer.StartMediaId) With {
                   .IsModal = True,
                   .Owner = Me
               }

        If FindDialog.ShowDialog Then
            ViewModel.Importer.StartMediaId = FindDialog.DialogResultMediaId
        End If
    End Sub
#End Region

#Region "SelectAudioFormatCommand"
    Public ReadOnly Property SelectAudioFormatCommand As DelegateCommand
        Get
            Return _SelectAudioFormatCommand
        End Get
    End Property

    ''' <summary>
    ''' Returns quietly when there is no importer or it has no audio format. Otherwise the
    ''' importer's own format object is passed to the chooser, with this window as owner.
    ''' </summary>
    Private Sub SelectAudioFormat()
        Dim Importer = ViewModel.Importer
        If Importer Is Nothing Then Exit Sub

        Dim audioFormat = Importer.AudioFormat
        If audioFormat Is Nothing Then Exit Sub

        Multimedia6.UI.MultimediaUIMethods.ShowFormatChooser(audioFormat, Me)
    End Sub
#End Region

#Region "ViewParseErrors"
    Public ReadOnly Property ViewParseErrorsCommand As DelegateCommand(Of MediaImportItemViewModel)
        Get
            Return _ViewParseErrorsCommand
        End Get
    End Property

    ''' <summary>
    ''' Ignores a null command parameter and items without parse errors. Only then does it show the
    ''' modal error window for the item's underlying model.
    ''' </summary>
    Private Sub ViewParseErrors(obj As MediaImportItemViewModel)
        If obj Is Nothing Then Exit Sub
        Dim item = obj

        If not item.HasParseErrors then Exit Sub

        Dim errorWindow = new MediaImportParseErrorsWindow(item.Model) with
            {
                .Owner = Me
            }
        errorWindow.ShowDialog()
    End Sub
#End Region

#Region "SaveListCommand"
    Public ReadOnly Property SaveListCommand As DelegateCommand
        Get
            Return _SaveListCommand
        End Get
    End Property

    ''' <summary>
    ''' Enabled only when not busy, a view model exists, and it holds at least one import item. It
    ''' reads the _ViewModel field directly.
    ''' </summary>
    Private Function CanSaveList() As Boolean
        If IsBusy Then Return False

        Dim ViewModel = Me._ViewModel
        If ViewModel Is Nothing Then Return False

        Return ViewModel.ImportItems.Any
    End Function

    ''' <summary>
    ''' Writes one line per row of FilesListView, with each media path wrapped in double quotes. For
    ''' example, C:\Music\a b.mp3 is written as "C:\Music\a b.mp3". Rows come from the list view's
    ''' Items, so the file follows the list view's order, and every row must be a
    ''' MediaImportItemViewModel or the DirectCast throws.
    ''' </summary>
    Private Sub SaveList()
        Dim SaveDialog As Microsoft.Win32.SaveFileDialog = new Microsoft.Win32.SaveFileDialog with
            {
                .Title = My.Resources.DatabaseResources.SaveListFilesToEllipsisText,
                .Filter = "Files List|*.txt|All Files|*.*",
                .DefaultExt = "*.txt",
                .FileName = ""
            }

        ' Comparing to True makes a Nothing result count as cancel.
        If SaveDialog.ShowDialog(me) = True Then
            Using New WaitCursor(Me)
                ' Marking busy disables the other gated commands while the file is built and
                ' written.
                Me.IsBusy = True
                Dim SB = new Text.StringBuilder
                For Counter = 0 To FilesListView.Items.Count - 1 Step 1
                    Dim V = DirectCast(FilesListView.Items(Counter), MediaImportItemViewModel)
                    sb.AppendLine(""""& V.Model.MediaFile & """")
                Next

                Try
                    ' A write failure is caught and reported, so execution still reaches the
                    ' IsBusy reset below.
                    IO.File.WriteAllText(SaveDialog.FileName, SB.ToString)
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.SavingListErrorText, ex, False)
                End Try

                Me.IsBusy = False
            End Using
        End If

        SaveDialog = Nothing
    End Sub
#End Region

#Region "LoadListCommand"
    ''' <summary>
    ''' CanCancelLoadList depends on this flag, so every change re-queries the cancel command.
    ''' </summary>
    Public Property IsLoadingList As Boolean
        Get
            Return _IsLoadingList
        End Get
        Set(value As Boolean)
            If Not _IsLoadingList.Equals(value) Then
                _IsLoadingList = value

                NotifyPropertyChanged("IsLoadingList")
                CancelLoadListCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property LoadListCommand As DelegateCommand
        Get
            Return _LoadListCommand
        End Get
    End Property

    ''' <summary>
    ''' Only the busy flag matters here; loading is allowed even when the list is empty.
    ''' </summary>
    Private Function CanLoadList() As Boolean
        If IsBusy Then Return False

        Return True
    End Function

    Public ReadOnly Property CancelLoadListCommand As DelegateCommand
        Get
            Return _CancelLoadListCommand
        End Get
    End Property

    ''' <summary>
    ''' Cancel is enabled while a load is running until cancellation has been requested once. After
    ''' that it stays disabled, even though IsLoadingList may still be True.
    ''' </summary>
    Private Function CanCancelLoadList() As Boolean
        If _LoadingListCts IsNot Nothing AndAlso _LoadingListCts.IsCancellationRequested Then Return False
        Return IsLoadingList
    End Function

    Private Sub CancelLoadList()
        ' The ?. makes this a no-op when no token source exists. The re-query that follows
        ' disables the button, because IsCancellationRequested is now True.
        _LoadingListCts?.Cancel()
        CancelLoadListCommand.RaiseCanExecuteChanged()
    End Sub

#End Region

#Region "RemoveFilesCommand"
    Public ReadOnly Property RemoveFilesCommand As DelegateCommand
        Get
            Return _RemoveFilesCommand
        End Get
    End Property

    ''' <summary>
    ''' Needs a non-empty selection; a missing list view or selection collection yields False.
    ''' </summary>
    Private Function CanRemoveFiles() As Boolean
        If IsBusy Then Return False
        Return FilesListView?.SelectedItems IsNot Nothing AndAlso FilesListView.SelectedItems.Count > 0
    End Function

    Private Sub RemoveFiles()
        Using New WaitCursor(Me)
            Me.IsBusy = True

            ' If every row is selected, the whole list is cleared in one call. For example, 3 of 3
            ' selected clears the list, while 2 of 3 removes just those two.
            If FilesListView.SelectedItems.Count = _ViewModel.ImportItems.Count Then
                'select items equals items count: clear list
                ViewModel.Importer.ClearItems()
            Else
                ' Projects each selection to its model and materialises it with ToList. The
                ' collection handed to RemoveItems is therefore a separate list, not the live
                ' selection.
                Dim SelectedItems = (From X In FilesListView.SelectedItems
                                                 Select CType(X, MediaImportItemViewModel).Model).ToList
                _ViewModel.Importer.RemoveItems(SelectedItems)
            End If

            Me.IsBusy = False
        End Using
    End Sub
#End Region

#Region "AddFolderCommand"
    Public ReadOnly Property AddFolderCommand As DelegateCommand
        Get
            Return _AddFolderCommand
        End Get
    End Property

    Private Function CanAddFolder() As Boolean
        If IsBusy Then Return False
        Return True
    End Function
#End Region

#Region "AddFilesCommand"
    Public ReadOnly Property AddFilesCommand As DelegateCommand
        Get
            Return _AddFilesCommand
        End Get
    End Property

    Private Function CanAddFiles() As Boolean
        If IsBusy Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Closes the drop-down when a menu item is released and leaves the event marked unhandled, so
    ''' it continues routing to the item.
    ''' </summary>
    Private Sub IlmMenuItem_OnPreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        e.Handled = False
        ILikeMusicDropDownButton.IsOpen = False
    End Sub
#End Region

#Region "AddFromIlmByIdCommand"
    Public ReadOnly Property AddFromIlmByIdCommand As DelegateCommand
        Get
            Return _AddFromIlmByIdCommand
        End Get
    End Property
#End Region

    Public ReadOnly Property SearchIlmCommand As DelegateCommand
        Get
            Return _SearchIlmCommand
        End Get
    End Property

    Public ReadOnly Property SearchPromoOnlyCommand As DelegateCommand
        Get
            Return _SearchPromoOnlyCommand
        End Get
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns an empty string when there is no view model. Otherwise the good-item count always
    ''' starts the text, and the bad, overwrite and parse-error phrases are appended only when there
    ''' is at least one good item and that count is non-zero. "N0" adds group separators in the
    ''' current culture, for example 1234 becomes "1,234" in en-US.
    ''' </summary>
    Public ReadOnly Property SummaryText As String
        Get
            If _ViewModel Is Nothing Then Return ""
            Dim RetVal = String.Format(My.Resources.DatabaseResources.ValueItemsWillImportText, ViewModel.Importer.GoodItemCount.ToString("N0"))
            If ViewModel.Importer.GoodItemCount > 0 AndAlso ViewModel.Importer.BadItemCount > 0 Then
                RetVal &= String.Format(My.Resources.DatabaseResources.ValueItemsWillNotImportAppendedText, ViewModel.Importer.BadItemCount.ToString("N0"))
            End If
            If ViewModel.Importer.GoodItemCount > 0 AndAlso ViewModel.Importer.WillOverwriteItemCount > 0 Then
                RetVal &= String.Format(My.Resources.DatabaseResources.ValueItemsWillBeOverwrittenAppendedText, ViewModel.Importer.WillOverwriteItemCount.ToString("N0"))
            End If
            ' Parse errors are counted only for items still Waiting. For example, two waiting
            ' items with 3 and 1 errors give "4" errors in "2" items.
            Dim RetValErrItems = _ViewModel.Importer.ImportItems.Where(Function(x) x.Status = MediaImportItem.StatusEnum.Waiting AndAlso x.HasParseErrors).ToList
            Dim RetValErrCount = RetValErrItems.Select(Function(x) x.ParseErrors.Count).Sum

            If ViewModel.Importer.GoodItemCount > 0 AndAlso RetValErrCount > 0 Then
                RetVal &= String.Format(My.Resources.DatabaseResources.ValueErrorsInValueItemsAppendedText, RetValErrCount.ToString("N0"), RetValErrItems.Count.ToString("N0"))
            End If
            Return RetVal
        End Get
    End Property


    Public Property DuplicatesVisible As Boolean
        Get
            Return _DuplicatesVisible
        End Get
        Set(value As Boolean)
            If Not _DuplicatesVisible.Equals(value) Then
                _DuplicatesVisible = value
                NotifyPropertyChanged("DuplicatesVisible")
            End If
        End Set
    End Property

    Public Property IsScanningForDuplicates As Boolean
        Get
            Return _IsScanningForDuplicates
        End Get
        Set(value As Boolean)
            If Not _IsScanningForDuplicates.Equals(value) Then
                _IsScanningForDuplicates = value
                NotifyPropertyChanged("IsScanningForDuplicates")
                FindDuplicatesCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property

    Public Property OtherAudioOptionsText As String
        Get
            Return _OtherAudioOptionsText
        End Get
        Set(value As String)
            ' The Nothing check avoids calling Equals on a null field, and it makes the first
            ' assignment after Nothing always notify. Assigning Nothing while already Nothing also
            ' notifies.
            If _OtherAudioOptionsText Is Nothing OrElse Not _OtherAudioOptionsText.Equals(value) Then
                _OtherAudioOptionsText = value
                NotifyPropertyChanged("OtherAudioOptionsText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' False when no database is available; otherwise True only when the database's playout mode
    ''' setting is External.
    ''' </summary>
    Public ReadOnly Property IsExternalPlayoutMode As Boolean
        Get
            If MyriadDatabase Is Nothing Then Return False
            Return MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = MyriadCore6.DatabasePlayoutModeEnum.External
        End Get
    End Property

    ''' <summary>
    ''' Every change notifies bindings and refreshes the can-execute state of the window's commands,
    ''' so the Can* methods that check IsBusy update.
    ''' </summary>
    Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged("IsBusy")
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
#End Region

#Region "Pages"
    ''' <summary>
    ''' The order of the Add calls is the wizard's page order, from the entry page through to the
    ''' results. All eight pages start hidden from the side panel, and ShowPageStatus reveals them
    ''' by type.
    ''' </summary>
    Private Sub CreatePages()
        Dim Pages As New List(Of MediaImportWizardPage)

        With Pages
            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.ImportMediaWizardText, My.Resources.DatabaseResources.ImportsMediaFilesAndOrMetadataIntoMyriadText,
                                           MediaImportWizardPageEnum.EntryPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.ImportMediaFilesText, My.Resources.DatabaseResources.SelectItemsToImportText,
                                           MediaImportWizardPageEnum.ImportMediaFilesPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.AudioOptionsText, My.Resources.DatabaseResources.SetAudioRelatedOptionsForImportedMediaText,
                                           MediaImportWizardPageEnum.AudioOptionsPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.DestinationMediaText, My.Resources.DatabaseResources.ConfigureDestinationMediaItemsForImportText,
                                           MediaImportWizardPageEnum.MediaDestinationPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.CheckForDuplicatesText, My.Resources.DatabaseResources.CheckThatItemsToImportDoNotAlreadyExistInMyriadPlayoutText,
                                           MediaImportWizardPageEnum.FindDuplicatesPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.ImportMediaSummaryText, My.Resources.DatabaseResources.SummaryWhatWillBeImportedText,
                                           MediaImportWizardPageEnum.SummaryPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(Localisation.My.Resources.GeneralResources.ImportingText, My.Resources.DatabaseResources.ImportingAudioMetadataText,
                                           MediaImportWizardPageEnum.ImportingPage) With {.IsVisibleInSidePanel = False})

            .Add(New MediaImportWizardPage(My.Resources.DatabaseResources.ImportResultsText, My.Resources.DatabaseResources.ResultsImportText,
                                           MediaImportWizardPageEnum.ImportResultsPage) With {.IsVisibleInSidePanel = False})

        End With

        Me.Pages = Pages
    End Sub

    ''' <summary>
    ''' Changes the first page of the given type; it does nothing if no page has that type.
    ''' </summary>
    Private Sub ShowPageStatus(type As MediaImportWizardPageEnum, show As Boolean)
        Dim Page = (From X In Pages
                    Where X.PageType = type).FirstOrDefault
        If Page IsNot Nothing Then Page.IsVisibleInSidePanel = show
    End Sub

    Private Sub UpdatePageStatuses(leavingPage As MediaImportWizardPage, enteredPage As MediaImportWizardPage, forward As Boolean)
    End Sub

#End Region

#Region "Commands"
#Region "ReadFromRcsSelectorDatabaseCommand"
    Public ReadOnly Property ReadFromRcsSelectorDatabaseCommand As DelegateCommand
        Get
            Return _ReadFromRcsSelectorDatabaseCommand
        End Get
    End Property

    ''' <summary>
    ''' Closes the other-database menu before opening a modal source window that shares this
    ''' ViewModel. The two Read methods below follow the same steps and differ only in the
    ''' source-type value passed.
    ''' </summary>
    Private Sub ReadFromRcsSelectorDatabase()
        LoadOtherDatabaseMenu.IsOpen = False
        Dim ImporterWindow = New MediaImportSourceWindow(Me.ViewModel, MediaImportWizardSourceTypeEnum.RcsSelectorv15Database) With {.Owner = Me}
        ImporterWindow.ShowDialog()
    End Sub

#End Region

#Region "ReadFromMusic1DatabaseCommand"
    Public ReadOnly Property ReadFromMusic1DatabaseCommand As DelegateCommand
        Get
            Return _ReadFromMusic1DatabaseCommand
        End Get
    End Property

    Private Sub ReadFromMusic1Database()
        LoadOtherDatabaseMenu.IsOpen = False
        Dim ImporterWindow = New MediaImportSourceWindow(Me.ViewModel, MediaImportWizardSourceTypeEnum.Music1Database) With {.Owner = Me}
        ImporterWindow.ShowDialog()
    End Sub

#End Region

#Region "ReadFromIxdeLinDatabaseCommand"
    Public ReadOnly Property ReadFromIxdeLinDatabaseCommand As DelegateCommand
        Get
            Return _ReadFromIxdeLinDatabaseCommand
        End Get
    End Property

    Private Sub ReadFromIxdeLinDatabase()
        LoadOtherDatabaseMenu.IsOpen = False
        Dim ImporterWindow = New MediaImportSourceWindow(Me.ViewModel, MediaImportWizardSourceTypeEnum.IxdeLinDatabase) With {.Owner = Me}
        ImporterWindow.ShowDialog()
    End Sub
#End Region
#End Region

#Region "Buttons"
    ''' <summary>
    ''' Both Finish and Cancel end the wizard through the ImportResult setter, which also closes the
    ''' window.
    ''' </summary>
    Private Sub FinishButton_Click(sender As Object, e As RoutedEventArgs) Handles FinishButton.Click
        ImportResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ImportResult = False
    End Sub

    ''' <summary>
    ''' The setter marks the import complete whatever the value, so Cancel also sets
    ''' _ImportComplete, and then it closes the window. Because the setter is private, only this
    ''' window can end the wizard this way.
    ''' </summary>
    Public Property ImportResult As Boolean
        Get
            Return _ImportResult
        End Get
        Private Set(value As Boolean)
            _ImportResult = value
            _ImportComplete = True
            Close()
        End Set
    End Property
#End Region
End Class
End Namespace

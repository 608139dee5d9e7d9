' Drives a five-page wizard window that loads source information from files, lists or other
' databases and writes it onto existing media items through a MediaImporter wrapped in a
' MediaImporterViewModel. Navigation runs through NextButton_Click and BackButton_Click:
' OnLeavingPageAsync picks the destination page or cancels, CurrentPage is then set, and
' OnEnteredPageAsync sets the button states and starts the summary build or the update run.
' IsBusy, the shared _LoadingListCts token source and the _ImportCancelled and _ImportComplete
' flags are read by the commands, the page handlers and the Closing handler, and every IsBusy
' change re-evaluates all DelegateCommands. After an update DoImportAsync saves an HTML report,
' prunes old reports, stores the allocation preference and sends a metrics event, while closing
' deletes temporary report files and saves wizard preferences.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Navigation
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.Multimedia6.UI
Imports Microsoft.Win32
Imports Prism.Commands

Namespace MediaImportWizard
Partial Public Class UpdateMediaInfoWizardWindow
	Inherits Window
	Implements INotifyPropertyChanged

	''' <summary>
	''' Passed through one navigation step: OnLeavingPageAsync fills in DestinationPage or sets
	''' Cancel, and OnEnteredPageAsync then reads DestinationPage and IsForward to decide the button
	''' states and whether to rebuild the summary.
	''' </summary>
	Private Class WizardNavigationArgs
		Public Property DestinationPage As MediaImportWizardPageEnum
		Public Property Cancel As Boolean
		Public Property IsForward As Boolean
	End Class

	Public Enum ImportSourceTypeEnum
		MediaFilesFromFS
	End Enum
#Region " INotifyPropertyChanged implementation "
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Signals the Binding to update a given property.
	''' </summary>
	''' <param name="propName">The name of the property that has changed and that needs to be updated in the binding.</param>
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
#End Region

#Region " Properties "

	''' <summary>
	''' Declared WithEvents so that _ViewModel_PropertyChanged and _ViewModel_ItemsChanged are
	''' attached automatically whenever a view model is assigned here.
	''' </summary>
	Private WithEvents _ViewModel As MediaImporterViewModel
	''' <summary>
	''' Only the constructor assigns this, so the view model lives as long as the window; the setter
	''' skips the change notification when the same instance is assigned again.
	''' </summary>
	Public Property ViewModel As MediaImporterViewModel
		Get
			Return _ViewModel
		End Get
		Private Set(value As MediaImporterViewModel)
			If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
				_ViewModel = value
				NotifyPropertyChanged(NameOf(ViewModel))
			End If
		End Set
	End Property

	Private _IsCurrentAppMyriadSchedule As Boolean
	Public Property IsCurrentAppMyriadSchedule As Boolean
		Get
			Return _IsCurrentAppMyriadSchedule
		End Get
		Set(value As Boolean)
			If Not _IsCurrentAppMyriadSchedule.Equals(value) Then
				_IsCurrentAppMyriadSchedule = value
				NotifyPropertyChanged(NameOf(IsCurrentAppMyriadSchedule))
			End If
		End Set
	End Property

#End Region

	''' <summary>
	''' Window-level metrics tracker, used only by TrackMetrics to send the completion event.
	''' </summary>
	Private ReadOnly _WindowMetrics As New WindowWatcher(Me)
	Private _FilesGridSortCol As System.Windows.Controls.GridViewColumnHeader
	Private _FilesSortAdorner As SortAdorner
	Private _SummaryGridSortCol As System.Windows.Controls.GridViewColumnHeader
	Private _SummarySortAdorner As SortAdorner
	''' <summary>
	''' Paths of temporary HTML reports written by ViewReport; the Closing handler tries to delete
	''' each one, ignoring failures.
	''' </summary>
	Private _TempFiles As New List(Of String)
	''' <summary>
	''' Set by CancelImporting before the importer is told to stop, so DoImportAsync skips the
	''' report and the ImportingPage handler skips its own move to the results page.
	''' </summary>
	Private _ImportCancelled As Boolean
	''' <summary>
	''' Once true, the Closing handler no longer asks the user to confirm abandoning the update.
	''' </summary>
	Private _ImportComplete As Boolean
	Private _ImportDuration As TimeSpan
	Private _ImportedCount As Integer

	''' <summary>
	''' The order of steps matters: the database is stored first because the currency symbol is read
	''' from it, the importer's user is filled in before the view model is built, and pages must
	''' exist before CurrentPage is looked up.
	''' </summary>
	Public Sub New(importer As MediaImporter, mediaEngine As MyriadMediaEngineCore6.MediaEngine, isMyriadSchedule As Boolean)
		InitializeComponent()

		Me.MyriadDatabase = importer.MyriadDatabase
		Me.MediaEngine = mediaEngine
		Me.IsCurrentAppMyriadSchedule = isMyriadSchedule
		' Both null-conditional steps collapse to Nothing when the station settings or log display
		' are missing, and GetValueOrDefault then yields the enum's default value instead of
		' throwing.
		Me.AdvertCurrencySymbol = (Me.MyriadDatabase.GetStationSettings(0, True)?.LogDisplay?.AdvertsSymbol).GetValueOrDefault

		' Falls back to the database's logged-in user so preference reads and writes further down
		' have a user to work with.
		If importer.CurrentUser Is Nothing Then importer.CurrentUser = importer.MyriadDatabase.CurrentUser

		Me.ViewModel = New MediaImporterViewModel(importer)

		With Me.ViewModel.Importer
			Me.ViewModel.Importer.MediaAllocationType = MediaIdAllocationEnum.Unknown
			Me.ViewModel.Importer.OverwriteMode = OverwriteModeEnum.Overwrite

			If .CurrentUser IsNot Nothing Then
				' Restores the allocation type saved by DoImportAsync under the same key, passing
				' Unknown and ItemTitle as the bounds for the stored value.
				importer.MediaAllocationType = ToRange(.CurrentUser.Preferences.MediaItems.CustomPreference("UpdateMediaWizard.MediaIdAllocationType", MediaIdAllocationEnum.Unknown), MediaIdAllocationEnum.Unknown, MediaIdAllocationEnum.ItemTitle)
			End If
		End With

		' When either audio option is already forced on in the database settings, the label
		' explains that the matching wizard options are disabled.
		If Me.MyriadDatabase.DatabaseSettings.Media.AlwaysAutoExtroOnImport OrElse Me.MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then
			Me.OtherAudioOptionsText = DatabaseResources.OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText
		Else
			Me.OtherAudioOptionsText = GeneralResources.OtherOptionsColonText
		End If

		CreatePages()

		Dim startPage As MediaImportWizardPageEnum
		' _prevSkipFirstPage records the starting value so the Closing handler only writes the
		' skip preference when it was switched on during this session.
		If MyriadDatabase.CurrentUser.Preferences.MediaItems.ImportWizardSkipFirstPage Then
			startPage = MediaImportWizardPageEnum.ImportMediaFilesPage
			Me.SkipFirstPage = True
			_prevSkipFirstPage = True
		Else
			startPage = MediaImportWizardPageEnum.EntryPage
		End If

		' The CurrentPage setter does not run any page logic, so OnEnteredPageAsync is called
		' explicitly straight after to set the buttons for the start page.
		Me.CurrentPage = (From page In Me.Pages Where page.PageType = startPage).FirstOrDefault
		Dim args As New WizardNavigationArgs() With {.DestinationPage = startPage, .IsForward = True}
		' Not awaited; for EntryPage and ImportMediaFilesPage the handler contains no Await, so it
		' completes before the constructor returns.
		OnEnteredPageAsync(args)
	End Sub

	''' <summary>
	''' Only in a dark theme is the window hooked for the background manager; nothing happens in
	''' other themes.
	''' </summary>
	Protected Overrides Sub OnSourceInitialized(e As EventArgs)
		If TelerikMethods.Current.IsDarkTheme Then
			BackgroundColourManager.HookWindowForBackground(Me)
		End If
	End Sub

#Region " Main Wizard Properties "

	Private _SkipFirstPage As Boolean
	Private _prevSkipFirstPage As Boolean
	Public Property SkipFirstPage As Boolean
		Get
			Return _SkipFirstPage
		End Get
		Set(value As Boolean)
			If Not _SkipFirstPage.Equals(value) Then
				_SkipFirstPage = value
				NotifyPropertyChanged(NameOf(SkipFirstPage))
			End If
		End Set
	End Property

	Private _IsSidePanelVisible As Boolean = True
	Public Property IsSidePanelVisible As Boolean
		Get
			Return _IsSidePanelVisible
		End Get
		Set(value As Boolean)
			If Not _IsSidePanelVisible.Equals(value) Then
				_IsSidePanelVisible = value
				NotifyPropertyChanged(NameOf(IsSidePanelVisible))
			End If
		End Set
	End Property

	Private _PageListIsVisible As Boolean = False
	Public Property PageListIsVisible As Boolean
		Get
			Return _PageListIsVisible
		End Get
		Set(value As Boolean)
			If Not _PageListIsVisible.Equals(value) Then
				_PageListIsVisible = value
				NotifyPropertyChanged(NameOf(PageListIsVisible))
			End If
		End Set
	End Property

	Private _Pages As List(Of MediaImportWizardPage)
	Public Property Pages As List(Of MediaImportWizardPage)
		Get
			Return _Pages
		End Get
		Set(value As List(Of MediaImportWizardPage))
			If _Pages Is Nothing OrElse Not _Pages.Equals(value) Then
				_Pages = value
				NotifyPropertyChanged(NameOf(Pages))
			End If
		End Set
	End Property

	Private _CurrentPage As MediaImportWizardPage
	''' <summary>
	''' Assigning the same page again raises no change notification; navigation code always pairs a
	''' set here with a call to OnEnteredPageAsync.
	''' </summary>
	Public Property CurrentPage As MediaImportWizardPage
		Get
			Return _CurrentPage
		End Get
		Set(value As MediaImportWizardPage)
			If _CurrentPage Is Nothing OrElse Not _CurrentPage.Equals(value) Then
				Dim leavingPage = _CurrentPage
				_CurrentPage = value
				NotifyPropertyChanged(NameOf(CurrentPage))

				' The calling process handles the entered page, and in some cases may add extra args,
				' which may limit what the OnEnteredPageAsync handler can do.
			End If
		End Set
	End Property

	Private _MediaEngine As MyriadMediaEngineCore6.MediaEngine
	Public Property MediaEngine As MyriadMediaEngineCore6.MediaEngine
		Get
			Return _MediaEngine
		End Get
		Set(value As MyriadMediaEngineCore6.MediaEngine)
			If _MediaEngine Is Nothing OrElse Not _MediaEngine.Equals(value) Then
				_MediaEngine = value
				NotifyPropertyChanged(NameOf(MediaEngine))
			End If
		End Set
	End Property

	Private _MyriadDatabase As MyriadDatabase
	Public Property MyriadDatabase As MyriadDatabase
		Get
			Return _MyriadDatabase
		End Get
		Set(value As MyriadDatabase)
			' IsExternalPlayoutMode is computed from the database settings, so it is announced
			' together with the database change or bindings to it would keep a stale value.
			If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
				_MyriadDatabase = value
				NotifyPropertyChanged(NameOf(MyriadDatabase))
				NotifyPropertyChanged(NameOf(IsExternalPlayoutMode))
			End If
		End Set
	End Property

	Private _AdvertCurrencySymbol As CurrencyEnum
	Public Property AdvertCurrencySymbol As CurrencyEnum
		Get
			Return _AdvertCurrencySymbol
		End Get
		Set(value As CurrencyEnum)
			If Not _AdvertCurrencySymbol.Equals(value) Then
				_AdvertCurrencySymbol = value
				NotifyPropertyChanged(NameOf(AdvertCurrencySymbol))
			End If
		End Set
	End Property

	Private _BackIsEnabled As Boolean
	Public Property BackIsEnabled As Boolean
		Get
			Return _BackIsEnabled
		End Get
		Set(value As Boolean)
			If Not _BackIsEnabled.Equals(value) Then
				_BackIsEnabled = value
				NotifyPropertyChanged(NameOf(BackIsEnabled))
			End If
		End Set
	End Property

	Private _NextIsEnabled As Boolean = True
	Public Property NextIsEnabled As Boolean
		Get
			Return _NextIsEnabled
		End Get
		Set(value As Boolean)
			If Not _NextIsEnabled.Equals(value) Then
				_NextIsEnabled = value
				NotifyPropertyChanged(NameOf(NextIsEnabled))
			End If
		End Set
	End Property

	Private _BackIsVisible As Boolean = False
	Public Property BackIsVisible As Boolean
		Get
			Return _BackIsVisible
		End Get
		Set(value As Boolean)
			If Not _BackIsVisible.Equals(value) Then
				_BackIsVisible = value
				NotifyPropertyChanged(NameOf(BackIsVisible))
			End If
		End Set
	End Property

	Private _NextIsVisible As Boolean = True
	Public Property NextIsVisible As Boolean
		Get
			Return _NextIsVisible
		End Get
		Set(value As Boolean)
			If Not _NextIsVisible.Equals(value) Then
				_NextIsVisible = value
				NotifyPropertyChanged(NameOf(NextIsVisible))
			End If
		End Set
	End Property

	Private _FinishIsVisible As Boolean = False
	Public Property FinishIsVisible As Boolean
		Get
			Return _FinishIsVisible
		End Get
		Set(value As Boolean)
			If Not _FinishIsVisible.Equals(value) Then
				_FinishIsVisible = value
				NotifyPropertyChanged(NameOf(FinishIsVisible))
			End If
		End Set
	End Property

	Private _CancelIsVisible As Boolean = True
	Public Property CancelIsVisible As Boolean
		Get
			Return _CancelIsVisible
		End Get
		Set(value As Boolean)
			If Not _CancelIsVisible.Equals(value) Then
				_CancelIsVisible = value
				NotifyPropertyChanged(NameOf(CancelIsVisible))
			End If
		End Set
	End Property

#End Region

#Region " Import Hooks "

	''' <summary>
	''' CanCancelImporting only allows cancelling while the importer's status is Importing, and
	''' returns false before the view model exists.
	''' </summary>
	Private _CancelImportingCommand As New DelegateCommand(AddressOf CancelImporting, AddressOf CanCancelImporting)
	Public ReadOnly Property CancelImportingCommand As DelegateCommand
		Get
			Return _CancelImportingCommand
		End Get
	End Property

	Private Function CanCancelImporting() As Boolean
		Return _ViewModel IsNot Nothing AndAlso ViewModel.Importer.Status = ImporterStatusEnum.Importing
	End Function

	Private _ViewReportCommand As New DelegateCommand(AddressOf ViewReport)
	Public ReadOnly Property ViewReportCommand As DelegateCommand
		Get
			Return _ViewReportCommand
		End Get
	End Property

	''' <summary>
	''' The report goes to a fresh temporary .html file that is handed to Process.Start so the shell
	''' opens it; the path is remembered first so it is deleted on close even if saving fails.
	''' </summary>
	Private Sub ViewReport()
		Dim FileName As String = GetTempFilename(".html")
		_TempFiles.Add(FileName)

		Try
			ViewModel.Importer.SaveReport(FileName, False)
			Process.Start(FileName)
		Catch ex As Exception
			ReportError(DatabaseResources.OpeningUpdateReportErrorText, ex, False)
		End Try
	End Sub

	Private _SaveReportCommand As New DelegateCommand(AddressOf SaveReport)
	Public ReadOnly Property SaveReportCommand As DelegateCommand
		Get
			Return _SaveReportCommand
		End Get
	End Property

	''' <summary>
	''' Proposes a name built from the resource prefix and the local time to the minute, so two
	''' saves within the same minute suggest the same file name.
	''' </summary>
	Private Sub SaveReport()
		Dim Dialog As New Microsoft.Win32.SaveFileDialog
		With Dialog
			.Filter = "HTML Files|*.html"
			.FileName = $"{DatabaseResources.UpdateReportFilenamePrefixText}-{Now.ToString("yyyy-MM-dd-HHmm")}.html"
			.DefaultExt = "*.html"
			.Title = DatabaseResources.SaveUpdateReportAsText
			.AddExtension = True
			.CheckPathExists = True
		End With

		If Dialog.ShowDialog(Me).GetValueOrDefault Then
			Try
				ViewModel.Importer.SaveReport(Dialog.FileName, False)
				' A missing user or preference chain gives Nothing, which the If treats as false,
				' so no prompt is shown.
				If ViewModel.Importer.CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport Then
					' The second format argument inserts a line break into the localised message.
					If MessageBox.Show(String.Format(DatabaseResources.UpdateReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText, Dialog.FileName, vbCrLf), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
						Try
							' The /select switch opens Explorer on the containing folder with the
							' saved report highlighted; failures to start it are ignored.
							Process.Start("explorer.exe", $"/select,""{Dialog.FileName}""")
						Catch ex As Exception
						End Try
					End If
				End If
			Catch ex As Exception
				ReportError(DatabaseResources.SavingUpdateReportErrorText, ex, False)
			End Try
		End If
	End Sub

	Private _ShowAudioBrowserCommand As New DelegateCommand(AddressOf ShowAudioBrowser)
	Public ReadOnly Property ShowAudioBrowserCommand As DelegateCommand
		Get
			Return _ShowAudioBrowserCommand
		End Get
	End Property

	''' <summary>
	''' The browser opens positioned at the current StartMediaId, and the chosen id replaces it only
	''' when the dialog returns true.
	''' </summary>
	Private Sub ShowAudioBrowser()
		Dim Dlg As New MediaBrowserDialog(Me.MyriadDatabase, ViewModel.Importer.StationInfo.StationId, ViewModel.Importer.CurrentUser, ViewModel.Importer.StartMediaId) With {.IsModal = True, .Owner = Me}
		If Dlg.ShowDialog().GetValueOrDefault Then
			ViewModel.Importer.StartMediaId = Dlg.DialogResultMediaId
		End If
	End Sub

	Private _SelectAudioFormatCommand As New DelegateCommand(AddressOf SelectAudioFormat)
	Public ReadOnly Property SelectAudioFormatCommand As DelegateCommand
		Get
			Return _SelectAudioFormatCommand
		End Get
	End Property

	''' <summary>
	''' Exits quietly when there is no importer or no audio format to edit; the chooser is shown
	''' owned by this window.
	''' </summary>
	Private Sub SelectAudioFormat()
		Dim AF As Multimedia6.AudioFormat = ViewModel.Importer?.AudioFormat
		If AF Is Nothing Then Exit Sub

		MultimediaUIMethods.ShowFormatChooser(AF, Me, CType(70, Multimedia6.AudioFormat.FormatTypeEnum), CType(32767, Multimedia6.AudioFormat.FormatChooserSectionEnum))
	End Sub

	Private _ViewParseErrorsCommand As New DelegateCommand(Of MediaImportItemViewModel)(AddressOf ViewParseErrors)
	Public ReadOnly Property ViewParseErrorsCommand As DelegateCommand(Of MediaImportItemViewModel)
		Get
			Return _ViewParseErrorsCommand
		End Get
	End Property

	''' <summary>
	''' Ignores a missing row or one without parse errors, so the command is harmless when bound to
	''' rows that have none.
	''' </summary>
	Private Sub ViewParseErrors(obj As MediaImportItemViewModel)
		If obj Is Nothing OrElse Not obj.HasParseErrors Then Exit Sub

		Dim Dlg As New MediaImportParseErrorsWindow(obj.Model) With {.Owner = Me}
		Dlg.ShowDialog()
	End Sub

#End Region

#Region " Files List Hooks "

	Private _SaveListCommand As New DelegateCommand(AddressOf SaveList, AddressOf CanSaveList)
	Public ReadOnly Property SaveListCommand As DelegateCommand
		Get
			Return _SaveListCommand
		End Get
	End Property

	''' <summary>
	''' Saving needs at least one item and no other operation running; IsBusy changes and view model
	''' events re-evaluate this.
	''' </summary>
	Private Function CanSaveList() As Boolean
		Return Not IsBusy AndAlso _ViewModel IsNot Nothing AndAlso _ViewModel.ImportItems.Any
	End Function

	''' <summary>
	''' Writes one double-quoted media file path per line, in the order the list view currently
	''' shows its items, replacing any existing file at the chosen path.
	''' </summary>
	Private Sub SaveList()
		Dim SaveFileDialog As New SaveFileDialog
		With SaveFileDialog
			.Title = DatabaseResources.SaveListFilesToEllipsisText
			.Filter = "Files List|*.txt|All Files|*.*"
			.DefaultExt = "*.txt"
			.FileName = ""
		End With

		If SaveFileDialog.ShowDialog(Me).GetValueOrDefault Then
			Using New WaitCursor(Me)
				IsBusy = True

				Dim SB As New StringBuilder
				For ItemType = 0 To FilesListView.Items.Count - 1
					Dim it As MediaImportItemViewModel = DirectCast(FilesListView.Items(ItemType), MediaImportItemViewModel)
					SB.AppendLine($"""{it.Model.MediaFile}""")
				Next

				Try
					File.WriteAllText(SaveFileDialog.FileName, SB.ToString)
				Catch ex As Exception
					ReportError(DatabaseResources.SavingListErrorText, ex, False)
				End Try
				IsBusy = False
			End Using
		End If
	End Sub

	Private ReadOnly _LoadListCommand As New DelegateCommand(AddressOf LoadListAsync, AddressOf CanLoadList)
	Public ReadOnly Property LoadListCommand As DelegateCommand
		Get
			Return _LoadListCommand
		End Get
	End Property

	Private _IsLoadingList As Boolean
	Public Property IsLoadingList As Boolean
		Get
			Return _IsLoadingList
		End Get
		Set(value As Boolean)
			If Not _IsLoadingList.Equals(value) Then
				_IsLoadingList = value
				NotifyPropertyChanged(NameOf(IsLoadingList))
				_CancelLoadListCommand.RaiseCanExecuteChanged()
			End If
		End Set
	End Property

	''' <summary>
	''' Loading is only blocked while busy; an empty list is allowed because loading adds items.
	''' </summary>
	Private Function CanLoadList() As Boolean
		Return Not IsBusy
	End Function

	Private _LoadingListCts As CancellationTokenSource
	''' <summary>
	''' If items already exist the user chooses: Cancel aborts, Yes clears the list first, and No
	''' keeps the existing items so the loaded list is appended to them.
	''' </summary>
	Private Async Sub LoadListAsync()
		If ViewModel.ImportItems.Any Then
			Dim Result = MessageBox.Show(Me, DatabaseResources.DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText, GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
			Select Case Result
				Case MessageBoxResult.Cancel
					Exit Sub
				Case MessageBoxResult.Yes
					Using New WaitCursor(Me)
						IsBusy = True
						ViewModel.ImportItems.Clear()
						IsBusy = False
					End Using
			End Select
		End If

		Dim OpenFileDialog As New OpenFileDialog
		With OpenFileDialog
			.Filter = "Excel Files|*.xls;*.xlsx|Text Files|*.txt|CSV (comma delimited)|*.csv|Tab Separated Values files|*.tsv|All Files|*.*"
			.DefaultExt = "*.txt"
			.FileName = ""
			If ViewModel.Importer.CurrentUser IsNot Nothing Then
				' The last filter index and folder are restored per user; a folder that no longer
				' exists is ignored so the dialog falls back to its own default.
				.FilterIndex = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LoadListFilterIndex", 1)
				Dim LastDir As String = ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastLoadListDirectory", "")
				If Directory.Exists(LastDir) Then .InitialDirectory = LastDir
			End If
		End With

		If Not OpenFileDialog.ShowDialog(Me).GetValueOrDefault Then Exit Sub

		If ViewModel.Importer.CurrentUser IsNot Nothing Then
			' Stored only after the user confirms a file, so cancelling the dialog leaves the
			' previous choices in place.
			ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LoadListFilterIndex", 1) = OpenFileDialog.FilterIndex
			ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("ImportWizard.LastLoadListDirectory", "") = Path.GetDirectoryName(OpenFileDialog.FileName)
		End If

		Using New WaitCursor(Me)
			IsBusy = True
			IsLoadingList = True

			' The token source is kept in a field so CancelLoadList can signal it while
			' AddFilesAsync runs.
			_LoadingListCts = New CancellationTokenSource
			Try
				Dim Result = Await ViewModel.Importer.AddFilesAsync({OpenFileDialog.FileName}, False, _LoadingListCts.Token)
				' A result of zero added items gets a warning, while a Nothing result shows
				' nothing.
				If Result IsNot Nothing AndAlso Result.Result = 0 Then
					MessageBox.Show(DatabaseResources.NoItemsWereAddedToListToImportText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				End If

			Catch ex As Exception
				ReportError(String.Format(DatabaseResources.LoadingListFromValueErrorText, OpenFileDialog.FileName), ex, False)
			Finally
				IsBusy = False
				IsLoadingList = False
				_LoadingListCts?.Dispose()
				_LoadingListCts = Nothing
			End Try
		End Using
	End Sub

	Private _CancelLoadListCommand As New DelegateCommand(AddressOf CancelLoadList, AddressOf CanCancelLoadList)
	Public ReadOnly Property CancelLoadListCommand As DelegateCommand
		Get
			Return _CancelLoadListCommand
		End Get
	End Property

	''' <summary>
	''' Returns false once cancellation has been requested, otherwise follows IsLoadingList; so
	''' during a load the first click enables nothing further and a second cancel is not offered.
	''' </summary>
	Private Function CanCancelLoadList() As Boolean
		Return If(_LoadingListCts IsNot Nothing AndAlso _LoadingListCts.IsCancellationRequested, False, IsLoadingList)
	End Function

	''' <summary>
	''' Re-evaluating straight after signalling disables the cancel command, because
	''' CanCancelLoadList now sees the request.
	''' </summary>
	Private Sub CancelLoadList()
		_LoadingListCts?.Cancel()
		_CancelLoadListCommand.RaiseCanExecuteChanged()
	End Sub

	Private ReadOnly _RemoveFilesCommand As New DelegateCommand(AddressOf RemoveFiles, AddressOf CanRemoveFiles)
	Public ReadOnly Property RemoveFilesCommand As DelegateCommand
		Get
			Return _RemoveFilesCommand
		End Get
	End Property

	''' <summary>
	''' Depends on the list's selection, which is not a bound property, so
	''' FilesListView_SelectionChanged re-evaluates it.
	''' </summary>
	Private Function CanRemoveFiles() As Boolean
		Return Not IsBusy AndAlso FilesListView?.SelectedItems?.Count > 0
	End Function

	Private Sub RemoveFiles()
		Using New WaitCursor(Me)
			IsBusy = True
			' When every item is selected the importer's list is cleared in one call; otherwise
			' the selected view models are mapped back to their MediaImportItem models and
			' removed. For example 10 selected out of 10 clears, 3 of 10 removes those 3.
			If FilesListView.SelectedItems.Count = _ViewModel.ImportItems.Count Then
				ViewModel.Importer.ClearItems()
			Else
				Dim RemovedItems As List(Of MediaImportItem) = FilesListView.SelectedItems.Cast(Of Object).Select(Function(f) DirectCast(f, MediaImportItemViewModel).Model).ToList
				_ViewModel.Importer.RemoveItems(RemovedItems)
			End If
			IsBusy = False
		End Using
	End Sub

#End Region

	''' <summary>
	''' Rebuilt on each read and announced from _ViewModel_PropertyChanged when the good or bad
	''' counts change; the appended parts only appear when at least one item will be updated.
	''' </summary>
	Public ReadOnly Property SummaryText As String
		Get
			If _ViewModel Is Nothing Then Return ""

			Dim SB As New StringBuilder

			SB.Append(String.Format(DatabaseResources.ValueItemsWillImportText, ViewModel.Importer.GoodItemCount.ToString("N0")))
			If ViewModel.Importer.GoodItemCount > 0 AndAlso ViewModel.Importer.BadItemCount > 0 Then
				SB.Append(String.Format(DatabaseResources.ValueItemsWillNotImportAppendedText, ViewModel.Importer.BadItemCount.ToString("N0")))
			End If
			If ViewModel.Importer.GoodItemCount > 0 AndAlso ViewModel.Importer.WillOverwriteItemCount > 0 Then
				SB.Append(String.Format(DatabaseResources.ValueItemsWillBeOverwrittenAppendedText, ViewModel.Importer.WillOverwriteItemCount.ToString("N0")))
			End If

			' Only items whose Status is 0 count here. For example two such items with 2 and 3
			' parse errors give numErrors 5 across 2 items, while an item with a non-zero status
			' is ignored.
			Dim ItemsWithParseErrors = _ViewModel.Importer.ImportItems.Where(Function(f) f.Status = 0 AndAlso f.HasParseErrors).ToList
			Dim numErrors = (From p As MediaImportItem In ItemsWithParseErrors Select p.ParseErrors.Count).Sum
			If ViewModel.Importer.GoodItemCount > 0 AndAlso numErrors > 0 Then
				SB.Append(String.Format(DatabaseResources.ValueErrorsInValueItemsAppendedText, numErrors.ToString("N0"), ItemsWithParseErrors.Count.ToString("N0")))
			End If

			Return SB.ToString
		End Get
	End Property

	Private _OtherAudioOptionsText As String
	Public Property OtherAudioOptionsText As String
		Get
			Return _OtherAudioOptionsText
		End Get
		Set(value As String)
			If _OtherAudioOptionsText Is Nothing OrElse Not _OtherAudioOptionsText.Equals(value) Then
				_OtherAudioOptionsText = value
				NotifyPropertyChanged(NameOf(OtherAudioOptionsText))
			End If
		End Set
	End Property

	''' <summary>
	''' False while no database is set; otherwise true only when the database playout mode is
	''' External.
	''' </summary>
	Public ReadOnly Property IsExternalPlayoutMode As Boolean
		Get
			Return Me.MyriadDatabase IsNot Nothing AndAlso Me.MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = MyriadCore6.DatabasePlayoutModeEnum.External
		End Get
	End Property

	Private _IsBusy As Boolean
	''' <summary>
	''' Every change re-evaluates all DelegateCommands, since several CanExecute checks (save list,
	''' load list, remove files) depend on this flag.
	''' </summary>
	Public Property IsBusy As Boolean
		Get
			Return _IsBusy
		End Get
		Set(value As Boolean)
			If Not _IsBusy.Equals(value) Then
				_IsBusy = value
				NotifyPropertyChanged(NameOf(IsBusy))
				RaiseAllDelegateCommandCanExecutes(Me)
			End If
		End Set
	End Property

	Private _ImportResult As Boolean

	''' <summary>
	''' The wizard uses only these five pages, none shown in the side panel; OnLeavingPageAsync
	''' moves between them in this order.
	''' </summary>
	Private Sub CreatePages()
		Dim newPages As New List(Of MediaImportWizardPage)
		newPages.Add(New MediaImportWizardPage(DatabaseResources.UpdateMediaInformationWizardText, DatabaseResources.UpdatesExistingMediaItemsWithInformationFromFileDatabaseText, MediaImportWizardPageEnum.EntryPage) With {.IsVisibleInSidePanel = False})
		newPages.Add(New MediaImportWizardPage(DatabaseResources.SelectSourceInformationText, DatabaseResources.SelectFileOrDatabasesYouWantToReadInformationFromText, MediaImportWizardPageEnum.ImportMediaFilesPage) With {.IsVisibleInSidePanel = False})
		newPages.Add(New MediaImportWizardPage(DatabaseResources.UpdateMediaSummaryText, DatabaseResources.SummaryWhatInformationWillBeWrittenToMediaItemsText, MediaImportWizardPageEnum.SummaryPage) With {.IsVisibleInSidePanel = False})
		newPages.Add(New MediaImportWizardPage(GeneralResources.UpdatingText, DatabaseResources.UpdatingMediaItemsText, MediaImportWizardPageEnum.ImportingPage) With {.IsVisibleInSidePanel = False})
		newPages.Add(New MediaImportWizardPage(DatabaseResources.UpdateResultsText, DatabaseResources.ResultsUpdateProcessText, MediaImportWizardPageEnum.ImportResultsPage) With {.IsVisibleInSidePanel = False})

		Me.Pages = newPages

	End Sub

	''' <summary>
	''' Changes side-panel visibility of the first page with the given type and does nothing when no
	''' such page exists.
	''' </summary>
	Private Sub ShowPageStatus(type As MediaImportWizardPageEnum, show As Boolean)
		Dim pg As MediaImportWizardPage = (From p In Me.Pages Where p.PageType = type).FirstOrDefault
		If pg IsNot Nothing Then pg.IsVisibleInSidePanel = show
	End Sub

	Private Sub UpdatePageStatuses(leavingPage As MediaImportWizardPage, enteredPage As MediaImportWizardPage, forward As Boolean)

	End Sub

#Region " Wizard Navigation "

	''' <summary>
	''' Button rules: the entry page hides Back; the results page shows only Finish; every other
	''' page shows Back, Next and Cancel. Next on the files page is enabled only when there are
	''' items to update.
	''' </summary>
	Private Async Function OnEnteredPageAsync(args As WizardNavigationArgs) As Task
		Me.BackIsVisible = args.DestinationPage <> MediaImportWizardPageEnum.EntryPage AndAlso Not args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage
		Me.BackIsEnabled = Me.BackIsVisible
		Me.NextIsVisible = Not args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage
		Me.CancelIsVisible = Not args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage
		Me.FinishIsVisible = args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage

		If args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage Then
			Me.NextIsEnabled = HasItems(ViewModel.ImportItems)
		Else
			Me.NextIsEnabled = True
		End If

		Select Case args.DestinationPage
			Case MediaImportWizardPageEnum.EntryPage
			Case MediaImportWizardPageEnum.ImportMediaFilesPage
			Case MediaImportWizardPageEnum.AudioOptionsPage
			Case MediaImportWizardPageEnum.MediaDestinationPage
			Case MediaImportWizardPageEnum.FindDuplicatesPage
			Case MediaImportWizardPageEnum.SummaryPage
				If args.IsForward Then
					' Awaiting the dispatcher operation yields the inner Task without waiting for
					' it, so the lines after the Select can run while the summary is still being
					' built.
					Await Dispatcher.InvokeAsync(Of Task)(
						Async Function()
							Using New WaitCursor(Me)
								Dim ProgressWindow As New ProgressBarWindow(ViewModel.Importer.CreateSummaryProgress) With {.Owner = Me}
								Try
									IsBusy = True
									EnsureWindowIsOnScreen(ProgressWindow)
									' Each item's source settings are copied to its destination
									' settings before the summary is built from them.
									_ViewModel.ImportItems.ToList.ForEach(Sub(it) it.SourceSettings.CopyTo(it.DestSettings))
									' Runs only on forward entry, so returning to this page with
									' Back keeps the existing summary.
									Await ViewModel.Importer.CreateSummaryAsync(MediaImporter.CreateSummaryEnum.UpdateMediaInfo, True, True, False, 0)
								Catch ex As Exception
									ReportError(DatabaseResources.AllocatingDestinationMediaIdsText, ex, False)
								Finally
									' The progress window is closed and IsBusy cleared in Finally
									' so a failed summary does not leave the window blocked.
									ProgressWindow.Close()
									IsBusy = False
								End Try
								Me.Focus()
							End Using
						End Function)
				End If
			Case MediaImportWizardPageEnum.ImportingPage
				Await Dispatcher.InvokeAsync(Of Task)(
					Async Function()
						Try
							Await DoImportAsync()
						Catch ex As Exception
							' IsBusy is reset here because DoImportAsync would otherwise leave it
							' set after a failure and the Closing handler would refuse to close.
							IsBusy = False
							ReportError(DatabaseResources.UpdatingMediaItemsText, ex, False)
						End Try

						' CancelImporting has already moved the wizard to the results page, so
						' navigating again here is skipped.
						If _ImportCancelled Then Return

						Dim leavingPage = CurrentPage
						CurrentPage = Pages.Where(Function(p) p.PageType = MediaImportWizardPageEnum.ImportResultsPage).FirstOrDefault
						UpdatePageStatuses(leavingPage, CurrentPage, args.IsForward)
						' Recursing with the results page turns on the Finish button and marks the
						' update complete.
						Await OnEnteredPageAsync(New WizardNavigationArgs With {.IsForward = True, .DestinationPage = CurrentPage.PageType})
					End Function)
			Case MediaImportWizardPageEnum.ImportResultsPage
				' Marks the run complete so closing from here skips the confirmation prompt.
				_ImportComplete = True
		End Select

		' The side panel is shown only on the entry page.
		Me.IsSidePanelVisible = args.DestinationPage = MediaImportWizardPageEnum.EntryPage
	End Function

	''' <summary>
	''' Works out where Next or Back leads from the current page, writing the result into args; it
	''' may set args.Cancel to keep the wizard where it is.
	''' </summary>
	Private Async Function OnLeavingPageAsync(args As WizardNavigationArgs) As Task
		Await Task.CompletedTask

		If args.IsForward Then
			Select Case CurrentPage.PageType
				Case MediaImportWizardPageEnum.EntryPage
					args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage
				Case MediaImportWizardPageEnum.ImportMediaFilesPage
					args.DestinationPage = MediaImportWizardPageEnum.SummaryPage
				Case MediaImportWizardPageEnum.SummaryPage
					' With no items, or GoodItemCount 0, the update is refused; otherwise the user
					' must confirm the number of items, and answering No cancels the move.
					If Not _ViewModel.ImportItems.Any OrElse ViewModel.Importer.GoodItemCount = 0 Then
						MessageBox.Show(Me, String.Format(DatabaseResources.ThereNothingToUpdateCheckStatusColumnForReasonAnItemWillNotUpdateText, vbLf), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
						args.Cancel = True
					ElseIf MessageBox.Show(Me, String.Format(DatabaseResources.BeginUpdatingValueItemsQuestionText, ViewModel.Importer.GoodItemCount.ToString("N0")), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
						args.Cancel = True
					End If
					If Not args.Cancel Then
						args.DestinationPage = MediaImportWizardPageEnum.ImportingPage
					End If
				Case MediaImportWizardPageEnum.ImportingPage
					args.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage
				Case MediaImportWizardPageEnum.ImportResultsPage
			End Select
		Else
			Select Case CurrentPage.PageType
				Case MediaImportWizardPageEnum.EntryPage
				Case MediaImportWizardPageEnum.ImportMediaFilesPage
					args.DestinationPage = MediaImportWizardPageEnum.EntryPage
				Case MediaImportWizardPageEnum.SummaryPage
					args.DestinationPage = MediaImportWizardPageEnum.ImportMediaFilesPage
				Case MediaImportWizardPageEnum.ImportingPage
					args.DestinationPage = MediaImportWizardPageEnum.SummaryPage
				Case MediaImportWizardPageEnum.ImportResultsPage
					args.DestinationPage = MediaImportWizardPageEnum.ImportingPage
			End Select
		End If

		IsBusy = False
	End Function

	''' <summary>
	''' Order matters: the leaving handler decides the destination or cancels, then the page is
	''' switched, then the entered handler sets the buttons and starts any page work.
	''' </summary>
	Private Async Sub NextButton_Click(sender As Object, e As RoutedEventArgs) Handles NextButton.Click
		Dim args As New WizardNavigationArgs With {.IsForward = True}
		Dim leavingPage = CurrentPage
		Await OnLeavingPageAsync(args)
		If args.Cancel Then Exit Sub

		CurrentPage = (From p In Pages Where p.PageType = args.DestinationPage).FirstOrDefault
		UpdatePageStatuses(leavingPage, CurrentPage, args.IsForward)
		Await OnEnteredPageAsync(args)
	End Sub

	''' <summary>
	''' IsForward keeps its default of False here, so entering the summary page by going back does
	''' not rebuild it.
	''' </summary>
	Private Async Sub BackButton_Click(sender As Object, e As RoutedEventArgs) Handles BackButton.Click
		Dim args As New WizardNavigationArgs
		Dim leavingPage = CurrentPage
		Await OnLeavingPageAsync(args)
		If args.Cancel Then Exit Sub

		CurrentPage = (From p In Pages Where p.PageType = args.DestinationPage).FirstOrDefault
		UpdatePageStatuses(leavingPage, CurrentPage, args.IsForward)
		Await OnEnteredPageAsync(args)
	End Sub

	''' <summary>
	''' Runs the importer on a thread-pool thread over a snapshot of the item list, timing the run;
	''' a cancelled run returns early with no report, preference save or metrics.
	''' </summary>
	Private Async Function DoImportAsync() As Task
		Using BusyCursor As New WaitCursor(Me)
			IsBusy = True
			Dim ImportTimer = Stopwatch.StartNew

			Await Task.Run(Async Function() Await ViewModel.Importer.RunImportAsync(ViewModel.Importer.ImportItems.ToList, False))

			ImportTimer.Stop()

			If _ImportCancelled Then
				IsBusy = False
				Return
			End If

			' Reports live in an UpdateWizardReports folder under the local profile directory for
			' the importer's profile; a failure to create it is ignored and shows up later when
			' saving the report.
			Dim ReportsFolder As String = Path.Combine(Profiles.GetLocalProfileDirectory(ViewModel.Importer.ProfileName, "Myriad v6"), "UpdateWizardReports")
			If Not Directory.Exists(ReportsFolder) Then
				Try
					Directory.CreateDirectory(ReportsFolder)
				Catch ex As Exception
				End Try
			Else
				For Each OldReport As String In My.Computer.FileSystem.GetFiles(ReportsFolder, FileIO.SearchOption.SearchTopLevelOnly, String.Format("{0}-*.html", DatabaseResources.UpdateReportFilenamePrefixText))
					' Deletes top-level reports with the wizard's prefix whose last write is more
					' than 30 days old. For example a report last written 31 days ago is removed
					' and one written 29 days ago is kept; delete failures are ignored.
					If New FileInfo(OldReport).LastWriteTimeUtc + TimeSpan.FromDays(30) < Date.UtcNow Then
						Try
							File.Delete(OldReport)
						Catch ex As Exception
						End Try
					End If
				Next
			End If

			' Named to the minute, so a second update finishing within the same minute writes to
			' the same file name.
			Dim ReportFile As String = Path.Combine(ReportsFolder, String.Format("{0}-{1}.html", DatabaseResources.UpdateReportFilenamePrefixText, Now.ToString("yyyy-MM-dd-HHmm")))
			Try
				ViewModel.Importer.SaveReport(ReportFile, False)
			Catch ex As Exception
				' A failure to save the report is shown to the user but does not stop the
				' preference save or metrics that follow.
				BusyCursor.DisableCursorOverride = True
				ReportError(String.Format(DatabaseResources.SavingUpdateReportResultsFileToValueErrorText, ReportFile), ex, False, True)
			End Try

			If ViewModel.Importer.CurrentUser IsNot Nothing Then
				' Saves the allocation type under the key the constructor reads, so the next
				' wizard starts with the same choice.
				ViewModel.Importer.CurrentUser.Preferences.MediaItems.CustomPreference("UpdateMediaWizard.MediaIdAllocationType", 3) = CInt(ViewModel.Importer.MediaAllocationType)
				ViewModel.Importer.CurrentUser.Preferences.SavePreferences(False)
			End If

			TrackMetrics(ImportTimer.Elapsed)
			IsBusy = False
		End Using
	End Function

	Private Async Function FinishImportAsync() As Task
		Await Task.CompletedTask
	End Function

	''' <summary>
	''' Any decision to cancel the close must be made before the first Await, because the Closing
	''' event has already returned once the handler awaits.
	''' </summary>
	Private Async Sub MediaImportWizardWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		If IsBusy Then
			e.Cancel = True
			Exit Sub
		End If

		' The confirmation appears only when the update has not completed and there are items;
		' both Finish and Cancel buttons set _ImportComplete first, so they skip it.
		If Not _ImportComplete AndAlso ViewModel.Importer.ImportItems.Any AndAlso MessageBox.Show(DatabaseResources.AreYouSureYouWantToCancelThisUpdateQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
			e.Cancel = True
			Exit Sub
		End If

		If Not e.Cancel Then
			IsBusy = True
			Using New WaitCursor()
				Await FinishImportAsync()
			End Using
			IsBusy = False
		End If

		' Removes the temporary reports opened by ViewReport; files still open elsewhere or
		' already gone are ignored.
		For Each TempFile As String In _TempFiles
			Try
				File.Delete(TempFile)
			Catch ex As Exception
			End Try
		Next

		With MyriadDatabase.CurrentUser.Preferences
			' The skip preference is only ever turned on here, never cleared, and only when it was
			' off at the start of this session.
			If Not _prevSkipFirstPage AndAlso SkipFirstPage Then
				.MediaItems.ImportWizardSkipFirstPage = True
			End If
			.MediaItems.ImportWizardSetItemType = ViewModel.Importer.SetItemType
			.MediaItems.ImportWizardItemType = ViewModel.Importer.ItemType
			.SavePreferences(True)
		End With
	End Sub

	''' <summary>
	''' After confirmation the flag is set before the importer is told to stop, so DoImportAsync and
	''' the importing page handler see it; the wizard then moves straight to the results page.
	''' </summary>
	Private Async Sub CancelImporting()
		If MessageBox.Show(GeneralResources.DoYouWantToStopUpdateQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Exit Sub

		_ImportCancelled = True
		ViewModel.Importer.CancelImport()
		' Re-evaluated at once so the cancel command disables after use.
		CancelImportingCommand.RaiseCanExecuteChanged()

		Dim leavingPage = CurrentPage
		CurrentPage = Pages.Where(Function(p) p.PageType = MediaImportWizardPageEnum.ImportResultsPage).FirstOrDefault
		UpdatePageStatuses(leavingPage, CurrentPage, True)

		Dim args As New WizardNavigationArgs With {.DestinationPage = MediaImportWizardPageEnum.ImportResultsPage, .IsForward = True}
		Await OnEnteredPageAsync(args)
	End Sub

#End Region

#Region " Other Database Import Commands "

	Private ReadOnly _ReadFromMusic1DatabaseCommand As New DelegateCommand(AddressOf ReadFromMusic1Database)
	Public ReadOnly Property ReadFromMusic1DatabaseCommand As DelegateCommand
		Get
			Return _ReadFromMusic1DatabaseCommand
		End Get
	End Property

	''' <summary>
	''' Each of the three database source commands closes the drop-down menu first, then shows a
	''' modal source window that receives the view model and the chosen source type.
	''' </summary>
	Private Sub ReadFromMusic1Database()
		LoadOtherDatabaseMenu.IsOpen = False
		Dim FrmImportStatus As New MediaImportSourceWindow(ViewModel, MediaImportWizardSourceTypeEnum.Music1Database) With {.Owner = Me}
		FrmImportStatus.ShowDialog()
	End Sub

	Private _ReadFromIxdeLinDatabaseCommand As New DelegateCommand(AddressOf ReadFromIxdeLinDatabase)
	Public ReadOnly Property ReadFromIxdeLinDatabaseCommand As DelegateCommand
		Get
			Return _ReadFromIxdeLinDatabaseCommand
		End Get
	End Property

	Private Sub ReadFromIxdeLinDatabase()
		LoadOtherDatabaseMenu.IsOpen = False
		Dim FrmImportStatus As New MediaImportSourceWindow(ViewModel, MediaImportWizardSourceTypeEnum.IxdeLinDatabase) With {.Owner = Me}
		FrmImportStatus.ShowDialog()
	End Sub

	Private _ReadFromRCSSelectorv15DatabaseCommand As New DelegateCommand(AddressOf ReadFromRCSSelectorv15Database)
	Public ReadOnly Property ReadFromRCSSelectorv15DatabaseCommand As DelegateCommand
		Get
			Return _ReadFromRCSSelectorv15DatabaseCommand
		End Get
	End Property

	Private Sub ReadFromRCSSelectorv15Database()
		LoadOtherDatabaseMenu.IsOpen = False
		Dim FrmImportStatus As New MediaImportSourceWindow(ViewModel, MediaImportWizardSourceTypeEnum.RcsSelectorv15Database) With {.Owner = Me}
		FrmImportStatus.ShowDialog()
	End Sub

#End Region

#Region " Result Page "

	Private Sub FinishButton_Click(sender As Object, e As RoutedEventArgs) Handles FinishButton.Click
		Me.ImportResult = True
	End Sub

	Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
		Me.ImportResult = False
	End Sub

	''' <summary>
	''' Setting the result also marks the update complete and closes the window, so the Closing
	''' handler skips its confirmation prompt; it still refuses while IsBusy is set.
	''' </summary>
	Public Property ImportResult As Boolean
		Get
			Return _ImportResult
		End Get
		Private Set(value As Boolean)
			_ImportResult = value
			_ImportComplete = True
			Me.Close()
		End Set
	End Property

#End Region

#Region " Metrics "

	''' <summary>
	''' Builds string properties for a metrics event from items whose model Status is 0; file-type
	''' keys are only added when their count is above zero.
	''' </summary>
	Private Sub TrackMetrics(importTimeElapsed As TimeSpan)
		Dim props As New Dictionary(Of String, String)
		Dim metrics As New Dictionary(Of String, Double)

		Dim itemsOK = Me._ViewModel.ImportItems.Where(Function(f) f.Model.Status = 0)
		props("okItemCount") = CStr(itemsOK.Count)

		' Extensions are compared after lower-casing, so "Song.MP3" counts as mp3.
		Dim numItems As Integer = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".mp3").Count
		If numItems > 0 Then props("mp3FileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".wav").Count
		If numItems > 0 Then props("wavFileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".mp2").Count
		If numItems > 0 Then props("mp2FileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".snd").Count
		If numItems > 0 Then props("sndFileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".aac").Count
		If numItems > 0 Then props("aacFileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".adts").Count
		If numItems > 0 Then props("adtsFileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".m4a").Count
		If numItems > 0 Then props("m4aFileCount") = CStr(numItems)
		numItems = itemsOK.Where(Function(i) Path.GetExtension(i.MediaFile).ToLower = ".mp4").Count
		If numItems > 0 Then props("mp4FileCount") = CStr(numItems)

		' Counts distinct list files rather than items: three items from the same CSV give
		' csvFileCount "1". Items without a list file give a Nothing extension, which never
		' compares equal, so they are not counted.
		Dim numFiles As Integer = itemsOK.Where(Function(f) String.Compare(".csv", f.Model.ListFileRow?.ListFile?.FileInfo?.Extension, True) = 0).Select(Function(f) f.Model.ListFileRow?.ListFile).Distinct.Count
		If numFiles > 0 Then props("csvFileCount") = CStr(numFiles)
		numFiles = itemsOK.Where(Function(f) String.Compare(".tsv", f.Model.ListFileRow?.ListFile?.FileInfo?.Extension, True) = 0).Select(Function(f) f.Model.ListFileRow?.ListFile).Distinct.Count
		If numFiles > 0 Then props("tsvFileCount") = CStr(numFiles)
		numFiles = itemsOK.Where(Function(f) String.Compare(".xls", f.Model.ListFileRow?.ListFile?.FileInfo?.Extension, True) = 0).Select(Function(f) f.Model.ListFileRow?.ListFile).Distinct.Count
		If numFiles > 0 Then props("xlsFileCount") = CStr(numFiles)
		numFiles = itemsOK.Where(Function(f) String.Compare(".xlsx", f.Model.ListFileRow?.ListFile?.FileInfo?.Extension, True) = 0).Select(Function(f) f.Model.ListFileRow?.ListFile).Distinct.Count
		If numFiles > 0 Then props("xlsxFileCount") = CStr(numFiles)
		numFiles = itemsOK.Where(Function(f) String.Compare(".txt", f.Model.ListFileRow?.ListFile?.FileInfo?.Extension, True) = 0).Select(Function(f) f.Model.ListFileRow?.ListFile).Distinct.Count
		If numFiles > 0 Then props("txtFileCount") = CStr(numFiles)

		props("mediaAllocType") = ViewModel.Importer.MediaAllocationType.EnumName
		props("useNormalisation") = CStr(CInt(ViewModel.Importer.UseNormalisation))
		props("postImportAction") = ViewModel.Importer.PostImportAction.ToString
		props("importDuration") = CStr(importTimeElapsed.TotalMilliseconds)

		_WindowMetrics.TrackEvent("ImportMetadataWizardCompleted", props, metrics)
	End Sub

#End Region

	Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' Makes bindings format numbers and dates with the thread's current culture instead of the
		' WPF default.
		Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
		RemoveWindowControlBoxes(Me)
	End Sub

#Region " Files ListView "

	''' <summary>
	''' Selection is not a bound property, so the remove command is re-evaluated here.
	''' </summary>
	Private Sub FilesListView_SelectionChanged(sender As Object, e As Telerik.Windows.Controls.SelectionChangeEventArgs) Handles FilesListView.SelectionChanged
		_RemoveFilesCommand.RaiseCanExecuteChanged()
	End Sub

	Private Sub FilesListView_PreviewKeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles FilesListView.PreviewKeyUp
		Select Case e.Key
			Case Key.Delete
				' Delete only removes files when the command allows it, and the key is marked
				' handled only in that case.
				If _RemoveFilesCommand.CanExecute Then
					_RemoveFilesCommand.Execute()
					e.Handled = True
				End If
		End Select
	End Sub

#End Region

	''' <summary>
	''' Any view model property change re-evaluates all commands; count changes refresh SummaryText,
	''' and item list changes update whether Next is enabled.
	''' </summary>
	Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
		RaiseAllDelegateCommandCanExecutes(Me)
		Select Case e.PropertyName
			Case "GoodItemCount"
				NotifyPropertyChanged(NameOf(SummaryText))
			Case "BadItemCount"
				NotifyPropertyChanged(NameOf(SummaryText))
			Case "ItemTitling", "Separator1", "Separator2", "MediaAllocationType"
			Case "ImportItems"
				Me.NextIsEnabled = HasItems(_ViewModel.ImportItems)
			Case "Status"
		End Select
	End Sub

#Region " Summary List Sort "

	Private Sub LoadListHelpHyperlink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs) Handles LoadListHelpHyperlink.RequestNavigate
		Try
			' The link is opened through the shell; failures are ignored.
			Process.Start(e.Uri.ToString)
		Catch ex As Exception

		End Try
	End Sub

	Private _HelpCommand As New DelegateCommand(AddressOf ShowHelp)
	Public ReadOnly Property HelpCommand As DelegateCommand
		Get
			Return _HelpCommand
		End Get
	End Property
	Private Sub ShowHelp()
		' Looks for the help page in a Docs folder next to the entry assembly; a missing file or
		' failed launch is ignored.
		Dim filename As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly.Location), "Docs", "Myriad Playout v6 Import Wizard.html")
		Try
			Process.Start(filename)
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Offers a copy effect only when the drag carries a non-empty file drop list; anything else
	''' shows the no-drop cursor.
	''' </summary>
	Private Sub FilesListView_DragOver(sender As Object, e As DragEventArgs) Handles FilesListView.DragOver
		Dim dragData As DataObject = DirectCast(e.Data, DataObject)
		If dragData IsNot Nothing AndAlso dragData.ContainsFileDropList Then
			Dim fileNames As Specialized.StringCollection = dragData.GetFileDropList
			If fileNames IsNot Nothing AndAlso fileNames.Count > 0 Then
				e.Effects = DragDropEffects.Copy
			Else
				e.Effects = DragDropEffects.None
			End If
		Else
			e.Effects = DragDropEffects.None
		End If
	End Sub

	Private Async Sub FilesListView_Drop(sender As Object, e As DragEventArgs) Handles FilesListView.Drop
		Dim dragData As DataObject = DirectCast(e.Data, DataObject)
		If dragData Is Nothing OrElse Not dragData.ContainsFileDropList Then Exit Sub

		Dim fileNames As Specialized.StringCollection = dragData.GetFileDropList
		If fileNames Is Nothing OrElse fileNames.Count <= 0 Then Exit Sub

		' Shares _LoadingListCts with LoadListAsync so the cancel load command can stop a
		' drop-started load too.
		IsLoadingList = True
		Dim TokenSource As New CancellationTokenSource
		_LoadingListCts = TokenSource
		Try
			Await ViewModel.Importer.AddFilesAsync(fileNames.Cast(Of String), False, TokenSource.Token)
		Catch ex As Exception
			ReportError(String.Format(DatabaseResources.LoadingListFromValueErrorText, String.Join(", ", fileNames.Cast(Of String))), ex, False)
		Finally
			IsBusy = False
			IsLoadingList = False
			_LoadingListCts?.Dispose()
			_LoadingListCts = Nothing
		End Try
	End Sub

	''' <summary>
	''' Next is only recalculated on the files page so other pages keep the enabled state
	''' OnEnteredPageAsync gave them.
	''' </summary>
	Private Sub _ViewModel_ItemsChanged(sender As Object, e As EventArgs) Handles _ViewModel.ItemsChanged
		RaiseAllDelegateCommandCanExecutes(Me)

		If CurrentPage.PageType = MediaImportWizardPageEnum.ImportMediaFilesPage Then
			Me.NextIsEnabled = HasItems(ViewModel.ImportItems)
		End If
	End Sub

#End Region

End Class
End Namespace

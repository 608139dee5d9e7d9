' Hosts the multi-page media import wizard and exposes the state its XAML binds to: navigation
' button flags, the duplicates list, allocation-dependent switches and Prism commands. The
' constructor wraps the importer in a MediaImporterViewModel and seeds its settings from the
' current user's custom preferences, or from fixed defaults when there is no user. It then honours
' an optional start media ID, builds the pages, picks the first page and enters it. The database
' must be assigned before anything reads its settings, and the pages must exist before a current
' page is chosen. The setters raise PropertyChanged only when the value differs, except that
' reference-typed ones also raise while their field is still Nothing.
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Enumerations
Imports GaldeLio.MyriadCore6.Identifiers
Imports ___BRCommon = GaldeLio.Common6
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadMediaEngineCore6
Imports ___BRGeneral = GaldeLio.Common6.___BRGeneral
#If iLiveMusicServices = 1 Then
Imports GaldeLio.IlmClient
#End If
Imports ___BRPrism = Prism
Imports VB = Microsoft.VisualBasic

Namespace MediaImportWizard
Partial Public Class MediaImportWizardWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every caller passes the property name as a string literal, so renaming a property means
    ''' renaming its literal too, or bindings stop refreshing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the view model's events can be handled through Handles clauses in
    ''' this partial class.
    ''' </summary>
    Private WithEvents _ViewModel As MediaImporterViewModel
    ''' <summary>
    ''' Field initialisers run before the constructor body, so the watcher is attached to this
    ''' window before InitializeComponent runs.
    ''' </summary>
    Private ReadOnly _WindowMetrics As New WindowWatcher(Me)
    Private _FilesGridSortCol As GridViewColumnHeader
    Private _FilesSortAdorner As SortAdorner
    Private _SummaryGridSortCol As GridViewColumnHeader
    Private _SummarySortAdorner As SortAdorner
    Private _TempFiles As New List(Of String)
    Private _ImportCancelled As Boolean
    Private _ImportComplete As Boolean
    Private _ImportDuration As TimeSpan
    Private _ImportedCount As Integer

    Public Property ViewModel As MediaImporterViewModel
        Get
            Return _ViewModel
        End Get
        Private Set(ByVal value As MediaImporterViewModel)
            ' Uses Equals rather than reference identity, and raises whenever the field is still
            ' Nothing, even if Nothing is assigned again.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property

    Private _IsCurrentAppMyriadSchedule As Boolean
    Public Property IsCurrentAppMyriadSchedule As Boolean
        Get
            Return _IsCurrentAppMyriadSchedule
        End Get
        Set(ByVal value As Boolean)
            If Not _IsCurrentAppMyriadSchedule.Equals(value) Then
                _IsCurrentAppMyriadSchedule = value
                NotifyPropertyChanged("IsCurrentAppMyriadSchedule")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the wizard state in a fixed order: database and engine, then the view model and its
    ''' importer settings, then the pages, and last the first page.
    ''' </summary>
    Public Sub New(ByVal importer As MediaImporter, startMediaId As Integer?, ByVal engine As MediaEngine, ByVal isMyriadSchedule As Boolean)
        InitializeComponent()

        ' Assigned first because the currency symbol lookup, the options text and the skip-page
        ' check all read this database.
        Me.MyriadDatabase = importer.MyriadDatabase
        Me.MediaEngine = engine
        IsCurrentAppMyriadSchedule = isMyriadSchedule
        AdvertCurrencySymbol = Me.MyriadDatabase.GetStationSettings(0, True)?.LogDisplay?.AdvertsSymbol
        ' Falls back to the database's user so that the preference block below can run for an
        ' importer created without a user.
        If importer.CurrentUser Is Nothing Then importer.CurrentUser = importer.MyriadDatabase.CurrentUser
        ' Created before the settings are seeded, so the view model wraps an importer whose values
        ' are still its own defaults.
        ViewModel = New MediaImporterViewModel(importer)
        With ViewModel.Importer
            'set default settings if user is valid
            If .CurrentUser IsNot Nothing Then
                With .CurrentUser.Preferences.MediaItems
                    importer.Separator1 = .CustomPreference("ImportWizard.Separator1", "-")
                    importer.Separator2 = .CustomPreference("ImportWizard.Separator2", "_")
                    ' The stored value is passed through ToRange with bounds 0 and 3 before the
                    ' cast, so an out-of-range preference cannot select an undefined allocation
                    ' type.
                    importer.MediaAllocationType = _
                        CType(ToRange(.CustomPreference("ImportWizard.MediaIdAllocationType", CInt(MediaIdAllocationEnum.VeryFirstAvailable)), 0, 3), _
                                          MediaIdAllocationEnum)
                    ' The default depends on the normalisation mode: -4 for Peak and -8 otherwise,
                    ' and any stored value is bounded to the range -92 to 0.
                    importer.NormalisationdB = _
                        ToRange(.CustomPreference("ImportWizard.NormalisationdB", If(importer.NormalisationMode = NormalisationModeEnum.Peak, -4, -8)), -92, 0)
                    importer.AudioFormat.LegacySerialisation = _
                        .CustomPreference("ImportWizard.AudioFormat", New Multimedia6.AudioFormat().LegacySerialisation)
                    importer.MediaIdOffset = _
                        .CustomPreference("ImportWizard.MediaIdOffset", 0)
                    importer.IlmCheckExisting = _
                        .CustomPreference("ImportWizard.IlmCheckExisting", True)
                    importer.PoolCheckExisting = _
                        .CustomPreference("ImportWizard.PoolCheckExisting", True)

                    'sync importer to user preferences
                    importer.SetItemType = .ImportWizardSetItemType
                    importer.ItemType = .ImportWizardItemType
                End With
                'reset some settings if user is not entitled

                If Not .CurrentUser.MyriadPermissions.General.CanSetMediaItemScheduling Then
                    .SetSchedulingInhibited = False
                End If
            Else 'use hard codings
                ' These fixed values match the defaults passed to CustomPreference above.
                ' IlmCheckExisting, PoolCheckExisting and the item types are left unchanged on
                ' this path.
                .Separator1 = "-"
                .Separator2 = "_"
                .MediaAllocationType = MediaIdAllocationEnum.VeryFirstAvailable
                .NormalisationdB = If(importer.NormalisationMode = NormalisationModeEnum.Peak, -4, -8)
                .AudioFormat.LegacySerialisation = New Multimedia6.AudioFormat().LegacySerialisation
                .MediaIdOffset = 0
            End If

            ' A start ID is used only if the database accepts it, and it then overrides the saved
            ' allocation type. For example, a valid 5000 gives StartMediaId 5000 with StartAtVal,
            ' while an invalid ID is ignored silently.
            If startMediaId.HasValue Then
                If Me.MyriadDatabase.IsMediaIdValid(startMediaId.Value) Then
                    .StartMediaId = startMediaId.Value
                    .MediaAllocationType = MediaIdAllocationEnum.StartAtVal
                End If
            End If

        End With

        ' If either database setting already applies the audio option, the text explains that the
        ' matching options are disabled.
        If MyriadDatabase.DatabaseSettings.Media.AlwaysAutoExtroOnImport OrElse MyriadDatabase.DatabaseSettings.Media.ImportAudioAutoTop Then _
            OtherAudioOptionsText = MyriadDatabaseCore6.My.Resources.DatabaseResources.OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText _
        Else _
            OtherAudioOptionsText = Localisation.My.Resources.GeneralResources.OtherOptionsColonText
        ' Must run before the first page is looked up, because CurrentPage is chosen from Pages.
        CreatePages()
        Dim firstPage As MediaImportWizardPageEnum
        ' Skipping starts the wizard on the files page. _prevSkipFirstPage keeps the value the
        ' window opened with.
        If MyriadDatabase.CurrentUser IsNot Nothing AndAlso MyriadDatabase.CurrentUser.Preferences.MediaItems.ImportWizardSkipFirstPage Then
            firstPage = MediaImportWizardPageEnum.ImportMediaFilesPage
            SkipFirstPage = True
            _prevSkipFirstPage = True
        Else
            firstPage = MediaImportWizardPageEnum.EntryPage
        End If
        ' FirstOrDefault leaves CurrentPage as Nothing if no created page has the requested type.
        CurrentPage = Pages.Where(Function(p) p.PageType = firstPage).FirstOrDefault
        Dim NavArgs = New WizardNavigationArgs With {.DestinationPage = firstPage, .IsForward = True}
        ' The call is not awaited, so the constructor returns without waiting for the page entry
        ' to finish.
        OnEnteredPageAsync(NavArgs)
    End Sub

#Region "Window Properties"

    ''' <summary>
    ''' Runs once the window's native source exists, which is when the dark-theme background hook is
    ''' attached.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private _SkipFirstPage As Boolean
    Public Property SkipFirstPage As Boolean
        Get
            Return _SkipFirstPage
        End Get
        Set(ByVal value As Boolean)
            If Not _SkipFirstPage.Equals(value) Then
                _SkipFirstPage = value
                NotifyPropertyChanged("SkipFirstPage")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The side panel starts shown.
    ''' </summary>
    Private _IsSidePanelVisible As Boolean = True
    Public Property IsSidePanelVisible As Boolean
        Get
            Return _IsSidePanelVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _IsSidePanelVisible.Equals(value) Then
                _IsSidePanelVisible = value
                NotifyPropertyChanged("IsSidePanelVisible")
            End If
        End Set
    End Property

    Private _PageListIsVisible As Boolean = False
    Public Property PageListIsVisible() As Boolean
        Get
            Return _PageListIsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _PageListIsVisible.Equals(value) Then
                _PageListIsVisible = value
                NotifyPropertyChanged("PageListIsVisible")
            End If
        End Set
    End Property

    Private _Pages As List(Of MediaImportWizardPage)
    Public Property Pages As List(Of MediaImportWizardPage)
        Get
            Return _Pages
        End Get
        Set(ByVal value As List(Of MediaImportWizardPage))
            If _Pages Is Nothing OrElse Not _Pages.Equals(value) Then
                _Pages = value
                NotifyPropertyChanged("Pages")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the page and notifies, which lets bindings swap the displayed page
    ''' content.
    ''' </summary>
    Private _CurrentPage As MediaImportWizardPage
    Public Property CurrentPage As MediaImportWizardPage
        Get
            Return _CurrentPage
        End Get
        Set(ByVal value As MediaImportWizardPage)
            If _CurrentPage Is Nothing OrElse Not _CurrentPage.Equals(value) Then
                Dim OldPage = _CurrentPage
                _CurrentPage = value
                NotifyPropertyChanged("CurrentPage")
            End If
        End Set
    End Property

    Private _MediaEngine As MediaEngine
    Public Property MediaEngine() As MediaEngine
        Get
            Return Me._MediaEngine
        End Get
        Set(ByVal value As MediaEngine)
            If Me._MediaEngine Is Nothing OrElse Not Me._MediaEngine.Equals(value) Then
                Me._MediaEngine = value
                NotifyPropertyChanged("MediaEngine")
            End If
        End Set
    End Property

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase() As MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Set(ByVal value As MyriadDatabase)
            If Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(value) Then
                Me._MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
                ' Also notifies the read-only properties that are computed from the database
                ' settings, so their bindings refresh when the database changes.
                NotifyPropertyChanged("IsExternalPlayoutMode")
                NotifyPropertyChanged("ShowExtRefColumn")
            End If
        End Set
    End Property

    Private _AdvertCurrencySymbol As ___BRCommon.CurrencyEnum
    Public Property AdvertCurrencySymbol() As CurrencyEnum
        Get
            Return _AdvertCurrencySymbol
        End Get
        Set(ByVal value As CurrencyEnum)
            If Not _AdvertCurrencySymbol.Equals(value) Then
                _AdvertCurrencySymbol = value
                NotifyPropertyChanged("AdvertCurrencySymbol")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only when a database is present and it either uses external playout or is set to always
    ''' show external reference options.
    ''' </summary>
    Public ReadOnly Property ShowExtRefColumn As Boolean
        Get
            Return Me._MyriadDatabase IsNot Nothing AndAlso _
                (Me._MyriadDatabase.DatabaseSettings.Media.IsDatabasePlayoutModeExternal Or
                 Me._MyriadDatabase.DatabaseSettings.Media.AlwaysShowExternalReferenceOptions)
        End Get
    End Property

    Private _BackIsEnabled As Boolean
    Public Property BackIsEnabled() As Boolean
        Get
            Return _BackIsEnabled
        End Get
        Set(ByVal value As Boolean)
            If Not _BackIsEnabled.Equals(value) Then
                _BackIsEnabled = value
                NotifyPropertyChanged("BackIsEnabled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The navigation flags start in the first-page state: Next and Cancel are visible and enabled,
    ''' and Back and Finish are hidden.
    ''' </summary>
    Private _NextIsEnabled As Boolean = True
    Public Property NextIsEnabled() As Boolean
        Get
            Return _NextIsEnabled
        End Get
        Set(ByVal value As Boolean)
            If Not _NextIsEnabled.Equals(value) Then
                _NextIsEnabled = value
                NotifyPropertyChanged("NextIsEnabled")
            End If
        End Set
    End Property

    Private _BackIsVisible As Boolean = False
    Public Property BackIsVisible() As Boolean
        Get
            Return _BackIsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _BackIsVisible.Equals(value) Then
                _BackIsVisible = value
                NotifyPropertyChanged("BackIsVisible")
            End If
        End Set
    End Property

    Private _NextIsVisible As Boolean = True
    Public Property NextIsVisible() As Boolean
        Get
            Return _NextIsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _NextIsVisible.Equals(value) Then
                _NextIsVisible = value
                NotifyPropertyChanged("NextIsVisible")
            End If
        End Set
    End Property

    Private _FinishIsVisible As Boolean = False
    Public Property FinishIsVisible() As Boolean
        Get
            Return _FinishIsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _FinishIsVisible.Equals(value) Then
                _FinishIsVisible = value
                NotifyPropertyChanged("FinishIsVisible")
            End If
        End Set
    End Property

    Private _CancelIsVisible As Boolean = True
    Public Property CancelIsVisible() As Boolean
        Get
            Return _CancelIsVisible
        End Get
        Set(ByVal value As Boolean)
            If Not _CancelIsVisible.Equals(value) Then
                _CancelIsVisible = value
                NotifyPropertyChanged("CancelIsVisible")
            End If
        End Set
    End Property

    Private _prevSkipFirstPage As Boolean
    ''' <summary>
    ''' True only for the two continue-from-last allocation types, and false while there is no view
    ''' model.
    ''' </summary>
    Public ReadOnly Property CanAddSubtractMediaId As Boolean
        Get
            Return _ViewModel IsNot Nothing AndAlso
                   (ViewModel.Importer.MediaAllocationType = MediaIdAllocationEnum.ContinueFromLastSkippingGapsOfOne OrElse
                   ViewModel.Importer.MediaAllocationType = MediaIdAllocationEnum.ContinueFromLastSkippingGapsOfN)
        End Get
    End Property

    ''' <summary>
    ''' Overwriting is offered for every allocation type except VeryFirstAvailable, and never while
    ''' there is no view model.
    ''' </summary>
    Public ReadOnly Property CanOverwriteMediaItems As Boolean
        Get
            Return _ViewModel IsNot Nothing AndAlso ViewModel.Importer.MediaAllocationType <> MediaIdAllocationEnum.VeryFirstAvailable
        End Get
    End Property
    ''' <summary>
    ''' A Prism DelegateCommand checks CanCancelImporting again only when its CanExecuteChanged is
    ''' raised, so the button state lags until the status change is signalled.
    ''' </summary>
    Private _CancelImportingCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf CancelImporting, AddressOf CanCancelImporting)
    Public ReadOnly Property CancelImportingCommand As ___BRPrism.Commands.DelegateCommand
        Get
            Return _CancelImportingCommand
        End Get
    End Property
    ''' <summary>
    ''' Cancelling is allowed only while the importer status is Importing.
    ''' </summary>
    Private Function CanCancelImporting() As Boolean
        Return _ViewModel IsNot Nothing AndAlso ViewModel.Importer.Status = ImporterStatusEnum.Importing
    End Function

    Private _RemoveDuplicateItemCommand As New ___BRPrism.Commands.DelegateCommand(Of DuplicateMediaResult)(AddressOf RemoveDuplicateItem)
    Public ReadOnly Property RemoveDuplicateItemCommand As ___BRPrism.Commands.DelegateCommand(Of DuplicateMediaResult)
        Get
            Return _RemoveDuplicateItemCommand
        End Get
    End Property
    ''' <summary>
    ''' Does nothing for a Nothing argument or a No answer. On Yes, it removes the import item first
    ''' and then the duplicate result from the bound list.
    ''' </summary>
    Private Sub RemoveDuplicateItem(ByVal arg As DuplicateMediaResult)
        If arg IsNot Nothing AndAlso MessageBox.Show(
            String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.RemoveValueFromImportListQuestionText, arg.Title), ___BRGeneral.GetApplicationTitle,
            MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            ' The duplicate's TestItem.Tag is expected to hold the item view model, and its Model
            ' is the item the importer holds.
            Dim impItem = CType(arg.TestItem.Tag, MediaImportItemViewModel)
            _ViewModel.Importer.RemoveItems(New List(Of MediaImportItem) From {impItem.Model})
            Me.Duplicates.Remove(arg)
        End If
    End Sub

    Private _FindDuplicatesCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf FindDuplicates, AddressOf CanFindDuplicates)
    Public ReadOnly Property FindDuplicatesCommand As ___BRPrism.Commands.DelegateCommand
        Get
            Return _FindDuplicatesCommand
        End Get
    End Property

    ''' <summary>
    ''' Keeps a second duplicate scan from starting while one is already running.
    ''' </summary>
    Private Function CanFindDuplicates() As Boolean
        Return Not IsScanningForDuplicates
    End Function

    ''' <summary>
    ''' Starts as an empty collection, so bindings and RemoveDuplicateItem never see Nothing before
    ''' a scan has run.
    ''' </summary>
    Private _Duplicates As New ObservableCollection(Of DuplicateMediaResult)
    Public Property Duplicates As ObservableCollection(Of DuplicateMediaResult)
        Get
            Return _Duplicates
        End Get
        Set(ByVal value As ObservableCollection(Of DuplicateMediaResult))
            If _Duplicates Is Nothing OrElse Not _Duplicates.Equals(value) Then
                _Duplicates = value
                NotifyPropertyChanged("Duplicates")
            End If
        End Set
    End Property

    Private _ViewReportCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ViewReport)
    Public Readonly Property ViewReportCommand As ___BRPrism.Commands.DelegateCommand
        Get
            Return _ViewReportCommand
        End Get
    End Property

    Private _SaveReportCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf SaveReport)

    Private _ShowAudioBrowserCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ShowAudioBrowser)

    Private _SelectAudioFormatCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf SelectAudioFormat)

    Private _ViewParseErrorsCommand As New ___BRPrism.Commands.DelegateCommand(Of MediaImportItemViewModel)(AddressOf ViewParseErrors)

    ''' <summary>
    ''' Enabled only when CanSaveList allows it.
    ''' </summary>
    Private _SaveListCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf SaveList, AddressOf CanSaveList)

    Private _IsLoadingList As Boolean
    ''' <summary>
    ''' Holds the cancellation source for the list load that is currently running.
    ''' </summary>
    Private _LoadingListCts As System.Threading.CancellationTokenSource

    ''' <summary>
    ''' Load and cancel each have their own predicate, so the pair can be enabled and disabled
    ''' against each other.
    ''' </summary>
    Private _LoadListCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf LoadListAsync, AddressOf CanLoadList)

    Private _CancelLoadListCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf CancelLoadList, AddressOf CanCancelLoadList)

    Private _RemoveFilesCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf RemoveFiles, AddressOf CanRemoveFiles)

    Private _AddFolderCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf AddFolder, AddressOf CanAddFolder)

    ''' <summary>
    ''' This command and the three below share CanAddFiles, so the files, ILM ID, ILM search and
    ''' PromoOnly sources are enabled or disabled together.
    ''' </summary>
    Private _AddFilesCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf AddFilesAsync, AddressOf CanAddFiles)

    Private _AddFromIlmByIdCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf AddFromIlmByIdAsync, AddressOf CanAddFiles)

    Private _SearchIlmCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf SearchIlmAsync, AddressOf CanAddFiles)

    Private _SearchPromoOnlyCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf SearchPromoOnlyAsync, AddressOf CanAddFiles)

#End Region

#Region "Find Duplicates Page"
    Private _DuplicatesVisible As Boolean
    Private _IsScanningForDuplicates As Boolean
    Private _OtherAudioOptionsText As String

#End Region

#Region "Other Databases"

    Private _IsBusy As Boolean
    ''' <summary>
    ''' These commands have no can-execute predicate, so Prism treats them as always executable.
    ''' </summary>
    Private _ReadFromRcsSelectorDatabaseCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ReadFromRcsSelectorDatabase)

    Private _ReadFromMusic1DatabaseCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ReadFromMusic1Database)

    Private _ReadFromIxdeLinDatabaseCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ReadFromIxdeLinDatabase)

#End Region

    Private _ImportResult As Boolean
    ''' <summary>
    ''' Has no can-execute predicate, so help is always available.
    ''' </summary>
    Private _HelpCommand As New ___BRPrism.Commands.DelegateCommand(AddressOf ShowHelp)

#Region "Controls - Note: placed here to aid with intellisense stability"


#End Region

End Class
End Namespace

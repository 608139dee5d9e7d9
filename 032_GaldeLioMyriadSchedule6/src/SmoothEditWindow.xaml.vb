' Declares the state of the smooth-edit window, a WPF Window that exposes the
' INotifyPropertyChanged event for data binding and implements IJogable. The fields fall into four
' groups. Private values and Prism DelegateCommand references hold view and editing state. String
' lists hold suggestion values for metadata fields. ReadOnly synchronisation objects are a lock
' object and two SemaphoreSlim instances. Friend WithEvents references point to Telerik ribbon,
' tab, combo and tree controls and to standard WPF elements. Declaring a field WithEvents lets
' Handles clauses in the class bind to that object's events, and assigning a new object to the
' field moves those handlers from the old object to the new one.
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Media.Animation
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Windows.Forms.Integration
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI.Common
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.Multimedia6
Imports GaldeLio.Publishing6
Imports Microsoft.VisualBasic.CompilerServices
Imports Prism.Commands
Imports Telerik.Windows.Controls

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged, IJogable

    ''' <summary>
    ''' WPF bindings subscribe to this event and refresh a bound value only when it is raised with
    ''' the name of the property that changed, so a setter that skips raising it leaves the screen
    ''' showing stale data.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _MetricsWatcher As ViewWatcher
    ''' <summary>
    ''' Const, so the text is fixed at compile time and substituted at each use; it cannot differ
    ''' between window instances.
    ''' </summary>
    Private Const NEW_MEDIA_STRING As String = "New Media"
    Private _StationId As Integer
    Private _AttributesStationId As Integer
    Private _TemporaryWavFile As String
    Private _TemporaryPathOverride As String
    Private _ShowPadFeatures As Boolean
    Private _ShowStandaloneFeatures As Boolean
    Private _PadInsertInsertInProgress As Boolean
    Private _AudioSettingsCommand As Prism.Commands.DelegateCommand
    Private _TitlePanelExtended As Boolean
    Private _AvailableAlbumTitles As List(Of String)
    Private _ShowDescriptions As Boolean
    Private _ShowTimings As Boolean
    Private _ShowTriggerItems As Boolean
    Private _ShowMediaLength As Boolean
    Private _ShowLoops As Boolean
    Private _ShowNowPlaying As Boolean
    Private _AllowEditInformation As Boolean
    Private _SelectedTimingEditor As MediaTimingEditor
    Private _InhibitUpdatingMarkers As Boolean
    Private _EditorUpdatingTiming As MediaItemTimingPointsEnum
    Private _EditorMarkersBeingUpdated As Boolean
    ''' <summary>
    ''' Prism's DelegateCommand(Of T) accepts only a reference type or a Nullable value type as T,
    ''' which is why every enum parameter in these commands is declared with a question mark; a
    ''' plain enum would make the command constructor throw. A nullable parameter also means a
    ''' command can be executed with Nothing, so its handler has to allow for that case.
    ''' </summary>
    Private _NewContentTypeCommand As Prism.Commands.DelegateCommand(Of MediaContentTypesEnum?)
    Private _SelectContentTypeCommand As Prism.Commands.DelegateCommand(Of MediaContentTypesEnum?)
    Private _RemoveMediaListItemCommand As Prism.Commands.DelegateCommand(Of MediaItemViewModel)
    Private _AddMediaListItemCommand As Prism.Commands.DelegateCommand
    Private _InstallWebView2RuntimeCommand As Prism.Commands.DelegateCommand
    Private _UseLegacyCommandFormat As Boolean
    Private _HasCommands As Boolean
    Private _FilteredCommands As List(Of SmoothEditCommandCategory)
    Private _CommandsFilterText As String
    Private _AvailableCommands As List(Of SmoothEditCommandCategory)
    Private _AvailableCommandExamples As List(Of SmoothEditCommandExamplesCategory)
    Private _AvailableCommandLanguageStrings As List(Of CommandLanguageStructure)
    ''' <summary>
    ''' WindowsFormsHost places a Windows Forms control inside the WPF visual tree; as a WithEvents
    ''' field, replacing the host object detaches any Handles-bound handlers from the old host and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents _EditorHost As WindowsFormsHost
    ''' <summary>
    ''' ReadOnly, so it can be assigned only in its declaration or in a constructor; once set the
    ''' reference cannot change, which guarantees that any SyncLock on it synchronises on the same
    ''' instance for the window's lifetime.
    ''' </summary>
    Private ReadOnly _AxEditorTransportLock As Object
    Private _ProcessingEndOperation As Boolean
    Private _OpenFullEditCommand As Prism.Commands.DelegateCommand
    Private _ScanningWaveform As Boolean
    Private _ScanWaveformCommand As Prism.Commands.DelegateCommand
    Private _CurrentLevels As LevelsStructure
    ''' <summary>
    ''' A SemaphoreSlim supports both blocking Wait and asynchronous WaitAsync, and each successful
    ''' wait must be matched by exactly one Release, or later waiters stay blocked. ReadOnly keeps
    ''' every caller working against the same semaphore.
    ''' </summary>
    Private ReadOnly _DoingJogShuffleSemaphore As SemaphoreSlim
    Private _ZoomCommand As Prism.Commands.DelegateCommand(Of SmoothEditZoomModeEnum?)
    Private _LastProgressPercent As Double
    ''' <summary>
    ''' WithEvents, so handlers declared with Handles _Progress follow whatever ProgressClass
    ''' instance is currently stored here.
    ''' </summary>
    Friend WithEvents _Progress As ProgressClass
    Private _ProgressVisible As Boolean
    Private _IsScanningForGain As Boolean
    Private _WindowCaption As String
    Private _IsLoaded As Boolean
    Private _IsLoading As Boolean
    Private _SaveCloseCommand As Prism.Commands.DelegateCommand
    Private _IsSaving As Boolean
    Private _IsWorking As Boolean
    Private _SaveMediaItemCommand As Prism.Commands.DelegateCommand
    Private _DeleteMediaItemCommand As Prism.Commands.DelegateCommand
    Private _ShowPreviousVersionsCommand As Prism.Commands.DelegateCommand
    Private _DisplayWaveformCommand As Prism.Commands.DelegateCommand(Of EditMediaTypeEnum?)
    Private _TextColorBrush As System.Windows.Media.Brush
    Private _ImportImageCommand As Prism.Commands.DelegateCommand
    Private _RemoveImageCommand As Prism.Commands.DelegateCommand(Of MediaImage)
    Private _SearchForImagesCommand As Prism.Commands.DelegateCommand
    Private _NoteTypes As List(Of NoteType)
    Private _AddNoteCommand As Prism.Commands.DelegateCommand(Of NoteType.NotesTypeEnum?)
    Private _RemoveNoteCommand As Prism.Commands.DelegateCommand(Of MediaNote)
    ''' <summary>
    ''' WithEvents on a collection field means its events are handled through Handles clauses;
    ''' assigning a new collection rewires them to the new instance, whereas mutating the existing
    ''' one keeps them.
    ''' </summary>
    Friend WithEvents _Notes As TrulyObservableCollection(Of MediaNote)
    Private _MediaDevices As MediaDevicesSettings
    Private _MediaCommandEditor As MediaCommandEditor
    ''' <summary>
    ''' Public even though it carries the underscore prefix used for private fields, so code outside
    ''' the window can set it directly; being a field rather than a property, a change made this way
    ''' raises no PropertyChanged.
    ''' </summary>
    Public _InhibitUnloading As Boolean
    Private _AllowClose As Boolean
    ''' <summary>
    ''' Public and not ReadOnly, so outside code can both replace the list and add or remove ids in
    ''' it, and neither action sends any change notification to the window.
    ''' </summary>
    Public MediaItemIdsList As List(Of Integer)
    ''' <summary>
    ''' The current position is held three ways: as an exact TimeSpan, as a Single progress value
    ''' and as the section it falls in, so all three have to be updated together to stay consistent.
    ''' </summary>
    Private _CurrentPosition As TimeSpan
    Private _CurrentPositionProgress As Single
    Private _CurrentPositionSection As MediaPlayerState.CurrentSectionEnum
    Private _PlayMode As PSQAudioEditorAx.PlayModeEnum
    Private _TransportStatus As SmoothEditTransportStatusEnum
    ''' <summary>
    ''' A second SemaphoreSlim kept separate from the jog one, so the two can be held independently
    ''' without one blocking the other.
    ''' </summary>
    Private ReadOnly _SeekInProgressSemaphore As SemaphoreSlim
    Private _ExternalEditorActive As Boolean
    Private _WasOpenBeforeExternalEdit As EditMediaTypeEnum
    ''' <summary>
    ''' Sixteen string lists follow, each named after one of the sixteen rights combo boxes declared
    ''' further down.
    ''' </summary>
    Private _AvailableCopyrightTitles As List(Of String)
    Private _AvailablePerformers As List(Of String)
    Private _AvailableRecordingNumbers As List(Of String)
    Private _AvailableISRCs As List(Of String)
    Private _AvailableRecordLabels As List(Of String)
    Private _AvailableLicenses As List(Of String)
    Private _AvailableComposers As List(Of String)
    Private _AvailableLyricists As List(Of String)
    Private _AvailablePublishers As List(Of String)
    Private _AvailablePromoters As List(Of String)
    Private _AvailableAddresss As List(Of String)
    Private _AvailablePRSs As List(Of String)
    Private _AvailableCopyrightCustom1s As List(Of String)
    Private _AvailableCopyrightCustom2s As List(Of String)
    Private _AvailableCopyrightCustom3s As List(Of String)
    Private _AvailableCopyrightCustom4s As List(Of String)
    Private _NudgeLoopEndLeftCommand As Prism.Commands.DelegateCommand(Of MediaLoopTiming)
    Private _NudgeLoopEndRightCommand As Prism.Commands.DelegateCommand(Of MediaLoopTiming)
    Private _ImportNowPlayingFromCueFileCommand As Prism.Commands.DelegateCommand
    Private _AddNowPlayingItemCommand As Prism.Commands.DelegateCommand
    Private _RemoveNowPlayingItemCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _PlayNowPlayingItemCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _ZoomNowPlayingItemCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    ''' <summary>
    ''' ReadOnly rather than Const despite its constant-style name, so its value is assigned at run
    ''' time in a constructor instead of being fixed at compile time.
    ''' </summary>
    Private ReadOnly NUDGE_NOWPLAYING As Single
    Private _NudgeNowPlayingItemStartLeftCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _NudgeNowPlayingItemStartRightCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _NudgeNowPlayingItemEndLeftCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _NudgeNowPlayingItemEndRightCommand As Prism.Commands.DelegateCommand(Of MediaNowPlayingItemViewModel)
    Private _ShowSchedulingRestrictionsCommand As Prism.Commands.DelegateCommand
    ''' <summary>
    ''' A nullable Boolean, so besides True and False it can hold Nothing to represent the absence
    ''' of a value.
    ''' </summary>
    Private _HourRestrictionsCellDownValue As Boolean?
    Private _HourRestrictionsPresets As ObservableCollection(Of PresetItem)
    Private _SelectedHourRestrictionPreset As PresetItem
    Private _ApplyHourRestrictionsPresetCommand As Prism.Commands.DelegateCommand(Of MediaItemPerStationDetails)
    Private _DeleteHourRestrictionsPresetCommand As Prism.Commands.DelegateCommand
    Private _SaveHourRestrictionsPresetCommand As Prism.Commands.DelegateCommand
    ''' <summary>
    ''' Public ReadOnly, so other code can bind to or execute this command but can never replace it;
    ''' it can be assigned only in a constructor.
    ''' </summary>
    Public ReadOnly ShowKeyboardShortcutsCommand As Prism.Commands.DelegateCommand
    Private _RunUserHistoryReportCommand As Prism.Commands.DelegateCommand
    Private _RunItemHistoryReportCommand As Prism.Commands.DelegateCommand
    Private _RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
    Private _DisplayPlayLogsReportCommand As Prism.Commands.DelegateCommand
    Private _RunTestedLogItemsReportCommand As Prism.Commands.DelegateCommand
    Private _ExternalOpenCommandWarning As Boolean

    ''' <summary>
    ''' Typed as this same window class, and WithEvents, so Handles clauses in the class can react
    ''' to events raised by the instance stored here.
    ''' </summary>
    Friend WithEvents SmoothEditForm As SmoothEditWindow
    ''' <summary>
    ''' Telerik RadRibbonView; the ribbon tab and group fields that follow refer to elements that
    ''' are laid out inside it.
    ''' </summary>
    Friend WithEvents trRibbonControl As RadRibbonView
    Friend WithEvents TRResultsTab As RadRibbonTab
    Friend WithEvents trViewGroup As RadRibbonGroup
    Friend WithEvents trPositionGroup As RadRibbonGroup
    Friend WithEvents trImagesGroup As RadRibbonGroup
    Friend WithEvents ImagesListbox As RadListBox
    Friend WithEvents trHomeViewGroup As RadRibbonGroup
    Friend WithEvents trEditGroup As RadRibbonGroup
    Friend WithEvents TREditTab As RadRibbonTab
    Friend WithEvents trEditImportGroup As RadRibbonGroup
    Friend WithEvents trEditTitleGroup As RadRibbonGroup
    Friend WithEvents InternetSearchTitleButton As RadRibbonButton
    Friend WithEvents InternetSearchArtistButton As RadRibbonButton
    Friend WithEvents InternetSearchDescriptionButton As RadRibbonButton
    Friend WithEvents SwapTitleArtistButton As RadRibbonButton
    Friend WithEvents SwapArtistDescriptionButton As RadRibbonButton
    Friend WithEvents trEditColoursGroup As RadRibbonGroup
    Friend WithEvents trEditEditGroup As RadRibbonGroup
    Friend WithEvents trViewPrefsGroup As RadRibbonGroup
    Friend WithEvents TRReportsTab As RadRibbonTab
    Friend WithEvents trReportsSchedGroup As RadRibbonGroup
    Friend WithEvents trReportsOtherGroup As RadRibbonGroup
    Friend WithEvents ItemTitleTextBox As MyriadAutoCompleteBox
    Friend WithEvents SplitArtistNamesSuggestionButton As System.Windows.Controls.Button
    Friend WithEvents VerifyArtistNamesSuggestionButton As System.Windows.Controls.Button
    Friend WithEvents ArtistTextBox As MyriadAutoCompleteBox
    Friend WithEvents ItemTypeComboBox As RadComboBox
    Friend WithEvents ProgressOuterBorder As System.Windows.Controls.Border
    Friend WithEvents ProgressProgressBar As RadProgressBar
    Friend WithEvents EditorTabControl As RadTabControl
    Friend WithEvents EditorTabItem As RadTabItem
    Friend WithEvents EditorTabGrid As System.Windows.Controls.Grid
    Friend WithEvents CommandGrid As System.Windows.Controls.Grid
    Friend WithEvents AllCommandsTree As RadTreeView
    Friend WithEvents CommandLanguageTree As RadTreeView
    Friend WithEvents CommandExamplesTree As RadTreeView
    ''' <summary>
    ''' RadWatermarkTextBox shows placeholder text only while it is empty, so code reading its Text
    ''' sees what the user typed, not the watermark.
    ''' </summary>
    Friend WithEvents CommandTextBox As RadWatermarkTextBox
    Friend WithEvents WebView2Grid As System.Windows.Controls.Grid
    Friend WithEvents CommandStringHelpButton As System.Windows.Controls.Button
    Friend WithEvents InsertEncodedCommandStringButton As System.Windows.Controls.Button
    Friend WithEvents LoopsListbox As System.Windows.Controls.ListBox
    Friend WithEvents NowPlayingListbox As System.Windows.Controls.ListBox
    Friend WithEvents EditorHostGrid As System.Windows.Controls.Grid
    Friend WithEvents WaveFormGrid As System.Windows.Controls.Grid
    ''' <summary>
    ''' A Hyperlink is a text inline rather than a control, so it is declared from
    ''' System.Windows.Documents and raises its own Click event.
    ''' </summary>
    Friend WithEvents CustomGainDisplayLink As System.Windows.Documents.Hyperlink
    Friend WithEvents SimplePositionProgressBar As RadProgressBar
    ''' <summary>
    ''' VB identifiers are case-insensitive, so this field shares its name with its type
    ''' WaveformDisplay; qualifying the type with its namespace keeps the two apart wherever the
    ''' bare name would be ambiguous.
    ''' </summary>
    Friend WithEvents WaveFormDisplay As WaveformDisplay
    Friend WithEvents EditorCover As System.Windows.Controls.Border
    Friend WithEvents LoadingCover As System.Windows.Controls.Border
    Friend WithEvents CategorisationTabItem As RadTabItem
    Friend WithEvents RestrictionsTabItem As RadTabItem
    ''' <summary>
    ''' A standard WPF DataGrid is used here rather than a Telerik grid, so its cell and selection
    ''' events follow the System.Windows.Controls API.
    ''' </summary>
    Friend WithEvents HourRestrictionsGrid As System.Windows.Controls.DataGrid
    Friend WithEvents AdvertLineCtrl As AdvertLineControl
    Friend WithEvents NotesTabControl As RadTabControl
    Friend WithEvents RightsScrollViewer As System.Windows.Controls.ScrollViewer
    Friend WithEvents CopyrightTitleComboBox As RadComboBox
    Friend WithEvents PerformerComboBox As RadComboBox
    Friend WithEvents RecordingNumberComboBox As RadComboBox
    Friend WithEvents ISRCComboBox As RadComboBox
    Friend WithEvents RecordLabelComboBox As RadComboBox
    Friend WithEvents LicenseComboBox As RadComboBox
    Friend WithEvents ComposerComboBox As RadComboBox
    Friend WithEvents LyricistComboBox As RadComboBox
    Friend WithEvents PublisherComboBox As RadComboBox
    Friend WithEvents PromoterComboBox As RadComboBox
    Friend WithEvents PRSComboBox As RadComboBox
    Friend WithEvents AddressComboBox As RadComboBox
    Friend WithEvents CopyrightCustom1ComboBox As RadComboBox
    Friend WithEvents CopyrightCustom2ComboBox As RadComboBox
    Friend WithEvents CopyrightCustom3ComboBox As RadComboBox
    Friend WithEvents CopyrightCustom4ComboBox As RadComboBox
    Friend WithEvents OtherTabItem As RadTabItem
    Friend WithEvents AutoDetectPlayGainButton As System.Windows.Controls.Button
    Friend WithEvents ApplyPlayGainButton As System.Windows.Controls.Button
    Friend WithEvents AlbumTitleComboBox As RadComboBox
    ''' <summary>
    ''' Three separate clear buttons, one for each date named in its field, so each can carry its
    ''' own Handles-bound Click handler.
    ''' </summary>
    Friend WithEvents ClearStartDateButton As System.Windows.Controls.Button
    Friend WithEvents ClearEndDateButton As System.Windows.Controls.Button
    Friend WithEvents ClearDeleteDateButton As System.Windows.Controls.Button
    ''' <summary>
    ''' A direct reference to the play button's Image element, which lets the picture be changed in
    ''' code rather than only through binding.
    ''' </summary>
    Friend WithEvents PlayButtonImage As System.Windows.Controls.Image

End Class

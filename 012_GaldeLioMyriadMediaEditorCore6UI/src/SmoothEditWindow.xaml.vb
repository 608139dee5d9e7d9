#Region "Imports"

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Smx6
Imports GongSolutions.Wpf.DragDrop
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

#End Region

Partial Public Class SmoothEditWindow
	Inherits System.Windows.Window
	Implements INotifyPropertyChanged
	Implements IJogable
	
#Region "Constants"
	
	Private Const NEW_MEDIA_STRING As String = "New Media"
	
#End Region
	
#Region "Private Variables"
	
	''' <summary>
	''' Raising this event with a property name lets WPF bindings on that property re-read its
	''' value.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
	Private _AppCallback As IAppCallback
	Private _DirectoryDatabase As DirectoryDatabase
	Private _MyriadDatabase As MyriadDatabase
	Private _CurrentUser As MyriadUser
	Private _TemporaryWavFile As String
	Private _TemporaryPathOverride As String
	
	''' <summary>
	''' These ReadOnly references can be set only at declaration or in a constructor, so each keeps
	''' one instance for the window's lifetime, though that instance's own state may still change.
	''' </summary>
	Private ReadOnly _PlayoutSettings As PlayoutSettingsCore
	Private ReadOnly _SharedSettings As SharedSettings
	Private ReadOnly _MediaEngine As MediaEngine
	
	' Pad items playing in this window
	
	Private _PadInsertInsertInProgress As Boolean
	Private _TitlePanelExtended As Boolean
	Private _AvailableAlbumTitles As List(Of String)
	Private _ShowDescriptions As Boolean
	Private _ShowTimings As Boolean
	Private _ShowTriggerItems As Boolean
	Private _ShowMediaLength As Boolean
	Private _ShowLoops As Boolean
	Private _ShowNowPlaying As Boolean
	
	''' <summary>
	''' Stores one value of EditMediaTypeEnum, the same type that _WasOpenBeforeExternalEdit and the
	''' waveform display command use.
	''' </summary>
	Private _OpenEditorMode As EditMediaTypeEnum
	
	Private _AllowEditInformation As Boolean
	
	Private _SelectedTimingEditor As MediaTimingEditor
	Private _InhibitUpdatingMarkers As Boolean
	Private _EditorUpdatingTiming As MediaItemTimingPointsEnum
	Private _EditorMarkersBeingUpdated As Boolean
	
	''' <summary>
	''' The command parameter is a nullable enum because Prism's DelegateCommand(Of T) rejects a
	''' non-nullable value type as T.
	''' </summary>
	Private _NewContentTypeCommand As Prism.Commands.DelegateCommand(Of MediaContentTypesEnum?)
	Private _SelectContentTypeCommand As Prism.Commands.DelegateCommand(Of MediaContentTypesEnum?)
	
	' Related or non per station items for this media item
	
	' Commands editor display items
	
	Private _AvailableCommandExamples As List(Of SmoothEditCommandExamplesCategory)
	Private _AvailableCommandLanguageStrings As List(Of GaldeLio.MyriadPlayoutCore6.Commands.CommandLanguageStructure)
	
#End Region
	
#Region "Waveform Editor"
	
	''' <summary>
	''' A private, never-reassigned object for SyncLock, so every thread contends on one monitor
	''' that no outside code can also lock.
	''' </summary>
	Private ReadOnly _AxEditorTransportLock As New Object
	
	Private _ProcessingEndOperation As Boolean
	
	''' <summary>
	''' Nullable, so Nothing stands for no right-click position being held.
	''' </summary>
	Private _RightMouseDownPosition As TimeSpan?
	
#End Region
	
#Region "Per media item variables"
	
	Private _OpenFullEditCommand As Prism.Commands.DelegateCommand
	
	Private _ScanningWaveform As Boolean
	Private _SettingPeakFile As Boolean
	''' <summary>
	''' The levels for the currently cued item
	''' </summary>
	Private _CurrentLevels As GaldeLio.Multimedia6.LevelsStructure
	
	''' <summary>
	''' Semaphore for the DoJogShuffle call
	''' </summary>
	Private ReadOnly _DoingJogShuffleSemaphore As SemaphoreSlim
	
	''' <summary>
	''' A nullable enum parameter for the same Prism reason as the content type commands.
	''' </summary>
	Private _ZoomCommand As Prism.Commands.DelegateCommand(Of SmoothEditZoomModeEnum?)
	
	Private _LastProgressPercent As Double
	''' <summary>
	''' WithEvents lets methods attach to this object's events through Handles clauses, and
	''' assigning a new object moves those handlers from the old instance to the new one.
	''' </summary>
	Friend WithEvents _Progress As ProgressClass
	
	Private _ProgressVisible As Boolean
	
	''' <summary>
	''' Flag indicating that we are running an operation to set the gain values
	''' </summary>
	Private _IsScanningForGain As Boolean
	
	Private _WindowCaption As String
	Private _IsLoaded As Boolean
	Private _IsLoading As Boolean
	
	Private _SaveCloseCommand As Prism.Commands.DelegateCommand
	Private _IsSaving As Boolean
	Private _IsWorking As Boolean
	Private _SaveMediaItemCommand As Prism.Commands.DelegateCommand
	Private _DeleteMediaItemCommand As Prism.Commands.DelegateCommand
	
	Private _HasPreviousVersions As Boolean
	Private _ShowPreviousVersionsCommand As Prism.Commands.DelegateCommand
	
	Private _DisplayWaveformCommand As Prism.Commands.DelegateCommand(Of EditMediaTypeEnum?)
	
	' control when jogging or shuttling through the file
	Private ReadOnly _CueingSemaphore As SemaphoreSlim
	
	' Colour brush for audio fade/sub/sup text
	Private _TextColorBrush As Windows.Media.Brush
	
	Private _ImportImageCommand As Prism.Commands.DelegateCommand
	Private _RemoveImageCommand As Prism.Commands.DelegateCommand(Of MediaImage)
	Private _PasteImageCommand As Prism.Commands.DelegateCommand
	
	Private _MediaDevices As MediaDevicesSettings
	
	Private _MediaCommandEditor As MediaCommandEditor
	
#End Region
	
#Region "Public Variables"
	
	''' <summary>
	''' Public, so code outside the window can read or set it directly.
	''' </summary>
	Public _InhibitUnloading As Boolean
	
#End Region
	
#Region "Private Variables"
	
	Private _AllowClose As Boolean
	Private _CloseDelegate As HandleCloseDelegate
	''' <summary>
	''' Public and with no initializer, so it is Nothing until something assigns a list.
	''' </summary>
	Public MediaItemIdsList As List(Of Integer)
	
#End Region
	
#Region "Navigation UI variables"
	
	Private _PreviousMediaItemCommand As Prism.Commands.DelegateCommand
	Private _NextMediaItemCommand As Prism.Commands.DelegateCommand
	
	Private _HasMediaSelection As Boolean
	
	Private _SelectedStartTime As TimeSpan
	Private _SelectedLength As TimeSpan
	
	Private _CurrentPosition As TimeSpan
	''' <summary>
	''' A Single, unlike the TimeSpan fields around it, so the position is kept as a plain number.
	''' </summary>
	Private _CurrentPositionProgress As Single
	Private _CurrentPositionSection As MediaPlayerState.CurrentSectionEnum
	
#End Region
	
#Region "File operations"
	
	Private _IsEdited As Boolean
	Private _IsAudioEdited As Boolean
	
#End Region
	
#Region "Playback controls"
	
	Private _EditorDoingAction As Boolean
	''' <summary>
	''' Typed by the audio editor control's own enum, so the value passes to that control without
	''' conversion.
	''' </summary>
	Private _PlayMode As PSQAudioEditorAx.PlayModeEnum
	Private _TransportStatus As SmoothEditTransportStatusEnum
	Private _PlayPauseCommand As Prism.Commands.DelegateCommand
	Private _PlayHookCommand As Prism.Commands.DelegateCommand
	Private _PlayIntroCommand As Prism.Commands.DelegateCommand
	Private _PlayEndingCommand As Prism.Commands.DelegateCommand
	''' <summary>
	''' Each of these SemaphoreSlim fields lets at most as many callers in as its initial count, and
	''' a caller using WaitAsync can wait without blocking the UI thread.
	''' </summary>
	Private ReadOnly _SeekInProgressSemaphore As SemaphoreSlim
	Private _SeekStartCommand As Prism.Commands.DelegateCommand
	Private _SeekEndCommand As Prism.Commands.DelegateCommand
	Private _StopPlaybackCommand As Prism.Commands.DelegateCommand
	Private _PlayBySpaceBarCommand As Prism.Commands.DelegateCommand
	Private _PlayStopCommand As Prism.Commands.DelegateCommand
	Private _SeekForwardCommand As Prism.Commands.DelegateCommand
	Private _SeekBackwardCommand As Prism.Commands.DelegateCommand
	Private _RecordActionCommand As Prism.Commands.DelegateCommand
	Private _FindExtroCommand As Prism.Commands.DelegateCommand
#End Region
	
#Region "External Editor"
	
	Private _ExternalEditorActive As Boolean
	''' <summary>
	''' Holds a value of the same enum as _OpenEditorMode while the external editor is active.
	''' </summary>
	Private _WasOpenBeforeExternalEdit As EditMediaTypeEnum
	Private _ExternalEditorCommand As Prism.Commands.DelegateCommand
	
#End Region
	
#Region "Copy fields"
	
	Private _CopyTitleToDisplayAsCommand As Prism.Commands.DelegateCommand
	
#End Region
	
#Region "Available field content"
	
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
#End Region
	
#Region "Loops"
	
	Private _NudgeLoopTimingActive As Boolean
#End Region
	
#Region "Now playing"
	
	''' <summary>
	''' ReadOnly rather than Const, so its value can be computed in a constructor at run time, and
	''' it stays 0 if none is assigned.
	''' </summary>
	Private ReadOnly NUDGE_NOWPLAYING As Single
	
#End Region
	
#Region "Scheduling and expiry"
	
	''' <summary>
	''' Public and ReadOnly, so the view can bind to it directly while no code outside a constructor
	''' can replace it.
	''' </summary>
	Public ReadOnly ShowKeyboardShortcutsCommand As Prism.Commands.DelegateCommand
	
#End Region
	
#Region "Reporting"
	
	Private _RunMediaUsedByReportCommand As Prism.Commands.DelegateCommand
	Private _RunScheduledLogMediaItemReportCommand As Prism.Commands.DelegateCommand
	Private _RunUserHistoryReportCommand As Prism.Commands.DelegateCommand
	Private _RunUserLegacyHistoryReportCommand As Prism.Commands.DelegateCommand
	Private _RunItemHistoryReportCommand As Prism.Commands.DelegateCommand
	''' <summary>
	''' Takes an ArtistInfo parameter, a reference type, so Prism accepts it without a nullable
	''' wrapper.
	''' </summary>
	Private _RunArtistHistoryReportCommand As Prism.Commands.DelegateCommand(Of ArtistInfo)
	Private _DisplayPlayLogsReportCommand As Prism.Commands.DelegateCommand
	Private _RunTestedLogItemsReportCommand As Prism.Commands.DelegateCommand
	
#End Region
	
#Region "Error Handling"
	
	''' <summary>
	''' A single Boolean flag kept separate from the command fields in its own region.
	''' </summary>
	Private _ExternalOpenCommandWarning As Boolean
	
#End Region
	
	
End Class

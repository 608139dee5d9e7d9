Imports System.ComponentModel
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Audio
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.Reports
Imports GaldeLio.MyriadPublicData.Core
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
''' <summary>
''' Interaction logic for LogView.xaml
''' </summary>
Partial Public Class LogView
   Inherits System.Windows.Controls.UserControl
   Implements INotifyPropertyChanged, IDragSource, IDropTarget, IRowReorderBehaviorDropHandler, IViewTileSmartInfoSource, IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon, IViewTilePlayout, IViewTileEngine, IViewTileQae, IViewTileHardware, IViewTileDirectory, IViewTileReplication, IViewTileScheduledLog, IViewTileNotification, IViewTilePreferences, IJogable

#Region "Properties"

#Region "Property PropertyChangedEvent"
   Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Property _StationEnabler"
   Private _StationEnabler As StationEnablerCodeInfo
#End Region

#Region "Property AdvancedLogDisplayMode"
   Private _AdvancedLogDisplayMode As Boolean
#End Region

#Region "Property IsRibbonMinimised"
   Private _IsRibbonMinimised As Boolean
#End Region

#Region "Property _SharedSettings"
   Private _SharedSettings As SharedSettings
#End Region

#Region "Property _MyriadDatabaseBasic"
#End Region

#Region "Property _LockToStationId"
   Private _LockToStationId As Integer
#End Region

#Region "Property _InternalStationId"
   Private _InternalStationId As Integer
#End Region

#Region "Property _AttributesStationId"
   Private _AttributesStationId As Integer
#End Region

#Region "Property _Log"
#End Region

#Region "Property _StationInfo"
   Private _StationInfo As StationInfo
#End Region

#Region "Property _FavouritesModel"
#End Region

#Region "Property _HardwareManager"
#End Region

#Region "Property _AppCallback"
#End Region

#Region "Property _CurrentUser"
#End Region

#Region "Property _MetricsWatcher"
#End Region

#Region "Property _MediaEngine"
#End Region

#Region "Property _PadMediaList"
#End Region

#Region "Property _DirectoryDatabase"
   Private _DirectoryDatabase As Directory6.DirectoryDatabase
#End Region

#Region "Property _SmartInfoEngineId"
#End Region

#Region "Property DisplaySmartInfoEvent"
   Public Event DisplaySmartInfoEvent As IViewTileSmartInfoSource.DisplaySmartInfoEventHandler Implements IViewTileSmartInfoSource.DisplaySmartInfo

#End Region

#Region "Property DisplayItemInfoEvent"
   Public Event DisplayItemInfo As IViewTileSmartInfoSource.DisplayItemInfoEventHandler Implements IViewTileSmartInfoSource.DisplayItemInfo

#End Region

#Region "Property _IsTileStarted"
   Private _IsTileStarted As Boolean
#End Region

#Region "Property _IsSettingUserPreferences"
   Private _IsSettingUserPreferences As Boolean
#End Region

#Region "Property _SendHighlitItemNotifications"
   Private _SendHighlitItemNotifications As Boolean

   ''' <summary>
   ''' Whether a change of the highlit item is sent to the other tiles as a notification.
   ''' </summary>
   Public Property SendHighlitItemNotifications As Boolean
      Get
         Return _SendHighlitItemNotifications
      End Get
      Set(value As Boolean)
         If Not _SendHighlitItemNotifications.Equals(value) Then
            _SendHighlitItemNotifications = value
            NotifyPropertyChanged(NameOf(SendHighlitItemNotifications))
         End If
      End Set
   End Property
#End Region

#Region "Property SendEventNotificationEvent"
   Public Event SendEventNotification As IViewTileNotification.SendEventNotificationEventHandler Implements IViewTileNotification.SendEventNotification
#End Region

#Region "Property _EventSubscriber"
   Friend WithEvents _EventSubscriber As EventSubscriber = New EventSubscriber

   Public ReadOnly Property EventSubscriber As EventSubscriber Implements IViewTileNotification.EventSubscriber
      Get
         Return _EventSubscriber
      End Get
   End Property
#End Region

#Region "Property _StationRecentInfo"
   Private _StationRecentInfo As StationRecentInformation

   Public Property StationRecentInfo As StationRecentInformation Implements IViewTileQae.StationRecentInfo
      Get
         Return _StationRecentInfo
      End Get
      Set(value As StationRecentInformation)
         If _StationRecentInfo IsNot value Then
            _StationRecentInfo = value
            NotifyPropertyChanged(NameOf(StationRecentInfo))
         End If
      End Set
   End Property
#End Region

#Region "Property _Qae"
   Friend WithEvents _Qae As QnxtAudioEngine

   Public Property Qae As QnxtAudioEngine Implements IViewTileQae.Qae
      Get
         Return _Qae
      End Get
      Set(value As QnxtAudioEngine)
         If _Qae IsNot value Then
            _Qae = value
            NotifyPropertyChanged(NameOf(Qae))
         End If
      End Set
   End Property
#End Region

#Region "Property _QaeAlt"
   ''' <summary>
   ''' A second engine whose highlight the view also follows; Nothing while the view has only one.
   ''' </summary>
   Friend WithEvents _QaeAlt As QnxtAudioEngine
#End Region

#Region "Property _QaeAutoTrimInProgress"
   Private _QaeAutoTrimInProgress As Boolean

   ''' <summary>
   ''' Set while the engine trims the hours on view; its finish reloads the trimmed hour.
   ''' </summary>
   Public Property QaeAutoTrimInProgress As Boolean
      Get
         Return _QaeAutoTrimInProgress
      End Get
      Set(value As Boolean)
         If Not _QaeAutoTrimInProgress.Equals(value) Then
            _QaeAutoTrimInProgress = value
            NotifyPropertyChanged(NameOf(QaeAutoTrimInProgress))
         End If
      End Set
   End Property
#End Region

#Region "Property _CurrentSequenceLogDisplayItems"
   Private ReadOnly _CurrentSequenceLogDisplayItemsLock As Object
   Private _CurrentSequenceLogDisplayItems As LogItems

   ''' <summary>
   ''' The log items read for the hours on view, from which the visible rows are taken.
   ''' </summary>
   Private Property CurrentSequenceLogDisplayItems As LogItems
      Get
         SyncLock _CurrentSequenceLogDisplayItemsLock
            Return _CurrentSequenceLogDisplayItems
         End SyncLock
      End Get
      Set(value As LogItems)
         SyncLock _CurrentSequenceLogDisplayItemsLock
            _CurrentSequenceLogDisplayItems = value
         End SyncLock
      End Set
   End Property

   ''' <summary>
   ''' A copy of the items read, taken under the lock; empty when nothing is read.
   ''' </summary>
   Public Function GetCurrentSequenceItemsViaLock() As List(Of LogItem)
      SyncLock _CurrentSequenceLogDisplayItemsLock
         If _CurrentSequenceLogDisplayItems Is Nothing Then Return New List(Of LogItem)
         Return _CurrentSequenceLogDisplayItems.ToList()
      End SyncLock
   End Function

   Public Function GetCurrentSequenceItemsAsLogItemsViaLock() As LogItems
      Return New LogItems(GetCurrentSequenceItemsViaLock())
   End Function
#End Region

#Region "Property _VisibleLogViewItems"
#End Region

#Region "Property HighlitItemChangedEvent"
   '--------------------------------------------------------------------------------------
   ' HighlitItemChangedEvent report when the highlit item has changed
   '--------------------------------------------------------------------------------------
   Public Event HighlitItemChangedEvent As HighlitItemChangedEventEventHandler
#End Region

#Region "Property _LastSelectedItemSequence"
   Private _LastSelectedItemSequence As LogItemSequence
#End Region

#Region "Property _FirstHourUtc"
   Private _FirstHourUtc As Date

   ''' <summary>
   ''' The first hour the view reads from the log.
   ''' </summary>
   Public Property FirstHourUtc As Date
      Get
         Return _FirstHourUtc
      End Get
      Set(value As Date)
         If Not _FirstHourUtc.Equals(value) Then
            _FirstHourUtc = value
            NotifyPropertyChanged(NameOf(FirstHourUtc))
         End If
      End Set
   End Property
#End Region

#Region "Property _LastHourUtc"
   Private _LastHourUtc As Date

   ''' <summary>
   ''' The last hour the view reads from the log (inclusive).
   ''' </summary>
   Public Property LastHourUtc As Date
      Get
         Return _LastHourUtc
      End Get
      Set(value As Date)
         If Not _LastHourUtc.Equals(value) Then
            _LastHourUtc = value
            NotifyPropertyChanged(NameOf(LastHourUtc))
         End If
      End Set
   End Property
#End Region

#Region "Property AdvancedViewNumberOfHours"
   Private _AdvancedViewNumberOfHours As Integer

   ''' <summary>
   ''' How many hours the advanced (grid) display shows at once.
   ''' </summary>
   Public Property AdvancedViewNumberOfHours As Integer
      Get
         Return _AdvancedViewNumberOfHours
      End Get
      Set(value As Integer)
         If Not _AdvancedViewNumberOfHours.Equals(value) Then
            _AdvancedViewNumberOfHours = value
            NotifyPropertyChanged(NameOf(AdvancedViewNumberOfHours))
         End If
      End Set
   End Property
#End Region

#Region "Property _BaseLogItemSequence"
   Private _BaseLogItemSequence As LogItemSequence
#End Region

#Region "Property _NumberItemsToDisplay"
   Private _NumberItemsToDisplay As Integer
#End Region

#Region "Property _DisplayUpdateSemaphore"
   Private ReadOnly _DisplayUpdateSemaphore As System.Threading.SemaphoreSlim
#End Region

#Region "Property _RefreshDisplayTask"
   Private _RefreshDisplayTask As Task(Of Boolean)
#End Region

#Region "Property _RefreshDisplayCancelSource"
   Private _RefreshDisplayCancelSource As Threading.CancellationTokenSource
#End Region

#Region "Property _RefreshDisplayCommand"
   Private _RefreshDisplayCommand As DelegateCommand
#End Region

#Region "Property _DatabaseNotification"
   Friend WithEvents _DatabaseNotification As SqlNotification
#End Region

#Region "Property _IsFollowingPlayback"
   Private _IsFollowingPlayback As Boolean

   ''' <summary>
   ''' The view keeps the playing item highlit until the user moves away from it.
   ''' </summary>
   Public Property IsFollowingPlayback As Boolean
      Get
         Return _IsFollowingPlayback
      End Get
      Set(value As Boolean)
         If _IsFollowingPlayback <> value Then
            _IsFollowingPlayback = value
            NotifyPropertyChanged("IsFollowingPlayback")
         End If
      End Set
   End Property
#End Region

#Region "Property _LastUserActivityUtc"
   Private _LastUserActivityUtc As Date

   ''' <summary>
   ''' Notes the user's last action in the view (or in a segue editor on the same station), from
   ''' which the return to following playback counts.
   ''' </summary>
   Public Sub UpdateUserLastActive()
      _LastUserActivityUtc = Date.UtcNow
   End Sub
#End Region

#Region "Property _AutoFollowPlaybackTimer"
   Friend WithEvents _AutoFollowPlaybackTimer As System.Timers.Timer
#End Region

#Region "Property _SecondsUntilAutoHome"
   Private _SecondsUntilAutoHome As Integer
#End Region

#Region "<JumpAttributeName10>Property _ChangeHighlitItemChainTypeCommand"
   Private _ChangeHighlitItemChainTypeCommand As DelegateCommand(Of LogItemChainTypeEnum?)

   Public ReadOnly Property ChangeHighlitItemChainTypeCommand As DelegateCommand(Of LogItemChainTypeEnum?)
      Get
         Return _ChangeHighlitItemChainTypeCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName10>Property _ToggleItemChainTypeCommand"
   Private _ToggleItemChainTypeCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName10>Property _EditClockForLogHourCommand"
   Private _EditClockForLogHourCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName10>Property _CreateClockForLogHourCommand"
   Private _CreateClockForLogHourCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName10>Property _RunScheduledHourInfoReportCommand"
   Private _RunScheduledHourInfoReportCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _RunScheduleWarningsReportCommand"
   Private _RunScheduleWarningsReportCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _RunScheduleSummaryReportCommand"
   Private _RunScheduleSummaryReportCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _RunScheduleDiscrepanciesReportCommand"
   Private _RunScheduleDiscrepanciesReportCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _RunTestedLogItemsReportCommand"
   Private _RunTestedLogItemsReportCommand As DelegateCommand(Of LogItemViewModel)

   Public ReadOnly Property RunTestedLogItemsReportCommand As DelegateCommand(Of LogItemViewModel)
      Get
         Return _RunTestedLogItemsReportCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName10>Property _RunLogAnalysisCommand"
   Private _RunLogAnalysisCommand As DelegateCommand(Of LogItemViewModel)
#End Region

#Region "<JumpAttributeName10>Property _JumpBackward24HoursCommand"
   Private _JumpBackward24HoursCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _JumpForward24HoursCommand"
   Private _JumpForward24HoursCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _JumpToPreviousHourStartCommand"
   Private _JumpToPreviousHourStartCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _JumpToNextHourStartCommand"
   Private _JumpToNextHourStartCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _JumpToDateTimeCommand"
   Private _JumpToDateTimeCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _JumpToNowCommand"
   Private _JumpToNowCommand As DelegateCommand(Of DelegateCommandCallerTypeEnum?)
#End Region

#Region "<JumpAttributeName10>Property _JumpToNowInProgress"
   Private _JumpToNowInProgress As Boolean
#End Region

#Region "Property _UpdatingTimeBarSelection"
   Private _UpdatingTimeBarSelection As Boolean
#End Region

#Region "Property _AdvancedSelectedItem"
   Private _AdvancedSelectedItem As QaeLogItemViewModel
#End Region

#Region "<JumpAttributeName10>Property _HandleSearchResultsDoubleClickCommand"
   Private _HandleSearchResultsDoubleClickCommand As DelegateCommand(Of Object)
#End Region

#Region "<JumpAttributeName10>Property _ScrollItemUpCommand"
   Private _ScrollItemUpCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _ScrollItemDownCommand"
   Private _ScrollItemDownCommand As DelegateCommand
#End Region

#Region "Property _IsScrolling"
   Private _IsScrolling As Boolean
#End Region

#Region "<JumpAttributeName10>Property _ScrollPageUpCommand"
   Private _ScrollPageUpCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _ScrollPageDownCommand"
   Private _ScrollPageDownCommand As DelegateCommand
#End Region

#Region "Property _ToggleQaeModeCommand"
   Private _ToggleQaeModeCommand As DelegateCommand
#End Region

#Region "Property _ChangeQaeModeCommand"
   Private _ChangeQaeModeCommand As DelegateCommand(Of DbCoreShared.QaeModeEnum?)
#End Region

#Region "<JumpAttributeName10>Property _RequestJumpToMediaItemCommand"
   Private _RequestJumpToMediaItemCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _MixdownSelectionCommand"
   Private _MixdownSelectionCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _MixdownSelectionToMediaItemCommand"
   Private _MixdownSelectionToMediaItemCommand As DelegateCommand
#End Region

#Region "<JumpAttributeName10>Property _ExportSelectionCommand"
   Private _ExportSelectionCommand As DelegateCommand
#End Region

#Region "Property _AddToPadCommand"
   Private _AddToPadCommand As DelegateCommand

   Public ReadOnly Property AddToPadCommand As DelegateCommand
      Get
         Return _AddToPadCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _DisplayItemInfoCommand"
   Private _DisplayItemInfoCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property DisplayItemInfoCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _DisplayItemInfoCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _EditItemCommand"
   Private _EditItemCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property EditItemCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _EditItemCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _ToggleHighlitItemFlagsCommand"
   Private _ToggleHighlitItemFlagsCommand As DelegateCommand(Of LogItemFlagsEnum?)

   Public ReadOnly Property ToggleHighlitItemFlagsCommand As DelegateCommand(Of LogItemFlagsEnum?)
      Get
         Return _ToggleHighlitItemFlagsCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _ToggleItemLockedCommand"
   Private _ToggleItemLockedCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property ToggleItemLockedCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _ToggleItemLockedCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _ToggleRequestPositionCommand"
   Private _ToggleRequestPositionCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property ToggleRequestPositionCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _ToggleRequestPositionCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _UpdateItemWithListenerRequestCommand"
   Private _UpdateItemWithListenerRequestCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property UpdateItemWithListenerRequestCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _UpdateItemWithListenerRequestCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _PreviewItemCommand"
   Private _PreviewItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)

   Public ReadOnly Property PreviewItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
      Get
         Return _PreviewItemCommand
      End Get
   End Property
#End Region

#Region "<JumpAttributeName11>Property _PlayLogItemCommand"
   Private _PlayLogItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
#End Region

#Region "<JumpAttributeName11>Property _CueLogItemCommand"
   Private _CueLogItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
#End Region

#Region "Property _SegEditCommand"
   Private _SegEditCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property SegEditCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _SegEditCommand
      End Get
   End Property
#End Region

#Region "Property SegEditItemEvent"
   Public Event SegEditItem As IViewTileScheduledLog.SegEditItemEventHandler Implements IViewTileScheduledLog.SegEditItem

#End Region

#Region "Property ScheduleHoursEvent"
   Public Event ScheduleHours As IViewTileScheduledLog.ScheduleHoursEventHandler Implements IViewTileScheduledLog.ScheduleHours

#End Region

#Region "Property ReplicateItemEvent"
   Public Event ReplicateItem As IViewTileReplication.ReplicateItemEventHandler Implements IViewTileReplication.ReplicateItem

#End Region

#Region "Property _LastTrashedLogItem"
   Private _LastTrashedLogItem As LogItem

   ''' <summary>
   ''' The item last removed by the trash button, Nothing once the log changes.
   ''' </summary>
   Public Property LastTrashedLogItem As LogItem
      Get
         Return _LastTrashedLogItem
      End Get
      Set(value As LogItem)
         If _LastTrashedLogItem IsNot value Then
            _LastTrashedLogItem = value
            NotifyPropertyChanged(NameOf(LastTrashedLogItem))
         End If
      End Set
   End Property
#End Region

#Region "Property _DeleteItemCommand"
   Private _DeleteItemCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property DeleteItemCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _DeleteItemCommand
      End Get
   End Property
#End Region

#Region "Property _SoftDeleteRestoreItemCommand"
   Private _SoftDeleteRestoreItemCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property SoftDeleteRestoreItemCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _SoftDeleteRestoreItemCommand
      End Get
   End Property
#End Region

#Region "Property _ReplaceItemCommand"
   Private _ReplaceItemCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property ReplaceItemCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _ReplaceItemCommand
      End Get
   End Property
#End Region

#Region "Property _AddNewItemCommand"
   Private _AddNewItemCommand As DelegateCommand(Of MyriadItemTypes?)

   Public ReadOnly Property AddNewItemCommand As DelegateCommand(Of MyriadItemTypes?)
      Get
         Return _AddNewItemCommand
      End Get
   End Property
#End Region

#Region "Property _FillHourRangeInLogCommand"
   Private _FillHourRangeInLogCommand As DelegateCommand
#End Region

#Region "Property _ImportHourIntoLogCommand"
   Private _ImportHourIntoLogCommand As DelegateCommand
#End Region

#Region "Property _ImportEntireLogFileIntoLogCommand"
   Private _ImportEntireLogFileIntoLogCommand As DelegateCommand
#End Region

#Region "Property _ScheduleAdvertsIntoLogCommand"
   Private _ScheduleAdvertsIntoLogCommand As DelegateCommand
#End Region

#Region "Property _RemoveAdvertsFromLogCommand"
   Private _RemoveAdvertsFromLogCommand As DelegateCommand
#End Region

#Region "Property _MixdownHourToFileCommand"
   Private _MixdownHourToFileCommand As DelegateCommand
#End Region

#Region "Property _MixdownHourToMediaItemCommand"
   Private _MixdownHourToMediaItemCommand As DelegateCommand
#End Region

#Region "Property _ExportHourToFileCommand"
   Private _ExportHourToFileCommand As DelegateCommand
#End Region

#Region "Property _StationExports"
   Private _StationExports As List(Of IStationExportSettings)
#End Region

#Region "Property _SendToStationExportCommand"
#End Region

#Region "Property _ReplicateToRemoteCommand"
   Private _ReplicateToRemoteCommand As DelegateCommand
#End Region

#Region "Property _CopyHourCommand"
   Private _CopyHourCommand As DelegateCommand
#End Region

#Region "Property _ReplicateFromRemoteCommand"
   Private _ReplicateFromRemoteCommand As DelegateCommand
#End Region

#Region "Property _SendToHindenburgCommand"
#End Region

#Region "Property _RemoveHoursFromLogCommand"
#End Region

#Region "Property _PrintLogCommand"
#End Region

#Region "Property _PrintSelectedHourCommand"
#End Region

#Region "Property _ChangeHourModeCommand"
#End Region

#Region "Property _RefreshHourTimingCommand"
#End Region

#Region "Property _RemoveHourPlayedInformationCommand"
#End Region

#Region "Property _PreCalculateHourTimingCommand"
#End Region

#Region "Property _ChangeRestOfHourChainTypeCommand"
#End Region

#Region "Property _IsValidDragOverActive"
   Private _IsValidDragOverActive As Boolean
#End Region

#Region "Property _LogScrollTimerAction"
   Private _LogScrollTimerAction As LogScrollTimerActionEnum
#End Region

#Region "Property _LogScrollTimer"
#End Region

#Region "Property _TilePreferences"
#End Region

#Region "Property Selection Mode"
   Private _SelectionMode As LogItemSelectedEnum
#End Region

#Region "Property Selection Start DateTime"
   Private _SelectionStartItemSequence As LogItemSequence
#End Region

#Region "Property Selection End DateTime"
   Private _SelectionEndItemSequence As LogItemSequence
#End Region

#Region "Property _ClearClipboardCommand"
   Private _ClearClipboardCommand As DelegateCommand
#End Region

#Region "Property _ClearSelectionCommand"
   Private _ClearSelectionCommand As DelegateCommand
#End Region

#Region "Property _CopyItemsCommand"
   Private _CopyItemsCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "Property _CutItemsCommand"
   Private _CutItemsCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "Property _PasteItemsCommand"
   Private _PasteItemsCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property PasteItemsCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _PasteItemsCommand
      End Get
   End Property
#End Region

#Region "Property _IsSwapModeActive"
   Private _IsSwapModeActive As Boolean

   ''' <summary>
   ''' Set while the highlit item waits for the item it is to be swapped with.
   ''' </summary>
   Public Property IsSwapModeActive As Boolean
      Get
         Return _IsSwapModeActive
      End Get
      Set(value As Boolean)
         If Not _IsSwapModeActive.Equals(value) Then
            _IsSwapModeActive = value
            NotifyPropertyChanged(NameOf(IsSwapModeActive))
         End If
      End Set
   End Property
#End Region

#Region "Property _SwapItemCommand"
   Private _SwapItemCommand As DelegateCommand(Of QaeLogItemViewModel)

   Public ReadOnly Property SwapItemCommand As DelegateCommand(Of QaeLogItemViewModel)
      Get
         Return _SwapItemCommand
      End Get
   End Property
#End Region

#End Region

#Region "Constructor"
   ''' <summary>
   ''' The commands exist before the view's markup binds to them.
   ''' </summary>
   Public Sub New()
      _CurrentSequenceLogDisplayItemsLock = New Object
      _DisplayUpdateSemaphore = New Threading.SemaphoreSlim(1, 1)
      _JogSemaphore = New Threading.SemaphoreSlim(1, 1)

      _FillHourRangeInLogCommand = New DelegateCommand(AddressOf FillHourRangeInLogAsync, AddressOf CanExecuteImportIntoLog)
      _ImportHourIntoLogCommand = New DelegateCommand(AddressOf ImportHourIntoLogAsync, AddressOf CanExecuteImportIntoLog)
      _ScheduleAdvertsIntoLogCommand = New DelegateCommand(AddressOf ExecuteScheduleAdverts, AddressOf CanExecuteMergeRemoveAdverts)
      _ReplicateToRemoteCommand = New DelegateCommand(AddressOf ReplicateToRemote, AddressOf CanExecuteReplicateToRemote)
      _ReplicateFromRemoteCommand = New DelegateCommand(AddressOf ReplicateFromRemote, AddressOf CanExecuteReplicateFromRemote)
      _CopyHourCommand = New DelegateCommand(AddressOf CopyHour, AddressOf CanCopyHour)
      RemoveHoursFromLogCommand = New DelegateCommand(AddressOf RemoveHoursFromLog, AddressOf CanRemoveHoursFromLog)
      RefreshHourTimingCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf ExecuteRefreshHourTiming, AddressOf CanExecuteRefreshHourTiming)
      PreCalculateHourTimingCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf ExecutePreCalculateHourTiming, AddressOf CanExecutePreCalculateHourTiming)
      SendToStationExportCommand = New DelegateCommand(Of IStationExportSettings)(
         Sub(settings) SendToStationExportAsync(TryCast(settings, StationExportSettingsBase)),
         Function(settings) CanSendToStationExport(TryCast(settings, StationExportSettingsBase)))

      _ClearClipboardCommand = New DelegateCommand(AddressOf ClearClipboard)
      _ClearSelectionCommand = New DelegateCommand(AddressOf ClearSelection)
      _CopyItemsCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf CopyHighlitItem, AddressOf CanCopyHighlitItem)
      _CutItemsCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf CutSelectedItems, AddressOf CanCutSelectedItems)
      _PasteItemsCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf PasteSelection, AddressOf CanPasteSelection)
      _SwapItemCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf SwapItem, AddressOf CanFullyEditItem)

      _RunLogAnalysisCommand = New DelegateCommand(Of LogItemViewModel)(AddressOf RunLogAnalysis, AddressOf CanRunLogAnalysis)
      _RunTestedLogItemsReportCommand = New DelegateCommand(Of LogItemViewModel)(AddressOf RunTestedLogItemsReport)
      _CreateClockForLogHourCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf CreateClockForLogHourAsync)

      _JumpBackward24HoursCommand = New DelegateCommand(AddressOf JumpBackward24HoursByUserAsync, AddressOf CanJumpBackward24Hours)
      _JumpForward24HoursCommand = New DelegateCommand(AddressOf JumpForward24HoursByUserAsync, AddressOf CanJumpForward24Hours)
      _JumpToPreviousHourStartCommand = New DelegateCommand(AddressOf JumpToPreviousHourStartByUserAsync, AddressOf CanJumpToPreviousHourStart)
      _JumpToNextHourStartCommand = New DelegateCommand(AddressOf JumpToNextHourStartByUserAsync, AddressOf CanJumpToNextHourStart)
      _JumpToDateTimeCommand = New DelegateCommand(AddressOf JumpToDateTimeAsync)
      _JumpToNowCommand = New DelegateCommand(Of DelegateCommandCallerTypeEnum?)(AddressOf JumpToNowByUserAsync)
      _HandleSearchResultsDoubleClickCommand = New DelegateCommand(Of Object)(AddressOf HandleSearchResultsDoubleClick)
      _ScrollItemUpCommand = New DelegateCommand(AddressOf ScrollItemUpByUser, AddressOf CanScrollItemUp)
      _ScrollItemDownCommand = New DelegateCommand(AddressOf ScrollItemDownByUser, AddressOf CanScrollItemDown)
      _ScrollPageUpCommand = New DelegateCommand(AddressOf ScrollPageUp, AddressOf CanScrollPageUp)
      _ScrollPageDownCommand = New DelegateCommand(AddressOf ScrollPageDown, AddressOf CanScrollPageDown)
      _ToggleQaeModeCommand = New DelegateCommand(AddressOf ToggleQaeModeAsync, AddressOf CanToggleQaeMode)
      _ChangeQaeModeCommand = New DelegateCommand(Of DbCoreShared.QaeModeEnum?)(AddressOf ChangeQaeModeAsync, AddressOf CanChangeQaeMode)
      _MixdownSelectionCommand = New DelegateCommand(AddressOf ExecuteMixdownSelection)
      _MixdownSelectionToMediaItemCommand = New DelegateCommand(AddressOf ExecuteMixdownSelectionToMediaItem)
      _ExportSelectionCommand = New DelegateCommand(AddressOf ExecuteExportSelection)

      _EditItemCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf EditItemAsync, AddressOf CanViewEditItem)
      _SegEditCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf SegEditItemByUser, AddressOf CanSegEditItem)
      _DisplayItemInfoCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf DisplayItemInformation)
      _ReplaceItemCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf ReplaceItemAsync, AddressOf CanFullyEditItem)
      _DeleteItemCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf DeleteItemByUserAsync, AddressOf CanDeleteItem)
      _SoftDeleteRestoreItemCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf SoftDeleteRestoreItemByUserAsync, AddressOf CanSoftDeleteItem)
      _AddNewItemCommand = New DelegateCommand(Of MyriadItemTypes?)(AddressOf AddNewItemAsync)
      _PreviewItemCommand = New DelegateCommand(Of QuickPlayMediaModeEnum?)(AddressOf PreviewItemAsync)
      _UpdateItemWithListenerRequestCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf UpdateItemWithListenerRequest, AddressOf CanUpdateItemWithListenerRequest)
      _ChangeHighlitItemChainTypeCommand = New DelegateCommand(Of LogItemChainTypeEnum?)(AddressOf ChangeHighlitItemChainTypeAsync, Function(chainType) chainType.HasValue AndAlso CanFullyEditItem(Nothing))
      _ToggleHighlitItemFlagsCommand = New DelegateCommand(Of LogItemFlagsEnum?)(Sub(flags) ToggleItemFlags(Nothing, flags), Function(flags) flags.HasValue AndAlso CanFullyEditItem(Nothing))
      _ToggleRequestPositionCommand = New DelegateCommand(Of QaeLogItemViewModel)(Sub(item) ToggleItemFlags(item, LogItemFlagsEnum.RequestPosition), AddressOf CanFullyEditItem)
      _ToggleItemLockedCommand = New DelegateCommand(Of QaeLogItemViewModel)(Sub(item) ToggleItemFlags(item, LogItemFlagsEnum.Locked), AddressOf CanToggleItemLocked)
      _RequestJumpToMediaItemCommand = New DelegateCommand(AddressOf RequestJumpToMediaItem, AddressOf CanRequestJumpToMediaItem)
      _AddToPadCommand = New DelegateCommand(AddressOf AddToPad, AddressOf CanAddToPad)
      _ImportEntireLogFileIntoLogCommand = New DelegateCommand(AddressOf ImportEntireLogFileIntoLogAsync, AddressOf CanExecuteImportIntoLog)
      _RemoveAdvertsFromLogCommand = New DelegateCommand(AddressOf ExecuteRemoveAdverts, AddressOf CanExecuteMergeRemoveAdverts)
      _MixdownHourToFileCommand = New DelegateCommand(AddressOf ExecuteMixdownHourToFile, AddressOf CanMixdownHour)
      _MixdownHourToMediaItemCommand = New DelegateCommand(AddressOf ExecuteMixdownHourToMediaItem, AddressOf CanMixdownHour)
      _ExportHourToFileCommand = New DelegateCommand(AddressOf ExecuteExportHourToFile, AddressOf CanExportHourToFile)
      SendToHindenburgCommand = New DelegateCommand(AddressOf SendToHindenburgAsync, AddressOf CanSendToHindenburg)
      PrintLogCommand = New DelegateCommand(AddressOf PrintLog)
      PrintSelectedHourCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf PrintSelectedHour, AddressOf CanExecutePrintSelectedHour)
      ChangeHourModeCommand = New DelegateCommand(Of DbCoreShared.QaeModeEnum?)(AddressOf ChangeHourMode, AddressOf CanChangeHourMode)
      RemoveHourPlayedInformationCommand = New DelegateCommand(Of QaeLogItemViewModel)(AddressOf RemoveHourPlayedInformationAsync, AddressOf CanRemoveHourPlayedInformation)
      ChangeRestOfHourChainTypeCommand = New DelegateCommand(Of LogItemChainTypeEnum?)(AddressOf ChangeRestOfHourChainTypeAsync, AddressOf CanChangeRestOfHourChainType)

      InitializeComponent()
      ' The named elements stand in the view's template: each element field declared below takes the
      ' template's element of its name, through its WithEvents property so that its Handles join.
      LogViewControl = Me
      ApplyTemplate()
      For Each elementField In GetType(LogView).GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
         If Not elementField.CanWrite OrElse Not GetType(DependencyObject).IsAssignableFrom(elementField.PropertyType) Then Continue For
         Dim element = Template?.FindName(elementField.Name, Me)
         If element IsNot Nothing Then elementField.SetValue(Me, element)
      Next
   End Sub
#End Region

#Region "Item commands"
   Private Function CanSegEditItem(itemVm As QaeLogItemViewModel) As Boolean
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      Return itemVm?.LogItem IsNot Nothing AndAlso MediaEngCoreShared.IsMyriadTypeMediaItem(itemVm.LogItem.ItemType, False)
   End Function

   ''' <summary>
   ''' The host opens the segue editor on the item, with the items around it on view.
   ''' </summary>
   Private Sub SegEditItemByUser(itemVm As QaeLogItemViewModel)
      UpdateUserLastActive()
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If Not CanSegEditItem(itemVm) Then Return
      RaiseEvent SegEditItem(Me, New IViewTileScheduledLog.SegEditLogItemEventArgs(_MyriadDatabaseBasic, StationId, itemVm.LogItem, GetCurrentSequenceItemsViaLock()))
   End Sub

   Private Sub DisplayItemInformation(itemVm As QaeLogItemViewModel)
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If itemVm Is Nothing Then Return
      RaiseEvent DisplayItemInfo(Me, New IViewTileSmartInfoSource.DisplayInfoItemEventArgs(StationId, itemVm, Qae, StationRecentInfo))
   End Sub

   Private Async Sub ChangeHighlitItemChainTypeAsync(newChainType As LogItemChainTypeEnum?)
      UpdateUserLastActive()
      Dim itemVm = _VisibleLogViewItems?.HighlitItem
      If Not newChainType.HasValue OrElse Not CanFullyEditItem(itemVm) Then Return
      Await _Log.SetItemChainTypeAsync(itemVm.LogItem.ItemSequence, newChainType.Value, False)
   End Sub

   Private Function CanRequestJumpToMediaItem() As Boolean
      Return If(_VisibleLogViewItems?.HighlitItem?.LogItem?.MediaId, 0) > 0
   End Function

   ''' <summary>
   ''' Asks the other tiles (the media library) to show the highlit item's media item, as the
   ''' players do.
   ''' </summary>
   Private Sub RequestJumpToMediaItem()
      If Not CanRequestJumpToMediaItem() Then Return
      RaiseEvent SendEventNotification(Me, New EventNotificationStructure(EventNotificationStructure.SourceEnum.RequestJumpToMediaItem,
         New GaldeLio.MyriadDatabaseCore6.JumpToMediaIdRequestNotificationMessage(_VisibleLogViewItems.HighlitItem.LogItem.MediaId, StationId)))
   End Sub

   Private Function CanAddToPad() As Boolean
      Return PadMediaList IsNot Nothing AndAlso _VisibleLogViewItems?.HighlitItem?.LogItem?.MediaItem IsNot Nothing
   End Function

   ''' <summary>
   ''' Adds a copy of the highlit item's media item to the pad.
   ''' </summary>
   Private Sub AddToPad()
      If Not CanAddToPad() Then Return
      PadMediaList.AddItem(_VisibleLogViewItems.HighlitItem.LogItem.MediaItem.DeepCopy)
   End Sub

   Private Function CanToggleItemLocked(itemVm As QaeLogItemViewModel) As Boolean
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If itemVm?.LogItem Is Nothing OrElse itemVm.LogReference <= 0 OrElse _Log Is Nothing Then Return False
      Return _CurrentUser Is Nothing OrElse _CurrentUser.MyriadPermissions.Log.CanLockUnlockItems
   End Function

   ''' <summary>
   ''' Sets the given flags on the item (or the highlit one) when any is clear, else clears them.
   ''' </summary>
   Private Sub ToggleItemFlags(itemVm As QaeLogItemViewModel, flags As LogItemFlagsEnum?)
      UpdateUserLastActive()
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If Not flags.HasValue OrElse itemVm?.LogItem Is Nothing OrElse _Log Is Nothing Then Return
      Dim item = itemVm.LogItem
      Dim newFlags As LogItemFlagsEnum = If((item.ItemFlags And flags.Value) = flags.Value, item.ItemFlags And Not flags.Value, item.ItemFlags Or flags.Value)
      If _Log.SetItemFlags(item.Reference, newFlags, False) Then item.ItemFlags = newFlags
   End Sub

   ''' <summary>
   ''' Puts the selection (or the item) on the clipboard as a cut: a paste then moves it.
   ''' </summary>
   Private Sub CutSelectedItems(itemVm As QaeLogItemViewModel)
      UpdateUserLastActive()
      Dim items As List(Of LogItem)
      If itemVm Is Nothing AndAlso HasMultipleSelection Then
         items = IsSelectionFullyEditable("cut", False)
      Else
         itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
         If Not CanCutSelectedItems(itemVm) Then Return
         items = New List(Of LogItem) From {itemVm.LogItem}
         SelectionStartItemSequence = itemVm.LogItem.ItemSequence
         SelectionEndItemSequence = itemVm.LogItem.ItemSequence
      End If
      If items Is Nothing OrElse items.Count = 0 Then Return
      PlayoutCoreShared.Clipboard.SetLogItems(items)
      SelectionMode = LogItemSelectedEnum.Cut
      PasteItemsCommand.RaiseCanExecuteChanged()
   End Sub

   ''' <summary>
   ''' The first call marks the item to swap; the second swaps it with the item given there.
   ''' </summary>
   Private Async Sub SwapItem(itemVm As QaeLogItemViewModel)
      UpdateUserLastActive()
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If Not CanFullyEditItem(itemVm) Then Return
      If Not IsSwapModeActive Then
         SelectionStartItemSequence = itemVm.LogItem.ItemSequence
         IsSwapModeActive = True
         Return
      End If
      Dim firstSequence As LogItemSequence = SelectionStartItemSequence
      Dim secondSequence As LogItemSequence = itemVm.LogItem.ItemSequence
      IsSwapModeActive = False
      If firstSequence = secondSequence Then Return
      Dim massEdit As Boolean = If(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)
      Dim items = GetCurrentSequenceItemsViaLock().OrderBy(Function(i) i.SequenceBase).ThenBy(Function(i) i.SequenceIndex).ToList()
      Dim firstIndex = items.FindIndex(Function(i) i.ItemSequence = firstSequence)
      Dim afterFirst = If(firstIndex >= 0 AndAlso firstIndex + 1 < items.Count, items(firstIndex + 1), Nothing)
      Using New WaitCursor()
         ' The first item goes before the second; the second then goes where the first was.
         Dim movedFirst = _Log.MoveLogItem(firstSequence, secondSequence, massEdit, False)
         If movedFirst.SequenceBase > 0 AndAlso afterFirst IsNot Nothing AndAlso afterFirst.ItemSequence <> secondSequence Then
            _Log.MoveLogItem(secondSequence, afterFirst.ItemSequence, massEdit, False)
         End If
      End Using
      ClearSelection()
      Await RefreshDisplayAsync()
   End Sub
#End Region

#Region "View state the pieces share"
   Private DatabaseLoadedToastMessage As Xceed.Wpf.Toolkit.MaterialToast

   ''' <summary>
   ''' Set when the view has asked the smart info tile to show the item it chose; the tile may then
   ''' keep it rather than follow other sources.
   ''' </summary>
   Public Property SmartInfoShouldBeYielded As Boolean

   ''' <summary>
   ''' The highlit item's hour may be edited: there is a log, the user may edit it, and the hour has
   ''' neither played nor been locked.
   ''' </summary>
   Public ReadOnly Property IsHighlitHourEditable As Boolean
      Get
         Dim item = _VisibleLogViewItems?.HighlitItem?.LogItem
         If item Is Nothing OrElse _Log Is Nothing Then Return False
         If _CurrentUser IsNot Nothing AndAlso Not _CurrentUser.MyriadPermissions.Log.CanEditLog Then Return False
         Return PlayoutCoreShared.CanEditHourResult(_Log, item.SequenceBaseDateTimeUtc, False) = PlayoutCoreShared.CanEditHourResultEnum.CanEdit
      End Get
   End Property

   ''' <summary>
   ''' How far the highlit item's hour runs short of (under) or past (over) its end, from the
   ''' estimated end of its last item still to air; empty when nothing is highlit or timed.
   ''' </summary>
   Public ReadOnly Property GapTimeText As String
      Get
         Dim item = _VisibleLogViewItems?.HighlitItem?.LogItem
         If item Is Nothing Then Return ""
         Dim hourItems = GetCurrentSequenceItemsViaLock().Where(
            Function(i) i.SequenceBase = item.SequenceBase AndAlso i.EstimatedStartDateTimeUtc > Date.MinValue AndAlso
                        (i.ItemStatus And (LogItemStatusEnum.SoftDeleted Or LogItemStatusEnum.Dropped)) = 0).ToList()
         If hourItems.Count = 0 Then Return ""
         Dim gap As TimeSpan = item.SequenceBaseDateTimeUtc.AddHours(1) - hourItems.Max(Function(i) i.EstimatedEndUtc)
         Dim length As TimeSpan = TimeSpan.FromSeconds(Math.Round(Math.Abs(gap.TotalSeconds)))
         Return $"{If(gap >= TimeSpan.Zero, My.Resources.PlayoutStringResources.UnderrunningText, My.Resources.PlayoutStringResources.OverrunningText)} {length.ToString(If(length.TotalHours >= 1, "h\:mm\:ss", "mm\:ss"))}"
      End Get
   End Property
#End Region

#Region "Item checks"
   ''' <summary>
   ''' The item may be changed in full: a stored item (not virtual) that is editable in an
   ''' editable hour, for a user allowed to edit the log.
   ''' </summary>
   Private Function CanFullyEditItem(itemVm As QaeLogItemViewModel) As Boolean
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If itemVm?.LogItem Is Nothing OrElse itemVm.LogReference <= 0 Then Return False
      If _CurrentUser IsNot Nothing AndAlso Not _CurrentUser.MyriadPermissions.Log.CanEditLog Then Return False
      Return PlayoutCoreShared.IsLogItemEditable(itemVm.LogItem, _Log, True, True)
   End Function

   ''' <summary>
   ''' The item's editor opens: in full, or to read a social utility item's notes.
   ''' </summary>
   Private Function CanViewEditItem(itemVm As QaeLogItemViewModel) As Boolean
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If itemVm?.LogItem Is Nothing Then Return False
      Return CanFullyEditItem(itemVm) OrElse itemVm.LogItem.EffectiveItemType = MyriadItemTypes.UtilitySocial
   End Function

   Private Function CanSoftDeleteItem(itemVm As QaeLogItemViewModel) As Boolean
      Return CanFullyEditItem(itemVm)
   End Function

   ''' <summary>
   ''' Only an editable item that holds a listener request position can take a waiting request.
   ''' </summary>
   Private Function CanUpdateItemWithListenerRequest(itemVm As QaeLogItemViewModel) As Boolean
      itemVm = If(itemVm, _VisibleLogViewItems?.HighlitItem)
      If Not CanFullyEditItem(itemVm) Then Return False
      Return (itemVm.LogItem.ItemFlags And LogItemFlagsEnum.RequestPosition) <> 0
   End Function
#End Region

#Region "Clipboard"
   ''' <summary>
   ''' An item put on the clipboard is pasted as one not yet played.
   ''' </summary>
   Private Sub PrepareLogItemForClipboard(item As LogItem)
      If item Is Nothing Then Return
      item.PlayingState = LogItemPlayingStateEnum.None
      item.PlayedDateTime = Date.MinValue
      item.PlayedLength = TimeSpan.Zero
      item.ItemStatus = item.ItemStatus And Not LogItemStatusEnum.Played
   End Sub

   Private Function CanPasteSelection(target As QaeLogItemViewModel) As Boolean
      If Not PlayoutCoreShared.Clipboard.HasLogItems Then Return False
      target = If(target, _VisibleLogViewItems?.HighlitItem)
      Return target?.LogItem IsNot Nothing AndAlso IsHighlitHourEditable
   End Function

   ''' <summary>
   ''' Puts the clipboard's items before the target (or the highlit item), as a drop does: a cut
   ''' moves them there, a copy copies them.
   ''' </summary>
   Private Async Sub PasteSelection(target As QaeLogItemViewModel)
      UpdateUserLastActive()
      target = If(target, _VisibleLogViewItems?.HighlitItem)
      If target?.LogItem Is Nothing OrElse _Log Is Nothing OrElse Not PlayoutCoreShared.Clipboard.HasLogItems Then Return
      If PlayoutCoreShared.CanEditHourResult(_Log, target.LogItem.SequenceBaseDateTimeUtc, True) <> PlayoutCoreShared.CanEditHourResultEnum.CanEdit Then Return
      Dim massEdit As Boolean = If(CurrentUser?.MyriadPermissions?.Log?.CanMassEditLog, False)
      Dim isCut As Boolean = (SelectionMode = LogItemSelectedEnum.Cut)
      Using New WaitCursor()
         For Each li In PlayoutCoreShared.Clipboard.LogItems
            If isCut Then
               _Log.MoveLogItem(li.ItemSequence, target.LogItem.ItemSequence, massEdit, False)
            Else
               _Log.CopyItem(li.Reference, target.LogItem.ItemSequence, massEdit, False)
            End If
         Next
      End Using
      If isCut Then
         PlayoutCoreShared.Clipboard.ClearData()
         ClearSelection()
      End If
      PasteItemsCommand?.RaiseCanExecuteChanged()
      Await RefreshDisplayAsync()
   End Sub
#End Region

#Region "Display"
   ''' <summary>
   ''' Rebuilds the rows on view from the items read: all of them in the advanced display, else the
   ''' display count from the base sequence on; then highlights as asked.
   ''' </summary>
   Private Sub SetLogViewItemsInvoked(itemSelection As PreserveLogViewSelection)
      Dim items = GetCurrentSequenceItemsViaLock()
      Dim previousSequence As LogItemSequence = If(_VisibleLogViewItems Is Nothing, New LogItemSequence, _VisibleLogViewItems.HighlitSequence)
      Dim previousIndex As Integer = If(_VisibleLogViewItems Is Nothing, -1, _VisibleLogViewItems.HighlitIndex)
      Dim firstIndex As Integer = 0
      Dim count As Integer = items.Count
      If Not AdvancedLogDisplayMode Then
         firstIndex = items.FindIndex(Function(i) i.ItemSequence.IsAtLeast(_BaseLogItemSequence))
         If firstIndex < 0 Then firstIndex = Math.Max(0, items.Count - Math.Max(_NumberItemsToDisplay, 1))
         count = Math.Min(Math.Max(_NumberItemsToDisplay, 1), items.Count - firstIndex)
      End If
      Dim newItems As New LogViewItems
      For Each li In items.Skip(firstIndex).Take(count)
         Dim vm = PlayoutCoreShared.GetNewViewItem(_MyriadDatabaseBasic, _Log?.MyriadItemTypeDetailsDictionary, li, _AttributesStationId)
         If _TilePreferences IsNot Nothing Then
            vm.FillEntireItemWithColor = _TilePreferences.FillEntireItemWithColor
            vm.UseItemTypeColors = _TilePreferences.UseItemColor
            vm.UseCustomColors = _TilePreferences.UseCustomColors
            vm.UseCategoryColors = _TilePreferences.UseCategoryColors
         End If
         newItems.Add(vm)
      Next
      VisibleLogViewItems = newItems
      Select Case itemSelection
         Case PreserveLogViewSelection.ResetToFirst
            newItems.HighlitIndex = 0
         Case PreserveLogViewSelection.PreserveIndex
            newItems.HighlitIndex = Math.Min(previousIndex, newItems.Count - 1)
         Case PreserveLogViewSelection.PreserveSequence
            newItems.HighlitSequence = previousSequence
         Case PreserveLogViewSelection.ScrollToSequence
            newItems.HighlitSequence = _BaseLogItemSequence
         Case PreserveLogViewSelection.DontSelect
         Case Else
            ' Any other (non-negative) value is the index to highlight.
            If itemSelection >= 0 Then newItems.HighlitIndex = itemSelection
      End Select
   End Sub

   ''' <summary>
   ''' The rows' own highlight moves as the engine's does: the commands and tiles follow it.
   ''' </summary>
   Private Sub _VisibleLogViewItems_HighlitItemChanged(sender As LogViewItems, item As QaeLogItemViewModel) Handles _VisibleLogViewItems.HighlitItemChanged
      _Qae_HighlitItemChanged(item, True, False)
   End Sub

   ''' <summary>
   ''' The first display of a log: at the item playing now, or from the start of what is read.
   ''' </summary>
   Private Async Function AddItemsAsync() As Task
      If _Log Is Nothing Then Return
      RecalculateLogItemDisplayCount()
      If AutoJumpToNowOnStartup Then
         Await JumpToNowAsync()
      Else
         Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
      End If
   End Function

   ''' <summary>
   ''' Highlights the item the engine plays now, or the current hour when nothing plays, and follows
   ''' playback from there.
   ''' </summary>
   Public Async Function JumpToNowAsync() As Task
      If _JumpToNowInProgress Then Return
      _JumpToNowInProgress = True
      Try
         Dim mainSequence As LogItemSequence = If(_Qae?.QaeState Is Nothing, New LogItemSequence, _Qae.QaeState.MainItemSequence)
         If mainSequence.SequenceBase > 0 Then
            Await JumpToAsync(mainSequence, 0)
         Else
            Await JumpToAsync(Date.UtcNow)
         End If
         IsFollowingPlayback = True
      Finally
         _JumpToNowInProgress = False
      End Try
   End Function

   Private Async Sub JumpToNowByUserAsync(callerType As DelegateCommandCallerTypeEnum?)
      MetricsWatcher?.TrackEvent("JumpToNow", New Dictionary(Of String, String) From {{"callerType", If(callerType, DelegateCommandCallerTypeEnum.Unknown).ToString()}}, Nothing)
      Await JumpToNowAsync()
   End Sub

   ''' <summary>
   ''' Rereads what is on view, once the tile has started.
   ''' </summary>
   Private Async Sub RefreshDisplay()
      If _Log Is Nothing OrElse Not _IsTileStarted Then Return
      Await RefreshDisplayAsync()
   End Sub

   ''' <summary>
   ''' Rereads after a pause; a later call within the pause replaces this one, so a burst of changes
   ''' reads once.
   ''' </summary>
   Private Sub RefreshDisplayDelayed(delayMilliseconds As Integer, recalculateItemCount As Boolean)
      _RefreshDisplayCancelSource?.Cancel()
      Dim cancelSource As New Threading.CancellationTokenSource
      _RefreshDisplayCancelSource = cancelSource
      _RefreshDisplayTask = RefreshDisplayAfterDelayAsync(delayMilliseconds, recalculateItemCount, cancelSource.Token)
   End Sub

   Private Async Function RefreshDisplayAfterDelayAsync(delayMilliseconds As Integer, recalculateItemCount As Boolean, cancelToken As Threading.CancellationToken) As Task(Of Boolean)
      Try
         Await Task.Delay(delayMilliseconds, cancelToken)
      Catch ex As TaskCanceledException
         Return False
      End Try
      If recalculateItemCount Then Dispatcher.Invoke(Function() RecalculateLogItemDisplayCount())
      Return Await RefreshDisplayAsync()
   End Function

   ''' <summary>
   ''' The display height changed: the row count is worked out again and the rows reread.
   ''' </summary>
   Private Async Sub UserDisplayPrefsChangedAsync()
      If _TilePreferences IsNot Nothing Then _TilePreferences.DoubleHeight = (DoubleHeightRadioButton.IsChecked = True)
      If RecalculateLogItemDisplayCount() AndAlso _Log IsNot Nothing Then
         Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.PreserveSequence, True, RestartNotificationEnum.Delayed, False)
      End If
   End Sub

   ''' <summary>
   ''' The station's settings decide what the commands allow and how items show.
   ''' </summary>
   Private Sub MyriadDatabaseSettingsChanged(sender As MyriadDatabase, e As SettingsChangedBaseEventArgs)
      Dispatcher.InvokeAsync(Sub() HelperWpf.RaiseAllDelegateCommandCanExecutes(Me))
      If _Log IsNot Nothing AndAlso _IsTileStarted Then RefreshDisplayDelayed(1250, False)
   End Sub
#End Region

#Region "Files and exports"
   ''' <summary>
   ''' Mixes the items down to one audio file in the given format, asking where when no name is
   ''' given; returns the file written, or "" when nothing was.
   ''' </summary>
   Private Async Function MixdownLogItemsToFileAsync(items As LogItems, fileName As String, audioFormat As AudioFormat) As Task(Of String)
      If items Is Nothing OrElse items.Count = 0 OrElse TypeOf _Log IsNot MyriadLog Then Return ""
      Dim extension As String = MultimediaMethods.GetAudioFileExtension(audioFormat.FormatType)
      If fileName = "" Then
         Dim dialog As New Microsoft.Win32.SaveFileDialog With {
            .DefaultExt = extension,
            .Filter = $"{extension.ToUpperInvariant()} (*.{extension})|*.{extension}",
            .FileName = $"{StationInfo?.StationName} {items.First.SequenceBaseDateTimeUtc.ToLocalTime():yyyy-MM-dd HH-mm}.{extension}".Trim()}
         If dialog.ShowDialog(Window.GetWindow(Me)) <> True Then Return ""
         fileName = dialog.FileName
      End If
      Dim log As MyriadLog = CType(_Log, MyriadLog)
      Try
         Using New WaitCursor()
            Await Task.Run(
               Sub()
                  Dim export As New MultiTrackExport("", fileName)
                  Dim mixdown As New LogMixdown With {.AudioFormat = audioFormat, .Exporter = export}
                  export.CreateSession(items, log, items.First.SequenceBaseDateTimeUtc, Nothing, mixdown, Nothing)
               End Sub)
         End Using
      Catch ex As Exception
         ReportError(My.Resources.PlayoutStringResources.MixingItemsText, ex, False)
         Return ""
      End Try
      Return fileName
   End Function

   ''' <summary>
   ''' Mixes the items down into a media item the user chooses: into a temporary wave file at the
   ''' database's format, which is then imported into that item (and deleted).
   ''' </summary>
   Private Async Function MixdownToMediaItemAsync(items As LogItems) As Task
      If items Is Nothing OrElse items.Count = 0 OrElse MyriadDatabase?.DatabaseSettings Is Nothing Then Return
      Dim mediaId As Integer = DbCoreUIShared.BrowseForMediaId(_MyriadDatabaseBasic, StationId, CurrentUser, Me)
      If Not MyriadDatabase.Media.IsMediaIdValid(mediaId) OrElse Not DbCoreShared.CanEditMediaItem(mediaId, CurrentUser) Then Return
      Dim mixdownFormat As AudioFormat = MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
      mixdownFormat.FormatType = AudioFormat.FormatTypeEnum.Wav
      mixdownFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.LinearPCM
      Dim fileName As String = Await MixdownLogItemsToFileAsync(items, GetTempFilename("wav"), mixdownFormat)
      If fileName = "" Then Return
      Dim importParams As New MyriadMedia.ImportMediaFileParams(MyriadMedia.ImportMediaFileParams.ImportFlags.ReadInformation Or MyriadMedia.ImportMediaFileParams.ImportFlags.DeleteOriginal)
      Using New WaitCursor()
         Await MyriadDatabase.Media.ImportMediaFileAsync(mediaId, fileName, importParams, False)
      End Using
   End Function

   ''' <summary>
   ''' Writes the items to a log file of the given type, asking where when no name is given;
   ''' returns the file written, or "" when nothing was.
   ''' </summary>
   Private Async Function ExportLogItemsToFileAsync(items As LogItems, fileName As String, fileType As ScheduledLogFile.SaveLogFileTypeEnum) As Task(Of String)
      If items Is Nothing OrElse items.Count = 0 Then Return ""
      If fileName = "" Then
         Dim dialog As New Microsoft.Win32.SaveFileDialog With {
            .DefaultExt = "mml",
            .Filter = "Myriad Main Log Files (*.mml)|*.mml|All Files (*.*)|*.*"}
         If dialog.ShowDialog(Window.GetWindow(Me)) <> True Then Return ""
         fileName = dialog.FileName
      End If
      Dim logFile As New ScheduledLogFile(_MyriadDatabaseBasic, StationId)
      logFile.LogItems.AddRange(items)
      Dim saved As Boolean = Await Task.Run(Function() SaveItemsToLogFile(logFile, fileName, items, True, fileType))
      Return If(saved, fileName, "")
   End Function

   ''' <summary>
   ''' Sends the selected hour, or its whole day, to the station export.
   ''' </summary>
   Private Async Function StationExportWork(log As MyriadLog, stationExport As StationExportBase, cancelToken As Threading.CancellationToken, exportEntireDay As Boolean,
                                            selectedHour As Date, startSequence As LogItemSequence, endSequence As LogItemSequence,
                                            readProgressItem As ProgressItem, exportProgressClass As ProgressClass) As Task
      If Not exportEntireDay Then
         Await ExportLog(Me, False, log, readProgressItem, exportProgressClass, stationExport, cancelToken)
         Return
      End If
      Dim readResult = Await log.ReadItemsAsync(startSequence, endSequence, If(stationExport.RequiresAdditionalInfo(), LogItemAdditionalInfoEnum.None), Nothing)
      If readResult Is Nothing OrElse readResult.FailOrExceptionMessage() > "" Then
         HelperWpf.TopMostMessageBox.Show(readResult?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
         Return
      End If
      cancelToken.ThrowIfCancellationRequested()
      Dim writeResult As IntegerResult = Await stationExport.WriteLogItemsAsync(readResult.Result.LogItems.ToList())
      If writeResult Is Nothing OrElse writeResult.FailOrExceptionMessage() > "" Then
         HelperWpf.TopMostMessageBox.Show(writeResult?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Else
         HelperWpf.TopMostMessageBox.Show(My.Resources.PlayoutStringResources.YourLogHasBeenExportedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
      End If
   End Function
#End Region

#Region "Database notification"
   ''' <summary>
   ''' Watches the station's log table for changes to the hours on view, now or after a pause.
   ''' </summary>
   Private Sub RestartDatabaseNotification(delayed As Boolean)
      If _DatabaseNotification Is Nothing OrElse _Log Is Nothing Then Return
      _DatabaseNotification.StopNotification()
      Dim tableName As String = MyriadLog.GetLogTableName(StationId)
      If tableName Is Nothing Then Return
      Dim parameters As New List(Of SqlNotification.NotificationParameter) From {
         New SqlNotification.NotificationParameter("@FirstSequenceBase", LogItemSequence.GetSequenceBaseFromUtcDateTime(_FirstHourUtc)),
         New SqlNotification.NotificationParameter("@LastSequenceBase", LogItemSequence.GetSequenceBaseFromUtcDateTime(_LastHourUtc))}
      Dim sql As String = $"SELECT [LastModifiedDateUtc] FROM dbo.[{tableName}] WHERE [SequenceBase] BETWEEN @FirstSequenceBase AND @LastSequenceBase"
      If _DatabaseNotification.SetupNotification(New SqlNotification.NotificationParams(sql, parameters), False) Then
         _DatabaseNotification.StartNotificationDelayed(If(delayed, 1250, 0))
      End If
   End Sub

   Private Sub _DatabaseNotification_NotificationTriggered(sender As SqlNotification, e As System.Data.SqlClient.SqlNotificationEventArgs) Handles _DatabaseNotification.NotificationTriggered
      RefreshDisplayDelayed(1250, False)
   End Sub
#End Region

#Region "Debug"
   Private Sub DebugReportEnterLogged(<Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
      ___BRDebug.EnterMethod2(DebugMode.LogView, $"stationId:{StationId}", memberName)
   End Sub

   Private Sub DebugReportExitLogged(Optional details As String = "", <Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
      ___BRDebug.ExitMethod2(DebugMode.LogView, details, memberName)
   End Sub

   Private Sub AppendDebugString(details As String)
      ___BRDebug.Append(details, DebugMode.LogView, DebugIndent.None)
   End Sub
#End Region

#Region "Jog"
   Private ReadOnly _JogSemaphore As System.Threading.SemaphoreSlim

   ''' <summary>
   ''' A jog moves the highlight one item down (forwards) or up (backwards).
   ''' </summary>
   Public Sub DoJog(jog As IJogable.JogDirection) Implements IJogable.DoJog
      Select Case jog
         Case IJogable.JogDirection.Forwards : ScrollDownByAsync(1)
         Case IJogable.JogDirection.Backwards : ScrollUpByAsync(1)
      End Select
   End Sub

   ''' <summary>
   ''' The shuttle moves the highlight by its amount: positive down the log, negative up.
   ''' </summary>
   Public Sub DoShuttleStart(shuttleAmount As Integer) Implements IJogable.DoShuttleStart
      DoShuttleChanged(shuttleAmount)
   End Sub

   Public Sub DoShuttleChanged(shuttleAmount As Integer) Implements IJogable.DoShuttleChanged
      If shuttleAmount > 0 Then
         ScrollDownByAsync(shuttleAmount)
      ElseIf shuttleAmount < 0 Then
         ScrollUpByAsync(-shuttleAmount)
      End If
   End Sub

   ''' <summary>
   ''' Each shuttle step has already moved the highlight, so releasing the shuttle leaves it there.
   ''' </summary>
   Public Sub DoShuttleFinish() Implements IJogable.DoShuttleFinish
   End Sub

   ''' <summary>
   ''' The log has no play position: seeking moves to the next or previous hour start.
   ''' </summary>
   Public Async Function SeekForwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekForwardAsync
      Await JumpToNextHourStartAsync()
   End Function

   Public Async Sub SeekBackward() Implements IJogable.SeekBackward
      Await JumpToPreviousHourStartAsync()
   End Sub

   Public Async Function SeekBackwardAsync(seekAmount As TimeSpan) As Task Implements IJogable.SeekBackwardAsync
      Await JumpToPreviousHourStartAsync()
   End Function

   ''' <summary>
   ''' The log has no audio selection, position or recorder: these controller actions do nothing here.
   ''' </summary>
   Public Sub SetSelection(startTime As TimeSpan, duration As TimeSpan) Implements IJogable.SetSelection
   End Sub

   Public Sub ProcessButton(buttonKey As String) Implements IJogable.ProcessButton
   End Sub

   Public Sub RecordAction() Implements IJogable.RecordAction
   End Sub

   Public Sub UpdateAudioPosition(newPosition As TimeSpan, updateWaveDisplay As Boolean) Implements IJogable.UpdateAudioPosition
   End Sub

   ''' <summary>
   ''' Play previews the highlit item, the hook previews its hook, and stop closes the previews.
   ''' </summary>
   Public Sub DoPlayPause() Implements IMediaView.DoPlayPause
      PreviewItemAsync(Nothing)
   End Sub

   Public Sub DoPlayHook() Implements IMediaView.DoPlayHook
      PreviewItemAsync(QuickPlayMediaModeEnum.Hook)
   End Sub

   Public Async Sub DoStop() Implements IMediaView.DoStop
      If _MediaEngine?.MediaPlayers?.Players Is Nothing Then Return
      For Each player In _MediaEngine.MediaPlayers.Players.Values.Where(Function(p) p.PreviewMode).ToList()
         Await player.CloseAsync(MediaPlayerState.PlayerEventArgs.ActionSourceEnum.Unknown)
         player.PreviewMode = False
      Next
   End Sub

   ''' <summary>
   ''' Jumps to the hour holding the given time, local or UTC, as the first hour of the view.
   ''' </summary>
   Public Async Function JumpToAsync(dateTime As Date) As Task
      Dim dateTimeUtc = If(dateTime.Kind = DateTimeKind.Utc, dateTime, dateTime.ToUniversalTime())
      Await JumpToAsync(New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(dateTimeUtc), MyriadLog.HourStartIndex), 0)
   End Function

   ''' <summary>
   ''' Highlights an item sequence, reading the log from it when it is not on view. In the advanced
   ''' display, hourPosition places its hour in the view: 0 first, -1 last.
   ''' </summary>
   Public Async Function JumpToAsync(seqJumpTo As LogItemSequence, hourPosition As Integer) As Task
      UpdateUserLastActive()
      If seqJumpTo.SequenceBase = 0 Then Return
      Dim indexSeq = If(_VisibleLogViewItems?.IndexOfItemSequence(seqJumpTo), -1)
      If indexSeq >= 0 Then
         _VisibleLogViewItems.HighlitIndex = indexSeq
         Return
      End If
      _BaseLogItemSequence = seqJumpTo
      If AdvancedLogDisplayMode Then
         Dim hoursBefore = If(hourPosition >= 0, hourPosition, AdvancedViewNumberOfHours + hourPosition)
         FirstHourUtc = seqJumpTo.SequenceBaseDateTimeUtc.AddHours(-hoursBefore)
         LastHourUtc = FirstHourUtc.AddHours(AdvancedViewNumberOfHours - 1)
      End If
      Await ReadAndUpdateLogDisplayAsync(PreserveLogViewSelection.ResetToFirst, True, RestartNotificationEnum.Delayed, False)
      If _VisibleLogViewItems IsNot Nothing Then _VisibleLogViewItems.HighlitSequence = seqJumpTo
   End Function
#End Region

#Region "Auto-Generated Data Bindings"
   '------------------------------------------------------------------------------
   '-- These are auto-generated data bindings
   '-- They have been autogenerated from the .xaml UI file
   '------------------------------------------------------------------------------

#Region "<AutoGeneratedDataBinding>Property LogViewControl"
   Friend WithEvents LogViewControl As LogView
#End Region

#Region "<AutoGeneratedDataBinding>Property RibbonControl"
   Friend WithEvents RibbonControl As Telerik.Windows.Controls.RadRibbonView
#End Region

#Region "<AutoGeneratedDataBinding>Property HomeTab"
   Friend WithEvents HomeTab As Telerik.Windows.Controls.RadRibbonTab
#End Region

#Region "<AutoGeneratedDataBinding>Property NavigationGroup"
   Friend WithEvents NavigationGroup As Telerik.Windows.Controls.RadRibbonGroup
#End Region

#Region "<AutoGeneratedDataBinding>Property ModeGroup"
   Friend WithEvents ModeGroup As Telerik.Windows.Controls.RadRibbonGroup
#End Region

#Region "<AutoGeneratedDataBinding>Property QaeToggleButton"
   Friend WithEvents QaeToggleButton As Telerik.Windows.Controls.RadRibbonToggleButton
#End Region

#Region "<AutoGeneratedDataBinding>Property QaeLiveButton"
   Friend WithEvents QaeLiveButton As Telerik.Windows.Controls.RadRibbonToggleButton
#End Region

#Region "<AutoGeneratedDataBinding>Property QaeAutoFadeButton"
   Friend WithEvents QaeAutoFadeButton As Telerik.Windows.Controls.RadRibbonToggleButton
#End Region

#Region "<AutoGeneratedDataBinding>Property HomeDisplayOptionsGroup"
   Friend WithEvents HomeDisplayOptionsGroup As Telerik.Windows.Controls.RadRibbonGroup
#End Region

#Region "<AutoGeneratedDataBinding>Property PasteButton"
   Friend WithEvents PasteButton As Telerik.Windows.Controls.RadRibbonSplitButton
#End Region

#Region "<AutoGeneratedDataBinding>Property AddItemDropDownButton"
   Friend WithEvents AddItemDropDownButton As Telerik.Windows.Controls.RadRibbonDropDownButton
#End Region

#Region "<AutoGeneratedDataBinding>Property SingleHeightRadioButton"
   Friend WithEvents SingleHeightRadioButton As System.Windows.Controls.RadioButton
#End Region

#Region "<AutoGeneratedDataBinding>Property DoubleHeightRadioButton"
   Friend WithEvents DoubleHeightRadioButton As System.Windows.Controls.RadioButton
#End Region

#Region "<AutoGeneratedDataBinding>Property JumpToNowButton"
   Friend WithEvents JumpToNowButton As System.Windows.Controls.Button
#End Region

#Region "<AutoGeneratedDataBinding>Property TrashCanButton"
   Friend WithEvents TrashCanButton As System.Windows.Controls.Button
#End Region

#Region "<AutoGeneratedDataBinding>Property LogDisplayContainerGrid"
   Friend WithEvents LogDisplayContainerGrid As System.Windows.Controls.Grid
#End Region

#Region "<AutoGeneratedDataBinding>Property LogItemsListBox"
   Friend WithEvents LogItemsListBox As System.Windows.Controls.ItemsControl
#End Region

#Region "<AutoGeneratedDataBinding>Property LogDateTimePicker"
   Friend WithEvents LogDateTimePicker As Telerik.Windows.Controls.RadDateTimePicker
#End Region

#Region "<AutoGeneratedDataBinding>Property HourSlider"
   Friend WithEvents HourSlider As Telerik.Windows.Controls.RadSlider
#End Region

#Region "<AutoGeneratedDataBinding>Property LogItemsGridView"
   Friend WithEvents LogItemsGridView As Telerik.Windows.Controls.RadGridView
#End Region

#Region "<AutoGeneratedDataBinding>Property EstimatedStartDateTimeColumn"
   Friend WithEvents EstimatedStartDateTimeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property ItemStatusColumn"
   Friend WithEvents ItemStatusColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property ItemTypeColumn"
   Friend WithEvents ItemTypeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property ItemTitleColumn"
   Friend WithEvents ItemTitleColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property ItemSubTitleColumn"
   Friend WithEvents ItemSubTitleColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property ItemDescriptionColumn"
   Friend WithEvents ItemDescriptionColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property AlbumTitleColumn"
   Friend WithEvents AlbumTitleColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property FirstReleaseYearColumn"
   Friend WithEvents FirstReleaseYearColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property CategoryCaptionColumn"
   Friend WithEvents CategoryCaptionColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property TypeCaptionColumn"
   Friend WithEvents TypeCaptionColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property GenderCaptionColumn"
   Friend WithEvents GenderCaptionColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property EraCaptionColumn"
   Friend WithEvents EraCaptionColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property EnergyAttributeColumn"
   Friend WithEvents EnergyAttributeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property TempoAttributeColumn"
   Friend WithEvents TempoAttributeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property TextureAttributeColumn"
   Friend WithEvents TextureAttributeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property MoodAttributeColumn"
   Friend WithEvents MoodAttributeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property BurnoutAttributeColumn"
   Friend WithEvents BurnoutAttributeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property MediaIdColumn"
   Friend WithEvents MediaIdColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property MediaExtRefColumn"
   Friend WithEvents MediaExtRefColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property IntroLengthTextColumn"
   Friend WithEvents IntroLengthTextColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property OriginalLengthWithEndingTextColumn"
   Friend WithEvents OriginalLengthWithEndingTextColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property EffectiveChainTypeColumn"
   Friend WithEvents EffectiveChainTypeColumn As Telerik.Windows.Controls.GridViewDataColumn
#End Region

#Region "<AutoGeneratedDataBinding>Property LogScrollUpBorder"
   Friend WithEvents LogScrollUpBorder As System.Windows.Controls.Border
#End Region

#Region "<AutoGeneratedDataBinding>Property LogScrollDownBorder"
   Friend WithEvents LogScrollDownBorder As System.Windows.Controls.Border
#End Region

#End Region

#Region "Drop"
   ''' <summary>
   ''' A drop goes to the same handler as the row reorder behaviour's, after the drag-scroll stops.
   ''' </summary>
   Public Async Sub Drop(dropInfo As IDropInfo) Implements IDropTarget.Drop
      ClearLogScrolling()
      If dropInfo?.Data Is Nothing Then Return
      Try
         Await AgnosticDropHandler(New AgnosticDragDropData(dropInfo))
      Catch ex As Exception
         ReportError(ex.Message, ex, False)
      End Try
   End Sub
#End Region

End Class

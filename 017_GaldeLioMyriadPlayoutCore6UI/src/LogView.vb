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
#End Region

#Region "Property _CurrentSequenceLogDisplayItems"
   Private ReadOnly _CurrentSequenceLogDisplayItemsLock As Object
   Private _CurrentSequenceLogDisplayItems As LogItems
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
#End Region

#Region "Property _LastHourUtc"
   Private _LastHourUtc As Date
#End Region

#Region "Property AdvancedViewNumberOfHours"
   Private _AdvancedViewNumberOfHours As Integer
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
#End Region

#Region "<JumpAttributeName11>Property _DisplayItemInfoCommand"
   Private _DisplayItemInfoCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName11>Property _EditItemCommand"
   Private _EditItemCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName11>Property _ToggleHighlitItemFlagsCommand"
   Private _ToggleHighlitItemFlagsCommand As DelegateCommand(Of LogItemFlagsEnum?)
#End Region

#Region "<JumpAttributeName11>Property _ToggleItemLockedCommand"
   Private _ToggleItemLockedCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName11>Property _ToggleRequestPositionCommand"
   Private _ToggleRequestPositionCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName11>Property _UpdateItemWithListenerRequestCommand"
   Private _UpdateItemWithListenerRequestCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "<JumpAttributeName11>Property _PreviewItemCommand"
   Private _PreviewItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
#End Region

#Region "<JumpAttributeName11>Property _PlayLogItemCommand"
   Private _PlayLogItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
#End Region

#Region "<JumpAttributeName11>Property _CueLogItemCommand"
   Private _CueLogItemCommand As DelegateCommand(Of QuickPlayMediaModeEnum?)
#End Region

#Region "Property _SegEditCommand"
   Private _SegEditCommand As DelegateCommand(Of QaeLogItemViewModel)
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
#End Region

#Region "Property _SoftDeleteRestoreItemCommand"
   Private _SoftDeleteRestoreItemCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "Property _ReplaceItemCommand"
   Private _ReplaceItemCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

#Region "Property _AddNewItemCommand"
   Private _AddNewItemCommand As DelegateCommand(Of MyriadItemTypes?)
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
#End Region

#Region "Property _IsSwapModeActive"
   Private _IsSwapModeActive As Boolean
#End Region

#Region "Property _SwapItemCommand"
   Private _SwapItemCommand As DelegateCommand(Of QaeLogItemViewModel)
#End Region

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

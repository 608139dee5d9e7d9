' Holds the segue editor's bindable state and loads a segue from a log into SegueItems.
' DisplaySegueAsync finds the nearest usable item before the chosen log item, then takes the
' chosen item and following usable items until two or three are gathered. It turns each into a
' SegueEditorItem and resolves its media, multi-station voice-track details and peak-file needs,
' then replaces SegueItems and fits the visible range to the segue. Setters raise PropertyChanged
' only on real changes, while NotifyPropertiesChanged refreshes derived flags and every delegate
' command's CanExecute. IsUpdating stays true from the start of a load until a final dispatcher
' callback, so IsBusy blocks playback and recording, and a second load is refused meanwhile.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.SegueEditor
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6

Imports GongSolutions.Wpf.DragDrop
Imports System.IO
Imports GaldeLio.Directory6
Imports System.Windows.Threading
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports System.Windows
Imports GaldeLio.SmoothStream6
Imports System.Windows.Interop

Partial Public Class SegueEditor
	Implements IDropTarget, INotifyPropertyChanged, IDisposable

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Raises PropertyChanged for one name; setters call it directly or through SetNotifying, and
	''' derived properties such as IsBusy, HasEdits and LastVisibleTime are notified by hand because
	''' nothing else signals them.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

#Region "Shared declarations"

#End Region

#Region "Private Class Variables"

	Private _MyriadDatabase As MyriadDatabase
	Private _Media As MyriadMedia
	''' <summary>
	''' The log the segue comes from; commands, IsDeletable and DragOver treat Nothing as no log,
	''' which disables voice-link actions and drops. Being WithEvents, setting it to Nothing in
	''' Dispose also detaches its handlers.
	''' </summary>
	Private WithEvents _Log As ILog
	Private WithEvents _PreviewQae As QnxtAudioEngine
	Private _PreviewMediaEngine As MediaEngine
	Private WithEvents _Recorder As MediaRecorderAudio
	''' <summary>
	''' The preview engine's item now playing; _QaeCurrentItemSegueItemIndex below holds its
	''' position in SegueItems.
	''' </summary>
	Private WithEvents _QaeCurrentItem As QaeMediaItem
	Private _Internals As ___BRDebug
	Private ReadOnly _MetricsWatcher As Metrics.ViewWatcher = New Metrics.ViewWatcher(Me)
	Private _StationId As Integer
	Private _AttributesStationId As Integer
	Private _RemoteMode As Boolean
	Private _CurrentStatus As StatusEnum = StatusEnum.Stopped
	''' <summary>
	''' -1 means no item is being recorded; ClearState puts it back to -1.
	''' </summary>
	Private _RecordingSegueItemIndex As Integer = -1
	''' <summary>
	''' Index in SegueItems of the item now playing, -1 for none; CanStartNextItem needs a valid
	''' index short of the last item.
	''' </summary>
	Private _QaeCurrentItemSegueItemIndex As Integer = -1
	''' <summary>
	''' _StartPlaybackInProgress, _StartNewLinkInProgress and the two saving flags each make IsBusy
	''' true; the saving flags also make DisplaySegueAsync return False.
	''' </summary>
	Private _StartPlaybackInProgress As Boolean
	Private _StartNewLinkInProgress As Boolean
	Private _StartNextItemRequested As Boolean
	Private _SavingNewRecordingInProgress As Boolean
	Private _SaveSegueInProgress As Boolean
	Private _UpdateSegueItemTimingsInProgress As Boolean
	Private _UseRecorderTiming As Boolean
	''' <summary>
	''' Remembers the readPeakFiles argument of the last DisplaySegueAsync call.
	''' </summary>
	Private _ReadPeakFilesLastTime As Boolean
	Private _RecorderLastTriggeredUserActiveUtc As Date
	''' <summary>
	''' The answer to the open question: True from ConfirmAction, False from DeclineAction; both
	''' then release _ConfirmResultSemaphore so code waiting on it can read the answer.
	''' </summary>
	Private _ConfirmResult As Boolean?
	Private _ConfirmResultSemaphore As SemaphoreSlim
	''' <summary>
	''' Fires 500 ms after its last restart; DisplaySegueAsync stops and restarts it when a peak
	''' file may need loading, so quick successive loads push the tick back instead of queueing
	''' several.
	''' </summary>
	Private ReadOnly _LoadPeakFilesTimer As New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(500)}

#End Region

#Region "Public Declarations"

	Public Event SegueSaved As SegueSavedEventHandler
	Public Event StatusChanged As StatusChangedEventHandler
	Public Event SelectedStationChanged As SelectedStationChangedEventHandler

	''' <summary>
	''' The items of the segue in play order: the outgoing item, the voice link and the incoming item.
	''' </summary>
	Public ReadOnly Property SegueItems As New ObjectModel.ObservableCollection(Of SegueEditorItem)

	Public ReadOnly Property MetricsWatcher As Metrics.ViewWatcher
		Get
			Return _MetricsWatcher
		End Get
	End Property

	Public Property CurrentUser As MyriadUser
	Public Property StationEnabler As Stations.StationEnablerCodeInfo

	Public Property StationId As Integer
		Get
			Return _StationId
		End Get
		Set(value As Integer)
			_StationId = value
			NotifyPropertyChanged(NameOf(StationId))
		End Set
	End Property

	Public Property AttributesStationId As Integer
		Get
			Return _AttributesStationId
		End Get
		Set(value As Integer)
			_AttributesStationId = value
			NotifyPropertyChanged(NameOf(AttributesStationId))
		End Set
	End Property

	''' <summary>
	''' Setting the recorder goes through the WithEvents field, so its handlers move to the new
	''' recorder; StartRecordingVoiceLinkCommand is disabled while it is Nothing.
	''' </summary>
	Public Property Recorder As MediaRecorderAudio
		Get
			Return _Recorder
		End Get
		Set(value As MediaRecorderAudio)
			_Recorder = value
			NotifyPropertyChanged(NameOf(Recorder))
		End Set
	End Property

	Public ReadOnly Property QaeCurrentItem As QaeMediaItem
		Get
			Return _QaeCurrentItem
		End Get
	End Property

	''' <summary>
	''' Raises Status, IsBusy and StatusChanged only when the value differs; IsBusy is raised too
	''' because any status other than Stopped counts as busy.
	''' </summary>
	Public Property Status As StatusEnum
		Get
			Return _CurrentStatus
		End Get
		Set(value As StatusEnum)
			If _CurrentStatus <> value Then
				_CurrentStatus = value
				NotifyPropertyChanged(NameOf(Status))
				NotifyPropertyChanged(NameOf(IsBusy))
				RaiseEvent StatusChanged(Me, value)
			End If
		End Set
	End Property

	''' <summary>
	''' True while the segue is read, saved, played or recorded, or a recording is being stored.
	''' </summary>
	Public ReadOnly Property IsBusy As Boolean
		Get
			' Any single flag is enough; for example, a stopped editor with CheckingMediaPresent
			' true is still busy, so PlaySegueCommand stays disabled.
			Return IsUpdating OrElse CheckingMediaPresent OrElse _SaveSegueInProgress OrElse _SavingNewRecordingInProgress OrElse
				_StartPlaybackInProgress OrElse _StartNewLinkInProgress OrElse _CurrentStatus <> StatusEnum.Stopped
		End Get
	End Property

	''' <summary>
	''' Writes the field and raises PropertyChanged only when Object.Equals finds the values differ;
	''' for strings this compares contents, so setting the same caption twice raises nothing.
	''' </summary>
	Private Sub SetNotifying(Of T)(ByRef field As T, value As T, name As String)
		If Not Equals(field, value) Then
			field = value
			NotifyPropertyChanged(name)
		End If
	End Sub

	Private _IsUpdating As Boolean
	Public Property IsUpdating As Boolean
		Get
			Return _IsUpdating
		End Get
		Set(value As Boolean)
			SetNotifying(_IsUpdating, value, NameOf(IsUpdating))
		End Set
	End Property

	Private _CheckingMediaPresent As Boolean
	Public Property CheckingMediaPresent As Boolean
		Get
			Return _CheckingMediaPresent
		End Get
		Set(value As Boolean)
			SetNotifying(_CheckingMediaPresent, value, NameOf(CheckingMediaPresent))
		End Set
	End Property

	Private _IsEdited As Boolean
	''' <summary>
	''' The segue has changes that are not saved.
	''' </summary>
	Public Property IsEdited As Boolean
		Get
			Return _IsEdited
		End Get
		Set(value As Boolean)
			' HasEdits is raised on every set, even when IsEdited did not change, since it reads
			' the same field.
			SetNotifying(_IsEdited, value, NameOf(IsEdited))
			NotifyPropertyChanged(NameOf(HasEdits))
		End Set
	End Property

	Public ReadOnly Property HasEdits As Boolean
		Get
			Return _IsEdited
		End Get
	End Property

	''' <summary>
	''' The voice link of a two-item segue in a log can be deleted.
	''' </summary>
	Public ReadOnly Property IsDeletable As Boolean
		Get
			' Needs a log and a second item whose log item is a voice track; the null-conditional
			' makes a missing LogItem count as not deletable.
			Return _Log IsNot Nothing AndAlso SegueItems.Count >= 2 AndAlso SegueItems(1).LogItem?.ItemType = MyriadItemTypes.VoiceTrack
		End Get
	End Property

	Private _IsSplitVoiceTrack As Boolean
	Public Property IsSplitVoiceTrack As Boolean
		Get
			Return _IsSplitVoiceTrack
		End Get
		Set(value As Boolean)
			SetNotifying(_IsSplitVoiceTrack, value, NameOf(IsSplitVoiceTrack))
		End Set
	End Property

	Private _IsTimingEditable As Boolean
	Public Property IsTimingEditable As Boolean
		Get
			Return _IsTimingEditable
		End Get
		Set(value As Boolean)
			SetNotifying(_IsTimingEditable, value, NameOf(IsTimingEditable))
		End Set
	End Property

	Private _IsVoiceTrackItem As Boolean
	Public Property IsVoiceTrackItem As Boolean
		Get
			Return _IsVoiceTrackItem
		End Get
		Set(value As Boolean)
			SetNotifying(_IsVoiceTrackItem, value, NameOf(IsVoiceTrackItem))
		End Set
	End Property

	Private _HasAtLeastOneSplitVt As Boolean
	Public Property HasAtLeastOneSplitVt As Boolean
		Get
			Return _HasAtLeastOneSplitVt
		End Get
		Set(value As Boolean)
			SetNotifying(_HasAtLeastOneSplitVt, value, NameOf(HasAtLeastOneSplitVt))
		End Set
	End Property

	Private _ProgressVisible As Boolean
	Public Property ProgressVisible As Boolean
		Get
			Return _ProgressVisible
		End Get
		Set(value As Boolean)
			SetNotifying(_ProgressVisible, value, NameOf(ProgressVisible))
		End Set
	End Property

	Private _PeakFileScanNeeded As Boolean
	Public Property PeakFileScanNeeded As Boolean
		Get
			Return _PeakFileScanNeeded
		End Get
		Set(value As Boolean)
			SetNotifying(_PeakFileScanNeeded, value, NameOf(PeakFileScanNeeded))
		End Set
	End Property

	Private _ShowConfirmActions As Boolean
	Public Property ShowConfirmActions As Boolean
		Get
			Return _ShowConfirmActions
		End Get
		Set(value As Boolean)
			SetNotifying(_ShowConfirmActions, value, NameOf(ShowConfirmActions))
		End Set
	End Property

	Private _ConfirmActionCaption As String
	Public Property ConfirmActionCaption As String
		Get
			Return _ConfirmActionCaption
		End Get
		Set(value As String)
			SetNotifying(_ConfirmActionCaption, value, NameOf(ConfirmActionCaption))
		End Set
	End Property

	Private _CurrentPosition As TimeSpan
	''' <summary>
	''' The play or record position within the segue.
	''' </summary>
	Public Property CurrentPosition As TimeSpan
		Get
			Return _CurrentPosition
		End Get
		Set(value As TimeSpan)
			SetNotifying(_CurrentPosition, value, NameOf(CurrentPosition))
		End Set
	End Property

	''' <summary>
	''' The length of the segue: the end of its last item.
	''' </summary>
	Public ReadOnly Property TotalSegueLength As TimeSpan
		Get
			' Uses the latest end among all items rather than the last item's end, so an item
			' ending after the one placed after it still sets the length.
			If SegueItems.Count = 0 Then Return TimeSpan.Zero
			Return SegueItems.Max(Function(i) i.EndTimeInSegue)
		End Get
	End Property

	Private _FirstVisibleTime As TimeSpan
	Public Property FirstVisibleTime As TimeSpan
		Get
			Return _FirstVisibleTime
		End Get
		Set(value As TimeSpan)
			' LastVisibleTime is derived from both FirstVisibleTime and VisibleLength, so each of
			' their setters raises it as well.
			SetNotifying(_FirstVisibleTime, value, NameOf(FirstVisibleTime))
			NotifyPropertyChanged(NameOf(LastVisibleTime))
		End Set
	End Property

	Private _VisibleLength As TimeSpan
	Public Property VisibleLength As TimeSpan
		Get
			Return _VisibleLength
		End Get
		Set(value As TimeSpan)
			SetNotifying(_VisibleLength, value, NameOf(VisibleLength))
			NotifyPropertyChanged(NameOf(LastVisibleTime))
		End Set
	End Property

	Public ReadOnly Property LastVisibleTime As TimeSpan
		Get
			Return _FirstVisibleTime + _VisibleLength
		End Get
	End Property

	''' <summary>
	''' Shows the range from firstVisibleTime for visibleLength, kept within the segue's length.
	''' </summary>
	Private Sub SetViewTiming(totalLength As TimeSpan, firstVisibleTime As TimeSpan, visibleLength As TimeSpan)
		' Example with a 30 s segue: a start of 25 s and length of 10 s give length 10 s and start
		' 20 s; a length of 0 or 40 s becomes 30 s shown from 0. A zero total gives an empty range
		' at zero.
		If visibleLength <= TimeSpan.Zero OrElse visibleLength > totalLength Then visibleLength = totalLength
		If firstVisibleTime + visibleLength > totalLength Then firstVisibleTime = totalLength - visibleLength
		' After the clamp above the length never exceeds the total, so a negative start can only
		' come from the caller; it is pulled up to zero.
		If firstVisibleTime < TimeSpan.Zero Then firstVisibleTime = TimeSpan.Zero
		Me.FirstVisibleTime = firstVisibleTime
		Me.VisibleLength = visibleLength
	End Sub

	Public Property MultiStationVtStations As List(Of MultiStationVtStationItem)

	Private _SelectedMultiStationVtStation As MultiStationVtStationItem
	Public Property SelectedMultiStationVtStation As MultiStationVtStationItem
		Get
			Return _SelectedMultiStationVtStation
		End Get
		Set(value As MultiStationVtStationItem)
			If Not Equals(_SelectedMultiStationVtStation, value) Then
				_SelectedMultiStationVtStation = value
				NotifyPropertyChanged(NameOf(SelectedMultiStationVtStation))
				RaiseEvent SelectedStationChanged(Me, EventArgs.Empty)
			End If
		End Set
	End Property

	''' <summary>
	''' The next item can be started while playing or recording, before the last item.
	''' </summary>
	Public ReadOnly Property CanStartNextItem As Boolean
		Get
			' Example: with three items and the first playing (index 0) it is true; with the last
			' (index 2) playing, or nothing playing (-1), it is false.
			Return _CurrentStatus <> StatusEnum.Stopped AndAlso Not _StartNewLinkInProgress AndAlso
				_QaeCurrentItemSegueItemIndex >= 0 AndAlso _QaeCurrentItemSegueItemIndex < SegueItems.Count - 1
		End Get
	End Property

	Private Sub NotifyPropertiesChanged()
		' Raises every property that depends on status, flags or items, then re-queries every
		' delegate command, so bound buttons stay in step after changes that bypass the individual
		' setters.
		For Each propertyName In {NameOf(Status), NameOf(IsBusy), NameOf(IsEdited), NameOf(HasEdits), NameOf(IsDeletable), NameOf(CanStartNextItem), NameOf(TotalSegueLength), NameOf(CurrentPosition)}
			NotifyPropertyChanged(propertyName)
		Next
		HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
	End Sub

#End Region

#Region "Commands"

	''' <summary>
	''' Each command's second argument is its CanExecute; Prism does not re-evaluate these on its
	''' own, so they refresh when RaiseAllDelegateCommandCanExecutes runs in
	''' NotifyPropertiesChanged.
	''' </summary>
	Public ReadOnly Property PlaySegueCommand As New Prism.Commands.DelegateCommand(AddressOf StartPlayback, Function() _CurrentStatus = StatusEnum.Stopped AndAlso Not IsBusy AndAlso SegueItems.Count > 0)
	Public ReadOnly Property StopSegueCommand As New Prism.Commands.DelegateCommand(AddressOf StopSegueAsyncByUser)
	Public ReadOnly Property StopSeguePlaybackCommand As New Prism.Commands.DelegateCommand(AddressOf StopPlaybackByUserAsync, Function() _CurrentStatus = StatusEnum.Playing)
	Public ReadOnly Property StopSegueRecordingCommand As New Prism.Commands.DelegateCommand(AddressOf StopSegueAsyncByUser, Function() _CurrentStatus = StatusEnum.Recording)
	Public ReadOnly Property StartNewVoiceLinkCommand As New Prism.Commands.DelegateCommand(AddressOf StartNewVoiceLinkAsync, Function() _Log IsNot Nothing AndAlso Not IsBusy)
	Public ReadOnly Property StartRecordingVoiceLinkCommand As New Prism.Commands.DelegateCommand(AddressOf StartNewVoiceLinkAsync, Function() _Log IsNot Nothing AndAlso Recorder IsNot Nothing AndAlso Not IsBusy)
	''' <summary>
	''' Runs the same handler as SecondaryActionCommand, but only while CanStartNextItem holds.
	''' </summary>
	Public ReadOnly Property StartNextItemCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteSecondaryAction, Function() CanStartNextItem)
	Public ReadOnly Property SaveSegueCommand As New Prism.Commands.DelegateCommand(AddressOf SaveSegueByUserAsync, Function() IsEdited AndAlso _CurrentStatus = StatusEnum.Stopped)
	Public ReadOnly Property PrimaryActionCommand As New Prism.Commands.DelegateCommand(AddressOf ExecutePrimaryAction)
	Public ReadOnly Property SecondaryActionCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteSecondaryAction)
	Public ReadOnly Property ConfirmActionCommand As New Prism.Commands.DelegateCommand(AddressOf ConfirmAction)
	Public ReadOnly Property DeclineActionCommand As New Prism.Commands.DelegateCommand(AddressOf DeclineAction)

	''' <summary>
	''' The primary button starts playback when stopped and stops the segue otherwise.
	''' </summary>
	Private Sub ExecutePrimaryAction()
		If _CurrentStatus = StatusEnum.Stopped Then
			' Re-checks PlaySegueCommand's condition because PrimaryActionCommand itself has no
			' CanExecute.
			If PlaySegueCommand.CanExecute() Then StartPlayback()
		Else
			StopSegueAsyncByUser()
		End If
	End Sub

	''' <summary>
	''' Answers the pending question (save the recording...) with yes.
	''' </summary>
	Private Sub ConfirmAction()
		' Ignored unless a question is showing, so a stray click cannot store an answer for a
		' later question.
		If Not ShowConfirmActions Then Return
		_ConfirmResult = True
		' With no semaphore created, the null-conditional leaves nothing to release.
		_ConfirmResultSemaphore?.Release()
	End Sub

	''' <summary>
	''' Answers the pending question with no.
	''' </summary>
	Private Sub DeclineAction()
		If Not ShowConfirmActions Then Return
		_ConfirmResult = False
		_ConfirmResultSemaphore?.Release()
	End Sub

#End Region

#Region "State"

	''' <summary>
	''' Raised when the user acts in the editor, so the station's log views can keep the segue on view.
	''' </summary>
	Public Event UserActive(sender As SegueEditor)

	Friend Sub UpdateUserLastActive()
		RaiseEvent UserActive(Me)
	End Sub

	''' <summary>
	''' Back to stopped, with no current, recording or pending item and no open question.
	''' </summary>
	Private Sub ClearState()
		' Playback and recording bookkeeping is reset first, so the Status change and the
		' notifications below see a consistent idle editor.
		_QaeCurrentItem = Nothing
		_QaeCurrentItemSegueItemIndex = -1
		_RecordingSegueItemIndex = -1
		_StartNextItemRequested = False
		ShowConfirmActions = False
		ConfirmActionCaption = ""
		CurrentPosition = TimeSpan.Zero
		Status = StatusEnum.Stopped
		' Status notifies only when it changes; this call refreshes the rest and the commands even
		' if the editor was already stopped.
		NotifyPropertiesChanged()
	End Sub

	Private Sub ResetSegueView()
		ResetSegueView(Nothing)
	End Sub

	''' <summary>
	''' Shows the given items, or none, with the whole segue in view.
	''' </summary>
	Private Sub ResetSegueView(newSegueItems As IEnumerable(Of SegueEditorItem))
		' Copies the input first: if it were SegueItems itself or a query over it, clearing would
		' empty it before the items are added back.
		Dim items = If(newSegueItems?.ToList(), New List(Of SegueEditorItem))
		SegueItems.Clear()
		For Each item In items
			SegueItems.Add(item)
		Next
		' Shows the whole segue from zero; with no items the total is zero and the view range
		' collapses to zero.
		SetViewTiming(TotalSegueLength, TimeSpan.Zero, TotalSegueLength)
		NotifyPropertyChanged(NameOf(TotalSegueLength))
	End Sub

	''' <summary>
	''' Playback needs a stopped, idle editor with items and a preview engine.
	''' </summary>
	Private Function CanStartPlayback() As Boolean
		' Same test as PlaySegueCommand's CanExecute, plus a preview engine being present.
		Return _CurrentStatus = StatusEnum.Stopped AndAlso Not IsBusy AndAlso SegueItems.Count > 0 AndAlso _PreviewQae IsNot Nothing
	End Function

#End Region

#Region "Private Declarations"

#End Region

#Region "Constructors"

#End Region

#Region "IDisposable"

	Private _Disposed As Boolean

	''' <summary>
	''' Stops listening to the log, the preview engine and the recorder.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		' A second call returns at once. The WithEvents fields set to Nothing below drop their
		' handlers, and Recorder is cleared through its property so bindings see the change.
		If _Disposed Then Return
		_Disposed = True
		_Log = Nothing
		_PreviewQae = Nothing
		Recorder = Nothing
		GC.SuppressFinalize(Me)
	End Sub

#End Region

#Region "IDropTarget"

	''' <summary>
	''' A drop is offered only between the two items of a segue in a log: a log item (copied with
	''' Ctrl, else moved) or a single media item.
	''' </summary>
	Public Sub DragOver(dropInfo As IDropInfo) Implements IDropTarget.DragOver
		If dropInfo Is Nothing Then Return
		' Starts as refused, so every early return leaves the drop rejected.
		dropInfo.Effects = DragDropEffects.None
		' Exactly two items are required, because the drop goes between them.
		If dropInfo.Data Is Nothing OrElse _Log Is Nothing OrElse SegueItems.Count <> 2 Then Return
		Dim targetItem As QaeLogItemViewModel = SegueItems(1).QaeLogItemViewModel
		' The second item is the drop target; an end-of-topic item cannot take a drop.
		If targetItem Is Nothing OrElse targetItem.ItemType = MyriadItemTypes.EndOfTopic Then Return

		Dim draggedLogItem As LogItem = DbCoreUIShared.GetLogItemFromObject(dropInfo.Data)
		If draggedLogItem IsNot Nothing Then
			' Dropping a log item onto itself (same reference) is refused.
			If draggedLogItem.Reference = targetItem.LogItem.Reference Then Return
			dropInfo.Effects = If((dropInfo.KeyStates And DragDropKeyStates.ControlKey) = DragDropKeyStates.ControlKey, DragDropEffects.Copy, DragDropEffects.Move)
		ElseIf TypeOf dropInfo.Data Is List(Of MediaItemViewModel) AndAlso CType(dropInfo.Data, List(Of MediaItemViewModel)).Count = 1 Then
			dropInfo.Effects = DragDropEffects.Copy
		End If
		' The insert adorner is shown only when some effect was allowed.
		If dropInfo.Effects <> DragDropEffects.None Then dropInfo.DropTargetAdorner = DropTargetAdorners.Insert
	End Sub

#End Region

#Region "Finalizers"

#End Region

#Region "Public Functions"

	''' <summary>
	''' Returns True when the editor was refilled. False means nothing changed: a precondition
	''' failed, or the same segue is already shown unchanged. readPeakFiles enables peak-file reuse
	''' and loading, and forceDisplay reloads even an identical segue.
	''' </summary>
	Public Async Function DisplaySegueAsync(logItem As LogItem, relatedItemsList As IEnumerable(Of LogItem), readPeakFiles As Boolean, forceDisplay As Boolean) As Task(Of Boolean)
		Const zaDebug As Boolean = True

		If zaDebug Then ___BRDebug.EnterMethod2(DebugMode.Debug, "")

		' Uses the list as it is when it is already a LogItems, otherwise copies it into one, so
		' IndexOfLogReference is available.
		Dim logItemList = If(TypeOf relatedItemsList Is LogItems, DirectCast(relatedItemsList, LogItems), New LogItems(relatedItemsList?.ToList))
		' These guards refuse to reload while there is no database media, or while the editor is
		' checking media, loading, recording, holding unsaved edits or saving. Playback alone does
		' not block; it is stopped further down.
		If _MyriadDatabase?.Media Is Nothing Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "No database object")
			Return False
		End If

		If CheckingMediaPresent Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "Checking Media Present")
			Return False
		End If

		If IsUpdating Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is updating")
			Return False
		End If

		If Me.Status = StatusEnum.Recording Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "currently recording")
			Return False
		End If

		If IsEdited Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is edited")
			Return False
		End If

		If _SavingNewRecordingInProgress Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is still saving new recording")
			Return False
		End If

		If _SaveSegueInProgress Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "is still saving")
			Return False
		End If

		If logItem Is Nothing Then
			If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "no logItem passed in")
			Return False
		End If

		Dim message As String = "SegueItem: " & logItem.ToString
		___BRDebug.Append(message, DebugMode.Debug)

		_ReadPeakFilesLastTime = readPeakFiles

		Dim logItemSegue As New LogItems

		' Target size of the collected list, counting the preceding item: 2 normally, 3 when the
		' item examined below qualifies.
		Dim segueItemsToFollowingCount As Int16 = 2

		If logItemList IsNot Nothing Then

			Dim currentLogItemIndex = logItemList.IndexOfLogReference(logItem.Reference)

			If currentLogItemIndex >= 0 Then
				' Skip(currentLogItemIndex).Take(1) yields the item at currentLogItemIndex itself,
				' so the chosen item's own type and status decide between 2 and 3.
				Dim nextItem = logItemList?.Skip(currentLogItemIndex).Take(1).FirstOrDefault
				If nextItem IsNot Nothing Then
					' Counts 3 for a voice-link placeholder, or for a playable item that is either
					' continuous-chained or of a playable type other than an advertisement.
					If nextItem.IsVoiceLinkPlaceholder OrElse
					   (nextItem.ItemStatus = LogItemStatusEnum.Playable AndAlso
						(nextItem.ChainType = LogItemChainTypeEnum.Continuous OrElse
						 (MediaEngCoreShared.IsMyriadTypePlayable(nextItem.EffectiveItemType, True) AndAlso Not nextItem.EffectiveItemType = MyriadItemTypes.Advertisement))) Then segueItemsToFollowingCount = 3
				End If

				Dim segueItemsBeforeCurrent As New List(Of LogItem)

				'get all the items before the current item that occur at the end of the segue
				'usually has to be a category, start link, musiclink or promo at end of previous segue
				For segueItemsBeforeCurrentIndex = currentLogItemIndex - 1 To 0 Step -1
					' Walks back from the item just before the chosen one and keeps only the first
					' that qualifies. Categories, adverts and unset types are passed over; songs
					' need a media id and a status other than scheduled; start links must be
					' neither placeholders nor scheduled; external devices and signals are taken
					' as they are; any other non-scheduled item is taken.
					Dim segueItemList = logItemList(segueItemsBeforeCurrentIndex)
					'ignore scheduled voicetrack placeholrders and voicelink placeholders
					Select Case segueItemList.EffectiveItemType
						Case MyriadItemTypes.NotSet
							'skip
						Case MyriadItemTypes.Category
							'skip
						Case MyriadItemTypes.Advertisement
							'skip
						Case MyriadItemTypes.Song
							If segueItemList.MediaId > 0 And segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
						Case MyriadItemTypes.StartLink
							If Not segueItemList.IsVoiceLinkPlaceholder AndAlso segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
						Case MyriadItemTypes.ExternalDevice, MyriadItemTypes.ExternalSignal
							segueItemsBeforeCurrent.Add(segueItemList)
							Exit For
						Case Else
							If segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
								Exit For
							End If
					End Select
				Next

				' Then walks forward from the chosen item itself, adding qualifying items until
				' the list holds segueItemsToFollowingCount. Example: a preceding song is found,
				' and the chosen voice track makes 2; if the target is 3, the next non-scheduled
				' song makes 3. Here external devices and signals are skipped rather than taken.
				For segueItemsAfterCurrentIndex = currentLogItemIndex To logItemList.Count - 1
					Dim segueItemList = logItemList(segueItemsAfterCurrentIndex)
					Select Case segueItemList.EffectiveItemType
						Case MyriadItemTypes.NotSet
							'skip
						Case MyriadItemTypes.Category
							'skip
						Case MyriadItemTypes.ExternalSignal
							'skip
						Case MyriadItemTypes.Song
							If segueItemList.MediaId > 0 And segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
						Case MyriadItemTypes.StartLink
							If Not segueItemList.IsVoiceLinkPlaceholder AndAlso segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
						Case MyriadItemTypes.ExternalDevice, MyriadItemTypes.ExternalSignal
							'skip
						Case Else
							If segueItemList.ItemStatus <> LogItemStatusEnum.Scheduled Then
								segueItemsBeforeCurrent.Add(segueItemList)
							End If
					End Select

					If segueItemsBeforeCurrent.Count >= segueItemsToFollowingCount Then
						'we have all the items
						Exit For
					End If
				Next

				' The items go into logItemSegue in log order: the preceding item first, then the
				' chosen item and those after it.
				logItemSegue.AddRange((From segueListItem As LogItem In segueItemsBeforeCurrent Select segueListItem).ToList)

				For Each segueItem In logItemSegue
					'remove trim from anything coming before us
					segueItem.AutoTrimMode = segueItem.AutoTrimMode And (Not LogItem.AutoTrimModeEnum.Trim)
					segueItem.AutoTrimPlayRate = 1

					Select Case segueItem.ItemType
						Case MyriadItemTypes.VoiceTrack
							' Voice tracks that have notes but arrived without them are re-read
							' from the log with their notes; if that read returns Nothing, the
							' empty notes stay.
							If segueItem.HasNotes AndAlso segueItem.Notes.Count = 0 Then
								'need to load in the vt notes
								Dim vtLogItem = _Log.ReadItem(segueItem.Reference, LogItemAdditionalInfoEnum.Notes)
								If vtLogItem IsNot Nothing Then
									segueItem.Notes = vtLogItem.Notes
								End If
							End If
					End Select
				Next

			End If
		End If

		' Without forceDisplay, an identical segue is left alone. It is identical when the count
		' matches and, at each position, both ItemSequence and LastModifiedDateTime match; any
		' difference reloads.
		If forceDisplay = False And
		   SegueItems.Count > 0 Then
			'same segue?
			Dim isValid = True
			With SegueItems
				If .Count <> logItemSegue.Count Then
					isValid = False
				Else
					For I As Int32 = 0 To .Count - 1
						With .Item(I).LogItem
							If Not .ItemSequence.Equals(logItemSegue.Item(I).ItemSequence) Then
								isValid = False
								Exit For
							End If
							If .LastModifiedDateTime <> logItemSegue.Item(I).LastModifiedDateTime Then
								isValid = False
								Exit For
							End If
						End With
					Next
				End If
			End With
			If isValid Then
				If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "same as current segue")
				Return False
			End If
		End If

		' Set before the first await so that IsBusy and the IsUpdating guard hold for the whole
		' load; only the final dispatcher callback clears it.
		IsUpdating = True

		' Before the items are cleared, snapshots each current item's peak file, keyed by that
		' item's hash code; a new item reuses a peak file only when its GetHashCode matches one of
		' these.
		Dim peakFileList = (From logItemViewModelItem In SegueItems Select PeakFile = logItemViewModelItem.PeakFile, PeakFileHashCode = logItemViewModelItem.GetHashCode).ToList

		' A playing segue is stopped, with the save prompt, before its items are replaced.
		Select Case Me.Status
			Case StatusEnum.Recording
				Await Me.StopRecordingAsync
			Case StatusEnum.Playing
				Await Me.StopPlaybackPromptSaveAsync
		End Select
		' Clears the state, then empties the list on the UI thread so bound views drop the old
		' items before the new ones are built.
		ClearState()

		Await Application.Current.Dispatcher.InvokeAsync(AddressOf ResetSegueView)

		' Defaults for the new segue; the item loop below may set IsVoiceTrackItem,
		' IsTimingEditable and HasAtLeastOneSplitVt.
		IsEdited = False
		IsVoiceTrackItem = False
		IsSplitVoiceTrack = False
		IsTimingEditable = True
		HasAtLeastOneSplitVt = False

		Dim maybeNeedToLoadPeakFileItem = False
		Dim needToScanPeakFiles As Boolean = False

		Dim newSegueItemList As List(Of SegueEditorItem) = New List(Of SegueEditorItem)

		' Read at most once per call, on the first song link missing its media item, and reused
		' for any later ones.
		Dim splitGroups As List(Of SplitGroup) = Nothing

		'create segue items for all of our results
		For logItemIndex As Int32 = 0 To logItemSegue.Count - 1
			Dim logItem2 = logItemSegue.Item(logItemIndex)

			Dim logItemView = PlayoutCoreShared.GetNewViewItem(_MyriadDatabase, _Log?.MyriadItemTypeDetailsDictionary, logItem2, _AttributesStationId)

			Dim segueItem As SegueEditorItem = New SegueEditorItem(logItemView)

			segueItem.IndexInSegue = logItemIndex

			If TypeOf _MyriadDatabase Is MyriadDatabase Then
				' A song link without a media item gets the song of the split group with the same
				' media id; with no group or no song it stays without media.
				If segueItem.LogItem.ItemType = MyriadItemTypes.SongLink AndAlso segueItem.LogItem.MediaItem Is Nothing Then
					'need to fetch the media item
					If splitGroups Is Nothing Then splitGroups = Await _MyriadDatabase.ReadSplitGroupsAsync(_StationId, False)
					Dim mySplitGroup = (From splitGroup In splitGroups Where splitGroup.MediaId = segueItem.LogItem.MediaId).FirstOrDefault
					If mySplitGroup IsNot Nothing AndAlso mySplitGroup.MediaId > 0 Then
						Dim song = (Await _MyriadDatabase.MediaBasic.ReadItemAsync(mySplitGroup.MediaId))?.Result
						If song IsNot Nothing Then
							segueItem.LogItem.MediaItem = song
							segueItem.DisplayLength = ModGeneral.Max(song.TotalLength, TimeSpan.MinValue)
						End If
					End If
				End If
			End If

			If segueItem.LogItem.ItemType = MyriadItemTypes.VoiceTrack Then IsVoiceTrackItem = True

			If segueItem.LogItem.IsVoiceLinkPlaceholder Then

				If segueItem.LogItem.ItemStatus = LogItemStatusEnum.Scheduled Then
					' A scheduled placeholder shows its planned duration when it has one; OrElse
					' False turns a Nothing parameter set into False.
					If segueItem.VoiceTrackPlaceholderParams?.HasDuration OrElse False Then segueItem.DisplayLength = segueItem.VoiceTrackPlaceholderParams.Duration
				End If

				If segueItem.VoiceTrackPlaceholderParams IsNot Nothing AndAlso segueItem.VoiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Enabled Then
					' The station list is read only while none is held; later loads reuse it and
					' only clear each station's voice-track details.
					If MultiStationVtStations Is Nothing Then
						Dim externalReference = _Log.StationSettings.Split.ExternalReference
						Dim multiStationStationList = Await _MyriadDatabase.ReadMultiStationVtEnabledSplitStationsAsync(externalReference)
						' On failure a warning is shown and the list stays unloaded. Otherwise the
						' list is rebuilt when its station ids differ from the current ones or
						' there is none, and its first station becomes selected.
						If multiStationStationList?.FailOrExceptionMessage > "" Then
							MessageBox.Show(multiStationStationList.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
						Else
							Dim stationList As List(Of StationInfo) = multiStationStationList?.Result

							Dim needUpdate As Boolean = False

							'compare because don't know whether anything has changed
							If HasItems(MultiStationVtStations) Then
								Dim currentStations As List(Of Int32) = (From station In MultiStationVtStations Select station.StationInfo.Model.StationId).ToList
								Dim possibleStations As List(Of Int32) = (From station In stationList Select station.StationId).ToList
								Dim interect As List(Of Int32) = currentStations.Intersect(possibleStations).ToList
								' The sets are equal when the intersection is as long as both
								' lists: {1,2} against {2,1} gives 2, 2 and 2, so no update; {1,2}
								' against {1,2,3} gives 2, 2 and 3, so the list is rebuilt.
								If interect.Count <> currentStations.Count OrElse interect.Count <> possibleStations.Count Then
									needUpdate = True
								End If
							Else
								needUpdate = True
							End If

							If needUpdate Then
								Dim multiStationStationList2 As New List(Of MultiStationVtStationItem)
								For Each station In stationList
									Dim newStationInfoView = New StationInfoViewModel(station)
									newStationInfoView.StationLogoFilename = _MyriadDatabase.GetStationLogoFilename(station.StationId)
									If newStationInfoView IsNot Nothing Then
										' A station without a logo file is given Nothing as its
										' logo filename.
										If Not newStationInfoView.HasStationLogo Then newStationInfoView.StationLogoFilename = Nothing
										Dim newStation = New MultiStationVtStationItem With {.StationInfo = newStationInfoView}
										multiStationStationList2.Add(newStation)
									End If
								Next
								MultiStationVtStations = multiStationStationList2
								SelectedMultiStationVtStation = multiStationStationList2?.FirstOrDefault
							End If
						End If
					Else
						'reset our info
						For Each station In MultiStationVtStations
							station.VtSharedWithStations = Nothing
							station.VtSharedReference = Nothing
							station.VoiceTrackMediaId = Nothing
							station.HasVoiceTrackWithLength = False
						Next
					End If

					segueItem.PerStationMediaListItem = Nothing

					If segueItem.LogItem.MediaId > 0 AndAlso MultiStationVtStations IsNot Nothing Then
						' Reads the placeholder's media; if that finds nothing, a zero-length
						' voice-track media item with the placeholder's title is used, so
						' per-station lookups still have an item.
						segueItem.PerStationMediaListItem = _MyriadDatabase.Media.ReadEntireItem(segueItem.LogItem.MediaId, True)
						If segueItem.PerStationMediaListItem Is Nothing Then segueItem.PerStationMediaListItem = New MediaItem(segueItem.LogItem.MediaId, segueItem.VoiceTrackPlaceholderParams.ItemTitle, TimeSpan.Zero) With {.ContentType = MediaContentTypesEnum.VoiceTrack}

						Dim VtSharedStationList As New List(Of Int32)
						' Records each station's voice-track media id and whether it has length;
						' stations whose voice track has length go into VtSharedStationList.
						For Each station In MultiStationVtStations
							Dim mediaItem = segueItem.GetPerStationMediaItem(station.StationInfo.Model.StationId)
							If mediaItem IsNot Nothing Then
								station.VoiceTrackMediaId = mediaItem.MediaId
								station.HasVoiceTrackWithLength = mediaItem.HasLength
								If mediaItem.HasLength Then
									VtSharedStationList.Add(station.StationInfo.Model.StationId)
								End If
							End If
						Next

						Dim vtSharedReferenceCount As Int32 = 1
						' Stations sharing one voice-track media id get the same letter reference,
						' handed out in order as new matches are found.
						For Each station In MultiStationVtStations
							station.VtSharedWithStations = Nothing
							station.VtSharedReference = Nothing
							Dim vtMediaId = station.VoiceTrackMediaId
							If vtMediaId IsNot Nothing AndAlso vtMediaId > 0 Then

								Dim sharedList As List(Of StationInfoViewModel) = Nothing
								For Each compareStation In MultiStationVtStations
									If station IsNot compareStation Then
										Dim compareMediaId = compareStation.VoiceTrackMediaId
										Dim matches = compareMediaId = vtMediaId

										If matches Then
											If sharedList Is Nothing Then sharedList = New List(Of StationInfoViewModel)
											sharedList.Add(compareStation.StationInfo)
											If String.IsNullOrWhiteSpace(compareStation.VtSharedReference) Then
												'need to assign new one
												Dim vtSharedReference As String
												' References run A to Z for counts 1 to 26, then use
												' two letters: 27 gives a first letter of (26 \ 26)
												' = 1 and a second of (26 Mod 26) + 1 = 1, so AA; 52
												' gives AZ; 53 gives BA.
												If vtSharedReferenceCount <= 26 Then
													vtSharedReference = Chr(64 + vtSharedReferenceCount)
												Else
													Dim firstLetterCount As Int32 = (vtSharedReferenceCount - 1) \ 26
													'% 26 = the number of times to add 1 to account for the second letter
													Dim secondLetterCount As Int32 = ((vtSharedReferenceCount - 1) Mod 26) + 1
													vtSharedReference = Chr(64 + firstLetterCount) & Chr(64 + secondLetterCount)
												End If
												compareStation.VtSharedReference = vtSharedReference
												vtSharedReferenceCount += 1
											End If
											' The station takes its match's reference, so both
											' show the same letter.
											station.VtSharedReference = compareStation.VtSharedReference
										End If

									End If
								Next

								If sharedList IsNot Nothing Then
									station.VtSharedWithStations = sharedList
								End If

							End If
						Next

						'and update the selected station
						If SelectedMultiStationVtStation IsNot Nothing Then
							Dim selectedStationId = SelectedMultiStationVtStation.StationInfo.Model.StationId
							Dim mediaItem = segueItem.GetPerStationMediaItem(selectedStationId)
							If mediaItem IsNot Nothing Then
								segueItem.LogItem.MediaItem = mediaItem
								SelectedMultiStationVtStation.VoiceTrackMediaId = mediaItem.MediaId
								SelectedMultiStationVtStation.HasVoiceTrackWithLength = mediaItem.HasLength
							End If

							' Timing is editable when no station has a voice track with length, or
							' when the only one belongs to the selected station; with two or more
							' it is locked. Any voice track with length sets HasAtLeastOneSplitVt.
							If VtSharedStationList.Count = 0 Then
								IsTimingEditable = True
							ElseIf VtSharedStationList.Count = 1 Then
								If VtSharedStationList.Contains(selectedStationId) Then
									'this one - can be edited. Need to sync?
									IsTimingEditable = True
								Else
									'This one - does not have a length. Must sync
									IsTimingEditable = False
								End If
								HasAtLeastOneSplitVt = True
							Else
								HasAtLeastOneSplitVt = True
								IsTimingEditable = False
							End If

						Else
							' With no station selected, timing stays editable.
							IsTimingEditable = True
						End If
					End If

					' Placeholders never show editable volume points.
					segueItem.ShowEditableVolumePoints = False
				End If
			End If

			If segueItem.LogItem.MediaItem IsNot Nothing Then
				Select Case segueItem.LogItem.MediaItem.ContentType
					' For these content types the media actually to play is resolved for the
					' station and the estimated start time. When that media has length, the log
					' item is refilled from it, which sets the display length and the originals;
					' volume points are cleared unless the user edited some.
					Case MediaContentTypesEnum.ExternalLink, MediaContentTypesEnum.Song, MediaContentTypesEnum.VoiceTrack
						'need to check in these cases whether we have any peak files

						Dim actualMedia = MediaEngCoreShared.ResolveActualMediaToPlay(segueItem.LogItem.MediaItem, StationId, AttributesStationId, segueItem.LogItem.EstimatedStartDateTimeUtc, segueItem.LogItem.Reference)
						If actualMedia.ItemToPlay IsNot Nothing Then
							If actualMedia.ItemToPlay.HasLength Then
								If MyriadLog.FillLogItemFromMediaItem(segueItem.LogItem, actualMedia.ItemToPlay, actualMedia.ItemToPlay.ItemType,
																	   MyriadLog.FillLogItemChainTypeEnum.MediaBased, Nothing, StationId, StationId) Then

									segueItem.DisplayLength = segueItem.LogItem.TotalLength
									If Not segueItem.HasAnyEditedVolumeInstructionPoints Then
										segueItem.LogItem.VolumePoints.Clear()
										segueItem.ClearVolumeInstructions()
									End If
									segueItem.UpdateWaveFormDisplayScaleFactor()
									segueItem.UpdateOriginalsFromLogItem()
								End If
							End If
						End If
				End Select

				' In remote mode the premaster's sync state is checked; the result does not change
				' how the load continues.
				If _RemoteMode Then
					'check to see if the premaster is there?
					Dim syncList As New List(Of MyriadDatabaseBase.SyncMediaItemsStruct) From {
						New MyriadDatabaseBase.SyncMediaItemsStruct(segueItem.LogItem.MediaItem, MyriadDatabaseBase.SyncMediaItemsStruct.SyncTypeEnum.Premaster)}
					If Not Await _MyriadDatabase.CheckMediaItemsSyncedAsync(syncList) Then
						'This item will be being sync'd in the check items process
					End If
				End If

				'check to see if we have any markers to make up
				segueItem.LogItem.MediaItem.CreateMarkersFromTiming()

				Dim peakFileToUse As PeakFile
				' Peak files are considered only when readPeakFiles is set and the media content
				' exists; any match from the snapshot is passed to SegueItemNeedsPeakFile.
				If readPeakFiles And segueItem.LogItem.MediaItem.ContentExists = ContentExistsEnum.Exists Then
					peakFileToUse = (From peakFileItem1 In peakFileList Where peakFileItem1.PeakFileHashCode = segueItem.GetHashCode Select peakFileItem1.PeakFile).FirstOrDefault
					If SegueItemNeedsPeakFile(segueItem, peakFileToUse) = True Then
						'need to fetch the peak file
						maybeNeedToLoadPeakFileItem = True
					End If
					If segueItem.PeakFileScanNeeded Then
						needToScanPeakFiles = True
					End If
				End If
			End If

			' Only the second item, when it is sweepable, has a chain type and is playable, offers
			' the chain-type button.
			If logItemIndex = 1 And MyriadMediaEngineCore6.MediaEngCoreShared.IsMyriadTypeSweepable(segueItem.QaeLogItemViewModel.ItemType) And
				segueItem.QaeLogItemViewModel.HasChainType And
			   segueItem.LogItem.ItemStatus = LogItemStatusEnum.Playable Then
				segueItem.ShowCanChangeChainTypeButton = True
			End If
			newSegueItemList.Add(segueItem)
		Next
		' IsSplitVoiceTrack follows the second item's placeholder mode; with fewer than two items
		' it keeps the False set above.
		If newSegueItemList.Count >= 2 Then
			If newSegueItemList(1).VoiceTrackPlaceholderParams IsNot Nothing AndAlso newSegueItemList(1).VoiceTrackPlaceholderParams.MultiStationMode = VtPlaceholderMultiStationModeEnum.Enabled Then
				IsSplitVoiceTrack = True
			Else
				IsSplitVoiceTrack = False
			End If
		End If
		' Timings are computed on the new list before it is shown.
		Await UpdateSegueItemTimingsAsync(newSegueItemList)

		If maybeNeedToLoadPeakFileItem Then
			' Stopping and then starting the timer restarts its 500 ms interval.
			_LoadPeakFilesTimer.Stop()
			_LoadPeakFilesTimer.Start()
		End If

		Me.PeakFileScanNeeded = needToScanPeakFiles

		' Replaces SegueItems with the new list and shows the whole segue from zero.
		ResetSegueView(newSegueItemList)

		' Queued on the dispatcher, so these notifications, the notes update and StatusChanged run
		' after the work already queued, and IsUpdating turns False only then.
		Await Application.Current.Dispatcher.InvokeAsync(Sub()
															 'add this to our dispatch queue straight away. That way, the load peak thread processing won't start before it ;-)
															 'that's why we need to make sure updating = true to start with.... otherwise it looks like the update has finished with after the first item has been added
															 'let other things be processed - specifically loading the peak file.... 

															 NotifyPropertyChanged(NameOf(HasEdits))
															 NotifyPropertyChanged(NameOf(IsDeletable))

															 UpdateNotesDisplay()

															 RaiseEvent StatusChanged(Me, Status)

															 IsUpdating = False
														 End Sub)

		If zaDebug Then ___BRDebug.ExitMethod2(DebugMode.Debug, "")

		' True tells the caller the editor now shows the new segue.
		Return True

	End Function


#End Region

#Region "Public Properties"

#End Region

#Region "Private Functions"

#End Region

#Region "Private Properties"

#End Region

#Region "Events handlers"

#End Region

End Class

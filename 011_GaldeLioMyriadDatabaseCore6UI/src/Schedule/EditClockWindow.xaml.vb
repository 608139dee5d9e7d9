' Backs a WPF window for editing a schedule clock: it holds the clock being edited, the station
' and database context, feature switches and the song and link category settings shown in
' weighting charts. Each property raises PropertyChanged only when its value actually changes, so
' bindings and dependent flags refresh without redundant events. Assigning Clock is the central
' step: it moves the settings listener to the new clock, re-queries the commands, updates the
' title and clears the edited state. Edits raised by the clock then set IsEdited. The reset
' command replaces the clock with a stored or new copy and reloads the display.
Imports System.Windows.Controls.Primitives
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Collections.ObjectModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Events
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6.Collections
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6.Rotations
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports System.Windows
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rotations
Imports GaldeLio.Publishing6
Imports Telerik.Windows.Controls.Chart
Imports GaldeLio.HardCoreClient6
Imports Telerik.Windows
Imports Telerik.Windows.Controls.Navigation
Imports CsvHelper
Imports System.Device.Location
Imports C = System.Windows.FrameworkElement
Imports System.Net.Http
Imports System.Windows.Markup
Imports System.Xaml
Imports System.Runtime.CompilerServices
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Constraints
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Scheduling
Imports GaldeLio.MyriadCore6.Scheduling.LogItemChains
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Schedule.LogItemChains
Imports GaldeLio.Publishing6.Simulcast
Imports Telerik.Windows.Data
Imports Prism.Commands
Imports GaldeLio.MyriadMediaEngineCore6.UI.Publishing
Imports Category = GaldeLio.MyriadDatabaseCore6.Schedule.Category

#Disable Warning IDE1006 ' Naming Styles

Namespace Schedule
Partial Public Class EditClockWindow
	Inherits Window
	Implements INotifyPropertyChanged, GongSolutions.Wpf.DragDrop.IDragSource, GongSolutions.Wpf.DragDrop.IDropTarget

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' Raises PropertyChanged for the given name; the setters below call it with NameOf so bindings
	''' refresh, and some also name derived properties that depend on the changed field.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	Private _Flags As EnableClockSettingsFlags
	Private _AppCallback As IAppCallback
	Private _MyriadDatabase As MyriadDatabase
	Private _DirectoryDatabase As DirectoryDatabase
	Private _CurrentUser As MyriadUser
	Private _Station As StationInfo
	Private _AttributesStationId As Integer
	Private ReadOnly _StationAttributes As List(Of MyriadMediaEngineCore6.StationAttribute)
	Private _VirtualCategoriesEnabled As Boolean
	Private _ShowSimulcastOptions As Boolean
	Private _StationSettings As StationSettings
	Private _StationEnabler As StationEnablerCodeInfo
	Private _SchedulePlusFeaturesEnabled As Boolean
	Private _ListenerRequestsFeatureEnabled As Boolean
	Private _HasEnergys As Boolean
	Private _HasTempos As Boolean
	Private _HasTextures As Boolean
	Private _HasMoods As Boolean
	Private _HasBurnouts As Boolean
	Private _StoreClockInDatabase As Boolean
	''' <summary>
	''' Declared WithEvents so the Handles clauses below follow whichever clock object is currently
	''' assigned to this field.
	''' </summary>
	Private WithEvents _Clock As MyriadDatabaseCore6.Schedule.Clock
	Private _IsEdited As Boolean
	''' <summary>
	''' Song and link category settings are kept in separate collections because each feeds its own
	''' chart series and its own station-rules criteria table in UpdateCategoryWeightingsDisplay.
	''' </summary>
	Private _SongCategorySettings As New ObservableCollection(Of CategorySettings)
	Private _LinkCategorySettings As New ObservableCollection(Of CategorySettings)
	Private _DefaultChainType As LogItemChainTypeEnum

	Private _SplitGroups As List(Of SplitGroup)
	''' <summary>
	''' Command objects are built as field initialisers, so they exist before Clock is assigned; the
	''' Clock setter relies on that when it raises CanExecuteChanged.
	''' </summary>
	Private _ZeroWeightingsCommand As New DelegateCommand(Of List(Of AttributeWeighting))(AddressOf ExecuteZeroWeightings, AddressOf CanExecuteZeroWeightings)
	Private _ResetSettingsCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteResetSettings, AddressOf CanExecuteResetSettings)

	Private _NameIsReadOnly As Boolean
	Private _DisplayLoaded As Boolean
	Private _IsDialogMode As Boolean

	Private WithEvents _ClockItemViews As ObservableCollection(Of ClockItemViewModel)

	Private Const CLIPBOARD_CLOCKITEMS_TYPE As String = "ClockLogItems"
	Private _RequestUpdateStartTimesCTS As CancellationTokenSource
	Private _AdvancedClockDuration As TimeSpan
	Private _AllItemsTree As FilterTreeRoot
	Private _RemoveClockItemCommand As New DelegateCommand(Of ClockItemViewModel)(AddressOf ExecuteRemoveClockItem, AddressOf CanExecuteRemoveClockItem)
	Private _ChangeClockItemChainTypeCommand As New DelegateCommand(Of ClockItemViewModel)(AddressOf ExecuteChangeClockItemChainType, AddressOf CanExecuteChangeClockItemChainType)
	Private _EditClockItemCommand As New DelegateCommand(Of ClockItemViewModel)(AddressOf ExecuteEditClockItemAsync, AddressOf CanExecuteEditClockItem)
	Private _AllUsers As List(Of Contact)
	Private _SelectedPresenters As ObservableCollection(Of Contact)
	Private _AllStationRules As List(Of StationRulesInformation)
	Private _UsePerClockRules As Boolean
	Private _StationRulesReference As Integer
	Private _SelectedStationRules As StationRules
	Private _RefreshStationRulesCommand As New Prism.Commands.DelegateCommand(AddressOf RefreshStationRules)
	Private _EditSelectedStationRulesCommand As New Prism.Commands.DelegateCommand(AddressOf EditSelectedStationRules, AddressOf CanEditSelectedStationRules)
	Private _CreateNewStationRulesCommand As New Prism.Commands.DelegateCommand(AddressOf CreateNewStationRules, AddressOf CanCreateNewStationRules)
	Private _EditRulesCommand As New DelegateCommand(Of CategorySettings)(AddressOf ExecuteEditRulesAsync, AddressOf CanExecuteEditRules)
	Private _AUSCts As CancellationTokenSource

#Region "Controls"

#End Region

#Region "Properties"

	Public Property Flags As EnableClockSettingsFlags
		Get
			Return _Flags
		End Get
		Private Set(value As EnableClockSettingsFlags)
			' Flags drives several Show* properties, so each of them is renamed here to make
			' visibility bindings re-evaluate together whenever the flags change.
			If Not _Flags.Equals(value) Then
				_Flags = value
				NotifyPropertyChanged(NameOf(Flags))
				NotifyPropertyChanged(NameOf(ShowGeneralSettings))
				NotifyPropertyChanged(NameOf(ShowLinkCategories))
				NotifyPropertyChanged(NameOf(ShowLogUseOptions))
				NotifyPropertyChanged(NameOf(ShowMinutage))
				NotifyPropertyChanged(NameOf(ShowName))
				NotifyPropertyChanged(NameOf(ShowSongCategories))
				NotifyPropertyChanged(NameOf(ShowLinkCategories))
				NotifyPropertyChanged(NameOf(ShowStartAndFinishItem))
			End If
		End Set
	End Property

	Public Property MyriadDatabase As MyriadDatabase
		Get
			Return _MyriadDatabase
		End Get
		Set
			' When the field is still Nothing the value is stored and announced even if it is also
			' Nothing; otherwise Equals decides whether anything changed.
			If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
				_MyriadDatabase = value
				NotifyPropertyChanged(NameOf(MyriadDatabase))
			End If
		End Set
	End Property

	Public Property CurrentUser As MyriadUser
		Get
			Return _CurrentUser
		End Get
		Set
			If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
				_CurrentUser = value
				NotifyPropertyChanged(NameOf(CurrentUser))
			End If
		End Set
	End Property

	Public ReadOnly Property Station As StationInfo
		Get
			Return _Station
		End Get
	End Property


	Public Property AttributesStationId As Integer
		Get
			Return _AttributesStationId
		End Get
		Private Set(value As Integer)
			If Not _AttributesStationId.Equals(value) Then
				_AttributesStationId = value
				NotifyPropertyChanged(NameOf(AttributesStationId))
			End If
		End Set
	End Property


	Public Property StationSettings As StationSettings
		Get
			Return _StationSettings
		End Get
		Set(value As StationSettings)
			If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(value) Then
				_StationSettings = value
				' Both derived switches are computed from SchedulePlusFeaturesEnabled at the
				' moment the settings are assigned, so that flag must be set first; changing it
				' afterwards does not recompute them. A missing Scheduling or LogImport section
				' yields Nothing instead of throwing.
				_VirtualCategoriesEnabled = If(SchedulePlusFeaturesEnabled, _StationSettings?.Scheduling?.EnableVirtualCategories, False)
				_ShowSimulcastOptions = If(SchedulePlusFeaturesEnabled, _StationSettings?.LogImport?.EnableSimulcastLogImport, False)
				NotifyPropertyChanged(NameOf(StationSettings))
			End If
		End Set
	End Property

	Public Property StationEnabler As StationEnablerCodeInfo
		Get
			Return _StationEnabler
		End Get
		Set(value As StationEnablerCodeInfo)

			If _StationEnabler Is Nothing OrElse Not _StationEnabler.Equals(value) Then
				_StationEnabler = value
				' Listener requests follow the enabler: with no enabler the feature is switched
				' off, otherwise it takes the enabler's own value.
				ListenerRequestsFeatureEnabled = If(_StationEnabler IsNot Nothing, _StationEnabler.ListenerRequests, False)
				NotifyPropertyChanged(NameOf(StationEnabler))
			End If
		End Set
	End Property

	Public Property SchedulePlusFeaturesEnabled As Boolean
		Get
			Return _SchedulePlusFeaturesEnabled
		End Get
		Set
			If Not _SchedulePlusFeaturesEnabled.Equals(Value) Then
				_SchedulePlusFeaturesEnabled = Value
				NotifyPropertyChanged(NameOf(SchedulePlusFeaturesEnabled))
			End If
		End Set
	End Property

	Public Property ListenerRequestsFeatureEnabled As Boolean
		Get
			Return _ListenerRequestsFeatureEnabled
		End Get
		Set
			If Not _ListenerRequestsFeatureEnabled.Equals(Value) Then
				_ListenerRequestsFeatureEnabled = Value
				NotifyPropertyChanged(NameOf(ListenerRequestsFeatureEnabled))
			End If
		End Set
	End Property


	Public Property HasEnergys As Boolean
		Get
			Return _HasEnergys
		End Get
		Set
			If Not _HasEnergys.Equals(Value) Then
				_HasEnergys = Value
				NotifyPropertyChanged(NameOf(HasEnergys))
			End If
		End Set
	End Property

	Public Property HasTempos As Boolean
		Get
			Return _HasTempos
		End Get
		Set
			If Not _HasTempos.Equals(Value) Then
				_HasTempos = Value
				NotifyPropertyChanged(NameOf(HasTempos))
			End If
		End Set
	End Property

	Public Property HasTextures As Boolean
		Get
			Return _HasTextures
		End Get
		Set
			If Not _HasTextures.Equals(Value) Then
				_HasTextures = Value
				NotifyPropertyChanged(NameOf(HasTextures))
			End If
		End Set
	End Property

	Public Property HasMoods As Boolean
		Get
			Return _HasMoods
		End Get
		Set
			If Not _HasMoods.Equals(Value) Then
				_HasMoods = Value
				NotifyPropertyChanged(NameOf(HasMoods))
			End If
		End Set
	End Property

	Public Property HasBurnouts As Boolean
		Get
			Return _HasBurnouts
		End Get
		Set
			If Not _HasBurnouts.Equals(Value) Then
				_HasBurnouts = Value
				NotifyPropertyChanged(NameOf(HasBurnouts))
			End If
		End Set
	End Property


	Public Property StoreClockInDatabase As Boolean
		Get
			Return _StoreClockInDatabase
		End Get
		Set
			If Not _StoreClockInDatabase.Equals(Value) Then
				_StoreClockInDatabase = Value
				NotifyPropertyChanged(NameOf(StoreClockInDatabase))
			End If
		End Set
	End Property

	Public Property Clock As MyriadDatabaseCore6.Schedule.Clock
		Get
			Return _Clock
		End Get
		Private Set(value As MyriadDatabaseCore6.Schedule.Clock)
			' Swapping clocks is a multi-step sequence whose order matters: detach from the old
			' settings, store, refresh commands and bindings, attach to the new settings, then
			' reset the edited and loaded state.
			If _Clock Is Nothing OrElse Not _Clock.Equals(value) Then
				' The handler is removed from the outgoing clock's settings first so edits to a
				' clock no longer shown cannot switch tabs in this window.
				If _Clock?.Settings IsNot Nothing Then
					RemoveHandler _Clock.Settings.PropertyChanged, AddressOf ClockSettingsPropertyChanged
				End If

				_Clock = value

				' The command fields are created with the window, before Clock is first assigned.
				ResetSettingsCommand.RaiseCanExecuteChanged()
				ZeroWeightingsCommand.RaiseCanExecuteChanged()
				SelectClockTypeCommand.RaiseCanExecuteChanged()
				EditRulesCommand.RaiseCanExecuteChanged()
				NotifyPropertyChanged(NameOf(Clock))

				' A clock without Settings gets no listener, so the link-interval tab switch
				' simply never happens for it.
				If _Clock?.Settings IsNot Nothing Then
					AddHandler _Clock.Settings.PropertyChanged, AddressOf ClockSettingsPropertyChanged
				End If

				' The title is updated here because a clock swap does not raise a ClockName change
				' through _Clock_PropertyChanged.
				UpdateWindowTitle()

				' A freshly assigned clock starts unedited, and _DisplayLoaded is cleared so the
				' next load rebuilds the display for this clock instead of keeping the previous
				' one.
				IsEdited = False
				_DisplayLoaded = False
			End If
		End Set
	End Property

	''' <summary>
	''' Any clock property change marks the window edited; a name change also refreshes the title
	''' first.
	''' </summary>
	Private Sub _Clock_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Clock.PropertyChanged
		If e.PropertyName = NameOf(MyriadDatabaseCore6.Schedule.Clock.ClockName) Then
			UpdateWindowTitle()
		End If
		IsEdited = True
	End Sub

	''' <summary>
	''' Changes inside the clock's settings count as edits as well, so the edited flag covers both
	''' the clock and its settings.
	''' </summary>
	Private Sub _Clock_SettingsChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Clock.SettingsChanged
		IsEdited = True
	End Sub

	Public Property IsEdited As Boolean
		Get
			Return _IsEdited
		End Get
		Set
			If Not _IsEdited.Equals(Value) Then
				_IsEdited = Value
				NotifyPropertyChanged(NameOf(IsEdited))
			End If
		End Set
	End Property

	Private Sub ClockSettingsPropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
		If e.PropertyName = NameOf(Clock.Settings.UseAutoAddLinkInterval) Then
			' When automatic link intervals are turned off while the link goals tab is open, the
			' tab is no longer relevant, so the selection moves to song goals.
			If Not Clock.Settings.UseAutoAddLinkInterval AndAlso MainTabControl.SelectedItem Is LinkGoalsTabItem Then
				MainTabControl.SelectedItem = SongGoalsTabItem
			End If
		End If
	End Sub

	Public ReadOnly Property SongCategorySettings As ObservableCollection(Of CategorySettings)
		Get
			Return _SongCategorySettings
		End Get
	End Property

	Public ReadOnly Property LinkCategorySettings As ObservableCollection(Of CategorySettings)
		Get
			Return _LinkCategorySettings
		End Get
	End Property

	''' <summary>
	''' Rebuilds both pie-style series from scratch: each category setting refreshes its own data
	''' point, and only points with a positive Y are plotted. Nothing is drawn until _ClockItemViews
	''' exists.
	''' </summary>
	Private Sub UpdateCategoryWeightingsDisplay()

		' Update the display for the DataPoint Y Values.
		If _ClockItemViews IsNot Nothing Then

			' Song Category Data
			SongCategorySeries.DataPoints.Clear()
			' For shared station rules the chart point also carries the station's weighting for
			' the same attribute number, so the clock's own value can be shown beside the rule
			' set's value.
			For Each cs In SongCategorySettings

				'Set the Station Rules AttributeWeighting Weighting into the chart datapoint.
				If Not _UsePerClockRules _
					AndAlso _SelectedStationRules?.Settings IsNot Nothing _
					AndAlso cs?.Weighting?.AttributeInfo IsNot Nothing Then

					Dim sourceWeighting As PerAttributeCriteria = Nothing
					' An attribute absent from the station rule table is treated as weighting 0
					' rather than left empty. For example, if the table holds attribute 3 only, a
					' category for attribute 5 shows a station weighting of 0.
					If SelectedStationRules.Settings.SongCategoryCriteria.TryGetValue(cs.Weighting.AttributeInfo.AttributeNumber, sourceWeighting) Then
						cs.ChartDataPoint.StationRulesWeighting = sourceWeighting.Weighting
					Else
						'If the collection doesn't contain the attribute weighting then it equals Zero
						cs.ChartDataPoint.StationRulesWeighting = 0
					End If
				Else
					' Nothing, not 0, marks that no station comparison applies: per-clock rules
					' are in use, no rule set is loaded, or the category has no attribute.
					cs.ChartDataPoint.StationRulesWeighting = Nothing
				End If

				cs.UpdateChartDataPoint()
				' Categories weighted at zero or below are left out, so zeroing a weighting
				' removes its slice from the chart.
				If cs.ChartDataPoint.Y > 0 Then
					SongCategorySeries.DataPoints.Add(cs.ChartDataPoint)
				End If
			Next

			'Link Category Data
			LinkCategorySeries.DataPoints.Clear()
			' Same steps as the song loop, but the station values come from the link category
			' criteria table.
			For Each cs In LinkCategorySettings

				'Set the Station Rules AttributeWeighting Weighting into the chart datapoint.
				If Not _UsePerClockRules _
				AndAlso _SelectedStationRules?.Settings IsNot Nothing _
				AndAlso cs?.Weighting?.AttributeInfo IsNot Nothing Then

					Dim sourceWeighting As PerAttributeCriteria = Nothing
					If SelectedStationRules.Settings.LinkCategoryCriteria.TryGetValue(cs.Weighting.AttributeInfo.AttributeNumber, sourceWeighting) Then
						cs.ChartDataPoint.StationRulesWeighting = sourceWeighting.Weighting
					Else
						'If the collection doesn't contain the attribute weighting then it equals Zero
						cs.ChartDataPoint.StationRulesWeighting = 0
					End If
				Else
					cs.ChartDataPoint.StationRulesWeighting = Nothing
				End If

				cs.UpdateChartDataPoint()
				If cs.ChartDataPoint.Y > 0 Then
					LinkCategorySeries.DataPoints.Add(cs.ChartDataPoint)
				End If
			Next
		End If
	End Sub

	Public ReadOnly Property ZeroWeightingsCommand As DelegateCommand(Of List(Of AttributeWeighting))
		Get
			Return _ZeroWeightingsCommand
		End Get
	End Property

	''' <summary>
	''' Always enabled; a Nothing argument is absorbed inside the execute method instead.
	''' </summary>
	Private Function CanExecuteZeroWeightings(arg As List(Of AttributeWeighting)) As Boolean
		Return True
	End Function

	''' <summary>
	''' Sets every weighting in the supplied list to 0 and then rebuilds the charts, so those
	''' categories drop out of the series. A Nothing list does nothing, and the charts are not
	''' redrawn.
	''' </summary>
	Private Sub ExecuteZeroWeightings(arg As List(Of AttributeWeighting))
		If arg IsNot Nothing Then
			For Each ws In arg
				ws.Weighting = 0
			Next
			UpdateCategoryWeightingsDisplay()
		End If
	End Sub

	Public ReadOnly Property ResetSettingsCommand As Prism.Commands.DelegateCommand
		Get
			Return _ResetSettingsCommand
		End Get
	End Property

	Private Function CanExecuteResetSettings() As Boolean
		' Reset needs a clock to reset; the Clock setter re-queries this when the clock changes.
		Return _Clock IsNot Nothing
	End Function

	Private Sub ExecuteResetSettings()

		If _Clock IsNot Nothing Then
			Dim freshClock As MyriadDatabaseCore6.Schedule.Clock
			' A positive reference means the clock has been stored, so the reset reloads the saved
			' version. If that read yields Nothing, the code falls through to building a new
			' clock.
			If _Clock.ClockReference > 0 Then
				freshClock = _MyriadDatabase.ScheduleStorage.ReadClock(_Clock.ClockReference, Nothing, AttributesStationId, False, False)?.Result
				If freshClock IsNot Nothing Then
					Clock = freshClock
					LoadDisplayAsync()
					Return
				End If
			End If

			' Unsaved clocks, and stored ones that could not be read, are replaced by a new clock
			' for the same station. Only the name is carried over, so every other setting returns
			' to its default.
			freshClock = _MyriadDatabase.ScheduleStorage.GetNewClock(_Clock.StationId)
			freshClock.ClockName = _Clock.ClockName
			' Assigning through the property clears IsEdited and _DisplayLoaded, and the display
			' is then reloaded for the replacement clock.
			Clock = freshClock
			LoadDisplayAsync()
		End If
	End Sub


#End Region


End Class


End Namespace

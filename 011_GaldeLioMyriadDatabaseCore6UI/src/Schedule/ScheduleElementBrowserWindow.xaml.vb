Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Controls.Navigation
Imports Telerik.Windows.Data

Namespace Schedule
Partial Public Class ScheduleElementBrowserWindow
	Inherits Window
	Implements INotifyPropertyChanged

#Region "Properties"

	''' <summary>
	''' Set by the first call to InitializeComponent so that any later call returns at once instead
	''' of building the ribbon, grid and bindings again.
	''' </summary>
	Private _contentLoaded As Boolean

#End Region

#Region "Layout"

	Public Sub InitializeComponent()
		If _contentLoaded Then Return
		_contentLoaded = True

		Me.Name = "ThisBrowserWindow"
		ThisBrowserWindow = Me

		RibbonControl = New RadRibbonView With {.Name = "RibbonControl"}

		TrResultsTab = New RadRibbonTab With {.Name = "TrResultsTab"}
		ItemsGroup = New RadRibbonGroup With {.Name = "ItemsGroup"}
		OptionsGroup = New RadRibbonGroup With {.Name = "OptionsGroup"}
		ListGroup = New RadRibbonGroup With {.Name = "ListGroup"}
		TrResultsTab.Items.Add(ItemsGroup)
		TrResultsTab.Items.Add(OptionsGroup)
		TrResultsTab.Items.Add(ListGroup)
		RibbonControl.Items.Add(TrResultsTab)

		TrImportTab = New RadRibbonTab With {.Name = "TrImportTab"}
		TrImportGroup = New RadRibbonGroup With {.Name = "TrImportGroup"}
		TrImportIxdeLinGroup = New RadRibbonGroup With {.Name = "TrImportIxdeLinGroup"}
		TrImportTab.Items.Add(TrImportGroup)
		TrImportTab.Items.Add(TrImportIxdeLinGroup)
		RibbonControl.Items.Add(TrImportTab)

		' Each group's buttons run the window's commands.
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.AddText, .Command = AddItemCommand})
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.EditText, .Command = EditItemCommand})
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.CopyText, .Command = CopyItemCommand})
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.RenameText, .Command = RenameItemCommand})
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.DeleteText, .Command = DeleteItemCommand})
		ItemsGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.RestoreText, .Command = RestoreItemCommand})
		OptionsGroup.Items.Add(New RadRibbonButton With {.Text = "Set Dates", .Command = SetDatesCommand})
		OptionsGroup.Items.Add(New RadRibbonButton With {.Text = "Reset Dates", .Command = ResetDatesCommand})
		Dim showDeletedButton As New RadRibbonToggleButton With {.Text = "Show Deleted"}
		showDeletedButton.SetBinding(System.Windows.Controls.Primitives.ToggleButton.IsCheckedProperty, New System.Windows.Data.Binding("ShowDeletedItems") With {.Source = Me, .Mode = System.Windows.Data.BindingMode.TwoWay})
		OptionsGroup.Items.Add(showDeletedButton)
		ListGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.RefreshText, .Command = RefreshItemsCommand})
		TrImportGroup.Items.Add(New RadRibbonButton With {.Text = "Global Rules (AutoTrack)", .Command = ImportGlobalRulesFromAutoTrackCommand})
		TrImportGroup.Items.Add(New RadRibbonButton With {.Text = "Clock Rules (AutoTrack)", .Command = ImportClockRulesFromAutoTrackCommand})
		TrImportGroup.Items.Add(New RadRibbonButton With {.Text = "Clock And Global Rules (AutoTrack)", .Command = ImportClockAndGlobalRulesFromAutoTrackCommand})
		TrImportGroup.Items.Add(New RadRibbonButton With {.Text = "Merge Clock Rules (AutoTrack)", .Command = MergeClockRulesFromAutoTrackCommand})
		TrImportIxdeLinGroup.Items.Add(New RadRibbonButton With {.Text = Localisation.My.Resources.GeneralResources.ImportText, .Command = ImportClocksFromIxdeLinCommand})

		ItemsGridView = New RadGridView With {.Name = "ItemsGridView", .AutoGenerateColumns = False}

		Dim isDefaultCheckBoxFactory As New FrameworkElementFactory(GetType(System.Windows.Controls.CheckBox))
		isDefaultCheckBoxFactory.AddHandler(System.Windows.Controls.Primitives.ToggleButton.CheckedEvent, New RoutedEventHandler(AddressOf Me.IsDefaultCheckBox_Checked))
		isDefaultCheckBoxFactory.AddHandler(System.Windows.Controls.Primitives.ToggleButton.UncheckedEvent, New RoutedEventHandler(AddressOf Me.IsDefaultCheckBox_Checked))
		isDefaultCheckBoxFactory.SetBinding(System.Windows.Controls.Primitives.ToggleButton.IsCheckedProperty, New System.Windows.Data.Binding("IsDefault") With {.Mode = System.Windows.Data.BindingMode.OneWay})
		Dim isDefaultColumn As New Telerik.Windows.Controls.GridViewColumn With {.CellTemplate = New DataTemplate With {.VisualTree = isDefaultCheckBoxFactory}}
		ItemsGridView.Columns.Add(isDefaultColumn)
		System.Windows.Data.BindingOperations.SetBinding(isDefaultColumn, GridViewColumn.IsVisibleProperty, New System.Windows.Data.Binding("HasDefault") With {.Source = Me})

		NameColumn = New GridViewDataColumn With {.Name = "NameColumn"}
		SecondaryInformationColumn = New GridViewDataColumn With {.Name = "SecondaryInformationColumn"}
		TertiaryInformationColumn = New GridViewDataColumn With {.Name = "TertiaryInformationColumn"}
		ItemsGridView.Columns.Add(NameColumn)
		ItemsGridView.Columns.Add(SecondaryInformationColumn)
		ItemsGridView.Columns.Add(TertiaryInformationColumn)
		NameColumn.DataMemberBinding = New System.Windows.Data.Binding("ElementName")
		SecondaryInformationColumn.DataMemberBinding = New System.Windows.Data.Binding("SecondaryInformation")
		TertiaryInformationColumn.DataMemberBinding = New System.Windows.Data.Binding("TertiaryInformation")
		System.Windows.Data.BindingOperations.SetBinding(SecondaryInformationColumn, GridViewColumn.IsVisibleProperty, New System.Windows.Data.Binding("ShowSecondaryInformation") With {.Source = Me})
		System.Windows.Data.BindingOperations.SetBinding(TertiaryInformationColumn, GridViewColumn.IsVisibleProperty, New System.Windows.Data.Binding("ShowTertiaryInformation") With {.Source = Me})
		ItemsGridView.SetBinding(RadGridView.ItemsSourceProperty, New System.Windows.Data.Binding("AllItems") With {.Source = Me})
		ItemsGridView.SetBinding(RadGridView.SelectedItemProperty, New System.Windows.Data.Binding("SelectedItem") With {.Source = Me, .Mode = System.Windows.Data.BindingMode.TwoWay})

		Dim layoutPanel As New System.Windows.Controls.DockPanel
		System.Windows.Controls.DockPanel.SetDock(RibbonControl, System.Windows.Controls.Dock.Top)
		layoutPanel.Children.Add(RibbonControl)
		layoutPanel.Children.Add(ItemsGridView)
		Me.Content = layoutPanel
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Restores the grid's selected element. It reads the element's record from ScheduleStorage for
	''' the window's element type, takes the "(Deleted" marker out of its name through ParseLine,
	''' clears the Inactive flag, writes the record back, and reloads the list through
	''' RefreshItemsAsync. As an Async Sub it cannot be awaited, so callers carry on before the read
	''' and write finish.
	''' </summary>
	Private Async Sub RestoreItemAsync()
		If Me.SelectedItem Is Nothing Then Return

		' Cases are tested in order, so the confirmation runs first; No, which is also the default
		' button, ends the restore. Types not listed below do nothing after a Yes.
		Select Case True
			Case MessageBox.Show(String.Format(My.Resources.DatabaseResources.AreYouSureYouWantToRestoreValueQuestionText, Me.SelectedItem.ElementName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No
				' Nop

			Case Me.ScheduleElementType = ScheduleElementTypeEnum.Clock,
				Me.ScheduleElementType = ScheduleElementTypeEnum.ClockTemplate,
				Me.ScheduleElementType = ScheduleElementTypeEnum.DaySchedule,
				Me.ScheduleElementType = ScheduleElementTypeEnum.StationRules

				' The outer case passes only these four types, so the three inner branches handle
				' every type that reaches this point.
				Select Case Me.ScheduleElementType
					Case ScheduleElementTypeEnum.StationRules
						Dim item As StationRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(Me.SelectedItem.ElementReference, False)
						' A missing item ends the restore without saving or refreshing.
						If item Is Nothing Then Return

						' The marker search ignores case, so "(deleted" also matches; names
						' without it are saved unchanged.
						If item.RulesName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then item.RulesName = ParseLine(item.RulesName, 0, "(Deleted", 0)
						' And Not clears only the Inactive bit and leaves every other status flag
						' as it was.
						item.ItemStatus = item.ItemStatus And Not ItemStatusFlags.Inactive
						' This branch shows no failure message; the list refreshes only on a True
						' result.
						If _MyriadDatabase.ScheduleStorage.WriteStationRules(item)?.Result = True Then RefreshItemsAsync()


					' Clock templates are read and written through the same clock calls as clocks.
					Case ScheduleElementTypeEnum.Clock, ScheduleElementTypeEnum.ClockTemplate
						' The clock read needs the station attributes id, which is looked up from
						' StationInfo.StationId, so StationInfo must be set before a clock or
						' clock template is restored.
						Dim item As Clock = Await _MyriadDatabase.ScheduleStorage.ReadClockAsync(Me.SelectedItem.ElementReference, Nothing, _MyriadDatabase.GetStationAttributesId(Me.StationInfo.StationId), False, False)
						If item Is Nothing Then Return

						' For example, a name such as "News (deleted)" gives an IndexOf result of
						' 5 and is passed through ParseLine, while "News" gives -1 and keeps its
						' name.
						If item.ClockName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then item.ClockName = ParseLine(item.ClockName, 0, "(Deleted", 0)
						item.ItemStatus = item.ItemStatus And Not ItemStatusFlags.Inactive
						' Unlike the day schedule branch, this write is a synchronous call and is
						' not awaited.
						Dim result As BooleanResult = _MyriadDatabase.ScheduleStorage.WriteClock(item)
						' A failure message is shown whenever one is present, but the list
						' refreshes only when Result is True; a null result does neither.
						If result?.FailOrExceptionMessage > "" Then MessageBox.Show($"{result?.FailOrExceptionMessage}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
						If result?.Result = True Then RefreshItemsAsync()
					' Day schedules are read as clock assignment sets keyed by the station id
					' itself rather than by the attributes id that clocks use.
					Case ScheduleElementTypeEnum.DaySchedule
						Dim item As ClockAssignmentSet = Await _MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(Me.SelectedItem.ElementReference, Me.StationInfo.StationId, False)
						If item Is Nothing Then Return

						If item.SetName.IndexOf("(Deleted", StringComparison.InvariantCultureIgnoreCase) >= 0 Then item.SetName = ParseLine(item.SetName, 0, "(Deleted", 0)
						item.ItemStatus = item.ItemStatus And Not ItemStatusFlags.Inactive
						' This write is awaited, so the message and refresh checks below see the
						' finished result.
						Dim result As BooleanResult = Await _MyriadDatabase.ScheduleStorage.WriteClockAssignmentSetAsync(item)
						If result?.FailOrExceptionMessage > "" Then MessageBox.Show($"{result?.FailOrExceptionMessage}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
						' RefreshItemsAsync is started here without being awaited, so the restore
						' returns before the list has reloaded.
						If result?.Result = True Then RefreshItemsAsync()
				End Select


		End Select
	End Sub

#End Region

End Class
End Namespace

' Validates and saves the clock being edited and maintains its item grid, as one part of the
' partial edit-clock window. The constructor stores the database, station, display flags and
' station attributes before it assigns the clock. On OK, CheckClockValid runs first and may also
' rewrite the presenter list. The clock is then written to the database if it is stored there, and
' the window either returns a dialog result or closes. The item collection, IsEdited and _Flags
' are shared across these members: grid changes set IsEdited, and the Closing handler uses
' IsEdited to decide whether to ask before discarding changes.
#Region "Imports"

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadDatabaseCore6.StationLogs
Imports GaldeLio.MyriadDatabaseCore6.StationLogs.Storage
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports Microsoft.VisualBasic.CompilerServices
Imports Prism.Commands
Imports Prism.Events
Imports DbCoreUIShared = GaldeLio.MyriadDatabaseCore6.UI.DbCoreUIShared

#End Region

Namespace Schedule

    Partial Public Class EditClockWindow
        Inherits Window

#Region "Validation"

        ''' <summary>
        ''' Shows a message and returns False at the first failed check, so the user sees only one
        ''' problem at a time. Yes/No warnings default to No, so closing the box also fails
        ''' validation. On success it has a side effect: ShowPresenters is rebuilt from the combo
        ''' box, so this must run before the clock is written.
        ''' </summary>
        Private Function CheckClockValid() As Boolean
            With _Clock
                ' The name rules apply only when the Name bit is set in the display flags; a
                ' hidden name is never checked.
                If ShowName Then
                    If String.IsNullOrWhiteSpace(.ClockName) Then
                        MessageBox.Show(My.Resources.DatabaseResources.YouMustEnterNameForThisClockText,
                                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                        MessageBoxImage.Exclamation)
                        Return False
                    Else
                        ' Uniqueness is checked against the trimmed name within this station. A
                        ' clock found by that name counts as a conflict only if its ClockReference
                        ' differs, so re-saving a clock under its own name passes.
                        If StoreClockInDatabase AndAlso MyriadDatabase IsNot Nothing Then
                            ' If the read returns Nothing, or finds no clock, rc is Nothing and
                            ' the name is accepted.
                            Dim rc As Clock = MyriadDatabase.ScheduleStorage.ReadClockByName(Station.StationId,
                                                                                             .ClockName.Trim(),
                                                                                             False)?.Result
                            If rc IsNot Nothing AndAlso rc.ClockReference <> .ClockReference Then
                                MessageBox.Show(
                                    String.Format(
                                        My.Resources.DatabaseResources.ThereAlreadyClockCalledValueForThisStationYouMustGiveThisClockUniqueNameText,
                                        .ClockName), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                                Return False
                            End If
                        End If
                    End If
                End If
                ' The settings checks run only for Normal and RichBandCategories clocks; other
                ' clock types skip them.
                With .Settings
                    If _Clock.ClockType = ClockInfo.ClockTypeEnum.Normal Or _Clock.ClockType = ClockInfo.ClockTypeEnum.RichBandCategories Then

                        If ShowStartAndFinishItem Then
                            'NOTE: We now only use MediaId for define Start And Finish items
                            If .UseStartWithMediaId And Not _MyriadDatabase.Media.IsMediaIdValid(.StartWithMediaId) Then
                                MessageBox.Show(
                                    My.Resources.DatabaseResources.YouMustEnterValidMediaIdForStartWithItemText,
                                    ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                                Return False
                            End If

                            If .UseFinishWithMediaId And Not _MyriadDatabase.Media.IsMediaIdValid(.FinishWithMediaId) Then
                                MessageBox.Show(
                                    My.Resources.DatabaseResources.YouMustEnterValidMediaIdForFinishWithItemText,
                                    ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                    MessageBoxImage.Exclamation)
                                Return False
                            End If
                        End If

                        ' A minimum duration of zero or less only prompts; answering Yes
                        ' continues, while No (the default) stops validation.
                        If ShowMinutage AndAlso .MinimumDuration <= TimeSpan.Zero _
                                AndAlso MessageBox.Show(
                                            My.Resources.DatabaseResources.WarningYouHaveNotSetMinimumTotalDurationSoYouWillLikelyOnlyGetSingleItemAreYouSureYouWantToContinueQuestionText,
                                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo,
                                            MessageBoxImage.Question, MessageBoxResult.No) = _
                            MessageBoxResult.No Then Return False

                        ' Treats an empty weighting list the same as one where every weighting is
                        ' 0. For example, weightings of 0, 0 and 0 trigger the question, while a
                        ' single weighting of 1 does not.
                        If ShowSongCategories AndAlso Not .SongCategoryWeightings.Any(Function(w) w.Weighting > 0) _
                                AndAlso MessageBox.Show(
                                            My.Resources.DatabaseResources.WarningYouHaveNotSelectedAnySongCategoriesToUseAreYouSureYouWantToContinueQuestionText,
                                            ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo,
                                            MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No _
                            Then Return False

                        ' Unlike the song-category check, this is a hard error with no option to
                        ' continue. It applies when auto-added links are on but no link category
                        ' has a weighting above 0.
                        If ShowLinkCategories And .UseAutoAddLinkInterval AndAlso Not _
                                .LinkCategoryWeightings.Any(Function(w) w.Weighting > 0) Then
                            MessageBox.Show(
                                My.Resources.DatabaseResources.YouHaveNotSelectedAnyLinkCategoriesToUseText,
                                ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Return False
                        End If
                    End If
                End With

                'Check that all items with attribute must/must not have are not duplicated
                For Each clockItem As LogItem In .ClockItems
                    ' Each clock line is checked in order, and validation stops at the first line
                    ' that breaks a rule.
                    With clockItem
                        ' Songs and links must not list the same attribute as both required and
                        ' prevented. News-media lines must carry a media item.
                        Select Case CInt(.ItemType)
                            Case CInt(MyriadItemTypes.Song), CInt(MyriadItemTypes.Link)
                                If .SchedulerSettings IsNot Nothing AndAlso .SchedulerSettings.ItemAttributes IsNot Nothing AndAlso .SchedulerSettings.ItemAttributes.Count > 0 Then
                                    If .SchedulerSettings IsNot Nothing AndAlso .SchedulerSettings.PreventedAttributes IsNot Nothing AndAlso .SchedulerSettings.PreventedAttributes.Count > 0 Then
                                        With .SchedulerSettings
                                            For Each attribute As ItemAttribute In .ItemAttributes
                                                If .PreventedAttributes.Any(Function(pa) pa.Equals(attribute)) Then
                                                    Dim clockLine As Integer = _Clock.ClockItems.IndexOf(clockItem) + 1
                                                    MessageBox.Show(
                                                        String.Format(
                                                            My.Resources.DatabaseResources.ClockLineHasOneOrMoreSameItemsSpecifiedForMustHaveAsWellAsMustNotHaveText,
                                                            clockLine, DirectCast(attribute, SimpleItemAttribute).AttributeType.EnumDescription()),
                                                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                                        MessageBoxImage.Exclamation)
                                                    Return False
                                                End If
                                            Next
                                        End With
                                    End If
                                End If
                            Case CInt(MyriadItemTypes.NewsMedia)
                                ' A MediaId of zero or less means no media item has been assigned.
                                If .MediaId <= 0 Then
                                    MessageBox.Show(
                                        My.Resources.DatabaseResources.YouMustAssignMediaItemToNewsMediaClockEntryText,
                                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                        MessageBoxImage.Exclamation)
                                    Return False
                                End If
                        End Select
                    End With
                Next clockItem
                ' Replaces the list with a new one on every call, so earlier entries never
                ' accumulate. References are added in the order the combo box returns its selected
                ' contacts.
                .ShowPresenters = New List(Of Integer)
                For Each presenter As Contact In ShowPresenterComboBox.SelectedItems
                    .ShowPresenters.Add(presenter.Reference)
                Next presenter
            End With
            ' Reached only when every enabled check has passed or the user accepted every warning.
            Return True
        End Function

#End Region

#Region "Form Properties"

        ''' <summary>
        ''' Declared WithEvents and given this window; the OK and Cancel handlers report each click
        ''' to it before acting.
        ''' </summary>
        Private WithEvents _WindowWatcher As New WindowWatcher(Me)

        ''' <summary>
        ''' Raises a change notification only when the value actually changes, so setting the same
        ''' value again does not notify bindings.
        ''' </summary>
        Public Property NameIsReadOnly As Boolean
            Get
                Return _NameIsReadOnly
            End Get
            Set(value As Boolean)
                If Not _NameIsReadOnly.Equals(value) Then
                    _NameIsReadOnly = value
                    NotifyPropertyChanged("NameIsReadOnly")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each Show property below tests one bit of _Flags. For example, flags of Name Or Minutage
        ''' make ShowName and ShowMinutage True and the rest False. These properties decide both
        ''' what is shown and which checks CheckClockValid runs.
        ''' </summary>
        Public ReadOnly Property ShowGeneralSettings As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.GeneralSettings) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowName As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.Name) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowLogUseOptions As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.LogUse) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowStartAndFinishItem As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.StartAndFinishItems) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowMinutage As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.Minutage) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowSongCategories As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.SongCats) <> 0
            End Get
        End Property

        Public ReadOnly Property ShowLinkCategories As Boolean
            Get
                Return (_Flags And EnableClockSettingsFlags.LinkCats) <> 0
            End Get
        End Property


#End Region

        ''' <summary>
        ''' Flags, the database and the station attributes are all set before Clock is assigned, so
        ''' they are in place when the clock is loaded. Commands are refreshed last, once all state
        ''' exists.
        ''' </summary>
        Public Sub New(database As MyriadDatabase,
                       station As StationInfo,
                       clock As Clock,
                       displayFlags As EnableClockSettingsFlags,
                       schedulePlusFeaturesEnabled As Boolean,
                       directoryDatabase As DirectoryDatabase,
                       currentUser As MyriadUser,
                       appCallback As IAppCallback)


            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

            ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
            _AppCallback = appCallback
            Flags = displayFlags
            MyriadDatabase = database
            _DirectoryDatabase = directoryDatabase
            _Station = station
            Me.SchedulePlusFeaturesEnabled = schedulePlusFeaturesEnabled
            Me.CurrentUser = currentUser
            ' Without both a database and a station, no attributes are read and the Has properties
            ' keep their default values.
            If database IsNot Nothing AndAlso station IsNot Nothing Then
                ' Attributes are looked up through a station attributes id, which can differ from
                ' StationId. The same id is later passed to item view models and to the window
                ' title.
                AttributesStationId = database.GetStationAttributesId(station.StationId)
                _StationAttributes = database.GetAllStationAttributes(AttributesStationId, True)
                If _StationAttributes IsNot Nothing Then
                    ' Each Has flag is True only if at least one station attribute of that type
                    ' exists.
                    HasEnergys = _StationAttributes.Any(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.EnergyAttribute)
                    HasTempos = _StationAttributes.Any(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TempoAttribute)
                    HasTextures = _StationAttributes.Any(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.TextureAttribute)
                    HasMoods = _StationAttributes.Any(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.MoodAttribute)
                    HasBurnouts = _StationAttributes.Any(Function(attribute) attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Burnout)
                End If
            End If

            Me.Clock = clock

            ' Re-evaluates CanExecute for the window's delegate commands now that the clock and
            ' flags are set.
            HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
        End Sub

#Region "Form Properties"

        ''' <summary>
        ''' Builds the title from EditClockText, followed by a space and the clock name in double
        ''' quotes. A missing clock or an empty name leaves only the base text.
        ''' </summary>
        Private Sub UpdateWindowTitle()
            Dim Title = My.Resources.DatabaseResources.EditClockText
            If Clock?.ClockName > "" Then
                Title &= " """ & Clock.ClockName & """"
            End If
            Me.Title = DbCoreUIShared.GetWindowTitle(Title, _MyriadDatabase, _AttributesStationId)
        End Sub

        ''' <summary>
        ''' Shadows rather than overrides, so only calls made through this type set dialog mode. In
        ''' dialog mode, OK sets DialogResult, which closes a modal WPF window, instead of calling
        ''' Close.
        ''' </summary>
        Public Shadows Function ShowDialog() As Boolean?
            _IsDialogMode = True
            Return MyBase.ShowDialog()
        End Function

        ''' <summary>
        ''' Hooks the background only after the window's source exists, and only under the dark
        ''' theme.
        ''' </summary>
        Protected Overrides Sub OnSourceInitialized(e As EventArgs)
            MyBase.OnSourceInitialized(e)
            If TelerikMethods.Current.IsDarkTheme Then
                BackgroundColourManager.HookWindowForBackground(Me)
            End If
        End Sub

        ''' <summary>
        ''' Sets the window language to the thread's culture so bound dates and numbers format to
        ''' match. The display loads only once, and LoadDisplayAsync is started without being
        ''' awaited.
        ''' </summary>
        Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            If Not _DisplayLoaded Then
                LoadDisplayAsync()
            End If
        End Sub

#End Region

#Region "Buttons"

        ''' <summary>
        ''' Cancel only closes the window; any prompt about unsaved changes comes from the Closing
        ''' handler.
        ''' </summary>
        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            _WindowWatcher.UserClickedCancel()
            Close()
        End Sub

        ''' <summary>
        ''' OK stays disabled during the write to block a second submission. A failed write
        ''' re-enables it and keeps the window open. Clearing IsEdited after a successful save stops
        ''' Closing from asking. When the clock is not stored here, IsEdited is left unchanged.
        ''' </summary>
        Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            _WindowWatcher.UserClickedOk()
            If CheckClockValid() Then
                OkButton.IsEnabled = False
                If StoreClockInDatabase AndAlso MyriadDatabase IsNot Nothing Then
                    Dim result = MyriadDatabase.ScheduleStorage.WriteClock(Clock)
                    ' Only an explicit False counts as failure; a Nothing result compares as
                    ' Nothing and is treated as success.
                    If result?.Result = False Then
                        MessageBox.Show($"{result.FailOrExceptionMessage()}",
                                        ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK,
                                        MessageBoxImage.Exclamation)
                        OkButton.IsEnabled = True
                        Exit Sub
                    End If
                    IsEdited = False
                End If
                OkButton.IsEnabled = True
                If _IsDialogMode Then
                    DialogResult = True
                Else
                    Close()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Closing is cancelled only when there are edits and the user answers No, which is the
        ''' default. Otherwise the owner is reactivated, and any exception from that is ignored.
        ''' </summary>
        Private Sub EditClockWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
            If IsEdited _
                AndAlso MessageBox.Show(
                    My.Resources.DatabaseResources.YouHaveMadeChangesToClockAreYouSureYouWantToCancelLoseTheseChangesQuestionText,
                    ___BRGeneral.GetApplicationTitle(),
                    MessageBoxButton.YesNo, MessageBoxImage.Question,
                    MessageBoxResult.No) = MessageBoxResult.No Then
                e.Cancel = True
            Else
                Try
                    Owner?.Activate()
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Drops the clock, the grid items and the tree contents once the window is gone. Setting
        ''' ClockItemViews to Nothing first clears the old collection.
        ''' </summary>
        Private Sub EditClockWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
            Clock = Nothing
            ClockItemViews = Nothing
            AllItemsTree.ClearItems()
        End Sub

#End Region

#Region "Grid"

        ''' <summary>
        ''' Escape is handled here only while the Cancel button is hidden; otherwise the key passes
        ''' on unhandled.
        ''' </summary>
        Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            Select Case e.Key
                Case Key.Escape
                    If Not CancelButton.IsVisible Then
                        e.Handled = True
                        Close()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The getter creates an empty collection on first read, so it never returns Nothing.
        ''' Assigning the same instance does nothing. Assigning a new one clears the old collection
        ''' first, which raises its CollectionChanged and therefore sets IsEdited, and then
        ''' renumbers the lines.
        ''' </summary>
        Public Property ClockItemViews As ObservableCollection(Of ClockItemViewModel)
            Get
                If _ClockItemViews Is Nothing Then
                    _ClockItemViews = New ObservableCollection(Of ClockItemViewModel)
                End If
                Return _ClockItemViews
            End Get
            Set(value As ObservableCollection(Of ClockItemViewModel))
                If _ClockItemViews Is Nothing OrElse Not _ClockItemViews.Equals(value) Then
                    If _ClockItemViews IsNot Nothing Then
                        _ClockItemViews?.Clear()
                    End If
                    _ClockItemViews = value
                    UpdateLineNumbers()
                    NotifyPropertyChanged("ClockItemViews")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any add, remove, move or replace both renumbers the lines and marks the clock as edited.
        ''' The song count is re-announced only once the list view exists.
        ''' </summary>
        Private Sub _ClockItemViews_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) _
            Handles _ClockItemViews.CollectionChanged
            UpdateLineNumbers()
            IsEdited = True
            If ClockItemsListView IsNot Nothing Then
                NotifyPropertyChanged("NumberSongs")
            End If
        End Sub

        Private Sub UpdateLineNumbers()
            If _ClockItemViews IsNot Nothing Then
                With _ClockItemViews
                    For i = 1 To .Count
                        _ClockItemViews(i - 1).ClockLineNumber = i
                    Next
                End With
            End If
        End Sub


        ''' <summary>
        ''' Passes the selected row to the edit command; with no selection, the parameter is
        ''' Nothing.
        ''' </summary>
        Private Sub ClockItem_RowDoubleClick(sender As Object, e As MouseButtonEventArgs)
            EditClockItemCommand.Execute(CType(ClockItemsListView.SelectedItem, ClockItemViewModel))
        End Sub

        ''' <summary>
        ''' The item-type dictionary comes from the playout log, or is Nothing when no log is given.
        ''' Station attributes and feature switches are passed through unchanged.
        ''' </summary>
        Private Function GetNewClockItemViewModel(item As LogItem, playoutLog As ILog) As ClockItemViewModel
            Return New ClockItemViewModel(_AttributesStationId, True, item, playoutLog?.MyriadItemTypeDetailsDictionary, _StationAttributes, _SchedulePlusFeaturesEnabled, _VirtualCategoriesEnabled, _ShowSimulcastOptions)
        End Function

        ''' <summary>
        ''' Uses the shared playout log for the clock's own station, so Clock and MyriadDatabase
        ''' must both be set.
        ''' </summary>
        Private Function GetNewClockItemViewModel(item As LogItem) As ClockItemViewModel
            Return GetNewClockItemViewModel(item, MyriadDatabase.GetSharedPlayoutLog(Clock.StationId, True))
        End Function

#End Region

#Region "Buttons"

#Region "Selection"

        ''' <summary>
        ''' The parameter is a nullable clock type, so the command can also be invoked without a
        ''' value.
        ''' </summary>
        Public ReadOnly Property SelectClockTypeCommand As DelegateCommand(Of ClockInfo.ClockTypeEnum?) = New DelegateCommand(Of ClockInfo.ClockTypeEnum?)(AddressOf ExecuteSelectClockType, AddressOf CanExecuteSelectClockType)


        ''' <summary>
        ''' Clock type selection is always allowed.
        ''' </summary>
        Private Function CanExecuteSelectClockType(arg As ClockInfo.ClockTypeEnum?) As Boolean
            Return True
        End Function

#End Region ' "Selection"

        ''' <summary>
        ''' Copy is enabled while at least one row is selected. If the list view throws, CanExecute
        ''' keeps its default of False.
        ''' </summary>
        Private Sub CopyCommandBinding_OnCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
            Try
                e.CanExecute = ClockItemsListView.SelectedItems.Count > 0
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' Delete uses the same selection rule as copy.
        ''' </summary>
        Private Sub DeleteCommandBinding_OnCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
            Try
                e.CanExecute = ClockItemsListView.SelectedItems.Count > 0
            Catch

            End Try
        End Sub

        Private Sub PasteCommandBinding_OnCanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
            Try
                ' Paste is enabled only when the clipboard holds data in the clock-items format.
                ' Clipboard access can throw while another process holds the clipboard, and paste
                ' then stays disabled.
                e.CanExecute = Clipboard.ContainsData(CLIPBOARD_CLOCKITEMS_TYPE)
            Catch

            End Try
        End Sub

#End Region ' "Buttons"

    End Class

End Namespace

' Loads the clock editor's display. It starts background reads of the station rules list, split
' groups and directory contacts, and reads the shared playout log's station settings and the
' station enabler code. After every read finishes, it builds the editing views. When a clock is
' loaded, the presenters, rules choice, song and link category settings and item view models are
' all rebuilt from it; otherwise the rules and item state is reset. LoadStationRulesListAsync runs
' alongside and fills the rules list with a leading default entry.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.Linq.Expressions
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.Multimedia6.UI
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.ChartView
Imports Xceed.Wpf.DataGrid

Namespace Schedule

Partial Public Class EditClockWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' As an Async Sub this cannot be awaited by its caller, so the window stays responsive while
    ''' the awaits below complete.
    ''' </summary>
    Private Async Sub LoadDisplayAsync()

        ' Set before the first await, so the flag is already True while the rest of the load is
        ' still running.
        _DisplayLoaded = True
        Dim Tasks As New List(Of Task)

        ' The rules list read runs concurrently with the reads below and is awaited together with
        ' them at WhenAll.
        If _MyriadDatabase IsNot Nothing Then Tasks.Add(LoadStationRulesListAsync())

        Dim Log As MyriadLog = Nothing

        Log = MyriadDatabase.GetSharedPlayoutLog(Station.FamilyStationId, True)
        If Log IsNot Nothing Then
            StationSettings = Log.StationSettings
        End If

        ' Awaited on its own, so the split group and contact reads only start after the enabler
        ' code is known.
        StationEnabler = Await MyriadDatabase.ReadStationEnablerCodeAsync(Station.FamilyStationId, False, False, True)

#Region "Get Split Groups and Users"

        Dim GetSplitGroups = _MyriadDatabase.ReadSplitGroupsAsync(Nothing, False)
        Tasks.Add(GetSplitGroups)

        Dim GetContacts As Task(Of List(Of Directory6.Contact)) = Nothing
        If _DirectoryDatabase IsNot Nothing Then
            GetContacts = _DirectoryDatabase.ReadContactsWithLoginNameAsync(True)
            Tasks.Add(GetContacts)
        End If

        ' Awaiting all tasks here lets the Result reads below return without blocking; a failure
        ' in any task is rethrown at this point.
        Await Task.WhenAll(Tasks)

        If GetSplitGroups.Result IsNot Nothing Then
            ' Rows are deduplicated by GroupId, keeping the first row of each group, then sorted
            ' by id. For example, ids 3, 1, 3 give two groups, 1 then 3.
            _SplitGroups = (From g In GetSplitGroups.Result Group By g.GroupId Into Group Select Group.First()).OrderBy(Function(g) g.GroupId).ToList
        End If

        If GetContacts IsNot Nothing Then
            ' The name-sorted list feeds the combo and is also the lookup source for the clock's
            ' presenter references below.
            AllUsers = GetContacts.Result.OrderBy(Function(c) c.Name).ToList
            ShowPresenterComboBox.ItemsSource = AllUsers
        End If

#End Region

        SongCategorySettings.Clear()
        LinkCategorySettings.Clear()

        ' The presenters combo copies a list only when it is handed a new one, so the clock's
        ' presenters are gathered in a new list and handed over once the clock is loaded.
        Dim Presenters As New ObjectModel.ObservableCollection(Of Directory6.Contact)

        ' With no clock, the rules choice and item views are cleared rather than loaded.
        If _Clock Is Nothing Then

            StationRulesReference = 0
            UsePerClockRules = False

            ClockItemViews = Nothing

            Try
                SongGoalsTabItem.IsSelected = True
            Catch ex As Exception
                'Don't worry about it
            End Try
        Else

            If CType(Clock, ClockInfo)?.ShowPresenters IsNot Nothing Then
                For Each PresenterReference As Integer In CType(Clock, ClockInfo).ShowPresenters
                    ' Presenters are stored as contact references, and references with no matching
                    ' contact are dropped.
                    Dim Presenter = AllUsers.Where(Function(w) w.Reference = PresenterReference).FirstOrDefault()
                    If Presenter IsNot Nothing Then
                        Presenters.Add(Presenter)
                    End If
                Next
            End If

            ' Negative references are clamped to 0, which is the default-rules entry inserted at
            ' the head of the rules list. For example, -1 becomes 0.
            _StationRulesReference = Max(CType(_Clock, ClockInfo).StationRulesReference, 0)
            ' Backing fields are written directly, and the change notifications are raised only
            ' after the selected rules have been updated.
            _UsePerClockRules = _Clock.Settings.OverrideStationRules

            Await UpdateSelectedStationRulesAsync(False)

            NotifyPropertyChanged("UsePerClockRules")
            NotifyPropertyChanged("StationRulesReference")

            Try
                ' Show clocks open on the items tab; other clocks open on song goals when shown,
                ' otherwise on link goals.
                If CType(Clock, ClockInfo).ClockType = ClockInfo.ClockTypeEnum.ShowClock Then
                    ClockItemsTabItem.IsSelected = True
                ElseIf ShowSongCategories Then
                    SongGoalsTabItem.IsSelected = True
                ElseIf ShowLinkCategories Then
                    LinkGoalsTabItem.IsSelected = True
                End If
            Catch ex As Exception
                'Don't worry about it
            End Try

            Dim Settings As New List(Of CategorySettings)
            For Each Weighting As AttributeWeighting In Clock.Settings.SongCategoryWeightings
                ' Category 0 is skipped here, while the link loop also skips negative categories.
                If Weighting.ItemCategory = 0 Then Continue For

                Dim SongCategory As New CategorySettings With {.Weighting = Weighting}

                ' look for any existing rules...
                Clock.SongCategoryRules.TryGetValue(Weighting.ItemCategory, SongCategory.RuleSet)

                ' A missing rule set is created and added to the clock's own dictionary, so
                ' loading changes the clock and every category kept below has a rule set.
                If SongCategory.RuleSet Is Nothing Then
                    SongCategory.RuleSet = New MyriadDatabaseCore6.Schedule.Rules.RuleSet(MyriadItemTypes.SongTrack, MyriadDatabaseCore6.Schedule.Rules.RuleSet.SetTypeEnum.CategorySettings, CType(Clock, ClockInfo).ClockReference, Weighting.ItemCategory)
                    Clock.SongCategoryRules.Add(Weighting.ItemCategory, SongCategory.RuleSet)
                End If


                ' Only weightings with attribute info or a positive item count are shown. Those
                ' with a count but no info get a placeholder attribute with an empty description.
                If SongCategory?.Weighting?.AttributeInfo IsNot Nothing OrElse SongCategory.Weighting.ItemCount > 0 Then

                    If SongCategory.Weighting.AttributeInfo Is Nothing Then
                        SongCategory.Weighting.AttributeInfo = New StationAttribute(Station.FamilyStationId, MyriadItemTypes.SongTrack, AttributeTypeInfo.AttributesTypeEnum.Categories, Weighting.ItemCategory, "")
                    End If

                    Settings.Add(SongCategory)
                End If

            Next Weighting

            ' When sorting alphabetically, placeholder attributes with empty descriptions come
            ' first.
            If MyriadDatabase.DatabaseSettings.Media.SortAttributesAlphabetically = True Then Settings = Settings.OrderBy(Function(setting) setting.Weighting.AttributeInfo.Description).ToList

            SongCategorySettings.AddRange(Settings)

            ' This local shadows the LinkCategorySettings property, which is why the property is
            ' reached through Me further down.
            Dim LinkCategorySettings As New List(Of CategorySettings)
            For Each Weighting As AttributeWeighting In Clock.Settings.LinkCategoryWeightings

                If Weighting.ItemCategory <= 0 Then Continue For

                Dim LinkCategory As New CategorySettings With {.Weighting = Weighting}

                ' look for any existing rules...
                Clock.LinkCategoryRules.TryGetValue(Weighting.ItemCategory, LinkCategory.RuleSet)

                If LinkCategory.RuleSet Is Nothing Then
                    LinkCategory.RuleSet = New MyriadDatabaseCore6.Schedule.Rules.RuleSet(MyriadItemTypes.LinkTrack, MyriadDatabaseCore6.Schedule.Rules.RuleSet.SetTypeEnum.CategorySettings, CType(Clock, ClockInfo).ClockReference, Weighting.ItemCategory)
                    Clock.LinkCategoryRules.Add(Weighting.ItemCategory, LinkCategory.RuleSet)
                End If


                If LinkCategory?.Weighting?.AttributeInfo IsNot Nothing OrElse LinkCategory.Weighting.ItemCount > 0 Then

                    If LinkCategory.Weighting.AttributeInfo Is Nothing Then
                        LinkCategory.Weighting.AttributeInfo = New StationAttribute(Station.FamilyStationId, MyriadItemTypes.LinkTrack, AttributeTypeInfo.AttributesTypeEnum.Categories, Weighting.ItemCategory, "")
                    End If

                    LinkCategorySettings.Add(LinkCategory)
                End If

            Next Weighting

            If MyriadDatabase.DatabaseSettings.Media.SortAttributesAlphabetically = True Then LinkCategorySettings = LinkCategorySettings.OrderBy(Function(setting) setting.Weighting.AttributeInfo.Description).ToList

            Me.LinkCategorySettings.AddRange(LinkCategorySettings)

            ' Called once both category lists have been filled.
            UpdateCategoryWeightingsDisplay()

            Dim NewItemViews As New List(Of ClockItemViewModel)

            ' Start times are brought up to date before any item view model is built from the
            ' items.
            Await UpdateClockItemsStartTimesAsync()

            For Each clockItem In Clock.ClockItems

                Clock.ConfigureExistingLogItem(clockItem, _MyriadDatabase)

                ' A split item with a positive second information value takes its split group's
                ' title. The value is truncated, so 2.7 looks up group 2. If no group matches, the
                ' existing title is kept.
                If clockItem.ItemType = MyriadItemTypes.Split AndAlso clockItem.Information(1) > 0.0F AndAlso _SplitGroups IsNot Nothing Then

                    clockItem.ItemTitle = If((From g In _SplitGroups Where g.GroupId = ModGeneral.TruncateToInt32(clockItem.Information(1))).Select(Function(g) g.GroupTitle).FirstOrDefault, clockItem.ItemTitle)
                End If

                NewItemViews.Add(GetNewClockItemViewModel(clockItem, Log))
            Next clockItem

            ' The whole collection is replaced in one assignment instead of adding items one by
            ' one.
            ClockItemViews = New ObjectModel.ObservableCollection(Of ClockItemViewModel)(NewItemViews)

        End If

        ' A new collection is assigned in both branches, so the combo always takes a fresh copy.
        SelectedPresenters = Presenters

        If StationSettings IsNot Nothing Then
            ' New items default to Ignores when the station says they stop at the end, and to
            ' Synchronisation otherwise.
            _DefaultChainType = If(StationSettings.LogEditing.NewItemsStopAtEnd = True, LogItemChainTypeEnum.Ignores, LogItemChainTypeEnum.Synchronisation)
            SongCategorySeries.DefaultInterior = New SolidColorBrush(StationSettings.GetMyriadItemTypeBackColor(MyriadItemTypes.SongTrack))
        End If

        ' Not awaited, so the items tree fills in while the method carries on.
        PopulateAllItemsTreeAsync()

        ' Cleared last, so the changes made while loading do not mark the clock as edited.
        IsEdited = False
    End Sub

    ''' <summary>
    ''' Fills AllStationRules with the station's rule sets, preceded by a default entry.
    ''' </summary>
    Private Async Function LoadStationRulesListAsync() As Task
        Dim AllRules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesInformationAsync(Station.StationId, False, False)

        ' A null result becomes an empty list, so the default entry is always present.
        If AllRules Is Nothing Then AllRules = New List(Of StationRulesInformation)

        ' Reference 0 matches the clamped StationRulesReference used when a clock has no rules of
        ' its own.
        AllRules.Insert(0, New StationRulesInformation() With {.RulesReference = 0, .RulesName = My.Resources.RuleResources.UseDefaultStationRulesWithBracketsText})

        AllStationRules = AllRules
    End Function

End Class
End Namespace

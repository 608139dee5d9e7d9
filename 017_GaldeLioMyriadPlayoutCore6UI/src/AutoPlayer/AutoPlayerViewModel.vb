' Backs a WPF auto-player screen by mirroring a station's schedule into bindable collections, one
' per weekday plus a filtered list for today. It also exposes commands to clear items, eject, and
' play or pause the current item. Assigning Context detaches from the old context's callbacks,
' builds ItemViewModels, registers this object as the engine callback and starts reading the
' playlist folder. From then on, item-group callbacks rebuild the day lists through UpdateItems,
' item start and end callbacks refresh artwork, peak data and command availability, and playlist
' callbacks re-scan the folder. Every setter except CurrentImage's skips notification when the
' value is unchanged.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports Prism.Commands

Namespace AutoPlayer
''' <summary>
''' The context calls back into this object only between RegisterCallback and UnregisterCallback,
''' both issued from the Context setter.
''' </summary>
Public Class AutoPlayerViewModel
    Implements INotifyPropertyChanged, IAutoPlayerEngineCallback

    Private _Context As AutoPlayerContext

    Public Property Context As AutoPlayerContext
        Get
            Return _Context
        End Get
        Set(value As AutoPlayerContext)
            ' When the old context is Nothing the block always runs, even if value is also
            ' Nothing, so notifications and the playlist read still happen.
            If _Context Is Nothing OrElse Not _Context.Equals(value) Then
                ' The old context is unregistered first so it stops calling back into a view model
                ' that now shows another station.
                If _Context IsNot Nothing Then
                    _Context.UnregisterCallback(Me)
                End If
                _Context = value
                If _Context Is Nothing Then
                    ' Clearing in place instead of assigning a new collection keeps the
                    ' ItemViewModels setter, and so UpdateItems, from running; UpdateItems reads
                    ' _Context.ScheduleItems and needs a context.
                    Me.ItemViewModels.Clear()
                Else
                    ' Assigning a new collection runs the private setter, which calls UpdateItems;
                    ' registration comes after, so callbacks from this context find the day lists
                    ' already filled.
                    Me.ItemViewModels = New ObservableCollection(Of AutoPlayerItemViewModel)(_Context.ScheduleItems.Items.Select(Function(it) New AutoPlayerItemViewModel(it, _Context)))
                    _Context.RegisterCallback(Me)
                End If
                NotifyPropertyChanged("Context")
                ' HasOpenStation is derived from _Context and has no setter of its own, so it is
                ' notified by hand here.
                NotifyPropertyChanged("HasOpenStation")
                ' Not awaited, so the folder scan continues after the setter returns; it does
                ' nothing when the new context is Nothing.
                ReadPlaylistsAsync()
            End If
        End Set
    End Property

    Public ReadOnly Property HasOpenStation As Boolean
        Get
            Return _Context IsNot Nothing
        End Get
    End Property

    Private _SelectedItemViewModel As AutoPlayerItemViewModel
    Public Property SelectedItemViewModel As AutoPlayerItemViewModel
        Get
            Return _SelectedItemViewModel
        End Get
        Set(value As AutoPlayerItemViewModel)
            ' With no current selection the value is stored and notified even when it is Nothing.
            If _SelectedItemViewModel Is Nothing OrElse Not _SelectedItemViewModel.Equals(value) Then
                _SelectedItemViewModel = value
                NotifyPropertyChanged("SelectedItemViewModel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds one wrapper per schedule item; the day lists hold separate wrappers built by
    ''' UpdateItems, so a view model from a day list is not the same instance as one here.
    ''' </summary>
    Private _ItemViewModels As New ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property ItemViewModels As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _ItemViewModels
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            ' ObservableCollection does not override Equals, so this is a reference check and
            ' every newly built collection passes it.
            If _ItemViewModels Is Nothing OrElse Not _ItemViewModels.Equals(value) Then
                _ItemViewModels = value
                NotifyPropertyChanged("ItemViewModels")
                ' Every replacement re-splits the whole schedule into the day and today lists.
                UpdateItems()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Today's items still relevant at the time of the last rebuild; Nothing until UpdateItems
    ''' first runs.
    ''' </summary>
    Private _TodaysItems As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property TodaysItems As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _TodaysItems
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _TodaysItems Is Nothing OrElse Not _TodaysItems.Equals(value) Then
                _TodaysItems = value
                NotifyPropertyChanged("TodaysItems")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Day0Items to Day6Items match slots 0 to 6 of the schedule items' StartTime.DayOfWeek, are
    ''' replaced together by UpdateItems and are read by CanClearDay through Choose.
    ''' </summary>
    Private _Day0Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day0Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day0Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day0Items Is Nothing OrElse Not _Day0Items.Equals(value) Then
                _Day0Items = value
                NotifyPropertyChanged("Day0Items")
            End If
        End Set
    End Property

    Private _Day1Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day1Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day1Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day1Items Is Nothing OrElse Not _Day1Items.Equals(value) Then
                _Day1Items = value
                NotifyPropertyChanged("Day1Items")
            End If
        End Set
    End Property

    Private _Day2Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day2Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day2Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day2Items Is Nothing OrElse Not _Day2Items.Equals(value) Then
                _Day2Items = value
                NotifyPropertyChanged("Day2Items")
            End If
        End Set
    End Property

    Private _Day3Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day3Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day3Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day3Items Is Nothing OrElse Not _Day3Items.Equals(value) Then
                _Day3Items = value
                NotifyPropertyChanged("Day3Items")
            End If
        End Set
    End Property

    Private _Day4Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day4Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day4Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day4Items Is Nothing OrElse Not _Day4Items.Equals(value) Then
                _Day4Items = value
                NotifyPropertyChanged("Day4Items")
            End If
        End Set
    End Property

    Private _Day5Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day5Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day5Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day5Items Is Nothing OrElse Not _Day5Items.Equals(value) Then
                _Day5Items = value
                NotifyPropertyChanged("Day5Items")
            End If
        End Set
    End Property

    Private _Day6Items As ObservableCollection(Of AutoPlayerItemViewModel)
    Public Property Day6Items As ObservableCollection(Of AutoPlayerItemViewModel)
        Get
            Return _Day6Items
        End Get
        Private Set(value As ObservableCollection(Of AutoPlayerItemViewModel))
            If _Day6Items Is Nothing OrElse Not _Day6Items.Equals(value) Then
                _Day6Items = value
                NotifyPropertyChanged("Day6Items")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No equality check here, so every assignment notifies; GetCurrentImageAsync assigns it from a
    ''' worker thread.
    ''' </summary>
    Private _currentImage As ImageSource
    Public Property CurrentImage As ImageSource
        Get
            Return _currentImage
        End Get
        Private Set(value As ImageSource)
            _currentImage = value
            NotifyPropertyChanged("CurrentImage")
        End Set
    End Property

    Private _Levels As Multimedia6.LevelsStructure
    Public Property Levels As Multimedia6.LevelsStructure
        Get
            Return _Levels
        End Get
        Set(value As Multimedia6.LevelsStructure)
            ' The field is compared directly with no Nothing check, and notification happens only
            ' when the new reading differs.
            If _Levels.Equals(value) = False Then
                _Levels = value
                NotifyPropertyChanged("Levels")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Waveform data for the current media item; Nothing when peak files are disabled, the item is
    ''' not media, or the peak file could not be read.
    ''' </summary>
    Private _PeakFile As Multimedia6.PeakFile
    Public Property PeakFile As Multimedia6.PeakFile
        Get
            Return _PeakFile
        End Get
        Private Set(value As Multimedia6.PeakFile)
            If _PeakFile Is Nothing OrElse Not _PeakFile.Equals(value) Then
                _PeakFile = value
                NotifyPropertyChanged("PeakFile")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Replaced wholesale after each folder scan by ReadPlaylistsAsync, and set to Nothing if the
    ''' scan failed before any list was made.
    ''' </summary>
    Private _Playlists As New TrulyObservableCollection(Of AutoPlayerPlaylistInfo)
    Public Property Playlists As TrulyObservableCollection(Of AutoPlayerPlaylistInfo)
        Get
            Return _Playlists
        End Get
        Private Set(value As TrulyObservableCollection(Of AutoPlayerPlaylistInfo))
            If _Playlists Is Nothing OrElse Not _Playlists.Equals(value) Then
                _Playlists = value
                NotifyPropertyChanged("Playlists")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Alpha &amp;H7F is 127 of 255, so the default item background is about half transparent.
    ''' </summary>
    Private _ItemBackColor As Color = Color.FromArgb(&H7F, &HB6, &HC9, &HEA)
    Public Property ItemBackColor As Color
        Get
            Return _ItemBackColor
        End Get
        Set(value As Color)
            If Not _ItemBackColor.Equals(value) Then
                _ItemBackColor = value
                NotifyPropertyChanged("ItemBackColor")
            End If
        End Set
    End Property

    Private _ItemBorderColor As Color = Colors.DarkGray
    Public Property ItemBorderColor As Color
        Get
            Return _ItemBorderColor
        End Get
        Set(value As Color)
            If Not _ItemBorderColor.Equals(value) Then
                _ItemBorderColor = value
                NotifyPropertyChanged("ItemBorderColor")
            End If
        End Set
    End Property

    Private _ItemForeColor As Color = Colors.White
    Public Property ItemForeColor As Color
        Get
            Return _ItemForeColor
        End Get
        Set(value As Color)
            If Not _ItemForeColor.Equals(value) Then
                _ItemForeColor = value
                NotifyPropertyChanged("ItemForeColor")
            End If
        End Set
    End Property

    Private _SelectedItemBackColor As Color = Color.FromArgb(&H7F, &H32, &HCD, &H32)
    Public Property SelectedItemBackColor As Color
        Get
            Return _SelectedItemBackColor
        End Get
        Set(value As Color)
            If Not _SelectedItemBackColor.Equals(value) Then
                _SelectedItemBackColor = value
                NotifyPropertyChanged("SelectedItemBackColor")
            End If
        End Set
    End Property

    Private _SelectedItemForeColor As Color = Colors.White
    Public Property SelectedItemForeColor As Color
        Get
            Return _SelectedItemForeColor
        End Get
        Set(value As Color)
            If Not _SelectedItemForeColor.Equals(value) Then
                _SelectedItemForeColor = value
                NotifyPropertyChanged("SelectedItemForeColor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Alpha &amp;H3F is 63 of 255, a border about a quarter opaque in the same green as the
    ''' selected background.
    ''' </summary>
    Private _SelectedItemBorderColor As Color = Color.FromArgb(&H3F, &H32, &HCD, &H32)
    Public Property SelectedItemBorderColor As Color
        Get
            Return _SelectedItemBorderColor
        End Get
        Set(value As Color)
            If Not _SelectedItemBorderColor.Equals(value) Then
                _SelectedItemBorderColor = value
                NotifyPropertyChanged("SelectedItemBorderColor")
            End If
        End Set
    End Property
    Private _HeaderBackColor As Color = Colors.Navy
    Public Property HeaderBackColor As Color
        Get
            Return _HeaderBackColor
        End Get
        Set(value As Color)
            If Not _HeaderBackColor.Equals(value) Then
                _HeaderBackColor = value
                NotifyPropertyChanged("HeaderBackColor")
            End If
        End Set
    End Property

    Private _HeaderForeColor As Color = Colors.White
    Public Property HeaderForeColor As Color
        Get
            Return _HeaderForeColor
        End Get
        Set(value As Color)
            If Not _HeaderForeColor.Equals(value) Then
                _HeaderForeColor = value
                NotifyPropertyChanged("HeaderForeColor")
            End If
        End Set
    End Property

    Private _ZoomLevel As Double = 25.0
    Public Property ZoomLevel As Double
        Get
            Return _ZoomLevel
        End Get
        Set(value As Double)
            If Not _ZoomLevel.Equals(value) Then
                _ZoomLevel = value
                NotifyPropertyChanged("ZoomLevel")
            End If
        End Set
    End Property

    Public Sub ClearAllItems()
        ' CanClearAllItems is checked again because this method is public and can run without the
        ' command; AndAlso keeps the dialog from showing when the schedule is already empty.
        If CanClearAllItems() AndAlso MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.AreYouSureYouWantToClearAllAutoplayerItemsQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Context.ScheduleItems.Clear()
        End If
    End Sub

    Private _ClearAllCommand As DelegateCommand = New DelegateCommand(AddressOf ClearAllItems, AddressOf CanClearAllItems)
    Public ReadOnly Property ClearAllCommand As DelegateCommand
        Get
            Return _ClearAllCommand
        End Get
    End Property

    Private Function CanClearAllItems() As Boolean
        ' The null-conditional gives Nothing for a missing context, so the count is only read when
        ' a schedule exists.
        Return Context?.ScheduleItems IsNot Nothing AndAlso Context.ScheduleItems.Items.Count > 0
    End Function

    ''' <summary>
    ''' Takes an Object because the command parameter arrives from the view as the day index.
    ''' </summary>
    Private _ClearDayCommand As DelegateCommand(Of Object) = New DelegateCommand(Of Object)(AddressOf ClearItemsFromDay, AddressOf CanClearDay)
    Public ReadOnly Property ClearDayCommand As DelegateCommand(Of Object)
        Get
            Return _ClearDayCommand
        End Get
    End Property

    Public Sub ClearItemsFromDay(index As Object)
        ' Val turns the parameter, for example the string "3", into a number that IsInRange checks
        ' against 0 and 6 before the prompt shows; Context.DayInfos supplies that day's name for
        ' the prompt.
        If IsInRange(Val(index), 0, 6) AndAlso MessageBox.Show(String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.AreYouSureYouWantToClearAllAutoplayerItemsFrom0QuestionText, Context.DayInfos(index).DayName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Context.ScheduleItems.ClearItemsFromDay(Val(index))
        End If
    End Sub

    Private Function CanClearDay(index As Object) As Boolean
        ' Choose is one-based, so the +1 maps day index 0 to Day0Items; an index outside 0 to 6
        ' makes Choose return Nothing and the command is disabled.
        Dim dayColl As ObservableCollection(Of AutoPlayerItemViewModel) = Choose(index + 1, Day0Items, Day1Items, Day2Items, Day3Items, Day4Items, Day5Items, Day6Items)
        Return dayColl IsNot Nothing AndAlso dayColl.Any
    End Function

    Private _EjectCommand As DelegateCommand = New DelegateCommand(AddressOf EjectPlayer, AddressOf CanEjectPlayer)
    Public ReadOnly Property EjectCommand As DelegateCommand
        Get
            Return _EjectCommand
        End Get
    End Property

    ''' <summary>
    ''' Eject and play/pause are enabled only while the engine holds a current item;
    ''' EngineItemStarted and EngineItemEnded re-query both.
    ''' </summary>
    Private Function CanEjectPlayer() As Boolean
        Return Context?.AutoPlayerEngine?.CurrentItem IsNot Nothing
    End Function

    Private _PlayPauseCommand As DelegateCommand = New DelegateCommand(AddressOf PlayPause, AddressOf CanPlayPause)
    Public ReadOnly Property PlayPauseCommand As DelegateCommand
        Get
            Return _PlayPauseCommand
        End Get
    End Property

    Private Function CanPlayPause() As Boolean
        Return Context?.AutoPlayerEngine?.CurrentItem IsNot Nothing
    End Function

    ''' <summary>
    ''' Group callbacks go through DispatchService.Invoke rather than calling UpdateItems directly,
    ''' because it replaces collections the view is bound to.
    ''' </summary>
    Private Sub InvokeUpdateItems()
        DispatchService.Invoke(Sub() UpdateItems())
    End Sub

    Private Sub UpdateItems()
        ' dayLists(6) declares seven slots, 0 to 6, one per weekday index.
        Dim dayLists(6) As List(Of AutoPlayerItemViewModel)
        For i = 0 To 6
            dayLists(i) = New List(Of AutoPlayerItemViewModel)
        Next

        For Each it In _Context.ScheduleItems.Items
            ' StartTime.DayOfWeek is used directly as the slot, and each item gets a fresh wrapper
            ' here, separate from those in ItemViewModels.
            dayLists(it.StartTime.DayOfWeek).Add(New AutoPlayerItemViewModel(it, _Context))
        Next
        For d = 0 To 6
            ' Orders each day by seconds from midnight; List.Sort is not stable, so items starting
            ' at the same second have no fixed relative order.
            dayLists(d).Sort(Function(a, b) a.Item.StartTime.SecondsFromMidnight.CompareTo(b.Item.StartTime.SecondsFromMidnight))
        Next
        ' The old collections are emptied before being replaced so a view still bound to an old
        ' instance shows nothing stale; the setters then see a new reference and notify.
        TodaysItems?.Clear()
        Day0Items?.Clear()
        Day1Items?.Clear()
        Day2Items?.Clear()
        Day3Items?.Clear()
        Day4Items?.Clear()
        Day5Items?.Clear()
        Day6Items?.Clear()
        Day0Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(0))
        Day1Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(1))
        Day2Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(2))
        Day3Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(3))
        Day4Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(4))
        Day5Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(5))
        Day6Items = New ObservableCollection(Of AutoPlayerItemViewModel)(dayLists(6))
        ' GetIndexOfDay maps the system weekday to the slot numbering used by dayLists.
        Dim todayDayOfWeek As Integer = _Context.GetIndexOfDay(Now.DayOfWeek)
        Dim todaysList As List(Of AutoPlayerItemViewModel) = dayLists(todayDayOfWeek)
        Dim todaysFutureList As New List(Of AutoPlayerItemViewModel)
        ' At 14:00 (50400 s) an item at 15:00 (54000 s) is kept, an item at 13:30 (48600 s) is
        ' kept only if not yet Played, and a played 13:30 item is dropped.
        For Each item In todaysList
            If item.Item.StartTime.SecondsFromMidnight >= Now.TimeOfDay.TotalSeconds Then
                todaysFutureList.Add(item)
            ElseIf item.Item.PlayedStatus <> AutoPlayerItem.ItemPlayStateEnum.Played Then
                todaysFutureList.Add(item)
            End If
        Next

        TodaysItems = New ObservableCollection(Of AutoPlayerItemViewModel)(todaysFutureList)

        ' Both commands' enabled state depends on the counts just rebuilt, so the view is told to
        ' re-query them.
        ClearDayCommand.RaiseCanExecuteChanged()
        ClearAllCommand.RaiseCanExecuteChanged()
    End Sub

    Public Sub EngineItemStarted(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemStarted
        GetCurrentImageAsync()
        ' Peak data is read only for media items with peak files enabled; otherwise the previous
        ' item's waveform is cleared.
        If Context.MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled AndAlso item.Type = AutoPlayerItem.ItemTypeEnum.Media Then
            ReadCurrentPeakFileAsync()
        Else
            PeakFile = Nothing
        End If
        ' CurrentItem has just changed, and that is what CanEjectPlayer and CanPlayPause test.
        EjectCommand.RaiseCanExecuteChanged()
        PlayPauseCommand.RaiseCanExecuteChanged()
    End Sub

    Public Sub EngineItemPaused(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemPaused
    End Sub
    Public Sub EngineItemEnded(item As AutoPlayerItem) Implements IAutoPlayerEngineCallback.EngineItemEnded
        ' Artwork and waveform are dropped when the item ends so the view does not keep showing
        ' the finished item.
        CurrentImage = Nothing
        PeakFile = Nothing
        EjectCommand.RaiseCanExecuteChanged()
        PlayPauseCommand.RaiseCanExecuteChanged()
    End Sub

    Public Sub EnginePositionChanged() Implements IAutoPlayerEngineCallback.EnginePositionChanged
    End Sub

    Public Sub EnginePadListAdded(item As Object) Implements IAutoPlayerEngineCallback.EnginePadListAdded
    End Sub

    Public Sub EngineLevelsChanged(levels As AutoPlayerEngine.LevelChangedEventArgs) Implements IAutoPlayerEngineCallback.EngineLevelsChanged
        ' The Levels setter raises PropertyChanged only when the new structure differs from the
        ' stored one.
        Me.Levels = levels.Levels
    End Sub

    Public Sub ItemGroupChanged(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupChanged
        For Each newItem In group.Items
            Dim it As AutoPlayerItem = newItem
            ' Matches by reference to the underlying item, so items already wrapped are not added
            ' a second time.
            Dim oldItem = Me.ItemViewModels.Where(Function(v) ReferenceEquals(v.Item, it)).FirstOrDefault
            If oldItem Is Nothing Then
                ' Add does not run the ItemViewModels setter, so the day lists are rebuilt
                ' explicitly after the loop.
                Me.ItemViewModels.Add(New AutoPlayerItemViewModel(it, _Context))
            End If
        Next
        InvokeUpdateItems()
    End Sub

    Public Sub ItemGroupRemoved(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupRemoved
        ' Only the day and today lists are rebuilt from the schedule; ItemViewModels is not
        ' changed here.
        InvokeUpdateItems()
    End Sub

    Public Sub ItemGroupAdded(group As AutoPlayerItemGroup) Implements IAutoPlayerEngineCallback.ItemGroupAdded
        For Each item In group.Items
            ' Unlike ItemGroupChanged, every item in the group is wrapped without looking for an
            ' existing wrapper.
            Me.ItemViewModels.Add(New AutoPlayerItemViewModel(item, _Context))
        Next
        InvokeUpdateItems()
    End Sub

    Public Sub EngineListItemStarted(e As AutoPlayerEngine.PlayListItemEventArgs) Implements IAutoPlayerEngineCallback.EngineListItemStarted
        GetCurrentImageAsync()
        ' The type check uses the engine's CurrentItem, and unlike EngineItemStarted this does not
        ' re-query the eject and play/pause commands.
        If Context.MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled AndAlso Context.AutoPlayerEngine.CurrentItem.Type = AutoPlayerItem.ItemTypeEnum.Media Then
            ReadCurrentPeakFileAsync()
        Else
            PeakFile = Nothing
        End If
    End Sub

    Public Async Function ReadPlaylistsAsync() As Task
        If Context IsNot Nothing Then
            Dim files As ReadOnlyCollection(Of String)
            Dim autoPlayerPlaylists As List(Of AutoPlayerPlaylistInfo) = Nothing
            Try
                ' Only *.cls files directly in the AutoPlayer folder are read; if GetFiles throws,
                ' for example on a missing folder, autoPlayerPlaylists stays Nothing.
                files = My.Computer.FileSystem.GetFiles(Context.MyriadDatabase.FileLocations.AutoPlayer, FileIO.SearchOption.SearchTopLevelOnly, "*.cls")
                autoPlayerPlaylists = New List(Of AutoPlayerPlaylistInfo)
                For Each itemName In files
                    ' Each file gets a fresh ScheduledLogFile bound to this station.
                    Dim info As New GaldeLio.MyriadDatabaseCore6.ScheduledLogFile(Context.MyriadDatabase, Context.StationId, False)
                    ' Loads a day's period starting now; a file that fails to load is skipped
                    ' rather than listed.
                    If Await info.LoadFileAsync(itemName, Now, True, ScheduledLogFile.LoadPeriodEnum.Day, -1.0F) Then
                        Dim medList As MediaList = New MediaList(info.MediaItems, False)
                        ' The name drops the extension, so "Morning.cls" is listed as "Morning",
                        ' and the duration is MainLength rounded up to a whole second.
                        autoPlayerPlaylists.Add(New AutoPlayerPlaylistInfo With {.Name = IO.Path.GetFileNameWithoutExtension(itemName),
                                    .Path = itemName,
                                    .Duration = RoundUpToSecond(medList.MainLength),
                                    .ItemCount = medList.Items.Count})
                    End If
                Next
            Catch ex As Exception
                ' An exception after the list was created leaves the entries gathered so far, and
                ' those are published below.
                AppendException2(ex)
            End Try
            If autoPlayerPlaylists IsNot Nothing Then
                Playlists = New TrulyObservableCollection(Of AutoPlayerPlaylistInfo)(autoPlayerPlaylists)
            Else
                Playlists = Nothing
            End If
        End If
    End Function

    Private Async Sub EjectPlayer()
        Await Context.AutoPlayerEngine.EjectAsync()
    End Sub

    Private Async Sub PlayPause()
        ' Any state other than Playing resumes, so the single command toggles between the two.
        If Context.AutoPlayerEngine.State = GaldeLio.MyriadPlayoutCore6.AutoPlayer.AutoPlayerEngine.PlayerStateEnum.Playing Then
            Await Context.AutoPlayerEngine.PauseAsync()
        Else
            Await Context.AutoPlayerEngine.ResumeAsync()
        End If
    End Sub

    Private Async Sub ReadCurrentPeakFileAsync()
        Dim newPeakFile As Multimedia6.PeakFile
        ' Checked again here so the method stays correct when called on its own, not only from the
        ' callbacks that already test it.
        If Not Context.MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
            PeakFile = Nothing
            Exit Sub
        End If
        ' Awaiting an already completed task continues synchronously, so the read below runs on
        ' the caller's thread.
        Await Task.CompletedTask
        newPeakFile = Nothing
        Dim mediaItem = Context.AutoPlayerEngine.CurrentItem?.MediaItem
        If mediaItem IsNot Nothing Then
            newPeakFile = New Multimedia6.PeakFile
            ' Any result other than None discards the partly read data, leaving PeakFile Nothing
            ' so no waveform is shown.
            Dim err = newPeakFile.ReadAudioPeakFile(mediaItem.MediaLocation, False)
            If err <> Multimedia6.PeakFile.PeakFileErrorEnum.None Then
                newPeakFile = Nothing
            End If
        End If
        ' The assignment goes through DispatchService because PeakFile is bound by the view.
        DispatchService.Invoke(Sub() PeakFile = newPeakFile)
    End Sub

    Private Async Sub GetCurrentImageAsync()
        EnterMethod()
        ' Image lookup and loading run on a pool thread via Task.Run.
        Await Task.Run(Sub()

                           Dim bmp As BitmapImage = Nothing
                           Dim pli = Context.AutoPlayerEngine
                           Try
                               If pli.CurrentItem?.MediaItem?.ImageLocations IsNot Nothing Then
                                   If pli.CurrentItem?.MediaItem?.ImageLocations.Count > 0 Then
                                       ' Prefers the medium thumbnail of the first image and falls
                                       ' back to the full image; if neither file exists, bmp stays
                                       ' Nothing and the image is cleared.
                                       If CheckFileExists(pli.CurrentItem.MediaItem.ImageLocations(0).MediumThumbnailLocation) Then
                                           bmp = New BitmapImage(New Uri(pli.CurrentItem.MediaItem.ImageLocations(0).MediumThumbnailLocation))
                                       ElseIf CheckFileExists(pli.CurrentItem.MediaItem.ImageLocations(0).Location) Then
                                           bmp = New BitmapImage(New Uri(pli.CurrentItem.MediaItem.ImageLocations(0).Location))
                                       End If
                                   End If
                               End If
                           Catch ex As Exception
                               ' Errors are logged and leave bmp Nothing, so a failed load clears
                               ' the current image.
                               Append("Error reading item image: " & ex.Message, DebugMode.Error, DebugIndent.None)
                           End Try
                           ' Freezing lets a BitmapImage created on this worker thread be used by
                           ' the UI thread.
                           bmp?.Freeze()
                           CurrentImage = bmp
                       End Sub)
        ExitMethod()
    End Sub

    ''' <summary>
    ''' Create, delete and rename each re-scan the whole folder instead of editing Playlists in
    ''' place.
    ''' </summary>
    Public Async Sub PlaylistCreated() Implements IAutoPlayerEngineCallback.PlaylistCreated
        Await ReadPlaylistsAsync()
    End Sub

    Public Async Sub PlaylistDeleted() Implements IAutoPlayerEngineCallback.PlaylistDeleted
        Await ReadPlaylistsAsync()
    End Sub

    Public Async Sub PlaylistRenamed() Implements IAutoPlayerEngineCallback.PlaylistRenamed
        Await ReadPlaylistsAsync()
    End Sub

    ''' <summary>
    ''' Protected Friend lets derived classes and other code in the assembly raise change
    ''' notifications for this object.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
End Class

End Namespace

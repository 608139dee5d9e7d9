' Connects view tiles to the running application and opens the media grid and schedule log windows
' for a station. SetupViewTile adds a tile to ActiveTiles and attaches event handlers according to
' the interfaces it implements. When the tile has no SharedSettings yet, it also injects settings,
' database, station ids, Qae, media engine, directory, favourites and the current user, then
' starts the tile. TeardownViewTile reverses this: it stops the tile, detaches the same handlers,
' releases every injected reference and clears SharedSettings last, so a later SetupViewTile
' treats the tile as fresh. The observable properties raise PropertyChanged only when the stored
' value is Nothing or differs by Equals.
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Common
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Common
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.Players.Locations
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.Splits
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.MyriadSchedule6.Layouts
Imports NetSparkleUpdater
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.RibbonView
Imports GaldeLio.Common6.UI

Partial Public Class Application
    Inherits System.Windows.Application
    Implements INotifyPropertyChanged, IAppCallback

    ''' <summary>
    ''' Metrics sink shared by the whole class; it receives the automatic-update exit event and the
    ''' per-tile preference events built in SendTilePreferenceMetrics.
    ''' </summary>
    Friend AppMetrics As New GaldeLio.Common6.Metrics(Me, False)
    ''' <summary>
    ''' User copied into each tile when SetupViewTile injects its dependencies; it stays Nothing
    ''' until it is assigned elsewhere in the class.
    ''' </summary>
    Private _CurrentUser As MyriadUser

#Region "SparkleHandler"
    ''' <summary>
    ''' Declared WithEvents so that the Handles clause below can bind to the updater's
    ''' PreparingToExit event.
    ''' </summary>
    Friend WithEvents SparkleHandler As SparkleUpdater

    ''' <summary>
    ''' Records a metrics event just before the updater closes the application to install an update;
    ''' the cancel argument is left untouched, so the exit goes ahead.
    ''' </summary>
    Private Sub SparkleHandler_PreparingToExit(sender As Object, e As CancelEventArgs) Handles SparkleHandler.PreparingToExit
        AppMetrics.TrackEvent("ExitForAutomaticUpdate")
    End Sub
#End Region

    ''' <summary>
    ''' Builds a new AssemblyInfo from the executing assembly on every read, so callers that use it
    ''' often should keep the result.
    ''' </summary>
    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly)
        End Get
    End Property
    Private _AutoPlayerViewModel As AutoPlayerViewModel
    ''' <summary>
    ''' Notifies only on a real change: assigning the same instance twice raises PropertyChanged
    ''' once. While the field is Nothing, every assignment notifies, even assigning Nothing again.
    ''' </summary>
    Public Property AutoPlayerViewModel As AutoPlayerViewModel
        Get
            Return _AutoPlayerViewModel
        End Get
        Set(ByVal value As AutoPlayerViewModel)
            If _AutoPlayerViewModel Is Nothing OrElse Not _AutoPlayerViewModel.Equals(value) Then
                _AutoPlayerViewModel = value
                NotifyPropertyChanged("AutoPlayerViewModel")
            End If
        End Set
    End Property
    Private _MainPlayoutWindow As MainWindow
    ''' <summary>
    ''' Uses the same change-notification rule as AutoPlayerViewModel, but only code inside this
    ''' class can set it.
    ''' </summary>
    Friend Property MainPlayoutWindow As MainWindow
        Get
            Return _MainPlayoutWindow
        End Get
        Private Set(ByVal value As MainWindow)
            If _MainPlayoutWindow Is Nothing OrElse Not _MainPlayoutWindow.Equals(value) Then
                _MainPlayoutWindow = value
                NotifyPropertyChanged("MainPlayoutWindow")
            End If
        End Set
    End Property
    Private ReadOnly _AllMainWindows As New List(Of IMainWindowBasic)
    ''' <summary>
    ''' Returns the live list rather than a copy, so whatever a caller adds or removes changes the
    ''' shared set of main windows.
    ''' </summary>
    Friend ReadOnly Property AllMainWindows As List(Of IMainWindowBasic)
        Get
            Return _AllMainWindows
        End Get
    End Property
    Private _LayoutManager As LayoutManager
    Public Property LayoutManager As LayoutManager
        Get
            Return _LayoutManager
        End Get
        Set(ByVal value As LayoutManager)
            If _LayoutManager Is Nothing OrElse Not _LayoutManager.Equals(value) Then
                _LayoutManager = value
                NotifyPropertyChanged("LayoutManager")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sends one metrics event per tile-preference entry. For example, a key "Log" produces the
    ''' event "TilePreferences.Log.Preferences", carrying the text and numeric values that the entry
    ''' writes into the two fresh dictionaries. Nothing is sent while LayoutManager is Nothing.
    ''' </summary>
    Friend Sub SendTilePreferenceMetrics()
        Dim allCurrentTilePreferences As TilePreferencesDictionary
        If LayoutManager IsNot Nothing Then
            allCurrentTilePreferences = LayoutManager.GetAllCurrentTilePreferences(ActiveTiles)
            For Each kvp In allCurrentTilePreferences
                Dim preferences As New Dictionary(Of String, String)
                Dim preferencesD As New Dictionary(Of String, Double)
                kvp.Value.GetPreferenceMetrics(preferences, preferencesD)
                AppMetrics.TrackEvent("TilePreferences." & kvp.Key & ".Preferences", preferences, preferencesD)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The tile is added to ActiveTiles and its handlers are attached on every call. Dependencies
    ''' are injected only while SharedSettings is Nothing, so that null value marks a tile that has
    ''' not been set up yet. A Nothing tile is ignored completely.
    ''' </summary>
    Friend Sub SetupViewTile(ByVal newTile As IViewTile, ByVal databaseBase As MyriadDatabaseBase, ByVal stationId As Integer) Implements IAppCallback.SetupViewTile
        If newTile IsNot Nothing Then
            ActiveTiles.Add(newTile)
            Dim smartInfo As IViewTileSmartInfoSource = TryCast(newTile, IViewTileSmartInfoSource)
            If smartInfo IsNot Nothing Then
                ' Each AddHandler here has a matching RemoveHandler in TeardownViewTile; the two
                ' lists must be kept in step or tiles will keep raising into the application after
                ' teardown.
                AddHandler smartInfo.DisplaySmartInfo, AddressOf DisplaySmartInfoEventHandler
                AddHandler smartInfo.DisplayItemInfo, AddressOf DesktopAppShared.DisplayItemInfoEventHandler
            End If
            Dim editable As IViewTileEditable = TryCast(newTile, IViewTileEditable)
            If editable IsNot Nothing Then
                AddHandler editable.EditItem, AddressOf DesktopAppShared.EditItemEventHandler
                AddHandler editable.RecordItem, AddressOf DesktopAppShared.RecordItemEventHandler
                AddHandler editable.ImportFiles, AddressOf DesktopAppShared.ImportFilesEventHandlerAsync
                AddHandler editable.PublishItem, AddressOf DesktopAppShared.PublishItemEventHandlerAsync
            End If

            Dim replication As IViewTileReplication = TryCast(newTile, IViewTileReplication)
            If replication IsNot Nothing Then
                AddHandler replication.ReplicateItem, AddressOf DesktopAppShared.ReplicateItemEventHandlerAsync
            End If
            Dim scheduleLog As IViewTileScheduledLog = TryCast(newTile, IViewTileScheduledLog)
            If scheduleLog IsNot Nothing Then
                AddHandler scheduleLog.SegEditItem, AddressOf SegEditItemEventHandler
                AddHandler scheduleLog.ScheduleHours, AddressOf ScheduleHoursEventHandler
            End If


            Dim notification As IViewTileNotification = TryCast(newTile, IViewTileNotification)
            ' A tile with no EventSubscriber is neither subscribed to the notifier nor hooked for
            ' SendEventNotification; teardown applies the same test.
            If notification IsNot Nothing AndAlso notification.EventSubscriber IsNot Nothing Then
                notification.EventSubscriber.Subscribe(EventNotifier)
                AddHandler notification.SendEventNotification, AddressOf SendEventNotificationHandler
            End If
            With newTile
                If newTile.SharedSettings Is Nothing Then
                    ' Assigned before everything else, and this also makes the tile count as set
                    ' up for any later call.
                    .SharedSettings = My.Application.SharedSettings  'keep this first because other things depend on it
                    If TypeOf newTile Is IViewTileDatabaseBasic Then
                        With DirectCast(newTile, IViewTileDatabaseBasic)
                            .MyriadDatabaseBasic = databaseBase
                            .AppCallback = Me
                        End With
                    End If
                    ' The full database is given only when databaseBase really is a
                    ' MyriadDatabase. A tile that implements both database interfaces gets
                    ' AppCallback assigned twice with the same value.
                    If TypeOf newTile Is IViewTileDatabase AndAlso TypeOf databaseBase Is MyriadDatabase Then
                        With DirectCast(newTile, IViewTileDatabase)
                            .MyriadDatabase = databaseBase
                            .AppCallback = Me
                        End With
                    End If
                    If TypeOf newTile Is IViewTileStation Then
                        With DirectCast(newTile, IViewTileStation)
                            .StationId = stationId
                            ' Asks the database which station's attributes apply. With no database
                            ' the station itself is used, so stationId 4 gives AttributesStationId
                            ' 4.
                            .AttributesStationId = If(databaseBase IsNot Nothing, databaseBase.GetStationAttributesId(.StationId), .StationId)
                        End With
                    End If
                    If TypeOf newTile Is IViewTileLogEditable Then
                        AddHandler DirectCast(newTile, IViewTileLogEditable).DisplayLogView, AddressOf StationDisplayLogViewEventHandler
                    End If
                    If TypeOf newTile Is IViewTileQae Then
                        With DirectCast(newTile, IViewTileQae)
                            Dim stationInfo As ActiveStationInfo = Nothing
                            ' A negative stationId skips the lookup, so stationInfo stays Nothing.
                            ' Qae is then left unset and StationRecentInfo becomes Nothing.
                            If stationId >= 0 Then My.Application.ActiveStations.TryGetValue(stationId, stationInfo)
                            If stationInfo IsNot Nothing Then
                                ' Qae is handed over only when the tile's own StationId matches
                                ' the active station's id.
                                If CType(newTile, IViewTileStation).StationId = stationInfo.StationInfo.StationId Then
                                    .Qae = stationInfo.Qae
                                End If
                            End If
                            .StationRecentInfo = stationInfo?.StationRecentInformation
                        End With
                    End If
                    If TypeOf newTile Is IViewTileEngine Then
                        With DirectCast(newTile, IViewTileEngine)
                            Dim engine As MediaEngine = Nothing
                            If TypeOf newTile Is IViewTileStation Then
                                With DirectCast(newTile, IViewTileStation)
                                    ' A tile locked to an active station uses that station's
                                    ' engine. For example, LockToStationId 3 with station 3 active
                                    ' gives station 3's engine, while -1 or an inactive station
                                    ' falls back to the application's MediaEngine.
                                    If (.LockToStationId >= 0 AndAlso ActiveStations.ContainsKey(.LockToStationId)) Then
                                        engine = ActiveStations.Item(.LockToStationId).MediaEngine
                                    End If
                                End With
                            End If
                            If engine Is Nothing Then
                                engine = Me.MediaEngine
                            End If
                            .MediaEngine = engine
                            ' Becomes Nothing when there is no pad player.
                            .PadMediaList = PadMediaListPlayer?.MediaList
                        End With
                    End If
                    If TypeOf newTile Is IViewTileDirectory Then
                        DirectCast(newTile, IViewTileDirectory).DirectoryDatabase = DirectoryDatabase
                    End If
                    If TypeOf newTile Is IViewTilePlayout Then DirectCast(newTile, IViewTilePlayout).FavouritesModel = Favourites
                    If TypeOf newTile Is FavouritesSetView Then DirectCast(newTile, FavouritesSetView).ViewModel = Favourites
                    ' Assigned last, after every dependency the tile might read when it starts.
                    .CurrentUser = _CurrentUser
                    ' A failure in StartTile is swallowed so that the caller still gets a
                    ' registered, wired tile.
                    Try
                        .StartTile()
                    Catch ex As Exception
                        'just continue
                    End Try
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Works in order: remove the tile from ActiveTiles, stop it, log the user out, then detach
    ''' handlers and clear references. StopTile failures are ignored so that the cleanup after it
    ''' still runs.
    ''' </summary>
    Friend Sub TeardownViewTile(ByVal viewTile As IViewTile) Implements IAppCallback.TeardownViewTile
        ActiveTiles.Remove(viewTile) 'remove from collection
        With viewTile
            Try
                .StopTile(True)   'first stop it
            Catch ex As Exception
                'just continue
            End Try
            ' ProcessUserLoggingOut runs only for tiles that still hold a user, and the user is
            ' cleared afterwards so it is not repeated.
            If .CurrentUser IsNot Nothing Then
                'just ensure cleanup
                .ProcessUserLoggingOut()
                .CurrentUser = Nothing
            End If
        End With
        If TypeOf viewTile Is FavouritesSetView Then
            DirectCast(viewTile, FavouritesSetView).ViewModel = Nothing
        End If
        If TypeOf viewTile Is AutoPlayerView Then
            DirectCast(viewTile, AutoPlayerView).ViewModel = Nothing
        End If
        If TypeOf viewTile Is IViewRibbon Then
            ' Tiles that host ribbons have each ribbon unloaded; a Nothing list is skipped.
            Dim allRibbons As List(Of Telerik.Windows.Controls.RadRibbonView) = DirectCast(viewTile, IViewRibbon).GetAllRibbonViews
            If allRibbons IsNot Nothing Then
                For Each ribbon As RadRibbonView In allRibbons
                    UnloadRibbon(ribbon)
                Next
            End If
        End If
        Dim smartInfo As IViewTileSmartInfoSource = TryCast(viewTile, IViewTileSmartInfoSource)
        If smartInfo IsNot Nothing Then
            RemoveHandler smartInfo.DisplaySmartInfo, AddressOf DisplaySmartInfoEventHandler
            RemoveHandler smartInfo.DisplayItemInfo, AddressOf DesktopAppShared.DisplayItemInfoEventHandler
        End If
        Dim editable As IViewTileEditable = TryCast(viewTile, IViewTileEditable)
        If editable IsNot Nothing Then
            RemoveHandler editable.EditItem, AddressOf DesktopAppShared.EditItemEventHandler
            RemoveHandler editable.RecordItem, AddressOf DesktopAppShared.RecordItemEventHandler
            RemoveHandler editable.ImportFiles, AddressOf DesktopAppShared.ImportFilesEventHandlerAsync
            RemoveHandler editable.PublishItem, AddressOf DesktopAppShared.PublishItemEventHandlerAsync
        End If

        Dim replication As IViewTileReplication = TryCast(viewTile, IViewTileReplication)
        If replication IsNot Nothing Then
            RemoveHandler replication.ReplicateItem, AddressOf DesktopAppShared.ReplicateItemEventHandlerAsync
        End If

        Dim scheduleLog As IViewTileScheduledLog = TryCast(viewTile, IViewTileScheduledLog)
        If scheduleLog IsNot Nothing Then
            RemoveHandler scheduleLog.SegEditItem, AddressOf SegEditItemEventHandler
            RemoveHandler scheduleLog.ScheduleHours, AddressOf ScheduleHoursEventHandler
        End If


        Dim notification As IViewTileNotification = TryCast(viewTile, IViewTileNotification)
        If notification IsNot Nothing AndAlso notification.EventSubscriber IsNot Nothing Then
            ' Mirrors the subscription in SetupViewTile, including the test for a non-null
            ' EventSubscriber.
            notification.EventSubscriber.Unsubscribe()
            RemoveHandler notification.SendEventNotification, AddressOf SendEventNotificationHandler
        End If
        Dim playoutViewTile As IViewTileQae = TryCast(viewTile, IViewTileQae)
        If playoutViewTile IsNot Nothing Then
            playoutViewTile.Qae = Nothing
            playoutViewTile.StationRecentInfo = Nothing
        End If
        Dim splitStationViewTile As IViewTileSplitStation = TryCast(viewTile, IViewTileSplitStation)
        If splitStationViewTile IsNot Nothing Then
            ' SplitPlayer is never set in SetupViewTile, but it is still released here.
            splitStationViewTile.SplitPlayer = Nothing
        End If

        Dim engineTile = TryCast(viewTile, IViewTileEngine)
        If engineTile IsNot Nothing Then
            engineTile.MediaEngine = Nothing
            engineTile.PadMediaList = Nothing
        End If
        If TypeOf viewTile Is IViewTileDirectory Then
            DirectCast(viewTile, IViewTileDirectory).DirectoryDatabase = Nothing
        End If
        If TypeOf viewTile Is IViewTileDatabase Then
            With DirectCast(viewTile, IViewTileDatabase)
                'ensure that we release the database (sadly stylecop doweirdthings)
                .MyriadDatabase = Nothing
            End With
        End If
        If TypeOf viewTile Is IViewTileDatabaseBasic Then
            With DirectCast(viewTile, IViewTileDatabaseBasic)
                'ensure that we release the database (sadly stylecop doweirdthings)
                .MyriadDatabaseBasic = Nothing
                .AppCallback = Nothing
            End With
        End If
        If TypeOf viewTile Is IViewTileLogEditable Then
            RemoveHandler DirectCast(viewTile, IViewTileLogEditable).DisplayLogView, AddressOf StationDisplayLogViewEventHandler
        End If
        If TypeOf viewTile Is IViewTileStation Then
            With DirectCast(viewTile, IViewTileStation)
                ' A station id of -1 matches the negative value that SetupViewTile treats as
                ' meaning no station.
                .StationId = -1
                .AttributesStationId = 0
            End With
        End If
        With viewTile
            ' Cleared last, which returns the tile to the state SetupViewTile uses to decide that
            ' it needs full injection.
            .SharedSettings = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Uses reflection to find the first non-public instance method named OnUnloaded on
    ''' RadRibbonView and calls it with two Nothing arguments. If the method is missing, First
    ''' throws and the exception is swallowed. The Finally block turns key tips off in every case.
    ''' </summary>
    Public Sub UnloadRibbon(ByVal ribbon As RadRibbonView)
        If ribbon IsNot Nothing Then
            Try
                ' Get Ribbon type
                Dim ribbonType = GetType(RadRibbonView)

                ' Get the Unloaded method information
                Dim methods = ribbonType.GetMethods(System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                Dim unloaded = methods.Where(Function(m) m.Name = "OnUnloaded").First()

                ' Trigger the Unloaded method of ribbon
                unloaded.Invoke(ribbon, {Nothing, Nothing})
            Catch ex As Exception
            Finally
                KeyTipService.SetIsKeyTipsEnabled(ribbon, False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows one media grid window per station. A negative StationId is replaced by the first
    ''' active station's id. If an open grid window already shows that station, it is made visible,
    ''' restored and focused, jumps to MediaId when it is above 0, and the method returns. Otherwise
    ''' a new window owned by the main window is created.
    ''' </summary>
    Friend Sub DisplayMediaGridViewEventHandler(ByVal sender As FrameworkElement,
               ByVal e As IViewTileMediaEditable.DisplayMediaGridViewEventArgs)
        If e IsNot Nothing Then
            If e.StationId < 0 Then
                e.StationId = GetFirstActiveStationId()
            End If
            For Each w In My.Application.Windows
                If TypeOf w Is MediaGridWindow Then
                    With DirectCast(w, MediaGridWindow)
                        If .MediaGridView.StationId = e.StationId Then
                            Try
                                If .IsVisible = False Then .Show()
                                If .WindowState = WindowState.Minimized Then .WindowState = WindowState.Normal
                                .Focus()
                            Catch ex As Exception
                                'just ignore
                            End Try
                            If e.MediaId > 0 Then
                                .MediaGridView.JumpToMediaId(e.MediaId)
                            End If
                            Exit Sub
                        End If
                    End With
                End If
            Next
            Dim parentWindow As Window = My.Application.MainWindow
            Dim gridWindow = New MediaGridWindow With {.Owner = parentWindow}
            With gridWindow
                ' The grid tile goes through the usual setup, so it gets the same handlers and
                ' dependencies as any other tile.
                My.Application.SetupViewTile(.MediaGridView, e.Database, e.StationId)
                ' A default Rect has Width 0, so the first grid window is centred over the sender,
                ' or over MainWindow when sender is Nothing. Later windows reuse the bounds saved
                ' when the previous one unloaded.
                If MediaGridWindowLastPosition.Width > 0 Then
                    .Left = MediaGridWindowLastPosition.Left
                    .Top = MediaGridWindowLastPosition.Top
                    .Width = MediaGridWindowLastPosition.Width
                    .Height = MediaGridWindowLastPosition.Height
                    ' The saved bounds may come from a monitor layout that no longer exists, so
                    ' the window is moved back on screen if needed.
                    HelperWpf.EnsureWindowIsOnScreen(gridWindow)
                Else
                    HelperWpf.CenterOverElement(gridWindow, If(sender Is Nothing, MainWindow, sender))
                End If
                ' Every grid window receives the same preferences instance, so a change made in
                ' one window is seen by all of them.
                .MediaGridView.TilePreferences = _MediaGridWindowPreferences
                gridWindow.Show()
                If e.MediaId > 0 Then
                    gridWindow.MediaGridView.JumpToMediaId(e.MediaId)
                End If
                AddHandler gridWindow.Unloaded, Sub(s As Object, ee As RoutedEventArgs)
                                                    ' Saves the closing window's bounds so the next grid
                                                    ' window opens in the same place.
                                                    MediaGridWindowLastPosition = New Rect(gridWindow.Left, gridWindow.Top, gridWindow.Width, gridWindow.Height)
                                                End Sub
            End With
        End If
    End Sub

    ''' <summary>
    ''' Starts as an empty Rect until the first grid window unloads.
    ''' </summary>
    Friend MediaGridWindowLastPosition As Rect
    Private _MediaGridWindowPreferences As MediaGridTilePreferences
    Public Property MediaGridWindowPreferences As MediaGridTilePreferences
        Get
            Return _MediaGridWindowPreferences
        End Get
        Set(ByVal value As MediaGridTilePreferences)
            If _MediaGridWindowPreferences Is Nothing OrElse Not _MediaGridWindowPreferences.Equals(value) Then
                _MediaGridWindowPreferences = value
                NotifyPropertyChanged("MediaGridWindowPreferences")
            End If
        End Set
    End Property
    Private _LogWindowPreferences As LogWindowPreferences
    Public Property LogWindowPreferences As LogWindowPreferences
        Get
            ' Created on first read, so callers never get Nothing unless Nothing is assigned
            ' afterwards.
            If _LogWindowPreferences Is Nothing Then
                _LogWindowPreferences = New LogWindowPreferences()
            End If
            Return _LogWindowPreferences
        End Get
        Set(ByVal value As LogWindowPreferences)
            If _LogWindowPreferences Is Nothing OrElse Not _LogWindowPreferences.Equals(value) Then
                _LogWindowPreferences = value
                NotifyPropertyChanged("LogWindowPreferences")
            End If
        End Set
    End Property

    Private Sub ScheduleHoursEventHandler(ByVal sender As IViewTileScheduledLog, ByVal e As IViewTileScheduledLog.ScheduleHoursEventArgs)
        ' Uses the window that hosts the tile as the owner of a newly created schedule log window,
        ' and never offers the show-scheduled-log option.
        ShowScheduleLogWindow(Window.GetWindow(sender), e, False)
    End Sub
    ''' <summary>
    ''' Only the first open ScheduleLogWindow is checked. If it shows the requested station, it is
    ''' restored, switched to the requested mode and focused; the requested hours are not applied to
    ''' it. Otherwise a new window is created, for example when station 1 is open and station 2 is
    ''' requested.
    ''' </summary>
    Friend Sub ShowScheduleLogWindow(ByVal parentWindow As Window, ByVal e As IViewTileScheduledLog.ScheduleHoursEventArgs, ByVal displayShowScheduledLogOption As Boolean)
        Dim logWindow = DirectCast(My.Application.Windows.Cast(Of Object).Where(Function(w) TypeOf w Is ScheduleLogWindow).FirstOrDefault(), ScheduleLogWindow)
        If logWindow IsNot Nothing AndAlso logWindow.ScheduleLogControl.StationId = e.StationId Then
            Try
                If logWindow.WindowState = WindowState.Minimized Then logWindow.WindowState = WindowState.Normal
                logWindow.SetMode(e.Mode)
                logWindow.Focus()
            Catch ex As Exception
                'just ignore
            End Try
        Else
            ' Only a newly created window receives the hour range and the show-scheduled-log
            ' option.
            logWindow = New ScheduleLogWindow(e.Database, e.StationId, e.Mode, displayShowScheduledLogOption, e.StartHourUtc, e.EndHourUtc, My.Application) With {.Owner = parentWindow}
            logWindow.Show()
            ' The Unloaded handler does nothing, so no window state is saved when a schedule log
            ' window closes.
            AddHandler logWindow.Unloaded, Sub(s, ee)
                                               'don't need to do anything
                                           End Sub
        End If
    End Sub
End Class

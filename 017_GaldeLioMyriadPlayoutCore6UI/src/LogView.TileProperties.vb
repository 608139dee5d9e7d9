' Hosts the dependency properties, notifying properties and tile-interface members of the station
' log view. The central chain runs from MyriadDatabaseBasic to StationId to Log. Assigning a
' database rewires its settings and SQL change notifications. Choosing a station loads that
' station's shared playout log and its StationInfo. Setting the log moves the on-air controller
' subscription onto the new log. StartTile and StopTile toggle the started flag that decides
' whether a station change reloads the visible items. GetXml and SetXml round-trip the locked
' station, SmartInfo engine id and highlight-notification flag.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.Common6.Metrics
Imports GongSolutions.Wpf.DragDrop
Imports Newtonsoft.Json

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
    Implements IDragSource, IDropTarget
    Implements IRowReorderBehaviorDropHandler
    Implements IViewTileSmartInfoSource
    Implements IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon
    Implements IViewTilePlayout
    Implements GaldeLio.MyriadDatabaseCore6.IViewTileEngine
    Implements IViewTileQae
    Implements IViewTileHardware
    Implements GaldeLio.MyriadDatabaseCore6.IViewTileDirectory
    Implements GaldeLio.MyriadDatabaseCore6.IViewTileReplication
    Implements IViewTileScheduledLog
    Implements GaldeLio.MyriadDatabaseCore6.IViewTileNotification
    Implements IViewTilePreferences
    Implements IJogable

    ''' <summary>
    ''' Every notifying setter in this class funnels through here, passing its property name as a
    ''' literal string, so a renamed property must have its string changed too.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Has no CLR wrapper here and registers a null change callback, so the value is only stored
    ''' for bindings, and its default is Nothing.
    ''' </summary>
    Public Shared ReadOnly AdditionalHomeRibbonContentProperty As DependencyProperty = DependencyProperty.Register(
        "AdditionalHomeRibbonContent",
        GetType(Object),
        GetType(LogView),
        New PropertyMetadata(CType(Nothing, PropertyChangedCallback))
        )

    ''' <summary>
    ''' Returns False in every case, whatever else is set on the view.
    ''' </summary>
    Public ReadOnly Property ShowInternalFeatures As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False, which also becomes the getter's fallback when reading fails.
    ''' </summary>
    Public Shared ReadOnly RemoteModeProperty As DependencyProperty = DependencyProperty.Register(
        "RemoteMode",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(False)
        )

    ''' <summary>
    ''' Is this an embedded audio log (if true) - some functionality will not be available
    ''' </summary>
    Public Property RemoteMode As Boolean
        Get
            ' The getter can be called from any thread: on the owning thread it reads directly,
            ' otherwise it blocks on Dispatcher.Invoke to read the value there. Any exception from
            ' either path is reported as False, the same as the default.
            Try
                If CheckAccess() Then
                    Return CBool(GetValue(RemoteModeProperty))
                End If
                Return CBool(Dispatcher.Invoke(Function() As Object
                                                   Return GetValue(RemoteModeProperty)
                                               End Function))

            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(value As Boolean)
            SetValue(RemoteModeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False; the wrapper reads and writes directly, so it must be used on the view's
    ''' own thread.
    ''' </summary>
    Public Shared ReadOnly IsRibbonCompactModeProperty As DependencyProperty = DependencyProperty.Register(
        "IsRibbonCompactMode",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(False)
        )

    Public Property IsRibbonCompactMode As Boolean
        Get
            Return CBool(GetValue(IsRibbonCompactModeProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsRibbonCompactModeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so SmartInfo is on unless a binding or caller turns it off.
    ''' </summary>
    Public Shared ReadOnly SmartInfoEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "SmartInfoEnabled",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(True)
        )

    Public Property SmartInfoEnabled As Boolean
        Get
            Return CBool(GetValue(SmartInfoEnabledProperty))
        End Get
        Set(value As Boolean)
            SetValue(SmartInfoEnabledProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Registered with only a null callback, so its default is the Boolean default, False.
    ''' AdvancedLogDisplayMode can only become True while this is True.
    ''' </summary>
    Public Shared ReadOnly MyriadScheduleModeProperty As DependencyProperty = DependencyProperty.Register(
        "MyriadScheduleMode",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(CType(Nothing, PropertyChangedCallback))
        )

    Public Property MyriadScheduleMode As Boolean
        Get
            Return CBool(GetValue(MyriadScheduleModeProperty))
        End Get
        Set(value As Boolean)
            SetValue(MyriadScheduleModeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The check also passes when the stored value is Nothing, so assigning Nothing over Nothing
    ''' still raises the notification.
    ''' </summary>
    Public Property StationEnabler As StationEnablerCodeInfo
        Get
            Return _StationEnabler
        End Get
        Set(value As StationEnablerCodeInfo)
            If _StationEnabler Is Nothing OrElse _StationEnabler.Equals(value) = False Then
                _StationEnabler = value
                NotifyPropertyChanged("StationEnabler")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same registration pattern as MyriadScheduleMode: default False and no change callback.
    ''' </summary>
    Public Shared ReadOnly IsScheduleProModeProperty As DependencyProperty = DependencyProperty.Register(
        "IsScheduleProMode",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(CType(Nothing, PropertyChangedCallback))
        )

    Public Property IsScheduleProMode As Boolean
        Get
            Return CBool(GetValue(IsScheduleProModeProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsScheduleProModeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Default False; it has no change callback, so consumers must bind to or read the value
    ''' themselves.
    ''' </summary>
    Public Shared ReadOnly MultiStationVoiceTrackingProperty As DependencyProperty = DependencyProperty.Register(
        "MultiStationVoiceTracking",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(CType(Nothing, PropertyChangedCallback))
        )

    Public Property MultiStationVoiceTracking As Boolean
        Get
            Return CBool(GetValue(MultiStationVoiceTrackingProperty))
        End Get
        Set(value As Boolean)
            SetValue(MultiStationVoiceTrackingProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Default False with no change callback; the wrapper is a plain GetValue and SetValue pair.
    ''' </summary>
    Public Shared ReadOnly InLogWindowProperty As DependencyProperty = DependencyProperty.Register(
        "InLogWindow",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(CType(Nothing, PropertyChangedCallback))
        )

    Public Property InLogWindow As Boolean
        Get
            Return CBool(GetValue(InLogWindowProperty))
        End Get
        Set(value As Boolean)
            SetValue(InLogWindowProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, unlike the other Boolean flags in this file.
    ''' </summary>
    Public Shared ReadOnly AutoJumpToNowOnStartupProperty As DependencyProperty = DependencyProperty.Register(
        "AutoJumpToNowOnStartup",
        GetType(Boolean),
        GetType(LogView),
        New PropertyMetadata(True)
        )

    Public Property AutoJumpToNowOnStartup As Boolean
        Get
            Return CBool(GetValue(AutoJumpToNowOnStartupProperty))
        End Get
        Set(value As Boolean)
            SetValue(AutoJumpToNowOnStartupProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Advanced mode is gated on MyriadScheduleMode. For example, setting True while
    ''' MyriadScheduleMode is False stores False, and if the stored value was already False nothing
    ''' refreshes or notifies.
    ''' </summary>
    Public Property AdvancedLogDisplayMode As Boolean
        Get
            Return _AdvancedLogDisplayMode
        End Get
        Set(value As Boolean)
            If Not MyriadScheduleMode Then
                value = False
            End If
            If Not _AdvancedLogDisplayMode.Equals(value) Then
                _AdvancedLogDisplayMode = value
                ' Only the switch back to normal mode recalculates the item count before
                ' refreshing. The count is recalculated first so RefreshDisplay uses it.
                If Not _AdvancedLogDisplayMode Then RecalculateLogItemDisplayCount()
                RefreshDisplay()
                NotifyPropertyChanged("AdvancedLogDisplayMode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The title comes from the localized string resources, so it follows the UI culture.
    ''' </summary>
    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return My.Resources.PlayoutStringResources.StationLogText
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Notifies only on a real change, so re-applying the same state from a layout causes no
    ''' binding churn.
    ''' </summary>
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
        Get
            Return _IsRibbonMinimised
        End Get
        Set(value As Boolean)
            If Not _IsRibbonMinimised.Equals(value) Then
                _IsRibbonMinimised = value
                NotifyPropertyChanged("IsRibbonMinimised")
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with StationEnabler, a stored Nothing always counts as a change.
    ''' </summary>
    Public Property SharedSettings As SharedSettings Implements IViewTileDatabase.SharedSettings
        Get
            Return _SharedSettings
        End Get
        Set(value As SharedSettings)

            If _SharedSettings Is Nothing OrElse _SharedSettings.Equals(value) = False Then
                _SharedSettings = value
                NotifyPropertyChanged("SharedSettings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents, but subscriptions to the concrete database's SettingsChanged are
    ''' managed by hand in the setter below.
    ''' </summary>
    WithEvents _MyriadDatabaseBasic As MyriadDatabaseBase
    ''' <summary>
    ''' Only a different instance, by reference, triggers the rewiring. Re-assigning the same
    ''' database does nothing, so no handlers or notifications are duplicated.
    ''' </summary>
    Public Property MyriadDatabaseBasic As MyriadDatabaseBase Implements IViewTileDatabaseBasic.MyriadDatabaseBasic
        Get
            Return _MyriadDatabaseBasic
        End Get
        Set(value As MyriadDatabaseBase)
            If value IsNot _MyriadDatabaseBasic Then ' Do we have a new db passed in?
                ' The old log's controller handler is detached here. If the Log setter later
                ' detaches it again, RemoveHandler for a delegate that is not attached has no
                ' effect.
                If _Log IsNot Nothing And TypeOf _Log Is MyriadLog Then
                    Dim ml As MyriadLog = CType(_Log, MyriadLog)
                    RemoveHandler ml.OnAirControl.IsControllerChangedEvent, AddressOf OnAirControllerChangedEventHandler
                End If
                ' The old database's SettingsChanged handler is removed before the field is
                ' replaced, because afterwards the old instance can no longer be reached to
                ' unsubscribe.
                If TypeOf _MyriadDatabaseBasic Is MyriadDatabase Then
                    ' If theres a database, Remove the event handler before assigning a new value, to prevent unwanted chanined events.
                    RemoveHandler CType(_MyriadDatabaseBasic, MyriadDatabase).SettingsChanged, AddressOf MyriadDatabaseSettingsChanged
                End If

                _MyriadDatabaseBasic = value ' Assign the new value

                If _MyriadDatabaseBasic IsNot Nothing Then
                    If TypeOf _MyriadDatabaseBasic Is MyriadDatabase Then
                        Dim myriadDatabase As MyriadDatabase = CType(_MyriadDatabaseBasic, MyriadDatabase)
                        ' Azure does not accept these notifications
                        If Not myriadDatabase.IsDatabaseInAzure Then
                            ' A SqlNotification watching playout-log changes is created for each
                            ' new MyriadDatabase not hosted in Azure.
                            _DatabaseNotification = New SqlNotification(
                                "LogView", CType(_MyriadDatabaseBasic, MyriadDatabase).GetDatabaseConnectionString(),
                                SqlNotification.ChangeSource.PlayoutLog, False
                            )
                        End If
                        AddHandler myriadDatabase.SettingsChanged, AddressOf MyriadDatabaseSettingsChanged
                    End If
                Else
                    ' With no database, the log, notification and station are cleared. StationId =
                    ' -1 stores -1 internally, but if LockToStationId is 3 the StationId getter
                    ' still returns 3.
                    Log = Nothing
                    _DatabaseNotification = Nothing
                    StationId = -1
                End If
                ' Both names are raised because MyriadDatabase is a typed view over the same
                ' field.
                NotifyPropertyChanged("MyriadDatabase")
                NotifyPropertyChanged("MyriadDatabaseBasic")
                ' Re-queries every delegate command's CanExecute, since most depend on having a
                ' database.
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns Nothing when the stored database is only a MyriadDatabaseBase. The setter routes
    ''' through MyriadDatabaseBasic, so all rewiring happens in one place.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase
        Get
            If TypeOf _MyriadDatabaseBasic Is MyriadDatabase Then
                Return CType(_MyriadDatabaseBasic, MyriadDatabase)
            End If
            Return Nothing
        End Get
        Set(value As MyriadDatabase)
            MyriadDatabaseBasic = value
        End Set
    End Property

    ''' <summary>
    ''' A negative value means unlocked. A lock of 0 or more is pushed into StationId only when a
    ''' database exists. Setting it back to -1 leaves the current station as it is.
    ''' </summary>
    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(value As Integer)
            If Not _LockToStationId.Equals(value) Then
                _LockToStationId = value
                If _LockToStationId >= 0 And _MyriadDatabaseBasic IsNot Nothing Then
                    StationId = _LockToStationId
                End If
                NotifyPropertyChanged(
                    "LockToStationId"
                )
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lock wins on read: with LockToStationId = 5 and an internal id of 2, the getter returns
    ''' 5.
    ''' </summary>
    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            If _LockToStationId >= 0 Then
                Return _LockToStationId
            End If
            Return _InternalStationId
        End Get
        Set(value As Integer)
            Debug.Print("LV_Log.StationId - Start")
            If _MyriadDatabaseBasic IsNot Nothing Then
                ' With a database present the lock overrides the request. For example, setting 2
                ' with lock 5 becomes 5, so a locked tile cannot be moved to another station.
                If _LockToStationId >= 0 Then value = _LockToStationId
            End If
            If Not _InternalStationId.Equals(value) Then
                _InternalStationId = value
                If _InternalStationId >= 0 AndAlso _MyriadDatabaseBasic IsNot Nothing Then
                    Debug.Print("LV_Log.StationId - Get Play Log")
                    ' Fetches the database's shared playout log for the station, passing False as
                    ' the second argument.
                    Log = _MyriadDatabaseBasic.GetSharedPlayoutLog(_InternalStationId, False)
                    If MyriadDatabase IsNot Nothing Then
                        Dim info As StationInfo = Nothing
                        ' TryGetValue leaves info as Nothing for an unknown station, so
                        ' StationInfo is cleared rather than left stale.
                        MyriadDatabase.Stations.TryGetValue(StationId, info)
                        Me.StationInfo = info
                    End If
                Else
                    Log = Nothing
                    StationInfo = Nothing
                End If

                ' Before StartTile the items are not rebuilt here; StartTile loads them itself
                ' when the tile starts.
                If _IsTileStarted Then
                    ' Only reset items, if the tile as been started. If this is a tile start, the Tile start will initiate display of a log.
                    ' When Tiles are started, these details are not set - we don't want to change View because of an sudden update
                    If _Log IsNot Nothing Then
                        ' AddItemsAsync is posted through the dispatch service and not awaited, so
                        ' the setter returns and raises StationId before the items are loaded.
                        GaldeLio.Common6.DispatchService.InvokeAsync(
                        Async Sub()
                            Await AddItemsAsync()
                        End Sub
                    )
                    Else
                        VisibleLogViewItems = Nothing
                    End If
                End If

                ' The last trashed item belongs to the old station, so it is dropped on every
                ' station change.
                LastTrashedLogItem = Nothing
                NotifyPropertyChanged("StationId")
            End If
            Debug.Print("LV_Log.StationId - Complete")
        End Set
    End Property

    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Posts to the view's dispatcher, so the notification and the command re-query run on the UI
    ''' thread whichever thread raised the controller change.
    ''' </summary>
    Private Sub OnAirControllerChangedEventHandler(sender As OnAirControl)
        ' Update Controls enabled to permit multiple concurrent voice tracking.
        If sender IsNot Nothing Then
            Me.Dispatcher.InvokeAsync(
            Sub()
                NotifyPropertyChanged("IsHighlitHourEditable")
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End Sub
        )
        End If
    End Sub

    ''' <summary>
    ''' The setter is private and has no equality check. It is driven by the StationId and
    ''' MyriadDatabaseBasic setters and always raises Log and HasLog.
    ''' </summary>
    Public Property Log As ILog
        Get
            Return _Log
        End Get
        Private Set(ByVal Value As ILog)
            ' TypeOf is False for Nothing, so only a MyriadLog enters here. Its OnAirControl
            ' subscription is detached before the log is replaced.
            If _Log IsNot Nothing And TypeOf _Log Is MyriadLog Then
                ' Get Old Controller
                ' Special Case for MyriadLog, Remove handled voer trapping Onair Controller change
                Dim ml As MyriadLog = CType(_Log, MyriadLog)
                RemoveHandler ml.OnAirControl.IsControllerChangedEvent, AddressOf OnAirControllerChangedEventHandler
            End If

            _Log = Value

            If _Log IsNot Nothing And TypeOf _Log Is MyriadLog Then
                ' Get New Controller
                ' Special Case for MyriadLog, Monitor Onair Controller change
                Dim ml As MyriadLog = CType(_Log, MyriadLog)
                ' Keeps exactly one controller subscription, on the current log, so
                ' IsHighlitHourEditable and command states track it.
                AddHandler ml.OnAirControl.IsControllerChangedEvent, AddressOf OnAirControllerChangedEventHandler
            End If
            NotifyPropertyChanged("Log")
            NotifyPropertyChanged("HasLog")
        End Set
    End Property

    ''' <summary>
    ''' Has no setter of its own; the Log setter raises its change.
    ''' </summary>
    Public ReadOnly Property HasLog As Boolean
        Get
            Return _Log IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' If the view has negotiated a StationInfo object for an in use StationId value, expose it here.
    ''' </summary>
    Public Property StationInfo As StationInfo
        Get
            Return _StationInfo
        End Get
        Set(value As StationInfo)
            ' A stored Nothing always counts as a change; other values use Equals.
            If _StationInfo Is Nothing OrElse _StationInfo.Equals(value) = False Then
                _StationInfo = value
                NotifyPropertyChanged("StationInfo")
            End If

        End Set
    End Property

    Public Property FavouritesModel As FavouritesModel Implements IViewTilePlayout.FavouritesModel

    Public Property HardwareManager As HardwareManager Implements IViewTileHardware.HardwareManager

    ''' <summary>
    ''' One property satisfies both database tile interfaces, so both see the same callback
    ''' instance.
    ''' </summary>
    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback, IViewTileDatabaseBasic.AppCallback

    WithEvents _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements GaldeLio.MyriadDatabaseCore6.IViewTileStation.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' This is a reference comparison. IsCurrentUserGaldeLio depends on the user, so it is
            ' raised too.
            If value IsNot _CurrentUser Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
                NotifyPropertyChanged("IsCurrentUserGaldeLio")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns False with no user; otherwise it compares the user's GUID text against a fixed GUID,
    ''' ignoring case.
    ''' </summary>
    Public ReadOnly Property IsCurrentUserGaldeLio As Boolean
        Get
            If CurrentUser Is Nothing Then Return False
            Return CType(CurrentUser, Contact).GUID.ToString.Equals("E1CF67CF-D839-471A-A1BC-C864299D4B82", StringComparison.InvariantCultureIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Store all layout preferences.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
        ' Logging out only saves layout preferences; it does not clear the database or station.
        StorePreferences()
    End Sub

    ''' <summary>
    ''' Does nothing while _TilePreferences is Nothing. Otherwise it captures the grid's column
    ''' layout as JSON and clamps the hour count to at least one, so 0 is stored as 1 and 3 stays 3.
    ''' </summary>
    Public Sub StorePreferences()
        If _TilePreferences IsNot Nothing Then
            With _TilePreferences
                Dim gp As New GridLayoutPreferences
                gp.SetFromGrid(LogItemsGridView, True)
                .AdvancedViewColumnLayout = JsonConvert.SerializeObject(gp)

                .AdvancedViewNumberOfHours = Max(AdvancedViewNumberOfHours, 1)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Read-only auto-property; this file assigns no value to it.
    ''' </summary>
    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements GaldeLio.MyriadDatabaseCore6.IViewTileEngine.MetricsWatcher

    ' Mediaengine is requried to teardown the media associated with a vt item
    Public Property MediaEngine As MediaEngine Implements GaldeLio.MyriadDatabaseCore6.IViewTileEngine.MediaEngine

    Public Property PadMediaList As MediaList Implements GaldeLio.MyriadDatabaseCore6.IViewTileEngine.PadMediaList

    Public Property DirectoryDatabase As DirectoryDatabase Implements GaldeLio.MyriadDatabaseCore6.IViewTileDirectory.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse _DirectoryDatabase.Equals(value) = False Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ribbon Control not within a XAML Markup Template.
    ''' </summary>
    Public Function GetAllRibbonViews() As List(Of RadRibbonView) Implements GaldeLio.MyriadDatabaseCore6.IViewRibbon.GetAllRibbonViews
        ' Builds a new one-item list on each call, so callers may change the list without
        ' affecting the view.
        Dim ctrls As New List(Of RadRibbonView)
        ctrls.Add(RibbonControl)
        Return ctrls
    End Function
#End Region

#Region "Controls"

    ''' <summary>
    ''' Persisted by GetXml and restored by SetXml with a default of 0.
    ''' </summary>
    Public Property SmartInfoEngineId As Integer Implements IViewTileSmartInfoSource.SmartInfoEngineId

#End Region
#Region "Tiles"

#End Region

#Region "TILE LAYOUT METHODS"

    Public Sub RestartTile() Implements IViewTilePlayout.RestartTile

    End Sub


    ''' <summary>
    ''' Marks the tile started and shows the current log; station changes reload it from then on.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        ' The flag is set before dispatching, so station changes after this point reload the
        ' items. If no log is set yet, nothing is shown until a station is chosen.
        _IsTileStarted = True
        If _Log IsNot Nothing Then
            GaldeLio.Common6.DispatchService.InvokeAsync(
                Async Sub()
                    Await AddItemsAsync()
                End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the started flag stops StationId changes from reloading items. Any exception from
    ''' stopping the follow timer is discarded so the stop completes.
    ''' </summary>
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
        LastTrashedLogItem = Nothing

        _IsTileStarted = False
        If _AutoFollowPlaybackTimer IsNot Nothing Then
            Try
                _AutoFollowPlaybackTimer.Stop()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The tile's layout settings, as SetXml reads them back.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        ' The element names here must match the ones SetXml reads back.
        Dim x1 As New XElement("logViewSettings")
        x1.Add(XmlFn.ToXElement(LockToStationId, "lockToStationId"))
        x1.Add(XmlFn.ToXElement(SmartInfoEngineId, "smartInfoEngineId"))
        x1.Add(XmlFn.ToXElement(SendHighlitItemNotifications, "sendSelectedItemNotifications"))
        Return x1
    End Function

    ''' <summary>
    ''' Returns False only for a missing element. Missing children fall back to -1 (unlocked),
    ''' engine 0 and notifications on. LockToStationId is applied through its setter, so with a
    ''' database present it also switches the station.
    ''' </summary>
    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTilePlayout.SetXml
        If x Is Nothing Then Return False

        LockToStationId = XmlFn.ReadSettingFromXml(Of Integer)(x, "lockToStationId", -1)

        SmartInfoEngineId = XmlFn.ReadXmlValue(Of Integer)(x, "smartInfoEngineId", 0)

        SendHighlitItemNotifications = XmlFn.ReadXmlValue(Of Boolean)(x, "sendSelectedItemNotifications", True)

        Return True
    End Function

#End Region

End Class

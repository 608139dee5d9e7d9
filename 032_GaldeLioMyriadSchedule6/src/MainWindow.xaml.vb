' Holds the main window's bindable state: the open database and its media library, the list of
' stations, the active station and the Schedule Pro feature flag. Each setter compares the new
' value with the old one, stores it and raises PropertyChanged. It also re-raises the change for
' values computed from it, so IsFastStationSwitcherVisible is refreshed whenever stations,
' preferences or the feature flag change. Setting a non-null database caches its Media in a
' WithEvents field, so media reload or connect events hide the demo pack bar. Station open and
' close handlers change ActiveStation inside DispatchService.Invoke and then refresh the window
' title.
Imports System.ComponentModel
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI.Themes
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadSchedule6.MyriadScheduleProxyServiceHost
Imports GaldeLio.MyriadSchedule6.Preferences
Imports GongSolutions.Wpf.DragDrop
Imports Prism.Commands
Imports Prism.Mvvm
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Graphing.Report
Imports GaldeLio.MyriadDatabaseCore6.Reports.Schedule6.Live
Imports Telerik.Windows.Controls.RibbonView
Imports GaldeLio.Localisation
Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6.UI.Research
Imports System.Text.Json
Imports GaldeLio.Common6.UI
Imports DesktopAuditHelper = GaldeLio.Common6.UI.DesktopAuditHelper
Imports GaldeLio.MyriadDatabaseCore6.UI.Utilities.Database

Partial Class MainWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IDropTarget
    Implements IMainWindow

    Public ReadOnly Property WindowWatcher As WindowWatcher Implements IMainWindow.WindowWatcher
        Get
            Return _WindowWatcher
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Bindings match on the name string, so each name passed here must spell the target property
    ''' exactly; the setters below also use it for computed properties that have no setter of their
    ''' own.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ContainingPanel As System.Windows.Controls.Panel Implements IMainWindowBasic.ContainingPanel
        Get
            Return MainGrid
        End Get
    End Property

    Private _FinishedLoading As Boolean

    Private _MyriadDatabase As MyriadDatabase
    Private _IsLoadingDatabaseInfo As Boolean
    Private _HasScheduleProFeatures As Boolean

    ''' <summary>
    ''' Raises change notices for MediaEngine and MediaPlayers so that bindings read those values
    ''' again once they exist.
    ''' </summary>
    Private Sub SetupWindow() Implements IMainWindowBasic.SetupWindow

        ___BRDebug.EnterMethod()

        ___BRDebug.Append("Notifying mediaEngine/Players/PlayersViewModel objects ready", DebugMode.Debug)

        NotifyPropertyChanged("MediaEngine")
        NotifyPropertyChanged("MediaPlayers")

        ___BRDebug.ExitMethod("Success")

    End Sub

    Public Property MyriadDatabase As MyriadDatabase Implements IMainWindow.MyriadDatabase
        Set
            ' When the field is Nothing, any value passes this guard, even Nothing, and the change
            ' is raised again; otherwise the database type's Equals decides whether anything
            ' happens.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(Value) Then
                _MyriadDatabase = Value
                ' Because _MyriadMedia is WithEvents, this assignment moves the ActionEvent
                ' handler from the old media object to the new one, and Nothing removes it.
                _MyriadMedia = _MyriadDatabase?.Media
                If _MyriadDatabase IsNot Nothing Then
                    LoadDatabaseInfoAsync()
                End If
                NotifyPropertyChanged("MyriadDatabase")
            End If

        End Set
        Get
            Return _MyriadDatabase
        End Get
    End Property

    Public Property HasScheduleProFeatures As Boolean
        Set(value As Boolean)
            ' The window title is refreshed here, and IsFastStationSwitcherVisible is notified
            ' because its getter reads this flag.
            If Not _HasScheduleProFeatures.Equals(value) Then
                _HasScheduleProFeatures = value
                DesktopAppShared.UpdateWindowTitleAsync(Me)
                NotifyPropertyChanged("HasScheduleProFeatures")
                NotifyPropertyChanged("IsFastStationSwitcherVisible")
            End If
        End Set
        Get
            Return _HasScheduleProFeatures
        End Get
    End Property

    Private WithEvents _MyriadMedia As MyriadMedia

    ''' <summary>
    ''' Reloaded, RemoteLibraryConnected and ClearDownloadGroups each hide the demo pack bar; every
    ''' other action is ignored.
    ''' </summary>
    Private Sub _MyriadMedia_ActionEvent(sender As MyriadMedia, e As MyriadMedia.MyriadMediaActionEventArgs) Handles _MyriadMedia.ActionEvent
        Select Case e.Action
            Case MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.Reloaded, MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.RemoteLibraryConnected, MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.ClearDownloadGroups
                IsDemoPackBarVisible = False
        End Select
    End Sub

    Private _AvailableStations As List(Of StationInfoViewModel)

    ''' <summary>
    ''' True only with at least two stations, a ScheduleEdit preference set to on and Schedule Pro
    ''' features. Example: three stations and the preference on, but HasScheduleProFeatures False,
    ''' gives False.
    ''' </summary>
    Public Property IsFastStationSwitcherVisible As Boolean
        Get
            If AvailableStations Is Nothing Then
                Return False

            ElseIf AvailableStations.Count <= 1 Then
                Return False

            ElseIf CurrentUser?.Preferences?.ScheduleEdit Is Nothing Then
                Return False

            Else
                Return CurrentUser.Preferences.ScheduleEdit.IsFastStationSwitcherVisible AndAlso HasScheduleProFeatures

            End If

        End Get
        Set(value As Boolean)

            ' With no user, preferences or ScheduleEdit, the value is dropped and nothing is
            ' notified; even after a stored True, the getter can still return False because of the
            ' station count or the feature flag.
            If CurrentUser?.Preferences?.ScheduleEdit IsNot Nothing Then

                CurrentUser.Preferences.ScheduleEdit.IsFastStationSwitcherVisible = value

                NotifyPropertyChanged("IsFastStationSwitcherVisible")

            End If

        End Set
    End Property

    Public Property AvailableStations As List(Of StationInfoViewModel)
        Set(value As List(Of StationInfoViewModel))

            ' List Equals compares references, so any new list counts as a change, while editing
            ' the same list in place raises nothing.
            If _AvailableStations Is Nothing OrElse Not _AvailableStations.Equals(value) Then
                _AvailableStations = value
                NotifyPropertyChanged("AvailableStations")
                NotifyPropertyChanged("IsFastStationSwitcherVisible")
                NotifyPropertyChanged("ActiveStation")
            End If
        End Set
        Get
            Return _AvailableStations
        End Get
    End Property

    Public Sub ProcessStationOpened(stationInfo As ActiveStationInfo) Implements IMainWindow.ProcessStationOpened
        ' A Nothing argument is ignored entirely, with no title refresh.
        If stationInfo IsNot Nothing Then
            DispatchService.Invoke(Sub()
                                       ActiveStation = stationInfo
                                   End Sub)
            DesktopAppShared.UpdateWindowTitleAsync(Me)
        End If
    End Sub

    Public Sub ProcessStationClosing(closingStation As ActiveStationInfo) Implements IMainWindow.ProcessStationClosing
        Dim isClosingCurrentStation As Boolean

        isClosingCurrentStation = closingStation Is ActiveStation

    End Sub

    Public Sub ProcessStationClosed(stationId As Integer) Implements IMainWindow.ProcessStationClosed
        DispatchService.Invoke(Sub()
                                   ' If ActiveStation or its StationInfo is Nothing, the lifted
                                   ' comparison gives Nothing, which If treats as False, so the
                                   ' station is kept. Example: active id 5 and closed id 7 also
                                   ' keeps it, yet the title below is refreshed in every case.
                                   If ActiveStation?.StationInfo?.StationId = stationId Then ActiveStation = Nothing
                               End Sub)
        DesktopAppShared.UpdateWindowTitleAsync(Me)
    End Sub

    Public ReadOnly Property CloseStationCommand As DelegateCommand(Of ActiveStationInfo)
        Get
            Return _CloseStationCommand
        End Get
    End Property

    ''' <summary>
    ''' The close command is enabled only when a station is passed to it.
    ''' </summary>
    Private Function CanExecuteCloseStation(activeStation As ActiveStationInfo) As Boolean
        Return activeStation IsNot Nothing

    End Function

    Private _IsStationSwitchingInProgress As Boolean

    Public Property IsStationSwitchingInProgress As Boolean
        Set

            If Not _IsStationSwitchingInProgress.Equals(Value) Then
                _IsStationSwitchingInProgress = Value
                NotifyPropertyChanged("IsStationSwitchingInProgress")
            End If

        End Set
        Get
            Return _IsStationSwitchingInProgress
        End Get
    End Property

    Private _ActiveStation As ActiveStationInfo

    ''' <summary>
    ''' Reads the backing field directly and skips the ActiveStation property.
    ''' </summary>
    Public ReadOnly Property FirstActiveStation As ActiveStationInfo
        Get
            Return _ActiveStation
        End Get
    End Property

    ''' <summary>
    ''' No change is raised for this property here, so bindings to it update only when something
    ''' notifies it by name.
    ''' </summary>
    Public ReadOnly Property HasActiveStation As Boolean
        Get
            Return ActiveStation IsNot Nothing
        End Get
    End Property

    Private _CurrentUser As MyriadUser
    Private _FirstMediaPlayerViewModel As MediaPlayerViewModel
    Private _IsDemoPackBarVisible As Boolean

    'IMainWindow implems
    Public ReadOnly Property DirectoryDatabase As DirectoryDatabase Implements IMainWindow.DirectoryDatabase
        Get
            ' Passes through the directory database held by the application object and keeps no
            ' copy of its own.
            Return My.Application.DirectoryDatabase
        End Get
    End Property

    ' The named elements are declared by MainWindow.xaml.

End Class

' Declares two window contracts: IMainWindowBasic covers the panel, layout manager, setup, login
' and logout handling, menu housing and station list refresh, and IMainWindow extends it with
' databases, user, watcher and station events.
Imports System.Windows.Controls
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadSchedule6.Layouts
Public Interface IMainWindowBasic
    ReadOnly Property ContainingPanel As Panel
    ReadOnly Property LayoutManager As LayoutManager


    Sub SetupWindow()
    Sub ProcessUserLogin(newUser As MyriadUser)
    Sub ProcessUserLoggingOut(loggingOutUser As MyriadUser)
    Sub ProcessUserLoggedOut()
    Sub HideMainMenuHousing(hide As Boolean)
    Sub RestoreMainMenuHousing(restore As Boolean)
    Sub StationListView_RefreshStations()

End Interface

Public Interface IMainWindow
    Inherits IMainWindowBasic

    ''' <summary>
    ''' The only settable property in either interface, so callers can replace the database
    ''' instance.
    ''' </summary>
    Property MyriadDatabase As MyriadDatabase
    ReadOnly Property DirectoryDatabase As DirectoryDatabase

    ReadOnly Property CurrentUser As MyriadUser
    ReadOnly Property WindowWatcher As WindowWatcher

    Sub ProcessStationOpened(station As ActiveStationInfo)
    Sub ProcessStationClosing(closingStation As ActiveStationInfo)
    ''' <summary>
    ''' Unlike the opened and closing handlers, this one receives only the station's integer id.
    ''' </summary>
    Sub ProcessStationClosed(stationId As Integer)


End Interface

Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' A station the program has open: its database, station details and view model, the media
''' engine it plays through, its playout log and its queue (Qae) while one runs. OpenStationAsync
''' makes one, Application.ActiveStations holds it by station id, and CloseStationAsync ends it.
''' </summary>
Public Class ActiveStationInfo

    Public Sub New(database As MyriadDatabase, station As StationInfo, engine As MediaEngine, stationQae As IQae, directory As DirectoryDatabase, callback As IAppCallback, silentMode As Boolean)
        Me.MyriadDatabase = database
        Me.StationInfo = station
        Me.MediaEngine = engine
        Me.Qae = stationQae
        Me.DirectoryDatabase = directory
        Me.AppCallback = callback
        Me.StationInfoViewModel = New StationInfoViewModel(station)
        ' The database keeps one playout log a station; every window of the station shares it.
        Me.MyriadLog = database.GetSharedPlayoutLog(station.StationId, silentMode)
    End Sub

    Public Property MyriadDatabase As MyriadDatabase
    Public Property StationInfo As StationInfo
    Public Property StationInfoViewModel As StationInfoViewModel
    Public Property MediaEngine As MediaEngine
    Public Property Qae As IQae
    Public Property MyriadLog As ILog
    Public Property DirectoryDatabase As DirectoryDatabase
    Public Property AppCallback As IAppCallback
    ''' <summary>
    ''' What the station's tiles last showed or selected, shared between them.
    ''' </summary>
    Public Property StationRecentInformation As New Stations.StationRecentInformation

    ''' <summary>
    ''' A station of this program holds no connection of its own: its log and database belong to the
    ''' database, which stays open for the other stations.
    ''' </summary>
    Public Function CloseConnectionsAsync() As Task
        Return Task.CompletedTask
    End Function

    ''' <summary>
    ''' Lets go of everything the station held, once CloseStationAsync has stopped its queue and
    ''' media engine and removed it from the open stations.
    ''' </summary>
    Public Sub Terminate()
        Qae = Nothing
        MyriadLog = Nothing
        MediaEngine = Nothing
        StationInfoViewModel = Nothing
        AppCallback = Nothing
        DirectoryDatabase = Nothing
        MyriadDatabase = Nothing
    End Sub

End Class

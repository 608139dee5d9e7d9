' Adapts a ResClient connection to the IReplicationPartner contract, so replication code can read
' and write database settings, media ranges, station settings, rules and clocks on a remote server
' through one interface. Almost every member forwards to the ResClient given at construction and
' returns its result unchanged. The constructor also classifies the server by its address. The
' class holds a user, a database settings field and two content-transfer flags as state for
' callers to consult.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage

Namespace Replication
Partial Public Class ResReplicationPartner
    Implements IReplicationPartner

    ''' <summary>
    ''' Set once in the constructor, and every forwarding method below goes through it.
    ''' </summary>
    Private ReadOnly _ResClient As ResClient

    Public Function GetResClient() As ResClient
        Return _ResClient
    End Function

    Public ReadOnly IsMyriadAnywhere As Boolean

    Private _MyriadUser As MyriadUser
    Public Property MyriadUser As MyriadUser Implements IReplicationPartner.MyriadUser
        Get
            Return _MyriadUser
        End Get
        Set(ByVal value As MyriadUser)
            _MyriadUser = value
        End Set
    End Property

    Public Sub New(ByVal resClient As ResClient)
        _ResClient = resClient
        ' IndexOf must be greater than zero, so the suffix has to appear after the first
        ' character; for "a.cloudplayout.example" it returns 1 and this is True, but an address
        ' starting with the suffix gives 0 and so False.
        IsMyriadAnywhere = _ResClient.ServerAddress.IndexOf(".cloudplayout.example", StringComparison.InvariantCultureIgnoreCase) > 0
    End Sub

    Public Function GetResVersion() As ObjectResult(Of RemoteApplicationVersion) Implements IReplicationPartner.GetResVersion
        ' The null-conditional makes a missing client produce a result wrapping Nothing instead of
        ' throwing.
        Return New ObjectResult(Of RemoteApplicationVersion)(_ResClient?.ResApplicationVersion)
    End Function

    Private _DatabaseSettings As DatabaseSettings
    Public ReadOnly Property DatabaseSettings As DatabaseSettings Implements IReplicationPartner.DatabaseSettings
        Get
            Return _DatabaseSettings
        End Get
    End Property

    ''' <summary>
    ''' Both start as False, so content transfer stays off until a caller turns it on.
    ''' </summary>
    Public Property CanDownloadContent As Boolean = False Implements IReplicationPartner.CanDownloadContent
    Public Property CanUploadContent As Boolean = False Implements IReplicationPartner.CanUploadContent

    ''' <summary>
    ''' Reads the held settings instead of asking the server, so the value is only as current as
    ''' whatever last filled _DatabaseSettings.
    ''' </summary>
    Public Function GetMaxMediaId() As Integer Implements IReplicationPartner.GetMaxMediaId
        Return _DatabaseSettings.Media.MaxMediaId
    End Function

    ''' <summary>
    ''' This method and WriteClockAsync hand back the client's task directly instead of awaiting it,
    ''' which gives the same result without an extra async state machine.
    ''' </summary>
    Public Function WriteStationRulesAsync(ByVal rules As StationRules, ByVal flags As WriteFlags) As Task(Of IntegerResult) Implements IReplicationPartner.WriteStationRulesAsync
        Return _ResClient.WriteStationRulesAsync(rules, flags)
    End Function
    Public Function WriteClockAsync(ByVal clock As Schedule.Clock, ByVal flags As WriteFlags) As Task(Of IntegerResult) Implements IReplicationPartner.WriteClockAsync
        Return _ResClient.WriteClockAsync(clock, flags)
    End Function

    ''' <summary>
    ''' Passes the server's settings straight back to the caller and does not store them in
    ''' _DatabaseSettings.
    ''' </summary>
    Public Async Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of DatabaseSettings)) Implements IReplicationPartner.ReadDatabaseSettingsAsync
        Return Await _ResClient.ReadDatabaseSettingsAsync()
    End Function

    Public Async Function WriteDatabaseSettingsAsync(ByVal settings As DatabaseSettings, ByVal params As IDatabaseSr.WriteDatabaseSettingsParams) As Task(Of BooleanResult) Implements IReplicationPartner.WriteDatabaseSettingsAsync
        Return Await _ResClient.WriteDatabaseSettingsAsync(settings, params)
    End Function

    Public Async Function ReadMediaRangesAsync() As Task(Of ObjectResult(Of List(Of MediaRange))) Implements IReplicationPartner.ReadMediaRangesAsync
        Return Await _ResClient.ReadMediaRangesAsync()
    End Function
    Public Async Function WriteMediaRangesAsync(ByVal ranges As List(Of MediaRange)) As Task(Of BooleanResult) Implements IReplicationPartner.WriteMediaRangesAsync
        Return Await _ResClient.WriteMediaRangesAsync(ranges)
    End Function

    Public Async Function ReadStationSettingsAsync(ByVal stationId As Integer) As Task(Of ObjectResult(Of StationSettings)) Implements IReplicationPartner.ReadStationSettingsAsync
        ' The read maps onto the client's GetStationSettingsAsync, and its result is returned as
        ' is.
        Return Await _ResClient.GetStationSettingsAsync(stationId)
    End Function

    Public Async Function WriteStationSettingsAsync(ByVal settings As StationSettings) As Task(Of BooleanResult) Implements IReplicationPartner.WriteStationSettingsAsync
        Return Await _ResClient.WriteStationSettingsAsync(settings)
    End Function

    ''' <summary>
    ''' The station is opened, and the database closed, on the server.
    ''' </summary>
    Public Async Function OpenStationAsync(ByVal stationId As Integer) As Task(Of BooleanResult) Implements IReplicationPartner.OpenStationAsync
        Return Await _ResClient.OpenStationAsync(stationId)
    End Function

    Public Async Function CloseDatabaseAsync() As Task(Of VoidResult) Implements IReplicationPartner.CloseDatabaseAsync
        Return Await _ResClient.CloseDatabaseAsync()
    End Function

End Class
End Namespace

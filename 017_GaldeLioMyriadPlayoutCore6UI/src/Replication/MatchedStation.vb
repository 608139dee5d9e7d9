Namespace Replication
''' <summary>
''' Pairs two StationInfo objects; nothing checks that they correspond beyond being held together.
''' </summary>
Public Class MatchedStation
    Private _LocalStation As GaldeLio.MyriadDatabaseCore6.StationInfo
    Private _RemoteStation As GaldeLio.MyriadDatabaseCore6.StationInfo

    ''' <summary>
    ''' Passes straight through to its field with no validation, so it stays Nothing until assigned.
    ''' </summary>
    Public Property LocalStation As GaldeLio.MyriadDatabaseCore6.StationInfo
        Get
            Return _LocalStation
        End Get
        Set(value As GaldeLio.MyriadDatabaseCore6.StationInfo)
            _LocalStation = value
        End Set
    End Property

    ''' <summary>
    ''' Works like LocalStation and is never compared with it.
    ''' </summary>
    Public Property RemoteStation As GaldeLio.MyriadDatabaseCore6.StationInfo
        Get
            Return _RemoteStation
        End Get
        Set(value As GaldeLio.MyriadDatabaseCore6.StationInfo)
            _RemoteStation = value
        End Set
    End Property

End Class
End Namespace

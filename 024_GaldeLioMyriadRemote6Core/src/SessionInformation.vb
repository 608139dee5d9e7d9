' Describes one client session: its connection, database user and station, playout connection,
' client application, timing and last successful import. Enum properties marked with
' StringEnumConverter appear in JSON by name. RemoveSensitiveInformation clears the playout API
' keys held inside the location info.
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6

Public Class SessionInformation

    Public Enum ConnectionTypeEnum
        ''' <summary>
        ''' No member has the value 0, which is what an unset ConnectionType holds.
        ''' </summary>
        SignalR = 1
    End Enum

    ' ***** Connection

    Public Property SessionId As String

    Public Property RemoteLocation As String

    Public Property RemoteLocationNotes As String

    ' ***** Database
    Public Property Username As String
    Public Property UserFullname As String
    Public Property MyriadDatabaseName As String
    Public Property MyriadNewsDatabaseName As String

    Public Property StationId As Integer
    Public Property StationName As String

    ' ***** Playout Connection

    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property PlayoutRemoteConnectionStatus As ConnectionStateEnum?
    Public Property PlayoutRemoteAddress As String
    Public Property PlayoutRemoteLocationId As Integer
    ''' <summary>
    ''' Holds the API keys until RemoveSensitiveInformation clears them.
    ''' </summary>
    Public Property PlayoutRemoteLocationInfo As LocationInfo

    ' ***** Client Application

    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property ConnectionType As ConnectionTypeEnum

    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property ClientApplicationType As ClientApplicationTypeEnum

    Public Property ClientSoftware As String
    Public Property ClientSoftwareVersionString As String

    Public Property ClientUserAgent As String

    ' ***** Session
    Public Property ConnectDateTimeUtc As DateTime
    Public Property LastMessageReceivedDateTimeUtc As DateTime

    ' ***** After Update
    Public Property LastSuccessfulImportMediaId As Integer
    Public Property LastSuccessfulImportDateUtc As DateTime

    Public Overrides Function ToString() As String
        ' The resource format string receives Username, SessionId and ConnectDateTimeUtc as
        ' arguments 0, 1 and 2.
        Return String.Format(Global.GaldeLio.MyriadRemote6.Core.My.Resources.GeneralResources.ValueValueConnectedSinceUtcText, Username, SessionId, ConnectDateTimeUtc)
    End Function

    Public Sub RemoveSensitiveInformation()
        ' Remove API Keys from Connection so they will not be exposed outside of the Core
        If PlayoutRemoteLocationInfo IsNot Nothing Then
            ' Changes the LocationInfo object itself, so any other holder of that same instance
            ' also loses the keys, and they are not restored.
            PlayoutRemoteLocationInfo.APIKeys = Nothing
        End If
    End Sub
End Class

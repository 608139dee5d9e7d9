Imports System.Globalization
Imports GaldeLio.Localisation

Namespace Connections


    ''' <summary>
    ''' Turns a host, a port and a scheme flag into base URLs for a family of versioned HTTP
    ''' services, and builds group name strings keyed by station id. Each address builder returns
    ''' Nothing for a blank host, appends the port only when the host has no ":", then formats
    ''' "http(s)://host:port/basePath". The OpenApi helpers sit on top of those builders, substitute
    ''' DEFAULT_HTTP_PORT for a missing port and add "/api/". Most base paths live in private fields
    ''' read through read-only properties. The two playout paths are instead built per call, so a
    ''' suffix or engine reference can be appended.
    ''' </summary>
    <NotLocalizable>
    Public Module SharedFn

        ''' <summary>
        ''' Used by the OpenApi endpoint helpers when the port passed is Nothing, even when useSsl
        ''' is True.
        ''' </summary>
        Public Const DEFAULT_HTTP_PORT As Integer = 9180
        Public Const MEDIAENGINE_GRPC_PORT As Integer = 9181
        Public Const PLAYOUT_GRPC_PORT As Integer = 9182

#Region "PLAYOUT SERVICE"

        ''' <summary>
        ''' Base paths have no leading or trailing slash; the builders add "/" between host and
        ''' path.
        ''' </summary>
        Private _PlayoutLocalSyncServiceBasePath As String = "BrMyriadPlayoutLocalSync/v6"
        Private _AutoImporterServiceBasePath As String = "BrMyriadAutoImporter/v6"
        Private _OcpServiceBasePathv6 As String = "BrMyriadOcp/v6"
        Private _NewsCaptureServiceBasePathv6 As String = "BrMyriadNewsCapture/v6"
        Private _MediaEngineHostServiceBasePath As String = "BrMyriadMediaEngineHost/v6"
        Private _RemoteEditServerBasePathv6 As String = "BrMyriadRES/v6"
        ''' <summary>
        ''' Each field is read through its matching property below, and the address builders use the
        ''' property rather than the field.
        ''' </summary>
        Private _PlayoutManagementServiceBasePath As String = "BrMyriadPlayoutManagement/v6"

        ''' <summary>
        ''' The suffix is appended verbatim with no escaping, so "7" gives "BrMyriadPlayout/v6/7"
        ''' and Nothing gives "BrMyriadPlayout/v6".
        ''' </summary>
        Public Function GetPlayoutServiceBasePath(ByVal optionalSuffix As String) As String
            Dim basePath As String = "BrMyriadPlayout/v6"
            ' A blank or whitespace suffix is ignored, so the path ends at "v6" with no trailing
            ' slash.
            If Not String.IsNullOrWhiteSpace(optionalSuffix) Then
                basePath = basePath & String.Format("/{0}", optionalSuffix)
            End If
            Return basePath
        End Function
        ''' <summary>
        ''' Same rule as the playout base path: "E1" gives "BrMyriadPlayoutEngine/v6/E1", and a
        ''' blank reference leaves the path ending at "v6".
        ''' </summary>
        Public Function GetPlayoutEngineServiceBasePath(ByVal engineReference As String) As String
            Dim basePath As String = "BrMyriadPlayoutEngine/v6"
            If Not String.IsNullOrWhiteSpace(engineReference) Then
                basePath = basePath & String.Format("/{0}", engineReference)
            End If
            Return basePath
        End Function


        Public Function GetPlayoutServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            ' A blank address returns Nothing; the OpenApi helpers then yield just "/api/", since
            ' & treats Nothing as an empty string.
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            Dim basePathSuffix As String = Nothing
            ' "host/suffix" form: only the first two segments are used, anything after a second
            ' "/" is dropped.
            If (serverAddress.Contains("/")) Then
                ' Contains("/") guarantees at least two parts, so parts(1) exists; "srv/" yields
                ' an empty suffix, which the base-path builder then ignores.
                Dim parts As String() = serverAddress.Split("/"c)
                serverAddress = parts(0)
                basePathSuffix = parts(1)
            End If
            ' Runs after the split, so a port in "srv:9000/3" is kept and serverTcpPort is
            ' ignored.
            If Not serverAddress.Contains(":") Then
                ' The colon test is a plain Contains, so any ":" in the host counts as an existing
                ' port. The port is formatted with the invariant culture so its text does not
                ' depend on the machine locale.
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, GetPlayoutServiceBasePath(basePathSuffix))
            'BrMyriadPlayout\v6\{stationReference}
        End Function
        Public Function GetPlayoutEngineServiceAddress(ByVal engineReference As String, ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, GetPlayoutEngineServiceBasePath(engineReference))
        End Function

        Public Function GetPlayoutOpenApiEndpoint(ByVal serverAddress As String, ByVal serverTcpPort As Integer?, ByVal useSsl As Boolean) As String
            ' Falls back to 9180 even for SSL, so pass the port explicitly when HTTPS uses another
            ' one.
            If serverTcpPort Is Nothing Then serverTcpPort = DEFAULT_HTTP_PORT
            ' Value cannot be Nothing here because the line above fills in the default.
            Return GetPlayoutServiceAddress(serverAddress, serverTcpPort.Value, useSsl) & "/api/"
        End Function

        Public Function GetPlayoutEngineOpenApiEndpoint(ByVal engineReference As String, ByVal serverAddress As String, ByVal serverTcpPort As Integer?, ByVal useSsl As Boolean) As String
            If serverTcpPort Is Nothing Then serverTcpPort = DEFAULT_HTTP_PORT
            Return GetPlayoutEngineServiceAddress(engineReference, serverAddress, serverTcpPort.Value, useSsl) & "/api/"
        End Function

        ReadOnly Property PlayoutLocalSyncServiceBasePath As String
            Get
                Return _PlayoutLocalSyncServiceBasePath
            End Get
        End Property
        ''' <summary>
        ''' Unlike GetPlayoutServiceAddress, no "/" suffix is split off here; the address is used as
        ''' given.
        ''' </summary>
        Public Function GetPlayoutLocalSyncServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, PlayoutLocalSyncServiceBasePath)
            'BrMyriadPlayoutLocalSync\v6\
        End Function


        ReadOnly Property AutoImporterServiceBasePath As String
            Get
                Return _AutoImporterServiceBasePath
            End Get
        End Property
        Public Function GetAutoImporterServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, AutoImporterServiceBasePath)
            'BrMyriadAutoImporter/v6/
        End Function

        Public Function GetAutoImporterOpenApiEndpoint(ByVal serverAddress As String, ByVal serverTcpPort As Integer?, ByVal useSsl As Boolean) As String
            If serverTcpPort Is Nothing Then serverTcpPort = DEFAULT_HTTP_PORT
            Return GetAutoImporterServiceAddress(serverAddress, serverTcpPort.Value, useSsl) & "/api/"
        End Function

        ReadOnly Property OcpServiceBasePathv6 As String
            Get
                Return _OcpServiceBasePathv6
            End Get
        End Property
        Public Function GetOcpServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, OcpServiceBasePathv6)
        End Function

        ''' <summary>
        ''' Wraps GetOcpServiceAddress, so a blank host yields just "/api/", as it does for the
        ''' other OpenApi helpers.
        ''' </summary>
        Public Function GetOCPOpenApiEndpoint(ByVal serverAddress As String, ByVal serverTcpPort As Integer?, ByVal useSsl As Boolean) As String
            If serverTcpPort Is Nothing Then serverTcpPort = DEFAULT_HTTP_PORT
            Return GetOcpServiceAddress(serverAddress, serverTcpPort.Value, useSsl) & "/api/"
        End Function

        ReadOnly Property NewsCaptureServiceBasePathv6 As String
            Get
                Return _NewsCaptureServiceBasePathv6
            End Get
        End Property
        Public Function GetNewsCaptureServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            ' Follows the same host, port and scheme rules as the other builders, with the
            ' NewsCapture base path.
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, NewsCaptureServiceBasePathv6)
        End Function

#End Region


#Region "MEDIAENGINEHOST SERVICE"

        ReadOnly Property MediaEngineHostServiceBasePath As String
            Get
                Return _MediaEngineHostServiceBasePath
            End Get
        End Property

        Public Function GetMediaEngineServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, MediaEngineHostServiceBasePath)
        End Function

#End Region


#Region "RES SERVER"
        ReadOnly Property RemoteEditServerBasePathv6 As String
            Get
                Return _RemoteEditServerBasePathv6
            End Get
        End Property

        ''' <summary>
        ''' forceHttpPort runs the opposite way to useSsl elsewhere. HTTPS is the default, and plain
        ''' HTTP is chosen only when forced or when serverTcpPort equals 6946. The port is formatted
        ''' with ToString() in the current culture, not the invariant one the other builders use.
        ''' </summary>
        Public Function GetRemoteEditServerv6ServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal forceHttpPort As Boolean) As String
            ' There is no blank check here, so a Nothing address throws NullReferenceException
            ' instead of returning Nothing.
            If Not serverAddress.Contains(":") Then serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString())
            ' The trailing "/" lets the base path follow the host directly in the format string
            ' below.
            If Not serverAddress.EndsWith("/") Then serverAddress = serverAddress & "/"
            ' The scheme follows serverTcpPort, not any port already written in the address:
            ' "res:8443" with 6946 still gives http.
            If serverTcpPort = 6946 Or forceHttpPort Then
                Return String.Format("http://{0}{1}", serverAddress, RemoteEditServerBasePathv6)
            Else
                Return String.Format("https://{0}{1}", serverAddress, RemoteEditServerBasePathv6)
            End If
        End Function

#End Region


#Region "PLAYOUT MANAGEMENT SERVICE"

        ReadOnly Property PlayoutManagementServiceBasePath As String
            Get
                Return _PlayoutManagementServiceBasePath
            End Get
        End Property

        Public Function GetPlayoutManagementServiceAddress(ByVal serverAddress As String, ByVal serverTcpPort As Integer, ByVal useSsl As Boolean) As String
            If String.IsNullOrWhiteSpace(serverAddress) Then Return Nothing
            If Not serverAddress.Contains(":") Then
                serverAddress = serverAddress & String.Format(":{0}", serverTcpPort.ToString(CultureInfo.InvariantCulture))
            End If
            Return String.Format("http{0}://{1}/{2}", If(useSsl, "s", ""), serverAddress, PlayoutManagementServiceBasePath)
        End Function

#End Region


#Region "GROUP NAMES"
        ''' <summary>
        ''' A negative station id maps to "S"; for example -1 gives "ME:S" and 4 with rapid updates
        ''' gives "MEC:4".
        ''' </summary>
        Public Function GetMediaEngineGroupName(ByVal stationId As Integer, ByVal rapidPositionUpdates As Boolean) As String
            ' The two prefixes keep the fast position stream and the ordinary stream for the same
            ' station in separate groups.
            If rapidPositionUpdates Then
                Return "MEC:" & If(stationId >= 0, stationId.ToString(CultureInfo.InvariantCulture), "S") 'media engine clock
            Else
                ' Zero counts as a real id, so 0 gives "ME:0"; only values below zero collapse to
                ' "S".
                Return "ME:" & If(stationId >= 0, stationId.ToString(CultureInfo.InvariantCulture), "S") 'media engine
            End If
        End Function
        Public Function GetStationGroupName(ByVal stationId As Integer) As String
            ' Uses the same "S" mapping as the media engine groups: -5 gives "ST:S" and 12 gives
            ' "ST:12".
            Return "ST:" & If(stationId >= 0, stationId.ToString(CultureInfo.InvariantCulture), "S") 'stationinfo
        End Function
        ''' <summary>
        ''' Split groups have no "S" mapping, so -1 gives "SM:-1"; both sides must format the id the
        ''' same way.
        ''' </summary>
        Public Function GetSplitManagerGroupName(ByVal stationId As Integer) As String
            Return "SM:" & stationId.ToString(CultureInfo.InvariantCulture) 'Split Management
        End Function
        Public Function GetSplitPlayerGroupName(ByVal stationId As Integer) As String
            ' Like the split manager name, the raw id is kept, so -1 gives "SP:-1" rather than
            ' "SP:S".
            Return "SP:" & stationId.ToString(CultureInfo.InvariantCulture) 'Split Player
        End Function
#End Region


    End Module

End Namespace

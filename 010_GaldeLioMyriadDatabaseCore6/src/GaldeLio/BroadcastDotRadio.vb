' Talks to the station cloud web API over the shared HttpClient. It builds request URLs from a
' base address kept in the registry, reads a station's details and its remote-access settings,
' fetches the configuration for a given host, and posts alert and silence webhook notifications.
' Private nested classes mirror the JSON bodies, and Newtonsoft.Json maps responses onto them.
' ReadStationInformationAsync then copies the first station into the public BRStationInformation.
' Each request-sending method catches its own exceptions, logs them through ___BRDebug and returns
' them inside an ObjectResult or BooleanResult instead of throwing. GetBrStationIdForApiKeyAsync
' builds on the station read and keeps a process-wide cache of station IDs per API key.
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6
Imports System.Net.Http
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Global.GaldeLio
<Localisation.NotLocalizable()>
Public Class BroadcastDotRadio
    ''' <summary>
    ''' Private classes from here to Body mirror the station-list response so JsonConvert can fill
    ''' them by property name; JSON members with no matching property are ignored under Newtonsoft's
    ''' default settings.
    ''' </summary>
    Private Class Cloud
        Public Property type As Int32
    End Class

    Private Class Features
        Public Property cloud As Cloud
        Public Property cloud_enabled As Boolean
        Public Property recording_enabled As Boolean
        Public Property myriad_anywhere_enabled As Boolean
        Public Property myriad_anywhere_url As String
    End Class

    Private Class Permission
        Public Property permissionId As Int32
    End Class

    Private Class Group
        Public Property permissions As Permission()
        Public Property builtin As Boolean
    End Class

    Private Class Role
        Public Property id() As Object
        Public Property userId As Int32
        Public Property stationId As Int32
        Public Property role As Int32
        Public Property group As Group
        Public Property Station() As Object
    End Class

    Private Class Settings
        ''' <summary>
        ''' The JSON keys contain dots and hyphens, which are not valid in VB identifiers, so
        ''' JsonProperty maps each key onto an underscore-named property.
        ''' </summary>
        <JsonProperty("style.logo")>
        Public Property style_logo As String
        <JsonProperty("site.title")>
        Public Property site_title As String
        <JsonProperty("site.tagline")>
        Public Property site_tagline As String
        <JsonProperty("style.tint_colour")>
        Public Property style_tint_colour As String
        <JsonProperty("style.app-icon")>
        Public Property style_app_icon As String
        <JsonProperty("site.short_title")>
        Public Property site_short_title As String
        <JsonProperty("site.callsign")>
        Public Property site_callsign As String
    End Class

    Private Class Station
        Public Property id As Int32
        Public Property customerId As Int32?
        Public Property brandId As Int32?
        Public Property parentStationId As Int32?
        Public Property name As String
        Public Property tagline() As Object
        Public Property timezone() As String
        Public Property domain() As String
        Public Property website_enabled As Boolean
        Public Property voice_enabled As Boolean
        Public Property app_enabled As Boolean
        Public Property streaming_enabled As Boolean
        Public Property player_enabled As Boolean
        Public Property max_live_rooms As Int32?
        Public Property live_room_user_limit As Int32?
        Public Property podcast_quota() As Object
        Public Property children() As Object()
        Public Property features As Features
        Public Property webroot() As String
        Public Property customerName() As String
        Public Property cloudStationRef() As String

        ''' <summary>
        ''' Binds the JSON "role" member to this nullable number so the Role object property below
        ''' does not take it.
        ''' </summary>
        <JsonProperty(PropertyName:="role")>
        Public Property roleNumber() As Int32?
        Public Property Role() As Role
        Public Property settings() As Settings
        Public Property cloudVersion() As String
    End Class

    Private Class Body
        Public Property stations As Station()
    End Class

    Private Class StationInfoResponse
        Public Property body As Body
        Public Property success As Boolean
    End Class

    ''' <summary>
    ''' Shared by all callers in the process and written only by GetBrStationIdForApiKeyAsync.
    ''' Nothing here ever removes an entry, so a key keeps its first station ID for the life of the
    ''' process.
    ''' </summary>
    Private Shared ReadOnly _BrStationIdsByApiKey As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Int32)

    ''' <summary>
    ''' Every access reads the registry again, so each URL builder picks up a changed base address
    ''' without a restart. The last argument is the address used when no value is set.
    ''' </summary>
    Public Shared ReadOnly Property ApiServerBaseUrl As String
        Get
            Return BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\GaldeLio", "ApiServerBaseUrl", "https://api.stationcloud.example")
        End Get
    End Property

    ''' <summary>
    ''' Public result of ReadStationInformationAsync. Flags that the response lacks, or that fail to
    ''' read, stay False, and text fields stay Nothing.
    ''' </summary>
    Public Class BRStationInformation
        Public Property ID As Int32
        Public Property StationName As String
        Public Property Tagline As String
        Public Property Callsign As String
        Public Property Domain As String
        Public Property Webroot As String
        Public Property LogoURL As String
        Public Property AppIconURL As String

        Public Property CloudType As MyriadCloudSubscriptionEnum
        Public Property CloudVersion As MyriadCloudVersionEnum

        Public Property HasStreaming As Boolean
        Public Property HasArchive As Boolean
        Public Property HasWebsite As Boolean
        Public Property HasApp As Boolean
        Public Property HasVoice As Boolean
        Public Property HasPlayer As Boolean
        Public Property HasLiveRooms As Boolean
        Public Property HasAnywhere As Boolean

        ''' <summary>
        ''' Also counts a cloud subscription as a feature. A station with every flag False but
        ''' CloudType Basic still returns True.
        ''' </summary>
        Public ReadOnly Property HasAtLeastOneFeature As Boolean
            Get
                Return (HasStreaming OrElse HasArchive OrElse HasWebsite OrElse
                    HasApp OrElse HasVoice OrElse HasPlayer OrElse HasLiveRooms OrElse HasAnywhere OrElse CloudType <> MyriadCloudSubscriptionEnum.None)

            End Get
        End Property
    End Class

    Public Class BRMyriadAnywhereInformation
        Public Property AnywhereCloudSiteName As String
        Public Property AnywhereAPIKey As String
    End Class

    Public Shared Function GetBrApiStationUrl(apiKey As String) As String
        ' The API key travels in the query string as access_token. The URL itself is not encoded,
        ' so the key is inserted exactly as given.
        Return $"{ApiServerBaseUrl}/api/v1/user/me/stations?access_token={apiKey}&base=1"
    End Function

    Public Shared Function GetBDotRArchiveBaseUrl(bDotRInfo As BroadcastDotRadio.BRStationInformation) As String
        ' Returns Nothing both for a missing info object and for a station without recording, so
        ' callers can treat Nothing as "no archive link".
        If bDotRInfo Is Nothing OrElse Not bDotRInfo.HasArchive Then
            Return Nothing
        End If

        Return $"https://my.stationcloud.example/station/{bDotRInfo.ID}/archive"
    End Function

    Public Shared Function GetBDotRArchiveUrlForDateTime(bDotRInfo As BroadcastDotRadio.BRStationInformation, dateTimeUtc As Date) As String
        If bDotRInfo Is Nothing OrElse Not bDotRInfo.HasArchive Then
            Return Nothing
        End If

        ' A Utc value passes through unchanged, while a Local or Unspecified value is shifted from
        ' local time to UTC first.
        dateTimeUtc = dateTimeUtc.ToUniversalTime

        Dim datePart As String = dateTimeUtc.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        ' The time uses hyphens instead of colons, so 14:05:09 UTC becomes 14-05-09. With the date
        ' part this gives yyyy-MM-ddTHH-mm-ss. The invariant culture keeps the digits and calendar
        ' fixed whatever the machine's culture.
        Dim timePart As String = dateTimeUtc.ToString("HH-mm-ss", Globalization.CultureInfo.InvariantCulture)
        Dim formattedDate As String = $"{datePart}T{timePart}"

        Return $"https://my.stationcloud.example/station/{bDotRInfo.ID}/archive?date={formattedDate}"
    End Function
    Public Shared Function GetBrApiAnywhereUrl(apiKey As String) As String
        ' Customer and station are both 0 in the path, so the API key alone selects which site's
        ' status comes back.
        Return $"{ApiServerBaseUrl}/api/v1/customer/0/station/0/anywhere/status?access_token={apiKey}"
    End Function

    ''' <summary>
    ''' Sends a GET to the station list and uses only the first station. EnsureSuccessStatusCode
    ''' turns a non-2xx reply into an exception, which the outer Catch returns as an error result.
    ''' The body is parsed twice, into the typed StationInfoResponse and into a JContainer, and the
    ''' two cloud fields are read from the JContainer by path.
    ''' </summary>
    Public Shared Async Function ReadStationInformationAsync(apiKey As String) As Task(Of ObjectResult(Of BroadcastDotRadio.BRStationInformation))
        Try
            Dim stationInformation As New BroadcastDotRadio.BRStationInformation
            Dim brApiUrl As String = GetBrApiStationUrl(apiKey)

            Using result As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.GetAsync(brApiUrl, HttpCompletionOption.ResponseContentRead)
                result.EnsureSuccessStatusCode()

                Dim json As String = Await result.Content.ReadAsStringAsync
                ' If the top-level JSON is not an object or array, this cast throws, and the whole
                ' read ends as an error result.
                Dim jsonObject As JContainer = CType(JsonConvert.DeserializeObject(json), JContainer)
                Dim stationInfoResponse = JsonConvert.DeserializeObject(Of StationInfoResponse)(json)


                ' ID and name sit outside the inner Try blocks. A missing body or an empty
                ' stations array therefore fails the whole read instead of giving a half-filled
                ' result.
                stationInformation.ID = stationInfoResponse.body.stations(0).id
                stationInformation.StationName = stationInfoResponse.body.stations(0).name

                ' Within each Try, a throw skips the remaining assignments in that block only.
                ' Those flags keep their False default, and later blocks still run.
                Try
                    stationInformation.HasStreaming = stationInfoResponse.body.stations(0).streaming_enabled
                    stationInformation.HasWebsite = stationInfoResponse.body.stations(0).website_enabled
                    stationInformation.HasApp = stationInfoResponse.body.stations(0).app_enabled
                    stationInformation.HasVoice = stationInfoResponse.body.stations(0).voice_enabled
                    stationInformation.HasPlayer = stationInfoResponse.body.stations(0).player_enabled
                    stationInformation.HasLiveRooms = stationInfoResponse.body.stations(0).max_live_rooms > 0
                Catch ex As Exception
                    ' occurs if max_live_rooms is not a number (false)
                End Try

                ' A missing features object makes the member access throw. The Catch leaves
                ' HasAnywhere and HasArchive False.
                Try
                    stationInformation.HasAnywhere = stationInfoResponse.body.stations(0).features.myriad_anywhere_enabled
                    stationInformation.HasArchive = stationInfoResponse.body.stations(0).features.recording_enabled
                Catch ex As Exception

                End Try

                ' None is the result unless a recognised numeric type is found below. Reading the
                ' token as text tolerates non-integer JSON values that would break the typed
                ' Cloud.type property.
                stationInformation.CloudType = MyriadCloudSubscriptionEnum.None
                Try
                    If jsonObject.SelectToken("body.stations[0].features.cloud.type") IsNot Nothing Then
                        Dim cloudTypeText As String = jsonObject.SelectToken("body.stations[0].features.cloud.type").Value(Of String)()
                        ' Non-numeric text becomes -1 and matches no Case. The server's number is
                        ' one below the enum value: "2" gives Pro, which is 3. Values of 4 and
                        ' above also leave None, so Backup and Schedule are never set here.
                        Select Case If(IsNumeric(cloudTypeText), Val(cloudTypeText), -1)
                            Case 0
                                stationInformation.CloudType = MyriadCloudSubscriptionEnum.Basic
                            Case 1
                                stationInformation.CloudType = MyriadCloudSubscriptionEnum.Standard
                            Case 2
                                stationInformation.CloudType = MyriadCloudSubscriptionEnum.Pro
                            Case 3
                                stationInformation.CloudType = MyriadCloudSubscriptionEnum.Ultimate
                        End Select
                    End If
                Catch ex As Exception

                End Try

                ' Production is the fallback for a missing token, an unrecognised name or a read
                ' failure, so Unknown is never produced by this method.
                stationInformation.CloudVersion = MyriadCloudVersionEnum.Production
                Try
                    If jsonObject.SelectToken("body.stations[0].cloudVersion") IsNot Nothing Then
                        ' A null token value becomes an empty string, which matches no Case and
                        ' keeps Production.
                        Select Case If(jsonObject.SelectToken("body.stations[0].cloudVersion").Value(Of String)(), "")
                            Case "unstable", "beta"
                                stationInformation.CloudVersion = MyriadCloudVersionEnum.Beta
                            Case "latest", "alpha"
                                stationInformation.CloudVersion = MyriadCloudVersionEnum.Alpha
                            Case "stable", "full", "production"
                                stationInformation.CloudVersion = MyriadCloudVersionEnum.Production
                        End Select
                    End If
                Catch ex As Exception

                End Try

                Try
                    stationInformation.Tagline = stationInfoResponse.body.stations(0).settings.site_tagline
                    stationInformation.Callsign = stationInfoResponse.body.stations(0).settings.site_callsign
                Catch ex As Exception

                End Try

                Try
                    stationInformation.Domain = stationInfoResponse.body.stations(0).domain
                    stationInformation.Webroot = stationInfoResponse.body.stations(0).webroot
                Catch ex As Exception

                End Try

                Try
                    stationInformation.LogoURL = stationInfoResponse.body.stations(0).settings.style_logo
                Catch ex As Exception

                End Try

                Try
                    stationInformation.AppIconURL = stationInfoResponse.body.stations(0).settings.style_app_icon
                Catch ex As Exception

                End Try
            End Using
            ' Reached only when every step outside the inner Try blocks succeeded. Optional fields
            ' that failed to read are simply left at their defaults.
            Return New GaldeLio.Common6.ObjectResult(Of BroadcastDotRadio.BRStationInformation)(stationInformation)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New GaldeLio.Common6.ObjectResult(Of BroadcastDotRadio.BRStationInformation)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Fetches the remote-access status and takes the site name and the first key's APIKey. Both
    ''' use null-conditional token access, so missing parts give Nothing for the name and an empty
    ''' string for the key instead of an exception.
    ''' </summary>
    Public Shared Async Function ReadStationAnywhereInformationAsync(apiKey As String) As Task(Of ObjectResult(Of BroadcastDotRadio.BRMyriadAnywhereInformation))
        Try
            Dim stationInformation As New BroadcastDotRadio.BRMyriadAnywhereInformation
            Dim brApiUrl As String = GetBrApiAnywhereUrl(apiKey)

            Using result As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.GetAsync(brApiUrl, HttpCompletionOption.ResponseContentRead)
                result.EnsureSuccessStatusCode()

                Dim json As String = Await result.Content.ReadAsStringAsync
                Dim jsonObject As JContainer = CType(JsonConvert.DeserializeObject(json), JContainer)

                stationInformation.AnywhereCloudSiteName = jsonObject.SelectToken("body.site.Name")?.Value(Of String)
                stationInformation.AnywhereAPIKey = If(jsonObject.SelectToken("body.site.keys[0].APIKey")?.Value(Of String), "")
            End Using
            Return New GaldeLio.Common6.ObjectResult(Of BroadcastDotRadio.BRMyriadAnywhereInformation)(stationInformation)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New GaldeLio.Common6.ObjectResult(Of BroadcastDotRadio.BRMyriadAnywhereInformation)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Public classes and enums from here match the config.json body that
    ''' ReadStationConfigurationAsync deserializes, along with the values used in
    ''' BRStationInformation.
    ''' </summary>
    Public Class BroadcastdotRadioBasic
        Public Property id() As Int32
        Public Property logo() As String
    End Class

    Public Class BRMyriadStationConfig
        Public Property broadcastdotradio() As BroadcastdotRadioBasic
        Public Property is_myriad_cloud() As Boolean
        Public Property enable_sso() As Boolean
        Public Property require_sso() As Boolean
        Public Property version() As String
    End Class

    ''' <summary>
    ''' Unknown is the default value (0), so a BRStationInformation built without
    ''' ReadStationInformationAsync reports Unknown.
    ''' </summary>
    Public Enum MyriadCloudVersionEnum
        Unknown
        Alpha
        Beta
        Production
    End Enum
    ''' <summary>
    ''' Numbered explicitly, with None at 0 so a default instance has no subscription. The response
    ''' codes are mapped onto these in ReadStationInformationAsync.
    ''' </summary>
    Public Enum MyriadCloudSubscriptionEnum
        None = 0
        Basic = 1
        Standard = 2
        Pro = 3
        Ultimate = 4
        Backup = 5
        Schedule = 6
    End Enum

    ''' <summary>
    ''' New Uri throws on a null or relative string, which is returned as an error result. For an
    ''' absolute URL only the host name is sent as origin; scheme, port and path are dropped. The
    ''' reply is deserialized straight into BRMyriadStationConfig.
    ''' </summary>
    Public Shared Async Function ReadStationConfigurationAsync(anywhereUrl As String) As Task(Of ObjectResult(Of BroadcastDotRadio.BRMyriadStationConfig))
        Try
            Dim baseUrl As Uri = New Uri(anywhereUrl)
            Dim originDomain As String = baseUrl.Host
            Dim brApiURL As String = ApiServerBaseUrl & "/api/anywhere/config.json?origin=" & originDomain

            Using result As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.GetAsync(brApiURL, HttpCompletionOption.ResponseContentRead)
                result.EnsureSuccessStatusCode()

                Dim json As String = Await result.Content.ReadAsStringAsync
                Dim stationConfig = JsonConvert.DeserializeObject(Of BroadcastDotRadio.BRMyriadStationConfig)(json)
                Return New ObjectResult(Of BroadcastDotRadio.BRMyriadStationConfig)(stationConfig)
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New GaldeLio.Common6.ObjectResult(Of BroadcastDotRadio.BRMyriadStationConfig)(ex)
        End Try
    End Function


    ''' <summary>
    ''' Base for every outgoing webhook body, so each payload carries the API key as api_key beside
    ''' its own fields.
    ''' </summary>
    Private Class NotificationBase
        Public Property api_key() As String
    End Class

    Private Class SystemAlertNotification
        Inherits NotificationBase

        Public Property body() As String
        Public Property message() As String
    End Class

    Public Class SystemAlertNotificationResponse
        Public Property success As Boolean
        Public Property body As NotificationBody

        Public Class NotificationBody

            Public Property hooks As NotificationHooks

            Public Class NotificationHooks
                Public Property success() As Int32
                Public Property errors() As Object()
            End Class
        End Class
    End Class

    ''' <summary>
    ''' The webHook segment is appended to the station's webhooks URL, and any literal "{stationid}"
    ''' in it is replaced. For example, stationId 42 with "alerts/{stationid}" ends in
    ''' /station/42/cloud/webhooks/alerts/42. Success comes from the response's success flag; an
    ''' HTTP error or parse failure becomes an exception result.
    ''' </summary>
    Public Shared Async Function SendSystemAlertAsync(stationId As Int32, apiKey As String, webHook As String, title As String, message As String) As Task(Of BooleanResult)
        Dim baseUrl = $"{ApiServerBaseUrl}/api/v1/station/{stationId}/cloud/webhooks"
        Try
            Dim result As Boolean
            Dim webhookFullurl = $"{baseUrl}/{webHook}".Replace("{stationid}", stationId.ToString)
            ' The title goes into the message field and the message into body. A Nothing message
            ' is sent as an empty string.
            Dim systemAlert As New SystemAlertNotification() With {
                .api_key = apiKey,
                .body = If(message, ""),
                .message = title
            }

            Using result_ As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.PostAsync(webhookFullurl, New StringContent(JsonConvert.SerializeObject(systemAlert), Encoding.UTF8, "application/json"))
                result_.EnsureSuccessStatusCode()

                Dim json As String = Await result_.Content.ReadAsStringAsync
                Dim response As SystemAlertNotificationResponse = JsonConvert.DeserializeObject(Of SystemAlertNotificationResponse)(json)
                result = response?.success
            End Using
            Return New BooleanResult(result)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New BooleanResult(ex)
        End Try
    End Function

    Private Class SilenceStartNotification
        Inherits NotificationBase

        Public Property startDate() As Date
        Public Property startTime() As String
    End Class

    Private Class SilenceEndNotification
        Inherits SilenceStartNotification

        Public Property endDate() As Date
        Public Property endTime() As String
        Public Property duration() As String
    End Class

    ''' <summary>
    ''' Posts to the fixed silence-start hook. startDate carries the absolute instant in UTC, while
    ''' startTime is the local wall-clock time of day after RoundDownToSecond, in TimeSpan "g"
    ''' format. For example, local 14:05:09 gives "14:05:09", and no fraction appears when it is
    ''' zero.
    ''' </summary>
    Public Shared Async Function SendSilenceStartNotificationAsync(stationId As Int32, apiKey As String, startUtc As DateTime) As Task(Of BooleanResult)
        Dim baseUrl = $"{ApiServerBaseUrl}/api/v1/station/{stationId}/cloud/webhooks/silence-start"
        Try
            Dim result As Boolean
            Dim silenceEndNotification As New SilenceStartNotification() With {
                .api_key = apiKey,
                .startDate = startUtc.ToUniversalTime,
                .startTime = startUtc.ToLocalTime.TimeOfDay.RoundDownToSecond.ToString("g")
            }

            Using result_ As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.PostAsync(baseUrl, New StringContent(JsonConvert.SerializeObject(silenceEndNotification), Encoding.UTF8, "application/json"))
                result_.EnsureSuccessStatusCode()

                Dim json As String = Await result_.Content.ReadAsStringAsync
                Dim response As SystemAlertNotificationResponse = JsonConvert.DeserializeObject(Of SystemAlertNotificationResponse)(json)
                result = response?.success
            End Using
            Return New BooleanResult(result)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds on the silence-start payload with matching end fields. The duration is taken from the
    ''' raw arguments before any time-zone conversion.
    ''' </summary>
    Public Shared Async Function SendSilenceEndNotificationAsync(stationId As Int32, apiKey As String, startUtc As Date, endUtc As Date) As Task(Of BooleanResult)
        Dim baseUrl = $"{ApiServerBaseUrl}/api/v1/station/{stationId}/cloud/webhooks/silence-end"
        Try
            Dim result As Boolean
            Dim silenceDuration As TimeSpan = endUtc - startUtc
            Dim silenceEndNotification As New SilenceEndNotification() With {
                .api_key = apiKey,
                .startDate = startUtc.ToUniversalTime,
                .startTime = startUtc.ToLocalTime.TimeOfDay.RoundDownToSecond.ToString("g"),
                .endDate = endUtc.ToUniversalTime,
                .endTime = endUtc.ToLocalTime.TimeOfDay.RoundDownToSecond.ToString("g"),
                .duration = silenceDuration.ToString("hh\:mm\:ss")
            }

            Using result_ As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.PostAsync(baseUrl, New StringContent(JsonConvert.SerializeObject(silenceEndNotification), Encoding.UTF8, "application/json"))
                result_.EnsureSuccessStatusCode()

                Dim json As String = Await result_.Content.ReadAsStringAsync
                Dim response As SystemAlertNotificationResponse = JsonConvert.DeserializeObject(Of SystemAlertNotificationResponse)(json)
                result = response?.success
            End Using
            Return New BooleanResult(result)
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New BooleanResult(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for a null or empty key without any request, and 0 when the station read yields no
    ''' station. Only a found ID is cached, so failures are retried on the next call.
    ''' </summary>
    Public Shared Async Function GetBrStationIdForApiKeyAsync(apiKey As String) As Task(Of Int32)
        If String.IsNullOrEmpty(apiKey) Then
            Return 0
        End If

        Dim cachedId As Int32
        If _BrStationIdsByApiKey.TryGetValue(apiKey, cachedId) Then
            Return cachedId
        End If

        ' Two callers that miss the cache at once may both fetch. Each writes the same key through
        ' the concurrent indexer, and the later write replaces the earlier.
        Dim stationResult = Await ReadStationInformationAsync(apiKey)
        Dim station = stationResult?.Result

        If station IsNot Nothing Then
            _BrStationIdsByApiKey(apiKey) = station.ID
            Return station.ID
        End If

        Return 0
    End Function
End Class
End Namespace

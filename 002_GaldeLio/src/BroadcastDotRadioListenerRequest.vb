' Fetches a station's listener song requests from a remote broadcast API and posts accept or
' reject decisions back to it. Both shared functions first turn the API key into a station id,
' then call the server with the key as an access_token query parameter through a shared
' HttpClient. On a non-success status, they build a readable fail message from the reason phrase,
' the status code and any JSON error text. Failures come back inside ObjectResult or BooleanResult
' instead of being thrown. The nested classes mirror the server's JSON so Newtonsoft.Json can map
' it by property name.
Imports System.Net.Http
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports Newtonsoft.Json

<NotLocalizable>
Public Class BroadcastDotRadioListenerRequest

    'GaldeLio Request document shape (received from GaldeLio server)

    Public Class BdotRListenerRequestMediaItem
        'id                  int
        'type                int
        'title               string
        'artists             BdotRArtist[]
        'artworkUrl          string
        'localReference      number
        Public Property id As Integer
        Public Property type As Integer
        Public Property title As String
        Public Property artists As BdotRArtist()
        Public Property artworkUrl As String
        Public Property localReference As Integer
    End Class

    ''' <summary>
    ''' One listener request as the server sends it; property names match the JSON keys, so renaming
    ''' them breaks deserialization.
    ''' </summary>
    Public Class BdotRListenerRequest
        'id                     int
        'stationId              int
        'title                  string
        'artist                 string
        'localReference         number
        'createdAt              Date
        'estimatedAirDate       Date
        'MediaItem             BdotRListenerRequestMediaItem 
        'userHash               string
        'status                 BdotRListenerRequestStatusEnum
        'requestorName          string
        'requestMessage         string

        Public Property id As Integer
        Public Property stationId As Integer
        Public Property title As String
        Public Property artist As String
        Public Property localReference As Integer
        ''' <summary>
        ''' Nullable so that a missing or null date in the JSON becomes Nothing.
        ''' </summary>
        Public Property createdAt As Date?
        Public Property estimatedAirDate As Date?
        Public Property MediaItem As BdotRListenerRequestMediaItem
        Public Property userHash As String
        ''' <summary>
        ''' Read from the JSON number; for example 3 maps to ReadyToAir and -2 to PlayoutRejected.
        ''' </summary>
        Public Property status As BdotRListenerRequestStatusEnum
        Public Property requestorName As String
        Public Property requestMessage As String

    End Class

    ''' <summary>
    ''' Values are fixed by the server's numbering, so members must keep these explicit numbers.
    ''' </summary>
    Public Enum BdotRListenerRequestStatusEnum
        PlayoutRejected = -2
        EditorRejected = -1
        Requested = 0
        PendingReview = 1
        PendingEditorReview = 2
        ReadyToAir = 3
        Accepted = 4
    End Enum

    'RECEIVE //////////////////////////////////////////////////////////////////

    Public Class BdotRAllListenerRequestsBody
        Public Property requests As BdotRListenerRequest()
    End Class

    ''' <summary>
    ''' Outer wrapper of the list response; the requests array sits under body.
    ''' </summary>
    Public Class BdotRAllListenerRequestsResponse
        Public Property success As Boolean
        Public Property body As BdotRAllListenerRequestsBody
    End Class

    ''' <summary>
    ''' Returns every request created since the given time, or a fail message or exception if the
    ''' key, HTTP call or parsing fails.
    ''' </summary>
    Public Shared Async Function ReadAllRequestsAsync(brApiKey As String, requestsSinceDateTimeUtc As Date) As Task(Of ObjectResult(Of BdotRAllListenerRequestsResponse))

        Try
            Dim stationId As Integer = Await BroadcastDotRadio.GetBrStationIdForApiKeyAsync(brApiKey)
            ' A station id of 0 from the lookup marks a key that matches no station, so no HTTP
            ' call is made.
            If stationId = 0 Then
                Return New ObjectResult(Of BdotRAllListenerRequestsResponse) With {.FailMessage = "The API Key is not valid for any station"}
            End If

            Dim url As String = $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/station/{stationId}/requests?access_token={brApiKey}"
            ' The "u" format gives a space between date and time; replacing it yields
            ' yyyy-MM-ddTHH:mm:ssZ, the ISO 8601 form used as the start filter.
            url &= $"&start={requestsSinceDateTimeUtc.ToUniversalTime().RoundUpToSecond().ToString("u").Replace(" ", "T")}"

            ' ResponseContentRead buffers the whole body before returning; the Using block
            ' disposes the response on every return path.
            Using response As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.GetAsync(url, HttpCompletionOption.ResponseContentRead)
                Dim responseBody As String = Await response.Content.ReadAsStringAsync()

                If Not response.IsSuccessStatusCode Then
                    Try
                        Dim failMessage = $"{response.ReasonPhrase} ({CInt(response.StatusCode)})"
                        ' In VB a Nothing string compares equal to "", so both an empty and a
                        ' missing body skip the extra detail.
                        If responseBody > "" Then
                            ' Only bodies containing a brace are treated as JSON; plain text
                            ' bodies are appended as they stand.
                            If responseBody.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                Dim errorDictionary As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(responseBody)
                                ' Keys are checked in priority order; if none is present, the raw
                                ' JSON body is appended instead.
                                If errorDictionary.ContainsKey("error_description") Then
                                    responseBody = errorDictionary("error_description")
                                ElseIf errorDictionary.ContainsKey("error") Then
                                    responseBody = errorDictionary("error")
                                ElseIf errorDictionary.ContainsKey("message") Then
                                    responseBody = errorDictionary("message")
                                End If
                            End If
                            ' For example, a 401 with {"error":"invalid_token"} yields
                            ' "Unauthorized (401) - invalid_token".
                            failMessage &= $" - {responseBody}"
                        End If
                        Return New ObjectResult(Of BdotRAllListenerRequestsResponse) With {.FailMessage = failMessage}
                    Catch ex As Exception
                        Dim ft = ___BRDebug.ReportError("processing the vote response from the server", ex, True, True)
                        Return New ObjectResult(Of BdotRAllListenerRequestsResponse)(ft, ex)
                    End Try
                End If

                ' A success response that fails to parse throws here and is handled by the outer
                ' Catch.
                Dim requestsResponse As BdotRAllListenerRequestsResponse = JsonConvert.DeserializeObject(Of BdotRAllListenerRequestsResponse)(responseBody)
                Return New ObjectResult(Of BdotRAllListenerRequestsResponse)(requestsResponse)
            End Using
        Catch ex As Exception
            ' Network, lookup and parsing errors all end here and are returned rather than
            ' rethrown.
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of BdotRAllListenerRequestsResponse)(ex)
        End Try

    End Function

    'ACTION ///////////////////////////////////////////////////////////////////

    Private Class BDotRListenerRequestStatusAcceptBody
        Public Property estimatedAirDate As Date
    End Class

    ''' <summary>
    ''' Body for the reject call; Newtonsoft writes the enum as its number, so reason is sent as -2.
    ''' </summary>
    Private Class BDotRListenerRequestStatusRejectBody
        Public Property reason As BdotRListenerRequestStatusEnum
    End Class

    ''' <summary>
    ''' Local choice of action, separate from the server's status numbering; PlayoutRejected is
    ''' implicitly 1.
    ''' </summary>
    Public Enum RequestStatusEnum
        Accepted = 0
        PlayoutRejected
    End Enum

    ''' <summary>
    ''' Accepts or rejects one request by its reference; the estimated start time is used only when
    ''' accepting.
    ''' </summary>
    Public Shared Async Function SetRequestStatusAsync(brApiKey As String,
                                                     requestReference As Integer,
                                                     estimatedStartDateTimeUtc As Date,
                                                     status As RequestStatusEnum) As Task(Of BooleanResult)
        Try
            Dim stationId As Integer = Await BroadcastDotRadio.GetBrStationIdForApiKeyAsync(brApiKey)
            If stationId = 0 Then
                Return New BooleanResult With {.FailMessage = "The API Key is not valid for any station"}
            End If

            ' Any status other than Accepted maps to the reject endpoint.
            Dim statusText As String = If(status = RequestStatusEnum.Accepted, "accept", "reject")
            Dim url As String = $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/station/{stationId}/requests/{statusText}/{requestReference}?access_token={brApiKey}"
            Dim stringContent As StringContent
            ' Accept sends the estimated air time converted to UTC; reject sends a fixed reason
            ' instead.
            If status = RequestStatusEnum.Accepted Then
                Dim acceptBody As New BDotRListenerRequestStatusAcceptBody With {
                    .estimatedAirDate = estimatedStartDateTimeUtc.ToUniversalTime().RoundUpToSecond()}
                stringContent = New StringContent(JsonConvert.SerializeObject(acceptBody), Encoding.UTF8, "application/json")
            Else
                Dim rejectBody As New BDotRListenerRequestStatusRejectBody With {
                    .reason = BdotRListenerRequestStatusEnum.PlayoutRejected}
                Dim rejectBodyJson = JsonConvert.SerializeObject(rejectBody)
                stringContent = New StringContent(JsonConvert.SerializeObject(rejectBody), Encoding.UTF8, "application/json")
            End If
            ' POSTs the JSON body; only the status code decides success, and the response body is
            ' read just to build error text.
            Using response As HttpResponseMessage = Await WebUtilitiesShared.SharedHttpClient.PostAsync(url, stringContent)
                Dim responseBody As String = Await response.Content.ReadAsStringAsync()

                ' Same error extraction as in ReadAllRequestsAsync: error_description, then error,
                ' then message.
                If Not response.IsSuccessStatusCode Then
                    Try
                        Dim failMessage = $"{response.ReasonPhrase} ({CInt(response.StatusCode)})"
                        If responseBody > "" Then
                            If responseBody.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                Dim errorDictionary As Dictionary(Of String, String) = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(responseBody)
                                If errorDictionary.ContainsKey("error_description") Then
                                    responseBody = errorDictionary("error_description")
                                ElseIf errorDictionary.ContainsKey("error") Then
                                    responseBody = errorDictionary("error")
                                ElseIf errorDictionary.ContainsKey("message") Then
                                    responseBody = errorDictionary("message")
                                End If
                            End If
                            failMessage &= $" - {responseBody}"
                        End If
                        Return New BooleanResult With {.FailMessage = failMessage}
                    Catch ex As Exception
                        Dim ft = ___BRDebug.ReportError($"processing the request {statusText} response from the server", ex, True, True)
                        Return New BooleanResult(ft, ex)
                    End Try
                End If

                ' Any success status counts as done; the response body is not parsed.
                Return New BooleanResult(True)
            End Using
        Catch ex As Exception
            ' Catches the station lookup, URL building, serialization and network failures.
            Dim ft = ___BRDebug.ReportError("marking a B.R Listener Request as fulfilled", ex, True, True)
            Return New BooleanResult(ft, ex)
        End Try

    End Function

End Class

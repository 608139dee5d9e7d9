' Fetches station vote history from a remote HTTP API and wraps each outcome in an ObjectResult,
' so callers get either deserialized data or a failure message instead of an exception. Both
' shared functions build a query URL from GarnoBex.ApiServerBaseUrl, send a GET through the shared
' HttpClient, and read the whole body as a string. A non-success status turns into a readable
' message, while a success body is deserialized into the nested classes. Exceptions are caught and
' turned into failed results.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports GaldeLio.Common6

<Localisation.NotLocalizable> Public Class GarnoBexVoting
    ''' <summary>
    ''' The nested classes mirror the JSON shapes. They are filled by JsonConvert.DeserializeObject,
    ''' so renaming a property stops the matching JSON field from being populated.
    ''' </summary>
    Public Class BdotRMediaItem
        Public Property id As Integer
        Public Property title As String
        Public Property artists As BdotRArtist()
    End Class
    Public Class BdotRVote
        Public Property votes As Integer
        Public Property upvotes As Integer
        Public Property downvotes As Integer
        Public Property mediaItem As BdotRMediaItem
    End Class
    Public Class BdotRVotesBody
        Public Property votes As BdotRVote()
    End Class
    Public Class BdotRAllVotesDataResponse
        Public Property success As Boolean
        Public Property body As BdotRVotesBody
    End Class
    ''' <summary>
    ''' Each array element carries a UTC timestamp with the positive and negative counts for that
    ''' point.
    ''' </summary>
    Public Class BdotRMediaVoteBody
        Public Property PointDateUtc As Date
        Public Property PositiveVotes As Integer
        Public Property NegativeVotes As Integer
    End Class
    Public Class BdotRMediaItemVoteResponse
        Public Property success As Boolean
        Public Property body As BdotRMediaVoteBody()
    End Class
    Public Enum VoteGroupingEnum
        ''' <summary>View votes totalled into each hour</summary>
        hour = 0
        ''' <summary>View votes totalled into each day</summary>
        day = 1
        ''' <summary>View votes totalled into each week</summary>
        week = 2
        ''' <summary>View votes totalled into each month</summary>
        month = 3
    End Enum
    ''' <summary>
    ''' Requests up-votes and down-votes accumulated over the requested days period.
    ''' </summary>
    ''' <param name="dayCount">Number of days of voting data required.</param>
    Public Shared Async Function ReadAllVoteDataAsync(stationId As Integer, apiKey As String, dayCount As Integer) As Task(Of ObjectResult(Of BdotRAllVotesDataResponse))
        Try
            Dim queryurl$ = $"{GarnoBex.ApiServerBaseUrl}/api/v1/station/{stationId}/history/votes?access_token={apiKey}&days={dayCount}"
            ' ResponseContentRead buffers the full response before GetAsync completes, and Using
            ' disposes the response on every return path.
            Using result = Await WebUtilitiesShared.SharedHttpClient.GetAsync(queryurl, HttpCompletionOption.ResponseContentRead)
                Dim body As String = Await result.Content.ReadAsStringAsync()
                If Not result.IsSuccessStatusCode Then
                    Try
                        Dim reason As String = $"{result.ReasonPhrase} ({CInt(result.StatusCode)})"
                        ' The server's text is appended only when the body is non-empty; otherwise
                        ' the message is just the reason phrase and the status code.
                        If body > "" Then
                            ' The presence of a brace is taken to mean a JSON object. If the body
                            ' cannot be read as a dictionary of strings, DeserializeObject throws
                            ' and the inner Catch returns that failure instead.
                            If body.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                Dim e = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(body)
                                ' The keys are checked in priority order: error_description, then
                                ' error, then message. If none is present, the raw body is
                                ' appended unchanged. For example, a 401 with
                                ' {"error":"invalid_token"} gives "Unauthorized (401) -
                                ' invalid_token".
                                If e.ContainsKey("error_description") Then
                                    body = e("error_description")
                                ElseIf e.ContainsKey("error") Then
                                    body = e("error")
                                ElseIf e.ContainsKey("message") Then
                                    body = e("message")
                                End If
                            End If
                            reason &= " - " & body
                        End If
                        Return New ObjectResult(Of BdotRAllVotesDataResponse) With {.FailMessage = reason}
                    Catch ex As Exception
                        ' The text returned by ReportError becomes the failure message, and the
                        ' exception is kept with it.
                        Dim reason = ___BRDebug.ReportError("processing the vote response from the server", ex, True, True)
                        Return New ObjectResult(Of BdotRAllVotesDataResponse)(reason, ex)
                    End Try
                End If
                ' Malformed success JSON throws here and is handled by the outer Catch.
                Dim r = JsonConvert.DeserializeObject(Of BdotRAllVotesDataResponse)(body)
                Return New ObjectResult(Of BdotRAllVotesDataResponse)(r)
            End Using
        Catch ex As Exception
            ' Transport, timeout and parse errors all end here. The exception is passed to
            ' AppendException2, and a result is built from the exception alone.
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of BdotRAllVotesDataResponse)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Requests up-votes and down-votes for one media item between the start and end times, totalled by the requested grouping.
    ''' </summary>
    Public Shared Async Function ReadVoteDataAsync(stationId As Integer, apiKey As String, mediaId As Integer, startUtc As Date, endUtc As Date, grouping As VoteGroupingEnum) As Task(Of ObjectResult(Of BdotRMediaItemVoteResponse))
        Try
            ' ToUniversalTime treats a Date of unspecified kind as local time and leaves a Utc
            ' date as it is. Callers should therefore set Kind so the window is not shifted.
            startUtc = startUtc.ToUniversalTime.RoundUpToSecond
            endUtc = endUtc.ToUniversalTime.RoundUpToSecond
            ' The "u" format gives "yyyy-MM-dd HH:mm:ssZ". Replacing the space yields the ISO 8601
            ' form "yyyy-MM-ddTHH:mm:ssZ" used in the query.
            Dim start$ = startUtc.ToString("u").Replace(" ", "T")
            Dim finish$ = endUtc.ToString("u").Replace(" ", "T")
            ' The enum name becomes the group parameter, so week is sent as "week". Renaming a
            ' member changes what the server receives.
            Dim groupingText = grouping.ToString.ToLowerInvariant
            Dim queryurl$ = $"{GarnoBex.ApiServerBaseUrl}/api/v1/station/{stationId}/history/votes/{mediaId}?access_token={apiKey}&start={start}&end={finish}&group={groupingText}"
            Using result = Await WebUtilitiesShared.SharedHttpClient.GetAsync(queryurl, HttpCompletionOption.ResponseContentRead)
                Dim body As String = Await result.Content.ReadAsStringAsync()
                ' This failure handling duplicates ReadAllVoteDataAsync. A change to one copy
                ' should be made in the other too.
                If Not result.IsSuccessStatusCode Then
                    Try
                        Dim reason As String = $"{result.ReasonPhrase} ({CInt(result.StatusCode)})"
                        If body > "" Then
                            If body.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                Dim e = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(body)
                                If e.ContainsKey("error_description") Then
                                    body = e("error_description")
                                ElseIf e.ContainsKey("error") Then
                                    body = e("error")
                                ElseIf e.ContainsKey("message") Then
                                    body = e("message")
                                End If
                            End If
                            reason &= " - " & body
                        End If
                        Return New ObjectResult(Of BdotRMediaItemVoteResponse) With {.FailMessage = reason}
                    Catch ex As Exception
                        Dim reason = ___BRDebug.ReportError("processing the vote response from the server", ex, True, True)
                        Return New ObjectResult(Of BdotRMediaItemVoteResponse)(reason, ex)
                    End Try
                End If
                ' As above, malformed JSON falls through to the outer Catch.
                Dim r = JsonConvert.DeserializeObject(Of BdotRMediaItemVoteResponse)(body)
                Return New ObjectResult(Of BdotRMediaItemVoteResponse)(r)
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of BdotRMediaItemVoteResponse)(ex)
        End Try
    End Function

End Class

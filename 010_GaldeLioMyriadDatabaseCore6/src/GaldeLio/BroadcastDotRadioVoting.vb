' Fetches a radio station's song-voting history from the web API via the shared HTTP client and
' deserializes the JSON reply into the nested response classes declared here. Each of the two
' shared async functions builds a query URL, sends a GET and reads the whole body as a string. A
' non-success status turns the body into a readable failure message, and a success is deserialized
' into the response type. Exceptions are caught and returned inside an ObjectResult, so callers
' check the result rather than catching.
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Net.Http
Imports Newtonsoft.Json

Namespace Global.GaldeLio
<Localisation.NotLocalizable> Public Class BroadcastDotRadioVoting

  ''' <summary>
  ''' Only the member name is used: ReadVoteDataAsync lowercases it into the group query value, e.g.
  ''' week becomes "week", so renaming a member changes the request.
  ''' </summary>
  Public Enum VoteGroupingEnum As Integer
    hour = 0
    day = 1
    week = 2
    month = 3
  End Enum

  ''' <summary>
  ''' The JSON shape of the all-votes reply is success plus body.votes, where each vote carries its
  ''' counts and a nested mediaItem with its artists.
  ''' </summary>
  Public Class BdotRMediaItem
    Public Property id As Integer
    Public Property title As String
    Public Property artists As BdotRArtist()
    Public Property localReference As String
  End Class

  Public Class BdotRVote
    Public Property votes As Integer
    Public Property upvotes As Integer
    Public Property downvotes As Integer
    Public Property mediaItem As BdotRMediaItem
    ''' <summary>
    ''' Nullable so that a JSON null deserializes without error.
    ''' </summary>
    Public Property lastVote As DateTime?
  End Class

  Public Class BdotRVotesBody
    Public Property votes As BdotRVote()
  End Class

  Public Class BdotRAllVotesDataResponse
    Public Property success As Boolean
    Public Property body As BdotRVotesBody
  End Class

  ''' <summary>
  ''' One point in the time series for a single media item, returned as an array in
  ''' BdotRMediaItemVoteResponse.body.
  ''' </summary>
  Public Class BdotRMediaVoteBody
    Public Property PointDateUtc As DateTime
    Public Property PositiveVotes As Integer
    Public Property NegativeVotes As Integer
  End Class

  Public Class BdotRMediaItemVoteResponse
    Public Property success As Boolean
    Public Property body As BdotRMediaVoteBody()
  End Class

  Public Shared Async Function ReadAllVoteDataAsync(stationId As Integer, apiKey As String, dayCount As Integer, Optional includeMediaVotingInfo As Boolean = False) As Threading.Tasks.Task(Of Common6.ObjectResult(Of BdotRAllVotesDataResponse))
    Try
      ' dayCount goes into the days query value, and the include list is added only when
      ' includeMediaVotingInfo is True.
      Dim voteUrl = $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/station/{stationId}/history/votes?access_token={apiKey}&days={dayCount}"
      If includeMediaVotingInfo Then
        voteUrl += "&include=localReference,lastVote"
      End If
      ' ResponseContentRead buffers the whole body before returning, and Using disposes the
      ' response on every return path below.
      Using result = Await WebUtilitiesShared.SharedHttpClient.GetAsync(voteUrl, HttpCompletionOption.ResponseContentRead)
        Dim resultJson = Await result.Content.ReadAsStringAsync()

        'Throw an error here to display the error to the user
        If Not result.IsSuccessStatusCode Then
          Try
            Dim messageString = $"{result.ReasonPhrase} ({CInt(result.StatusCode)})"
            ' In VB this string comparison is True for any non-empty body, including when the body
            ' is Nothing-safe empty, so an empty body leaves only the reason phrase and status
            ' code.
            If resultJson > "" Then
              ' Parsing is attempted only when the body contains a brace, so a plain-text body is
              ' appended as it stands.
              If resultJson.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                ' A body whose values are not all strings throws here and is handled by the inner
                ' Catch. The keys are tried in this order, so a 401 body with error
                ' "invalid_token" gives "Unauthorized (401) - invalid_token".
                Dim responseDictionary = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(resultJson)
                If responseDictionary.ContainsKey("error_description") Then
                  resultJson = responseDictionary("error_description")
                ElseIf responseDictionary.ContainsKey("error") Then
                  resultJson = responseDictionary("error")
                ElseIf responseDictionary.ContainsKey("message") Then
                  resultJson = responseDictionary("message")
                End If
              End If
              messageString += $" - {resultJson}"
            End If
            ' A failure carrying only a message, with no exception attached.
            Return New Common6.ObjectResult(Of BdotRAllVotesDataResponse) With {.FailMessage = messageString}
          Catch ex As Exception
            Dim userMessage = ___BRDebug.ReportError("processing the vote response from the server", ex, True, True)
            Return New Common6.ObjectResult(Of BdotRAllVotesDataResponse)(userMessage, ex)
          End Try
        End If

        ' Malformed success JSON throws here and is wrapped by the outer Catch.
        Dim objResult = JsonConvert.DeserializeObject(Of BdotRAllVotesDataResponse)(resultJson)
        Return New Common6.ObjectResult(Of BdotRAllVotesDataResponse)(objResult)
      End Using
    Catch ex As Exception
      ___BRDebug.AppendException2(ex)
      Return New Common6.ObjectResult(Of BdotRAllVotesDataResponse)(ex)
    End Try
  End Function

  Public Shared Async Function ReadVoteDataAsync(stationId As Integer, apiKey As String, mediaId As Integer, startUtc As Date, endUtc As Date, grouping As VoteGroupingEnum) As Threading.Tasks.Task(Of Common6.ObjectResult(Of BdotRMediaItemVoteResponse))
    Try
      ' Both bounds are converted to UTC before formatting. "u" then yields "yyyy-MM-dd
      ' HH:mm:ssZ", and replacing the space gives the ISO form "yyyy-MM-ddTHH:mm:ssZ".
      startUtc = startUtc.ToUniversalTime.RoundUpToSecond
      endUtc = endUtc.ToUniversalTime.RoundUpToSecond
      Dim sDate = startUtc.ToString("u").Replace(" ", "T")
      Dim eDate = endUtc.ToString("u").Replace(" ", "T")
      Dim gString = grouping.ToString.ToLowerInvariant
      Dim voteUrl = $"{BroadcastDotRadio.ApiServerBaseUrl}/api/v1/station/{stationId}/history/votes/{mediaId}?access_token={apiKey}&start={sDate}&end={eDate}&group={gString}"

      Using result = Await WebUtilitiesShared.SharedHttpClient.GetAsync(voteUrl, HttpCompletionOption.ResponseContentRead)
        Dim resultJson = Await result.Content.ReadAsStringAsync()

        'Throw an error here to display the error to the user
        If Not result.IsSuccessStatusCode Then
          ' Builds the failure message the same way as ReadAllVoteDataAsync, with the same key
          ' order.
          Try
            Dim messageString = $"{result.ReasonPhrase} ({CInt(result.StatusCode)})"
            If resultJson > "" Then
              If resultJson.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                Dim responseDictionary = JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(resultJson)
                If responseDictionary.ContainsKey("error_description") Then
                  resultJson = responseDictionary("error_description")
                ElseIf responseDictionary.ContainsKey("error") Then
                  resultJson = responseDictionary("error")
                ElseIf responseDictionary.ContainsKey("message") Then
                  resultJson = responseDictionary("message")
                End If
              End If
              messageString += $" - {resultJson}"
            End If
            Return New Common6.ObjectResult(Of BdotRMediaItemVoteResponse) With {.FailMessage = messageString}
          Catch ex As Exception
            Dim userMessage = ___BRDebug.ReportError("processing the vote response from the server", ex, True, True)
            Return New Common6.ObjectResult(Of BdotRMediaItemVoteResponse)(userMessage, ex)
          End Try
        End If

        Dim objResult = JsonConvert.DeserializeObject(Of BdotRMediaItemVoteResponse)(resultJson)
        Return New Common6.ObjectResult(Of BdotRMediaItemVoteResponse)(objResult)
      End Using
    Catch ex As Exception
      ___BRDebug.AppendException2(ex)
      Return New Common6.ObjectResult(Of BdotRMediaItemVoteResponse)(ex)
    End Try
  End Function

End Class
End Namespace

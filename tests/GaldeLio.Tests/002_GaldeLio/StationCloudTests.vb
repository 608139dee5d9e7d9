Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Win32
Imports Newtonsoft.Json.Linq
Imports Xunit

Namespace AudioMonitor
    ''' <summary>
    ''' The station cloud's listener requests and votes, against a stand-in server on 127.0.0.1 that
    ''' the ApiServerBaseUrl setting points at.
    ''' </summary>
    Public Class StationCloudTests
        Implements IDisposable

        Private Const SettingsKey As String = "SOFTWARE\GaldeLio\GaldeLio"
        Private ReadOnly _server As New StandInServer
        Private ReadOnly _apiKey As String = "key-" & Guid.NewGuid.ToString("N")

        Public Sub New()
            InitDebugForTests()
            Using key = Registry.LocalMachine.CreateSubKey(SettingsKey)
                key.SetValue("ApiServerBaseUrl", _server.BaseUrl)
            End Using
            ' The key belongs to station 77.
            _server.Respond("/api/v1/user/me/stations", 200, "{""success"":true,""body"":{""stations"":[{""id"":77,""name"":""Radio Test""}]}}")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _server.Dispose()
            Using key = Registry.LocalMachine.OpenSubKey(SettingsKey, True)
                key?.DeleteValue("ApiServerBaseUrl", False)
            End Using
        End Sub

        <Fact>
        Public Sub ReadAllRequests_ReadsTheStationsRequestsSinceATime()
            _server.Respond("/api/v1/station/77/requests", 200,
                "{""success"":true,""body"":{""requests"":[{""id"":5,""stationId"":77,""title"":""Song"",""artist"":""Band"",""status"":1,""requestorName"":""Ann"",""MediaItem"":{""id"":9,""title"":""Song"",""artists"":[{""id"":3,""name"":""Band""}]}}]}}")

            Dim result = BroadcastDotRadioListenerRequest.ReadAllRequestsAsync(_apiKey, New Date(2024, 1, 2, 3, 4, 5, 200, DateTimeKind.Utc)).Result

            Assert.Null(result.FailMessage)
            Dim request = result.Result.body.requests.Single
            Assert.Equal(5, request.id)
            Assert.Equal(BroadcastDotRadioListenerRequest.BdotRListenerRequestStatusEnum.PendingReview, request.status)
            Assert.Equal("Band", request.MediaItem.artists.Single.name)
            ' The time goes up to the next whole second, in ISO form.
            Dim query = _server.LastRequest("/api/v1/station/77/requests").Query
            Assert.Contains("access_token=" & _apiKey, query)
            Assert.Contains("start=2024-01-02T03:04:06Z", query)
        End Sub

        <Fact>
        Public Sub ReadAllRequests_ReportsTheServersErrorOrAnUnknownKey()
            _server.Respond("/api/v1/station/77/requests", 404, "{""error"":""Station not found""}")
            Dim result = BroadcastDotRadioListenerRequest.ReadAllRequestsAsync(_apiKey, Date.UtcNow).Result
            Assert.Equal("Not Found (404) - Station not found", result.FailMessage)

            _server.Respond("/api/v1/user/me/stations", 200, "{""success"":true,""body"":{""stations"":[]}}")
            Dim noStation = BroadcastDotRadioListenerRequest.ReadAllRequestsAsync("other-" & _apiKey, Date.UtcNow).Result
            Assert.Equal("The API Key is not valid for any station", noStation.FailMessage)
        End Sub

        <Fact>
        Public Sub SetRequestStatus_PostsAcceptWithAirTimeOrRejectWithReason()
            _server.Respond("/api/v1/station/77/requests/accept/5", 200, "{""success"":true}")
            _server.Respond("/api/v1/station/77/requests/reject/6", 200, "{""success"":true}")

            Dim accepted = BroadcastDotRadioListenerRequest.SetRequestStatusAsync(_apiKey, 5, New Date(2024, 1, 2, 3, 4, 5, DateTimeKind.Utc), BroadcastDotRadioListenerRequest.RequestStatusEnum.Accepted).Result
            Dim rejected = BroadcastDotRadioListenerRequest.SetRequestStatusAsync(_apiKey, 6, Date.UtcNow, BroadcastDotRadioListenerRequest.RequestStatusEnum.PlayoutRejected).Result

            Assert.True(accepted.Result)
            Assert.True(rejected.Result)
            Dim accept = _server.LastRequest("/api/v1/station/77/requests/accept/5")
            Assert.Equal("POST", accept.Method)
            Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), JObject.Parse(accept.Body)("estimatedAirDate").Value(Of Date)().ToUniversalTime())
            Assert.Equal(-2, JObject.Parse(_server.LastRequest("/api/v1/station/77/requests/reject/6").Body)("reason").Value(Of Integer)())

            _server.Respond("/api/v1/station/77/requests/accept/7", 500, "")
            Dim failed = BroadcastDotRadioListenerRequest.SetRequestStatusAsync(_apiKey, 7, Date.UtcNow, BroadcastDotRadioListenerRequest.RequestStatusEnum.Accepted).Result
            Assert.False(failed.Result)
            Assert.Equal("Internal Server Error (500)", failed.FailMessage)
        End Sub

        <Fact>
        Public Sub Votes_ReadsStationTotalsAndOneItemsVotesByPeriod()
            _server.Respond("/api/v1/station/77/history/votes", 200,
                "{""success"":true,""body"":{""votes"":[{""votes"":3,""upvotes"":5,""downvotes"":2,""mediaItem"":{""id"":9,""title"":""Song"",""artists"":[{""id"":3,""name"":""Band""}]}}]}}")
            _server.Respond("/api/v1/station/77/history/votes/9", 200,
                "{""success"":true,""body"":[{""PointDateUtc"":""2024-01-02T00:00:00Z"",""PositiveVotes"":4,""NegativeVotes"":1}]}")

            Dim all = GarnoBexVoting.ReadAllVoteDataAsync(77, _apiKey, 7).Result
            Dim vote = all.Result.body.votes.Single
            Assert.Equal(5, vote.upvotes)
            Assert.Equal("Band", vote.mediaItem.artists.Single.name)
            Assert.Contains("days=7", _server.LastRequest("/api/v1/station/77/history/votes").Query)

            Dim item = GarnoBexVoting.ReadVoteDataAsync(77, _apiKey, 9, New Date(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc), New Date(2024, 1, 8, 0, 0, 0, DateTimeKind.Utc), GarnoBexVoting.VoteGroupingEnum.day).Result
            Assert.Equal(4, item.Result.body.Single.PositiveVotes)
            Dim query = _server.LastRequest("/api/v1/station/77/history/votes/9").Query
            Assert.Contains("start=2024-01-01T00:00:00Z", query)
            Assert.Contains("end=2024-01-08T00:00:00Z", query)
            Assert.Contains("group=day", query)

            _server.Respond("/api/v1/station/77/history/votes", 401, "{""error_description"":""Bad key"",""error"":""invalid""}")
            Assert.Equal("Unauthorized (401) - Bad key", GarnoBexVoting.ReadAllVoteDataAsync(77, _apiKey, 7).Result.FailMessage)
        End Sub

        ''' <summary>
        ''' A small HTTP server answering each path with the status and body it was given.
        ''' </summary>
        Private NotInheritable Class StandInServer
            Implements IDisposable

            Public Class Received
                Public Method, Query, Body As String
            End Class

            Private ReadOnly _listener As New HttpListener
            Private ReadOnly _answers As New Dictionary(Of String, Tuple(Of Integer, String))
            Private ReadOnly _received As New Dictionary(Of String, Received)
            Public ReadOnly BaseUrl As String

            Public Sub New()
                Dim probe As New TcpListener(IPAddress.Loopback, 0)
                probe.Start()
                Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
                probe.Stop()
                BaseUrl = $"http://127.0.0.1:{port}"
                _listener.Prefixes.Add(BaseUrl & "/")
                _listener.Start()
                Task.Run(AddressOf Serve)
            End Sub

            Public Sub Respond(path As String, status As Integer, body As String)
                SyncLock _answers
                    _answers(path) = Tuple.Create(status, body)
                End SyncLock
            End Sub

            Public Function LastRequest(path As String) As Received
                SyncLock _answers
                    Return _received(path)
                End SyncLock
            End Function

            Private Sub Serve()
                Do While _listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        context = _listener.GetContext()
                    Catch
                        Return
                    End Try
                    Dim path = context.Request.Url.AbsolutePath
                    Dim answer As Tuple(Of Integer, String) = Nothing
                    SyncLock _answers
                        Using reader As New StreamReader(context.Request.InputStream)
                            _received(path) = New Received With {.Method = context.Request.HttpMethod, .Query = context.Request.Url.Query, .Body = reader.ReadToEnd()}
                        End Using
                        If Not _answers.TryGetValue(path, answer) Then answer = Tuple.Create(404, "")
                    End SyncLock
                    Dim bytes = Encoding.UTF8.GetBytes(answer.Item2)
                    context.Response.StatusCode = answer.Item1
                    context.Response.ContentType = "application/json"
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                    context.Response.Close()
                Loop
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                _listener.Close()
            End Sub
        End Class

    End Class
End Namespace

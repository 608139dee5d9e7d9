' A small stand-in for the I Like Music token endpoint and REST API, listening on 127.0.0.1, so
' the client's requests can be followed without the real service.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public NotInheritable Class StandInIlmServer
    Implements IDisposable

    Public Class RecordedRequest
        Public Property Method As String
        Public Property Path As String
        Public Property Authorization As String
        Public Property Body As String
    End Class

    Private ReadOnly _Listener As New HttpListener()
    Private ReadOnly _Requests As New List(Of RecordedRequest)
    Private _TokenCount As Integer

    Public ReadOnly Property BaseUrl As String

    ''' <summary>Seconds until the exp claim of each issued access token.</summary>
    Public Property AccessTokenLifetimeSeconds As Integer = 3600
    Public Property AcceptRefresh As Boolean = True
    Public Property AcceptPassword As Boolean = True
    ''' <summary>How many of the next API calls answer 401 whatever their token.</summary>
    Public Property RejectNextApiCalls As Integer
    Public Property CurrentAccessToken As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        BaseUrl = $"http://127.0.0.1:{port}/"
        _Listener.Prefixes.Add(BaseUrl)
        _Listener.Start()
        Task.Run(AddressOf ServeAsync)
    End Sub

    Public ReadOnly Property Requests As List(Of RecordedRequest)
        Get
            SyncLock _Requests
                Return _Requests.ToList()
            End SyncLock
        End Get
    End Property

    Public Function Grants() As List(Of String)
        Return Requests.Where(Function(r) r.Path = "/token").Select(Function(r) Web.HttpUtility.ParseQueryString(r.Body)("grant_type")).ToList()
    End Function

    Private Async Function ServeAsync() As Task
        While _Listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = Await _Listener.GetContextAsync()
            Catch ex As Exception
                Return
            End Try
            Try
                Handle(context)
            Catch ex As Exception
                context.Response.StatusCode = 500
                context.Response.Close()
            End Try
        End While
    End Function

    Private Sub Handle(context As HttpListenerContext)
        Dim req = context.Request
        Dim body As String
        Using reader As New IO.StreamReader(req.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim recorded As New RecordedRequest With {.Method = req.HttpMethod, .Path = req.Url.PathAndQuery, .Authorization = req.Headers("Authorization"), .Body = body}
        SyncLock _Requests
            _Requests.Add(recorded)
        End SyncLock

        If recorded.Path = "/token" Then
            Dim form = Web.HttpUtility.ParseQueryString(body)
            Dim accepted = If(form("grant_type") = "refresh_token", AcceptRefresh, AcceptPassword)
            If Not accepted Then
                Reply(context, 400, "{""error"":""invalid_grant""}")
                Return
            End If
            _TokenCount += 1
            CurrentAccessToken = MakeJwt($"access{_TokenCount}", AccessTokenLifetimeSeconds)
            Reply(context, 200, $"{{""access_token"":""{CurrentAccessToken}"",""refresh_token"":""{MakeJwt($"refresh{_TokenCount}", 7200)}"",""expires_in"":300}}")
            Return
        End If

        ' Download addresses are presigned: they need no token.
        If recorded.Path.StartsWith("/files/") Then
            Reply(context, 200, "audio:" & recorded.Path)
            Return
        End If

        If RejectNextApiCalls > 0 OrElse recorded.Authorization <> "Bearer " & CurrentAccessToken Then
            RejectNextApiCalls = Math.Max(0, RejectNextApiCalls - 1)
            Reply(context, 401, "")
            Return
        End If

        Select Case True
            Case recorded.Path = "/user/info"
                Reply(context, 200, "{""username"":""studio1"",""email"":""studio1@example.org""}")
            Case recorded.Path = "/track/123/4"
                Reply(context, 200, "{""ilmId"":""123-4"",""songTitle"":""Song"",""artistName"":""Artist"",""albumTitle"":""Album"",""releaseYear"":1999,""trackISRC"":""GB0000000001"",""genreName"":""Pop"",""previewUrl"":""" & BaseUrl & "preview/123-4.ogg"",""artwork"":""" & BaseUrl & "image/jpeg/123.jpg""}")
            Case recorded.Path = "/search/commercial" AndAlso recorded.Method = "POST"
                Reply(context, 200, "[{""ilmId"":""123-4"",""songTitle"":""Song""},{""ilmId"":""123-5"",""songTitle"":""Song Two""}]")
            Case recorded.Path.StartsWith("/track/123/4/mp3")
                Reply(context, 200, "{""url"":""" & BaseUrl & "files/123-4.mp3""}")
            Case recorded.Path = "/track/123/4/wav"
                Reply(context, 200, "{""url"":""" & BaseUrl & "files/123-4.wav""}")
            Case Else
                Reply(context, 404, "")
        End Select
    End Sub

    Private Shared Sub Reply(context As HttpListenerContext, status As Integer, text As String)
        Dim bytes = Encoding.UTF8.GetBytes(text)
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ''' <summary>An unsigned JWT whose exp claim lies the given seconds from now.</summary>
    Private Shared Function MakeJwt(subject As String, lifetimeSeconds As Integer) As String
        Dim exp = DateTimeOffset.UtcNow.AddSeconds(lifetimeSeconds).ToUnixTimeSeconds()
        Return Base64Url("{""alg"":""none"",""typ"":""JWT""}") & "." & Base64Url($"{{""sub"":""{subject}"",""exp"":{exp}}}") & ".c2ln"
    End Function

    Private Shared Function Base64Url(text As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(text)).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Listener.Close()
    End Sub
End Class

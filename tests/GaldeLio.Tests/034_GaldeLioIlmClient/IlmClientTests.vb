Imports System.Net.Http
Imports GaldeLio.IlmClient
Imports Xunit

Public Class IlmClientTests
    Implements IDisposable

    Private ReadOnly _Server As New StandInIlmServer()
    Private ReadOnly _OriginalTokenEndpoint As String = AuthHandler.TokenEndpoint
    Private ReadOnly _OriginalBaseUrl As String = Client.DefaultBaseUrl

    Public Sub New()
        AuthHandler.TokenEndpoint = _Server.BaseUrl & "token"
        Client.DefaultBaseUrl = _Server.BaseUrl
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AuthHandler.TokenEndpoint = _OriginalTokenEndpoint
        Client.DefaultBaseUrl = _OriginalBaseUrl
        _Server.Dispose()
    End Sub

    Private Shared Function Credentials() As IlmCredentials
        Return New IlmCredentials With {.Username = "studio1", .Password = "pass", .ClientSecret = "secret"}
    End Function

    <Fact>
    Public Async Function SignIn_UsesPasswordGrantThenRenewsExpiredTokenByRefresh() As Task
        ' An exp 30 s ahead is inside the 60 s margin, so every token counts as expired at once.
        _Server.AccessTokenLifetimeSeconds = 30
        Dim ilm = Client.BuildDefault(Credentials())

        Assert.NotNull(Await ilm.UserInfoAsync())
        Assert.NotNull(Await ilm.UserInfoAsync())

        Assert.Equal({"password", "refresh_token"}, _Server.Grants())
        Dim passwordGrant = _Server.Requests.First(Function(r) r.Path = "/token")
        Assert.Contains("username=studio1", passwordGrant.Body)
        Assert.StartsWith("Basic ", _Server.Requests.First(Function(r) r.Path = "/token").Authorization)
    End Function

    <Fact>
    Public Async Function SignIn_KeepsValidTokenAndFailsOnRejectedPassword() As Task
        Dim ilm = Client.BuildDefault(Credentials())
        Await ilm.UserInfoAsync()
        Await ilm.UserInfoAsync()
        Assert.Equal({"password"}, _Server.Grants())

        _Server.AcceptPassword = False
        Dim rejected = Client.BuildDefault(Credentials())
        Dim ex = Await Assert.ThrowsAsync(Of ApplicationException)(Function() rejected.UserInfoAsync())
        Assert.Contains("400", ex.Message)
    End Function

    <Fact>
    Public Sub Credentials_MissingValueFailsBeforeAnyRequest()
        Assert.Throws(Of ArgumentException)(Function() Client.BuildDefault(New IlmCredentials With {.Username = "studio1", .Password = "pass"}))
        Assert.Empty(_Server.Requests)
    End Sub

    <Fact>
    Public Async Function UserInfo_ReturnsAccountSentWithBearerToken() As Task
        Dim info = Await Client.BuildDefault(Credentials()).UserInfoAsync()

        Assert.Equal("studio1", info.Username)
        Dim apiCall = _Server.Requests.Last()
        Assert.Equal("/user/info", apiCall.Path)
        Assert.Equal("Bearer " & _Server.CurrentAccessToken, apiCall.Authorization)
    End Function

    <Fact>
    Public Async Function TrackId_ReturnsTrackOfIdentifierOrNothingWhenUnknown() As Task
        Dim ilm = Client.BuildDefault(Credentials())
        Dim id As New IlmTrackIdentifier("ILM:123-4")

        Dim track = Await ilm.TrackIdAsync(id.TrackNo, id.AlbumId)

        Assert.Equal("123-4", track.IlmId)
        Assert.Equal(1999, track.ReleaseYear)
        Assert.Contains("/jpeg/", track.Artwork)
        Assert.Null(Await ilm.TrackIdAsync(1, 999))
    End Function

    <Fact>
    Public Sub TrackIdentifier_ReadsBothFormsAndRejectsOthers()
        Dim bare As New IlmTrackIdentifier("123-4")
        Assert.Equal(123, bare.AlbumId)
        Assert.Equal(4, bare.TrackNo)
        Assert.Equal("ILM:123-4", bare.ToString())
        Assert.Throws(Of FormatException)(Function() New IlmTrackIdentifier("ILM:123"))
    End Sub

    <Fact>
    Public Async Function Search_PostsQueryAndOptionsAndReturnsTracks() As Task
        Dim found = Await Client.BuildDefault(Credentials()).SearchPOSTAsync("song", New SearchCommercialParameters With {.NoTracks = 45})

        Assert.Equal({"123-4", "123-5"}, found.Select(Function(t) t.IlmId))
        Dim post = _Server.Requests.Last()
        Assert.Equal("POST", post.Method)
        Assert.Contains("""query"":""song""", post.Body)
        Assert.Contains("""noTracks"":45", post.Body)
    End Function

    <Fact>
    Public Async Function DownloadUrls_PointAtTheTracksFiles() As Task
        Dim ilm = Client.BuildDefault(Credentials())

        Dim mp3Url = Await ilm.GetMp3FileAsync(123, 4, "320kbps")
        Dim wavUrl = Await ilm.GetWavFileAsync(123, 4)

        Assert.Equal("/track/123/4/mp3?bitrate=320kbps", _Server.Requests.First(Function(r) r.Path.Contains("/mp3")).Path)
        Using http As New HttpClient()
            Assert.Equal("audio:/files/123-4.mp3", Await http.GetStringAsync(mp3Url))
            Assert.Equal("audio:/files/123-4.wav", Await http.GetStringAsync(wavUrl))
        End Using
    End Function

    <Fact>
    Public Async Function Unauthorized_RenewsTokenOnceAndResends() As Task
        Dim ilm = Client.BuildDefault(Credentials())
        Await ilm.UserInfoAsync()

        ' One 401: the handler refreshes and the resent request succeeds.
        _Server.RejectNextApiCalls = 1
        Assert.Equal("studio1", (Await ilm.UserInfoAsync()).Username)
        Assert.Equal({"password", "refresh_token"}, _Server.Grants())

        ' A rejected refresh falls back to the password grant.
        _Server.AcceptRefresh = False
        _Server.RejectNextApiCalls = 1
        Assert.NotNull(Await ilm.UserInfoAsync())
        Assert.Equal({"password", "refresh_token", "refresh_token", "password"}, _Server.Grants())

        ' A second 401 goes back to the caller.
        _Server.RejectNextApiCalls = 2
        Await Assert.ThrowsAsync(Of HttpRequestException)(Function() ilm.UserInfoAsync())
    End Function

End Class

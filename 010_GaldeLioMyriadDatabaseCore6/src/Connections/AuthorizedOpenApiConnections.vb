' Caches the user info from a successful API-key validation in the process-wide default
' MemoryCache, and builds the 401 response sent when authentication fails. A caller stores an
' entry with CacheValidatedApiKey, and later requests look it up by key, either directly or
' through the value of the identity's Dsa claim. Entries expire at the token's expiry or 30
' minutes after caching, whichever is sooner. Entries can be dropped one at a time, or all at once
' by matching the shared key prefix.
Imports System.Runtime.Caching
Imports System.Security.Claims
Imports GaldeLio.Directory6

Namespace Connections
    Public Class AuthorizedOpenApiConnections

        Private Shared ReadOnly Cache As MemoryCache = MemoryCache.Default
        Private Const CACHE_KEY_PREFIX As String = "ValidatedApiKey_"

        ''' <summary>
        ''' The prefix keeps these entries apart from anything else in the shared default cache, so
        ''' an API key "abc" is stored as "ValidatedApiKey_abc".
        ''' </summary>
        Private Shared Function GetValidatedApiKeyCacheKey(apiKey As String) As String
            Return CACHE_KEY_PREFIX & apiKey
        End Function

        Friend Shared Function IsApiKeyValidated(apiKey As String) As UserValidatedByToken
            ' Returns Nothing when no entry exists or it has already expired.
            Dim userInfo As UserValidatedByToken = Cache.Get(GetValidatedApiKeyCacheKey(apiKey))
            Return userInfo
        End Function

        Friend Shared Sub CacheValidatedApiKey(apiKey As String, userInfo As UserValidatedByToken)
            Dim cacheKey As String = GetValidatedApiKeyCacheKey(apiKey)
            Dim expiryDate As Date = userInfo.TokenExpiresUtc
            ' Caps the lifetime. A token that expires in 2 hours is cached for 30 minutes, and one
            ' that expires in 10 minutes is cached for 10.
            If expiryDate > Date.UtcNow.AddMinutes(30) Then
                expiryDate = Date.UtcNow.AddMinutes(30)
            End If
            ' MemoryCache.Add does not replace an existing entry, so re-caching a key that is
            ' still cached keeps the old user info and expiry.
            Cache.Add(cacheKey, userInfo, New CacheItemPolicy With {.AbsoluteExpiration = expiryDate})
        End Sub

        Public Shared Function GetValidatedUserInfo(identity As ClaimsIdentity) As UserValidatedByToken
            If identity Is Nothing Then
                Return Nothing
            Else
                ' The Dsa claim carries the API key. If the claim is missing, the lookup uses the
                ' bare prefix as its key.
                Return IsApiKeyValidated(identity.FindFirst(ClaimTypes.Dsa)?.Value)
            End If
        End Function

        Public Shared Sub RemoveValidatedUserInfo(token As String)
            Dim cacheKey As String = GetValidatedApiKeyCacheKey(token)
            Cache.Remove(cacheKey)
        End Sub

        Public Shared Sub PurgeValidatedUserInfoCache()
            Try
                ' Any exception ends the purge silently, so some matching entries may remain.
                For Each pair In Cache.Where(Function(kvp) kvp.Key.StartsWith(CACHE_KEY_PREFIX))
                    Cache.Remove(pair.Key)
                Next
            Catch ex As Exception

            End Try
        End Sub

    End Class

    ''' <summary>
    ''' A Web API action result that answers with 401 Unauthorized and uses the reason phrase as
    ''' both the status text and the plain-text body.
    ''' </summary>
    Public Class AuthenticationFailureResult
        Implements Web.Http.IHttpActionResult

        Public Sub New(reasonPhrase As String, request As Net.Http.HttpRequestMessage)
            Me.ReasonPhrase = reasonPhrase
            Me.Request = request
        End Sub

        Public Property ReasonPhrase As String
        Public Property Request As Net.Http.HttpRequestMessage

        Public Function ExecuteAsync(cancellationToken As Threading.CancellationToken) As Threading.Tasks.Task(Of Net.Http.HttpResponseMessage) Implements Web.Http.IHttpActionResult.ExecuteAsync
            ' The response is built synchronously and returned as a completed task, and the
            ' cancellation token is not consulted.
            Return Threading.Tasks.Task.FromResult(Execute())
        End Function

        Private Function Execute() As Net.Http.HttpResponseMessage
            Return New Net.Http.HttpResponseMessage(System.Net.HttpStatusCode.Unauthorized) With {
                .RequestMessage = Request,
                .ReasonPhrase = ReasonPhrase,
                .Content = New Net.Http.StringContent(ReasonPhrase)}
        End Function

    End Class

End Namespace

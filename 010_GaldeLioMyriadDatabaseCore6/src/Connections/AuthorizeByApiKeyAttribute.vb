Imports System.Security.Claims
Imports System.Security.Principal
Imports System.Web.Http
Imports System.Web.Http.Controllers
Imports System.Web.Http.Filters
Imports GaldeLio.Common6
Imports GaldeLio.Directory6

Namespace Connections
Public Class AuthorizeByApiKeyAttribute
    Inherits Attribute
    Implements IAuthenticationFilter

    Public Shared ReadOnly ReadAuthorizationApiKeys As New List(Of String)
    Public Shared ReadOnly WriteAuthorizationApiKeys As New List(Of String)
    Public Shared DirectoryDatabase As DirectoryDatabase
    Public Property NeedsWritePermission As Boolean
    Public Property AllowAccessViaUserToken As Boolean
    Public ReadOnly Property AllowMultiple As Boolean Implements IFilter.AllowMultiple
        Get
            Return False
        End Get
    End Property

    Public Function ChallengeAsync(context As HttpAuthenticationChallengeContext, cancellationToken As System.Threading.CancellationToken) As System.Threading.Tasks.Task Implements IAuthenticationFilter.ChallengeAsync
        'ChallengeAsync
        '==============
        'Request authentication challenge
        '
        'context: http authentication challenge context
        'cancellationToken: cancellation token
        'RETURNS: async task no result
        '

        '' If we return nothing the front-end will keep repeating
        ''   the call, ad infinitum.
        '' So it doesn't (apparently) do to return the defaul response.
        Return Task.CompletedTask

    End Function

    Public Overridable Async Function AuthenticateAsync(context As HttpAuthenticationContext, cancellationToken As Threading.CancellationToken) As Task Implements IAuthenticationFilter.AuthenticateAsync
        'AuthenticateAsync
        '=================
        'Validate authorization header in context
        '
        'context: http authentication context
        'cancellationToken: cancellation token
        'RETURNS: asyncronous task no result.
        '=================
        Dim request As Net.Http.HttpRequestMessage = (context.Request)
        Dim ApiKey() As String = Nothing
        Dim apiKeyFound As Boolean = request.Headers.TryGetValues("x-api-key", ApiKey)
        If Not apiKeyFound Then
            If Not HasItems(If(NeedsWritePermission, WriteAuthorizationApiKeys, ReadAuthorizationApiKeys)) Then
                'use a blank non-null identity for failback
                context.Principal = New ClaimsPrincipal(New ClaimsIdentity("Negotiate"))
            Else
                context.ErrorResult = New AuthenticationFailureResult(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.InternetResources.InvalidOrMissingApiKeyText, context.Request)
            End If
            Return
        End If
        Dim testApiKey As String = ApiKey.FirstOrDefault
        Dim validatedUser As UserValidatedByToken = Nothing
        If AllowAccessViaUserToken Then
            validatedUser = AuthorizedOpenApiConnections.IsApiKeyValidated(testApiKey)
        End If
        If validatedUser IsNot Nothing Then GoTo Validated

        Dim result As ObjectResult(Of UserValidatedByToken) = Await ValidateApiKeyAsync(testApiKey)
        If result?.FailOrExceptionMessage > "" Then
            context.ErrorResult = New AuthenticationFailureResult(result.FailOrExceptionMessage, request)
            'don't cache failure, otherwise a transient communications failure between services will cause all incoming calls to fail on the cached result.
            Return
        End If
        validatedUser = result.Result
        If validatedUser Is Nothing Then
            context.ErrorResult = New AuthenticationFailureResult(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.InternetResources.InvalidApiKeyText, request)
            'the only time we allow caching the failed negative result is when the API key properly returned a negative result.
            Return
        End If
        'keys accepted from the configured lists are checked per permission level on each call, so only database-validated keys are cached.
        If Not IsAcceptedByConfiguredKeys(testApiKey) Then
            AuthorizedOpenApiConnections.CacheValidatedApiKey(testApiKey, validatedUser)
        End If

Validated:
        ' if we get here, we found the key and can authenticate the caller
        Dim claims = New List(Of Claim)
        Dim identity = New ClaimsIdentity(claims, "ApiKey")
        identity.AddClaim(New Claim(ClaimTypes.Name, If(validatedUser.UserName, "")))
        identity.AddClaim(New Claim(ClaimTypes.Upn, If(validatedUser.LoginName, "")))
        identity.AddClaim(New Claim(ClaimTypes.Sid, validatedUser.UserGuid.ToString))
        identity.AddClaim(New Claim(ClaimTypes.Dsa, testApiKey))
        identity.AddClaim(New Claim("http://schemas.microsoft.com/ws/2008/06/identity/claims/authenticationmethod", "ApiKey"))
        context.Principal = New ClaimsPrincipal(identity)

    End Function
    Private Function IsAcceptedByConfiguredKeys(apiKey As String) As Boolean
        Dim authorizeByApiKeys As List(Of String) = If(Me.NeedsWritePermission, WriteAuthorizationApiKeys, ReadAuthorizationApiKeys)
        Return authorizeByApiKeys.Count = 0 OrElse authorizeByApiKeys.Contains(apiKey)
    End Function
    Private Async Function ValidateApiKeyAsync(apiKey As String) As Task(Of ObjectResult(Of UserValidatedByToken))
        If IsAcceptedByConfiguredKeys(apiKey) Then
            'if the system settings call for specifying specific APIKeys
            ' as authorized keys in the web.config, set up transient security
            ' to allow the use of those keys.  Other than that, only the 
            'API key specified on the automation master record will be used.
            ' NOTE:
            ' The configured keys use the basic APIKEY login name. If I can make this work,
            ' then the caller will be identified in logs and in the single-sign-on system
            ' with the login APIKEY instead of the implementer's personal login alias
            Dim systemUser = New UserValidatedByToken With {.LoginName = "APIKEY", .UserName = "APIKEY"}
            systemUser.User = New MyriadUser With {.IsSystemAccount = True, .AllowLogin = True, .LoginName = "APIKEY", .Name = "APIKEY"}
            systemUser.TokenExpiresUtc = Date.UtcNow.AddMinutes(30)
            Return New ObjectResult(Of UserValidatedByToken)(systemUser)
        End If

        'if we get here then the key wasn't found in the web.config, and we need
        ' to check for a database-assigned API key, which is stored in the 
        ' automation masters table in the directory database.

        If DirectoryDatabase Is Nothing Then
            Return New ObjectResult(Of UserValidatedByToken) With {.FailMessage = My.Resources.DatabaseResources.NoConnectionToSecurityDatabaseText}
        End If
        If Not AllowAccessViaUserToken Then
            Return New ObjectResult(Of UserValidatedByToken) With {.FailMessage = My.Resources.DatabaseResources.ThisMethodDoesNotAllowAccessViaUserTokenText}
        End If
        Dim userResult As ObjectResult(Of UserValidatedByToken) = Await DirectoryDatabase.ReadUserByValidTokenAsync(apiKey, True, True)
        If userResult?.Result?.User Is Nothing Then
            Return userResult
        End If

        'Fetch user permissions and store in the result cache
        Dim returnUser As New MyriadUser
        userResult.Result.User.CloneInto(returnUser)
        returnUser.FillMyriadPermissions()
        userResult.Result.User = returnUser


        Return userResult

    End Function

End Class


End Namespace

' Runs a Dropbox OAuth 2 sign-in with PKCE: a random verifier is hashed into an S256 challenge for
' the authorize URL, and a modal DropboxAuthWindow receives both the URL and the verifier. On a
' true dialog result, its tokens, account id and expiry are stored in the group settings before
' the helper is initialised from them.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups
Imports GaldeLio.Common6.UI
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading.Tasks
Imports System.Web

Public Class DropboxAuthUi
    ' References:
    ' https://github.com/dropbox/dropbox-sdk-dotnet/blob/main/sdk/Dropbox.Api.Tests/TestOAuth2.cs
    Public Function CreateCodeVerifier() As String
        ' 32 random bytes become a 43-character verifier once the base64url padding is stripped.
        Using secureRng = New RNGCryptoServiceProvider()
            Dim bytes(31) As Byte
            secureRng.GetBytes(bytes)
            Return Base64Encode(bytes)
        End Using
    End Function

    Public Function CreateCodeChallenge(verifier As String) As String
        Using sha256 = New SHA256Managed()
            ' The challenge is the base64url SHA-256 of the verifier's UTF-8 bytes, which matches
            ' the S256 method named in the URL.
            Return Base64Encode(sha256.ComputeHash(Encoding.UTF8.GetBytes(verifier)))
        End Using
    End Function

    Private Function Base64Encode(buf As Byte()) As String
        ' Maps standard Base64 to the URL-safe alphabet and drops '=' padding, so the value can
        ' sit in a query string unescaped.
        Return Convert.ToBase64String(buf).Replace("+", "-").Replace("/", "_").Replace("=", "")
    End Function

    Public Function GetAuthorizeUrl(appKey As String, codeChallenge As String) As String
        ' token_access_type=offline asks Dropbox to also issue a refresh token.
        Return "https://" & String.Format(
            "www.dropbox.com/oauth2/authorize?token_access_type=offline&client_id={0}&response_type=code&code_challenge={1}&code_challenge_method=S256",
            appKey,
            codeChallenge)
    End Function

    Public Async Function AuthenticateAsync(parent As Window, appKey As String, helper As DropboxHelper, groupSettings As GaldeLio.MyriadDatabaseCore6.ImporterGroups.GroupSettings, appName As String) As Task(Of Boolean)
        Try
            Dim codeVerifier As String = CreateCodeVerifier()
            Dim codeChallenge As String = CreateCodeChallenge(codeVerifier)
            Dim url As String = GetAuthorizeUrl(appKey, codeChallenge)
            Dim locWindow = New DropboxAuthWindow(appKey)
            locWindow.Owner = parent
            locWindow.DropboxAuthUri = New Uri(url)
            locWindow.CodeVerifier = codeVerifier
            Dim authResult = locWindow.ShowDialog()
            If authResult = True Then
                groupSettings.AccessToken = locWindow.AccessToken
                groupSettings.RefreshToken = locWindow.RefreshToken
                groupSettings.AccountId = locWindow.AccountId
                ' TokenExpires is taken as seconds from now; for example, 14400 gives a UTC time
                ' four hours ahead.
                groupSettings.TokenExpiryUtc = Now.AddSeconds(locWindow.TokenExpires).ToUniversalTime
                Await helper.InitialiseAsync(groupSettings, appName, True, "YOUR_DROPBOX_APP_KEY", "YOUR_DROPBOX_APP_SECRET", groupSettings.IncludeSubDirectories)
            End If
            Return authResult
        Catch ex As Exception
            BRDebug.Append(ex.Message)
            Return False
        End Try
    End Function
End Class

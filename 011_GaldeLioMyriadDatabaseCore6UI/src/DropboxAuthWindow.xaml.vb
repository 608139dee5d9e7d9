Imports System.Net.Http
Imports System.Windows
Imports Newtonsoft.Json.Linq

''' <summary>
''' Signs a user in to Dropbox: shows Dropbox's authorise page, takes the access code Dropbox
''' shows once the user allows the app, and exchanges it (with the code verifier that matches the
''' page's challenge) for the tokens, which the caller reads once the dialog returns True.
''' </summary>
Public Class DropboxAuthWindow

    ''' <summary>Where access codes are exchanged for tokens.</summary>
    Public Shared Property TokenUrl As String = "https://api.dropboxapi.com/oauth2/token"

    Private ReadOnly _AppKey As String

    Public Sub New(appKey As String)
        InitializeComponent()
        _AppKey = appKey
    End Sub

    Public Property DropboxAuthUri As Uri
    Public Property CodeVerifier As String

    Public Property AccessToken As String
    Public Property RefreshToken As String
    Public Property AccountId As String
    ''' <summary>Seconds from the exchange until the access token expires.</summary>
    Public Property TokenExpires As Integer

    Private Sub ThisWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles ThisWindow.Loaded
        If DropboxAuthUri IsNot Nothing Then AuthWebView.Source = DropboxAuthUri
    End Sub

    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        Dim code = AccessCodeTextBox.Text.Trim
        If code = "" Then Exit Sub
        OkButton.IsEnabled = False
        Try
            Dim result = Await ExchangeCodeAsync(code)
            If result Is Nothing Then
                OkButton.IsEnabled = True
            Else
                DialogResult = True
            End If
        Catch ex As Exception
            ShowError(ex.Message)
            OkButton.IsEnabled = True
        End Try
    End Sub

    ''' <summary>Returns the token response, or Nothing (with the error shown) when Dropbox refuses the code.</summary>
    Private Async Function ExchangeCodeAsync(code As String) As Task(Of JObject)
        Dim form As New Dictionary(Of String, String) From {
            {"code", code},
            {"grant_type", "authorization_code"},
            {"code_verifier", CodeVerifier},
            {"client_id", _AppKey}}
        Using client As New HttpClient
            Using response = Await client.PostAsync(TokenUrl, New FormUrlEncodedContent(form))
                Dim body = Await response.Content.ReadAsStringAsync()
                Dim json As JObject = Nothing
                Try
                    json = JObject.Parse(body)
                Catch ex As Newtonsoft.Json.JsonException
                End Try
                If Not response.IsSuccessStatusCode OrElse json Is Nothing OrElse json.Value(Of String)("access_token") Is Nothing Then
                    ShowError(If(json?.Value(Of String)("error_description"), If(json?.Value(Of String)("error"), response.ReasonPhrase)))
                    Return Nothing
                End If
                AccessToken = json.Value(Of String)("access_token")
                RefreshToken = json.Value(Of String)("refresh_token")
                AccountId = json.Value(Of String)("account_id")
                TokenExpires = If(json.Value(Of Integer?)("expires_in"), 0)
                Return json
            End Using
        End Using
    End Function

    Private Sub ShowError(message As String)
        ErrorTextBlock.Text = message
        ErrorTextBlock.Visibility = Visibility.Visible
    End Sub

End Class

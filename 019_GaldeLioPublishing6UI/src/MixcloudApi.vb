Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows
Imports Newtonsoft.Json
Imports System.Threading
Imports GaldeLio.Common6.UI
Imports GaldeLio.Publishing6.Mixcloud
Imports Microsoft.Web.WebView2.Core
Imports GaldeLio.Common6

''' <summary>
''' Class to manage a login for Mixcloud
''' </summary>
Public Class MixcloudApi

  Private _event As ManualResetEventSlim
  Private _authWindow As SocialAuthWindow
  Private _exception As Exception
  Private _result As ObjectResult(Of LoginResult)
  Private _cancelled As Boolean

  ''' <summary>
  ''' Log into Mixcloud and return the access token
  ''' </summary>
  Public Function LoginToMixcloud(owner As Window, centerOverElement As FrameworkElement) As ObjectResult(Of LoginResult)
    ' Shows the sign-in page as a modal dialog. The result stays a cancellation unless the
    ' code-for-token exchange runs to the end or fails.
    _authWindow = New SocialAuthWindow() With {.Owner = owner}
    AddHandler _authWindow.Navigating, AddressOf OnAuthWindowNavigating
    AddHandler _authWindow.Closed, AddressOf OnAuthWindowClosed

    _authWindow.ViewModel = New SocialAuthWindowViewModel(New PublishingSocialAuth)
    HelperWpf.CenterOverElement(_authWindow, centerOverElement)

    Dim url = String.Format("https://www.mixcloud.com/oauth/authorize?client_id={0}&redirect_uri={1}", "YOUR_MIXCLOUD_CLIENT_ID", "www.app-redirect.example")
    _result = New ObjectResult(Of LoginResult)
    ' The event is created already signalled, so Wait does not block here. ShowDialog is what
    ' holds this method until the window closes.
    _event = New ManualResetEventSlim(True)
    ' This stays True unless the exchange reaches its last step or fails. Closing with X or denying
    ' access therefore both return the cancellation result.
    _cancelled = True   'Assume cancelled
    _authWindow.Navigate(New Uri(url))
    _authWindow.ShowDialog()
    _event.Wait()
    _event.Dispose()
    If _cancelled = True Then  'If the user just clicks the X, cancel the whole thing
      _result = New ObjectResult(Of LoginResult)(New OperationCanceledException(My.Resources.Publishing6StringResources.UserCancelledLoginProcessErrorText))
    End If
    Return _result
  End Function

  Private Sub OnAuthWindowClosed(sender As Object, e As EventArgs)
    _event.Set()
  End Sub

  ''' <summary>
  ''' Runs on every navigation in the sign-in window. Only a redirect containing code= or the deny
  ''' URL is acted on.
  ''' </summary>
  Private Async Sub OnAuthWindowNavigating(sender As Object, e As CoreWebView2NavigationStartingEventArgs)
    Dim url = e.Uri.ToString
    If url Like "*code=*" Then  'Punch the returned code into the request
      Dim bearerCode = ""
      ' The token URL also contains code=, so it is skipped to keep the code from being
      ' exchanged twice.
      If url Like "*/access_token?*" Then 'catch it on the way through
        Exit Sub
      Else
        ' Takes everything after the first code=. For example, ".../?code=abc" gives "abc".
        bearerCode = url.Substring(url.IndexOf("code=") + "code=".Length)
      End If

      Try
        Dim req = DirectCast(WebRequest.Create(String.Format("https://www.mixcloud.com/oauth/access_token?client_id={0}&redirect_uri={1}&client_secret={2}&code={3}", "YOUR_MIXCLOUD_CLIENT_ID", "www.app-redirect.example", "YOUR_MIXCLOUD_CLIENT_SECRET", bearerCode)), HttpWebRequest)
        Using resp = DirectCast(Await req.GetResponseAsync, HttpWebResponse), stm = resp.GetResponseStream
          ' This buffer holds the whole response, read to the end of the stream. Nulls are
          ' still stripped before parsing.
          Dim ms As New MemoryStream()
          Await stm.CopyToAsync(ms)
          Dim bytes = ms.ToArray()
          Dim respRaw As Object = JsonConvert.DeserializeObject(Encoding.Default.GetString(bytes, 0, bytes.Length).Replace(vbNullChar, "").Trim)  'Had a loose null in there causing a parsing error
          _result.Result = New LoginResult()
          _result.Result.Token = respRaw.Item("access_token")  'access token
          Dim publisher = New MixcloudPublisher(New MixcloudSettings With {.AccessToken = _result.Result.Token})
          _result.Result.Name = (Await publisher.GetAccountNameFromTokenAsync).Result
          _cancelled = False  'If we get a response, it MUST have been good
        End Using
      Catch ex As Exception
        _result = New ObjectResult(Of LoginResult)(ex)
        _cancelled = False
      Finally
        ' Closing the window raises Closed, which signals the event and lets ShowDialog return.
        _authWindow.Close()
      End Try
    ElseIf url = String.Format("https://www.mixcloud.com/oauth/authorize/deny/{0}?error=user_denied", "www.app-redirect.example") Then  'explicit deny
      ' Closing here leaves _cancelled True, so a denial comes back as a cancellation.
      _authWindow.Close()
    End If
  End Sub

End Class

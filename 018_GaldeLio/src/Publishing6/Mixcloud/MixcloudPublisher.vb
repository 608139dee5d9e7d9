Imports System.Net.Http
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json.Linq

Namespace Publishing6.Mixcloud
''' <summary>
''' Publishes an upload to a Mixcloud account: signs in through the sign-in window when asked,
''' then sends the audio, picture, tags, sections and options to the Mixcloud API
''' (Settings.MixcloudApiUrl).
''' </summary>
Public Class MixcloudPublisher

    Private Const CLIENT_ID As String = "YOUR_MIXCLOUD_CLIENT_ID"
    Private Const CLIENT_SECRET As String = "YOUR_MIXCLOUD_CLIENT_SECRET"
    Private Const REDIRECT_URI As String = "www.app-redirect.example"

    Public Sub New(settings As PublishSettingsBase)
        Me.Settings = settings
    End Sub

    Public Property Settings As PublishSettingsBase
    Public Property Progress As ProgressClass
    ''' <summary>
    ''' Passed on to the audio conversion; False lets it report errors to the user.
    ''' </summary>
    Public Property SilentMode As Boolean = True
    Public Property CanEditSettings As Boolean
    ''' <summary>
    ''' The FrameworkElement the sign-in window is owned by and centred over (held as Object, so
    ''' the publisher itself needs no WPF to upload).
    ''' </summary>
    Public Property ParentElement As Object

    Private ReadOnly Property AccessToken As String
        Get
            Return TryCast(Settings, MixcloudSettings)?.AccessToken
        End Get
    End Property

    Private Shared ReadOnly Property ApiUrl As String
        Get
            Return Properties.Settings.Default.MixcloudApiUrl
        End Get
    End Property

    ''' <summary>
    ''' True when the settings hold a token that Mixcloud accepts. Unless silentMode, a missing or
    ''' refused token opens the sign-in window, and the token it returns is stored in the settings.
    ''' </summary>
    Public Async Function CheckIsAuthorisedAsync(Optional silentMode As Boolean = True) As Task(Of BooleanResult)
        Dim account As StringResult = Await GetAccountNameFromTokenAsync()
        If account.Result > "" Then Return BooleanResult.TrueResult
        If silentMode Then Return New BooleanResult(False, account.FailOrExceptionMessage)

        Dim signIn As BooleanResult = Me.SignIn()
        If Not signIn.Result Then Return signIn
        account = Await GetAccountNameFromTokenAsync()
        Return New BooleanResult(account.Result > "", account.FailOrExceptionMessage)
    End Function

    ''' <summary>
    ''' Shows the Mixcloud sign-in page; the code it redirects with is exchanged for an access token.
    ''' </summary>
    Private Function SignIn() As BooleanResult
        Dim result As New BooleanResult(False, "The sign-in to Mixcloud was cancelled.")
        Dim authWindow As New SocialAuthWindow With {.ViewModel = New SocialAuthWindowViewModel(New PublishingSocialAuth)}
        Dim parent = TryCast(ParentElement, FrameworkElement)
        If parent IsNot Nothing Then
            authWindow.Owner = Window.GetWindow(parent)
            HelperWpf.CenterOverElement(authWindow, parent)
        End If
        AddHandler authWindow.Navigating,
            Async Sub(sender As Object, e As CoreWebView2NavigationStartingEventArgs)
                Dim url = e.Uri.ToString
                If url Like "*code=*" AndAlso Not url Like "*/access_token?*" Then
                    Try
                        Dim code = url.Substring(url.IndexOf("code=") + "code=".Length)
                        Using client As New HttpClient
                            Dim answer = JObject.Parse(Await client.GetStringAsync(String.Format("https://www.mixcloud.com/oauth/access_token?client_id={0}&redirect_uri={1}&client_secret={2}&code={3}", CLIENT_ID, REDIRECT_URI, CLIENT_SECRET, code)))
                            DirectCast(Settings, MixcloudSettings).AccessToken = CStr(answer("access_token"))
                        End Using
                        result = BooleanResult.TrueResult
                    Catch ex As Exception
                        result = New BooleanResult(False, ex)
                    End Try
                    authWindow.Close()
                ElseIf url = String.Format("https://www.mixcloud.com/oauth/authorize/deny/{0}?error=user_denied", REDIRECT_URI) Then
                    authWindow.Close()
                End If
            End Sub
        authWindow.Navigate(New Uri(String.Format("https://www.mixcloud.com/oauth/authorize?client_id={0}&redirect_uri={1}", CLIENT_ID, REDIRECT_URI)))
        authWindow.ShowDialog()
        Return result
    End Function

    ''' <summary>
    ''' The user name of the account the settings' token belongs to.
    ''' </summary>
    Public Async Function GetAccountNameFromTokenAsync() As Task(Of StringResult)
        If String.IsNullOrWhiteSpace(AccessToken) Then Return New StringResult(Nothing, "Not signed in to Mixcloud.")
        Try
            Using client As New HttpClient
                Dim answer = JObject.Parse(Await client.GetStringAsync(ApiUrl & "me/?access_token=" & Uri.EscapeDataString(AccessToken)))
                Return New StringResult(CStr(answer("username")))
            End Using
        Catch ex As Exception
            Return New StringResult(Nothing, ex)
        End Try
    End Function

    ''' <summary>
    ''' Validates the upload and its audio file, converts the audio where needed, then sends it as
    ''' one multipart request. Progress follows the file parts as they are sent.
    ''' </summary>
    Public Async Function PublishItemAsync(item As IPublishable) As Task(Of BooleanResult)
        Dim dbg As New DMethods
        dbg.EnterMethod()
        Try
            Dim upload = TryCast(item, MixcloudUpload)
            If upload Is Nothing Then Return dbg.PopulateResult(New BooleanResult(False, "Only a Mixcloud upload can be published to Mixcloud."))
            Dim check As BooleanResult = upload.Validate()
            If check.Result Then check = upload.ValidateAudioFile()
            If check.Result Then check = Await upload.ConvertAudioFileAsync(Progress, SilentMode)
            If Not check.Result Then Return dbg.PopulateResult(check)

            Using content As New MultipartFormDataContent
                content.Add(New ProgressStreamContent(upload.AudioFileToUpload, Progress, upload.Name), "mp3", IO.Path.GetFileName(upload.AudioFileToUpload))
                content.Add(New StringContent(upload.Name), "name")
                If upload.Description > "" Then content.Add(New StringContent(upload.Description), "description")
                For i = 0 To upload.Tags.Count - 1
                    content.Add(New StringContent(upload.Tags(i)), $"tags-{i}-tag")
                Next
                For i = 0 To upload.Sections.Count - 1
                    Dim section = upload.Sections(i)
                    If section.IsChapter Then
                        content.Add(New StringContent(section.ChapterName), $"sections-{i}-chapter")
                    Else
                        content.Add(New StringContent(section.ArtistName), $"sections-{i}-artist")
                        content.Add(New StringContent(section.TrackTitle), $"sections-{i}-song")
                    End If
                    content.Add(New StringContent(CInt(Math.Floor(section.StartTime.TotalSeconds)).ToString), $"sections-{i}-start_time")
                Next
                If upload.PictureFilename > "" Then
                    content.Add(New ProgressStreamContent(upload.PictureFilename, Progress, "picture"), "picture", IO.Path.GetFileName(upload.PictureFilename))
                End If
                Dim hosts = {upload.HostUsername1, upload.HostUsername2}.Where(Function(h) h > "").ToList
                For i = 0 To hosts.Count - 1
                    content.Add(New StringContent(hosts(i)), $"hosts-{i}-username")
                Next
                If upload.IsProAccount Then
                    If upload.PublishTimeType = PublishTimeEnum.Scheduled AndAlso upload.PublishDate.HasValue Then
                        content.Add(New StringContent(upload.PublishDate.Value.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'")), "publish_date")
                    ElseIf upload.PublishTimeType = PublishTimeEnum.KeepUnlisted Then
                        content.Add(New StringContent("1"), "unlisted")
                    End If
                    If upload.DisableComments Then content.Add(New StringContent("1"), "disable_comments")
                    If upload.HideStats Then content.Add(New StringContent("1"), "hide_stats")
                End If

                Using client As New HttpClient With {.Timeout = Timeout.InfiniteTimeSpan}
                    Dim cancel = If(Progress?.CancellationTokenSource?.Token, CancellationToken.None)
                    Using response = Await client.PostAsync(ApiUrl & "upload/?access_token=" & Uri.EscapeDataString(If(AccessToken, "")), content, cancel)
                        Return dbg.PopulateResult(ReadUploadAnswer(Await response.Content.ReadAsStringAsync(), response))
                    End Using
                End Using
            End Using
        Catch ex As Exception
            dbg.AppendException(ex)
            Return New BooleanResult(False, ex)
        Finally
            dbg.ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' Mixcloud answers {"result": {"success": true, ...}} or {"error": {"message": ...}}.
    ''' </summary>
    Private Shared Function ReadUploadAnswer(text As String, response As HttpResponseMessage) As BooleanResult
        Dim answer As JObject = Nothing
        Try
            answer = JObject.Parse(text)
        Catch ex As Exception
        End Try
        If answer?.SelectToken("result.success")?.ToObject(Of Boolean)() Then Return BooleanResult.TrueResult
        Dim message = CStr(If(answer?.SelectToken("error.message"), answer?.SelectToken("result.message")))
        If String.IsNullOrWhiteSpace(message) Then message = $"Mixcloud answered {CInt(response.StatusCode)} {response.ReasonPhrase}."
        Return New BooleanResult(False, message)
    End Function

End Class
End Namespace

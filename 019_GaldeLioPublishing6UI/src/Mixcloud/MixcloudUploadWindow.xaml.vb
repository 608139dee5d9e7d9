' Lets the user edit the sections (tracks and chapters) of a Mixcloud upload item and switch the
' Mixcloud account before publishing. The constructor stores the publisher and view model, then
' starts a title refresh that resolves the account name from the stored token without waiting for
' it. The section commands open MixcloudSectionWindow as a modal dialog and apply changes to the
' item's Sections only when it is confirmed. Changing account clears the stored authentication and
' opens SocialAuthWindow at the authorize page. Its Navigating handler catches the redirect
' carrying a code, swaps it for an access token and closes that window with success, which
' triggers another title refresh.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Windows
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Publishing6.Mixcloud
Imports GaldeLio.Publishing6.UI.My.Resources
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6.UI

Namespace Mixcloud

    Public Class MixcloudUploadWindow
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Passing Nothing as the name, as the ViewModel setter does, tells binding clients that
        ''' every property may have changed.
        ''' </summary>
        Protected Friend Overloads Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Declared WithEvents so the Navigating handler below attaches to whichever
        ''' SocialAuthWindow is assigned here; a new one is created on each account change.
        ''' </summary>
        Private WithEvents _authWindow As SocialAuthWindow

        Public Sub New(publisher As MixcloudPublisher, vm As MixcloudUploadViewModel)

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.MixcloudPublisher = publisher
            Me.ViewModel = vm
            ' Not awaited, so the window can show before the lookup finishes; Title and
            ' AccountName are updated when it completes.
            SetWindowTitleAsync()

        End Sub

        Private _AccountName As String
        Public Property AccountName As String
            Get
                Return Me._AccountName
            End Get
            Set(value As String)
                ' Notifies only on a real change; while the field is still Nothing it always
                ' assigns and notifies, even when value is also Nothing.
                If Me._AccountName Is Nothing OrElse Not Me._AccountName.Equals(value) Then
                    Me._AccountName = value
                    NotifyPropertyChanged("AccountName")
                End If
            End Set
        End Property

        Private _MixcloudPublisher As MixcloudPublisher
        Public Property MixcloudPublisher As MixcloudPublisher
            Get
                Return Me._MixcloudPublisher
            End Get
            Set(value As MixcloudPublisher)
                Me._MixcloudPublisher = value
            End Set
        End Property

        Private _ViewModel As MixcloudUploadViewModel
        Public Property ViewModel As MixcloudUploadViewModel
            Get
                Return Me._ViewModel
            End Get
            Set(value As MixcloudUploadViewModel)
                Me._ViewModel = value
                NotifyPropertyChanged(Nothing)
            End Set
        End Property

        Public Property ChangeAccountCommand As New Prism.Commands.DelegateCommand(AddressOf ChangeAccountAsync)

        ''' <summary>
        ''' The command parameter is ignored; a new section always starts as a track (IsChapter
        ''' False).
        ''' </summary>
        Public Property AddSectionCommand As New Prism.Commands.DelegateCommand(Of MixcloudUploadSection)(Sub() AddItemSection())

        Public Property EditSectionCommand As New Prism.Commands.DelegateCommand(Of MixcloudUploadSection)(AddressOf EditItemSection)

        Public Property DeleteSectionCommand As New Prism.Commands.DelegateCommand(Of MixcloudUploadSection)(AddressOf DeleteItemSection)

#Region "Button handlers"

        ''' <summary>
        ''' Works on a copy of the five fields so that cancelling leaves the bound section
        ''' untouched; values are written back only when the dialog returns True.
        ''' </summary>
        Private Sub EditItemSection(section As MixcloudUploadSection)
            If section IsNot Nothing Then
                Dim window As New MixcloudSectionWindow
                window.Owner = Me
                Dim newItem As New MixcloudUploadSection
                newItem.ArtistName = section.ArtistName
                newItem.ChapterName = section.ChapterName
                newItem.TrackTitle = section.TrackTitle
                newItem.StartTime = section.StartTime
                newItem.IsChapter = section.IsChapter
                window.ViewModel = New MixcloudUploadSectionViewModel(newItem)
                ' ShowDialog returns a nullable Boolean, so closing without a result (Nothing)
                ' counts as a cancel.
                If window.ShowDialog Then
                    section.ArtistName = newItem.ArtistName
                    section.ChapterName = newItem.ChapterName
                    section.TrackTitle = newItem.TrackTitle
                    section.StartTime = newItem.StartTime
                    section.IsChapter = newItem.IsChapter
                End If
            End If
        End Sub

        Private Sub DeleteItemSection(section As MixcloudUploadSection)
            If section IsNot Nothing Then
                Dim promptMessage As String
                ' The prompt names the chapter for chapter sections and the track title for all
                ' other sections.
                If section.IsChapter Then
                    promptMessage = String.Format(Publishing6StringResources.DeleteMixcloudChapterPromptText, section.ChapterName)
                Else
                    promptMessage = String.Format(Publishing6StringResources.DeleteMixcloudTrackPromptText, section.TrackTitle)
                End If
                If MessageBox.Show(promptMessage, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                    ViewModel.PublishItem.Sections.Remove(section)
                End If
            End If
        End Sub

        Private Sub AddItemSection()
            Dim window As New MixcloudSectionWindow
            window.Owner = Me
            window.ViewModel = New MixcloudUploadSectionViewModel(New MixcloudUploadSection With {.IsChapter = False})
            If window.ShowDialog Then
                ' Adds the section object held by the dialog's view model, which was built from
                ' the new section passed in above.
                ViewModel.PublishItem.Sections.Add(window.ViewModel.Section)
            End If
        End Sub

        Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            ' A non-empty FailOrExceptionMessage keeps the window open so the user can correct the
            ' item.
            Dim result As BooleanResult = ViewModel.PublishItem.Validate
            ' In VB string comparison Nothing equals "", so a Nothing message counts as a pass and
            ' any non-empty text as a failure.
            If result.FailOrExceptionMessage > "" Then
                MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Else
                Me.DialogResult = True
            End If
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            Try
                ' Setting DialogResult throws when the window was not opened with ShowDialog; the
                ' exception is swallowed so Cancel never raises.
                Me.DialogResult = False
            Catch ex As Exception
            End Try
        End Sub

#End Region
        ''' <summary>
        ''' Also called from Loaded with Nothing arguments, so it must not use sender or e. Example:
        ''' at 15:30 on 10 March the range runs from 11 March 00:00 to 10 March next year 00:00.
        ''' </summary>
        Private Sub PublishDatePicker_Drop(sender As Object, e As DragEventArgs) Handles PublishDatePicker.Drop
            'Prevent dates in the past being selected!
            Dim startDate As Date = Now.AddDays(1)
            Me.PublishDatePicker.DisplayDateStart = New Date(startDate.Year, startDate.Month, startDate.Day, 0, 0, 0)
            startDate = Now.AddYears(1)
            'Limit dates in the future 12 months ahead to avoid typos
            Me.PublishDatePicker.DisplayDateEnd = New Date(startDate.Year, startDate.Month, startDate.Day, 0, 0, 0)
        End Sub

        Private Sub MixcloudUploadWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' Applies the date range once on load, before the user can pick a date.
            PublishDatePicker_Drop(Nothing, Nothing)
            HelperWpf.SetFrameworkElementCulture(Me)
            HelperWpf.RemoveWindowControlBoxes(Me)
        End Sub

        Protected Overrides Sub OnSourceInitialized(e As EventArgs)
            ' The background hook is applied only under the dark theme.
            If TelerikMethods.Current.IsDarkTheme Then
                BackgroundColourManager.HookWindowForBackground(Me)
            End If
        End Sub

        Private Async Function SetWindowTitleAsync() As Task
            ' Get the logged in account name
            Dim accountNameResult As StringResult = Await MixcloudPublisher.GetAccountNameFromTokenAsync
            ' A blank or whitespace name is stored as Nothing rather than as an empty string.
            AccountName = If(String.IsNullOrWhiteSpace(accountNameResult?.Result), Nothing, accountNameResult?.Result)
            ' Set the window title
            If accountNameResult.FailOrExceptionMessage > "" Then
                Me.Title = Publishing6StringResources.PublishToMixcloudNotLoggedInText
            Else
                Me.Title = String.Format(Publishing6StringResources.PublishToMixcloudAccountValueText, accountNameResult.Result)
            End If
        End Function

        ''' <summary>
        ''' Async Sub so it can serve as the DelegateCommand action; No is the default button, and
        ''' answering No leaves the current authentication untouched.
        ''' </summary>
        Private Async Sub ChangeAccountAsync()
            If MessageBox.Show(Publishing6StringResources.ChangeMixcloudAccountPromptText, GetApplicationTitle(),
                               MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
            ' First clear any previous authentication
            TryCast(MixcloudPublisher?.Settings, MixcloudSettings)?.ClearAuthentication()
            ' Then check if registered with Mixcloud
            Dim result As BooleanResult = Await Me.MixcloudPublisher.CheckIsAuthorisedAsync
            ' Whatever the result, respond as needed!
            Me._authWindow = New SocialAuthWindow
            Me._authWindow.Owner = Me
            Me._authWindow.ViewModel = New SocialAuthWindowViewModel(New PublishingSocialAuth)
            HelperWpf.CenterOverElement(Me._authWindow, Me)
            ' The authorize page redirects to the redirect_uri with a code= query parameter, which
            ' the Navigating handler picks up.
            Dim url As String = String.Format("https://www.mixcloud.com/oauth/authorize?client_id={0}&redirect_uri={1}", "YOUR_MIXCLOUD_CLIENT_ID", "www.publisher.example")
            Me._authWindow.Navigate(New Uri(url))
            ' True is set only by the Navigating handler after the token is stored, so the title
            ' is refreshed only on a successful login.
            If Me._authWindow.ShowDialog Then
                SetWindowTitleAsync()
            End If
        End Sub

        ''' <summary>
        ''' Runs for every navigation in the auth window; only URIs containing "code=" that are not
        ''' the access_token endpoint itself are acted on.
        ''' </summary>
        Private Async Sub _authWindow_Navigating(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs) Handles _authWindow.Navigating
            EnterMethod2(DebugMode.Verbose, "", "_authWindow_Navigating", "D:\Developer\Repos\Publishing6.UI\Publishing6.UI\Mixcloud\View\MixcloudUploadWindow.xaml.vb", 270)
            Dim result As String
            Dim code As String
            result = e.Uri.ToString()

            If result Like "*code=*" Then
                Try
                    If Not result Like "*/access_token?*" Then
                        ' Takes everything after the first "code=", so for "...?code=abc123" the
                        ' code is "abc123", and any later parameters would be included.
                        code = result.Substring(result.IndexOf("code=") + "code=".Length)
                        ' Exchanges the one-time code for an access token by sending it with the
                        ' client id, redirect URI and client secret.
                        Dim httpRequest As HttpWebRequest = WebRequest.Create(String.Format("https://www.mixcloud.com/oauth/access_token?client_id={0}&redirect_uri={1}&client_secret={2}&code={3}", "YOUR_MIXCLOUD_CLIENT_ID", "www.publisher.example", "YOUR_MIXCLOUD_CLIENT_SECRET", code))
                        Using response As HttpWebResponse = Await httpRequest.GetResponseAsync
                            Using sr As Stream = response.GetResponseStream
                                ' The whole response stream is copied into the buffer, however
                                ' many reads it takes.
                                Dim sb As Byte()
                                Using ms As New MemoryStream
                                    sr.CopyTo(ms)
                                    sb = ms.ToArray
                                End Using
                                ' Any NUL characters are stripped before the text is parsed as
                                ' JSON.
                                Dim strTemp As String = Encoding.Default.GetString(sb, 0, sb.Length).Replace(ChrW(0), "").Trim
                                ' Without a target type this yields a JSON object whose
                                ' "access_token" entry is converted to a string when assigned to
                                ' AccessToken.
                                Dim json = JsonConvert.DeserializeObject(strTemp)
                                TryCast(MixcloudPublisher.Settings, MixcloudSettings).AccessToken = json("access_token")
                                ' If clicking the button tiggers a form submit, which in this case is almost certain, then the DialogResult needs checking before setting it to prevent an error
                                If Not _authWindow.DialogResult.HasValue Then _authWindow.DialogResult = True
                            End Using
                        End Using
                    End If
                Catch ex As Exception
                    ' Any failure in the exchange or parsing is reported, and the auth window
                    ' stays open with no DialogResult set.
                    ReportError(Publishing6StringResources.RequestAccessTokenFromMixcloudAccountErrorText, ex, False, False)
                End Try
            End If
            ' The exit trace is written whether or not a code was processed.
            ExitMethod2(DebugMode.Verbose, "", "_authWindow_Navigating", "D:\Developer\Repos\Publishing6.UI\Publishing6.UI\Mixcloud\View\MixcloudUploadWindow.xaml.vb", 314)
        End Sub


    End Class

End Namespace

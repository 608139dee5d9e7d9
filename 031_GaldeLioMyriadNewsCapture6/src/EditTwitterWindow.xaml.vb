Imports System.ComponentModel
Imports System.Linq
Imports System.Threading
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports LinqToTwitter

''' <summary>
''' Interaction logic for EditTwitterWindow.xaml
''' </summary>
Partial Public Class EditTwitterWindow
Implements INotifyPropertyChanged
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  Private _cancelTokenSource As CancellationTokenSource
  Private _closingWindow As Boolean
  Public Sub New(authKey As String, authSecret As String)
    ' This call is required by the designer.
    Me.InitializeComponent()
    _consumerKey = authKey
    _consumerSecret = authSecret
  End Sub

  Private _twitterAuthorised As Boolean
  Private _twitterAuth As ApplicationOnlyAuthorizer
  Private _consumerKey As String
  Private _consumerSecret As String

#Region " Properties "

  Private _IsEdited As Boolean
  Public Property IsEdited As Boolean
    Get
      Return _IsEdited
    End Get
    Set(value As Boolean)
      ' Notifies only on an actual change, so repeated sets raise nothing.
      If Not _IsEdited.Equals(value) Then
        _IsEdited = value
        NotifyPropertyChanged("IsEdited")
      End If
    End Set
  End Property

  Private WithEvents _TwitterAccount As TwitterRssInfo
  Public Property TwitterAccount As TwitterRssInfo
    Get
      Return _TwitterAccount
    End Get
    Set(value As TwitterRssInfo)
      ' A null field always takes the new value. Raising with Nothing tells WPF that every binding
      ' on the window should refresh. WithEvents moves the PropertyChanged handler to the new
      ' account.
      If _TwitterAccount Is Nothing OrElse Not _TwitterAccount.Equals(value) Then
        _TwitterAccount = value
        Me.NotifyPropertyChanged(Nothing)
      End If
    End Set
  End Property

  Private _NewsDatabase As NewsDatabase
  Public Property NewsDatabase() As NewsDatabase
    Get
      Return _NewsDatabase
    End Get
    Set(ByVal value As NewsDatabase)
      If _NewsDatabase Is Nothing OrElse Not _NewsDatabase.Equals(value) Then
        _NewsDatabase = value
        NotifyPropertyChanged("NewsDatabase")
      End If
    End Set
  End Property

  Private _Priorities As List(Of Category)
  Public Property Priorities() As List(Of Category)
    Get
      Return _Priorities
    End Get
    Set(ByVal value As List(Of Category))
      If _Priorities Is Nothing OrElse Not _Priorities.Equals(value) Then
        _Priorities = value
        NotifyPropertyChanged("Priorities")
      End If
    End Set
  End Property

  Private _Categories As List(Of Category)
  Public Property Categories() As List(Of Category)
    Get
      Return _Categories
    End Get
    Set(ByVal value As List(Of Category))
      If _Categories Is Nothing OrElse Not _Categories.Equals(value) Then
        _Categories = value
        NotifyPropertyChanged("Categories")
      End If
    End Set
  End Property
#End Region

#Region " Window "
  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    ' The window handle exists by this point, which a background hook needs.
    If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
  End Sub

  Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
    Me.DialogResult = False
  End Sub

  Private Sub _TwitterAccount_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _TwitterAccount.PropertyChanged
    ' Any property change on the bound account marks the dialog as edited.
    Me.IsEdited = True
  End Sub

  Private Sub EditTwitterWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    ' The flag is set before cancelling, so the Finally block in OkButton_Click sees it and shows
    ' no save-anyway prompt.
    _closingWindow = True
    ' Cancel the task if the window is closed
    _cancelTokenSource?.Cancel()
  End Sub

  Private Sub EditTwitterWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
    ' Dispose of the cancellation token source
    _cancelTokenSource?.Dispose()
  End Sub

  Private Sub EditTwitterWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' WPF otherwise formats bindings as en-US. This applies the thread's current culture instead.
    Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    HelperWpf.RemoveWindowControlBoxes(Me)
  End Sub

#End Region

  Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
    ' Check if the account has a name
    If String.IsNullOrWhiteSpace(Me.TwitterAccount.SourceUri) Then
      MessageBox.Show("The Twitter account name cannot be empty.",
                      ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Return
    End If
    ' Check if the category is valid
    If Me.TwitterAccount.Category < 0 Then
      MessageBox.Show("You must select a Category that Tweets from this user will be assigned to.",
                      ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Return
    End If
    ' Check if the priority is valid
    If Me.TwitterAccount.Priority < 0 Then
      MessageBox.Show("You must select a Priority that Tweets from this user will be assigned to.",
                      ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Return
    End If

    ' Nothing here means the check did not fail. The Finally block relies on that to decide
    ' whether to ask.
    Dim errorMessage As String = Nothing
    Dim saveAnyway = False
    Try
      ' Prevent the user from clicking the button again
      Me.OkButton.IsEnabled = False
      ' The whole group is disabled so the name cannot change while the check reads SourceUri.
      Me.MainGroupBox.IsEnabled = False
      ' Setup the cancellation token
      _cancelTokenSource?.Dispose()
      ' Any earlier source is disposed first, so each OK click gets its own 10-second limit.
      ' Closing the window cancels this source too.
      _cancelTokenSource = New CancellationTokenSource(TimeSpan.FromSeconds(10))
      ' Check that the user exists
      Await Me.CheckTwitterUserValid(_cancelTokenSource)

      ' This is reached only when the check did not throw.
      saveAnyway = True
    Catch ex As TaskCanceledException
      ' Check if the task was cancelled due to a timeout
      errorMessage = $"The Twitter User '{TwitterAccount.SourceUri}' could not be checked after the allotted time of {TimeSpan.FromSeconds(10).ToString("mm\:ss")}.{Environment.NewLine}{Environment.NewLine}" +
                     "Do you want to save it anyway ?"
    Catch ex As Exception
      ' Show any error generated when checking the Twitter user
      errorMessage = $"There was an error checking the Twitter User '{TwitterAccount.SourceUri}':{Environment.NewLine}{Environment.NewLine}" +
                     $"""{ex.Message}""{Environment.NewLine}{Environment.NewLine}" +
                     $"Do you want to save it anyway ?"
    Finally
      ' Prompt the user to save anyway if there was a non-cancel error
      If Not _closingWindow AndAlso errorMessage IsNot Nothing Then
        ' The prompt is skipped once the window is closing, because the user has already left the
        ' dialog. Only a Yes answer saves.
        saveAnyway = (MessageBox.Show(errorMessage,
                             ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.Yes)
      End If
      ' Save if the user user selects to or the Twitter user's valid. A window closed while the
      ' check ran takes no result.
      If saveAnyway AndAlso Not _closingWindow Then
        ' Setting DialogResult closes a window shown with ShowDialog and returns True to the
        ' caller.
        Me.DialogResult = True
      Else
        ' Re-enable the OK button
        Me.OkButton.IsEnabled = True
        Me.MainGroupBox.IsEnabled = True
      End If
    End Try
  End Sub

  Private Async Function CheckTwitterUserValid(cts As CancellationTokenSource) As Task
    Debug.EnterMethod()
      Using _WaitCursor = New WaitCursor()
        Try
          ' Make sure that we've successfully authorised the app to access Twitter
          If Not _twitterAuthorised Then
            ' Authorisation is reused only after a user lookup has succeeded. Any failure clears
            ' the flag, so the next OK click authorises again.
            Dim auth = New ApplicationOnlyAuthorizer With {
              .CredentialStore = New InMemoryCredentialStore With {
                .ConsumerKey = _consumerKey,
                .ConsumerSecret = _consumerSecret
              }
            }

            ' Only do this once
            Await auth.AuthorizeAsync()
            ' Store the authorised auth
            _twitterAuth = auth
          End If

          ' Create the twitter query
          Using twitter As New TwitterContext(_twitterAuth)
            ' Check if the user exists on Twitter
            Dim user As User = Await (From u In twitter.User
                                      Where u.Type = LinqToTwitter.UserType.Screenname And
                                      u.ScreenName = _TwitterAccount.SourceUri
                                      ).FirstOrDefaultAsync()
            ' A missing user is thrown as an ordinary exception. It lands in the general catch, so
            ' the user is still offered the choice to save anyway.
            If user Is Nothing Then Throw New Exception($"The Twitter User '{TwitterAccount.SourceUri}' was not found.")
          End Using

          ' Remember that we've checked the twitter user is valid
          _twitterAuthorised = True

        Catch ex As Exception
          ' Reset so a failed or timed-out check never leaves a stale authorisation marked as
          ' good.
          _twitterAuthorised = False
          Debug.AppendException(ex)
          Throw
        End Try
      End Using
    Debug.ExitMethod()
  End Function


End Class

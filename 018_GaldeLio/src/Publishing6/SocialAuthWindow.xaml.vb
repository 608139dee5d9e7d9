Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.Wpf

Namespace Publishing6
Public Class SocialAuthWindow
  Implements INotifyPropertyChanged

  Public Event Navigating(sender As Object, e As CoreWebView2NavigationStartingEventArgs)

  Private _initialUri As Uri
  Private WithEvents _webView2 As WebView2
  Private _browserInitialised As Boolean

#Region "INotifyPropertyChanged implementation"
  Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub
#End Region

#Region "Properties"

#Region "ViewModel"
  Private _ViewModel As SocialAuthWindowViewModel
  Public Property ViewModel As SocialAuthWindowViewModel
    Get
      Return _ViewModel
    End Get
    Set(value As SocialAuthWindowViewModel)
      If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
        _ViewModel = value
        NotifyPropertyChanged(NameOf(ViewModel))
      End If
    End Set
  End Property
#End Region

  Private _WebView2IsMissing As Boolean
  Public Property WebView2IsMissing As Boolean
    Get
      Return _WebView2IsMissing
    End Get
    Set(value As Boolean)
      If Not _WebView2IsMissing.Equals(value) Then
        _WebView2IsMissing = value
        NotifyPropertyChanged(NameOf(WebView2IsMissing))
      End If
    End Set
  End Property

#End Region

  ''' <summary>
  ''' Before the browser exists the URI is only stored and is loaded later by
  ''' InitialiseBrowserAsync. Only the last call made before then is kept, and Nothing is ignored,
  ''' so it never clears a stored URI.
  ''' </summary>
  Public Sub Navigate(url As Uri)
    If url Is Nothing Then Return

    If _browserInitialised Then
      _webView2.Source = url
      _initialUri = Nothing
    Else
      _initialUri = url
    End If
  End Sub

  Private Sub WebViewElement_NavigationStarting(sender As Object, e As CoreWebView2NavigationStartingEventArgs) _
  Handles _webView2.NavigationStarting
    RaiseEvent Navigating(Me, e)
  End Sub

  Public Sub New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' The browser is created only after the first render, so any Navigate call made before then is
  ''' held until creation.
  ''' </summary>
  Protected Async Overrides Sub OnContentRendered(e As EventArgs)
    MyBase.OnContentRendered(e)
    CheckWebView2IsInstalled()
    Await InitialiseBrowserAsync()
  End Sub

  Private Async Function InitialiseBrowserAsync() As Task
    ' This await completes immediately, so the rest of the method runs synchronously on the UI
    ' thread.
    Await Task.CompletedTask

    ' Without this guard a second call would add another browser control to the grid.
    If _browserInitialised Then Return

    _webView2 = New Microsoft.Web.WebView2.Wpf.WebView2()

    ' Every instance of this window uses the same folder under the temp path.
    Dim userDataFolder = IO.Path.Combine(IO.Path.GetTempPath(), "BRPublishing6")

    'The actual instantiation of the control happens eventually when it has its Source property set.
    'However, setting the UserDataFolder requires that it have its CreationProperties property set.
    'Then, when setting CreationProperties, you're required to call BeginInit, 
    'let it instantiate the control, then Set the CreationProperties, then call EndInit.
    _webView2.BeginInit()
    _webView2.CreationProperties = New CoreWebView2CreationProperties() With {
      .IsInPrivateModeEnabled = True,
      .UserDataFolder = userDataFolder
    }
    _webView2.EndInit()

    ' Row 1 is the star-sized row, below the warning banner in row 0.
    Grid.SetRow(_webView2, 1)
    MainGrid.Children.Add(_webView2)

    ' This must be set before the stored URI is replayed. Otherwise Navigate would store it again
    ' and nothing would load.
    _browserInitialised = True

    If _initialUri IsNot Nothing Then Navigate(_initialUri)

  End Function

  Private Sub ThisSocialAuthWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles ThisSocialAuthWindow.Loaded
    ' WPF formats bound values as en-US unless Language is set, so this applies the thread
    ' culture.
    Language = Markup.XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)

    If Owner IsNot Nothing Then Icon = Owner.Icon
  End Sub

  Private Sub CheckWebView2IsInstalled()
    'Has to be called from a WPF context and not the Settings Manager because 
    'it can bring on an exception if the control hasn't been loaded into the application.
    'So we have to do stuff manually.

    Dim key = "SOFTWARE\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}"
    ' The current user's hive is checked first, then the machine hive under its 32-bit view.
    Dim result As Boolean = CBool(BRRegistry.KeyExists(BRRegistry.HiveConstants.HKCU, key))
    'KeyExists, in this scenario, should never return KeyNotFound

    If Not result Then
      key = "SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}"
      result = CBool(BRRegistry.KeyExists(BRRegistry.HiveConstants.HKLM, key))
    End If

    ' The XAML binds the download banner's visibility to this.
    WebView2IsMissing = Not result
  End Sub

  Private Sub SocialAuthWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    ' The control is created in code rather than in XAML, so it is released here. If
    ' initialisation never ran, there is nothing to release.
    If _webView2 IsNot Nothing Then _webView2.Dispose()
  End Sub

  Private Sub WebView2DownloadLink_Click(sender As Object, e As RoutedEventArgs) Handles WebView2DownloadLink.Click
    ' If the link cannot be opened, the exception is ignored and the banner stays visible.
    Try
      Process.Start(WebView2DownloadLink.NavigateUri.ToString)
    Catch ex As Exception
      'Do nothing
    End Try
  End Sub


End Class
End Namespace

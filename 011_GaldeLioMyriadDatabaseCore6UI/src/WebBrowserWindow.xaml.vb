' Hosts a WebView2 browser in a WPF dialog window, configured by a parameter object and driven by
' navigation parameters. The constructor takes the given parameters, or keeps the defaults, and
' uses them to set where the window opens and whether it can be resized. On Loaded the browser
' control is created and placed in row 1 of MainGrid. It may be given a data folder and private
' mode, and then its core starts asynchronously. The control's initialization and navigation
' events are raised again as this window's own events. Navigate works on CoreWebView2 directly, so
' it must only be called after OnCoreWebView2InitializationCompleted has fired. The OK and Cancel
' buttons set DialogResult.
Imports Microsoft.Web.WebView2.Core
Imports System.Windows

Imports GaldeLio.Common6.UI
Imports System.ComponentModel

Public Class WebBrowserWindow
	Implements INotifyPropertyChanged

	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Public Event OnCoreWebView2InitializationCompleted(ByVal args As CoreWebView2InitializationCompletedEventArgs, ByVal settings As CoreWebView2Settings)
	Public Event OnCoreWebView2InitializationFailed(ByVal exception As Exception)
	Public Event OnNavigating(ByVal args As CoreWebView2NavigationStartingEventArgs)
	Public Event OnNavigated(ByVal uri As Uri, ByVal args As CoreWebView2NavigationCompletedEventArgs)

	Private WithEvents _WebView2Control As Microsoft.Web.WebView2.Wpf.WebView2

	''' <summary>The browser control, for callers that work on its page or its cookies.</summary>
	Public ReadOnly Property core_webView As Microsoft.Web.WebView2.Wpf.WebView2
		Get
			Return _WebView2Control
		End Get
	End Property

	''' <summary>
	''' Used whenever the constructor receives Nothing: a window text taken from resources,
	''' OK/Cancel shown, a 640x480 size, and every other flag false.
	''' </summary>
	Private _BrowserParams As WebBrowserWindowParams = WebBrowserWindowParams.Default()

	Public Sub New(ByVal params As WebBrowserWindowParams)
		MyBase.New()

		InitializeComponent()

		If params IsNot Nothing Then
			BrowserParams = params
		End If

		' The start location must be Manual, or WPF would replace the position that
		' CenterOverElement sets with its own placement.
		If BrowserParams.CentreOverElement IsNot Nothing Then
			Me.WindowStartupLocation = Windows.WindowStartupLocation.Manual
			HelperWpf.CenterOverElement(Me, BrowserParams.CentreOverElement)
		Else
			Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterScreen
		End If

		' Default() leaves CanResize false, so a default window cannot be resized.
		If BrowserParams.CanResize = True Then
			Me.ResizeMode = Windows.ResizeMode.CanResizeWithGrip
		Else
			Me.ResizeMode = Windows.ResizeMode.NoResize
		End If

	End Sub

	Protected Overrides Sub OnSourceInitialized(e As EventArgs)
		MyBase.OnSourceInitialized(e)
		' OnSourceInitialized runs once the window handle exists, which the background hook needs;
		' it only runs under the dark theme.
		If TelerikMethods.Current.IsDarkTheme = True Then
			BackgroundColourManager.HookWindowForBackground(Me)
		End If
	End Sub

	''' <summary>
	''' Returns the same instance as core_webView; both are Nothing until Loaded has run.
	''' </summary>
	Public ReadOnly Property Browser As Microsoft.Web.WebView2.Wpf.WebView2
		Get
			Return _WebView2Control
		End Get
	End Property

	Public Property BrowserParams As WebBrowserWindowParams
		Get
			Return _BrowserParams
		End Get
		Private Set(value As WebBrowserWindowParams)
			' WebBrowserWindowParams does not override Equals, so this compares references:
			' assigning the same instance raises no notification.
			If _BrowserParams Is Nothing OrElse _BrowserParams.Equals(value) = False Then
				_BrowserParams = value
				NotifyPropertyChanged("BrowserParams")
			End If
		End Set
	End Property

Private Async Sub WebBrowserWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
	Await EnsureBrowserControlAsync()
End Sub

Private Async Function EnsureBrowserControlAsync() As Task
    ' Each Loaded call creates a new control and adds it to row 1 of the grid.
    _WebView2Control = New Microsoft.Web.WebView2.Wpf.WebView2
    MainGrid.Children.Add(_WebView2Control)
    Controls.Grid.SetRow(_WebView2Control, 1)

    ' A blank or whitespace-only folder skips the creation properties entirely, which also means
    ' IsInPrivateModeEnabled is ignored.
    If Not String.IsNullOrWhiteSpace(BrowserParams.BrowserTempFolder) Then
        _WebView2Control.BeginInit()
        ' Creation properties only take effect if they are set before the core is created, which
        ' is why this comes before EnsureCoreWebView2Async.
        _WebView2Control.CreationProperties = New Microsoft.Web.WebView2.Wpf.CoreWebView2CreationProperties With
        {
                 .IsInPrivateModeEnabled = BrowserParams.IsInPrivateModeEnabled,
                 .UserDataFolder = BrowserParams.BrowserTempFolder
        }
        _WebView2Control.EndInit()
    End If

    ' Passing Nothing lets the control build its environment from CreationProperties, if set. The
    ' outcome arrives through CoreWebView2InitializationCompleted, handled below.
    Await _WebView2Control.EnsureCoreWebView2Async(Nothing)

End Function

''' <summary>
''' Html shows NavigationHtml as the page. Any other type navigates to NavigationUri, which must
''' then be non-Nothing, since ToString is called on it.
''' </summary>
Public Overloads Sub Navigate(params As WebBrowserWindowNavigationParams)
	If params.NavigationType = WebBrowserWindowNavigationTypes.Html Then
		_WebView2Control.CoreWebView2.NavigateToString(params.NavigationHtml)
	Else
		_WebView2Control.CoreWebView2.Navigate(params.NavigationUri.ToString)
	End If

End Sub

Private Sub WebView2Control_CoreWebView2InitializationCompleted(sender As Object, e As CoreWebView2InitializationCompletedEventArgs) Handles _WebView2Control.CoreWebView2InitializationCompleted
	If e.IsSuccess = True Then
		' Subscribers receive the live settings object, so they can adjust the browser before the
		' first navigation.
		RaiseEvent OnCoreWebView2InitializationCompleted(e, _WebView2Control.CoreWebView2.Settings)
	Else
		RaiseEvent OnCoreWebView2InitializationFailed(e.InitializationException)
	End If
End Sub

Private Sub WebView2Control_NavigationStarting(sender As Object, e As CoreWebView2NavigationStartingEventArgs) Handles _WebView2Control.NavigationStarting
	RaiseEvent OnNavigating(e)
End Sub

Private Sub WebView2Control_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles _WebView2Control.NavigationCompleted
	' Source is the control's current address after the navigation, passed along with the
	' completion result.
	RaiseEvent OnNavigated(_WebView2Control.Source, e)
End Sub

Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
	' Setting DialogResult closes a window that was opened with ShowDialog.
	Me.DialogResult = False
End Sub

Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
	Me.DialogResult = True
End Sub

End Class

''' <summary>
''' Configuration for WebBrowserWindow. The first six properties raise PropertyChanged only when the
''' value actually changes; the remaining setters assign without notifying.
''' </summary>
Public Class WebBrowserWindowParams
	Implements INotifyPropertyChanged

	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Private _IsInPrivateModeEnabled As Boolean
	Private _WindowText As String
	Private _HeaderText As String
	Private _ShowHeader As Boolean
	Private _ShowOkCancelButtons As Boolean
	Private _WindowSize As Windows.Size
	Private _BrowserTempFolder As String
	Private _AllowScripts As Boolean
	Private _AllowPopups As Boolean
	Private _CentreOverElement As FrameworkElement
	Private _CanResize As Boolean

	Public Property IsInPrivateModeEnabled As Boolean
		Get
			Return _IsInPrivateModeEnabled
		End Get
		Set(value As Boolean)
			If _IsInPrivateModeEnabled.Equals(value) = False Then
				_IsInPrivateModeEnabled = value
				NotifyPropertyChanged("IsInPrivateModeEnabled")
			End If
		End Set
	End Property

	Public Property WindowText As String
		Get
			Return _WindowText
		End Get
		Set(value As String)
			' A current value of Nothing always counts as a change: setting Nothing to Nothing
			' still notifies, and setting Nothing to "A" then "A" again notifies once.
			If _WindowText Is Nothing OrElse _WindowText.Equals(value) = False Then
				_WindowText = value
				NotifyPropertyChanged("WindowText")
			End If
		End Set
	End Property

	Public Property HeaderText As String
		Get
			Return _HeaderText
		End Get
		Set(value As String)
			If _HeaderText Is Nothing OrElse _HeaderText.Equals(value) = False Then
				_HeaderText = value
				NotifyPropertyChanged("HeaderText")
			End If
		End Set
	End Property

	Public Property ShowHeader As Boolean
		Get
			Return _ShowHeader
		End Get
		Set(value As Boolean)
			If _ShowHeader.Equals(value) = False Then
				_ShowHeader = value
				NotifyPropertyChanged("ShowHeader")
			End If
		End Set
	End Property

	Public Property ShowOkCancelButtons As Boolean
		Get
			Return _ShowOkCancelButtons
		End Get
		Set(value As Boolean)
			If _ShowOkCancelButtons.Equals(value) = False Then
				_ShowOkCancelButtons = value
				NotifyPropertyChanged("ShowOkCancelButtons")
			End If
		End Set
	End Property

	Public Property WindowSize As Windows.Size
		Get
			Return _WindowSize
		End Get
		Set(value As Windows.Size)
			' Size equality compares width and height, so reassigning 640x480 to a 640x480 size
			' raises nothing.
			If _WindowSize.Equals(value) = False Then
				_WindowSize = value
				NotifyPropertyChanged("WindowSize")
			End If
		End Set
	End Property

	Public Property BrowserTempFolder As String
		Get
			Return _BrowserTempFolder
		End Get
		Set(value As String)
			' Read only at load time and only when not blank; see EnsureBrowserControlAsync.
			_BrowserTempFolder = value
		End Set
	End Property

	Public Property AllowScripts As Boolean
		Get
			Return _AllowScripts
		End Get
		Set(value As Boolean)
			_AllowScripts = value
		End Set
	End Property

	Public Property AllowPopups As Boolean
		Get
			Return _AllowPopups
		End Get
		Set(value As Boolean)
			_AllowPopups = value
		End Set
	End Property

	Public Property CentreOverElement As FrameworkElement
		Get
			Return _CentreOverElement
		End Get
		Set(value As FrameworkElement)
			_CentreOverElement = value
		End Set
	End Property

	Public Property CanResize As Boolean
		Get
			Return _CanResize
		End Get
		Set(value As Boolean)
			_CanResize = value
		End Set
	End Property

	''' <summary>
	''' Creates a new instance on each call, so callers can change the result without affecting
	''' other windows.
	''' </summary>
	Public Shared Function [Default]() As WebBrowserWindowParams
		Return New WebBrowserWindowParams With {
			.WindowText = Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources.BrowserText,
			.ShowOkCancelButtons = True,
			.WindowSize = New Windows.Size(640, 480)
		}
	End Function
End Class

Public Enum WebBrowserWindowNavigationTypes
	''' <summary>
	''' Uri is the first member, so an unset navigation type means Uri.
	''' </summary>
	Uri
	Html
End Enum

''' <summary>
''' What Navigate shows: the page at NavigationUri, or the NavigationHtml text when the type is Html.
''' </summary>
Public Class WebBrowserWindowNavigationParams
	Public Property NavigationType As WebBrowserWindowNavigationTypes = WebBrowserWindowNavigationTypes.Uri
	Public Property NavigationUri As Uri
	Public Property NavigationHtml As String
End Class

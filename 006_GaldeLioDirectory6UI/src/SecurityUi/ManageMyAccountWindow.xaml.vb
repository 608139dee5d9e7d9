' Shows a WPF window for one contact, with buttons to change a password and to manage
' one-time-password settings, plus a tokens view. The constructor stores the database and contact,
' builds product info from the contact's name, and then hands the contact to the tokens view. The
' property setters raise PropertyChanged only when the value changes, so bindings refresh only
' then. Each button handler passes the stored database and this window to a shared UI method and
' shows any exception in a message box.
Imports System.ComponentModel
Imports System.Windows

Imports GaldeLio.Common6.UI

Namespace SecurityUi
Partial Friend Class ManageMyAccountWindow : Inherits Window : Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged Implementation"

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(propName As String)

    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

  End Sub

#End Region

  Private _DirectoryDatabase As DirectoryDatabase

  Private _CurrentUser As Contact

  Private _ProductInfo As ProductInfo

  Public Sub New(database As DirectoryDatabase, user As Contact)

    InitializeComponent()

    Me.DirectoryDatabase = database
    Me.CurrentUser = user

    ' Runs after CurrentUser is set; with a Nothing contact the null-conditional passes Nothing as
    ' the name instead of throwing.
    Me.ProductInfo = New ProductInfo(Nothing, Nothing, CurrentUser?.Name)

    ' A constructor cannot Await, so this call is started without waiting, and the window may
    ' appear before it finishes.
    ManageTokensView.SetUserAsync(Me.CurrentUser)

  End Sub

  Public Property DirectoryDatabase() As DirectoryDatabase
    Get
      Return _DirectoryDatabase
    End Get
    Set(ByVal value As DirectoryDatabase)
      ' While the field is Nothing, the setter assigns and notifies every time, even when the
      ' value is also Nothing.
      If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
        _DirectoryDatabase = value
        NotifyPropertyChanged("DirectoryDatabase")
      End If
    End Set
  End Property

  Public Property CurrentUser() As Contact
    Get
      Return _CurrentUser
    End Get
    Set(ByVal value As Contact)
      If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
        _CurrentUser = value
        NotifyPropertyChanged("CurrentUser")
      End If
    End Set
  End Property

  Public Property ProductInfo() As ProductInfo
    Get
      Return _ProductInfo
    End Get
    Set(ByVal value As ProductInfo)
      If _ProductInfo Is Nothing OrElse Not _ProductInfo.Equals(value) Then
        _ProductInfo = value
        NotifyPropertyChanged("ProductInfo")
      End If
    End Set
  End Property

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)

    ' Hooks the background only under the dark theme, once the window's native handle exists.
    If TelerikMethods.Current.IsDarkTheme Then
      BackgroundColourManager.HookWindowForBackground(Me)
    End If

  End Sub

#Region "Localisation"

  ''' <summary>
  ''' Runs on Loaded so the full element tree exists before labels are translated.
  ''' </summary>
  Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    'loop through all elements in the window to find and translate any labels

    HelperWpf.SetFrameworkElementCulture(Me)

  End Sub

#End Region

  Private Async Sub ChangePasswordButton_Click(sender As Object, e As RoutedEventArgs) Handles ChangePasswordButton.Click

    ' Every failure is shown to the user. An exception leaving an Async Sub handler has no caller to
    ' catch it.
    Try
      Await DirectoryUIMethods.ChangePasswordAsync(Me._DirectoryDatabase, Me)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, Me.Title, MessageBoxButton.OK, MessageBoxImage.Error)
    End Try

  End Sub

  Private Async Sub ChangeOTPButton_Click(sender As Object, e As RoutedEventArgs) Handles ChangeOTPButton.Click

    Try
      ' CurrentUser must be set. A Nothing user throws here, and the Catch shows it.
      Await DirectoryUIMethods.ShowManageContactOTPAsync(Me._DirectoryDatabase, Me, Me.CurrentUser.Reference)
    Catch ex As Exception
      MessageBox.Show(Me, ex.Message, Me.Title, MessageBoxButton.OK, MessageBoxImage.Error)
    End Try

  End Sub

End Class
End Namespace

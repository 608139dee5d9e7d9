' Dialog that edits an EmailChannelSettings object in place. The constructor assigns the settings,
' and the property setter copies the stored password into the server details control and the
' sender address into a text box. OkCommand runs ProcessOk, which writes the password and sender
' back onto the object held in ChannelSettings. ProcessOk also reports a tracking event through
' the WindowWatcher and sets DialogResult to True. The Cancel handler only informs the watcher.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Email
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports Prism.Commands
Imports Telerik.Windows.Controls

Namespace Notifications
Public Class EditEmailChannelSettingsWindow
   Implements INotifyPropertyChanged
   Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
   End Sub


   Private _WindowWatcher As WindowWatcher = New WindowWatcher(Me)
   Private _ChannelSettings As EmailChannelSettings

   Public Property ChannelSettings As EmailChannelSettings
      Get
         Return _ChannelSettings
      End Get
      Set(value As EmailChannelSettings)
         ' The controls are refreshed and the change is raised only when nothing was set yet or
         ' the new value is not Equal to the current one; assigning an equal object does nothing.
         If _ChannelSettings Is Nothing OrElse Not _ChannelSettings.Equals(value) Then
            _ChannelSettings = value
            If _ChannelSettings IsNot Nothing Then
               ' The null-conditional chain tolerates a missing EmailServer, and an empty or
               ' Nothing password is not pushed into the control.
               If _ChannelSettings?.EmailServer?.Password > "" Then EmailServerDetailsControl.SetPassword(_ChannelSettings.EmailServer.Password)
               ' Any exception while reading the sender address is swallowed, leaving the text box
               ' as it was.
               Try
                  If _ChannelSettings.EmailSender.GetMailAddress IsNot Nothing Then SenderEmailAddressTextBox.Text = _ChannelSettings.EmailSender.GetMailAddress.ToString
               Catch ex As Exception

               End Try
            End If
            NotifyPropertyChanged("ChannelSettings")
         End If
      End Set
   End Property

   Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
      MyBase.OnSourceInitialized(e)
      ' The background hook is applied only under the dark theme; OnSourceInitialized runs once
      ' the window has its native handle.
      If TelerikMethods.Current.IsDarkTheme = True Then BackgroundColourManager.HookWindowForBackground(Me)
   End Sub
  
   ''' <summary>
   ''' Being private, this constructor forces callers to supply the settings to edit.
   ''' </summary>
   Private Sub New()
      InitializeComponent()
   End Sub

   Public Sub New(ByVal settings As EmailChannelSettings)
      InitializeComponent()
      ChannelSettings = settings
   End Sub
   Private Sub Show()
      MyBase.Show()
   End Sub

   ''' <summary>
   ''' The MediaItemViewModel command parameter is ignored; the lambda just calls ProcessOk.
   ''' </summary>
   Public ReadOnly Property OkCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(Sub() ProcessOk())
   Private Sub ProcessOk()

      With ChannelSettings
         ' The password is written back unconditionally, so EmailServer must be set on the
         ' settings by this point.
         .EmailServer.Password = EmailServerDetailsControl.GetPassword
         Try
            ' If the text box does not form a valid EmailAddress, the exception is dropped and the
            ' previous sender is kept.
            .EmailSender = New EmailAddress(SenderEmailAddressTextBox.Text)
         Catch ex As Exception
         End Try
         'Create a dictionary for the parameters to be reported
         Dim properties As New Dictionary(Of String, String)
         Dim measurements As New Dictionary(Of String, Double)
         ' Both dictionaries are sent empty; only the event name carries information.
         _WindowWatcher.TrackEvent("ProcessOk", properties, measurements)
         _WindowWatcher.UserClickedOk()
      End With
      ' Setting DialogResult closes a window opened with ShowDialog and makes it return True.
      DialogResult = True
   End Sub
   Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
      _WindowWatcher.UserClickedCancel()
   End Sub

   Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      ' Without this, WPF formats bound dates and numbers as en-US rather than in the user's
      ' current culture.
      Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
   End Sub


End Class
End Namespace

' Exposes one CategoryCode to the window's bindings through TextMatch, which the constructor sets
' after InitializeComponent. On load the window takes the thread culture and drops its control
' boxes, and under the dark theme it hooks its background once the handle exists.
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI

Public Class TextMatchWindow
  Implements ComponentModel.INotifyPropertyChanged

  Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
  End Sub

  Sub New(match As CategoryCode)
    Me.InitializeComponent()
    Me.TextMatch = match

  End Sub

  Private Sub TextMatchWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

    HelperWpf.RemoveWindowControlBoxes(Me)

  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)

    If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)

  End Sub

  Private _TextMatch As CategoryCode

  Property TextMatch As CategoryCode
    Get
      Return _TextMatch
    End Get
    Set(value As CategoryCode)
      ' Notifies only when the value differs by CategoryCode.Equals; a null current value always
      ' takes the new one, even another Nothing.
      If _TextMatch Is Nothing OrElse Not _TextMatch.Equals(value) Then
        _TextMatch = value
        NotifyPropertyChanged("TextMatch")
      End If
    End Set
  End Property

End Class

' Shows the details of one MediaImportItem in a dialog that closes with a True result when OK is
' pressed. The item is given to the constructor and exposed through a change-notifying property,
' so the XAML can bind to it.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard

Namespace MediaImportWizard

Public Class MediaImportParseErrorsWindow
  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    If TelerikMethods.Current.IsDarkTheme Then
      ' The background hook is attached only under the dark theme.
      BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub

  Sub New(item As MediaImportItem)

    ' This call is required by the designer.
    InitializeComponent()

    Me.ImportItem = item
    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Public Property ImportItem As MediaImportItem
    Get
      Return _ImportItem
    End Get
    Set(value As MediaImportItem)
      ' Change notification is raised only when the new item differs by Equals, or when no item
      ' was set before.
      If _ImportItem Is Nothing OrElse Not _ImportItem.Equals(value) Then
        _ImportItem = value
        NotifyPropertyChanged("ImportItem")
      End If
    End Set
  End Property
  Private _ImportItem As MediaImportItem

  Private Sub MediaImportParseErrorsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Bound numbers and dates are formatted by the thread's current culture rather than the WPF
    ' default language.
    Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    HelperWpf.RemoveWindowControlBoxes(Me)
  End Sub

  Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
    ' Setting DialogResult on a window opened with ShowDialog closes it and returns True.
    Me.DialogResult = True
  End Sub
End Class

End Namespace

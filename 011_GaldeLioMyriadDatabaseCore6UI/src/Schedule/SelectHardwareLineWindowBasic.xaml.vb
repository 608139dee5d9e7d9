' Code-behind for a dialog that picks a hardware line. The constructor stores a
' SelectHardwareLineParams, creating a default one when given Nothing. ReturnLineCommand closes
' the dialog with DialogResult True only once Params.LineIndex is above zero. A WindowWatcher
' records OK, cancel and the ReturnLine event. On load, the window's language follows the thread's
' current culture.
Imports System.ComponentModel
Imports System.Windows
Imports Prism.Commands
Imports Telerik.Windows.Data
Imports GaldeLio.Common6.UI

Namespace Schedule

  Public Class SelectHardwareLineWindowBasic
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Kept private so callers must go through the constructor that takes params.
    ''' </summary>
    Private Sub New()
      InitializeComponent()
    End Sub

    Public Sub New(ByVal params As SelectHardwareLineParams)
      InitializeComponent()

      If params Is Nothing Then params = New SelectHardwareLineParams

      Me.Params = params
    End Sub

    Private _WindowWatcher As New GaldeLio.Common6.Metrics.WindowWatcher(Me)

    Private Sub Show()
      MyBase.Show()
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
      If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    Private _Params As SelectHardwareLineParams

    Public Property Params As SelectHardwareLineParams
      Get
        Return _Params
      End Get
      Set(value As SelectHardwareLineParams)
        If _Params Is Nothing OrElse Not _Params.Equals(value) Then
          _Params = value
          NotifyPropertyChanged("Params")
        End If
      End Set
    End Property

    ''' <summary>
    ''' ReturnLine takes no parameter, so the command parameter is accepted and ignored.
    ''' </summary>
    Private _ReturnLineCommand As New DelegateCommand(Of MediaItemViewModel)(AddressOf ReturnLine)
    Public ReadOnly Property ReturnLineCommand As DelegateCommand(Of MediaItemViewModel)
      Get
        Return _ReturnLineCommand
      End Get
    End Property

    Private Sub ReturnLine()
      ' A LineIndex of zero or less counts as no selection: a warning is shown and the dialog
      ' stays open.
      If Params.LineIndex <= 0 Then
        MessageBox.Show(My.Resources.DatabaseResources.YouMustSelectHardwareLineText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Exit Sub
      End If

      _WindowWatcher.TrackEvent("ReturnLine", New Dictionary(Of String, String), New Dictionary(Of String, Double))

      _WindowWatcher.UserClickedOk()

      ' Setting DialogResult on a window opened with ShowDialog closes it and returns True to the
      ' caller.
      DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
      _WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
      ' WPF formats bound values as en-US by default; this makes dates and numbers follow the
      ' user's culture instead.
      Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub
  End Class

End Namespace

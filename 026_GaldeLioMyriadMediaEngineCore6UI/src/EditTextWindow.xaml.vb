' Modal text editor that exposes an editable string and a wrapping mode as change-notifying
' properties for the markup to bind. Confirming reports to a WindowWatcher created for this window
' and then sets DialogResult to True, while the cancel button only reports to the watcher. On load
' the window takes the thread culture and removes its control boxes, and once its handle exists it
' hooks the dark-theme background if that theme is active.
Imports Prism.Commands
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Markup
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI

Public Class EditTextWindow
    Implements INotifyPropertyChanged

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _WindowWatcher As New WindowWatcher(Me)

    Private _TextString As String

    Public Property TextString As String
        Get
            Return Me._TextString
        End Get


        Set(value As String)
            ' If the backing field is Nothing, it always takes the new value and notifies, even
            ' when that value is Nothing too. Otherwise Equals decides, and a Nothing value counts
            ' as different.
            If Me._TextString Is Nothing OrElse Not Me._TextString.Equals(value) Then
                Me._TextString = value
                Me.NotifyPropertyChanged("TextString")
            End If
        End Set
    End Property

    Private _TextWrapping As Windows.TextWrapping = TextWrapping.WrapWithOverflow

    Public Property TextWrapping As Windows.TextWrapping
        Get
            Return Me._TextWrapping
        End Get


        Set(value As Windows.TextWrapping)
            If Not Me._TextWrapping.Equals(value) Then
                Me._TextWrapping = value
                Me.NotifyPropertyChanged("TextWrapping")
            End If
        End Set
    End Property

    Public ReadOnly Property OkCommand As New DelegateCommand(AddressOf ProcessOk)

    Private Sub ProcessOk()
        Me._WindowWatcher.UserClickedOk()
        ' When the window was opened with ShowDialog, setting DialogResult also closes it, so no
        ' Close call follows.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        Me._WindowWatcher.UserClickedCancel()
    End Sub

    Private Sub EditTextWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Without this, bindings in the window format numbers and dates with the WPF default
        ' language rather than the current thread culture.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
        HelperWpf.RemoveWindowControlBoxes(Me)
    End Sub

#Region "INotifyPropertyChanged related"

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub
End Class

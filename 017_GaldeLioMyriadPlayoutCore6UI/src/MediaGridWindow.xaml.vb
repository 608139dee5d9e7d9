' A WPF window that raises property-change notifications on request and hooks a custom background
' only under the dark theme. On load it sets its language from the current thread culture and its
' title from string resources. Escape closes it, and closing hands focus back to its owner.
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

Public Class MediaGridWindow
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _WindowWatcher As New WindowWatcher(Me)

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background hook runs in OnSourceInitialized, when the native window handle exists.
        If TelerikMethods.Current.IsDarkTheme Then
            Call BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ' set language
    Private Sub Me_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        EnterMethod()
        ' Without this, WPF would format bindings with its default language rather than the user's
        ' culture.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        Title = PlayoutStringResources.MediaGridWindowText
        ExitMethod()
    End Sub

    Private Sub Me_KeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case System.Windows.Input.Key.Escape
                Me.Close()
                ' Handling the key stops the Escape press from routing further once the window
                ' closes.
                e.Handled = True
        End Select
    End Sub

    Private Sub Me_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        If Owner IsNot Nothing Then
            Owner?.Focus()
        End If
    End Sub
End Class

Imports System.Windows

''' <summary>
''' Edits the SQL Server connection settings. The window works on a copy, which replaces the
''' settings only when OK is pressed.
''' </summary>
Public Class SqlConnectionSettingsWindow

    Private ReadOnly _Working As New SqlConnectionSettings

    Public Sub New()
        InitializeComponent()
        AuthenticationComboBox.ItemsSource = [Enum].GetValues(GetType(SqlConnectionSettings.AuthenticationModeEnum))
        DataContext = _Working
    End Sub

    ''' <summary>
    ''' Edits the settings; True when the user pressed OK and the settings took the changes.
    ''' </summary>
    Public Overloads Shared Function Show(ByVal owner As Object, ByVal settings As SqlConnectionSettings) As Boolean
        Dim win As New SqlConnectionSettingsWindow
        win._Working.SetXml(settings.GetXml())
        win.PasswordBox.Password = win._Working.Password
        DialogOwner.SetOwner(win, owner)
        If win.ShowDialog() = True Then
            settings.SetXml(win._Working.GetXml())
            Return True
        End If
        Return False
    End Function

    Public Overloads Shared Function Show(ByVal settings As SqlConnectionSettings) As Boolean
        Return Show(Nothing, settings)
    End Function

    Private Sub PasswordBox_PasswordChanged(sender As Object, e As RoutedEventArgs) Handles PasswordBox.PasswordChanged
        _Working.Password = PasswordBox.Password
    End Sub

    Private Sub AuthenticationComboBox_SelectionChanged(sender As Object, e As Controls.SelectionChangedEventArgs) Handles AuthenticationComboBox.SelectionChanged
        CredentialsPanel.IsEnabled = _Working.HasCredentials
    End Sub

    Private Sub TestButton_Click(sender As Object, e As RoutedEventArgs) Handles TestButton.Click
        Dim ok As Boolean
        Using New WaitCursor
            ok = _Working.TestServerConnection(15, True)
        End Using
        MessageBox.Show(Me, If(ok, "The connection succeeded.", "The connection failed."), Title, MessageBoxButton.OK, If(ok, MessageBoxImage.Information, MessageBoxImage.Exclamation))
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        DialogResult = True
    End Sub

End Class

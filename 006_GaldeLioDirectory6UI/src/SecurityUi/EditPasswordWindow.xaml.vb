Imports System.Windows

''' <summary>
''' Asks for a contact's new password twice; the caller reads NewPasswordBox after OK.
''' </summary>
Partial Public Class EditPasswordWindow

    Public Property AllowBlankPasswords As Boolean

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
        NewPasswordBox.Focus()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If NewPasswordBox.Password <> ConfirmPasswordBox.Password Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.PasswordConfirmationDoNotMatchErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If NewPasswordBox.Password = "" AndAlso Not AllowBlankPasswords Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.BlankPasswordsDisabledWarningText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        DialogResult = False
    End Sub
End Class

Imports System.Windows

''' <summary>
''' The current user's change of password: the current password, then the new one twice.
''' </summary>
Partial Public Class ChangePasswordWindow

    Private ReadOnly _DirectoryDatabase As DirectoryDatabase
    Private ReadOnly _User As Contact

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(directoryDb As DirectoryDatabase, user As Contact)
        Me.New()
        _DirectoryDatabase = directoryDb
        _User = user
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
        CurrentPasswordBox.Focus()
    End Sub

    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        If _User Is Nothing Then Exit Sub
        Dim current = CurrentPasswordBox.Password
        Dim currentIsValid = If(_User.BrPassword > "", DirectoryShared.VerifyBrPassword(current, _User.BrPassword),
                                If(_User.PasswordMd5 > "", DirectoryShared.Md5IsSame(current, _User.PasswordMd5), current = ""))
        If Not currentIsValid Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.IncorrectPasswordErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If NewPasswordBox.Password <> ConfirmPasswordBox.Password Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.PasswordConfirmationDoNotMatchErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If NewPasswordBox.Password = "" AndAlso Not _DirectoryDatabase.DirectorySettings.AllowBlankPasswords Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.PasswordEmptyErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        Try
            If Await _DirectoryDatabase.ChangeUserPasswordAsync(_User.Reference, NewPasswordBox.Password) Then
                If _DirectoryDatabase.CurrentUser?.Reference = _User.Reference Then _DirectoryDatabase.CurrentUser.LoginMustChangePassword = False
                MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.YourPasswordHasBeenChangedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                DialogResult = True
            Else
                MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.PasswordChangeRequestFailedErrorText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        Catch ex As Exception
            ReportError(Directory6.My.Resources.DirectoryStringResources.ChangingYourPasswordErrorText, ex, False)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        DialogResult = False
    End Sub
End Class

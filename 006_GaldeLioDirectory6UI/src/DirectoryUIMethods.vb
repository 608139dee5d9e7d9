Imports System.Windows
Imports GaldeLio.Directory6.UI.HistoryUi
Imports GaldeLio.Directory6.UI.SecurityUi

''' <summary>
''' The Directory's dialogs as the programs call them: login, change of password, one-time PIN
''' and history.
''' </summary>
Partial Public Class DirectoryUIMethods

    ''' <summary>
    ''' Logs a user in: the Windows user without a password when automatic login is allowed for
    ''' it, else through the login window (showing the remembered name). Returns False when no
    ''' user was logged in.
    ''' </summary>
    Public Shared Async Function LoginAsync(directoryDb As DirectoryDatabase, owner As Window, autoLoginAllowed As Boolean,
                                            autoLoginName As String, silentMode As Boolean) As Task(Of Boolean)
        If directoryDb Is Nothing Then Return False

        ' Automatic login is for the Windows user, whose login name is the contact's.
        If autoLoginAllowed Then
            Dim contact = Await directoryDb.ReadContactAsync(Environment.UserName, True)
            If contact IsNot Nothing AndAlso contact.LoginAllowAutoLogin AndAlso Not contact.LoginMustChangePassword Then
                If directoryDb.LoginContact(contact, True) Then Return True
            End If
        End If

        If silentMode Then Return False

        Dim loginWindow As New LoginWindow(directoryDb) With {.LoginName = autoLoginName}
        If owner IsNot Nothing AndAlso owner.IsLoaded Then loginWindow.Owner = owner
        If loginWindow.ShowDialog() <> True OrElse Not directoryDb.IsLoggedIn Then Return False

        If directoryDb.CurrentUser.LoginMustChangePassword Then
            Await ChangePasswordAsync(directoryDb, owner)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lets the current user change the password. Returns True when it was changed.
    ''' </summary>
    Public Shared Async Function ChangePasswordAsync(directoryDb As DirectoryDatabase, owner As Window) As Task(Of Boolean)
        If directoryDb?.CurrentUser Is Nothing Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.CannotChangePasswordAsAContactIsNotLoggedInText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        Dim user = Await directoryDb.ReadContactAsync(directoryDb.CurrentUser.Reference, True)
        If user Is Nothing OrElse Not user.LoginCanChangePassword Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.NoPermissionToChangePasswordText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If
        Dim window As New ChangePasswordWindow(directoryDb, user)
        If owner IsNot Nothing AndAlso owner.IsLoaded Then window.Owner = owner
        Return window.ShowDialog() = True
    End Function

    ''' <summary>
    ''' Shows the one-time PIN set-up of a contact: the stored key, or a new one with its QR code.
    ''' </summary>
    Public Shared Async Function ShowManageContactOTPAsync(directoryDb As DirectoryDatabase, owner As Window, contactReference As Integer) As Task
        If directoryDb Is Nothing Then Exit Function
        Dim contact = Await directoryDb.ReadContactAsync(contactReference, True)
        If contact Is Nothing Then Exit Function
        Dim otpKey = Await directoryDb.ReadUserOTPKeyAsync(contactReference)
        Dim window As New ManageOTPWindow With {
            .DirectoryDatabase = directoryDb,
            .ContactReference = contactReference,
            .OtpKey = otpKey,
            .IsNewKey = String.IsNullOrWhiteSpace(otpKey),
            .Label = If(contact.LoginName > "", contact.LoginName, contact.Name),
            .Issuer = directoryDb.GetOTPIssuer()
        }
        If owner IsNot Nothing AndAlso owner.IsLoaded Then window.Owner = owner
        window.ShowDialog()
    End Function

    ''' <summary>
    ''' Opens the history window over the Directory's events and returns it.
    ''' </summary>
    Public Shared Async Function ShowHistoryWindowAsync(directoryDb As DirectoryDatabase, owner As Window) As Task(Of DirectoryHistoryWindow)
        If directoryDb Is Nothing Then Return Nothing
        Dim viewModel As New DirectoryHistoryViewModel(directoryDb)
        Await viewModel.InitialiseAsync()
        Dim window As New DirectoryHistoryWindow With {.ViewModel = viewModel}
        If owner IsNot Nothing AndAlso owner.IsLoaded Then window.Owner = owner
        window.Show()
        Return window
    End Function

End Class

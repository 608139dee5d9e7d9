Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.DirectoryServices.AccountManagement
Imports GaldeLio.Common6.Logging
Imports System.Windows
Imports Microsoft.Win32

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Logging In and Out"

    ''' <summary>
    ''' Creates and logs on a software account.
    ''' </summary>
    <Obsolete("No longer available", True)>
    Public Async Function LoginSoftwareAccountAsync(parentElement As FrameworkElement, defaultLoginNamePrefix As String, regHive As RegistryHive, regKey As String, silentMode As Boolean) As Task

        EnterMethod2(DebugMode.Logon, "")

        ' Check if a login is already present, in that case, logout first.
        If IsLoggedIn Then
            ' An existing session is ended first so CurrentUser and the login event refer only
            ' to the software account.
            Await LogoutAsync()
        End If

        Dim loginSucceeded As Boolean = False
        Dim loginName As String = ""
        Dim loginPassword As String = ""
        Dim s As String = ""
        Dim existingRecord As Contact = Nothing

        Try

            If Not _IsOpen Then
                loginSucceeded = False
                Throw New DirectoryException(My.Resources.DirectoryStringResources.LoginRequiresOpenDirectoryErrorText)
            End If

            If String.IsNullOrWhiteSpace(defaultLoginNamePrefix) Then
                loginSucceeded = False
                Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.ProductNotSuppliedUsernameErrorText, ProductInfo.ProductName, DirectoryShared.DIRECTORY_DESCRIPTION))
            End If

            If String.IsNullOrWhiteSpace(regKey) Then
                loginSucceeded = False
                Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.ProductNotSuupliedRegistrationErrorText, ProductInfo.ProductName, DirectoryShared.DIRECTORY_DESCRIPTION))
            End If

            If ProductInfo?.ProductName Is Nothing Then
                loginSucceeded = False
                Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.ProductNotSuppliedValidInfoErrorText, ProductInfo?.ProductName, DirectoryShared.DIRECTORY_DESCRIPTION))
            End If

            ' Get the generic username
            Dim genericUsername As String = $"{defaultLoginNamePrefix}.{My.Computer.Name}"

            ' Check if we should load from the registry
            Using rk As RegistryKey = RegistryKey.OpenBaseKey(regHive, RegistryView.Registry32)

                If rk IsNot Nothing Then
                    ' The key is created if missing and opened read-only. The Registry32 view
                    ' must match the one used for the write-back, or values saved there will
                    ' not be found here.
                    Using sk As RegistryKey = rk.CreateSubKey(regKey & "\Directory", False)

                        loginName = CStr(sk.GetValue("LoginName", ""))
                        loginPassword = CStr(sk.GetValue("Password", ""))

                    End Using
                End If

                ' Load the username
                If String.IsNullOrWhiteSpace(loginName) Then
                    ' The fallback name is prefix.ComputerName, e.g. "Shop.PC01", giving one
                    ' software account per computer.
                    loginName = genericUsername
                End If

                If String.IsNullOrEmpty(loginPassword) Then
                    Dim i As Integer
                    Dim range As Integer = 26
                    Dim A As Integer = AscW("A"c)
                    Using rnd As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
                        ' A VB array bound of 3 gives 4 bytes, exactly what ToUInt32 reads.
                        Dim buffer(3) As Byte
                        For i = 1 To 12
                            rnd.GetBytes(buffer)
                            ' GetBytes fills 4 bytes, and dividing by 2^32 (4294967296.0)
                            ' scales the UInt32 into [0, 1) before multiplying by 26 and
                            ' adding the code of A. For example, 0x80000000 gives 0.5, 65 + 13
                            ' = 78, which is "N".
                            s = s & Chr(A + CInt(Math.Floor(range * (BitConverter.ToUInt32(buffer, 0) / 4294967296.0))))
                        Next
                    End Using
                    ' Only the MD5 hash of the random string is kept. The same hash is later
                    ' stored on the contact and in the registry, so the plain string is never
                    ' needed again.
                    loginPassword = DirectoryShared.CreateMd5Hash(s)
                End If

            End Using

            ' Check if the account exists
            existingRecord = Await ReadContactAsync(loginName, silentMode)

            ' Check if a new account needs to be created
            If existingRecord Is Nothing Then

                ' The create failure is swallowed below so its message can be folded into a
                ' single DirectoryException.
                Dim errorMessage As String = ""

                Try

                    ' Create a new account
                    existingRecord = Await CreateSoftwareAccountAsync(loginName, loginPassword, ProductInfo.ProductName, silentMode)

                Catch ex As Exception

                    ' Software account detection failed, cannot create profile
                    errorMessage = ex.Message

                End Try

                ' Check if the database records exists.
                If existingRecord Is Nothing Then
                    loginSucceeded = False
                    Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.CouldNotCreateSoftwareAccountErrorText, ProductInfo.ProductName, loginName, errorMessage))
                End If

            End If

            ' Check if this is a system account that is not allowed to be logged in
            If existingRecord.IsSystemAccount Then
                ' System accounts are rejected before the software-account check, so they get
                ' their own message.
                loginSucceeded = False
                Throw New DirectoryException(My.Resources.DirectoryStringResources.SystemAccountCannotLoginAsSystemErrorText)
            End If

            ' Get the account type
            If Not existingRecord.IsSoftwareAccount Then
                loginSucceeded = False
                Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.UsernameNotSoftwareAccountErrorText, ProductInfo.ProductName))
            End If

            ' Check if the account is allowed to switch, and if so allow the user to switch.
            CheckContactCanLogin(existingRecord, True)

            ' Check the password
            If Not existingRecord.ValidatePassword(loginPassword) Then

                ' Check if we are assigning the software account a password
                If String.IsNullOrWhiteSpace(existingRecord.PasswordMd5) Then

                    ' An account with no stored hash adopts the registry or generated hash on
                    ' first login, and it is persisted so later logins validate against it.
                    existingRecord.PasswordMd5 = loginPassword

                    Await WriteContactAsync(existingRecord, silentMode)
                    loginSucceeded = True

                Else

                    ' An existing hash that does not match is never overwritten.
                    Throw New DirectoryException(String.Format(My.Resources.DirectoryStringResources.UsernamePasswordNotValidErrorText, ProductInfo.ProductName))

                End If

            Else

                ' Password validation success!
                loginSucceeded = True
            End If

        Catch ex As Exception
            ' In silent mode the exception is rethrown with its stack. Otherwise it is only
            ' shown to the user, and execution continues after the Try.
            Append($"Failed to login software account : {ex.Message}", DebugMode.Logon, DebugIndent.None)

            If silentMode Then
                Throw
            Else
                MessageBox.Show(ex.Message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

        End Try

        If loginSucceeded Then

            ' Set the current user
            CurrentUser = existingRecord

            ' Log the account login event
            Await AddEventAsync(New EventItem(201, 3) With {
                .Notes = String.Format(My.Resources.DirectoryStringResources.SoftwareLoginEventInfoText, _ProductInfo.ProductName),
                .Status = DirectoryEventStatusEnum.Success,
                .IsSystemEvent = False,
                .ContactReference = _CurrentUser.Reference
                })

            ' Save this user's name and password back to the registry
            Using rk As RegistryKey = RegistryKey.OpenBaseKey(regHive, RegistryView.Registry32)
                If rk IsNot Nothing Then
                    Using sk As RegistryKey = rk.CreateSubKey(regKey & "\Directory", True)
                        ' The name and hash are written back so the next run reuses the same
                        ' account instead of generating a new password.
                        sk.SetValue("LoginName", loginName, RegistryValueKind.String)
                        sk.SetValue("Password", _CurrentUser.PasswordMd5, RegistryValueKind.String)
                    End Using
                End If
            End Using

            ' Raise the logged in event
            RaiseEvent ContactLogin(Me, EventArgs.Empty)

            ExitMethod2(DebugMode.Logon, "")

        Else
            BypassSoftwareAccountCheck = False
            ExitMethod2(DebugMode.Logon, "")
        End If

    End Function

    ''' <summary>
    ''' Creates a new contact entity for the current user.
    ''' </summary>
    Public Async Function CreateContactForWindowsLoginAsync(silentMode As Boolean) As Task(Of Contact)

        EnterMethod2(DebugMode.Logon, "")

        ' Check if the contact already exists, if it does not exist, create it!
        Dim loginName As String = Environment.UserName

        ' Looking up by login name returns the existing contact on repeated calls instead of
        ' creating a duplicate.
        Using cmd = New SqlCommand("SELECT * FROM [Contacts] WHERE [LoginName] = @LoginName")

            cmd.Parameters.AddWithValue("@LoginName", loginName)
            Dim result = New Contact
            If Await FillContactFromSqlCommandAsync(cmd, result, silentMode) = True Then
                ' The early return calls ExitMethod2 itself, because it leaves before the
                ' Try/Finally below.
                ExitMethod2(DebugMode.Logon, $"Contact {loginName} already in Database.")
                Return result
            End If

        End Using

        Dim contactName As String = GetWindowsUserFullName()

        Dim newContact As New Contact
        Try

            ' Check if there are any LoginEnabled contacts
            Dim n = Await ReadNumberLoginEnabledContactsAsync(True, False)

            ' Check if this is the first Contact in the database
            Append($"Creating Contact {contactName}", DebugMode.Logon, DebugIndent.None)
            With newContact

                ' Add the essential parameters
                .LoginName = loginName
                .Name = contactName

                ' Add some default parameters
                .LoginAllowAutoLogin = True
                .LoginMustChangePassword = False
                .LoginCanChangePassword = True

                ' Assign to the administrator security group by default
                If n = 0 Then
                    ' Add in some other on a new system
                    Try
                        ' A lookup failure is swallowed, so the contact is still created, just
                        ' without a security group.
                        Dim gz = Await ReadSecurityGroupsByNameAsync("Admin", True)
                        ' Any is checked first, so FirstOrDefault never returns Nothing here.
                        If gz IsNot Nothing AndAlso gz.Any = True Then
                            .SecurityGroup = gz.FirstOrDefault.Reference
                        End If
                    Catch ex As Exception
                    End Try

                End If

            End With

            ' Write the contact
            If Await WriteContactAsync(newContact, silentMode) = False Then
                ' A False write result yields Nothing rather than an exception.
                newContact = Nothing
            Else
                ' The contact is read back by Reference so the caller gets the record as
                ' stored.
                newContact = Await ReadContactAsync(newContact.Reference, silentMode)
            End If

        Catch ex As Exception
            Throw
        Finally
            ' Finally keeps ExitMethod2 paired with EnterMethod2 whether the write succeeds,
            ' fails, or throws.
            ExitMethod2(DebugMode.Logon, "")
        End Try
        Return newContact
    End Function

#End Region

End Class

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Create Software Account"
    ''' <summary>
    ''' Validates the three inputs, refuses a login name already in use, then builds and writes a
    ''' new software-account contact; input and duplicate problems surface as thrown
    ''' DirectoryExceptions, while a failed write surfaces as a Nothing result.
    ''' </summary>
    Public Async Function CreateSoftwareAccountAsync(loginName As String, passwordMd5 As String, softwareName As String, silentMode As Boolean) As Task(Of Contact)
        Dim errorText As String
        ___BRDebug.EnterMethod2(DebugMode.Database, "", "CreateSoftwareAccountAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 191)
        Dim contact As Contact = Nothing

        Try
            ' Whitespace-only values are rejected along with null and empty ones, so "  " counts
            ' as a missing username.
            If String.IsNullOrWhiteSpace(loginName) Then Throw New DirectoryException(My.Resources.DirectoryStringResources.UsernameCannotBeEmptyErrorText)
            If String.IsNullOrWhiteSpace(passwordMd5) Then Throw New DirectoryException(My.Resources.DirectoryStringResources.PasswordCannotBeEmptyErrorText)
            If String.IsNullOrWhiteSpace(softwareName) Then Throw New DirectoryException(My.Resources.DirectoryStringResources.SoftwareNameCannotBeEmptyErrorText)

            ' Check if username exists already
            contact = Await ReadContactAsync(loginName, silentMode)
            ' The duplicate check goes through the login-name lookup, so when e-mail login is
            ' enabled and the name contains "@", a match on another contact's Email1 also blocks
            ' creation.
            If contact IsNot Nothing Then Throw New DirectoryException(My.Resources.DirectoryStringResources.UsernameAlreadyExistsErrorText)

            ' Set up new contact record
            contact = New Contact
            With contact
                .LoginName = loginName
                .PasswordMd5 = passwordMd5
                ' The account flags allow auto-login and password changes, and do not disable the
                ' login or force a password change on it.
                .IsSoftwareAccount = True
                .LoginCanChangePassword = True
                .LoginAllowAutoLogin = True
                .LoginDisabled = False
                .LoginMustChangePassword = False
                ' The display name ties the account to this machine, e.g. softwareName "Backup" on
                ' machine "pc01" gives "Backup on PC01".
                .Name = $"{softwareName} on {System.Environment.MachineName.ToUpper}"
                .UseSecurityGroupDefaults = False
            End With

            ' Write contact
            If Not Await Me.WriteContactAsync(contact, silentMode) Then contact = Nothing

        Catch ex As Exception
            ' The message is logged and the original exception is rethrown unchanged, so callers
            ' see the validation or database error itself; the Finally block still records the
            ' method exit.
            errorText = $"Failed to create Software account : {ex.Message}"
            ___BRDebug.Append(errorText, DebugMode.Database, DebugIndent.None)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", "CreateSoftwareAccountAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 241)
        End Try

        ' Nothing here means WriteContactAsync returned False.
        Return contact

    End Function
#End Region

#Region "Read Contact by Reference"
    ''' <summary>
    ''' A fresh Contact is filled from the row whose Reference matches; without a Try block,
    ''' database exceptions reach the caller.
    ''' </summary>
    Public Async Function ReadContactAsync(reference As Integer, silentMode As Boolean) As Task(Of Contact)
        Dim contact As Contact = Nothing

        Using Command As New SqlCommand("SELECT * FROM [Contacts] WHERE [Reference] = @Reference")
            Command.Parameters.AddWithValue("@Reference", reference.ToString)
            ' The new object is thrown away when the fill does not succeed, so callers never
            ' receive a half-filled contact.
            contact = New Contact
            If Await FillContactFromSqlCommandAsync(Command, contact, silentMode) Then
                ' Successful, keep the contact
            Else
                ' Not successful, nothing
                contact = Nothing
            End If
        End Using

        Return contact
    End Function
#End Region

#Region "Read Contact by Reference, into an existing Contact object"
    Public Async Function ReadContactIntoContactAsync(reference As Integer, contactBase As Contact, silentMode As Boolean) As Task(Of Boolean)
        ' A zero reference or a missing target object returns False before any query is built.
        If reference = 0 = True Or contactBase Is Nothing = True Then Return False

        Using Command As New SqlCommand("SELECT * FROM [Contacts] WHERE [Reference] = @Reference")
            Command.Parameters.AddWithValue("@Reference", reference.ToString)
            ' The caller's object is filled in place, so on False it may already hold changes from
            ' the attempt.
            If Await FillContactFromSqlCommandAsync(Command, contactBase, silentMode) Then
                Return True
            Else
                Return False
            End If
        End Using

    End Function
#End Region

#Region "Read Contact by BrUserId"
    ''' <summary>
    ''' Unlike the other reads, errors are caught and returned inside the ObjectResult rather than
    ''' thrown.
    ''' </summary>
    Public Async Function ReadContactByBrUserIdAsync(brUserId As Integer) As Task(Of ObjectResult(Of Contact))

        Try
            Using Command As New SqlCommand("SELECT * FROM [Contacts] WHERE [BrUserId] = @BrUserId")
                Command.Parameters.AddWithValue("@BrUserId", brUserId)
                Dim contact As Contact = New Contact
                ' Silent mode is forced on here because errors are reported through the result
                ' instead.
                If Await FillContactFromSqlCommandAsync(Command, contact, True) Then
                    Return New ObjectResult(Of Contact)(contact)
                Else
                    ' A failed fill gives a result with no contact and no error text, which
                    ' separates "not found" from the error result below.
                    Return New ObjectResult(Of Contact)
                End If
            End Using

        Catch exBr As Exception
            ' ReportError builds the error text that travels back to the caller together with the
            ' exception.
            Dim errorText As String = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactFromDatabaseErrorText, exBr, True, False)
            Return New ObjectResult(Of Contact)(errorText, exBr)

        End Try

    End Function
#End Region

#Region "Read Contact by Globally Unique Identifier (GUID)"
    ''' <summary>
    ''' The GUID is passed as its string form to match against the [GUID] column.
    ''' </summary>
    Public Async Function ReadContactAsync(contactGuid As Guid, silentMode As Boolean) As Task(Of Contact)
        Dim contact As Contact = Nothing

        Using Command As New SqlCommand("SELECT * FROM [Contacts] WHERE [GUID] = @Guid")
            Command.Parameters.AddWithValue("@Guid", contactGuid.ToString)
            contact = New Contact
            If Await FillContactFromSqlCommandAsync(Command, contact, silentMode) Then
                ' Successful, keep the contact
            Else
                ' Not successful, nothing
                contact = Nothing
            End If
        End Using

        Return contact
    End Function
#End Region

#Region "Read Contact by Login Name or E-mail Address"
    Public Async Function ReadContactAsync(loginName As String, silentMode As Boolean) As Task(Of Contact)

        ' A blank login name returns Nothing at once, with no database call.
        If String.IsNullOrWhiteSpace(loginName) Then Return Nothing

        Dim contact As Contact = Nothing
        Dim sql As String = "SELECT * FROM [Contacts] WHERE [LoginName] = @LoginName"
        ' The e-mail clause is added only when the setting allows it and "@" appears after the
        ' first character, e.g. "ann@site" (index 3) qualifies but "@site" (index 0) does not.
        If loginName.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) > 0 AndAlso Me.DirectorySettings.AllowLoginViaEmailAddress Then sql &= " OR ([Email1]>'' AND [Email1]=@LoginName)"

        Using Command As New SqlCommand(sql)
            ' The one parameter serves both the LoginName test and the Email1 test.
            Command.Parameters.AddWithValue("@LoginName", loginName)
            contact = New Contact
            If Await FillContactFromSqlCommandAsync(Command, contact, silentMode) Then
                ' Successful, keep the contact
            Else
                ' Not successful, nothing
                contact = Nothing
            End If
        End Using

        Return contact
    End Function
#End Region

#Region "Read Contact for Display"
    ''' <summary>
    ''' The same lookup by Reference as ReadContactAsync, but the result is wrapped in a view model
    ''' that holds this database instance, so it can reach back to the database later.
    ''' </summary>
    Public Async Function ReadContactDisplayAsync(reference As Integer, silentMode As Boolean) As Task(Of ContactViewModel)

        Using Command As New SqlCommand("SELECT * FROM [Contacts] WHERE [Reference] = @Reference")
            Command.Parameters.AddWithValue("@Reference", reference.ToString)
            Dim contact As Contact = New Contact
            If Await FillContactFromSqlCommandAsync(Command, contact, silentMode) Then
                ' Successful, keep the contact
                Return New ContactViewModel(contact) With {
                    .DirectoryDatabase = Me
                }
            Else
                ' Not successful, nothing
                Return Nothing
            End If
        End Using

    End Function
#End Region

End Class

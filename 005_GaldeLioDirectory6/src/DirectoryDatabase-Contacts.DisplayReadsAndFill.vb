' Loads one contact row from the Contacts table into a view model that holds a reference back to
' this database. Each public lookup builds a parameterized query, one by GUID and one by login
' name (optionally also matching the first email address). Both pass the query to a shared private
' filler that opens a connection, reads only the first row, maps its columns onto a Contact and
' loads permissions when the contact has a login name. Either lookup returns Nothing when no row
' matched or the read failed, because the filler logs exceptions and reports False instead of
' throwing.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports System.Data.Common

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged


    Public Async Function ReadContactDisplayAsync(guid As Guid, silentMode As Boolean) As Task(Of ContactViewModel)
        Using cmd = New SqlCommand("SELECT * FROM [Contacts] WHERE [GUID] = @Guid")
            ' The GUID is sent as its string form and compared against the [GUID] column by SQL
            ' Server.
            cmd.Parameters.AddWithValue("@Guid", guid.ToString())
            Dim item = New Contact()
            ' The contact is only wrapped when the filler returns True, and DirectoryDatabase is
            ' set to this instance; otherwise Nothing is returned.
            If Await FillContactFromSqlCommandAsync(cmd, item, silentMode) Then
                Dim contactVm = New ContactViewModel(item) With
                        {.DirectoryDatabase = Me}
                Return contactVm
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Async Function ReadContactDisplayAsync(loginName As String, silentMode As Boolean) As Task(Of ContactViewModel)
        Dim cmdText = "SELECT * FROM [Contacts] WHERE [LoginName] = @LoginName"

        If loginName.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) > 0 AndAlso DirectorySettings.AllowLoginViaEmailAddress Then
            ' The same parameter feeds both tests, and rows with an empty or NULL Email1 are
            ' excluded. With no ORDER BY, when both a login name and an email match, whichever row
            ' the reader returns first is used.
            cmdText &= " OR ([Email1]>'' AND [Email1]=@LoginName)"
        End If

        Using cmd = New SqlCommand(cmdText)
            cmd.Parameters.AddWithValue("@LoginName", loginName)
            Dim item = New Contact()
            If Await FillContactFromSqlCommandAsync(cmd, item, silentMode) Then
                Return New ContactViewModel(item) With {.DirectoryDatabase = Me}
            Else
                Return Nothing
            End If
        End Using
    End Function

    ''' <summary>
    ''' Fills item in place and returns True only when a row was read and mapped. Null arguments, an
    ''' empty result and any exception all return False.
    ''' </summary>
    Private Async Function FillContactFromSqlCommandAsync(cmd As SqlCommand, item As Contact, silentMode As Boolean) As Task(Of Boolean)
        ' The early returns before the Try call ExitMethod2 themselves, since only the Finally
        ' below pairs the exit for later paths.
        ___BRDebug.EnterMethod2(DebugMode.Database, "")
        If item Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "contact is null.")
            Return False
        End If
        If cmd Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Sql command is null.")
            Return False
        End If

        Try
            Using conn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' The caller owns and disposes the command, while the connection assigned here is
                ' disposed when this Using ends.
                cmd.Connection = conn

                Using r = Await cmd.ExecuteReaderAsync()

                    If Await r.ReadAsync() Then
                        With item
                            ' Reference and GUID are assigned without a DBNull guard, unlike the
                            ' text columns, which append "" so that a NULL becomes an empty
                            ' string.
                            .Reference = r("Reference")
                            .GUID = Guid.Parse(r("GUID"))
                            .ExternalReference = r("ExternalReference") & ""
                            .Name = r("Name") & ""
                            .CompanyName = r("Company") & ""
                            .JobTitle = r("JobTitle") & ""
                            If Not IsDBNull(r("Category")) Then .Category = r("Category")

                            .Telephone1 = r("PhoneNumber1") & ""
                            .Telephone2 = r("PhoneNumber2") & ""
                            .Fax = r("FaxNumber") & ""
                            .Mobile = r("MobileNumber") & ""

                            .Email1 = r("Email1") & ""
                            .Email2 = r("Email2") & ""
                            .Email3 = r("Email3") & ""

                            .Address = r("Address") & ""


                            .StreamUrl = SafeItem(r, "StreamUrl", "")

                            .VoiceSettings = SafeItem(r, "VoiceSettings", "")


                            ' A NULL PersonalToContact becomes 0.
                            .PersonalToContact = If(IsDBNull(r("PersonalToContact")), 0, r("PersonalToContact"))


                            .Notes = r("Notes") & ""


                            ' SpecifyKind only labels the stored value as UTC without shifting it,
                            ' unlike AccessEndDate below, which is converted with ToUniversalTime.
                            .CreateDateUtc = DateTime.SpecifyKind(SafeItem(Of DateTime)(r, "Created", Nothing), DateTimeKind.Utc)
                            .LastModifiedDateUtc = DateTime.SpecifyKind(SafeItem(Of DateTime)(r, "LastModified", Nothing), DateTimeKind.Utc)


                            .ItemStatus = SafeItem(r, "Status", DirectoryItemStatusFlags.Normal)


                            .EditHistory = r("EditHistory") & ""

                            .LoginName = r("LoginName") & ""
                            .PasswordMd5 = r("Password") & ""
                            .BrPassword = SafeItem(r, "BrPassword", "")
                            ' Only whether an OTP key exists is kept on the contact, not the key
                            ' itself.
                            .HasOTPKey = Not String.IsNullOrWhiteSpace(SafeItem(r, "OTPKey", Nothing))
                            .BrUserId = SafeItem(r, "BrUserId", 0)
                            .UseADAccountName = SafeItem(r, "UseADAccountName", False)
                            .ADAccountName = SafeItem(r, "ADAccountName", Nothing)
                            ' Login ability is derived from a non-blank LoginName rather than read
                            ' from a column.
                            .AllowLogin = Not String.IsNullOrWhiteSpace(.LoginName)
                            Dim flags As Contact.LoginFlagsEnum
                            ' Each login option is tested as a bit within the parsed flags value,
                            ' and if parsing fails every option falls back to False.
                            If [Enum].TryParse(Val(r("LoginFlags")), flags) Then
                                .LoginDisabled = (flags And Contact.LoginFlagsEnum.Disabled) = Contact.LoginFlagsEnum.Disabled
                                .LoginCanChangePassword = (flags And Contact.LoginFlagsEnum.CanChangePassword) = Contact.LoginFlagsEnum.CanChangePassword
                                .LoginMustChangePassword = (flags And Contact.LoginFlagsEnum.MustChangePassword) = Contact.LoginFlagsEnum.MustChangePassword
                                .LoginAllowAutoLogin = (flags And Contact.LoginFlagsEnum.AllowAutoLogin) = Contact.LoginFlagsEnum.AllowAutoLogin
                                .LoginDisableMFA = (flags And Contact.LoginFlagsEnum.DisableMFA) = Contact.LoginFlagsEnum.DisableMFA

                            Else
                                .LoginDisabled = False
                                .LoginCanChangePassword = False
                                .LoginMustChangePassword = False
                                .LoginAllowAutoLogin = False
                                .LoginDisableMFA = False
                            End If
                            If Not IsDBNull(r("AccessEndDate")) Then
                                Dim dt = SafeItem(Of DateTime)(r, "AccessEndDate", Nothing)
                                ' Dates in 1900 or earlier are treated as no end date, so a stored
                                ' 1900-01-01 leaves AccessEndUtc unset.
                                If dt.Year > 1900 Then .AccessEndUtc = dt.ToUniversalTime
                            End If

                            ' NULL columns default to security group 1, using group defaults, and
                            ' not a software account.
                            .SecurityGroup = If(IsDBNull(r("SecurityGroup")), 1, r("SecurityGroup"))
                            .UseSecurityGroupDefaults = If(IsDBNull(r("UseSecurityGroupDefaults")), True, r("UseSecurityGroupDefaults"))
                            .IsSoftwareAccount = If(IsDBNull(r("SoftwareAccount")), False, r("SoftwareAccount"))

                            ' Only get Permissions if account allows login
                            If .AllowLogin Then
                                ' Permissions are awaited while the reader is still open and
                                ' before the LDAP and Mixcloud fields are mapped.
                                Await ReadPermissionsForContactAsync(item, silentMode)
                            End If

                            .UseLDAPAuth = SafeItem(r, "UseLDAPAuth", False)
                            .LDAPUsername = SafeItem(r, "LDAPUsername", "")


                            .MixcloudAccount = SafeItem(r, "MixcloudAccount", "")

                        End With
                        ' Cleared after every assignment so the freshly loaded contact starts as
                        ' unedited.
                        item.IsEdited = False

                        Return True
                    End If

                End Using
            End Using
        Catch ex As Exception
            ' The exception is logged and False is returned, while the Finally still records the
            ' method exit.
            ___BRDebug.AppendException(___BRDebug.DebugMode, ex)

            Return False
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "")
        End Try
        ' Reached when the query returned no rows.
        Return False
    End Function

End Class

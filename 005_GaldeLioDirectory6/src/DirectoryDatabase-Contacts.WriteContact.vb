Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.APIShared
Imports GaldeLio.Common6.DirectoryCommon

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    Public Async Function WriteContactAsync(theContact As Contact, params As WriteParams) As Task(Of BooleanResult)

        EnterMethod2()
        If params Is Nothing Then
            params = New WriteParams()
        End If

        If theContact Is Nothing Then
            ExitMethod2(, "Null Contact")
            Return New BooleanResult With {.FailMessage = My.Resources.DirectoryStringResources.CannotSaveNullContactErrorText}
        Else
            If theContact.IsSystemAccount Then
                ExitMethod2(, "System account")
                Return New BooleanResult With {.FailMessage = My.Resources.DirectoryStringResources.CannotSaveContactSystemAccountErrorText}
            End If
        End If

        Append($"Writing contact '{theContact.Name}' to db")

        Dim result As Boolean = True

        Dim writeTime As DateTime = DateTime.UtcNow
        Dim isNew As Boolean = theContact.Reference = 0
        If String.IsNullOrWhiteSpace(theContact.Name) Then
            theContact.Name = My.Resources.Directory6UIStringResources.UntitledContactText
        End If

        If String.IsNullOrWhiteSpace(theContact.GUID.ToString) Then
            theContact.GUID = Guid.NewGuid

        End If

        Try

            Using Conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, params.SilentMode)

                If Conn Is Nothing Then
                    ExitMethod2(, "No connection")
                    Return New BooleanResult With {.FailMessage = My.Resources.DirectoryStringResources.NewConnectionCouldNotBeCreatedErrorText}
                End If

                ' Check if any other contact has this email address (Skip if blank)
                If theContact.Email1 > "" AndAlso DirectorySettings.PrimaryEmailAddressesMustBeUnique Then
                    Dim EmailSQL As String = "SELECT COUNT([Reference]) FROM [Contacts] WHERE [Email1] = @Email1 AND [Reference] <> @Ref"

                    Using cmd As SqlCommand = New SqlCommand(EmailSQL, Conn)

                        cmd.Parameters.AddWithValue("@Email1", theContact.Email1)
                        cmd.Parameters.AddWithValue("@Ref", theContact.Reference)
                        Dim DupeCount As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)

                        If DupeCount > 0 Then
                            ExitMethod2(, "Duplicate email address")
                            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DirectoryStringResources.ContactEmailInUseErrorText, theContact.Email1)}
                        End If
                    End Using
                End If

                If Not theContact.AllowLogin Then theContact.LoginName = Nothing

                ' Check if login name is already used
                If Not String.IsNullOrWhiteSpace(theContact.LoginName) Then
                    Dim LoginSQL As String = "SELECT COUNT([Reference]) FROM [Contacts] WHERE [LoginName] = @LoginName AND [Reference] <> @Ref"

                    Using cmd As SqlCommand = New SqlCommand(LoginSQL, Conn)
                        cmd.Parameters.AddWithValue("@LoginName", theContact.LoginName)
                        cmd.Parameters.AddWithValue("@Ref", theContact.Reference)
                        Dim DupeCount As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)

                        If DupeCount > 0 Then
                            ExitMethod2(, "Duplicate login name")
                            Return New BooleanResult With {.FailMessage = My.Resources.DirectoryStringResources.ConectLoginNameInUseErrorText}
                        End If
                    End Using
                End If

                Dim SQL As String
                If theContact.Reference = 0 Then
                    SQL = "INSERT INTO [Contacts] (GUID,ExternalReference,Category,Name,Company,JobTitle,PhoneNumber1,PhoneNumber2,MobileNumber,"
                    SQL += "FaxNumber,PhoneNumberKey,Email1,Email2,Email3,Address,StreamUrl,VoiceSettings,Notes,LoginName,Password,BrUserId,BrPassword,UseADAccountName,ADAccountName,SecurityGroup,UseSecurityGroupDefaults,"
                    SQL += "SoftwareAccount,Created,LastModified,AccessEndDate,LastNetworkName,Website1, Website2,"
                    SQL += "PersonalToContact,LoginFlags,Status,EditHistory,UseLDAPAuth,LDAPUsername,MixcloudAccount) "
                    SQL += "VALUES (@GUID,@ExternalReference,@Category,@Name,@Company,@JobTitle,@PhoneNumber1,@PhoneNumber2,@MobileNumber,"
                    SQL += "@FaxNumber,@PhoneNumberKey,@Email1,@Email2,@Email3,@Address,@StreamUrl,@VoiceSettings,@Notes,@LoginName,@Password,@BrUserId,@BrPassword,@UseADAccountName,@ADAccountName,@SecurityGroup,@UseSecurityGroupDefaults,"
                    SQL += "@SoftwareAccount,@Created,@LastModified,@AccessEndDate,@LastNetworkName,@Website1, @Website2,"
                    SQL += "@PersonalToContact,@LoginFlags,@Status,@EditHistory,@UseLDAPAuth,@LDAPUsername,@MixcloudAccount)"
                Else
                    SQL = "UPDATE [Contacts] SET "
                    SQL += "GUID = @GUID,"
                    SQL += "ExternalReference = @ExternalReference,"
                    SQL += "Category = @Category,"
                    SQL += "Name = @Name,"
                    SQL += "Company = @Company,"
                    SQL += "JobTitle = @JobTitle,"
                    SQL += "PhoneNumber1 = @PhoneNumber1,"
                    SQL += "PhoneNumber2 = @PhoneNumber2,"
                    SQL += "MobileNumber = @MobileNumber,"
                    SQL += "FaxNumber = @FaxNumber,"
                    SQL += "PhoneNumberKey = @PhoneNumberKey,"
                    SQL += "Email1 = @Email1,"
                    SQL += "Email2 = @Email2,"
                    SQL += "Email3 = @Email3,"
                    SQL += "Address = @Address,"
                    SQL += "StreamUrl = @StreamUrl,"
                    SQL += "VoiceSettings = @VoiceSettings,"
                    SQL += "Notes = @Notes,"
                    SQL += "LoginName = @LoginName,"
                    SQL += "Password = @Password,"
                    SQL += "BrUserId=@BrUserId,"
                    SQL += "BrPassword = @BrPassword,"
                    SQL += "UseADAccountName=@UseADAccountName,"
                    SQL += "ADAccountName=@ADAccountName,"
                    SQL += "SecurityGroup = @SecurityGroup,"
                    SQL += "UseSecurityGroupDefaults = @UseSecurityGroupDefaults,"
                    SQL += "SoftwareAccount = @SoftwareAccount,"
                    SQL += "LastModified = @LastModified,"
                    SQL += "AccessEndDate = @AccessEndDate,"
                    SQL += "LastNetworkName = @LastNetworkName,"
                    SQL += "PersonalToContact = @PersonalToContact,"
                    SQL += "LoginFlags = @LoginFlags,"
                    SQL += "Status = @Status,"
                    SQL += "EditHistory = @EditHistory, "
                    SQL += "Website1 = @Website1, "
                    SQL += "Website2 = @Website2, "
                    SQL += "UseLDAPAuth = @UseLDAPAuth, "
                    SQL += "LDAPUsername = @LDAPUsername, "
                    SQL += "MixcloudAccount = @MixcloudAccount"
                    SQL += " WHERE [Reference] = @Reference"
                End If

                Using cmd As SqlCommand = New SqlCommand(SQL, Conn)
                    With cmd.Parameters
                        .AddWithValue("@GUID", theContact.GUID.ToString().ToUpper())
                        .AddWithValue("@ExternalReference", theContact.ExternalReference)
                        .AddWithValue("@Category", theContact.Category)
                        .AddWithValue("@Name", theContact.Name)
                        .AddWithValue("@Company", theContact.CompanyName)
                        .AddWithValue("@JobTitle", theContact.JobTitle)
                        .AddWithValue("@PhoneNumber1", theContact.Telephone1)
                        .AddWithValue("@PhoneNumber2", theContact.Telephone2)
                        .AddWithValue("@MobileNumber", theContact.Mobile)
                        .AddWithValue("@FaxNumber", theContact.Fax)
                        .AddWithValue("@PhoneNumberKey", theContact.TelephoneNumberKey)
                        .AddWithValue("@Email1", If(theContact.Email1, ""))
                        .AddWithValue("@Email2", If(theContact.Email2, ""))
                        .AddWithValue("@Email3", If(theContact.Email3, ""))
                        .AddWithValue("@Address", theContact.Address)
                        .AddWithValue("@StreamUrl", If(Not String.IsNullOrWhiteSpace(theContact.StreamUrl), theContact.StreamUrl, DBNull.Value))
                        .AddWithValue("@VoiceSettings", If(Not String.IsNullOrWhiteSpace(theContact.VoiceSettings), theContact.VoiceSettings, DBNull.Value))
                        .AddWithValue("@Notes", theContact.Notes)
                        .AddWithValue("@LoginName", If(theContact.LoginName, ""))
                        .AddWithValue("@Password", If(theContact.PasswordMd5, ""))
                        .AddWithValue("@BrUserId", theContact.BrUserId)
                        .AddWithValue("@BrPassword", If(theContact.BrPassword, ""))
                        .AddWithValue("@UseADAccountName", theContact.UseADAccountName)
                        .AddWithValue("@ADAccountName", If(Not String.IsNullOrWhiteSpace(theContact.ADAccountName), theContact.ADAccountName.Trim, DBNull.Value))
                        .AddWithValue("@UseLDAPAuth", theContact.UseLDAPAuth)
                        .AddWithValue("@LDAPUsername", If(Not String.IsNullOrWhiteSpace(theContact.LDAPUsername), theContact.LDAPUsername.Trim, DBNull.Value))
                        .AddWithValue("@SecurityGroup", theContact.SecurityGroup)
                        .AddWithValue("@UseSecurityGroupDefaults", theContact.UseSecurityGroupDefaults)
                        .AddWithValue("@SoftwareAccount", theContact.IsSoftwareAccount)
                        If theContact.Reference = 0 Then
                            theContact.CreateDateUtc = writeTime
                            .AddWithValue("@Created", theContact.CreateDateUtc)
                        End If
                        If params.PreserveLastModifiedDate = False Then
                            theContact.LastModifiedDateUtc = writeTime
                        End If
                        .AddWithValue("@LastModified", theContact.LastModifiedDateUtc)
                        If theContact.AccessEndUtc > Date.MinValue Then
                            .AddWithValue("@AccessEndDate", theContact.AccessEndUtc)
                        Else
                            .AddWithValue("@AccessEndDate", DBNull.Value)
                        End If
                        .AddWithValue("@LastNetworkName", My.Computer.Name)
                        .AddWithValue("@PersonalToContact", theContact.PersonalToContact)

                        Dim cflags As Contact.LoginFlagsEnum = Contact.LoginFlagsEnum.Empty
                        If theContact.LoginDisabled Then cflags += Contact.LoginFlagsEnum.LoginDisabled
                        If theContact.LoginAllowAutoLogin Then cflags += Contact.LoginFlagsEnum.AllowAutoLogin
                        If theContact.LoginDisableMFA Then cflags += Contact.LoginFlagsEnum.DisableMFA
                        If theContact.LoginCanChangePassword Then cflags += Contact.LoginFlagsEnum.CanChangePassword
                        If theContact.LoginMustChangePassword Then cflags += Contact.LoginFlagsEnum.MustChangePassword

                        .AddWithValue("@LoginFlags", cflags)
                        .AddWithValue("@Status", theContact.ItemStatus)
                        .AddWithValue("@EditHistory", String.Format("{0}{1}{2}", theContact.EditHistory, DirectoryShared.CreateEditHistoryText(), Environment.NewLine))
                        .AddWithValue("@Website1", theContact.Website1)
                        .AddWithValue("@Website2", theContact.Website2)
                        .AddWithValue("@MixcloudAccount", If(theContact.MixcloudAccount, ""))
                        If theContact.Reference <> 0 Then
                            .AddWithValue("@Reference", theContact.Reference)
                        End If
                    End With

                    Dim RecordCount As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 8, 250)
                    result = (RecordCount <> 0)
                End Using


                If result AndAlso theContact.Reference = 0 Then
                    Dim RefSQL As String = "SELECT [reference] FROM [Contacts] WHERE GUID = @Guid"
                    Using RefCmd As SqlCommand = New SqlCommand(RefSQL, Conn)
                        RefCmd.Parameters.AddWithValue("@Guid", theContact.GUID.ToString)
                        Dim NewKey As Object = Await RefCmd.ExecuteScalarAsync
                        theContact.Reference = CInt(NewKey)

                    End Using
                End If

                ' Write contact permissions
                If result Then

                    Await WriteContactPermissionsAsync(theContact, params.SilentMode)

                End If

                If result Then
                    theContact.IsEdited = False
                    RaiseEvent ContactSaved(Me, EventArgs.Empty)
                End If


            End Using

        Catch ex As Exception
            Dim msg As String = ReportError(Nothing, My.Resources.DirectoryStringResources.WritingContactErrorText, ex, params.SilentMode, False)
            Return New BooleanResult(msg, ex)
        End Try
        If result Then

            ' Record event
            Dim newEvent As New EventItem(201, If((isNew), 6, 7)) With {
                .Notes = theContact.ToString(),
                .Status = DirectoryEventStatusEnum.Success,
                .IsSystemEvent = False
            }

            If _CurrentUser IsNot Nothing Then
                newEvent.ContactReference = _CurrentUser.Reference
            End If

            Await AddEventAsync(newEvent)

            If isNew Then
                MetricsWatcher.TrackEvent("ContactCreated")
            Else
                MetricsWatcher.TrackEvent("ContactEdited")
            End If
        End If

        ExitMethod2(, String.Format("{0}", result.ToString))
        Return New BooleanResult(result)
    End Function


End Class

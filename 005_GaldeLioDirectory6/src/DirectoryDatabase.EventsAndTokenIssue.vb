' Declares the directory database's event delegates and enums, and lets callers issue and delete
' per-user security tokens stored in the UserSecurityTokens table. Issuing reads the contact and
' checks that it may log in. It then builds either a random standard token or a bearer token,
' inserts the row, and reads it back by token value, so the caller receives the stored record.
' Deleting removes rows by token text. Both methods report failure through their result objects
' rather than throwing. Each outcome also writes a security event through AddEventAsync, which is
' started but never awaited.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Transactions
Imports System.Security.Principal
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices
Imports System.IO
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Imports GaldeLio.Directory6.My.Resources

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Events"

    ''' <summary>
    ''' Handler signatures for the directory's contact and open/close notifications; only
    ''' ContactDeleted carries DirectoryEventArgs, the rest take plain EventArgs.
    ''' </summary>
    Public Delegate Sub ContactCategoriesChangedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ContactDeletedEventHandler(sender As Object, e As DirectoryEventArgs)
    Public Delegate Sub ContactLoginEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ContactLogoutEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ContactRequestLoginEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ContactRequestLogoutEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ContactSavedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub DirectoryClosedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub DirectoryOpenedEventHandler(sender As Object, e As EventArgs)

    Public Enum EventTypeFilterEnum
        AllEvents
        NormalEvents
        SystemEvents
    End Enum

    Public Enum AutoCreateEnum
        Never
        ''' <summary>
        ''' Marked obsolete with the error flag, so any code that names Prompt fails to compile and
        ''' callers must choose Never or Always.
        ''' </summary>
        <Obsolete("Must use Never or Always", True)> Prompt
        Always
    End Enum

    ''' <summary>
    ''' The Description attributes give readable text for the event log; the three token events have
    ''' none.
    ''' </summary>
    Public Enum DirectoryDatabaseEventsEnum
        <Description("Directory Opened")> DirectoryOpened = 1
        <Description("Directory Closed")> DirectoryClosed = 2
        <Description("User Login")> UserLogin = 3
        <Description("User Logout")> UserLogout = 4
        <Description("Password Changed")> UserPasswordChanged = 5
        <Description("Contact Added")> ContactAdded = 6
        <Description("Contact Edited")> ContactEdited = 7
        <Description("Contact Deleted")> ContactDeleted = 8
        <Description("Login failed")> LoginFailed = 9
        <Description("Application Opened")> ApplicationOpened = 10
        <Description("Application Closing")> ApplicationClosing = 11
        <Description("Information")> Information = 12
        <Description("Contact Restored")> ContactRestored = 13
        ''' <summary>
        ''' Token events take their own number range, apart from the 1 to 13 block above.
        ''' </summary>
        UserSecurityTokenIssued = 101
        UserSecurityTokenRevoked = 108
        UserSecurityTokenDeleted = 109
    End Enum

    Public Enum LoadSettingsResultEnum
        Success = -1
        NoSettingsFound = 0
        LocationError = 1
    End Enum


#End Region 'Events

#Region "Security Token Management"

    ''' <summary>
    ''' Issues a security token to a user
    ''' </summary>
    ''' <returns>ObjectResult(Of UserSecurityToken)</returns>
    Public Async Function IssueUserSecurityTokenAsync(params As IssueUserSecurityTokenParams) As Task(Of ObjectResult(Of UserSecurityToken))
        ___BRDebug.EnterMethod2("")

        ' ExitMethod2 returns the message passed to it, so the debug exit and the fail message
        ' come from one call.
        If params Is Nothing Then Return New ObjectResult(Of UserSecurityToken) With {.FailMessage = ___BRDebug.ExitMethod2(DirectoryStringResources.NoParamsErrorText)}

        Dim result As Contact = Await ReadContactAsync(params.UserGuid, True)

        Dim existingContact As Contact = result

        ' Token issue requires an existing contact; an unknown UserGuid fails here before any
        ' token is built.
        If existingContact Is Nothing Then Return New ObjectResult(Of UserSecurityToken) With {.FailMessage = ___BRDebug.ExitMethod2(DirectoryStringResources.ContactNotFoundErrorText)}

        Try
            'Check if we're allowed to log this user in - we are just saving a user not logging them in so should still
            'be able to save these details if remote access is locked down
            CheckContactCanLogin(existingContact, True)
        Catch ex As Exception
            ___BRDebug.ExitMethod2("")
            Return New ObjectResult(Of UserSecurityToken)(ex)
        End Try

        'Set defaults
        If String.IsNullOrWhiteSpace(params.TokenName) Then params.TokenName = $"{params.TokenType.ToString()}"

        ' Expiry is measured from issue time, so a ValidFor of one hour gives an ExpiresUtc about
        ' an hour after IssuedUtc. The two separate UtcNow reads can differ slightly.
        Dim t As New UserSecurityToken With {.IssuedUtc = DateTime.UtcNow, .ExpiresUtc = DateTime.UtcNow.Add(params.ValidFor), .Name = params.TokenName, .UserGuid = params.UserGuid, .Status = TokenStatusEnum.Ok}

        Select Case params.TokenType
            Case UserSecurityTokenTypeEnum.Standard
                t.Token = DirectoryMethods.GenerateToken(STANDARD_TOKEN_LENGTH)
            Case UserSecurityTokenTypeEnum.Jwt
                ' The JWT is given the same ExpiresUtc as the database row, so the token's own
                ' expiry matches the stored record.
                t.Token = DirectoryMethods.GenerateBearerToken(existingContact.GetSecurityTokenDescriptor(), t.ExpiresUtc)
        End Select

        Try

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Using cmd As New SqlCommand("INSERT INTO [dbo].[UserSecurityTokens]
           ([UserGuid],[Name],[Token],[TokenMD5],[Status],[IssuedUtc],[ExpiresUtc],[Data])
VALUES
           (@UserGuid, @Name, @Token, @TokenMD5, @Status, @IssuedUtc, @ExpiresUtc, @Data)", connection)
                    cmd.Parameters.AddWithValue("@UserGuid", t.UserGuid.ToString())
                    cmd.Parameters.AddWithValue("@Name", t.Name)
                    cmd.Parameters.AddWithValue("@Token", t.Token)
                    ' The token hash is stored alongside the raw token value.
                    cmd.Parameters.AddWithValue("@TokenMD5", t.GetTokenMD5())
                    cmd.Parameters.AddWithValue("@Status", t.Status)
                    cmd.Parameters.AddWithValue("@IssuedUtc", t.IssuedUtc)
                    cmd.Parameters.AddWithValue("@ExpiresUtc", t.ExpiresUtc)

                    ' Empty or whitespace Data is stored as SQL NULL. The CType to Object gives
                    ' the If operator a common type for DBNull and String.
                    cmd.Parameters.AddWithValue("@Data", If(String.IsNullOrWhiteSpace(t.Data), CType(DBNull.Value, Object), t.Data))

                    Dim outcome = Await cmd.ExecuteNonQueryAsync()

                    ' An insert that affects no rows is logged as a failed issue and returned as a
                    ' failure, without throwing.
                    If outcome = 0 Then
                        Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenIssued, String.Format(DirectoryStringResources.IssueSecurityTokenFailedText, params.IssuedByLoginName), DirectoryEventStatusEnum.Failed))
                        Return New ObjectResult(Of UserSecurityToken) With {.FailMessage = ___BRDebug.ExitMethod2("Failed to write to the database")}
                    End If


                    ' The success event records who issued the token, taken from
                    ' IssuedByLoginName.
                    Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenIssued, String.Format(DirectoryStringResources.IssuedByLoginNameText, params.IssuedByLoginName), DirectoryEventStatusEnum.Success))

                    ' Reading the new row back by its token value returns the stored record,
                    ' including fields such as Reference, rather than the in-memory object built
                    ' above.
                    Dim newToken As ObjectResult(Of UserValidatedByToken) = Await ReadUserByValidTokenAsync(t.Token, True, False)

                    ___BRDebug.ExitMethod2($"Token: {newToken?.Result?.UserSecurityToken?.Reference}")
                    ' If the read-back yields nothing, the null-conditional chain passes Nothing
                    ' into the result instead of throwing.
                    Return New ObjectResult(Of UserSecurityToken)(newToken?.Result?.UserSecurityToken)
                End Using 'cmd
            End Using 'connection

        Catch ex As Exception
            ' Any database or read-back exception is logged as a failed issue with its message,
            ' then reported and wrapped in the returned result.
            Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenIssued, String.Format(DirectoryStringResources.IssuedByFailedText, params.IssuedByLoginName, ex.Message), DirectoryEventStatusEnum.Failed))
            Dim es = ___BRDebug.ReportError(Nothing, DirectoryStringResources.IssuingNewSecurityTokenErrorText, ex, True, False)
            ___BRDebug.ExitMethod2("")
            Return New ObjectResult(Of UserSecurityToken)(es, ex)
        End Try

    End Function

    ''' <summary>
    ''' Deletes a security token of a user
    ''' </summary>
    ''' <returns>BooleanResult</returns>
    Public Async Function DeleteUserSecurityTokenAsync(params As DeleteTokenParams) As Task(Of BooleanResult)
        ' Mirrors the issue method. Deletion is keyed only on the token text, so the caller must
        ' already hold the token string.
        ___BRDebug.EnterMethod2("")

        'Check incoming parameters
        If params Is Nothing Then Return New BooleanResult With {.FailMessage = ___BRDebug.ExitMethod2(DirectoryStringResources.NoParamsErrorText)}


        Try

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                ' Every row whose Token matches is removed, whichever user it belongs to.
                Using cmd As New SqlCommand("DELETE FROM [dbo].[UserSecurityTokens] WHERE Token=@Token", connection)
                    cmd.Parameters.AddWithValue("@Token", params.Token)

                    Dim outcome = Await cmd.ExecuteNonQueryAsync()

                    ' Zero rows affected means no token matched, and this is logged and returned
                    ' as a failure. Any count of one or more counts as success.
                    If outcome = 0 Then
                        Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenDeleted, String.Format(DirectoryStringResources.DeleteSecurityTokenFailedText, params.DeletedByLoginName), DirectoryEventStatusEnum.Failed))
                        Return New BooleanResult With {.FailMessage = ___BRDebug.ExitMethod2("Failed to write to the database")}
                    End If

                    Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenDeleted, String.Format(DirectoryStringResources.DeletedByText, params.DeletedByLoginName), DirectoryEventStatusEnum.Success))

                    ___BRDebug.ExitMethod2("Success")
                    Return BooleanResult.TrueResult()

                End Using 'cmd
            End Using 'connection

        Catch ex As Exception
            ' Exceptions are logged as a failed deletion with their message and returned inside
            ' the BooleanResult instead of being rethrown.
            Call AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenDeleted, String.Format(DirectoryStringResources.DeleteUserSecurityTokenErrorText, params.DeletedByLoginName, ex.Message), DirectoryEventStatusEnum.Failed))
            Dim es = ___BRDebug.ReportError(Nothing, DirectoryStringResources.DeletingNewSecurityTokenErrorText, ex, True, False)
            ___BRDebug.ExitMethod2("")
            Return New BooleanResult(es, ex)
        End Try

    End Function


#End Region

End Class

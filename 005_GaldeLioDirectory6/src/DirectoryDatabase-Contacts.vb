' Revokes user security tokens and stores a contact's permissions in the SQL Server directory
' database. Token revocation sets the matching token row's status to revoked and logs a security
' event for the outcome. It returns a BooleanResult and does not throw. Writing permissions first
' syncs the contact's directory permissions into its PermissionsCollection. An empty collection
' clears every stored row for the contact, otherwise the internal method deletes rows that are no
' longer personal and upserts the rest inside one read-committed transaction scope. Permission
' errors are appended to the log and rethrown to the caller.
Imports System.ComponentModel
Imports System.Transactions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DBHelpers
Imports GaldeLio.Directory6.My.Resources
Imports System.Data.SqlClient
Imports System.Data.SqlDbType

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged


#Region "Security Tokens"
    ''' <summary>
    ''' Attempts to revoke a Security Token
    ''' </summary>
    ''' <param name="params">The parameter object specifying the token to revoke and the login name of the logged in user doing the revoking</param>
    ''' <returns>BooleanResult specifying success or failure</returns>
    Public Async Function RevokeUserSecurityTokenAsync(params As RevokeTokenParams) As Task(Of BooleanResult)
        EnterMethod2()
        ' A null parameter object fails at once, before any connection is opened, and the text
        ' returned by ExitMethod2 becomes the failure message.
        If params Is Nothing Then Return New BooleanResult With {.FailMessage = ExitMethod2(, NoParamsErrorText)}
        Try
            ' The connection is requested with the silent flag fixed to True, whereas the
            ' permission methods pass the caller's silentMode.
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Using command = New SqlCommand("UPDATE [dbo].[UserSecurityTokens] SET Status=@Status WHERE Token=@Token", connection)
                    'Set parameters in Sql command object and execute it
                    command.Parameters.AddWithValue("@Status", TokenStatusEnum.Revoked)
                    command.Parameters.AddWithValue("@Token", params.Token)
                    Dim rowsAffected = Await command.ExecuteNonQueryAsync
                    ' Zero affected rows means no stored token matched, so the attempt is logged
                    ' as a failed revocation and reported as a database write failure.
                    If rowsAffected = 0 Then
                        AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenRevoked,
                                  String.Format(RevokeSecurityTokenFailedText, params.RevokedByLoginName), DirectoryEventStatusEnum.Failed))
                        Return New BooleanResult With {.FailMessage = ExitMethod2(, "Failed to write to the database")}
                    End If
                    AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenRevoked,
                                  String.Format(RevokedSecurityTokenText, params.RevokedByLoginName), DirectoryEventStatusEnum.Success))
                    ExitMethod2(, "Success")
                    Return BooleanResult.TrueResult()
                End Using
            End Using
        Catch ex As Exception
            ' Any exception is logged as a failed revocation carrying the revoker's login name and
            ' the exception message, then turned into a failed result instead of being rethrown.
            AddEventAsync(New EventItem(DirectoryEventLogApplicationAreas.Security, DirectoryDatabaseEventsEnum.UserSecurityTokenRevoked,
                            String.Format(RevokeSecurityTokenIssuedByText, params.RevokedByLoginName, ex.Message), DirectoryEventStatusEnum.Failed))
            Dim msg As String = ReportError(Nothing, DeletingNewSecurityTokenErrorText, ex, True, False)
            ExitMethod2()
            ' The failure result carries both the reported message and the exception so callers
            ' can inspect either.
            Return New BooleanResult(msg, ex)
        End Try
    End Function

#End Region

#Region "Write Contact Permissions"
    ''' <summary>
    ''' Requires a non-null contact whose Reference is non-zero (already saved); any failure is
    ''' appended to the log and rethrown.
    ''' </summary>
    Public Async Function WriteContactPermissionsAsync(theContact As Contact, silentMode As Boolean) As Task
        EnterMethod2()
        Try
            If theContact Is Nothing Then Throw New DirectoryException(ContactIsNullErrorText)
            If theContact.Reference = 0 Then Throw New DirectoryException(ContactIsNotYetSavedErrorText)
            ' Syncing first makes the collection reflect the contact's current directory
            ' permissions before deciding between clearing and updating.
            theContact.DirectoryPermissions.SyncToPermissions(theContact.PermissionsCollection)
            ' With nothing to store, one DELETE removes every permission row for the contact
            ' rather than comparing row by row.
            If theContact.PermissionsCollection Is Nothing OrElse theContact.PermissionsCollection.Items.Count = 0 Then
                Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                    Using command = New SqlCommand("DELETE FROM [ContactPermissions] WHERE ContactReference = @ContactRef", connection)
                        command.Parameters.AddWithValue("@ContactRef", theContact.Reference)
                        Await command.ExecuteNonQueryRetryAsync(5, 250)
                    End Using
                End Using
            Else
                If theContact.PermissionsCollection Is Nothing Then Exit Function
                ' A non-empty collection is merged with the stored rows, so unchanged rows are
                ' updated rather than deleted and re-inserted.
                Await WriteContactPermissionsInternalAsync(theContact.Reference, theContact.PermissionsCollection, silentMode)
            End If
        Catch ex As Exception
            Dim msg As String = $"Failed to write Contact permissions : {ex.Message}"
            Append(msg)
            Throw

        Finally
            ExitMethod2()
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored rows before opening the transaction, then performs all deletes and upserts
    ''' in one scope, so a failure part way leaves the stored permissions unchanged.
    ''' </summary>
    Private Async Function WriteContactPermissionsInternalAsync(contactReference As Integer, thePermissions As PermissionsList,
                                                           silentMode As Boolean) As Task
        EnterMethod2()
        Try
            ' References of zero or below belong to unsaved contacts and are rejected before any
            ' database access.
            If contactReference <= 0 Then Throw New ArgumentException(ContactMustBeSavedErrorText)
            'Read the existing contact permissions from the database
            Dim payload = Await ReadContactPermissionsAsync(contactReference, silentMode)

            Try
                ' The connection is opened inside the scope so its commands can take part in the
                ' transaction.
                Using t = CreateTransactionScope(IsolationLevel.ReadCommitted)
                    'Create a new Sql Connection
                    Using Connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                        'If any permissions have been deleted in the update (implies payload is not NULL), remove them from the database
                        If payload IsNot Nothing Then
                            For Each itm In payload.Items
                                Dim deleted As Boolean = False
                                If thePermissions Is Nothing Then
                                    deleted = True
                                Else
                                    ' A stored row matches an updated permission when both the
                                    ' application area id and the permission id are equal.
                                    Dim updPerm = thePermissions.Items.FirstOrDefault(Function(p) p.AppAreaId = itm.AppAreaId And p.PermissionId = itm.PermissionId)
                                    If updPerm IsNot Nothing Then
                                        ' A row whose permission is now inherited from a security
                                        ' group is removed, since the group supplies it. Example:
                                        ' stored (area 3, permission 7) is deleted if the update
                                        ' has (3, 7) inherited or lacks it, and kept if (3, 7) is
                                        ' personal.
                                        If updPerm.IsInheritedFromSecurityGroup = True Then deleted = True
                                    Else
                                        deleted = True
                                    End If
                                End If
                                'Check whether the permission has been deleted
                                If deleted Then
                                    'It has: remove it from the database
                                    Dim deleteCmd = "DELETE FROM ContactPermissions WHERE ContactReference = @ContactReference AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId"
                                    Using Command = New SqlCommand(deleteCmd, Connection)
                                        'Set parameters in Sql command object and execute it
                                        Command.Parameters.AddWithValue("@ContactReference", contactReference)
                                        Command.Parameters.AddWithValue("@ApplicationAreaId", itm.AppAreaId)
                                        Command.Parameters.AddWithValue("@PermissionId", itm.PermissionId)
                                        Await Command.ExecuteNonQueryAsync
                                    End Using ' (Delete command)
                                End If
                            Next
                        End If

                        ' Some permissions are stored as personal rows even when inherited, as
                        ' judged by this list's Contains.
                        Dim ListOfAlwaysWritePersonalPermissions As PermissionsList = GetAlwaysWrittenPersonalPermissions()

                        If thePermissions IsNot Nothing Then
                            ' An inherited permission in the always-written list is deleted by the
                            ' loop above and then inserted again here, so its row ends up holding
                            ' the current Data.
                            For Each item In thePermissions.Items.Where(Function(p) p.IsInheritedFromSecurityGroup = False OrElse ListOfAlwaysWritePersonalPermissions.Items.Contains(p))
                                ' IF EXISTS chooses UPDATE or INSERT, so each contact, area and
                                ' permission combination holds a single row whose Data is
                                ' overwritten.
                                Dim sql As String = "IF EXISTS(SELECT PermissionId FROM ContactPermissions 
                    WHERE ContactReference = @ContactReference AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId) 
                    UPDATE ContactPermissions SET Data = @Data WHERE ContactReference = @ContactReference AND ApplicationAreaId=@ApplicationAreaId AND PermissionId=@PermissionId 
                    ELSE 
                    INSERT INTO ContactPermissions (ContactReference,ApplicationAreaId, PermissionId, Data) VALUES (@ContactReference,@ApplicationAreaId, @PermissionId, @Data)"
                                Using Command = New SqlCommand(sql, Connection)
                                    'Set parameters in Sql command object and execute it
                                    With Command.Parameters
                                        .AddWithValue("@ApplicationAreaId", item.AppAreaId)
                                        .AddWithValue("@PermissionId", item.PermissionId)
                                        .AddWithValue("@ContactReference", contactReference)
                                        .AddWithValue("@Data", item.Data)
                                    End With
                                    Await Command.ExecuteNonQueryAsync
                                End Using ' (Command)
                            Next
                        End If
                    End Using

                    ' Complete is reached only after every command has succeeded; if an exception
                    ' skips it, disposing the scope rolls the changes back.
                    t.Complete()
                End Using
            Finally
                ExitMethod2()
            End Try

        Catch ex As Exception
            Dim msg As String = $"Failed to write Contact Specific permissions : {ex.Message}"
            Append(msg)
            ' Throw with no argument rethrows the original exception with its stack trace after
            ' the message is appended.
            Throw
        Finally
            ExitMethod2()
        End Try
    End Function

#End Region

End Class

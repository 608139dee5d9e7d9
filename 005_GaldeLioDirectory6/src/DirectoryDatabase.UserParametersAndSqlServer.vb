' Writes a user's two stored password values to the Contacts table, and checks that a SQL Server
' instance meets a minimum major version. WriteUserParameters reads the contact first and refuses
' a missing or system account before opening a connection. It reports every failure, including
' exceptions, as a failed BooleanResult. GetSqlServerInstanceVersionAsync feeds
' ValidateSqlServerSettingsAsync, and both rethrow errors to the caller.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Directory6.My.Resources

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    Public Async Function WriteUserParameters(userParams As UserParameters, updateLastModified As Boolean) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "")
        If userParams Is Nothing Then
            Return New BooleanResult With {
                .FailMessage = ___BRDebug.ExitMethod2(DebugMode.Verbose, "No parameters provided")
            }
        End If

        Dim user As Contact = Await ReadContactAsync(userParams.Reference, True)
        If user Is Nothing Then
            ' The early returns come before the Try, so each must call ExitMethod2 itself to
            ' balance EnterMethod2.
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "The user cannot be found.")
            Return New BooleanResult With {
            .FailMessage = DirectoryStringResources.UserNotFoundErrorText
        }
        End If

        ' System accounts are rejected here, so no UPDATE is ever sent for them.
        If user.IsSystemAccount Then
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "You cannot change the password For that account because it Is a System Account.")
            Return New BooleanResult With {
            .FailMessage = DirectoryStringResources.CannotChangePasswordIsSystemAccountErrorText
        }
        End If

        Try
            Using cn = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)
                ' LastPasswordSetDate is stamped on every call, while LastModified is added only
                ' when updateLastModified is True. Both use the server's UTC clock.
                Dim sql = "UPDATE [Contacts] Set [Password] = @Password, [BrPassword]=@BrPassword, [LastPasswordSetDate] = GETUTCDATE()"
                If updateLastModified Then
                    sql &= " , [LastModified]=GETUTCDATE()"
                End If
                sql &= " WHERE [Reference] = @Reference"

                Using cmd As New SqlCommand(sql, cn)
                    ' A blank or whitespace-only checksum is written as NULL, which clears the
                    ' column. The cast to Object gives both branches of If() a common type.
                    cmd.Parameters.AddWithValue("@Password",
                                                If(String.IsNullOrWhiteSpace(userParams.MetaChecksum1), CType(DBNull.Value, Object), userParams.MetaChecksum1))
                    cmd.Parameters.AddWithValue("@BrPassword",
                                                If(String.IsNullOrWhiteSpace(userParams.MetaChecksum2), CType(DBNull.Value, Object), userParams.MetaChecksum2))
                    ' The key comes from the contact just read, not from userParams.
                    cmd.Parameters.AddWithValue("@Reference", user.Reference)

                    ' The result is True only if at least one row changed. If the row vanished
                    ' after the read, it is False with no exception.
                    Dim result As Boolean = (Await cmd.ExecuteNonQueryAsync()) > 0
                    ___BRDebug.Append("Success: " & result.ToString, DebugMode.Verbose, DebugIndent.None)

                    Return New BooleanResult(result)
                End Using
            End Using
        Catch ex As Exception
            ' Exceptions are turned into a failed result carrying the message and exception, so
            ' this method does not throw.
            Dim errorMessage As String = ___BRDebug.ReportError("updating the user parameters", ex, True, False)
            Return New BooleanResult(errorMessage, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
        End Try
    End Function

    Private Shared Async Function GetSqlServerInstanceVersionAsync(sqlSettings As SqlConnectionSettings,
                                                              silentMode As Boolean) As Task(Of Version)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "")
        Dim result As Version = Nothing
        Try
            Using cn = Await sqlSettings.GetServerConnectionAsync(False, silentMode)
                Using cmd As New SqlCommand("Select SERVERPROPERTY('ProductVersion')", cn)
                    Dim data As Object = Await cmd.ExecuteScalarAsync()
                    ' Only a non-empty value is parsed. For example, "11.0.2100.60" gives a
                    ' Version with Major 11.
                    If data > "" Then
                        result = New Version(CType(data, String))
                    End If
                End Using
            End Using
            ' An empty or missing value becomes an exception, so callers never receive Nothing.
            If result Is Nothing Then
                Throw New DirectoryException(DirectoryStringResources.FailedToReadSqlServerVersionErrorText)
            End If
        Catch ex As Exception
            ___BRDebug.Append($"Failed to get SQL Server version: {ex.Message}", DebugMode.Verbose, DebugIndent.None)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
        End Try
        Return result
    End Function

    Public Shared Async Function ValidateSqlServerSettingsAsync(sqlSettings As SqlConnectionSettings) As Task
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "")
        Try
            ' Passing True for silentMode is forwarded to the server connection call.
            Dim instanceVersion As Version = Await GetSqlServerInstanceVersionAsync(sqlSettings, True)
            ' For example, "10.50.1600.1" has Major 10 and is rejected, while "15.0.2000.5"
            ' passes.
            If instanceVersion.Major < 11 Then
                ' The format arguments are the full version string, followed by a line break for
                ' the message text.
                Throw New DirectoryException(String.Format(Directory6UIStringResources.ThisApplicationRequiresMicrosoftSQLServer2012OrLaterText,
                                                           instanceVersion.ToString,
                                                           Environment.NewLine))
            End If
        Catch ex As Exception
            ___BRDebug.AppendException(___BRDebug.DebugMode, ex)
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "")
        End Try
    End Function

End Class

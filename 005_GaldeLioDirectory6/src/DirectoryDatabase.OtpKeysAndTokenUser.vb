' Reads one-time-password keys and validates security tokens for directory contacts stored in SQL
' Server. The two OTP readers look up the Contacts table by reference or by login name (optionally
' also by email) and return the stored key, or Nothing. The token reader finds a token by both its
' MD5 checksum and its raw value, joins it to the owning contact, can require an Ok status and an
' unexpired date, and can load the full contact. Every query runs through the shared retry
' helpers, and any exception is passed to ReportError and turned into Nothing or a failed
' ObjectResult instead of being thrown.
Imports System.ComponentModel
Imports System.Data.SqlClient

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "One Time Password"

    ''' <summary>
    ''' Thin wrapper kept for existing callers; it returns exactly what the async version returns.
    ''' </summary>
    <Obsolete("Use ReadUserOtpKeyAsync instead")>
    Public Async Function ReadUserOTPKey(contactReference As Integer) As Task(Of String)
        Return Await ReadUserOTPKeyAsync(contactReference)
    End Function

    Public Async Function ReadUserOTPKeyAsync(contactReference As Integer) As Task(Of String)

        Try

            Using newConn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)

                Using sqlComm As New SqlCommand("SELECT OTPKey from [Contacts] WHERE [Reference] = @Reference", newConn)

                    sqlComm.Parameters.AddWithValue("@Reference", contactReference)

                    Dim result As Object = Await ExecuteScalarRetryAsync(sqlComm, 5, 250)

                    ' Only DBNull is tested here; if the helper returns Nothing, CType also yields
                    ' Nothing, so the caller gets Nothing in both cases.
                    If result Is DBNull.Value Then

                        Return Nothing

                    Else
                        Return CType(result, String)

                    End If

                End Using

            End Using

        Catch ex As Exception

            ReportError(Nothing, "reading the user OTP information", ex, True, False)

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' A Nothing loginName makes IndexOf throw, and the Catch then returns Nothing.
    ''' </summary>
    Public Async Function ReadUserOTPKeyByLoginNameAsync(loginName As String) As Task(Of String)

        Try

            Dim sqlText As String = "SELECT OTPKey from [Contacts] WHERE [LoginName] = @LoginName"

            ' may also wish to look up by email address
            If loginName.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) > 0 AndAlso DirectorySettings.AllowLoginViaEmailAddress Then

                ' The email clause is added only when "@" appears after the first character,
                ' because IndexOf must be greater than 0. Email1>'' keeps contacts with empty
                ' emails from matching. If several rows match, only the first row's key is
                ' returned.
                sqlText += " OR ([Email1]>'' AND [Email1]=@LoginName)"

            End If

            Using newConn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)

                Using sqlComm As New SqlCommand(sqlText, newConn)

                    sqlComm.Parameters.AddWithValue("@LoginName", loginName)

                    Dim result As Object = Await ExecuteScalarRetryAsync(sqlComm, 5, 250)

                    If result Is DBNull.Value Then

                        Return Nothing

                    Else
                        Return CType(result, String)

                    End If

                End Using

            End Using

        Catch ex As Exception

            ReportError(Nothing, "reading the user OTP information", ex, True, False)

            Return Nothing

        End Try

    End Function

#End Region

#Region "Security Token"

    Public Async Function ReadUserByValidTokenAsync(token As String, checkTokenValidity As Boolean, populateUser As Boolean) As Task(Of ObjectResult(Of UserValidatedByToken))

        Try
            ' parameters
            ' token - the actual token value
            ' checkTokenValidity - if true then the token status is checked to be valid and the expiry date is checked
            ' typically this would always be checked unless the reason for the method call is to revoke a token because it has expired
            ' populateUser - if true (normal operation), the Contact for this user is returned with the UserGuid

            Using conn As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                Dim sqlText As String = "SELECT        UserSecurityTokens.Reference, UserSecurityTokens.UserGuid, UserSecurityTokens.Name, UserSecurityTokens.Token, UserSecurityTokens.TokenMD5, UserSecurityTokens.IssuedUtc, UserSecurityTokens.ExpiresUtc, UserSecurityTokens.Data, 
                         Contacts.Name AS ContactName, Contacts.LoginName
FROM            UserSecurityTokens INNER JOIN
                         Contacts ON UserSecurityTokens.UserGuid = Contacts.Guid

WHERE UserSecurityTokens.TokenMD5=@TokenMD5 AND UserSecurityTokens.Token=@Token "

                ' With checkTokenValidity False, revoked or expired tokens are still found, so a
                ' caller can look up a token it is about to revoke.
                If checkTokenValidity Then
                    ' GETUTCDATE uses the server's UTC clock, and a token whose expiry equals that
                    ' moment still counts as valid.
                    sqlText &= " AND UserSecurityTokens.Status=@Status AND UserSecurityTokens.ExpiresUtc>=GETUTCDATE()"
                End If

                Using cmd As New SqlCommand(sqlText, conn)
                    ' Both the checksum and the raw token must match, so GetMD5CheckSum must
                    ' produce the same value that was stored when the token was saved.
                    cmd.Parameters.AddWithValue("@TokenMD5", GetMD5CheckSum(token))
                    cmd.Parameters.AddWithValue("@Token", token)
                    If checkTokenValidity Then
                        ' The Status parameter is added only when the SQL text contains @Status,
                        ' which keeps the parameter list and the query in step.
                        cmd.Parameters.AddWithValue("@Status", TokenStatusEnum.Ok)
                    End If

                    Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(cmd, 5, 250)

                        ' Only the first matching row is used.
                        If Await reader.ReadAsync Then

                            ' SpecifyKind marks the stored dates as UTC without shifting them, and
                            ' missing values fall back to Date.MinValue.
                            Dim ust = New UserSecurityToken With {.Reference = SafeItem(Of Integer)(reader, "Reference", 0), .UserGuid = SafeItem(Of Guid)(reader, "UserGuid", Guid.Empty),
                            .Name = SafeItem(reader, "Name", ""), .Token = SafeItem(reader, "Token", ""), .IssuedUtc = Date.SpecifyKind(SafeItem(Of Date)(reader, "IssuedUtc", Date.MinValue), DateTimeKind.Utc),
                            .ExpiresUtc = Date.SpecifyKind(SafeItem(Of Date)(reader, "ExpiresUtc", Date.MinValue), DateTimeKind.Utc), .Data = SafeItem(reader, "Data", "")
                        }
                            Dim result = New UserValidatedByToken()
                            result.UserSecurityToken = ust
                            result.UserGuid = ust.UserGuid
                            result.LoginName = SafeItem(reader, "LoginName", "")
                            result.UserName = SafeItem(reader, "ContactName", "")
                            result.TokenExpiresUtc = ust.ExpiresUtc

                            If populateUser Then

                                ' This is a second database read, so callers that need only the
                                ' GUID and names can skip it by passing populateUser False, which
                                ' leaves User as Nothing.
                                Dim theUser As Contact = Await ReadContactAsync(result.UserGuid, True)

                                result.User = theUser

                            End If

                            Return New ObjectResult(Of UserValidatedByToken)(result)

                        Else

                            ' A missing row, whether from a wrong token or one that fails the
                            ' status or expiry check, gives a failed result with a message rather
                            ' than an exception.
                            Return New ObjectResult(Of UserValidatedByToken)() With {.FailMessage = My.Resources.DirectoryStringResources.UserTokenInvalidErrorText}

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            ' The text returned by ReportError becomes the failure message, and the exception is
            ' attached to the result.
            Dim msg As String = ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactTokenFromDatabaseErrorText, ex, True, False)

            Return New ObjectResult(Of UserValidatedByToken)(msg, ex)

        End Try

    End Function

#End Region

End Class

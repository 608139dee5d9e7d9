' Looks up user security tokens in the directory database, either one token by its text or every
' token belonging to a user GUID. Both methods open a connection named by DatabaseName, run a
' parameterised SELECT through the retrying reader helper and map each row to a UserSecurityToken
' in the same way. They report outcomes through ObjectResult instead of throwing. A missing single
' token gives a result with FailMessage set, and any exception is passed to the error reporter and
' wrapped with its message.
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Transactions
Imports GaldeLio.Common6
Imports System.Data.Common
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "User security tokens"

    ''' <summary>
    ''' Read a UserSecurityToken from the database.
    ''' </summary>
    Async Function ReadUserSecurityTokenAsync(token As String) As Task(Of ObjectResult(Of UserSecurityToken))
        Try

            Using con = Await SqlConnectionSettings.GetDatabaseConnectionAsync(Me.DatabaseName, True)
                Using cmdSortOrder As New SqlCommand("SELECT        Reference, UserGuid, Name, Token, TokenMD5, IssuedUtc, ExpiresUtc, Status, Data
FROM            UserSecurityTokens 
WHERE UserSecurityTokens.TokenMD5=@TokenMD5 AND UserSecurityTokens.Token=@Token", con)
                    ' The WHERE clause matches on both the MD5 checksum of the token and the token
                    ' text itself, so a row is returned only when the stored text is exactly
                    ' equal, not merely when the checksums agree.
                    cmdSortOrder.Parameters.AddWithValue("@TokenMD5", ModGeneral.GetMD5CheckSum(token))
                    cmdSortOrder.Parameters.AddWithValue("@Status", TokenStatusEnum.Ok)
                    cmdSortOrder.Parameters.AddWithValue("@Token", token)

                    ' The retry helper receives the numbers 5 and 250 along with the command. The
                    ' same pair is used by the list query below.
                    Using myReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmdSortOrder, 5, 250)
                        ' Only the first matching row is read. If several rows share the same
                        ' token, the rest are ignored.
                        If Await myReader.ReadAsync() Then
                            ' SpecifyKind marks the stored values as UTC without shifting them. A
                            ' missing date becomes Date.MinValue tagged as UTC. Status is read as
                            ' an integer and cast straight to TokenStatusEnum, so an unknown
                            ' number still becomes an enum value.
                            Dim result As New UserSecurityToken With {
                                    .Reference = DatabaseMethods.SafeItem(Of Integer)(myReader, "Reference", 0),
                                    .UserGuid = DatabaseMethods.SafeItem(Of Guid)(myReader, "UserGuid", Guid.Empty),
                                    .Name = DatabaseMethods.SafeItem(myReader, "Name", ""),
                                    .Token = DatabaseMethods.SafeItem(myReader, "Token", ""),
                                    .IssuedUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(Of Date)(myReader, "IssuedUtc", Date.MinValue), DateTimeKind.Utc),
                                    .ExpiresUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(Of Date)(myReader, "ExpiresUtc", Date.MinValue), DateTimeKind.Utc),
                                    .Status = CType(DatabaseMethods.SafeItem(Of Integer)(myReader, "Status", 0), TokenStatusEnum),
                                    .Data = DatabaseMethods.SafeItem(myReader, "Data", "")
                                }
                            Return New ObjectResult(Of UserSecurityToken)(result)
                        Else
                            ' An unknown token is a normal failed result with a message and no
                            ' exception, so callers must check the result rather than catch.
                            Return New ObjectResult(Of UserSecurityToken) With {.FailMessage = My.Resources.DirectoryStringResources.UserTokenInvalidErrorText}
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The exception is reported here, and the returned message is stored in the result
            ' with the exception itself.
            Dim message = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingUserSecurityTokenErrorText, ex, True, False)
            Return New ObjectResult(Of UserSecurityToken)(message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Read all tokens for a specified userGuid
    ''' </summary>
    Async Function ReadUserSecurityTokensAsync(userGuid As Guid) As Task(Of ObjectResult(Of List(Of UserSecurityToken)))
        Try
            Using con = Await SqlConnectionSettings.GetDatabaseConnectionAsync(Me.DatabaseName, True)
                Using cmdSortOrder As New SqlCommand("SELECT        Reference, UserGuid, Name, Token, TokenMD5, IssuedUtc, ExpiresUtc, Status, Data 
FROM            UserSecurityTokens 
WHERE UserSecurityTokens.UserGuid=@UserGuid", con)
                    ' The GUID is sent as its string form and compared against the UserGuid
                    ' column.
                    cmdSortOrder.Parameters.AddWithValue("@UserGuid", userGuid.ToString)
                    Dim result As New List(Of UserSecurityToken)

                    Using myReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmdSortOrder, 5, 250)
                        ' There is no filter on status or expiry, so expired and non-Ok tokens are
                        ' included in the list.
                        While Await myReader.ReadAsync()
                            Dim usertoken As New UserSecurityToken With {
                                .Reference = DatabaseMethods.SafeItem(Of Integer)(myReader, "Reference", 0),
                                .UserGuid = DatabaseMethods.SafeItem(Of Guid)(myReader, "UserGuid", Guid.Empty),
                                .Name = DatabaseMethods.SafeItem(myReader, "Name", ""),
                                .Token = DatabaseMethods.SafeItem(myReader, "Token", ""),
                                .IssuedUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(Of Date)(myReader, "IssuedUtc", Date.MinValue), DateTimeKind.Utc),
                                .ExpiresUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(Of Date)(myReader, "ExpiresUtc", Date.MinValue), DateTimeKind.Utc),
                                .Status = CType(DatabaseMethods.SafeItem(Of Integer)(myReader, "Status", 0), TokenStatusEnum),
                                .Data = DatabaseMethods.SafeItem(myReader, "Data", "")
                            }
                            result.Add(usertoken)
                        End While
                        ' A user with no tokens gets a successful result holding an empty list,
                        ' not a failure.
                        Return New ObjectResult(Of List(Of UserSecurityToken))(result)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, including one partway through reading, discards the rows read so far
            ' and returns only the error.
            Dim message = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingListOfUserSecurityTokensErrorText, ex, True, False)
            Return New ObjectResult(Of List(Of UserSecurityToken))(message, ex)
        End Try
    End Function

#End Region

End Class

' Reads contacts from the Contacts table of the database named by DatabaseName in three ways: as
' full Contact objects for active login accounts, as a name-ordered list of references with stream
' URLs, and as a count of login-enabled contacts. Each method opens and disposes its own
' connection through SqlConnectionSettings, so no connection or reader is shared between calls.
' The login reader and the counter log the error and rethrow. The stream URL reader catches the
' error and returns it inside an ObjectResult instead.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports GaldeLio.Directory6.My.Resources
Imports GaldeLio.Localisation

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Reading"

    ''' <summary>
    ''' Selects every contact with a non-empty LoginName, filters rows in code, then loads each
    ''' remaining contact with a separate ReadContactAsync call. Contacts for which that call
    ''' returns Nothing are left out of the list.
    ''' </summary>
    Public Async Function ReadContactsWithLoginNameAsync(ByVal silentMode As Boolean) As Task(Of List(Of Contact))

        ___BRDebug.EnterMethod("")

        Dim contacts As New List(Of Contact)
        Try

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using cmd As New SqlCommand(
                        "SELECT [Reference],[SoftwareAccount],[LoginFlags] " &
                        "FROM [Contacts] " &
                        "WHERE LEN([LoginName]) > 0", connection)

                    Using contactReader As SqlDataReader = Await cmd.ExecuteReaderAsync()

                        Do While Await contactReader.ReadAsync()
                            If Not IsDBNull(contactReader("SoftwareAccount")) Then
                                ' If we are reading a software account - we don't want to read this contact
                                If Val(contactReader("SoftwareAccount")) <> 0 Then
                                    Continue Do
                                End If
                            End If

                            ' Filter out disabled logins
                            If Not IsDBNull(contactReader("LoginFlags")) AndAlso (contactReader("LoginFlags") And Contact.LoginFlagsEnum.Disabled) <> 0 Then
                                Continue Do
                            End If

                            ' Rows reaching here have a null or zero SoftwareAccount and no
                            ' Disabled bit. A null LoginFlags counts as enabled.
                            Dim foundContact As Contact = Await ReadContactAsync(contactReader("Reference"), silentMode)

                            If foundContact IsNot Nothing Then
                                contacts.Add(foundContact)
                            End If

                        Loop

                    End Using
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.Append($"Failed to read contacts : {ex.Message}")
            ' Rethrowing means callers get the exception, never a partly filled list.
            Throw
        Finally
            ___BRDebug.ExitMethod("")
        End Try

        Return contacts

    End Function

    ''' <summary>
    ''' Returns list of contact references that have stream urls defined
    ''' </summary>
    Public Async Function ReadContactsWithStreamUrlAsync() As Task(Of ObjectResult(Of List(Of ContactUrlStreamInfo)))

        ___BRDebug.EnterMethod("")

        Try
            Dim list As List(Of ContactUrlStreamInfo) = New List(Of ContactUrlStreamInfo)()

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                ' A NULL StreamUrl fails the <> comparison in SQL, so only contacts with a real,
                ' non-empty URL are listed.
                Using cmd As SqlCommand = New SqlCommand("SELECT [Reference],[Name],[StreamUrl] FROM [Contacts] WHERE [StreamUrl]<>'' Order by [Name]", connection)

                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            list.Add(New ContactUrlStreamInfo() With {
                                .ContactReference = reader.SafeItem("Reference", 0I),
                                .ContactName = reader.SafeItem("Name", ""),
                                .StreamUrl = reader.SafeItem("StreamUrl", "")
                            })
                        Loop
                    End Using
                End Using

            End Using

            ' Failures do not throw here. They come back as an ObjectResult carrying the reported
            ' message and exception, so callers must inspect the result.
            Return New ObjectResult(Of List(Of ContactUrlStreamInfo))(list)

        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError(Nothing, DirectoryStringResources.ReadingContactsFromDatabaseErrorText, ex, True)
            Return New ObjectResult(Of List(Of ContactUrlStreamInfo))(errorMessage, ex)
        Finally
            ___BRDebug.ExitMethod("")
        End Try

    End Function

    Public Async Function ReadNumberLoginEnabledContactsAsync(ByVal ignoreGuestAccount As Boolean, ByVal silentMode As Boolean) As Task(Of Integer)

        Dim retrievedCount As Integer

        ___BRDebug.EnterMethod("")

        Try

            Using connection As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                ' LEN ignores trailing spaces, so a LoginName of only spaces is not counted. This
                ' query tests bit 1 of LoginFlags in SQL and does not look at SoftwareAccount,
                ' unlike ReadContactsWithLoginNameAsync, so the two results need not match.
                Dim criteria As String = "SELECT count([Reference]) " &
                                         "FROM [Contacts] " &
                                         "WHERE LEN([LoginName]) > 0 AND ((LoginFlags is NULL) or (LoginFlags & 1 = 0) ) "

                ' If we are supposed to ignore the Guest/Public account - bodge that in
                If ignoreGuestAccount Then
                    ' Adds one more condition that leaves out the row whose LoginName equals
                    ' GALDELIO_GUEST_USERNAME.
                    criteria &= String.Format(" AND LoginName<>'{0}'", GALDELIO_GUEST_USERNAME)
                End If

                Using cmd As New SqlCommand(criteria, connection)
                    ' Execute the scalar count function
                    Dim data As Object = Await ExecuteScalarRetryAsync(cmd, 5, 250)
                    ' COUNT returns 0, not NULL, when no rows match, so an empty table gives CInt
                    ' a 0.
                    retrievedCount = CInt(data)

                End Using

            End Using

        Catch ex As Exception
            ___BRDebug.Append($"Failed to read contacts : {ex.Message}")
            Throw
        Finally
            ___BRDebug.ExitMethod("")
        End Try

        ' Reached only on success, because every caught exception is rethrown above.
        Return retrievedCount

    End Function

#End Region

End Class

' Both methods find contact references in the Contacts table with one parameterised SQL query.
' They then load each full contact through ReadContactAsync while the reader is still open, and
' keep only the contacts that are not Nothing. Callers get an ObjectResult holding the list on
' success, or an error message and the exception on failure, so they test the result instead of
' catching. EnterMethod2 and ExitMethod2 bracket each method, with the exit call in Finally.
Imports System.Transactions
Imports GaldeLio.Common6
Imports System.Data.SqlClient

Partial Public Class DirectoryDatabase
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Reads the contacts that use a known email address
    ''' </summary>
    ''' <param name="emailAddress"></param>
    ''' <returns></returns>
    Public Async Function ReadContactsByEmailAddressAsync(emailAddress As String) As Task(Of ObjectResult(Of List(Of Contact)))
        EnterMethod2(DebugMode.Verbose, "", NameOf(ReadContactsByEmailAddressAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2106)

        Try
            ' The list is built up in memory and returned only once every row has been read.
            Dim result As New List(Of Contact)

            ' Database connection
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                ' Database command
                Using command As New SqlClient.SqlCommand("SELECT [Reference] FROM [Contacts] WHERE [Email1]=@emailAddress OR [Email2]=@emailAddress OR [Email3]=@emailAddress", connection)
                    ' One parameter is compared against all three email columns, so a contact
                    ' matches when the address equals any of Email1, Email2 or Email3. Each row is
                    ' returned once, even if the address sits in two of its columns.
                    command.Parameters.AddWithValue("@emailAddress", emailAddress)

                    ' Read value
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync()

                        ' Loop through all results
                        While Await reader.ReadAsync()
                            ' Read the contact
                            Dim addedContact = Await Me.ReadContactAsync(reader("Reference"), True)

                            ' Add it when found
                            If addedContact IsNot Nothing Then result.Add(addedContact)
                        End While
                    End Using

                End Using
            End Using

            ' When nothing matches, the result is an empty list rather than an error. The list can
            ' also hold fewer contacts than rows read, because references that ReadContactAsync
            ' resolves to Nothing are skipped.
            Return New ObjectResult(Of List(Of Contact))(result)

        Catch ex As Exception
            ' Any exception from connecting, querying or loading a contact lands here, and
            ' contacts already collected are dropped.
            Dim errorMessage As String = ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactsFromDatabaseErrorText, ex, True, False)
            Return New ObjectResult(Of List(Of Contact))(errorMessage, ex)

        Finally
            ' Runs on both the success and the error return, so every traced entry gets a matching
            ' exit.
            ExitMethod2(DebugMode.Verbose, "", NameOf(ReadContactsByEmailAddressAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2135)
        End Try

    End Function

    ''' <summary>
    ''' Reads the contacts with a known full name
    ''' </summary>
    ''' <param name="fullName"></param>
    ''' <returns></returns>
    Public Async Function ReadContactsByNameAsync(fullName As String) As Task(Of ObjectResult(Of List(Of Contact)))
        EnterMethod2(DebugMode.Verbose, "", NameOf(ReadContactsByNameAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2147)

        Try
            Dim result As New List(Of Contact)

            ' Database connection
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                ' Database command
                Using command As New SqlClient.SqlCommand("SELECT [Reference] FROM [Contacts] WHERE [Name]=@fullName", connection)
                    ' An exact equality test on Name, so part of a name finds nothing. Case
                    ' sensitivity follows the column's SQL Server collation.
                    command.Parameters.AddWithValue("@fullName", fullName)

                    ' Read value
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync()

                        ' Loop through all results
                        While Await reader.ReadAsync()
                            ' Read the contact
                            Dim addedContact = Await Me.ReadContactAsync(reader("Reference"), True)

                            ' Add it when found
                            If addedContact IsNot Nothing Then result.Add(addedContact)
                        End While
                    End Using

                End Using
            End Using

            Return New ObjectResult(Of List(Of Contact))(result)

        Catch ex As Exception
            Dim errorMessage As String = ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactsFromDatabaseErrorText, ex, True, False)
            ' Uses the same message text as the email search, so the message alone does not say
            ' which lookup failed.
            Return New ObjectResult(Of List(Of Contact))(errorMessage, ex)

        Finally
            ExitMethod2(DebugMode.Verbose, "", NameOf(ReadContactsByNameAsync), "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 2176)
        End Try
    End Function

End Class

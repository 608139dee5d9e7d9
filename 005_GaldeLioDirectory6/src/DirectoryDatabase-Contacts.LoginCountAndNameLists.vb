' Reads contact data from the Contacts table: a count of login-enabled contacts, a Reference/Name
' list of every contact, and the same list limited to contacts with a login name. Each method
' opens, uses and disposes its own connection, command and reader, so the calls share no state and
' need no set order. Errors are caught inside each method. The count then returns an IntegerResult
' of 0 that carries the exception and a reported message. The lists log through Append and return
' the rows read before the failure.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Net.NetworkInformation
Imports GaldeLio.Common6
Imports GaldeLio.Directory6.My.Resources
Imports GaldeLio.Localisation.ResourceHelper
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Threading.Tasks
Imports System.Transactions

Partial Public Class DirectoryDatabase : Implements INotifyPropertyChanged
#Region "Database Contacts"

#Region "Contacts - read"

    ''' <summary>
    ''' Counts contacts that have a login name and whose LoginFlags is null or has bit 1 clear,
    ''' minus the names in loginNamesToIgnore; the connection is always requested with the silent
    ''' flag set to True.
    ''' </summary>
    Public Async Function ReadNumberLoginEnabledContactsAsync(ByVal loginNamesToIgnore As List(Of String)) As Task(Of IntegerResult)

        Try

            'Get the count of contacts with login enabled
            Using sqlClD As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                Dim parameterlist As New List(Of SqlParameter)

                ' The explicit NULL test is needed because NULL & 1 = 0 is unknown in SQL, which
                ' would drop contacts that have no flags at all.
                Dim sqlQuery As String = "SELECT count([Reference]) FROM [Contacts] WHERE LEN([LoginName]) > 0 AND ((LoginFlags is NULL) or (LoginFlags & 1 = 0) ) "

                'We use the current list of users to try to login as the ignore list
                If loginNamesToIgnore IsNot Nothing AndAlso loginNamesToIgnore.Exists(Function(n) Not String.IsNullOrWhiteSpace(n)) Then

                    sqlQuery &= " AND LoginName NOT IN ("

                    For index = 0 To loginNamesToIgnore.Count - 1
                        If Not String.IsNullOrWhiteSpace(loginNamesToIgnore(index)) Then
                            ' Names come from the list index, not from a running count, so blank
                            ' entries leave gaps: {"ann", "", "bob"} gives NOT IN
                            ' (@Ignore0,@Ignore2).
                            Dim parameter As String = "@Ignore" & index.ToInvariantString
                            ' The comma depends on parameterlist.Count, not on index, so a blank
                            ' first entry never produces a leading comma.
                            sqlQuery &= If(parameterlist.Count > 0, ",", "") & parameter

                            parameterlist.Add(New SqlParameter(parameter, SqlDbType.NVarChar) With {.Value = loginNamesToIgnore(index)})
                        End If
                    Next

                    sqlQuery &= ")"
                End If

                Using sqlScrD As New SqlCommand(sqlQuery, sqlClD)

                    'Add the parameters
                    sqlScrD.Parameters.AddRange(parameterlist.ToArray)

                    'Return the result
                    Dim count As Integer = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(sqlScrD, 5, 250))

                    Return New IntegerResult(count)

                End Using ' sqlScrD

            End Using ' sqlCLD

        Catch exSQL As Exception
            ' A failure is reported as a count of 0, so callers must check the failure details
            ' before trusting the number.
            Return New IntegerResult(0, exSQL) With {.FailMessage = ReportError(Nothing, ReadingNumberUsersErrorText, exSQL)}
        End Try

    End Function


    Public Async Function ReadContactNamesAsync(silentMode As Boolean) As Task(Of List(Of KeyValuePair(Of Integer, String)))

        Dim uList As New List(Of KeyValuePair(Of Integer, String))

        Try

            'Read the details from the database
            Using sqlClD As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                Using sqlScrD As New SqlCommand("SELECT [Reference],[Name] FROM [Contacts] ORDER BY [Name]", sqlClD)

                    Using sqlRdrC As SqlDataReader = Await sqlScrD.ExecuteReaderAsync

                        While Await sqlRdrC.ReadAsync
                            ' Concatenating "" turns a null Name into an empty string, but a null
                            ' Reference makes CInt throw, which ends the read and returns only the
                            ' rows already added.
                            uList.Add(New KeyValuePair(Of Integer, String)(CInt(sqlRdrC!Reference), CStr(sqlRdrC("Name") & "")))
                        End While

                    End Using ' sqlRdrC

                End Using ' sqlScrD

            End Using ' sqlClD

        Catch exSQL As Exception
            Append($"Failed to read contact names : {exSQL.Message}")
        End Try

        Return uList
    End Function

    Public Async Function ReadContactLoginNamesAsync(ByVal silentMode As Boolean) As Task(Of List(Of KeyValuePair(Of Integer, String)))

        Dim uList As New List(Of KeyValuePair(Of Integer, String))

        Try

            'Read the details from the database
            Using sqlClD As SqlConnection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                ' [LoginName]>'' rejects both NULL and empty login names; the list holds the
                ' contact's Name, not its login name.
                Using sqlScrD As New SqlCommand("SELECT [Reference],[Name] FROM [Contacts] WHERE [LoginName]>'' ORDER BY [Name]", sqlClD)

                    Using sqlRdrC As SqlDataReader = Await sqlScrD.ExecuteReaderAsync

                        While Await sqlRdrC.ReadAsync
                            uList.Add(New KeyValuePair(Of Integer, String)(CInt(sqlRdrC!Reference), CStr(sqlRdrC("Name") & "")))
                        End While

                    End Using ' sqlRdrC

                End Using ' sqlScrD

            End Using ' sqlClD

        Catch exSQL As Exception
            Append($"Failed to read contact's Login names : {exSQL.Message}")
        End Try

        Return uList
    End Function

#End Region ' Contacts - read

#End Region ' Database Contacts

End Class

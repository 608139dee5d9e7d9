' Loads every library-to-category assignment from LibraryCategories as (library ID, category ID)
' pairs, first counting matching rows to pre-size the list. Both queries share one connection and
' the retrying execute helpers. Exceptions are logged and swallowed, so a failure midway returns
' the rows read so far.
Imports System.Security
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Transactions
Imports System.Collections.Generic
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports MyriadPublicData.Core
Imports System.Collections.Concurrent
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged

    Private Async Function ReadLibraryCategoriesAsync() As Task(Of List(Of Tuple(Of Integer, String)))
        Dim categoryCount As Integer
        ' The Lazy builds the list only when the first row is added, by which time categoryCount
        ' holds the count query's result and can set the capacity.
        Dim result = New Lazy(Of List(Of Tuple(Of Integer, String)))(Function() New List(Of Tuple(Of Integer, String))(categoryCount))

        Try
            Using connection As SqlConnection = Await GetConnectionAsync()

                ' Get count
                Dim queryString As String = "SELECT COUNT(PKLibraryCategory) FROM LibraryCategories WHERE [LibraryID] > 0 AND LEN([CategoryID]) > 0"
                Using command As New SqlCommand(queryString, connection)
                    categoryCount = CInt(Await Common6.DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250))
                End Using

                ' Load every category within every library to capture the existing categories assigned - used as the leading set 
                queryString = "SELECT [LibraryID],[CategoryID] FROM [LibraryCategories] WHERE [LibraryID] > 0 AND LEN([CategoryID]) > 0"
                Using command As New SqlCommand(queryString, connection)
                    Using reader As SqlDataReader = Await Common6.DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                        While Await reader.ReadAsync()
                            result.Value.Add(New Tuple(Of Integer, String)(CInt(reader.Item("LibraryID")), CStr(reader.Item("CategoryID"))))
                        End While
                    End Using
                End Using

            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        End Try

        ' The list exists only if at least one row was read, so an empty result or an early
        ' failure returns Nothing rather than an empty list.
        If result.IsValueCreated Then Return result.Value
        Return Nothing ' No categories were read
    End Function

End Class

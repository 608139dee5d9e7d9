Imports System.Data.SqlClient
Imports GaldeLio.Common6

' Finding the databases of other playout and scheduling systems on a SQL Server, for their imports:
' a database counts as one of the system's when it holds the table that system's reader needs.
Friend Module ThirdPartyDatabases

    Friend Function FindDatabasesWithTable(connSettings As SqlConnectionSettings, tableName As String, progress As ProgressClass) As List(Of String)
        Dim found As New List(Of String)
        Using connection As New SqlConnection(connSettings.ConnectionString)
            connection.Open()
            Dim names As New List(Of String)
            Using command As New SqlCommand("SELECT name FROM sys.databases WHERE database_id>4 AND state=0 ORDER BY name", connection)
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        names.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            For index As Integer = 0 To names.Count - 1
                If progress IsNot Nothing Then progress.CurrentActionProgress = 100 * index / names.Count
                Using command As New SqlCommand("SELECT OBJECT_ID(QUOTENAME(@Database) + N'.dbo.' + QUOTENAME(@Table), N'U')", connection)
                    command.Parameters.Add("@Database", SqlDbType.NVarChar).Value = names(index)
                    command.Parameters.Add("@Table", SqlDbType.NVarChar).Value = tableName
                    Dim id = command.ExecuteScalar()
                    If id IsNot Nothing AndAlso Not IsDBNull(id) Then found.Add(names(index))
                End Using
            Next
        End Using
        Return found
    End Function

End Module

Partial Public Class IxdeLinDatabase

    ''' <summary>
    ''' The databases on the server that hold an IxdeLin library.
    ''' </summary>
    Public Shared Function EnumerateDatabases(connSettings As SqlConnectionSettings, progress As ProgressClass) As List(Of String)
        Return FindDatabasesWithTable(connSettings, "Library", progress)
    End Function

End Class

Partial Public Class RCSSelectorDatabase

    ''' <summary>
    ''' The databases on the server that hold an RCS Selector song library.
    ''' </summary>
    Public Shared Function EnumerateDatabases(connSettings As SqlConnectionSettings, progress As ProgressClass) As List(Of String)
        Return FindDatabasesWithTable(connSettings, "Song", progress)
    End Function

End Class

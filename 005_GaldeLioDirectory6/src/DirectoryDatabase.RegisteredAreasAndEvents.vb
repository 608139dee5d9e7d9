' Reads lookup data from the directory database: application areas, the events registered for one
' area, and a single event wrapped for display. Each list reader opens its own connection through
' SqlConnectionSettings and streams rows into Integer/String pairs sorted by description. The
' Using blocks dispose the reader, command and connection in reverse order. Failures are logged
' with Append rather than thrown, so callers get whatever rows were read before the error,
' possibly an empty list.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6.Logging.Debug
Imports GaldeLio.Common6.Logging.Log
Imports Newtonsoft.Json
Imports GaldeLio.Directory6.Update

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged
    Public Async Function ReadRegisteredApplicationAreasAsync(silentMode As Boolean) As Task(Of List(Of KeyValuePair(Of Integer, String)))
        Dim m_list = New List(Of KeyValuePair(Of Integer, String))
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using command = New SqlClient.SqlCommand("SELECT * FROM [RegisteredApplicationAreas] ORDER BY [Description]", connection)
                    Using dr = Await command.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            ' Concatenating with an empty string turns a null Description into a
                            ' String, so each pair carries text, and the id column is implicitly
                            ' converted to Integer.
                            m_list.Add(New KeyValuePair(Of Integer, String)(dr.Item("ApplicationAreaId"), dr("Description") & ""))
                        End While
                    End Using
                End Using
            End Using
        Catch e As Exception
            Append($"Failed to read registered applications : {e.Message}")
        End Try
        ' On a connection or query failure this is empty or holds only the rows read before the
        ' error.
        Return m_list
    End Function

    Public Async Function ReadRegisteredEventsAsync(applicationAreaId As Integer, silentMode As Boolean) As Task(Of List(Of KeyValuePair(Of Integer, String)))
        Dim m_list = New List(Of KeyValuePair(Of Integer, String))
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using command = New SqlClient.SqlCommand("SELECT * FROM [ApplicationEventInfo] WHERE [ApplicationAreaId]= @AppId ORDER BY [Description]", connection)
                    ' The area id goes in as a parameter rather than being spliced into the SQL
                    ' text.
                    command.Parameters.AddWithValue("@AppId", applicationAreaId)
                    Using dr = Await command.ExecuteReaderAsync
                        While Await dr.ReadAsync
                            m_list.Add(New KeyValuePair(Of Integer, String)(dr.Item("EventId"), dr("Description") & ""))
                        End While
                    End Using
                End Using
            End Using
        Catch e As Exception
            Append($"Failed to read registered events : {e.Message}")
        End Try
        Return m_list
    End Function

    Public Async Function ReadEventDisplayAsync(reference As Integer, silentMode As Boolean) As Task(Of EventItemViewModel)
        Dim m_item = New EventItemViewModel
        Try
            ' If the read throws, the returned view model still exists but its EventItem stays
            ' unassigned.
            m_item.EventItem = Await ReadEventAsync(reference, silentMode)
        Catch e As Exception
            Append($"Failed to read Directory log item for display : {e.Message}")
        End Try
        Return m_item
    End Function

End Class

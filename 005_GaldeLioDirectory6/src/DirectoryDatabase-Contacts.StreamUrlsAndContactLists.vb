Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

#Region "Contacts"

    ''' <summary>
    ''' Writes a Url or a path to some persistent storage (file, blob, some web service, etc.) to a Contact object when reflected into the database.
    ''' </summary>
    ''' <param name="reference">The reference number of the contact to write.</param>
    ''' <param name="streamUrl">The url of the stream to persist.</param>
    ''' <returns>An object implementing <see cref="BooleanResult"/> to indicate success or failure of write operation.</returns>
    <Obsolete("Use WriteContactStreamUrlAsync method", True)>
    Public Async Function WriteContactStreamUrl(reference As Integer, streamUrl As String) As Task(Of BooleanResult)
        ' The True flag makes any call to this method a compile error, so it can only be
        ' reached through reflection.
        Return Await WriteContactStreamUrlAsync(reference, streamUrl)
    End Function

    ''' <summary>
    ''' Writes a Url or a path to some persistent storage (file, blob, some web service, etc.) to a Contact object when reflected into the database.
    ''' </summary>
    ''' <param name="reference">The reference number of the contact to write.</param>
    ''' <param name="streamUrl">The url of the stream to persist.</param>
    ''' <returns>An object implementing <see cref="BooleanResult"/> to indicate success or failure of write operation.</returns>
    Public Async Function WriteContactStreamUrlAsync(reference As Integer, streamUrl As String) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Info, "", "WriteContactStreamUrlAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1828)
        Try

            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, False)

                ' LastModified comes from the database server's UTC clock, not the client's.
                Using updateStreamUrlCmd As New SqlCommand("UPDATE [Contacts] SET [StreamUrl] = @streamURL, LastModified=GETUTCDATE() WHERE [Reference] = @Reference", connection)
                    ' Blank or whitespace-only input is stored as NULL, which clears the
                    ' stream address. The type is set explicitly so the NULL is sent as
                    ' NVarChar.
                    updateStreamUrlCmd.Parameters.Add("@streamURL", SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(streamUrl), CType(DBNull.Value, Object), streamUrl)
                    updateStreamUrlCmd.Parameters.AddWithValue("@Reference", reference)

                    Dim result = Await updateStreamUrlCmd.ExecuteNonQueryAsync
                    ' An unknown reference matches no row and returns False without raising an
                    ' error.
                    Return New BooleanResult(result > 0)
                End Using

            End Using

        Catch ex As Exception
            Dim errorMsg = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.UpdatingContactStreamUrlErrorText, ex, True, False)
            Return New BooleanResult(ex) With {.FailMessage = errorMsg}
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Info, "", "WriteContactStreamUrlAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1848)
        End Try
    End Function

    ''' <summary>
    ''' Reads the stream Url or path stored with a contact; an unknown contact or one with none gives an empty Result.
    ''' </summary>
    ''' <param name="reference">The reference number of the contact to read.</param>
    Public Async Function ReadContactStreamUrlAsync(reference As Integer) As Task(Of StringResult)
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Using readStreamUrlCmd As New SqlCommand("SELECT [StreamUrl] FROM [Contacts] WHERE [Reference] = @Reference", connection)
                    readStreamUrlCmd.Parameters.AddWithValue("@Reference", reference)
                    Dim value = Await readStreamUrlCmd.ExecuteScalarAsync
                    Return New StringResult(If(value Is Nothing OrElse IsDBNull(value), "", CStr(value)))
                End Using
            End Using
        Catch ex As Exception
            Dim errorMsg = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactsStreamUrlErrorText, ex, True, False)
            Return New StringResult("", ex) With {.FailMessage = errorMsg}
        End Try
    End Function

    ''' <summary>
    ''' Reads contacts from the database
    ''' </summary>
    ''' <param name="silentMode">false to allow logging</param>
    ''' <returns>List of contacts</returns>
    Public Async Function ReadContactsAsync(silentMode As Boolean) As Task(Of List(Of Contact))
        ___BRDebug.EnterMethod2(DebugMode.Info, "", "ReadContactsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1861)
        Dim c = New List(Of Contact)
        Try
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
                Using dt As New DataTable

                    Using readReferences As New SqlCommand("SELECT [Reference] FROM [Contacts]", connection)
                        ' All references are loaded into the table first, so the per-contact
                        ' reads below start only after this reader has been consumed.
                        dt.Load(Await readReferences.ExecuteReaderAsync)
                    End Using

                    For Each row As DataRow In dt.Rows
                        c.Add(Await ReadContactAsync(CInt(row("Reference")), silentMode))
                    Next
                End Using
            End Using
        Catch ex As Exception
            ' The failure is only traced, so the caller gets whatever contacts were read
            ' before the error, possibly none.
            ___BRDebug.Append($"Failed to read contacts : {ex.Message}", DebugMode.Info, DebugIndent.None)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Info, "", "ReadContactsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1883)
        End Try
        Return c
    End Function

    ''' <summary>
    ''' Reads contacts from the database
    ''' </summary>
    ''' <param name="params">Parameters to specify options</param>
    ''' <returns>List of contacts</returns>
    ''' <seealso cref="ReadContactsAsync(Boolean)"/>
    Public Async Function ReadContactsAsync(params As ReadContactsParams) As Task(Of ObjectResult(Of List(Of Contact)))
        ___BRDebug.EnterMethod2(DebugMode.Info, "", "ReadContactsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1895)
        ' A null argument means default options.
        If params Is Nothing Then params = New ReadContactsParams
        Dim c = New List(Of Contact)
        Try
            ' This overload always opens the connection and reads contacts in silent mode.
            Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)
                Using dt As New DataTable
                    ' Reference 0 is always skipped here, unlike the Boolean overload, which
                    ' returns every row.
                    Dim commandText = "SELECT [Reference] FROM [Contacts] WHERE Reference<>0"
                    ' Without the IS NULL test, rows with a NULL Status would also be dropped,
                    ' because a comparison with NULL is never true in SQL.
                    If Not params.IncludeDeleted Then commandText &= " AND (Status is NULL or Status<>@NotItemStatus)"
                    Using readReferences As New SqlCommand(commandText, connection)
                        ' The value is sent only when the filter clause was appended, so
                        ' parameters and SQL text always match.
                        If Not params.IncludeDeleted Then readReferences.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768
                        dt.Load(Await readReferences.ExecuteReaderAsync)
                    End Using

                    For Each row As DataRow In dt.Rows
                        c.Add(Await ReadContactAsync(CInt(row("Reference")), True))
                    Next
                End Using
            End Using
        Catch ex As Exception
            Dim errorMsg = ___BRDebug.ReportError(Nothing, My.Resources.DirectoryStringResources.ReadingContactsErrorText, ex, True, False)
            ' On failure no partial list is returned, only the message and exception.
            Return New ObjectResult(Of List(Of Contact))(errorMsg, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Info, "", "ReadContactsAsync", "D:\Developer\Repos\Directory6\Directory6\Database\DirectoryDatabase-Contacts.vb", 1930)
        End Try
        Return New ObjectResult(Of List(Of Contact))(c)
    End Function

#End Region

End Class

' The library's shared title and artist names: the id of a title or artist, added when new.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' The id of the title (trimmed, at most 250 characters), added when no item has it yet;
    ''' 0 for a blank title or a failure.
    ''' </summary>
    Public Async Function ReadOrInsertItemTitleAsync(itemTitle As String, silentMode As Boolean) As Task(Of Integer)
        If String.IsNullOrWhiteSpace(itemTitle) Then Return 0
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT TOP 1 ItemTitleId FROM [ItemTitles] WHERE ItemTitle=@ItemTitle; IF @@ROWCOUNT=0 BEGIN INSERT INTO [ItemTitles] (ItemTitle) VALUES (@ItemTitle) SELECT CAST(SCOPE_IDENTITY() AS int) END", connection)
                    command.Parameters.Add("@ItemTitle", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(itemTitle, 250).Trim
                    Dim id As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                    Return If(id Is Nothing OrElse id Is DBNull.Value, 0, CInt(id))
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingNewTitle0ToDatabaseText, itemTitle), ex, silentMode, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The id of the artist (trimmed, at most 250 characters), added when new; 0 for a blank
    ''' name, and a failed result for a failure.
    ''' </summary>
    Public Async Function ReadOrInsertArtistNameAsync(artistName As String) As Task(Of IntegerResult)
        If String.IsNullOrWhiteSpace(artistName) Then Return New IntegerResult(0)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT TOP 1 ArtistId FROM [Artists] WHERE ArtistName=@ArtistName; IF @@ROWCOUNT=0 BEGIN INSERT INTO [Artists] (ArtistName) VALUES (@ArtistName) SELECT CAST(SCOPE_IDENTITY() AS int) END", connection)
                    command.Parameters.Add("@ArtistName", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(artistName, 250).Trim
                    Dim id As Object = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                    Return New IntegerResult(If(id Is Nothing OrElse id Is DBNull.Value, 0, CInt(id)))
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ex) With {.FailMessage = ___BRDebug.ReportError(artistName, ex, True, False)}
        End Try
    End Function

End Class

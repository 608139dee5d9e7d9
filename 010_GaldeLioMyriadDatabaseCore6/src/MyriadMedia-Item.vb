Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Partial Public Class MyriadMedia

    Implements GaldeLio.MyriadDatabaseCore6.Media.IMedia

#Region "Public Properties"

#End Region

#Region "Public Methods"

#Region "Read Operations"

    ''' <summary>Read the all the strings in the MediaCopyrght field where teh file name contains the specified string.</summary>
    ''' <param name="containsString">(Optional) the string to search the FileName filed for (case-insensitive).</param>
    ''' <returns>A list of file names matching the contains criteria.</returns>
    ''' <remarks>Duplicate are discarded.</remarks>
    Public Async Function ReadAllCopyrightFieldEntriesAsync(fieldName As String, Optional containsString As String = "") As Task(Of List(Of String))
        ' In Visual Basic, Nothing compares equal to "", so a null field name also returns
        ' Nothing. Callers get Nothing here, not an empty list.
        If fieldName = "" Then Return Nothing
        Return Await ReadSingleStringListAsync(fieldName, "MediaCopyright", containsString)
    End Function


    ''' <summary>Read the all the strings in the AlbumTitle field that most contail the specified value.</summary>
    ''' <param name="containsString">(Optional) the string to search the FileName filed for (case-insensitive).</param>
    ''' <returns>A list of file names matching the contains criteria.</returns>
    ''' <remarks>Duplicate are discarded.</remarks>
    Public Async Function ReadAllAlbumTitlesAsync(Optional containsString As String = "") As Task(Of List(Of String))
        Return Await ReadSingleStringListAsync("AlbumTitle", "Albums", containsString)
    End Function


    ''' <summary>Read the all the strings in the AlbumTitle field that most contail the specified value.</summary>
    ''' <param name="containsString">(Optional) the string to search the FileName filed for (case-insensitive).</param>
    ''' <returns>A list of item descriptions matching the contains criteria.</returns>
    ''' <remarks>Duplicate are discarded.</remarks>
    Public Async Function ReadAllDescriptionsAsync(Optional containsString As String = "") As Task(Of List(Of String))
        Return Await ReadSingleStringListAsync("ItemDescription", "Media", containsString)
    End Function


    ''' <summary>Read the all the strings in the ItemTitles table where theitem title contains the specified value.</summary>
    ''' <param name="containsString">(Optional) the string to search the FileName filed for (case-insensitive).</param>
    ''' <returns>A list of item titles matching the contains criteria.</returns>
    ''' <remarks>Duplicate are discarded.</remarks>
    Public Async Function ReadAllItemTitleStringsAsync(Optional containsString As String = "") As Task(Of List(Of String))
        Return Await ReadSingleStringListAsync("ItemTitle", "ItemTitles", containsString)
    End Function


    ''' <summary>Read the all the strings in the Artists table where the ArtistName contains the specified value.</summary>
    ''' <param name="containsString">(Optional) the string to search the FileName filed for (case-insensitive).</param>
    ''' <returns>A list of artist names matching the contains criteria.</returns>
    ''' <remarks>Duplicate are discarded.</remarks>
    Public Async Function ReadAllArtistNamesAsync(Optional containsString As String = "") As Task(Of List(Of String))
        Return Await ReadSingleStringListAsync("ArtistName", "Artists", containsString)
    End Function

#End Region


#End Region

#Region "Private Properties"

#End Region

#Region "Private Methods"

#Region "Write Methods"

    ''' <summary>
    ''' Writes a new media item to the database based on the supplied media item future move.
    ''' </summary>
    ''' <param name="futureMove">The <see cref="MediaItemFutureMove"/> specifies the new media item details.</param>
    ''' <param name="updateLastModifiedDate">If <see langword="true"/>, the media items "LastUpdated" field will be appropriately updated.</param>
    ''' <returns>If successful, the integer "Result" property contains the media reference number of the newly created media item.
    ''' If an integer is returned with a value of less than zero, the move may (or not) have succeed but the new media item's reference is not available.
    ''' All results should contain a class-level error message if the result value is less than zero</returns>
    Public Async Function WriteNewMediaItemFutureMoveAsync(futureMove As MediaItemFutureMove, updateLastModifiedDate As Boolean) As Task(Of IntegerResult)

        ___BRDebug.EnterMethod2(DebugMode, "", "WriteNewMediaItemFutureMoveAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-FutureMoves.vb", 447)

        Try

            ' Get database connection 
            Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                ' SELECT SCOPE_IDENTITY in the same batch returns the identity made by this
                ' insert, not one made by a trigger or by another session.
                Using cm As New SqlCommand("INSERT INTO [MediaFutureMoves] ([MediaId],[StationId],[Description],[Settings],[MoveDateTimeUtc],[MovePlays],[Status]) VALUES (@MediaId,@StationId,@Description,@Settings,@MoveDateTimeUtc,@MovePlays,@Status); SELECT SCOPE_IDENTITY();", cn)

                    cm.Parameters.Add("@MediaId", SqlDbType.Int).Value = futureMove.MediaId
                    cm.Parameters.Add("@StationId", SqlDbType.Int).Value = futureMove.StationId
                    ' A missing description is stored as an empty string, not NULL.
                    cm.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = If(futureMove.Description, String.Empty)

                    ' A settings object that fails to serialise is dropped and the row is
                    ' still written with NULL Settings. The insert is not aborted.
                    Dim futureMoveSettings = String.Empty
                    If futureMove.Settings IsNot Nothing Then
                        Try
                            futureMoveSettings = JsonConvert.SerializeObject(futureMove.Settings)
                        Catch
                            futureMoveSettings = String.Empty
                        End Try
                    End If
                    ' Empty or whitespace-only JSON is stored as NULL rather than as an empty
                    ' string.
                    cm.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(futureMoveSettings), futureMoveSettings, DBNull.Value)

                    If futureMove.MoveDateTimeUtc IsNot Nothing Then
                        ' ToUniversalTime treats a value of Unspecified kind as local time and
                        ' shifts it, so callers must pass a Local or Utc kind. A value that is
                        ' already Utc is left unchanged.
                        cm.Parameters.Add("@MoveDateTimeUtc", SqlDbType.DateTime).Value = futureMove.MoveDateTimeUtc.Value.ToUniversalTime()
                    Else
                        cm.Parameters.Add("@MoveDateTimeUtc", SqlDbType.DateTime).Value = DBNull.Value
                    End If

                    ' The play count and the date are each optional and are written exactly as
                    ' supplied. Either or both may be NULL.
                    If futureMove.MovePlays IsNot Nothing Then
                        cm.Parameters.Add("@MovePlays", SqlDbType.Int).Value = futureMove.MovePlays.Value
                    Else
                        cm.Parameters.Add("@MovePlays", SqlDbType.Int).Value = DBNull.Value
                    End If

                    ' Status is stored as its integer value, so renumbering the enum changes
                    ' the meaning of rows already stored.
                    cm.Parameters.Add("@Status", SqlDbType.Int).Value = CType(futureMove.Status, Integer)

                    Dim result = Await cm.ExecuteScalarAsync
                    Dim LastReference As Integer = 0
                    ' SCOPE_IDENTITY returns a numeric value, so it is read through ToString
                    ' and parsed (for example "42" gives 42). A DBNull result is not Nothing,
                    ' but its text is empty, so TryParse fails and the call returns -1.
                    If result IsNot Nothing AndAlso Integer.TryParse(result.ToString, LastReference) Then

                        ___BRDebug.Append($"Added Reference '{LastReference}'", DebugMode, DebugIndent.None)

                        ' This runs only after the new row exists. If it throws, the catch
                        ' below returns a failed result even though the future move was
                        ' inserted.
                        If updateLastModifiedDate Then
                            Await WriteItemLastUpdatedAsync(futureMove.MediaId, DateTime.UtcNow, True)
                        End If

                        _MyriadDatabase.MetricsWatcher.TrackEvent("WriteNewMediaItemFutureMoveAsync")
                        Return New IntegerResult(LastReference)

                    Else
                        ___BRDebug.Append("Failed to retrieve the new Reference after inserting the Media Item Future Move.", DebugMode, DebugIndent.None)
                        ' A result of -1 means the row may have been inserted but its
                        ' reference is unknown. Callers must not treat it as proof that
                        ' nothing was written.
                        Return New IntegerResult(-1) With {.FailMessage = My.Resources.DatabaseResources.FailedToRetrieveNewReferenceAfterInsertingMediaItemFutureMoveText}
                    End If

                End Using ' Command

            End Using ' Connection

        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("adding a media item future move to the Database", ex, True, False)
            ' Any failure, including opening the connection, returns a result carrying the
            ' exception and the reported message.
            Return New IntegerResult(ex) With {.FailMessage = msg}
        Finally
            ' Placed in Finally so the exit is traced on every return path, including the
            ' early returns inside the Using blocks.
            ___BRDebug.ExitMethod2(DebugMode, "", "WriteNewMediaItemFutureMoveAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia-FutureMoves.vb", 510)
        End Try

    End Function


#End Region

#End Region

End Class

' Deleting an item from the library: its files go to the recycle folder with its metadata (where a
' previous version can be restored from), its rows go, and its Media row stays as a tombstone.
Imports System.Data.SqlClient
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' The item's tables other than Media, cleared when it is deleted.
    ''' </summary>
    Private Shared ReadOnly ItemChildTables As String() = {"MediaArtists", "MediaAttributes", "MediaCopyright", "MediaNotes", "MediaInfos", "MediaScheduling", "MediaCustomFields"}

    Public Async Function DeleteItemAsync(mediaId As Integer, progress As ProgressClass, silentMode As Boolean) As Task(Of Boolean)
        Dim flags As WriteMediaItemFlags = If(silentMode, WriteMediaItemFlags.SilentMode, WriteMediaItemFlags.None)
        Dim result As BooleanResult = Await DeleteItemAsync(mediaId, progress, New Media.DeleteItemParams(flags))
        Return result IsNot Nothing AndAlso result.Result
    End Function

    ''' <summary>
    ''' Deletes the item. An id with no item succeeds at once. With LastModifiedDateUtc set, an item
    ''' changed since then is left alone. Unless InhibitRecycle is set, its files and metadata are
    ''' moved to a recycle folder stamped with the time; otherwise its files are removed. Unless
    ''' InhibitTombstoning is set, the Media row stays, marked deleted with the time, so the id
    ''' is seen as deleted rather than never used.
    ''' </summary>
    Public Async Function DeleteItemAsync(mediaId As Integer, progress As ProgressClass, Optional params As Media.DeleteItemParams = Nothing) As Task(Of BooleanResult)
        If params Is Nothing Then params = New Media.DeleteItemParams
        Dim silentMode As Boolean = params.Flags.HasFlag(WriteMediaItemFlags.SilentMode)
        If Not IsMediaIdValid(mediaId) Then Return New BooleanResult(False) With {.FailMessage = My.Resources.MediaResources.InvalidMediaIdText}

        Try
            Dim status As ReadItemStatusResult = Await ReadItemStatusAsync(mediaId, silentMode)
            If status Is Nothing OrElse status.ItemStatus = MediaItem.ItemStatusFlags.Deleted Then Return New BooleanResult(True)
            If params.LastModifiedDateUtc.HasValue AndAlso status.LastModifiedUtc > ModGeneral.Truncate(params.LastModifiedDateUtc.Value, TimeSpan.FromSeconds(1)) Then
                Return New BooleanResult(False) With {.FailMessage = status.ToString}
            End If

            Dim deletedUtc As DateTime = ModGeneral.Truncate(DateTime.UtcNow, TimeSpan.FromSeconds(1))
            If Not params.Flags.HasFlag(WriteMediaItemFlags.InhibitRecycle) Then
                RecycleItemFiles(mediaId, deletedUtc, silentMode)
            Else
                RemoveItemFiles(mediaId)
            End If

            Using connection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using transaction = connection.BeginTransaction
                    For Each table In ItemChildTables
                        Using command As New SqlCommand($"DELETE FROM [{table}] WHERE MediaId=@MediaId", connection, transaction)
                            command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                            Await command.ExecuteNonQueryAsync
                        End Using
                    Next
                    Dim mediaSql As String = If(params.Flags.HasFlag(WriteMediaItemFlags.InhibitTombstoning),
                        "DELETE FROM [Media] WHERE MediaId=@MediaId",
                        "UPDATE [Media] SET ItemStatus=@Deleted, ItemStatusReference=NULL, DeleteDateUtc=@DeletedUtc, LastModifiedDateUtc=@DeletedUtc WHERE MediaId=@MediaId")
                    Using command As New SqlCommand(mediaSql, connection, transaction)
                        command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                        command.Parameters.Add("@Deleted", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                        command.Parameters.Add("@DeletedUtc", SqlDbType.DateTime).Value = deletedUtc
                        Await command.ExecuteNonQueryAsync
                    End Using
                    transaction.Commit()
                End Using
            End Using

            _ReadItemCache.Keys.Where(Function(k) k.Item1 = mediaId).ToList.ForEach(Sub(k) _ReadItemCache.TryRemove(k, Nothing))
            RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.ItemDeleted))
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.DeletingMediaItem0Text, mediaId), ex, silentMode, False)}
        End Try
    End Function

    ''' <summary>
    ''' Empties an item but keeps it: its files go to the recycle folder, as when it is deleted,
    ''' and it is written back with no length. An id with no item succeeds at once.
    ''' </summary>
    Public Function RemoveItemContentAsync(mediaId As Integer) As Task(Of BooleanResult)
        If Not IsMediaIdValid(mediaId) Then Return Task.FromResult(New BooleanResult(False) With {.FailMessage = My.Resources.MediaResources.InvalidMediaIdText})
        Try
            Dim item As MediaItem = ReadEntireItem(mediaId, True)
            If item Is Nothing Then Return Task.FromResult(New BooleanResult(True))
            RecycleItemFiles(mediaId, ModGeneral.Truncate(DateTime.UtcNow, TimeSpan.FromSeconds(1)), True)
            item.TotalLength = TimeSpan.Zero
            Return Task.FromResult(New BooleanResult(WriteItem(item, MediaItemAdditionalInfoEnum.AllInfo, WriteMediaItemFlags.BypassSecurity)))
        Catch ex As Exception
            Return Task.FromResult(New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.DeletingMediaItem0Text, mediaId), ex, True, False)})
        End Try
    End Function

    ''' <summary>
    ''' The item's own files in its media folder: those named by its id, whatever the extension.
    ''' </summary>
    Private Function GetItemOwnFiles(mediaId As Integer) As List(Of String)
        Dim basePath As String = GetMediaItemBasePath(mediaId, DataLocations.LocationTypeEnum.LocalPrimary)
        If String.IsNullOrWhiteSpace(basePath) OrElse Not Directory.Exists(basePath) Then Return New List(Of String)
        Return Directory.GetFiles(basePath, GetMediaItemFileTitle(mediaId) & ".*", SearchOption.TopDirectoryOnly).ToList
    End Function

    ''' <summary>
    ''' Moves the item's files into its recycle folder for the time, beside an XML copy of its
    ''' metadata that a previous-version restore reads.
    ''' </summary>
    Private Sub RecycleItemFiles(mediaId As Integer, deletedUtc As DateTime, silentMode As Boolean)
        Dim recyclePath As String = GetMediaItemRecyclePath(mediaId, deletedUtc, True, silentMode)
        If String.IsNullOrWhiteSpace(recyclePath) Then Return
        Dim item As MediaItem = ReadItem(mediaId, 0, 0, MediaItemAdditionalInfoEnum.ALL, MediaItemExtraInfoEnum.None, False, True)
        If item IsNot Nothing AndAlso item.ContentExists <> -1 Then
            item.Xml(FieldContentsTypeEnum.Full).Save(Path.Combine(recyclePath, GetMediaItemFileTitle(mediaId) & ".xml"))
        End If
        For Each file In GetItemOwnFiles(mediaId)
            IO.File.Move(file, Path.Combine(recyclePath, Path.GetFileName(file)))
        Next
    End Sub

    Private Sub RemoveItemFiles(mediaId As Integer)
        For Each file In GetItemOwnFiles(mediaId)
            IO.File.Delete(file)
        Next
    End Sub

    ''' <summary>
    ''' Removes a title that no item uses any more.
    ''' </summary>
    Public Async Function DeleteItemTitleAsync(itemTitleId As Integer) As Task(Of BooleanResult)
        Try
            Using connection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("DELETE FROM [ItemTitles] WHERE ItemTitleId=@ItemTitleId AND NOT EXISTS (SELECT 1 FROM [Media] WHERE Media.ItemTitleId=@ItemTitleId)", connection)
                    command.Parameters.Add("@ItemTitleId", SqlDbType.Int).Value = itemTitleId
                    Await ExecuteNonQueryRetryAsync(command, 5, 250)
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError(My.Resources.DatabaseResources.DeletingMediaItemFromDatabaseText, ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' Removes the links of news stories to the item from the news database the connection
    ''' string names.
    ''' </summary>
    Public Shared Async Function DeleteNewsStoryMediaAttachmentFromDatabaseAsync(newsConnectionString As String, mediaId As Integer) As Task(Of BooleanResult)
        Try
            Using connection As New SqlConnection(newsConnectionString)
                Await connection.OpenAsync
                Using command As New SqlCommand("DELETE FROM [StoryMedia] WHERE [MediaId]=@MediaId", connection)
                    command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    Await command.ExecuteNonQueryAsync
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(ex)
        End Try
    End Function

End Class

' The library's media ranges (the id blocks set aside for each item type), the free ids in a
' range, an item's status row, and the reservation of an id while an item is imported into it.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadMedia

#Region "Media ranges"

    ''' <summary>
    ''' A range from its MediaRanges row; its settings are stored as JSON.
    ''' </summary>
    Private Shared Function FillMediaRangeFromDataReader(reader As SqlDataReader) As MediaRange
        Dim range As New MediaRange(SafeItem(Of Integer)(reader, "StartId", 0), SafeItem(Of Integer)(reader, "EndId", 0), SafeItem(Of MediaItemTypes)(reader, "ItemType", MediaItemTypes.Other)) With {
            .IsSweeper = SafeItem(Of Boolean)(reader, "IsSweeper", False)}
        Dim settingsJson As String = SafeItem(reader, "Settings", "")
        If settingsJson > "" Then
            Try
                range.Settings = JsonConvert.DeserializeObject(Of MediaRangeSettings)(settingsJson)
            Catch ex As Exception
                ' Settings that can't be read leave the range's defaults.
            End Try
        End If
        Return range
    End Function

    ''' <summary>
    ''' Every range, lowest first; Nothing when they can't be read.
    ''' </summary>
    Public Function ReadMediaRanges() As List(Of MediaRange)
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Using command As New SqlCommand("SELECT * FROM [MediaRanges] ORDER BY StartId ASC", connection)
                    Dim ranges As New List(Of MediaRange)
                    Using reader = ExecuteReaderRetry(command, 5, 250)
                        Do While reader.Read
                            ranges.Add(FillMediaRangeFromDataReader(reader))
                        Loop
                    End Using
                    Return ranges
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The ranges of one item type, lowest first; Nothing when they can't be read.
    ''' </summary>
    Public Function ReadMediaRanges(itemType As MyriadItemTypes) As List(Of MediaRange)
        Return ReadMediaRanges()?.Where(Function(r) CInt(r.ItemType) = CInt(itemType)).ToList
    End Function

    ''' <summary>
    ''' The range holding the id; Nothing when none does.
    ''' </summary>
    Public Function ReadMediaRangeForId(mediaId As Integer) As MediaRange
        Return ReadMediaRanges()?.FirstOrDefault(Function(r) r.StartId <= mediaId AndAlso mediaId <= r.EndId)
    End Function

    ''' <summary>
    ''' Installs the media packs (each a .zip or a folder, unpacked under unpackFolder) into free ids of
    ''' their items' types: the files they list, with the id each went into and its outcome; Nothing,
    ''' with the reason, when a pack can't be read.
    ''' </summary>
    Public Async Function ImportMediaPackAsync(locations As IEnumerable(Of String), unpackFolder As String, checkProgress As ProgressItem, importProgress As ProgressItem) As Task(Of ObjectResult(Of List(Of ImportFileDetailsClass)))
        Dim files As New List(Of ImportFileDetailsClass)
        Dim manager As New MediaPackManager(_MyriadDatabase)
        For Each location In locations
            Dim result = Await manager.ImportMediaPackFilesAsync(location, IO.Path.Combine(unpackFolder, files.Count.ToString), checkProgress, importProgress)
            If result.Result Is Nothing Then Return result
            files.AddRange(result.Result)
        Next
        Return New ObjectResult(Of List(Of ImportFileDetailsClass))(files)
    End Function

    ''' <summary>
    ''' The item type of the range holding the id; Found is False when no range holding it gives a type.
    ''' </summary>
    Public Function ReadItemTypeFromMediaRangeForId(mediaId As Integer) As ReadItemTypeFromRangeResult
        Dim range = ReadMediaRangeForId(mediaId)
        If range Is Nothing OrElse range.ItemType = MediaItemTypes.Unknown Then Return New ReadItemTypeFromRangeResult
        Return New ReadItemTypeFromRangeResult With {.Found = True, .ItemType = range.ItemType, .IsSweeper = range.IsSweeper}
    End Function

    ''' <summary>
    ''' The item type to use for the item: with Ranges among the sources, that of the range holding
    ''' its id when the range gives a type (the stored ranges when none are passed); else the item's
    ''' own type.
    ''' </summary>
    Public Function ReadItemTypeByMediaItem(mediaItem As MediaItem, sources As ItemSourceFlags, mediaRanges As List(Of MediaRange)) As ReadItemTypeResult
        Dim result As New ReadItemTypeResult With {.MediaId = mediaItem.MediaId, .MediaItem = mediaItem,
            .ItemSource = ItemSourceFlags.MediaItemType, .ItemType = mediaItem.ItemType, .IsSweeper = mediaItem.IsSweeper}
        If sources.HasFlag(ItemSourceFlags.Ranges) Then
            Dim range = If(mediaRanges, ReadMediaRanges())?.FirstOrDefault(Function(r) r.StartId <= mediaItem.MediaId AndAlso mediaItem.MediaId <= r.EndId)
            If range IsNot Nothing AndAlso range.ItemType <> MediaItemTypes.Unknown Then
                result.ItemSource = ItemSourceFlags.Ranges
                result.ItemType = range.ItemType
                result.IsSweeper = range.IsSweeper
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' As ReadItemTypeByMediaItem for the item of that id; when no such item exists, the type of the
    ''' range holding the id (with Ranges among the sources), else an Unknown source.
    ''' </summary>
    Public Function ReadItemTypeByMediaId(mediaId As Integer, sources As ItemSourceFlags, mediaRanges As List(Of MediaRange)) As ReadItemTypeResult
        Dim mediaItem As MediaItem = If(mediaId > 0, ReadItem(mediaId, True), Nothing)
        If mediaItem IsNot Nothing Then Return ReadItemTypeByMediaItem(mediaItem, sources, mediaRanges)
        Dim result As New ReadItemTypeResult With {.MediaId = mediaId, .ItemSource = ItemSourceFlags.Unknown}
        If sources.HasFlag(ItemSourceFlags.Ranges) Then
            Dim range = If(mediaRanges, ReadMediaRanges())?.FirstOrDefault(Function(r) r.StartId <= mediaId AndAlso mediaId <= r.EndId)
            If range IsNot Nothing AndAlso range.ItemType <> MediaItemTypes.Unknown Then
                result.ItemSource = ItemSourceFlags.Ranges
                result.ItemType = range.ItemType
                result.IsSweeper = range.IsSweeper
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Replaces the stored ranges with these, in one transaction.
    ''' </summary>
    Public Shared Function WriteMediaRanges(connection As SqlConnection, ranges As IEnumerable(Of MediaRange)) As BooleanResult
        Try
            Using transaction = connection.BeginTransaction
                Using command As New SqlCommand("DELETE FROM [MediaRanges]", connection, transaction)
                    command.ExecuteNonQuery()
                End Using
                If ranges IsNot Nothing Then
                    For Each range In ranges
                        Using command As New SqlCommand("INSERT INTO [MediaRanges] (StartId,EndId,ItemType,IsSweeper,Settings) VALUES (@StartId,@EndId,@ItemType,@IsSweeper,@Settings)", connection, transaction)
                            command.Parameters.Add("@StartId", SqlDbType.Int).Value = range.StartId
                            command.Parameters.Add("@EndId", SqlDbType.Int).Value = range.EndId
                            command.Parameters.Add("@ItemType", SqlDbType.Int).Value = CInt(range.ItemType)
                            command.Parameters.Add("@IsSweeper", SqlDbType.Bit).Value = range.IsSweeper
                            command.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = JsonConvert.SerializeObject(range.Settings)
                            command.ExecuteNonQuery()
                        End Using
                    Next
                End If
                transaction.Commit()
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError(My.Resources.DatabaseResources.CreatingCommandToSaveMediaRangesToDatabaseText, ex, True, False)}
        End Try
    End Function

    ''' <summary>
    ''' Up to count ids from startId to endId that no item holds, lowest first: an id is free when
    ''' it has no Media row or only a deleted item's tombstone (a reserved row holds its id).
    ''' </summary>
    Public Async Function ReadAvailableMediaIdsAsync(startId As Integer, endId As Integer, count As Integer) As Task(Of ObjectResult(Of List(Of Integer)))
        Dim freeIds As New List(Of Integer)
        If count <= 0 OrElse endId < startId Then Return New ObjectResult(Of List(Of Integer))(freeIds)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("SELECT MediaId FROM [Media] WHERE MediaId BETWEEN @StartId AND @EndId AND (ItemStatus IS NULL OR ItemStatus<>@Deleted) ORDER BY MediaId", connection)
                    command.Parameters.Add("@StartId", SqlDbType.Int).Value = startId
                    command.Parameters.Add("@EndId", SqlDbType.Int).Value = endId
                    command.Parameters.Add("@Deleted", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                    Dim nextId As Integer = startId
                    Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                        Do While freeIds.Count < count AndAlso Await reader.ReadAsync
                            Dim usedId As Integer = SafeItem(Of Integer)(reader, "MediaId", 0)
                            Do While nextId < usedId AndAlso freeIds.Count < count
                                freeIds.Add(nextId)
                                nextId += 1
                            Loop
                            nextId = Math.Max(nextId, usedId + 1)
                        Loop
                    End Using
                    Do While nextId <= endId AndAlso freeIds.Count < count
                        freeIds.Add(nextId)
                        nextId += 1
                    Loop
                End Using
            End Using
            Return New ObjectResult(Of List(Of Integer))(freeIds)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of Integer))(CType(Nothing, List(Of Integer)), ex)
        End Try
    End Function

    ''' <summary>
    ''' The first id of the user's personal range that no item holds; 0 when there is no user, no
    ''' range, no free id or the read fails. systemRequested (a recording the user did not start)
    ''' reports nothing.
    ''' </summary>
    Public Function FindFirstAvailablePersonalMediaId(user As MyriadUser, systemRequested As Boolean) As Integer
        Dim range = user?.MyriadPermissions?.MediaItems
        If range Is Nothing OrElse range.PersonalMediaRangeStartId <= 0 OrElse range.PersonalMediaRangeEndId < range.PersonalMediaRangeStartId Then Return 0
        Dim inUse = ReadIdsInUse(range.PersonalMediaRangeStartId, range.PersonalMediaRangeEndId, False, systemRequested)
        If inUse Is Nothing Then Return 0
        For id = range.PersonalMediaRangeStartId To range.PersonalMediaRangeEndId
            If Not inUse.Contains(id) Then Return id
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The ids from startId to endId that have a Media row, lowest first; a deleted item's
    ''' tombstone counts only when includeDeletedItems is set. Nothing when the read fails.
    ''' </summary>
    Public Function ReadIdsInUse(startId As Integer, endId As Integer, includeDeletedItems As Boolean, silentMode As Boolean) As List(Of Integer)
        Try
            Dim usedIds As New List(Of Integer)
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                Using command As New SqlCommand("SELECT MediaId FROM [Media] WHERE MediaId BETWEEN @StartId AND @EndId" &
                                                If(includeDeletedItems, "", " AND (ItemStatus IS NULL OR ItemStatus<>@Deleted)") & " ORDER BY MediaId", connection)
                    command.Parameters.Add("@StartId", SqlDbType.Int).Value = startId
                    command.Parameters.Add("@EndId", SqlDbType.Int).Value = endId
                    command.Parameters.Add("@Deleted", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                    Using reader = ExecuteReaderRetry(command, 5, 250)
                        Do While reader.Read
                            usedIds.Add(SafeItem(Of Integer)(reader, "MediaId", 0))
                        Loop
                    End Using
                End Using
            End Using
            Return usedIds
        Catch ex As Exception
            ___BRDebug.ReportError($"reading the media ids in use from {startId} to {endId}", ex, silentMode, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The first free id from startId on: up to the end of the range holding startId when
    ''' limited to it (and there is one), else up to the highest id. 0 when there is none.
    ''' </summary>
    Public Function ReadFirstAvailableId(startId As Integer, limitToRange As Boolean) As Integer
        Dim endId As Integer = CInt(_MyriadDatabase.MaxMediaId)
        If limitToRange Then
            Dim range As MediaRange = ReadMediaRangeForId(startId)
            If range IsNot Nothing Then endId = range.EndId
        End If
        Dim result = Task.Run(Function() ReadAvailableMediaIdsAsync(Math.Max(startId, 1), endId, 1)).Result
        Return If(result?.Result?.FirstOrDefault, 0)
    End Function

    ''' <summary>
    ''' The first id in the ranges of the item type (lowest range first) that an item can take: one
    ''' with no item, or whose item is a deleted one's tombstone, an unused empty item (length
    ''' below 0, not reserved) or one whose end date has passed, each unless excluded. 0 when
    ''' there is none.
    ''' </summary>
    Public Function FindFirstAvailableIdByItemType(itemType As MyriadItemTypes, excludeDeletedItems As Boolean, excludeUnusedItems As Boolean, excludeItemsWithExpiringEmbargoes As Boolean) As Integer
        Dim ranges As List(Of MediaRange) = ReadMediaRanges(itemType)
        If ranges Is Nothing Then Return 0
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                For Each range In ranges.OrderBy(Function(r) r.StartId)
                    Dim taken As New Dictionary(Of Integer, Boolean)
                    Using command As New SqlCommand("SELECT MediaId, ItemStatus, [Length], EndDateUtc FROM [Media] WHERE MediaId BETWEEN @StartId AND @EndId", connection)
                        command.Parameters.Add("@StartId", SqlDbType.Int).Value = range.StartId
                        command.Parameters.Add("@EndId", SqlDbType.Int).Value = range.EndId
                        Using reader = ExecuteReaderRetry(command, 5, 250)
                            Do While reader.Read
                                Dim status As Integer = SafeItem(Of Integer)(reader, "ItemStatus", 0)
                                Dim endDateUtc As DateTime = SafeItem(Of DateTime)(reader, "EndDateUtc", DateTime.MaxValue)
                                Dim usable As Boolean =
                                    (Not excludeDeletedItems AndAlso status = MediaItem.ItemStatusFlags.Deleted) OrElse
                                    (Not excludeUnusedItems AndAlso SafeItem(Of Double)(reader, "Length", 0) < 0 AndAlso (status And RESERVATION_STATUS_BITS) = 0) OrElse
                                    (Not excludeItemsWithExpiringEmbargoes AndAlso endDateUtc < DateTime.UtcNow)
                                taken(SafeItem(Of Integer)(reader, "MediaId", 0)) = Not usable
                            Loop
                        End Using
                    End Using
                    For mediaId As Integer = Math.Max(range.StartId, 1) To range.EndId
                        Dim isTaken As Boolean
                        If Not taken.TryGetValue(mediaId, isTaken) OrElse Not isTaken Then Return mediaId
                    Next
                Next
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToFindFirstAvailableMediaIdText, ex, True, False)
        End Try
        Return 0
    End Function

#End Region

#Region "Item status and reservations"

    ''' <summary>
    ''' The status of the first row the command selects; a result holding Nothing when there is
    ''' none. The id is the row's MediaId, or the command's @MediaId.
    ''' </summary>
    Private Async Function ReadItemStatusInternalAsync(command As SqlCommand) As Task(Of ObjectResult(Of ReadItemStatusResult))
        Try
            Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                If Not Await reader.ReadAsync Then Return New ObjectResult(Of ReadItemStatusResult)(CType(Nothing, ReadItemStatusResult))
                Dim status As New ReadItemStatusResult With {
                    .ItemTitle = SafeItem(reader, "ItemTitle", Nothing),
                    .ItemStatus = SafeItem(Of MediaItem.ItemStatusFlags)(reader, "ItemStatus", MediaItem.ItemStatusFlags.None),
                    .ItemStatusReference = SafeItem(reader, "ItemStatusReference", Nothing),
                    .TotalLength = TimeSpan.FromSeconds(SafeItem(Of Double)(reader, "Length", 0)),
                    .LastModifiedUtc = ModGeneral.Truncate(SafeItem(Of DateTime)(reader, "LastModifiedDateUtc", DateTime.MinValue), TimeSpan.FromSeconds(1))}
                status.MediaId = SafeItem(Of Integer)(reader, "MediaId", 0)
                If status.MediaId = 0 AndAlso command.Parameters.Contains("@MediaId") Then status.MediaId = CInt(command.Parameters("@MediaId").Value)
                Return New ObjectResult(Of ReadItemStatusResult)(status)
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of ReadItemStatusResult)(CType(Nothing, ReadItemStatusResult), ex)
        End Try
    End Function

    ''' <summary>
    ''' The modification time, status, content type, guid and length of each of the items that
    ''' exist; ids with no row are left out.
    ''' </summary>
    Public Async Function ReadItemsModifiedAsync(mediaIds As List(Of Integer)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        If mediaIds Is Nothing OrElse mediaIds.Count = 0 Then Return New ObjectResult(Of List(Of MediaItemsModifiedSinceResult))(New List(Of MediaItemsModifiedSinceResult))
        Dim names = mediaIds.Select(Function(id, i) $"@Id{i}").ToList
        Return Await ReadItemsModifiedInternalAsync($"MediaId IN ({String.Join(",", names)})",
                                                    names.Select(Function(n, i) New SqlParameter(n, SqlDbType.Int) With {.Value = mediaIds(i)}))
    End Function

    ''' <summary>
    ''' As ReadItemsModifiedAsync, for the items from startMediaId to endMediaId inclusive.
    ''' </summary>
    Public Function ReadItemsModifiedByRangeAsync(startMediaId As Integer, endMediaId As Integer) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Return ReadItemsModifiedSinceAsync(Nothing, startMediaId, endMediaId)
    End Function

    ''' <summary>
    ''' As ReadItemsModifiedAsync, for the items modified at or after modifiedSinceUtc (every item
    ''' when it is Nothing), within the id range when its bounds are given.
    ''' </summary>
    Public Function ReadItemsModifiedSinceAsync(modifiedSinceUtc As Date?, startMediaId As Integer?, endMediaId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Dim conditions As New List(Of String), params As New List(Of SqlParameter)
        If modifiedSinceUtc.HasValue Then
            conditions.Add("LastModifiedDateUtc>=@ModifiedSinceUtc")
            params.Add(New SqlParameter("@ModifiedSinceUtc", SqlDbType.DateTime) With {.Value = modifiedSinceUtc.Value})
        End If
        If startMediaId.HasValue Then
            conditions.Add("MediaId>=@StartId")
            params.Add(New SqlParameter("@StartId", SqlDbType.Int) With {.Value = startMediaId.Value})
        End If
        If endMediaId.HasValue Then
            conditions.Add("MediaId<=@EndId")
            params.Add(New SqlParameter("@EndId", SqlDbType.Int) With {.Value = endMediaId.Value})
        End If
        Return ReadItemsModifiedInternalAsync(If(conditions.Count = 0, "1=1", String.Join(" AND ", conditions)), params)
    End Function

    Private Async Function ReadItemsModifiedInternalAsync(whereSql As String, params As IEnumerable(Of SqlParameter)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand($"SELECT MediaId, LastModifiedDateUtc, ItemStatus, ContentType, Guid, [Length] FROM [Media] WHERE {whereSql} ORDER BY MediaId", connection)
                    command.Parameters.AddRange(params.ToArray)
                    Dim items As New List(Of MediaItemsModifiedSinceResult)
                    Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                        While Await reader.ReadAsync()
                            items.Add(New MediaItemsModifiedSinceResult With {
                                .MediaId = SafeItem(Of Integer)(reader, "MediaId", 0),
                                .LastModifiedUtc = Date.SpecifyKind(SafeItem(Of Date)(reader, "LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc),
                                .ItemStatus = SafeItem(Of MediaItem.ItemStatusFlags)(reader, "ItemStatus", MediaItem.ItemStatusFlags.None),
                                .ContentType = SafeItem(Of MediaContentTypesEnum)(reader, "ContentType", Nothing),
                                .Guid = SafeItem(Of Guid)(reader, "Guid", Guid.Empty),
                                .TotalLength = TimeSpan.FromSeconds(SafeItem(Of Double)(reader, "Length", 0))})
                        End While
                    End Using
                    Return New ObjectResult(Of List(Of MediaItemsModifiedSinceResult))(items)
                End Using
            End Using
        Catch ex As Exception
            Dim message = ___BRDebug.ReportError("reading the last modified information of media items from the database", ex, True, False)
            Return New ObjectResult(Of List(Of MediaItemsModifiedSinceResult))(message, ex)
        End Try
    End Function

    ''' <summary>
    ''' The status bits a reservation sets and its release clears.
    ''' </summary>
    Private Const RESERVATION_STATUS_BITS As Integer = MediaItem.ItemStatusFlags.ReservedForImport Or MediaItem.ItemStatusFlags.ReservedForRecording Or MediaItem.ItemStatusFlags.MoveCopyInProgress

    ''' <summary>
    ''' Marks the id as taken while an item is imported into it. An existing row takes the status
    ''' and reference; otherwise an empty row (length -1) is added that shows what is being
    ''' imported, where and by whom.
    ''' </summary>
    Public Async Function ReserveItemAsync(mediaId As Integer, itemStatus As MediaItem.ItemStatusFlags, statusCaption As String, itemTitle As String, statusDetail As String, statusReference As String, Optional itemType As MediaItemTypes? = Nothing, Optional silentMode As Boolean = False) As Task(Of Boolean)
        If Not IsMediaIdValid(mediaId) Then Return False
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using transaction = connection.BeginTransaction
                    Using update As New SqlCommand("UPDATE [Media] SET ItemStatus=@ItemStatus, ItemStatusReference=@ItemStatusReference WHERE MediaId=@MediaId", connection, transaction)
                        update.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                        update.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(itemStatus)
                        update.Parameters.Add("@ItemStatusReference", SqlDbType.NVarChar).Value = TextOrNull(statusReference, 250)
                        If Await update.ExecuteNonQueryAsync = 0 Then
                            Dim itemTitleId As Object = DBNull.Value
                            If Not String.IsNullOrWhiteSpace(itemTitle) Then
                                Using title As New SqlCommand("SELECT TOP 1 ItemTitleId FROM [ItemTitles] WHERE ItemTitle=@ItemTitle; IF @@ROWCOUNT=0 BEGIN INSERT INTO [ItemTitles] (ItemTitle) VALUES (@ItemTitle) SELECT CAST(SCOPE_IDENTITY() AS int) END", connection, transaction)
                                    title.Parameters.Add("@ItemTitle", SqlDbType.NVarChar).Value = ModGeneral.StringLeft(itemTitle, 250).Trim
                                    itemTitleId = Await title.ExecuteScalarAsync
                                End Using
                            End If
                            Using insert As New SqlCommand("INSERT INTO [Media] (MediaId, ItemTitleId, DisplayAs, DisplayBy, ItemType, IsSweeper, ContentType, [Length], ItemStatus, ItemStatusReference, CreatedDateUtc, LastModifiedDateUtc) " &
                                                           "VALUES (@MediaId, @ItemTitleId, @DisplayAs, @DisplayBy, @ItemType, 0, @ContentType, -1, @ItemStatus, @ItemStatusReference, @NowUtc, @NowUtc)", connection, transaction)
                                insert.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                                insert.Parameters.Add("@ItemTitleId", SqlDbType.Int).Value = If(itemTitleId, DBNull.Value)
                                insert.Parameters.Add("@DisplayAs", SqlDbType.NVarChar).Value = TextOrNull(statusCaption, 250)
                                insert.Parameters.Add("@DisplayBy", SqlDbType.NVarChar).Value = TextOrNull(statusDetail, 250)
                                insert.Parameters.Add("@ItemType", SqlDbType.Int).Value = CInt(If(itemType, If(ReadMediaRangeForId(mediaId)?.ItemType, MediaItemTypes.Other)))
                                insert.Parameters.Add("@ContentType", SqlDbType.Int).Value = CInt(MediaContentTypesEnum.Main)
                                insert.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(itemStatus)
                                insert.Parameters.Add("@ItemStatusReference", SqlDbType.NVarChar).Value = TextOrNull(statusReference, 250)
                                insert.Parameters.Add("@NowUtc", SqlDbType.DateTime).Value = DateTime.UtcNow
                                Await insert.ExecuteNonQueryAsync
                            End Using
                        End If
                    End Using
                    transaction.Commit()
                End Using
            End Using
            _ReadItemCache.Keys.Where(Function(k) k.Item1 = mediaId).ToList.ForEach(Sub(k) _ReadItemCache.TryRemove(k, Nothing))
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadStatusForMediaItem0Text, mediaId), ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ends a reservation: an empty row that was never filled is removed; a filled row loses the
    ''' reservation bits and reference.
    ''' </summary>
    Public Async Function ReleaseReservedItemAsync(mediaId As Integer, silentMode As Boolean) As Task(Of Boolean)
        If Not IsMediaIdValid(mediaId) Then Return False
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("DELETE FROM [Media] WHERE MediaId=@MediaId AND [Length]<0 AND (ItemStatus & @ReservationBits)<>0; " &
                                                "UPDATE [Media] SET ItemStatus=ItemStatus & ~@ReservationBits, ItemStatusReference=NULL WHERE MediaId=@MediaId AND (ItemStatus & @ReservationBits)<>0", connection)
                    command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    command.Parameters.Add("@ReservationBits", SqlDbType.Int).Value = RESERVATION_STATUS_BITS
                    Await ExecuteNonQueryRetryAsync(command, 5, 250)
                End Using
            End Using
            _ReadItemCache.Keys.Where(Function(k) k.Item1 = mediaId).ToList.ForEach(Sub(k) _ReadItemCache.TryRemove(k, Nothing))
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadStatusForMediaItem0Text, mediaId), ex, silentMode, False)
            Return False
        End Try
    End Function

#End Region

End Class

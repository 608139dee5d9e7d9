' The media library's read path: the library's creation, the SELECT that every item read builds
' on, the short-lived cache of items read, and the synchronous read of several items.
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    Public Sub New(database As MyriadDatabase)
        _MyriadDatabase = database
        _ReadItemCache = New ConcurrentDictionary(Of Tuple(Of Integer, Integer), ReadItemCacheItem)
        _ReadItemCacheCleanupLock = New Object
        _DeleteExpiredMediaSemaphore = New Threading.SemaphoreSlim(1, 1)
    End Sub

#Region "Read SQL"

    ''' <summary>
    ''' Appends the columns FillMediaItemFromReader reads for the information asked for, then FROM
    ''' Media and the joins those columns need. The caller adds its own joins and WHERE clause, and
    ''' supplies @StationId and @AttributesStationID. Additional fields are SQL expressions added to
    ''' the column list as they are.
    ''' </summary>
    Private Sub AddReadMediaSelectSql(sql As StringBuilder, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, additionalFields As List(Of String), searchParams As SearchMediaParams)
        sql.Append(READMEDIA_BASIC_FIELDSSQL)
        sql.Append(READMEDIA_INFOS_FIELDSQL)

        Dim hasCopyright As Boolean = (additionalInfo And MediaItemAdditionalInfoEnum.Copyright) <> 0
        Dim hasAlbum As Boolean = (additionalInfo And MediaItemAdditionalInfoEnum.Album) <> 0
        Dim hasNotes As Boolean = (additionalInfo And MediaItemAdditionalInfoEnum.Notes) <> 0

        If (additionalInfo And (MediaItemAdditionalInfoEnum.Release Or MediaItemAdditionalInfoEnum.FirstReleaseYear)) <> 0 Then
            sql.Append(",Media.FirstReleaseYear")
        End If
        If hasCopyright Then
            sql.Append(",MediaCopyright.StartOffset,MediaCopyright.CopyrightTitle,MediaCopyright.Performer,MediaCopyright.RecordingNumber,MediaCopyright.RecordLabel" &
                       ",MediaCopyright.ISRC,MediaCopyright.License,MediaCopyright.Composer,MediaCopyright.Lyricist,MediaCopyright.Publisher,MediaCopyright.Promoter" &
                       ",MediaCopyright.Address,MediaCopyright.PRS,MediaCopyright.TotalDuration,MediaCopyright.MusicDuration" &
                       ",MediaCopyright.Custom1,MediaCopyright.Custom2,MediaCopyright.Custom3,MediaCopyright.Custom4")
        End If
        If extraInfo.HasFlag(MediaItemExtraInfoEnum.MostRecentPlay) Then
            sql.Append(",(SELECT MAX(PlayLogs.StartDateTimeUtc) FROM PlayLogs WHERE PlayLogs.MediaId=Media.MediaId AND PlayLogs.StationId=@StationId) AS MostRecentPlayUtc")
        End If
        If hasNotes Then
            sql.Append(",MN.Reference AS FirstNoteReference")
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.PerStationAttrs) <> 0 Then
            sql.Append(READMEDIA_PERSTATION_ATTRIBUTES_SQL)
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.PerStationCategories) <> 0 Then
            sql.Append(READMEDIA_ALLCATEGORIES_FIELDSQL)
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.CustomFields) <> 0 Then
            sql.Append(",(SELECT MediaCustomFields.FieldType AS ft, MediaCustomFields.FieldValue AS fv FROM MediaCustomFields WHERE MediaCustomFields.MediaId=Media.MediaId FOR XML PATH('cf'), ROOT ('cfs')) AS customFields")
        End If
        If hasAlbum Then
            sql.Append(",Media.AlbumId,Albums.AlbumTitle")
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.DeletedDate) <> 0 Then
            sql.Append(",Media.DeleteDateUtc")
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.ItemScheduling) <> 0 Then
            sql.Append(READMEDIA_SCHEDULING_FIELDSQL)
            ' Without the all-stations flag only the attributes station's scheduling is read.
            If (additionalInfo And MediaItemAdditionalInfoEnum.AllAttributesStations) = 0 Then
                sql.Append(" AND MediaScheduling.StationId=@AttributesStationID")
            End If
            sql.Append(READMEDIA_SCHEDULING_FIELDSQL_SUFFIX)
        End If
        If (additionalInfo And MediaItemAdditionalInfoEnum.MusicBrainzId) <> 0 Then
            sql.Append(",Media.OriginalMediaLocation,Media.MusicBrainzId")
        End If
        If additionalInfo = MediaItemAdditionalInfoEnum.ALL Then
            sql.Append(",Media.Revision,Media.SourceReference")
        End If
        If additionalFields IsNot Nothing Then
            For Each field As String In additionalFields
                If Not String.IsNullOrWhiteSpace(field) Then sql.Append(",").Append(field)
            Next
        End If

        sql.Append(" FROM ").Append(READMEDIA_FROM_SELECTSQL_SUFFIX)
        If hasCopyright Then sql.Append(" LEFT OUTER JOIN MediaCopyright ON MediaCopyright.MediaId=Media.MediaId ")
        If hasAlbum Then sql.Append(" LEFT OUTER JOIN Albums ON Albums.AlbumId=Media.AlbumId ")
        If hasNotes Then sql.Append(" OUTER APPLY (SELECT TOP 1 MediaNotes.Reference, MediaNotes.Notes FROM MediaNotes WHERE MediaNotes.MediaId=Media.MediaId ORDER BY MediaNotes.Reference) MN ")
    End Sub

#End Region

#Region "Read cache"

    ''' <summary>
    ''' Keeps the item, as read for the attributes station, for a second. A newer copy replaces
    ''' those held for every station, so a write never leaves an older copy to be read.
    ''' </summary>
    Private Sub CacheAdd(item As MediaItem, attributesStationId As Integer)
        If item Is Nothing Then Return
        For Each key In _ReadItemCache.Keys.Where(Function(k) k.Item1 = item.MediaId).ToList
            Dim removed As ReadItemCacheItem
            _ReadItemCache.TryRemove(key, removed)
        Next
        _ReadItemCache(Tuple.Create(item.MediaId, attributesStationId)) = New ReadItemCacheItem(item)
    End Sub

    ''' <summary>
    ''' The cached item read for the station with at least the information asked for; Nothing when
    ''' there is none, or it has expired.
    ''' </summary>
    Private Function GetFromCache(mediaId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum) As MediaItem
        Dim cached As ReadItemCacheItem
        If Not _ReadItemCache.TryGetValue(Tuple.Create(mediaId, attributesStationId), cached) Then Return Nothing
        If cached.MediaItem Is Nothing OrElse cached.CacheExpiryUtc < DateTime.UtcNow Then Return Nothing
        If (cached.MediaItem.InformationLevel And additionalInfo) <> additionalInfo Then Return Nothing
        Return cached.MediaItem
    End Function

    ''' <summary>
    ''' Drops expired items, then the oldest ones while more than MAX_CACHE_SIZE are held.
    ''' </summary>
    Private Sub CacheCleanup()
        SyncLock _ReadItemCacheCleanupLock
            Dim nowUtc As DateTime = DateTime.UtcNow
            Dim removed As ReadItemCacheItem
            For Each entry In _ReadItemCache.Where(Function(e) e.Value.CacheExpiryUtc < nowUtc).ToList
                _ReadItemCache.TryRemove(entry.Key, removed)
            Next
            Dim excess As Integer = _ReadItemCache.Count - MAX_CACHE_SIZE
            If excess > 0 Then
                For Each entry In _ReadItemCache.OrderBy(Function(e) e.Value.CacheExpiryUtc).Take(excess).ToList
                    _ReadItemCache.TryRemove(entry.Key, removed)
                Next
            End If
        End SyncLock
    End Sub

#End Region

#Region "Read several items"

    ''' <summary>
    ''' Reads items from the cache first and then from the database, keeping the order of
    ''' mediaIds. Ids found nowhere are dropped unless populateMissingItems is set; Nothing when
    ''' the list is empty or the read fails.
    ''' </summary>
    Private Function PrvReadItems(mediaIds As List(Of Integer), stationId As Integer, attributesStationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, alreadyReadIds As List(Of Integer), silentMode As Boolean) As MediaItems
        If mediaIds Is Nothing OrElse mediaIds.Count = 0 Then Return Nothing

        CacheCleanup()
        Dim mediaItems As New List(Of ReadItemsClass)
        Dim otherMediaIds As New List(Of Integer)
        For Each mediaId As Integer In mediaIds
            Dim cachedItem As MediaItem = GetFromCache(mediaId, attributesStationId, additionalInfo)
            If cachedItem IsNot Nothing Then
                mediaItems.Add(New ReadItemsClass(mediaId, cachedItem.DeepCopy))
            Else
                mediaItems.Add(New ReadItemsClass(mediaId))
                otherMediaIds.Add(mediaId)
            End If
        Next
        otherMediaIds = otherMediaIds.Distinct.ToList

        If otherMediaIds.Count > 0 Then
            Try
                Dim itemLoadedFromLocalDb As Boolean = Not _MyriadDatabase.IsDatabaseInAzure
                Using connection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                    Dim sql As New StringBuilder("SELECT ")
                    AddReadMediaSelectSql(sql, additionalInfo, extraInfo, Nothing, Nothing)
                    Using command As New SqlCommand()
                        command.Connection = connection
                        ' One parameter per id.
                        Dim idParameters As New List(Of String)
                        For index As Integer = 0 To otherMediaIds.Count - 1
                            Dim name As String = "@MediaId" & index.ToInvariantString
                            idParameters.Add(name)
                            command.Parameters.Add(name, SqlDbType.Int).Value = otherMediaIds(index)
                        Next
                        sql.Append(" WHERE Media.MediaId IN (").Append(String.Join(",", idParameters)).Append(")")
                        sql.Append(" AND (ItemStatus IS NULL OR ItemStatus<>@NotItemStatus)")
                        command.CommandText = sql.ToString
                        command.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                        command.Parameters.Add("@AttributesStationID", SqlDbType.Int).Value = attributesStationId
                        command.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)

                        Using reader As SqlDataReader = ExecuteReaderRetry(command, 5, 250)
                            Do While reader.Read
                                Dim mediaId As Integer = SafeItem(Of Integer)(reader, "MediaId", 0)
                                Dim item As New MediaItem(mediaId)
                                If FillMediaItemFromReader(item, reader, stationId, attributesStationId, additionalInfo, extraInfo, Nothing, alreadyReadIds, itemLoadedFromLocalDb, silentMode) = FillMediaItemResultEnum.Ok Then
                                    CacheAdd(item, attributesStationId)
                                End If
                                mediaItems.Where(Function(r) r.MediaId = mediaId).ToList.ForEach(Sub(r) r.MediaItem = item)
                            Loop
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaItems0FromDatabaseText, String.Join(",", mediaIds.Select(Function(x) x.ToString))), ex, silentMode)
                Return Nothing
            End Try
        End If

        If populateMissingItems Then mediaItems.Where(Function(r) r.MediaItem Is Nothing).ToList.ForEach(Sub(r) r.MediaItem = New MediaItem(r.MediaId) With {.ContentExists = ContentExistsEnum.ValueNotSet})
        Return New MediaItems(mediaItems.Where(Function(r) r.MediaItem IsNot Nothing).Select(Function(r) r.MediaItem))
    End Function

#End Region

End Class

' Loads media items from the Media table by id. ReadLengthAndLastModified fetches only the length
' and modification time, and every ReadItem and ReadEntireItem overload funnels into the
' seven-argument ReadItem. That method validates the id and adjusts the requested info flags from
' database settings. It can then serve a deep copy from the cache; otherwise it builds the SELECT
' through AddReadMediaSelectSql and fills a MediaItem with FillMediaItemFromReader. A missing or
' deleted row yields a blank item with default scheduling, while exceptions are reported and turn
' into Nothing.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core.DTO
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Rss
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Partial Public Class MyriadMedia
    Implements IMedia, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Its backing field _MyriadDatabase supplies connections, settings and station data to every
    ''' method here.
    ''' </summary>
    Public Property MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Returns Nothing when no row matches or when an exception is logged. Length is stored in
    ''' seconds, so 185.5 becomes a TimeSpan of 3:05.5. A missing length defaults to 0 and a missing
    ''' date to DateTime.MinValue.
    ''' </summary>
    Public Function ReadLengthAndLastModified(mediaId As Integer) As MediaItemLengthLastModified
        Dim result As MediaItemLengthLastModified = Nothing
        Try
            Using connection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim strSql As String = "SELECT [Length],[LastModifiedDateUtc] FROM [Media] WHERE [MediaId] = @MediaId"
                Using command As New SqlCommand(strSql, connection)
                    command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    Using reader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(command, 5, 250)
                        If reader.Read Then
                            result = New MediaItemLengthLastModified
                            result.TotalLength = TimeSpan.FromSeconds(SafeItem(Of Double)(reader, "Length", 0))
                            result.LastModifiedUtc = SafeItem(Of DateTime)(reader, "LastModifiedDateUtc", DateTime.MinValue)
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        End Try
        Return result
    End Function

#Region "Read Media Item"

    ''' <summary>
    ''' Asks for all additional info with no station (both ids 0) and passes useReadCache as False,
    ''' so the database is always queried.
    ''' </summary>
    Public Function ReadEntireItem(mediaId As Integer, silentMode As Boolean) As MediaItem
        Return ReadItem(mediaId, 0, 0, MediaItemAdditionalInfoEnum.All, 0, False, silentMode)
    End Function


    ''' <summary>
    ''' Same as the overload above, but it also loads the extra info the caller selects.
    ''' </summary>
    Public Function ReadEntireItem(mediaId As Integer, extraInfo As MediaItemExtraInfoEnum, silentMode As Boolean) As MediaItem
        Return ReadItem(mediaId, 0, 0, MediaItemAdditionalInfoEnum.All, extraInfo, False, silentMode)
    End Function


    ''' <summary>
    ''' Minimal read with no station and no additional or extra info; the cache may be used.
    ''' </summary>
    Public Function ReadItem(mediaId As Integer, silentMode As Boolean) As MediaItem
        Return ReadItem(mediaId, 0, 0, 0, 0, True, silentMode)
    End Function


    Public Function ReadItem(mediaId As Integer, stationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, useReadCache As Boolean, silentMode As Boolean) As MediaItem
        Dim attributesStationID As Integer
        ' A positive stationId is mapped to its attributes station id. Zero or a negative value is
        ' passed through unchanged, so stationId 0 gives attributesStationId 0.
        attributesStationID = If(stationId > 0, _MyriadDatabase.GetStationAttributesId(stationId), stationId)
        Return ReadItem(mediaId, stationId, attributesStationID, additionalInfo, MediaItemExtraInfoEnum.None, useReadCache, silentMode)
    End Function

    Public Function ReadItem(mediaId As Integer, stationId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, useReadCache As Boolean, silentMode As Boolean) As MediaItem
        If DebugLogReadMediaCalls Then ___BRDebug.EnterMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia, $"MediaID: {mediaId}, stationId:{stationId}, additionalInfo{additionalInfo}, extraInfo:{extraInfo}")
        ' An invalid id returns Nothing before the cache or the database is touched.
        If IsMediaIdValid(mediaId) = False Then
            If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia, "Invalid MediaId")
            Return Nothing
        End If

        ' force include album titles if enhance is selected in the db settings.
        If additionalInfo.HasFlag(MediaItemAdditionalInfoEnum.AlbumTitles) = False Then
            ' The flag is added before the cache lookup, so the cached entry and the query both
            ' cover album titles.
            If _MyriadDatabase.DatabaseSettings.Media.EnhanceAlbumTitleVisibility Then
                additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.AlbumTitles
            End If
        End If

        ' Try reading from cache
        If useReadCache Then
            ' Cleanup runs on every cached read, before the lookup.
            CacheCleanup()
            Dim cachedItem = GetFromCache(mediaId, attributesStationId, additionalInfo)
            If cachedItem IsNot Nothing Then
                If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia)
                ' Callers get a copy, so their changes do not reach the cached instance.
                Return cachedItem.DeepCopy
            End If
        End If

        Try
            ' Passed to FillMediaItemFromReader; it is True whenever IsDatabaseInAzure is False.
            Dim itemLoadedFromLocalDb = Not _MyriadDatabase.IsDatabaseInAzure
            Using connection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim strSql As New StringBuilder("SELECT TOP 1 ")
                AddReadMediaSelectSql(strSql, additionalInfo, extraInfo, Nothing, Nothing)
                ' Deleted items are excluded. A NULL ItemStatus is tested on its own because
                ' NULL<>@NotItemStatus is unknown in SQL and would drop the row.
                strSql.Append(" WHERE Media.MediaId=@MediaId AND (ItemStatus IS NULL OR ItemStatus<>@NotItemStatus)")

                Using command As New SqlCommand(strSql.ToString, connection)
                    With command.Parameters
                        .Add("@MediaId", SqlDbType.Int).Value = mediaId
                        ' Both station parameters are always supplied, so the SQL from
                        ' AddReadMediaSelectSql may refer to them.
                        .Add("@StationId", SqlDbType.Int).Value = stationId
                        .Add("@AttributesStationID", SqlDbType.Int).Value = attributesStationId
                        .Add("@NotItemStatus", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                    End With

                    Try
                        Using reader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(command, 5, 250)
                            If reader.Read Then
                                Dim item As New MediaItem(mediaId)
                                ' The item is returned whatever the fill result is, but only an Ok
                                ' fill is cached, keyed by attributesStationId.
                                If FillMediaItemFromReader(item, reader, stationId, attributesStationId, additionalInfo, extraInfo, Nothing, Nothing, itemLoadedFromLocalDb, silentMode) = FillMediaItemResultEnum.Ok Then
                                    CacheAdd(item, attributesStationId)
                                End If
                                If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia)
                                Return item
                            Else
                                If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia, "media item not found, returning blank item")
                                ' A missing or deleted row gives a blank item with ContentExists
                                ' -1, not Nothing. Nothing therefore means an invalid id or a
                                ' failure.
                                Dim blankItem = New MediaItem(mediaId) With {.ContentExists = -1}
                                'set default item scheduling to scheduling allowed - library specific
                                If (additionalInfo And MediaItemAdditionalInfoEnum.ItemScheduling) <> 0 Then
                                    ' Default scheduling is built only when ItemScheduling was
                                    ' requested.
                                    If blankItem.ItemScheduling Is Nothing Then blankItem.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
                                    If (additionalInfo And MediaItemAdditionalInfoEnum.AllAttributesStations) <> 0 Then
                                        'set scheduling for all libraries, only if the 'SetNewItemsToAllowedToSchedule' setting is false
                                        If (MyriadDatabase.DatabaseSettings.Media.SetNewItemsToAllowedToSchedule = False) Then
                                            ' Adds one entry per station without a parent, keyed
                                            ' by its attributes id, and skips an id already
                                            ' present. This happens only when
                                            ' SetNewItemsToAllowedToSchedule is False, so each
                                            ' entry has SchedulingInhibited True. When the setting
                                            ' is True, the dictionary stays empty.
                                            For Each stationKvp In _MyriadDatabase.Stations.Where(Function(s) s.Value.HasParentStation = False)
                                                Dim attrStationId = _MyriadDatabase.GetStationAttributesId(stationKvp.Key)
                                                If blankItem.ItemScheduling.ContainsKey(attrStationId) = False Then blankItem.ItemScheduling.Add(attrStationId, New MediaItemScheduling(attrStationId) With {.SchedulingInhibited = Not MyriadDatabase.DatabaseSettings.Media.SetNewItemsToAllowedToSchedule})
                                            Next
                                        End If
                                    Else
                                        ' A single entry for the requested attributes station;
                                        ' SchedulingInhibited is the inverse of
                                        ' SetNewItemsToAllowedToSchedule.
                                        blankItem.ItemScheduling.Add(attributesStationId, New MediaItemScheduling(attributesStationId) With {.SchedulingInhibited = Not MyriadDatabase.DatabaseSettings.Media.SetNewItemsToAllowedToSchedule})
                                    End If
                                End If
                                Return blankItem
                            End If
                        End Using

                    Catch ex As Exception
                        ' Query or reader failures are reported with the caller's silentMode, and
                        ' Nothing is returned.
                        ___BRDebug.ReportError(String.Format(DatabaseResources.ReadingMediaItem0FromDatabaseText, mediaId), ex, silentMode, False)
                        If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia, "failed to read item")
                        Return Nothing
                    End Try
                End Using
            End Using

        Catch ex As Exception
            ' Catches failures from opening the connection, building the SQL or creating the
            ' command, outside the inner reader handler.
            ___BRDebug.ReportError(String.Format(DatabaseResources.GettingConnectionToDatabaseToReadMediaItem0Text, mediaId), ex, silentMode, False)
            If DebugLogReadMediaCalls Then ___BRDebug.ExitMethod(DebugMode.EnteringMediaLayer Or DebugMode.ReadMedia, "Failed")
            Return Nothing
        End Try
    End Function
#End Region
End Class

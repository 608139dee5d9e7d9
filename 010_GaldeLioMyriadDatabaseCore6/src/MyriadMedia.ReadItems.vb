' Reads media items for a list of ids, serving what it can from a cache and loading the rest from
' the SQL database in one query, and looks up a media id by its external reference. The reader
' keeps one slot per requested id in request order. It fills slots from cached deep copies first,
' then fills the remaining slots from the query rows and caches rows that filled cleanly. Cache
' lookups and the query both depend on the additional-info flags, so those flags are settled
' before either runs. Failures are reported through the debug helper and returned as error
' results, or as zero for the id lookup.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.DataMethods
Imports GaldeLio.Common6.IO
Imports GaldeLio.Common6.Threading
Imports GaldeLio.Common6.XML
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

#Region "Reading"

#Region "Items"

    ''' <summary>
    ''' Returns the items in the order of mediaIds, and duplicate ids give duplicate entries. Ids
    ''' that are neither cached nor found are left out unless populateMissingItems is set.
    ''' alreadyReadIds is only passed on to FillMediaItemFromReader.
    ''' </summary>
    Private Async Function PrvReadItemsAsync(mediaIds As List(Of Integer), stationId As Integer, attributesStationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, alreadyReadIds As List(Of Integer)) As Task(Of ObjectResult(Of MediaItems))
        ___BRDebug.EnterMethod(DebugMode.Database)

        ' A null list and an empty list both return an error result carrying no exception, before
        ' the cache is touched.
        If mediaIds Is Nothing Then
            ___BRDebug.ExitMethod("no mediaIds list Object supplied")
            Return New ObjectResult(Of MediaItems)(My.Resources.DatabaseResources.NoMediaidsListObjectSuppliedText, Nothing)
        End If
        If mediaIds.Count = 0 Then
            ___BRDebug.ExitMethod("no mediaIds supplied")
            Return New ObjectResult(Of MediaItems)(My.Resources.DatabaseResources.NoMediaidsSuppliedText, Nothing)
        End If

        ' The flag is added here, before the cache lookup, so cached items are matched against the
        ' same flags that the query would use.
        If Not additionalInfo.HasFlag(MediaItemAdditionalInfoEnum.FoundInDirectory) Then
            'force directory check add
            If _MyriadDatabase.DatabaseSettings.Media.EnhanceAlbumTitleVisibility Then
                additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.FoundInDirectory
            End If
        End If

        Dim otherMediaIds As New List(Of Integer)

        'check in cache first
        CacheCleanup()
        ' There is one ReadItemsClass per requested id, so order and duplicates survive. Cache
        ' hits are deep copies, so callers cannot alter the cached instance.
        Dim mediaItems As New List(Of ReadItemsClass)
        For Each mediaId As Integer In mediaIds
            Dim mediaItem As MediaItem = GetFromCache(mediaId, attributesStationId, additionalInfo)
            If mediaItem IsNot Nothing Then
                mediaItems.Add(New ReadItemsClass(mediaId, mediaItem.DeepCopy))
            Else
                mediaItems.Add(New ReadItemsClass(mediaId))
                otherMediaIds.Add(mediaId)
            End If
        Next
        ' Duplicates collapse so that each id appears once in the WHERE clause, while the
        ' per-position slots still cover every repeat.
        otherMediaIds = otherMediaIds.Distinct.ToList

        If otherMediaIds.Count > 0 Then
            Try
                Dim isInAzure As Boolean = Not _MyriadDatabase.IsDatabaseInAzure

                Using connection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    'load items from the database
                    Dim SQLText As New StringBuilder("Select ")
                    AddReadMediaSelectSql(SQLText, additionalInfo, extraInfo, Nothing, Nothing)

                    ' The integer ids are joined into an OR chain. For example, ids 5 and 9 give "
                    ' WHERE (Media.MediaId=5 Or Media.MediaId=9)".
                    SQLText.AppendFormat(" WHERE ({0})", New StringBuilder("Media.MediaId=" & String.Join(" Or Media.MediaId=", otherMediaIds.Select(Function(x) x.ToString)).ToArray).ToString)
                    ' Rows with a NULL ItemStatus are kept explicitly, because a plain <>
                    ' comparison with NULL would drop them.
                    SQLText.Append(" And (ItemStatus Is NULL Or ItemStatus<>@NotItemStatus)")

                    Using command As New SqlCommand(SQLText.ToString, connection)
                        command.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                        command.Parameters.Add("@AttributesStationId", SqlDbType.Int).Value = attributesStationId
                        command.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768

                        Try
                            Dim Dr As SqlDataReader = Await ExecuteReaderRetryAsync(command, 5, 250)
                            Do While Await Dr.ReadAsync
                                Dim MediaId As Integer = SafeItem(Of Integer)(Dr, "MediaId", 0)
                                Dim mediaItem As New MediaItem(MediaId)
                                ' Only items that fill with Ok are cached, but the assignment
                                ' below still puts the item into its slots whatever the fill
                                ' result.
                                If FillMediaItemFromReader(mediaItem, Dr, stationId, attributesStationId, additionalInfo, extraInfo, Nothing, alreadyReadIds, isInAzure, True) = FillMediaItemResultEnum.Ok Then
                                    CacheAdd(mediaItem, attributesStationId)
                                End If

                                ' Every slot for this id receives the same instance, so repeated
                                ' ids in the request share one object.
                                mediaItems.Where(Function(r) r.MediaId = MediaId).ToList.ForEach(Sub(i) i.MediaItem = mediaItem)
                            Loop
                        Catch ex As Exception
                            ' Any reader failure discards the rows already read and returns an
                            ' error result. The message lists all requested ids, not only those
                            ' that were queried.
                            Dim errorText As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaItems0FromDatabaseText, String.Join(",", mediaIds.Select(Function(x) x.ToString))), ex, True)
                            ___BRDebug.ExitMethod(DebugMode.Database, "failed To read items")
                            Return New ObjectResult(Of MediaItems)(errorText, ex)
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                ' This outer catch covers getting the connection and building the command, and it
                ' returns an error result with no items.
                Dim errorText As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadMediaItems0Text, String.Join(",", mediaIds.Select(Function(x) x.ToString))), ex, True, False)
                ___BRDebug.ExitMethod(DebugMode.Database, "Failed")
                Return New ObjectResult(Of MediaItems)(errorText, ex)
            End Try

        End If

        ' Placeholders carry only the id and ContentExistsEnum.ValueNotSet, so callers can tell
        ' them apart from loaded items.
        If populateMissingItems Then mediaItems.Where(Function(r) r.MediaItem Is Nothing).ToList.ForEach(Sub(i) i.MediaItem = New MediaItem(i.MediaId) With {.ContentExists = ContentExistsEnum.ValueNotSet})

        ___BRDebug.ExitMethod(DebugMode.Database)
        ' Slots that are still empty are filtered out here, which is how missing ids disappear
        ' when populateMissingItems is False.
        Return New ObjectResult(Of MediaItems)(New MediaItems(mediaItems.Where(Function(r) r.MediaItem IsNot Nothing).Select(Function(r) r.MediaItem)))
    End Function

    ''' <summary>
    ''' Returns 0 for a blank reference, for no match, or for any failure, and silentMode is passed
    ''' on to error reporting.
    ''' </summary>
    Public Async Function FindMediaIdByExternalReferenceAsync(externalReference As String,
                                                              silentMode As Boolean) As Task(Of Integer)
        ___BRDebug.EnterMethod2(DebugMode.Media, $"externalReference '{externalReference}', silentMode {silentMode}")

        If String.IsNullOrWhiteSpace(externalReference) Then
            ___BRDebug.ExitMethod2(DebugMode.Media, "No externalReference supplied")
            Return 0
        End If

        Try
            Using connection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                'load items from the database
                Dim SQLText As String = "SELECT TOP 1 MediaID FROM Media WHERE Media.ExternalReference=@ExternalReference ORDER BY MediaId"
                ' If several rows share the reference, TOP 1 with ORDER BY MediaId returns the
                ' lowest id.
                Using command As New SqlCommand(SQLText, connection)
                    command.Parameters.AddWithValue("@externalReference", externalReference)

                    Try
                        Dim result As Object = Await command.ExecuteScalarAsync
                        If IsDBNull(result) Then
                            ___BRDebug.ExitMethod2(DebugMode.Media, "not found")
                            Return 0
                        Else
                            ___BRDebug.ExitMethod2(DebugMode.Media, result & "")
                            Return CInt(result)
                        End If
                    Catch ex As Exception
                        ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaIdForMediaItemWithExternalReference0Text, externalReference), ex, silentMode, False)
                        ___BRDebug.ExitMethod2(DebugMode.Media, "Failed")
                        Return 0
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadMediaIdForMediaItemWithExternalReference0Text, externalReference), ex, silentMode, False)
            ___BRDebug.ExitMethod2(DebugMode.Media, "failed")
            Return 0
        End Try
    End Function

#End Region

#End Region

End Class

' Loads a contiguous block of media items, or a list of ids, from the SQL database into MediaItems
' collections. ReadItemsRangeAsync builds the column list through AddReadMediaSelectSql, runs it
' through a retrying reader and fills each row with FillMediaItemFromReader. It adds each
' successfully filled item to the shared cache and can pad gaps in the id sequence with empty
' placeholder items. ReadItemsAsync works out the attributes station and hands the id list to
' PrvReadItemsAsync.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia : Implements Media.IMedia

#Region "Public Methods - Read - Range"

    ''' <summary>
    ''' Reads all media items between these two mediaIds, and add them to the cache if the cache
    ''' does not already have them loaded.
    ''' </summary>
    Public Async Function ReadItemsRangeAsync(firstMediaId As Integer, lastMediaId As Integer, stationId As Integer, attributesStationId As Integer, populateMissingSequences As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, silentMode As Boolean) As Task(Of MediaItems)

        ___BRDebug.EnterMethod2(DebugMode.Database, $"firstMediaId:{firstMediaId}, lastMediaId:{lastMediaId},stationId:{stationId},additionalInfo:{additionalInfo}", "ReadItemsRangeAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia.vb", 2463)

        ' An invalid starting id returns Nothing rather than an empty collection, so callers must
        ' check for Nothing.
        If Not IsMediaIdValid(firstMediaId) Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid firstMediaId", "ReadItemsRangeAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia.vb", 2466)
            Return Nothing
        Else

            ' The last id is passed through ToRange with firstMediaId and the database's
            ' MaxMediaId as bounds, so the query and the trailing padding loop never run past the
            ' configured maximum.
            lastMediaId = ToRange(lastMediaId, firstMediaId, CInt(_MyriadDatabase.MaxMediaId))

            ' When the database settings ask for enhanced album title visibility, the Enhanced
            ' flag is forced on even if the caller left it off.
            If Not additionalInfo.HasFlag(MediaItemAdditionalInfoEnum.Enhanced) AndAlso _MyriadDatabase.DatabaseSettings.Media.EnhanceAlbumTitleVisibility Then
                additionalInfo = additionalInfo Or MediaItemAdditionalInfoEnum.Enhanced
            End If

            Dim items As New MediaItems

            Try
                Dim connectionInAzureCloud = Not _MyriadDatabase.IsDatabaseInAzure

                Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim sql As New StringBuilder("SELECT ")
                    AddReadMediaSelectSql(sql, additionalInfo, extraInfo, Nothing, Nothing)

                    With sql
                        ' Rows whose ItemStatus is NULL are kept explicitly, because a plain
                        ' inequality against NULL would drop them. Ordering by MediaId is required
                        ' by the gap-filling logic below.
                        .Append(" WHERE MediaId>=@FirstMedia AND MediaId <=@LastMedia AND (ItemStatus IS NULL OR ItemStatus<>@NotItemStatus)")
                        .Append(" ORDER BY MediaId ASC")
                    End With

                    Using command As New SqlCommand(sql.ToString, connection)
                        With command.Parameters
                            ' The station parameters are not used by the WHERE clause. They are
                            ' supplied for the SQL that AddReadMediaSelectSql appends.
                            .Add("@StationId", SqlDbType.Int).Value = stationId
                            .Add("@AttributesStationId", SqlDbType.Int).Value = attributesStationId
                            .Add("@FirstMedia", SqlDbType.Int).Value = firstMediaId
                            .Add("@LastMedia", SqlDbType.Int).Value = lastMediaId
                            .Add("@NotItemStatus", SqlDbType.Int).Value = 32768
                        End With

                        Try
                            ' The reader comes from DatabaseMethods.ExecuteReaderRetryAsync,
                            ' called with 5 and 250 as its retry arguments.
                            Dim reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)

                            Dim expectingMediaIdForNext As Integer = firstMediaId

                            Do While Await reader.ReadAsync
                                Dim newItem As New MediaItem(DatabaseMethods.SafeItem(reader, "MediaId", 0))
                                ' Only an Ok fill result is cached, but the item is still added to
                                ' the returned collection whatever the result.
                                Select Case FillMediaItemFromReader(newItem, reader, stationId, attributesStationId, additionalInfo, extraInfo, Nothing, Nothing, connectionInAzureCloud, silentMode)
                                    Case FillMediaItemResultEnum.Ok
                                        CacheAdd(newItem, attributesStationId)
                                End Select

                                If populateMissingSequences Then
                                    ' This fills missing ids with bare items before each real row.
                                    ' For example, with first=10 and rows 10, 12 and 13, a
                                    ' placeholder for 11 is inserted between 10 and 12.
                                    Do While expectingMediaIdForNext < newItem.MediaId
                                        items.Add(New MediaItem(expectingMediaIdForNext))
                                        expectingMediaIdForNext += 1
                                    Loop
                                End If

                                items.Add(newItem)
                                expectingMediaIdForNext = newItem.MediaId + 1
                            Loop

                            ' This pads the tail up to lastMediaId. Continuing the example with
                            ' last=15, placeholders 14 and 15 follow 13, giving six items in id
                            ' order.
                            If populateMissingSequences Then
                                Do While expectingMediaIdForNext <= lastMediaId
                                    items.Add(New MediaItem(expectingMediaIdForNext))
                                    expectingMediaIdForNext += 1
                                Loop
                            End If

                        Catch ex As Exception
                            ' A failure while querying or reading is reported with the range in
                            ' the message, and the method returns Nothing, discarding any items
                            ' already collected.
                            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMediaItems0To1FromDatabaseText, firstMediaId, lastMediaId), ex, silentMode, False)
                            ___BRDebug.ExitMethod2(DebugMode.Database, "failed to read item", "ReadItemsRangeAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia.vb", 2546)
                            Return Nothing
                        End Try

                    End Using
                End Using

            Catch ex As Exception
                ' This outer handler covers failures to obtain the connection, which are reported
                ' with a different message.
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadMediaItems0To1Text, firstMediaId, lastMediaId), ex, silentMode, False)
                ___BRDebug.ExitMethod2(DebugMode.Database, "Failed", "ReadItemsRangeAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia.vb", 2558)
                Return Nothing
            End Try

            ___BRDebug.ExitMethod2(DebugMode.Database, $"returning {items.Count} items", "ReadItemsRangeAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\Media\MyriadMedia.vb", 2562)
            Return items
        End If

    End Function

    Public Async Function ReadItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems)) Implements Media.IMedia.ReadItemsAsync

        ' A stationId of zero or below is used directly as the attributes station. Positive ids
        ' are mapped through GetStationAttributesId before the list read is delegated with no
        ' extra info.
        Dim attributesStationId As Integer = If(stationId <= 0, stationId, _MyriadDatabase.GetStationAttributesId(stationId))
        Dim result = Await PrvReadItemsAsync(mediaIds, stationId, attributesStationId, populateMissingItems, additionalInfo, MediaItemExtraInfoEnum.None, Nothing)

        Return result

    End Function

#End Region

End Class

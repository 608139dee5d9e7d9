' Replaces one media item's stored attributes for a station, and can rebuild its category deck
' entries; it also stamps the item's last-modified time. WriteItemAttributesAsync runs every
' statement on the caller's connection and transaction. It first deletes the old rows, then
' inserts each qualifying attribute through one reused parameterised command, and finally, if
' asked, adds deck rows for category links. Errors are passed to ReportError and returned as
' False. Nothing here commits or rolls back, so the caller must end the transaction.
' WriteItemLastUpdatedAsync opens its own connection and runs outside any transaction.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.BandAttributes
Imports GaldeLio.MyriadDatabaseCore6.MyriadMudule
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia
    Implements Media.IMedia, INotifyPropertyChanged


    ''' <summary>
    ''' Returns False when mediaId is not positive, or when a delete or insert inside a Try fails.
    ''' Statements that already ran stay pending in the caller's transaction. The MediaDeck delete
    ''' has no catch here, so an exception from it reaches the caller instead of becoming False.
    ''' </summary>
    Public Async Function WriteItemAttributesAsync(ByVal mediaId As Integer, ByVal stationId As Integer,
                                     ByVal itemType As MediaItemTypes,
                                     ByVal attributes As List(Of ItemAttribute),
                                     ByVal updateDecks As Boolean,
                                     ByVal connection As SqlConnection,
                                     ByVal transaction As SqlTransaction, ByVal silentMode As Boolean) As Task(Of Boolean)
        Debug.EnterMethod("mediaId:" & mediaId)

        ' validation
        If (mediaId <= 0) Then
            Debug.ExitMethod("invalid MediaId")
            Return False
        End If

        ' we need the StationAttributeId in the target station
        Dim AttributesStationId As Integer = _MyriadDatabase.GetStationAttributesId(stationId)

        Dim CommandText As String

        ' clear any existing attributes
        CommandText = "DELETE FROM [MediaAttributes] WHERE MediaId=@MediaId and StationId=@AttributesStationId"
        Using command As New SqlCommand(CommandText, connection, transaction)
            command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
            command.Parameters.Add("@AttributesStationId", SqlDbType.Int).Value = AttributesStationId
            Try
                ' The scalar result is discarded; only whether the delete throws matters.
                Await ExecuteScalarRetryAsync(command, 5, 10)
            Catch ex As Exception
                ReportError(String.Format(DatabaseResources.RemovingAnyOldAttributesForMediaItem0Text, mediaId), ex, silentMode, False)
                Debug.ExitMethod("failed to delete from MediaAttributes")
                Return False
            End Try

        End Using

        ' clear any existing deck entries linking media to this station
        ' if we are updating the decks (otherwise these decks are being managed externally)
        If (updateDecks) Then
            Using command As New SqlCommand("DELETE FROM MediaDeck WHERE MediaId=@MediaID AND StationId=@StationId", connection, transaction)
                command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                command.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                Call ExecuteNonQueryRetry(command, 5, 250)
            End Using

        End If

        ' The packet read is awaited by blocking on Result. A Nothing task gives Nothing, which is
        ' replaced by an empty list, so InPacket is then False for every attribute.
        Dim packetsForItem As List(Of ReadMediaPacketsForItemResult) = ReadAllMediaPacketsForItem(mediaId)?.Result

        If (packetsForItem Is Nothing) Then
            packetsForItem = New List(Of ReadMediaPacketsForItemResult)
        End If

        ' A null or empty list skips all inserts, but the deletes above have already run. Passing
        ' no attributes therefore clears the item's attributes and, with updateDecks, its deck
        ' rows.
        If (attributes?.Count > 0) Then

            ' prepare commands

            CommandText = "INSERT INTO [MediaAttributes]
                                   ([MediaId],[StationId],[AttributeType],[AttributeIndex],[AttributeNumber],[AttributeLevel],[ThrowDepth],[ThrowCount],[InPacket])
                                VALUES
                                   (@MediaId,  @StationId,@AttributeType, @AttributeIndex, @AttributeNumber, @AttributeLevel, @ThrowDepth, @ThrowCount, @InPacket)"
            ' Parameters are created once with placeholder values and overwritten for each
            ' attribute. The nullable columns start as DBNull.
            Using addAttributeCommand As New SqlCommand(CommandText, connection, transaction)

                addAttributeCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                addAttributeCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = AttributesStationId
                addAttributeCommand.Parameters.Add("@AttributeType", SqlDbType.Int).Value = 0
                addAttributeCommand.Parameters.Add("@AttributeIndex", SqlDbType.Int).Value = 0
                addAttributeCommand.Parameters.Add("@AttributeNumber", SqlDbType.Int).Value = 0
                addAttributeCommand.Parameters.Add("@AttributeLevel", SqlDbType.Int).Value = DBNull.Value
                addAttributeCommand.Parameters.Add("@ThrowDepth", SqlDbType.Int).Value = DBNull.Value
                addAttributeCommand.Parameters.Add("@ThrowCount", SqlDbType.Int).Value = DBNull.Value
                addAttributeCommand.Parameters.Add("@InPacket", SqlDbType.Bit).Value = False
                ' Distinct drops entries that ItemAttribute's default equality comparer treats as
                ' equal, so repeated attributes are not inserted twice.
                For Each attribute In attributes.Distinct()
                    ' Attributes for any other station id are skipped. The match is against the
                    ' attributes station id, not the stationId argument.
                    If attribute.StationId <> AttributesStationId Then Continue For

                    ' An AttributeNumber of zero or less means there is nothing to store, so the
                    ' entry is not written.
                    If attribute.AttributeNumber > 0 Then

                        addAttributeCommand.Parameters("@AttributeType").Value = attribute.AttributeType
                        addAttributeCommand.Parameters("@AttributeIndex").Value = attribute.AttributeIndex
                        addAttributeCommand.Parameters("@AttributeNumber").Value = attribute.AttributeNumber

                        ' optional parameters
                        addAttributeCommand.Parameters("@AttributeLevel").Value =
                            DirectCast(If(attribute.AttributeLevel = 0, DBNull.Value, attribute.AttributeLevel), Object)

                        ' A zero level, depth or count is stored as NULL. A depth of 100 is stored
                        ' as NULL too, so 0 and 100 both leave the column empty, while 50 is
                        ' stored as 50.
                        addAttributeCommand.Parameters("@ThrowDepth").Value =
                            DirectCast(If(attribute.ThrowDepth = 0 OrElse attribute.ThrowDepth = 100, DBNull.Value, attribute.ThrowDepth), Object)

                        addAttributeCommand.Parameters("@ThrowCount").Value =
                            DirectCast(If(attribute.ThrowCount = 0, DBNull.Value, attribute.ThrowCount), Object)

                        ' The attribute type is ignored here; only index and number are compared.
                        ' For example, an attribute with index 2 and number 7 is marked InPacket
                        ' when any packet for the item has CategoryIndex 2 and CategoryNumber 7.
                        addAttributeCommand.Parameters("@InPacket").Value = packetsForItem.Any(Function(packet) packet.CategoryIndex = attribute.AttributeIndex _
                        AndAlso packet.CategoryNumber = attribute.AttributeNumber)

                        Try
                            Await ExecuteNonQueryRetryAsync(addAttributeCommand, 5, 250)
                        Catch ex As Exception
                            ReportError(String.Format(DatabaseResources.AddingAttribute0ToMediaItem1Text, attribute.ToString(), mediaId), ex, silentMode, False)
                            Debug.ExitMethod("failed to insert into MediaAttributes")
                            Return False
                        End Try

                    End If

                Next
            End Using

            ' Deck rows are written only when this method also deleted them above. Without
            ' updateDecks, existing deck entries stay untouched.
            If updateDecks Then
                ' look for any entries into category decks
                CommandText = "INSERT INTO [dbo].[MediaDeck]
           ([MediaId],[StationId],[ItemType],[CategoryIndex],[CategoryNumber],[Position])
     VALUES
           (@MediaId, @StationId, @ItemType, @CategoryIndex, @CategoryNumber, @Position)"

                Using addToCategoryDeckCommand = New SqlCommand(CommandText, connection, transaction)
                    addToCategoryDeckCommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    addToCategoryDeckCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                    addToCategoryDeckCommand.Parameters.Add("@ItemType", SqlDbType.Int).Value = itemType
                    addToCategoryDeckCommand.Parameters.Add("@CategoryIndex", SqlDbType.Int).Value = 0
                    addToCategoryDeckCommand.Parameters.Add("@CategoryNumber", SqlDbType.Int).Value = 0
                    addToCategoryDeckCommand.Parameters.Add("@Position", SqlDbType.Int).Value = 0

                    ' This loop uses the original list without Distinct, so repeated CategoryLink
                    ' entries each insert a deck row. It filters on stationId, while the attribute
                    ' inserts filter on the attributes station id.
                    For Each attribute In attributes
                        If attribute.StationId <> stationId Then Continue For

                        If attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.CategoryLink AndAlso attribute.AttributeNumber > 0 Then

                            addToCategoryDeckCommand.Parameters("@StationId").Value = attribute.StationId
                            addToCategoryDeckCommand.Parameters("@CategoryIndex").Value = attribute.AttributeIndex
                            addToCategoryDeckCommand.Parameters("@CategoryNumber").Value = attribute.AttributeNumber
                            ' Each new entry goes 30 past the last position read for that station,
                            ' item type and category. For example, a last position of 90 gives
                            ' 120. The read happens once per attribute.
                            addToCategoryDeckCommand.Parameters("@Position").Value = _MyriadDatabase.ScheduleStorage.ReadLastDeckPosition(attribute.StationId, itemType, attribute.AttributeNumber, silentMode) + 30

                            Try
                                ' This is a synchronous call. Its row count becomes a Boolean that
                                ' is never used; only an exception changes the outcome.
                                Dim added As Boolean = CBool(ExecuteNonQueryRetry(addToCategoryDeckCommand, 5, 250))
                            Catch ex As Exception
                                ReportError(String.Format(DatabaseResources.AddingAttribute0ToMediaCategoryDeck1Text,
                                                          attribute.ToString(), mediaId), ex, silentMode, False)
                                Debug.ExitMethod("failed to insert into MediaAttributes")
                                Return False
                            End Try
                        End If
                    Next
                End Using
            End If
        End If

        Debug.ExitMethod()
        Return True
    End Function

    ''' <summary>
    ''' Uses a fresh connection with no transaction, so the update is not tied to any attribute
    ''' write in progress. An Unspecified date is treated as local before conversion; on a machine
    ''' at UTC+2, 10:00 Unspecified is stored as 08:00. A Utc date is stored unchanged.
    ''' </summary>
    Public Async Function WriteItemLastUpdatedAsync(ByVal mediaId As Integer, ByVal lastUpdatedUTC As Date, ByVal silentMode As Boolean) As Task(Of Boolean)
        Debug.EnterMethod("mediaId {0}, lastUpdatedUTC {1}, silentMode {2}", mediaId, lastUpdatedUTC.ToString(), silentMode)

        ' if the kind of the date is unspecified then treat it as local time
        If (lastUpdatedUTC.Kind = DateTimeKind.Unspecified) Then
            lastUpdatedUTC = DateTime.SpecifyKind(lastUpdatedUTC, DateTimeKind.Local)
        End If

        Dim connection As SqlConnection
        Try
            connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

            ' The outer catch covers failure to open the connection, and the inner catch covers
            ' failure of the update. Either one reports the error and returns False.
            Using connection
                ' update the record
                Dim commandText As String = "UPDATE Media 
SET LastModifiedDateUtc=@lastUpdatedUTC
WHERE ((MediaId=@mediaId) 
)"

                Using command = New SqlCommand(commandText, connection)
                    command.Parameters.AddWithValue("@mediaId", mediaId)
                    command.Parameters.AddWithValue("@lastUpdatedUTC", lastUpdatedUTC.ToUniversalTime())
                    Try
                        ' A MediaId that matches no row updates zero rows and still returns True;
                        ' the count only appears in the debug exit message.
                        Dim updateCount As Integer = Await ExecuteNonQueryRetryAsync(command, 5, 250)
                        Debug.ExitMethod($"updated {updateCount} rows")
                        Return True
                    Catch ex As Exception
                        ReportError(String.Format(DatabaseResources.UpdatingLastUpdatedInformationForMediaItem0Text, mediaId), ex, silentMode, False)
                        Return False
                    End Try
                End Using
            End Using
        Catch ex As Exception
            ReportError(DatabaseResources.OpeningConnectionToDatabaseToUpdateLastUpdatedInfoForMediaItemText, ex, silentMode, False)
            Debug.ExitMethod("failed")
            Return False
        End Try
    End Function

End Class

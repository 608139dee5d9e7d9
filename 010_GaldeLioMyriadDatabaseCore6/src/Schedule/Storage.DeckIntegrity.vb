' Brings the scheduling deck for one station and item type back in line with the media library,
' using a sequence of SQL statements run one after another on a single connection. Deck rows are
' keyed by the station passed in. Attributes, scheduling flags and packets are read under a
' separate attributes station id that the database object resolves. The statements run in a fixed
' order: remove stale media rows, remove stale packet rows, remove media that now belong to
' packets, insert missing media, insert missing packets, then recompute the InPacket flags. A full
' pass ends by clearing the playout log's rebuild-needed setting for song or link decks.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6


Namespace Schedule
    Partial Public Class Storage
        Implements INotifyPropertyChanged




        ''' <summary>
        ''' Returns True only when every statement succeeds and the connection opened. The first
        ''' failing statement reports its error, honouring silentMode, and returns False at once. No
        ''' transaction wraps the steps, so changes from earlier statements stay committed after a
        ''' later one fails. Deck rows with a positive MediaId are media items, and rows with a
        ''' negative MediaId stand for packets.
        ''' </summary>
        Public Async Function CheckDeckIntegrityAsync(ByVal stationId As Integer, ByVal itemType As MediaItemTypes, ByVal silentMode As Boolean) As Task(Of Boolean)

            'Remove any incorrect items

            'Add any missing items

            'Check any Packets in the deck and set the InPAcket dbitem against the media items

            If _MyriadDatabase Is Nothing Then Return False

            ' Deck rows are filtered by stationId, while MediaAttributes, MediaScheduling and
            ' MediaPackets are filtered by this id, so the two values are passed to every
            ' statement separately. This call sits outside the Try, so an exception from it is not
            ' turned into a False result here.
            Dim attributesStationId As Integer = _MyriadDatabase.GetStationAttributesId(stationId)

            Try

                Using sqlConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim sqlCommand As SqlCommand

                    Dim sqlString As String
                    Dim logMessage As String

                    Append("Removing any incorrect items")
                    ' Deletes media rows in three cases. The first is when there is no type-1
                    ' attribute for the attributes station with the same CategoryIndex and
                    ' CategoryNumber. The second is when the media's scheduling value for
                    ' SchedulingItemType 1 equals 1. A missing scheduling row gives NumericValue
                    ' NULL, so the IIF yields 0 and the row is kept. For example, a row in
                    ' category 3 whose attribute now says category 5 has no match and is removed.
                    sqlString = "DELETE MediaDeck " & vbCrLf &
                                "FROM MediaDeck" & vbCrLf &
                                "			LEFT OUTER JOIN" & vbCrLf &
                                "                 MediaAttributes ON MediaAttributes.MediaId=MediaDeck.MediaId  AND MediaAttributes.StationId=@attributeStationId AND MediaAttributes.AttributeType=1 " & vbCrLf &
                                "				 AND MediaAttributes.AttributeIndex = MediaDeck.CategoryIndex AND MediaAttributes.AttributeNumber=MediaDeck.CategoryNumber " & vbCrLf & vbCrLf &
                                "			LEFT OUTER JOIN" & vbCrLf &
                                "                 MediaScheduling ON MediaDeck.MediaId = MediaScheduling.MediaId AND MediaScheduling.StationId=@attributeStationId AND MediaScheduling.SchedulingItemType = 1" & vbCrLf & vbCrLf &
                                "WHERE MediaDeck.MediaId>0 AND MediaDeck.StationId=@StationId AND MediaDeck.ItemType=@ItemType " & vbCrLf &
                                "AND (MediaAttributes.MediaId IS NULL OR (IIF(MediaScheduling.NumericValue=1,1,0)=1))"

                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        sqlCommand.Parameters.AddWithValue("@stationId", stationId)
                        sqlCommand.Parameters.AddWithValue("@attributeStationId", attributesStationId)
                        sqlCommand.Parameters.AddWithValue("@itemType", CInt(itemType))

                        ' The returned count is the number of rows the statement affected, and it
                        ' is used only for the progress message.
                        Dim numRecords As Integer = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Removed: {numRecords} media items"
                        Append(logMessage)

                    Catch ex As Exception
                        ' Every step reports through the same helper, with a resource text
                        ' formatted with the item type's enum description, and then returns False.
                        ' Returning from here leaves the Using block, so the connection is
                        ' disposed as well.
                        ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyInvalidItemsFrom0DeckText, EnumDescription(itemType)), ex, silentMode)
                        Return False
                    Finally
                        ' Each step builds its own SqlCommand on the shared connection and
                        ' disposes it in Finally, whether the step succeeded or not.
                        sqlCommand.Dispose()
                    End Try


                    ' Packets
                    sqlString = "DELETE MediaDeck" & vbCrLf &
                                "FROM MediaDeck" & vbCrLf &
                                "			LEFT OUTER JOIN" & vbCrLf &
                                "                 MediaPackets ON MediaPackets.PacketReference=-MediaDeck.MediaId  AND MediaPackets.StationId=@attributesStationId " & vbCrLf &
                                "				 AND MediaPackets.CategoryNumber=MediaDeck.CategoryNumber " & vbCrLf & vbCrLf &
                                "WHERE MediaDeck.MediaId<0 AND MediaDeck.StationId=@StationId AND MediaDeck.ItemType=@ItemType " & vbCrLf &
                                "AND (MediaPackets.PacketReference IS NULL )"
                    ' Removes packet rows whose packet no longer exists for the attributes station
                    ' in the same CategoryNumber. Packet rows store the negated PacketReference,
                    ' so the join compares PacketReference with -MediaId. For example, deck
                    ' MediaId -12 matches PacketReference 12.
                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        sqlCommand.Parameters.AddWithValue("@stationId", stationId)
                        sqlCommand.Parameters.AddWithValue("@attributesStationId", attributesStationId)
                        sqlCommand.Parameters.AddWithValue("@itemType", CInt(itemType))

                        Dim numRecords As Integer = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Removed: {numRecords} media packets"
                        Append(logMessage)

                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyInvalidItemsFrom0DeckText, EnumDescription(itemType)), ex, silentMode)
                        Return False
                    Finally
                        sqlCommand.Dispose()
                    End Try


                    'Package Items (In an alternative category in the attributes to the media packet)
                    sqlString = "DELETE MediaDeck" & vbCrLf &
                                "FROM            MediaPackets INNER JOIN" & vbCrLf &
                                "                         MediaPacketItems ON MediaPackets.PacketReference = MediaPacketItems.PacketReference INNER JOIN" & vbCrLf &
                                "                         MediaDeck ON MediaPackets.StationId = @AttributesStationid AND MediaPackets.ItemType = MediaDeck.ItemType AND MediaPackets.CategoryNumber = MediaDeck.CategoryNumber AND " & vbCrLf &
                                "                         MediaPacketItems.MediaId = MediaDeck.MediaId" & vbCrLf & vbCrLf &
                                "WHERE MediaDeck.MediaId>0 AND MediaDeck.StationId=@StationId AND MediaDeck.ItemType=@itemType "
                    ' Removes positive media rows whose MediaId is an item of a packet of the same
                    ' item type and CategoryNumber for the attributes station. Inside a packet's
                    ' category, the packet row stands in for its items. This runs before the
                    ' inserts below so that a media item is not deleted right after it was added.
                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        sqlCommand.Parameters.AddWithValue("@StationId", stationId)
                        sqlCommand.Parameters.AddWithValue("@AttributesStationid", attributesStationId)
                        sqlCommand.Parameters.AddWithValue("@itemType", CInt(itemType))

                        Dim numRecords As Integer = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Removed: {numRecords} media items from the media deck that are in Packets"
                        Append(logMessage)

                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.RemovingAnyInvalidItemsFrom0DeckText, EnumDescription(itemType)), ex, silentMode)
                        Return False
                    Finally
                        sqlCommand.Dispose()
                    End Try

                    ' Check for any Library Item Media not in Alternative Deck
                    Append("Inserting any missing media items")

                    ' Inserts a deck row for each type-1 attribute of a media item of this type
                    ' that meets three conditions. It has no row already at that CategoryIndex,
                    ' its scheduling value is NULL or 0, and it is not an item of any packet. The
                    ' packet join has no station filter, so membership of a packet at any station
                    ' excludes the item. Position is the category's highest existing Position, or
                    ' 0 if it has none, plus row_number. The numbering runs across the whole
                    ' result set, not per category. For example, a highest Position of 40 gives
                    ' the first numbered row 41 and the next 42. A scheduling value of 2 is
                    ' neither deleted above nor inserted here.
                    sqlString = "INSERT INTO MediaDeck (MediaId,StationId,ItemType,CategoryIndex,CategoryNumber,Position,CurTimesTested,AvgTimesTestedBeforeSchedule,NumTimesInAverage)" & vbCrLf &
                                vbCrLf &
                                "SELECT Media.MediaID, @StationId As StationId, Media.ItemType, MediaAttributes.AttributeIndex As CategoryIndex, MediaAttributes.AttributeNumber As CategoryNumber" & vbCrLf &
                                ",COALESCE((Select top 1 Position " & vbCrLf &
                                "	FROM MediaDeck" & vbCrLf &
                                "    WHERE MediaDeck.StationId =@StationId " & vbCrLf &
                                "			And MediaDeck.ItemType=@itemType " & vbCrLf &
                                "			And MediaDeck.CategoryNumber=MediaAttributes.AttributeNumber" & vbCrLf &
                                "	ORDER BY Position DESC),0)+row_number() over (order by MediaDeck.Position) as Position" & vbCrLf & vbCrLf &
                                ",0 as CurTimesTested,0 as AvgTimesTestedBeforeSchedule,0 as NumTimesInAverage" & vbCrLf & vbCrLf &
                                "FROM            MediaPackets INNER JOIN" & vbCrLf &
                                "                         MediaPacketItems ON MediaPackets.PacketReference = MediaPacketItems.PacketReference RIGHT OUTER JOIN" & vbCrLf &
                                "                         Media LEFT OUTER JOIN" & vbCrLf &
                                "                         MediaAttributes ON Media.MediaId = MediaAttributes.MediaId AND MediaAttributes.StationId = @attributesStationId LEFT OUTER JOIN" & vbCrLf &
                                "                         MediaScheduling ON Media.MediaId = MediaScheduling.MediaId AND MediaScheduling.StationId = @attributesStationId AND MediaScheduling.SchedulingItemType = 1 LEFT OUTER JOIN" & vbCrLf &
                                "                         MediaDeck ON Media.MediaId = MediaDeck.MediaId AND MediaDeck.ItemType = Media.ItemType AND MediaDeck.StationId = @StationId AND MediaDeck.CategoryIndex = MediaAttributes.AttributeIndex ON " & vbCrLf &
                                "                         MediaPacketItems.MediaId = Media.MediaId" & vbCrLf &
                                vbCrLf &
                                "WHERE Media.ItemType=@ItemType AND (MediaAttributes.AttributeType = 1) " & vbCrLf &
                                "		AND ((MediaScheduling.NumericValue is NULL) OR (MediaScheduling.NumericValue=0))" & vbCrLf &
                                "		AND ((MediaDeck.MediaId IS NULL)) " & vbCrLf &
                                "        AND ((MediaPackets.PacketReference IS NULL))" & vbCrLf &
                                vbCrLf &
                                "ORDER BY Media.MediaId, Media.ItemType, MediaAttributes.AttributeIndex, MediaAttributes.AttributeNumber"

                    ' These parameter names are written in a different case from the ones in the
                    ' SQL text. The other statements mix cases in the same way.
                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        sqlCommand.Parameters.AddWithValue("@Stationid", stationId)
                        sqlCommand.Parameters.AddWithValue("@AttributesStationid", attributesStationId)
                        sqlCommand.Parameters.AddWithValue("@ItemType", CInt(itemType))

                        Dim numRecords As Integer
                        numRecords = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Inserted {numRecords} Media Items into Deck"
                        Append(logMessage)
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.CheckingForAnyMissingItemsIn0DeckText, EnumDescription(itemType)), ex, silentMode)
                        Return False
                    Finally
                        sqlCommand.Dispose()
                    End Try


                    ' Check for any Packets whose Media Items are not in the Alternative Deck
                    Append("Inserting any missing media packets")

                    ' Inserts a row for each packet of the attributes station and this item type
                    ' that has no deck row at the deck station with the same negated reference,
                    ' CategoryNumber and ItemType. New packet rows always get CategoryIndex 1 and
                    ' MediaId -PacketReference. Their positions are appended after the category's
                    ' current highest Position, in the same way as the media insert.
                    sqlString = "INSERT INTO MediaDeck (MediaId,StationId,ItemType,CategoryIndex,CategoryNumber,Position,CurTimesTested,AvgTimesTestedBeforeSchedule,NumTimesInAverage)" & vbCrLf &
                                vbCrLf &
                                "SELECT        -MediaPackets.PacketReference as MediaId, @StationId As StationId,@ItemType as ItemType,1 as CategoryIndex,MediaPackets.CategoryNumber as CategoryNumber" & vbCrLf &
                                ",COALESCE((SELECT TOP 1 Position " & vbCrLf &
                                "	FROM MediaDeck" & vbCrLf &
                                "    WHERE MediaDeck.StationId =@StationId " & vbCrLf &
                                "			AND MediaDeck.ItemType=@itemType " & vbCrLf &
                                "			AND MediaDeck.CategoryNumber=MediaPackets.CategoryNumber" & vbCrLf &
                                "	ORDER BY Position DESC),0)+row_number() OVER (ORDER BY MediaDeck.Position) as Position" & vbCrLf & vbCrLf &
                                ",0 AS CurTimesTested,0 AS AvgTimesTestedBeforeSchedule,0 AS NumTimesInAverage" & vbCrLf & vbCrLf & vbCrLf &
                                "FROM            MediaPackets LEFT OUTER JOIN" & vbCrLf &
                                "                         MediaDeck ON  MediaDeck.StationId=@Stationid AND MediaPackets.PacketReference = - MediaDeck.MediaId AND MediaPackets.CategoryNumber = MediaDeck.CategoryNumber AND " & vbCrLf &
                                "                         MediaPackets.ItemType = MediaDeck.ItemType" & vbCrLf & vbCrLf &
                                "WHERE MediaPackets.StationId=@AttributesStationid AND MediaPackets.ItemType=@ItemType" & vbCrLf &
                                "	  AND MediaDeck.StationId IS NULL" & vbCrLf & vbCrLf

                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        sqlCommand.Parameters.AddWithValue("@Stationid", stationId)
                        sqlCommand.Parameters.AddWithValue("@AttributesStationid", attributesStationId)
                        sqlCommand.Parameters.AddWithValue("@ItemType", CInt(itemType))

                        Dim numRecords As Integer
                        numRecords = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Inserted '{numRecords}' Media Packets into Deck"
                        Append(logMessage)
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.CheckingForAnyMissingItemsIn0DeckText, EnumDescription(itemType)), ex, silentMode)
                        Return False
                    Finally
                        sqlCommand.Dispose()
                    End Try

                    ' Update MediaAttributes.InPacket dbItems
                    Append("Updating MediaAttributes.InPacket values")

                    ' Sets InPacket to 1 for every type-1 attribute row of the attributes station
                    ' whose media is an item of a packet stored under that same station, and to 0
                    ' otherwise. Every matching row is written, so the logged count is the number
                    ' of rows touched, not the number of values that changed.
                    sqlString = vbCrLf &
                                "UPDATE ma" & vbCrLf &
                                "SET ma.InPacket = CASE " & vbCrLf &
                                "                    WHEN NOT EXISTS (SELECT 1 FROM MediaPacketItems mpi" & vbCrLf &
                                "                        INNER JOIN MediaPackets mp ON mp.StationId = ma.StationId AND mp.PacketReference = mpi.PacketReference" & vbCrLf &
                                "                        WHERE mpi.MediaId = ma.MediaId) THEN 0" & vbCrLf &
                                "                    ELSE 1" & vbCrLf &
                                "                  END" & vbCrLf &
                                "FROM MediaAttributes ma" & vbCrLf &
                                "WHERE ma.StationId = @AttributesStationid AND ma.AttributeType = 1;"

                    ' Only the attributes station id is bound here, because the UPDATE never reads
                    ' MediaDeck.
                    sqlCommand = New SqlCommand(sqlString, sqlConnection)
                    Try
                        ' NOTE: Need the Attributes stationId here
                        sqlCommand.Parameters.AddWithValue("@AttributesStationId", attributesStationId)

                        Dim numRecords As Integer
                        numRecords = Await ExecuteNonQueryRetryAsync(sqlCommand)

                        logMessage = $"Updated '{numRecords}' MediaAttributes.InPacket values"
                        Append(logMessage)
                    Catch ex As Exception
                        ReportError(My.Resources.DatabaseResources.UpdatingMediaAttributesInPacketValuesText, ex, silentMode)
                        Return False
                    Finally
                        sqlCommand.Dispose()
                    End Try


                    ' This part is reached only after all six statements succeed. If no shared
                    ' playout log is returned, the setting is left as it is and the method still
                    ' returns True.
                    Dim playoutLog As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(stationId, silentMode)
                    ' The setting name is built from the item type: Song gives
                    ' SongCategoryDecks.RebuildNeeded, and any other type gives
                    ' LinkCategoryDecks.RebuildNeeded. It is written as 0 with the
                    ' RetainLowestValue flag.
                    If playoutLog IsNot Nothing Then playoutLog.StationSettings.NumericSetting($"{If(itemType = MediaItemTypes.Song, "Song", "Link")}CategoryDecks.RebuildNeeded", UpdateSettingFlags.RetainLowestValue) = 0
                End Using

                Return True

            Catch ex As Exception
                ' This catches failures that no inner step handled, such as the connection failing
                ' to open or an error from the playout log update. Each of these is reported with
                ' the connection-opening message.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSchedulingDecksText, ex, silentMode)
                Return False
            End Try

        End Function


    End Class
End Namespace

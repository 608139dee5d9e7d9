' Loads every packet deck of one item type for a station from the database and caches them in the
' scheduler's MediaPackets collection. A single joined query returns one row per packet item. Rows
' are grouped into SchedulableMediaPacket objects by packet reference. Each item is kept only if
' FillMediaInfoFromRecordset accepts it. The cached entry for the item type is replaced only after
' the whole result set has been read without error; a failure reports the error and returns False,
' leaving the earlier decks in place.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.Converters
Imports System.Net.WebRequestMethods
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Text.Json.Serialization
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.PlayoutSchedule
Imports GaldeLio.Common6.Properties
Imports System.Net.Sockets
Imports Telerik.Windows.Controls


Namespace Schedule
    Partial Public Class Scheduler
        Implements INotifyPropertyChanged

#Region "Items Packet decks"


        ''' <summary>
        ''' Returns True when the decks were read and stored, and False when there is no database
        ''' object or the read fails.
        ''' </summary>
        Friend Async Function ReadDeckPacketItemsAsync(itemType As MediaItemTypes, stationId As Integer, destinationDateTimeUtc As Date?, generator As Random, silentMode As Boolean) As Task(Of Boolean)

            DebugMode.EnterMethod2("")

            ' Without a database object nothing can be queried, so the existing decks are left
            ' untouched.
            If Me._ScheduleStorage.MyriadDatabase Is Nothing Then
                DebugMode.ExitMethod2("No DB Object")

                Return False
            End If

            ' Attributes and scheduling restrictions are filtered by this attributes station id.
            ' Packets themselves are filtered by the original station id.
            Dim attributesStationId As Integer = Me._ScheduleStorage.MyriadDatabase.GetStationAttributesId(stationId)

            Try

                Using DBConnection As SqlConnection = Await Me._ScheduleStorage.MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim queryString As String

                    ' The LEFT OUTER JOIN gives a packet with no items one row with null item
                    ' columns, so the packet is still created. AllArtists builds ",5,9" with FOR
                    ' XML PATH('') and SUBSTRING from position 2 drops the leading comma, giving
                    ' "5,9". HourRestrictions takes one MediaScheduling row and returns seven
                    ' integers, then '|', the numeric value, '|' and the string value. In SQL
                    ' Server, if any of these parts is NULL the whole concatenated value is NULL.
                    queryString = "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
        MediaPackets.Flags, MediaPackets.NextItemToScheduleIndex, 
        MediaPacketItems.Reference, MediaPacketItems.MediaId, MediaPacketItems.PlayTarget, MediaPacketItems.PlayTargetCount,MediaPacketItems.CurTimesPlayed,

        Media.ItemTitleId,Media.FirstReleaseYear,SUBSTRING((SELECT ','+ CONVERT(nvarchar, MediaArtists.ArtistId) as [text()]
                                                    FROM MediaArtists
                                                    WHERE MediaId = MediaPacketItems.MediaId
                                                    ORDER BY ArtistIndex
                                                    FOR XML PATH('')
                                                  ),2,10000) AS AllArtists,

										  (SELECT MediaAttributes.StationId AS s, MediaAttributes.AttributeType AS t, MediaAttributes.AttributeIndex AS i,
												  MediaAttributes.AttributeNumber AS n, MediaAttributes.ThrowDepth AS d, MediaAttributes.ThrowCount AS c, MediaAttributes.InPacket as p
													FROM MediaAttributes
													WHERE MediaAttributes.MediaId=MediaPacketItems.MediaId AND MediaAttributes.StationId=@attributesStationId
													ORDER BY MediaAttributes.AttributeType,MediaAttributes.AttributeIndex
													FOR XML PATH('a'),ROOT ('attrs')) AS PerStationAttrs,

                                          (SELECT TOP 1 CAST(MediaScheduling.NumericIntValue1 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue2 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue3 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue4 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue5 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue6 AS varchar) +',' +
             											CAST(MediaScheduling.NumericIntValue7 AS varchar) + '|' +
             											CAST(MediaScheduling.NumericValue AS varchar) + '|' + 
             											MediaScheduling.StringValue
             											  FROM MediaScheduling
             											  WHERE MediaScheduling.MediaId=MediaPacketItems.MediaId AND MediaScheduling.StationId=@attributesStationId
                                                                AND MediaScheduling.SchedulingItemType=@SchedulingItemType) AS HourRestrictions,

			Media.ContentType AS MediaContentType, Media.AlbumId, Media.MediaStart,Media.MediaEnd, Media.[Length] AS MediaLength,Media.IntroStart,Media.IntroEnd,Media.ExtroStart,Media.Ending,
            Media.StartDateUtc,Media.EndDateUtc,Media.TimeStretchOption



FROM            MediaPackets 
LEFT OUTER JOIN MediaPacketItems ON MediaPackets.PacketReference = MediaPacketItems.PacketReference 
LEFT JOIN Media ON MediaPacketItems.MediaId = Media.MediaId

WHERE       (MediaPackets.StationId = @StationId) AND (MediaPackets.ItemType = @itemType) 

ORDER BY MediaPacketItems.Reference"

                    ' Packets collected here are only published to MediaPackets once reading is
                    ' complete.
                    Dim readPackets As New List(Of SchedulableMediaPacket)
                    Using cmdQuery As New SqlCommand(queryString, DBConnection)

                        cmdQuery.Parameters.AddWithValue("@stationid", stationId)
                        cmdQuery.Parameters.AddWithValue("@attributesStationId", attributesStationId)
                        cmdQuery.Parameters.AddWithValue("@itemType", CInt(itemType))
                        cmdQuery.Parameters.AddWithValue("@SchedulingItemType", MediaItemScheduling.SchedulingItemTypeEnum.Packets)
                        ' The retry helper is called with the counts 5 and 250.
                        Using recordSet As SqlDataReader = Await Common6.DatabaseMethods.ExecuteReaderRetryAsync(cmdQuery, 5, 250)

                            Do While Await recordSet.ReadAsync()

                                ' A null packet reference becomes 0 through the SafeItem default.
                                Dim packetReference As Integer = DatabaseMethods.SafeItem(recordSet, "PacketReference", 0)


                                ' Rows are ordered by item reference rather than by packet, so
                                ' rows of one packet can be spread across the result. The list is
                                ' therefore searched on every row instead of checking only the
                                ' last packet. Within each packet, items stay in Reference order.
                                Dim itemPacket As SchedulableMediaPacket = readPackets.FirstOrDefault(Function(p) p.PacketReference = packetReference)

                                If itemPacket Is Nothing Then

                                    ' Packet-level columns are read from whichever row of the
                                    ' packet arrives first.
                                    itemPacket = New SchedulableMediaPacket() With {
                                        .Items = New List(Of SchedulingMediaPacketItemInfo)
                                    }

                                    MyriadMedia.FillMediaPacketInfoFromReader(recordSet, itemPacket)

                                    readPackets.Add(itemPacket)

                                End If


                                Dim packetItem As New SchedulingMediaPacketItemInfo With {
                                    .MediaPacketItem = MyriadMedia.FillMediaPacketItemFromReader(recordSet)
                                }

                                ' When the item columns are null, or no item object is produced,
                                ' MediaId falls back to 0.
                                packetItem.MediaId = If(packetItem.MediaPacketItem?.MediaId, 0)

                                ' The filter call gets the destination time, the random generator
                                ' and silent mode. Rows it rejects leave the packet in the list
                                ' but without that item.
                                If Me.FillMediaInfoFromRecordset(packetItem, recordSet, attributesStationId, destinationDateTimeUtc, True, generator, silentMode) Then
                                    itemPacket.Items.Add(packetItem)
                                End If

                            Loop

                        End Using

                    End Using

                    ' Removing first means Add does not collide with an entry left by an earlier
                    ' load, so each call replaces the decks for this item type.
                    Me.MediaPackets.Remove(CType(itemType, MyriadItemTypes))
                    Me.MediaPackets.Add(CType(itemType, MyriadItemTypes), readPackets)

                    DebugMode.ExitMethod2("Returning " & readPackets.Count)

                    Return True

                End Using

            Catch ex As Exception

                ' Errors are reported according to silentMode, and the method then returns False
                ' without changing MediaPackets.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSchedulingDecksText, ex, silentMode, False)

                DebugMode.ExitMethod2("")

                Return False

            End Try
        End Function



#End Region


    End Class

End Namespace

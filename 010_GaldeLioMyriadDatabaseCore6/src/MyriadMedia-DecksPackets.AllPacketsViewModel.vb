' Reads a station's media packets from the database as view models, optionally filtered by item
' type and category, either with each packet's items joined in or with only an item count per
' packet. One query is built to match the options and run on a new connection. Its rows are
' grouped into packets by watching for a change of packet reference, so the query's ORDER BY is
' what keeps each packet's rows together. Each packet also gets its category attribute looked up
' for the station. Failures are reported and returned inside the result rather than thrown.
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia
  Implements Media.IMedia
#Region "Packets"

  Public Async Function ReadAllMediaPacketsViewModelAsync(ByVal stationId As Integer, ByVal itemType As MediaItemTypes?, ByVal categoryNumber As Integer?,
                                                          ByVal readPacketItems As Boolean) As Task(Of ObjectResult(Of List(Of MediaPacketViewModel)))
    EnterMethod2(DebugMode.Database, $"stationId: {stationId}, itemType: {itemType}, categoryNumber: {categoryNumber}, readPacketItems: {readPacketItems}")
    Try
      Using cn As SqlClient.SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
        Dim mediaPackets As New List(Of MediaPacketViewModel)
        'Get the packets for this station and packet item type
        'if we are working with packets without the contents, we should read the mediaPacketItems as a count to see if they have anything in them
        Dim sql As String
        ' With items, the LEFT OUTER JOINs yield one row per packet item, and a packet with no
        ' items still yields one row whose item columns are NULL. The subquery takes the artist
        ' with the lowest ArtistIndex as the item's subtitle.
        If readPacketItems Then
          sql = "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
                          MediaPackets.Flags, MediaPackets.NextItemToScheduleIndex, 
                          MediaPacketItems.Reference, MediaPacketItems.MediaId, MediaPacketItems.PlayTarget, MediaPacketItems.PlayTargetCount,MediaPacketItems.CurTimesPlayed, ItemTitles.ItemTitle, 
                              (SELECT        TOP (1) Artists.ArtistName 
                                              FROM            MediaArtists INNER JOIN 
                                              Artists ON MediaArtists.ArtistId = Artists.ArtistId 
                                              WHERE        (MediaArtists.MediaId = Media.MediaId) 
                                              ORDER BY MediaArtists.ArtistIndex) AS ItemSubTitle 
                          FROM            MediaPackets LEFT OUTER JOIN 
                            MediaPacketItems ON MediaPackets.PacketReference = MediaPacketItems.PacketReference LEFT OUTER JOIN 
                            Media LEFT OUTER JOIN 
                            ItemTitles ON Media.ItemTitleId = ItemTitles.ItemTitleId ON MediaPacketItems.MediaId = Media.MediaId 
                          WHERE  MediaPackets.StationId=@StationId "
          If itemType.HasValue Then
            sql &= " AND MediaPackets.ItemType=@ItemType "
          End If
          If categoryNumber.HasValue Then
            sql &= " AND MediaPackets.CategoryNumber=@CategoryNumber "
          End If
          ' Ordering by name and then PacketReference keeps all rows of one packet adjacent even
          ' when two packets share a name, which the grouping loop below depends on. Items within
          ' a packet come out in Reference order.
          sql &= " ORDER BY MediaPackets.PacketName,MediaPackets.PacketReference, MediaPacketItems.Reference; "
        Else
          ' Without items, each packet is a single row, and the correlated subquery supplies its
          ' item count so callers can tell an empty packet apart without loading its contents.
          sql = "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
                          MediaPackets.Flags, MediaPackets.NextItemToScheduleIndex,
                (SELECT Count(*) FROM MediaPacketItems where MediaPacketItems.PacketReference=MediaPackets.PacketReference) as ItemCount
                          FROM            MediaPackets 
                          WHERE  MediaPackets.StationId=@StationId "
          If itemType.HasValue Then
            sql &= " AND MediaPackets.ItemType=@ItemType "
          End If
          If categoryNumber.HasValue Then
            sql &= " AND MediaPackets.CategoryNumber=@CategoryNumber "
          End If
          sql &= " ORDER BY MediaPackets.PacketName; "
        End If
        ' The same HasValue checks used to build the SQL text decide which parameters are added,
        ' so every placeholder in the query has a matching parameter. The item type is sent as its
        ' integer value.
        Using cmd As New SqlClient.SqlCommand(sql, cn)
          cmd.Parameters.AddWithValue("@StationId", stationId)
          If itemType.HasValue Then
            cmd.Parameters.AddWithValue("@ItemType", CInt(itemType.Value))
          End If
          If categoryNumber.HasValue Then
            cmd.Parameters.AddWithValue("@CategoryNumber", categoryNumber.Value)
          End If
          Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            ' Starting at 0 means the first row with a nonzero packet reference always opens a new
            ' packet.
            Dim lastPacketReference As Integer = 0
            Dim newPacket As MediaPacketViewModel = Nothing
            While Await dr.ReadAsync
              Dim packetReference As Integer = SafeItem(Of Integer)(dr, "PacketReference", 0)
              ' Rows of one packet arrive consecutively, so a change of reference marks a new
              ' packet. For example, references 5, 5, 7 give two packets, and the first packet
              ' receives both of the first two rows.
              If packetReference <> lastPacketReference Then
                'We have a new packet so add it to the list
                lastPacketReference = packetReference
                newPacket = New MediaPacketViewModel
                newPacket.MediaPacket = New MediaPacketInfo
                FillMediaPacketInfoFromReader(dr, newPacket.MediaPacket)
                ' The category is looked up once per packet, from the station's attributes id, the
                ' packet's item type and its category number.
                newPacket.Category = MyriadDatabase.GetStationAttribute(MyriadDatabase.GetStationAttributesId(stationId), newPacket.MediaPacket.ItemType,
                                                                        MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.AttributeCategory, newPacket.MediaPacket.CategoryNumber)
                newPacket.IsEdited = False
                mediaPackets.Add(newPacket)
              End If
              If readPacketItems Then
                ' The collection is created on the packet's first row, so a packet with no items
                ' ends with an empty collection rather than Nothing.
                If newPacket.Items Is Nothing Then
                  newPacket.Items = New ObservableCollection(Of MediaPacketItemViewModel)
                End If
                Dim root As Integer = SafeItem(Of Integer)(dr, "Reference", 0)
                ' An itemless packet arrives as one row with a NULL Reference, which SafeItem
                ' turns into 0, so this check skips that placeholder row.
                If root > 0 Then
                  Dim newItem As New MediaPacketItemViewModel
                  newItem.MediaPacketItem = FillMediaPacketItemFromReader(dr)
                  newItem.ItemTitle = SafeItem(dr, "ItemTitle", "")
                  newItem.ItemSubTitle = SafeItem(dr, "ItemSubTitle", "")
                  newPacket.Items.Add(newItem)
                End If
              Else
                ' In count mode every packet has exactly one row, so this sets the count once.
                newPacket.ItemCount = SafeItem(Of Integer)(dr, "ItemCount", 0)
              End If
            End While
          End Using
        End Using
        Append($"Returning {mediaPackets.Count} packets", DebugMode.Database, DebugIndent.None)
        Return New ObjectResult(Of List(Of MediaPacketViewModel))(mediaPackets)
      End Using
    Catch ex As Exception
      ' The reported message names the station and the category number, and leaves the category
      ' blank when no category filter was given. Both the message and the exception go into the
      ' result.
      Return New ObjectResult(Of List(Of MediaPacketViewModel))(ReportError(String.Format(My.Resources.DatabaseResources.ReadingPacketsForStationValueCategoryValueText, stationId, If(categoryNumber.HasValue, CStr(categoryNumber.Value), "")), ex, True, False), ex)
    Finally
      ExitMethod2(DebugMode.Database, "")
    End Try
  End Function


#End Region

End Class

' Loads one media packet and its items into a view model for display or editing, using a single
' query. ReadMediaPacketViewModelAsync joins the packet row to its item rows, so the reader yields
' one row per item, or one row with empty item columns when the packet has no items. The first row
' builds the packet view model and looks up its category in the station attributes. Each row with
' a positive item reference then adds an item view model. Success, not-found and errors all come
' back wrapped in an ObjectResult instead of being thrown.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo

Partial Public Class MyriadMedia
    Implements IMedia

    Public Async Function ReadMediaPacketViewModelAsync(packetReference As Integer) As Task(Of ObjectResult(Of MediaPacketViewModel))
        DbCoreDebug.Debug(TraceEventType.Verbose, $"PacketReference: {packetReference}")
        Try
            Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The left outer joins keep the packet row even when it has no items or an item's
                ' media has no title. The correlated subquery takes the artist with the lowest
                ' ArtistIndex as the subtitle, and gives NULL when the media has no artist.
                Dim tempSQL As String = "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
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
                      WHERE  MediaPackets.PacketReference=@PacketReference "
                Using command As New SqlCommand(tempSQL, connection)
                    command.Parameters.AddWithValue("@PacketReference", packetReference)
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync()
                        Dim tempPacketReference As Integer
                        Dim tempPacketViewModel As MediaPacketViewModel = Nothing
                        Do While Await reader.ReadAsync()
                            tempPacketReference = SafeItem(Of Integer)(reader, "PacketReference", 0)
                            ' The packet columns repeat on every row, so the packet view model is
                            ' built only from the first row. For example, a packet with three
                            ' items returns three rows but still produces one view model holding
                            ' three items.
                            If tempPacketViewModel Is Nothing Then
                                Dim tempPacket As New MediaPacketInfo
                                FillMediaPacketInfoFromReader(reader, tempPacket)
                                tempPacketViewModel = New MediaPacketViewModel(tempPacket, True)
                                ' The category is resolved through the station's attribute set,
                                ' keyed by the packet's item type and category number.
                                tempPacketViewModel.Category = MyriadDatabase.GetStationAttribute(MyriadDatabase.GetStationAttributesId(tempPacketViewModel.MediaPacket.StationId), tempPacketViewModel.MediaPacket.ItemType, AttributesTypeEnum.Category, tempPacketViewModel.MediaPacket.CategoryNumber)
                            End If
                            Dim tempItemRef As Integer = SafeItem(Of Integer)(reader, "Reference", 0)
                            ' An empty packet returns a single row with null item columns. With
                            ' the default of 0 no item is added, and Items stays empty.
                            If tempItemRef > 0 Then
                                Dim tempPacketItemViewModel As New MediaPacketItemViewModel
                                tempPacketItemViewModel.MediaPacketItem = FillMediaPacketItemFromReader(reader)
                                tempPacketItemViewModel.ItemTitle = SafeItem(reader, "ItemTitle", "")
                                tempPacketItemViewModel.ItemSubTitle = SafeItem(reader, "ItemSubTitle", "")
                                tempPacketViewModel.Items.Add(tempPacketItemViewModel)
                            End If
                        Loop
                        ' No rows at all means no packet has this reference. The result then
                        ' carries a null view model and the not-found text.
                        If tempPacketViewModel Is Nothing Then
                            DbCoreDebug.Debug(TraceEventType.Verbose, "Packet not found")
                            Return New ObjectResult(Of MediaPacketViewModel)(CType(Nothing, MediaPacketViewModel), DatabaseResources.PacketNotFoundText)
                        Else
                            ' This is cleared after every item is added, so a freshly loaded
                            ' packet starts out as unedited whatever the earlier steps set.
                            tempPacketViewModel.IsEdited = False
                            DbCoreDebug.Debug(TraceEventType.Verbose, $"Returning packet with {tempPacketViewModel.Items.Count} items")
                            Return New ObjectResult(Of MediaPacketViewModel)(tempPacketViewModel)
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Connection, query and reader failures all end here and are returned as an error
            ' result holding the reported message and the exception.
            Dim message As String = ReportError(String.Format(DatabaseResources.ReadingPacketValueText, packetReference), ex)
            Return New ObjectResult(Of MediaPacketViewModel)(message, ex)
        Finally
            ' Runs on every exit, including the returns made inside the Using blocks.
            EndMethod()
        End Try
    End Function
End Class

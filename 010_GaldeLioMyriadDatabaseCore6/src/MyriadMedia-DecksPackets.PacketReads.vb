' Reads packet data for one station from the MediaPackets and MediaPacketItems tables. Each public
' method opens its own connection, runs a parameterised query and wraps the outcome in an
' ObjectResult, which holds either the value or a user message plus the exception. One method
' finds which packets contain a given media item. Another lists a station's packets, optionally
' filtered, and can rebuild each packet's item list from a flattened join. Failures come back as
' error results rather than thrown exceptions, and debug enter and exit calls bracket every call.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ThreadFunctions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.MediaItems
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia
    Implements IMedia

    ''' <summary>
    ''' One row per packet that holds the requested item. StationId and MediaId repeat the query
    ''' inputs, while PacketReference and CategoryNumber come from the database row.
    ''' </summary>
    Public Class ReadMediaPacketsForItemResult
        Public StationId As Integer
        Public PacketReference As Integer
        Public CategoryNumber As Integer
        Public MediaId As Integer
        ''' <summary>
        ''' Packets take their items' first category attribute (index 0), as their deck rows record.
        ''' </summary>
        Public CategoryIndex As Integer
    End Class

    ''' <summary>
    ''' Lists the packets at a station that contain mediaId, giving an empty list when there are
    ''' none. Because the join yields one row per matching MediaPacketItems row, an item entered
    ''' twice in one packet produces two entries with the same PacketReference. CategoryIndex is not
    ''' assigned here, so it keeps its default of 0.
    ''' </summary>
    Public Async Function ReadMediaPacketsForItemAsync(attributesStationId As Integer, mediaId As Integer) As Task(Of ObjectResult(Of List(Of ReadMediaPacketsForItemResult)))

        Const callName = NameOf(ReadMediaPacketsForItemAsync)
        ___BRDebug.EnterMethod2(DebugMode.Database, $"StationId:{attributesStationId}, mediaId:{mediaId}", callName)

        ' Only negative station ids are rejected, so station 0 passes, whereas a mediaId of 0
        ' fails the next check. These early returns sit outside the Try, so each one calls
        ' ExitMethod2 itself.
        If attributesStationId < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid StationId", callName)
            Return New ObjectResult(Of List(Of ReadMediaPacketsForItemResult))(Nothing, DatabaseResources.InvalidStationIdText)
        End If

        If mediaId <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid MediaId", callName)
            Return New ObjectResult(Of List(Of ReadMediaPacketsForItemResult))(Nothing, MediaResources.InvalidMediaIdText)
        End If

        Try
            Using conn = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim returnList As New List(Of ReadMediaPacketsForItemResult)
                Dim queryString As String =
                    "SELECT MPI.PacketReference,MP.CategoryNumber
                          FROM   MediaPackets MP INNER JOIN 
                                 MediaPacketItems MPI ON MP.PacketReference = MPI.PacketReference 
                          WHERE  MP.StationId=@StationId AND MPI.MediaId=@MediaId;"
                Using cmd As New SqlClient.SqlCommand(queryString, conn)
                    cmd.Parameters.AddWithValue("@StationId", attributesStationId)
                    cmd.Parameters.AddWithValue("@MediaId", mediaId)
                    Using reader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync
                            ' Each entry takes StationId and MediaId from the arguments rather
                            ' than from the reader, since the WHERE clause already fixes both.
                            Dim resultEntry As New ReadMediaPacketsForItemResult() With
                            {
                                .StationId = attributesStationId,
                                .MediaId = mediaId,
                                .PacketReference = SafeItem(Of Integer)(reader, "PacketReference", 0),
                                .CategoryNumber = SafeItem(Of Integer)(reader, "CategoryNumber", 0)}
                            returnList.Add(resultEntry)
                        Loop
                    End Using
                End Using
                ___BRDebug.Append($"Found in {returnList.Count} packets", DebugMode.Database, DebugIndent.None)
                Return New ObjectResult(Of List(Of ReadMediaPacketsForItemResult))(returnList)
            End Using
        Catch ex As Exception
            ' The message is formatted with mediaId and the station id, and the returned result
            ' carries both that text and the original exception.
            Dim userErrorString = ___BRDebug.ReportError(String.Format(DatabaseResources.CheckingItemValueInPacketsForStationValueText, mediaId, attributesStationId), ex, True, False)
            Return New ObjectResult(Of List(Of ReadMediaPacketsForItemResult))(userErrorString, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", callName)
        End Try
    End Function

    ''' <summary>
    ''' Returns a station's packets ordered by name. A Nothing itemType or categoryNumber means no
    ''' filter on that column. When readPacketItems is True, each packet's Items list is also filled
    ''' from the joined item rows.
    ''' </summary>
    Public Async Function ReadAllMediaPacketsAsync(stationId As Integer,
                                                   itemType As MediaItemTypes?,
                                                   categoryNumber As Integer?,
                                                   readPacketItems As Boolean) _
                                                        As Task(Of ObjectResult(Of List(Of MediaPacket)))

        Const callName = NameOf(ReadAllMediaPacketsAsync)
        ___BRDebug.EnterMethod2(DebugMode.Database, $"stationId: {stationId}, itemType: {itemType}, categoryNumber: {categoryNumber}, readPacketItems: {readPacketItems}", callName)

        Try
            Using conn = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim packetList As New List(Of MediaPacket)
                Dim queryString As String

                If readPacketItems Then
                    ' The LEFT OUTER JOIN keeps packets that have no items, giving one row for
                    ' each with empty item columns, so they still appear in the result.
                    queryString =
                        "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
                          MediaPackets.Flags, MediaPackets.NextItemToScheduleIndex, 
                          MediaPacketItems.Reference, MediaPacketItems.MediaId, MediaPacketItems.PlayTarget, MediaPacketItems.PlayTargetCount, MediaPacketItems.CurTimesPlayed
                          FROM            MediaPackets LEFT OUTER JOIN 
                            MediaPacketItems ON MediaPackets.PacketReference = MediaPacketItems.PacketReference 
                          WHERE  MediaPackets.StationId=@StationId "
                    ' A filter clause is appended only when its value is present, and the matching
                    ' parameter is added under the same condition below. The two checks must stay
                    ' in step, or the SQL would reference an undeclared parameter and fail.
                    If itemType IsNot Nothing Then queryString = String.Concat(queryString, " AND MediaPackets.ItemType=@ItemType ")
                    If categoryNumber IsNot Nothing Then queryString = String.Concat(queryString, " AND MediaPackets.CategoryNumber=@CategoryNumber ")

                    ' Ordering by PacketName and then PacketReference places all rows of one
                    ' packet next to each other, which the grouping loop below relies on. Items
                    ' within a packet then follow in Reference order.
                    queryString = String.Concat(queryString, " ORDER BY MediaPackets.PacketName,MediaPackets.PacketReference, MediaPacketItems.Reference; ")
                Else
                    queryString =
                        "SELECT        MediaPackets.PacketReference , MediaPackets.StationId, MediaPackets.PacketName, MediaPackets.ItemType, MediaPackets.CategoryNumber, 
                          MediaPackets.Flags, MediaPackets.NextItemToScheduleIndex
                          FROM            MediaPackets 
                          WHERE  MediaPackets.StationId=@StationId "
                    If itemType IsNot Nothing Then queryString = String.Concat(queryString, " AND MediaPackets.ItemType=@ItemType ")
                    If categoryNumber IsNot Nothing Then queryString = String.Concat(queryString, " AND MediaPackets.CategoryNumber=@CategoryNumber ")

                    ' Without the join each row is a whole packet, so ordering by name alone is
                    ' enough.
                    queryString = String.Concat(queryString, " ORDER BY MediaPackets.PacketName; ")
                End If

                Using cmd As New SqlClient.SqlCommand(queryString, conn)
                    cmd.Parameters.AddWithValue("@StationId", stationId)
                    If itemType IsNot Nothing Then
                        ' The enum is sent as its integer value so it can be compared with the
                        ' ItemType column.
                        cmd.Parameters.AddWithValue("@ItemType", CInt(itemType.Value))
                    End If
                    If categoryNumber IsNot Nothing Then
                        cmd.Parameters.AddWithValue("@CategoryNumber", categoryNumber.Value)
                    End If
                    Using reader = Await cmd.ExecuteReaderAsync()
                        ' A new MediaPacket starts whenever a row's PacketReference differs from
                        ' the previous row's. For example, rows with references 7, 7 and 9 give
                        ' two packets, the first built from two rows. Packet fields are filled
                        ' only from the first row of each group.
                        Dim lastPacketReference As Integer = 0
                        Dim currentMediaPacket As MediaPacket = Nothing
                        Do While Await reader.ReadAsync
                            Dim packetReference As Integer = SafeItem(Of Integer)(reader, "PacketReference", 0)
                            If packetReference <> lastPacketReference Then
                                lastPacketReference = packetReference
                                currentMediaPacket = New MediaPacket
                                FillMediaPacketInfoFromReader(reader, currentMediaPacket)
                                packetList.Add(currentMediaPacket)
                            End If

                            If readPacketItems Then
                                ' Items is created on the first row of each packet, so a packet
                                ' with no items ends with an empty list. When readPacketItems is
                                ' False, Items is not touched here.
                                If currentMediaPacket.Items Is Nothing Then currentMediaPacket.Items = New List(Of MediaPacketItem)
                                Dim reference As Integer = SafeItem(Of Integer)(reader, "Reference", 0)
                                ' Only rows with a positive Reference become items. This is meant
                                ' to skip the item-less row that the outer join produces for an
                                ' empty packet.
                                If reference > 0 Then
                                    Dim playListItem As MediaPacketItem = FillMediaPacketItemFromReader(reader)
                                    currentMediaPacket.Items.Add(playListItem)
                                End If
                            End If

                        Loop
                    End Using
                End Using
                ___BRDebug.Append($"Returning {packetList.Count} packets", DebugMode.Database, DebugIndent.None)

                Return New ObjectResult(Of List(Of MediaPacket))(packetList)
            End Using
        Catch ex As Exception
            ' When no category filter was given, the category part of the message is an empty
            ' string. The itemType filter does not appear in the message.
            Dim userErrorString = ___BRDebug.ReportError(String.Format(DatabaseResources.ReadingPacketsForStationValueCategoryValueText,
                                                               stationId, If(categoryNumber.HasValue, CStr(categoryNumber.Value), "")), ex, True, False)
            Return New ObjectResult(Of List(Of MediaPacket))(userErrorString, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", callName)
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the generic private reader, asking for MediaPacketInfo as the result type.
    ''' </summary>
    Public Async Function ReadMediaPacketInfoAsync(packetReference As Integer) As Task(Of ObjectResult(Of MediaPacketInfo))
        Return Await ReadMediaPacketInfoPrivateAsync(Of MediaPacketInfo)(packetReference)
    End Function


End Class

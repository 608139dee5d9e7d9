' Reads media packet data from the SQL database: the average item length of a packet, and a
' packet's header row, either alone or together with its item rows. Each method opens its own
' connection, runs a parameterised query and reports failure through a result object holding a
' message or exception instead of throwing. ReadMediaPacketAsync first calls
' ReadMediaPacketInfoPrivateAsync to create and fill the header, then appends the item rows read
' over a second connection. The async reads are bracketed by EnterMethod2 and ExitMethod2 debug
' tracing.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Enums
Imports GaldeLio.MyriadDatabaseCore6.Media

'      MyriadMedia
Partial Public Class MyriadMedia
    Implements IMedia, INotifyPropertyChanged

    '----------------------------------------------------------------
    ' Media Packets and Packet Items
    '----------------------------------------------------------------

    ''' <summary>
    ''' The average length of the items in a packet; a failed result for an empty packet (which has
    ''' no average) or a failed read.
    ''' </summary>
    Public Function ReadMediaPacketAverageLength(packetReference As Integer) As TimeSpanResult
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection()
                ' Casting to float makes AVG return a fractional average instead of one truncated
                ' to the column's integer type, and items with a negative length are left out of
                ' the average.
                Using command As New SqlCommand("SELECT AVG(CAST(Media.[Length] AS float)) FROM MediaPacketItems INNER JOIN Media ON Media.MediaId=MediaPacketItems.MediaId WHERE MediaPacketItems.PacketReference=@PacketReference AND Media.[Length]>=0", connection)
                    command.Parameters.Add("@PacketReference", SqlDbType.Int).Value = packetReference
                    Dim average As Object = command.ExecuteScalar()
                    ' AVG over no rows gives SQL NULL, which arrives as DBNull, so an empty packet
                    ' and a packet whose items all have negative lengths both end here with a zero
                    ' span and a message naming the packet.
                    If average Is Nothing OrElse average Is DBNull.Value Then Return New TimeSpanResult(TimeSpan.Zero, String.Format(My.Resources.DatabaseResources.Packet0WithBracketsText, packetReference))
                    ' The average is taken as seconds: lengths 180 and 181 average 180.5, which
                    ' gives three minutes and half a second.
                    Return New TimeSpanResult(TimeSpan.FromSeconds(CDbl(average)))
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, whether opening the connection or running the query, is returned in the
            ' result and not rethrown.
            Return New TimeSpanResult(TimeSpan.Zero, ex)
        End Try
    End Function

    '----------------------------------------------------------------
    ' ReadMediaPacketAsync
    '----------------------------------------------------------------
    Private Async Function ReadMediaPacketInfoPrivateAsync(Of T As Packets.MediaPacketInfo)(packetReference As Integer) As Task(Of ObjectResult(Of T))
        Const caller As String = NameOf(ReadMediaPacketInfoPrivateAsync)
        EnterMethod2(DebugMode.Media, $"PacketRef:{packetReference}", caller)
        ' Zero and negative references are rejected before any connection is opened; this return
        ' comes before the Try, so the Finally does not run and the exit trace is written here
        ' instead.
        If packetReference <= 0 Then
            ExitMethod2(DebugMode.Media, "Invalid PacketRef", caller)
            Return New ObjectResult(Of T)(Nothing, My.Resources.DatabaseResources.ThatNotValidPacketReferenceText)
        End If
        Try
            Using dbConnection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Try
                    Const sql As String = "SELECT PacketReference, StationId, PacketName, ItemType, CategoryNumber, Flags " &
                                          "FROM   MediaPackets " &
                                          "WHERE  PacketReference=@PacketReference;"
                    Dim item As Packets.MediaPacketInfo = Nothing
                    Using cmdText As SqlCommand = New SqlCommand(sql, dbConnection)
                        cmdText.Parameters.AddWithValue("@PacketReference", packetReference)
                        Using dr As SqlDataReader = Await cmdText.ExecuteReaderAsync
                            If Await dr.ReadAsync Then
                                ' The concrete type follows T, so when the full packet is
                                ' requested a MediaPacket is built and the DirectCast on return
                                ' succeeds.
                                If GetType(T) Is GetType(Packets.MediaPacket) Then
                                    item = New Packets.MediaPacket
                                Else
                                    item = New Packets.MediaPacketInfo
                                End If

                                ' Only the first returned row is used.
                                FillMediaPacketInfoFromReader(dr, item)
                            End If
                        End Using
                    End Using
                    ' Item stays Nothing when the reader produced no row, and this is reported as
                    ' not found rather than as an error.
                    If item Is Nothing Then
                        Append("Packet not found", DebugMode.Media, DebugIndent.None)
                        Return New ObjectResult(Of T)(Nothing, My.Resources.DatabaseResources.PacketNotFoundText)
                    Else
                        Append(String.Format(My.Resources.DatabaseResources.ReturningPacketValueText, item.PacketName), DebugMode.Media, DebugIndent.None)
                        Return New ObjectResult(Of T)(DirectCast(item, T))
                    End If
                Catch ex As Exception
                    ' This inner handler covers errors after the connection is open; the outer one
                    ' covers a failure to get the connection, and both return the same shape of
                    ' result.
                    Dim msg As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingPacketValueText, packetReference), ex, True, False)
                    Return New ObjectResult(Of T)(Nothing, msg, ex)
                End Try
            End Using
        Catch ex As Exception
            Dim msg As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingPacketValueText, packetReference), ex, True, False)
            Return New ObjectResult(Of T)(Nothing, msg, ex)
        Finally
            ' Runs on every path inside the Try, including the early returns, so each entry trace
            ' gets a matching exit.
            ExitMethod2(DebugMode.Media, "", caller)
        End Try
    End Function

    Public Async Function ReadMediaPacketAsync(packetReference As Integer) As Task(Of ObjectResult(Of Packets.MediaPacket))
        Const caller As String = NameOf(ReadMediaPacketAsync)
        EnterMethod2(DebugMode.Media, $"PacketRef:{packetReference}", caller)
        Dim pktResult As ObjectResult(Of Packets.MediaPacket) =
                    Await ReadMediaPacketInfoPrivateAsync(Of Packets.MediaPacket)(packetReference)
        If pktResult Is Nothing Then
            ExitMethod2(DebugMode.Media, "ReadMediaPacketInfoPrivateAsync returned nothing", caller)
            Return New ObjectResult(Of Packets.MediaPacket)(Nothing, My.Resources.DatabaseResources.FailedToReadPacketText)
        End If

        ' Any non-empty message, whether from an invalid reference, a missing packet or an
        ' exception, is passed straight back, so the packet used below is never Nothing.
        If pktResult.FailOrExceptionMessage > "" Then
            ExitMethod2(DebugMode.Media, $"ReadMediaPacketInfoPrivateAsync failed: {pktResult.FailOrExceptionMessage}", caller)
            Return pktResult
        End If
        Dim item As Packets.MediaPacket = pktResult.Result

        Try
            ' The item rows are read over a second connection, separate from the one used for the
            ' header.
            Using dbConnection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Try
                    ' Ordering by Reference gives the Items list the same order on every read.
                    Const Sql As String = "SELECT Reference, PacketReference, MediaId, PlayTarget, PlayTargetCount, CurTimesPlayed " &
                             "FROM   MediaPacketItems " &
                             "WHERE  PacketReference=@PacketReference " &
                             "ORDER BY Reference;"
                    Using cmdText As SqlCommand = New SqlCommand(Sql, dbConnection)
                        cmdText.Parameters.AddWithValue("@PacketReference", packetReference)
                        Using dr As SqlDataReader = Await cmdText.ExecuteReaderAsync
                            Do While Await dr.ReadAsync
                                Dim newItem As Packets.MediaPacketItem = FillMediaPacketItemFromReader(dr)
                                ' A packet with no item rows still succeeds, with Items left as
                                ' the packet was constructed.
                                item.Items.Add(newItem)
                            Loop
                        End Using
                    End Using

                    Append(String.Format(My.Resources.DatabaseResources.ReturningPacketValueWithValueItemsText,
                                         item.PacketName, item?.Items?.Count), DebugMode.Media, DebugIndent.None)
                    Return New ObjectResult(Of Packets.MediaPacket)(item)
                Catch ex As Exception
                    Dim msg As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingPacketValueText, packetReference), ex, True, False)
                    ' On an error while reading items, the partly filled packet is dropped and
                    ' Nothing is returned with the message.
                    Return New ObjectResult(Of Packets.MediaPacket)(Nothing, msg, ex)
                End Try
            End Using
        Catch ex As Exception
            Dim msg As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingPacketValueText, packetReference), ex, True, False)
            Return New ObjectResult(Of Packets.MediaPacket)(Nothing, msg, ex)
        Finally
            ExitMethod2(DebugMode.Media, "", caller)
        End Try
    End Function

End Class

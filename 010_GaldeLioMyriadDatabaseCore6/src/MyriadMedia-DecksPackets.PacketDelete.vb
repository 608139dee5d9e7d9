Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Packets

Partial Public Class MyriadMedia

#Region "Write Media Packets"

    ''' <summary>
    ''' Deletes the given Packet. The Media Item is updated with the new Item while the old media item is now visible.
    ''' </summary>
    ''' <param name="packetReference">The Packet to be removed</param>
    ''' <returns></returns>
    Public Async Function DeleteMediaPacketAsync(packetReference As Integer) As Task(Of BooleanResult)

        DebugMode.EnterMethod("PacketRef:{0}", packetReference)
        If (packetReference <= 0) Then
            DebugMode.ExitMethod("Invalid PacketRef")
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidPacketrefText)
        End If

        ' The packet is read before anything is deleted because its items, station, category and
        ' item type are still needed after its rows are gone.
        Dim packet = (Await ReadMediaPacketAsync(packetReference))?.Result
        If (packet Is Nothing) Then
            DebugMode.ExitMethod("Packet not found")
            Return New BooleanResult(False, My.Resources.DatabaseResources.PacketNotFoundText)
        End If


        Try

            Using connection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Using transaction = connection.BeginTransaction

                    Try

                        Dim query As String

                        'Delete from the MediaPacketItems - Note that there can be multiple Item for an Item
                        query = "DELETE FROM MediaPacketItems WHERE PacketReference=@PacketReference;"
                        Using command As New SqlCommand(query, connection, transaction)
                            command.Parameters.AddWithValue("@PacketReference", packetReference)

                            Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                        End Using

                        'Delete from the MediaPackets - Note that there can be only one Packet for an Item
                        query = "DELETE FROM MediaPackets WHERE PacketReference=@PacketReference;"
                        Using command As New SqlCommand(query, connection, transaction)
                            command.Parameters.AddWithValue("@PacketReference", packetReference)

                            ' If no packet row was removed, the item deletion above is rolled back
                            ' too, so nothing from this call is committed.
                            If (Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250) = 0) Then
                                transaction.Rollback()
                                DebugMode.Append("Failed to delete packet")
                                Return New BooleanResult(False, My.Resources.DatabaseResources.FailedToDeletePacketText)
                            End If
                        End Using

                        'Ensure that we Now mark the associated MEDIAID as Visible
                        query = "DELETE FROM MediaDeck WHERE MediaId=@MediaId;"
                        Using command As New SqlCommand(query, connection, transaction)
                            ' The packet's own deck row is stored under the negated packet
                            ' reference, so packet 42 is removed from MediaDeck as MediaId -42.
                            command.Parameters.AddWithValue("@MediaId", (-1 * packetReference))

                            Await GaldeLio.Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                        End Using

                        transaction.Commit()

                    Catch ex As Exception
                        ' Any failure inside the transaction undoes all three deletes; failures
                        ' opening the connection are caught by the outer handler instead.
                        transaction.Rollback()
                        Dim mess = ReportError(String.Format(My.Resources.DatabaseResources.DeletingPacketValueText, packetReference), ex, True, False)
                        Return New BooleanResult(False, mess, ex)
                    End Try

                End Using
            End Using

            'We Now need to ensure that the items of the packet are still assigned to the right deck on all stations in the family.
            If (packet.CategoryNumber > 0) Then

                Dim stationIds = GetSameFamilyStationIds(packet.StationId)

                For Each packetItem As MediaPacketItem In packet.Items
                    ' Items without a positive MediaId have no media item to put back in a deck.
                    If packetItem.MediaId <= 0 Then
                        Continue For
                    End If

                    'Skip the item if it still belongs to another packet
                    Dim packets = (Await ReadMediaPacketsForItemAsync(packet.StationId, packetItem.MediaId))?.Result

                    ' The packet being deleted is excluded by reference, so only membership in
                    ' some other packet keeps an item out of the deck.
                    If (packets IsNot Nothing) AndAlso packets.Any(Function(x) x.PacketReference <> packet.PacketReference) Then
                        Continue For
                    End If

                    'Now, set that deck for all the stations.
                    For Each familyStationId As Integer In stationIds
                        Dim result = Await EnsureMediaItemIsInDeckAsync(familyStationId, packetItem.MediaId, packet.ItemType, packet.CategoryNumber)
                        ' A failure on one station is only logged, and the method still reports
                        ' success.
                        If Not result.Result Then
                            DebugMode.Append(String.Format(My.Resources.DatabaseResources.FailedToAddItemValueToDeckCategoryValueErrorText, packetItem.MediaId, packet.CategoryNumber, result.FailMessage))
                        End If
                    Next
                Next
            End If

            ' Listeners are told only after the commit and the deck restoration.
            Dim info = New MyriadMediaActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.PacketDeleted) With {.StationId = packet.StationId, .ParamValue = packet.PacketReference, .ParamObject = packet}
            'we notify about this event
            RaiseEvent ActionEvent(Me, info)
            _MyriadDatabase.MetricsWatcher.TrackEvent("DeleteMediaPacketAsync",
                                            Metrics.GetPropertiesFromPairsArray("ItemType", packet.ItemType.EnumName), Nothing)
            DebugMode.ExitMethod("Success")
            Return New BooleanResult(True)

        Catch ex As Exception
            Dim mess = ReportError(String.Format(My.Resources.DatabaseResources.DeletingPacketValueText, packetReference), ex, True, False)
            Return New BooleanResult(False, mess, ex)
        Finally
            DebugMode.ExitMethod()
        End Try

    End Function
#End Region

End Class

' Two async methods on the partial MyriadMedia class keep items of media packets in the
' MediaPacketItems table in step with the caller's objects. The first writes one item's play
' target, target count and times played; the second deletes one item from a packet. When the item
' is then in no other packet of that station, the second method puts it back into the decks of
' each same-family station, clears its InPacket attribute and records a metric. Both methods check
' their input before opening a fresh connection and send writes through
' DatabaseMethods.ExecuteNonQueryRetryAsync with the arguments 5 and 250. They report every
' outcome as a BooleanResult; exceptions are caught and passed to ReportError rather than
' rethrown.
Imports System.ComponentModel
Imports Azure.Core
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6.DbConstants
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.MetaData
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Licensing6
Imports Microsoft.SqlServer.Management.Smo
Imports System.ServiceModel.Syndication
Imports Newtonsoft.Json
Imports System.Windows.Media.Animation
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.SpotMetadata
Imports GaldeLio.MyriadDatabaseCore6.Classifications


Partial Public Class MyriadMedia : Implements IMedia, INotifyPropertyChanged
#Region " Deck/Packet Related Methods "
#Region " Packet Items "
    ''' <summary>Update the Playtarget and PlayTargetCount for an item in a Packet</summary>
    Public Async Function UpdateMediaPacketItemPlayTargetAndCountAsync(item As MediaPacketItem) As Task(Of BooleanResult)
        ' The log text is built with ?. so that a Nothing item does not throw here, before the
        ' Nothing check below.
        If isDebug Then DebugMode.EnterMethod("PacketRef:{0}, MediaId:{1}, PlayTarget:{2}, PlayTargetCount:{3}".FormatString(
                                                   item?.PacketReference,
                                                   item?.MediaId,
                                                   item?.PlayTarget,
                                                   item?.PlayTargetCount))

        If item Is Nothing Then
            If isDebug Then DebugMode.ExitMethod("No Item")
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoItemText)
        End If
        ' The checks run in a fixed order (Nothing, then packet reference, then media id), so zero
        ' or negative ids are rejected before any connection is opened.
        If item.PacketReference <= 0 Then
            If isDebug Then DebugMode.ExitMethod("Invalid PacketRef")
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidPacketrefText)
        End If
        If item.MediaId <= 0 Then
            If isDebug Then DebugMode.ExitMethod("Invalid MediaId")
            Return New BooleanResult(False, MyriadMediaEngineCore6.My.Resources.MediaResources.InvalidMediaIdText)
        End If

        Try
            Using db As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                ' Rows are matched on the pair PacketReference and MediaId. CurTimesPlayed is also
                ' overwritten with the value held by the in-memory item, not only the two play
                ' target fields.
                Dim sql As String = "UPDATE MediaPacketItems 
SET PlayTarget=@PlayTarget, PlayTargetCount=@PlayTargetCount , CurTimesPlayed=@CurTimesPlayed
WHERE PacketReference=@PacketReference AND MediaId=@MediaId;"

                Using command As New SqlCommand(sql, db)
                    command.Parameters.AddWithValue("@PacketReference", item.PacketReference)
                    command.Parameters.AddWithValue("@MediaId", item.MediaId)
                    command.Parameters.AddWithValue("@PlayTarget", item.PlayTarget)
                    command.Parameters.AddWithValue("@PlayTargetCount", item.PlayTargetCount)
                    command.Parameters.AddWithValue("@CurTimesPlayed", item.CurTimesPlayed)
                    Dim rowCount As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                    ' A count of zero means the pair has no row. The method returns a failure
                    ' here, which disposes the command and connection, and PlayTargetCountChanged
                    ' is left set so the caller can still see the change as pending.
                    If rowCount = 0 Then
                        Dim pmsg As String = "Item not found in packet"
                        If isDebug Then DebugMode.Append(pmsg)
                        Return New BooleanResult(False, My.Resources.DatabaseResources.ItemNotFoundInPacketText)
                    End If

                End Using
            End Using
            ' The changed flag is cleared only after an update that touched at least one row.
            item.PlayTargetCountChanged = False
            Dim msg As String = "Success"
            If isDebug Then DebugMode.Append(msg)
            Return New BooleanResult(True)
        Catch ex As Exception
            ' item is known to be non-Nothing here, because the Nothing case returned before the
            ' Try.
            Dim newmsg As String = ReportError(My.Resources.DatabaseResources.UpdatingPlaytargetForMediaValueInPacketValueText.FormatString(
                                               item.MediaId,
                                               item.PacketReference), ex, True, False)

            Return New BooleanResult(False, newmsg, ex)
        Finally
            If isDebug Then DebugMode.ExitMethod()
        End Try
    End Function
        ''' <summary>Remove an item from a Packet</summary>
        Public Async Function RemoveItemFromMediaPacketAsync(packet As MediaPacketInfo, mediaId As Integer) As Task(Of BooleanResult)
        If isDebug Then DebugMode.EnterMethod("PacketRef:{0}, MediaId:{1}".FormatString(
                                                  packet?.PacketReference,
                                                  mediaId))

        If packet Is Nothing Then
            If isDebug Then DebugMode.ExitMethod("No packet")
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoPacketText)

        End If
        If packet.PacketReference <= 0 Then
            If isDebug Then DebugMode.ExitMethod("Invalid PacketRef")
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidPacketrefText)
        End If
        If mediaId <= 0 Then
            If isDebug Then DebugMode.ExitMethod("Invalid MediaId")
            Return New BooleanResult(False, MyriadMediaEngineCore6.My.Resources.MediaResources.InvalidMediaIdText)
        End If
        ' This id is used for the MediaAttributes update further down, in place of
        ' packet.StationId. It is resolved before the Try block begins.
        Dim ParentStationAttributeStationId = MyriadDatabase.GetStationAttributesId(packet.StationId)
        Try
            Using db As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                'Get the count, if 0 then packet not found, if 1 then delete the item
                Dim sql As String = "SELECT COUNT(*) FROM MediaPackets WHERE PacketReference=@PacketReference;"
                ' The packet's existence is checked first. A missing, non-numeric or zero count
                ' returns PacketNotFound without deleting anything.
                Using command As New SqlCommand(sql, db)
                    command.Parameters.AddWithValue("@PacketReference", packet.PacketReference)
                    Dim rresult = Await command.ExecuteScalarAsync
                    Dim countValue As Object = rresult
                    If countValue Is Nothing OrElse Not IsNumeric(countValue) OrElse Convert.ToInt32(countValue) = 0 Then
                        Dim pmsg As String = "Packet not found"
                        If isDebug Then DebugMode.Append(pmsg)
                        Return New BooleanResult(False, My.Resources.DatabaseResources.PacketNotFoundText)
                    End If
                End Using


                ' Deleting only the exact packet and media pair leaves the item's rows in other
                ' packets untouched.
                sql = "DELETE FROM MediaPacketItems WHERE PacketReference=@PacketReference AND MediaId=@MediaId;"
                Using command As New SqlCommand(sql, db)
                    command.Parameters.AddWithValue("@PacketReference", packet.PacketReference)
                    command.Parameters.AddWithValue("@MediaId", mediaId)
                    Dim rowCount = Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                    ' Deleting nothing is not a failure. The follow-up cleanup below still runs,
                    ' so calling this again for an item that is already removed gives the same
                    ' result.
                    If rowCount = 0 Then
                        Dim pmsg As String = "Item not found in packet,but continuing"
                        If isDebug Then DebugMode.Append(pmsg)
                    End If
                End Using
                'Now, is this item in any other packets for the station?
                sql = "SELECT COUNT(*) FROM MediaPacketItems MPI INNER JOIN MediaPackets MP ON MPI.PacketReference=MP.PacketReference WHERE MPI.MediaId=@MediaId AND MP.StationId=@StationId;"
                Using command As New SqlCommand(sql, db)
                    command.Parameters.AddWithValue("@MediaId", mediaId)
                    command.Parameters.AddWithValue("@StationId", packet.StationId)
                    Dim rresult = Await command.ExecuteScalarAsync
                    Dim countValue As Object = rresult
                    ' This branch runs when the count is missing, non-numeric or zero, meaning no
                    ' packet of this station still holds the item. Re-decking, the attribute
                    ' reset and the metrics event happen only here; PacketItemsChanged is raised
                    ' below for this packet either way.
                    If Not (countValue IsNot Nothing AndAlso IsNumeric(countValue) AndAlso Convert.ToInt32(countValue) <> 0) Then
                        ' Each station id returned for the family receives the item in the deck
                        ' that matches the packet's item type and category number.
                        Dim siblingStations As List(Of Integer) = GetSameFamilyStationIds(packet.StationId)
                        For Each siblingStationId In siblingStations
                            Dim addResult = Await EnsureMediaItemIsInDeckAsync(siblingStationId, mediaId, packet.ItemType, packet.CategoryNumber)
                            ' A failed add is only logged. The loop goes on, and the
                            ' AddedItemToDeck event is raised for that station anyway. With three
                            ' family stations and one failed add, three events are still raised.
                            If addResult.Result Then
                            Else
                                Dim pmsg As String = "Failed to add item {0} to deck category {1}: {2}".FormatString(mediaId, packet.CategoryNumber, addResult.FailMessage)
                                If isDebug Then DebugMode.Append(pmsg)
                            End If
                            Dim e1 As New MyriadMediaActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.AddedItemToDeck) With {.StationId = siblingStationId}
                            RaiseEvent ActionEvent(Me, e1)
                        Next

                        'Not anywhere else, and deleted, need to update the MediaAttributes table
                        sql = "UPDATE MediaAttributes SET InPacket=0 WHERE MediaId=@MediaId AND StationId=@StationId AND AttributeType=@AttributeType;"
                        Using attributesCommand As New SqlCommand(sql, db)
                            attributesCommand.Parameters.AddWithValue("@StationId", ParentStationAttributeStationId)
                            attributesCommand.Parameters.AddWithValue("@MediaId", mediaId)
                            attributesCommand.Parameters.AddWithValue("@AttributeType", 1)
                            Dim ars As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(attributesCommand, 5, 250)
                        End Using

                        ' The metric is recorded only when the item has left every packet of the
                        ' station, and it is tagged with the name of the packet's item type.
                        _MyriadDatabase.MetricsWatcher.TrackEvent("RemoveItemFromMediaPacketAsync", Metrics.GetPropertiesFromPairsArray("ItemType", packet.ItemType.EnumName), Nothing)
                    End If
                    ' PacketItemsChanged is raised after every delete attempt that gets past the
                    ' packet check, even when no row was removed. It carries the packet reference
                    ' and the packet object itself for listeners.
                    Dim e As New MyriadMediaActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.PacketItemsChanged) With {.StationId = packet.StationId, .ParamValue = packet.PacketReference, .ParamObject = packet}
                    RaiseEvent ActionEvent(Me, e)
                End Using

            End Using

            Dim msg As String = "Success"
            If isDebug Then DebugMode.Append(msg)
            Return New BooleanResult(True)
        Catch ex As Exception
            ' packet is known to be non-Nothing here, because that case returned before the Try.
            Dim newmsg As String = ReportError(My.Resources.DatabaseResources.RemovingMediaValueFromPacketValueText.FormatString(mediaId, packet.PacketReference), ex, True, False)
            Return New BooleanResult(False, newmsg, ex)
        Finally
            If isDebug Then DebugMode.ExitMethod()
        End Try
    End Function
#End Region 'Packet Items
#End Region 'Deck/Packet Related Methods
End Class

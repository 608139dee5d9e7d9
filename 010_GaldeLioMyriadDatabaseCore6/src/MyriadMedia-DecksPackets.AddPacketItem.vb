' Adds a media item to a packet inside one SQL transaction. It checks the input, reads the packet
' and makes sure the item's category matches it, then inserts the packet item row and keeps its
' new identity. Next it flags the item's category attribute as being in a packet and deletes the
' item from the same-category decks of every station in the station family. Only after the commit
' does it raise one added event per family station and one packet-changed event, then record a
' metric. Problems come back as an IntegerResult holding 0 or error details.
#Region "Option Statements"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports"

Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ConversionMethods
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.ErrorReportMethods
Imports GaldeLio.Common6.packetmethods
Imports GaldeLio.Common6.TimeDateMethods
Imports GaldeLio.CommonPlayoutPlatform.Constants
Imports GaldeLio.MyriadDatabaseCore6.EnqueueMediaMethods
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MediaItem
Imports GaldeLio.MyriadMediaEngineCore6.MediaMethods
Imports GaldeLio.MyriadMediaEngineCore6.PlayOptions

#End Region

Partial Public Class MyriadMedia
  Implements IMedia

#Region "IMedia - Decks and Packets"


#Region "Menu Items"

#Region "Media Items"
#End Region

#End Region

#Region "Deck Items"
#End Region

#Region "Packet Items"

#Region "Add"

  ''' <summary>
  ''' Adds the MediaItem to the Packet
  ''' </summary>
  ''' <param name="stationId"></param>
  ''' <param name="item"></param>
  ''' <returns>The new packet item reference on success or 0 if fails</returns>
  ''' <remarks></remarks>
  Public Async Function AddItemToMediaPacketAsync(stationId As Integer, item As MediaPacketItem) As Task(Of IntegerResult)
    ' The argument list uses null-conditional access because item has not been checked for Nothing
    ' yet.
    ___BRDebug.EnterMethod2(DebugMode, $"PacketRef:{item?.PacketReference}, MediaId:{item?.MediaId}")
    ' The guards run in order: null item, then packet reference, then media id. Each returns 0
    ' with its own message before any connection is opened, so a PacketReference of 0 never
    ' reaches the database.
    If item Is Nothing Then
      ___BRDebug.ExitMethod2(DebugMode, "No Item")
      Return New IntegerResult(0, My.Resources.DatabaseResources.NoItemText)
    End If
    If item.PacketReference <= 0 Then
      ___BRDebug.ExitMethod2(DebugMode, "Invalid PacketRef")
      Return New IntegerResult(0, My.Resources.DatabaseResources.InvalidPacketrefText)
    End If
    If item.MediaId <= 0 Then
      ___BRDebug.ExitMethod2(DebugMode, "Invalid MediaId")
      Return New IntegerResult(0, My.Resources.MediaResources.InvalidMediaIdText)
    End If
    ' This id is looked up outside the Try and is used only as the StationId of the
    ' MediaAttributes update. The deck deletes use the family ids derived from stationId instead.
    Dim stationAttributesId As Integer = MyriadDatabase.GetStationAttributesId(stationId)
    Try
      ' Connection and Transaction for the entire operation
      Using cn As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False),
             tn As SqlTransaction = cn.BeginTransaction
        Try
          Dim packetItemCmd As SqlCommand
          Dim mediaAttributesCmd As SqlCommand
          Dim deleteDeckItemCmd As SqlCommand
          Dim sql As String

          ' ====================================================================
          ' Read Media info
          ' ====================================================================
          ' Read Packet info
          Dim packetResult As ObjectResult(Of MediaPacketInfo) = Await ReadMediaPacketInfoAsync(item.PacketReference)
          ' The packet is read through ReadMediaPacketInfoAsync, which is not given this
          ' connection or transaction. A null result and a null packet both end the operation as
          ' "not found".
          Dim packet As MediaPacketInfo = packetResult?.Result
          If packet Is Nothing Then
            ___BRDebug.Append("Packet not found", DebugMode, DebugIndent.None)
            tn.Rollback()
            Return New IntegerResult(0, My.Resources.DatabaseResources.PacketNotFoundText)
          End If
          ' We need to be able to ensure the MediaItem is in the right category for the new Packet
          Dim itemToAdd As MediaItem = ReadItem(item.MediaId, True)
          ' The category check uses the packet's own station, item type and category number, not
          ' the stationId argument. A failed result is passed straight back, keeping its message.
          Dim isCorrectResult As BooleanResult = Await EnsureItemIsCorrectCategoryAsync(itemToAdd, packet.StationId, packet.ItemType, packet.CategoryNumber)
          If Not CommonMethods.IsSuccess(isCorrectResult) Then
            ___BRDebug.Append("Item not in correct packet", DebugMode, DebugIndent.None)
            tn.Rollback()
            Return New IntegerResult(isCorrectResult)
          End If

          ' ====================================================================
          ' Step 1: Add item to packet; if fails then stop
          ' ====================================================================
          sql = "INSERT INTO MediaPacketItems (PacketReference, MediaId, PlayTarget, PlayTargetCount, CurTimesPlayed) " &
                 "VALUES (@PacketReference, @MediaId, @PlayTarget, @PlayTargetCount, @CurTimesPlayed); SELECT SCOPE_IDENTITY();"
          ' SCOPE_IDENTITY in the same batch returns the identity created by this INSERT. If it
          ' yields DBNull, IsNumeric returns False, so the operation rolls back.
          packetItemCmd = New SqlCommand(sql, cn, tn)
          Using packetItemCmd
            With packetItemCmd
              .Parameters.AddWithValue("@PacketReference", item.PacketReference)
              .Parameters.AddWithValue("@MediaId", item.MediaId)
              .Parameters.AddWithValue("@PlayTarget", item.PlayTarget)
              .Parameters.AddWithValue("@PlayTargetCount", item.PlayTargetCount)
              .Parameters.AddWithValue("@CurTimesPlayed", item.CurTimesPlayed)
            End With
            Dim result As Object = Await packetItemCmd.ExecuteScalarAsync
            If result Is Nothing OrElse Not IsNumeric(result) Then
              ___BRDebug.Append("Failed to add item to packet", DebugMode, DebugIndent.None)
              tn.Rollback()
              Return New IntegerResult(0, My.Resources.DatabaseResources.FailedToAddItemToPacketText)
            End If
            ' ExecuteScalar returns the identity as a numeric object, so Convert.ToInt32 is used
            ' rather than a direct cast. The caller's item object receives the new reference.
            item.Reference = Convert.ToInt32(result)
          End Using

          ' ====================================================================
          ' Step 2: Add mark item as in packet
          ' ====================================================================
          sql = "UPDATE MediaAttributes SET InPacket=1 WHERE MediaId=@MediaId AND StationId=@StationId AND AttributeType=@AttributeType AND AttributeNumber=@AttributeNumber;"
          ' The row targeted is the attribute with AttributeType 1 whose AttributeNumber is the
          ' packet's category. The affected row count is not checked, so if no attribute row
          ' matches, the operation still goes on.
          mediaAttributesCmd = New SqlCommand(sql, cn, tn)
          Using mediaAttributesCmd
            With mediaAttributesCmd
              .Parameters.AddWithValue("@StationId", stationAttributesId)
              .Parameters.AddWithValue("@MediaId", item.MediaId)
              .Parameters.AddWithValue("@AttributeType", 1)
              .Parameters.AddWithValue("@AttributeNumber", packet.CategoryNumber)
            End With
            Await ExecuteNonQueryRetryAsync(mediaAttributesCmd, 5, 250)
          End Using

          ' ====================================================================
          ' Step 3: Delete the Media Item from all Deck Items
          ' ====================================================================
          Dim allStationIds As List(Of Integer) = GetSameFamilyStationIds(stationId)
          ' One command is reused for every station. @StationId starts as a placeholder 0 and is
          ' overwritten on each pass, so a family of stations 3 and 7 runs two deletes that differ
          ' only in that value.
          sql = "DELETE FROM MediaDeck WHERE StationId=@StationId AND MediaId=@MediaId AND CategoryNumber=@CategoryNumber;"
          deleteDeckItemCmd = New SqlCommand(sql, cn, tn)
          Using deleteDeckItemCmd
            deleteDeckItemCmd.Parameters.AddWithValue("@StationId", 0)
            deleteDeckItemCmd.Parameters.AddWithValue("@MediaId", item.MediaId)
            deleteDeckItemCmd.Parameters.AddWithValue("@CategoryNumber", packet.CategoryNumber)
            For Each checkStationId As Integer In allStationIds
              deleteDeckItemCmd.Parameters("@StationId").Value = checkStationId
              Dim deleted As Integer = Await ExecuteNonQueryRetryAsync(deleteDeckItemCmd, 5, 250)
              ' A count of zero only logs a message, because the item need not have been on any
              ' deck.
              If deleted = 0 Then
                ___BRDebug.Append($"Item {item.MediaId} not found in deck for station {checkStationId}, but continuing", DebugMode, DebugIndent.None)
                ' Don't fail the packet operation just because it's not on a deck
              End If
            Next
          End Using

          ' Commit transaction if everything was successful
          tn.Commit()

          ' All events below are raised after Commit, so listeners only ever see an item that is
          ' already stored.
          ___BRDebug.Append($"Success. New Reference: {item.Reference}", DebugMode, DebugIndent.None)

          ' Each station in the family gets its own AddedItemToPacket event, carrying the item and
          ' the packet reference.
          For Each relatedStationId As Integer In allStationIds
            Dim e As New MyriadMediaActionEventArgs(item.MediaId, MyriadMediaEventArgsBase.ActionFlags.AddedItemToPacket) With {
                .StationId = relatedStationId,
                .ParamObject = item,
                .ParamValue = item.PacketReference
                }
            RaiseEvent ActionEvent(Me, e)
          Next

          ' Only a single PacketItemsChanged event is raised, for the packet's own station, with
          ' the packet as its object.
          Dim packetChangedArgs As New MyriadMediaActionEventArgs(MyriadMediaEventArgsBase.ActionFlags.PacketItemsChanged) With {
              .StationId = packet.StationId,
              .ParamValue = packet.PacketReference,
              .ParamObject = packet
              }
          RaiseEvent ActionEvent(Me, packetChangedArgs)

          ' Log event to the metrics watcher
          _MyriadDatabase.MetricsWatcher.TrackEvent(NameOf(AddItemToMediaPacketAsync), Metrics.GetPropertiesFromPairsArray(
            "ItemType", packet.ItemType.EnumName
          ), Nothing)

          ' Finally, we are done!
          Return New IntegerResult(item.Reference)

        Catch ex As Exception
          ' Errors from Rollback are swallowed. This covers the case where the exception came
          ' after Commit, for example from an event handler. In that case the committed rows stay,
          ' yet the caller still gets an error result.
          Try
            tn.Rollback()
          Catch
          End Try
          Dim sDetails As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingMediaValueToPacketValueText, item.MediaId, item.PacketReference), ex, True, False)
          Return New IntegerResult(sDetails, ex)
        End Try

      End Using ' Connection and Transaction

    Catch ex As Exception
      ' This outer catch handles failures in getting the connection or beginning the transaction.
      ' item is known to be non-null here because the guards above already returned for Nothing.
      Dim sDetails As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingMediaValueToPacketValueText, item.MediaId, item.PacketReference), ex, True, False)
      Return New IntegerResult(sDetails, ex)
    Finally
      ' The exit log here covers every path that got past validation. The early guard returns
      ' wrote their own exit messages.
      ___BRDebug.ExitMethod2(DebugMode, "")
    End Try
  End Function

#End Region

#End Region

#End Region


End Class

' Keeps per-station media decks in the MediaDeck table: adding a packet to every station in a
' family, adding or moving a single item, and counting plays, with ActionEvent raised after
' successful adds. It also reads media ranges and checks total media duration against the Azure
' storage limit. New deck rows go 30 after the deck's last position, and an IF NOT EXISTS guard
' makes sure a media-station-category row is added only once. Each database method opens its own
' connection and retries writes with ExecuteNonQueryRetryAsync(5, 250). Failures come back as a
' BooleanResult carrying the ReportError message rather than as exceptions.
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Diagnostics
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.ItemData
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports GaldeLio.MyriadMediaEngineCore6.Scheduling

Partial Public Class MyriadMedia : Implements GaldeLio.MyriadDatabaseCore6.Media.IMedia, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Inserts the packet into its category's deck for actualStationId and for every station in the
    ''' same family, skipping stations that already hold it. ActionEvent is raised once, even when
    ''' no station needed a new row.
    ''' </summary>
    Private Async Function AddPacketToAllFamilyStationDecksAsync(actualStationId As Integer, packet As MediaPacketInfo, action As AddItemToDeckActionEnum, moveFromCategoryNumber As Integer) As Task(Of BooleanResult)

        ___BRDebug.EnterMethod2(DebugMode.Database, $"PacketRef:{packet?.PacketReference}, actionStationId:{actualStationId}, action:{action}, moveFromCategoryNumber:{moveFromCategoryNumber}")

        ' The guard sits before the Try, so it logs its own exit. It also lets the Catch use
        ' packet.PacketReference without a null check.
        If packet Is Nothing OrElse packet.PacketReference <= 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid PacketRef")
            Return New BooleanResult(False, My.Resources.DatabaseResources.ThatNotValidPacketReferenceText)
        End If

        Try
            ' Packets are stored in MediaDeck under their negated reference, so packet 42 becomes
            ' MediaId -42.
            Dim mediaId As Integer = packet.PacketReference * -1

            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                'do not INSERT a row for this media-station-category, but check if one exists and only if not apply it.
                Dim dcmd As String = "IF NOT EXISTS (SELECT 1 FROM MediaDeck WHERE StationId=@StationId AND MediaId=@MediaId AND CategoryNumber=@CategoryNumber)
    BEGIN
      INSERT INTO [dbo].[MediaDeck] 
              ([MediaId],[StationId],[ItemType],[CategoryIndex],[CategoryNumber],[Position])
        VALUES
              (@MediaId, @StationId, @ItemType, @CategoryIndex, @CategoryNumber, @Position)
    END"

                ' One command serves all stations: parameters are created once here, and only
                ' StationId and Position are overwritten on each loop pass.
                Using commandd As New SqlClient.SqlCommand(dcmd, connection)

                    'add only
                    commandd.Parameters.AddWithValue("@StationId", 0)
                    commandd.Parameters.AddWithValue("@MediaId", mediaId)
                    commandd.Parameters.AddWithValue("@ItemType", CInt(packet.ItemType))
                    commandd.Parameters.AddWithValue("@CategoryNumber", packet.CategoryNumber)
                    commandd.Parameters.AddWithValue("@CategoryIndex", 0)
                    commandd.Parameters.AddWithValue("@Position", 0)

                    Dim position As Integer = 0

                    Dim sameFamilyStationIds = GetSameFamilyStationIds(actualStationId)

                    For Each sameFamilyStationId In sameFamilyStationIds

                        commandd.Parameters("@StationId").Value = sameFamilyStationId

                        ' The position is read per station and is computed even when the row
                        ' already exists and nothing is inserted. For example, a last position of
                        ' 120 gives 150.
                        position = _MyriadDatabase.ScheduleStorage.ReadLastDeckPosition(sameFamilyStationId, packet.ItemType, packet.CategoryNumber, True) + 30
                        commandd.Parameters("@Position").Value = position

                        ' Zero rows affected means the IF NOT EXISTS found an existing entry for
                        ' that station, so nothing is logged.
                        Dim rowsAffectedd As Integer = Await commandd.ExecuteNonQueryRetryAsync(5, 250)
                        If rowsAffectedd > 0 Then
                            Dim msg As String = $"Added To MediaDeck For StationId {sameFamilyStationId}"
                            ___BRDebug.Append(msg, DebugMode.Database, DebugIndent.None)
                        End If
                    Next
                End Using
            End Using

            ' The event is raised after the connection is disposed and carries the caller's
            ' station, the packet and its category, not the list of family stations.
            Dim args As New MyriadMediaActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.AddedPacketToDeck) With {
                       .StationId = actualStationId,
                       .ParamObject = packet,
                       .ParamValue = packet.CategoryNumber
                   }
            RaiseEvent ActionEvent(Me, args)

            ___BRDebug.Append("Success", DebugMode.Database, DebugIndent.None)
            Return New BooleanResult(True)

        Catch ex As Exception
            Dim msg As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.AddingPacketValueToDeckForStationValueText, packet.PacketReference, actualStationId), ex, True, False)
            Return New BooleanResult(False, msg, ex)
        Finally
            ' Runs on both the success and the exception path, so each call that passed the guard
            ' logs exactly one exit.
            ___BRDebug.ExitMethod2(DebugMode.Database, "")
        End Try

    End Function

    ''' <summary>
    ''' Adds one to CurTimesPlayed on the matching deck row, and a NULL count counts as 0, so the
    ''' first play stores 1. A missing row is reported as not found; no row is inserted.
    ''' </summary>
    Public Async Function MarkDeckItemAsPlayed(stationId As Integer, mediaId As Integer, categoryNumber As Integer) As Task(Of BooleanResult)

        ___BRDebug.EnterMethod2(DebugMode.Database, $"StationId:{stationId}, mediaId:{mediaId}, categoryNumber:{categoryNumber}")

        If stationId < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid StationId")
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidStationIdText)
        End If

        ' Only zero is rejected, because negative ids are the packet entries written by
        ' AddPacketToAllFamilyStationDecksAsync. Station 0 is likewise accepted, since only
        ' negative station ids fail.
        If mediaId = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid MediaId")
            Return New BooleanResult(False, MyriadMediaEngineCore6.My.Resources.MediaResources.InvalidMediaIdText)
        End If

        If categoryNumber < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid CategoryNumber")
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidCategoryNumberText)
        End If

        Try
            Using connection = Await MyriadDatabase.GetNewDbConnectionAsync(False)

                ' Doing the increment inside the UPDATE keeps concurrent plays from overwriting
                ' each other's count, which a separate read-then-write would not.
                Dim cmdText As String = "UPDATE md
                           SET CurTimesPlayed = COALESCE(md.CurTimesPlayed, 0) + 1
                           FROM dbo.MediaDeck AS md
                           WHERE md.MediaID = @MediaID
                             AND md.StationId = @StationId
                             AND md.CategoryNumber = @CategoryNumber;"

                Using command As New SqlClient.SqlCommand(cmdText, connection)
                    command.Parameters.AddWithValue("@MediaId", mediaId)
                    command.Parameters.AddWithValue("@StationId", stationId)
                    command.Parameters.AddWithValue("@CategoryNumber", categoryNumber)

                    Dim totalRowsAffected As Integer = Await command.ExecuteNonQueryRetryAsync(5, 250)

                    ' The row count alone decides the result; the updated count is not read back.
                    If totalRowsAffected > 0 Then
                        ___BRDebug.Append("Success", DebugMode.Database, DebugIndent.None)
                        Return New BooleanResult(True)
                    Else
                        ___BRDebug.Append("Not found", DebugMode.Database, DebugIndent.None)
                        Return New BooleanResult(False, My.Resources.DatabaseResources.ThatItemWasNotFoundInDeckText)
                    End If
                End Using
            End Using
        Catch ex As Exception
            Dim msg As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.MarkingItemValueAsPlayedInDeckForStationValueCategoryValueText, mediaId, stationId, categoryNumber), ex, True, False)
            Return New BooleanResult(False, msg, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "")
        End Try

    End Function

    ''' <summary>
    ''' Puts the item in the station's deck for the category, after the deck's last item, unless it
    ''' is there already; then nothing changes and the result is still success.
    ''' </summary>
    Public Async Function EnsureMediaItemIsInDeckAsync(stationId As Integer, mediaId As Integer, itemType As MediaItemTypes, categoryNumber As Integer) As Task(Of BooleanResult)
        Try
            ' The position is read asynchronously before the connection opens. For example, a last
            ' position of 90 gives 120.
            Dim position As Integer = Await _MyriadDatabase.ScheduleStorage.ReadLastDeckPositionAsync(stationId, itemType, categoryNumber, True) + 30
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The check and the insert run as one batch. CategoryIndex is always written as 0,
                ' unlike the packet path, which passes it as a parameter.
                Dim sql As String = "IF NOT EXISTS (SELECT 1 FROM MediaDeck WHERE StationId=@StationId AND MediaId=@MediaId AND CategoryNumber=@CategoryNumber)
      INSERT INTO [dbo].[MediaDeck] ([MediaId],[StationId],[ItemType],[CategoryIndex],[CategoryNumber],[Position])
        VALUES (@MediaId, @StationId, @ItemType, 0, @CategoryNumber, @Position)"
                Using command As New SqlClient.SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@StationId", stationId)
                    command.Parameters.AddWithValue("@MediaId", mediaId)
                    command.Parameters.AddWithValue("@ItemType", CInt(itemType))
                    command.Parameters.AddWithValue("@CategoryNumber", categoryNumber)
                    command.Parameters.AddWithValue("@Position", position)
                    ' The affected-row count is ignored, so an item already in the deck still
                    ' returns success.
                    Await command.ExecuteNonQueryRetryAsync(5, 250)
                End Using
            End Using
            Return New BooleanResult(True)
        Catch ex As Exception
            Dim msg As String = ___BRDebug.ReportError($"adding item {mediaId} to the deck of station {stationId}, category {categoryNumber}", ex, True, False)
            Return New BooleanResult(False, msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Move takes the item's deck entry from moveFromCategoryNumber to categoryNumber; Add, or a
    ''' move that finds no entry, puts the item in the category's deck. Raises AddedItemToDeck.
    ''' </summary>
    Public Async Function AddItemToDeckAsync(mediaId As Integer, stationId As Integer, categoryNumber As Integer, action As AddItemToDeckActionEnum, moveFromCategoryNumber As Integer) As Task(Of BooleanResult)
        ' The result stays Nothing until a step succeeds. Still being Nothing after a Move means
        ' no entry existed in the from-category, so the code falls through to an add.
        Dim result As BooleanResult = Nothing
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                If action = AddItemToDeckActionEnum.Move Then
                    ' Only the category changes on a move, so the row keeps its old Position and
                    ' CurTimesPlayed.
                    Using command As New SqlClient.SqlCommand("UPDATE MediaDeck SET CategoryNumber=@CategoryNumber WHERE StationId=@StationId AND MediaId=@MediaId AND CategoryNumber=@FromCategoryNumber", connection)
                        command.Parameters.AddWithValue("@CategoryNumber", categoryNumber)
                        command.Parameters.AddWithValue("@StationId", stationId)
                        command.Parameters.AddWithValue("@MediaId", mediaId)
                        command.Parameters.AddWithValue("@FromCategoryNumber", moveFromCategoryNumber)
                        If Await command.ExecuteNonQueryRetryAsync(5, 250) > 0 Then result = New BooleanResult(True)
                    End Using
                End If
                If result Is Nothing Then
                    Dim itemType As Object
                    ' The item type needed by the deck row comes from the Media table, read on
                    ' this method's connection.
                    Using command As New SqlClient.SqlCommand("SELECT ItemType FROM [Media] WHERE MediaId=@MediaId", connection)
                        command.Parameters.AddWithValue("@MediaId", mediaId)
                        itemType = Await command.ExecuteScalarAsync()
                    End Using
                    ' An unknown item returns failure from inside the Using, so the connection is
                    ' disposed and no event is raised.
                    If itemType Is Nothing OrElse IsDBNull(itemType) Then Return New BooleanResult(False, $"Item {mediaId} was not found")
                    ' EnsureMediaItemIsInDeckAsync opens a second connection while this one is
                    ' still open.
                    result = Await EnsureMediaItemIsInDeckAsync(stationId, mediaId, CType(Convert.ToInt32(itemType), MediaItemTypes), categoryNumber)
                End If
            End Using
        Catch ex As Exception
            Dim msg As String = ___BRDebug.ReportError($"adding item {mediaId} to the deck of station {stationId}, category {categoryNumber}", ex, True, False)
            Return New BooleanResult(False, msg, ex)
        End Try
        ' Reached only without an exception, and the event fires only on success. After a move,
        ' ParamValue is the destination category.
        If result.Result Then RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(mediaId, MyriadMediaEventArgsBase.ActionFlags.AddedItemToDeck) With {.StationId = stationId, .ParamValue = categoryNumber})
        Return result
    End Function

    ''' <summary>
    ''' Raises ActionEvent for a change made outside this class.
    ''' </summary>
    Public Sub TriggerActionEvent(e As MyriadMediaActionEventArgs)
        ' Lets code outside the class raise the same ActionEvent that listeners already receive
        ' for deck changes made here.
        RaiseEvent ActionEvent(Me, e)
    End Sub

End Class

Partial Public Class MyriadMedia

#Region "MediaRanges"

    ''' <summary>
    ''' Returns the ranges ordered by StartId, an empty list when the table has no rows, and Nothing
    ''' on any failure.
    ''' </summary>
    Public Async Function ReadMediaRangesAsync() As Task(Of List(Of MediaRange))

        Try
            ' This connection is opened synchronously, unlike the async connections the deck
            ' methods use.
            Using connection = _MyriadDatabase.GetNewDbConnection(False)

                Try
                    Dim rangesList As New List(Of MediaRange)

                    ' NameOf supplies the ORDER BY column, so the MediaRanges column must share
                    ' the StartId property's name.
                    Dim query = $"SELECT * FROM [MediaRanges] ORDER BY {NameOf(MediaRange.StartId)} ASC"

                    Using command As New SqlClient.SqlCommand(query.ToString, connection)

                        ' A failure while reading returns Nothing (Catch below), the same as a failure
                        ' in the connection or command setup, so callers never get a partial list.
                        Using reader = Await command.ExecuteReaderAsync()
                            Do While reader.Read
                                ' Each row is mapped by FillMediaRangeFromDataReader, so a column
                                ' it cannot read throws and sends the whole call to the inner
                                ' Catch.
                                Dim aRange As MediaRange = FillMediaRangeFromDataReader(reader)
                                rangesList.Add(aRange)
                            Loop
                        End Using

                    End Using

                    Return rangesList
                Catch ex As Exception
                    Return Nothing
                End Try

            End Using
        Catch ex As Exception
            ' Catches failures in getting the connection itself, which happen outside the inner
            ' Try.
            Return Nothing
        End Try

    End Function

#End Region

#Region "Estimated Space Remaining"

#Region "Media Duration"

    ''' <summary>
    ''' Returns True when Azure storage is not connected or the current duration cannot be read or
    ''' is zero or less. Otherwise the total must be strictly below the maximum: 99 hours against a
    ''' 100-hour limit passes, exactly 100 fails.
    ''' </summary>
    Public Async Function CheckHasAvailableMediaStorageAsync() As Task(Of Boolean)

        If Not AzureMethods.AzureStorage.IsConnected Then
            Return True
        End If

        Dim maxAudioDuration As TimeSpan = AzureMethods.AzureStorage.CurrentSettings.MaxMediaStorageDuration

        Dim currentAudioDuration As TimeSpanResult = Await ReadTotalMediaDurationAsync(False)
        ' A missing or failed duration reading is treated as space being available, not as a full
        ' store.
        If currentAudioDuration Is Nothing OrElse currentAudioDuration.Result <= TimeSpan.Zero Then Return True

        Return currentAudioDuration.Result < maxAudioDuration

    End Function

#End Region

#End Region

    ''' <summary>
    ''' The station and every station that shares its family (its FamilyStationId), which share
    ''' its decks and packets; just the station when it isn't in the station list.
    ''' </summary>
    Private Function GetSameFamilyStationIds(stationId As Integer) As List(Of Integer)
        ' Without a station list, or for an unknown id, the family is just the station itself.
        Dim stations = _MyriadDatabase.Stations
        Dim station As StationInfo = Nothing
        If stations Is Nothing OrElse Not stations.TryGetValue(stationId, station) Then Return New List(Of Integer) From {stationId}
        ' Stations match on equal FamilyStationId, which includes the station itself. The order
        ' follows the dictionary's Values.
        Dim ids = stations.Values.Where(Function(s) s.FamilyStationId = station.FamilyStationId).Select(Function(s) s.StationId).ToList
        ' Covers a station whose StationId property differs from its dictionary key, putting the
        ' requested id first so it is always processed.
        If Not ids.Contains(stationId) Then ids.Insert(0, stationId)
        Return ids
    End Function

End Class

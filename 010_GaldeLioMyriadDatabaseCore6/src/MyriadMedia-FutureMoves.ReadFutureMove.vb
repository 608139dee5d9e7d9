' Loads one future-move record by its reference and resets a deck item's current play count, as
' two async database operations on the partial MyriadMedia class. Each method opens its own
' SqlConnection and runs one parameterised command. Failures come back inside a result object
' instead of being thrown, and any exception message is produced by ReportError. Debug enter and
' exit calls surround each method, and ExitMethod2 sits in Finally so it runs on every return from
' inside the Try.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    Public Async Function ReadMediaItemFutureMoveAsync(reference As Integer) As Task(Of ObjectResult(Of MediaItemFutureMove))

        Const methodName As String = "ReadMediaItemFutureMoveAsync"
        ___BRDebug.EnterMethod2(DebugMode.Database, $"Reference={reference}", methodName)
        Try

            Using db As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                Using _
                    command As New SqlCommand(
                        "SELECT [Reference],[MediaId],[StationId],[Description],[Settings],[MoveDateTimeUtc],[MovePlays],[Status] FROM [MediaFutureMoves] WHERE [Reference]=@Reference",
                        db)
                    command.Parameters.Add("@Reference", SqlDbType.Int).Value = reference
                    Using reader As SqlDataReader = Await command.ExecuteReaderAsync
                        ' Only the first row is read, so any further rows with the same reference
                        ' are ignored. When there is no row, a not-found result is returned
                        ' instead of an exception.
                        If Await reader.ReadAsync Then
                            Dim item As New MediaItemFutureMove
                            With item
                                .Reference = SafeItem(Of Integer)(reader, "Reference", 0)
                                .MediaId = SafeItem(Of Integer)(reader, "MediaId", 0)
                                .StationId = SafeItem(Of Integer)(reader, "StationId", 0)
                                .Description = SafeItem(reader, "Description", "")
                                ' Settings holds JSON. A blank string or malformed JSON gives
                                ' Nothing, so bad settings never fail the whole read.
                                Dim settingsString As String = SafeItem(reader, "Settings", "")
                                If Not String.IsNullOrWhiteSpace(settingsString) Then
                                    Try
                                        .Settings = JsonConvert.DeserializeObject(Of MediaItemFutureMoveSettings)(settingsString)
                                    Catch
                                        .Settings = Nothing
                                    End Try
                                Else
                                    .Settings = Nothing
                                End If

                                ' Date.MinValue is the fallback given to SafeItem and means no
                                ' move date. Any later value is marked as UTC, because
                                ' SqlDataReader returns dates with Unspecified kind.
                                Dim moveDt As Date = SafeItem(Of Date)(reader, "MoveDateTimeUtc", Date.MinValue)
                                If moveDt > Date.MinValue Then
                                    .MoveDateTimeUtc = Date.SpecifyKind(moveDt, DateTimeKind.Utc)
                                Else
                                    .MoveDateTimeUtc = Nothing
                                End If
                                ' Zero or negative play counts mean there is no play-based
                                ' trigger. For example, 3 stays 3, while 0 becomes Nothing.
                                Dim movePlays As Integer = SafeItem(Of Integer)(reader, "MovePlays", 0)
                                If movePlays > 0 Then
                                    .MovePlays = movePlays
                                Else
                                    .MovePlays = Nothing
                                End If

                                ' If SafeItem falls back, the status is Pending.
                                .Status = SafeItem(Of FutureMoveStatusEnum)(reader, "Status", FutureMoveStatusEnum.Pending)
                            End With

                            ___BRDebug.Append("Found", DebugMode.Database, DebugIndent.None)
                            Return New ObjectResult(Of MediaItemFutureMove)(item)
                        Else
                            ___BRDebug.Append("Not Found", DebugMode.Database, DebugIndent.None)
                            Return New ObjectResult(Of MediaItemFutureMove) With {
                                .FailMessage = My.Resources.DatabaseResources.MediaItemFutureMoveNotFoundText
                            }
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Dim failMessage As String =
                    ___BRDebug.ReportError("reading a media item future move from the Database", ex, True)
            ' The result carries both the exception and the message built by ReportError, so
            ' callers can check FailMessage without catching anything.
            Return New ObjectResult(Of MediaItemFutureMove)(ex) With {.FailMessage = failMessage}
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", methodName)
        End Try

    End Function


    ''' <summary>
    ''' Sets CurTimesPlayed to zero for the deck rows matching station, media and category. The
    ''' outcome is reported as a BooleanResult: not found when no row matches, and false with a
    ''' message on error.
    ''' </summary>
    Public Async Function ClearDeckItemPlayCountAsync(stationId As Integer, mediaId As Integer, categoryNumber As Integer) _
        As Task(Of BooleanResult)

        Const methodName As String = NameOf(ClearDeckItemPlayCountAsync)
        ___BRDebug.EnterMethod2(DebugMode.Database, $"StationId:{stationId}, mediaId:{mediaId}, categoryNumber:{categoryNumber}", methodName)

        ' These guards run before the Try, so Finally does not cover them, and each one calls
        ' ExitMethod2 itself. Station 0 and category 0 pass. Only mediaId 0 is rejected, so a
        ' negative media id gets through.
        If stationId < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid StationId", methodName)
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidStationIdText)
        End If
        If mediaId = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid MediaId", methodName)
            Return New BooleanResult(False, MyriadMediaEngineCore6.My.Resources.MediaResources.InvalidMediaIdText)
        End If
        If categoryNumber < 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Invalid CategoryNumber", methodName)
            Return New BooleanResult(False, My.Resources.DatabaseResources.InvalidCategoryNumberText)
        End If

        Try
            Using db As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                ' Every row matching all three keys is reset, not just one row.
                Const commandText As String =
                          "UPDATE md
                           SET CurTimesPlayed = 0
                           FROM dbo.MediaDeck AS md
                           WHERE md.MediaID = @MediaID
                             AND md.StationId = @StationId
                             AND md.CategoryNumber = @CategoryNumber;"

                Using command As New SqlCommand(commandText, db)

                    command.Parameters.AddWithValue("@MediaId", mediaId)
                    command.Parameters.AddWithValue("@StationId", stationId)
                    command.Parameters.AddWithValue("@CategoryNumber", categoryNumber)
                    ' The return value is the number of rows affected. The arguments 5 and 250 are
                    ' passed unchanged to the retry helper.
                    Dim returnValue As Integer = Await DatabaseMethods.ExecuteNonQueryRetryAsync(command, 5, 250)
                    ' SQL Server counts matched rows even when CurTimesPlayed was already 0, so an
                    ' item that was already cleared still reports success. Zero rows means no deck
                    ' entry for that combination.
                    If returnValue > 0 Then
                        ___BRDebug.Append("Success", DebugMode.Database, DebugIndent.None)
                        Return New BooleanResult(True)
                    Else
                        ___BRDebug.Append("Not found", DebugMode.Database, DebugIndent.None)
                        Return New BooleanResult(False, My.Resources.DatabaseResources.ThatItemWasNotFoundInDeckText)
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' The error text includes the media, station and category ids, so the log shows which
            ' deck row failed.
            Dim failMessage As String =
                    ___BRDebug.ReportError(
                        String.Format(My.Resources.DatabaseResources.ClearingNumberScheduledPlaysForItemValueInDeckForStationValueCategoryText, mediaId, stationId, categoryNumber),
                        ex,
                        True,
                        False)
            Return New BooleanResult(False, failMessage, ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Database, "", methodName)
        End Try
    End Function

End Class

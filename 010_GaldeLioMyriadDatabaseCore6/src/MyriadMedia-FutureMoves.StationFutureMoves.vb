' Reads one station's pending future moves from the MediaFutureMoves table up to a cutoff time and
' returns them wrapped in an ObjectResult. The async method opens a new connection, runs a
' parameterised query filtered by station, cutoff and Pending status, and turns each row into a
' move through FillMediaItemFutureMoveFromReader. Failures are reported through the debug helper
' and come back as a failed result rather than being thrown.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves

Partial Public Class MyriadMedia
    Implements Media.IMedia, System.ComponentModel.INotifyPropertyChanged

#Region " Property Methods "

#Region " MediaItemFutureMoves "

    ''' <summary>
    ''' Reads media item future moves before (or on) a given date
    ''' </summary>
    Public Async Function ReadStationMediaItemFutureMovesAsync(attributeStationId As Integer, itemsOnOrBeforeDateUtc As Date) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))
        Try
            Const DebugMode As DebugMode = DebugMode.Media
            ___BRDebug.EnterMethod2(DebugMode, $"AttributesStationId={attributeStationId}, OnOrBeforeDateUtc={itemsOnOrBeforeDateUtc}")

            ' If no rows match, this empty list is still returned as a successful result.
            Dim mediaItemFutureMoves As New List(Of MediaItemFutureMove)

            Using sqlConnection = Await _MyriadDatabase _
                                             .GetNewDbConnectionAsync(False)
                ' Rows with MovePlays come first, ascending by MovePlays, then rows without
                ' MovePlays ascending by MoveDateTimeUtc, with Reference breaking ties; for
                ' example, plays 5, plays 2 and a null-plays row at 10:00 come back as plays 2,
                ' plays 5, then the 10:00 row.
                Using sqlCommand As New SqlCommand("SELECT [Reference]," &
                                                   "[MediaId],[StationId],[Description],[Settings]," &
                                                   "[MoveDateTimeUtc],[MovePlays],[Status] " &
                                                   "FROM [MediaFutureMoves] " &
                                                   "WHERE [StationId]=@StationId " &
                                                   "AND [MoveDateTimeUtc] IS NOT NULL " &
                                                   "AND [MoveDateTimeUtc]<=@OnOrBeforeDateUtc " &
                                                   "AND [Status]=@Status " &
                                                   "ORDER BY " &
                                                   "CASE WHEN MovePlays IS NOT NULL THEN 0 ELSE 1 END, " &
                                                   "CASE WHEN MovePlays IS NOT NULL THEN MovePlays END, " &
                                                   "CASE WHEN MovePlays IS NULL AND MoveDateTimeUtc IS NULL THEN 1 ELSE 0 END, " &
                                                   "CASE WHEN MovePlays IS NULL THEN MoveDateTimeUtc END, " &
                                                   "Reference;",
                                                   sqlConnection)

                    sqlCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = attributeStationId
                    ' ToUniversalTime treats a Local or Unspecified date as local time and
                    ' converts it, while a Utc-kind date is left unchanged.
                    sqlCommand.Parameters.Add("@OnOrBeforeDateUtc", SqlDbType.DateTime).Value = itemsOnOrBeforeDateUtc.ToUniversalTime
                    ' Status is stored as an integer, so only rows whose value equals Pending are
                    ' returned.
                    sqlCommand.Parameters.Add("@Status", SqlDbType.Int).Value = CInt(FutureMoveStatusEnum.Pending)

                    Using sqlDataReader = Await sqlCommand _
                                                          .ExecuteReaderAsync
                        Do While Await sqlDataReader.ReadAsync

                            ' Fill the future move from the sqlDataReader
                            Dim info = FillMediaItemFutureMoveFromReader(sqlDataReader)

                            ' Rows the fill helper turns into Nothing are skipped, so the count
                            ' can be lower than the number of rows read.
                            If info IsNot Nothing Then
                                mediaItemFutureMoves.Add(info)
                            End If
                        Loop
                    End Using
                End Using
            End Using

            ___BRDebug.Append($"Found {mediaItemFutureMoves.Count} future moves", DebugMode.Media, DebugIndent.None)

            Return New ObjectResult(Of List(Of MediaItemFutureMove))(mediaItemFutureMoves)
        Catch ex As Exception
            Const userMessage As String = "reading media item future moves from the Database"

            Dim errorResult = ___BRDebug.ReportError(userMessage, ex, True)

            ' Callers must check the returned result for failure, because the exception is carried
            ' inside it with the reported message.
            Return New ObjectResult(Of List(Of MediaItemFutureMove))(ex) With {.FailMessage = errorResult}
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Media, "")
        End Try
    End Function

#End Region

#End Region

End Class

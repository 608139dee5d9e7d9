' Reads the future moves recorded for one media item, optionally limited to one station, and
' returns them as a list in a fixed order. Each row is converted by a separate fill method. Errors
' are reported and returned in the result together with their message.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves

Partial Public Class MyriadMedia
  Implements Media.IMedia

  Public Async Function ReadMediaItemFutureMovesAsync(ByVal mediaId As Integer, ByVal attributesStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove)))
    EnterMethod2(DebugMode.Database, $"MediaId={mediaId}, AttributesStationId={attributesStationId}")
    Dim retList As New List(Of MediaItemFutureMove)
    Try
      Using cn As SqlClient.SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
        Dim sb As New System.Text.StringBuilder
        sb.Append("SELECT [Reference],[MediaId],[StationId],[Description],[Settings],[MoveDateTimeUtc],[MovePlays],[Status] ")
        sb.Append("FROM [MediaFutureMoves] ")
        sb.Append("WHERE [MediaId]=@MediaId ")
        If attributesStationId.HasValue Then
          sb.Append("AND [StationId]=@StationId ")
        End If
        ' Within each station, moves triggered by a play count come first, in rising MovePlays
        ' order. Next come dated moves in date order, and then moves with neither value, with
        ' Reference breaking ties. For example, rows with plays 3, a date, plays 1 and neither
        ' value sort as plays 1, plays 3, date, neither.
        sb.Append("ORDER BY
  StationId,
  CASE WHEN MovePlays IS NOT NULL THEN 0 ELSE 1 END,
  CASE WHEN MovePlays IS NOT NULL THEN MovePlays END,
  CASE WHEN MovePlays IS NULL AND MoveDateTimeUtc IS NULL THEN 1 ELSE 0 END,
  CASE WHEN MovePlays IS NULL THEN MoveDateTimeUtc END,
  Reference;")
        Using cmd As New SqlClient.SqlCommand(sb.ToString, cn)
          cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
          If attributesStationId.HasValue Then
            cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = attributesStationId.Value
          End If
          Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync
            While Await dr.ReadAsync
              Dim newMediaItemFutureMove As MediaItemFutureMove = FillMediaItemFutureMoveFromReader(dr)
              ' Rows for which the fill method returns Nothing are left out, so the count logged
              ' below is the number of moves actually returned.
              If newMediaItemFutureMove IsNot Nothing Then
                retList.Add(newMediaItemFutureMove)
              End If
            End While
          End Using
        End Using
      End Using
      Append($"Found {retList.Count} future moves", DebugMode.Database, DebugIndent.None)
      Return New ObjectResult(Of List(Of MediaItemFutureMove))(retList)
    Catch ex As Exception
      Dim failMessage As String = ReportError("reading media item future moves from the Database", ex, True)
      Return New ObjectResult(Of List(Of MediaItemFutureMove))(ex) With {.FailMessage = failMessage}
    Finally
      ExitMethod2(DebugMode.Database, "")
    End Try
  End Function

End Class

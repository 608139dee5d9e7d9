' Builds a media item's future-move information in three steps: it loads the item itself, then on
' one connection runs two queries, one for the item's category assignments across stations and one
' for its future moves, optionally limited to one station. Category names come from station tag
' attributes. Each future move's JSON settings are deserialised and then resolved against station
' attributes for the given item type. Failures inside the Try are returned as a failed result
' carrying the debug report rather than thrown.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadMedia
  Implements Media.IMedia

  ''' <summary>
  ''' Reads the given media item's future moves viewmodels from the database asynchronously.
  ''' </summary>
  ''' <param name="mediaId">The id of the media the future move relates to.</param>
  ''' <param name="mediaItemType">The type of the item we're reading.</param>
  ''' <param name="attributesStationId">Optional. If provided, only return the future moves for the given station.</param>
  Public Async Function ReadMediaItemFutureMovesViewModelsAsync(mediaId As Integer, mediaItemType As MediaItemTypes,
                                                                attributesStationId As Integer?) _
    As Task(Of MediaItemFutureMoveInfoResult)
    ___BRDebug.EnterMethod2(DebugMode.DebugMessage, String.Format("MediaId={0}, AttributesStationId={1}", mediaId, attributesStationId))
    Dim result As New MediaItemFutureMoveInfoResult
    ' The item is loaded before the Try block, so an exception here is not turned into a failed
    ' result by the Catch below.
    result.MediaItem = ReadItem(mediaId, True)
    Try
      '
      ' Select all categories (Attribute Tags) for this media item, 
      ' only reading 1 per Station id to avoid multiple categories (within the same station).
      Using sqlConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
        Dim sql As String
        ' 
        ' Select all categories for this media item
        sql = "SELECT        MediaDeck.MediaId, MediaDeck.StationId, MediaDeck.CategoryNumber, MediaDeck.CurTimesPlayed, Stations.StationName, MediaDeck.ItemType
FROM            MediaDeck INNER JOIN
                         Stations ON MediaDeck.StationId = Stations.StationID
WHERE        (MediaDeck.MediaId = @MediaId) AND (Stations.ParentStationId IS NULL AND Stations.IsTrainingStation=0)
order by StationId"
        ' Only top-level, non-training stations are included, and rows come back ordered by
        ' StationId.
        Using command As New SqlClient.SqlCommand(sql, sqlConnection)
          ' add params
          command.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId

          Using reader As SqlDataReader = Await command.ExecuteReaderAsync
            Dim categories As New List(Of MediaItemFutureMoveInfoResult.CategoryInformation)
            Do While Await reader.ReadAsync

              Dim category As New MediaItemFutureMoveInfoResult.CategoryInformation
              category.StationId = SafeItem(Of Integer)(reader, "StationId", 0)
              category.StationName = SafeItem(reader, "StationName", "")
              category.CategoryNumber = SafeItem(Of Integer)(reader, "CategoryNumber", 0)
              category.CurTimesPlayed = SafeItem(Of Integer)(reader, "CurTimesPlayed", 0)

              ' ItemType is read per row and used to look up the tag attribute, so the same
              ' category number can resolve differently for different item types.
              Dim itemType As MediaItemTypes = SafeItem(Of MediaItemTypes)(reader, "ItemType", Nothing)
              Dim categoryInfo = MyriadDatabase.GetStationAttribute(category.StationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Tag, category.CategoryNumber)

              ' If no attribute is found, the null-conditional comparison yields Nothing, which
              ' the If treats as False; an empty description is skipped too, leaving CategoryName
              ' unset.
              If categoryInfo?.Description > "" Then
                category.CategoryName = categoryInfo.Description
              End If

              categories.Add(category)
            Loop

            ' When the setting is off, the order is the query's StationId order.
            If _MyriadDatabase.DatabaseSettings.Media.SortAttributesAlphabetically Then
              ' Sort the categories by StationId, then alphabetically by their name
              result.Categories = categories _
                                .OrderBy(Function(c) c.StationId) _
                                .ThenBy(Function(c) c.CategoryName) _
                                .ToList
            Else
              result.Categories = categories
            End If
          End Using
        End Using

        ' The station filter is appended conditionally, and the @StationId parameter further down
        ' is added under the same condition; the two must stay in step or the command will fail.
        Dim sql2 As New StringBuilder
        sql2.Append("SELECT FM.[Reference],FM.[MediaId],FM.[StationId],FM.[Description],FM.[Settings],FM.[MoveDateTimeUtc],FM.[MovePlays],FM.[Status],S.[StationName] ")
        ' The outer join keeps moves whose station row is missing; their StationName is then null
        ' and becomes an empty string further down.
        sql2.Append("FROM [MediaFutureMoves] FM LEFT OUTER JOIN [Stations] S ON FM.[StationId]=S.[StationId] ")
        sql2.Append("WHERE FM.[MediaId]=@MediaId ")

        If attributesStationId.HasValue Then
          sql2.Append("AND FM.[StationId]=@StationId ")
        End If
        ' Within each station name, play-count moves come first in ascending MovePlays, then
        ' date-only moves by MoveDateTimeUtc, then moves with neither, with Reference breaking
        ' ties; e.g. moves with 3 plays, a date, and nothing sort in that order.
        sql2.Append("ORDER BY
  S.StationName,
  CASE WHEN FM.MovePlays IS NOT NULL THEN 0 ELSE 1 END,
  CASE WHEN FM.MovePlays IS NOT NULL THEN FM.MovePlays END,
  CASE WHEN FM.MovePlays IS NULL AND FM.MoveDateTimeUtc IS NULL THEN 1 ELSE 0 END,
  CASE WHEN FM.MovePlays IS NULL THEN FM.MoveDateTimeUtc END,
  FM.Reference;")

        Using sqlcommand As New SqlClient.SqlCommand(sql2.ToString, sqlConnection)
          ' add params
          sqlcommand.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId

          ' optional AttributesStation param:
          If attributesStationId.HasValue Then
            sqlcommand.Parameters.Add("@StationId", SqlDbType.Int).Value = attributesStationId.Value
          End If

          Using dbDataReader = Await sqlcommand.ExecuteReaderAsync
            Do While Await dbDataReader.ReadAsync
              Dim futureMoveViewModel As New MediaItemFutureMoveViewModel(New MediaItemFutureMove, False)
              With futureMoveViewModel.FutureMove
                .Reference = SafeItem(Of Integer)(dbDataReader, "Reference", 0)
                .MediaId = SafeItem(Of Integer)(dbDataReader, "MediaId", 0)
                .StationId = SafeItem(Of Integer)(dbDataReader, "StationId", 0)
                .Description = SafeItem(dbDataReader, "Description", "")

                Dim sSettings As String = SafeItem(dbDataReader, "Settings", "")
                If Not String.IsNullOrWhiteSpace(sSettings) Then
                  ' An exception from either the deserialisation or the attribute resolution
                  ' leaves Settings as Nothing, and attributes are resolved only after settings
                  ' deserialise successfully.
                  Try
                    .Settings = JsonConvert.DeserializeObject(Of MediaItemFutureMoveSettings)(sSettings)
                    ResolveFutureMovesViewModelStationAttributes(futureMoveViewModel, mediaItemType)
                  Catch _ex As Exception
                    ' something went wrong deserialising the settings, leave them empty.
                    .Settings = Nothing
                  End Try
                Else
                  .Settings = Nothing
                End If

                ' Date.MinValue marks a null column; a real value is tagged as UTC without any
                ' conversion of its clock time.
                Dim futureMoveDateTime As Date = SafeItem(Of Date)(dbDataReader, "MoveDateTimeUtc", Date.MinValue)
                If futureMoveDateTime > Date.MinValue Then
                  .MoveDateTimeUtc = Date.SpecifyKind(futureMoveDateTime, DateTimeKind.Utc)
                Else
                  .MoveDateTimeUtc = Nothing
                End If

                ' NULL, zero and negative play counts all become Nothing, so a stored 0 cannot be
                ' told apart from no play target.
                Dim futureMovePlays As Integer = SafeItem(Of Integer)(dbDataReader, "MovePlays", 0)
                If futureMovePlays > 0 Then
                  .MovePlays = futureMovePlays
                Else
                  .MovePlays = Nothing
                End If

                ' A null status is treated as Pending.
                .Status = SafeItem(Of FutureMoveStatusEnum)(dbDataReader, "Status", FutureMoveStatusEnum.Pending)

              End With

              futureMoveViewModel.StationName = SafeItem(dbDataReader, "StationName", "")

              result.FutureMoves.Add(futureMoveViewModel)

            Loop
          End Using
        End Using
      End Using

      ___BRDebug.Append(String.Format("Found {0} future moves", result.FutureMoves.Count), DebugMode.DebugMessage, DebugIndent.None)
      Return result
    Catch ex As Exception
      Dim DebugMessage As String = ___BRDebug.ReportError("reading media item future moves from the Database", ex, True)
      ' A new result object is returned, so categories and moves gathered before the failure are
      ' discarded and only the exception and message are kept.
      Return New MediaItemFutureMoveInfoResult(ex) With {.FailMessage = DebugMessage}
    Finally
      ___BRDebug.ExitMethod2(DebugMode.DebugMessage, "")
    End Try
  End Function

End Class

' Counts the distinct artists linked to media for each attribute number of one attribute type on a
' station, limited to one media item type. The caller's station id is first mapped through the
' database object, then a single grouped SQL query runs over a new connection, and each row
' becomes a ReadStationArtistCountsResult. The rows come back in an ObjectResult, ordered by
' attribute number. Cancellation and other exceptions each become their own kind of result instead
' of propagating.
Imports System.Diagnostics.CodeAnalysis
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Schedule
Partial Public Class Storage
    ''' <summary>
    ''' One row of the grouped query: an attribute number and how many different artists its media
    ''' carry.
    ''' </summary>
    Public Class ReadStationArtistCountsResult
        Property AttributeNumber As Integer
        Property UniqueArtistCount As Integer
    End Class
    Public Async Function ReadStationArtistCountByAttributeAsync(stationId As Integer,
                                                                 itemType As MediaItemTypes,
                                                                 attributeType As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum,
                                                                 ct As Threading.CancellationToken) As Task(Of ObjectResult(Of List(Of ReadStationArtistCountsResult)))
        Dim RetVal As ObjectResult(Of List(Of ReadStationArtistCountsResult)) = Nothing
        Dim SqlConn As SqlClient.SqlConnection = Nothing
        Dim SqlCmd As SqlClient.SqlCommand = Nothing
        Dim SqlRead As SqlClient.SqlDataReader = Nothing
        ' Without a database object, the method returns a fail message and never opens a
        ' connection.
        If _MyriadDatabase Is Nothing Then Return New ObjectResult(Of List(Of ReadStationArtistCountsResult)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
        Dim myriadStationId As Integer = _MyriadDatabase.GetStationAttributesId(stationId)
        Try
            SqlConn = Await _MyriadDatabase.GetNewDbConnectionAsync(ct)
            Try
                ' The LEFT JOIN keeps attribute numbers whose media have no artists, and
                ' COUNT(DISTINCT) ignores the NULL ArtistId, so those rows report 0. An artist
                ' shared by several media under one number counts once. For example, media A with
                ' artists 1 and 2 and media B with artist 2 give a count of 2.
                Dim SQLQuery As String = "SELECT
    MediaAttributes.AttributeNumber AS AttributeNumber,
    COUNT(DISTINCT MediaArtists.ArtistId) AS UniqueArtistCount
FROM dbo.MediaAttributes AS MediaAttributes
JOIN dbo.Media AS Media
    ON Media.MediaId = MediaAttributes.MediaId
LEFT JOIN dbo.MediaArtists AS MediaArtists
    ON MediaArtists.MediaId = MediaAttributes.MediaId
WHERE
    MediaAttributes.AttributeType = @AttributeType
    AND MediaAttributes.StationId = @StationID
    AND Media.ItemType = @ItemType
    AND (
        Media.ItemStatus IS NULL
        OR Media.ItemStatus <> @NotItemStatus
    )
    AND MediaAttributes.AttributeNumber IS NOT NULL
GROUP BY
    MediaAttributes.AttributeNumber
ORDER BY
    MediaAttributes.AttributeNumber;"
                SqlCmd = New SqlClient.SqlCommand(SQLQuery, SqlConn)
                Try
                    SqlCmd.Parameters.AddWithValue("@StationId", myriadStationId)
                    SqlCmd.Parameters.AddWithValue("@ItemType", CInt(itemType))
                    SqlCmd.Parameters.AddWithValue("@AttributeType", CInt(attributeType))
                    ' Media with this status are excluded, while a NULL status is kept by the OR
                    ' in the query.
                    SqlCmd.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = 32768
                    Dim retList As New List(Of ReadStationArtistCountsResult)
                    SqlRead = Await SqlCmd.ExecuteReaderRetryAsync(ct, 5, 250)
                    Try
                        While Await SqlRead.ReadAsync(ct)
                            retList.Add(New ReadStationArtistCountsResult With {
                                        .AttributeNumber = SafeItem(Of Integer)(SqlRead, "AttributeNumber", 0),
                                        .UniqueArtistCount = SafeItem(Of Integer)(SqlRead, "UniqueArtistCount", 0)})
                        End While
                    Finally
                        ' The reader, then the command, then the connection are disposed in nested
                        ' Finally blocks, each only if it was created.
                        If SqlRead IsNot Nothing Then DirectCast(SqlRead, IDisposable).Dispose()
                    End Try
                    ' The result is set only after every row is read, so a query with no rows
                    ' yields an empty list.
                    RetVal = New ObjectResult(Of List(Of ReadStationArtistCountsResult))(retList)
                Finally
                    If SqlCmd IsNot Nothing Then DirectCast(SqlCmd, IDisposable).Dispose()
                End Try
            Finally
                If SqlConn IsNot Nothing Then DirectCast(SqlConn, IDisposable).Dispose()
            End Try
        Catch ex As OperationCanceledException
            ' Cancellation is not reported as an error and returns a result built with no list or
            ' message.
            RetVal = New ObjectResult(Of List(Of ReadStationArtistCountsResult))
        Catch ex As Exception
            ' The reported message and the exception are both carried in the returned result.
            Dim ErrMsg As String = ___BRDebug.ReportError("opening a connection to the database to reads the Station Attributes", ex, True, False)
            RetVal = New ObjectResult(Of List(Of ReadStationArtistCountsResult))(ErrMsg, ex)
        End Try
        'Return our result
        Return RetVal
    End Function
End Class
End Namespace

' Reading which attributes of one type are used together with a given parent attribute, such as
' the categories of the songs that carry a given feature.
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class MyriadDatabase

    ''' <summary>
    ''' The numbers of the child attributes that media items of the item type carry along with the
    ''' parent attribute, for the station's attributes station, in ascending order.
    ''' </summary>
    Public Overrides Async Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer)))
        If params Is Nothing Then Return New ObjectResult(Of List(Of Integer))(New List(Of Integer))

        Dim stationId As Integer = params.StationId
        If stationId > 0 Then stationId = GetStationAttributesId(stationId)

        Const sql As String = "SELECT DISTINCT ChildAttributes.AttributeNumber
FROM MediaAttributes AS ParentAttributes INNER JOIN
     Media ON ParentAttributes.MediaId = Media.MediaId INNER JOIN
     MediaAttributes AS ChildAttributes ON ChildAttributes.MediaId = ParentAttributes.MediaId AND ChildAttributes.StationId = ParentAttributes.StationId
WHERE ParentAttributes.StationId = @StationId AND Media.ItemType = @ItemType
  AND ParentAttributes.AttributeType = @ParentAttributeType AND ParentAttributes.AttributeNumber = @ParentAttributeNumber
  AND ChildAttributes.AttributeType = @ChildAttributeType
ORDER BY ChildAttributes.AttributeNumber"

        Try
            Dim numbers As New List(Of Integer)
            Using connection = Await GetNewDbConnectionAsync(False),
                  command As New SqlCommand(sql, connection)
                command.Parameters.AddWithValue("@StationId", stationId)
                command.Parameters.AddWithValue("@ItemType", CInt(params.ItemType))
                command.Parameters.AddWithValue("@ParentAttributeType", CInt(params.ParentAttributeType))
                command.Parameters.AddWithValue("@ParentAttributeNumber", params.ParentAttributeNumber)
                command.Parameters.AddWithValue("@ChildAttributeType", CInt(params.ChildAttributeType))
                Using reader = Await command.ExecuteReaderAsync()
                    While Await reader.ReadAsync()
                        numbers.Add(reader.GetInt32(0))
                    End While
                End Using
            End Using
            Return New ObjectResult(Of List(Of Integer))(numbers)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of Integer))(ReportError("reading the child attributes of an attribute", ex, True), ex)
        End Try
    End Function

End Class

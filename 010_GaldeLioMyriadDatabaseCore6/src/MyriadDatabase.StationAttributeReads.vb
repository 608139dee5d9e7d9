' Reads station licensing and attribute data from the SQL Server database for the partial
' MyriadDatabase class. One reader finds the highest subscription level across all stations by
' reading each station's enabler code. The other two read attribute rows: the defined station
' attributes under optional filters, and only those attributes that media items actually use. Each
' reader opens its own connection and reports failures through ReportError, returning None or
' Nothing instead of throwing. Positive station ids are first mapped through
' GetStationAttributesId, and a negative mapped id ends the read with Nothing.
Imports GarnoBex
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadPublicData.Core
Imports System.Data.SqlClient
Imports System.Text
Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase


    ''' <summary>
    ''' Takes the largest subscription value found on any station's enabler code, or None when there
    ''' are no stations, no enabler codes, or an error occurs.
    ''' </summary>
    Public Async Function ReadHighestMyriadSubscriptionLevelAsync() As Task(Of MyriadCloudSubscriptionEnum)

        Const methodName = "ReadHighestMyriadSubscriptionLevelAsync"
        Const debugLevel As DebugMode = DebugMode.Critical
        EnterMethod2(debugLevel, "", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 5443)

        Try

            Dim stations = Await ReadStationInfosAsync(Nothing, True, True)

            ' An empty or missing station list returns None without reading any enabler codes.
            If Not HasItems(stations) Then
                Return MyriadCloudSubscriptionEnum.None
            Else

                Dim highestSubscriptionLevel = MyriadCloudSubscriptionEnum.None

                For Each station In stations
                    ' A station with no enabler code is skipped and leaves the running maximum
                    ' unchanged.
                    Dim stationEnabler = Await ReadStationEnablerCodeAsync(station.StationId, False, False, True)
                    If stationEnabler IsNot Nothing Then
                        ' The cloud subscription is checked first, so a station flagged as cloud
                        ' never has its MyriadSubscription value considered, even if that value is
                        ' larger.
                        If stationEnabler.IsMyriadCloudSubscription Then
                            If stationEnabler.MyriadCloudSubscription > highestSubscriptionLevel Then
                                highestSubscriptionLevel = stationEnabler.MyriadCloudSubscription
                            End If
                        ElseIf stationEnabler.IsMyriadSubscription AndAlso stationEnabler.MyriadSubscription > highestSubscriptionLevel Then
                            highestSubscriptionLevel = CType(stationEnabler.MyriadSubscription, MyriadCloudSubscriptionEnum)
                        End If
                    End If
                Next

                Append(String.Format("returning {0} ", highestSubscriptionLevel), debugLevel)

                Return highestSubscriptionLevel

            End If

        Catch ex As Exception
            ' Any failure, including one while reading a single station's code, discards the
            ' partial maximum and returns None.
            ReportError(DatabaseResources.ReadingStationInformmationsEnablerCodesFromDatabaseText, ex, True, False)
            Return MyriadCloudSubscriptionEnum.None
        Finally
            ExitMethod2(debugLevel, "", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 5474)
        End Try

    End Function


    ''' <summary>
    ''' Each optional argument defaults to -1, which means no filter on that column, so a call with
    ''' no arguments returns every valid attribute row for all stations.
    ''' </summary>
    Public Overrides Async Function ReadStationAttributesAsync(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = CType(-1, MediaItemTypes), Optional attributeType As AttributesTypeEnum = CType(-1, AttributesTypeEnum), Optional silentMode As Boolean = False) As Task(Of List(Of StationAttribute))

        ' Only positive ids are remapped. The -1 default passes through unchanged, and so does 0,
        ' which then filters on StationId=0.
        If stationId > 0 Then
            stationId = GetStationAttributesId(stationId)
            If stationId < 0 Then
                Return Nothing
            End If
        End If

        Try

            Using connection = GetNewDbConnection(False)

                Try

                    Dim stationAttributes As New List(Of StationAttribute)

                    ' The base WHERE clause drops rows with a negative station id or an attribute
                    ' number of zero or less, so every optional filter can be appended as an AND
                    ' clause.
                    Dim strSql As New StringBuilder("SELECT * FROM StationAttributes WHERE StationId>=0 AND AttributeNumber>0 ")
                    If stationId <> -1 Then
                        strSql.Append(" AND StationId=@stationId")
                    End If
                    If itemType <> CType(-1, MediaItemTypes) Then
                        strSql.Append(" AND ItemType=@itemType")
                    End If
                    If attributeType <> CType(-1, AttributesTypeEnum) Then
                        strSql.Append(" AND AttributeType=@attributeType")
                    End If

                    ' Rows are ordered by attribute type and then number, and callers receive them
                    ' in that order.
                    strSql.Append(" ORDER BY AttributeType ASC, AttributeNumber ASC")

                    Using command As New SqlCommand(strSql.ToString, connection)

                        ' Each parameter is added under the same condition as its SQL fragment
                        ' above, and the two must change together or the query will reference an
                        ' undeclared parameter.
                        If stationId <> -1 Then
                            command.Parameters.AddWithValue("@stationId", stationId)
                        End If

                        If itemType <> CType(-1, MediaItemTypes) Then
                            command.Parameters.AddWithValue("@itemType", itemType)
                        End If

                        If attributeType <> CType(-1, AttributesTypeEnum) Then
                            command.Parameters.AddWithValue("@attributeType", attributeType)
                        End If

                        Try

                            Using reader = Await command.ExecuteReaderAsync()

                                While Await reader.ReadAsync()

                                    ' A missing or null ItemType falls back to Audio. The other
                                    ' columns take SafeItem's own defaults.
                                    Dim item As New StationAttribute With {.StationId = SafeItem(Of Integer)(reader, "StationId"),
                                                                           .ItemType = SafeItem(Of MediaItemTypes)(reader, "ItemType", MediaItemTypes.Audio),
                                                                           .AttributeType = SafeItem(Of AttributesTypeEnum)(reader, "AttributeType"),
                                                                           .AttributeNumber = SafeItem(Of Integer)(reader, "AttributeNumber"),
                                                                           .Description = SafeItem(reader, "Description"),
                                                                           .AliasesAsString = SafeItem(reader, "Aliases")}

                                    Dim colorFromString = SafeItem(reader, "BackColor")

                                    ' Conversion is attempted only when the column holds text. A
                                    ' value that cannot be parsed leaves BackColor unset, but the
                                    ' row is still added.
                                    If colorFromString > "" Then
                                        Try
                                            item.BackColor = Windows.Media.ColorConverter.ConvertFromString(colorFromString)
                                        Catch ex As Exception
                                            'ignore if unable to convert
                                        End Try
                                    End If

                                    stationAttributes.Add(item)

                                End While

                            End Using

                        Catch ex As Exception
                            ' A failure while executing or reading is reported, and execution
                            ' continues. The rows read before the failure are still returned as a
                            ' partial list.
                            ReportError(DatabaseResources.ReadingStationAttributesFromDatabaseText, ex, silentMode)
                        End Try

                    End Using

                    Return stationAttributes

                Catch ex As Exception
                    ' A failure while building the command returns Nothing, not an empty list.
                    ReportError(DatabaseResources.CreatingSqlCommandToReadStationAttributesFromDatabaseText, ex, silentMode)
                    Return Nothing
                End Try

            End Using
        Catch ex As Exception
            ' Nothing from here signals that no connection could be opened. An empty list means
            ' the query ran and matched no rows.
            ReportError(DatabaseResources.OpeningConnectionToDatabaseToReadStationAttributesText, ex, silentMode, False)
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Lists the distinct combinations of item type, attribute type and number that at least one
    ''' media item uses for the station.
    ''' </summary>
    Public Overrides Async Function ReadActiveStationAttributesAsync(stationId As Integer, silentMode As Boolean) As Task(Of List(Of AttributeType))

        Const methodName = "ReadActiveStationAttributesAsync"
        Const debugLevel As DebugMode = DebugMode.Critical
        EnterMethod2(debugLevel, "", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 5628)

        Try

        ' This early return sits inside the Try block, so the Finally block still runs
        ' ExitMethod2.
        If stationId > 0 Then
            stationId = GetStationAttributesId(stationId)
            If stationId < 0 Then
                Return Nothing
            End If
        End If

        ' Only attributes used by at least one media item and also defined in
        ' StationAttributes for the same station, item type, attribute type and number are listed. DISTINCT
        ' gives one row per combination however many items use it.
        Dim sql = "SELECT DISTINCT Media.ItemType, MediaAttributes.AttributeType, MediaAttributes.AttributeNumber
FROM            MediaAttributes INNER JOIN
                         Media ON MediaAttributes.MediaId = Media.MediaId INNER JOIN
                         StationAttributes ON MediaAttributes.StationId = StationAttributes.StationId AND Media.ItemType = StationAttributes.ItemType AND MediaAttributes.AttributeType = StationAttributes.AttributeType AND MediaAttributes.AttributeNumber = StationAttributes.AttributeNumber
WHERE        (MediaAttributes.StationId = @stationId) 
ORDER BY Media.ItemType, MediaAttributes.AttributeType,MediaAttributes.AttributeNumber"

            Dim attributeTypes As New List(Of AttributeType)

            Using connection = Await GetNewDbConnectionAsync(False)
                Using command As New SqlCommand(sql, connection)

                    command.Parameters.AddWithValue("@stationId", stationId)

                    Using reader = Await command.ExecuteReaderAsync

                        While Await reader.ReadAsync

                            ' A null ItemType defaults to Audio and a null AttributeType defaults
                            ' to Category, so a damaged row still yields an entry.
                            Dim activeAttribute As New AttributeType With {.ItemType = SafeItem(Of MediaItemTypes)(reader, "ItemType", MediaItemTypes.Audio),
                                .AttributeType = SafeItem(Of AttributesTypeEnum)(reader, "AttributeType", AttributesTypeEnum.Category),
                                .AttributeNumber = SafeItem(Of Integer)(reader, "AttributeNumber")}

                            attributeTypes.Add(activeAttribute)

                        End While

                    End Using

                End Using
            End Using

            ' The count is logged at the Critical debug level on every successful call.
            Append($"Returning {attributeTypes.Count} items", debugLevel)

            Return attributeTypes

        Catch ex As Exception
            ' Errors are always reported with True for this argument, whatever silentMode is
            ' passed in.
            ReportError("reading the list of Station Attributes that are in use", ex, True, False)
            ' Nothing marks a failure. A station whose attributes no media item uses gets an empty
            ' list.
            Return Nothing
        Finally
            ExitMethod2(debugLevel, "", methodName, "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 5672)
        End Try

    End Function

End Class

' Stores, deletes and summarises per-station attribute definitions kept in the StationAttributes
' table, and keeps two timestamps as settings. Each successful write or delete clears the whole
' _StationCharacteristicStats cache. The next stats request then rebuilds one station's entry from
' ReadStationAttributes as the highest attribute number per item type and attribute type.
' GetCharacteristicPercentagesForMediaItem divides an item's attribute values by those maxima.
' Timestamps go into DatabaseSettings as round-trip ("o") strings and come back as UTC, or
' Date.MinValue when the setting is blank or unparsable. The shade helpers map levels 1 to 6 to
' lighter-to-stronger colours.
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Media

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadPublicData.Core

Imports Microsoft.SqlServer.Management.Smo
Imports System.ServiceModel.Syndication
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Common
Imports System.Xml.Linq
Imports System.ServiceModel.Channels
Imports System.Data.SqlTypes
Imports System.Text.Json.Serialization
Imports GaldeLio.Common6.My.Resources
Imports CsvHelper.Configuration
Imports System.Net.NetworkInformation
Imports GaldeLio.Common6.UI
Imports System.Windows

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' Level 1 is the palest green and 6 is pure green. Any other level, including 0, negatives or
    ''' 7 and above, falls through to MediaItem.DefaultBackColor.
    ''' </summary>
    Private Shared Function GetGreenShade(level As Integer) As Color
        Select Case level
            Case 1
                Return ColorConverter.ConvertFromString("#ffb3ffb3")
            Case 2
                Return ColorConverter.ConvertFromString("#ff99ff99")
            Case 3
                Return ColorConverter.ConvertFromString("#ff80ff80")
            Case 4
                Return ColorConverter.ConvertFromString("#ff66ff66")
            Case 5
                Return ColorConverter.ConvertFromString("#ff4dff4d")
            Case 6
                Return ColorConverter.ConvertFromString("#ff00ff00")
        End Select
        Return MediaItem.DefaultBackColor
    End Function

    ''' <summary>
    ''' Same 1 to 6 scale as GetGreenShade but in blue, with the same default for levels outside
    ''' that range.
    ''' </summary>
    Private Shared Function GetBlueShade(level As Integer) As Color
        Select Case level
            Case 1
                Return ColorConverter.ConvertFromString("#ffb3b3ff")
            Case 2
                Return ColorConverter.ConvertFromString("#ff9999ff")
            Case 3
                Return ColorConverter.ConvertFromString("#ff8080ff")
            Case 4
                Return ColorConverter.ConvertFromString("#ff6666ff")
            Case 5
                Return ColorConverter.ConvertFromString("#ff4d4dff")
            Case 6
                Return ColorConverter.ConvertFromString("#ff0000ff")
        End Select
        Return MediaItem.DefaultBackColor
    End Function
    ''' <summary>
    ''' Same 1 to 6 scale in yellow, with the same default for levels outside that range.
    ''' </summary>
    Private Shared Function GetYellowShade(level As Integer) As Color
        Select Case level
            Case 1
                Return ColorConverter.ConvertFromString("#ffffffb3")
            Case 2
                Return ColorConverter.ConvertFromString("#ffffff99")
            Case 3
                Return ColorConverter.ConvertFromString("#ffffff80")
            Case 4
                Return ColorConverter.ConvertFromString("#ffffff66")
            Case 5
                Return ColorConverter.ConvertFromString("#ffffff4d")
            Case 6
                Return ColorConverter.ConvertFromString("#ffffff00")
        End Select
        Return MediaItem.DefaultBackColor
    End Function
    ''' <summary>
    ''' Same 1 to 6 scale, running from pale peach at 1 to strong orange at 6, with the same default
    ''' for levels outside that range.
    ''' </summary>
    Private Shared Function GetOrangeShade(level As Integer) As Color
        Select Case level
            Case 1
                Return ColorConverter.ConvertFromString("#ffffe6b3")
            Case 2
                Return ColorConverter.ConvertFromString("#ffffcc99")
            Case 3
                Return ColorConverter.ConvertFromString("#ffffb380")
            Case 4
                Return ColorConverter.ConvertFromString("#ffff9966")
            Case 5
                Return ColorConverter.ConvertFromString("#ffff804d")
            Case 6
                Return ColorConverter.ConvertFromString("#ffff6600")
        End Select
        Return MediaItem.DefaultBackColor
    End Function
    ''' <summary>
    ''' Wraps WriteStationAttributeByCn with a connection of its own. A Nothing attribute returns
    ''' False before any database work. A failure to open the connection is reported and also
    ''' returns False.
    ''' </summary>
    Public Function WriteStationAttribute(attribute As StationAttribute, silentMode As Boolean) As Boolean
        EnterMethod()
        If attribute Is Nothing Then
            ExitMethod("no attribute supplied")
            Return False
        End If
        Try
            ' The Using block disposes the connection after the result has been captured and
            ' returned.
            Using cn = GetNewDbConnection(False)
                Dim result = WriteStationAttributeByCn(cn, attribute, silentMode)
                ExitMethod("result: " & result.ToString)
                Return result
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.GettingDatabaseConnectionToWriteStationAttribute0Text, attribute.ToString), ex, silentMode, False)
            ExitMethod("failed")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Upserts one row keyed by StationId, ItemType, AttributeType and AttributeNumber. The UPDATE
    ''' branch rewrites the key columns with their own values, so only Description, Aliases and
    ''' BackColor actually change on an existing row. Succeeds only when at least one row is
    ''' affected.
    ''' </summary>
    Public Function WriteStationAttributeByCn(cn As SqlClient.SqlConnection, attribute As StationAttribute, silentMode As Boolean) As Boolean
        Dim att = attribute
        ' XML literal used as a multi-line string; the SQL text is read through sql.Value when the
        ' command is built.
        Dim sql =
<sql>
IF NOT EXISTS(SELECT TOP 1 1 FROM [StationAttributes] 
WHERE StationId=@StationId AND ItemType=@ItemType 
		AND AttributeType=@AttributeType AND AttributeNumber=@AttributeNumber)
BEGIN 
    INSERT INTO [StationAttributes] (StationId,ItemType,AttributeType,AttributeNumber,Description,Aliases,BackColor)
    VALUES (@StationId,@ItemType,@AttributeType,@AttributeNumber,@Description,@Aliases,@BackColor)
END
ELSE
BEGIN
    UPDATE [StationAttributes]
        SET [StationId] = @StationId
            ,[ItemType] = @ItemType
            ,[AttributeType] = @AttributeType
            ,[AttributeNumber] = @AttributeNumber
            ,[Description] = @Description
            ,[Aliases]=@Aliases
            ,[BackColor] = @BackColor
        WHERE StationId=@StationId AND ItemType=@ItemType 
            AND AttributeType=@AttributeType AND AttributeNumber=@AttributeNumber
END
</sql>
        Append($"Trying to update StationAttribute '{att.ToString}'", DebugMode.Verbose, DebugIndent.None)
        Using cmd As New SqlClient.SqlCommand(sql.Value, cn)
            cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = att.StationId
            cmd.Parameters.Add("@ItemType", SqlDbType.Int).Value = att.ItemType
            cmd.Parameters.Add("@AttributeType", SqlDbType.Int).Value = att.AttributeType
            cmd.Parameters.Add("@AttributeNumber", SqlDbType.Int).Value = att.AttributeNumber
            cmd.Parameters.Add("@Description", SqlDbType.NVarChar).Value = att.Description
            ' Aliases are stored as the single string from AliasesAsString, not as separate rows.
            cmd.Parameters.Add("@Aliases", SqlDbType.NVarChar).Value = att.AliasesAsString
            ' No back colour is stored as SQL NULL; otherwise the text of the colour value is
            ' stored, so readers must parse that text form.
            cmd.Parameters.Add("@BackColor", SqlDbType.NVarChar).Value = If(att.BackColor.HasValue, att.BackColor.ToString, DBNull.Value)
            Try
                ' Zero affected rows is treated as a failure even though no exception was thrown.
                If DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 10) = 0 Then
                    Append("failed to update/insert station attribute somehow", DebugMode.Verbose, DebugIndent.None)
                    ReportError(String.Format(My.Resources.DatabaseResources.AddingNewStationAttribute0ToDatabaseText, att.ToString), Nothing, silentMode)
                    Return False
                End If
                ' The whole cache for every station is cleared, not just this station's entry,
                ' because the new row may raise a maximum attribute number. Stats are rebuilt
                ' lazily on the next request.
                _StationCharacteristicStats.Clear()
                Return True
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.AddingNewStationAttribute0ToDatabaseText, att.ToString), ex, silentMode)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Deletes the station attribute row, keyed as WriteStationAttributeByCn keys it, through the
    ''' given connection. False only when the delete failed: no row to delete is no failure.
    ''' </summary>
    Public Async Function DeleteStationAttributeByCnAsync(cn As SqlClient.SqlConnection, attribute As StationAttribute, silentMode As Boolean) As Task(Of Boolean)
        Using cmd As New SqlClient.SqlCommand("DELETE FROM [StationAttributes] WHERE StationId=@StationId AND ItemType=@ItemType AND AttributeType=@AttributeType AND AttributeNumber=@AttributeNumber", cn)
            cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = attribute.StationId
            cmd.Parameters.Add("@ItemType", SqlDbType.Int).Value = attribute.ItemType
            cmd.Parameters.Add("@AttributeType", SqlDbType.Int).Value = attribute.AttributeType
            cmd.Parameters.Add("@AttributeNumber", SqlDbType.Int).Value = attribute.AttributeNumber
            Try
                ' The affected-row count is ignored, so deleting a row that does not exist still
                ' returns True.
                Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                ' Same whole-cache invalidation as after a write, since removing the top-numbered
                ' attribute lowers that maximum.
                _StationCharacteristicStats.Clear()
                Return True
            Catch ex As Exception
                ReportError($"deleting station attribute '{attribute}'", ex, silentMode)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' A failure to open the connection is reported with the same message as a failed delete and
    ''' returns False.
    ''' </summary>
    Public Async Function DeleteStationAttributeAsync(attribute As StationAttribute, silentMode As Boolean) As Task(Of Boolean)
        Try
            Using cn = Await GetNewDbConnectionAsync(False)
                Return Await DeleteStationAttributeByCnAsync(cn, attribute, silentMode)
            End Using
        Catch ex As Exception
            ReportError($"deleting station attribute '{attribute}'", ex, silentMode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Date.TryParse turns a stored "o" string with a Z or an offset into a local-kind value, so
    ''' the ToUniversalTime branch is the one that restores UTC. A string without any offset is
    ''' treated as local time when converted.
    ''' </summary>
    Public Function ReadStationAttributesLastModifiedDate() As Date
        Dim val As String = DatabaseSettings("AttributesLastModifiedDateUtc")
        If String.IsNullOrWhiteSpace(val) Then Return Date.MinValue
        Dim dt As Date
        If Date.TryParse(val, dt) Then
            If dt.Kind = DateTimeKind.Utc Then Return dt
            Return dt.ToUniversalTime
        End If
        Return Date.MinValue
    End Function

    Public Function WriteStationAttributesLastModifiedDate(lastModifiedUtc As Date) As Boolean
        ' The value is formatted as given, not converted. A UTC-kind date is written with a Z, a
        ' local-kind one with its offset, and an unspecified-kind one with no zone, which the
        ' reader then treats as local.
        DatabaseSettings("AttributesLastModifiedDateUtc") = lastModifiedUtc.ToString("o")
        Return True
    End Function


    ''' <summary>
    ''' Returns the number of media items that are currently using this station attribute.
    ''' </summary>
    ''' <returns>Returns 0 if no items are using this characteristic or if something failed. Value may be inconclusive if -1 returned.</returns>
    Public Function ReadItemCountUsingStationAttribute(stationId As Integer, itemType As MediaItemTypes, attributeType As AttributesTypeEnum, attributeNumber As Integer, silentMode As Boolean) As Integer
        ' The result depends on where it fails: -1 if the query itself throws, 0 if building the
        ' command or opening the connection throws. A real count of 0 therefore cannot be told
        ' apart from those two failures.
        Try
            Using cn = GetNewDbConnection(False)
                Try
                    Dim sb As New StringBuilder("SELECT count(MediaAttributes.MediaId) FROM [MediaAttributes] INNER JOIN Media ON MediaAttributes.MediaId=Media.MediaId")
                    sb.Append(" WHERE MediaAttributes.StationId=@StationId")
                    ' The item type is filtered on the Media table, so only attributes attached to
                    ' media of that type are counted.
                    sb.Append(" AND Media.ItemType=@itemType")
                    sb.Append(" AND MediaAttributes.AttributeType=@attributeType")
                    sb.Append(" AND MediaAttributes.AttributeNumber=@attributeNumber")
                    Using cmd As New SqlClient.SqlCommand(sb.ToString, cn)
                        cmd.Parameters.AddWithValue("@StationId", stationId)
                        cmd.Parameters.AddWithValue("@itemType", itemType)
                        cmd.Parameters.AddWithValue("@attributeType", attributeType)
                        cmd.Parameters.AddWithValue("@attributeNumber", attributeNumber)
                        Try
                            ' ExecuteScalarRetry returns the COUNT value, which CInt converts to
                            ' the returned count.
                            Return CInt(DatabaseMethods.ExecuteScalarRetry(cmd, 5, 250))
                        Catch ex As Exception
                            ReportError(My.Resources.DatabaseResources.ReadingNumberMediaItemsUsingStationAttributeFromDatabaseText, ex, silentMode)
                        End Try
                    End Using
                    ' Reached only after the query threw inside the inner Try, because success
                    ' returns from within it.
                    Return -1
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadNumberMediaItemsUsingStationAttributeFromDatabaseText, ex, silentMode)
                    Return 0
                End Try
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadNumberMediaItemsUsingStationAttributeText, ex, silentMode, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds one station's cache entry from every attribute row of that station. Only Music and
    ''' Advertisement are summarised, each with Energy, Tempo, Texture, Mood and Burnout. Other item
    ''' types never get an entry, so lookups for them come back empty. Returns False, leaving the
    ''' cache untouched, when ReadStationAttributes returns Nothing.
    ''' </summary>
    Private Function UpdateStationCharacteristicDictionary(stationId As Integer) As Boolean
        Dim attributes = ReadStationAttributes(stationId, MediaItemTypes.All, AttributesTypeEnum.All, False)
        If attributes Is Nothing Then 'some failure
            Return False
        End If
        Dim item = New StationAttributeStats() With {.StationId = stationId}
        For Each itemType In {MediaItemTypes.Music, MediaItemTypes.Advertisement}
            Dim itemCategory As New AttributesStatsByItemType With {.ItemType = itemType}
            item.ItemTypes.Add(itemType, itemCategory)
            For Each attributeType In {AttributesTypeEnum.Energy, AttributesTypeEnum.Tempo, AttributesTypeEnum.Texture, AttributesTypeEnum.Mood, AttributesTypeEnum.Burnout}
                ' Ordering the numbers in descending order and taking the first gives the maximum.
                ' For example, Energy rows numbered 1, 2 and 5 give 5. When no row matches,
                ' FirstOrDefault yields 0.
                Dim maxValue = (From i In attributes Where i.ItemType = itemType AndAlso i.AttributeType = attributeType).OrderByDescending(Function(i) i.AttributeNumber).Select(Function(i) i.AttributeNumber).FirstOrDefault
                itemCategory.Attributes.Add(attributeType, New AttributeStatsByType With {.AttributeType = attributeType, .MaxAttributeNumber = maxValue})
            Next
        Next
        ' The new entry replaces any earlier one for the station, so a forced refresh simply
        ' overwrites.
        _StationCharacteristicStats(stationId) = item
        Return True
    End Function

    ''' <summary>
    ''' Uses stationId as the cache key directly, whereas GetCharacteristicStats first maps it
    ''' through GetStationAttributesId. With forceUpdateStats set, a rebuild happens even when an
    ''' entry is cached. If that rebuild fails, the failure result is returned rather than the older
    ''' entry.
    ''' </summary>
    Public Function GetAllStationCharacteristicStats(stationId As Integer, forceUpdateStats As Boolean) As ObjectResult(Of StationAttributeStats)
        If forceUpdateStats OrElse Not _StationCharacteristicStats.ContainsKey(stationId) Then
            If Not UpdateStationCharacteristicDictionary(stationId) Then
                Return New ObjectResult(Of StationAttributeStats)(Nothing, My.Resources.DatabaseResources.StationCharacteristicStatisticsCouldNotBeReadFromDatabaseText)
            End If
        End If
        Dim stats As StationAttributeStats = Nothing
        ' The second lookup means an entry removed since the rebuild gives the failure result
        ' rather than an exception. Writes and deletes clear the cache, which can remove it.
        If _StationCharacteristicStats.TryGetValue(stationId, stats) Then Return New ObjectResult(Of StationAttributeStats)(stats)
        Return New ObjectResult(Of StationAttributeStats)(Nothing, My.Resources.DatabaseResources.StationCharacteristicStatisticsCouldNotBeReadFromDatabaseText)
    End Function

    Public Function GetCharacteristicStats(stationId As Integer, itemType As MediaItemTypes, characteristic As AttributesTypeEnum) As AttributeStatsByType
        ' The cache key is the id returned by GetStationAttributesId, not the raw station id, so
        ' stations sharing that id share one entry.
        Dim attributesStationId = GetStationAttributesId(stationId)
        ' A cached entry is never refreshed here; only a cache clear or
        ' GetAllStationCharacteristicStats with forceUpdateStats renews it.
        If Not _StationCharacteristicStats.ContainsKey(attributesStationId) Then
            If Not UpdateStationCharacteristicDictionary(attributesStationId) Then Return Nothing
        End If
        Dim stationStats As StationAttributeStats = Nothing
        ' Nothing is returned at the first missing level: station, item type or characteristic.
        If Not _StationCharacteristicStats.TryGetValue(attributesStationId, stationStats) Then Return Nothing
        Dim itemTypeStats As AttributesStatsByItemType = Nothing
        If Not stationStats.ItemTypes.TryGetValue(itemType, itemTypeStats) Then Return Nothing
        Dim attributeStats As AttributeStatsByType = Nothing
        If Not itemTypeStats.Attributes.TryGetValue(characteristic, attributeStats) Then Return Nothing
        Return attributeStats
    End Function

    ''' <summary>
    ''' Each of the five characteristics is scored as its first value for the station, as a whole
    ''' percentage of the highest number defined for that station, item type and characteristic.
    ''' Values of 0 or less leave that percentage at its default. Values above a stale maximum can
    ''' give more than 100.
    ''' </summary>
    Public Function GetCharacteristicPercentagesForMediaItem(mediaItem As GaldeLio.MyriadMediaEngineCore6.MediaItem, attributesStationId As Integer) As ItemCharacteristicPercentages
        ' The per-characteristic stats lookups inside can trigger a cache rebuild and database
        ' read the first time a station is seen.
        If mediaItem Is Nothing Then Return Nothing
        Dim itemPercentages As New ItemCharacteristicPercentages
        Dim energy = mediaItem.GetFirstAttribute(attributesStationId, AttributesTypeEnum.Energy)
        If energy > 0 Then
            Dim maxValue = GetCharacteristicStats(attributesStationId, mediaItem.ItemType, AttributesTypeEnum.Energy)?.MaxAttributeNumber
            ' Example: energy 3 with maximum 5 gives 3 / 5 * 100 = 60. Energy 2 with maximum 3
            ' gives 66.67, which CLng rounds to 67. A maximum of 0 is floored to 1 by
            ' ModGeneral.Max. When no stats are found, maxValue is Nothing and the percentage is
            ' 0.
            itemPercentages.EnergyPercentage = If(maxValue.HasValue, CLng(energy / ModGeneral.Max(maxValue.Value, 1) * 100) \ 1, 0)
        End If
        Dim tempo = mediaItem.GetFirstAttribute(attributesStationId, AttributesTypeEnum.Tempo)
        If tempo > 0 Then
            Dim maxValue = GetCharacteristicStats(attributesStationId, mediaItem.ItemType, AttributesTypeEnum.Tempo)?.MaxAttributeNumber
            itemPercentages.TempoPercentage = If(maxValue.HasValue, CLng(tempo / ModGeneral.Max(maxValue.Value, 1) * 100) \ 1, 0)
        End If
        Dim texture = mediaItem.GetFirstAttribute(attributesStationId, AttributesTypeEnum.Texture)
        If texture > 0 Then
            Dim maxValue = GetCharacteristicStats(attributesStationId, mediaItem.ItemType, AttributesTypeEnum.Texture)?.MaxAttributeNumber
            itemPercentages.TexturePercentage = If(maxValue.HasValue, CLng(texture / ModGeneral.Max(maxValue.Value, 1) * 100) \ 1, 0)
        End If
        Dim mood = mediaItem.GetFirstAttribute(attributesStationId, AttributesTypeEnum.Mood)
        If mood > 0 Then
            Dim maxValue = GetCharacteristicStats(attributesStationId, mediaItem.ItemType, AttributesTypeEnum.Mood)?.MaxAttributeNumber
            itemPercentages.MoodPercentage = If(maxValue.HasValue, CLng(mood / ModGeneral.Max(maxValue.Value, 1) * 100) \ 1, 0)
        End If
        Dim burnout = mediaItem.GetFirstAttribute(attributesStationId, AttributesTypeEnum.Burnout)
        If burnout > 0 Then
            Dim maxValue = GetCharacteristicStats(attributesStationId, mediaItem.ItemType, AttributesTypeEnum.Burnout)?.MaxAttributeNumber
            itemPercentages.BurnoutPercentage = If(maxValue.HasValue, CLng(burnout / ModGeneral.Max(maxValue.Value, 1) * 100) \ 1, 0)
        End If
        Return itemPercentages
    End Function

    Public Function ReadMediaSyncLastCheckedDate(groupName As String) As Date
        ' Comparing with > "" is False for both Nothing and empty, so those use the base key.
        ' Otherwise the name is appended after a dot with spaces turned into hyphens, e.g. "Main
        ' Library" uses key MediaSyncLastCheckedDateUtc.Main-Library.
        If groupName > "" Then groupName = "." & groupName.Replace(" ", "-")
        Dim val As String = DatabaseSettings($"MediaSyncLastCheckedDateUtc{groupName}")
        If String.IsNullOrWhiteSpace(val) Then Return Date.MinValue
        Dim dt As Date
        ' Parsing and UTC handling follow ReadStationAttributesLastModifiedDate.
        If Date.TryParse(val, dt) Then
            If dt.Kind = DateTimeKind.Utc Then Return dt
            Return dt.ToUniversalTime
        End If
        Return Date.MinValue
    End Function

    Public Function WriteMediaSyncLastCheckedDate(groupName As String, lastModifiedUtc As Date) As Boolean
        ' Must build the key exactly as ReadMediaSyncLastCheckedDate does, or the pair stop
        ' matching.
        If groupName > "" Then groupName = "." & groupName.Replace(" ", "-")
        ' Unlike WriteStationAttributesLastModifiedDate, the value is converted to UTC first, so
        ' the stored string always ends in Z. An unspecified-kind date is treated as local during
        ' that conversion.
        DatabaseSettings($"MediaSyncLastCheckedDateUtc{groupName}") = lastModifiedUtc.ToUniversalTime.ToString("o")
        Return True
    End Function
End Class

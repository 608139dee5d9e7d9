Imports System.Data.SqlClient
Imports System.Text
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory

''' <summary>
''' The play history of a database: one PlayLogs row per play. Durations are kept in seconds.
''' </summary>
Public Class MyriadPlayLog
    Implements IPlayLog

    Public Property MyriadDatabase As MyriadDatabase

    Public Async Function AddPlayLogAsync(playLogItem As PlayLogItem, silentMode As Boolean) As Task(Of Boolean) Implements IPlayLog.AddPlayLogAsync
        If playLogItem Is Nothing Then Return False
        Try
            Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                Using command As New SqlCommand("INSERT INTO PlayLogs (StationId,StartDateTimeUtc,EndDateTimeUtc,MediaLength,PlayedDuration,PlayRate,MediaId,ItemTitleId,FirstArtistId,TitleOverride,ItemType,ContentType,PlayedLocationId,MyriadLoginName,OnAirMode,ListMode,PlayMode,SegmentType,PreviewMode,PlayerNumber,PositionIndex,LogReference,ExtSchedulerReference,HardwareState) " &
                                                "VALUES (@StationId,@StartDateTimeUtc,@EndDateTimeUtc,@MediaLength,@PlayedDuration,@PlayRate,@MediaId,@ItemTitleId,@FirstArtistId,@TitleOverride,@ItemType,@ContentType,@PlayedLocationId,@MyriadLoginName,@OnAirMode,@ListMode,@PlayMode,@SegmentType,@PreviewMode,@PlayerNumber,@PositionIndex,@LogReference,@ExtSchedulerReference,@HardwareState)", connection)
                    With command.Parameters
                        .AddWithValue("@StationId", playLogItem.StationId)
                        .AddWithValue("@StartDateTimeUtc", playLogItem.StartDateTimeUtc)
                        .AddWithValue("@EndDateTimeUtc", playLogItem.EndDateTimeUtc)
                        .AddWithValue("@MediaLength", playLogItem.MediaLength.TotalSeconds)
                        .AddWithValue("@PlayedDuration", playLogItem.PlayedDuration.TotalSeconds)
                        .AddWithValue("@PlayRate", playLogItem.PlayRate)
                        .AddWithValue("@MediaId", playLogItem.MediaId)
                        .AddWithValue("@ItemTitleId", playLogItem.ItemTitleId)
                        .AddWithValue("@FirstArtistId", playLogItem.FirstArtistId)
                        .AddWithValue("@TitleOverride", If(CObj(playLogItem.TitleOverride), DBNull.Value))
                        .AddWithValue("@ItemType", CInt(playLogItem.ItemType))
                        .AddWithValue("@ContentType", CInt(playLogItem.ContentType))
                        .AddWithValue("@PlayedLocationId", playLogItem.PlayedLocationId)
                        .AddWithValue("@MyriadLoginName", If(CObj(playLogItem.MyriadLoginName), DBNull.Value))
                        .AddWithValue("@OnAirMode", CInt(playLogItem.OnAirMode))
                        .AddWithValue("@ListMode", playLogItem.ListMode)
                        .AddWithValue("@PlayMode", CInt(playLogItem.PlayMode))
                        .AddWithValue("@SegmentType", CInt(playLogItem.SegmentType))
                        .AddWithValue("@PreviewMode", playLogItem.PreviewMode)
                        .AddWithValue("@PlayerNumber", playLogItem.PlayerNumber)
                        .AddWithValue("@PositionIndex", playLogItem.PositionIndex)
                        .AddWithValue("@LogReference", playLogItem.LogReference)
                        .AddWithValue("@ExtSchedulerReference", If(CObj(playLogItem.ExtSchedulerReference), DBNull.Value))
                        .AddWithValue("@HardwareState", If(CObj(playLogItem.HardwareState), DBNull.Value))
                    End With
                    Return Await ExecuteNonQueryRetryAsync(command, 5, 250) > 0
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.AnErrorOccurredReadingPlayLogsText, ex, silentMode)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Nothing when the read fails; an empty list when nothing matches.
    ''' </summary>
    Public Async Function ReadDisplayItemsAsync(params As IPlayLog.ReadDisplayItemsParams, ct As CancellationToken, silentMode As Boolean) As Task(Of List(Of PlayLogItemViewModel)) Implements IPlayLog.ReadDisplayItemsAsync
        Dim sql As New StringBuilder("SELECT PlayLogs.*, ItemTitles.ItemTitle, Artists.ArtistName")
        If params.ReturnLocationInformation Then sql.Append(", Locations.LocationName, Locations.NetworkName AS LocationNetworkName")
        If params.ReturnStationInformation Then sql.Append(", Stations.StationName")
        sql.AppendLine(" FROM PlayLogs")
        sql.AppendLine(" LEFT OUTER JOIN ItemTitles ON PlayLogs.ItemTitleId = ItemTitles.ItemTitleId")
        sql.AppendLine(" LEFT OUTER JOIN Artists ON PlayLogs.FirstArtistId = Artists.ArtistId")
        If params.ReturnLocationInformation Then sql.AppendLine(" LEFT OUTER JOIN Locations ON PlayLogs.PlayedLocationId = Locations.LocationId")
        If params.ReturnStationInformation Then sql.AppendLine(" LEFT OUTER JOIN Stations ON PlayLogs.StationId = Stations.StationId")
        sql.AppendLine(" WHERE PlayLogs.StartDateTimeUtc>=@StartDateTimeUtc AND PlayLogs.StartDateTimeUtc<=@EndDateTimeUtc")
        If params.StationId <> 0 Then sql.AppendLine(" AND PlayLogs.StationId=@StationId")
        If params.LocationId <> 0 Then sql.AppendLine(" AND PlayLogs.PlayedLocationId=@LocationId")
        If params.OnAirOnly Then sql.AppendLine(" AND PlayLogs.OnAirMode<>0")
        If Not params.IncludePreviews Then sql.AppendLine(" AND PlayLogs.PreviewMode=0")
        If params.UseMediaIdRange Then sql.AppendLine(" AND PlayLogs.MediaId>=@StartMediaId AND PlayLogs.MediaId<=@EndMediaId")
        If params.UseItemType Then sql.AppendLine(" AND (PlayLogs.ItemType & @ItemType)<>0")
        sql.AppendLine(" ORDER BY PlayLogs.StartDateTimeUtc")

        Try
            Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                Using command As New SqlCommand(sql.ToString, connection)
                    With command.Parameters
                        .AddWithValue("@StartDateTimeUtc", params.StartDateTimeUtc)
                        .AddWithValue("@EndDateTimeUtc", params.EndDateTimeUtc)
                        .AddWithValue("@StationId", params.StationId)
                        .AddWithValue("@LocationId", params.LocationId)
                        .AddWithValue("@StartMediaId", params.StartMediaId)
                        .AddWithValue("@EndMediaId", params.EndMediaId)
                        .AddWithValue("@ItemType", CInt(params.ItemType))
                    End With
                    Dim results As New List(Of PlayLogItemViewModel)
                    Using reader As SqlDataReader = Await ExecuteReaderRetryAsync(command, ct, 5, 250)
                        While Await reader.ReadAsync(ct)
                            Dim item As New PlayLogItem With {
                                .Reference = SafeItem(Of Integer)(reader, "Reference", 0),
                                .StationId = SafeItem(Of Integer)(reader, "StationId", 0),
                                .StartDateTimeUtc = DateTime.SpecifyKind(SafeItem(Of Date)(reader, "StartDateTimeUtc", Date.MinValue), DateTimeKind.Utc),
                                .EndDateTimeUtc = DateTime.SpecifyKind(SafeItem(Of Date)(reader, "EndDateTimeUtc", Date.MinValue), DateTimeKind.Utc),
                                .MediaLength = TimeSpan.FromSeconds(SafeItem(Of Double)(reader, "MediaLength", 0)),
                                .PlayedDuration = TimeSpan.FromSeconds(SafeItem(Of Double)(reader, "PlayedDuration", 0)),
                                .PlayRate = SafeItem(Of Double)(reader, "PlayRate", 1),
                                .MediaId = SafeItem(Of Integer)(reader, "MediaId", 0),
                                .ItemTitleId = SafeItem(Of Integer)(reader, "ItemTitleId", 0),
                                .FirstArtistId = SafeItem(Of Integer)(reader, "FirstArtistId", 0),
                                .TitleOverride = SafeItem(reader, "TitleOverride", CType(Nothing, String)),
                                .ItemType = CType(SafeItem(Of Integer)(reader, "ItemType", 0), MediaItemTypes),
                                .ContentType = CType(SafeItem(Of Integer)(reader, "ContentType", 0), MediaContentTypesEnum),
                                .PlayedLocationId = SafeItem(Of Integer)(reader, "PlayedLocationId", 0),
                                .MyriadLoginName = SafeItem(reader, "MyriadLoginName", CType(Nothing, String)),
                                .OnAirMode = CType(SafeItem(Of Integer)(reader, "OnAirMode", 0), PlayLogItem.OnAirModeFlags),
                                .ListMode = SafeItem(Of Boolean)(reader, "ListMode", False),
                                .PlayMode = CType(SafeItem(Of Integer)(reader, "PlayMode", 0), MediaPlayerState.PlayModeEnum),
                                .SegmentType = CType(SafeItem(Of Integer)(reader, "SegmentType", 0), MediaPlayerState.SegmentTypeEnum),
                                .PreviewMode = SafeItem(Of Boolean)(reader, "PreviewMode", False),
                                .PlayerNumber = SafeItem(Of Integer)(reader, "PlayerNumber", 0),
                                .PositionIndex = SafeItem(Of Integer)(reader, "PositionIndex", 0),
                                .LogReference = SafeItem(Of Integer)(reader, "LogReference", 0),
                                .ExtSchedulerReference = SafeItem(reader, "ExtSchedulerReference", CType(Nothing, String)),
                                .HardwareState = SafeItem(reader, "HardwareState", CType(Nothing, String))
                            }
                            Dim viewModel As New PlayLogItemViewModel(item) With {
                                .ItemTitle = If(item.TitleOverride, SafeItem(reader, "ItemTitle", CType(Nothing, String))),
                                .FirstArtistName = SafeItem(reader, "ArtistName", CType(Nothing, String))
                            }
                            If params.ReturnLocationInformation Then
                                viewModel.LocationName = SafeItem(reader, "LocationName", CType(Nothing, String))
                                viewModel.LocationNetworkName = SafeItem(reader, "LocationNetworkName", CType(Nothing, String))
                            End If
                            If params.ReturnStationInformation Then viewModel.StationName = SafeItem(reader, "StationName", CType(Nothing, String))
                            results.Add(viewModel)
                        End While
                    End Using
                    Return results
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.AnErrorOccurredReadingPlayLogsText, ex, silentMode)
            Return Nothing
        End Try
    End Function
End Class

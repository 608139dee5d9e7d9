Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Packets

Partial Public Class MyriadMedia

    Public Function IsMediaIdValid(mediaId As Integer) As Boolean
        Return _MyriadDatabase IsNot Nothing AndAlso _MyriadDatabase.IsMediaIdValid(mediaId)
    End Function

#Region "Media file paths"

    ''' <summary>
    ''' The file name (without extension) of an item's media file: its id.
    ''' </summary>
    Public Shared Function GetMediaItemFileTitle(mediaId As Integer) As String
        Return mediaId.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The folder an item's media lives in: the additional media location whose id range holds
    ''' the item, else the media folder; the local cache for the local kinds when it is on.
    ''' </summary>
    Public Function GetMediaItemBasePath(mediaId As Integer, Optional locationType As DataLocations.LocationTypeEnum = DataLocations.LocationTypeEnum.Primary) As String
        Dim locations = _MyriadDatabase?.FileLocations
        If locations Is Nothing Then Return ""
        Select Case locationType
            Case DataLocations.LocationTypeEnum.Local, DataLocations.LocationTypeEnum.LocalCache, DataLocations.LocationTypeEnum.Cached
                Return If(locations.LocalCache, "").TrimEnd("\"c)
            Case DataLocations.LocationTypeEnum.LocalPrimary
                If locations.IsLocalCacheEnabled AndAlso Not String.IsNullOrEmpty(locations.LocalCache) Then Return locations.LocalCache.TrimEnd("\"c)
        End Select
        Dim range = locations.AdditionalMediaLocations?.FirstOrDefault(Function(l) mediaId >= l.StartMediaId AndAlso mediaId <= l.EndMediaId)
        Return If(range?.Path, If(locations.Media, "")).TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' The full name of an item's media file in the format: its id with the format's extension,
    ''' in its media folder for the location.
    ''' </summary>
    Public Function GetItemFilename(mediaId As Integer, formatType As Multimedia6.AudioFormat.FormatTypeEnum, Optional locationType As DataLocations.LocationTypeEnum = DataLocations.LocationTypeEnum.Primary) As String
        Dim extension As String = Multimedia6.MultimediaMethods.GetAudioFileExtension(formatType)
        Return GetMediaItemBasePath(mediaId, locationType) & "\" & GetMediaItemFileTitle(mediaId) & If(extension > "", "." & extension, "")
    End Function

    ''' <summary>
    ''' The full name of an item's media file without its extension, in its media folder for the
    ''' location.
    ''' </summary>
    Public Function GetMediaItemBaseFilename(mediaId As Integer, Optional locationType As DataLocations.LocationTypeEnum = DataLocations.LocationTypeEnum.Primary) As String
        Return GetMediaItemBasePath(mediaId, locationType) & "\" & GetMediaItemFileTitle(mediaId)
    End Function

    ''' <summary>
    ''' The peak (waveform) file of an item's media file in the primary audio format.
    ''' </summary>
    Public Function GetPeakFilename(mediaId As Integer) As String
        Return Multimedia6.PeakFile.GetPeakFilename(GetItemFilename(mediaId, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType))
    End Function

    ''' <summary>
    ''' The full name of one preview part of an item: in the Previews folder beside its media, its
    ''' id with the part ("-Intro", "-Extro"; the main body has none). Previews are Opus files.
    ''' </summary>
    Public Function GetPreviewFullFilename(mediaId As Integer, part As MyriadCore6.MediaFilePartFlags, transferFormat As MyriadCore6.MediaTransferFormatEnum) As String
        Dim partSuffix As String = ""
        Select Case part
            Case MyriadCore6.MediaFilePartFlags.PreviewIntro
                partSuffix = "-Intro"
            Case MyriadCore6.MediaFilePartFlags.PreviewExtro
                partSuffix = "-Extro"
        End Select
        Return IO.Path.Combine(_MyriadDatabase.FileLocations.GetMediaItemPreviewPath(mediaId), GetMediaItemFileTitle(mediaId) & partSuffix & ".opus")
    End Function

    ''' <summary>
    ''' The item's files in its media folder for the location: those named by its id, whatever
    ''' the extension. Empty when the folder can't be read.
    ''' </summary>
    Public Function GetMediaItemFiles(mediaId As Integer, locationType As DataLocations.LocationTypeEnum, silentMode As Boolean) As List(Of String)
        Try
            Dim basePath As String = GetMediaItemBasePath(mediaId, locationType)
            If String.IsNullOrWhiteSpace(basePath) OrElse Not IO.Directory.Exists(basePath) Then Return New List(Of String)
            Return IO.Directory.GetFiles(basePath, GetMediaItemFileTitle(mediaId) & ".*", IO.SearchOption.TopDirectoryOnly).ToList
        Catch ex As Exception
            ReportError($"reading the files of media item {mediaId}", ex, silentMode, False)
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' The full name of the item's audio file in its media folder for the location, "" when it
    ''' has none.
    ''' </summary>
    Public Function ReadItemLocation(mediaId As Integer, locationType As DataLocations.LocationTypeEnum, silentMode As Boolean) As String
        Return If(GetMediaItemFiles(mediaId, locationType, silentMode).FirstOrDefault(Function(f) Multimedia6.MultimediaMethods.GetAudioFormatTypeFromFileExtension(f) <> Multimedia6.AudioFormat.FormatTypeEnum.Unknown), "")
    End Function

    ''' <summary>
    ''' FindMediaIdByExternalReferenceAsync for synchronous callers, run on the pool.
    ''' </summary>
    Public Function FindMediaIdByExternalReference(externalReference As String, silentMode As Boolean) As Integer
        Return Task.Run(Function() FindMediaIdByExternalReferenceAsync(externalReference, silentMode)).Result
    End Function

#End Region

#Region "Search SQL"

    ''' <summary>
    ''' Adds a condition to a list of conditions: the first stands alone, each later one is
    ''' joined with joiner ("And", "Or").
    ''' </summary>
    Private Shared Sub ConcatSQL(ByRef sql As String, joiner As String, condition As String)
        If String.IsNullOrWhiteSpace(sql) Then
            sql = condition
        Else
            sql &= " " & joiner & " " & condition.TrimStart
        End If
    End Sub

    ''' <summary>
    ''' When used, adds a condition on a text field after prefix: with no value, the field must be
    ''' empty (NULL or ''); with a value, it must be LIKE it (the value is a parameter; params
    ''' Nothing reuses a parameter already added).
    ''' </summary>
    Private Shared Sub AddParamSqlWithNullNVarchar(used As Boolean, ByRef query As String, fieldName As String, paramName As String, value As String, params As List(Of SqlParameter), prefix As String)
        If Not used Then Return
        If String.IsNullOrEmpty(value) Then
            query &= $"{prefix}({fieldName} IS NULL OR {fieldName}='')"
        Else
            query &= $"{prefix}({fieldName} LIKE {paramName})"
            params?.Add(New SqlParameter(paramName, SqlDbType.NVarChar) With {.Value = value})
        End If
    End Sub

    ''' <summary>
    ''' When used, adds a condition on a date field: between the two dates (inclusive), before the
    ''' first or after the second. Items with no date never match.
    ''' </summary>
    Private Shared Sub AddDateSearchSQL(used As Boolean, ByRef query As String, searchType As SearchMediaParams.DateSearchTypeEnum, fieldName As String, startUtc As Date, endUtc As Date, params As List(Of SqlParameter))
        If Not used Then Return
        Dim startName = $"@{fieldName}Start"
        Dim endName = $"@{fieldName}End"
        Select Case searchType
            Case SearchMediaParams.DateSearchTypeEnum.Before
                ConcatSQL(query, "AND", $" (Media.{fieldName} < {startName})")
                params.Add(New SqlParameter(startName, SqlDbType.DateTime) With {.Value = startUtc})
            Case SearchMediaParams.DateSearchTypeEnum.After
                ConcatSQL(query, "AND", $" (Media.{fieldName} > {endName})")
                params.Add(New SqlParameter(endName, SqlDbType.DateTime) With {.Value = endUtc})
            Case Else
                ConcatSQL(query, "AND", $" (Media.{fieldName} BETWEEN {startName} AND {endName})")
                params.Add(New SqlParameter(startName, SqlDbType.DateTime) With {.Value = startUtc})
                params.Add(New SqlParameter(endName, SqlDbType.DateTime) With {.Value = endUtc})
        End Select
    End Sub

#End Region

#Region "Packets"

    ''' <summary>
    ''' Fills a packet from a row of MediaPackets columns.
    ''' </summary>
    Public Shared Sub FillMediaPacketInfoFromReader(reader As DbDataReader, packet As MediaPacketInfo)
        If reader Is Nothing OrElse packet Is Nothing Then Return
        With packet
            .PacketReference = SafeItem(Of Integer)(reader, "PacketReference", 0)
            .StationId = SafeItem(Of Integer)(reader, "StationId", 0)
            .PacketName = SafeItem(reader, "PacketName", "")
            .ItemType = SafeItem(Of Integer)(reader, "ItemType", 0)
            .CategoryNumber = SafeItem(Of Integer)(reader, "CategoryNumber", 0)
            .Flags = SafeItem(Of Integer)(reader, "Flags", 0)
            Dim nextIndex = reader("NextItemToScheduleIndex")
            .NextItemToScheduleIndex = If(nextIndex Is DBNull.Value OrElse nextIndex Is Nothing, CType(Nothing, Integer?), CInt(nextIndex))
        End With
    End Sub

    ''' <summary>
    ''' A packet item from a row of MediaPacketItems columns.
    ''' </summary>
    Public Shared Function FillMediaPacketItemFromReader(reader As DbDataReader) As MediaPacketItem
        If reader Is Nothing Then Return Nothing
        Return New MediaPacketItem With {
            .Reference = SafeItem(Of Integer)(reader, "Reference", 0),
            .PacketReference = SafeItem(Of Integer)(reader, "PacketReference", 0),
            .MediaId = SafeItem(Of Integer)(reader, "MediaId", 0),
            .PlayTarget = SafeItem(Of Integer)(reader, "PlayTarget", 0),
            .PlayTargetCount = SafeItem(Of Integer)(reader, "PlayTargetCount", 0),
            .CurTimesPlayed = SafeItem(Of Integer)(reader, "CurTimesPlayed", 0)}
    End Function

    ''' <summary>
    ''' The packets of every station that hold the item, one entry per packet item row; Nothing
    ''' when they can't be read.
    ''' </summary>
    Public Async Function ReadAllMediaPacketsForItem(mediaId As Integer) As Task(Of List(Of ReadMediaPacketsForItemResult))
        If mediaId <= 0 Then Return Nothing
        Try
            Using conn = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Using cmd As New SqlCommand("SELECT MP.StationId,MPI.PacketReference,MP.CategoryNumber FROM MediaPackets MP INNER JOIN MediaPacketItems MPI ON MP.PacketReference = MPI.PacketReference WHERE MPI.MediaId=@MediaId", conn)
                    cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId
                    Dim results As New List(Of ReadMediaPacketsForItemResult)
                    Using reader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync
                            results.Add(New ReadMediaPacketsForItemResult With {
                                .StationId = SafeItem(Of Integer)(reader, "StationId", 0),
                                .PacketReference = SafeItem(Of Integer)(reader, "PacketReference", 0),
                                .CategoryNumber = SafeItem(Of Integer)(reader, "CategoryNumber", 0)})
                        Loop
                    End Using
                    Return results
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.CheckingItemValueInPacketsForStationValueText, mediaId, 0), ex, True, False)
            Return Nothing
        End Try
    End Function

#End Region

#Region "History"

    ''' <summary>
    ''' Records a media library action (import, write, copy...) against the item in the history.
    ''' </summary>
    Public Sub LogActionToHistory(eventId As SecurityLogging.MediaWallEventIdsEnum, mediaId As Integer, secondReference As String, notes As String, Optional status As DirectoryEventStatusEnum = 0)
        If _MyriadDatabase Is Nothing Then Return
        _MyriadDatabase.LogActionToHistory(SecurityLogging.AppAreaIdsEnum.MediaWall, eventId, -1, "", mediaId.ToString, secondReference, notes, status)
    End Sub

#End Region

    ''' <summary>
    ''' An auto hook's list: the start item, the chosen hooks with the separator between them, and the
    ''' end item. Random choice is seeded by the hour and start time, so each timing pass of one
    ''' item builds the same list.
    ''' </summary>
    Public Function CreateAutoHookList(hookItems As MediaList, format As AutoHookParams, stationId As Integer, attributesStationId As Integer, sequenceBase As Integer, startDateTimeUtc As Date, silentMode As Boolean) As MediaList
        If hookItems?.Items Is Nothing OrElse format Is Nothing Then Return Nothing
        Dim chosen As List(Of MediaListItem) = hookItems.Items.ToList
        Select Case format.SelectionMode
            Case AutoHookParams.SelectionModeEnum.Random
                Dim rnd As New Random(sequenceBase Xor startDateTimeUtc.GetHashCode)
                chosen = chosen.OrderBy(Function(item) rnd.Next).Take(Math.Max(format.NumberItems, 1)).ToList
            Case AutoHookParams.SelectionModeEnum.NextReverse
                chosen = chosen.Take(Math.Max(format.NumberItems, 1)).Reverse.ToList
            Case Else
                chosen = chosen.Take(Math.Max(format.NumberItems, 1)).ToList
        End Select

        Dim list As New MediaList
        Dim addItem = Sub(mediaId As Integer, itemType As MediaListItem.ListItemTypeEnum)
                          Dim media = If(mediaId > 0, ReadItem(mediaId, silentMode), Nothing)
                          If media IsNot Nothing Then list.AddItem(media, itemType)
                      End Sub
        addItem(format.StartMediaId, MediaListItem.ListItemTypeEnum.Full)
        For i = 0 To chosen.Count - 1
            If i > 0 Then addItem(format.SeparatorMediaId, MediaListItem.ListItemTypeEnum.Separator)
            list.AddItem(chosen(i))
        Next
        addItem(format.EndMediaId, MediaListItem.ListItemTypeEnum.Full)
        Return list
    End Function

End Class

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Replication

    ''' <summary>
    ''' The partner's media items, their files, adverts and future moves, and the station's rules,
    ''' read from and written to the local database.
    ''' </summary>
    Partial Public Class MyriadDatabaseReplicationPartner

#Region "Media items"

        Public Async Function DeleteMediaItemAsync(mediaId As Integer, params As DeleteItemParams, progress As ProgressClass) As Task(Of BooleanResult) Implements IReplicationPartner.DeleteMediaItemAsync
            Return Await MyriadDatabase.Media.DeleteItemAsync(mediaId, progress, params)
        End Function

        Public Async Function ReadMediaItemsModifiedAsync(mediaIds As List(Of Integer)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) Implements IReplicationPartner.ReadMediaItemsModifiedAsync
            Return Await MyriadDatabase.Media.ReadItemsModifiedAsync(mediaIds)
        End Function

        Public Async Function SearchMediaAsync(params As SearchMediaParams) As Task(Of IMedia.SearchMediaResults) Implements IReplicationPartner.SearchMediaAsync
            Return Await MyriadDatabase.Media.SearchMediaAsync(params)
        End Function

        Public Async Function ReadAllAdvertLinesAsync(mediaId As Integer, stationId As Integer?) As Task(Of ObjectResult(Of List(Of AdvertLine))) Implements IReplicationPartner.ReadAllAdvertLinesAsync
            Return New ObjectResult(Of List(Of AdvertLine))(Await MyriadDatabase.AdvertsStorage.ReadAllAdvertLinesAsync(mediaId, stationId, True))
        End Function

        ''' <summary>
        ''' The moves planned for the item in the stations it is in; for one station's attributes when
        ''' given.
        ''' </summary>
        Public Async Function ReadMediaItemFutureMovesAsync(mediaId As Integer, attributesStationId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemFutureMove))) Implements IReplicationPartner.ReadMediaItemFutureMovesAsync
            Dim item = MyriadDatabase.Media.ReadItem(mediaId, True)
            If item Is Nothing Then Return New ObjectResult(Of List(Of MediaItemFutureMove))(New List(Of MediaItemFutureMove))
            Dim result = Await MyriadDatabase.Media.ReadMediaItemFutureMovesViewModelsAsync(mediaId, item.ItemType, attributesStationId)
            Return New ObjectResult(Of List(Of MediaItemFutureMove))(result.FutureMoves.Select(Function(m) m.FutureMove).ToList())
        End Function

#End Region

#Region "Media files"

        Public Async Function ExportMediaItemTransportFileAsync(mediaId As Integer, params As MyriadMedia.ExportTransportFileParams, destFile As String) As Task(Of BooleanResult) Implements IReplicationPartner.ExportMediaItemTransportFileAsync
            Return New BooleanResult(Await MyriadDatabase.Media.ExportTransportFileAsync(mediaId, destFile, params, True))
        End Function

        Public Async Function ImportMediaTransportFileAsync(mediaId As Integer, transportFileName As String, params As MyriadMedia.ImportTransportFileParams) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ImportMediaTransportFileAsync
            Dim result = Await MyriadDatabase.Media.ImportTransportFileAsync(mediaId, transportFileName, params, True)
            If Not result.Success Then Return New ObjectResult(Of MediaItem)(result.FailureReason)
            Return New ObjectResult(Of MediaItem)(result.MediaItem)
        End Function

        ''' <summary>
        ''' Copies the item's files from the media store into the folder and returns the copies.
        ''' </summary>
        Public Async Function ExportMediaItemFilesAsync(mediaId As Integer, progress As ProgressClass, destFolder As String) As Task(Of ObjectResult(Of List(Of String))) Implements IReplicationPartner.ExportMediaItemFilesAsync
            Try
                Dim copies As New List(Of String)
                IO.Directory.CreateDirectory(destFolder)
                For Each sourceFile In MyriadDatabase.Media.GetMediaItemFiles(mediaId, DataLocations.LocationTypeEnum.Network, True)
                    progress?.AddAction(IO.Path.GetFileName(sourceFile))
                    Dim destFile As String = IO.Path.Combine(destFolder, IO.Path.GetFileName(sourceFile))
                    Await Task.Run(Sub() IO.File.Copy(sourceFile, destFile, True))
                    copies.Add(destFile)
                Next
                Return New ObjectResult(Of List(Of String))(copies)
            Catch ex As Exception
                Return New ObjectResult(Of List(Of String))(___BRDebug.ReportError($"exporting the files of media item {mediaId}", ex, True, False), ex)
            End Try
        End Function

        ''' <summary>
        ''' Imports the item's audio from the files a partner exported into the folder.
        ''' </summary>
        Public Async Function ImportMediaItemFilesAsync(mediaId As Integer, tempFolder As String, params As MyriadMedia.ImportMediaFileParams, silentMode As Boolean) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ImportMediaItemFilesAsync
            Dim audioFile As String = Nothing
            If IO.Directory.Exists(tempFolder) Then
                audioFile = IO.Directory.GetFiles(tempFolder).FirstOrDefault(Function(f) Multimedia6.MultimediaMethods.GetAudioFormatTypeFromFileExtension(f) <> Multimedia6.AudioFormat.FormatTypeEnum.Unknown)
            End If
            If audioFile Is Nothing Then Return New ObjectResult(Of MediaItem)($"No audio file for media item {mediaId} in {tempFolder}")
            Dim result = Await MyriadDatabase.Media.ImportMediaFileAsync(mediaId, audioFile, params, silentMode)
            If Not result.Success Then Return New ObjectResult(Of MediaItem)(result.FailureReason)
            Return New ObjectResult(Of MediaItem)(result.MediaItem)
        End Function

#End Region

#Region "Schedule"

        Public Async Function ReadScheduleItemsModifiedSinceAsync(stationId As Integer, itemType As IScheduleElement.ScheduleElementType, Optional modifiedSinceUtc As Date? = Nothing) As Task(Of ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult))) Implements IReplicationPartner.ReadScheduleItemsModifiedSinceAsync
            Return Await MyriadDatabase.ScheduleStorage.ReadItemsModifiedSinceAsync(stationId, itemType, modifiedSinceUtc)
        End Function

        Public Async Function ReadStationRulesInformationAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of StationRulesInformation))) Implements IReplicationPartner.ReadStationRulesInformationAsync
            Return New ObjectResult(Of List(Of StationRulesInformation))(Await MyriadDatabase.ScheduleStorage.ReadStationRulesInformationAsync(stationId, includeDeleted, True))
        End Function

        Public Async Function ReadStationRulesAsync(rulesReference As Integer) As Task(Of ObjectResult(Of StationRules)) Implements IReplicationPartner.ReadStationRulesAsync
            Return New ObjectResult(Of StationRules)(Await MyriadDatabase.ScheduleStorage.ReadStationRulesAsync(rulesReference, True))
        End Function

#End Region

    End Class

End Namespace

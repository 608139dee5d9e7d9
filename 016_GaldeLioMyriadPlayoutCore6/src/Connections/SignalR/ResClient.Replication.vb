Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.RES

Namespace Connections.SignalR

''' <summary>
''' The server calls replication needs that the other parts of the client do not make: log hours,
''' single contacts, directory changes, a media item's file information and imports of files
''' uploaded to the server's staging area.
''' </summary>
Partial Public Class ResClient

    Private Async Function InvokeResultAsync(Of T As {ResultBase, New})(method As String, ParamArray args() As Object) As Task(Of T)
        If _HubProxy Is Nothing Then Return New T With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of T)(method, args)
        Catch ex As Exception
            Dim result As New T
            result.FailMessage = ___BRDebug.ReportError($"calling {method} on the Remote Edit Server", ex, True, False)
            Return result
        End Try
    End Function

    Public Function AddLogHourAsync(params As AddLogHourParams) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("AddLogHour", params)
    End Function

    Public Function DeleteHoursFromLogAsync(params As MyriadLog.DeleteHoursParams) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("DeleteHoursFromLog", params, 0)
    End Function

    Public Function ReadContactAsync(contactReference As Integer) As Task(Of ObjectResult(Of Contact))
        Return InvokeResultAsync(Of ObjectResult(Of Contact))("ReadContact", contactReference)
    End Function

    Public Function ReadContactByGuidAsync(contactGuid As Guid) As Task(Of ObjectResult(Of Contact))
        Return InvokeResultAsync(Of ObjectResult(Of Contact))("ReadContactByGuid", contactGuid)
    End Function

    Public Function ReadContactsModifiedSinceAsync(elementType As DirectoryElementTypeEnum, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of DirectoryElementModifiedSinceResult)))("ReadContactsModifiedSince", elementType, modifiedSinceUtc)
    End Function

    Public Function ReadMediaItemFileInfoAsync(mediaId As Integer) As Task(Of MyriadMedia.ReadMediaItemFileInfoResult)
        Return InvokeResultAsync(Of MyriadMedia.ReadMediaItemFileInfoResult)("ReadMediaItemFileInfo", mediaId)
    End Function

    Public Function GetDatabaseDescriptionAsync() As Task(Of ObjectResult(Of DatabaseDescription))
        Return InvokeResultAsync(Of ObjectResult(Of DatabaseDescription))("GetDatabaseDescription")
    End Function

    Public Function OpenStationAsync(stationId As Integer) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("OpenStation", stationId)
    End Function

    Public Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of DatabaseSettings))
        Return InvokeResultAsync(Of ObjectResult(Of DatabaseSettings))("ReadDatabaseSettings")
    End Function

    Public Function WriteDatabaseSettingsAsync(settings As DatabaseSettings, params As IDatabaseSr.WriteDatabaseSettingsParams) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("WriteDatabaseSettingsWithParams", settings, params)
    End Function

    Public Function ReadMediaRangesAsync() As Task(Of ObjectResult(Of List(Of MediaRange)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of MediaRange)))("ReadMediaRanges")
    End Function

    Public Function WriteMediaRangesAsync(ranges As List(Of MediaRange)) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("WriteMediaRanges", ranges)
    End Function

    Public Function GetStationSettingsAsync(stationId As Integer) As Task(Of ObjectResult(Of StationSettings))
        Return InvokeResultAsync(Of ObjectResult(Of StationSettings))("ReadStationSettings", stationId)
    End Function

    Public Function WriteStationSettingsAsync(settings As StationSettings) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("WriteStationSettings", settings)
    End Function

    Public Function ReadStationsAsync(params As MyriadDatabaseBase.ReadStationsParams) As Task(Of ObjectResult(Of List(Of StationInfo)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of StationInfo)))("ReadStations", params)
    End Function

    Public Function ReadStationInfoAsync(stationId As Integer) As Task(Of ObjectResult(Of StationInfo))
        Return InvokeResultAsync(Of ObjectResult(Of StationInfo))("ReadStationInfo", stationId)
    End Function

    Public Function CreateStationWithParamsAsync(params As MyriadDatabase.CreateStationParams) As Task(Of BooleanResult)
        Return InvokeResultAsync(Of BooleanResult)("CreateStationWithParams", params)
    End Function

    Public Function ReadStationEnablerCodeInfoAsync(stationId As Integer) As Task(Of ObjectResult(Of Stations.StationEnablerCodeInfo))
        Return InvokeResultAsync(Of ObjectResult(Of Stations.StationEnablerCodeInfo))("ReadStationEnablerCodeInfo", stationId)
    End Function

    Public Function ReadActiveStationAttributesAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType)))("ReadActiveStationAttributes", stationId)
    End Function

    Public Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of Integer)))("ReadActiveChildAttributesForParentAttribute", params)
    End Function

    Public Function ReadAttributeTypesAsync() As Task(Of ObjectResult(Of List(Of AttributeTypeInfo)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of AttributeTypeInfo)))("ReadAttributeTypes")
    End Function

    Public Function ReadStationAttributesLastModifiedDateAsync() As Task(Of DateTimeResult)
        Return InvokeResultAsync(Of DateTimeResult)("ReadStationAttributesLastModifiedDate")
    End Function

    Public Function ReadStationAttributesAsync(stationId As Integer?, itemType As MediaItemTypes?, attributeType As Integer?) As Task(Of ObjectResult(Of List(Of StationAttribute)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of StationAttribute)))("ReadStationAttributes", stationId, itemType, attributeType)
    End Function

    Public Function ReadScheduleItemsModifiedSinceAsync(stationId As Integer, itemType As Schedule.IScheduleElement.ScheduleElementType, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of Schedule.ScheduleItemsModifiedSinceResult)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of Schedule.ScheduleItemsModifiedSinceResult)))("ReadScheduleItemsModifiedSince", stationId, itemType, modifiedSinceUtc)
    End Function

    Public Function ReadMediaItemsRangeWithExtraInfo(firstMediaId As Integer, lastMediaId As Integer, populateMissingSequences As Boolean, stationId As Integer,
                                                     additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum, extraInfo As MyriadCore6.MediaItemExtraInfoEnum) As Task(Of ObjectResult(Of MediaItems))
        Return InvokeResultAsync(Of ObjectResult(Of MediaItems))("ReadMediaItemsRangeWithExtraInfo", firstMediaId, lastMediaId, populateMissingSequences, stationId, additionalInfo, extraInfo)
    End Function

    Public Function ReadMediaItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, additionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))
        Return InvokeResultAsync(Of ObjectResult(Of MediaItems))("ReadMediaItems", mediaIds, stationId, populateMissingItems, additionalInfo)
    End Function

    Public Function ReadMediaItemsModifiedAsync(mediaIds As List(Of Integer)) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))("ReadMediaItemsModified", mediaIds)
    End Function

    Public Function ReadMediaItemsModifiedSinceAsync(modifiedSinceUtc As Date?, startMediaId As Integer?, endMediaId As Integer?) As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult)))("ReadMediaItemsModifiedSince", modifiedSinceUtc, startMediaId, endMediaId)
    End Function

    Public Function ReadLogHourStartItemsAsync(stationId As Integer, startHourUtc As Date, endHourUtc As Date) As Task(Of ObjectResult(Of List(Of ILog.HourStartItem)))
        Return InvokeResultAsync(Of ObjectResult(Of List(Of ILog.HourStartItem)))("ReadLogHourStartItems", stationId, startHourUtc, endHourUtc)
    End Function

    Public Function ReadLogItemsFromSequenceAsync(stationId As Integer, startSequence As LogItemSequence, endSequence As LogItemSequence, additionalInfo As LogItemAdditionalInfoEnum, additionalWhereSQL As String) As Task(Of ObjectResult(Of LogItems))
        Return InvokeResultAsync(Of ObjectResult(Of LogItems))("ReadLogItemsFromSequence", stationId, startSequence, endSequence, additionalInfo, additionalWhereSQL)
    End Function

    ''' <summary>
    ''' Uploads the file to the server's staging area and has the server import it as the item's
    ''' audio.
    ''' </summary>
    Public Async Function ImportMediaFileAsync(mediaId As Integer, sourceFile As String, params As MyriadMedia.ImportMediaFileParams, progress As ProgressClass) As Task(Of ObjectResult(Of MediaItem))
        Dim name As String = IO.Path.GetFileName(sourceFile)
        Dim upload = Await UploadFileToStagingAreaAsync(sourceFile, name, "", progress)
        If upload Is Nothing OrElse Not upload.Result Then Return New ObjectResult(Of MediaItem)(upload)
        Return Await InvokeResultAsync(Of ObjectResult(Of MediaItem))("ImportMediaFileFromStaging", name, mediaId, params)
    End Function

    ''' <summary>
    ''' Uploads the transport file to the server's staging area and has the server import it.
    ''' </summary>
    Public Async Function ImportTransportFileAsync(mediaId As Integer, transportFile As String, params As MyriadMedia.ImportTransportFileParams, progress As ProgressClass) As Task(Of ObjectResult(Of MediaItem))
        Dim name As String = IO.Path.GetFileName(transportFile)
        Dim upload = Await UploadFileToStagingAreaAsync(transportFile, name, "", progress)
        If upload Is Nothing OrElse Not upload.Result Then Return New ObjectResult(Of MediaItem)(upload)
        Return Await InvokeResultAsync(Of ObjectResult(Of MediaItem))("ImportTransportFileFromStaging", name, mediaId, params)
    End Function

End Class

End Namespace

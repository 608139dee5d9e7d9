Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Reads the item with all its additional info. A missing item gives a Result of Nothing, not a
    ''' failure; a failed read gives a FailMessage.
    ''' </summary>
    Public Function ReadItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem)) Implements Media.IMedia.ReadItemAsync
        Return ReadItemAsync(mediaId, 0, 0, MediaItemAdditionalInfoEnum.All, MediaItemExtraInfoEnum.None, True)
    End Function

    Public Function ReadItemAsync(mediaId As Integer, stationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, useReadCache As Boolean) As Task(Of ObjectResult(Of MediaItem))
        Dim attributesStationId As Integer = If(stationId > 0, _MyriadDatabase.GetStationAttributesId(stationId), stationId)
        Return ReadItemAsync(mediaId, stationId, attributesStationId, additionalInfo, MediaItemExtraInfoEnum.None, useReadCache)
    End Function

    Public Async Function ReadItemAsync(mediaId As Integer, stationId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, Optional useReadCache As Boolean = True) As Task(Of ObjectResult(Of MediaItem)) Implements Media.IMedia.ReadItemAsync
        Dim item As MediaItem = Await Task.Run(Function() ReadItem(mediaId, stationId, attributesStationId, additionalInfo, extraInfo, useReadCache, True))
        If item Is Nothing Then Return New ObjectResult(Of MediaItem)(My.Resources.DatabaseResources.MediaItemsCouldNotBeReadFromDatabaseText)
        ' The blank placeholder of a missing item is not handed out.
        If item.ContentExists = -1 Then Return New ObjectResult(Of MediaItem)(CType(Nothing, MediaItem))
        Return New ObjectResult(Of MediaItem)(item)
    End Function

    Public Function ReadItemsRangeAsync(firstMediaId As Integer, lastMediaId As Integer, attributesStationId As Integer, populateMissingSequences As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, silentMode As Boolean) As Task(Of MediaItems) Implements Media.IMedia.ReadItemsRangeAsync
        Return ReadItemsRangeAsync(firstMediaId, lastMediaId, 0, attributesStationId, populateMissingSequences, additionalInfo, MediaItemExtraInfoEnum.None, silentMode)
    End Function

End Class

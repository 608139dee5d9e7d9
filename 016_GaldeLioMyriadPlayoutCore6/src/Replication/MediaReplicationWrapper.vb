' Adapts an IReplicationPartner to IMedia, so code written against IMedia reads and searches media
' through the partner. Every member forwards to the ReplicationPartner field. The range read
' unwraps the partner's ObjectResult and may show its failure text.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Replication
Public Class MediaReplicationWrapper
    Implements IMedia

    ''' <summary>
    ''' This field must be set before any call; while it is Nothing, each returned task faults with
    ''' a NullReferenceException.
    ''' </summary>
    Public ReplicationPartner As IReplicationPartner


    Public Async Function ReadItemAsync(mediaId As Integer, stationId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, Optional useReadCache As Boolean = True) As Task(Of ObjectResult(Of MediaItem)) Implements IMedia.ReadItemAsync
        ' stationId, attributesStationId and extraInfo are dropped, so the partner gets only the
        ' id, the additional-info flags and the cache choice.
        Return Await ReplicationPartner.ReadMediaItemAsync(mediaId, additionalInfo, useReadCache)
    End Function


    Public Async Function ReadItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem)) Implements IMedia.ReadItemAsync
        ' Passes 0 for additionalInfo and always allows the read cache.
        Return Await ReplicationPartner.ReadMediaItemAsync(mediaId, 0, True)
    End Function


    Public Async Function ReadEntireItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem)) Implements IMedia.ReadEntireItemAsync
        Return Await ReplicationPartner.ReadEntireMediaItemAsync(mediaId)
    End Function

    Public Async Function ReadItemsRangeAsync(firstMediaId As Integer, lastMediaId As Integer, attributesStationId As Integer, populateMissingSequences As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, silentMode As Boolean) As Task(Of MediaItems) Implements IMedia.ReadItemsRangeAsync
        ' populateMissingSequences comes before attributesStationId here, and extra info is fixed
        ' at None.
        Dim res As ObjectResult(Of MediaItems) = Await ReplicationPartner.ReadMediaItemsRange(firstMediaId, lastMediaId, populateMissingSequences, attributesStationId, additionalInfo, MediaItemExtraInfoEnum.None)
        ' When res is Nothing, the message is Nothing, and VB string comparison treats that as
        ' empty, so no box is shown.
        If (res?.FailAndExceptionMessage > "") And (silentMode = False) Then MessageBox.Show(res.FailAndExceptionMessage, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        ' The caller gets only Result, or Nothing if the partner returned no object, so the
        ' failure text never reaches it.
        Return res?.Result
    End Function

    Public Async Function ReadItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems)) Implements IMedia.ReadItemsAsync
        Return Await ReplicationPartner.ReadMediaItemsAsync(mediaIds, stationId, populateMissingItems, additionalInfo)
    End Function


    Public Async Function SearchMediaAsync(params As SearchMediaParams) As Task(Of IMedia.SearchMediaResults) Implements IMedia.SearchMediaAsync
        Return Await ReplicationPartner.SearchMediaAsync(params)
    End Function
End Class
End Namespace

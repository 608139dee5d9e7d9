' Exposes media-item reads and writes, and the per-group media-sync last-checked date, to
' replication through IReplicationPartner. Each member forwards to MyriadDatabase.Media or
' MyriadDatabase and wraps the outcome in the interface's result types. Calls that are synchronous
' underneath await Task.CompletedTask so they still fit the asynchronous interface.
Imports System.Collections.Concurrent
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Replication

  Partial Public Class MyriadDatabaseReplicationPartner
    Implements IReplicationPartner


    Public Async Function ReadMediaItemAsync(mediaId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, useReadCache As Boolean) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ReadMediaItemAsync
      ' Passes 0 for the two arguments after the id and asks for no extra info; the read-cache
      ' choice goes through unchanged.
      Return Await MyriadDatabase.Media.ReadItemAsync(mediaId, 0, 0, additionalInfo, MediaItemExtraInfoEnum.None, useReadCache)
    End Function

    Public Async Function WriteMediaItemAsync(mediaItem As MediaItem, additionalInfo As MediaItemAdditionalInfoEnum, flags As WriteMediaItemFlags) As Task(Of BooleanResult) Implements IReplicationPartner.WriteMediaItemAsync
      ' WriteItem is synchronous, so this completed await is the only await in the Async method.
      Await Task.CompletedTask
      ' The Boolean returned by WriteItem is wrapped as it is, so a failed write shows only as
      ' False.
      Return New BooleanResult(MyriadDatabase.Media.WriteItem(mediaItem, additionalInfo, flags))
    End Function

    Public Async Function ReadEntireMediaItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ReadEntireMediaItemAsync
      Return Await MyriadDatabase.Media.ReadEntireItemAsync(mediaId)
    End Function

    Public Async Function ReadMediaItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, mediaItemAdditionalInfoEnum As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems)) Implements IReplicationPartner.ReadMediaItemsAsync
      Return Await MyriadDatabase.Media.ReadItemsAsync(mediaIds, stationId, populateMissingItems, mediaItemAdditionalInfoEnum)
    End Function


    Public Async Function ReadMediaItemsRange(firstMediaId As Integer, lastMediaId As Integer, populateMissingSequences As Boolean, stationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum) As Task(Of ObjectResult(Of MediaItems)) Implements IReplicationPartner.ReadMediaItemsRange
      ' Passes 0 for the argument after the station and True for the final flag.
      Dim mediaItems = Await MyriadDatabase.Media.ReadItemsRangeAsync(firstMediaId, lastMediaId, stationId, 0, populateMissingSequences, additionalInfo, extraInfo, True)
      ' A Nothing range becomes a failed result carrying the resource message instead of a null;
      ' an empty collection still counts as success.
      If mediaItems Is Nothing Then Return New ObjectResult(Of MediaItems) With {.FailMessage = My.Resources.PlayoutStringResources.NoMediaItemsWereFoundInSpecifiedRangeText}
      Return New ObjectResult(Of MediaItems)(mediaItems)
    End Function


    Public Async Function ReadMediaSyncLastCheckedDateAsync(groupName As String) As Task(Of DateTimeResult) Implements IReplicationPartner.ReadMediaSyncLastCheckedDateAsync
      'this call is synchronous (for now)
      Await Task.CompletedTask
      ' The stored date is returned without any time-zone conversion.
      Dim serverUTCNow = MyriadDatabase.ReadMediaSyncLastCheckedDate(groupName)
      Return New DateTimeResult(serverUTCNow)
    End Function

    Public Async Function WriteMediaSyncLastCheckedDateAsync(groupName As String, utcNow As DateTime) As Task(Of BooleanResult) Implements IReplicationPartner.WriteMediaSyncLastCheckedDateAsync
      'this call is synchronous (for now)
      Await Task.CompletedTask
      ' Converts to UTC before storing: an Unspecified or Local value is treated as local time, so
      ' 12:00 at UTC+2 is stored as 10:00, while a Utc value is unchanged.
      Return New BooleanResult(MyriadDatabase.WriteMediaSyncLastCheckedDate(groupName, utcNow.ToUniversalTime))
    End Function

  End Class


End Namespace

' Exposes read-only media item queries for replication by forwarding each call to the remote
' client held in _ResClient, which is shared by every method here. Each method follows the same
' pattern: if _ResClient is Nothing it builds a failed result whose FailMessage is the localized
' not-connected text, otherwise it awaits the matching client call and returns that result
' unchanged. No exceptions are raised for the disconnected case, so callers must inspect the
' returned ObjectResult rather than catch errors. Arguments are not validated or altered here.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Threading.Tasks

Namespace Replication
Partial Public Class ResReplicationPartner
    Implements IReplicationPartner

    ''' <summary>
    ''' Returns the client's result as-is, so any failure reported by the client reaches the caller
    ''' in the same ObjectResult shape as the not-connected case.
    ''' </summary>
    Public Async Function ReadEntireMediaItemAsync(mediaId As Integer) _
        As Task(Of ObjectResult(Of MediaItem)) Implements IReplicationPartner.ReadEntireMediaItemAsync

        Dim ret As ObjectResult(Of MediaItem)
        ' The null check happens on each call, so a client set or cleared between calls takes
        ' effect immediately.
        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of MediaItem) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ret = Await _ResClient.ReadEntireMediaItemAsync(mediaId)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Forwards to the client's extra-info variant with all six arguments in the same order; bounds
    ''' such as firstMediaId greater than lastMediaId reach the client untouched.
    ''' </summary>
    Public Async Function ReadMediaItemsRange(firstMediaId As Integer, lastMediaId As Integer, populateMissingSequences As Boolean,
                                                     stationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum,
                                                     extraInfo As MediaItemExtraInfoEnum) _
                                                                            As Task(Of ObjectResult(Of MediaItems)) _
                                                                      Implements IReplicationPartner.ReadMediaItemsRange

        Dim ret As ObjectResult(Of MediaItems)

        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of MediaItems) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ' The extraInfo flags travel alongside additionalInfo, letting one call request both
            ' kinds of optional data.
            ret = Await _ResClient.ReadMediaItemsRangeWithExtraInfo(firstMediaId, lastMediaId, populateMissingSequences,
                                                                    stationId, additionalInfo, extraInfo)
        End If

        Return ret

    End Function


    ''' <summary>
    ''' mediaIds is passed through without checks, so a Nothing or empty list is handled entirely by
    ''' the client.
    ''' </summary>
    Public Async Function ReadMediaItemsAsync(mediaIds As List(Of Integer), stationId As Integer,
                                              populateMissingItems As Boolean,
                                              additionalInfo As MediaItemAdditionalInfoEnum) _
                                            As Task(Of ObjectResult(Of MediaItems)) Implements IReplicationPartner.ReadMediaItemsAsync

        Dim ret As ObjectResult(Of MediaItems)

        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of MediaItems) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ret = Await _ResClient.ReadMediaItemsAsync(mediaIds, stationId, populateMissingItems, additionalInfo)
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Range-based counterpart of ReadMediaItemsModifiedAsync, returning the same result type so
    ''' callers can treat both outputs alike.
    ''' </summary>
    Public Async Function ReadMediaItemsModifiedByRangeAsync(startMediaId As Integer, endMediaId As Integer) _
                            As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) _
                                Implements IReplicationPartner.ReadMediaItemsModifiedByRangeAsync

        Dim ret As ObjectResult(Of List(Of MediaItemsModifiedSinceResult))

        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of List(Of MediaItemsModifiedSinceResult)) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ret = Await _ResClient.ReadMediaItemsModifiedByRangeAsync(startMediaId, endMediaId)
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Same result type as the range and since-time queries, but selects items by an explicit id
    ''' list instead of bounds.
    ''' </summary>
    Public Async Function ReadMediaItemsModifiedAsync(mediaIds As List(Of Integer)) _
                            As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) _
                                Implements IReplicationPartner.ReadMediaItemsModifiedAsync
        Dim ret As ObjectResult(Of List(Of MediaItemsModifiedSinceResult))

        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of List(Of MediaItemsModifiedSinceResult)) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ret = Await _ResClient.ReadMediaItemsModifiedAsync(mediaIds)
        End If
        Return ret
    End Function


    ''' <summary>
    ''' All three arguments are nullable and forwarded unchanged, so what a Nothing time or bound
    ''' means is decided by the client.
    ''' </summary>
    Public Async Function ReadMediaItemsModifiedSinceAsync(modifiedSinceUtc As DateTime?,
                                                        startMediaId As Integer?, endMediaId As Integer?) _
        As Task(Of ObjectResult(Of List(Of MediaItemsModifiedSinceResult))) _
        Implements IReplicationPartner.ReadMediaItemsModifiedSinceAsync

        Dim ret As ObjectResult(Of List(Of MediaItemsModifiedSinceResult))

        ' Same guard as the other methods, yielding an empty failed result rather than Nothing
        ' when disconnected.
        If _ResClient Is Nothing Then
            ret = New ObjectResult(Of List(Of MediaItemsModifiedSinceResult)) With {.FailMessage = GeneralResources.NotConnectedText}
        Else
            ret = Await _ResClient.ReadMediaItemsModifiedSinceAsync(modifiedSinceUtc, startMediaId, endMediaId)
        End If
        Return ret
    End Function


End Class
End Namespace

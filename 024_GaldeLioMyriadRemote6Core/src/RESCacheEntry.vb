''' <summary>
''' Describes one cached server file for a media item, recording how it was requested, its request
''' GUID, the item's last-modified time and the file size. Only FileSize and the last-used time
''' change after construction.
''' </summary>
Public Class RESCacheEntry

    Public Enum CacheEntryTypeEnum
        TransportFile
        Download
    End Enum

    Public ReadOnly Property MediaId As Integer

    Public ReadOnly Property RequestType As CacheEntryTypeEnum

    Public ReadOnly Property RequestGuid As Guid

    Public ReadOnly Property ServerFilename As String

    Public ReadOnly Property ItemLastModifiedUtc As DateTime

    Public Property FileSize As Long

    Public ReadOnly Property EntryLastUsedUtc As DateTime

    Public Sub UpdateLastUsed()
        _EntryLastUsedUtc = Date.UtcNow
    End Sub

    Public Sub New(mediaId As Integer, guid As Guid, filename As String, type As CacheEntryTypeEnum, lastModifiedUtc As DateTime)
        _MediaId = mediaId
        _RequestGuid = guid
        _ServerFilename = filename
        _RequestType = type
        _ItemLastModifiedUtc = lastModifiedUtc
        ' The size is read from the file once, here, so later changes to the file need FileSize
        ' set again.
        FileSize = ___BRGeneral.GetFileLength(filename)
        _EntryLastUsedUtc = Date.UtcNow
    End Sub
End Class

' Plain holder for one media item's identity, modification time, status flags, content type and
' total length.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaItemsModifiedSinceResult
    Public Property MediaId As Integer
    Public Property LastModifiedUtc As Date
    Public Property ItemStatus As MediaItem.ItemStatusFlags
    Public Property ContentType As MediaContentTypesEnum
    Public Property Guid As Guid
    Public Property TotalLength As TimeSpan
End Class

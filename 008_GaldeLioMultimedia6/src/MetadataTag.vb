''' <summary>
''' Holds the tag fields of one media item as settable properties. The performer, composer and genre
''' lists are each wrapped in Lazy, so a list is only created when its Value is first read.
''' </summary>
Public Class MetadataTag
    Public Property Title As String
    Public Property Performers As Lazy(Of List(Of String)) = New Lazy(Of List(Of String))
    Public Property Subtitle As String
    Public Property Album As String
    Public Property Publisher As String
    Public Property Composers As Lazy(Of List(Of String)) = New Lazy(Of List(Of String))
    Public Property Copyright As String
    Public Property ISRC As String
    Public Property Genres As Lazy(Of List(Of String)) = New Lazy(Of List(Of String))
    Public Property Year As UInt16
    Public Property Comment As String
    Public Property MediaItemXml As String
End Class

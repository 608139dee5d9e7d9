''' <summary>
''' Collects key names for Opus comment fields as constants so callers share one spelling. Some keys
''' differ from their constant names: TrackCount uses TrackTotal, and AlbumArtist contains a space.
''' </summary>
Public Class OpusMetadataTags
    Public Const Title As String = "Title"
    Public Const Artist As String = "Artist"
    Public Const Album As String = "Album"
    Public Const [Date] As String = "Date"
    Public Const Genre As String = "Genre"
    Public Const Composer As String = "Composer"
    Public Const Performer As String = "Performer"

    Public Const AlbumArtist As String = "Album Artist"
    Public Const TrackNumber As String = "TrackNumber"
    Public Const TrackCount As String = "TrackTotal"
    Public Const Comment As String = "Comment"
    Public Const DiscNumber As String = "DiscNumber"
    Public Const DiscCount As String = "DiscTotal"
End Class

Imports CsvHelper.Configuration.Attributes

Public Class ILikeMusicCSV
    '<Sort Prefix>|<Album ID (Supplied by client)>|<Track No>|<Song Title>|<Artist Name>
    '|<Composer(s)>|<Publisher(s)>|<Label>|<ISRC>|<PRS TuneCode>|<ISWC Number>|<Album Title>|<Duration HH:MM:SS>
    '|<Product Artist>|<Track No>|<Work Title>|<Track Release Year>|<Product Release Year> <Must be entered in manually>

    <Name("Album ID")>
    Public Property AlbumID As Integer

    <Name("Track No")>
    Public Property TrackNo As Integer

    <Name("Song Title")>
    Public Property SongTitle As String

    <Name("Artist Name")>
    Public Property ArtistName As String

    <Name("Composer(s)")>
    Public Property Composers As String

    <Name("Publisher(s)")>
    Public Property Publishers As String

    Public Property Label As String
    Public Property ISRC As String

    <Name("PRS TuneCode")>
    Public Property PRSTunecode As String

    <Name("ISWC Number")>
    Public Property ISWCNumber As String

    <Name("Album Title")>
    Public Property AlbumTitle As String

    Public Property Duration As DateTime
    <Name("Product Artist")>
    Public Property ProductArtist As String
    <Name("Track No"), NameIndex(1)>
    Public Property TrackNoB As Integer
    <Name("Work Title")>
    Public Property WorkTitle As String
    <Name("Track Release Year")>
    Public Property TrackReleaseYear As Integer
    <Name("Product Release Year")>
    Public Property ProductReleaseYear As String

End Class

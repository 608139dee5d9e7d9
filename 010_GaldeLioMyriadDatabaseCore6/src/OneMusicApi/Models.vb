Imports Newtonsoft.Json

Namespace OneMusicApi

    ''' <summary>
    ''' An image of a release or artist as the OneMusic API lists it.
    ''' </summary>
    Public Class Image
        <JsonProperty("url")> Public Property Url As String
        <JsonProperty("width")> Public Property Width As Integer
        <JsonProperty("height")> Public Property Height As Integer
    End Class

    ''' <summary>
    ''' A track of a release, with its ISRCs and MusicBrainz ids.
    ''' </summary>
    Public Class Track
        <JsonProperty("title")> Public Property Title As String
        <JsonProperty("artist")> Public Property Artist As String
        <JsonProperty("isrc")> Public Property ISRC As New List(Of String)
        <JsonProperty("musicBrainzId")> Public Property MusicBrainzIds As New List(Of String)
    End Class

    ''' <summary>
    ''' A track found by a track search.
    ''' </summary>
    Public Class TrackResult
        Inherits Track
        <JsonProperty("certainty")> Public Property Certainty As Double
        <JsonProperty("images")> Public Property Images As List(Of Image)
    End Class

    ''' <summary>
    ''' A release found by a release search: its year, images and tracks.
    ''' </summary>
    Public Class ReleaseResult
        <JsonProperty("title")> Public Property Title As String
        <JsonProperty("artist")> Public Property Artist As String
        <JsonProperty("year")> Public Property Year As String
        <JsonProperty("certainty")> Public Property Certainty As Double
        <JsonProperty("images")> Public Property Images As List(Of Image)
        <JsonProperty("tracks")> Public Property Tracks As List(Of Track)

        Public ReadOnly Property HasImages As Boolean
            Get
                Return Images IsNot Nothing AndAlso Images.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' The release year as 1 January of it ("1987" or "1987-05-01"); Nothing when there is
        ''' no year.
        ''' </summary>
        Public ReadOnly Property YearAsDate As Date
            Get
                Dim y As Integer
                If Year IsNot Nothing AndAlso Year.Length >= 4 AndAlso Integer.TryParse(Year.Substring(0, 4), y) AndAlso y >= 1 Then Return New Date(y, 1, 1)
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The tracks with at least one ISRC; Nothing when none has.
        ''' </summary>
        Public ReadOnly Property TracksWithIsrc As List(Of Track)
            Get
                Dim list = Tracks?.Where(Function(t) t.ISRC IsNot Nothing AndAlso t.ISRC.Any(Function(i) i > "")).ToList
                Return If(list IsNot Nothing AndAlso list.Count > 0, list, Nothing)
            End Get
        End Property

        ''' <summary>
        ''' The tracks with at least one MusicBrainz id; Nothing when none has.
        ''' </summary>
        Public ReadOnly Property TracksWithMusicBrainz As List(Of Track)
            Get
                Dim list = Tracks?.Where(Function(t) t.MusicBrainzIds IsNot Nothing AndAlso t.MusicBrainzIds.Any(Function(i) i > "")).ToList
                Return If(list IsNot Nothing AndAlso list.Count > 0, list, Nothing)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' An artist found by an artist search.
    ''' </summary>
    Public Class Artist
        <JsonProperty("name")> Public Property Name As String
        <JsonProperty("certainty")> Public Property Certainty As Double
        <JsonProperty("images")> Public Property Images As List(Of Image)
        <JsonProperty("links")> Public Property Links As List(Of String)

        ''' <summary>
        ''' The title of the artist's encyclopedia page, from a link ".../wiki/Title"; Nothing when
        ''' there is none.
        ''' </summary>
        Public Function GetWikipediaPage() As String
            Return GetLinkPart("wikipedia.org", "/wiki/")
        End Function

        ''' <summary>
        ''' The artist's Bluesky handle, from a link "https://bsky.app/profile/handle"; Nothing when
        ''' there is none.
        ''' </summary>
        Public Function GetBlueskyHandle() As String
            Return GetLinkPart("bsky.app", "/profile/")
        End Function

        Private Function GetLinkPart(host As String, pathStart As String) As String
            If Links Is Nothing Then Return Nothing
            For Each link As String In Links
                Dim u As Uri = Nothing
                If Uri.TryCreate(link, UriKind.Absolute, u) AndAlso u.Host.EndsWith(host, StringComparison.OrdinalIgnoreCase) AndAlso
                   u.AbsolutePath.StartsWith(pathStart, StringComparison.OrdinalIgnoreCase) AndAlso u.AbsolutePath.Length > pathStart.Length Then
                    Return Uri.UnescapeDataString(u.AbsolutePath.Substring(pathStart.Length).TrimEnd("/"c))
                End If
            Next
            Return Nothing
        End Function
    End Class

End Namespace

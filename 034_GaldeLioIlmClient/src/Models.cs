namespace GaldeLio.IlmClient
{
    /// <summary>
    /// The signed-in account, as the user info call returns it.
    /// </summary>
    public class UserInfo
    {
        public string Username { get; set; }
        public string Email { get; set; }
    }

    /// <summary>
    /// One track of the catalogue, as the track and search calls return it. IlmId is the
    /// "albumId-trackNo" text that IlmTrackIdentifier reads. PreviewUrl and Artwork are filled by
    /// the track call; search results may leave them null.
    /// </summary>
    public class AssetsResultDto
    {
        public string IlmId { get; set; }
        public string SongTitle { get; set; }
        public string ArtistName { get; set; }
        public string AlbumTitle { get; set; }
        public int? ReleaseYear { get; set; }
        public string TrackISRC { get; set; }
        public string GenreName { get; set; }
        public string PreviewUrl { get; set; }
        public string Artwork { get; set; }
    }

    /// <summary>
    /// Options sent with a search; NoTracks limits the number of tracks returned.
    /// </summary>
    public class SearchCommercialParameters
    {
        public int? NoTracks { get; set; }
    }
}

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace GaldeLio.IlmClient
{
    /// <summary>
    /// Calls of the I Like Music REST API. Every request goes through the HttpClient given to it;
    /// BuildDefault gives one whose AuthHandler signs in and adds the Bearer token.
    /// </summary>
    public class Client
    {
        /// <summary>
        /// The API address BuildDefault uses.
        /// </summary>
        public static string DefaultBaseUrl { get; set; } = "https://api.prd.ilikemusic.com/";

        private readonly HttpClient _http;

        public Client(HttpClient httpClient)
        {
            _http = httpClient ?? throw new ArgumentNullException(nameof(httpClient));
        }

        public static Client BuildDefault(IlmCredentials credentials)
        {
            var http = new HttpClient(new AuthHandler(credentials)) { BaseAddress = new Uri(DefaultBaseUrl) };
            return new Client(http);
        }

        /// <summary>
        /// The signed-in account; Nothing when the API has none (404).
        /// </summary>
        public Task<UserInfo> UserInfoAsync(CancellationToken cancellationToken = default(CancellationToken))
        {
            return SendAsync<UserInfo>(new HttpRequestMessage(HttpMethod.Get, "user/info"), cancellationToken);
        }

        /// <summary>
        /// Details of one track, with its preview and artwork addresses; Nothing when the track is
        /// unknown (404).
        /// </summary>
        public Task<AssetsResultDto> TrackIdAsync(int trackNo, int albumId, CancellationToken cancellationToken = default(CancellationToken))
        {
            return SendAsync<AssetsResultDto>(new HttpRequestMessage(HttpMethod.Get, TrackPath(albumId, trackNo)), cancellationToken);
        }

        /// <summary>
        /// Tracks found for the query text, posted with the search options.
        /// </summary>
        public async Task<ICollection<AssetsResultDto>> SearchPOSTAsync(string query, SearchCommercialParameters parameters, CancellationToken cancellationToken = default(CancellationToken))
        {
            var body = new JObject { ["query"] = query };
            if (parameters?.NoTracks != null) body["noTracks"] = parameters.NoTracks.Value;
            var request = new HttpRequestMessage(HttpMethod.Post, "search/commercial")
            {
                Content = new StringContent(body.ToString(Formatting.None), Encoding.UTF8, "application/json")
            };
            var result = await SendAsync<List<AssetsResultDto>>(request, cancellationToken).ConfigureAwait(false);
            return result ?? new List<AssetsResultDto>();
        }

        /// <summary>
        /// The address the MP3 file of the track can be downloaded from, at the given bitrate
        /// (e.g. "320kbps").
        /// </summary>
        public async Task<string> GetMp3FileAsync(int albumId, int trackNo, string bitrate, CancellationToken cancellationToken = default(CancellationToken))
        {
            var path = TrackPath(albumId, trackNo) + "/mp3?bitrate=" + Uri.EscapeDataString(bitrate ?? "");
            var result = await SendAsync<JObject>(new HttpRequestMessage(HttpMethod.Get, path), cancellationToken).ConfigureAwait(false);
            return (string)result?["url"];
        }

        /// <summary>
        /// The address the WAV file of the track can be downloaded from.
        /// </summary>
        public async Task<string> GetWavFileAsync(int albumId, int trackNo, CancellationToken cancellationToken = default(CancellationToken))
        {
            var result = await SendAsync<JObject>(new HttpRequestMessage(HttpMethod.Get, TrackPath(albumId, trackNo) + "/wav"), cancellationToken).ConfigureAwait(false);
            return (string)result?["url"];
        }

        private static string TrackPath(int albumId, int trackNo)
        {
            return "track/" + albumId.ToString(CultureInfo.InvariantCulture) + "/" + trackNo.ToString(CultureInfo.InvariantCulture);
        }

        private async Task<T> SendAsync<T>(HttpRequestMessage request, CancellationToken ct) where T : class
        {
            using (request)
            using (var resp = await _http.SendAsync(request, ct).ConfigureAwait(false))
            {
                var text = resp.Content == null ? "" : await resp.Content.ReadAsStringAsync().ConfigureAwait(false);
                if (resp.StatusCode == HttpStatusCode.NotFound) return null;
                if (!resp.IsSuccessStatusCode)
                    throw new HttpRequestException($"ILM API error {(int)resp.StatusCode}: {text}");
                return JsonConvert.DeserializeObject<T>(text);
            }
        }
    }
}

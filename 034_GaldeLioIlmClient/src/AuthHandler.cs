/*
 * Wraps outgoing HTTP requests so each one carries a bearer access token from a token endpoint.
 * SendAsync first calls EnsureValidTokenAsync, which renews the token when it is missing or past
 * its stored expiry. Renewal tries the refresh-token grant and falls back to the password grant. A
 * 401 response triggers one renewal and a single resend. The token strings and expiry times are
 * shared fields, and every renewal runs under a one-slot semaphore so concurrent requests never
 * renew at the same time.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Microsoft.IdentityModel.JsonWebTokens;


namespace GaldeLio.IlmClient
{
    /// <summary>
    /// Sits in an HttpClient pipeline; the inner handler does the actual sending and defaults to a
    /// new HttpClientHandler.
    /// </summary>
    public sealed class AuthHandler : DelegatingHandler
    {
        public static string TokenEndpoint { get; set; } = "https://auth.prd.ilikemusic.com/realms/ilm-realm/protocol/openid-connect/token";
        private const string ClientId = "YOUR_CLIENT_ID";

        private readonly IlmCredentials _creds;
        /// <summary>
        /// One-slot semaphore that serialises every call to RenewTokenAsync, so the token fields
        /// are written only while it is held.
        /// </summary>
        private readonly SemaphoreSlim _gate = new SemaphoreSlim(1, 1);
        private string _accessToken;
        private string _refreshToken;
        // Expiry times are held in memory only
        private DateTimeOffset _accessTokenExpiresAt;
        private DateTimeOffset _refreshTokenExpiresAt;

        public DateTimeOffset GetAccessTokenExpiresAt() { return _accessTokenExpiresAt; }
        public DateTimeOffset GetRefreshTokenExpiresAt() { return _refreshTokenExpiresAt; }

        /// <summary>
        /// Fails fast on null credentials and has the credentials validate themselves before any
        /// request is made.
        /// </summary>
        public AuthHandler(IlmCredentials credentials, HttpMessageHandler inner = null)
            : base(inner ?? new HttpClientHandler())
        {
            _creds = credentials ?? throw new ArgumentNullException(nameof(credentials));
            _creds.Validate();
        }

        protected override async Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
        {
            await EnsureValidTokenAsync(cancellationToken).ConfigureAwait(false);

            // Attach current access token
            request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", _accessToken);

            // Send once
            var resp = await base.SendAsync(request, cancellationToken).ConfigureAwait(false);
            // Only a 401 leads to a retry; any other status, success or error, is returned
            // unchanged.
            if (resp.StatusCode == HttpStatusCode.Unauthorized)
            {
                // Try one refresh, then token from scratch; rebuild Authorization before resending
                resp.Dispose();
                // After waiting for the gate, the token this request sent is compared with the
                // current one. If another request renewed while this one waited, they differ and
                // renewal is skipped, so a burst of 401s causes one renewal rather than many.
                await _gate.WaitAsync(cancellationToken).ConfigureAwait(false);
                try
                {
                    // Renew only if no other request has already replaced the token sent.
                    if (request.Headers.Authorization?.Parameter == _accessToken)
                    {
                        await RenewTokenAsync(cancellationToken).ConfigureAwait(false);
                    }
                }
                finally
                {
                    _gate.Release();
                }

                // The resend happens once; if it also returns 401, that response goes back to the
                // caller.
                request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", _accessToken);
                resp = await base.SendAsync(request, cancellationToken).ConfigureAwait(false);
            }

            return resp;
        }

        /// <summary>
        /// Double-checked: the unlocked check lets calls with a valid token avoid the semaphore,
        /// and the recheck inside the lock stops callers queued behind a renewal from renewing
        /// again.
        /// </summary>
        private async Task EnsureValidTokenAsync(CancellationToken ct)
        {
            // Fast path: token still valid
            if (!string.IsNullOrEmpty(_accessToken) && DateTimeOffset.UtcNow < _accessTokenExpiresAt)
                return;

            await _gate.WaitAsync(ct).ConfigureAwait(false);
            try
            {
                // Re-check inside lock
                if (string.IsNullOrEmpty(_accessToken) || DateTimeOffset.UtcNow >= _accessTokenExpiresAt)
                {
                    await RenewTokenAsync(ct).ConfigureAwait(false);
                }
            }
            finally
            {
                _gate.Release();
            }
        }

        /// <summary>
        /// A failed refresh is not an error here; only the password grant ends the attempt with an
        /// exception, which it throws on a non-success status.
        /// </summary>
        private async Task RenewTokenAsync(CancellationToken ct)
        {
            if (!await TryRefreshAsync(ct).ConfigureAwait(false))
            {
                await AcquirePasswordTokenAsync(ct).ConfigureAwait(false);
            }
        }

        /// <summary>
        /// Returns false when no refresh token is held or the endpoint answers with a non-success
        /// status. On success, the response replaces both tokens and their expiry times.
        /// </summary>
        private async Task<bool> TryRefreshAsync(CancellationToken ct)
        {
            if (string.IsNullOrEmpty(_refreshToken)) return false;

            using (var http = new HttpClient())
            {
                // Both grants authenticate the client with HTTP Basic, built from the client id
                // and secret by ToBasic.
                http.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Basic", ToBasic(ClientId, _creds.ClientSecret));
                var form = new FormUrlEncodedContent(new Dictionary<string, string>
                {
                    ["grant_type"] = "refresh_token",
                    ["refresh_token"] = _refreshToken
                });

                var resp = await http.PostAsync(TokenEndpoint, form, ct).ConfigureAwait(false);
                if (!resp.IsSuccessStatusCode) return false;

                var json = JObject.Parse(await resp.Content.ReadAsStringAsync().ConfigureAwait(false));
                ApplyTokenResponse(json);
                return true;
            }
        }

        private async Task AcquirePasswordTokenAsync(CancellationToken ct)
        {
            using (var http = new HttpClient())
            {
                http.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Basic", ToBasic(ClientId, _creds.ClientSecret));

                var form = new FormUrlEncodedContent(new Dictionary<string, string>
                {
                    ["grant_type"] = "password",
                    ["username"] = _creds.Username,
                    ["password"] = _creds.Password
                });

                var resp = await http.PostAsync(TokenEndpoint, form, ct).ConfigureAwait(false);
                if (!resp.IsSuccessStatusCode)
                {
                    var body = await resp.Content.ReadAsStringAsync().ConfigureAwait(false);
                    // The exception message carries the numeric status and the raw response body.
                    throw new ApplicationException($"Token endpoint error {(int)resp.StatusCode}: {body}");
                }

                var json = JObject.Parse(await resp.Content.ReadAsStringAsync().ConfigureAwait(false));
                ApplyTokenResponse(json);
            }
        }

        private void ApplyTokenResponse(JObject json)
        {
            _accessToken = (string)json["access_token"];
            // A response without refresh_token sets this field to null, so the next renewal goes
            // straight to the password grant.
            _refreshToken = (string)json["refresh_token"];

            // Prefer JWT exp claims, fall back to expires_in
            // Parse refresh_token exp if present
            if (!string.IsNullOrEmpty(_refreshToken))
            {
                var rt = new JsonWebToken(_refreshToken);
                if (long.TryParse(rt?.GetClaim("exp")?.Value, out var rtExpUnix))
                {
                    // Example: an exp of 1000000 gives a stored expiry 60 seconds earlier, at Unix
                    // time 999940.
                    _refreshTokenExpiresAt = DateTimeOffset.FromUnixTimeSeconds(rtExpUnix).AddSeconds(-60);
                }
            }

            if (!string.IsNullOrEmpty(_accessToken))
            {
                var at = new JsonWebToken(_accessToken);
                if (long.TryParse(at?.GetClaim("exp")?.Value, out var atExpUnix))
                {
                    // Subtract a little safety margin
                    _accessTokenExpiresAt = DateTimeOffset.FromUnixTimeSeconds(atExpUnix).AddSeconds(-60);
                    // Returning here skips the expires_in fallback, which is used only when the
                    // access token is empty or has no numeric exp claim.
                    return;
                }
            }
            var expiresIn = json["expires_in"]?.Value<int?>() ?? 300;
            // Example: expires_in 300, which is also the default when the field is absent, gives
            // 240 seconds from now. expires_in 90 gives max(60, 30), so 60 seconds, keeping the
            // expiry at least a minute ahead.
            _accessTokenExpiresAt = DateTimeOffset.UtcNow.AddSeconds(Math.Max(60, expiresIn - 60));
        }

        private static string ToBasic(string id, string secret)
        {
            // Joins id and secret with a colon, encodes the result as ASCII and Base64-encodes the
            // bytes; ASCII encoding turns any non-ASCII character into a question mark.
            var plain = System.Text.Encoding.ASCII.GetBytes($"{id}:{secret}");
            return Convert.ToBase64String(plain);
        }
    }
}

// Stand-in for the Dropbox .NET SDK's DropboxClient (Dropbox.Api): the Dropbox service cannot be
// reached here, so every call that would go to it fails with an HttpRequestException, as an
// unreachable service does. Only the members the suite calls: the client with its token settings,
// its route groups (Check, Auth, Users, Files), WithPathRoot and the token refresh.
using System;
using System.Net.Http;
using System.Threading.Tasks;
using Dropbox.Api.Common;

namespace Dropbox.Api
{
    public sealed class DropboxClientConfig
    {
        public DropboxClientConfig() { }

        public DropboxClientConfig(string userAgent) { UserAgent = userAgent; }

        public string UserAgent { get; set; }

        public HttpClient HttpClient { get; set; }
    }

    public class DropboxClient : IDisposable
    {
        private readonly string _accessToken;
        private readonly string _refreshToken;
        private readonly string _appKey;
        private readonly string _appSecret;
        private readonly DropboxClientConfig _config;

        public DropboxClient(string oauth2AccessToken, string oauth2RefreshToken, string appKey, string appSecret, DropboxClientConfig config)
        {
            _accessToken = oauth2AccessToken;
            _refreshToken = oauth2RefreshToken;
            _appKey = appKey;
            _appSecret = appSecret;
            _config = config ?? new DropboxClientConfig();
            Check = new Check.Routes.CheckUserRoutes();
            Auth = new Auth.Routes.AuthUserRoutes();
            Users = new Users.Routes.UsersUserRoutes();
            Files = new Files.Routes.FilesUserRoutes();
        }

        public Check.Routes.CheckUserRoutes Check { get; }

        public Auth.Routes.AuthUserRoutes Auth { get; }

        public Users.Routes.UsersUserRoutes Users { get; }

        public Files.Routes.FilesUserRoutes Files { get; }

        /// <summary>The path root the client resolves paths against (Nothing: the user's own space).</summary>
        internal PathRoot PathRoot { get; private set; }

        /// <summary>A client like this one whose paths resolve against the given root.</summary>
        public DropboxClient WithPathRoot(PathRoot pathRoot)
        {
            if (pathRoot == null) throw new ArgumentNullException(nameof(pathRoot));
            return new DropboxClient(_accessToken, _refreshToken, _appKey, _appSecret, _config) { PathRoot = pathRoot };
        }

        /// <summary>
        /// Asks the service for a new access token. With no refresh token there is nothing to ask
        /// with, so the answer is False; otherwise the service is unreachable.
        /// </summary>
        public Task<bool> RefreshAccessToken(string[] scopeList = null)
        {
            if (string.IsNullOrEmpty(_refreshToken) || string.IsNullOrEmpty(_appKey)) return Task.FromResult(false);
            return Unreachable.Fail<bool>();
        }

        public void Dispose() { }
    }

    internal static class Unreachable
    {
        internal static Task<T> Fail<T>()
        {
            var tcs = new TaskCompletionSource<T>();
            tcs.SetException(new HttpRequestException("The Dropbox service cannot be reached."));
            return tcs.Task;
        }

        internal static Task Fail() => Fail<object>();
    }
}

namespace Dropbox.Api.Check
{
    public class EchoArg
    {
        public EchoArg(string query = "") { Query = query; }

        public string Query { get; }
    }

    public class EchoResult
    {
        public EchoResult(string result = "") { Result = result; }

        public string Result { get; }
    }
}

namespace Dropbox.Api.Check.Routes
{
    public class CheckUserRoutes
    {
        internal CheckUserRoutes() { }

        public Task<EchoResult> UserAsync(EchoArg echoArg) => Unreachable.Fail<EchoResult>();

        public Task<EchoResult> UserAsync(string query = "") => UserAsync(new EchoArg(query));
    }
}

namespace Dropbox.Api.Auth.Routes
{
    public class AuthUserRoutes
    {
        internal AuthUserRoutes() { }

        public Task TokenRevokeAsync() => Unreachable.Fail();
    }
}

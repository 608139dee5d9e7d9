// Stand-in for the Facebook C# SDK's FacebookClient (not served as a package here): the Graph API
// cannot be reached from here, so every request fails with a WebException, as an unreachable
// service does. Only the members the suite calls: the client with its token and app credentials,
// and Get with and without parameters.
using System;
using System.Net;

namespace Facebook
{
    public class FacebookClient
    {
        public FacebookClient() { }

        public FacebookClient(string accessToken)
        {
            if (string.IsNullOrWhiteSpace(accessToken)) throw new ArgumentNullException(nameof(accessToken));
            AccessToken = accessToken;
        }

        public string AccessToken { get; set; }

        public string AppId { get; set; }

        public string AppSecret { get; set; }

        /// <summary>Reads a Graph API path; parameters is an object whose properties are the query.</summary>
        public object Get(string path, object parameters)
        {
            if (string.IsNullOrWhiteSpace(path)) throw new ArgumentNullException(nameof(path));
            throw new WebException("The Facebook Graph API cannot be reached.", WebExceptionStatus.ConnectFailure);
        }

        public T Get<T>(string path) => (T)Get(path, null);
    }
}

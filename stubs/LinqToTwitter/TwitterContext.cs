// Stands in for LINQ to Twitter (LinqToTwitter), which the package registry does not serve. The
// Twitter API can't be reached from here, so application-only authorisation fails with the reason,
// as it does when Twitter refuses, and a query of users finds none.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace LinqToTwitter
{
    public interface ICredentialStore
    {
        string ConsumerKey { get; set; }
        string ConsumerSecret { get; set; }
    }

    public class InMemoryCredentialStore : ICredentialStore
    {
        public string ConsumerKey { get; set; }
        public string ConsumerSecret { get; set; }
    }

    public interface IAuthorizer
    {
        ICredentialStore CredentialStore { get; set; }
        Task AuthorizeAsync();
    }

    public class ApplicationOnlyAuthorizer : IAuthorizer
    {
        public ICredentialStore CredentialStore { get; set; }

        public Task AuthorizeAsync()
        {
            if (string.IsNullOrWhiteSpace(CredentialStore?.ConsumerKey) || string.IsNullOrWhiteSpace(CredentialStore?.ConsumerSecret))
                return Task.FromException(new InvalidOperationException("The consumer key and secret are required to authorise with Twitter."));
            return Task.FromException(new InvalidOperationException("Twitter could not be reached to authorise the application."));
        }
    }

    public enum UserType
    {
        Show,
        Lookup,
        Search,
        Contributees,
        Contributors,
        BannerSizes,
        Screenname
    }

    public class User
    {
        public UserType Type { get; set; }
        public string ScreenName { get; set; }
        public string UserID { get; set; }
        public string Name { get; set; }
    }

    public class TwitterContext : IDisposable
    {
        public TwitterContext(IAuthorizer authorizer)
        {
            Authorizer = authorizer;
        }

        public IAuthorizer Authorizer { get; }

        /// <summary>The users a query finds: none, as Twitter can't be reached.</summary>
        public IQueryable<User> User => new List<User>().AsQueryable();

        public void Dispose()
        {
        }
    }

    public static class TwitterExtensions
    {
        public static Task<T> FirstOrDefaultAsync<T>(this IQueryable<T> query) => Task.FromResult(query.FirstOrDefault());
    }
}

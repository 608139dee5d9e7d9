// Stand-in for the Dropbox .NET SDK's Dropbox.Api.Users types (not served as a package here): the
// current account, which only the unreachable service could return.
using System.Threading.Tasks;
using Dropbox.Api.Common;

namespace Dropbox.Api.Users
{
    public class Name
    {
        public Name(string displayName) { DisplayName = displayName; }

        public string DisplayName { get; }
    }

    public class FullAccount
    {
        public FullAccount(string accountId, Name name, string email, RootInfo rootInfo)
        {
            AccountId = accountId;
            Name = name;
            Email = email;
            RootInfo = rootInfo;
        }

        public string AccountId { get; }

        public Name Name { get; }

        public string Email { get; }

        public RootInfo RootInfo { get; }
    }
}

namespace Dropbox.Api.Users.Routes
{
    public class UsersUserRoutes
    {
        internal UsersUserRoutes() { }

        public Task<FullAccount> GetCurrentAccountAsync() => Unreachable.Fail<FullAccount>();
    }
}

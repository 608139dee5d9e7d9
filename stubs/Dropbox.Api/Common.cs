// Stand-in for the Dropbox .NET SDK's Dropbox.Api.Common types (not served as a package here):
// the path roots a client can be pointed at and the account's root information.
namespace Dropbox.Api.Common
{
    public class PathRoot
    {
        protected PathRoot() { }

        /// <summary>Paths resolve against the namespace with this id (e.g. a team's root).</summary>
        public sealed class NamespaceId : PathRoot
        {
            public NamespaceId(string value) { Value = value; }

            public string Value { get; }
        }
    }

    public class RootInfo
    {
        public RootInfo(string rootNamespaceId, string homeNamespaceId)
        {
            RootNamespaceId = rootNamespaceId;
            HomeNamespaceId = homeNamespaceId;
        }

        public string RootNamespaceId { get; }

        public string HomeNamespaceId { get; }
    }
}

// Stands in for the hosting side of ASP.NET SignalR 2 (Microsoft.AspNet.SignalR.Core), which the
// package registry does not serve: the dependency resolver (holding the JSON serialiser SignalR
// uses, which a program may replace), the host configuration, and MapSignalR, which adds the hubs to
// an OWIN app. No SignalR transport runs here, so the hubs' endpoint answers each request to its
// path with 503 (service unavailable).
using System;
using System.Collections.Concurrent;
using System.Net;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR;
using Newtonsoft.Json;

namespace Microsoft.AspNet.SignalR
{
    public interface IDependencyResolver
    {
        object GetService(Type serviceType);
        void Register(Type serviceType, Func<object> activator);
    }

    public class DefaultDependencyResolver : IDependencyResolver
    {
        private readonly ConcurrentDictionary<Type, Func<object>> _activators = new ConcurrentDictionary<Type, Func<object>>();

        public DefaultDependencyResolver()
        {
            var serializer = JsonSerializer.Create(new JsonSerializerSettings());
            Register(typeof(JsonSerializer), () => serializer);
        }

        public object GetService(Type serviceType) => _activators.TryGetValue(serviceType, out var activator) ? activator() : null;

        public void Register(Type serviceType, Func<object> activator) => _activators[serviceType] = activator;
    }

    public interface IConfigurationManager
    {
        int? MaxIncomingWebSocketMessageSize { get; set; }
    }

    public class DefaultConfigurationManager : IConfigurationManager
    {
        public int? MaxIncomingWebSocketMessageSize { get; set; } = 64 * 1024;
    }

    public class HubConfiguration
    {
        public IDependencyResolver Resolver { get; set; } = GlobalHost.DependencyResolver;
        public bool EnableDetailedErrors { get; set; }
    }

    public static partial class GlobalHost
    {
        public static IDependencyResolver DependencyResolver { get; set; } = new DefaultDependencyResolver();
        public static IConfigurationManager Configuration { get; } = new DefaultConfigurationManager();
    }

    internal class HubEndpointHandler : DelegatingHandler
    {
        private readonly string _path;

        public HubEndpointHandler(string path)
        {
            _path = "/" + (path ?? "").Trim('/');
        }

        protected override Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
        {
            var requestPath = request.RequestUri.AbsolutePath;
            if (_path != "/" && !requestPath.StartsWith(_path, StringComparison.OrdinalIgnoreCase))
                return base.SendAsync(request, cancellationToken);
            return Task.FromResult(new HttpResponseMessage(HttpStatusCode.ServiceUnavailable) { RequestMessage = request });
        }
    }
}

namespace Owin
{
    public static class OwinExtensions
    {
        public static IAppBuilder MapSignalR(this IAppBuilder builder, string path, HubConfiguration configuration)
        {
            return builder.Use(new HubEndpointHandler(path));
        }
    }
}

// Stands in for the server side of ASP.NET SignalR 2 (Microsoft.AspNet.SignalR.Core), which the
// package registry does not serve (a package it needs is missing). The media engine host's hubs
// derive from Hub and send to their clients' groups through GlobalHost.ConnectionManager. With no
// OWIN host here no client connects, so a group holds the connections added to it and a message
// sent to a group reaches the clients registered for those connections: none, until one registers.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Dynamic;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading.Tasks;
using Microsoft.AspNet.SignalR.Hubs;

namespace Microsoft.AspNet.SignalR.Hubs
{
    public interface IHub : IDisposable
    {
        HubCallerContext Context { get; set; }
        IGroupManager Groups { get; set; }
    }

    public class HubCallerContext
    {
        public HubCallerContext(string connectionId)
        {
            ConnectionId = connectionId;
        }

        public string ConnectionId { get; }
    }

    public interface IHubConnectionContext<out T>
    {
        T All { get; }
        T Client(string connectionId);
        T Group(string groupName, params string[] excludeConnectionIds);
    }

    public interface IHubCallerConnectionContext<out T> : IHubConnectionContext<T>
    {
        T Caller { get; }
    }
}

namespace Microsoft.AspNet.SignalR
{
    public interface IGroupManager
    {
        Task Add(string connectionId, string groupName);
        Task Remove(string connectionId, string groupName);
    }

    public interface IHubContext
    {
        IHubConnectionContext<dynamic> Clients { get; }
        IGroupManager Groups { get; }
    }

    public interface IHubContext<T>
    {
        IHubConnectionContext<T> Clients { get; }
        IGroupManager Groups { get; }
    }

    public interface IConnectionManager
    {
        IHubContext GetHubContext<THub>() where THub : IHub;
        IHubContext<TClient> GetHubContext<THub, TClient>() where THub : IHub;
    }

    public static partial class GlobalHost
    {
        public static IConnectionManager ConnectionManager { get; } = new ConnectionManager();
    }

    public abstract class Hub : IHub
    {
        public HubCallerContext Context { get; set; }
        public IGroupManager Groups { get; set; }

        public virtual Task OnConnected() => Task.FromResult(0);
        public virtual Task OnDisconnected(bool stopCalled) => Task.FromResult(0);
        public virtual Task OnReconnected() => Task.FromResult(0);

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }

    public abstract class Hub<T> : Hub where T : class
    {
        public IHubCallerConnectionContext<T> Clients { get; set; }
    }

    /// <summary>
    /// One set of groups and connected clients per hub type. A client is the object that receives
    /// the calls sent to its connection.
    /// </summary>
    public class ConnectionManager : IConnectionManager
    {
        private readonly ConcurrentDictionary<Type, HubConnections> _hubs = new ConcurrentDictionary<Type, HubConnections>();

        internal HubConnections For(Type hubType) => _hubs.GetOrAdd(hubType, t => new HubConnections());

        public IHubContext GetHubContext<THub>() where THub : IHub => new HubContext(For(typeof(THub)));

        public IHubContext<TClient> GetHubContext<THub, TClient>() where THub : IHub => new HubContext<TClient>(For(typeof(THub)));

        /// <summary>Registers the object that receives the calls sent to a connection.</summary>
        public void RegisterClient<THub>(string connectionId, object client) where THub : IHub => For(typeof(THub)).Clients[connectionId] = client;

        public void UnregisterClient<THub>(string connectionId) where THub : IHub
        {
            var hub = For(typeof(THub));
            hub.Clients.TryRemove(connectionId, out _);
            foreach (var members in hub.Groups.Values)
                lock (members) members.Remove(connectionId);
        }
    }

    internal class HubConnections : IGroupManager
    {
        internal readonly ConcurrentDictionary<string, object> Clients = new ConcurrentDictionary<string, object>();
        internal readonly ConcurrentDictionary<string, HashSet<string>> Groups = new ConcurrentDictionary<string, HashSet<string>>();

        public Task Add(string connectionId, string groupName)
        {
            var members = Groups.GetOrAdd(groupName, g => new HashSet<string>());
            lock (members) members.Add(connectionId);
            return Task.FromResult(0);
        }

        public Task Remove(string connectionId, string groupName)
        {
            if (Groups.TryGetValue(groupName, out var members))
                lock (members) members.Remove(connectionId);
            return Task.FromResult(0);
        }

        internal IEnumerable<object> Receivers(IEnumerable<string> connectionIds, IEnumerable<string> excluded)
        {
            var skip = new HashSet<string>(excluded ?? Enumerable.Empty<string>());
            foreach (var id in connectionIds.ToList())
                if (!skip.Contains(id) && Clients.TryGetValue(id, out var client))
                    yield return client;
        }

        internal IEnumerable<string> Members(string groupName)
        {
            if (!Groups.TryGetValue(groupName, out var members)) return Enumerable.Empty<string>();
            lock (members) return members.ToList();
        }

        /// <summary>Calls the named method on each receiver that has it.</summary>
        internal static void Send(IEnumerable<object> receivers, string method, object[] args)
        {
            foreach (var receiver in receivers)
            {
                var target = receiver.GetType().GetMethod(method, BindingFlags.Public | BindingFlags.Instance);
                target?.Invoke(receiver, args);
            }
        }
    }

    internal class HubContext : IHubContext, IHubConnectionContext<object>
    {
        private readonly HubConnections _hub;

        internal HubContext(HubConnections hub) { _hub = hub; }

        public IHubConnectionContext<dynamic> Clients => this;
        public IGroupManager Groups => _hub;

        public object All => new Sender(_hub, () => _hub.Receivers(_hub.Clients.Keys, null));
        public object Client(string connectionId) => new Sender(_hub, () => _hub.Receivers(new[] { connectionId }, null));
        public object Group(string groupName, params string[] excludeConnectionIds) => new Sender(_hub, () => _hub.Receivers(_hub.Members(groupName), excludeConnectionIds));

        private class Sender : DynamicObject
        {
            private readonly HubConnections _hub;
            private readonly Func<IEnumerable<object>> _receivers;

            public Sender(HubConnections hub, Func<IEnumerable<object>> receivers)
            {
                _hub = hub;
                _receivers = receivers;
            }

            public override bool TryInvokeMember(InvokeMemberBinder binder, object[] args, out object result)
            {
                HubConnections.Send(_receivers(), binder.Name, args);
                result = Task.FromResult(0);
                return true;
            }
        }
    }

    internal class HubContext<T> : IHubContext<T>, IHubConnectionContext<T>
    {
        private readonly HubConnections _hub;

        internal HubContext(HubConnections hub) { _hub = hub; }

        public IHubConnectionContext<T> Clients => this;
        public IGroupManager Groups => _hub;

        public T All => Sender.Create(() => _hub.Receivers(_hub.Clients.Keys, null));
        public T Client(string connectionId) => Sender.Create(() => _hub.Receivers(new[] { connectionId }, null));
        public T Group(string groupName, params string[] excludeConnectionIds) => Sender.Create(() => _hub.Receivers(_hub.Members(groupName), excludeConnectionIds));

        /// <summary>Implements the client interface T by passing each call on to the receivers.</summary>
        private class Sender : RealProxy
        {
            private readonly Func<IEnumerable<object>> _receivers;

            private Sender(Func<IEnumerable<object>> receivers) : base(typeof(T))
            {
                _receivers = receivers;
            }

            public static T Create(Func<IEnumerable<object>> receivers) => (T)new Sender(receivers).GetTransparentProxy();

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                HubConnections.Send(_receivers(), call.MethodName, call.Args);
                var returnType = ((MethodInfo)call.MethodBase).ReturnType;
                object result = typeof(Task).IsAssignableFrom(returnType) ? Task.FromResult(0) : null;
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}

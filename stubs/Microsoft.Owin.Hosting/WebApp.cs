// Stands in for Katana's self host (Microsoft.Owin.Hosting with Microsoft.Owin.Host.HttpListener),
// which the package registry does not serve. WebApp.Start runs the start-up class's Configuration
// on an app builder and listens on the url with HttpListener: each request goes through the
// handlers the start-up added (DelegatingHandlers in order, ending at the first other handler,
// such as Web API's HttpServer); a request that no handler ends gets 404. Disposing the result
// stops listening.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using Owin;

namespace Microsoft.Owin.Hosting
{
    public static class WebApp
    {
        public static IDisposable Start<TStartup>(string url)
        {
            var startup = Activator.CreateInstance(typeof(TStartup));
            var configure = typeof(TStartup).GetMethod("Configuration", new[] { typeof(IAppBuilder) })
                ?? throw new MissingMethodException(typeof(TStartup).FullName, "Configuration");
            return Start(url, app => configure.Invoke(startup, new object[] { app }));
        }

        public static IDisposable Start(string url, Action<IAppBuilder> startup)
        {
            var app = new AppBuilder();
            startup(app);
            var host = new ListenerHost(url, app.BuildHandler());
            host.Start();
            return host;
        }
    }

    internal class AppBuilder : IAppBuilder
    {
        private readonly List<object> _middleware = new List<object>();

        public IDictionary<string, object> Properties { get; } = new Dictionary<string, object>();

        public IAppBuilder Use(object middleware, params object[] args)
        {
            _middleware.Add(middleware);
            return this;
        }

        public object Build(Type returnType) => BuildHandler();

        public IAppBuilder New() => new AppBuilder();

        internal HttpMessageHandler BuildHandler()
        {
            HttpMessageHandler inner = new NotFoundHandler();
            foreach (var handler in _middleware.OfType<HttpMessageHandler>().Reverse())
            {
                if (handler is DelegatingHandler delegating)
                {
                    delegating.InnerHandler = inner;
                    inner = delegating;
                }
                else
                {
                    inner = handler;
                }
            }
            return inner;
        }
    }

    internal class NotFoundHandler : HttpMessageHandler
    {
        protected override Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
            => Task.FromResult(new HttpResponseMessage(HttpStatusCode.NotFound) { RequestMessage = request });
    }

    internal class ListenerHost : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly HttpMessageInvoker _invoker;
        private readonly CancellationTokenSource _stop = new CancellationTokenSource();

        public ListenerHost(string url, HttpMessageHandler handler)
        {
            _listener.Prefixes.Add(url.EndsWith("/") ? url : url + "/");
            _invoker = new HttpMessageInvoker(handler, false);
        }

        public void Start()
        {
            _listener.Start();
            Task.Run(ListenAsync);
        }

        private async Task ListenAsync()
        {
            while (!_stop.IsCancellationRequested)
            {
                HttpListenerContext context;
                try
                {
                    context = await _listener.GetContextAsync();
                }
                catch (Exception)
                {
                    return;
                }
                _ = Task.Run(() => ServeAsync(context));
            }
        }

        private async Task ServeAsync(HttpListenerContext context)
        {
            try
            {
                var request = new HttpRequestMessage(new HttpMethod(context.Request.HttpMethod), context.Request.Url);
                var body = new MemoryStream();
                await context.Request.InputStream.CopyToAsync(body);
                body.Position = 0;
                request.Content = new StreamContent(body);
                foreach (string name in context.Request.Headers)
                {
                    var values = context.Request.Headers.GetValues(name);
                    if (!request.Headers.TryAddWithoutValidation(name, values))
                        request.Content.Headers.TryAddWithoutValidation(name, values);
                }

                using (var response = await _invoker.SendAsync(request, _stop.Token))
                {
                    context.Response.StatusCode = (int)response.StatusCode;
                    foreach (var header in response.Headers)
                        context.Response.Headers.Add(header.Key, string.Join(",", header.Value));
                    if (response.Content != null)
                    {
                        foreach (var header in response.Content.Headers)
                        {
                            if (header.Key.Equals("Content-Length", StringComparison.OrdinalIgnoreCase)) continue;
                            if (header.Key.Equals("Content-Type", StringComparison.OrdinalIgnoreCase))
                                context.Response.ContentType = string.Join(",", header.Value);
                            else
                                context.Response.Headers.Add(header.Key, string.Join(",", header.Value));
                        }
                        var bytes = await response.Content.ReadAsByteArrayAsync();
                        context.Response.ContentLength64 = bytes.Length;
                        await context.Response.OutputStream.WriteAsync(bytes, 0, bytes.Length);
                    }
                }
            }
            catch (Exception)
            {
                context.Response.StatusCode = (int)HttpStatusCode.InternalServerError;
            }
            finally
            {
                context.Response.Close();
            }
        }

        public void Dispose()
        {
            _stop.Cancel();
            _listener.Close();
            _invoker.Dispose();
        }
    }
}

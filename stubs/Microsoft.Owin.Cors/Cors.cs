// Stands in for Katana's CORS middleware (Microsoft.Owin.Cors), which the package registry does not
// serve: UseCors adds a handler that answers cross-origin requests from the origins allowed (any
// origin with AllowAll) with the Access-Control headers, and pre-flight OPTIONS requests itself.
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Owin.Cors;

namespace Microsoft.Owin.Cors
{
    public class CorsOptions
    {
        public static CorsOptions AllowAll { get; } = new CorsOptions { AllowAnyOrigin = true };

        public bool AllowAnyOrigin { get; set; }
    }

    public class CorsHandler : DelegatingHandler
    {
        public CorsHandler(CorsOptions options)
        {
            Options = options;
        }

        public CorsOptions Options { get; }

        protected override async Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
        {
            var origin = request.Headers.TryGetValues("Origin", out var values) ? values.FirstOrDefault() : null;
            if (origin == null || !Options.AllowAnyOrigin) return await base.SendAsync(request, cancellationToken);

            var response = request.Method == HttpMethod.Options
                ? new HttpResponseMessage(HttpStatusCode.OK)
                : await base.SendAsync(request, cancellationToken);
            response.Headers.TryAddWithoutValidation("Access-Control-Allow-Origin", origin);
            if (request.Method == HttpMethod.Options)
            {
                if (request.Headers.TryGetValues("Access-Control-Request-Method", out var methods))
                    response.Headers.TryAddWithoutValidation("Access-Control-Allow-Methods", methods);
                if (request.Headers.TryGetValues("Access-Control-Request-Headers", out var headers))
                    response.Headers.TryAddWithoutValidation("Access-Control-Allow-Headers", headers);
            }
            return response;
        }
    }
}

namespace Owin
{
    public static class CorsExtensions
    {
        public static IAppBuilder UseCors(this IAppBuilder app, CorsOptions options)
        {
            return app.Use(new CorsHandler(options));
        }
    }
}

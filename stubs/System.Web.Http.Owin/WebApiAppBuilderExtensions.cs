// Stands in for ASP.NET Web API's OWIN adapter (System.Web.Http.Owin, package
// Microsoft.AspNet.WebApi.Owin), which the package registry does not serve as it needs Owin:
// UseWebApi hands the requests that reach it to Web API's own HttpServer for the configuration.
using System.Web.Http;

namespace Owin
{
    public static class WebApiAppBuilderExtensions
    {
        public static IAppBuilder UseWebApi(this IAppBuilder builder, HttpConfiguration configuration)
        {
            return builder.Use(new HttpServer(configuration));
        }
    }
}

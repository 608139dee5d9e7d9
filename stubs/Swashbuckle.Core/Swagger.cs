// Stands in for Swashbuckle for ASP.NET Web API (Swashbuckle.Core), which the package registry does
// not serve. EnableSwagger keeps the document's settings and maps swagger/docs/{apiVersion} to a
// Swagger 2.0 document of the API's actions as Web API's ApiExplorer describes them, with the API
// key scheme given; EnableSwaggerUi maps swagger/ui/index to a page that links the document.
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Web.Http;
using System.Web.Http.Description;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Swashbuckle.Application
{
    public static class HttpConfigurationExtensions
    {
        public static SwaggerEnabledConfiguration EnableSwagger(this HttpConfiguration httpConfig, Action<SwaggerDocsConfig> configure)
        {
            var config = new SwaggerDocsConfig();
            configure?.Invoke(config);
            httpConfig.Routes.MapHttpRoute("swagger_docs", "swagger/docs/{apiVersion}", null, null, new SwaggerDocsHandler(httpConfig, config));
            return new SwaggerEnabledConfiguration(httpConfig, config);
        }
    }

    public class SwaggerEnabledConfiguration
    {
        private readonly HttpConfiguration _httpConfig;
        private readonly SwaggerDocsConfig _docsConfig;

        internal SwaggerEnabledConfiguration(HttpConfiguration httpConfig, SwaggerDocsConfig docsConfig)
        {
            _httpConfig = httpConfig;
            _docsConfig = docsConfig;
        }

        public void EnableSwaggerUi(Action<SwaggerUiConfig> configure)
        {
            var config = new SwaggerUiConfig();
            configure?.Invoke(config);
            _httpConfig.Routes.MapHttpRoute("swagger_ui", "swagger/ui/index", null, null, new SwaggerUiHandler(_docsConfig.Version));
        }
    }

    public class SwaggerDocsConfig
    {
        internal string Version = "v1";
        internal string Title = "API";
        internal Func<HttpRequestMessage, string> RootUrlResolver = req => req.RequestUri.GetLeftPart(UriPartial.Authority);
        internal ApiKeySchemeBuilder ApiKeyScheme;
        internal bool Indent;

        public void SingleApiVersion(string version, string title)
        {
            Version = version;
            Title = title;
        }

        public void RootUrl(Func<HttpRequestMessage, string> rootUrlResolver) => RootUrlResolver = rootUrlResolver;

        public ApiKeySchemeBuilder ApiKey(string name) => ApiKeyScheme = new ApiKeySchemeBuilder(name);

        public void PrettyPrint() => Indent = true;

        public void DescribeAllEnumsAsStrings()
        {
        }

        /// <summary>The document has no summaries, so the comments file is not read.</summary>
        public void IncludeXmlComments(string filePath)
        {
        }
    }

    public class ApiKeySchemeBuilder
    {
        internal string Key;
        internal string ParameterName;
        internal string Location = "header";
        internal string Text;

        internal ApiKeySchemeBuilder(string key)
        {
            Key = key;
            ParameterName = key;
        }

        public ApiKeySchemeBuilder Description(string description) { Text = description; return this; }
        public ApiKeySchemeBuilder Name(string name) { ParameterName = name; return this; }
        public ApiKeySchemeBuilder In(string location) { Location = location; return this; }
    }

    public class SwaggerUiConfig
    {
        public void DisableValidator()
        {
        }

        public void EnableApiKeySupport(string name, string apiKeyIn)
        {
        }
    }

    internal class SwaggerDocsHandler : HttpMessageHandler
    {
        private readonly HttpConfiguration _httpConfig;
        private readonly SwaggerDocsConfig _config;

        public SwaggerDocsHandler(HttpConfiguration httpConfig, SwaggerDocsConfig config)
        {
            _httpConfig = httpConfig;
            _config = config;
        }

        protected override Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
        {
            var root = new Uri(_config.RootUrlResolver(request));
            var paths = new JObject();
            foreach (var group in _httpConfig.Services.GetApiExplorer().ApiDescriptions.GroupBy(d => "/" + d.RelativePath.Split('?')[0]))
            {
                var path = new JObject();
                foreach (var api in group)
                {
                    path[api.HttpMethod.Method.ToLowerInvariant()] = new JObject
                    {
                        ["tags"] = new JArray(api.ActionDescriptor.ControllerDescriptor.ControllerName),
                        ["operationId"] = api.ActionDescriptor.ControllerDescriptor.ControllerName + "_" + api.ActionDescriptor.ActionName,
                        ["parameters"] = new JArray(api.ParameterDescriptions.Select(p => new JObject
                        {
                            ["name"] = p.Name,
                            ["in"] = p.Source == ApiParameterSource.FromUri ? "query" : "body",
                            ["required"] = !p.ParameterDescriptor.IsOptional
                        })),
                        ["responses"] = new JObject { ["200"] = new JObject { ["description"] = "OK" } }
                    };
                }
                paths[group.Key] = path;
            }
            var doc = new JObject
            {
                ["swagger"] = "2.0",
                ["info"] = new JObject { ["version"] = _config.Version, ["title"] = _config.Title },
                ["host"] = root.Authority,
                ["basePath"] = root.AbsolutePath,
                ["schemes"] = new JArray(root.Scheme),
                ["paths"] = paths
            };
            if (_config.ApiKeyScheme != null)
            {
                doc["securityDefinitions"] = new JObject
                {
                    [_config.ApiKeyScheme.Key] = new JObject
                    {
                        ["type"] = "apiKey",
                        ["description"] = _config.ApiKeyScheme.Text,
                        ["name"] = _config.ApiKeyScheme.ParameterName,
                        ["in"] = _config.ApiKeyScheme.Location
                    }
                };
            }
            var json = doc.ToString(_config.Indent ? Formatting.Indented : Formatting.None);
            return Task.FromResult(new HttpResponseMessage(HttpStatusCode.OK) { Content = new StringContent(json, Encoding.UTF8, "application/json") });
        }
    }

    internal class SwaggerUiHandler : HttpMessageHandler
    {
        private readonly string _version;

        public SwaggerUiHandler(string version)
        {
            _version = version;
        }

        protected override Task<HttpResponseMessage> SendAsync(HttpRequestMessage request, CancellationToken cancellationToken)
        {
            var page = $"<!DOCTYPE html><html><body><p><a href=\"../docs/{WebUtility.HtmlEncode(_version)}\">API document</a></p></body></html>";
            return Task.FromResult(new HttpResponseMessage(HttpStatusCode.OK) { Content = new StringContent(page, Encoding.UTF8, "text/html") });
        }
    }
}

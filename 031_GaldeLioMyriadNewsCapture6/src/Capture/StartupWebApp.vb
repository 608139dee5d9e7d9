' OWIN startup that builds the HTTP pipeline: it adjusts SignalR's JSON serializer, maps Web API
' routes, publishes Swagger documentation with an X-API-Key header scheme, then adds CORS and
' SignalR. Middleware runs in the order it is registered, so CORS is added after Web API and sits
' in front of SignalR.
Imports Microsoft.AspNet.SignalR
Imports Newtonsoft.Json
Imports Owin
Imports System.IO
Imports System.Reflection
Imports System.Web.Http
Imports Swashbuckle.Application

Namespace Capture
    Class StartupWebApp

        Public Sub Configuration(app As IAppBuilder)

            ' For more information on how to configure your application, visit https://go.microsoft.com/fwlink/?LinkID=316888
            Dim serialiser = DirectCast(GlobalHost.DependencyResolver.GetService(GetType(JsonSerializer)), JsonSerializer)
            ' With TypeNameHandling.None, SignalR messages neither write nor honour embedded .NET
            ' type names.
            serialiser.TypeNameHandling = TypeNameHandling.None
            ' Registers the adjusted instance again, so later resolutions get this serializer.
            GlobalHost.DependencyResolver.Register(GetType(JsonSerializer), Function() serialiser)

            Dim config = New HttpConfiguration()
            ' The action is part of the path, so a call looks like api/NewsCapture/StartSource
            ' rather than being chosen by HTTP verb alone.
            config.Routes.MapHttpRoute(name:="BrMyriadNewsCapture6Api", routeTemplate:="api/{controller}/{Action}")

            config _
                .EnableSwagger(Sub(c)
                                   c.SingleApiVersion("v6", "Myriad News Capture v6 by GaldeLio")
                                   ' Scheme, host and port, plus the virtual root without a
                                   ' trailing slash, so Swagger links work under a virtual
                                   ' directory.
                                   c.RootUrl(Function(req) req.RequestUri.GetLeftPart(UriPartial.Authority) & req.GetRequestContext().VirtualPathRoot.TrimEnd("/"))

                                   ' Declares the same header that the Swagger UI below sends.
                                   c _
                                   .ApiKey("X-API-Key") _
                                   .Description("API Key for accessing secure APIs") _
                                   .Name("X-API-Key") _
                                   .In("header")
                                   c.PrettyPrint()
                                   c.DescribeAllEnumsAsStrings()
                                   Dim baseDir = AppDomain.CurrentDomain.BaseDirectory
                                   ' The XML documentation file must sit beside the executable
                                   ' under the assembly's name, so the triple-slash summaries
                                   ' appear in Swagger.
                                   Dim fileName = Assembly.GetExecutingAssembly().GetName().Name & ".XML"
                                   Dim comments = Path.Combine(baseDir, fileName)
                                   c.IncludeXmlComments(comments)

                               End Sub) _
                               .EnableSwaggerUi(Sub(c)
                                                    c.DisableValidator()
                                                    c.EnableApiKeySupport("X-API-Key", "header")
                                                End Sub)

            app.UseWebApi(config)

            app.UseCors(Microsoft.Owin.Cors.CorsOptions.AllowAll)
            app.MapSignalR("", New HubConfiguration)
            ' Setting this to Nothing removes SignalR's size limit on incoming WebSocket messages.
            GlobalHost.Configuration.MaxIncomingWebSocketMessageSize = Nothing

        End Sub

    End Class
End Namespace

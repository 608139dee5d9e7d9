Imports System.Net.Http
Imports System.Threading.Tasks
Imports System.Xml.Linq

''' <summary>
''' The Norwegian weather service's text forecasts: the land areas it writes forecasts for, which a
''' station picks its area from. The service asks each caller to name itself (here, the station's
''' e-mail address).
''' </summary>
Public Class YRNoWeatherProvider

    ''' <summary>
    ''' The service's overview of land areas; its address by default.
    ''' </summary>
    Public Shared Property LandOverviewUrl As String = "https://api.met.no/weatherapi/textforecast/2.0/landoverview"

    ''' <summary>
    ''' The names of the areas in the service's land overview, each once.
    ''' </summary>
    Public Shared Async Function GetLandsAsync(siteName As String) As Task(Of List(Of String))
        Using request As New HttpRequestMessage(HttpMethod.Get, LandOverviewUrl)
            request.Headers.TryAddWithoutValidation("User-Agent", siteName)
            Using response = Await WebUtilitiesShared.SharedHttpClient.SendAsync(request)
                response.EnsureSuccessStatusCode()
                Dim document = XDocument.Parse(Await response.Content.ReadAsStringAsync())
                Return document.Descendants().
                    Where(Function(e) e.Name.LocalName = "area" OrElse e.Name.LocalName = "location").
                    Select(Function(e) CStr(e.Attribute("name"))).
                    Where(Function(n) Not String.IsNullOrWhiteSpace(n)).
                    Distinct().ToList()
            End Using
        End Using
    End Function

End Class

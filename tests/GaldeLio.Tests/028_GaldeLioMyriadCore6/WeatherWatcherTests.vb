Imports GaldeLio.MyriadCore6.SmartInfo
Imports Xunit

Public Class WeatherWatcherTests

    <Fact>
    Public Sub ExportFormat_IsXmlOnceTokensAreFilled()
        Dim format As String = WeatherWatcher.GetExportFormat()
        Assert.Contains("[DAILY LOOP COUNT=5]", format)

        ' One day filled in as the exporter does: the loop and template markers go, the tokens take
        ' values; the prediction sits in CDATA, so "<" and "&" in it stay text.
        Dim filled As String = format.Replace("[DOWNLOADED DATETIME]", "2024-01-01T06:00:00").
            Replace("[DAILY LOOP COUNT=5]", "").Replace("[/DAILY LOOP]", "").
            Replace("[TEMPLATE]", "").Replace("[/TEMPLATE]", "").
            Replace("[DAILY DAY]", "Monday").Replace("[DAILY PREDICTION DAY]", "Sun & showers, <5mm")
        Dim doc As XDocument = XDocument.Parse(filled)
        Dim day As XElement = doc.Root.Element("days").Element("day")
        Assert.Equal("Monday", day.Attribute("name").Value)
        Assert.Equal("Sun & showers, <5mm", day.Value)
    End Sub

End Class

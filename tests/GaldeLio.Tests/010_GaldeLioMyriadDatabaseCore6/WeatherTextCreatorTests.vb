Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The spoken weather sentences that WeatherTextCreator builds from a forecast's readings.
    ''' </summary>
    Public Class WeatherTextCreatorTests

        <Fact>
        Public Sub BritishForecastFromMetricReadings()
            Dim creator As New WeatherTextCreator

            Assert.Equal("Lows of 4°C.  Highs of 12°C.  Feeling like 2°C.  ", creator.GetTemperature(4.2F, 11.6F, 2.0F))
            Assert.Equal("Gentle breeze of 8mph, from the north east.  ", creator.GetWind(45, 3.6F, Nothing))
            Assert.Equal("Visibility of 3 miles.  ", creator.GetVisibility(5000))
            Assert.Equal("Visibility of 800 metres.  ", creator.GetVisibility(800))
            Assert.Equal("Humidity of around 72%.  ", creator.GetHumidity(71.6F))
            Assert.Equal("Likelihood of rain: 40%.  ", creator.GetRainProbability(40, 0))
            Assert.Null(creator.GetTemperature(Nothing, Nothing, Nothing))
        End Sub

        <Fact>
        Public Sub SourceUnitsNamedByTheFeedAreConvertedToTheStationsUnits()
            Dim creator As New WeatherTextCreator With {.WeatherUnits = StationSettings.WeatherUnitsEnum.Metric, .SentenceSeparator = "| "}
            creator.SetUnits(New Dictionary(Of String, String) From {{"feelsLikeTemperature", "degrees Fahrenheit"}, {"windSpeed10m", "miles per hour"}})

            Assert.Equal("Temperature feeling like 10°C.  ", creator.GetTemperature(Nothing, Nothing, 50))
            Assert.Equal("Lows of 0°C.  | Highs of 10°C.  ", creator.GetTemperature(32, 50, Nothing))
            Assert.Equal("Moderate breeze of 24kph, from the north.  | Gusts of 48kph.  ", creator.GetWind(350, 15, 30))
            Assert.Equal("Visibility of 2 km.  ", creator.GetVisibility(2400))
        End Sub

        <Fact>
        Public Sub WindWithoutSpeedStillGivesDirection()
            Dim creator As New WeatherTextCreator With {.WeatherUnits = StationSettings.WeatherUnitsEnum.Imperial}

            Assert.Equal("Winds from the south west.  ", creator.GetWind(225, Nothing, Nothing))
            Assert.Equal("Calm of 0mph.  ", creator.GetWind(Nothing, 0.2F, Nothing))
            Assert.Equal("Visibility of 98 feet.  ", creator.GetVisibility(30))
        End Sub

    End Class

End Namespace

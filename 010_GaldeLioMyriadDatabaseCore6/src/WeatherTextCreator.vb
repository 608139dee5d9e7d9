' Turns raw weather readings into short English sentences for display, converting each value from
' the source units into the unit system chosen by WeatherUnits. Callers set the source units,
' either directly or by passing a key/value unit map to SetUnits, and set WeatherUnits before
' calling the Get methods, because every conversion reads these properties at call time. Each Get
' method collects sentence fragments that end in a full stop and two spaces, then joins them with
' SentenceSeparator. The helpers in the Conversions region do the unit arithmetic, number
' formatting, Beaufort naming and compass naming.
Imports GaldeLio.MyriadCore6

Public Class WeatherTextCreator

    ''' <summary>
    ''' Units that we need to convert
    ''' </summary>
    Public Property SourceTemperatureUnits As TemperatureUnitEnum = TemperatureUnitEnum.C

    Public Property SourceWindSpeedUnits As WindSpeedUnitEnum = WindSpeedUnitEnum.MetresPerSecond

    ''' <summary>
    ''' ConvertVisibility handles Meters and Feet here; any other value falls through to an empty
    ''' string.
    ''' </summary>
    Public Property SourceVisibilityUnits As VisibilityUnitEnum = VisibilityUnitEnum.Meters

    ''' <summary>
    ''' Required weather units
    ''' </summary>
    Public Property WeatherUnits As StationSettings.WeatherUnitsEnum = StationSettings.WeatherUnitsEnum.British

    ''' <summary>
    ''' Placed between fragments by every Get method that joins several; each fragment already ends
    ''' with two spaces, so the empty default still keeps sentences apart.
    ''' </summary>
    Public Property SentenceSeparator As String = ""

    Public Property Units As New Dictionary(Of String, String)

    Public Sub SetUnits(units As Dictionary(Of String, String))
        'units comes in, e.g., windSpeed: "metres per second", metersdegrees Celsius

        Dim temperatureUnits = (From kvp In units Where kvp.Key.IndexOf("temp", StringComparison.InvariantCultureIgnoreCase) >= 0 Select kvp.Value).FirstOrDefault
        ' The query above takes the first entry, in dictionary enumeration order, whose key
        ' contains "temp" in any letter case. A value other than the two recognised strings leaves
        ' SourceTemperatureUnits as it was.
        If temperatureUnits IsNot Nothing Then
            Select Case temperatureUnits
                Case "degrees Celsius"
                    SourceTemperatureUnits = TemperatureUnitEnum.C
                Case "degrees Fahrenheit"
                    SourceTemperatureUnits = TemperatureUnitEnum.F
            End Select
        End If

        Dim windSpeedUnit = (From kvp In units Where kvp.Key.IndexOf("windSpeed", StringComparison.InvariantCultureIgnoreCase) >= 0 Select kvp.Value).FirstOrDefault
        ' Only the two listed strings are mapped, so KilometresPerHour can be set only through the
        ' property itself; any other value keeps the current setting.
        If windSpeedUnit IsNot Nothing Then
            Select Case windSpeedUnit
                Case "metres per second"
                    Me.SourceWindSpeedUnits = WindSpeedUnitEnum.MetresPerSecond
                Case "miles per hour"
                    Me.SourceWindSpeedUnits = WindSpeedUnitEnum.MilesPerHour
            End Select
        End If

        Dim visibilityUnit = (From kvp In units Where kvp.Key.IndexOf("visibility", StringComparison.InvariantCultureIgnoreCase) >= 0 Select kvp.Value).FirstOrDefault
        ' "metres" is the only value recognised, so SourceVisibilityUnits becomes Feet only when
        ' assigned directly.
        If visibilityUnit IsNot Nothing Then
            Select Case visibilityUnit
                Case "metres"
                    SourceVisibilityUnits = VisibilityUnitEnum.Meters
            End Select
        End If
    End Sub

    Public Function GetTemperature(min As Nullable(Of Single), max As Nullable(Of Single), feelsLike As Nullable(Of Single)) As String
        ' Nothing is returned only when all three readings are absent.
        If min Is Nothing AndAlso max Is Nothing AndAlso feelsLike Is Nothing Then
            Return Nothing
        End If
        Dim tempDescriptions As New List(Of String)(4)

        If min IsNot Nothing Then
            ' Nothing passed as the Int32 decimalPlaces is 0, so temperatures print as whole
            ' numbers: 12.6 with a Celsius source under British units gives "13°C".
            tempDescriptions.Add($"Lows of {ConvertTemperature(min, Nothing)}.  ")
        End If

        If max IsNot Nothing Then
            tempDescriptions.Add($"Highs of {ConvertTemperature(max, Nothing)}.  ")
        End If

        If feelsLike IsNot Nothing Then
            ' With no min or max, feels-like is the only reading and gets its own full sentence.
            If min Is Nothing AndAlso max Is Nothing Then
                tempDescriptions.Add($"Temperature feeling like {ConvertTemperature(feelsLike, Nothing)}.  ")
            ElseIf (min IsNot Nothing AndAlso feelsLike <> min) OrElse (max IsNot Nothing AndAlso feelsLike <> max) Then
                tempDescriptions.Add($"Feeling like {ConvertTemperature(feelsLike, Nothing)}.  ")
            End If
        End If

        Return Join(tempDescriptions.ToArray, SentenceSeparator)
    End Function

    Public Function GetHumidity(value As Nullable(Of Single)) As String
        ' "F0" rounds to a whole number, so 64.7 gives "Humidity of around 65%.  ".
        If value IsNot Nothing Then Return $"Humidity of around {value.Value.ToString("F0")}%.  "
        Return Nothing
    End Function

    Public Function GetWind(anglefromNorth As Nullable(Of Single), speed As Nullable(Of Single), gustSpeed As Nullable(Of Single)) As String
        Dim windDescriptions As New List(Of String)
        If speed IsNot Nothing Then
            ' This mph value feeds only the Beaufort lookup; the speed shown in the text comes
            ' from ConvertWindSpeed in the WeatherUnits system.
            Dim windSpeedInMph As Single
            If SourceWindSpeedUnits = WindSpeedUnitEnum.MetresPerSecond Then
                windSpeedInMph = Me.ConvertMetresPerSecondToMph(speed)
            ElseIf SourceWindSpeedUnits = WindSpeedUnitEnum.MilesPerHour Then
                windSpeedInMph = speed
            End If
            ' Rounding happens before the lookup. Under a metres-per-second source, 5 m/s is 11.18
            ' mph, which rounds to 11 and gives "Gentle breeze". A reading of 12.6 mph rounds to
            ' 13 and gives "Moderate breeze".
            windSpeedInMph = Math.Round(windSpeedInMph)
            ' With 5 m/s, British units and no direction, this becomes "Gentle breeze of 11mph",
            ' and the full stop is added below.
            windDescriptions.Add($"{GetBeaufortDescription(windSpeedInMph)} of {ConvertWindSpeed(speed, Nothing)}")
        End If
        If anglefromNorth IsNot Nothing Then
            If speed IsNot Nothing Then
                ' When speed is present, its fragment is always added first, so index 0 is the one
                ' to extend with the direction.
                windDescriptions(0) &= $", from the {DirectionNameFromAngle(anglefromNorth)}.  "
            Else
                windDescriptions.Add($"Winds from the {DirectionNameFromAngle(anglefromNorth)}.  ")
            End If
        Else
            If speed IsNot Nothing Then
                ' Closes the speed sentence when no direction follows it.
                windDescriptions(0) &= ".  "
            End If
        End If
        If gustSpeed IsNot Nothing Then
            ' The gust is formatted with the same source and target units as the mean speed.
            windDescriptions.Add($"Gusts of {ConvertWindSpeed(gustSpeed.Value, Nothing)}.  ")
        End If
        Return Join(windDescriptions.ToArray, SentenceSeparator)
    End Function

    Public Function GetVisibility(value As Nullable(Of Single)) As String
        If value IsNot Nothing Then Return $"Visibility of {ConvertVisibility(value, Nothing)}.  "
        Return Nothing
    End Function

    Public Function GetRainProbability(rainProb As Nullable(Of Single), heavyRainProb As Nullable(Of Single)) As String
        Dim descriptions As New List(Of String)(2)
        ' A zero probability adds no sentence at all, so "0%" never appears.
        If rainProb IsNot Nothing AndAlso rainProb > 0 Then
            descriptions.Add($"Likelihood of rain: {rainProb.Value.ToString("F0")}%.  ")
        End If
        If heavyRainProb IsNot Nothing AndAlso heavyRainProb.Value.ToString > 0 Then
            descriptions.Add($"Likelihood of heavy rain: {heavyRainProb.Value.ToString("F0")}%.  ")
        End If
        Return Join(descriptions.ToArray, SentenceSeparator)
    End Function

    Public Function GetSnowProbability(snowProb As Nullable(Of Single), heavySnowProb As Nullable(Of Single)) As String
        Dim descriptions As New List(Of String)(2)
        ' The snow and heavy-snow sentences each appear only when their probability is above zero.
        If snowProb IsNot Nothing AndAlso snowProb > 0 Then
            descriptions.Add($"Likelihood of snow: {snowProb.Value.ToString("F0")}%.  ")
        End If
        If heavySnowProb IsNot Nothing AndAlso heavySnowProb > 0 Then
            descriptions.Add($"Likelihood of heavy snow: {heavySnowProb.Value.ToString("F0")}%.  ")
        End If
        Return Join(descriptions.ToArray, SentenceSeparator)
    End Function

#Region "Conversions"
    ''' <summary>
    ''' Plain unit factors: 1 mile is about 1609.34 m, 1 m/s is 3.6 km/h, and 20°C gives 68°F
    ''' through the Celsius-to-Fahrenheit formula below.
    ''' </summary>
    Public Function ConvertMetresToMiles(m As Single) As Single
        Return m * 0.000621371
    End Function

    Public Function ConvertMetresToKilometres(m As Single) As Single
        Return m / 1000.0F
    End Function

    Public Function ConvertMetresPerSecondToMph(ms As Single) As Single
        Return ms * 2.23694F
    End Function

    Public Function ConvertMetresPerSecondToKph(ms As Single) As Single
        Return ms * 3.6
    End Function

    Public Function ConvertMetresToFeet(m As Single) As Single
        Return m * 3.28084
    End Function

    Public Function ConvertFeetToMetres(feet As Single) As Single
        Return feet * 0.3048
    End Function

    Public Function ConvertKphToMph(kph As Single) As Single
        Return kph * 0.621371
    End Function

    Public Function ConvertMphToKph(mph As Single) As Single
        Return mph * 1.60934
    End Function

    Public Function ConvertCelsiusToFahrenheit(c As Single) As Single
        Return ((c * 9.0F) / 5.0F) + 32.0F
    End Function

    Public Function ConvertFahrenheitToCelsius(f As Single) As Single
        Return (f - 32.0F) * 5.0F / 9.0F
    End Function

    Public Function ConvertVisibility(value As Single, decimalPlaces As Int32) As String
        ' The source unit picks the branch and WeatherUnits picks the output unit. A combination
        ' that is not listed returns the empty string at the end.
        Select Case SourceVisibilityUnits
            Case VisibilityUnitEnum.Meters
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        ' Below about one mile, British output stays in metres. Above that it
                        ' switches to miles, always with 0 decimal places, so 5000 m gives "3
                        ' miles".
                        If value < 1609.34 Then
                            Return FormatNumber(value, decimalPlaces) & " metres"
                        Else
                            Return FormatNumber(ConvertMetresToMiles(value), 0) & " miles"
                        End If
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        ' Imperial output uses feet under 50 m and yards from 50 m up: 100 m is
                        ' 328.08 ft, or 109.36 yards, shown as "109 yards" at 0 places.
                        If value < 50 Then
                            Return FormatNumber(ConvertMetresToFeet(value), decimalPlaces) & " feet"
                        Else
                            Return FormatNumber(ConvertMetresToFeet(value) / 3.0F, decimalPlaces) & " yards"
                        End If
                    Case StationSettings.WeatherUnitsEnum.Metric
                        ' Metric output switches to kilometres at 1000 m, so 4200 m at 0 places
                        ' gives "4 km".
                        If value < 1000 Then
                            Return FormatNumber(value, decimalPlaces) & " metres"
                        Else
                            Return FormatNumber(value / 1000.0F, decimalPlaces) & " km"
                        End If
                End Select
            Case VisibilityUnitEnum.Feet
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        ' A feet source is first turned into metres so it can use the same
                        ' thresholds as the Meters branch.
                        Dim converted = ConvertFeetToMetres(value)
                        If converted < 1609.34 Then
                            Return FormatNumber(converted, decimalPlaces) & " metres"
                        Else
                            Return FormatNumber(ConvertMetresToMiles(converted), 0) & " miles"
                        End If
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(value, decimalPlaces) & " feet"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Dim converted = ConvertFeetToMetres(value)
                        If converted < 1000 Then
                            Return FormatNumber(converted, decimalPlaces) & " metres"
                        Else
                            Return FormatNumber(converted / 1000.0F, decimalPlaces) & " km"
                        End If
                End Select
        End Select
        Return ""
    End Function

    Public Function ConvertWindSpeed(value As Single, decimalPlaces As Int32) As String
        ' There is no space before the suffix. Metric output reads "km/h" for a
        ' kilometres-per-hour source and "kph" for the other sources.
        Select Case SourceWindSpeedUnits
            Case WindSpeedUnitEnum.KilometresPerHour
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        Return FormatNumber(ConvertKphToMph(value), decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(ConvertKphToMph(value), decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Return FormatNumber(value, decimalPlaces) & "km/h"
                End Select
            Case WindSpeedUnitEnum.MetresPerSecond
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        Return FormatNumber(ConvertMetresPerSecondToMph(value), decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(ConvertMetresPerSecondToMph(value), decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Return FormatNumber(ConvertMetresPerSecondToKph(value), decimalPlaces) & "kph"
                End Select
            Case WindSpeedUnitEnum.MilesPerHour
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        Return FormatNumber(value, decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(value, decimalPlaces) & "mph"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Return FormatNumber(ConvertMphToKph(value), decimalPlaces) & "kph"
                End Select
        End Select
        Return ""
    End Function

    Public Function ConvertTemperature(value As Single, decimalPlaces As Int32) As String
        ' British and Metric both print Celsius. For a Fahrenheit source, 50 gives (50 - 32) × 5 /
        ' 9 = 10, shown as "10°C".
        Select Case SourceTemperatureUnits
            Case TemperatureUnitEnum.C
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        Return FormatNumber(value, decimalPlaces) & "°C"
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(ConvertCelsiusToFahrenheit(value), decimalPlaces) & "°F"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Return FormatNumber(value, decimalPlaces) & "°C"
                End Select
            Case TemperatureUnitEnum.F
                Select Case WeatherUnits
                    Case StationSettings.WeatherUnitsEnum.British
                        Return FormatNumber(ConvertFahrenheitToCelsius(value), decimalPlaces) & "°C"
                    Case StationSettings.WeatherUnitsEnum.Imperial
                        Return FormatNumber(value, decimalPlaces) & "°F"
                    Case StationSettings.WeatherUnitsEnum.Metric
                        Return FormatNumber(ConvertFahrenheitToCelsius(value), decimalPlaces) & "°C"
                End Select
        End Select
        Return ""
    End Function

    Public Function DirectionNameFromAngle(angleFromNorth As Single) As String
        ' Each compass point covers a 45° sector centred on it. Angles of 337.5 and above,
        ' including 360 and more, return north through Case Else, and negative angles return north
        ' through the first case. For example, 100 gives east and 350 gives north.
        Select Case angleFromNorth
            Case Is < 22.5
                Return My.Resources.SmartInfoResources.DirectionNorth
            Case Is < 67.5
                Return My.Resources.SmartInfoResources.DirectionNorthEast
            Case Is < 112.5
                Return My.Resources.SmartInfoResources.DirectionEast
            Case Is < 157.5
                Return My.Resources.SmartInfoResources.DirectionSouthEast
            Case Is < 202.5
                Return My.Resources.SmartInfoResources.DirectionSouth
            Case Is < 247.5
                Return My.Resources.SmartInfoResources.DirectionSouthWest
            Case Is < 292.5
                Return My.Resources.SmartInfoResources.DirectionWest
            Case Is < 337.5
                Return My.Resources.SmartInfoResources.DirectionNorthWest
            Case Else
                Return My.Resources.SmartInfoResources.DirectionNorth
        End Select
    End Function

    Public Function GetBeaufortDescription(mph As Single) As String
        ' Thresholds are in mph and each upper bound is exclusive: 8 returns "Gentle breeze", and
        ' anything from 73 up returns "Hurricane".
        Select Case mph
            Case Is < 1
                Return "Calm"
            Case Is < 4
                Return "Light air"
            Case Is < 8
                Return "Light breeze"
            Case Is < 13
                Return "Gentle breeze"
            Case Is < 19
                Return "Moderate breeze"
            Case Is < 25
                Return "Fresh breeze"
            Case Is < 32
                Return "Strong breeze"
            Case Is < 39
                Return "Near gale"
            Case Is < 47
                Return "Gale"
            Case Is < 55
                Return "Strong gale"
            Case Is < 64
                Return "Storm"
            Case Is < 73
                Return "Violent storm"
            Case Else
                Return "Hurricane"
        End Select
    End Function
#End Region

End Class

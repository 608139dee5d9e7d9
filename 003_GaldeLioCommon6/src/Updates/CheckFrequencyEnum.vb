' Update-check frequency choices, which Json.NET writes by name rather than by number.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace Updates

    <JsonConverter(GetType(StringEnumConverter))>
    Public Enum CheckFrequencyEnum
        Manual = 0
        OnStart
        Daily
        Weekly
    End Enum

End Namespace

Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' Certain is 0, so a probability that is never set reads as Certain. Each JSON name is the
    ''' member name in camel case, for example "riskOf".
    ''' </summary>
    Public Enum NHProbabilityOfOccurrenceEnum
        <Description("Certain")>
        <JsonProperty("certain")>
        Certain

        <Description("Probable")>
        <JsonProperty("probable")>
        Probable

        <Description("Risk of occurring")>
        <JsonProperty("riskOf")>
        RiskOf

        <Description("Extended probability")>
        <JsonProperty("extendedG")>
        ExtendedG

    End Enum
End Namespace

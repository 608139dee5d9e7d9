' Grades how likely an event is, with each member carrying three names: display text, a
' JsonProperty name and an EnumMember value. DataContractSerializer and the StringEnumConverter in
' Newtonsoft.Json write the EnumMember value, so RiskOf appears as riskOf. Certain is 0 and is the
' default.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHProbabilityOfOccurrenceEnum
        <Description("Certain")>
        <JsonProperty("certain")>
        <EnumMember(Value:="certain")>
        Certain

        <Description("Probable")>
        <JsonProperty("probable")>
        <EnumMember(Value:="probable")>
        Probable

        <Description("Risk of occurring")>
        <JsonProperty("riskOf")>
        <EnumMember(Value:="riskOf")>
        RiskOf

        <Description("Extended probability")>
        <JsonProperty("extendedG")>
        <EnumMember(Value:="extendedG")>
        ExtendedG

    End Enum
End Namespace

Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define the compliance of the incident.
    ''' </summary>
    Public Enum NHComplianceOptionEnum
        ''' <summary>
        ''' Advisory is 0, so an unset field reads as Advisory rather than ExtendedG.
        ''' </summary>
        <JsonProperty("advisory")> Advisory = 0
        <JsonProperty("mandatory")> Mandatory = 1
        <JsonProperty("extendedG")> ExtendedG = 2
    End Enum
End Namespace

' Tags information as real, an exercise or a test, with each member carrying a camel-case
' JsonProperty name. Real is position 0, so an unset field defaults to it.
Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHInformationStatusEnum
        <JsonProperty("real")>
        Real
        <JsonProperty("securityExercise")>
        SecurityExercise
        <JsonProperty("technicalExercise")>
        TechnicalExercise
        <JsonProperty("test")>
        Test
    End Enum
End Namespace

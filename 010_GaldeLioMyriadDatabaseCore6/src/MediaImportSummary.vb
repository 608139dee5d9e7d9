' Holds the counts of good, bad and to-be-overwritten items plus the items themselves, serialized
' by Json.NET under short keys; default values are skipped when writing and populated when
' reading.
Imports Newtonsoft.Json
Public Class MediaImportSummary

    <JsonProperty("gic", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property GoodItemCount As Integer

    <JsonProperty("bic", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property BadItemCount As Integer

    <JsonProperty("ovic", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property WillOverwriteItemCount As Integer

    <JsonProperty("its", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property ImportItems As List(Of MediaImportWizard.MediaImportItem)
End Class

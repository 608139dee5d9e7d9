' Holds optional restriction and contra-flow flags; each Boolean? stays Nothing until set, so an
' absent flag differs from False.
Namespace SmartInfo.Traffic.NationalHighways


Public Class NHRoadOrCarriagewayOrLaneManagementExtensionTypeG

    Public Property HasWidthRestrictionFlag As Boolean?
    Public Property HasHeightRestrictionFlag As Boolean?
    Public Property HasWeightRestrictionFlag As Boolean?
    Public Property HasContraFlow As Boolean?

End Class


End Namespace

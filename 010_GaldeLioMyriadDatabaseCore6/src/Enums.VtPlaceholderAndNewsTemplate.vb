' Declares how a voice-track placeholder chooses its duration, station split and media Id, and
' where news templates come from. Many members are aliases that share a value, so code comparing
' values cannot tell them apart.
Option Explicit On
Option Strict On
Option Infer On

Public Enum VtPlaceholderDurationModeEnum
    AnyDuration = 0
    RecommendedDuration = 1
    SpecificDuration = 2
    MatchFirstItemDuration = 3
    ''' <summary>
    ''' TypicalDuration equals 1, while FixedDuration and MaximumDuration both equal 2.
    ''' </summary>
    TypicalDuration = RecommendedDuration
    FixedDuration = SpecificDuration
    ' The duration a recording may not exceed.
    MaximumDuration = SpecificDuration
End Enum

Public Enum VtPlaceholderMultiStationModeEnum
    SingleStation = 0
    SplitStations = 1
    Auto = 2
    Personalize = 3
    ' Several stations share the placeholder: one voice track each.
    Enabled = SplitStations
    SeparateVtForEachStationWithoutAudioData = SplitStations
End Enum

Public Enum VtPlaceholderMediaIdModeEnum
    NextAvailableMediaId = 0
    SpecificMediaId = 1
    ''' <summary>
    ''' FixedMediaId and ExistingMediaId both equal SpecificMediaId (1).
    ''' </summary>
    FixedMediaId = SpecificMediaId
    ExistingMediaId = SpecificMediaId
End Enum

Public Enum NewsTemplateLocationTypeEnum
    <ComponentModel.Description("Available Templates")> InstallationDir = 0
    <ComponentModel.Description("Existing Myriad News Templates")> MyriadDataLocation = 1
End Enum

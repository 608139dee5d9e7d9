Partial Public Class MyriadLog
    ''' <summary>
    ''' Negative members point before the exact item and positive ones after it. The Many members
    ''' sit far outside the single-step range of -1 to 1.
    ''' </summary>
    Private Enum ItemReaderPositionEnum
        PreviousMany = -9999999
        PreviousItem = -1
        ExactItem = 0
        NextItem = 1
        NextMany = 9999999
    End Enum

    ''' <summary>
    ''' Members take their values from ItemReaderPositionEnum, so a value converts between the two
    ''' enums unchanged. Only the single-step positions are included.
    ''' </summary>
    Private Enum ReadSingleItemPositionEnum
        PreviousItem = ItemReaderPositionEnum.PreviousItem
        ExactItem = ItemReaderPositionEnum.ExactItem
        NextItem = ItemReaderPositionEnum.NextItem
    End Enum

    Public Enum ResetSplitStationVtMediaOptionsEnum
        LeaveMediaIntact
        DeleteContentFromMedia
        DeleteMediaAndRemoveFromList
        ''' <summary>
        ''' Set to 1000, apart from the implicit 0 to 2 of the members above, so members added after
        ''' them cannot take this value.
        ''' </summary>
        DeleteListAndAllMedia = 1000
    End Enum


    Public Enum GenerateAiVoiceLinkScriptReason
        FromClockEditor
        FromLogEditor
        FromQae
        FromCommand
        CLUtility
        GenerateVoiceLinkForClock
        UserJustClickedGenerateScript
    End Enum

    Public Enum ReadAttributeCountsEnum
        ''' <summary>
        ''' Numbering starts at 1, giving Type 2, Gender 3 and Era 4. No member is 0.
        ''' </summary>
        Category = 1
        Type
        Gender
        Era
    End Enum

    Public Enum MustMustNotIncludeEnum
        DontMind
        MustInclude
        MustNotInclude
    End Enum

    Public Enum DesiredPositionEnum
        DontMind = 0
        MustStart = 1
    End Enum

    Public Enum ImportLogReportingEnum
        ProgressActionOnly
        Messageboxes
        ' The names the callers give the same two ways: reported only in the progress, or also
        ' in message boxes.
        Silent = ProgressActionOnly
        None = ProgressActionOnly
        ReportAdvertLogProgress = ProgressActionOnly
        Normal = Messageboxes
        Dialog = Messageboxes
    End Enum

    ''' <summary>
    ''' Values are not contiguous: 0, -1 and 2. No member is 1.
    ''' </summary>
    Public Enum FillLogItemChainTypeEnum
        UseStationSettings = 0
        ForceToSweeper = -1
        LeaveIntact = 2
        ' The names the fillers call the same choices by: the station's (or hour's) setting for
        ' a normal item, and the sweeper chain for a sweeper.
        ReadFromHourOrStation = UseStationSettings
        Normal = UseStationSettings
        FromSweeper = ForceToSweeper
        Sweeper = ForceToSweeper
        sweeper_items = ForceToSweeper
        songs_adv = UseStationSettings
        [Nothing] = UseStationSettings
        None = LeaveIntact
        ' The segue editor's names: the chain type follows the media (its sweeper flag and
        ' the station's setting), or is not set, leaving the item's own.
        MediaBased = UseStationSettings
        DoNotSet = LeaveIntact
        Ignore = LeaveIntact
        ResetToDefault = UseStationSettings
    End Enum

    Public Delegate Sub PreviewHourStartTimesUpdatedEventHandler(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)
    Public Delegate Sub HourStartTimesUpdatedEventHandler(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)

End Class

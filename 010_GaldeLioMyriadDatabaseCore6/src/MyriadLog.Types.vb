' Declares the parameter, result and event-argument types that MyriadLog's operations take and
' return, nested in the partial class so callers reach them through it. Most are plain data
' holders: a caller fills a params object, passes it to an operation, and reads counts, items or a
' success flag from the matching result. Result classes built on ResultBase or BooleanResult have
' constructors that forward a fail message, an exception or an earlier result to the base, so a
' failure can be passed up without copying fields by hand. Of the types here, only
' RemoveAdvertsParams raises a change notification, and only MergeAdvertLogResult composes a
' user-facing message.
Option Explicit On

Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports System.Data.SqlClient
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

#Region "private types"

#Region "helper classes"

    Partial Public Class ReadAttributesCountResult
        ''' <summary>
        ''' Both counts start at zero, so a result whose counts were never set reads as no plays and
        ''' no hours.
        ''' </summary>
        Private _PlayCount As Integer
        Private _HourCount As Integer

        Public Property PlayCount As Integer
            Get
                Return _PlayCount
            End Get
            Set(value As Integer)
                _PlayCount = value
            End Set
        End Property

        Public Property HourCount As Integer
            Get
                Return _HourCount
            End Get
            Set(value As Integer)
                _HourCount = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Predictions is Nothing until a caller assigns a list.
    ''' </summary>
    Public Class PrepareCategoryAnalysisHistoryResult
        Public Property Predictions As List(Of ItemDayHourCount)
    End Class

    Public Class PrepareCategoryAnalysisHistoryParams

        ''' <summary>
        ''' Leaves every property at its default so callers can set them one at a time.
        ''' </summary>
        Public Sub New()
            'Do nothing.
        End Sub

        ''' <summary>
        ''' Sets the five core inputs only; the two turnover values are not touched and stay
        ''' Nothing.
        ''' </summary>
        Public Sub New(startDateLocal As Date, numberOfWeeks As Integer, itemType As MediaItemTypes, category As CategoryAnalysisSummary, mode As CategoryAnalysisPredictionModeEnum)
            Me.StartDateLocal = startDateLocal
            Me.NumberOfWeeks = numberOfWeeks
            Me.ItemType = itemType
            Me.Category = category
            Me.Mode = mode
        End Sub

        Public Property StartDateLocal As Date

        Public Property NumberOfWeeks As Integer

        Public Property ItemType As MediaItemTypes

        Public Property Category As CategoryAnalysisSummary

        Public Property Mode As CategoryAnalysisPredictionModeEnum

        ''' <summary>
        ''' Nullable so that Nothing, meaning no value supplied, stays distinct from an explicit
        ''' zero.
        ''' </summary>
        Public Property TurnoverCalculationNumberOfItemsInCategory As Integer?
        Public Property TurnoverCalculationItemsPerHour As Integer?
    End Class

    Public Class AiVoiceReplacementWordsDictionaryResult
        Inherits ResultBase

        Public Property Dictionary As List(Of AiVoiceReplacementWordPair)

        Public Sub New()
            'Do nothing.
        End Sub

        ''' <summary>
        ''' On failure Dictionary is left Nothing, so readers should check the base result before
        ''' using it.
        ''' </summary>
        Public Sub New(failMessage As String, ex As Exception)
            MyBase.New(failMessage, ex)
        End Sub
    End Class

    ''' <summary>
    ''' Tags is keyed by tag name, so a name can appear only once within one captioned group.
    ''' </summary>
    Public Class AvailableAiVoiceLinkTagsCategory
        Public Property Caption As String
        Public Property Tags As Dictionary(Of String, String) 'Tag name, description.
    End Class

    Public Class AvailableAiVoiceLinkTags
        Public Property PreviousSongTags As AvailableAiVoiceLinkTagsCategory
        Public Property PreviousItemTags As AvailableAiVoiceLinkTagsCategory
        Public Property NextSongTags As AvailableAiVoiceLinkTagsCategory
        Public Property NextItemTags As AvailableAiVoiceLinkTagsCategory
        Public Property StationPresenter As AvailableAiVoiceLinkTagsCategory
        Public Property WeatherTime As AvailableAiVoiceLinkTagsCategory
        Public Property [Special] As AvailableAiVoiceLinkTagsCategory
    End Class

    Public Class AiVoiceLinkResult
        Inherits BooleanResult

        ''' <summary>
        ''' Public fields rather than properties; no constructor here sets ChangedItems, so it is
        ''' Nothing until assigned.
        ''' </summary>
        Public LogItem As LogItem
        Public ChangedItems As LogItems

        Public Sub New()
            'Do nothing.
        End Sub

        Public Sub New(result As Boolean, item As LogItem)
            ' Sets Result through the base property instead of a base constructor, so the other
            ' base state keeps its defaults.
            MyBase.Result = result
            Me.LogItem = item
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Public Sub New(failMessage As String, ex As Exception)
            MyBase.New(failMessage, ex)
        End Sub

        Public Sub New(fromResult As ResultBase)
            MyBase.New(fromResult)
        End Sub
    End Class

#Region "placehlolder item"

    ''' <summary>
    ''' Any of the three items may be Nothing, including when the failure constructor is used.
    ''' </summary>
    Public Class ReadOrCreateVtPlaceholderResult
        Inherits ResultBase

        Public Property PerStationMediaListItem As MediaItem
        Public Property RecordingMediaItem As MediaItem
        Public Property UpdatedVtItem As LogItem

        Public Sub New()
            'Do nothing.
        End Sub

        Public Sub New(failMessage As String, ex As Exception)
            MyBase.New(failMessage, ex)
        End Sub
    End Class

#End Region

    Public Class WriteItemParams
        Public LogItem As LogItem
        Public SilentMode As Boolean

        ''' <summary>
        ''' Notifications and hour-timing updates are on unless a caller turns them off, while the
        ''' two inhibit flags start off.
        ''' </summary>
        Public RaiseNotifications As Boolean = True
        Public UpdateHourTimings As Boolean = True

        Public IncludePlayInfo As Boolean

        Public InhibitWriteHistory As Boolean = False

        Public InhibitAutoUpdateLastModified As Boolean = False

        ''' <summary>
        ''' Nullable; Nothing means the caller gave no reason for the write.
        ''' </summary>
        Public WriteReason As ILog.ItemChangeTypeEnum?

        ''' <summary>
        ''' This overload keeps UpdateHourTimings at its default of True; the next one lets the
        ''' caller turn it off.
        ''' </summary>
        Public Sub New(item As LogItem, silentMode As Boolean)
            Me.LogItem = item
            Me.SilentMode = silentMode
        End Sub

        Public Sub New(item As LogItem, updateHourTimings As Boolean, silentMode As Boolean)
            LogItem = item
            Me.UpdateHourTimings = updateHourTimings
            Me.SilentMode = silentMode
        End Sub

    End Class

#End Region

#Region "delete advert breaks"

    ''' <summary>
    ''' Pairs one rule number with the items it rejected.
    ''' </summary>
    Private Class GroupedByRules
        Public RuleNumber As Schedule.Rules.RuleBase.RuleNumberEnum
        Public RejectedItems As List(Of RejectedItem)
    End Class

#End Region

#Region "load from and save to database"

#End Region

#End Region

#Region "public types"

    ''' <summary>
    ''' Handled starts False; a handler can set it to True to report that it dealt with the update.
    ''' </summary>
    Public Class HourStartTimesUpdatedEventArgs
        Inherits EventArgs
        Public Params As ILog.UpdateStartTimesStructure
        Public Handled As Boolean
    End Class

    Public Class GetSweeperImpactResult
        ''' <summary>
        ''' Members take their numbers from their order, WillSkip = 0 through ExtroToStartOfNextItem
        ''' = 6, so inserting a member renumbers every later one.
        ''' </summary>
        Public Enum SweeperStyleEnum
            WillSkip
            PlayDry

            StartBeforeItem
            StartAfterItem
            ' The segue editor's cases: the sweeper is to be voiced over, it runs past the end
            ' of the item, or it plays from the item's extro to the start of the next.
            ToBeVoiced
            WillOverRun
            ExtroToStartOfNextItem
        End Enum

        Public SweeperImpact As TimeSpan
        Public SweeperOversweepDuration As TimeSpan
        Public SweeperStyle As SweeperStyleEnum

        ''' <summary>
        ''' Argument order is style, impact, oversweep, which differs from the field order; pass the
        ''' two TimeSpans carefully since both have the same type.
        ''' </summary>
        Public Sub New(style As SweeperStyleEnum, impact As TimeSpan, oversweepDuration As TimeSpan)
            SweeperStyle = style
            SweeperImpact = impact
            SweeperOversweepDuration = oversweepDuration
        End Sub
    End Class

#Region "log import/export"

    Public Class ImportLogSectionParams
        Public FileName As String
        Public ImportDateUtc As Date
        Public SilentMode As Boolean
        Public OverwriteExisting As Boolean
        Public ClearPlays As Boolean
        ''' <summary>
        ''' Being a Single, the value is not limited to whole numbers; it defaults to -1 rather than
        ''' zero.
        ''' </summary>
        Public SpecificItems As Single = -1 ' Specific item/break to import
        Public Progress As ProgressClass
    End Class

    Public Class DeleteHoursParams
        Public Enum DeleteHoursReasonEnum
            UserRemoved
            Overwriting
            RemoveOldEntries
            ''' <summary>
            ''' DeleteThisHour is an alias with the same value as UserRemoved, so comparisons and
            ''' Select Case cannot tell the two apart.
            ''' </summary>
            DeleteThisHour = UserRemoved
        End Enum

        ''' <summary>
        ''' Nullable; a caller may leave the station unspecified.
        ''' </summary>
        Public Property StationId As Integer?
        Public Property FirstHourUtc As Date
        Public Property LastHourUtc As Date
        Public Property Reason As DeleteHoursReasonEnum
        Public Property CurrentUser As MyriadUser
    End Class

    Public Class ImportLogParams
        Inherits ScheduleLogsParamsBase
        Public StartDateUtc As Date
        Public EndDateUtc As Date
        Public OverwriteExisting As Boolean
        Public Reporting As ImportLogReportingEnum

        ''' <summary>
        ''' Progress is optional and Nothing by default, while both import-logging flags start on.
        ''' </summary>
        Public Progress As ProgressClass = Nothing

        Public LogImportSuccess As Boolean = True
        Public LogImportFailures As Boolean = True

        Public LogFilesLocation As LogFilesLocation

        Public Sub New()
            ' Always uses the LogImport reason; a caller cannot choose another through this
            ' constructor.
            MyBase.New(MyriadCore6.ScheduleReasonEnum.LogImport)
        End Sub

    End Class

    Public Class ImportLogResult
        Inherits BooleanResult

        ''' <summary>
        ''' Created with New, so it is never Nothing at first; one list per date, and calling Add
        ''' twice for the same date throws.
        ''' </summary>
        Public LogItems As New Dictionary(Of Date, LogItemsList)
    End Class

    ''' <summary>
    ''' Friend, so only code in the same assembly can use it.
    ''' </summary>
    Friend Class DownloadLogFileResult
        Inherits BooleanResult

        Public LocalFile As String
        Public AnyFailed As Boolean

        Public Sub New()
            'Do nothing.
        End Sub

        Public Sub New(fromResult As ResultBase)
            MyBase.New(fromResult)
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub
    End Class

#End Region

    Public Class RemoveAdvertsParams
        Inherits ScheduleLogsParamsWithDatesBase

        Private _ForceBreakRemoval As Boolean ' Force advert breaks without producing adverts to be removed.

        Public Sub New(startDateUtc As Date, endDateUtc As Date, forceBreakRemoval As Boolean, currentUser As MyriadUser, reason As MyriadCore6.ScheduleReasonEnum)
            MyBase.New(reason)
            Me.FirstHourUtc = startDateUtc
            Me.LastHourUtc = endDateUtc
            Me.ForceBreakRemoval = forceBreakRemoval
            Me.CurrentUser = currentUser
        End Sub

        ''' <summary>
        ''' With IgnoreAndPopulate, Json.NET leaves the property out when it is False and sets it to
        ''' False when it is missing on read.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property ForceBreakRemoval As Boolean
            Get
                Return _ForceBreakRemoval
            End Get
            Set(value As Boolean)
                ' Raises the notification only on a real change; assigning the current value does
                ' nothing. The constructor assigns through this property, so constructing with
                ' True raises it once.
                If Not _ForceBreakRemoval.Equals(value) Then
                    _ForceBreakRemoval = value
                    NotifyPropertyChanged(NameOf(ForceBreakRemoval))
                End If
            End Set
        End Property

        Public Property CurrentUser As MyriadUser
        Public Property PreserveRejectedItems As Boolean

        ''' <summary>
        ''' Unlike the other constructor, fixes the reason to LogImport and leaves the dates, user
        ''' and flags at their defaults.
        ''' </summary>
        Public Sub New()
            MyBase.New(MyriadCore6.ScheduleReasonEnum.LogImport)
        End Sub
    End Class

    ''' <summary>
    ''' A value type, so each assignment or return copies it; changing a copy does not change the
    ''' original.
    ''' </summary>
    Public Structure RemoveAdvertsResult
        Public Property Success As Boolean
        Public Sub New(newSuccess As Boolean)
            Me.Success = newSuccess
        End Sub

        Public Overrides Function ToString() As String
            ' CStr on a Boolean gives "True" or "False", so the string shows only the success flag
            ' and none of the counts.
            Return CStr(Success)
        End Function

        Public Property AdvertBreaksReset As Integer
        Public Property AdvertsRemovedFromBreaks As Integer

    End Structure


#Region "merge advert logs"

    ''' <summary>
    ''' A value type with public fields; a caller that updates counts on a copy leaves the original
    ''' unchanged.
    ''' </summary>
    Public Structure MergeAdvertLogResult
        Public Success As Boolean
        Public TotalBreaksFound As Integer
        Public TotalBreaksFilled As Integer
        Public TotalAdvertsMerged As Integer

        ''' <summary>
        ''' The advert wording follows TotalAdvertsMerged, and the break wording's singular or
        ''' plural follows TotalBreaksFilled. For example, 5 found and 3 filled gives missingBreaks =
        ''' 2 and adds the leaving-empty clause. Zero or a negative difference adds nothing.
        ''' </summary>
        Public Function GetResultsString() As String
            Dim advertText = String.Format(If(TotalAdvertsMerged = 1, My.Resources.DatabaseResources.ValueAdvertWasText, My.Resources.DatabaseResources.ValueAdvertsWereText), TotalAdvertsMerged.ToString)
            Dim breakText = String.Format(If(TotalBreaksFilled = 1, My.Resources.DatabaseResources.ValueBreakText, My.Resources.DatabaseResources.ValueBreaksText), TotalBreaksFilled.ToString)
            Dim missingBreaks = TotalBreaksFound - TotalBreaksFilled
            Dim leavingEmptyText = ""
            If missingBreaks > 0 Then
                leavingEmptyText = String.Format(My.Resources.DatabaseResources.CommaLeavingValueEmptyText, missingBreaks)
            End If
            ' The leaving-empty text is passed even when blank, so the format's third placeholder
            ' is always filled.
            Return String.Format(My.Resources.DatabaseResources.ValueMergedInto12Text, advertText, breakText, leavingEmptyText)
        End Function

    End Structure

    Public Class MergeAdvertLogsParams
        Inherits ScheduleLogsParamsBase

        Public Property FirstHourUtc As Date
        Public Property LastHourUtc As Date
        ''' <summary>
        ''' ForceUpdateTimes defaults to True, but the constructor always replaces it with its
        ''' argument; OverWriteExistingBreaks stays False unless set afterwards.
        ''' </summary>
        Public Property OverWriteExistingBreaks As Boolean = False
        Public Property ForceUpdateTimes As Boolean = True
        Public Property CurrentUser As MyriadUser

        ''' <summary>
        ''' A public field left Nothing unless a caller assigns a progress item.
        ''' </summary>
        Public SingleProgress As ProgressItem

        Public Sub New(firstHourUtc As Date, lastHourUtc As Date, forceUpdateTimes As Boolean, currentUser As MyriadUser, reason As MyriadCore6.ScheduleReasonEnum)
            MyBase.New(reason)
            Me.FirstHourUtc = firstHourUtc
            Me.LastHourUtc = lastHourUtc
            Me.ForceUpdateTimes = forceUpdateTimes
            Me.CurrentUser = currentUser
        End Sub

    End Class

#End Region

#End Region

End Class

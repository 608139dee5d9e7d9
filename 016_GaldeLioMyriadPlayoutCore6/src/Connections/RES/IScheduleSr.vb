' Declares the contract for a scheduling service that covers media decks and shifts, scheduled log
' history, clocks, clock assignment sets, station rules, schedule elements, item counts, log
' scheduling and unscheduling, scheduling presets and scheduled log reports. Parameter and result
' types are nested inside the interface beside the methods that use them. Most members are
' asynchronous and return a Task of a result wrapper. Serialization, conversion, rule listing and
' preset members return their result directly. Many reads come in pairs: a positional form and a
' "WithParams" form that takes a parameter object. Writes come in a plain form and a "WithFlags"
' form.
Imports System.Net.Http
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AutoSchedule
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.Reports.SchedulingReports
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Goodies
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json.Linq
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.Reports

Namespace Connections.RES
''' <summary>
''' Because the classes below are declared inside the interface, callers outside it refer to them
''' through the interface name, for example IScheduleSr.ReadClockParams, and implementers use the
''' same nested types.
''' </summary>
Public Interface IScheduleSr


#Region " Schedule Methods "

    ''' <summary>
    ''' The order argument selects how the returned deck items are sorted. The items come back as
    ''' MediaDeckItemExtended, while WriteDeckItemSchedulingChanges accepts plain MediaDeckItem
    ''' values.
    ''' </summary>
    Function ReadDeckItems(itemType As MediaItemTypes, categoryNumber As Integer, order As ReadDeckItemsOrderEnum) As Task(Of ObjectResult(Of List(Of MediaDeckItemExtended)))

    Function CheckDeckIntegrityAsync(itemType As MediaItemTypes) As Task(Of BooleanResult)
    ''' <summary>
    ''' Works on one category of one item type. The result is a list of integer pairs rather than
    ''' the reordered items, so a caller needing the new deck must read it again with ReadDeckItems.
    ''' </summary>
    Function ShuffleDeckItems(itemType As MediaItemTypes, categoryNumber As Integer) As Task(Of ObjectResult(Of List(Of Tuple(Of Integer, Integer))))
    Function SquashDeck(itemType As MediaItemTypes, categoryNumber As Integer) As Task(Of BooleanResult)
    Function WriteDeckItemSchedulingChanges(items As List(Of MediaDeckItem)) As Task(Of BooleanResult)

    ''' <summary>
    ''' Every argument is nullable, so a caller may pass Nothing for the item type, the category
    ''' number or the shift type.
    ''' </summary>
    Function ReadDeckShifts(itemType? As MediaItemTypes, categoryNumber? As Integer, shiftType? As ShiftTypeEnum) As Task(Of ObjectResult(Of List(Of CategoryDeckShifts)))
    ''' <summary>
    ''' Writes a single CategoryDeckShifts per call. The silentMode flag is passed through alongside
    ''' it.
    ''' </summary>
    Function WriteDeckShifts(shifts As CategoryDeckShifts, silentMode As Boolean) As Task(Of BooleanResult)

#End Region

#Region " ScheduledLogHistory "
    'Scheduling History
    Function ReadScheduledLogHistoryAndWarnings(mediaId As Integer, stationId As Integer, testDateUtc As Date, ignoreLogReference As Integer) As Task(Of ObjectResult(Of ScheduledLogHistoryResult))
    ''' <summary>
    ''' Positional form of ReadScheduledLogHistoryWithParams. It has no argument for
    ''' OnlyGoodStatusItems, so only the parameter-object form can set that option.
    ''' </summary>
    Function ReadScheduledLogHistory(
                                     stationId As Integer,
                                     startDateUtc As Date,
                                     endDateUtc As Date,
                                     mediaId As Integer,
                                     artists As List(Of Integer)) As Task(Of ObjectResult(Of ScheduledLogHistoryResult))
    Function ReadScheduledLogHistoryWithParams(
                                               stationId As Integer,
                                               params As ReadScheduledLogHistoryParams) As Task(Of ObjectResult(Of ScheduledLogHistoryResult))
    ''' <summary>
    ''' Attribute-based counterpart of ReadScheduledLogHistory, selecting history by item type,
    ''' attribute type and attribute number instead of media id and artists. Like the media form, it
    ''' cannot set OnlyGoodStatusItems.
    ''' </summary>
    Function ReadScheduledLogAttributeHistory(
                                               stationId As Integer,
                                               startDateUtc As Date,
                                               endDateUtc As Date,
                                               itemType As MediaItemTypes,
                                               attributeType As AttributeTypeInfo.AttributesTypeEnum,
                                               attributeNumber As Integer) As Task(Of ObjectResult(Of ScheduledLogHistoryResult))

    Function ReadScheduledLogAttributeHistoryWithParams(
                                              stationId As Integer,
                                              params As ReadScheduledLogAttributeHistoryParams) As Task(Of ObjectResult(Of ScheduledLogHistoryResult))

    ''' <summary>
    ''' Shared result of all the scheduled log history reads. It pairs rule results with per-day,
    ''' per-hour item counts, and carries the station and media ids the result belongs to.
    ''' </summary>
    Class ScheduledLogHistoryResult
        Public Property StationId As Integer
        Public Property MediaId As Integer
        Public Property RuleResults As List(Of MediaItemInfoViewModel.RuleResult)
        Public Property ScheduledLogHistory As List(Of ItemDayHourCount)
    End Class

    Class ReadScheduledLogHistoryParams
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Copies the four positional arguments into the matching properties. OnlyGoodStatusItems
        ''' is not set here, so it keeps the Boolean default of False unless assigned afterwards.
        ''' </summary>
        Public Sub New(startDateUtc As Date, endDateUtc As Date, mediaId As Integer, artists As List(Of Integer))
            Me.StartDateUtc = startDateUtc
            Me.EndDateUtc = endDateUtc
            Me.MediaId = mediaId
            Me.Artists = artists
        End Sub

        Public Property StartDateUtc As Date
        Public Property EndDateUtc As Date
        Public Property MediaId As Integer
        Public Property Artists As List(Of Integer)
        ''' <summary>
        ''' Settable only on the parameter object and False unless assigned, so the plain
        ''' ReadScheduledLogHistory overload never passes True.
        ''' </summary>
        Public Property OnlyGoodStatusItems As Boolean
    End Class

    Class ReadScheduledLogAttributeHistoryParams
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Mirrors the positional arguments of ReadScheduledLogAttributeHistory. As with the media
        ''' variant, OnlyGoodStatusItems stays False unless set separately.
        ''' </summary>
        Public Sub New(startDateUtc As Date, endDateUtc As Date, itemType As MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer)
            Me.StartDateUtc = startDateUtc
            Me.EndDateUtc = endDateUtc
            Me.ItemType = itemType
            Me.AttributeType = attributeType
            Me.AttributeNumber = attributeNumber
        End Sub

        Public Property StartDateUtc As Date
        Public Property EndDateUtc As Date
        Public Property ItemType As MediaItemTypes
        Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum
        Public Property AttributeNumber As Integer
        Public Property OnlyGoodStatusItems As Boolean
    End Class

#End Region

#Region " Clock Methods "

    ''' <summary>
    ''' Returns a new Clock for a station. GetNewClockWithSettings is the same call with a
    ''' NewClockSettings object added.
    ''' </summary>
    Function GetNewClock(stationId As Integer) As Task(Of ObjectResult(Of Clock))
    Function GetNewClockWithSettings(
                                     stationId As Integer,
                                     settings As NewClockSettings) As Task(Of ObjectResult(Of Clock))
    Function ReadScheduleCounts() As Task(Of ObjectResult(Of ScheduleCounts))

    ''' <summary>
    ''' Clock and station rule totals. Only the enabled clock count is non-nullable; the maximums
    ''' and the enabled station rules count are Integer? and may be Nothing.
    ''' </summary>
    Class ScheduleCounts
        Public Property NumberCurrentlyEnabledClocks As Integer
        Public Property MaximumNumberOfClocks As Integer?
        Public Property NumberCurrentlyEnabledStationRules As Integer?
        Public Property MaximumNumberOfStationRules As Integer?
    End Class

    Function ReadClockName(clockReference As Integer) As Task(Of StringResult)
    Function ReadClockNames(stationId As Integer) As Task(Of ObjectResult(Of List(Of Tuple(Of Integer, String))))
    Function ReadClockShowTitles(stationId As Integer) As Task(Of ObjectResult(Of List(Of String)))
    ''' <summary>
    ''' Unlike ReadClockShowTitles, it takes no station id. It returns named tuples, so callers can
    ''' read Id and Presenter by name.
    ''' </summary>
    Function ReadClockShowPresenters() As Task(Of ObjectResult(Of List(Of (Id As Integer, Presenter As String))))
    Function ReadAllClockInfos(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of ClockInfo)))
    Function ReadClockInfos(stationId As Integer) As Task(Of ObjectResult(Of List(Of ClockInfo)))
    ''' <summary>
    ''' Positional form of ReadClockWithParams. It has no argument for PopulateLogItemInfo, which
    ''' only ReadClockParams can carry.
    ''' </summary>
    Function ReadClock(clockReference As Integer, attributesStationId As Integer, expandClockInClock As Boolean) As Task(Of ObjectResult(Of Clock))
    Function ReadClockWithParams(params As ReadClockParams) As Task(Of ObjectResult(Of Clock))

    Class ReadClockParams
        Public Property ClockReference As Integer
        Public Property AttributesStationId As Integer
        Public Property ExpandClockInClock As Boolean
        Public Property PopulateLogItemInfo As Boolean
    End Class


    ''' <summary>
    ''' Clocks are written as raw JObject rather than a typed Clock, and the IntegerResult carries
    ''' an integer back to the caller. WriteClockWithFlags adds WriteFlags to the same call.
    ''' </summary>
    Function WriteClock(jClock As JObject) As Task(Of IntegerResult)
    Function WriteClockWithFlags(jClock As JObject, flags As WriteFlags) As Task(Of IntegerResult)

    Function DeleteClock(stationId As Integer, clockReference As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' Takes the clock as JObject together with default station rule criteria, a running start time
    ''' and an iteration number. It returns per-line start times and lengths in the result's Items.
    ''' </summary>
    Function UpdateClockItemsStartTimes(
                                        clock As JObject,
                                        defaultStationRulesCriteria As AllItemTypeCategoryCriteria,
                                        runningStartTime As TimeSpan,
                                        iterationNumber As Integer) As Task(Of UpdateClockItemsStartTimesResult)

    ''' <summary>
    ''' Extends ResultBase with per-line timing and a single ResultTimeSpan. The two constructors
    ''' forward to the matching ResultBase constructors, one of them taking an exception.
    ''' </summary>
    Class UpdateClockItemsStartTimesResult
        Inherits ResultBase

        Public Class LineInfo
            Public Property EstStartDateTime As DateTime
            Public Property ActualLength As TimeSpan
            Public Sub New()

            End Sub
            ''' <summary>
            ''' When fromLogItem is Nothing, the With block is skipped and both properties keep
            ''' their defaults: the minimum Date value and TimeSpan.Zero. No exception is raised.
            ''' </summary>
            Public Sub New(fromLogItem As MyriadDatabaseCore6.LogItem)
                If fromLogItem IsNot Nothing Then
                    With fromLogItem
                        EstStartDateTime = .EstimatedStartDateTimeUtc
                        ActualLength = .ActualLength
                    End With
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Initialised to an empty list by the auto-property initializer, so both constructors,
        ''' including the exception one, leave Items non-null.
        ''' </summary>
        Public Property Items As New List(Of LineInfo)
        Public Property ResultTimeSpan As TimeSpan
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

    End Class


    ''' <summary>
    ''' Synchronous pair with GetClockFromSerialization: one turns a Clock into a string, the other
    ''' rebuilds a Clock from such a string.
    ''' </summary>
    Function GetClockSerialization(clock As Clock) As StringResult
    Function GetClockFromSerialization(serialization As String) As ObjectResult(Of Clock)

    Function ConvertSimpleClockToAdvancedClock(jClock As JObject) As ObjectResult(Of Clock)
    ''' <summary>
    ''' Builds a Clock from a station's LogItems. The resetScheduledItems flag is passed with the
    ''' items.
    ''' </summary>
    Function ConvertLogItemsToClock(stationId As Integer, items As LogItems, resetScheduledItems As Boolean) As ObjectResult(Of Clock)

#End Region

#Region " Clock Assignment Methods "

    ''' <summary>
    ''' Returns the reference of a station's default assignment set as an IntegerResult.
    ''' SetClockAssignmentSetAsDefault changes which set that is.
    ''' </summary>
    Function ReadDefaultClockAssignmentSetReference(
                                                    stationId As Integer
                                                   ) As Task(Of IntegerResult)
    Function ReadClockAssignmentSetInfos(
                                         stationId As Integer,
                                         includeDeleted As Boolean
                                        ) As Task(Of ObjectResult(Of List(Of ClockAssignmentSetInfo)))
    Function ReadClockAssignmentSet(
                                    setReference As Integer,
                                    stationId As Integer
                                   ) As Task(Of ObjectResult(Of ClockAssignmentSet))
    ''' <summary>
    ''' The typed ClockAssignmentSet is written directly, unlike clocks and station rules, which are
    ''' written as JObject. WriteClockAssignmentSetWithFlags adds WriteFlags.
    ''' </summary>
    Function WriteClockAssignmentSet(
                                     assignmentSet As ClockAssignmentSet
                                    ) As Task(Of IntegerResult)
    Function WriteClockAssignmentSetWithFlags(
                                              assignmentSet As ClockAssignmentSet,
                                              flags As WriteFlags
                                             ) As Task(Of IntegerResult)

    Function SetClockAssignmentSetAsDefault(
                                            stationId As Integer,
                                            setReference As Integer
                                           ) As Task(Of BooleanResult)

    Function GetClockAssignmentSetSerialization(
                                                assignmentSet As ClockAssignmentSet
                                               ) As StringResult

    Function GetClockAssignmentSetFromSerialization(
                                                    serialization As String
                                                   ) As ObjectResult(Of ClockAssignmentSet)

    ''' <summary>
    ''' Pairs with RestoreClockAssignmentSet, which takes the same station id and set reference.
    ''' </summary>
    Function DeleteClockAssignmentSet(
                                      stationId As Integer,
                                      setReference As Integer
                                     ) As Task(Of BooleanResult)

    Function RestoreClockAssignmentSet(
                                       stationId As Integer,
                                       setReference As Integer
                                      ) As Task(Of BooleanResult)

#End Region

#Region " Rules Methods "

    ''' <summary>
    ''' Set reference and attribute number are nullable, so a caller may pass Nothing for either.
    ''' The ensureHasAllRules flag is passed with the request.
    ''' </summary>
    Function ReadRuleSets(
                          stationId As Integer,
                          itemType As MediaItemTypes,
                          setType As RuleSet.SetTypeEnum,
                          setReference As Integer?,
                          attributeNumber As Integer?,
                          ensureHasAllRules As Boolean) As Task(Of ObjectResult(Of List(Of RuleSet)))

    'Common Rule methods
    Function GetNewStationRules(stationId As Integer, setToDefaults As Boolean) As Task(Of ObjectResult(Of StationRules))

    Function ReadStationRules(rulesReference As Integer) As Task(Of ObjectResult(Of StationRules))
    Function ReadStationRulesInformation() As Task(Of ObjectResult(Of List(Of StationRulesInformation)))
    Function ReadAllStationRulesInformation(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of StationRulesInformation)))

    Function WriteStationRules(jRules As JObject) As Task(Of IntegerResult)
    Function WriteStationRulesWithFlags(jRules As JObject, flags As WriteFlags) As Task(Of IntegerResult)

    Function DeleteStationRules(rulesReference As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' Synchronous. The result depends only on the item type and the schedulePlusFeaturesEnabled
    ''' flag passed in, not on a station.
    ''' </summary>
    Function GetAvailableRules(itemType As MyriadItemTypes, schedulePlusFeaturesEnabled As Boolean) As ObjectResult(Of List(Of AvailableRuleItem))
    ''' <summary>
    ''' Synchronous. It takes one category's rule list and returns a result whose Rules and
    ''' ConflictCount describe that list.
    ''' </summary>
    Function CheckStationRulesListForConflicts(params As CheckStationRulesListParams) As CheckStationRulesListResult

    Class CheckStationRulesListParams
        Public Property ItemType As MyriadItemTypes
        Public Property CategoryNumber As Integer
        Public Property Rules As List(Of RuleBase)
    End Class

    ''' <summary>
    ''' Extends ResultBase, so error information travels with the rule list and the integer
    ''' ConflictCount.
    ''' </summary>
    Class CheckStationRulesListResult
        Inherits ResultBase

        Public Property Rules As List(Of RuleBase)
        Public Property ConflictCount As Integer

    End Class

    ''' <summary>
    ''' Builds a RuleBase from an AvailableRuleItem, the type that GetAvailableRules lists.
    ''' </summary>
    Function GetNewRule(
                        basedOnRule As AvailableRuleItem
                       ) As ObjectResult(Of RuleBase)


    ''' <summary>
    ''' Synchronous, unlike ReadDefaultStationRules, which returns the full StationRules
    ''' asynchronously.
    ''' </summary>
    Function ReadDefaultStationRulesReference(stationId As Integer) As IntegerResult
    Function ReadDefaultStationRules(stationId As Integer) As Task(Of ObjectResult(Of StationRules))

    Function SetStationRulesAsDefault(stationId As Integer, rulesReference As Integer) As Task(Of BooleanResult)


#End Region

#Region " ScheduleElements Methods "
    'ScheduleElements
    Function ReadScheduleElements(scheduleElementType As ScheduleElementTypeEnum, stationId As Integer, includeDeletedItems As Boolean) As Task(Of ObjectResult(Of List(Of IScheduleElement)))
    ''' <summary>
    ''' Takes the element type from IScheduleElement.ScheduleElementType. modifiedSinceUtc is
    ''' nullable, so a caller may pass Nothing.
    ''' </summary>
    Function ReadScheduleItemsModifiedSince(stationId As Integer, itemType As IScheduleElement.ScheduleElementType, modifiedSinceUtc As Date?) As Task(Of ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult)))

#End Region

#Region " ItemCounts "
    'ItemCounts
    Function ReadStationsItemCounts(stationId As Integer) As Task(Of ObjectResult(Of List(Of ItemCountStructure)))

#End Region

#Region " Schedule "
    ''' <summary>
    ''' Direct scheduling call that returns AutoScheduleResult. The task-based forms below return
    ''' only a GuidResult.
    ''' </summary>
    Function AutoScheduleLog(params As AutoScheduleParams, callbackId As Integer) As Task(Of ObjectResult(Of AutoScheduleResult))
    Function UnScheduleLog(params As UnScheduleParams, callbackId As Integer) As Task(Of ObjectResult(Of UnScheduleResult))

    ''' <summary>
    ''' Takes the same AutoScheduleLogByTaskParams type used to describe a task-based schedule run.
    ''' </summary>
    Function PreScheduleCheck(params As AutoScheduleLogByTaskParams, callbackId As Integer) As Task(Of PreScheduleCheckResult)

    ''' <summary>
    ''' Takes raw JObject rather than AutoScheduleLogByTaskParams, so the typed parameters are not
    ''' enforced at this signature.
    ''' </summary>
    Function AutoScheduleLogByTask(params As JObject, callbackId As Integer) As Task(Of GuidResult)
    Function UnScheduleLogByTask(params As UnScheduleLogByTaskParams, callbackId As Integer) As Task(Of GuidResult)
    Function ScheduleAdvertsByTask(params As ScheduleAdvertsByTaskParams, callbackId As Integer) As Task(Of GuidResult)
    Function RemoveAdvertsFromLogByTask(params As RemoveAdvertsFromLogByTaskParams, callbackId As Integer) As Task(Of GuidResult)
    ''' <summary>
    ''' Unlike the other by-task members, it returns a BooleanResult instead of a GuidResult.
    ''' </summary>
    Function DeleteHoursFromLog(params As DeleteHoursParams, callbackId As Integer) As Task(Of BooleanResult)

    ''' <summary>
    ''' Adds a nullable StationId and a list of station export references to the inherited task
    ''' parameters.
    ''' </summary>
    Class AutoScheduleLogByTaskParams
        Inherits AutoScheduleMyriadTask.TaskAutoScheduleParams

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Forwards the first and last UTC hours and the reason unchanged to the base constructor.
        ''' </summary>
        Public Sub New(firstHourUtc As Date, lastHourUtc As Date, reason As ScheduleReasonEnum)
            MyBase.New(firstHourUtc, lastHourUtc, reason)
        End Sub

        Public Property StationId As Integer?
        Public Property StationExportReferences As List(Of Integer)
    End Class

    ''' <summary>
    ''' Adds a nullable StationId to the inherited unschedule task parameters.
    ''' </summary>
    Class UnScheduleLogByTaskParams
        Inherits UnScheduleMyriadTask.TaskUnscheduledParams

        Public Property StationId As Integer?
    End Class

    ''' <summary>
    ''' Adds no members, so it carries exactly the base ScheduleAdvertsTaskParams fields under a
    ''' name nested in this interface. DeleteHoursParams follows the same pattern.
    ''' </summary>
    Class ScheduleAdvertsByTaskParams
        Inherits ScheduleAdvertsMyriadTask.ScheduleAdvertsTaskParams
    End Class

    ''' <summary>
    ''' Adds a nullable StationId to the inherited advert removal parameters.
    ''' </summary>
    Class RemoveAdvertsFromLogByTaskParams
        Inherits MyriadDatabaseCore6.MyriadLog.RemoveAdvertsParams

        Public Property StationId As Integer?
    End Class

    Class DeleteHoursParams
        Inherits MyriadDatabaseCore6.MyriadLog.DeleteHoursParams
    End Class

    ''' <summary>
    ''' Presets are addressed by station id and preset name. WriteSchedulingPreset and
    ''' DeleteSchedulingPreset use that same pair.
    ''' </summary>
    Function ReadSchedulingPresets(stationId As Integer) As ObjectResult(Of List(Of SchedulingPreset))
    Function WriteSchedulingPreset(stationId As Integer, presetName As String, settings As ScheduleLogSettings) As BooleanResult
    Function DeleteSchedulingPreset(stationId As Integer, presetName As String) As BooleanResult

#End Region

#Region " ScheduleReportingTaskPanel "
#Region "  Items And Warnings Report  "

    ''' <summary>
    ''' All four items-and-warnings reports share ScheduledLogReportParams and return a list of
    ''' ReportItem.
    ''' </summary>
    Function ReadScheduledLogHourInformationReport(params As ScheduledLogReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    Function ReadScheduledLogWarningsReport(params As ScheduledLogReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    Function ReadScheduledLogDiscrepancyReport(params As ScheduledLogReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))
    Function ReadScheduledLogSummaryReport(params As ScheduledLogReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))

    ''' <summary>
    ''' Station id plus a UTC start and end date-time. The same type is also used by
    ''' ReadScheduledLogListenerRequestsReport.
    ''' </summary>
    Class ScheduledLogReportParams
        Public Property StationId As Integer
        Public Property StartDateTimeUtc As DateTime
        Public Property EndDateTimeUtc As DateTime
    End Class

#End Region

#Region "  Item Tested Rejected Items Report"
    Function ReadItemTestedRejectedItemsReport(params As ReadItemTestedRejectedItemsReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))

    ''' <summary>
    ''' Selected by ReportType and Reference instead of a station id, within a UTC start and end
    ''' range.
    ''' </summary>
    Class ReadItemTestedRejectedItemsReportParams
        Public Property ReportType As ItemTestedItemsReport.ReportTypeEnum
        Public Property Reference As Integer
        Public Property StartDateTimeUtc As DateTime
        Public Property EndDateTimeUtc As DateTime
    End Class


#End Region

#Region " Scheduled Log Media Item Report "
    Function ReadScheduledLogMediaItemReport(params As ReadScheduledLogMediaItemReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))

    ''' <summary>
    ''' Restricts the report to a single media id within one station and a UTC time range.
    ''' </summary>
    Class ReadScheduledLogMediaItemReportParams
        Public Property StationId As Integer
        Public Property MediaId As Integer
        Public Property StartDateTimeUtc As DateTime
        Public Property EndDateTimeUtc As DateTime
    End Class
#End Region


    ''' <summary>
    ''' Reuses ScheduledLogReportParams, so it takes the same station and UTC range as the
    ''' items-and-warnings reports.
    ''' </summary>
    Function ReadScheduledLogListenerRequestsReport(params As ScheduledLogReportParams) As Task(Of ObjectResult(Of List(Of ReportItem)))

#End Region
End Interface
End Namespace

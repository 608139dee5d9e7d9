' Gathers nearest-play query results and parameters, and the metrics the scheduler collects about
' how it checked items against its rules. ReadNearestResults merges the past and future play times
' of a query, and ReadNearestPlaysParams carries the inputs for such a query.
' SchedulingMetricsInfo takes two kinds of input. Per-check calls record which history source
' answered each separation or hour-protection check. CountRulesFromClock records which rules apply
' to which categories of each clock. ReportSchedulingMetrics then turns the accumulated counts
' into events on an ObjectWatcher, so it should be called after the checks and clocks of interest
' have been recorded.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Diagnostics.DiagnosticsManagement
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.ObjectsCore
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Log
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports Quartz.Util


Namespace Schedule
Partial Public Class Scheduler
    Implements INotifyPropertyChanged

    Partial Public Class ReadNearestResults

        ''' <summary>
        ''' Expects both PreviousPlaysUtc and NextPlaysUtc to be set. It returns a new list holding
        ''' both, sorted in ascending time order, so an earlier previous play comes before a later
        ''' next play whichever list it came from.
        ''' </summary>
        Public Function GetAllPlays() As List(Of DateTime)
            Dim plays As New List(Of DateTime)
            plays.AddRange(PreviousPlaysUtc)
            plays.AddRange(NextPlaysUtc)
            plays.Sort()
            Return plays
        End Function

    End Class

    Partial Public Class ReadNearestPlaysParams

        ''' <summary>
        ''' Full constructor. AdditionalTestDateTimesUtc, SequenceRanges and the id filters are not
        ''' set here and stay at their defaults until assigned through the properties.
        ''' </summary>
        Public Sub New(historyType As HistoryTypeEnum, itemType As MyriadItemTypes?, database As MyriadDatabase,
                       stationId As Integer, testDateTimeUtc As DateTime, Separation As TimeSpan,
                       nearestCount As Integer)

            Me.HistoryType = historyType
            Me.ItemType = itemType
            Me.Database = database
            Me.StationId = stationId
            Me.TestDateTimeUtc = testDateTimeUtc
            Me.Separation = Separation
            Me.NearestCount = nearestCount
        End Sub

        Public Sub New(itemType As MyriadItemTypes?, database As MyriadDatabase, stationId As Integer,
                       testDateTimeUtc As DateTime, nearestCount As Integer)

            ' The shorter overload fixes the history type to item-title hour protection and leaves
            ' Separation at its default zero TimeSpan.
            Me.HistoryType = HistoryTypeEnum.ItemTitleHourProtection
            Me.ItemType = itemType
            Me.Database = database
            Me.StationId = stationId
            Me.TestDateTimeUtc = testDateTimeUtc
            Me.NearestCount = nearestCount
        End Sub

        Public Property HistoryType As HistoryTypeEnum
        Public Property ItemType As MyriadItemTypes?
        Public Property Database As MyriadDatabase
        Public Property StationId As Integer
        Public Property TestDateTimeUtc As DateTime
        Public Property AdditionalTestDateTimesUtc As List(Of DateTime)
        Public Property Separation As TimeSpan
        Public Property SequenceRanges As List(Of (Integer, Integer))

        Public Property MediaId As Integer
        Public Property ItemTitleId As Integer
        Public Property ItemAlbumId As Integer
        Public Property ArtistId As Integer
        Public Property IgnoreMediaId As Integer
        Public Property IgnoreLogReference As Integer
        Public Property NearestCount As Integer
    End Class

    Partial Friend Class SchedulingMetricsInfo

        ''' <summary>
        ''' Keyed by rule area. The constructor fills it with a zeroed counter for each of the seven
        ''' areas, and it is re-created on demand if it is ever Nothing.
        ''' </summary>
        Friend ItemsCheckedMetrics As Dictionary(Of RuleBase.RuleAreaEnum, ItemCheckHistorySourceCounts)

        ''' <summary>
        ''' Song rule counts go here. LinkRulesCheckedMetrics takes every other item type, because
        ''' AddCheckedRuleToMetrics only tests for Song.
        ''' </summary>
        Friend ReadOnly SongRulesCheckedMetrics As New Dictionary(Of RuleBase.RuleNumberEnum, RulesCheckedCounts)
        Friend ReadOnly LinkRulesCheckedMetrics As New Dictionary(Of RuleBase.RuleNumberEnum, RulesCheckedCounts)
        ''' <summary>
        ''' References of clocks already counted, so each clock contributes its rules only once; its
        ''' Count is reported as ClocksCounted for both item types.
        ''' </summary>
        Private _ClocksRulesCounted As New List(Of Integer)

        ''' <summary>
        ''' Running maximums of the rule count in any single category, taken across all counted
        ''' clocks.
        ''' </summary>
        Private _SongsMaxNumberRulesPerCategory As Integer
        Private _LinksMaxNumberRulesPerCategory As Integer

        Private Sub InitialiseCheckedMetrics()
            If ItemsCheckedMetrics Is Nothing Then

                ' these counts will all be zero by default
                ItemsCheckedMetrics = New Dictionary(Of RuleBase.RuleAreaEnum, SchedulingMetricsInfo.ItemCheckHistorySourceCounts) From {
                    {RuleBase.RuleAreaEnum.SongRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.SongTitleRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.SongArtistRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.SongArtistGroupRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.SongAlbumRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.LinkRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts},
                    {RuleBase.RuleAreaEnum.AdvertRules, New SchedulingMetricsInfo.ItemCheckHistorySourceCounts}
                }
            End If
        End Sub

        ''' <summary>
        ''' Records one separation check under the rule area of the given rule. NotChecked results
        ''' are ignored, and so are areas without a counter in the dictionary.
        ''' </summary>
        Friend Sub AddCheckedItemSeparationToMetrics(ruleNumber As RuleBase.RuleNumberEnum,
                                                     historySource As HistorySourceEnum)

            If historySource <> HistorySourceEnum.NotChecked Then

                If ItemsCheckedMetrics Is Nothing Then
                    InitialiseCheckedMetrics()
                End If

                Dim ruleArea As RuleBase.RuleAreaEnum = RuleBase.GetRuleArea(ruleNumber)
                If ItemsCheckedMetrics.ContainsKey(ruleArea) Then
                    ItemsCheckedMetrics(ruleArea).ItemSeparationChecked(historySource)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Same flow as the separation version, but it bumps the hour-protection counters instead.
        ''' </summary>
        Friend Sub AddCheckedItemHourProtectionToMetrics(ruleNumber As RuleBase.RuleNumberEnum,
                                                         historySource As HistorySourceEnum)

            If historySource <> HistorySourceEnum.NotChecked Then

                If ItemsCheckedMetrics Is Nothing Then
                    InitialiseCheckedMetrics()
                End If

                Dim ruleArea As RuleBase.RuleAreaEnum = RuleBase.GetRuleArea(ruleNumber)
                If ItemsCheckedMetrics.ContainsKey(ruleArea) Then
                    ItemsCheckedMetrics(ruleArea).ItemHourProtectionChecked(historySource)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Marks the rule as used in the category, creating its counter on first sight. A rule seen
        ''' again in the same category does not raise its category count.
        ''' </summary>
        Friend Sub AddCheckedRuleToMetrics(itemType As MyriadItemTypes, ruleNumber As RuleBase.RuleNumberEnum,
                                           categoryNumber As Integer)

            Dim rulesMetrics As Dictionary(Of RuleBase.RuleNumberEnum, RulesCheckedCounts) =
                    If(itemType = MyriadItemTypes.Song, SongRulesCheckedMetrics,
                       LinkRulesCheckedMetrics)

            If rulesMetrics.ContainsKey(ruleNumber) Then
                rulesMetrics(ruleNumber).RuleCheckedInCategory(categoryNumber)
            Else
                Dim rulesCheckedCounts As New RulesCheckedCounts
                rulesCheckedCounts.RuleCheckedInCategory(categoryNumber)
                rulesMetrics.Add(ruleNumber, rulesCheckedCounts)
            End If

        End Sub

        ''' <summary>
        ''' Sends one event per rule area with percentage measurements, then one event each for
        ''' songs and links with per-rule category counts.
        ''' </summary>
        Friend Sub ReportSchedulingMetrics(watcher As ObjectWatcher, isSchedulePlusEnabled As Boolean)
            ' Fixed to True, so SchedulerMode is always reported as "Enhanced".
            Dim isEnhanced = True
            Dim properties = New Dictionary(Of String, String) From {
                {"SchedulerMode", If(isEnhanced, "Enhanced", "Basic")},
                {"SchedulePlus", isSchedulePlusEnabled.ToString()}
            }

            ' Each percentage is source count times 100 over the total, rounded to a whole number.
            ' For example, 3 cache hits out of 8 checks gives 300/8 = 37.5, which rounds to 38.
            ' With a total of 0 the divisor is held at 1, so the result is 0 rather than a
            ' division by zero.
            For Each kvp In ItemsCheckedMetrics
                Dim measurements = New Dictionary(Of String, Double)() From {
                    {"TotalSeparationsChecked", kvp.Value.TotalSeparationsChecked},
                    {"SeparationFromCachePercentage", Math.Round(
                        CDbl(100 * kvp.Value.SeparationFromCache) / Max(kvp.Value.TotalSeparationsChecked, 1), 0)},
                    {"SeparationFromArtistGroupPercentage", Math.Round(
                        CDbl(100 * kvp.Value.SeparationFromArtistGroupCache) / Max(kvp.Value.TotalSeparationsChecked, 1), 0)},
                    {"SeparationFromSchedulingHoursPercentage", Math.Round(
                        CDbl(100 * kvp.Value.SeparationFromSchedulingHours) / Max(kvp.Value.TotalSeparationsChecked, 1))},
                    {"SeparationFromDatabasePercentage", Math.Round(
                        CDbl(100 * kvp.Value.SeparationFromDatabase) / Max(kvp.Value.TotalSeparationsChecked, 1), 0)},
                    {"TotalHourProtectionsChecked", kvp.Value.TotalHourProtectionsChecked},
                    {"HourProtectionFromCachePercentage", Math.Round(
                        CDbl(100 * kvp.Value.HourProtectionFromCache) / Max(kvp.Value.TotalHourProtectionsChecked, 1))},
                    {"HourProtectionFromArtistGroupCachePercentage", Math.Round(
                        CDbl(100 * kvp.Value.HourProtectionFromArtistGroupCache) / Max(kvp.Value.TotalHourProtectionsChecked, 1))},
                    {"HourProtectionFromSchedulingHoursPercentage", Math.Round(
                        CDbl(100 * kvp.Value.HourProtectionFromSchedulingHours) / Max(kvp.Value.TotalHourProtectionsChecked, 1))},
                    {"HourProtectionFromDatabasePercentage", Math.Round(
                        CDbl(100 * kvp.Value.HourProtectionFromDatabase) / Max(kvp.Value.TotalHourProtectionsChecked, 1))}
                }

                watcher.TrackEvent($"ItemsCheckedMetrics.{kvp.Key.ToString()}", properties, measurements)
            Next

            ' Links take LinkRulesCheckedMetrics, which also holds any non-song item types passed
            ' to AddCheckedRuleToMetrics.
            For Each itemType In {MyriadItemTypes.Song, MyriadItemTypes.Link}
                Dim rulesMetrics = If(itemType = MyriadItemTypes.Song,
                                      SongRulesCheckedMetrics, LinkRulesCheckedMetrics)

                ' RulesChecked lists the rule numbers seen for this item type, joined by commas,
                ' in dictionary order.
                Dim rulesProperties = New Dictionary(Of String, String) From {
                    {"SchedulerMode", "Enhanced"},
                    {"SchedulePlus", isSchedulePlusEnabled.ToString()},
                    {$"{itemType.EnumName}.RulesChecked", String.Join(",", rulesMetrics.Keys.Select(Function(key) key.ToString()))}
                }

                Dim rulesMeasurements As New Dictionary(Of String, Double)
                rulesMeasurements("ClocksCounted") = _ClocksRulesCounted.Count
                rulesMeasurements("MaxNumberRulesPerCategory") =
                    If(itemType = MyriadItemTypes.Song,
                       _SongsMaxNumberRulesPerCategory, _LinksMaxNumberRulesPerCategory)

                For Each kvp In rulesMetrics
                    ' CatCount is the number of distinct categories in which the rule was found
                    ' across all counted clocks.
                    rulesMeasurements($"{kvp.Key.ToString()}.CatCount") = kvp.Value.GetCategoryCount()
                Next

                watcher.TrackEvent($"{itemType.EnumName}.RulesCheckedMetrics", rulesProperties, rulesMeasurements)
            Next

        End Sub

        Public Sub New()
            ' Creating the area counters here means the loop in ReportSchedulingMetrics always has
            ' the seven areas to report, even if no checks were recorded.
            InitialiseCheckedMetrics()
        End Sub

        ''' <summary>
        ''' Ignores null inputs and clocks counted before. For each of songs and links, it collects
        ''' the distinct category numbers of the clock's items and keeps only the categories that
        ''' have criteria in the station settings. It then looks up each category's rule set,
        ''' records every rule against that category and tracks the largest rule count.
        ''' </summary>
        Friend Sub CountRulesFromClock(clock As Clock, rules As StationRules)

            If clock IsNot Nothing AndAlso rules IsNot Nothing AndAlso Not _ClocksRulesCounted.Contains(clock.ClockReference) Then
                _ClocksRulesCounted.Add(clock.ClockReference)

                For Each itemType In {MyriadItemTypes.Song, MyriadItemTypes.Link}
                    Dim categories As List(Of Integer) = Nothing
                    ' The category number is read from the third Information entry of each clock
                    ' item. For example, song items in categories 1, 1 and 3 give the list {1, 3}.
                    categories = clock.ClockItems.Where(Function(i) i.ItemType = itemType).
                        Select(Function(i) Convert.ToInt32(i.Information(2))).Distinct().ToList()

                    ' Only categories that have category-attribute criteria in the settings and
                    ' also appear on this clock go forward.
                    Dim categoryCriteria = rules.Settings.GetAttributeTypeCriteria(itemType, AttributeTypeInfo.AttributesTypeEnum.Category).
                        Where(Function(kvp) categories.Contains(kvp.Key)).ToList()

                    Dim maxNumberRules As Integer = 0
                    Dim categoriesRuleSet As Dictionary(Of Integer, RuleSet) =
                        If(itemType = MyriadItemTypes.Song, rules.SongCategoriesRuleSet, rules.LinkCategoriesRuleSet)

                    For Each kvp In categoryCriteria
                        Dim ruleSet As RuleSet = Nothing
                        ' Categories with no rule set are skipped. Continuing the example, if
                        ' category 1 has 4 rules and category 3 has 2, maxNumberRules ends at 4
                        ' and each of the 4 rules is marked for category 1.
                        If categoriesRuleSet.TryGetValue(kvp.Key, ruleSet) Then
                            If ruleSet.Rules.Count > maxNumberRules Then
                                maxNumberRules = ruleSet.Rules.Count
                            End If

                            For Each rule As RuleBase In ruleSet.Rules
                                AddCheckedRuleToMetrics(itemType, rule.RuleNumber, kvp.Key)
                            Next
                        End If
                    Next

                    If itemType = MyriadItemTypes.Song Then
                        ' This holds the largest rule count per category across all counted clocks.
                        _SongsMaxNumberRulesPerCategory = Math.Max(_SongsMaxNumberRulesPerCategory, maxNumberRules)
                    Else
                        ' For links, as for songs, the stored maximum is never lowered by a later
                        ' clock with fewer rules.
                        _LinksMaxNumberRulesPerCategory = Math.Max(_LinksMaxNumberRulesPerCategory, maxNumberRules)
                    End If
                Next
            End If

        End Sub

        Partial Friend Class ItemCheckHistorySourceCounts

            ' these are increased to the end stage at which a result is found
            Public TotalSeparationsChecked As Integer
            Public SeparationFromDatabase As Integer
            Public SeparationFromSchedulingHours As Integer
            Public SeparationFromArtistGroupCache As Integer
            Public SeparationFromCache As Integer

            Public TotalHourProtectionsChecked As Integer
            Public HourProtectionFromDatabase As Integer
            Public HourProtectionFromSchedulingHours As Integer
            Public HourProtectionFromCache As Integer
            Public HourProtectionFromArtistGroupCache As Integer

            ''' <summary>
            ''' The total is increased on every call. A source that matches no case still counts
            ''' toward the total, so the per-source counts can sum to less than it.
            ''' </summary>
            Public Sub ItemSeparationChecked(checkSource As HistorySourceEnum)
                TotalSeparationsChecked += 1
                Select Case checkSource
                    Case HistorySourceEnum.FromDatabase
                        SeparationFromDatabase += 1
                    Case HistorySourceEnum.FromSchedulingHours
                        SeparationFromSchedulingHours += 1
                    Case HistorySourceEnum.FromCache
                        SeparationFromCache += 1
                    Case HistorySourceEnum.FromArtistGroupCache
                        SeparationFromArtistGroupCache += 1
                End Select
            End Sub

            ''' <summary>
            ''' Mirrors ItemSeparationChecked for hour-protection checks, with the same
            ''' total-versus-source rule.
            ''' </summary>
            Public Sub ItemHourProtectionChecked(checkSource As HistorySourceEnum)
                TotalHourProtectionsChecked += 1
                Select Case checkSource
                    Case HistorySourceEnum.FromDatabase
                        HourProtectionFromDatabase += 1
                    Case HistorySourceEnum.FromSchedulingHours
                        HourProtectionFromSchedulingHours += 1
                    Case HistorySourceEnum.FromCache
                        HourProtectionFromCache += 1
                    Case HistorySourceEnum.FromArtistGroupCache
                        HourProtectionFromArtistGroupCache += 1
                End Select
            End Sub

        End Class

        Partial Friend Class RulesCheckedCounts
            ''' <summary>
            ''' Used as a set of category numbers. Every stored value is True, so repeated calls for
            ''' one category leave the count unchanged.
            ''' </summary>
            Private ReadOnly RuleUsedInCategories As New Dictionary(Of Integer, Boolean)

            Public Sub RuleCheckedInCategory(categoryNumber As Integer)
                RuleUsedInCategories(categoryNumber) = True
            End Sub

            Public Function GetCategoryCount() As Integer
                ' Counts the True entries, which here equals the number of distinct categories
                ' recorded.
                Return RuleUsedInCategories.Where(Function(kvp) kvp.Value).Count
            End Function

        End Class

    End Class

End Class
End Namespace

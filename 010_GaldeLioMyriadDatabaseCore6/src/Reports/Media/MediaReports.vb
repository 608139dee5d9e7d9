' Builds a media statistics report as rows of label, value and optional third-column items. It
' first adds library-wide totals and per item type counts and durations from the statistics that
' Media reads, then per-category counts and average lengths for the station given by
' AttributesStationId. Media and AttributesStationId must be set before the report runs. A second
' class adds scheduled-log fields to a report row.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Reports.Media

    Public Class MediaStatisticsReport : Inherits ReportBase

#Region "Properties"

        ''' <summary>
        ''' Used for both the statistics read and the station and schedule storage lookups.
        ''' </summary>
        Public Media As MyriadMedia
        ''' <summary>
        ''' Selects the station for the category section, separately from the StationId override.
        ''' </summary>
        Public AttributesStationId As Integer

#End Region

#Region "Overrides of ReportBase"

        Public Overrides ReadOnly Property UsesRunDates As Boolean = False
        Public Overrides ReadOnly Property StationId As Integer = -1
        Public Overrides ReadOnly Property ShowAlternatingRowColors As Boolean = True

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)
            Try
                Dim ro As ObjectResult(Of MyriadMedia.MediaStatistics) = Await Media.ReadMediaStatisticsAsync(True)
                ' A Nothing result object or result skips only the totals section; the station
                ' section below still runs.
                Dim stats As MyriadMedia.MediaStatistics = ro?.Result
                If stats IsNot Nothing Then
                    results.Add(New ReportItem(MediaResources.TotalNumberMediaItemsColonText, stats.TotalItemCount.ToString))
                    ' %d, %h and %m pick out the day, hour and minute components, so 26 hours 30
                    ' minutes shows as 1 day, 2 hours, 30 minutes with the localised unit words.
                    results.Add(New ReportItem(MediaResources.TotalDurationAllMediaItemsColonText, $"{stats.TotalDuration:%d} {DateTimeResources.DaysText}, {stats.TotalDuration:%h} {DateTimeResources.HoursText}, {stats.TotalDuration:%m} {DateTimeResources.MinutesText}"))
                    ' An empty item serves as a blank spacer row.
                    results.Add(New ReportItem())
                    results.Add(New ReportItem(MediaResources.TotalMediaItemCountByItemTypeColonText, ""))
                    ' Rows follow the order of the item type keys.
                    For Each pair In From item In stats.ItemTypes Order By item.Key Select item
                        Dim [is] = pair.Value
                        results.Add(New ReportItem(CStr(pair.Key.MediaItemTypePluralEnumDescription), [is].Count.ToString) With {
                            .ThirdColumn = $"{[is].TotalDuration:%d} {DateTimeResources.DaysText}, {[is].TotalDuration:%h} {DateTimeResources.HoursText}, {[is].TotalDuration:%m} {DateTimeResources.MinutesText}"
                        })
                    Next
                End If
                ' Runs whether or not statistics were found.
                Dim station = Await Media.MyriadDatabase.ReadStationInfoAsync(AttributesStationId, True)
                If station IsNot Nothing Then
                    With Media.MyriadDatabase.ScheduleStorage
                        ' The category section is added only when this read returns True; the
                        ' per-category dictionary is read after it.
                        If .ReadStationsItemCounts(AttributesStationId, True) Then
                            results.Add(New ReportItem())
                            results.Add(New ReportItem(MediaResources.CategorySummariesForStationText, station.StationName))
                            results.Add(New ReportItem())
                            ' Guards the indexer below so a station with no counts adds only the
                            ' heading rows.
                            If .AllStationsItemCountPerCategory.ContainsKey(AttributesStationId) Then
                                ' Each item type gets a heading row, one row per category sorted
                                ' by category, and a trailing spacer.
                                For Each grouping In (From item In .AllStationsItemCountPerCategory(AttributesStationId) Group By item.ItemType Into Categories = Group Order By ItemType).ToList
                                    results.Add(New ReportItem($"{grouping.ItemType.MediaItemTypePluralEnumDescription} categories:", ""))
                                    For Each catCount In From category In grouping.Categories.ToList Order By category.ItemCategory
                                        ' Falls back to the category number as text when no
                                        ' attribute description exists.
                                        Dim catDesc As String = If(catCount.AttributeInfo Is Nothing, CStr(catCount.ItemCategory), $"{catCount.AttributeInfo.Description}")
                                        results.Add(New ReportItem($"{catDesc}", catCount.GetAllItemsCount.ToString) With {
                                            .ThirdColumn = String.Format(GeneralResources.AverageLengthColonText, TrimmedTime(catCount.GetAllItemsLength, TrimTimeParts.LMinsSecs))
                                        })
                                    Next
                                    results.Add(New ReportItem())
                                Next
                            End If
                        End If
                    End With
                End If
                ' Returns True even when either section was skipped.
                Return True
            Catch ex As Exception
                ' Any exception from the reads is reported according to SilentMode and turns into
                ' a False result.
                ReportError("reading the media statistics", ex, SilentMode, True)
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace

Namespace Reports.ScheduledLog

    ''' <summary>
    ''' A report row that also carries scheduled-log data: station, hour, titles, media id, status,
    ''' and the estimated start both as a UTC Date and as a string.
    ''' </summary>
    Public Class ScheduledMediaItemReportItem : Inherits ReportItem

#Region "Properties"

        Public Property StationId As Integer
        Public Property ScheduledHour As String
        Public Property ItemTitle As String
        Public Property ItemSubTitle As String
        Public Property MediaId As Integer
        Public Property EstimatedStartDateTimeUtc As Date
        Public Property EstimatedStartDateTime As String
        Public Property Status As String

#End Region

    End Class

End Namespace

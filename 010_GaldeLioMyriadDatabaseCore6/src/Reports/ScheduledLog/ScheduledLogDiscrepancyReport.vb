' Builds a report of scheduled log items hour by hour across the report's start and end dates,
' with one row per log item, skipping end-of-log markers, and a placeholder row for any hour that
' has no entries. Before the hour loop it loads location names for playout, playout engine and
' schedule software, but only when the log's database is a MyriadDatabase, so rows can name where
' an item was last edited. Each row's status text joins the item's drop, soft-delete or bad flag,
' its played state and its last major edit action. Log and MyriadDatabase must both be set before
' the report runs.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Reports.ScheduledLog
Public Class ScheduledLogDiscrepancyReport
    Inherits ReportBase
    Public Overrides ReadOnly Property StationId As Integer
        Get
            ' Returns -1 while no log is assigned.
            Return If(Me.Log Is Nothing, -1, Me.Log.StationId)
        End Get
    End Property

    Public Class DiscrepancyReportItem
        Inherits ReportItem
        ''' <summary>
        ''' for export purposes
        ''' </summary>
        Public Property ScheduledHour As String
        Public Property MediaId As Integer?
        Public Property Title As String
        Public Property Artist As String
        Public Property ItemType As String
        Public Property Category As String
        Public Property Status As String
        Public Property LocationId As Integer
        Public Property LocationName As String
        Public Sub New()
        End Sub

        Public Sub New(ByVal scheduledHour As String, ByVal title As String)
            Me.ScheduledHour = scheduledHour
            Me.Title = title
        End Sub

        ''' <summary>
        ''' The reference holds either the item's sequence or, for a missing hour, that hour's
        ''' starting sequence.
        ''' </summary>
        Public Sub New(ByVal newReference As Object, ByVal scheduledHour As String, ByVal title As String)
            Me.Reference = newReference
            Me.ScheduledHour = scheduledHour
            Me.Title = title
        End Sub

    End Class

    ''' <summary>
    ''' Returns False when there is no log or cancellation is seen straight after an hour is read,
    ''' and True once the loop ends, including when cancellation stops it at the loop test.
    ''' </summary>
    Protected Overrides Async Function DoCreateReportWorkAsync(ByVal results As System.Collections.Generic.IList(Of ReportItem),
                                            ByVal progress As ProgressClass,
                                            ByVal props As System.Collections.Generic.Dictionary(Of String, String),
                                            ByVal metrics As System.Collections.Generic.Dictionary(Of String, Double),
                                            ByVal ct As System.Threading.CancellationToken) As Task(Of Boolean)
        If Log Is Nothing Then Return False
        Dim m_log = Log
        'must have a log
        Dim locationInfos As New Dictionary(Of Integer, LocationInfo)
        ' Only a MyriadDatabase can read location infos; in other cases the dictionary stays
        ' empty, so rows get a LocationId but no LocationName.
        If TypeOf (m_log.MyriadDatabaseBasic) Is MyriadDatabase Then
            Dim db = TryCast(m_log.MyriadDatabaseBasic, MyriadDatabase)
            Dim infos = Await db.ReadLocationInfosAsync(New MyriadDatabase.ReadLocationParams With {.SoftwareTypes = New List(Of LocationInfo.SoftwareTypeEnum)(
                {
                    LocationInfo.SoftwareTypeEnum.Playout, LocationInfo.SoftwareTypeEnum.PlayoutEngine,
                    LocationInfo.SoftwareTypeEnum.Schedule
                })})
            If infos IsNot Nothing Then
                For Each info In infos
                    ' Dictionary.Add throws if two infos share a LocationId.
                    locationInfos.Add(info.LocationId, info)
                Next
            End If
        Else
            ' Keeps an await on this path as well, so the method is asynchronous in both branches.
            Await Task.Yield
        End If

        Dim logHour = Me.StartDateUtc
        ' The end date is inclusive: from 10:00 to 12:00 reads the hours 10:00, 11:00 and 12:00.
        Do Until logHour > Me.EndDateUtc Or ct.IsCancellationRequested
            If progress IsNot Nothing Then
                progress.CurrentActionCaption = String.Format(Localisation.My.Resources.GeneralResources.ReadingValueText,
                                                        logHour.ToLocalTime.ToString("f"))
                ' Elapsed share of the whole range as a percentage: with a range of 10:00 to
                ' 14:00, the 11:00 hour gives 100 * (1 / 4) = 25.
                progress.CurrentActionProgress = 100 * ((logHour.Ticks - Me.StartDateUtc.Ticks) / (Me.EndDateUtc.Ticks - Me.StartDateUtc.Ticks))
            End If

            ' Reads every sequence from the hour's start index up to its last index, without
            ' additional info.
            Dim logEntries = m_log.ReadItems(MyriadLog.GetSequenceWithHourStartIndex(logHour), MyriadLog.GetSequenceWithLastIndex(logHour), LogItemAdditionalInfoEnum.None, "", Me.SilentMode)
            If ct.IsCancellationRequested Then
                Return False
            End If
            ' A null or empty result adds a row whose title is the localised hour-missing text.
            If logEntries Is Nothing OrElse logEntries.Count = 0 Then
                'add an item called 'hour missing'
                results.Add(New DiscrepancyReportItem(MyriadLog.GetSequenceWithHourStartIndex(logHour),
                                                      logHour.ToLocalTime.ToString("f"),
                                                 My.Resources.DatabaseResources.HourMissingFromScheduledLogText))
            Else
                For Each entry In logEntries
                    Select Case entry.ItemType
                        ' End-of-log markers produce no row.
                        Case MyriadItemTypes.EndOfLog
                        Case Else
                            Dim resultItem = New DiscrepancyReportItem(entry.ItemSequence,
                                                                       entry.EstimatedStartDateTimeUtc.ToLocalTime.ToString("f"),
                                                                       entry.ItemTitle)
                            ' LastEditLocationId is nullable; when it is Nothing the comparison
                            ' gives Nothing, which If treats as False, so only positive ids are
                            ' used.
                            If entry.LastEditLocationId > 0 Then
                                resultItem.LocationId = entry.LastEditLocationId.Value
                                If locationInfos.ContainsKey(entry.LastEditLocationId.Value) Then
                                    resultItem.LocationName = locationInfos(entry.LastEditLocationId.Value).LocationName
                                End If
                            End If
                            ' A zero MediaId leaves the property as Nothing.
                            If entry.MediaId <> 0 Then
                                resultItem.MediaId = entry.MediaId
                            End If
                            ' A start time equal to the default DateTime means no estimate, so the
                            ' sequence base time is shown instead.
                            If entry.EstimatedStartDateTimeUtc = Nothing Then
                                resultItem.ScheduledHour = entry.SequenceBaseDateTimeUtc.ToLocalTime.ToString("f")
                            End If
                            resultItem.Artist = entry.ItemSubTitle
                            resultItem.ItemType = entry.ItemTypeDescription(ItemDescriptionTypeEnum.Long)
                            ' Information(2) is taken as the category id for this item type; the
                            ' row gets an empty string when no attribute is found.
                            resultItem.Category = If(Me.MyriadDatabase.GetStationAttribute(Me.Log.AttributesStationId,
                                                                                  CType(entry.ItemType, MediaItemTypes),
                                                                                  AttributeTypeInfo.AttributesTypeEnum.Categories,
                                                                                  CInt(entry.Information(2)))?.Description, "")
                            Dim m_status As String = ""

                            ' At most one of dropped, soft-deleted or bad is added, checked in
                            ' that order.
                            If entry.ItemStatus.HasFlag(LogItemStatusEnum.Dropped) Then
                                m_status &=
                               My.Resources.DatabaseResources.DroppedAutotrimText & ", "
                            ElseIf entry.ItemStatus.HasFlag(LogItemStatusEnum.SoftDeleted) Then
                                m_status &= My.Resources.DatabaseResources.SoftdeletedText & ", "
                            ElseIf entry.ItemStatus.HasFlag(LogItemStatusEnum.Bad) Then
                                m_status &= My.Resources.DatabaseResources.NotScheduledText & ", "
                            End If
                            If Not entry.HasPlayed Then
                                m_status &= My.Resources.DatabaseResources.NotPlayedText & ", "
                            End If

                            If entry.LastMajorEditAction IsNot Nothing Then
                                Select Case entry.LastMajorEditAction.Value
                                    ' Skipped here because the SoftDeleted status flag above
                                    ' already covers it.
                                    Case LogItem.LastMajorEditActionEnum.SoftDeleted
                                        'will be handled in the softdelete article block
                                    Case Else
                                        ' Appended without a trailing separator, so it always ends
                                        ' the list.
                                        m_status &= EnumFunctions.EnumDescription(entry.LastMajorEditAction.Value)
                                End Select
                            End If

                            ' Trimming first lets the final comma be removed: "Dropped, Not
                            ' played, " becomes "Dropped, Not played," and then "Dropped, Not
                            ' played".
                            m_status = m_status.Trim
                            If m_status.EndsWith(",") Then m_status = m_status.Substring(0, m_status.Length - 1)
                            resultItem.Status = m_status
                            results.Add(resultItem)
                    End Select
                Next
            End If
            ' Steps exactly one hour from StartDateUtc, so every hour keeps the same minutes and
            ' seconds as the start.
            logHour += TimeSpan.FromHours(1)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Used for the category lookups, separately from the log's own database; it must be set before
    ''' the report runs.
    ''' </summary>
    Public MyriadDatabase As MyriadDatabaseBase
    Public Log As ILog
    ''' <summary>
    ''' True, so the report is driven by its start and end dates.
    ''' </summary>
    Public Overrides ReadOnly Property UsesRunDates() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShowFilters() As Boolean
        Get
            Return True
        End Get
    End Property


End Class





End Namespace

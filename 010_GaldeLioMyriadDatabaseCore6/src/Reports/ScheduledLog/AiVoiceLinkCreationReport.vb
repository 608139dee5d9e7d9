' Builds a per-hour report of AI voice link text for one station and the run date range. It reads
' user-history events from the directory database and adds up the word count and non-whitespace
' character count of each event's notes, with one item for each UTC hour the events affect.
' DoCreateReportWorkAsync groups the events in a dictionary keyed by hour, sorts the groups by
' hour and adds a final totals row. DirectoryDatabase and MyriadDatabase must both be assigned
' before the report runs, because the parameterless constructor sets neither of them.
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace Reports.ScheduledLog

    Public Class AiVoiceLinkCreationReportParams
        Public Property StartDateTimeUtc As Date
        Public Property EndDateTimeUtc As Date
        Public Property StationId As Integer
    End Class

    Public Class AiVoiceLinkCreationReport
        Inherits ReportBase

#Region "Overrides for ReportBase"

        Public Overrides ReadOnly Property UsesRunDates As Boolean = True
        Public Overrides ReadOnly Property StationId As Integer

#End Region

        Public MyriadDatabase As MyriadDatabase
        Public DirectoryDatabase As DirectoryDatabase

        Public Sub New()
            TitlePrefix = My.Resources.VoiceResources.AiVoiceLinkCreationReportText
        End Sub

        Public Sub New(database As MyriadDatabase, stationId As Integer)
            Me.New()
            Me.MyriadDatabase = database
            ' Writes the backing field of the read-only StationId override, so the station passed
            ' here is the one whose directory events are searched.
            _StationId = stationId
        End Sub

        Public Class AiVoiceLinkCreationReportItem
            Inherits ReportItem
            'AI MetaData title
            'metadata date
            'metadata word-count
            'metadata character-count

            Public Property Caption As String
            Public Property AffectsHourDateTimeUtc As Date?
            Public Property WordCount As Integer
            Public Property CharacterCount As Integer
        End Class

        Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)

            ' Without a directory database there is nothing to search, so the report fails instead
            ' of returning an empty result.
            If DirectoryDatabase Is Nothing Then Return False

            Try

                ' Keyed by hour, so every event in the same hour adds to one item and each hour
                ' appears only once in the results.
                Dim reportItemsByHour As New Dictionary(Of Date, AiVoiceLinkCreationReportItem)

                'get the search params to give to the directory
                Dim searchParams As New EventsSearchParams

                'some fixed parts
                searchParams.ApplicationArea = New BrComboBoxItem With {.Key = 2004}
                searchParams.LogEvent = New BrComboBoxItem With {.Key = 202}

                'the date range
                searchParams.StartDate = StartDateUtc.ToLocalTime
                ' The run dates are held in UTC but the directory search is given local times, so
                ' both ends of the range are converted.
                searchParams.EndDate = EndDateUtc.ToLocalTime

                'the database / station
                searchParams.DatabaseStation = MyriadDatabase.GetDirectoryEventDatabaseStation(StationId)

                Dim events = Await DirectoryDatabase.ReadEventsAsync(searchParams, True)

                'loop through each part of the voice link
                For p = 0 To events.Count - 1
                    ' In VB the / operator returns a Double, so with 20 events the fifth one (p =
                    ' 4) reports 20 percent.
                    If progress IsNot Nothing Then progress.CurrentActionProgress = 100 * (p / events.Count)
                    If ct.IsCancellationRequested Then
                        Return False
                    End If

                    Dim item = events(p)

                    'determine what hour this item affected
                    Dim thisHour As Date = RoundDownToHour(item.DateTime1Utc)
                    If thisHour < Date.MinValue Then thisHour = Date.MinValue

                    Dim reportItem As AiVoiceLinkCreationReportItem = Nothing
                    If Not reportItemsByHour.TryGetValue(thisHour, reportItem) Then
                        'create a report item for this hour
                        reportItem = New AiVoiceLinkCreationReportItem With {
                            .AffectsHourDateTimeUtc = thisHour
                        }
                        ' An hour equal to Date.MinValue gets the non-log caption instead of a
                        ' formatted local date and time.
                        If thisHour > Date.MinValue Then
                            reportItem.Caption = CStr(New Publishing6.UtcToNiceLocalDateTimeConverter().Convert(thisHour, Nothing, Nothing, Nothing))
                        Else
                            reportItem.Caption = My.Resources.DatabaseResources.NonLogText
                        End If
                        reportItem.Reference = thisHour
                        reportItemsByHour.Add(thisHour, reportItem)
                    End If

                    'add metadata to the report item for this hour 
                    If item.Notes > "" Then
                        reportItem.WordCount += GetWordCount(item.Notes)
                        ' Only non-whitespace characters are counted, so "Hi there" adds 7. Notes
                        ' that are empty or Nothing fail the test above and add nothing.
                        reportItem.CharacterCount += item.Notes.Count(Function(c As Char) Not Char.IsWhiteSpace(c))
                    End If

                Next

                ' The totals are summed across the hour items after the loop, so they equal the
                ' sums of every item that will be listed.
                Dim totalWordCount = reportItemsByHour.Values.Select(Function(r) r.WordCount).Sum
                Dim totalCharacterCount = reportItemsByHour.Values.Select(Function(r) r.CharacterCount).Sum


                'add the collected report items to the results of the report        
                results.Clear()
                ' Sorting by hour puts any Date.MinValue group first. The totals row is added
                ' after this loop, so it always comes last.
                For Each item In reportItemsByHour.Values.OrderBy(Function(r) r.AffectsHourDateTimeUtc)
                    results.Add(item)
                Next

                'add the totals to the results
                results.Add(New AiVoiceLinkCreationReportItem With {.Caption = GeneralResources.TotalsColonText, .WordCount = totalWordCount, .CharacterCount = totalCharacterCount})

                Return True
            Catch ex As Exception
                ' Any error is reported using the SilentMode setting, and execution then falls
                ' through to return False.
                ReportError(My.Resources.VoiceResources.ReadingAiVoiceLinkInformationFromUserHistoryToCreateReportText, ex, SilentMode)
            End Try

            Return False
        End Function

    End Class

End Namespace

' Builds a traffic report for a station by reading a road-events RSS feed and, optionally, a Tube
' line status XML document. ReadFromSourceAsync is the entry point. It starts the road download
' and, when IncludeTFLStatus is set, the Tube download as parallel tasks. It waits at most ten
' seconds for both, then merges the results into one sorted and grouped TrafficReport. ProcessFeed
' keeps only feed items within IncidentRadiusKm of ComparisonLocation and turns them into
' prioritised TrafficIncident objects. Both Settings and ComparisonLocation are shared state that
' must be assigned before a read.
Imports System.Device.Location
Imports System.Globalization
Imports System.ServiceModel.Syndication
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.StationSettings.TrafficSettings
Imports System.Xml
Imports <xmlns:lul="http://webservices.lul.co.uk/">

Namespace SmartInfo.Traffic
    ''' <summary>
    ''' Each download failure becomes an Essential Alert incident rather than an exception. This
    ''' lets the caller always show why data is missing.
    ''' </summary>
    Public Class HighwaysEnglandProvider
        Implements ISmartInfoTrafficProvider

        Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
            Get
                Return "HighwaysEngland"
            End Get
        End Property

        Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
            Get
                Return "Traffic and Travel - Highways England"
            End Get
        End Property

        ''' <summary>
        ''' Holds the region, the radius and the Tube-status switch. While it is Nothing, both
        ''' ReadFromSourceAsync and ProcessFeed return Nothing.
        ''' </summary>
        Public Settings As HighwaysEnglandSettingsClass

        ''' <summary>
        ''' Centre point for the radius filter in ProcessFeed. Each item's distance is measured from
        ''' here.
        ''' </summary>
        Public ComparisonLocation As GeoCoordinate

        ''' <summary>
        ''' Converts a loaded feed into a report whose incidents are sorted by Type, then by
        ''' descending Priority. Items without both coordinates, items outside the radius, and items
        ''' whose processing throws are silently left out. The silentMode argument is passed in but
        ''' not read here.
        ''' </summary>
        Private Function ProcessFeed(feed As SyndicationFeed, silentMode As Boolean) As TrafficReport
            If feed Is Nothing Then Return Nothing

            If Settings Is Nothing Then Return Nothing


            Dim result As New TrafficReport

            'Set the LastUpdated from the feed
            With feed
                ' A bad or missing feed timestamp is ignored, leaving LastUpdatedUtc at its
                ' default instead of failing the whole report.
                Try
                    result.LastUpdatedUtc = .LastUpdatedTime.UtcDateTime
                Catch ex As Exception

                End Try
            End With

            Dim incidents As New List(Of TrafficIncident)

            ' Each item is handled independently, so one malformed entry cannot stop the rest from
            ' being read.
            For Each theItem In feed.Items
                ' Reads extension elements named latitude and longitude with no namespace. Only
                ' the first value of each is used below.
                Dim latTagList = theItem.ElementExtensions.ReadElementExtensions(Of String)("latitude", "")
                Dim longTagList = theItem.ElementExtensions.ReadElementExtensions(Of String)("longitude", "")

                If Not latTagList Is Nothing AndAlso latTagList.Count > 0 Then
                    If Not longTagList Is Nothing AndAlso longTagList.Count > 0 Then
                        ' This Try wraps the whole item. A failed number parse, a failed distance
                        ' calculation (for example with an unset or unknown ComparisonLocation),
                        ' or a missing Title or Summary drops just this item.
                        Try
                            'Both coordinates are there. Let's filter

                            Dim itemLocation = New GeoCoordinate(Convert.ToDouble(latTagList.First(), CultureInfo.InvariantCulture), Convert.ToDouble(longTagList.First(), CultureInfo.InvariantCulture))

                            ' GetDistanceTo returns metres, so dividing by 1000 gives km. For
                            ' example, a distance of 12,400 m gives 12.4, which passes a radius of
                            ' 15 but not one of 10.
                            Dim distancekM = Math.Abs(itemLocation.GetDistanceTo(ComparisonLocation) / 1000)

                            If distancekM <= Settings.IncidentRadiusKm Then
                                ' The overallStart and overallEnd extensions may be absent.
                                ' FirstOrDefault then yields Nothing, which the > "" test below
                                ' treats like an empty string.
                                Dim overallStartStr = theItem.ElementExtensions.ReadElementExtensions(Of String)("overallStart", "").FirstOrDefault
                                Dim overallEndStr = theItem.ElementExtensions.ReadElementExtensions(Of String)("overallEnd", "").FirstOrDefault
                                ' MinValue acts as a "no start time" marker. It disables the
                                ' time-based priority adjustment further down if the string is
                                ' missing or fails to parse.
                                Dim overallStartTime As DateTime = DateTime.MinValue
                                If overallStartStr > "" Then
                                    Try
                                        ' The value is parsed in UTC mode so that it can be
                                        ' compared directly with DateTime.UtcNow later.
                                        overallStartTime = XmlConvert.ToDateTime(overallStartStr, XmlDateTimeSerializationMode.Utc).ToUniversalTime
                                    Catch ex As Exception

                                    End Try
                                End If


                                ' The end time is parsed the same way, but nothing below reads
                                ' overallEndTime.
                                Dim overallEndTime As DateTime = DateTime.MinValue
                                If overallEndStr > "" Then
                                    Try
                                        overallEndTime = XmlConvert.ToDateTime(overallEndStr, XmlDateTimeSerializationMode.Utc).ToUniversalTime
                                    Catch ex As Exception

                                    End Try
                                End If

                                Dim ti As New TrafficIncident

                                With ti
                                    .Headline = theItem.Title.Text
                                    .MainText = theItem.Summary.Text
                                    .ID = theItem.Id
                                    .LastUpdatedUtc = theItem.PublishDate.UtcDateTime
                                    ' Road is the default type. A roadworks category can override
                                    ' it in the loop below.
                                    .Type = TrafficIncident.TypeEnum.Road

                                    'Now check the category to get some more details
                                    For Each category In theItem.Categories
                                        Select Case category.Name.ToLower
                                            Case "roadworks", "road works"
                                                .Type = TrafficIncident.TypeEnum.Roadworks
                                            ' Congestion is matched explicitly so that it keeps
                                            ' the current priority and does not fall into the Case
                                            ' Else text checks.
                                            Case "congestion"
                                            Case "no delay"
                                                .Priority = TrafficIncident.PriorityEnum.Information
                                            Case Else
                                                ' Severity words are tested in the order severe,
                                                ' moderate, minor, and the first match wins. So a
                                                ' category containing both "severe" and "minor" is
                                                ' treated as Essential.
                                                If category.Name.IndexOf("severe", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                                    .Priority = TrafficIncident.PriorityEnum.Essential
                                                Else
                                                    If category.Name.IndexOf("moderate", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                                        .Priority = TrafficIncident.PriorityEnum.Urgent
                                                    Else
                                                        If category.Name.IndexOf("minor", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                                            .Priority = TrafficIncident.PriorityEnum.Important
                                                        Else
                                                            ' An unrecognised category becomes the additional
                                                            ' text only when HasAdditionalInformation is false.
                                                            ' This normally keeps the first such category.
                                                            If Not .HasAdditionalInformation Then .AdditionalInformation = category.Name
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    Next
                                    ' The adjustment applies only when Priority's numeric value
                                    ' exceeds 1 and a start time was parsed. The And evaluates
                                    ' both sides, which is harmless here. Events that have already
                                    ' started (negative difference) keep their priority. For
                                    ' example, a start 30 hours ahead gives TotalDays 1.25 and
                                    ' becomes Information. A start 5 hours ahead becomes Routine.
                                    ' A start 30 minutes ahead becomes Important.
                                    If CInt(.Priority) > 1 And overallStartTime > DateTime.MinValue Then
                                        Dim timeDifference = overallStartTime - DateTime.UtcNow
                                        If timeDifference.TotalDays >= 1 Then
                                            .Priority = TrafficIncident.PriorityEnum.Information
                                        Else
                                            If timeDifference.TotalHours >= 2 Then
                                                .Priority = TrafficIncident.PriorityEnum.Routine
                                            Else
                                                If timeDifference.TotalHours > 0 Then
                                                    .Priority = TrafficIncident.PriorityEnum.Important
                                                End If
                                            End If
                                        End If


                                    End If

                                End With

                                incidents.Add(ti)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next

            ' Sorting by Type puts incidents of the same enum type together. Within a type, the
            ' higher numeric Priority comes first.
            incidents = incidents.OrderBy(Function(i As TrafficIncident) i.Type).ThenByDescending(Function(i As TrafficIncident) i.Priority).ToList

            result.Incidents = incidents

            Return result

        End Function

        ''' <summary>
        ''' Downloads the Tube line status document and makes one PublicTransport incident per child
        ''' element of the root. A failed download returns a one-item list holding an Essential
        ''' Alert. A failure while walking the elements returns Nothing.
        ''' </summary>
        Private Function ReadTFLTubeStatus(silentMode As Boolean) As List(Of TrafficIncident)
            Dim result As New List(Of TrafficIncident)

            Dim theUri = "https://api.tfl.gov.uk/trackernet/LineStatus?App_key=YOUR_TFL_APP_KEY"

            Dim statusXml As XElement = Nothing
            Try
                ' XElement.Load fetches and parses the whole document synchronously. That is
                ' acceptable here because the caller runs this method inside Task.Run.
                statusXml = XElement.Load(theUri.ToString)
            Catch ex As Exception
                ' ReportError's returned text becomes the body of the alert. Its last two
                ' arguments are passed as True and False.
                Dim errorMessage = ReportError("reading the Tube Lines status information", ex, True, False)
                Return New List(Of TrafficIncident) From {
                            New TrafficIncident With {
                                .LastUpdatedUtc = System.DateTime.UtcNow,
                                .Headline = "Could not download Tube status from TFL",
                                .Priority = TrafficIncident.PriorityEnum.Essential,
                                .MainText = errorMessage,
                                .Type = TrafficIncident.TypeEnum.Alert
                            }
                        }
            End Try

            ' Load either returns an element or throws, so this is a defensive check that returns
            ' Nothing rather than an empty list.
            If statusXml Is Nothing Then
                Return Nothing
            End If

            Try
                For Each lineElement In statusXml.Elements
                    ' A failure on one line element skips only that line.
                    Try
                        Dim ti As New TrafficIncident With {.Type = TrafficIncident.TypeEnum.PublicTransport}
                        With ti
                            .LastUpdatedUtc = System.DateTime.UtcNow
                            ' The XML axis properties use the lul namespace declared in the
                            ' Imports. Appending "" turns a missing attribute (Nothing) into an
                            ' empty string, so the ToLower and comparisons below cannot fail on
                            ' null.
                            Dim lineName = lineElement.<lul:Line>.@Name & ""
                            Dim statusDetails = lineElement.@StatusDetails & ""
                            Dim statusDescription = lineElement.<lul:Status>.@Description & ""

                            ' Matching is on the lower-cased name, so feed capitalisation does not
                            ' matter. Each case sets only the prefix colours. Unlisted names,
                            ' including an empty name, get white text on the same background as
                            ' trams.
                            Select Case lineName.ToLower
                                Case "bakerloo"
                                    .HeadlinePrefixBackColor = Color.FromRgb(174, 97, 24)
                                    .HeadlinePrefixForeColor = Colors.White
                                Case "central"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(228, 31, 31)
                                Case "circle"
                                    .HeadlinePrefixForeColor = Color.FromRgb(17, 56, 146)
                                    .HeadlinePrefixBackColor = Color.FromRgb(248, 212, 45)
                                Case "district"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(0, 114, 41)
                                Case "dlr"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(0, 187, 180)
                                Case "hammersmith and city"
                                    .HeadlinePrefixForeColor = Color.FromRgb(17, 56, 146)
                                    .HeadlinePrefixBackColor = Color.FromRgb(232, 153, 168)
                                Case "jubilee"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(104, 110, 114)
                                Case "metropolitan"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(137, 50, 103)
                                Case "northern"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.Black
                                Case "overground"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(248, 108, 0)
                                Case "piccadilly"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(4, 80, 161)
                                Case "victoria"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(0, 159, 224)
                                Case "waterloo and city"
                                    .HeadlinePrefixForeColor = Color.FromRgb(17, 56, 146)
                                    .HeadlinePrefixBackColor = Color.FromRgb(112, 195, 206)
                                Case "elizabeth line"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.Purple
                                Case "trams"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(0, 186, 25)
                                Case "lioness"
                                    .HeadlinePrefixForeColor = Colors.Black
                                    .HeadlinePrefixBackColor = Colors.Yellow
                                Case "mildmay"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.Blue
                                Case "windrush"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.Red
                                Case "weaver"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.Maroon
                                Case "suffragette"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.DarkGreen
                                Case "liberty"
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Colors.DimGray
                                Case Else
                                    .HeadlinePrefixForeColor = Colors.White
                                    .HeadlinePrefixBackColor = Color.FromRgb(0, 186, 25)
                            End Select

                            ' The line name shows as the coloured prefix and the status
                            ' description as the headline. The longer details text is used as the
                            ' body when present, otherwise the description is repeated.
                            .HeadlinePrefix = lineName
                            .Headline = statusDescription
                            If statusDetails > "" Then
                                .MainText = statusDetails
                            Else
                                .MainText = statusDescription
                            End If

                            ' This match is case-sensitive and exact, unlike the line-name match.
                            ' A description that is not listed leaves Priority at the
                            ' TrafficIncident default.
                            Select Case statusDescription
                                Case "Closed", "Suspended", "Planned Closure", "Severe Delays", "Not Running", "Service Closed"
                                    .Priority = TrafficIncident.PriorityEnum.Essential
                                Case "Special Service", "Part Suspended", "Part Closure", "Part Closed", "Issues Reported", "Diverted"
                                    .Priority = TrafficIncident.PriorityEnum.Urgent
                                Case "Reduced Service", "Bus Service", "Minor Delays", "Exit Only", "No Step Free Access", "Change of frequency"
                                    .Priority = TrafficIncident.PriorityEnum.Important
                                Case "Good Service", "No Issues"
                                    .Priority = TrafficIncident.PriorityEnum.Routine
                                Case "Information"
                                    .Priority = TrafficIncident.PriorityEnum.Information
                            End Select

                        End With

                        result.Add(ti)
                    Catch ex As Exception

                    End Try
                Next
                ' Returns the list even when it is empty, for example if the root had no children.
                Return result
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when Settings is unset, or when the downloads have not both finished
        ''' within the ten-second limit. Otherwise it returns a merged report.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
            If Settings Is Nothing Then Return Nothing

            Dim result = New List(Of Task)

            ' The road feed runs on a thread-pool task because XmlReader.Create and
            ' SyndicationFeed.Load block while downloading.
            Dim highwaysTask = Task.Run(Of TrafficReport)(
                Function()
                    ' This all-regions feed is the fallback for any Region value not listed in the
                    ' Select Case below.
                    Dim theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents.xml"
                    Select Case Settings.Region
                        Case StationSettings.HighwaysEnglandRegionsEnum.EastMidlands
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/East%20Midlands.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.Eastern
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/Eastern.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.NorthEast
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/North%20East.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.NorthWest
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/North%20West.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.SouthEast
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/South%20East.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.SouthWest
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/South%20West.xml"
                        Case StationSettings.HighwaysEnglandRegionsEnum.WestMidlands
                            theUri = "http://m.highwaysengland.co.uk/feeds/rss/AllEvents/West%20Midlands.xml"
                    End Select

                    Try
                        Using highways_reader = XmlReader.Create(theUri)

                            ' SyndicationFeed.Load reads the whole feed into memory. That is why
                            ' the reader can be closed before ProcessFeed runs.
                            Dim syndicationFeed As SyndicationFeed = SyndicationFeed.Load(highways_reader)

                            highways_reader.Close()

                            Return ProcessFeed(syndicationFeed, silentMode)
                        End Using
                    Catch ex As Exception
                        Dim errorMessage = ReportError("downloading the latest travel information from Highways England", ex, True, False)
                        ' On any download or parse failure, including an exception from
                        ' ProcessFeed, the result is a report holding only an Essential Alert,
                        ' stamped with the current time.
                        Dim failReport = New TrafficReport With {.LastUpdatedUtc = DateTime.UtcNow}
                        failReport.Incidents.Add(New TrafficIncident With {
                            .LastUpdatedUtc = System.DateTime.UtcNow,
                            .Headline = "Could not download Traffic information from Highways England",
                            .Priority = TrafficIncident.PriorityEnum.Essential,
                            .MainText = errorMessage,
                            .Type = TrafficIncident.TypeEnum.Alert
                        })
                        ' GroupIncidents is called here only for Alert, because the failure report
                        ' holds no other type.
                        failReport.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
                        Return failReport
                    End Try


                End Function
            )

            result.Add(highwaysTask)

            ' tflTask stays Nothing when the Tube status is disabled. The merge step below uses
            ' that to skip it.
            Dim tflTask As Task(Of List(Of TrafficIncident)) = Nothing
            Dim tflGroupList As List(Of TrafficIncident.TypeEnum)
            If Settings.IncludeTFLStatus Then
                tflTask = Task.Run(Of List(Of TrafficIncident))(
                    Function()
                        Return ReadTFLTubeStatus(silentMode)
                    End Function
                )

                result.Add(tflTask)

                ' PublicTransport is added to the grouping list only when Tube incidents can be
                ' present.
                tflGroupList = New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Road, TrafficIncident.TypeEnum.Roadworks, TrafficIncident.TypeEnum.PublicTransport, TrafficIncident.TypeEnum.Alert}
            Else
                tflGroupList = New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Road, TrafficIncident.TypeEnum.Roadworks, TrafficIncident.TypeEnum.Alert}
            End If

            Dim bigTasks = Task.WhenAll(result)

            ' WhenAny returns after whichever finishes first: both downloads, or a 10,000 ms
            ' delay. On timeout the unfinished tasks are not cancelled and keep running in the
            ' background, and their results are discarded.
            Await Task.WhenAny({bigTasks, Task.Delay(10000)})

            ' IsCompleted is also true for a faulted task. Both task bodies catch their own
            ' exceptions, though, so reading Result below is expected to succeed.
            If bigTasks.IsCompleted Then
                Dim intermediateResult = New List(Of TrafficIncident)

                ' Only the road report's timestamp sets LastUpdatedUtc. If that report is Nothing,
                ' the merged report keeps DateTime.MinValue even when Tube incidents exist.
                Dim lastUpdated As DateTime = DateTime.MinValue

                If Not highwaysTask.Result Is Nothing Then
                    With highwaysTask.Result
                        If .LastUpdatedUtc > lastUpdated Then lastUpdated = .LastUpdatedUtc
                        If Not .Incidents Is Nothing AndAlso .Incidents.Count > 0 Then
                            intermediateResult.AddRange(.Incidents)
                        End If
                    End With
                End If

                ' Both a Nothing list and an empty Tube list are skipped, so they add no
                ' incidents.
                If Not tflTask Is Nothing Then
                    If Not tflTask.Result Is Nothing AndAlso tflTask.Result.Count > 0 Then
                        intermediateResult.AddRange(tflTask.Result)
                    End If
                End If

                ' The merged list is sorted again, using the same Type and then descending
                ' Priority order as ProcessFeed. This places Tube incidents among road incidents
                ' by their enum Type.
                Dim r = New TrafficReport With {
                           .LastUpdatedUtc = lastUpdated,
                           .Incidents = intermediateResult.OrderBy(Function(i As TrafficIncident) i.Type).ThenByDescending(Function(i As TrafficIncident) i.Priority).ToList
                       }

                ' Grouping uses the list chosen earlier, so it matches whether Tube incidents were
                ' requested.
                r.GroupIncidents(tflGroupList)
                Return r
            End If
            ' Reached only on timeout. Callers must handle Nothing here, separately from the
            ' Alert-style failure reports.
            Return Nothing
        End Function

    End Class
End Namespace

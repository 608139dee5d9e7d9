' Collects road traffic incidents from one or more syndication feeds listed in Settings.Urls and
' merges them into one sorted, grouped TrafficReport. ReadFromSourceAsync starts one task per URL.
' Each task runs ReadIncidents, which loads the feed and passes it to the overridable ProcessFeed,
' where each item becomes a TrafficIncident whose type and priority come from keyword checks on
' the headline, the description and the link query. A failed download or failed processing becomes
' a one-incident Alert report instead of an exception. Settings must be assigned first; without
' it, or with a blank URL list, the read returns Nothing.
Imports System.Device.Location
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel.Syndication
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logs
Imports GaldeLio.MyriadCore6.Media.Dictionaries
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Configuration
Imports HtmlAgilityPack
Imports Newtonsoft.Json
Imports Xceed.Wpf.DataGrid
Imports TrafficSettingsClass = GaldeLio.MyriadDatabaseCore6.StationSettings.TrafficSettings.TrafficGenericSettingsClass

Namespace SmartInfo.Traffic
    Public Class TrafficGenericProvider
        Implements ISmartInfoTrafficProvider

        Public ComparisonLocation As GeoCoordinate
        ''' <summary>
        ''' Must be set before reading; ProcessFeed and ReadFromSourceAsync both return Nothing
        ''' while it is Nothing. Its Urls string holds the feed addresses separated by semicolons.
        ''' </summary>
        Public Settings As TrafficSettingsClass

        ''' <summary>
        ''' Fixed key for this provider on the ISmartInfoTrafficProvider interface; the two captions
        ''' below are its long and short display labels.
        ''' </summary>
        Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
            Get
                Return "TrafficGeneric"
            End Get
        End Property


        Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
            Get
                Return "Traffic and Travel"
            End Get
        End Property

        Public ReadOnly Property ProviderShortCaption As String Implements ISmartInfoTrafficProvider.ProviderShortCaption
            Get
                Return "Traffic"
            End Get
        End Property

        ''' <summary>
        ''' Turn a Traffic feed into a report
        ''' </summary>
        ''' <param name="url">url of the feed</param>
        ''' <param name="silentMode">don't do any reporting of errors?</param>
        ''' <returns>a list of incidents</returns>
        Private Function ReadIncidents(url As String, silentMode As Boolean) As TrafficReport

            ' This stays Nothing only when loading fails, and in that case the first Catch returns
            ' before processing starts.
            Dim rssData As SyndicationFeed = Nothing

            Try
                ' XmlReader.Create opens the URL itself, so network and XML errors both surface
                ' inside this Try. The reader is disposed before ProcessFeed runs, so the feed is
                ' fully loaded into memory first.
                Using reader As XmlReader = XmlReader.Create(url)
                    rssData = SyndicationFeed.Load(reader)
                End Using
            Catch ex As Exception
                ' A download failure does not propagate. The caller gets a report holding a single
                ' Essential Alert incident, with the error message from ReportError as its main
                ' text, so the failure can still be shown in the merged report.
                Dim errorMessage As String = ReportError(Nothing, $"downloading the latest travel information from the Traffic feed '{url}'", ex, True, False)
                Dim incidents As New TrafficReport With {.LastUpdatedUtc = DateTime.UtcNow}
                incidents.Incidents.Add(New TrafficIncident With {.LastUpdatedUtc = Date.UtcNow, .Headline = "Could not download Traffic information from the Traffic Feed", .Priority = TrafficIncident.PriorityEnum.Essential, .MainText = errorMessage, .Type = TrafficIncident.TypeEnum.Alert})
                ' Only the Alert type is passed for grouping because that is the only type this
                ' report contains.
                incidents.GroupIncidents(New List(Of TrafficIncident.TypeEnum)({TrafficIncident.TypeEnum.Alert}))
                Return incidents
            End Try

            Try
                ' A Nothing result from ProcessFeed (no Settings) passes straight through, and the
                ' exception ProcessFeed rethrows lands in the Catch below as an Alert report.
                Return ProcessFeed(rssData, silentMode)
            Catch ex As Exception
                Dim errorMessage As String = ReportError($"processing the latest travel information from the Traffic feed '{url}'", ex, True)
                Dim incidents As New TrafficReport With {.LastUpdatedUtc = DateTime.UtcNow}
                incidents.Incidents.Add(New TrafficIncident With {.LastUpdatedUtc = Date.UtcNow, .Headline = "Could not process the Traffic information", .Priority = TrafficIncident.PriorityEnum.Essential, .MainText = errorMessage, .Type = TrafficIncident.TypeEnum.Alert})
                incidents.GroupIncidents(New List(Of TrafficIncident.TypeEnum)({TrafficIncident.TypeEnum.Alert}))
                Return incidents
            End Try
        End Function

        ''' <summary>
        ''' Builds a report from the feed items. The headline comes from the title, the main text
        ''' from the summary or else the content, with HTML flattened to lines. Type and priority
        ''' then come from a run of keyword checks in which later matches overwrite earlier ones.
        ''' The result is ordered by type and then by descending priority.
        ''' </summary>
        Protected Overridable Function ProcessFeed(feed As SyndicationFeed, silentMode As Boolean) As TrafficReport
            If feed Is Nothing Then Return Nothing
            If Settings Is Nothing Then Return Nothing

            ' Current Incidents
            Dim currentIncidents As New TrafficReport
            With feed

                ' extract the time the report was last updated
                Try
                    ' If this conversion fails, the error is swallowed and the report keeps the
                    ' LastUpdatedUtc it was constructed with.
                    currentIncidents.LastUpdatedUtc = (feed.LastUpdatedTime).UtcDateTime
                Catch ex As Exception
                    ' just take as read that the last update is now?
                End Try

                Dim newIncidents As New List(Of TrafficIncident)
                Try
                    For Each item In feed.Items
                        With item

                            Dim newIncident As New TrafficIncident With {
                                .Headline = If(item.Title?.Text, "")
                            }
                            ' The summary takes precedence; the content is looked at only when
                            ' there is no summary or its text is empty. The > "" test is true only
                            ' for non-empty text, and in VB a Nothing string compares equal to "".
                            If item.Summary IsNot Nothing AndAlso item.Summary.Text > "" Then
                                If TypeOf item.Summary Is TextSyndicationContent Then
                                    Dim incidentDescription As String = If(item.Summary.Text, "")
                                    Try
                                        ' A closing tag "</" is what marks the text as HTML;
                                        ' without one the text is kept as is, with only <br />
                                        ' turned into line breaks.
                                        If incidentDescription.IndexOf("</") >= 0 Then
                                            Dim htmlDoc As New HtmlAgilityPack.HtmlDocument()
                                            htmlDoc.LoadHtml(incidentDescription)
                                            ' Every text node in the parsed HTML is split on line
                                            ' feeds, and each non-empty line is appended with its
                                            ' own line feed. For example, "<p>\tA12 closed\n\tUse
                                            ' diversion</p>" yields "A12 closed", a line feed,
                                            ' "Use diversion", and a final line feed.
                                            For Each node In htmlDoc.DocumentNode.SelectNodes("//text()")
                                                Dim nodeText As String = node.InnerText
                                                If nodeText > "" Then
                                                    Dim lines() As String = nodeText.Split(vbLf)
                                                    For Each line In lines
                                                        ' Only leading tabs are removed; leading spaces and
                                                        ' trailing whitespace are kept.
                                                        While line.StartsWith(vbTab)
                                                            line = line.Substring(1)
                                                        End While
                                                        ' InnerText keeps entities encoded. Only "&nbsp;"
                                                        ' becomes a space, and any other entity stays as
                                                        ' written.
                                                        line = line.Replace("&nbsp;", " ")
                                                        If line > "" Then newIncident.MainText += line + vbLf
                                                    Next
                                                End If
                                            Next
                                        Else
                                            newIncident.MainText = incidentDescription.Replace("<br />", vbCrLf)
                                        End If
                                    Catch ex As Exception
                                        ' If HTML parsing throws, the raw summary is used instead,
                                        ' with only <br /> converted to line breaks.
                                        newIncident.MainText = item.Summary.Text.Replace("<br />", vbCrLf)
                                    End Try
                                Else
                                    newIncident.MainText = item.Summary.Text.Replace("<br />", vbCrLf)
                                End If
                            ElseIf TypeOf item.Content Is TextSyndicationContent Then
                                ' Content is used only when it is text content; any other kind
                                ' leaves MainText unset for this item.
                                Dim incidentDescription As String = If(DirectCast(item.Content, TextSyndicationContent).Text, "")
                                Try
                                    If incidentDescription.IndexOf("</") >= 0 Then
                                        Dim htmlDoc As New HtmlAgilityPack.HtmlDocument()
                                        htmlDoc.LoadHtml(incidentDescription)
                                        For Each node In htmlDoc.DocumentNode.SelectNodes("//text()")
                                            Dim nodeText As String = node.InnerText
                                            If nodeText > "" Then
                                                Dim lines() As String = nodeText.Split(vbLf)
                                                For Each line In lines
                                                    While line.StartsWith(vbTab)
                                                        line = line.Substring(1)
                                                    End While
                                                    line = line.Replace("&nbsp;", " ")
                                                    If line > "" Then newIncident.MainText += line + vbLf
                                                Next
                                            End If
                                        Next

                                    Else
                                        newIncident.MainText = incidentDescription.Replace("<br />", vbCrLf)
                                    End If
                                Catch ex As Exception
                                    ' Unlike the summary path, a failure here only reports the
                                    ' error, so MainText keeps whatever lines were appended before
                                    ' the failure.
                                    ReportError($"processing an item from the traffic provider {incidentDescription}", ex, True)
                                End Try

                            End If


                            ' Every item starts as a Road incident; the roadworks checks further
                            ' down may change that.
                            newIncident.ID = item.Id
                            newIncident.LastUpdatedUtc = item.PublishDate.UtcDateTime
                            newIncident.Type = TrafficIncident.TypeEnum.Road

                            ' The priority checks run in order and later matches overwrite earlier
                            ' ones. For the headline "Accident, road closed (Severity: Moderate)",
                            ' "accident" sets Urgent, "closed" then sets Essential, and the
                            ' Moderate suffix finally sets Important. A headline matching none of
                            ' the checks leaves Priority unchanged.
                            If newIncident.Headline.IndexOf("surface water", StringComparison.CurrentCultureIgnoreCase) >= 0 Then newIncident.Priority = TrafficIncident.PriorityEnum.Important

                            If newIncident.Headline.IndexOf("accident", StringComparison.CurrentCultureIgnoreCase) >= 0 Then newIncident.Priority = TrafficIncident.PriorityEnum.Urgent

                            ' "speed limit" is checked only when the headline mentions no closure,
                            ' so a closure always outranks it here.
                            If newIncident.Headline.IndexOf("closure", StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse newIncident.Headline.IndexOf("closed", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Essential
                            ElseIf newIncident.Headline.IndexOf("speed limit", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Important
                            End If

                            ' an explicit mention of roadworks in the description takes precedence
                            If newIncident.MainText.IndexOf("roadworks", StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse newIncident.MainText.IndexOf(" works", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                ' The leading space in " works" keeps words such as "networks"
                                ' from matching.
                                newIncident.Type = TrafficIncident.TypeEnum.Roadworks
                            End If

                            ' but if there's just a severity rating at the end of the headline, use that
                            If newIncident.Headline.EndsWith("(Severity: Slight)", StringComparison.InvariantCultureIgnoreCase) Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Routine
                            ElseIf newIncident.Headline.EndsWith("(Severity: Moderate)", StringComparison.InvariantCultureIgnoreCase) Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Important
                            ElseIf newIncident.Headline.EndsWith("(Severity: Severe)", StringComparison.InvariantCultureIgnoreCase) Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Urgent
                            End If

                            ' within the link, look for road works...
                            ' if it's in the link, it takes precedence
                            Dim pattern As String = "[\?]?[\&]?t=roadworks[\&]?"
                            ' Each link's query is lowercased and matched against the pattern.
                            ' Because the ?, & and trailing & parts are optional, any query
                            ' containing "t=roadworks" matches, for example "?t=roadworks&id=5". A
                            ' match overrides the description-based type, and the loop stops at
                            ' the first match.
                            For Each l In item.Links.Select(Function(u) u.Uri)
                                If Regex.Match(l.Query.ToLower, pattern).Success Then
                                    newIncident.Type = TrafficIncident.TypeEnum.Roadworks
                                    Exit For
                                End If
                            Next

                            ' once we've added the relevant information, add the incident to the list
                            newIncidents.Add(newIncident)
                        End With
                    Next
                Catch ex As Exception
                    ReportError("processing the traffic feed", ex, True)
                    Throw
                End Try

                ' last known good condition. ;-)
                currentIncidents.Incidents = newIncidents.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList()

            End With

            Return currentIncidents
        End Function

        ''' <summary>
        ''' read the current traffic incidents from the Source as defined in Settings.Urls
        ''' </summary>
        ''' <param name="silentMode">silent mode flag, passed through to the feed processing</param>
        ''' <returns>a list of incident objects</returns>
        Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
            ' Returns Nothing, like a timed-out read, when there are no settings or no URLs.
            If Settings Is Nothing Then Return Nothing

            If String.IsNullOrWhiteSpace(Settings.Urls) Then Return Nothing

            ' set up some parallel threads
            Dim threads As New List(Of Task(Of TrafficReport))
            ' Empty entries are not removed, so a trailing semicolon adds a read of an empty URL.
            Dim urls() As String = Settings.Urls.Split(";")
            For Each url In urls
                ' Each URL is read on the thread pool at the same time as the others. Each lambda
                ' captures its own url from this For Each iteration.
                threads.Add(Task.Run(Function() ReadIncidents(url, silentMode)))
            Next

            ' add a timeout
            Dim allReportsTask As Task(Of TrafficReport())
            allReportsTask = Task.WhenAll(threads)
            ' One 10-second limit covers all the feeds together; reads still running when it
            ' expires are not cancelled.
            Dim timeout As Task = Task.Delay(10000)

            ' Resumes when either every read has finished or the timeout elapses, whichever comes
            ' first.
            Await Task.WhenAny(allReportsTask, timeout)

            ' The result is all or nothing: if any one feed overruns the timeout, the reports that
            ' did finish are discarded as well and Nothing is returned.
            If allReportsTask.IsCompleted Then
                ' consolidate results to form a half decent display
                Dim incidents As New List(Of TrafficIncident)
                ' This starts at the default Date, so any report's time replaces it. It stays at
                ' that default only if no report carries a later time.
                Dim lastUpdatedUtc As Date ' find the most recent update
                For Each result In threads
                    ' just in case....
                    If result.Result Is Nothing Then Continue For

                    Dim report = result.Result
                    ' The merged report takes the newest LastUpdatedUtc of all the feeds.
                    If report.LastUpdatedUtc > lastUpdatedUtc Then lastUpdatedUtc = report.LastUpdatedUtc
                    ' Reports with no incident list or an empty one add nothing to the merged
                    ' list.
                    If report.Incidents IsNot Nothing AndAlso report.Incidents.Count > 0 Then
                        incidents.AddRange(report.Incidents)
                    End If
                Next
                ' The merged list is sorted again because combining feeds that were each sorted on
                ' their own loses the overall order: type ascending in enum order, then priority
                ' descending within each type.
                Dim latestReport As New TrafficReport With {.LastUpdatedUtc = lastUpdatedUtc}
                ' sort the incidents so that the most highest ranking incident is at the top.
                latestReport.Incidents = incidents.OrderBy(Function(i) i.Type).
                    ThenByDescending(Function(i) i.Priority).ToList

                ' These are the three types this provider can produce, so every merged incident's
                ' type is included in the grouping.
                latestReport.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Road, TrafficIncident.TypeEnum.Roadworks, TrafficIncident.TypeEnum.Alert})

                Return latestReport
            Else
                ' A timeout gives callers the same Nothing as missing settings, not an Alert
                ' report.
                Return Nothing
            End If


        End Function



    End Class
End Namespace

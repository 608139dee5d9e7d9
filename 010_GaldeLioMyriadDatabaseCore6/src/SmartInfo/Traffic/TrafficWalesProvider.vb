' Downloads the Traffic Wales incidents RSS feed, in English or Welsh as the settings choose, and
' turns each item into a TrafficIncident with a type, a priority and an update time.
' ReadFromSourceAsync runs ReadIncidents on a worker thread and waits at most ten seconds.
' ReadIncidents loads the feed and hands it to ProcessFeed, or on any exception builds a report
' with a single Alert incident. The finished report is sorted and grouped into Road, Roadworks and
' Alert.
Imports System.Device.Location
Imports System.ServiceModel.Syndication
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GaldeLio.MyriadDatabaseCore6.StationSettings.TrafficSettings
Namespace SmartInfo.Traffic
Public Class TrafficWalesProvider
    Implements ISmartInfoTrafficProvider

    Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
        Get
            Return "TrafficWales"
        End Get
    End Property

    Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
        Get
            Return "Traffic and Travel - Traffic Wales"
        End Get
    End Property

    Public ComparisonLocation As GeoCoordinate

    ''' <summary>
    ''' Must be set before reading, otherwise ReadFromSourceAsync and ProcessFeed return Nothing;
    ''' UseWelshVersion selects the feed address, the reader, the update-date pattern and the
    ''' severity labels.
    ''' </summary>
    Public Settings As TrafficWalesSettingsClass

    ''' <summary>
    ''' Any failure while downloading, parsing or processing is caught here, so the caller receives
    ''' a report instead of an exception.
    ''' </summary>
    Private Function ReadIncidents(url As String, silentMode As Boolean) As TrafficReport
        Try
            Dim NewsFeed As SyndicationFeed
            If Settings.UseWelshVersion Then
                ' Both branches dispose the reader as soon as the feed is loaded, before
                ' ProcessFeed runs on the in-memory feed.
                Using reader As XmlReader = New WelshXmlReader(url)
                    NewsFeed = SyndicationFeed.Load(reader)
                End Using
                Return ProcessFeed(NewsFeed, silentMode)
            Else
                Using reader As XmlReader = XmlReader.Create(url)
                    NewsFeed = SyndicationFeed.Load(reader)
                End Using
                Return ProcessFeed(NewsFeed, silentMode)
            End If

        Catch ex As Exception
            ' The message returned by ReportError becomes the body text of the alert shown to
            ' users.
            Dim errMsg As String = ___BRDebug.ReportError(Nothing, "downloading the latest travel information from Traffic Wales", ex, True, False)
            Dim errReport As New TrafficReport
            errReport.LastUpdatedUtc = Date.UtcNow
            errReport.Incidents.Add(New TrafficIncident With {
                                    .LastUpdatedUtc = Date.UtcNow,
                                    .Headline = "Could not download Traffic information from Traffic Wales",
                                    .Priority = TrafficIncident.PriorityEnum.Essential,
                                    .MainText = errMsg,
                                    .Type = TrafficIncident.TypeEnum.Alert})
            ' Grouping only by Alert means the error report has exactly one group holding the
            ' single error incident.
            errReport.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
            Return errReport
        End Try
    End Function

    ''' <summary>
    ''' Builds the report from the feed items; a Nothing feed or missing settings yields Nothing
    ''' rather than an empty report.
    ''' </summary>
    Private Function ProcessFeed(feed As SyndicationFeed, silentMode As Boolean) As TrafficReport
        If feed Is Nothing Then Return Nothing
        If Me.Settings Is Nothing Then Return Nothing

        Dim TR As New TrafficReport
        With feed
            Try
                ' Errors reading the feed time are swallowed, leaving the report's LastUpdatedUtc
                ' at its default.
                Dim lastUpdated As DateTimeOffset = .LastUpdatedTime
                If lastUpdated <= Date.MinValue Then lastUpdated = Date.UtcNow
                TR.LastUpdatedUtc = lastUpdated.UtcDateTime
            Catch ex As Exception

            End Try

            Dim incidents As New List(Of TrafficIncident)
            For Each incident As SyndicationItem In .Items
                With incident
                    Dim ThisIncident As New TrafficIncident
                    ThisIncident.Headline = If(.Title?.Text, "")
                    ' In VB a Nothing string compares equal to an empty one, so a missing or empty
                    ' summary falls back to the headline as body text.
                    If .Summary?.Text > "" Then
                        ThisIncident.MainText = .Summary.Text.Replace("<br />", vbCrLf)
                    Else
                        ThisIncident.MainText = ThisIncident.Headline
                    End If

                    ThisIncident.ID = .Id

                    ' An item without a publish date keeps MinValue and inherits the feed's time
                    ' instead.
                    If .PublishDate > DateTimeOffset.MinValue Then
                        ThisIncident.LastUpdatedUtc = .PublishDate.UtcDateTime
                    Else
                        ThisIncident.LastUpdatedUtc = TR.LastUpdatedUtc
                    End If

                    ' The date in an "Updated" phrase overrides the publish date; the headline is
                    ' searched first, then the body.
                    Dim pattern As String
                    If Me.Settings.UseWelshVersion Then
                        pattern = "(\D*diweddaru \d{1,2}/\d{1,2}/\d{2,4})"
                    Else
                        pattern = "(Updated \d{1,2}/\d{1,2}/\d{2,4})"
                    End If
                    Dim M As Match = Regex.Match(ThisIncident.Headline, pattern, RegexOptions.IgnoreCase)
                    If Not M.Success Then M = Regex.Match(ThisIncident.MainText, pattern, RegexOptions.IgnoreCase)

                    If M.Success Then
                        ' The second match strips the words so only the digits and slashes reach
                        ' Date.TryParse, which reads them in the current culture; the result is
                        ' treated as local time and converted to UTC.
                        M = Regex.Match(M.Value, "\d{1,2}/\d{1,2}/\d{2,4}")
                        If M.Success Then
                            Dim parsedDate As Date
                            If Date.TryParse(M.Value, parsedDate) Then
                                ThisIncident.LastUpdatedUtc = Date.SpecifyKind(parsedDate, DateTimeKind.Local)
                                ThisIncident.LastUpdatedUtc = ThisIncident.LastUpdatedUtc.ToUniversalTime
                            End If
                        End If
                    End If

                    ' Type defaults to Road and becomes Roadworks when the body mentions
                    ' "roadworks" or " works", or a link query matches below.
                    ThisIncident.Type = TrafficIncident.TypeEnum.Road ' most of them

                    ' These checks run in order and later ones overwrite earlier ones, so a
                    ' headline holding both "surface water" and "accident" ends up Urgent.
                    If ThisIncident.Headline.IndexOf("surface water", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ThisIncident.Priority = TrafficIncident.PriorityEnum.Important
                    End If
                    If ThisIncident.Headline.IndexOf("accident", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ThisIncident.Priority = TrafficIncident.PriorityEnum.Urgent
                    End If
                    If ThisIncident.Headline.IndexOf("planned road closures", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ThisIncident.Priority = TrafficIncident.PriorityEnum.Essential
                    End If
                    If ThisIncident.MainText.IndexOf("roadworks", StringComparison.CurrentCultureIgnoreCase) >= 0 _
                        OrElse ThisIncident.MainText.IndexOf(" works", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ThisIncident.Type = TrafficIncident.TypeEnum.Roadworks
                    End If


                    ' A severity label overrides the keyword priorities, but only when the
                    ' headline ends with it, case-insensitive; the first label that matches wins.
                    Dim Segs As New Dictionary(Of String, TrafficIncident.PriorityEnum)

                    If Me.Settings.UseWelshVersion Then
                        Segs.Add("(Difrifoldeb: Rhywfaint)", TrafficIncident.PriorityEnum.Routine)
                        Segs.Add("(Difrifoldeb: Cymedrol)", TrafficIncident.PriorityEnum.Important)
                        Segs.Add("(Difrifoldeb: Difrifol)", TrafficIncident.PriorityEnum.Urgent)
                    Else
                        Segs.Add("(Severity: Slight)", TrafficIncident.PriorityEnum.Routine)
                        Segs.Add("(Severity: Moderate)", TrafficIncident.PriorityEnum.Important)
                        Segs.Add("(Severity: Severe)", TrafficIncident.PriorityEnum.Urgent)
                    End If

                    For Each Seg As KeyValuePair(Of String, TrafficIncident.PriorityEnum) In Segs
                        If ThisIncident.Headline.EndsWith(Seg.Key, StringComparison.InvariantCultureIgnoreCase) Then
                            ThisIncident.Priority = Seg.Value
                            Exit For
                        End If
                    Next

                    ' Matches a query such as "?t=roadworks&x=1"; the query is lower-cased first,
                    ' so the pattern needs no case option.
                    Dim pattern2 As String = "[\?]?[\&]?t=roadworks[\&]?"
                    For Each ln In .Links.Select(Function(u) u.Uri)
                        If Regex.Match(ln.Query.ToLower, pattern2).Success Then
                            ThisIncident.Type = TrafficIncident.TypeEnum.Roadworks
                            Exit For
                        End If
                    Next
                    incidents.Add(ThisIncident)
                End With
            Next

            ' Incidents are sorted here and again by the Incidents setter; either way, Road items
            ' come before Roadworks in enum order and higher priorities come first.
            TR.Incidents = incidents.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList
        End With

        Return TR
    End Function

    Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
        If Me.Settings Is Nothing Then Return Nothing

        ' Task.Run keeps the blocking download and XML parsing off the caller's thread.
        Dim feedWales As Task(Of TrafficReport) = Task.Run(Function()
                                                              Dim rssUrl As String = ""

                                                              If Me.Settings.UseWelshVersion() Then
                                                                  rssUrl = "https://traffig.cymru/porthiad/achlysuron-digwyddiadau/rss.xml"
                                                              Else
                                                                  rssUrl = "https://traffic.wales/feeds/incidents-events/rss.xml"
                                                              End If

                                                              Return ReadIncidents(rssUrl, silentMode)
                                                          End Function)

        Dim feeds As Task(Of TrafficReport()) = Task.WhenAll(feedWales)

        ' Waits for whichever finishes first, the feed or a ten-second delay; on timeout the
        ' download task keeps running, but its result is discarded.
        Await Task.WhenAny(feeds, Task.Delay(10000))

        If feeds.IsCompleted Then
            Dim incidents As New List(Of TrafficIncident)

            ' y starts at Date.MinValue, so the merged report takes the feed's time whenever a
            ' result is present.
            Dim y As Date
            ' Result is only read after completion, so it does not block; ReadIncidents catches
            ' its own exceptions, so the task is not expected to fault.
            If feedWales.Result IsNot Nothing Then
                With feedWales.Result
                    If .LastUpdatedUtc > y Then y = .LastUpdatedUtc
                    If .Incidents IsNot Nothing AndAlso .Incidents.Count > 0 Then incidents.AddRange(.Incidents)
                End With
            End If

            Dim TR As New TrafficReport With {.LastUpdatedUtc = y}
            TR.Incidents = incidents.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList
            ' Every report gets all three groups, even empty ones, so callers can index by type
            ' without checking for a missing key.
            TR.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Road, TrafficIncident.TypeEnum.Roadworks, TrafficIncident.TypeEnum.Alert})
            Return TR
        Else
            ' Nothing here means the ten-second limit ran out, as distinct from a download
            ' failure, which returns an Alert report.
            Return Nothing
        End If

    End Function

End Class
End Namespace

' Fetches active road incidents near a set location from the HERE traffic incidents web service
' and turns them into a TrafficReport for SmartInfo display. The caller assigns Settings and
' ComparisonLocation and then calls ReadFromSourceAsync. That method builds the query from the
' station's traffic settings plus extra parameters stored in the current user's registry,
' downloads the XML response and maps each TRAFFIC_ITEM element to a TrafficIncident. A missing
' API key, a refused request or an exception is returned as a one-incident Alert report rather
' than thrown. The result is Nothing when settings are absent, another provider is selected or no
' items come back.
Imports System.Net.Http
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json.Linq

Namespace SmartInfo.Traffic

    Public Class HERETrafficProvider
        Implements ISmartInfoTrafficProvider

        ''' <summary>
        ''' Returned unchanged by ProviderReference, which identifies this provider through the
        ''' ISmartInfoTrafficProvider interface.
        ''' </summary>
        Private _ProviderReference As String = "HERETraffic"
        Private _ProviderLongCaption As String = "Traffic and Travel - HERE.com"

        ''' <summary>
        ''' Centre of the proximity search. It must be assigned before ReadFromSourceAsync runs; if
        ''' it is Nothing, building the query throws, and the outer Catch turns that into an error
        ''' report.
        ''' </summary>
        Public ComparisonLocation As Device.Location.GeoCoordinate

        ''' <summary>
        ''' Read on every call. Its Traffic section chooses the provider and supplies the API key
        ''' and the search radius.
        ''' </summary>
        Public Settings As StationSettings

        Private Const BR_APP_ID As String = "YOUR_HERE_APP_ID"
        Private Const BR_API_KEY As String = "YOUR_HERE_API_KEY"
        ''' <summary>
        ''' Base endpoint ending in "?", so the first appended parameter carries no leading "&amp;".
        ''' </summary>
        Private Const REQUEST_URI As String = "https://traffic.ls.hereapi.com/traffic/6.3/incidents.xml?"

        Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
            Get
                Return _ProviderReference
            End Get
        End Property
        Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
            Get
                Return _ProviderLongCaption
            End Get
        End Property


        ''' <summary>
        ''' silentMode is not read here. Returns Nothing, a real incident report or a single Alert
        ''' report, as described at each exit below.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
            ' Without traffic settings there is nothing to configure the request, so no report is
            ' produced.
            If Settings?.Traffic Is Nothing Then Return Nothing
            Dim Report As TrafficReport = Nothing

            Try

                With Settings
                    ' Another provider is active, so this one stays silent and returns Nothing
                    ' instead of an empty report.
                    If Not .Traffic.Provider = StationSettings.TrafficProviderEnum.HERE Then Return Nothing

                    ' A blank key would only be refused by the service, so a readable Alert is
                    ' returned without making any network call.
                    If String.IsNullOrWhiteSpace(.Traffic?.HereTrafficSettings?.ApiKey) Then
                        Report = New TrafficReport
                        Report.LastUpdatedUtc = Date.UtcNow
                        Report.Incidents.Add(New TrafficIncident _
                                                 With {.LastUpdatedUtc = Date.UtcNow,
                                                    .Headline = Localisation.My.Resources.GeneralResources.CouldNotDownloadTrafficInformationFromHereComText,
                                                    .Priority = TrafficIncident.PriorityEnum.Essential,
                                                    .MainText = My.Resources.DatabaseResources.YouHaveNotEnteredAnApiKeyForHereComInStationSettingsText,
                                                    .Type = TrafficIncident.TypeEnum.Alert})
                        ' Grouped under Alert only, so the display shows just this one message.
                        Report.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})

                        Return Report
                    End If

                    ' Falls back to "Profile1" when no profile name is configured, so the registry
                    ' path below is always complete.
                    Dim ProfileName As String = If(String.IsNullOrWhiteSpace(.MyriadDatabase?.FileLocations?.ProfileName), "Profile1", .MyriadDatabase.FileLocations.ProfileName)

                    ' Optional raw query text kept per profile in the current user's registry; an
                    ' empty default means nothing extra is added.
                    Dim HereTrafficFieldString As String = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_CURRENT_USER, $"SOFTWARE\GaldeLio\Profiles\{ProfileName}\Myriad v6\Playout\SmartInfo", "HereTrafficAdditionalParams", "")

                    Dim RequestURI As String = REQUEST_URI
                    ' prox is latitude,longitude,radius in metres with URL-encoded commas; a 5 km
                    ' radius becomes 5000. Invariant formatting keeps the decimal point as "."
                    ' whatever the local culture.
                    RequestURI &= $"prox={ComparisonLocation.Latitude.ToInvariantString}%2C{ComparisonLocation.Longitude.ToInvariantString}%2C{.Traffic.HereTrafficSettings.IncidentRadiusKm * 1000}"
                    RequestURI &= "&apiKey=" & .Traffic.HereTrafficSettings.ApiKey
                    RequestURI &= "&status=active"
                    ' Asks for seven incident categories, joined with encoded commas.
                    RequestURI &= "&type=" & Join({"Accident", "Congestion", "RoadHazard", "Construction", "MassTransit", "RoadClosure", "LaneRestriction"}, "%2C")
                    ' The service returns at most 50 items per request.
                    RequestURI &= "&maxresults=50"
                    RequestURI &= "&localtime=true"

                    ' Appended last and unchanged, so the stored text must already be in
                    ' name=value&name=value form.
                    If Not String.IsNullOrWhiteSpace(HereTrafficFieldString) Then
                        RequestURI &= "&" & HereTrafficFieldString
                    End If

                    Dim traffic As XDocument = Nothing
                    ' A new client is made for each call and disposed in the Finally block, even
                    ' when a return or an exception leaves the Using block early.
                    Dim client = New HttpClient

                    Try

                        Using response As HttpResponseMessage = Await client.GetAsync(RequestURI)
                            ' A refused request is expected to carry a JSON body with cause and
                            ' action fields, which become the text of the Alert incident.
                            If Not response.IsSuccessStatusCode Then
                                Dim responseBody = Await response.Content.ReadAsStringAsync

                                Using sr As New IO.StringReader(responseBody)
                                    Dim MainContent As String = sr.ReadToEnd()
                                    ' An empty body skips the JSON handling.
                                    ' EnsureSuccessStatusCode below then throws, and the outer
                                    ' Catch builds the error report.
                                    If MainContent > "" Then
                                        ' A body that is not JSON makes Parse throw, which also
                                        ' lands in the outer Catch.
                                        Dim jo As JObject = JObject.Parse(MainContent)
                                        ' The null-conditional leaves cause or action as Nothing
                                        ' when the field is absent; the message is still built
                                        ' with a blank in its place.
                                        Dim cause As String = jo("cause")?.ToString
                                        Dim action As String = jo("action")?.ToString

                                        Report = New TrafficReport

                                        Report.LastUpdatedUtc = Date.UtcNow
                                        Report.Incidents.Add(New TrafficIncident _
                                                             With {.LastUpdatedUtc = Date.UtcNow,
                                                                .Headline = "Could not download Traffic information from HERE.com",
                                                                .Priority = TrafficIncident.PriorityEnum.Essential,
                                                                .MainText = "The request was refused by here.com with the cause:" & vbNewLine & cause & vbNewLine &
                                                                            "And the recommended solution is:" & vbNewLine & action,
                                                                .Type = TrafficIncident.TypeEnum.Alert})

                                        Report.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
                                        ' Returning here skips XML parsing entirely.
                                        Return Report

                                    End If
                                End Using
                            End If
                            ' Read the attached XML from the response body and try to parse it in to a local xml document object
                            response.EnsureSuccessStatusCode()
                            Dim responseBody2 = Await response.Content.ReadAsStringAsync

                            Using sr As New IO.StringReader(responseBody2)
                                ' Malformed XML throws here and ends in the generic error report.
                                traffic = XDocument.Load(sr)
                            End Using

                        End Using

                    Finally
                        client.Dispose()
                    End Try

                    If traffic Is Nothing Then Return Nothing

                    ' XName.Get with an empty namespace matches only elements in no namespace.
                    Dim Incidents = traffic.Descendants(XName.Get("TRAFFIC_ITEM", ""))

                    Dim TIList As List(Of TrafficIncident) = Nothing
                    ' Only its keys are used: one entry for each incident type seen, passed to
                    ' GroupIncidents at the end.
                    Dim TCount As New Dictionary(Of TrafficIncident.TypeEnum, Integer)

                    ' With no items, Report is still Nothing, so an empty result returns Nothing
                    ' rather than an empty report.
                    If Incidents.Any Then
                        ' Dates in the response are parsed with US conventions whatever the
                        ' machine's culture.
                        Dim EnUSCulture As Globalization.CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")

                        TIList = New List(Of TrafficIncident)
                        Report = New TrafficReport

                        For Each trafficItem In Incidents
                            Dim ti As New TrafficIncident
                            Dim report_string As New List(Of String)


                            ' The VB Value property on a sequence gives the first matching
                            ' element's text, or Nothing when there is none.
                            Dim trafficid = trafficItem.Descendants(XName.Get("TRAFFIC_ITEM_ID", ""))
                            If trafficid IsNot Nothing Then
                                ti.ID = trafficid.Value
                            End If

                            Dim level = trafficItem.Descendants(XName.Get("CRITICALITY", ""))
                            If level IsNot Nothing Then


                                ' Val turns the text into a number. IDs 0 to 3 map to Essential,
                                ' Urgent, Important and Routine; any other value leaves Priority
                                ' at its default.
                                Select Case Val(level.Descendants(XName.Get("ID", "")).Value)
                                    Case 0
                                        ti.Priority = TrafficIncident.PriorityEnum.Essential
                                    Case 1
                                        ti.Priority = TrafficIncident.PriorityEnum.Urgent
                                    Case 2
                                        ti.Priority = TrafficIncident.PriorityEnum.Important
                                    Case 3
                                        ti.Priority = TrafficIncident.PriorityEnum.Routine
                                End Select

                            End If

                            Dim elements1 = trafficItem.Descendants(XName.Get("ABBREVIATION", "")).Descendants(XName.Get("SHORT_DESC", ""))

                            If elements1 IsNot Nothing Then

                                ' Abbreviation codes map to display types, with CLOS and LANE both
                                ' counted as Road. Any other code leaves Type at its default, and
                                ' that default is still added to TCount.
                                Select Case elements1.Value
                                    Case "HAZRD"
                                        ti.Type = TrafficIncident.TypeEnum.Alert
                                    Case "CONST"
                                        ti.Type = TrafficIncident.TypeEnum.Roadworks
                                    Case "CLOS", "LANE"
                                        ti.Type = TrafficIncident.TypeEnum.Road
                                    Case "MISC"
                                        ti.Type = TrafficIncident.TypeEnum.Event
                                End Select

                                ' Records each type once. The record is made even for items
                                ' dropped later for having no location.
                                If Not TCount.ContainsKey(ti.Type) Then
                                    TCount.Add(ti.Type, 0)
                                End If

                            End If
                            Dim elements = trafficItem.Descendants(XName.Get("TRAFFIC_ITEM_DESCRIPTION", ""))
                            If elements IsNot Nothing Then

                                ' Takes the first description whose TYPE attribute is "short_desc"
                                ' as the headline. An absent attribute reads as Nothing and never
                                ' matches.
                                For i As Integer = 0 To elements.Count - 1
                                    If elements.ElementAt(i).@TYPE = "short_desc" Then
                                        ti.Headline = elements.ElementAt(i).Value
                                        Exit For
                                    End If
                                Next

                            End If

                            Dim PlaceElements As New List(Of String)

                            ' Walks LOCATION/DEFINED/ORIGIN/ROADWAY/DESCRIPTION and keeps only the
                            ' first non-empty description of type LOCAL.
                            Dim AffectedPlaces = trafficItem.Descendants(XName.Get("LOCATION", "")).Descendants(XName.Get("DEFINED", "")).Descendants(XName.Get("ORIGIN", "")).Descendants(XName.Get("ROADWAY", "")).Descendants(XName.Get("DESCRIPTION", ""))
                            If AffectedPlaces IsNot Nothing Then
                                For Each PlaceElement In AffectedPlaces
                                    If PlaceElement.@TYPE = "LOCAL" Then
                                        If PlaceElement.Value > "" Then
                                            PlaceElements.Add(PlaceElement.Value)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If


                            ' The RDS-TMC origin description adds a second place name. In VB,
                            ' Nothing compares as an empty string, so a missing element fails the
                            ' > "" test.
                            AffectedPlaces = trafficItem.Descendants(XName.Get("RDS-TMC_LOCATIONS", "")).Descendants(XName.Get("RDS-TMC", "")).Descendants(XName.Get("ORIGIN", "")).Descendants(XName.Get("LOCATION_DESC", ""))
                            If AffectedPlaces?.Value > "" Then
                                PlaceElements.Add(AffectedPlaces.Value)
                            End If

                            ' The two intersecting street names are added when present, in STREET1
                            ' then STREET2 order.
                            AffectedPlaces = trafficItem.Descendants(XName.Get("LOCATION", "")).Descendants(XName.Get("INTERSECTION", "")).Descendants(XName.Get("ORIGIN", "")).Descendants(XName.Get("STREET1", "")).Descendants(XName.Get("ADDRESS1", ""))
                            If AffectedPlaces?.Value > "" Then
                                PlaceElements.Add(AffectedPlaces.Value)
                            End If

                            AffectedPlaces = trafficItem.Descendants(XName.Get("LOCATION", "")).Descendants(XName.Get("INTERSECTION", "")).Descendants(XName.Get("ORIGIN", "")).Descendants(XName.Get("STREET2", "")).Descendants(XName.Get("ADDRESS1", ""))
                            If AffectedPlaces?.Value > "" Then
                                PlaceElements.Add(AffectedPlaces.Value)
                            End If

                            ' An item with no place name at all is dropped: it never reaches
                            ' TIList, so it has no main text and is not shown.
                            If PlaceElements.Any Then
                                ' All place names go on one line, such as "High Street, Station
                                ' Road", through the localised location prefix.
                                report_string.Add(String.Format(My.Resources.SmartInfoResources.TrafficLocationPrefixColonText, Join(PlaceElements.ToArray, ", ")))

                                Dim Reason As String = ""
                                Dim ReasonElement = trafficItem.Descendants(XName.Get("COMMENTS", ""))
                                If ReasonElement IsNot Nothing Then
                                    ' COMMENTS is the preferred reason; the no_exit_description
                                    ' text is used only when COMMENTS is empty or missing.
                                    Reason = ReasonElement.Value
                                End If
                                If Reason = "" Then

                                    Dim ReasonElement2 = trafficItem.Descendants(XName.Get("TRAFFIC_ITEM_DESCRIPTION", ""))
                                    If ReasonElement2 IsNot Nothing Then
                                        For Each DescriptionElement In ReasonElement2
                                            If DescriptionElement.@TYPE = "no_exit_description" Then
                                                Reason = DescriptionElement.Value
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                If Reason > "" Then
                                    report_string.Add(String.Format(My.Resources.SmartInfoResources.TrafficReasonPrefixColonText, Reason))
                                End If

                                Dim Period As String = ""
                                Dim PeriodElement = trafficItem.Descendants(XName.Get("START_TIME", ""))
                                Dim EffectiveStart, EffectiveEnd As Date
                                If PeriodElement IsNot Nothing Then
                                    ' " GMT" is removed before parsing. A parsed time is only
                                    ' marked Local, not converted, and a failed parse leaves
                                    ' MinValue.
                                    If Date.TryParse(PeriodElement.Value.Replace(" GMT", ""), EnUSCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, EffectiveStart) Then
                                        EffectiveStart = Date.SpecifyKind(EffectiveStart, DateTimeKind.Local)
                                    End If
                                End If
                                PeriodElement = trafficItem.Descendants(XName.Get("END_TIME", ""))
                                If PeriodElement IsNot Nothing Then
                                    If Date.TryParse(PeriodElement.Value.Replace(" GMT", ""), EnUSCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, EffectiveEnd) Then
                                        EffectiveEnd = Date.SpecifyKind(EffectiveEnd, DateTimeKind.Local)
                                    End If
                                End If

                                ' An unset Date equals Nothing, which is Date.MinValue, so this
                                ' test means the start time was parsed. With only an end time the
                                ' text becomes "To <end>"; with both it becomes "From <start> to
                                ' <end>".
                                If EffectiveStart > Nothing Then
                                    Period = "From " & EffectiveStart.ToString
                                End If
                                If EffectiveEnd > Nothing Then
                                    If Period > "" Then Period &= " to " & EffectiveEnd.ToString Else Period = "To " & EffectiveEnd.ToString
                                End If

                                If Period > "" Then
                                    report_string.Add(String.Format(My.Resources.SmartInfoResources.TrafficPeriodPrefixColonText, Period))
                                End If
                                ' The location, reason and period lines are joined with line
                                ' feeds, in that order, and skipped lines leave no gap.
                                ti.MainText = Join(report_string.ToArray, vbLf)

                                PeriodElement = trafficItem.Descendants(XName.Get("ENTRY_TIME", ""))
                                If PeriodElement IsNot Nothing Then
                                    Dim entime As Date
                                    ' ENTRY_TIME also has " BST" removed. If it still fails to
                                    ' parse, the current UTC time is used instead.
                                    If Date.TryParse(PeriodElement.Value.Replace(" GMT", "").Replace(" BST", ""), EnUSCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, entime) Then
                                        entime = Date.SpecifyKind(entime, DateTimeKind.Local)
                                        ti.LastUpdatedUtc = entime.ToUniversalTime()
                                    Else
                                        ti.LastUpdatedUtc = Date.UtcNow
                                    End If
                                End If
                                ' Only items that reached the location branch are kept.
                                TIList.Add(ti)
                            End If

                        Next

                        ' Replaces the report's incident list, sorted by type and then by
                        ' descending priority within each type.
                        Report.Incidents = TIList.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList
                        ' Passes every type seen, which can include types whose items were all
                        ' dropped.
                        Report.GroupIncidents(TCount.Keys.ToList)
                    End If
                End With
            Catch ex As Exception
                ' The text returned by ReportError becomes the body of the Alert incident, so the
                ' failure is shown to the user instead of being thrown.
                Dim ErrorReport As String = ReportError(Nothing, "downloading the latest traffic information from HERE.com", ex, True, False)

                Report = New TrafficReport
                Report.LastUpdatedUtc = Date.UtcNow
                Report.Incidents.Add(New TrafficIncident _
                                     With {.LastUpdatedUtc = Date.UtcNow,
                                        .Headline = "Could not download Traffic information from HERE.com",
                                        .Priority = TrafficIncident.PriorityEnum.Essential,
                                        .MainText = ErrorReport,
                                        .Type = TrafficIncident.TypeEnum.Alert})
                Report.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
            End Try


            ' Report is Nothing when no items were found; otherwise it holds either the parsed
            ' incidents or the Alert built in the Catch block.
            Return Report

        End Function

    End Class
End Namespace

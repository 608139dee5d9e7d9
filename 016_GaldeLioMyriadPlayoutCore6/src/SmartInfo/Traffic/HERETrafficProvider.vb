' Downloads active traffic incidents near a given point from the HERE traffic incidents service
' and turns them into a TrafficReport for SmartInfo. The caller sets ComparisonLocation and
' Settings, then awaits ReadFromSourceAsync. That method builds a query URL from the station
' settings and an optional registry value, fetches the XML, and maps each TRAFFIC_ITEM element to
' a TrafficIncident. It then sorts the incidents and groups them by the incident types seen. A
' missing API key or any exception yields a one-incident Alert report instead of an empty result.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Device.Location

Namespace SmartInfo.Traffic
Public Class HERETrafficProvider
    Implements ISmartInfoTrafficProvider

#Region "Provider specific attributes"

    ''' <summary>
    ''' Centre of the incident search; its latitude and longitude become the first two parts of the
    ''' prox query value, so it must be set before ReadFromSourceAsync runs.
    ''' </summary>
    Public ComparisonLocation As GeoCoordinate
    ''' <summary>
    ''' Must be assigned before reading; when it or its Traffic section is Nothing, the read returns
    ''' Nothing without any request.
    ''' </summary>
    Public Settings As StationSettings

#End Region

#Region "ISmartInfoDataProvider BaseImplementation"

    ''' <summary>
    ''' Key that identifies this provider through ISmartInfoProvider.
    ''' </summary>
    Private _ProviderReference As String = "HERETraffic"
    Public ReadOnly Property ProviderReference As String Implements ISmartInfoProvider.ProviderReference
        Get
            Return _ProviderReference
        End Get
    End Property

    Private _ProviderLongCaption As String = "Traffic and Travel - HERE.com"
    Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoProvider.ProviderLongCaption
        Get
            Return _ProviderLongCaption
        End Get
    End Property

    Private _ProviderShortCaption As String = "Traffic"
    Public ReadOnly Property ProviderShortCaption As String Implements ISmartInfoProvider.ProviderShortCaption
        Get
            Return _ProviderShortCaption
        End Get
    End Property

#End Region


#Region "ISmartInfoTrafficProvider BaseImplementation"

    ' require modification of the source for the bulk of activities
    ' NOTE : API addresses legacy incident API , anticipate deprecation in the future
    Private Const BR_APP_ID As String = "YOUR_APP_ID"
    Private Const BR_API_KEY As String = "YOUR_API_KEY"
    Private Const REQUEST_URI As String = "https://traffic.ls.hereapi.com/traffic/6.3/incidents.xml?"

    ''' <summary>
    ''' Returns Nothing when traffic settings are absent, when another provider is selected, or when
    ''' the response has no TRAFFIC_ITEM elements; otherwise returns a sorted and grouped report.
    ''' </summary>
    Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync

        Try

            If IsNothing(Me.Settings?.Traffic) Then Return Nothing

            Dim oLatestTrafficReport As TrafficReport = Nothing
            With Me.Settings

                ' Several traffic providers can be configured, and this one only acts when Here is
                ' the selected provider.
                If Not .Traffic.Provider = StationSettings.TrafficProviderEnum.Here Then Return Nothing

                ' A missing key is shown to listeners as an Essential alert, so the problem stays
                ' visible on air instead of failing silently.
                If String.IsNullOrWhiteSpace(.Traffic?.HereTrafficSettings?.ApiKey) Then

                    oLatestTrafficReport = New TrafficReport
                    oLatestTrafficReport.LastUpdatedUtc = DateTime.UtcNow
                    oLatestTrafficReport.Incidents.Add(New TrafficIncident With {
                        .LastUpdatedUtc = DateTime.UtcNow,
                        .Headline = "Could not download Traffic information from HERE.com",
                        .Priority = TrafficIncident.PriorityEnum.Essential,
                        .MainText = "You have not entered a API key for Here.com in the Station Settings",
                        .Type = TrafficIncident.TypeEnum.Alert
                    })

                    ' Groups the single incident under Alert, matching the one type present.
                    oLatestTrafficReport.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})

                    Return oLatestTrafficReport

                End If

                '  needs to use rest API for simplicity, downloads XML based report
                Dim ProfileName As String = If(String.IsNullOrWhiteSpace(.MyriadDatabase?.FileLocations?.ProfileName), "Profile1", .MyriadDatabase.FileLocations.ProfileName)
                ' Extra query text is read from a per-profile key under HKEY_CURRENT_USER; an
                ' unset database profile name falls back to Profile1 when building the key path.
                Dim HereTrafficAdditionalParams = BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_CURRENT_USER,
                                     String.Format("SOFTWARE\GaldeLio\Profiles\{0}\Myriad v6\Playout\SmartInfo", ProfileName),
                                     "HereTrafficAdditionalParams", "")

                Dim sUrl As String = REQUEST_URI
                ' The prox value is latitude, longitude and radius in metres, joined by %2C (an
                ' encoded comma); for example, a 5 km radius sends 5000. ToInvariantString keeps
                ' the decimal point independent of the machine culture.
                sUrl &= String.Format("prox={0}%2C{1}%2C{2}", ComparisonLocation.Latitude.ToInvariantString, ComparisonLocation.Longitude.ToInvariantString, .Traffic.HereTrafficSettings.IncidentRadiusKm * 1000)
                sUrl &= "&apiKey=" & .Traffic.HereTrafficSettings.ApiKey
                sUrl &= "&status=active"
                ' Requests the seven incident categories in one comma-separated list.
                sUrl &= "&type=" & Join({"Accident", "Congestion", "RoadHazard", "Construction", "MassTransit", "RoadClosure", "LaneRestriction"}, "%2C")
                sUrl &= "&maxresults=50"
                sUrl &= "&localtime=true"

                ' additional params in the setting, allow user agent fudgery in here
                '  instead of selecting their settings to avoid the api throttling
                If Not String.IsNullOrWhiteSpace(HereTrafficAdditionalParams) Then
                    ' Appended verbatim after an ampersand, so the stored value must already be
                    ' valid, URL-encoded query text.
                    sUrl &= "&" & HereTrafficAdditionalParams
                End If

                Dim xdoc As XDocument = Nothing

                Using httpClient As New Net.Http.HttpClient

                    Using responseMessage As Net.Http.HttpResponseMessage = Await httpClient.GetAsync(sUrl)

                        ' A non-success HTTP status throws here and ends in the catch block's
                        ' error report.
                        responseMessage.EnsureSuccessStatusCode()

                        ' The whole body is read as a string first and then parsed from a
                        ' StringReader.
                        Using stream As New IO.StringReader(Await responseMessage.Content.ReadAsStringAsync)


                            xdoc = XDocument.Load(stream)

                        End Using
                    End Using
                End Using

                'are we good?
                If xdoc Is Nothing Then
                    Return Nothing
                End If

                'include only "Live" content
                Dim list As IEnumerable(Of XElement) = xdoc...<TRAFFIC_ITEM>
                Dim incidentList As List(Of TrafficIncident) = Nothing

                ' Only the keys of this dictionary are used, as the set of incident types that
                ' occur; the counts stay at zero.
                Dim IncidentHistogram As New Dictionary(Of TrafficIncident.TypeEnum, Integer)

                ' With no items, oLatestTrafficReport stays Nothing, so an empty result returns
                ' Nothing rather than an empty report.
                If list.Any Then
                    ' en-US parsing fixes the month/day order of the feed's dates, whatever the
                    ' machine culture.
                    Dim provider As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
                    incidentList = New List(Of TrafficIncident)
                    oLatestTrafficReport = New TrafficReport
                    ' The descendant axis finds TRAFFIC_ITEM elements at any depth of the
                    ' document.
                    For Each el As XElement In list

                        Dim newIncident As New TrafficIncident
                        Dim additionalNoticeLines As New List(Of String)

                        ' fetch remote Id for control
                        Dim id As IEnumerable(Of XElement) = el...<TRAFFIC_ITEM_ID>
                        If id IsNot Nothing Then
                            ' The Value axis property gives the text of the first matching
                            ' element.
                            newIncident.ID = id.Value
                        End If

                        ' Priority 
                        ' <CRITICALITY>
                        '   <ID>0</ID>
                        '   <DESCRIPTION>Maximum impact</DESCRIPTION>
                        ' </CRITICALITY>
                        Dim priority As IEnumerable(Of XElement) = el...<CRITICALITY>
                        If priority IsNot Nothing Then
                            ' Val turns the CRITICALITY ID text into a number. IDs 0 to 3 map from
                            ' Essential down to Routine, so an ID of 2 gives Important; any other
                            ' ID leaves Priority at its default.
                            Dim iPriority As Double = Val(priority...<ID>.Value)

                            If iPriority = 0 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Essential
                            ElseIf iPriority = 1 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Urgent
                            ElseIf iPriority = 2 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Important
                            ElseIf iPriority = 3 Then
                                newIncident.Priority = TrafficIncident.PriorityEnum.Routine
                            End If

                        End If

                        ' headline format 
                        ' <ABBREVIATION>
                        ' <SHORT_DESC>CLOS</SHORT_DESC> < closures
                        ' <SHORT_DESC>HAZRD</SHORT_DESC> < speed limit
                        ' <SHORT_DESC>CONST</SHORT_DESC> < construction / development

                        ' <SHORT_DESC>LANE</SHORT_DESC> < speed limit

                        '<SHORT_DESC>MISC</SHORT_DESC> < all else (congestion, accident  )
                        '</LINKED_TO_TRAFFIC_ITEM>
                        '</ABBREVIATION>
                        Dim nodeType As IEnumerable(Of XElement) = el...<ABBREVIATION>...<SHORT_DESC>
                        If nodeType IsNot Nothing Then
                            ' Codes not listed here leave Type at its default value.
                            Select Case nodeType.Value
                                Case "HAZRD"
                                    newIncident.Type = TrafficIncident.TypeEnum.Alert
                                Case "CONST"
                                    newIncident.Type = TrafficIncident.TypeEnum.Roadworks
                                Case "CLOS", "LANE"
                                    newIncident.Type = TrafficIncident.TypeEnum.Road
                                Case "MISC"
                                    newIncident.Type = TrafficIncident.TypeEnum.Event
                            End Select

                            ' The type is recorded after the Select, so an unmatched code still
                            ' adds its default type as a grouping key.
                            If Not IncidentHistogram.ContainsKey(newIncident.Type) Then
                                IncidentHistogram.Add(newIncident.Type, 0)
                            End If

                        End If

                        ' headline format
                        ' <TRAFFIC_ITEM_DESCRIPTION TYPE="short_desc">M5 northbound from J8 Bridgwater to J9 Taunton
                        ' closed due to Overturned Lorry.</TRAFFIC_ITEM_DESCRIPTION>
                        Dim headLine As IEnumerable(Of XElement) = el...<TRAFFIC_ITEM_DESCRIPTION>
                        If headLine IsNot Nothing Then
                            ' Only the description marked short_desc becomes the headline; without
                            ' one, Headline stays unset.
                            For i As Integer = 0 To headLine.Count - 1
                                If headLine(i).@TYPE = "short_desc" Then
                                    newIncident.Headline = headLine(i).Value
                                    Exit For
                                End If
                            Next
                        End If

                        ' building build notice 
                        ' location <LOCATION><DEFINED><ORIGIN><ROADWAY><DESCRIPTION TYPE="LOCAL"
                        Dim locations As New List(Of String)
                        ' Takes the first non-empty LOCAL roadway description of the origin.
                        Dim detail As IEnumerable(Of XElement) = el...<LOCATION>...<DEFINED>...<ORIGIN>...<ROADWAY>...<DESCRIPTION>
                        If detail IsNot Nothing Then
                            For Each d As XElement In detail
                                If d.@TYPE = "LOCAL" AndAlso d.Value > "" Then locations.Add(d.Value) : Exit For
                            Next
                        End If

                        ' alternate <RDS-TMC_LOCATIONS><RDS-TMC><ORIGIN><LOCATION_DESC>
                        detail = el...<RDS-TMC_LOCATIONS>...<RDS-TMC>...<ORIGIN>...<LOCATION_DESC>
                        If detail?.Value > "" Then
                            ' The RDS-TMC origin description, when present, is added as a further
                            ' location part.
                            locations.Add(detail.Value)
                        End If

                        ' The two intersection street addresses follow, so up to four parts can
                        ' appear in the order built here.
                        detail = el...<LOCATION>...<INTERSECTION>...<ORIGIN>...<STREET1>...<ADDRESS1>
                        If detail?.Value > "" Then
                            locations.Add(detail.Value)
                        End If
                        detail = el...<LOCATION>...<INTERSECTION>...<ORIGIN>...<STREET2>...<ADDRESS1>
                        If detail?.Value > "" Then
                            locations.Add(detail.Value)
                        End If

                        If locations.Any Then
                            ' For example, parts "M5" and "Junction 8" produce the line "Location:
                            ' M5, Junction 8".
                            additionalNoticeLines.Add("Location: " & Join(locations.ToArray, ", "))
                        End If

                        Dim Reason As String = ""
                        ' Reason 
                        ' <COMMENTS><PROVIDER> 
                        ' OR <EXTENDED_COMMENTS>
                        Dim comment As IEnumerable(Of XElement) = el...<COMMENTS>
                        If comment IsNot Nothing Then
                            ' COMMENTS text takes precedence; the no_exit_description is only a
                            ' fallback when it is empty.
                            Reason = comment.Value
                        End If
                        If Reason = "" Then
                            detail = el...<TRAFFIC_ITEM_DESCRIPTION>
                            If detail IsNot Nothing Then
                                For Each d As XElement In detail
                                    If d.@TYPE = "no_exit_description" Then
                                        Reason = d.Value
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        If Reason > "" Then
                            additionalNoticeLines.Add("Reason: " & Reason)
                        End If

                        ' Always added, because the request asked only for status=active; MainText
                        ' therefore always has at least this line.
                        additionalNoticeLines.Add("Status: Active")

                        Dim Period As String = ""
                        Dim startTime As DateTime
                        Dim endTime As DateTime
                        Dim pTime As IEnumerable(Of XElement) = el...<START_TIME>
                        If pTime IsNot Nothing AndAlso DateTime.TryParse(pTime.Value.Replace(" GMT", ""), provider, Globalization.DateTimeStyles.AllowWhiteSpaces, startTime) Then
                            startTime = DateTime.SpecifyKind(startTime, DateTimeKind.Local)
                        End If

                        pTime = el...<END_TIME>
                        If pTime IsNot Nothing AndAlso DateTime.TryParse(pTime.Value.Replace(" GMT", ""), provider, Globalization.DateTimeStyles.AllowWhiteSpaces, endTime) Then
                            endTime = DateTime.SpecifyKind(endTime, DateTimeKind.Local)
                        End If

                        ' Compared with MinValue so that an unparsed start time adds nothing to
                        ' the period.
                        If startTime > DateTime.MinValue Then
                            Period = "From " & startTime.ToString
                        End If

                        ' Start and end give "From X to Y", an end alone gives "To Y", and neither
                        ' leaves the Period line out.
                        If endTime > DateTime.MinValue Then
                            If Period > "" Then
                                Period &= " to " & endTime.ToString
                            Else
                                Period = "To " & endTime.ToString
                            End If
                        End If

                        If Period > "" Then
                            additionalNoticeLines.Add("Period: " & Period)
                        End If

                        ' Lines are joined with line feeds in order: Location, Reason, Status,
                        ' Period, each one only when it has content.
                        newIncident.MainText = Join(additionalNoticeLines.ToArray, vbLf)

                        ' Entries
                        ' <ENTRIES><MAIN_ITEM><ENTRY><ENTRY_TIME>
                        pTime = el...<ENTRY_TIME>
                        If pTime IsNot Nothing Then
                            Dim entryTime As DateTime
                            ' The entry time also drops a BST suffix, which start and end times do
                            ' not. If parsing fails, the current UTC time is used.
                            If DateTime.TryParse(pTime.Value.Replace(" GMT", "").Replace(" BST", ""), provider, Globalization.DateTimeStyles.AllowWhiteSpaces, entryTime) Then
                                entryTime = DateTime.SpecifyKind(entryTime, DateTimeKind.Local)
                                ' The time is treated as machine-local before it is converted, so
                                ' the UTC result depends on the host's time zone.
                                newIncident.LastUpdatedUtc = entryTime.ToUniversalTime()
                            Else
                                ' parsing the cultures has failed, default to the current UTC date
                                newIncident.LastUpdatedUtc = DateTime.UtcNow
                            End If
                        End If

                        ' Every item is kept; none is dropped for missing fields.
                        incidentList.Add(newIncident)
                    Next

                    ' order list of incidents by severity
                    oLatestTrafficReport.Incidents = incidentList.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList

                    ' group incidents, highest severity 
                    oLatestTrafficReport.GroupIncidents(IncidentHistogram.Keys.ToList)

                End If

            End With

            ' Reached with a report only when items were parsed; otherwise it is still Nothing.
            Return oLatestTrafficReport

        Catch ex As Exception
            ' Any failure, including HTTP status, XML parsing or field parsing, is reported, and
            ' the returned text becomes the alert's main text.
            Dim sError As String = ReportError(Nothing, "downloading the latest traffic information from HERE.com", ex, True, False)

            Dim oLatestTrafficReport As New TrafficReport
            oLatestTrafficReport.LastUpdatedUtc = DateTime.UtcNow
            oLatestTrafficReport.Incidents.Add(New TrafficIncident With {
                .LastUpdatedUtc = DateTime.UtcNow,
                .Headline = "Could not download Traffic information from HERE.com",
                .Priority = TrafficIncident.PriorityEnum.Essential,
                .MainText = sError,
                .Type = TrafficIncident.TypeEnum.Alert
            })

            ' Builds the same shape as the missing-key report, so callers handle both failures the
            ' same way.
            oLatestTrafficReport.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})

            Return oLatestTrafficReport

        End Try
    End Function

#End Region

End Class

End Namespace

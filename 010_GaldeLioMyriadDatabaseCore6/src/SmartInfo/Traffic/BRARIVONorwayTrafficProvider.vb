Imports GaldeLio.Common.Logging
Imports GaldeLio.Common.Settings.DatabaseStationSettings.StationSettings
Imports GaldeLio.MyriadDatabase.DatabaseObjects
Imports System.ServiceModel.Description
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Dispatcher
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports System.Device.Location
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.ServiceModel
Imports System.Runtime.CompilerServices

Namespace SmartInfo.Traffic
''' <summary>
''' Turns the roads authority's DATEX II situation feed into TrafficReport incidents for one
''' station. ComparisonLocation and Settings must be set before ReadFromSourceAsync is called,
''' because filtering, credentials and the refresh interval all read them.
''' </summary>
Public Class BRARIVONorwayTrafficProvider
    Implements ISmartInfoTrafficProvider

    ''' <summary>
    ''' Identifier returned through ProviderReference. Nothing in this class assigns it after
    ''' initialisation, so it works as a fixed key for the provider.
    ''' </summary>
    Private _ProviderReference As String = "BRARIVO Norway"

    ''' <summary>
    ''' Implements the interface member by returning the fixed identifier, with no per-instance
    ''' variation.
    ''' </summary>
    Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
        Get
            Return _ProviderReference
        End Get
    End Property

    ''' <summary>
    ''' Longer display text returned through ProviderLongCaption. Like the short reference, it is
    ''' never reassigned here.
    ''' </summary>
    Private _ProviderLongCaption As String = "Traffic and Travel - BRARIVO Norway"

    ''' <summary>
    ''' Read-only pass-through of the caption field for the interface.
    ''' </summary>
    Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
        Get
            Return _ProviderLongCaption
        End Get
    End Property

    ''' <summary>
    ''' Pull-snapshot address for the situation feed. API_SRTI_BASE_URL is the same address with the
    ''' srti=true query added.
    ''' </summary>
    Public Const API_GETSITUATION_BASE_URL As String = "https://datex-server-get-v3-1.atlas.vegvesen.no/datexapi/GetSituation/pullsnapshotdata"
    ''' <summary>
    ''' GetSrtiPublication sends a GET to this address with a Basic Authorization header built from
    ''' Settings.
    ''' </summary>
    Public Const API_SRTI_BASE_URL As String = "https://datex-server-get-v3-1.atlas.vegvesen.no/datexapi/GetSituation/pullsnapshotdata?srti=true" 'BRARIVO recommend using SRTI parameter
    Public Const REQUEST_ACCESS_URL As String = "https://provider.example/BRARIVORequest"

    ''' <summary>
    ''' Centre point for the radius filter in FilterSituationPublicationByCoords. GetDistanceTo is
    ''' called on it for every record that has display coordinates, so it must be set before the
    ''' first fetch.
    ''' </summary>
    Public ComparisonLocation As GeoCoordinate
    ''' <summary>
    ''' Supplies Username and the stored Password for both fetch paths, IncidentRadiusKm for the
    ''' distance filter, RefreshIntervalMins for the cache check and NumberOfDays for the date
    ''' window. All of these are read during ReadFromSourceAsync.
    ''' </summary>
    Public Settings As StationSettings.TrafficSettings.BRARIVONorwaySettingsClass
    ''' <summary>
    ''' Starts at DateTime.MinValue, the default for a DateTime field. MinValue plus the refresh
    ''' interval is far in the past, so the first call to ReadFromSourceAsync always fetches.
    ''' </summary>
    Private _lastReadUtc As DateTime
    ''' <summary>
    ''' The report handed back to callers. Each fetch assigns a new instance instead of clearing the
    ''' old one, so a caller still holding an earlier report keeps its incidents unchanged.
    ''' </summary>
    Private _currentReport As TrafficReport
    ''' <summary>
    ''' Shared by all instances and created lazily on the first non-empty response in
    ''' GetSrtiPublication. An XmlSerializer built with an XmlRootAttribute generates a new
    ''' serialization assembly on each construction, and keeping one instance avoids repeating that
    ''' for every fetch.
    ''' </summary>
    Private Shared _messageContainerSerializer As XmlSerializer

    ''' <summary>
    ''' Compares against the local calendar day from DateTime.Today, so callers must pass local
    ''' times. thisDayEnd holds the previous day's date.
    ''' </summary>
    Public Function FormatDateWithRelativeTerms(inputDate As DateTime) As String
        ' Midnight at the start of the local current day. inputDate.Date is compared against it
        ' and its neighbours.
        Dim thisDayStart As DateTime = DateTime.Today
        Dim thisDayEnd As DateTime = thisDayStart.AddDays(-1)
        Dim nextDayStart As DateTime = thisDayStart.AddDays(1)

        ' Only the calendar part of inputDate is compared, and its Kind is not converted. For
        ' example, an input at 08:15 on the day after today gives "Tomorrow" followed by the short
        ' time, while an input two days ahead falls through to the long format.
        If inputDate.Date = thisDayEnd Then
            Return $"Yesterday {inputDate.ToShortTimeString}"
        ElseIf inputDate.Date = thisDayStart Then
            Return $"Today {inputDate.ToShortTimeString}"
        ElseIf inputDate.Date = nextDayStart Then
            Return $"Tomorrow {inputDate.ToShortTimeString}"
        Else
            Return inputDate.ToLongDateTimeString
        End If
    End Function

    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Public Function FormatDuration(ByVal timeSpan As TimeSpan) As String
        ' Math.Floor returns a Double, and assigning it to Integer is an implicit whole-number
        ' conversion. For negative spans the floor moves away from zero, so -0.5 days becomes -1.
        Dim allDays As Integer = Math.Floor(timeSpan.TotalDays)
        Dim months As Integer = allDays \ 30 ' Approximation: 30 days in a month
        Dim remainingDays As Integer = allDays Mod 30
        Dim weeks As Integer = remainingDays \ 7
        Dim days As Integer = remainingDays Mod 7
        ' Hours is the hour component only (0 to 23 for positive spans), not TotalHours. Whole
        ' days have already been counted above.
        Dim hours As Integer = timeSpan.Hours
        Dim parts As New List(Of String)

        If months > 0 Then parts.Add($"{months} " & If(months = 1, "month", "months"))
        If weeks > 0 Then parts.Add($"{weeks} " & If(weeks = 1, "week", "weeks"))
        If days > 0 Then parts.Add($"{days} " & If(days = 1, "day", "days"))

        If hours > 0 Then
            ' The half-hour rounding applies only once at least one whole hour exists. A span of 1
            ' h 30 m reads "2 hours", while 0 h 50 m adds nothing.
            If timeSpan.Minutes >= 30 Then hours += 1
            parts.Add($"{hours} " & If(hours = 1, "hour", "hours"))
        End If

        ' Parts are joined largest unit first. When no unit is positive, the list is empty and the
        ' result is an empty string, which callers test with > "".
        Return String.Join(", ", parts)
    End Function

    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function GetEnumValueUpperCaseString(v As [Enum]) As String
        Return StrConv(CamelCaseToWords(v.ToString), VbStrConv.ProperCase)
    End Function

    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function CamelCaseToWords(text As String) As String
        ' The pattern takes either a capital followed by lowercase letters or a plain lowercase
        ' run. A leading lowercase word is therefore kept, unlike in UpperCamelCaseToWords. For
        ' example, "lowTraffic" yields "low" and "Traffic".
        Return String.Join(" ", Regex.Matches(text, "([A-Z][a-z]*)|([a-z]+)").Cast(Of Match).Select(Function(m) m.Value))
    End Function

    ''' <summary>
    ''' Used only for the incident headline. Its input is a .NET type name, which always begins with
    ''' a capital, so nothing is lost at the start.
    ''' </summary>
    <MethodImpl(MethodImplOptions.AggressiveInlining)>
    Private Function UpperCamelCaseToWords(text As String) As String
        ' Splits only at capitals, so leading lower-case letters are lost. "AbnormalTraffic"
        ' becomes "Abnormal Traffic", and consecutive capitals split one per letter, so "ABC"
        ' becomes "A B C".
        Return String.Join(" ", Regex.Matches(text, "[A-Z][a-z]*").Cast(Of Match).Select(Function(m) m.Value))
    End Function

    ''' <summary>
    ''' Builds a Basic header from "username:password" encoded as UTF-8 and then Base64. The
    ''' password is decrypted again on every access.
    ''' </summary>
    Private ReadOnly Property GetAuthHeader() As AuthenticationHeaderValue
        Get
            ' Built afresh on each read from the current Settings values, so a changed username or
            ' password takes effect on the next fetch. Settings must not be Nothing when this
            ' runs.
            Return New AuthenticationHeaderValue("Basic", Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes($"{Settings.Username}:{DbCoreShared.DecryptPassword(Settings.Password)}")))
        End Get
    End Property

    ''' <summary>
    ''' Filters the publication in place. Each situation's situationRecord array is replaced by the
    ''' records that passed, and a situation left with no records is dropped. Later code relies on
    ''' every returned situation having at least one record.
    ''' </summary>
    Private Function FilterSituationPublicationByCoords(publication As BRARIVONorwayService.SituationPublication) As List(Of BRARIVONorwayService.Situation)
        ' The capacity of 100 is only an initial size. The list grows as needed and is always
        ' returned, even when it is empty.
        Dim filteredSituations = New List(Of BRARIVONorwayService.Situation)(100)
        For Each situation As BRARIVONorwayService.Situation In publication.situation
            Dim situationRecords As New List(Of BRARIVONorwayService.SituationRecord)
            For Each situationRecord In situation.situationRecord
                ' Locations are matched by exact runtime type. A subclass of one of the three
                ' types tested below leaves point as Nothing, and the record is then kept.
                Dim locationType As Type = situationRecord.locationReference.GetType
                Dim point As BRARIVONorwayService.PointCoordinates = Nothing
                If locationType.Equals(GetType(BRARIVONorwayService.LocationByReference)) Then
                    Dim locationByRef = CType(situationRecord.locationReference, BRARIVONorwayService.LocationByReference)
                    ' For a single referenced location, the point is its display coordinates,
                    ' which may themselves be Nothing.
                    point = locationByRef.coordinatesForDisplay
                ElseIf locationType.Equals(GetType(BRARIVONorwayService.LocationGroupByReference)) Then
                    Dim locationGroupByRef = CType(situationRecord.locationReference, BRARIVONorwayService.LocationGroupByReference)
                ElseIf locationType.Equals(GetType(BRARIVONorwayService.LocationGroupByList)) Then
                    Dim locationGroup = CType(situationRecord.locationReference, BRARIVONorwayService.LocationGroupByList)
                    ' A group list is judged by the first member that has display coordinates, not
                    ' by the nearest member.
                    point = (From loc In locationGroup.locationContainedInGroup Where loc.coordinatesForDisplay IsNot Nothing Select loc.coordinatesForDisplay).FirstOrDefault
                End If
                ' A record whose location gives no point is always kept, whatever the radius. This
                ' covers LocationGroupByReference, other location types, and group lists with no
                ' displayable coordinates.
                If point IsNot Nothing Then
                    ' GeoCoordinate throws for a latitude outside ±90 or a longitude outside ±180.
                    ' Nothing in this method catches that, so the exception reaches
                    ' ReadFromSourceAsync.
                    Dim locationPoint As New GeoCoordinate(point.latitude, point.longitude)
                    Dim distanceToLocationPointKM As Double = ComparisonLocation.GetDistanceTo(locationPoint) ' result is in metres
                    ' GetDistanceTo returns metres, so the radius is scaled to metres before
                    ' comparing. For example, IncidentRadiusKm = 25 keeps points up to 25000 m
                    ' away.
                    If distanceToLocationPointKM <= (Settings.IncidentRadiusKm * 1000) Then
                        ' The comparison is inclusive, so a point exactly on the radius is kept.
                        situationRecords.Add(situationRecord)
                    End If
                Else
                    situationRecords.Add(situationRecord)
                End If
            Next
            If situationRecords.Any Then
                ' The array is replaced even when every record passed, so the caller's publication
                ' object now holds only the filtered records.
                situation.situationRecord = situationRecords.ToArray
                filteredSituations.Add(situation)
            End If
        Next
        ' Never returns Nothing. With no matching situations it returns an empty list.
        Return filteredSituations
    End Function

    ''' <summary>
    ''' Attaches the credentials to every SOAP call by registering a message inspector on the client
    ''' runtime.
    ''' </summary>
    Public Class CustomAuthorizationBehavior
        Implements IEndpointBehavior

        ''' <summary>
        ''' Kept only so that ApplyClientBehavior can pass them to each new inspector it creates.
        ''' </summary>
        Private ReadOnly _username As String
        Private ReadOnly _password As String

        ''' <summary>
        ''' The password is expected in plain text here. GetFullPublicationAsync decrypts it before
        ''' constructing the behavior.
        ''' </summary>
        Public Sub New(username As String, password As String)
            _username = username
            _password = password
        End Sub

        ''' <summary>
        ''' Required by IEndpointBehavior. No binding parameters are added.
        ''' </summary>
        Public Sub AddBindingParameters(serviceEndpoint As ServiceEndpoint, bindingParameters As BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters
            ' No actions needed here for client-side behavior
        End Sub

        ''' <summary>
        ''' WCF calls this when the client channel factory opens, once per runtime. The inspector it
        ''' registers then runs for every outgoing request on that client.
        ''' </summary>
        Public Sub ApplyClientBehavior(serviceEndpoint As ServiceEndpoint, clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior
            clientRuntime.ClientMessageInspectors.Add(New CustomAuthorizationMessageInspector(_username, _password))
        End Sub

        ''' <summary>
        ''' Service-side hook, left empty because the behavior is only attached to a client
        ''' endpoint.
        ''' </summary>
        Public Sub ApplyDispatchBehavior(serviceEndpoint As ServiceEndpoint, endpointDispatcher As EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior
            ' No actions needed here for client-side behavior
        End Sub

        ''' <summary>
        ''' Accepts any endpoint without checks.
        ''' </summary>
        Public Sub Validate(serviceEndpoint As ServiceEndpoint) Implements IEndpointBehavior.Validate
            ' No validation needed for client-side behavior
        End Sub
    End Class

    ''' <summary>
    ''' Runs just before each outgoing SOAP message is sent and adds the HTTP Authorization header,
    ''' rather than a SOAP header, to it.
    ''' </summary>
    Public Class CustomAuthorizationMessageInspector
        Implements IClientMessageInspector

        ''' <summary>
        ''' The full header text, including the "Basic " prefix, fixed for the life of the
        ''' inspector.
        ''' </summary>
        Private ReadOnly _authorizationHeader As String

        ''' <summary>
        ''' The header is computed once here. Changed credentials need a new inspector, which
        ''' GetFullPublicationAsync gets by building a new behavior on every call.
        ''' </summary>
        Public Sub New(username As String, password As String)
            ' Produces the same username:password, UTF-8 and Base64 format that GetAuthHeader
            ' builds for the REST path, so both routes send identical credentials.
            Dim combined As String = $"{username}:{password}"
            _authorizationHeader = "Basic " & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(combined))
        End Sub

        ''' <summary>
        ''' Replies pass through unchanged. It receives Nothing as correlationState, because
        ''' BeforeSendRequest returns Nothing.
        ''' </summary>
        Public Sub AfterReceiveReply(ByRef reply As Message, correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply
            ' No actions needed here; leave empty or log responses if necessary
        End Sub

        ''' <summary>
        ''' Reuses an HTTP request property already on the message, so other headers set there are
        ''' kept, and adds one only when absent. Any existing Authorization value is overwritten.
        ''' </summary>
        Public Function BeforeSendRequest(ByRef request As Message, channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
            ' WCF keeps HTTP-level headers in a message property under
            ' HttpRequestMessageProperty.Name, which must be looked up before it can be updated.
            Dim httpRequestMessage As HttpRequestMessageProperty = Nothing
            If request.Properties.ContainsKey(HttpRequestMessageProperty.Name) Then
                httpRequestMessage = DirectCast(request.Properties(HttpRequestMessageProperty.Name), HttpRequestMessageProperty)
            Else
                httpRequestMessage = New HttpRequestMessageProperty()
                request.Properties.Add(HttpRequestMessageProperty.Name, httpRequestMessage)
            End If

            ' Setting by key replaces any Authorization value already present instead of adding a
            ' second one.
            httpRequestMessage.Headers("Authorization") = _authorizationHeader
            Return Nothing ' No correlation state needed
        End Function
    End Class

    ''' <summary>
    ''' Checks the cache, fetches and parses the SRTI publication, and filters it by distance. It
    ''' then builds one TrafficIncident per remaining situation from all of that situation's
    ''' records, and finally sorts the incidents newest first. A failure inside one situation drops
    ''' only that incident, and the others are still added.
    ''' </summary>
    Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
        ' The report is cached. Within RefreshIntervalMins of the last successful read, the same
        ' TrafficReport instance is returned without any network call.
        If _lastReadUtc.AddMinutes(Settings.RefreshIntervalMins) >= DateTime.UtcNow Then Return _currentReport

        ' A new report is created before the fetch, so a failed fetch returns an empty report and
        ' the previous incidents are no longer returned.
        _currentReport = New TrafficReport

        ' GetSrtiPublication catches its own errors and returns Nothing instead of throwing, so
        ' only a Nothing check is needed here.
        Dim srti As BRARIVONorwayService.SituationPublication = Await GetSrtiPublication()

        If srti Is Nothing Then Return _currentReport

        ' This call is outside the Try blocks below, so an exception from the distance filter
        ' propagates to the caller.
        Dim situations = FilterSituationPublicationByCoords(srti)

        ' The read time is stamped only after a publication was fetched and parsed. When the fetch
        ' fails, the early return above leaves the old time in place, so the next call tries again
        ' instead of waiting out the interval.
        _lastReadUtc = DateTime.UtcNow

        If situations Is Nothing Then Return _currentReport

        ' A single builder is shared by all situations and cleared at the start of each one.
        Dim sbMain As New Text.StringBuilder(200)

        ' The outer Try covers the loop and the final sort. An exception caught here returns the
        ' report with whatever incidents were added before it.
        Try
            For Each situation As BRARIVONorwayService.Situation In situations
                ' The per-situation Try means a missing value in one situation only drops that
                ' incident.
                Try
                ' One incident per situation. Its fields are filled from the situation's records
                ' below and it is added to the report only if every step succeeds.
                Dim traffInc As New TrafficIncident
                ' Newest record by version time. It sets the headline, priority and additional
                ' information. First cannot throw because the filter kept only situations with
                ' records.
                Dim newestSituationRecord As BRARIVONorwayService.SituationRecord = (From item In situation.situationRecord Order By item.situationRecordVersionTime.ToUniversalTime Descending).First
                ' For example, a newest record of type AbnormalTraffic gives the headline
                ' "Abnormal Traffic".
                traffInc.Headline = UpperCamelCaseToWords(newestSituationRecord.GetType.Name)

                ' Only the listed severities set Priority. Any other value, such as unknown,
                ' leaves the TrafficIncident default.
                Select Case newestSituationRecord.severity?.Value
                    Case BRARIVONorwayService.SeverityEnum.lowest, BRARIVONorwayService.SeverityEnum.none
                        traffInc.Priority = TrafficIncident.PriorityEnum.Information
                    Case BRARIVONorwayService.SeverityEnum.low
                        traffInc.Priority = TrafficIncident.PriorityEnum.Routine
                    Case BRARIVONorwayService.SeverityEnum.medium
                        traffInc.Priority = TrafficIncident.PriorityEnum.Important
                    Case BRARIVONorwayService.SeverityEnum.high
                        traffInc.Priority = TrafficIncident.PriorityEnum.Urgent
                    Case BRARIVONorwayService.SeverityEnum.highest
                        traffInc.Priority = TrafficIncident.PriorityEnum.Essential
                End Select

                ' Without this, text from the previous situation would carry into this one, since
                ' the builder is shared.
                sbMain.Clear()

                ' This is a deferred query. Both vc.Count and each ElementAtOrDefault call re-run
                ' the sort, so records are visited newest first.
                Dim vc = (From item In situation.situationRecord Order By item.situationRecordVersionTime.ToUniversalTime Descending)

                ' OrderBy is stable, so records with equal version times keep their array order.
                For n As Integer = 0 To vc.Count - 1
                    ' n never exceeds Count - 1, so the OrDefault branch is not reached and sitRec
                    ' is a real record.
                    Dim sitRec As BRARIVONorwayService.SituationRecord = vc.ElementAtOrDefault(n)

                    ' Exact type matching again. A record whose type is none of those tested below
                    ' adds no type-specific text and leaves traffInc.Type unchanged, but it still
                    ' gets the severity line and the date block.
                    Dim situationRecordType As Type = sitRec.GetType

                    ' This switch reads sitRec's own severity. For high or highest it adds a
                    ' Severity line for that record.
                    Select Case sitRec.severity?.Value
                        ' Severities low, medium and lowest also add nothing, because no Case
                        ' lists them.
                        Case BRARIVONorwayService.SeverityEnum.none, BRARIVONorwayService.SeverityEnum.unknown
                            ' Skip showing info about messages without a severity
                        Case BRARIVONorwayService.SeverityEnum.highest, BRARIVONorwayService.SeverityEnum.high
                            sbMain.AppendLine($"Severity: {GetEnumValueUpperCaseString(sitRec.severity.Value)}")
                    End Select

                    ' Every matching branch overwrites traffInc.Type. Records run newest first, so
                    ' the final Type comes from the oldest record whose type is matched here.
                    If situationRecordType.Equals(GetType(BRARIVONorwayService.AbnormalTraffic)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        ' The exact type test above guarantees that this cast succeeds.
                        Dim v = CType(sitRec, BRARIVONorwayService.AbnormalTraffic)

                        If v.abnormalTrafficType IsNot Nothing Then
                            sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.abnormalTrafficType.Value)}")
                        End If

                        If v.trafficConstrictionType IsNot Nothing Then
                            sbMain.AppendLine($"Traffic constriction: {GetEnumValueUpperCaseString(v.trafficConstrictionType.Value)}")
                        End If

                        If v.trafficFlowCharacteristics IsNot Nothing Then
                            sbMain.AppendLine($"Traffic flow: {GetEnumValueUpperCaseString(v.trafficFlowCharacteristics.Value)}")
                        End If

                        If v.trafficTrendType IsNot Nothing Then
                            sbMain.AppendLine($"Traffic trend: {GetEnumValueUpperCaseString(v.trafficTrendType.Value)}")
                        End If

                        ' In Visual Basic, string comparison treats Nothing as "". This test is
                        ' therefore false for both Nothing and empty text, and no line is written
                        ' for them.
                        If v.numberOfVehiclesWaiting > "" Then
                            sbMain.AppendLine($"Number of vehicles waiting: {v.numberOfVehiclesWaiting}")
                        End If

                        If v.queueLength > "" Then
                            sbMain.AppendLine($"Queue length: {v.queueLength}")
                        End If


                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.Accident)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.Accident)

                        If v.accidentType IsNot Nothing Then
                            ' accidentType is an array of wrapped enum values, each converted to
                            ' words and joined with ", ". For example, two entries give "Accident
                            ' types: A, B".
                            Dim vals = v.accidentType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                            sbMain.AppendLine($"Accident types: {Join(vals.ToArray, ", ")}")
                        End If

                        If v.collisionType IsNot Nothing Then
                            sbMain.AppendLine($"Collision type: {GetEnumValueUpperCaseString(v.collisionType.Value)}")
                        End If

                        If v.accidentCause IsNot Nothing Then
                            sbMain.AppendLine($"Cause: {GetEnumValueUpperCaseString(v.accidentCause.Value)}")
                        End If

                        If v.totalNumberOfVehiclesInvolved > "" Then
                            sbMain.AppendLine($"Number of vehicles: {v.totalNumberOfVehiclesInvolved}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.Activity)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        Dim v = CType(sitRec, BRARIVONorwayService.Activity)

                        If v.mobilityOfActivity IsNot Nothing Then
                            ' mobilityType.Value is read without a check. A mobility block that
                            ' lacks a type throws here, and the situation's incident is dropped.
                            sbMain.AppendLine($"Mobility: {GetEnumValueUpperCaseString(v.mobilityOfActivity.mobilityType.Value)}")
                            If v.mobilityOfActivity.speedSpecified = True Then
                                ' The Specified flag records whether the optional element was
                                ' present in the XML. Without it, speed would print as 0 for a
                                ' missing value.
                                sbMain.AppendLine($"Speed: {v.mobilityOfActivity.speed}")
                            End If
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.AnimalPresenceObstruction)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.AnimalPresenceObstruction)
                        ' animalPresenceType.Value has no Nothing check, so a record without it
                        ' drops the whole incident through the per-situation catch.
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.animalPresenceType.Value)}")
                        If v.aliveSpecified = True Then
                            ' alive is printed only when it was present in the feed, as "Yes" or
                            ' "No".
                            sbMain.AppendLine($"Alive: {If(v.alive = True, "Yes", "No")}")
                        End If

                        If v.numberOfObstructions > "" Then
                            sbMain.AppendLine($"Number of obstructions: {v.numberOfObstructions}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.AuthorityOperation)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.AuthorityOperation)

                        ' The same unchecked .Value read as above. Other branches that read .Value
                        ' directly behave the same way when the field is missing.
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.authorityOperationType.Value)}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.Conditions)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        Dim v = CType(sitRec, BRARIVONorwayService.Conditions)

                        If v.drivingConditionType IsNot Nothing Then
                            sbMain.AppendLine($"Conditions: {GetEnumValueUpperCaseString(v.drivingConditionType.Value)}")
                        End If

                        If v.trafficConstrictionType IsNot Nothing Then
                            sbMain.AppendLine($"Traffic constriction: {GetEnumValueUpperCaseString(v.trafficConstrictionType.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.ConstructionWorks)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.ConstructionWorks)

                        ' A missing constructionWorkType makes .Value throw, and the incident for
                        ' this situation is not added.
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.constructionWorkType.Value)}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.DisturbanceActivity)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.DisturbanceActivity)

                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.disturbanceActivityType.Value)}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.EnvironmentalObstruction)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.EnvironmentalObstruction)
                        ' environmentalObstructionType is required here in the same way. A missing
                        ' value drops the incident.
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.environmentalObstructionType.Value)}")
                        ' depth is printed as a raw number with no unit attached.
                        If v.depthSpecified = True Then
                            sbMain.AppendLine($"Depth: {v.depth}")
                        End If

                        If v.numberOfObstructions > "" Then
                            sbMain.AppendLine($"Number of obstructions: {v.numberOfObstructions}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.EquipmentOrSystemFault)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.EquipmentOrSystemFault)
                        If v.equipmentOrSystemFaultType IsNot Nothing Then
                            sbMain.AppendLine($"Fault Type: {GetEnumValueUpperCaseString(v.equipmentOrSystemFaultType.Value)}")
                        End If
                        If v.faultyEquipmentOrSystemType IsNot Nothing Then
                            sbMain.AppendLine($"Applies to: {GetEnumValueUpperCaseString(v.faultyEquipmentOrSystemType.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.GeneralInstructionOrMessageToRoadUsers)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.GeneralInstructionOrMessageToRoadUsers)
                        ' generalInstructionToRoadUsersType.Value is read before the message check
                        ' and must be present.
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.generalInstructionToRoadUsersType.Value)}")
                        If v.generalMessageToRoadUsers IsNot Nothing Then
                            ' A single value gets the "Message:" heading. Zero values take the
                            ' Else branch and write "Messages:" with nothing under it.
                            If v.generalMessageToRoadUsers.values.Count = 1 Then
                                sbMain.AppendLine($"Message:")
                                sbMain.AppendLine(v.generalMessageToRoadUsers.values(0).Value)
                            Else
                                sbMain.AppendLine("Messages:")
                                For Each msg In v.generalMessageToRoadUsers.values
                                    sbMain.AppendLine(msg.Value)
                                Next
                            End If
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.GeneralNetworkManagement)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.GeneralNetworkManagement)
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.generalNetworkManagementType.Value)}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.GeneralObstruction)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        Dim v = CType(sitRec, BRARIVONorwayService.GeneralObstruction)
                        ' obstructionType has no Nothing check. Select on Nothing throws, and the
                        ' incident is dropped.
                        Dim vals = v.obstructionType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                        sbMain.AppendLine($"Types: {Join(vals.ToArray, ", ")}")
                        If v.numberOfObstructions > "" Then
                            sbMain.AppendLine($"Number of obstructions: {v.numberOfObstructions}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.InfrastructureDamageObstruction)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.InfrastructureDamageObstruction)
                        sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.infrastructureDamageType.Value)}")
                        If v.numberOfObstructions > "" Then
                            sbMain.AppendLine($"Number of obstructions: {v.numberOfObstructions}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.MaintenanceWorks)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.MaintenanceWorks)
                        ' roadMaintenanceType is read without a check, just like obstructionType
                        ' above.
                        Dim vals = v.roadMaintenanceType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                        sbMain.AppendLine($"Types: {Join(vals.ToArray, ", ")}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.NonWeatherRelatedRoadConditions)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        Dim v = CType(sitRec, BRARIVONorwayService.NonWeatherRelatedRoadConditions)
                        ' nonWeatherRelatedRoadConditionType must be present too, or the incident
                        ' is dropped.
                        Dim vals = v.nonWeatherRelatedRoadConditionType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                        sbMain.AppendLine($"Conditions: {Join(vals.ToArray, ", ")}")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.PoorEnvironmentConditions)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.PoorEnvironmentConditions)
                        If v.poorEnvironmentType IsNot Nothing Then
                            Dim vals = v.poorEnvironmentType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                            sbMain.AppendLine($"Poor Environment: {Join(vals.ToArray, ", ")}")
                        End If
                        If v.visibility IsNot Nothing Then
                            ' Writes the whole-metre distance with no unit text.
                            sbMain.AppendLine($"Visibility: {v.visibility.minimumVisibilityDistance.integerMetreDistance}")
                        End If

                        If v.precipitationDetail IsNot Nothing Then
                            sbMain.AppendLine($"Precipitation: {GetEnumValueUpperCaseString(v.precipitationDetail.precipitationType.Value)}")
                            ' Reaches two levels into precipitationDetail. Either inner object
                            ' being Nothing throws, and the whole incident is lost.
                            sbMain.AppendLine($"Amount: {v.precipitationDetail.precipitationIntensity.millimetresPerHourIntensity}mm/t")
                        End If

                        If v.wind IsNot Nothing Then
                            ' windSpeed is read through two nested objects with no checks between
                            ' them.
                            sbMain.AppendLine($"Wind: {v.wind.windSpeed.windSpeed}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.PublicEvent)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Event
                        Dim v = CType(sitRec, BRARIVONorwayService.PublicEvent)
                        ' An empty venue name list gives empty quotes, through FirstOrDefault?. A
                        ' missing venueName object throws instead.
                        sbMain.AppendLine($"There is a {GetEnumValueUpperCaseString(v.publicEventType.Value)} at the venue ""{v.venueName.values.FirstOrDefault?.Value}""")

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.ReroutingManagement)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.ReroutingManagement)
                        If v.alternativeRoute IsNot Nothing Then
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.RoadOrCarriagewayOrLaneManagement)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.RoadOrCarriagewayOrLaneManagement)
                        If v.roadOrCarriagewayOrLaneManagementType IsNot Nothing Then
                            ' A single enum value on one line. The places list below may hold
                            ' several values, joined with ", ".
                            sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.roadOrCarriagewayOrLaneManagementType.Value)}")
                        End If
                        If v.placesAtWhichApplicable IsNot Nothing Then
                            Dim vals2 = v.placesAtWhichApplicable.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                            sbMain.AppendLine($"Places applicable: {Join(vals2.ToArray, ", ")}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.RoadsideAssistance)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.RoadsideAssistance)
                        If v.roadsideAssistanceType IsNot Nothing Then
                            sbMain.AppendLine($"Assistance type: {GetEnumValueUpperCaseString(v.roadsideAssistanceType.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.ServiceDisruption)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.ServiceDisruption)
                        If v.serviceDisruptionType IsNot Nothing Then
                            Dim vals = v.serviceDisruptionType.Select(Function(env) GetEnumValueUpperCaseString(env.Value))
                            sbMain.AppendLine($"Disruptions: {Join(vals.ToArray, ", ")}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.SpeedManagement)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.SpeedCameras
                        Dim v = CType(sitRec, BRARIVONorwayService.SpeedManagement)
                        If v.temporarySpeedLimitSpecified = True Then
                            ' Only written when the optional limit was present, so no zero limit
                            ' is ever shown.
                            sbMain.AppendLine($"Temporary speed limit in place {v.temporarySpeedLimit} km/t")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.TransitInformation)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Roadworks
                        Dim v = CType(sitRec, BRARIVONorwayService.TransitInformation)
                        If v.transitServiceInformation IsNot Nothing Then
                            ' Both lines are gated only on transitServiceInformation, so
                            ' transitServiceType.Value must also be present when it is.
                            sbMain.AppendLine($"Service: {GetEnumValueUpperCaseString(v.transitServiceType.Value)}")
                            sbMain.AppendLine($"Type: {GetEnumValueUpperCaseString(v.transitServiceInformation.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.VehicleObstruction)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.VehicleObstruction)
                        If v.vehicleObstructionType IsNot Nothing Then
                            sbMain.AppendLine($"Obstruction Type: {GetEnumValueUpperCaseString(v.vehicleObstructionType.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.WeatherRelatedRoadConditions)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Alert
                        Dim v = CType(sitRec, BRARIVONorwayService.WeatherRelatedRoadConditions)
                        If v.drivingConditionType IsNot Nothing Then
                            sbMain.AppendLine($"Driving Conditions: {GetEnumValueUpperCaseString(v.drivingConditionType.Value)}")
                        End If

                    ElseIf situationRecordType.Equals(GetType(BRARIVONorwayService.WinterDrivingManagement)) Then
                        traffInc.Type = TrafficIncident.TypeEnum.Road
                        Dim v = CType(sitRec, BRARIVONorwayService.WinterDrivingManagement)
                        If v.winterEquipmentManagementType IsNot Nothing Then
                            sbMain.AppendLine($"Equipment type: {GetEnumValueUpperCaseString(v.winterEquipmentManagementType.Value)}")
                        End If

                    End If

                    ' tval stays Nothing unless the record gives an explicit end time, which later
                    ' marks the record as ongoing.
                    Dim tval As Date? : tval = Nothing
                    Dim vpb = sitRec.validity?.validityTimeSpecification
                    Dim startDate As DateTime

                    If vpb IsNot Nothing Then
                        ' When validity or its time specification is missing, startDate keeps its
                        ' default of DateTime.MinValue.
                        startDate = vpb.overallStartTime

                        If vpb.overallEndTimeSpecified Then
                            tval = vpb.overallEndTime
                        End If
                    End If

                    ' The window is anchored to UTC midnight, not local midnight, and is
                    ' recalculated for each record.
                    Dim datumPoint As DateTime = DateTime.UtcNow.Date
                    Dim temporalLimit As DateTime = datumPoint.AddDays(Settings.NumberOfDays)

                    ' Date window. A record is listed only if it starts no later than NumberOfDays
                    ' after today's UTC midnight and has no end time or an end time on or after
                    ' that midnight.
                    ' When validity is missing, startDate stays DateTime.MinValue and so passes
                    ' the start check. With NumberOfDays = 3, anything starting before midnight
                    ' three days ahead qualifies.
                    If startDate <= temporalLimit Then
                        ' Records without an end time are treated as ongoing and go through the
                        ' block below.
                        If Not tval.HasValue OrElse tval.Value >= datumPoint Then

                                ' Maps an area name to the distinct location descriptions under
                                ' it. It is built per record, so names do not carry across
                                ' records.
                                Dim notesDic As New Dictionary(Of String, List(Of String))

                                ' Only group-list locations supply place names. Descriptions are
                                ' grouped under the first area name of each location, with
                                ' duplicates removed within that area.
                                If sitRec.locationReference.GetType.Equals(GetType(BRARIVONorwayService.LocationGroupByList)) Then
                                    Dim lg = CType(sitRec.locationReference, BRARIVONorwayService.LocationGroupByList)
                                    ' OfType skips group members that are not NetworkLocation, and
                                    ' Nothing entries, without throwing.
                                    For Each locItm In lg.locationContainedInGroup.OfType(Of BRARIVONorwayService.NetworkLocation)()
                                        Dim nd = locItm.supplementaryPositionalDescription
                                        Dim ndsn = nd?.namedArea?.areaName?.values?.FirstOrDefault
                                        If ndsn IsNot Nothing Then
                                            ' The area key is added before any description is
                                            ' found. An area with no descriptions still prints its
                                            ' name as a heading with no bullets.
                                            If notesDic.ContainsKey(ndsn.Value) = False Then notesDic.Add(ndsn.Value, New List(Of String))
                                            Dim locDesc = locItm.supplementaryPositionalDescription?.locationDescription?.values?.FirstOrDefault
                                            If locDesc IsNot Nothing Then
                                                ' All description values are added, not only the
                                                ' first one that was tested for presence.
                                                For Each nval In locItm.supplementaryPositionalDescription.locationDescription.values
                                                    If notesDic(ndsn.Value).Contains(nval.Value) = False Then
                                                        notesDic(ndsn.Value).Add(nval.Value)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                End If

                                ' Probability is shown only when present and not certain.
                                If sitRec.probabilityOfOccurrence IsNot Nothing AndAlso sitRec.probabilityOfOccurrence.Value <> BRARIVONorwayService.ProbabilityOfOccurrenceEnum.certain Then
                                    sbMain.AppendLine($"Probability of occurrence: {GetEnumValueUpperCaseString(sitRec.probabilityOfOccurrence.Value)}")
                                End If

                                ' A blank line separates the type and severity lines from the area
                                ' list.
                                sbMain.AppendLine()

                                If notesDic.Keys.Any Then
                                    For Each dicItem In notesDic
                                        sbMain.AppendLine(dicItem.Key)
                                        For Each lstItm As String In dicItem.Value
                                            sbMain.AppendLine("• " & lstItm)
                                        Next
                                    Next
                                End If

                                If sitRec.impact?.delays IsNot Nothing Then
                                    ' Only the three listed delay kinds write a line. Any other
                                    ' value writes nothing.
                                    Select Case sitRec.impact.delays.delaysType.Value
                                        Case BRARIVONorwayService.DelaysTypeEnum.delays
                                            sbMain.AppendLine("Delays")
                                        Case BRARIVONorwayService.DelaysTypeEnum.longDelays
                                            sbMain.AppendLine("Long Delays")
                                        Case BRARIVONorwayService.DelaysTypeEnum.veryLongDelays
                                            sbMain.AppendLine("Very Long Delays")
                                    End Select
                                End If

                                ' Val returns 0 when the text is missing or does not start with a
                                ' number. In that case no lanes line is written.
                                Dim lanesRestricted As Double = Val(sitRec.impact?.numberOfLanesRestricted)
                                If lanesRestricted > 0 Then
                                    sbMain.AppendLine($"{lanesRestricted} lanes restricted")
                                End If

                                sbMain.AppendLine()

                                Dim timeText As String = ""
                                ' The shown start is rounded down to the minute and the end is
                                ' rounded up. ToLocalTime treats an Unspecified time as UTC and
                                ' leaves a Local time unchanged.
                                Dim startTime As DateTime = startDate.Date + RoundDownToMinute(startDate.TimeOfDay)
                                ' With no validity, startDate is DateTime.MinValue and is
                                ' formatted through the long-date branch of
                                ' FormatDateWithRelativeTerms.
                                timeText = $"Start: {FormatDateWithRelativeTerms(startTime.ToLocalTime)}"
                                If tval.HasValue Then
                                    ' The time of day is rounded separately and added back to the
                                    ' date, so the result stays on the same calendar date as the
                                    ' raw end time.
                                    Dim endTime As DateTime = tval.Value.Date + RoundUpToMinute(tval.Value.TimeOfDay)
                                    timeText &= $", End: {FormatDateWithRelativeTerms(endTime.ToLocalTime)}"
                                    ' Duration uses the raw start and end values, not the
                                    ' minute-adjusted times shown beside it. An empty result, for
                                    ' spans under an hour or negative spans, leaves the
                                    ' parenthesis off.
                                    Dim duration As String = FormatDuration(tval.Value - startDate)
                                    If duration > "" Then
                                        timeText &= $" (Duration: {duration})"
                                    End If
                                End If

                                If timeText > "" Then
                                    sbMain.AppendLine(timeText)
                                End If

                                ' Ten bullets separate consecutive records. No separator follows
                                ' the last record.
                                If n < situation.situationRecord.Count - 1 Then
                                    sbMain.AppendLine(StrDup(10, "•")).AppendLine()
                                End If

                        End If
                    End If

                Next

                ' The text gathered from every record that passed the date window, newest first.
                traffInc.MainText = sbMain.ToString

                ' Nothing & vbLf yields vbLf, so a missing comment still gives a single line feed
                ' rather than Nothing.
                traffInc.AdditionalInformation = newestSituationRecord.generalPublicComment?.FirstOrDefault?.comment?.values?.FirstOrDefault?.Value & vbLf

                ' The situation id is the incident's identity. The DATEX II feed reuses it across
                ' versions of the same situation.
                traffInc.ID = situation.id

                ' The earliest creation time across the records. The sort uses the UTC form, but
                ' the stored value is the raw deserialized time.
                traffInc.FirstIssuedDateUtc = (From item In situation.situationRecord Order By item.situationRecordCreationTime.ToUniversalTime Select item.situationRecordCreationTime).FirstOrDefault
                ' Produces the same time as the newest record used for the headline, taken through
                ' its own query.
                traffInc.LastUpdatedUtc = (From item In situation.situationRecord Order By item.situationRecordVersionTime.ToUniversalTime Descending Select item.situationRecordVersionTime).FirstOrDefault()
                ' Reached only when no step above threw, so a partly built incident is never
                ' added.
                _currentReport.Incidents.Add(traffInc)
                Catch ex As Exception
                    ' Only this situation is lost. The loop continues with the next one.
                    AppendException2(ex)
                End Try

            Next

            ' Sorting ascending and then reversing leaves the most recently updated incidents
            ' first.
            _currentReport.Incidents.Sort(Function(a, b) a.LastUpdatedUtc.CompareTo(b.LastUpdatedUtc))
            ' Sort is not stable, so incidents with equal LastUpdatedUtc can come out in any
            ' relative order.
            _currentReport.Incidents.Reverse()
        Catch ex As Exception
            AppendException2(ex)
        End Try

        Return _currentReport
    End Function

    ''' <summary>
    ''' Sends an authenticated GET to the SRTI address, reads the body as text and deserializes it
    ''' as a DATEX II message container. It returns the first payload as a SituationPublication. Any
    ''' HTTP, network, XML or cast failure is logged, and the result is Nothing.
    ''' </summary>
    Private Async Function GetSrtiPublication() As Task(Of BRARIVONorwayService.SituationPublication)
        Dim srtiPublication As BRARIVONorwayService.SituationPublication = Nothing
        Dim messageContainer As String = Nothing
        Try
            ' Both the request and the response are disposed by their Using blocks once the body
            ' has been read into a string.
            Using request As New HttpRequestMessage(HttpMethod.Get, API_SRTI_BASE_URL)
                request.Headers.Authorization = GetAuthHeader
                ' HttpController.Instance is a shared sender used for this request. No timeout or
                ' cancellation is set here.
                Using request2 As HttpResponseMessage = Await HttpController.Instance.SendAsync(request)
                    ' A non-success status throws here and ends up in the catch, so the caller
                    ' receives Nothing rather than an error.
                    request2.EnsureSuccessStatusCode()
                    ' The whole body is held in memory as one string before parsing.
                    messageContainer = Await request2.Content.ReadAsStringAsync()
                End Using
            End Using
            ' An empty or whitespace body is not parsed and results in Nothing.
            If String.IsNullOrWhiteSpace(messageContainer) = False Then
                ' Deserialize the XML content into the MessageContainer class
                Const RootNode As String = "messageContainer"
                Const Namespace1 As String = "http://datex2.eu/schema/3/messageContainer"
                ' Created on first use and reused afterwards. Root element name and namespace must
                ' match the container element of the response, or deserialization fails.
                If _messageContainerSerializer Is Nothing Then
                    Dim xmlDocOrGeneratorType As New XmlRootAttribute With {.ElementName = RootNode, .IsNullable = False, .Namespace = Namespace1}
                    _messageContainerSerializer = New XmlSerializer(GetType(BRARIVONorwayService.MessageContainer), xmlDocOrGeneratorType)
                End If
                Dim mySerializer As XmlSerializer = _messageContainerSerializer
                Using strReader As New System.IO.StringReader(messageContainer)
                    Using xmlReader As Xml.XmlReader = Xml.XmlReader.Create(strReader)
                        ' Deserialize returns Object, which is converted implicitly. A body whose
                        ' root or namespace does not match throws, and the catch below handles it.
                        Dim deserializedPayload As BRARIVONorwayService.MessageContainer = mySerializer.Deserialize(xmlReader)
                        ' Only the first payload is used. DirectCast throws when that payload is
                        ' not a SituationPublication, and the catch turns that into Nothing as
                        ' well.
                        srtiPublication = DirectCast(deserializedPayload?.payload?.FirstOrDefault, BRARIVONorwayService.SituationPublication)
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Writes a short message to the console as well as passing the exception to
            ' AppendException2. The method then returns Nothing.
            Console.WriteLine($"Error reading BRARIVO Norway SRTI Traffic report: {ex.Message}")
            AppendException2(ex)
        End Try

        Return srtiPublication
    End Function

    ''' <summary>
    ''' Fetches the same snapshot through the generated SOAP client. Credentials are added by the
    ''' message inspector, and the first payload is returned as a SituationPublication.
    ''' </summary>
    Private Async Function GetFullPublicationAsync() As Task(Of BRARIVONorwayService.SituationPublication)
        Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
        ' Endpoint address and binding come from the client's default configuration.
        Dim client As New BRARIVONorwayService.snapshotPullInterfaceClient()
        ' The behavior must be added before the first call, because the behaviors are applied when
        ' the channel factory opens. A new behavior on every call also picks up changed
        ' credentials.
        client.ChannelFactory.Endpoint.EndpointBehaviors.Add(New CustomAuthorizationBehavior(Settings.Username, DbCoreShared.DecryptPassword(Settings.Password)))
        ' Set before the call, so the credentials are not requested through an interactive prompt
        ' during the call.
        client.ClientCredentials.SupportInteractive = False ' Else, this may yield an error on server
        ' BasicHttpBinding rejects replies over its default 65536-byte limit, and a full snapshot
        ' is larger, so the limit is raised to the maximum. The cast assumes the client's endpoint
        ' binding is a BasicHttpBinding.
        CType(client.ChannelFactory.Endpoint.Binding, BasicHttpBinding).MaxReceivedMessageSize = Integer.MaxValue

        Dim data As BRARIVONorwayService.MessageContainer = Nothing
        Try
            ' Only the call itself is inside the Try. Errors while reading the payload below are
            ' not caught here.
            Dim response = Await client.pullSnapshotDataAsync()
            ' The message container from the response. It may be Nothing when the reply carries no
            ' output.
            data = response.pullSnapshotDataOutput
        Catch ex As Exception
            Console.WriteLine($"Error reading BRARIVO Norway Full Traffic report: {ex.Message}")
            AppendException2(ex)
            Return Nothing
        End Try

        ' A failed call or an empty response gives Nothing. A first payload that is not a
        ' SituationPublication also gives Nothing, through TryCast.
        If data Is Nothing Then Return Nothing

        ' FirstOrDefault yields Nothing for an empty payload list, and TryCast then also yields
        ' Nothing.
        Return TryCast(data.payload.FirstOrDefault, BRARIVONorwayService.SituationPublication)
    End Function

End Class
End Namespace

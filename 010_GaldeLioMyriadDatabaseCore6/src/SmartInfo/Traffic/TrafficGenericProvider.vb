' Turns one or more syndication feeds of traffic news into a single sorted traffic report, and
' defines the incident type that report holds. ReadFromSourceAsync splits the configured URL list
' and reads each feed on its own task through ReadIncidents. It waits up to ten seconds for all of
' them and merges what they return. ReadIncidents loads a feed and hands it to ProcessFeed, which
' builds one incident per item, setting its type and priority from the first category, the
' headline, the main text and the link queries. A load or processing failure becomes a report
' holding one alert incident rather than an exception, and TrafficIncident raises PropertyChanged
' from each setter that changes a value.
Imports System.ComponentModel
Imports System.Device.Location
Imports System.Runtime.Serialization
Imports System.Security
Imports System.ServiceModel.Syndication
Imports System.Text.RegularExpressions
Imports System.Xml

Imports GaldeLio.Common6.CommonXmlMethods
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.StationSettings
Imports GaldeLio.MyriadDatabaseCore6.StationSettings.TrafficSettings

Namespace SmartInfo.Traffic

    Public Class TrafficGenericProvider
        Implements ISmartInfoTrafficProvider

#Region "Properties"
        Public ComparisonLocation As GeoCoordinate
        ''' <summary>
        ''' Must be assigned before ReadFromSourceAsync or ProcessFeed is called; both return
        ''' Nothing while it is Nothing.
        ''' </summary>
        Public Settings As TrafficGenericSettingsClass
        Public ReadOnly Property ProviderReference As String Implements ISmartInfoTrafficProvider.ProviderReference
            Get
                Return "TrafficGeneric"
            End Get
        End Property

        Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoTrafficProvider.ProviderLongCaption
            Get
                Return My.Resources.DatabaseResources.TrafficAndTravelText
            End Get
        End Property
#End Region

#Region "Methods"

#Region "Reading"

        ''' <summary>
        ''' Loading and processing sit in separate Try blocks so the alert headline says which stage
        ''' failed. Either failure still yields a one-item report timestamped now, so the merge in
        ''' ReadFromSourceAsync keeps working. Returns Nothing only when ProcessFeed does, for
        ''' example when Settings is Nothing.
        ''' </summary>
        Private Function ReadIncidents(url As String, silentMode As Boolean) As TrafficReport
            Dim feed As SyndicationFeed = Nothing
            Try
                Using xmlReader As XmlReader = XmlReader.Create(url)
                    feed = SyndicationFeed.Load(xmlReader)
                End Using
            Catch ex As Exception
                ' The text ReportError returns becomes the alert's MainText, so the failure reason
                ' is shown to the user with the incident.
                Dim errorText As String = ReportError(Nothing, $"downloading the latest travel information from the Traffic feed '{url}'", ex, True, False)
                Dim report As New TrafficReport() With {.LastUpdatedUtc = Date.UtcNow}
                report.Incidents.Add(New TrafficIncident() With {
                        .LastUpdatedUtc = Date.UtcNow,
                        .Headline = "Could not download Traffic information from the Traffic Feed",
                        .Priority = TrafficIncident.PriorityEnum.Essential,
                        .MainText = errorText,
                        .Type = TrafficIncident.TypeEnum.Alert
                    })
                ' The fallback report is grouped by Alert alone, since the incident it holds is
                ' always an Alert.
                report.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
                Return report
            End Try
            Try
                Return ProcessFeed(feed, silentMode)
            Catch ex As Exception
                Dim errorText As String = ReportError($"processing the latest travel information from the Traffic feed '{url}'", ex, True)
                Dim report As New TrafficReport() With {.LastUpdatedUtc = Date.UtcNow}
                report.Incidents.Add(New TrafficIncident() With {
                        .LastUpdatedUtc = Date.UtcNow,
                        .Headline = "Could not process the Traffic information",
                        .Priority = TrafficIncident.PriorityEnum.Essential,
                        .MainText = errorText,
                        .Type = TrafficIncident.TypeEnum.Alert
                    })
                report.GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Alert})
                Return report
            End Try
        End Function

        ''' <summary>
        ''' Overridable so a feed-specific provider can replace the mapping from items to incidents.
        ''' The parser's exceptions are logged and rethrown here, then caught by ReadIncidents.
        ''' </summary>
        Protected Overridable Function ProcessFeed(feed As SyndicationFeed, silentMode As Boolean) As TrafficReport

            If feed Is Nothing Then Return Nothing

            Dim providerSettings As TrafficSettings.TrafficGenericSettingsClass = Me.Settings
            If providerSettings Is Nothing Then Return Nothing

            Dim result As TrafficReport = New TrafficReport
            With feed
                Try
                    ' A missing or unreadable feed timestamp is ignored, and LastUpdatedUtc keeps
                    ' its default date.
                    result.LastUpdatedUtc = .LastUpdatedTime.UtcDateTime
                Catch ex As Exception
                End Try

                Dim incidents As New List(Of TrafficIncident)
                Try
                    For Each item As SyndicationItem In feed.Items
                        With item
                            ' A missing title becomes an empty headline, so the IndexOf and
                            ' EndsWith calls below never see Nothing.
                            Dim incident As New TrafficIncident With {.Headline = If(item.Title?.Text, "")}
                            incident.MainText = GetMainTextFromRssFeedItem(item)
                            incident.ID = .Id
                            incident.LastUpdatedUtc = .PublishDate.UtcDateTime
                            ' Road is the starting type, and it stays unless a category, the main
                            ' text or a link query says otherwise.
                            incident.Type = TrafficIncident.TypeEnum.Road

                            ' The keyword checks run in order and later matches overwrite earlier
                            ' ones. "Accident, road closed" becomes Urgent and then Essential. A
                            ' headline with none of the words keeps the default priority Other.
                            If incident.Headline.IndexOf("surface water", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                incident.Priority = TrafficIncident.PriorityEnum.Important
                            End If
                            If incident.Headline.IndexOf("accident", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                incident.Priority = TrafficIncident.PriorityEnum.Urgent
                            End If
                            ' Closure wins over speed limit through the ElseIf. "Closure and speed
                            ' limit" ends up Essential, not Important.
                            If incident.Headline.IndexOf("closure", StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse incident.Headline.IndexOf("closed", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                incident.Priority = TrafficIncident.PriorityEnum.Essential
                            ElseIf incident.Headline.IndexOf("speed limit", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                incident.Priority = TrafficIncident.PriorityEnum.Important
                            End If

                            Dim typeIsSet As Boolean = False
                            ' Only the first category is checked, lower-cased, so German and
                            ' English category names map onto the same types.
                            If HasItems(item.Categories) Then
                                Select Case item.Categories(0).Name.ToLower
                                    Case "verkehr", "traffic"
                                        incident.Type = TrafficIncident.TypeEnum.Road
                                        typeIsSet = True
                                    Case "roadworks"
                                        incident.Type = TrafficIncident.TypeEnum.Roadworks
                                        typeIsSet = True
                                    Case "incident", "warnungen", "alert", "alerts"
                                        incident.Type = TrafficIncident.TypeEnum.Alert
                                        typeIsSet = True
                                    Case "speedcameras", "speedcamera", "blitzer"
                                        incident.Type = TrafficIncident.TypeEnum.SpeedCameras
                                        typeIsSet = True
                                End Select
                            End If

                            ' The fallbacks below run only when no category matched, so a
                            ' recognised category always decides the type. It also stops the
                            ' severity suffix from overriding the keyword priority.
                            If Not typeIsSet Then
                                ' Main text counts as roadworks if it contains "roadworks" or "
                                ' works" with a leading space, matched without regard to case.
                                If Not String.IsNullOrWhiteSpace(incident.MainText) Then
                                    If incident.MainText.IndexOf("roadworks", StringComparison.CurrentCultureIgnoreCase) >= 0 OrElse
                                       incident.MainText.IndexOf(" works", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                                        incident.Type = TrafficIncident.TypeEnum.Roadworks
                                    End If
                                End If

                                ' A trailing severity tag replaces any keyword priority set above.
                                ' "Accident on A1 (Severity: Slight)" is first Urgent and ends
                                ' Routine.
                                If incident.Headline.EndsWith("(Severity: Slight)", StringComparison.InvariantCultureIgnoreCase) Then
                                    incident.Priority = TrafficIncident.PriorityEnum.Routine
                                ElseIf incident.Headline.EndsWith("(Severity: Moderate)", StringComparison.InvariantCultureIgnoreCase) Then
                                    incident.Priority = TrafficIncident.PriorityEnum.Important
                                ElseIf incident.Headline.EndsWith("(Severity: Severe)", StringComparison.InvariantCultureIgnoreCase) Then
                                    incident.Priority = TrafficIncident.PriorityEnum.Urgent
                                End If

                                ' The optional ?, & and trailing & make the pattern match
                                ' t=roadworks anywhere in a query, such as "?t=roadworks" or
                                ' "?a=1&t=roadworks&b=2". The query is lower-cased first, so the
                                ' match ignores case.
                                Dim regExp As String = "[\?]?[\&]?t=roadworks[\&]?"
                                For Each linkUri In From link As SyndicationLink In item.Links Select link.Uri
                                    If Regex.Match(linkUri.Query.ToLower, regExp).Success Then
                                        incident.Type = TrafficIncident.TypeEnum.Roadworks
                                        ' The first link that matches is enough, so the rest are
                                        ' not checked.
                                        Exit For
                                    End If
                                Next
                            End If

                            incidents.Add(incident)
                        End With
                    Next
                Catch ex As Exception
                    ' Logged here for context and rethrown, so ReadIncidents still turns the
                    ' failure into an alert report. Items parsed before the failure are discarded.
                    ReportError("processing the traffic feed", ex, True)
                    Throw
                End Try

                ' Sorted by type ascending, then by priority descending. Road (0) incidents come
                ' first, with Essential before Urgent, then Roadworks (1), and so on.
                result.Incidents = incidents.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList


            End With

            Return result

        End Function
#End Region

        ''' <summary>
        ''' Returns Nothing when Settings or Urls is missing, or when the feeds are not all finished
        ''' within ten seconds. In that last case any reports already read are not used either.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of TrafficReport) Implements ISmartInfoTrafficProvider.ReadFromSourceAsync
            If Me.Settings Is Nothing Then Return Nothing
            If String.IsNullOrWhiteSpace(Me.Settings.Urls) Then Return Nothing

            Dim tasks As New List(Of Task(Of TrafficReport))
            ' Segments are trimmed and blank ones are dropped, so only non-empty pieces are
            ' passed to ReadIncidents.
            Dim urls As String() = Me.Settings.Urls.Split(";"c).Select(Function(u) u.Trim()).Where(Function(u) u.Length > 0).ToArray()
            For Each url As String In urls
                ' Each feed is read on a thread-pool task, so slow feeds are fetched in parallel
                ' rather than one after another.
                tasks.Add(Task.Run(Function() ReadIncidents(url, silentMode)))
            Next

            Dim result As Task(Of TrafficReport()) = Task.WhenAll(tasks)
            ' Waiting on WhenAny with a delay caps the wait at 10000 ms without cancelling the
            ' reads themselves.
            Await Task.WhenAny(result, Task.Delay(10000))

            ' IsCompleted is also true when WhenAll faults. Reading Result would then throw;
            ' ReadIncidents catches its own errors to keep that from happening.
            If result.IsCompleted Then
                Dim incidents As List(Of TrafficIncident) = New List(Of TrafficIncident)
                ' The merged report takes the newest LastUpdatedUtc of the feeds. If every task
                ' returned Nothing, it stays Date.MinValue and the incident list is empty.
                Dim newestItemUtc As Date = Date.MinValue
                For Each readTask In tasks
                    If readTask.Result IsNot Nothing Then
                        With readTask.Result
                            If .LastUpdatedUtc > newestItemUtc Then newestItemUtc = .LastUpdatedUtc
                            If .Incidents IsNot Nothing AndAlso .Incidents.Count > 0 Then incidents.AddRange(.Incidents)
                        End With
                    End If
                Next

                Dim report As New TrafficReport() With {.LastUpdatedUtc = newestItemUtc}
                With report
                    ' The merged incidents are sorted again with the same type-then-priority order
                    ' ProcessFeed uses, because per-feed order is lost when the lists are
                    ' concatenated.
                    .Incidents = incidents.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList
                    ' Grouping covers Road, Roadworks, Alert and SpeedCameras. PublicTransport and
                    ' Event incidents are not among the types passed here.
                    .GroupIncidents(New List(Of TrafficIncident.TypeEnum) From {TrafficIncident.TypeEnum.Road, TrafficIncident.TypeEnum.Roadworks, TrafficIncident.TypeEnum.Alert, TrafficIncident.TypeEnum.SpeedCameras})
                End With

                Return report
            End If

            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Every DataMember uses EmitDefaultValue False, so Nothing strings, a default date, and the
    ''' zero values Road and Other are left out when serialized.
    ''' </summary>
    <DataContract>
    <DebuggerDisplay("{Headline}")>
    Public Class TrafficIncident
        Implements INotifyPropertyChanged
        ''' <summary>
        ''' Numeric values order priorities; ProcessFeed and ReadFromSourceAsync sort them
        ''' descending, so Essential (5) comes first.
        ''' </summary>
        Public Enum PriorityEnum
            Other = 0
            Information = 1
            Routine = 2
            Important = 3
            Urgent = 4
            Essential = 5
            ' Names the priority colour converters use, level for level.
            None = Other
            Negligible = Information
            Low = Information
            Minor = Routine
            Normal = Routine
            Moderate = Important
            High = Important
            Significant = Urgent
            Critical = Urgent
            Major = Essential
        End Enum
        ''' <summary>
        ''' The numbers decide display order, because reports sort by type ascending, Road (0)
        ''' first.
        ''' </summary>
        Public Enum TypeEnum
            Road = 0
            Roadworks = 1
            ''' <summary>
            ''' The Description attribute supplies the spaced caption "Public Transport" for readers
            ''' that look for it.
            ''' </summary>
            <Description("Public Transport")>
            PublicTransport = 2
            [Event] = 3
            Alert = 4
            SpeedCameras = 5
        End Enum

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so subclasses and code in this assembly can raise change notices for
        ''' derived properties.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        <DataMember(EmitDefaultValue:=False)>
        Public Property ID As String
            Set
                ' While _ID is Nothing, every assignment notifies, even assigning Nothing again.
                ' After that, only a different value notifies.
                If _ID Is Nothing OrElse Not _ID.Equals(Value) Then
                    _ID = Value
                    NotifyPropertyChanged("ID")
                End If
            End Set
            Get
                Return _ID
            End Get
        End Property
        Private _ID As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property FirstIssuedDateUtc As Date
            Set
                ' Dates are value types, so only a real change notifies. Assigning the same date
                ' twice raises nothing.
                If Not _FirstIssuedDateUtc.Equals(Value) Then
                    _FirstIssuedDateUtc = Value
                    NotifyPropertyChanged("FirstIssuedDateUtc")
                End If
            End Set
            Get
                Return _FirstIssuedDateUtc
            End Get
        End Property
        Private _FirstIssuedDateUtc As Date
        <DataMember(EmitDefaultValue:=False)>
        Public Property LastUpdatedUtc As Date
            Set
                If Not _LastUpdatedUtc.Equals(Value) Then
                    _LastUpdatedUtc = Value
                    NotifyPropertyChanged("LastUpdatedUtc")

                    ' The friendly text is refreshed only when the date changes, so assigning the
                    ' same date leaves NiceLastUpdatedString untouched.
                    NiceLastUpdatedString = GetFriendlyLocalTimeText(_LastUpdatedUtc, True)
                End If
            End Set
            Get
                Return _LastUpdatedUtc
            End Get
        End Property
        Private _LastUpdatedUtc As Date
        <DataMember(EmitDefaultValue:=False)>
        Public Property NiceLastUpdatedString As String
            Set
                ' String.Equals with two arguments handles Nothing on both sides, so unlike the
                ' other string setters this one does not notify when Nothing replaces Nothing.
                If Not String.Equals(_NiceLastUpdatedString, Value) Then
                    _NiceLastUpdatedString = Value
                    NotifyPropertyChanged("NiceLastUpdatedString")
                End If
            End Set
            Get
                Return _NiceLastUpdatedString
            End Get
        End Property
        Private _NiceLastUpdatedString As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property Type As TypeEnum
            Set
                If Not _Type.Equals(Value) Then
                    _Type = Value
                    NotifyPropertyChanged("Type")
                End If
            End Set
            Get
                Return _Type
            End Get
        End Property
        Private _Type As TypeEnum
        <DataMember(EmitDefaultValue:=False)>
        Public Property Priority As PriorityEnum
            Set
                If Not _Priority.Equals(Value) Then
                    _Priority = Value
                    NotifyPropertyChanged("Priority")
                End If
            End Set
            Get
                Return _Priority
            End Get
        End Property
        Private _Priority As PriorityEnum
        <DataMember(EmitDefaultValue:=False)>
        Public Property Headline As String
            Set
                If _Headline Is Nothing OrElse Not _Headline.Equals(Value) Then
                    _Headline = Value
                    NotifyPropertyChanged("Headline")
                End If
            End Set
            Get
                Return _Headline
            End Get
        End Property
        Private _Headline As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property HeadlinePrefix As String
            Set
                If _HeadlinePrefix Is Nothing OrElse Not _HeadlinePrefix.Equals(Value) Then
                    _HeadlinePrefix = Value
                    NotifyPropertyChanged("HeadlinePrefix")
                    ' HasHeadlinePrefix has no setter, so its change notice is raised here
                    ' whenever the prefix changes.
                    NotifyPropertyChanged("HasHeadlinePrefix")
                End If
            End Set
            Get
                Return _HeadlinePrefix
            End Get
        End Property
        Private _HeadlinePrefix As String
        Public ReadOnly Property HasHeadlinePrefix As Boolean
            Get
                ' Visual Basic compares Nothing as an empty string, so both Nothing and "" give
                ' False, and any non-empty prefix gives True.
                Return _HeadlinePrefix > ""
            End Get
        End Property
        <DataMember(EmitDefaultValue:=False)>
        Public Property HeadlinePrefixForeColor As System.Windows.Media.Color?
            Set
                ' While no colour is stored, any assignment notifies, including Nothing. Once one
                ' is stored, only a different value notifies.
                If Not _HeadlinePrefixForeColor.HasValue OrElse Not _HeadlinePrefixForeColor.Equals(Value) Then
                    _HeadlinePrefixForeColor = Value
                    NotifyPropertyChanged("HeadlinePrefixForeColor")
                End If
            End Set
            Get
                Return _HeadlinePrefixForeColor
            End Get
        End Property
        Private _HeadlinePrefixForeColor As System.Windows.Media.Color?
        <DataMember(EmitDefaultValue:=False)>
        Public Property HeadlinePrefixBackColor As System.Windows.Media.Color?
            Set
                If Not _HeadlinePrefixBackColor.HasValue OrElse Not _HeadlinePrefixBackColor.Equals(Value) Then
                    _HeadlinePrefixBackColor = Value
                    NotifyPropertyChanged("HeadlinePrefixBackColor")
                End If
            End Set
            Get
                Return _HeadlinePrefixBackColor
            End Get
        End Property
        Private _HeadlinePrefixBackColor As System.Windows.Media.Color? = Nothing
        <DataMember(EmitDefaultValue:=False)>
        Public Property MainText As String
            Set
                If _MainText Is Nothing OrElse Not _MainText.Equals(Value) Then
                    _MainText = Value
                    NotifyPropertyChanged("MainText")
                End If
            End Set
            Get
                Return _MainText
            End Get
        End Property
        Private _MainText As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property AdditionalInformation As String
            Set
                If _AdditionalInformation Is Nothing OrElse Not _AdditionalInformation.Equals(Value) Then
                    _AdditionalInformation = Value
                    NotifyPropertyChanged("AdditionalInformation")
                    ' Raised alongside the text change so bindings to the computed
                    ' HasAdditionalInformation refresh.
                    NotifyPropertyChanged("HasAdditionalInformation")
                End If
            End Set
            Get
                Return _AdditionalInformation
            End Get
        End Property
        Private _AdditionalInformation As String
        Public ReadOnly Property HasAdditionalInformation As Boolean
            Get
                ' Whitespace-only text counts as absent, unlike HasHeadlinePrefix, where a space
                ' counts as a prefix.
                Return Not String.IsNullOrWhiteSpace(_AdditionalInformation)
            End Get
        End Property
        <DataMember(EmitDefaultValue:=False)>
        Public Property Diversion As String
            Set
                If _Diversion Is Nothing OrElse Not _Diversion.Equals(Value) Then
                    _Diversion = Value
                    NotifyPropertyChanged("Diversion")
                    NotifyPropertyChanged("HasDiversion")
                End If
            End Set
            Get
                Return _Diversion
            End Get
        End Property
        Private _Diversion As String
        Public ReadOnly Property HasDiversion As Boolean
            Get
                ' Whitespace-only text counts as no diversion, matching HasAdditionalInformation.
                Return Not String.IsNullOrWhiteSpace(_Diversion)
            End Get
        End Property

    End Class
End Namespace

Imports System.Threading
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GarnoBex
Imports GaldeLio.Common6.Email
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6
Imports System.Net.Mail

Namespace AudioMonitorCore6
''' <summary>
''' Derived monitors supply the startup and shutdown work and feed measurements through
''' SetNewLevels, which drives silence detection, alerts and TCP level sharing.
''' </summary>
<NotLocalizable()> Public MustInherit Class AudioMonitorBase
    Implements System.ComponentModel.INotifyPropertyChanged
    ' interface for notifying connected classes of data changes
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    Private WithEvents _MetricsWatcher As ObjectWatcher = New ObjectWatcher(Me)

    ''' <summary>
    ''' Fires at the interval set in Startup, which is 24 hours, tagged "periodic" to distinguish it
    ''' from the firstRun record.
    ''' </summary>
    Private Sub _MetricsWatcher_Timer(sender As ObjectWatcher, e As ObjectWatcher.TimerElapsedEventArgs) Handles _MetricsWatcher.Timer
        Dim props As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
             {"reason", "periodic"}
                }
        SendMetricsStatistics(props)
    End Sub

    Private _Settings As AudioMonitorSettings
    Public Delegate Sub LevelsChangedEventHandler(sender As AudioMonitorBase, e As LevelsChangedEventArgs)
    Public Delegate Sub IsSilentChangedEventHandler(sender As AudioMonitorBase, e As SilentChangedEventArgs)
    Public Event LevelsChanged As LevelsChangedEventHandler

    ' objects that wish to receive events notifications of changes in the settings object can set their Settings property
    Public Property Settings As AudioMonitorSettings
        Get
            Return _Settings
        End Get
        Set(value As AudioMonitorSettings)
            ' if nothing has changed, then abort the operation early
            If _Settings IsNot Nothing AndAlso _Settings.Equals(value) Then Return

            ' store the new object
            _Settings = value
            NotifyPropertyChanged("Settings")
        End Set
    End Property
    Private _Levels As LevelsStructure

    Public Property Levels As LevelsStructure
        Get
            Return _Levels
        End Get
        Set(value As LevelsStructure)
            ' check if new value is really new
            If _Levels.Equals(value) Then Return

            ' store it
            _Levels = value

            ' notify clients
            NotifyPropertyChanged("Levels")
        End Set
    End Property

    Public Class LevelsChangedEventArgs
        ' stores new levels data in a thread affinity safe method
        Inherits EventArgs

        ' audio levels.
        Public Levels As LevelsStructure

        Friend Sub New(levels As LevelsStructure)
            Me.Levels = levels
        End Sub
    End Class

    ''' <summary>
    ''' Date.MinValue marks a timer that is not running. Each quiet sample resets the end timer and
    ''' each loud sample starts it, so both periods must be unbroken runs of quiet or loud samples.
    ''' </summary>
    Private _SilenceStartUtc As Date = Date.MinValue
    Private _LastSilenceEndedUtc As Date = Date.MinValue
    Private _TcpListenerHost As TCPListenerHost


    ''' <summary>
    ''' Levels are clamped to 0..100 and the clamped copy is what is stored, raised in LevelsChanged
    ''' and used for the silence test. Settings must already be set, since they are read without a
    ''' null check. Being Async Sub, callers cannot await the TCP send or observe its exceptions.
    ''' </summary>
    Protected Async Sub SetNewLevels(newLevels As LevelsStructure)
        ' stores new peak level data in a thread affinity safe method
        ' cap levels
        newLevels.LeftLevel = ModGeneral.ToRange(newLevels.LeftLevel, 0, 100)
        newLevels.RightLevel = ModGeneral.ToRange(newLevels.RightLevel, 0, 100)

        ' save new values
        Me.Levels = newLevels


        ' notify listeners
        RaiseEvent LevelsChanged(Me, New LevelsChangedEventArgs(newLevels))

        ' extract key settings
        Dim settings = Me.Settings

        ' check if the audio mapped onto the program meter right levels
        ' are below the silence threshold 
        If newLevels.LeftLevel < settings.SilenceThreshold And newLevels.RightLevel < settings.SilenceThreshold Then
            ' audio is below the threshold level
            ' reset end silence timer
            _LastSilenceEndedUtc = Date.MinValue

            ' start silence start check counter if it hasnt already started
            If _SilenceStartUtc = Date.MinValue Then _SilenceStartUtc = DateTime.UtcNow

            ' check if silence has persisted for at least the start period
            If DateTime.UtcNow - _SilenceStartUtc > settings.SilenceLengthStart Then
                ' This runs on every quiet sample once the period has passed. The setter returns
                ' early when the value is unchanged, so alerts fire only on the transition.
                Me.IsSilent = True
            End If
        Else
            ' audio is above the threshold level
            ' start silence end count if hasnt already started
            If _LastSilenceEndedUtc = Date.MinValue Then _LastSilenceEndedUtc = DateTime.UtcNow

            ' silence start has already started
            If _SilenceStartUtc > Date.MinValue Then
                ' check if silence is currently flagged
                If Me.IsSilent Then
                    ' check if silence has persisted for at least the end period
                    ' which means silence is over
                    If DateTime.UtcNow - _LastSilenceEndedUtc > settings.SilenceLengthEnd Then
                        ' The start timer is cleared before the flag drops. A later quiet sample
                        ' then starts a fresh start period instead of reusing the old start time.
                        _SilenceStartUtc = Date.MinValue
                        Me.IsSilent = False
                    End If
                Else
                    ' nope, reset the start silence check period
                    _SilenceStartUtc = Date.MinValue
                End If
            End If

        End If

        ' send hi-res level data to any listener over TCP if enabled
        If settings.UseShareTcpPort AndAlso _TcpListenerHost IsNot Nothing Then
            ' send level data
            If _TcpListenerHost.Status = TCPListenerHost.StatusEnum.Started Then
                ' The TCP message is "L=left,right" with both log levels rounded to whole numbers.
                ' Math.Round rounds midpoints to even, so 2.5 gives 2.
                Await _TcpListenerHost.SendMessageToAll($"L={Math.Round(newLevels.LeftLevelLog, 0)},{Math.Round(newLevels.RightLevelLog)}")
            End If
        End If
    End Sub
    Public Event IsSilentChanged As IsSilentChangedEventHandler
    Private _IsSilent As Boolean

    Protected Sub UpdateListenerHostWelcomeMessage()
        ' update TCPListener node information if we have settings and an active socket
        If _Settings Is Nothing OrElse _TcpListenerHost Is Nothing Then Return

        ' update now
        _TcpListenerHost.WelcomeMessage = "MONITORNAME=" & _Settings.ConnectionCaption
    End Sub

    Public Enum SilenceEmailTypeEnum
        SilenceStart
        SilenceEnd
    End Enum


    Protected Sub New()
        MyBase.New()
    End Sub
    Private _LastSilenceStartUtc As Date
    Private _LastSilenceEndUtc As Date

    Public Property LastSilenceStartUtc As Date
        Get
            Return _LastSilenceStartUtc
        End Get
        Set
            ' check if new value is really new
            If _LastSilenceStartUtc.Equals(Value) Then Return

            ' store it
            _LastSilenceStartUtc = Value

            ' notify clients
            NotifyPropertyChanged("LastSilenceStartUtc")
        End Set
    End Property

    Public Class SilentChangedEventArgs
        Inherits EventArgs

        Public IsSilent As Boolean
    End Class

    Public Property LastSilenceEndUtc As Date
        Get
            Return _LastSilenceEndUtc
        End Get
        Set
            ' check if new value is really new
            If _LastSilenceEndUtc.Equals(Value) Then Return

            ' store it
            _LastSilenceEndUtc = Value

            ' notify clients
            NotifyPropertyChanged("LastSilenceEndUtc")
        End Set
    End Property

    Public Property IsSilent As Boolean
        Get
            Return _IsSilent
        End Get
        Set(ByVal Value As Boolean)
            ' check if new value is really new
            If _IsSilent.Equals(Value) Then Return

            ' store it
            _IsSilent = Value
            ' IsSilentChanged is raised before PropertyChanged. Handlers of either see the new
            ' value, but the timestamp below is not yet updated.
            RaiseEvent IsSilentChanged(Me, New SilentChangedEventArgs() With {.IsSilent = Value})

            ' notify clients
            NotifyPropertyChanged("IsSilent")

            ' perform new silence fucntions
            If _IsSilent Then
                ' store current time as start of new a silence period
                LastSilenceStartUtc = DateTime.UtcNow

                ' start new sub-task
                Task.Run(Sub()
                             ' Email, website notification and metrics run off the caller's
                             ' thread, so the setter returns before any of them finish.
                             ' SendBDotRNotificationAsync is Async Sub, so the lambda does not
                             ' wait for its network call.
                             SendSilenceEmail(SilenceEmailTypeEnum.SilenceStart)
                             SendBDotRNotificationAsync(SilenceEmailTypeEnum.SilenceStart)
                             _MetricsWatcher.TrackEvent("SilenceDetected")
                         End Sub)
            Else
                ' store current time as end of silence
                LastSilenceEndUtc = DateTime.UtcNow

                Task.Run(Sub()
                             SendSilenceEmail(SilenceEmailTypeEnum.SilenceEnd)
                             SendBDotRNotificationAsync(SilenceEmailTypeEnum.SilenceEnd)
                             _MetricsWatcher.TrackEvent("SilenceEnded")
                         End Sub)
            End If

        End Set
    End Property
    Public Sub SendSilenceEmail(ByVal emailType As SilenceEmailTypeEnum)
        ' send silence email if needed
        Dim mysettings As AudioMonitorSettings = Me.Settings
        If mysettings.Notification.EmailEnabled = False Then Return

        ' load silence emil template
        Dim template As XElement = Nothing
        Try
            ' The resource name is scoped by the namespace of the runtime type, which is the
            ' derived class. The resource is read from the assembly holding this base class. If no
            ' resource matches, no email is sent.
            Using mystream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType, "EmailTemplates.xml")

                If mystream Is Nothing Then Return

                ' open the email template xml resource
                Dim templatedoc = XDocument.Load(mystream)

                ' check if we loaded the template resource data
                If templatedoc IsNot Nothing Then
                    ' read out just the template nodes
                    Dim templates = templatedoc.Root.Descendants(XName.Get("template", ""))

                    ' return the desired template type text
                    template = (From el In templates
                                Where el.@type = emailType.ToString
                                Select el).
                                    FirstOrDefault
                End If
            End Using
        Catch ex As Exception
            ' Any failure to read or parse the template quietly skips the email.
            Return
        End Try

        ' configure email object
        Using client As New SmtpClient
            ' configure client
            With mysettings.Notification.EmailServer
                client.Host = .ServerAddress
                client.Port = .ServerPort
                client.EnableSsl = .UseSsl

                ' enable logins if required
                If .RequireLogin Then client.Credentials = .GetCredentials
            End With

            ' configure mail meesage
            Try
                Dim mymessage As New MailMessage

                With mymessage
                    ' set general message options
                    .From = mysettings.Notification.EmailSender.GetMailAddress

                    ' add all recipients
                    For Each recipient In mysettings.Notification.EmailRecipients.GetMailAddressCollection
                        mymessage.To.Add(recipient)
                    Next

                    ' configure content of email
                    For i = 1 To 2
                        Dim subject = ""
                        If i = 1 Then
                            ' init email subject with default template
                            subject = template.Elements(XName.Get("subject", "")).Value
                        Else
                            ' init email body with default template
                            If mysettings.Notification.IncludeBRArchiveLinks Then
                                subject = template.Elements(XName.Get("bodyWithArchive", "")).Value
                            Else
                                subject = template.Elements(XName.Get("body", "")).Value
                            End If
                        End If

                        ' unescape html code that has been escaped and will not parse properly in html code in a web form
                        subject = Replace(subject, "&lt;", "<")
                        subject = Replace(subject, "&gt;", ">")

                        ' replace any macro text with dynamic content
                        subject = Replace(subject, "<AUDIOMONITOR_MONITORNAME>", mysettings.ConnectionCaption, Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_APPTITLE>", BRGeneral.GetApplicationTitle, Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_APPVERSION>", BRGeneral.GetApplicationVersionString, Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_DATETIME>", Format(Now, "General Date"), Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_SILENCESTARTDATETIME>", Me.LastSilenceStartUtc.ToLocalTime.ToString("G"), Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_SILENCEENDDATETIME>", Me.LastSilenceEndUtc.ToLocalTime.ToString("G"), Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_SILENCEDURATION>", ModGeneral.TrimmedTime(Me.LastSilenceEndUtc - Me.LastSilenceStartUtc, TrimTimeParts.LHoursMinsSecs), Compare:=CompareMethod.Text)
                        subject = Replace(subject, "<AUDIOMONITOR_COMPUTERNAME>", My.Computer.Name, Compare:=CompareMethod.Text)

                        ' overlay BDotR archived link
                        If mysettings.Notification.IncludeBRArchiveLinks Then
                            subject = Replace(subject, "<AUDIOMONITOR_ARCHIVEURL>", mysettings.GetBDotRArchiveUrlForDateTime(Date.UtcNow))
                        End If

                        ' store new temnplate text
                        If i = 1 Then
                            ' set email subject
                            .Subject = subject
                        Else
                            ' set email body
                            .Body = subject
                        End If
                    Next
                    .IsBodyHtml = True
                End With

                ' send the email message
                Try
                    ' Send failures are reported and not rethrown, so a silence transition never
                    ' fails because of mail.
                    client.Send(mymessage)
                Catch ex As Exception
                    ' failed to send email message
                    ___BRDebug.ReportError("Failed to send silence Email", ex, True, False)
                End Try

            Catch ex As Exception
                ' failed to prepare email message
                ___BRDebug.ReportError("Failed to prepare silence Email", ex, True, False)
            End Try
        End Using
    End Sub

    Protected MustOverride Function DoStartupWorkAsync() As Task(Of Boolean)
    Protected MustOverride Function DoStartupWork() As Boolean
    Protected MustOverride Function DoShutdownWork() As Boolean
    Public Function Startup() As Boolean
        If _Settings Is Nothing Then Return False

        ' start reading bdotr info
        With _Settings
            ' This is not awaited here, unlike in StartupAsync, so startup continues while the
            ' info loads.
            .ReadBDotRInfoAsync()

            ' start TCP listener if required
            If .UseShareTcpPort Then
                If _TcpListenerHost Is Nothing Then
                    ' -1 ms equals Timeout.InfiniteTimeSpan, the value .NET uses for an infinite
                    ' timeout.
                    _TcpListenerHost = New TCPListenerHost With {.ConnectionTimeout = TimeSpan.FromMilliseconds(-1)}
                    ' The welcome message is set only when the host is created. Later caption
                    ' changes need another call to UpdateListenerHostWelcomeMessage.
                    UpdateListenerHostWelcomeMessage()
                End If
                ' A running host is shut down first so that the port set next takes effect on
                ' Startup.
                If _TcpListenerHost.Status <> TCPListenerHost.StatusEnum.NotSet Then _TcpListenerHost.Shutdown()
                _TcpListenerHost.ListenPort = .ShareTcpPort

                _TcpListenerHost.Startup()
            End If
        End With

        ' send first run statistic
        Dim props As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
             {"reason", "firstRun"}
                }
        ' Every Startup call sends a "firstRun" record, including restarts on the same instance.
        SendMetricsStatistics(props)

        ' start periodic collection of statistics, currently once a day
        _MetricsWatcher.TimerInterval = TimeSpan.FromHours(24)
        _MetricsWatcher.TimerEnabled = True
        ' perform implementation-specific startup code
        Return DoStartupWork()

    End Function

    Private Sub SendMetricsStatistics(props As Dictionary(Of String, String))
        ' send audiomonitor statistics
        With Settings
            ' send app settings details
            props("source.Type") = .Source.SourceType.ToString
            props("network.UseShareTcpPort") = .UseShareTcpPort.ToString
            ' Booleans and numbers are converted to String on assignment, so Booleans arrive as
            ' "True" or "False".
            props("notification.SendNotificationsViaBDotR") = .Notification.SendNotificationsViaBDotR
            props("notification.EmailEnabled") = .Notification.EmailEnabled
            ' String comparison treats Nothing as "", so an unset URL reports False.
            props("notification.hasMyriadLoggingUrl") = (.Notification.MyriadLoggingUrl > "")
            props("notification.IncludeBRArchiveLinks") = .Notification.IncludeBRArchiveLinks

            ' check if an api key is set
            props("hasBDotRApiKey") = Not String.IsNullOrWhiteSpace(.BDotRApiKey)

            ' These two keys are overwritten at 423-424, so the values actually sent are "1" or
            ' "0".
            props("url.OnSilenceStart") = (.UrlOnSilenceStart > "")
            props("url.OnSilenceEnd") = (.UrlOnSilenceEnd > "")
            props("silence.Threshold") = .SilenceThreshold
            props("silence.LengthStart") = .SilenceLengthStart.TotalMilliseconds
            props("silence.LengthEnd") = .SilenceLengthEnd.TotalMilliseconds
            ' A Nothing application setting counts as disabled and reports 0.
            props("application.OnSilenceStart") = If(Settings.ApplicationOnSilenceStart?.IsEnabled, 1, 0)
            props("application.OnSilenceEnd") = If(Settings.ApplicationOnSilenceEnd?.IsEnabled, 1, 0)
            props("url.OnSilenceStart") = If(Settings.UrlOnSilenceStart > "", 1, 0)
            props("url.OnSilenceEnd") = If(Settings.UrlOnSilenceEnd > "", 1, 0)

            ' send plugin specific user settings
            If TypeOf Me Is AudioMonitorLineIn Then
                ' Only line-in monitors report the WaveOut device count.
                props("system.WaveOutDeviceCount") = NAudio.Wave.WaveOut.DeviceCount
            End If


        End With

        ' submit tracking data
        _MetricsWatcher.TrackEvent("AudioMonitor.Statistics", props, Nothing)
    End Sub

    Protected MustOverride Function DoShutdownWorkAsync() As Task(Of Boolean)
    Public Function Shutdown() As Boolean
        ' The timer stops first so that no periodic statistics are sent during teardown.
        _MetricsWatcher.TimerEnabled = False

        ' stop TCP listener if is running
        If _TcpListenerHost IsNot Nothing Then
            If _TcpListenerHost.Status <> TCPListenerHost.StatusEnum.NotSet Then _TcpListenerHost.Shutdown()
            ' The host is discarded, so the next Startup builds a new one with a fresh welcome
            ' message.
            _TcpListenerHost = Nothing
        End If

        ' perform implementation-specific shutdown code
        Return DoShutdownWork()
    End Function

    '''-------------------------------------------------------------------------------------------
    ''' <summary> Sends the notification to the main website for logging asynchronously in the bacground. </summary>
    ''' <param name="emailType"> Type of the email. </param>
    '''-------------------------------------------------------------------------------------------
    Public Async Sub SendBDotRNotificationAsync(emailType As SilenceEmailTypeEnum)
        ' send BDotR silence notification
        With Me.Settings
            ' if we have not validated the api key then abort
            If .Notification.SendNotificationsViaBDotR = False OrElse String.IsNullOrWhiteSpace(.BDotRApiKey) Then Return

            ' load source station info - this should be in cache already :-)
            Dim stationInfo = .GetBDotRStationInfo
            If stationInfo Is Nothing Then Return

            ' send message
            Select Case emailType
                Case SilenceEmailTypeEnum.SilenceStart
                    ' start message
                    Await SendSilenceStartNotificationAsync(stationInfo.ID, .BDotRApiKey, Me.LastSilenceStartUtc.ToLocalTime)
                Case SilenceEmailTypeEnum.SilenceEnd
                    ' end message
                    Await SendSilenceEndNotificationAsync(stationInfo.ID, .BDotRApiKey, Me.LastSilenceStartUtc.ToLocalTime, Me.LastSilenceEndUtc.ToLocalTime)
            End Select
        End With
    End Sub

    Public Async Function StartupAsync() As Task(Of Boolean)
        If _Settings Is Nothing Then Return False

        ' read bdotr info and wait for result
        With _Settings
            Await _Settings.ReadBDotRInfoAsync

            ' start TCP listener if required
            If .UseShareTcpPort Then
                If _TcpListenerHost Is Nothing Then
                    _TcpListenerHost = New TCPListenerHost With {.ConnectionTimeout = TimeSpan.FromMilliseconds(-1)}
                    UpdateListenerHostWelcomeMessage()
                End If
                If _TcpListenerHost.Status <> TCPListenerHost.StatusEnum.NotSet Then _TcpListenerHost.Shutdown()
                _TcpListenerHost.ListenPort = .ShareTcpPort

                _TcpListenerHost.Startup()
            End If
        End With

        ' send first run statistic
        Dim props As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
             {"reason", "firstRun"}
                }
        SendMetricsStatistics(props)

        ' start periodic collection of statistics, currently once a day
        _MetricsWatcher.TimerInterval = TimeSpan.FromHours(24)
        _MetricsWatcher.TimerEnabled = True
        ' perform implementation-specific startup code
        Return Await DoStartupWorkAsync()
    End Function

    Public Async Function ShutdownAsync() As Task(Of Boolean)
        _MetricsWatcher.TimerEnabled = False

        ' stop TCP listener if is running
        If _TcpListenerHost IsNot Nothing Then
            If _TcpListenerHost.Status <> TCPListenerHost.StatusEnum.NotSet Then _TcpListenerHost.Shutdown()
            _TcpListenerHost = Nothing
        End If

        ' perform implementation-specific shutdown code
        Return Await DoShutdownWorkAsync()
    End Function
End Class


End Namespace

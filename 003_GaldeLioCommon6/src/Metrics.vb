' Collects application telemetry for Application Insights and, when a Raygun key is supplied,
' sends crash reports through Raygun4Net. Nearly all state is Shared: settings, common properties
' and metrics, the application TelemetryClient and the Raygun client. Every public Track method
' goes through a private Shared helper, which re-checks settings and initialisation, strips
' disallowed characters from the name, merges in the common data and sends only if a client
' exists. InitializeApplication must run first, because until it sets _IsInitialized most tracking
' calls return without sending, and live metrics need it too. The nested watcher classes prefix
' names with the watched object's type name, add their own properties and an age metric, and can
' keep counters that a timer sends as events.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows
Imports Microsoft.ApplicationInsights
Imports Microsoft.ApplicationInsights.Extensibility
Imports Microsoft.ApplicationInsights.Extensibility.Implementation
Imports Microsoft.ApplicationInsights.Extensibility.PerfCounterCollector.QuickPulse
Imports Mindscape.Raygun4Net

''' <summary>
''' Apart from _App, the shutdown flag and the shutdown lock, all state is Shared. Every instance
''' therefore uses the same client, settings and initialisation flag, and the instance methods are
''' thin gates over the Shared helpers.
''' </summary>
Public Class Metrics
    ''' <summary>
    ''' A registry path to store settings, etc for metrics
    ''' </summary>
    Public Const METRICSREGKEY As String = "SOFTWARE\GaldeLio\Metrics"

    ''' <summary>
    ''' GetAppCombinedProperties copies these pairs into every app-level event, page view, metric
    ''' and exception. InitSettings may write "userLevel" here and InitializeApplication may write
    ''' "appComponentName".
    ''' </summary>
    Public Shared ReadOnly CommonProperties As New Dictionary(Of String, String)

    ''' <summary>
    ''' Metrics that are included on every event
    ''' </summary>
    Public Shared ReadOnly CommonMetrics As New Dictionary(Of String, Double)

    ''' <summary>
    ''' Created lazily by InitSettings and never replaced afterwards. Nearly every entry point calls
    ''' InitSettings first, so reading Settings through those paths never sees Nothing.
    ''' </summary>
    Private Shared _Settings As MetricsSettings
    Public Shared ReadOnly Property Settings As MetricsSettings
        Get
            Return _Settings
        End Get
    End Property

    ''' <summary>
    ''' Set by InitializeApplication. When it is blank, GetNewTelemetryClient returns Nothing, so
    ''' every tracking call passes its gates but sends nothing.
    ''' </summary>
    Private Shared _CurrentAppInsightsConnectionString As String


    ''' <summary>
    ''' Declared WithEvents so that _App_Exit handles the application's Exit event. It is assigned
    ''' only by the constructor that takes an Application, and Shutdown clears it.
    ''' </summary>
    Private WithEvents _App As System.Windows.Application

    ''' <summary>
    ''' Set once by InitializeApplication and never cleared. It is the main gate checked by the
    ''' tracking helpers.
    ''' </summary>
    Private Shared _IsInitialized As Boolean = False
    Public Shared ReadOnly Property IsInitialized As Boolean
        Get
            Return _IsInitialized
        End Get
    End Property

    ''' <summary>
    ''' Only affects the MetricsSettings built by the first InitSettings call. Constructors that run
    ''' after settings exist change this flag but not the settings.
    ''' </summary>
    Private Shared _ForceLocalMachineSettings As Boolean = False

    ''' <summary>
    ''' The client used for app-level telemetry. It stays Nothing before InitializeApplication and
    ''' when the connection string is blank.
    ''' </summary>
    Private Shared _AppTc As TelemetryClient

    Private Shared _RaygunClient As RaygunClient
    Public Shared ReadOnly Property RaygunClient As RaygunClient
        Get
            Return _RaygunClient
        End Get
    End Property
    ''' <summary>
    ''' Hooked for non-WPF apps. TryCast yields Nothing when the thrown object is not an Exception.
    ''' </summary>
    Private Sub CurrentDomain_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        ' The copy keeps the crash-only tags from being added permanently to the shared
        ' _RaygunTags list.
        Dim raygunTags As List(Of String) = _RaygunTags.ToList
        raygunTags.AddRange(New String() {"appcrash", "UnhandledException"})
        _RaygunClient.Send(TryCast(e.ExceptionObject, Exception), raygunTags)
    End Sub
    ''' <summary>
    ''' Hooked for WPF apps. It does not set e.Handled, so after the report the dispatcher handles
    ''' the exception as it otherwise would.
    ''' </summary>
    Private Sub OnDispatcherUnhandledException(sender As Object, e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs)
        If _RaygunClient IsNot Nothing Then
            Dim raygunTags As List(Of String) = _RaygunTags.ToList
            raygunTags.AddRange(New String() {"appcrash", "UnhandledException"})
            _RaygunClient.Send(e.Exception, raygunTags)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing until InitializeApplication has created a Raygun client, so call it after
    ''' initialisation with a Raygun key. A later call replaces the earlier user.
    ''' </summary>
    Public Shared Sub SetRaygunUserId(userId As String)
        If _RaygunClient IsNot Nothing Then
            _RaygunClient.User = userId
        End If
    End Sub

    ''' <summary>
    ''' The two unhandled-exception handlers copy these tags into their reports.
    ''' SharedTrackException sends to Raygun without them.
    ''' </summary>
    Private Shared _RaygunTags As New List(Of String)
    Public Shared ReadOnly Property RaygunTags As List(Of String)
        Get
            Return _RaygunTags
        End Get
    End Property
    ''' <summary>
    ''' Call this to add a Tag to all crash reports
    ''' </summary>
    Public Shared Sub AddRaygunTag(tag As String)
        ' The Contains check keeps each tag to a single entry; the list has no locking.
        If Not RaygunTags.Contains(tag) Then RaygunTags.Add(tag)
    End Sub

    ''' <summary>
    ''' Stores the flag and then builds settings if there are none yet. A second instance with a
    ''' different flag therefore leaves the existing settings unchanged.
    ''' </summary>
    Public Sub New(forceLocalMachineSettings As Boolean)
        _ForceLocalMachineSettings = forceLocalMachineSettings
        If _Settings Is Nothing Then InitSettings()
    End Sub
    ''' <summary>
    ''' Runs its body only once per process. A user level other than Normal is recorded as the enum
    ''' name under "userLevel" in CommonProperties, so every later event carries it.
    ''' </summary>
    Friend Shared Sub InitSettings()
        If _Settings Is Nothing Then
            _Settings = New MetricsSettings(_ForceLocalMachineSettings)
            If _Settings.UserLevel <> MetricsSettings.UserLevelEnum.Normal Then CommonProperties.Item("userLevel") = Settings.UserLevel.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Same as passing False, so settings are not forced to the local machine.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub
    ''' <summary>
    ''' Remembering the Application lets its Exit event call Shutdown with flushing enabled.
    ''' </summary>
    Public Sub New(app As System.Windows.Application, forceLocalMachineSettings As Boolean)
        Me.New(forceLocalMachineSettings)
        _App = app
    End Sub


    ''' <summary>
    ''' Runs once, before the type is first used. The SystemStatistics initializer, although written
    ''' below, runs before this body. It records the multi-profile flag, the profile count and each
    ''' screen's bounds, which SendSystemStatistics later sends as metrics.
    ''' </summary>
    Shared Sub New()
        ___BRDebug.InitDebug()
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        ___BRDebug.Append("Initialising metrics settings", DebugMode.Normal, DebugIndent.None)

        ' The dictionary holds Doubles, so the flag is stored as 1 when enabled and 0 otherwise.
        SystemStatistics.Add("multiProfilesEnabled", CDbl(If(Profiles.IsMultiProfilesEnabled, 1, 0)))
        SystemStatistics.Add("profilesCount", Profiles.GetNumberProfiles(ProfileDescription.LocationTypeFlags.All))

        SystemStatistics.Add("screensCount", System.Windows.Forms.Screen.AllScreens.Count)
        ' Each screen adds five entries. With two screens, this loop plus the three entries above
        ' gives 13 statistics.
        For i = 0 To System.Windows.Forms.Screen.AllScreens.Count - 1
            Dim r As System.Drawing.Rectangle = System.Windows.Forms.Screen.AllScreens(i).Bounds
            ' The invariant form gives keys such as "screen0.left" whatever the current culture.
            Dim screenName = String.Format("screen{0}", i.ToInvariantString)
            SystemStatistics.Add(String.Format("{0}.left", screenName), r.Left)
            SystemStatistics.Add(String.Format("{0}.top", screenName), r.Top)
            SystemStatistics.Add(String.Format("{0}.height", screenName), r.Height)
            SystemStatistics.Add(String.Format("{0}.width", screenName), r.Width)
            ' The division is floating-point, so a 1920 by 1080 screen gives about 1.778 rather
            ' than 1.
            SystemStatistics.Add(String.Format("{0}.ratio", screenName), r.Width / r.Height)
        Next

        ___BRDebug.Append(String.Format("Gathered {0} system statistic elements", SystemStatistics.Count), DebugMode.Normal, DebugIndent.None)

        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
    End Sub
    ''' <summary>
    ''' An object that is accessible over all instances of Metrics and ObjectWatchers, which can be used to obtain statistics about the system.
    ''' </summary>
    Public Shared ReadOnly SystemStatistics As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Builds a fresh client tagged with the settings' user and session ids, the OS version and the
    ''' application version. It returns Nothing when no connection string has been stored. Watchers
    ''' call it at construction, so a watcher created before InitializeApplication keeps a Nothing
    ''' client for its whole life.
    ''' </summary>
    Private Shared Function GetNewTelemetryClient() As TelemetryClient
        If Settings Is Nothing Then InitSettings()
        Dim tc As TelemetryClient
        If String.IsNullOrWhiteSpace(_CurrentAppInsightsConnectionString) Then
            tc = Nothing
        Else
            tc = New TelemetryClient
            ' Copies the process-wide Active connection string. InitializeApplication sets that to
            ' the stored string just before calling here, so the two match.
            tc.TelemetryConfiguration.ConnectionString = TelemetryConfiguration.Active.ConnectionString
            tc.Context.User.Id = Settings.UserId
            tc.Context.Session.Id = Settings.SessionId
            tc.Context.Device.OperatingSystem = Environment.OSVersion.ToString()
            tc.Context.Component.Version = ___BRGeneral.GetApplicationVersionString()
        End If
        Return tc
    End Function
    ''' <summary>
    ''' These obsolete overloads are marked as errors, so any call fails to compile; their bodies
    ''' only return False.
    ''' </summary>
    <Obsolete("Use InitializeApplication with app insights connection string instead", True)>
    Public Function InitializeApplication(appCenterId As String, appInsightsId As String) As Boolean
        Return False
    End Function
    <Obsolete("AppCenter no longer supported, Use InitializeApplication with params object instead", True)>
    Public Function InitializeApplication(appCenterId As String, appInsightsId As String, appComponentName As String) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Options for InitializeApplication. A blank RaygunApiKey disables crash reporting, and
    ''' IsWpfApp chooses which unhandled-exception event is hooked.
    ''' </summary>
    Public Class InitMetricsParams
        <Obsolete("AppCenter is no longer supported, use RaygunApiKey instead", True)>
        Public AppCenterId As String
        Public AppInsightsConnectionString As String
        Public RaygunApiKey As String
        Public IsWpfApp As Boolean
        Public Sub New()

        End Sub
        Public Sub New(appInsightsConnString As String)
            Me.AppInsightsConnectionString = appInsightsConnString
        End Sub
        <Obsolete("AppCenter is no longer supported, use the raygun compatible overload instead", True)>
        Public Sub New(appCenterId As String, appInsightsConnString As String)
            Me.AppCenterId = appCenterId
            Me.AppInsightsConnectionString = appInsightsConnString
        End Sub
        Public Sub New(appInsightsConnString As String, raygunApiKey As String, isWpfApp As Boolean)
            Me.AppInsightsConnectionString = appInsightsConnString
            Me.RaygunApiKey = raygunApiKey
            Me.IsWpfApp = isWpfApp
        End Sub
    End Class
    ''' <summary>
    ''' An empty component name means no "appComponentName" property is added.
    ''' </summary>
    Public Function InitializeApplication(params As InitMetricsParams) As Boolean
        Return InitializeApplication(params, "")
    End Function
    ''' <summary>
    ''' Returns False only when params is Nothing. A repeated call returns True at once and ignores
    ''' its new params. Otherwise it records the start time, sets up the Application Insights client
    ''' and the optional Raygun client, marks the class initialised and sends "App.StartupBegin".
    ''' </summary>
    Public Function InitializeApplication(params As InitMetricsParams, appComponentName As String) As Boolean


        ___BRDebug.EnterMethod2(DebugMode.Normal, "")

        If params Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "No params")
            Return False
        End If
        If _IsInitialized Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Already initialised")
            Return True
        End If

        ' This is the base from which GetAppCombinedMetrics computes "appAgeS" on every event.
        _ApplicationStartupBeginDateTimeUtc = Date.UtcNow

        _CurrentAppInsightsConnectionString = params.AppInsightsConnectionString

        ' VB string comparison treats Nothing as empty, so both Nothing and "" skip adding the
        ' property.
        If appComponentName > "" Then CommonProperties.Item("appComponentName") = appComponentName

        'Disable debug messages from the application insights process (according to documentation).
        TelemetryDebugWriter.IsTracingDisabled = True

        ' This must come before GetNewTelemetryClient, which reads the connection string back from
        ' TelemetryConfiguration.Active.
        TelemetryConfiguration.Active.ConnectionString = _CurrentAppInsightsConnectionString
        _AppTc = GetNewTelemetryClient()

        ' The same Nothing-as-empty comparison applies. Without a key no handlers are hooked, and
        ' SharedTrackException's ?. call skips Raygun.
        If params.RaygunApiKey > "" Then
            Try
                ' The client is assigned before the handlers are hooked. If hooking fails,
                ' TrackException still reports to Raygun, but unhandled exceptions are not
                ' captured.
                _RaygunClient = New Mindscape.Raygun4Net.RaygunClient(params.RaygunApiKey)
                If params.IsWpfApp Then
                    ' This needs System.Windows.Application.Current to exist. Calling it before
                    ' the WPF Application object is created throws, and the Catch below reports
                    ' the error.
                    AddHandler System.Windows.Application.Current.DispatcherUnhandledException, AddressOf OnDispatcherUnhandledException
                Else
                    ' The handler is an instance method, so the process-wide event keeps this
                    ' Metrics instance reachable.
                    AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
                End If
            Catch exc As Exception
                ___BRDebug.ReportError("initialising the crash reporting system", exc, True, True)
            End Try
        End If

        ' The flag is set before TrackEvent because TrackEvent returns early while the class is
        ' not initialised; otherwise the startup event would be dropped.
        _IsInitialized = True
        TrackEvent("App.StartupBegin")

        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        Return True
    End Function
    Public Shared ReadOnly Property IsLiveMetricsInitialized As Boolean
        Get
            Return _IsLiveMetricsInitialized
        End Get
    End Property
    Private Shared _IsLiveMetricsInitialized As Boolean
    ''' <summary>
    ''' A separate client from _AppTc. It is built by InitializeLiveMetrics with its own
    ''' configuration, and any code can also assign it.
    ''' </summary>
    Public Shared Property LiveMetricsTelemetryClient As TelemetryClient

    <Obsolete("Use InitializeLiveMetrics with app insights connection string instead", True)>
    Public Shared Function InitializeLiveMetrics(instrumentationKey As String, apiKey As String) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' ConnectionString configures the live-metrics client, and a non-blank ApiKey becomes the
    ''' QuickPulse authentication key.
    ''' </summary>
    Public Class InitLiveMetricsParams
        Public ConnectionString As String
        Public ApiKey As String
        Public Sub New()

        End Sub
        Public Sub New(connectionString As String, apiKey As String)
            Me.ConnectionString = connectionString
            Me.ApiKey = apiKey
        End Sub
    End Class
    ''' <summary>
    ''' Returns True on every path: when metrics are disabled, when already set up, when
    ''' InitializeApplication has not run, and when setup throws. Read IsLiveMetricsInitialized to
    ''' learn whether the flag was actually set.
    ''' </summary>
    Public Shared Function InitializeLiveMetrics(params As InitLiveMetricsParams) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")

        If Settings Is Nothing Then InitSettings()
        If Settings.IsEnabled = False Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Metrics disabled")
            Return True
        End If
        If _IsLiveMetricsInitialized Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Live Metrics Already initialised")
            Return True
        End If
        If _IsInitialized = False Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "Metrics not initialized")
            ' Live metrics depend on InitializeApplication having run, yet this path still returns
            ' True.
            Return True
        End If
        Try
            Dim config As TelemetryConfiguration = TelemetryConfiguration.CreateDefault()
            ' With Nothing params the ?. operator yields Nothing, so the default configuration's
            ' connection string is replaced by Nothing.
            config.ConnectionString = params?.ConnectionString
            Dim channel As QuickPulseTelemetryProcessor = Nothing

            ' Use only registers the factory; Build calls it. The channel is therefore assigned
            ' only after Build, which RegisterTelemetryProcessor below relies on.
            config.DefaultTelemetrySink.TelemetryProcessorChainBuilder.Use(Function([next])
                                                                               channel = New QuickPulseTelemetryProcessor([next])
                                                                               Return channel
                                                                           End Function).Build()

            Dim quickPulse As New QuickPulseTelemetryModule()
            ' Nothing and "" both fail the comparison, so the module's authentication key is left
            ' at its default.
            If params?.ApiKey > "" Then quickPulse.AuthenticationApiKey = params?.ApiKey
            quickPulse.Initialize(config)
            quickPulse.RegisterTelemetryProcessor(channel)
            LiveMetricsTelemetryClient = New TelemetryClient(config)
            LiveMetricsTelemetryClient.Context.User.Id = Settings.UserId
            LiveMetricsTelemetryClient.Context.Session.Id = Settings.SessionId
            LiveMetricsTelemetryClient.Context.Device.OperatingSystem = Environment.OSVersion.ToString()
            LiveMetricsTelemetryClient.Context.Component.Version = ___BRGeneral.GetApplicationVersionString()
        Catch ex As Exception

        End Try

        ' The flag is set even when the setup above threw, in which case the client may be
        ' missing. LiveMetricsTrackEvent and LiveMetricsTrackRequest wrap their sends in Try, so
        ' callers see no exception.
        _IsLiveMetricsInitialized = True
        LiveMetricsTrackEvent("Initialized")

        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
        Return True
    End Function
    ''' <summary>
    ''' Sends "App.StartupFinish" and then the system statistics. The appAgeS metric on these events
    ''' gives the seconds elapsed since InitializeApplication.
    ''' </summary>
    Public Sub ApplicationStartupFinished()
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        TrackEvent("App.StartupFinish")
        SendSystemStatistics()
        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
    End Sub
    <Obsolete("AppCenter is no longer supported, use SetRaygunUserId instead", True)>
    Public Shared Sub SetAppCenterUserId(userId As String)

    End Sub
    Private Shared _ApplicationStartupBeginDateTimeUtc As DateTime
    Private Shared _SystemStatisticsSent As Boolean = False
    ''' <summary>
    ''' All statistics travel as the metrics of a single "System.Statistics" event, merged after
    ''' CommonMetrics and appAgeS. Each call sends them again.
    ''' </summary>
    Public Sub SendSystemStatistics()
        Me.TrackEvent("System.Statistics", Nothing, SystemStatistics)
        _SystemStatisticsSent = True
    End Sub

    ''' <summary>
    ''' Once set, Shutdown skips its own flush.
    ''' </summary>
    Private Shared _Flushed As Boolean = False
    ''' <summary>
    ''' Flushes only _AppTc, not the watcher clients or the live-metrics client. The optional delay
    ''' blocks the calling thread for 100 ms. Exceptions are swallowed, and in that case _Flushed
    ''' stays False.
    ''' </summary>
    Public Shared Sub Flush(includeFlushDelay As Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        Try
            If _AppTc IsNot Nothing Then _AppTc.Flush()
            If includeFlushDelay Then Thread.Sleep(100)
            _Flushed = True
        Catch ex As Exception

        End Try
        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
    End Sub

    Private _IsShutdown As Boolean = False
    ''' <summary>
    ''' No flush is requested, but one still happens when ___BRDebug.DebugEnabled is set.
    ''' </summary>
    Public Sub Shutdown(e As ExitEventArgs)
        Shutdown(e, False)
    End Sub
    Private _ShutdownLock As New Object
    ''' <summary>
    ''' Only the first call on an instance does anything. It sends "App.Exit" through the usual
    ''' gates, so nothing is sent if metrics are disabled or were never initialised. It then flushes
    ''' when asked to or in debug mode, unless already flushed.
    ''' </summary>
    Public Sub Shutdown(e As ExitEventArgs, flushMetrics As Boolean)
        If _IsShutdown Then Exit Sub
        _IsShutdown = True
        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        SyncLock _ShutdownLock
            Dim apiProperties As New Dictionary(Of String, String)
            If e IsNot Nothing Then
                ' For example, an exit code of 0 is sent as the property exitCode = "0".
                apiProperties.Item("exitCode") = e.ApplicationExitCode.ToString
            End If
            Try
                ' GetAppCombinedProperties is called here, and SharedTrackEvent merges
                ' CommonProperties again. So "exitCode" keeps its name, while each common key,
                ' added a second time, gets a suffix such as "userLevel1".
                Me.SharedTrackEvent(_AppTc, "App.Exit", GetAppCombinedProperties(apiProperties), Nothing)
                If flushMetrics OrElse ___BRDebug.DebugEnabled Then
                    If Not _Flushed Then
                        Flush(False)
                    End If
                End If
                ' Assigning Nothing to a WithEvents field detaches _App_Exit.
                _App = Nothing
            Catch ex As Exception

            End Try
        End SyncLock
        ___BRDebug.ExitMethod2(DebugMode.Normal, "")
    End Sub
    ''' <summary>
    ''' An application exit always shuts down with flushing, unless Shutdown already ran on this
    ''' instance.
    ''' </summary>
    Private Sub _App_Exit(sender As Object, e As ExitEventArgs) Handles _App.Exit
        If _IsShutdown Then Exit Sub
        Call Shutdown(e, True)
    End Sub


    ''' <summary>
    ''' The instance entry points below all repeat the same settings and initialisation gates as
    ''' their Shared helpers, then pass _AppTc.
    ''' </summary>
    Public Sub TrackPageView(pageName As String,
                             properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double),
                             duration As TimeSpan)
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        Dim _globalPageName As String = pageName
        Me.SharedTrackPageView(_AppTc, _globalPageName, properties, metrics, duration)
    End Sub
    Public Sub TrackEvent(eventName As String)
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        Me.SharedTrackEvent(_AppTc, eventName, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Takes alternating keys and values. For example, ("Saved", "file", "a.txt", "size", "10")
    ''' sends "Saved" with file = "a.txt" and size = "10".
    ''' </summary>
    Public Sub TrackEventWithParams(eventName As String, ParamArray properties As String())
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        Me.SharedTrackEventWithPairsArray(_AppTc, eventName, properties)
    End Sub
    Public Sub TrackEvent(eventName As String, properties As IDictionary(Of String, String), Optional metrics As IDictionary(Of String, Double) = Nothing)
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        Me.SharedTrackEvent(_AppTc, eventName, properties, metrics)
    End Sub
    ''' <summary>
    ''' Strips the name and attaches the combined common and caller properties and metrics,
    ''' including appAgeS. When tc is Nothing, only the debug line is written.
    ''' </summary>
    Private Shared Sub SharedTrackPageView(tc As TelemetryClient, pageName As String,
                           properties As IDictionary(Of String, String),
                           metrics As IDictionary(Of String, Double),
                                           duration As TimeSpan)
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("Metrics.TrackPageView '{0}'", pageName), DebugMode.Maximum, DebugIndent.None)

        ' Removes every character except ASCII letters, digits, underscore, dot, space and hyphen,
        ' so "Main<Window>#1" becomes "MainWindow1". A Nothing name makes Replace throw
        ' ArgumentNullException.
        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        pageName = r.Replace(pageName, "")

        If tc IsNot Nothing Then
            Dim pv As New Microsoft.ApplicationInsights.DataContracts.PageViewTelemetry(pageName)
            pv.Duration = duration
            Global.GaldeLio.Common6.Metrics.AddProperties(pv.Properties, Global.GaldeLio.Common6.Metrics.GetAppCombinedProperties(properties))
            Global.GaldeLio.Common6.Metrics.AddMetrics(pv.Metrics, Global.GaldeLio.Common6.Metrics.GetAppCombinedMetrics(metrics))
            tc.TrackPageView(pv)
        End If
    End Sub
    ''' <summary>
    ''' Even indexes are keys and odd indexes values. Fewer than two elements give an empty
    ''' dictionary, so ("k") returns nothing rather than k = "". With an odd count, the last key
    ''' gets "". A Nothing key throws inside the Try, and the pairs added so far are returned.
    ''' </summary>
    Public Shared Function GetPropertiesFromPairsArray(ParamArray properties As String()) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        If properties IsNot Nothing AndAlso properties.Count >= 2 Then

            Try
                For i = 0 To properties.Length - 1 Step 2
                    Dim key As String = properties(i)
                    Dim value As String = ""
                    If i + 1 < properties.Length Then value = properties(i + 1)

                    ' Duplicate keys get the first free numeric suffix. For example, ("a", "1",
                    ' "a", "2", "a", "3") yields a, a1 and a2.
                    If result.ContainsKey(key) Then
                        Dim loopK As String = key
                        Dim loop_i As Integer = 0
                        Do
                            loop_i += 1
                            loopK = key & loop_i.ToString(CultureInfo.InvariantCulture)
                        Loop Until result.ContainsKey(loopK) = False
                        key = loopK
                    End If
                    result.Add(key, value)
                Next
            Catch ex As Exception

            End Try
        End If
        Return result
    End Function
    ''' <summary>
    ''' Converts the pairs with GetPropertiesFromPairsArray and sends them with no metrics.
    ''' </summary>
    Private Shared Sub SharedTrackEventWithPairsArray(tc As TelemetryClient, eventName As String, ParamArray properties As String())
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        Dim dic = GetPropertiesFromPairsArray(properties)
        Global.GaldeLio.Common6.Metrics.SharedTrackEvent(tc, eventName, dic, Nothing)
    End Sub
    ''' <summary>
    ''' The common path for app and watcher events. Properties are merged with CommonProperties
    ''' first, and metrics with CommonMetrics plus appAgeS. A Nothing tc still logs but sends
    ''' nothing.
    ''' </summary>
    Private Shared Sub SharedTrackEvent(tc As TelemetryClient, eventName As String, properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("Metrics.TrackEvent: '{0}'", eventName), DebugMode.Maximum, DebugIndent.None)

        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        eventName = r.Replace(eventName, "")

        If tc IsNot Nothing Then
            tc.TrackEvent(eventName, GetAppCombinedProperties(properties), GetAppCombinedMetrics(metrics))
        End If
    End Sub


    ''' <summary>
    ''' Marked obsolete as an error, so calls fail to compile. The body only gates, logs and strips
    ''' the name.
    ''' </summary>
    <Obsolete("AppCenter is no longer supported, use Raygun instead", True)>
    Public Shared Sub AppCenterTrackEventWithPairsArray(eventName As String, ParamArray properties As String())
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        Dim dic = GetPropertiesFromPairsArray(properties)
        AppCenterTrackEvent(eventName, dic)
    End Sub
    <Obsolete("AppCenter is no longer supported, use Raygun instead", True)>
    Public Shared Sub AppCenterTrackEvent(eventName As String, properties As IDictionary(Of String, String))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("Metrics.ACTrackEvent: '{0}'", eventName), DebugMode.Maximum, DebugIndent.None)

        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        eventName = r.Replace(eventName, "")
    End Sub
    ''' <summary>
    ''' Sends with no properties of its own; CommonProperties are still attached.
    ''' </summary>
    Public Shared Sub LiveMetricsTrackEvent(eventName As String)
        LiveMetricsTrackEvent(eventName, Nothing)
    End Sub
    ''' <summary>
    ''' Gated by live-metrics initialisation rather than _IsInitialized. It sends CommonProperties
    ''' with no metrics, so there is no appAgeS. Any send failure, including a missing client, is
    ''' swallowed.
    ''' </summary>
    Public Shared Sub LiveMetricsTrackEvent(eventName As String, properties As IDictionary(Of String, String))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsLiveMetricsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("LiveMetrics.TrackEvent: '{0}'", eventName), DebugMode.Maximum, DebugIndent.None)

        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        eventName = r.Replace(eventName, "")

        Try
            LiveMetricsTelemetryClient.TrackEvent(eventName, GetAppCombinedProperties(properties), Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Passes the request straight through after stripping the name. No common properties or
    ''' metrics are attached, and failures are swallowed.
    ''' </summary>
    Public Shared Sub LiveMetricsTrackRequest(eventName As String, startTime As DateTimeOffset, duration As TimeSpan, responseCode As String, success As Boolean)
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsLiveMetricsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("LiveMetrics.TrackRequest: '{0}'", eventName), DebugMode.Maximum, DebugIndent.None)

        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        eventName = r.Replace(eventName, "")

        Try
            LiveMetricsTelemetryClient.TrackRequest(eventName, startTime, duration, responseCode, success)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The single value is the metric itself, so only CommonProperties are merged, with no
    ''' CommonMetrics or appAgeS.
    ''' </summary>
    Public Sub TrackMetric(metricName As String, value As Double, properties As IDictionary(Of String, String))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        SharedTrackMetric(_AppTc, metricName, value, properties)
    End Sub
    Private Shared Sub SharedTrackMetric(tc As TelemetryClient, metricName As String, value As Double, properties As IDictionary(Of String, String))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub

        ___BRDebug.Append(String.Format("Metrics.TrackMetric: '{0}', Value:{1}", metricName, value.ToString()), DebugMode.Maximum, DebugIndent.None)

        Dim r As New Regex("[^a-zA-Z0-9_. -]")
        metricName = r.Replace(metricName, "")

        If tc IsNot Nothing Then
            tc.TrackMetric(metricName, value, GetAppCombinedProperties(properties))
        End If
    End Sub
    ''' <summary>
    ''' Does not check _IsInitialized itself; SharedTrackException does, so before initialisation
    ''' nothing is sent.
    ''' </summary>
    Public Shared Sub TrackException(ex As Exception, userMessage As String, properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        SharedTrackException(_AppTc, ex, userMessage, properties, metrics)
    End Sub
    ''' <summary>
    ''' Sends to Application Insights with combined properties and metrics. It also sends to Raygun
    ''' when a client exists, with the same properties plus the caller's metrics flattened into
    ''' string properties. A Nothing exception is ignored.
    ''' </summary>
    Private Shared Sub SharedTrackException(tc As TelemetryClient, ex As Exception, userMessage As String, properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double))
        If Settings Is Nothing Then InitSettings()
        If Not Settings.IsEnabled Then Exit Sub
        If Not _IsInitialized Then Exit Sub
        If ex Is Nothing Then Exit Sub

        ___BRDebug.Append(String.Format("Metrics.TrackException: '{0}'", ex.Message), DebugMode.Maximum, DebugIndent.None)

        Dim combinedProperties As IDictionary(Of String, String) = GetAppCombinedProperties(properties)
        If String.IsNullOrEmpty(userMessage) = False Then
            Try
                ' Add throws if "userMessage" is already present, for example from the caller's
                ' properties. The catch keeps the existing value.
                combinedProperties.Add("userMessage", userMessage)
            Catch ex1 As Exception

            End Try
        End If

        ' The copy keeps the Raygun-only "metric(...)" entries out of the Application Insights
        ' properties.
        Dim dic = New Dictionary(Of String, String)(combinedProperties)

        If metrics IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, Double) In metrics
                ' For example, {"retries": 3} becomes metric(retries) = "3". ToString uses the
                ' current culture, so 1.5 may appear as "1,5".
                dic("metric(" & kvp.Key & ")") = kvp.Value.ToString
            Next
        End If

        If tc IsNot Nothing Then
            tc.TrackException(ex, combinedProperties, GetAppCombinedMetrics(metrics))
        End If
        ' The Raygun copy carries no appAgeS and no CommonMetrics, only the caller's metrics.
        _RaygunClient?.Send(ex, Nothing, dic)
    End Sub

    ''' <summary>
    ''' Always returns a new, non-Nothing dictionary, so CommonProperties itself is never changed.
    ''' Common keys keep their names, and a clashing caller key is renamed: a caller "userLevel"
    ''' becomes "userLevel1".
    ''' </summary>
    Private Shared Function GetAppCombinedProperties(additionalProperties As IDictionary(Of String, String)) As IDictionary(Of String, String)
        Dim result As Dictionary(Of String, String) = New Dictionary(Of String, String)(CommonProperties)
        AddProperties(result, additionalProperties)
        Return result
    End Function
    ''' <summary>
    ''' Pairs the i-th key with the i-th value and appends a numeric suffix on a clash rather than
    ''' overwriting. Nothing additions leave the target unchanged.
    ''' </summary>
    Private Shared Sub AddProperties(properties As IDictionary(Of String, String), additionalproperties As IDictionary(Of String, String))
        If additionalproperties IsNot Nothing Then
            With additionalproperties
                For i = 0 To .Count - 1
                    Dim key As String = .Keys(i)
                    Dim value As String = .Values(i)
                    If properties.ContainsKey(key) Then
                        Dim loopK As String = key
                        Dim loop_i As Integer = 0
                        ' The suffix counts up from 1 until free. With "a" and "a1" already
                        ' present, the new key becomes "a2".
                        Do
                            loop_i += 1
                            loopK = key & loop_i.ToString(CultureInfo.InvariantCulture)
                        Loop Until properties.ContainsKey(loopK) = False
                        key = loopK
                    End If
                    properties.Add(key, value)
                Next i
            End With
        End If
    End Sub
    ''' <summary>
    ''' Same merge rule as AddProperties, applied to Double values.
    ''' </summary>
    Private Shared Sub AddMetrics(metrics As IDictionary(Of String, Double), additionalMetrics As IDictionary(Of String, Double))
        If additionalMetrics IsNot Nothing Then
            With additionalMetrics
                For i = 0 To .Count - 1
                    Dim key As String = .Keys(i)
                    Dim value As Double = .Values(i)
                    If metrics.ContainsKey(key) Then
                        Dim loopK As String = key
                        Dim loop_i As Integer = 0
                        Do
                            loop_i += 1
                            loopK = key & loop_i.ToString(CultureInfo.InvariantCulture)
                        Loop Until metrics.ContainsKey(loopK) = False
                        key = loopK
                    End If
                    metrics.Add(key, value)
                Next i
            End With
        End If
    End Sub

    ''' <summary>
    ''' A value for "appAgeS" in CommonMetrics is overwritten. A caller's "appAgeS" is kept as
    ''' "appAgeS1".
    ''' </summary>
    Private Shared Function GetAppCombinedMetrics(additionalMetrics As IDictionary(Of String, Double)) As IDictionary(Of String, Double)
        Dim result As New Dictionary(Of String, Double)(CommonMetrics)
        ' Math.Round rounds half to even, so 12.6 s gives 13 and 2.5 s gives 2.
        result.Item("appAgeS") = Math.Round((Date.UtcNow - _ApplicationStartupBeginDateTimeUtc).TotalSeconds)
        AddMetrics(result, additionalMetrics)
        Return result
    End Function


    ''' <summary>
    ''' Used only as the parameter type of the obsolete update-check members below.
    ''' </summary>
    Public Enum CheckingReasonEnum
        OnStartup
        User
        AutoTimer
    End Enum

    ''' <summary>
    ''' These obsolete members are compile errors to call, and their bodies return False, "" or
    ''' nothing.
    ''' </summary>
    <Obsolete("No longer available", True)>
    Public Sub CheckForUpdatesOnHockeyAppViaDispatcher(reason As CheckingReasonEnum)
    End Sub

    <Obsolete("No longer available", True)>
    Public Async Function CheckForUpdatesOnHockeyAppAsync(reason As CheckingReasonEnum) As Task(Of Boolean)
        Await Task.CompletedTask
        Return False
    End Function

    <Obsolete("No longer used", True)>
    Public Function GetAppFeedbackUrl() As String
        Return ""
    End Function

    <Obsolete("HockeyApp is not supported", True)>
    Public Async Function InitialiseApplicationAsync(hockeyAppId As String, appInsightsId As String) As Task(Of Boolean)
        Await Task.CompletedTask
        Return False
    End Function
    <Obsolete("HockeyApp is not supported", True)>
    Public Async Function InitialiseApplicationAsync(hockeyAppId As String, appInsightsId As String, appComponentName As String, sendCrashes As Boolean) As Task(Of Boolean)
        Await Task.CompletedTask
        Return False
    End Function

    <Obsolete("No longer used, crashes are now automatically sent when initialised with GetType(Crashes)", True)>
    Public Async Function SendCrashReportsToHockeyAppAsync() As Task(Of Boolean)
        Await Task.CompletedTask
        Return False
    End Function

#Region "Helper Class"

    ''' <summary>
    ''' Each watcher owns a client created at construction and a stopwatch started then. Its events
    ''' are named "&lt;type name&gt;.&lt;event&gt;" and carry WatcherCommonProperties, objAgeS and
    ''' the app-level common data. Named counters can be sent as events, by hand or on a one-shot
    ''' timer that re-arms itself.
    ''' </summary>
    Public Class ObjectWatcher
        Implements IDisposable
        ''' <summary>
        ''' Nothing when the watcher was built before InitializeApplication or with a blank
        ''' connection string. Such a watcher never sends, even after later initialisation.
        ''' </summary>
        Protected ReadOnly _Tc As TelemetryClient
        Protected ReadOnly _Stopwatch As Stopwatch = Stopwatch.StartNew()
        ''' <summary>
        ''' Added under every event from this watcher. The app-level merge runs afterwards, so a
        ''' watcher key that clashes with CommonProperties gets a suffix such as "userLevel1".
        ''' </summary>
        Public ReadOnly WatcherCommonProperties As New Dictionary(Of String, String)
        Protected Function GetObjectCombinedProperties(additionalProperties As IDictionary(Of String, String)) As IDictionary(Of String, String)
            Dim result As Dictionary(Of String, String) = New Dictionary(Of String, String)(Me.WatcherCommonProperties)
            Global.GaldeLio.Common6.Metrics.AddProperties(result, additionalProperties)
            Return result
        End Function
        ''' <summary>
        ''' For example, 1,499 ms gives 1.499, which rounds to 1. The app-level merge then adds
        ''' appAgeS alongside it.
        ''' </summary>
        Protected Function GetObjectCombinedMetrics(additionalMetrics As IDictionary(Of String, Double)) As IDictionary(Of String, Double)
            Dim result As New Dictionary(Of String, Double) From {
                {"objAgeS", Math.Round(_Stopwatch.ElapsedMilliseconds / 1000.0)}}
            Global.GaldeLio.Common6.Metrics.AddMetrics(result, additionalMetrics)
            Return result
        End Function
        Protected ReadOnly WatchedItemName As String

        Public Sub New(watchedItem As Object)
            ' TypeName gives the runtime class name. Watching a MainWindow instance produces names
            ' such as "MainWindow.OkClicked", and a Nothing item gives "Nothing".
            WatchedItemName = TypeName(watchedItem)
            _Tc = Global.GaldeLio.Common6.Metrics.GetNewTelemetryClient()
        End Sub
        Public Sub New(watchedItem As Object, timerEnabled As Boolean)
            Me.New(watchedItem)
            Me.TimerEnabled = timerEnabled
        End Sub
        Public Sub New(watchedItem As Object, timerEnabled As Boolean, autoSendCountersOnTimer As Boolean)
            Me.New(watchedItem)
            Me.AutoSendCountersOnTimer = autoSendCountersOnTimer
            Me.TimerEnabled = timerEnabled
        End Sub

        Protected Function GetEventPrefix() As String
            Return WatchedItemName & "."
        End Function


        Public Sub TrackEvent(eventName As String)
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Dim combinedEvent = GetEventPrefix() & eventName
            ' The watcher properties and objAgeS are combined here, and SharedTrackEvent adds the
            ' app-level data on top.
            Global.GaldeLio.Common6.Metrics.SharedTrackEvent(_Tc, combinedEvent, Me.GetObjectCombinedProperties(Nothing), Me.GetObjectCombinedMetrics(Nothing))
        End Sub
        Public Sub TrackEvent(eventName As String, properties As IDictionary(Of String, String), Optional metrics As IDictionary(Of String, Double) = Nothing)
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Dim combinedEvent = GetEventPrefix() & eventName
            Global.GaldeLio.Common6.Metrics.SharedTrackEvent(_Tc, combinedEvent, Me.GetObjectCombinedProperties(properties), Me.GetObjectCombinedMetrics(metrics))
        End Sub
        ''' <summary>
        ''' The prefix applies to the metric name as well; no objAgeS is attached, since a metric
        ''' carries only its value.
        ''' </summary>
        Public Sub TrackMetric(metricName As String, value As Double, Optional properties As IDictionary(Of String, String) = Nothing)
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Dim combinedMetric = GetEventPrefix() & metricName
            Global.GaldeLio.Common6.Metrics.SharedTrackMetric(_Tc, combinedMetric, value, Me.GetObjectCombinedProperties(properties))
        End Sub
        ''' <summary>
        ''' The null check comes before the initialisation check; both only exit silently.
        ''' </summary>
        Public Sub TrackException(ex As Exception, userMessage As String, properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double))
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If ex Is Nothing Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Global.GaldeLio.Common6.Metrics.SharedTrackException(_Tc, ex, userMessage, Me.GetObjectCombinedProperties(properties), Me.GetObjectCombinedMetrics(metrics))
        End Sub

        ''' <summary>
        ''' Marked obsolete only as a warning, and forwards to Metrics.AppCenterTrackEvent, which
        ''' sends nothing.
        ''' </summary>
        <Obsolete("AppCenter is no longer supported, use Raygun instead")>
        Public Sub AppCenterTrackEvent(eventName As String)
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Global.GaldeLio.Common6.Metrics.AppCenterTrackEvent(GetEventPrefix() & eventName, Me.GetObjectCombinedProperties(Nothing))
        End Sub

        <Obsolete("AppCenter is no longer supported, use Raygun instead")>
        Public Sub AppCenterTrackEvent(eventName As String, properties As IDictionary(Of String, String))
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Global.GaldeLio.Common6.Metrics.Settings.IsEnabled = False Then Exit Sub
            If Not Global.GaldeLio.Common6.Metrics._IsInitialized Then Exit Sub

            Global.GaldeLio.Common6.Metrics.AppCenterTrackEvent(GetEventPrefix() & eventName, Me.GetObjectCombinedProperties(properties))
        End Sub

        Private _TimerEnabled As Boolean
        ''' <summary>
        ''' Enabling resets the last-tick time, so the first tick reports -1 s. It creates the timer
        ''' once, or restarts the existing one from zero. Disabling disposes the timer, so the next
        ''' enable builds a fresh one with the current interval.
        ''' </summary>
        Public Property TimerEnabled As Boolean
            Get
                Return _TimerEnabled
            End Get
            Set(value As Boolean)
                If _TimerEnabled.Equals(value) Then Exit Property
                _TimerEnabled = value
                If _TimerEnabled Then

                    'Initialise it.
                    Me._LastTimerEventUtc = Date.MinValue

                    If _Timer Is Nothing Then
                        _Timer = New Timers.Timer(Me._TimerInterval.TotalMilliseconds)
                        ' One-shot: _Timer_Elapsed restarts it, and only while the watcher is
                        ' still enabled.
                        _Timer.AutoReset = False
                        AddHandler _Timer.Elapsed, AddressOf Me._Timer_Elapsed
                    Else
                        _Timer.Stop()
                    End If
                    _Timer.Start()
                Else
                    If _Timer IsNot Nothing Then
                        Call Me.TeardownTimer()
                    End If
                End If
            End Set
        End Property

        Private _AutoSendCountersOnTimer As Boolean
        ''' <summary>
        ''' When True, every tick sends all counters and then clears them.
        ''' </summary>
        Property AutoSendCountersOnTimer As Boolean
            Get
                Return _AutoSendCountersOnTimer
            End Get
            Set(value As Boolean)
                If _AutoSendCountersOnTimer.Equals(value) Then Exit Property

                _AutoSendCountersOnTimer = value
            End Set
        End Property

        Private _TimerInterval As TimeSpan = TimeSpan.FromHours(1)
        ''' <summary>
        ''' Defaults to one hour. Changing it while enabled restarts the countdown with the new
        ''' interval; while disabled, the new interval is used when the timer is next created.
        ''' </summary>
        Property TimerInterval As TimeSpan
            Get
                Return Me._TimerInterval
            End Get
            Set(value As TimeSpan)
                If Me._TimerInterval.Equals(value) Then Exit Property
                Me._TimerInterval = value
                If Me._TimerEnabled Then
                    _Timer.Stop()
                    _Timer.Interval = Me._TimerInterval.TotalMilliseconds
                    _Timer.Start()
                End If
            End Set
        End Property
        ''' <summary>
        ''' TimeSinceLastTimer is -1 s on the first tick after enabling, and otherwise the time
        ''' since the previous tick.
        ''' </summary>
        Public Class TimerElapsedEventArgs
            Public ReadOnly TimeSinceLastTimer As TimeSpan
            Friend Sub New(sinceLast As TimeSpan)
                Me.TimeSinceLastTimer = sinceLast
            End Sub
        End Class
        Public Delegate Sub TimerEventHandler(sender As ObjectWatcher, e As TimerElapsedEventArgs)
        Public Event Timer As TimerEventHandler
        ''' <summary>
        ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so Timer subscribers must
        ''' marshal to the UI thread themselves.
        ''' </summary>
        Private Sub _Timer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs)

            'determine elapsed time since last fired.
            Dim sinceLast As TimeSpan
            If Me._LastTimerEventUtc = Date.MinValue Then
                sinceLast = TimeSpan.FromSeconds(-1) '-1 to say that there is no reference.
            Else
                sinceLast = Date.UtcNow - Me._LastTimerEventUtc
            End If
            'Remember when right now is, for the next time.
            Me._LastTimerEventUtc = Date.UtcNow

            RaiseEvent Timer(Me, New TimerElapsedEventArgs(sinceLast))

            If _AutoSendCountersOnTimer Then
                Me.SendCountersToMetrics(True)
            End If

            ' Restarting after the handler means each interval is counted from the end of the
            ' previous tick's work.
            If _TimerEnabled Then _Timer.Start()

        End Sub

        Private _LastTimerEventUtc As Date = Date.MinValue
        Private _Timer As Timers.Timer
        Private _CounterLock As Object
        ''' <summary>
        ''' Maps a counter name to its value names and their integer counts. It is created on first
        ''' use and is Nothing until then.
        ''' </summary>
        Private _CountersDictionary As ConcurrentDictionary(Of String, Dictionary(Of String, Integer))
        ''' <summary>
        ''' True when the counter already exists or was created; False for a blank name.
        ''' </summary>
        Public Function AddCounter(counterName As String) As Boolean
            Return Me.AddCounterInternal(counterName) IsNot Nothing
        End Function
        Private Function AddCounterInternal(counterName As String) As Dictionary(Of String, Integer)
            If String.IsNullOrWhiteSpace(counterName) Then Return Nothing

            If _CounterLock Is Nothing Then _CounterLock = New Object

            SyncLock _CounterLock
                If _CountersDictionary Is Nothing Then _CountersDictionary = New ConcurrentDictionary(Of String, Dictionary(Of String, Integer))

                ' Returns the existing inner dictionary, so adding a counter again does not reset
                ' its values.
                If _CountersDictionary.ContainsKey(counterName) Then
                    Return _CountersDictionary(counterName)
                Else
                    Try
                        Dim tmp As New Dictionary(Of String, Integer)
                        If _CountersDictionary.TryAdd(counterName, tmp) Then
                            Return tmp
                        Else
                            Return Nothing
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
            End SyncLock
        End Function
        ''' <summary>
        ''' Creates the counter and the value at 0 when they are missing, so the first call on
        ''' ("Clicks", "Ok") leaves 1. Blank names return False.
        ''' </summary>
        Public Function IncrementCounterValue(counterName As String, valueName As String) As Boolean
            If String.IsNullOrWhiteSpace(counterName) Then Return False
            If String.IsNullOrWhiteSpace(valueName) Then Return False

            If _CounterLock Is Nothing Then _CounterLock = New Object
            SyncLock _CounterLock
                If _CountersDictionary Is Nothing Then _CountersDictionary = New ConcurrentDictionary(Of String, Dictionary(Of String, Integer))

                Dim counter As Dictionary(Of String, Integer) = Nothing 'consider putting in value here as a fall-back.
                If Not _CountersDictionary.TryGetValue(counterName, counter) Then
                    ' AddCounterInternal takes the same lock again. SyncLock is re-entrant for the
                    ' owning thread, so this does not deadlock.
                    counter = Me.AddCounterInternal(counterName)
                    If counter Is Nothing Then Return False
                End If
                If Not counter.ContainsKey(valueName) Then counter.Add(valueName, 0)

                Try
                    Dim x = counter(valueName)
                    ' counter(valueName) is a property, so VB passes a temporary and writes it
                    ' back after the call. The surrounding SyncLock is what keeps concurrent
                    ' updates from interleaving.
                    Interlocked.Increment(counter(valueName))
                    x = counter(valueName)
                    Return True
                Catch ex As Exception

                    Return False
                End Try
            End SyncLock
        End Function
        ''' <summary>
        ''' The amount may be negative. Interlocked.Add wraps on overflow instead of throwing, so
        ''' adding 1 to Integer.MaxValue gives Integer.MinValue.
        ''' </summary>
        Public Function AddToCounterValue(counterName As String, valueName As String, amount As Integer) As Boolean
            If String.IsNullOrWhiteSpace(counterName) Then Return False
            If String.IsNullOrWhiteSpace(valueName) Then Return False

            If _CounterLock Is Nothing Then _CounterLock = New Object
            SyncLock _CounterLock
                If _CountersDictionary Is Nothing Then _CountersDictionary = New ConcurrentDictionary(Of String, Dictionary(Of String, Integer))

                Dim counter As Dictionary(Of String, Integer) = Nothing 'consider putting in value here as a fall-back.
                If Not _CountersDictionary.TryGetValue(counterName, counter) Then
                    counter = Me.AddCounterInternal(counterName)
                    If counter Is Nothing Then Return False
                End If
                If Not counter.ContainsKey(valueName) Then counter.Add(valueName, 0)

                Try
                    Dim x = counter(valueName)
                    Interlocked.Add(counter(valueName), amount)
                    x = counter(valueName)
                    Return True
                Catch ex As Exception

                    Return False
                End Try
            End SyncLock
        End Function
        ''' <summary>
        ''' There is no lower bound: decrementing a new value gives -1.
        ''' </summary>
        Public Function DecrementCounterValue(counterName As String, valueName As String) As Boolean

            If String.IsNullOrWhiteSpace(counterName) Then Return False
            If String.IsNullOrWhiteSpace(valueName) Then Return False

            If _CounterLock Is Nothing Then _CounterLock = New Object
            SyncLock _CounterLock
                If _CountersDictionary Is Nothing Then _CountersDictionary = New ConcurrentDictionary(Of String, Dictionary(Of String, Integer))

                Dim counter As Dictionary(Of String, Integer) = Nothing 'consider putting in value here as a fall-back.
                If Not _CountersDictionary.TryGetValue(counterName, counter) Then
                    counter = Me.AddCounterInternal(counterName)
                    If counter Is Nothing Then Return False
                End If
                If Not counter.ContainsKey(valueName) Then counter.Add(valueName, 0)

                Try
                    Dim x = counter(valueName)
                    Interlocked.Decrement(counter(valueName))
                    x = counter(valueName)
                    Return True
                Catch ex As Exception

                    Return False
                End Try
            End SyncLock
        End Function
        ''' <summary>
        ''' A missing counter or value is created at 0, so it appears with 0 in the next send.
        ''' </summary>
        Public Function ResetCounterValue(counterName As String, valueName As String) As Boolean

            If String.IsNullOrWhiteSpace(counterName) Then Return False
            If String.IsNullOrWhiteSpace(valueName) Then Return False

            If _CounterLock Is Nothing Then _CounterLock = New Object
            SyncLock _CounterLock
                If _CountersDictionary Is Nothing Then _CountersDictionary = New ConcurrentDictionary(Of String, Dictionary(Of String, Integer))

                Dim counter As Dictionary(Of String, Integer) = Nothing 'consider putting in value here as a fall-back.
                If Not _CountersDictionary.TryGetValue(counterName, counter) Then
                    counter = Me.AddCounterInternal(counterName)
                    If counter Is Nothing Then Return False
                End If
                If Not counter.ContainsKey(valueName) Then counter.Add(valueName, 0)

                Try
                    Interlocked.Exchange(counter(valueName), 0)
                    Return True
                Catch ex As Exception

                    Return False
                End Try
            End SyncLock
        End Function
        ''' <summary>
        ''' Does nothing if no counter method has ever run, because the lock is still Nothing then.
        ''' </summary>
        Public Sub RemoveAllCounters()
            If Me._CounterLock IsNot Nothing Then
                SyncLock Me._CounterLock
                    If Me._CountersDictionary Is Nothing Then Exit Sub
                    Me._CountersDictionary.Clear()
                End SyncLock
            End If
        End Sub
        ''' <summary>
        ''' Sends one event per counter, named with the watcher prefix and carrying its values as
        ''' metrics. For example, "Clicks" {Ok: 3, Cancel: 1} on a MainWindow watcher becomes
        ''' "MainWindow.Clicks" with Ok = 3 and Cancel = 1. With removeCounters, the values are
        ''' zeroed and then every counter is removed.
        ''' </summary>
        Public Sub SendCountersToMetrics(removeCounters As Boolean)
            ' The lock always exists once the dictionary does, so this check also keeps the
            ' SyncLock below from seeing Nothing.
            If _CountersDictionary Is Nothing Then Exit Sub
            SyncLock Me._CounterLock
                For Each counter In _CountersDictionary
                    Dim values As New Dictionary(Of String, Double)

                    ' ToList takes a snapshot because resetting writes back into the same inner
                    ' dictionary, which would break a live enumerator.
                    For Each value In counter.Value.ToList
                        values.Add(value.Key, value.Value)
                        If removeCounters Then '...otherwise don't clear
                            Me.ResetCounterValue(counter.Key, value.Key)
                        End If
                    Next
                    Me.TrackEvent(counter.Key, Nothing, values)
                Next
                If removeCounters Then
                    Me.RemoveAllCounters()
                End If
            End SyncLock
        End Sub
        ''' <summary>
        ''' Detaching and disposing the timer and then setting it to Nothing is what makes the next
        ''' enable create a new one.
        ''' </summary>
        Private Sub TeardownTimer()
            _Timer.Stop()
            RemoveHandler _Timer.Elapsed, AddressOf Me._Timer_Elapsed
            _Timer.Dispose()
            _Timer = Nothing
        End Sub


        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the timer is released; the watcher's client is not flushed here.
            If Not Me.disposedValue Then
                If disposing AndAlso _Timer IsNot Nothing Then
                    Me.TeardownTimer()
                End If
                Me.disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class
    ''' <summary>
    ''' Reports a page view named after the watched element's type. The public constructor sends it
    ''' at once with zero duration; the protected one lets subclasses suppress it and report later.
    ''' </summary>
    Public Class ViewWatcher
        Inherits ObjectWatcher

        Public Sub New(watchedItem As FrameworkElement)
            MyBase.New(watchedItem)
            If _IsInitialized Then
                SharedTrackPageView(_Tc, WatchedItemName, Nothing, Nothing, TimeSpan.Zero)
            End If
        End Sub
        Protected Sub New(watchedItem As FrameworkElement, inhibitTrackPageView As Boolean)
            MyBase.New(watchedItem)
            ' Skipping this lets WindowWatcher report the page view at Loaded, with a real
            ' duration instead of zero.
            If _IsInitialized And inhibitTrackPageView = False Then
                SharedTrackPageView(_Tc, WatchedItemName, Nothing, Nothing, TimeSpan.Zero)
            End If
        End Sub
        Public Sub New(watchedItem As FrameworkElement, inhibitTrackPageView As Boolean, timerEnabled As Boolean)
            Me.New(watchedItem, inhibitTrackPageView)
            Me.TimerEnabled = timerEnabled
        End Sub
        ''' <summary>
        ''' Unlike the constructors, this adds the watcher properties and objAgeS to the page view.
        ''' </summary>
        Protected Sub TrackPageView(properties As IDictionary(Of String, String), metrics As IDictionary(Of String, Double),
                                    duration As TimeSpan)
            If Global.GaldeLio.Common6.Metrics.Settings Is Nothing Then Global.GaldeLio.Common6.Metrics.InitSettings()
            If Not Global.GaldeLio.Common6.Metrics.Settings.IsEnabled Then Exit Sub
            If Not _IsInitialized Then Exit Sub

            SharedTrackPageView(_Tc, WatchedItemName, Me.GetObjectCombinedProperties(properties), Me.GetObjectCombinedMetrics(metrics), duration)
        End Sub
    End Class
    ''' <summary>
    ''' Sends the page view once, at the window's first Loaded event, with the time since the
    ''' watcher was created as its duration. The Ok, Cancel and Apply helpers send prefixed events,
    ''' optionally with an "info" property.
    ''' </summary>
    Public Class WindowWatcher
        Inherits ViewWatcher

        Private WithEvents _WatchedWindow As Window

        Public Sub New(watchedItem As Window)
            ' True suppresses the base class's immediate page view in favour of the one sent at
            ' Loaded.
            MyBase.New(watchedItem, True)
            _WatchedWindow = watchedItem
        End Sub
        Public Sub New(watchedItem As Window, timerEnabled As Boolean)
            Me.New(watchedItem)
            Me.TimerEnabled = timerEnabled
        End Sub
        Private _ReportedPageView As Boolean = False
        Private Sub _Window_Loaded(sender As Object, e As RoutedEventArgs) Handles _WatchedWindow.Loaded
            ' Loaded can fire more than once, for example when a window is reloaded, so the flag
            ' limits the report to the first load.
            If _ReportedPageView = False Then
                _ReportedPageView = True
                SharedTrackPageView(_Tc, WatchedItemName, Nothing, Nothing, _Stopwatch.Elapsed)
            End If
        End Sub
        Private Sub _Window_Closed(sender As Object, e As EventArgs) Handles _WatchedWindow.Closed
            ' Clearing the WithEvents field detaches the Loaded and Closed handlers.
            _WatchedWindow = Nothing
        End Sub
        Public Sub UserClickedOk()
            Me.TrackEvent("OkClicked")
        End Sub
        ''' <summary>
        ''' The info text goes under the key "info". If WatcherCommonProperties already holds
        ''' "info", this one is renamed "info1".
        ''' </summary>
        Public Sub UserClickedOk(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("OkClicked", properties, Nothing)
        End Sub
        Public Sub UserClickedCancel()
            Me.TrackEvent("CancelClicked")
        End Sub
        Public Sub UserClickedCancel(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("CancelClicked", properties, Nothing)
        End Sub
        Public Sub UserClickedApply()
            Me.TrackEvent("ApplyClicked")
        End Sub
        Public Sub UserClickedApply(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("ApplyClicked", properties, Nothing)
        End Sub
    End Class
    ''' <summary>
    ''' The WinForms counterpart of WindowWatcher. It sends a page view on the first Load, a
    ''' "Loaded" event on every Load and a "Closed" event on close, then detaches from the form.
    ''' </summary>
    Public Class FormWatcher
        Inherits ObjectWatcher
        Private WithEvents _WatchedForm As System.Windows.Forms.Form
        Public Sub New(watchedItem As System.Windows.Forms.Form)
            MyBase.New(watchedItem)
            _WatchedForm = watchedItem
        End Sub
        Private _ReportedPageView As Boolean = False
        Private Sub _WatchedForm_Load(sender As Object, e As EventArgs) Handles _WatchedForm.Load
            If _ReportedPageView = False Then
                _ReportedPageView = True
                ' The duration is the time from the watcher's construction to the form's first
                ' Load.
                SharedTrackPageView(_Tc, WatchedItemName, Nothing, Nothing, _Stopwatch.Elapsed)
            End If
            Me.TrackEvent("Loaded")
        End Sub
        Private Sub _WatchedForm_Closed(sender As Object, e As EventArgs) Handles _WatchedForm.Closed
            Me.TrackEvent("Closed")
            ' Clearing the WithEvents field detaches both handlers, so later events from the form
            ' are not reported.
            Me._WatchedForm = Nothing
        End Sub
        Public Sub UserClickedOk()
            Me.TrackEvent("OkClicked")
        End Sub
        Public Sub UserClickedOk(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("OkClicked", properties, Nothing)
        End Sub
        Public Sub UserClickedCancel()
            Me.TrackEvent("CancelClicked")
        End Sub
        Public Sub UserClickedCancel(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("CancelClicked", properties, Nothing)
        End Sub
        Public Sub UserClickedApply()
            Me.TrackEvent("ApplyClicked")
        End Sub
        Public Sub UserClickedApply(info As String)
            Dim properties As New Dictionary(Of String, String) From {
                {"info", info}}
            Me.TrackEvent("ApplyClicked", properties, Nothing)
        End Sub
    End Class
#End Region

End Class

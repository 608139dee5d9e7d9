' Starts, runs and stops a news-capture desktop program. At Startup it applies the theme, refuses
' a second instance, shows a splash screen and runs StartApplicationAsync, which picks a profile,
' loads shared and capture settings, opens the directory, news and main databases in that order,
' and builds the capture engine. Shared properties such as SharedSettings, CaptureSettings,
' NewsDatabase, DirectoryDatabase and CaptureEngine are filled during that sequence, and later
' steps read what earlier steps stored. After startup a one-shot timer that rearms itself sends
' usage metrics and clears debug files, and import methods copy stories and categories from a
' version-4 database. Shutdown work runs once in ShutdownApplicationAsync, guarded by
' ExitInProgress, and is reached from the updater's close handler or from Application_Exit.
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadNewsDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsCapture6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports GaldeLio.MyriadNewsDatabaseCore6.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Xml
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shell
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.SharedSettings
Imports GaldeLio.MyriadNewsDatabaseCore6.Database.NewsDatabase
Imports DebugMode = GaldeLio.Common6.DebugMode

Partial Public Class Application

#Region "Pre-main splash screen"
  ''' <summary>
  ''' Created in Application_Startup and set to Nothing once the main window is shown, so
  ''' SetMainSplashAction and the profile and database dialogs, which use it, can only run during
  ''' startup.
  ''' </summary>
  Public MainSplash As Common6.UI.SplashScreen

#Region "NetSparkleUpdater Variables"

  ''' <summary>
  ''' Appcast address that SetupUpdateHandler passes to the updater.
  ''' </summary>
  Public Const NEWSCAPTURE6_UPDATE_FEED_LOCATION As String = "https://api.appcenter.ms/v0.1/public/sparkle/apps/APPCENTER_APP_ID"

  ''' <summary>
  ''' Declared WithEvents so the Handles clauses below stay attached when SetupUpdateHandler
  ''' replaces the instance.
  ''' </summary>
  Friend WithEvents SparkleHandler As NetSparkleUpdater.SparkleUpdater

#End Region

  ''' <summary>
  ''' Copies a version-4 category onto its current counterpart field by field, then walks the v4
  ''' children recursively. Each child is matched by Reference, and a new category is created when
  ''' no match exists. Current children with no v4 match are left as they are. For example, if v4
  ''' has children 3 and 7 and the current category has only 7, then 7 is updated in place and a new
  ''' child is added and filled from 3.
  ''' </summary>
  Private Sub UpdateOrPopulateCategory(ByVal v4Cat As MyriadDatabaseCore6.News.Database.Category, ByVal v6Cat As MyriadDatabaseCore6.News.Database.Category)
    Dim mecColorConverter As New WinformsColorToSolidColorConverter

    v6Cat.Reference = v4Cat.Reference
    v6Cat.ParentCategory = v4Cat.ParentCategory
    v6Cat.Description = v4Cat.Description
    v6Cat.ArchiveHours = v4Cat.ArchiveHours
    v6Cat.BackColour = v4Cat.BackColour
    v6Cat.ForeColour = v4Cat.ForeColour
    v6Cat.IconReference = v4Cat.IconReference
    v6Cat.KillHours = v4Cat.KillHours
    v6Cat.UserLong = v4Cat.UserLong
    v6Cat.SortKey = v4Cat.SortKey

    ' The colour conversion overwrites the raw value copied above; if it throws, the raw copied
    ' value is kept.
    Try
      Dim sol As New System.Windows.Media.Color
      Common6.HelperWpf.SetToOaColor(sol, v4Cat.BackColour)
      v6Cat.BackColour = Common6.HelperWpf.ToArgb(sol)
    Catch ex As Exception
    End Try
    Try
      Dim sol As New System.Windows.Media.Color
      Common6.HelperWpf.SetToOaColor(sol, v4Cat.ForeColour)
      v6Cat.ForeColour = Common6.HelperWpf.ToArgb(sol)
    Catch ex As Exception
    End Try

    For Each v4Child In v4Cat.Categories
      ' FirstOrDefault means that if several current children share a Reference, only the first
      ' one is updated.
      Dim v6Child = v6Cat.Categories.Where(Function(cat) cat.Reference = v4Child.Reference).FirstOrDefault
      If v6Child Is Nothing Then
        v6Child = New MyriadDatabaseCore6.News.Database.Category
        ' The child is attached while still empty; the recursive call below fills its Reference
        ' and other fields afterwards.
        v6Cat.AddCategory(v6Child)
      End If
      UpdateOrPopulateCategory(v4Child, v6Child)
    Next v4Child
  End Sub

  ''' <summary>
  ''' Pushes colours for the current theme into application resource keys that the windows look up
  ''' by name. The dark case sets every key from the Office2019 palette or fixed values, and also
  ''' changes the media item defaults. The light case sets only the dark-background pair, so all
  ''' other keys keep the values from the merged dictionaries. Startup calls it after SetTheme, so
  ''' Current.Theme already reflects the chosen mode.
  ''' </summary>
  Public Sub ChangeSkin()
    Select Case TelerikMethods.Current.Theme
      Case TelerikMethods.ThemeEnum.Dark
        Application.Current.Resources("MainWindowBackgroundDarkColor") = Telerik.Windows.Controls.Office2019Palette.Palette.MainBackgroundColor
        Application.Current.Resources("MainWindowBackgroundDarkBrush") = New SolidColorBrush(Telerik.Windows.Controls.Office2019Palette.Palette.MainBackgroundColor)

        Application.Current.Resources("MainWindowForegroundColor") = Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor
        Application.Current.Resources("MainWindowForegroundBrush") = New SolidColorBrush(Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)

        ' One colour and one brush are shared by the tab background, the selected tab header and
        ' the focus brush, so those three always match.
        Dim tabBackgroundColor = Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor
        Dim tabBackgroundBrush = New SolidColorBrush(tabBackgroundColor)
        Application.Current.Resources("MainWindowTabBackgroundColor") = tabBackgroundColor
        Application.Current.Resources("MainWindowTabBackgroundBrush") = tabBackgroundBrush

        Dim tabForegroundColor = Colors.White
        Application.Current.Resources("MainWindowTabForegroundColor") = tabForegroundColor
        Application.Current.Resources("MainWindowTabForegroundBrush") = New SolidColorBrush(tabForegroundColor)

        Application.Current.Resources("TabStripHeaderSelectedColor") = tabBackgroundColor
        Application.Current.Resources("TabStripHeaderSelectedBrush") = tabBackgroundBrush
        Application.Current.Resources("TabStripHeaderFocusBrush") = tabBackgroundBrush

        ' Opaque (alpha 255) fixed colour for the tab strip header.
        Dim tsBackgroundColor = System.Windows.Media.Color.FromArgb(255, 32, 32, 32)
        Dim tsBackgroundBrush = New SolidColorBrush(tsBackgroundColor)
        Application.Current.Resources("TabStripHeaderColor") = tsBackgroundColor
        Application.Current.Resources("TabStripHeaderBrush") = tsBackgroundBrush

        Dim tabTextColor = System.Windows.Media.Color.FromArgb(255, 255, 255, 255)
        Application.Current.Resources("TabStripTextColor") = tabTextColor
        Application.Current.Resources("TabStripTextBrush") = New SolidColorBrush(tabTextColor)

        Dim tsKeyboardBrush = New SolidColorBrush(Telerik.Windows.Controls.Office2019Palette.Palette.AccentBackgroundColor)
        Application.Current.Resources("TabStripKeyboardFocusBrush") = tsKeyboardBrush

        MyriadMediaEngineCore6.MediaItem.DefaultBackColor = Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor
        MyriadMediaEngineCore6.MediaItem.DefaultTextColor = Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor
      Case TelerikMethods.ThemeEnum.Light
        Dim darkThemeColor = System.Windows.Media.Color.FromArgb(255, 64, 64, 64)
        Application.Current.Resources("MainWindowBackgroundDarkColor") = darkThemeColor
        Application.Current.Resources("MainWindowBackgroundDarkBrush") = New SolidColorBrush(darkThemeColor)
    End Select
  End Sub

#Region "End Task Handling"

  ''' <summary>
  ''' Attached to UnhandledException and ProcessExit, which can be raised off the UI thread, so the
  ''' disposal is posted to the dispatcher. The TryCast and null-conditional calls make it do
  ''' nothing when there is no MainWindow or no tray icon.
  ''' </summary>
  Private Sub DisposeTrayIcon(ByVal sender As Object, ByVal e As EventArgs)
    Dispatcher.BeginInvoke(Sub()
                             TryCast(MainWindow, MainWindow)?.SystemTrayIcon?.Dispose()
                           End Sub)
  End Sub

#End Region

#End Region

  ''' <summary>
  ''' Writes the step to the debug log and then shows it on the splash screen; MainSplash must still
  ''' be set.
  ''' </summary>
  Friend Sub SetMainSplashAction(ByVal action As String)
    Dim msg = $"Action: '{action}'"
    ___BRDebug.Append(msg, DebugMode.Visible)
    MainSplash.SetCurrentAction(action)
  End Sub

#Region "Autoupdate"

  ''' <summary>
  ''' Records a metric before the updater exits the program to install an update.
  ''' </summary>
  Private Sub SparkleHandler_PreparingToExit(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SparkleHandler.PreparingToExit
    AppMetrics.TrackEvent("ExitForAutomaticUpdate")
  End Sub

  Private Async Function SparkleHandler_PreparingToExitAsync(sender As Object, e As System.ComponentModel.CancelEventArgs) As Task Handles SparkleHandler.PreparingToExitAsync
    AppMetrics.TrackEvent("ExitForAutomaticUpdate")
    ' Gives the async handler an Await; the function completes at once.
    Await Task.CompletedTask
  End Function

  ''' <summary>
  ''' ExitInProgress is set before the Shutdown below, so that Application_Exit, raised by it,
  ''' returns without repeating the shutdown work. Errors from closing are swallowed so that
  ''' Shutdown is always reached.
  ''' </summary>
  Private Async Function SparkleHandler_CloseApplicationAsync() As Task Handles SparkleHandler.CloseApplicationAsync
    ' The updater shows its UI off the main thread, so closing the window is marshalled to the
    ' dispatcher before the shared shutdown work runs.
    Try
      DispatchService.Invoke(Sub() MainWindow.Close())
      Await ShutdownApplicationAsync()
    Catch ex As Exception
    End Try
    ExitInProgress = True
    Await Dispatcher.InvokeAsync(Sub() Shutdown())
  End Function

  ''' <summary>
  ''' Builds the auto-updater and can be called again, because any previous instance is disposed
  ''' first. Downloads are checked against the DSA public key file named in the checker. Updater
  ''' state is kept in the registry through SparkleBRRegistryConfiguration. Any error is reported
  ''' without stopping the program, which then runs on with SparkleHandler left Nothing or only
  ''' partly configured.
  ''' </summary>
  Friend Sub SetupUpdateHandler()
    If (SparkleHandler IsNot Nothing) Then
      SparkleHandler.Dispose()
      SparkleHandler = Nothing
    End If

    ' Path of the running executable, used only to pull its icon for the updater windows.
    Dim appExePath As String = Reflection.Assembly.GetEntryAssembly.ManifestModule.FullyQualifiedName
    Dim appCastUrl As String = NEWSCAPTURE6_UPDATE_FEED_LOCATION

    Try
      SparkleHandler = New NetSparkleUpdater.SparkleUpdater(appCastUrl,
                                                               New NetSparkleUpdater.SignatureVerifiers.DSAChecker(NetSparkleUpdater.Enums.SecurityMode.OnlyVerifySoftwareDownloads, Nothing, "NetSparkle_DSA.pub")) With {
        .Configuration = New SparkleBRRegistryConfiguration(Nothing)
      }

      'https://github.com/NetSparkleUpdater/NetSparkle/wiki/Optional-p0-Adding-an-icon-to-the-application
      Using icon = System.Drawing.Icon.ExtractAssociatedIcon(appExePath)
        ' The icon is converted to an image source inside the Using block, before the icon is
        ' disposed.
        Dim factory = New NetSparkleUpdater.UI.WPF.UIFactory(NetSparkleUpdater.UI.WPF.IconUtilities.ToImageSource(icon))

        ' In dark mode every updater window is passed to SetWindowColors after it is created, so
        ' it matches the main theme.
        If (GaldeLio.Common6.UI.TelerikMethods.Current.IsDarkTheme) Then
          factory.ProcessWindowAfterInit = AddressOf MyriadMediaEngineCore6.UI.MediaEngCoreUIShared.SetWindowColors
        End If

        SparkleHandler.UIFactory = factory
      End Using

      ' Because updater UI runs off the main thread, SparkleHandler_CloseApplicationAsync has to
      ' marshal its window and shutdown calls back to the dispatcher.
      SparkleHandler.ShowsUIOnMainThread = False
      ' Forces TLS 1.2 for updater web requests.
      SparkleHandler.SecurityProtocolType = Net.SecurityProtocolType.Tls12
    Catch ex As Exception
      ___BRDebug.ReportError($"checking the Updates server for any updates for {My.Application.Info.ProductName}", ex, False)
    End Try
  End Sub

#End Region

#Region "Declarations"

  ''' <summary>
  ''' Builds a new AssemblyInfo for the executing assembly on every read; startup uses it for the
  ''' console title, the splash screen and the application-loaded log entry.
  ''' </summary>
  Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
    <DebuggerHidden()>
    Get
      Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
    End Get
  End Property

  ''' <summary>
  ''' The numbers follow the Windows console control event codes, so 3 and 4 are left out.
  ''' </summary>
  Public Enum CtrlTypes
    CtrlC = 0
    CtrlBreak = 1
    UserClose = 2
    Logoff = 5
    SystemShutdown = 6
  End Enum

  Const NEWS_CAPTURE5_APPCENTER_APPID = "APPCENTER_APP_ID_V5"
  Const NEWS_CAPTURE5_APPINSIGHTS_ID = "APPINSIGHTS_ID_V5"

  Const NEWS_CAPTURE6_APPCENTER_APPID = "APPCENTER_APP_ID"
  ''' <summary>
  ''' Connection string passed to AppMetrics.InitializeApplication at startup.
  ''' </summary>
  Const NEWS_CAPTURE6_APPINSIGHTS_CONNSTR = "InstrumentationKey=APPINSIGHTS_INSTRUMENTATION_KEY;IngestionEndpoint=https://uksouth-1.in.applicationinsights.azure.com/;LiveEndpoint=https://uksouth.livediagnostics.monitor.azure.com/"
  Const NEWS_CAPTURE6_DAEMON_APPCENTER_APPID = "DAEMON_APPCENTER_APP_ID"
  Const NEWS_CAPTURE6_DAEMON_APPINSIGHTS_CONNSTR = "InstrumentationKey=DAEMON_APPINSIGHTS_INSTRUMENTATION_KEY;IngestionEndpoint=https://uksouth-1.in.applicationinsights.azure.com/;LiveEndpoint=https://uksouth.livediagnostics.monitor.azure.com/"

  ''' <summary>
  ''' Application name and product number passed to ProductInfo when the directory database is
  ''' created.
  ''' </summary>
  Const MYRIADNEWSCAPTURE_DIRECTORY_APPNAME = "Myriad News Capture v6"

  Const MYRIADNEWSCAPTURE_PRODUCT_ID = 10125

  ''' <summary>
  ''' Filled in StartApplicationAsync and passed to the capture engine's constructor; it carries the
  ''' log path, profile name, databases and settings that the engine depends on.
  ''' </summary>
  Public Property Context As NewsCaptureContext

  ''' <summary>
  ''' Assigned only after the directory database opens successfully; the import methods copy its
  ''' CurrentUser into the version-4 database.
  ''' </summary>
  Public WithEvents DirectoryDatabase As Directory6.DirectoryDatabase

  ''' <summary>
  ''' Read by StartApplicationAsync only when _IsAzureStation is True, and always copied into
  ''' Context.
  ''' </summary>
  Friend AzureSettings As AzureMethods.AzureStorage.AzureSettings

  Friend _IsAzureStation As Boolean

  ''' <summary>
  ''' Constructed with the instance but only initialised partway through Application_Startup, with
  ''' the connection string above.
  ''' </summary>
  Public AppMetrics As Common6.Metrics = New Common6.Metrics(Me, False)

  ''' <summary>
  ''' Set from a /silent switch anywhere in the command line; it is passed to loaders and checks so
  ''' that they report problems without dialogs.
  ''' </summary>
  Public CmdLineSilent As Boolean = False

  Public SuppressApplicationMessageBoxes As Boolean = False

  Public Property SharedSettings As SharedSettings

  Public LoggingBasePath As String

  Public Property NewsDatabase As MyriadNewsDatabaseCore6.Database.NewsDatabase

  ''' <summary>
  ''' Application_Startup sets this to False before showing the splash screen. Each selection dialog
  ''' clears TopMost on the splash while it is open, then restores this value.
  ''' </summary>
  Public SplashIsTopMost As Boolean = True

  Dim _myriadDatabase As MyriadDatabase
  Dim _mryiadDatabaseName As String
  Dim _newsDatabaseName As String

  ''' <summary>
  ''' When True, Application_Exit returns without running the shutdown work.
  ''' </summary>
  Private _IsShutdown As Boolean

  ''' <summary>
  ''' Replaced in StartApplicationAsync by an instance loaded for the chosen profile; the default
  ''' instance holds values only until then.
  ''' </summary>
  Public Property CaptureSettings As CaptureSettings = New CaptureSettings

  ''' <summary>
  ''' The CaptureEngine controls the capture,overnight trimming and archiving of stories on a particular database.
  ''' </summary>
  ''' <remarks></remarks>
  Friend Property CaptureEngine As NewsCaptureEngine
    Set(value As NewsCaptureEngine)
      ' The field changes only when the new value differs from the current one by Equals;
      ' assigning Nothing always stores Nothing.
      If _CaptureEngine Is Nothing OrElse Not _CaptureEngine.Equals(value) Then
        _CaptureEngine = value
      End If
    End Set
    Get
      Return _CaptureEngine
    End Get
  End Property
  Private _CaptureEngine As NewsCaptureEngine

  ''' <summary>
  ''' Becomes True when shutdown begins; ShutdownApplicationAsync and Application_Exit both test it
  ''' so the shutdown work runs once.
  ''' </summary>
  Public Property ExitInProgress As Boolean
    Get
      Return _ExitInProgress
    End Get
    Friend Set(value As Boolean)
      If Not _ExitInProgress.Equals(value) Then
        _ExitInProgress = value
      End If
    End Set
  End Property
  Private _ExitInProgress As Boolean
  ''' <summary>
  ''' Nothing until the first statistics send finishes. The timer handler treats Nothing as the
  ''' first run, and the stopwatch measures time since the last send ended.
  ''' </summary>
  Private _TimeSinceLastStatisticsStopwatch As Stopwatch
  ''' <summary>
  ''' UTC date of the last debug-file cleanup; DateTime.MinValue means no cleanup has run in this
  ''' process.
  ''' </summary>
  Private _LastDebugCleanupDateUtc As Date

#End Region

#Region "Application entry"

#Region "App Startup"

  ''' <summary>
  ''' Loads the shared settings profile. When the result is not Loaded but is at or below
  ''' LoadedDefaults, the settings window opens with the same object. If the user cancels, the
  ''' method returns Cancel; if the user confirms, the result is treated as Loaded. Results above
  ''' LoadedDefaults are returned unchanged, and in that case SharedSettings is not assigned.
  ''' </summary>
  Private Function ReadSharedSettings(ByVal profileName As String) As LoadSettingsResultEnum
    SetMainSplashAction("Loading shared settings...")
    Dim ss = New SharedSettings

    ' In silent mode the loader reports nothing.
    Dim ssReadResult = ss.LoadProfile(profileName, False, If(CmdLineSilent, LoadProfileReportingLevelFlags.None, LoadProfileReportingLevelFlags.All))

    If ssReadResult <> LoadSettingsResultEnum.Loaded AndAlso ssReadResult <= LoadSettingsResultEnum.LoadedDefaults Then
      ' we may not want to show this for things like remote desktops etc.

      Dim csVSS = New CaptureSettings

      csVSS.LoadProfile(ss?.ProfileName, False)
      ' The window edits ss and csVSS in place; a False dialog result turns the whole startup into
      ' a cancel.
      If (Not New NewsCaptureSettingsWindow(ss, csVSS, Nothing).ShowDialog()) Then
        Dim tmpStr = "failed to SharedSettings.LoadProfile"
        ___BRDebug.ExitMethod(tmpStr)
        Return LoadSettingsResultEnum.Cancel
      End If
      ssReadResult = LoadSettingsResultEnum.Loaded ' hopefully :)
    End If

    ' Only a Loaded result makes the new settings visible to the rest of the program.
    If (ssReadResult = LoadSettingsResultEnum.Loaded) Then
      SharedSettings = ss
    End If
    Return ssReadResult
  End Function

  ''' <summary>
  ''' Picks the profile name. A /Profile value on the command line wins. Otherwise the name is
  ''' Profile1 when multiple profiles are disabled, or the user chooses in a dialog that starts on
  ''' the last profile used. Returns Nothing if the dialog is cancelled, and the caller treats that
  ''' as a user cancel.
  ''' </summary>
  Private Function ChooseProfile() As String
    SetMainSplashAction("Selecting profile...")

    ' Reads the value given after /Profile= from the raw command line; an empty result means no
    ' switch was given.
    Dim profileName As String = GetStringSection2(Environment.CommandLine, "/Profile", "=", False, " ", True)

    If profileName = "" Then
      If Not Profiles.IsMultiProfilesEnabled Then
        profileName = "Profile1"
      Else
        Dim vParams = New SelectProfileParams With {
        .SelectedProfileName = My.Settings.LastProfile
      }
        ' Takes the splash screen out of topmost so that it cannot cover the dialog.
        MainSplash.TopMost = False

        profileName = SelectProfileWindow.Show(MainSplash.Dialog, ProfileDescription.LocationTypeFlags.NewsCapture6, "Select profile", vParams)

        If (profileName = "") Then
          Dim tmpStr = "No profile selected"
          ___BRDebug.ExitMethod(tmpStr)
          Return Nothing
        End If
        ' The name used is the one the dialog wrote into vParams; the returned string only decides
        ' whether the user cancelled.
        profileName = vParams.SelectedProfileName
        MainSplash.TopMost = SplashIsTopMost
      End If
    End If

    Return profileName
  End Function

#Region "Timer"

  ''' <summary>
  ''' One-shot timer (AutoReset False) that the Elapsed handler restarts at its end, so ticks never
  ''' overlap; Elapsed runs on a thread-pool thread.
  ''' </summary>
  Private WithEvents _AppTimer As System.Timers.Timer

  Private ReadOnly STATS_INTERVAL As TimeSpan = TimeSpan.FromHours(1)

  ''' <summary>
  ''' Stops a second statistics send from starting while one is still awaiting the database.
  ''' </summary>
  Private _SendStatsInProgress As Boolean = False

  ''' <summary>
  ''' The first tick sends statistics with reason firstRun. Later ticks send with reason periodic
  ''' once more than an hour has passed since the previous send finished. With 30-second ticks, the
  ''' first report goes out about 30 seconds after startup, and the next on the first tick after an
  ''' hour has elapsed.
  ''' </summary>
  Private Sub _AppTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _AppTimer.Elapsed
    Dim firstRun = _TimeSinceLastStatisticsStopwatch Is Nothing
    If (_TimeSinceLastStatisticsStopwatch Is Nothing OrElse _TimeSinceLastStatisticsStopwatch.Elapsed > STATS_INTERVAL) Then
      Dim sharedProps = New Dictionary(Of String, String)
      If firstRun Then
        sharedProps.Add("reason", "firstRun")
      Else
        sharedProps.Add("reason", "periodic")
      End If

      ' Fire-and-forget Async Sub; the tick goes on as soon as the send reaches its first Await.
      SendApplicationMetricsStatisticsAsync(sharedProps)
    End If

    ' Cleanup is due when debugging is enabled and either no cleanup has run yet or the UTC date
    ' has moved past the stored one. For example, if the program starts at 14:03 UTC, the first
    ' cleanup runs on the 14:09 tick. After that, the date test fails for the rest of that UTC
    ' day.
    If (___BRDebug.DebugEnabled And (_LastDebugCleanupDateUtc = DateTime.MinValue Or Date.UtcNow.Date > _LastDebugCleanupDateUtc)) Then
      ' every day, a few minutes past midnight UTC we clean up the debug files
      If (Date.UtcNow.Minute > 8) Then
        _LastDebugCleanupDateUtc = Date.UtcNow.Date
        ___BRDebug.CleanupAsync()
      End If
    End If

    ' Rearms the one-shot timer; if anything above throws first, the timer stays stopped and no
    ' further ticks happen.
    _AppTimer.Start()
  End Sub

#End Region

#End Region


#Region "Tidying up Processes"

  ''' <summary>
  ''' Registry configuration for the updater that stores its state under the shared current-user key
  ''' of the capture settings, in an AutoUpdate subkey.
  ''' </summary>
  Private Class SparkleBRRegistryConfiguration
    Inherits NetSparkleUpdater.Configurations.RegistryConfiguration
    Public Sub New(referenceAssembly As String)
      MyBase.New(New NetSparkleUpdater.AssemblyAccessors.AssemblyReflectionAccessor(referenceAssembly))
    End Sub

    Public Overrides Function BuildRegistryPath() As String
      Return MyriadNewsDatabaseCore6.Capture.CaptureSettings.SharedHkcuRegistryKey & "\AutoUpdate"
    End Function
  End Class

  ''' <summary>
  ''' Shuts down once. The capture engine is stopped before the news database is closed, so the
  ''' engine finishes with the database before it closes. The window closes, then the web API is
  ''' disposed, the news database and HTTP controller instance are closed, the WPF application is
  ''' shut down, user settings are saved, and the timer is disposed last.
  ''' </summary>
  Friend Async Function ShutdownApplicationAsync() As Task
    ___BRDebug.EnterMethod2(DebugMode.Visible, "")

    ' A second caller, such as Application_Exit after the updater path, returns here without
    ' repeating any step.
    If ExitInProgress Then
      ___BRDebug.ExitMethod2(DebugMode.Visible, "Exit already in progress")
      Return
    End If
    ExitInProgress = True
    If (CaptureEngine IsNot Nothing) Then
      Await CaptureEngine.ShutdownAsync()
      CaptureEngine = Nothing
    End If

    ' Resetting this flag makes the next minimised start show the tray balloon again.
    My.Settings.ShowTrayPopup = True
    Try
      MainWindow?.Close()
    Catch ex As Exception
    End Try
    _WebApi?.Dispose()
    _WebApi = Nothing
    NewsDatabase?.CloseDatabase()
    MyriadDatabaseCore6.HttpController.CloseInstance()

    ' this may possibly raise an onFirstChanceFromException from MS code.
    My.Application.Shutdown()

    Try
      ' A failed settings save is ignored so that shutdown still finishes.
      My.Settings.Save()
    Catch ex As Exception

    End Try
    ' Disposing stops further ticks, but a tick already in progress can still be running.
    _AppTimer?.Dispose()

    Await Task.CompletedTask
  End Function

#End Region

#Region "Web API"

  ''' <summary>
  ''' Host of the self-hosted web API; Nothing when starting failed or after shutdown.
  ''' </summary>
  Private _WebApi As IDisposable

  ''' <summary>
  ''' Serves the web API that StartupWebApp configures (status, start and stop of sources) on the
  ''' port of the capture settings, until the program shuts down. A failure is logged and the
  ''' program runs on without it.
  ''' </summary>
  Private Sub StartWebApi()
    Try
      ' The + host binds every host name on the configured port. This goes through the Windows
      ' HTTP listener, which can refuse the address without a URL reservation or administrator
      ' rights, and that failure lands in the Catch below.
      _WebApi = Microsoft.Owin.Hosting.WebApp.Start(Of Capture.StartupWebApp)($"http://+:{CaptureSettings.WebApiPort}/")
    Catch ex As Exception
      ___BRDebug.ReportError($"starting the web API on port {CaptureSettings.WebApiPort}", ex, True)
    End Try
  End Sub

#End Region

#Region "App Management - daily purge etc"

  ''' <summary>
  ''' Copies stories from a version-4 database into the current one and returns how many were
  ''' written. The run resumes from the SEImportedUpUntilUtc database setting, reads stories in
  ''' pages of 1000 ordered by creation date, and skips any story whose Guid already exists here.
  ''' Each page advances the saved setting. A progress window with a Cancel button stays open until
  ''' the run ends.
  ''' </summary>
  Friend Async Function ImportStoriesFromNewsSEAsync(ByVal database4Name As String) As Task(Of IntegerResult)
    ___BRDebug.EnterMethod2(DebugMode.Visible, "")
    Dim newsDatabase4 = New MyriadNewsDatabase4(SharedSettings.FileLocations)
    newsDatabase4.CurrentUser = DirectoryDatabase.CurrentUser
    newsDatabase4.MyriadDatabase = NewsDatabase.MyriadDatabase

    Dim openResult = Await newsDatabase4.OpenDatabaseAsync(database4Name, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, MyriadDatabaseCore6.News.Enums.NewsApplicationTypeEnum.Capture, useEventLog:=False)
    If Not openResult?.IsSuccess Then
      ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to open News SE database")
      Return New IntegerResult(openResult)
    End If

    Dim lastRunDateUtc = Date.MinValue
    Dim lastRunUtcStr = My.Application.NewsDatabase.Setting("SEImportedUpUntilUtc")
    Dim parsedDate As Date
    ' The setting is written with the "o" format, so a UTC value ends in Z. TryParse turns that
    ' into a local-kind date, and ToUniversalTime converts it back. A value with no zone is taken
    ' as UTC.
    If Not String.IsNullOrWhiteSpace(lastRunUtcStr) AndAlso Date.TryParse(lastRunUtcStr, parsedDate) Then
      If (parsedDate.Kind = DateTimeKind.Unspecified) Then
        lastRunDateUtc = DateTime.SpecifyKind(parsedDate, DateTimeKind.Utc)
      Else
        lastRunDateUtc = parsedDate.ToUniversalTime
      End If
    End If

    Dim storyCount As IntegerResult
    If lastRunDateUtc > Date.MinValue Then
      ' The one-hour overlap re-checks stories near the saved boundary; stories already imported
      ' are skipped by the Guid check below.
      storyCount = Await newsDatabase4.ReadTotalNumberStoriesAsync(lastRunDateUtc.AddHours(-1))
    Else
      storyCount = Await newsDatabase4.ReadTotalNumberStoriesAsync()
    End If
    ' Any non-empty failure message counts as an error.
    If (storyCount.FailOrExceptionMessage > "") Then
      ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to read v4 story count")
      newsDatabase4.CloseDatabase()
      Return New IntegerResult(storyCount)
    End If

    Dim progInfo As ProgressClass = New ProgressClass("Importing stories from a News SE database")
    progInfo.ShowCancel = True

    Dim progWindow As ProgressBarWindow = New ProgressBarWindow(progInfo)
    progWindow.Owner = MainWindow

    HelperWpf.CenterOverElement(progWindow, MainWindow)
    progWindow.Show()
    Dim result = 0

    Dim numCheckedOrImported = 0

    Try
      My.Application.CaptureEngine.SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.GeneralApplication, $"Found {storyCount.Result} stories in News SE database to check/import.")
      Dim fromOffset As Integer = 0
      Do Until progInfo.Cancel
        ' StartDateUtc stays fixed for the whole run and only the offset moves. For example, 2500
        ' matching stories are read at offsets 0, 1000 and 2000 (500 stories); the page at 3000 is
        ' empty and ends the loop.
        Dim findStoriesParams As New SearchStoriesParams() With {.MaxResults = 1000, .ResultsStartOffset = fromOffset, .SortOrder = SortOrderEnum.CreatedDateUtcAsc}

        If (lastRunDateUtc > Date.MinValue) Then
          findStoriesParams.StartDateUtc = lastRunDateUtc.AddHours(-1)
        End If

        Dim searchResults = Await newsDatabase4.SearchStoriesAsync(findStoriesParams)
        If searchResults?.Result IsNot Nothing AndAlso searchResults.Result.Any Then
          My.Application.CaptureEngine.SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.GeneralApplication, $"Read {searchResults.Result.Count} stories to check if import needed.")

          Dim latestCreatedDateUtc = Date.MinValue

          For Each storyInfo In searchResults.Result
            numCheckedOrImported += 1
            ' Progress and cancel are checked on stories 1, 51, 101 and so on. For example, story
            ' 51 of 200 shows 25.5 percent.
            If (numCheckedOrImported Mod 50) = 1 Then
              progInfo.CurrentActionCaption = $"Checking/Importing {numCheckedOrImported} of {storyCount.Result}"
              progInfo.CurrentActionProgress = 100 * (numCheckedOrImported / storyCount.Result)
              If progInfo.Cancel Then Exit For
            End If

            Dim dbstoryInfo = Await My.Application.NewsDatabase.ReadStoryInfoAsync(storyInfo.Guid)
            ' A story counts as imported when a story with the same Guid exists here with a
            ' nonzero Reference.
            If dbstoryInfo IsNot Nothing AndAlso dbstoryInfo.Reference <> 0 Then
              ' Story has already been imported.
              Continue For
            End If

            Dim dbStory = (Await newsDatabase4.ReadStoryAsync(storyInfo.Reference))?.Result
            If dbStory Is Nothing Then
              Continue For
            End If

            ' Clearing Reference makes the write store the story as a new row in the current
            ' database instead of reusing the version-4 number.
            dbStory.Reference = 0
            Dim writeResult = Await NewsDatabase.WriteStoryAsync(dbStory, False)
            If (writeResult IsNot Nothing) Then
              If (writeResult.FailOrExceptionMessage > "") Then
                ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to write story to v6 database")
                ' A failed write ends the whole import; the Finally block still closes the
                ' progress window and the version-4 database, and pages saved earlier keep their
                ' progress.
                Return New IntegerResult(writeResult)
              End If
              My.Application.CaptureEngine.SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.GeneralApplication, $"Imported '{dbStory.Title}' ({dbStory.Reference})")
              result += 1
            End If
            ' Only stories that reach the write update this value; because the page is sorted by
            ' creation date, it ends as the newest such story in the page.
            latestCreatedDateUtc = dbStory.CreatedDateUtc
          Next
          If (latestCreatedDateUtc > Date.MinValue) Then
            ' Saved after every page, so a cancelled or failed run resumes near the point where it
            ' stopped.
            My.Application.NewsDatabase.Setting("SEImportedUpUntilUtc") = latestCreatedDateUtc.ToString("o")
          End If
        Else
          Exit Do
        End If

        ' Cancelling inside a page still advances the offset, but the Do Until test then ends the
        ' loop.
        fromOffset += 1000
      Loop

    Catch ex As Exception
      Dim errMsg = ___BRDebug.ReportError("importing stories from the News SE database", ex, True)
      Return New IntegerResult(errMsg, ex)
    Finally
      progWindow.Close()
      newsDatabase4.CloseDatabase()
    End Try

    newsDatabase4 = Nothing
    ___BRDebug.ExitMethod2(DebugMode.Visible, "")
    Return New IntegerResult(result)
  End Function

  ''' <summary>
  ''' Merges the version-4 story category tree into the current one. Top-level categories are
  ''' matched by Reference, and UpdateOrPopulateCategory then recurses through the children.
  ''' Categories found only in the current database are kept. The whole list is written back, and
  ''' the database settings are re-read so the in-memory category lists match the write.
  ''' </summary>
  Friend Async Function ImportStoryCategoriesFromNewsSEAsync(ByVal database4Name As String) As Task(Of BooleanResult)
    ___BRDebug.EnterMethod2(DebugMode.Visible, "")
    Dim newsDatabase4 = New MyriadNewsDatabase4(SharedSettings.FileLocations)
    newsDatabase4.CurrentUser = DirectoryDatabase.CurrentUser
    newsDatabase4.MyriadDatabase = NewsDatabase.MyriadDatabase

    Dim openResult = Await newsDatabase4.OpenDatabaseAsync(database4Name, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, MyriadDatabaseCore6.News.Enums.NewsApplicationTypeEnum.Capture, useEventLog:=False)
    If Not openResult?.IsSuccess Then
      ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to open News SE database")
      Return New BooleanResult(openResult)
    End If

    Try
      Dim dbStoryCategoriesResult = Await NewsDatabase.ReadStoryCategoriesAsync
      If dbStoryCategoriesResult.FailOrExceptionMessage > "" Then
        ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to read v6 story categories")
        Return New BooleanResult(dbStoryCategoriesResult)
      End If
      Dim dbStoryCategories = dbStoryCategoriesResult.Result

      Dim v4CatResults = Await newsDatabase4.ReadStoryCategoriesAsync
      If v4CatResults.FailOrExceptionMessage > "" Then
        ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to read News SE story categories")
        Return New BooleanResult(v4CatResults)
      End If
      Dim dbV4StoryCategories = v4CatResults.Result

      For Each dbV4Category In dbV4StoryCategories
        Dim dbCategory = dbStoryCategories.Where(Function(cat) cat.Reference = dbV4Category.Reference).FirstOrDefault
        If dbCategory Is Nothing Then
          dbCategory = New MyriadDatabaseCore6.News.Database.Category
          dbStoryCategories.Add(dbCategory)
        End If
        UpdateOrPopulateCategory(dbV4Category, dbCategory)
      Next dbV4Category

      Dim writeResult = Await NewsDatabase.WriteStoryCategoriesAsync(dbStoryCategories)
      If writeResult.IsSuccess Then
        My.Application.CaptureEngine.SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.GeneralApplication, "Written Story Categories to the News database")
        ' Reloads the settings, which include the category lists, so later readers see the merged
        ' tree.
        Await NewsDatabase.ReadDatabaseSettingsAsync
      Else
        ___BRDebug.ExitMethod2(DebugMode.Visible, "Failed to write")
        Return New BooleanResult(writeResult)
      End If
    Catch ex As Exception
      Dim errMsg = ___BRDebug.ReportError("importing story categories from the News SE database", ex, True)
      Return New BooleanResult(errMsg, ex)
    Finally
      ' Runs on every exit path after the open, including the early Returns.
      If (newsDatabase4 IsNot Nothing) Then
        newsDatabase4.CloseDatabase()
      End If
      newsDatabase4 = Nothing
    End Try

    ___BRDebug.ExitMethod2(DebugMode.Visible, "")

    Return BooleanResult.TrueResult
  End Function

  ''' <summary>
  ''' Sends up to three metric events. When the capture engine exists, source statistics and
  ''' database statistics are sent. App.Settings is always sent. The stopwatch is paused while
  ''' sending and restarted when done, so the hourly interval counts from the end of each send.
  ''' </summary>
  Private Async Sub SendApplicationMetricsStatisticsAsync(ByVal sharedProps As Dictionary(Of String, String))

    If _SendStatsInProgress Then Return
    _SendStatsInProgress = True

    If (_TimeSinceLastStatisticsStopwatch IsNot Nothing) Then
      _TimeSinceLastStatisticsStopwatch.Stop()
    End If

    If (CaptureEngine IsNot Nothing) Then
      Dim eventProps = New Dictionary(Of String, String)(sharedProps)
      Dim numericProps = New Dictionary(Of String, Double)

      numericProps.Add("TotalNumberSources", CaptureEngine.Sources.Count)

      Dim enabledSources = CaptureEngine.Sources.Where(Function(g) g.IsEnabled).ToList

      numericProps.Item("EnabledSourceCount") = enabledSources.Count

      ' Group keys are unique, so each Add gets a distinct name, for example
      ' TextConfigTypeCount.RssFeed with the number of enabled RSS sources.
      For Each sTypeCount In (From g In enabledSources
                              Group g By sType = g.Configuration.TextConfigurationType Into Group
                              Select sourceType = sType, sourceCount = Group.Count())
        numericProps.Add($"TextConfigTypeCount.{sTypeCount.sourceType}", sTypeCount.sourceCount)
      Next
      For Each sTypeCount In (From g In enabledSources
                              Group g By sType = g.Configuration.AudioConfigurationType Into Group
                              Select sourceType = sType, sourceCount = Group.Count())
        numericProps.Add($"AudioConfigTypeCount.{sTypeCount.sourceType}", sTypeCount.sourceCount)
      Next
      ' Sources whose text type is RssFeed are cast to TextSourceRss, and their feed lists are
      ' summed.
      Dim enabledRssSources = enabledSources.Where(Function(s) s.Configuration.TextConfigurationType = NewsSourceTextBase.TextSourceTypeEnum.RssFeed).Select(Function(s) CType(s.Configuration.TextConfiguration, TextSourceRss))
      Dim numRssFeeds = enabledRssSources.Select(Function(rss) rss.RssFeeds.Count).Sum
      numericProps.Add("RssFeedsCount", numRssFeeds)

      ' Interlocked.Exchange reads each counter and sets it to zero in one step, so each report
      ' covers only stories captured since the previous report. For example, counters of 12 and 3
      ' report 15 and leave both at 0. Counters on disabled sources are not reset.
      Dim sourceTotals = enabledSources.Select(Function(s) System.Threading.Interlocked.Exchange(s.CapturedStoryCount, 0)).Sum
      numericProps.Add("CapturedStoryCount", sourceTotals)

      Dim sourceAudioTotals = enabledSources.Select(Function(s) System.Threading.Interlocked.Exchange(s.CapturedAudioCount, 0)).Sum
      numericProps.Add("CapturedAudioCount", sourceAudioTotals)

      ' read enabled sources for local file based paths
      Dim filePathList = New List(Of String)
      For Each source As NewsSource In enabledSources
        Select Case source.Configuration.TextConfigurationType
          Case NewsSourceTextBase.TextSourceTypeEnum.Folder
            filePathList.Add(source.Configuration.BasePath)
        End Select
      Next
      If filePathList.Any Then
        Dim filePaths = New List(Of String)
        For Each filePath In filePathList
          Try
            Dim fileUrl As New Uri(filePath)
            filePaths.Add(fileUrl.AbsoluteUri.Substring(0, fileUrl.AbsoluteUri.Length - fileUrl.AbsolutePath.Length))
          Catch ex As Exception
            filePaths.Add(filePath)
          End Try
        Next
        ' Duplicate paths are reported once, joined with a vertical bar.
        eventProps("SourcePaths") = Join(filePaths.Distinct.ToArray, "|")
      End If

      AppMetrics.TrackEvent("Source.Statistics", eventProps, numericProps)

      eventProps = New Dictionary(Of String, String)(sharedProps)
      numericProps = New Dictionary(Of String, Double)

      Dim storyCountResult = Await NewsDatabase.ReadTotalNumberStoriesAsync
      ' StoryCount is left out when the database returns no result object.
      If storyCountResult IsNot Nothing Then
        numericProps.Add("StoryCount", CDbl(ToInvariantString(storyCountResult.Result)))
      End If
      eventProps.Add("CaptureImages", NewsDatabase.DatabaseSettings.AllowImages.ToString)
      If NewsDatabase.DatabaseSettings.RestrictMaxImages Then
        numericProps.Add("MaxImages", NewsDatabase.DatabaseSettings.MaxImages)
      End If
      Dim numCategories = 0
      For Each cat In NewsDatabase.DatabaseSettings.StoryCategories
        ' The same counter is passed for each top-level entry and reset to zero before the next
        ' list, so each metric covers one tree.
        NewsDatabase.GetCategoryDescendantCount(cat, numCategories)
      Next
      If (numCategories > 0) Then
        numericProps.Add("StoryCategoryCount", numCategories)
      End If
      numCategories = 0
      For Each cat In NewsDatabase.DatabaseSettings.BulletinCategories
        NewsDatabase.GetCategoryDescendantCount(cat, numCategories)
      Next
      If (numCategories > 0) Then
        numericProps.Add("BulletinCategoryCount", numCategories)
      End If
      numCategories = 0
      For Each cat In NewsDatabase.DatabaseSettings.Destinations
        NewsDatabase.GetCategoryDescendantCount(cat, numCategories)
      Next
      If (numCategories > 0) Then
        numericProps.Add("DestinationCount", numCategories)
      End If

      AppMetrics.TrackEvent("Database.Statistics", eventProps, numericProps)
    End If

    ' Sent even without a capture engine, so SharedSettings must already be loaded.
    Dim newsProperties = New Dictionary(Of String, String)(sharedProps)
    SharedSettings.FillMetricsStatistics(newsProperties)

    AppMetrics.TrackEvent("App.Settings", newsProperties, Nothing)

    If Me._TimeSinceLastStatisticsStopwatch Is Nothing Then
      Me._TimeSinceLastStatisticsStopwatch = Stopwatch.StartNew()
    Else
      Me._TimeSinceLastStatisticsStopwatch.Restart()
    End If
    _SendStatsInProgress = False
  End Sub

#End Region

#Region "Database management"

  ''' <summary>
  ''' Opens the main database that the news database points to. A stored name is used if that
  ''' database exists on the server; otherwise the user chooses one, and cancelling returns
  ''' NoDatabaseSelected. The chosen name is saved into the news database settings. The method then
  ''' registers this machine as a location and attaches the opened database to NewsDatabase. It must
  ''' run after OpenNewsDatabaseAsync, since it reads and writes NewsDatabase.
  ''' </summary>
  Private Async Function OpenMyriadDatabase() As Task(Of ExitCodesEnum)
    Dim myriadDatabaseName = ""

    If NewsDatabase.MyriadDatabaseName > "" Then
      SetMainSplashAction($"Checking database in Settings '{NewsDatabase.MyriadDatabaseName}' exists...")
      If Common6.Databases.CheckDatabaseExists(SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, NewsDatabase.MyriadDatabaseName, CmdLineSilent) Then
        myriadDatabaseName = NewsDatabase.MyriadDatabaseName
      End If
    End If

    If (myriadDatabaseName = "") Then
      MainSplash.TopMost = False
      SetMainSplashAction("Asking user to select Myriad database...")
      Dim params = New SelectDatabaseParams() With {.AllowEditing = True}

      myriadDatabaseName = SelectDatabaseWindow.Show(MainSplash.Dialog, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.MyriadDatabase, "Select Myriad Database", params)
      If (myriadDatabaseName = "") Then
        Dim tmpStr = "User didn't select a database"
        ___BRDebug.ExitMethod(tmpStr)
        Return ExitCodesEnum.NoDatabaseSelected
      End If
      MainSplash.TopMost = SplashIsTopMost
    End If

    NewsDatabase.MyriadDatabaseName = myriadDatabaseName

    Await NewsDatabase.SaveSettingsAsync()

    SetMainSplashAction($"Connecting to Myriad database '{myriadDatabaseName}'...")
    Dim myriadDb = New MyriadDatabaseCore6.MyriadDatabase(Nothing, SharedSettings.FileLocations, DirectoryDatabase)

    With myriadDb
      SetMainSplashAction($"Opening database '{myriadDatabaseName}'...")
      If Not (Await .OpenDatabaseAsync(myriadDatabaseName, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, New OpenDatabaseParams(True, CmdLineSilent))) Then
        Dim tmpStr = $"Failed to Open {NameOf(MyriadDatabaseCore6.MyriadDatabase)}"
        ___BRDebug.ExitMethod(tmpStr)
        Return ExitCodesEnum.LoadDatabaseFailure
      End If

      Dim machineName = MyriadDatabaseCore6.AzureMethods.AzureStorage.GetEffectiveMachineName()
      Dim defaultLocationName = MyriadDatabaseCore6.AzureMethods.AzureStorage.GetDefaultLocationName("NewsCapture")
      Dim softwareType = LocationInfo.SoftwareTypeEnum.NewsCapture

      If (String.IsNullOrWhiteSpace(defaultLocationName)) Then
        ' Fallback location name in the form "<software type description> on <machine>".
        defaultLocationName = $"{EnumDescription(softwareType)} on {machineName}"
      End If
      Dim registerParams = New RegisterLocationParams(machineName, softwareType, ___BRGeneral.GetApplicationInformationalVersion(True), defaultLocationName, SharedSettings.ProfileName)
      Dim locationResult = Await .RegisterLocationAsync(registerParams)

      If (locationResult IsNot Nothing) Then
        ' LocationId is stored only when registration returns a result object.
        SharedSettings.LocationId = locationResult.Result
        .LocationId = locationResult.Result
      End If

      ' A main database with no linked news database is linked to the one just opened, and the
      ' change is saved.
      If String.IsNullOrWhiteSpace(.DatabaseSettings.News.NewsDatabaseName) Then
        .DatabaseSettings.News.NewsDatabaseName = NewsDatabase.DatabaseName
        Await DbCoreShared.WriteDatabaseSettingsAsync(myriadDb, myriadDb.DatabaseSettings)
      End If
    End With

    NewsDatabase.MyriadDatabase = myriadDb

    Return ExitCodesEnum.NoError
  End Function

  ''' <summary>
  ''' Chooses the news database name in this order: the /Database= command-line value if it exists
  ''' on the server, then the InitialDatabase capture setting if it exists, then a dialog that
  ''' starts on the last database used. The choice is saved, a new NewsDatabase object is built and
  ''' opened, and the directory database is attached to it. DirectoryDatabase must already be
  ''' assigned.
  ''' </summary>
  Private Async Function OpenNewsDatabaseAsync() As Task(Of ExitCodesEnum)
    SetMainSplashAction("Checking for News database...")
    Dim dfs = SharedSettings.FileLocations
    ' load capture settings
    Dim _newsDatabaseName = ""

    Dim regDbase As String = GetStringSection2(Environment.CommandLine, "/Database", "=", False, " ", True)
    If regDbase > "" Then
      SetMainSplashAction($"Checking command line News database '{regDbase}' exists...")
      If Common6.Databases.CheckDatabaseExists(dfs.SqlConnectionSettings.ConnectionString, regDbase, CmdLineSilent) Then
        _newsDatabaseName = regDbase
      Else
        regDbase = ""
      End If
    End If

    If (_newsDatabaseName = "") AndAlso (CaptureSettings.InitialDatabase > "") Then
      SetMainSplashAction($"Checking News database in Settings '{dfs.SqlConnectionSettings.ServerNameInstance}' exists...")
      If Common6.Databases.CheckDatabaseExists(dfs.SqlConnectionSettings.ConnectionString, CaptureSettings.InitialDatabase, CmdLineSilent) Then
        _newsDatabaseName = CaptureSettings.InitialDatabase
      End If
    End If

    If (_newsDatabaseName = "") Then
      MainSplash.TopMost = False
      SetMainSplashAction("Asking user to select News database...")

      Dim dbParams = New SelectDatabaseParams With {
          .SelectedDatabase = My.Settings.LastDatabase,
          .AllowEditing = True
        }

      _newsDatabaseName = SelectDatabaseWindow.Show(MainSplash.Dialog, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.News, "Select News Database", dbParams)
      If (_newsDatabaseName = "") Then
        Dim tmpStr = "User didn't select a database"
        ___BRDebug.ExitMethod(tmpStr)
        Return ExitCodesEnum.NoDatabaseSelected
      End If
      MainSplash.TopMost = SplashIsTopMost
    End If
    ' The comparison ignores case, so a name that differs only in case, such as News and news,
    ' does not rewrite the profile.
    If String.IsNullOrWhiteSpace(CaptureSettings.InitialDatabase) OrElse Not CaptureSettings.InitialDatabase.Equals(_newsDatabaseName, StringComparison.InvariantCultureIgnoreCase) Then
      CaptureSettings.InitialDatabase = _newsDatabaseName
      CaptureSettings.SaveProfile()
    End If

    ' Not saved to disk here; user settings are saved during shutdown.
    My.Settings.LastDatabase = _newsDatabaseName

    SetMainSplashAction($"Connecting to News database '{_newsDatabaseName}'...")

    NewsDatabase = New MyriadNewsDatabaseCore6.Database.NewsDatabase(Nothing, SharedSettings.FileLocations)

    With NewsDatabase
      .SharedSettings = SharedSettings

      SetMainSplashAction($"Opening database '{_newsDatabaseName}'...")
      Dim openResult = Await .OpenDatabaseAsync(_newsDatabaseName, SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString, MyriadDatabaseCore6.News.Enums.NewsApplicationTypeEnum.Capture, CmdLineSilent)
      ' A missing result object and a False result are both treated as a failed open.
      If openResult Is Nothing OrElse Not openResult.Result Then
        Dim tmpStr = $"Failed to Open {NameOf(NewsDatabase)}"
        ___BRDebug.ExitMethod(tmpStr)
        Return ExitCodesEnum.LoadDatabaseFailure
      End If

      .DirectoryDatabase = My.Application.DirectoryDatabase
    End With
    dfs = Nothing

    Return ExitCodesEnum.NoError
  End Function

#End Region

#Region "Capture Engine - Application Management"
  ''' <summary>
  ''' Runs the startup sequence and returns the first failing exit code. The order is: profile, user
  ''' settings, local folder, shared settings, capture settings, optional Azure overrides, directory
  ''' database, news database, main database, then the capture context and engine. Each step reads
  ''' what the previous steps stored. The timer starts only after the engine has loaded its
  ''' settings.
  ''' </summary>
  Private Async Function StartApplicationAsync() As Task(Of ExitCodesEnum)
    Dim profileName = ChooseProfile()
    If String.IsNullOrWhiteSpace(profileName) Then
      Return ExitCodesEnum.UserCancelled
    End If

    ' Carries user settings forward from an earlier installed build once, then clears the flag.
    If My.Settings.UpgradeRequired Then
      My.Settings.Upgrade()
      My.Settings.UpgradeRequired = False
    End If

    My.Settings.LastProfile = profileName
    My.Settings.Save()
    Console.WriteLine($"Profile: {profileName}")

    Dim currSettingsResult As SharedSettings.LoadSettingsResultEnum

    ' Failing to create the profile's local files folder is treated as a user cancel.
    If Not SharedMethods.CreateDirectory(MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MediaEngCoreShared.MyriadVersionEnum.Version6), silentMode:=CmdLineSilent) Then
      Dim tmpStr As String = "No profile selected"
      ___BRDebug.ExitMethod(tmpStr)
      Return ExitCodesEnum.UserCancelled
    End If

    currSettingsResult = ReadSharedSettings(profileName)
    If (currSettingsResult <> LoadSettingsResultEnum.Loaded) Then
      ' A non-Loaded settings result is returned directly, so its enum value becomes the process
      ' exit code.
      Return currSettingsResult
    End If

    Dim capSettings As New CaptureSettings With {.ProfileName = profileName}

    ' A profile that does not load is saved with default values, so it exists on the next start.
    If Not capSettings.LoadProfile(profileName, CmdLineSilent) Then
      capSettings.SaveProfile()
    End If
    Me.CaptureSettings = capSettings

    Dim azSettings As AzureStorage.AzureSettings

    ' azure settings may fix shared settings and cap settings locations
    If _IsAzureStation Then
      ' On an Azure station, the station's shared settings replace the ones just loaded, and its
      ' database name becomes InitialDatabase, which OpenNewsDatabaseAsync tries before asking the
      ' user.
      azSettings = AzureSettings
      Console.Title = $"{Info.ProductName} v{Info.Version} - '{AzureStorage.StationName}'"
      If (azSettings.SharedSettings IsNot Nothing) Then
        azSettings.SharedSettings.ProfileName = profileName
        Me.SharedSettings = azSettings.SharedSettings
      End If
      CaptureSettings.InitialDatabase = azSettings.DatabasesLocationSettings.databaseName
      azSettings = Nothing
    End If
    SetMainSplashAction("Loading Security Directory...")

    Dim prodInfo = New ProductInfo("NoLicense", "NOPSQUID", MYRIADNEWSCAPTURE_DIRECTORY_APPNAME, MYRIADNEWSCAPTURE_PRODUCT_ID)
    Dim dirDatabase = New Directory6.DirectoryDatabase(prodInfo)

    With dirDatabase

      ' we will pick up the location from the config here. 
      .LoadProfile(profileName, True)
      ' The directory uses the shared-settings SQL connection, whatever connection the profile
      ' held.
      .SqlConnectionSettings = New SqlConnectionSettings(_SharedSettings.FileLocations.SqlConnectionSettings.ConnectionString)

      If (SharedSettings.FileLocations.UseCustomDirectoryName AndAlso SharedSettings.FileLocations.CustomDirectoryName > "") Then
        .DatabaseName = SharedSettings.FileLocations.CustomDirectoryName
      End If

      Try
        ' A False result and an exception both end startup with LoadDirectoryFailure.
        If Not (Await .OpenDefaultDatabaseAsync(True, CmdLineSilent)) Then
          ___BRDebug.ExitMethod2(DebugMode.Visible, "failed to open Directory Database")
          Return ExitCodesEnum.LoadDirectoryFailure
        End If
      Catch ex As Exception
        ___BRDebug.ReportError("Opening the Directory Database", ex, CmdLineSilent)
        ___BRDebug.ExitMethod2(DebugMode.Visible, "failed to open Directory Database")
        Return ExitCodesEnum.LoadDirectoryFailure
      End Try

    End With

    DirectoryDatabase = dirDatabase
    Await DirectoryDatabase.LogApplicationLoadedAsync(My.Application.Info, Not AzureStorage.IsConnected)

    Dim resultLoadDB = Await OpenNewsDatabaseAsync
    If (resultLoadDB <> ExitCodesEnum.NoError) Then
      Return resultLoadDB
    End If

    resultLoadDB = Await OpenMyriadDatabase()
    If (resultLoadDB <> ExitCodesEnum.NoError) Then
      Return resultLoadDB
    End If

    ' Now connect to services.

    LoggingBasePath = SharedSettings.FileLocations.GetLogPath(MyriadDatabaseCore6.SharedSettings.FileLocationsClass.LogPathTypeEnum.News6)

    ' Set up before the capture engine is created.
    NewsDbCoreShared.InitHtmlHelper()
    ' capture engine is dependent on shared settings, news database and shared logger.
    Context = New NewsCaptureContext
    Context.LoggingBasePath = LoggingBasePath
    Context.ProfileName = profileName
    Context.NewsDatabase = NewsDatabase
    Context.SharedSettings = SharedSettings
    Context.AzureSettings = AzureSettings

    ' Startup runs on the UI thread and returns to it after each Await, so CurrentDispatcher here
    ' is the UI dispatcher.
    CaptureEngine = New Capture.NewsCaptureEngine(Context)
    CaptureEngine.Settings = CaptureSettings
    CaptureEngine.Dispatcher = Dispatcher.CurrentDispatcher

    ' Logs go both to a local file and to the remoting service.
    CaptureEngine.SharedLogging.SetupLogging(LoggingBasePath, Nothing, AppLog.FileFlags.LocalFile Or AppLog.FileFlags.RemotingService, silentMode:=CmdLineSilent)

    ' Loads the engine's settings from the news database; Application_Startup calls StartupAsync
    ' only after this returns.
    Await CaptureEngine.LoadSettingsAsync(My.Application.NewsDatabase, False)

    ' First tick after 30 seconds; the Elapsed handler rearms the timer.
    _AppTimer = New Timers.Timer(30000) With {.AutoReset = False} '30 seconds
    _AppTimer.Start()

    Return ExitCodesEnum.NoError
  End Function


#End Region

#Region "App Startup/Shutdown"

  ''' <summary>
  ''' Startup handler. It reads the command-line switches, applies the theme, refuses a second
  ''' instance and checks disk space. It then sets library debug modes, initialises metrics, shows
  ''' the splash screen and runs StartApplicationAsync. After that it starts the engine and web API,
  ''' shows the main window, closes the splash screen, creates the updater and minimises to the tray
  ''' if configured.
  ''' </summary>
  Private Async Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
    ' Set Licensing for some assemblies
    Xceed.Wpf.Toolkit.Licenser.LicenseKey = "XCEED_LICENSE_KEY"

    ' Case-insensitive substring search over the whole command line.
    CmdLineSilent = (Environment.CommandLine.IndexOf("/silent", StringComparison.InvariantCultureIgnoreCase) >= 0)

    ___BRDebug.InitDebug(Environment.GetCommandLineArgs.ToList)

    ___BRDebug.EnterMethod()

    Dim needDarkMode = True

    ' The ask switches are tested first because /darkmode is also a substring of /darkmodeask.
    ' Without any switch, needDarkMode stays True and the dark theme is applied.
    If (Environment.CommandLine.IndexOf("/darkmodeask", StringComparison.InvariantCultureIgnoreCase) >= 0) Or Environment.CommandLine.IndexOf("/lightmodeask", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      If MessageBox.Show($"Do you want to run {My.Application.Info.ProductName} in Dark mode?", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
        needDarkMode = True
      Else
        needDarkMode = False
      End If
    ElseIf (Environment.CommandLine.IndexOf("/darkmode", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
      needDarkMode = True
    ElseIf (Environment.CommandLine.IndexOf("/lightmode", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
      needDarkMode = False
    End If
    If (needDarkMode) Then
      Common6.UI.TelerikMethods.SetTheme(Common6.UI.TelerikMethods.ThemeEnum.Dark, My.Application.Resources.MergedDictionaries)
    End If

    ChangeSkin()

    If ___BRGeneral.IsApplicationAlreadyRunning(False) Then
      ' Exit code 99 tells Application_Exit to skip the shutdown work, since nothing was started.
      Shutdown(99)
      Return
    End If

    ' 524288 * 1024 equals 536,870,912, which fits an Integer, and is then widened to Long.
    If Not CheckAvailableSystemDiskSpace(CType(524288 * 1024, Long), CmdLineSilent) Then
      Shutdown(ExitCodesEnum.InsufficientDiskSpace)
      Return
    End If

    Dim tmpStr = "Setting library debug modes"
    ___BRDebug.Append(tmpStr)

    Common6.CommonShared.SetDebugMode(___BRDebug.SharedConfig)
    MyriadMediaEngineCore6.MediaEngCoreShared.SetDebugMode(___BRDebug.SharedConfig)
    DbCoreShared.SetDebugMode(___BRDebug.SharedConfig)
    Directory6.DirectoryShared.SetDebugMode(___BRDebug.SharedConfig)
    NewsDbCoreShared.SetDebugMode(___BRDebug.SharedConfig)

    ' Metrics start before the splash screen, so startup failures after this point can be tracked.
    AppMetrics.InitializeApplication(New Common6.Metrics.InitMetricsParams(NEWS_CAPTURE6_APPINSIGHTS_CONNSTR), "News Capture")
    Common6.Metrics.SetRaygunUserId(My.Computer.Name)

    Dim splashInfo As Common6.UI.SplashScreen.SplashInfoClass = Common6.UI.SplashScreen.SplashInfoClass.GetFromVbAssembly(Info)
    splashInfo.ProductColorHigh = Colors.LightGreen
    splashInfo.ProductColorLow = Colors.ForestGreen

    splashInfo.ProductName = "News Capture"
    MainSplash = New Common6.UI.SplashScreen(splashInfo)
    SplashIsTopMost = False

    MainSplash.ShowMyriadSplash()
    MainSplash.TopMost = SplashIsTopMost
    ' Waits for the splash screen's fade-in to finish before the long startup work begins.
    MainSplash.Dialog.WaitForFadeInToComplete()

    Dim resultStart = Await StartApplicationAsync
    If (resultStart <> ExitCodesEnum.NoError) Then
      MainSplash.Close()
      ' The failing step's ExitCodesEnum value becomes the process exit code; Application_Exit
      ' then runs shutdown, which tolerates a missing engine and database.
      Shutdown(resultStart)
      Return
    End If

    ' The engine starts before the main window is created, so the window opens on a running
    ' engine.
    Await CaptureEngine.StartupAsync()
    StartWebApi()

    Dim mainWin = New MainWindow
    MainWindow = mainWin

    ' Makes sure the tray icon is disposed even when the process crashes or exits without closing
    ' the window.
    AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf DisposeTrayIcon
    AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf DisposeTrayIcon

    MainWindow.Show()
    With MainSplash
      .SetCurrentAction("Ready.")
      .LoadComplete()
    End With
    ' From here on the splash screen is gone, so SetMainSplashAction can no longer be used.
    MainSplash = Nothing

    My.Application.AppMetrics.ApplicationStartupFinished()

    SetupUpdateHandler()

    If CaptureSettings.MinimiseToSystemTray Then
      MainWindow.WindowState = WindowState.Minimized
      Dim trayMessage = "News Capture is running"
      ' The flag is cleared after the balloon shows and set again during shutdown. Every cleanly
      ' closed run therefore shows the balloon once, but a process that was killed shows none on
      ' the next start.
      If My.Settings.ShowTrayPopup Then
        Await Dispatcher.InvokeAsync(Sub()
                                       CType(My.Application.MainWindow, MainWindow).ShowBalloonTip(My.Application.Info.Title, trayMessage, Hardcodet.Wpf.TaskbarNotification.BalloonIcon.None)
                                     End Sub)
        My.Settings.ShowTrayPopup = False
        My.Settings.Save()
      End If
    End If

    ___BRDebug.ExitMethod()
  End Sub

#End Region

#Region "System Shutdown Handling"

  ''' <summary>
  ''' Runs the shutdown work when the application exits by any path other than exit code 99 or a
  ''' shutdown already under way.
  ''' </summary>
  Private Sub Application_Exit(ByVal sender As Object, ByVal e As ExitEventArgs) Handles Me.Exit
    ___BRDebug.EnterMethod2(DebugMode.Visible, $"Exit Code: {e.ApplicationExitCode}")
    ' this will be called with ExitCode = 99 if its already running if we shutdown(99)
    If _IsShutdown OrElse e.ApplicationExitCode = 99 Then Return
    If ExitInProgress Then Return
    ' The process ends when this handler returns, so the dispatcher runs here until the shutdown
    ' work, which awaits the capture engine, has finished.
    Dim frame As New DispatcherFrame()
    ' ContinueWith fires whether the shutdown completes or faults, so the pushed frame always
    ' ends.
    ShutdownApplicationAsync().ContinueWith(Sub(t) frame.Continue = False)
    Dispatcher.PushFrame(frame)
  End Sub

#End Region

#End Region

End Class

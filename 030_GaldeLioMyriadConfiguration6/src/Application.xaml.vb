Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' Interaction logic for Application.xaml
''' </summary>
Partial Public Class Application
    Inherits System.Windows.Application

    ''' <summary>
    ''' True when '/silent' appears anywhere in the command line, in any case. StartApplication
    ''' passes it on to directory creation and uses it to drop the profile-load reporting level to
    ''' 0.
    ''' </summary>
    Friend CmdLineSilent As Boolean = False
    ''' <summary>
    ''' Created with the application but only initialised later in Application_Startup, after the
    ''' single-instance check has passed.
    ''' </summary>
    Friend AppMetrics As New Metrics(Me, False)

    ''' <summary>
    ''' Chosen in StartApplication and read by the MainWindow constructor and title, so it must be
    ''' set before MainWindow is created.
    ''' </summary>
    Friend Property ProfileName As String
    ''' <summary>
    ''' Filled by StartApplication with the profile's shared settings. MainWindow loads its own
    ''' separate instance rather than using this one.
    ''' </summary>
    Friend Property SharedSettings As SharedSettings

    Private Const CONFIG_RAYGUN_APIKEY As String = "<RAYGUN-API-KEY>"

    ''' <summary>
    ''' The order of steps matters. Debug output is initialised before anything logs. A second
    ''' running instance exits with code 99 before metrics start. The main window is created only
    ''' after a profile has been chosen and loaded.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles MyBase.Startup
        Common6.UI.TelerikMethods.SetTheme(Common6.UI.TelerikMethods.ThemeEnum.Light, My.Application.Resources.MergedDictionaries)
        CmdLineSilent = (Environment.CommandLine.IndexOf("/silent", StringComparison.InvariantCultureIgnoreCase) >= 0)

        Xceed.Wpf.Toolkit.Licenser.LicenseKey = "<XCEED-LICENSE-KEY>"


        '---Set up a text file to cope with any errors
        Call InitDebug(Environment.GetCommandLineArgs.ToList)
        EnterMethod()

        Append("Setting library debug modes", DebugMode.Info, DebugIndent.None)
        ' Each referenced library is given the same SharedConfig so they all follow the
        ' application's debug settings.
        CommonShared.SetDebugMode(SharedConfig)
        Common6.UI.CommonUIShared.SetDebugMode(SharedConfig)
        Directory6.DirectoryShared.SetDebugMode(SharedConfig)
        MediaEngCoreUIShared.SetDebugMode(SharedConfig)
        DbCoreUIShared.SetDebugMode(SharedConfig)
        PlayoutCoreUIShared.SetDebugMode(SharedConfig)

        If IsApplicationAlreadyRunning(False) Then
            ' The code passed to Shutdown becomes the process exit code, and 99 marks the
            ' duplicate-instance case.
            Shutdown(99)
            Exit Sub
        End If

        Append("Initialising Statistics", DebugMode.Info, DebugIndent.None)
        Dim initParams As New Metrics.InitMetricsParams("InstrumentationKey=<APPLICATION-INSIGHTS-INSTRUMENTATION-KEY>;IngestionEndpoint=https://northeurope-2.in.applicationinsights.azure.com/;LiveEndpoint=https://northeurope.livediagnostics.monitor.azure.com/", CONFIG_RAYGUN_APIKEY, True)
        AppMetrics.InitializeApplication(initParams, "ConfigurationUtility")
        Metrics.SetRaygunUserId(My.Computer.Name)

        '---Start here
        Dim exitCode = StartApplication()
        ' Any result other than Success (0), such as ProfileNotSelected or CannotCreateDirectory,
        ' ends the application with that code, and no window is shown.
        If exitCode <> 0 Then
            Shutdown(exitCode)
            Exit Sub
        End If

        ' Created only after StartApplication has set ProfileName, which the MainWindow
        ' constructor reads to load its settings.
        Dim newMainWindow As New MainWindow()
        Me.MainWindow = newMainWindow
        Me.MainWindow.Show()

        ExitMethod()
    End Sub

    ''' <summary>
    ''' Resolves the profile in this order: '/Profile=name' on the command line, then 'Profile1'
    ''' when multiple profiles are off, otherwise the user's choice from a dialog that preselects
    ''' the last used profile. It then starts daily logging under the profile's local files
    ''' directory, remembers the profile, creates the profile directory and loads the shared
    ''' settings.
    ''' </summary>
    Private Function StartApplication() As ExitCodesEnum
        EnterMethod()

        '***** Select Profile *****
        Append("Selecting Profile", DebugMode.Info, DebugIndent.None)

        '---First check if it's specified on the command line:
        Dim selectedProfile As String = ModGeneral.GetStringSection2(Environment.CommandLine, "/Profile", "=", False, " ", True)
        ' An empty result means no /Profile switch was given.
        If selectedProfile = "" Then
            If Not Profiles.IsMultiProfilesEnabled Then
                selectedProfile = "Profile1"
            Else
                Dim profileParams As New SelectProfileParams With {
                    .SelectedProfileName = My.Settings.LastProfile
                }
                selectedProfile = SelectProfileWindow.Show(ProfileDescription.LocationTypeFlags.Both, Nothing, profileParams)
                ' An empty return from the dialog means the user chose nothing, for example by
                ' cancelling.
                If selectedProfile = "" Then
                    ExitMethod("No profile selected")
                    Return ExitCodesEnum.ProfileNotSelected
                Else
                    selectedProfile = profileParams.SelectedProfileName
                End If
            End If
        End If
        Me.ProfileName = selectedProfile

        '***** Initialise Logging *****
        MediaEngCoreShared.AppLog.SetupLogging(GetLocalFilesDirectory(selectedProfile) & "\Logs\MyriadConfiguration6", MyriadMediaEngineCore6.AppLog.FileFlags.Daily)
        MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.Application, "", String.Format(Localisation.My.Resources.GeneralResources.LoadedProfileValueText, selectedProfile))

        '***** Save the current Profile for the next time *****
        My.Settings.LastProfile = selectedProfile
        Try
            My.Settings.Save()
        Catch ex As Exception
            'Ignore an error - it only affects whether the last profile gets selected next time, which is not a big deal.
        End Try

        '***** Create the Profile Directory *****
        Dim DirectoryName As String = MediaEngCoreShared.GetMyriadLocalFilesDirectory(selectedProfile, MediaEngCoreShared.MyriadVersionEnum.Current)
        ' The profile directory must exist before continuing. If it cannot be created, the
        ' application exits with CannotCreateDirectory.
        If Not SharedMethods.CreateDirectory(DirectoryName, CmdLineSilent) Then
            ExitMethod(String.Format("Failed to create Profile directory '{0}'", DirectoryName))
            Return ExitCodesEnum.CannotCreateDirectory
        End If

        '***** Load the shared Profile settings *****
        SharedSettings = New SharedSettings
        ' With /silent the reporting level is 0, so no flags are set; otherwise all reporting
        ' levels are requested. Only ProblemsWithSettingsFile shows a warning here, and every
        ' outcome still returns Success.
        Select Case SharedSettings.LoadProfile(selectedProfile, False, If(CmdLineSilent, 0, SharedSettings.LoadProfileReportingLevelFlags.All))
            Case SharedSettings.LoadSettingsResultEnum.ProblemsWithSettingsFile
                MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.ThereIsAProblemWithYourSettingsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            Case SharedSettings.LoadSettingsResultEnum.CannotLoadSettings
            Case SharedSettings.LoadSettingsResultEnum.CannotReadSettings
        End Select

        ExitMethod("Success")
        Return ExitCodesEnum.Success
    End Function

    ''' <summary>
    ''' Runs when the application shuts down, including the early Shutdown calls in
    ''' Application_Startup. Settings are saved again here so LastProfile can persist even if the
    ''' earlier save failed.
    ''' </summary>
    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit
        MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.Application, "", Localisation.My.Resources.GeneralResources.ClosingText)

        '***** Save Settings *****
        Try
            My.Settings.Save()
        Catch ex As Exception
            'Ignore an error - it only affects whether the last profile gets selected next time, which is not a big deal.
        End Try

        '***** Close any open forms *****
        If Me.MainWindow IsNot Nothing Then Me.MainWindow.Close()

        '***** Tidy up *****
        MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.Application, "", Localisation.My.Resources.GeneralResources.ClosedFinalTidyupCompleteText)
    End Sub

End Class

' Runs the application's whole startup as an async Startup handler. It reads command-line switches
' for culture, theme, silent mode, cloud station, profile, layout and licence overrides, stops if
' another instance is running or disk space is short, and shows a splash screen while settings are
' loaded from cloud storage and a licence is checked. Each failed step shuts down with its own
' exit code, closing the splash on most paths. Shared state such as AllowedFeatures, ProfileName,
' _LicenseManager, LayoutManager and the main window list is filled in order, and later steps read
' what earlier ones set. After the main window is placed and shown, login, station opening, update
' handling, background licence checks and metrics follow.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.Common6
Imports GaldeLio.Directory6.Common6.Model
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadDatabaseCore6.LocationInfo
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadSchedule6.Layouts
Imports GaldeLio.MyriadSchedule6.SharedClcClient6
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.SmoothStream6
Imports NetSparkle.Enums
Imports GongSolutions.Wpf.DragDrop


Partial Public Class Application
	Inherits System.Windows.Application


#Region "Properties and variables"

#End Region

#Region "Methods and functions"

#Region "Startup, shutdown and unhandled exception"
	Private Async Sub Application_Startup(sender As Object, e As StartupEventArgs)
		Global.Xceed.Wpf.Toolkit.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"

		' The /culture value is applied before any prompt below is shown; an empty result leaves
		' the culture unchanged.
		Dim DefaultCultureString = GetStringSection2(Environment.CommandLine, "/culture", "=", False, " ", True)
		If DefaultCultureString > "" Then
			SetApplicationDefaultCulture(DefaultCultureString)
		End If

		Dim DarkMode = True
		' The ask switches win over the plain ones. Without them, /darkmode is tested before
		' /lightmode, and with neither switch dark mode stays the default.
		If Environment.CommandLine.IndexOf("/darkmodeask", StringComparison.InvariantCultureIgnoreCase) >= 0 Or Environment.CommandLine.IndexOf("/lightmodeask", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			If MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.RunMyriadInDarkModePromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
				DarkMode = True
			Else
				DarkMode = False
			End If
		Else
			If Environment.CommandLine.IndexOf("/darkmode", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
				DarkMode = True
			ElseIf Environment.CommandLine.IndexOf("/lightmode", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
				DarkMode = False
			End If
		End If

		' Only dark mode changes the theme; light mode keeps the resources as they are.
		If DarkMode Then
			Common6.UI.TelerikMethods.SetTheme(Common6.UI.TelerikMethods.ThemeEnum.Dark, My.Application.Resources.MergedDictionaries)
		End If

		Dim ThisIsBRStationID As String
		Dim StartupProfileName As String
		InitDebug(Environment.GetCommandLineArgs.ToList)
		EnterMethod()
		' CmdLineSilent is passed to the disk check, licence check and login prompt further down.
		CmdLineSilent = Environment.CommandLine.IndexOf("/silent", StringComparison.InvariantCultureIgnoreCase) >= 0

		Append("Setting library debug modes", indent:=DebugIndent.Indent)
		CommonShared.SetDebugMode(SharedConfig)
		CommonUIShared.SetDebugMode(SharedConfig)
		DirectoryUIMethods.SetDebugMode(SharedConfig)
		MediaEngCoreUIShared.SetDebugMode(SharedConfig)
		DbCoreUIShared.SetDebugMode(SharedConfig)
		PlayoutCoreUIShared.SetDebugMode(SharedConfig)
		PublisherCoreShared.SetDebugMode(SharedConfig)

		' Exit code 99 means another copy is running; 95 means less than 536870912 bytes (512 MiB)
		' of system disk space is free.
		If IsApplicationAlreadyRunning(False) Then
			Shutdown(99)
			Exit Sub
		End If
		If CheckAvailableSystemDiskSpace(536870912, CmdLineSilent) = False Then
			Shutdown(95)
			Exit Sub
		End If

		AppMetrics.InitializeApplication(New InitMetricsParams(
																	  "InstrumentationKey=00000000-0000-0000-0000-000000000000;IngestionEndpoint=https://northeurope-2.in.applicationinsights.azure.com/;LiveEndpoint=https://northeurope.livediagnostics.monitor.azure.com/",
																	  SCHEDULE6_RAYGUN_APIKEY,
																	  True),
																	  "Schedule")

		' The Raygun user id starts as the machine name and is refined later with licence details.
		SetRaygunUserId(My.Computer.Name)

		EventSubscriber = New GaldeLio.MyriadDatabaseCore6.EventSubscriber
		EventSubscriber.Subscribe(EventNotifier)

		Dim MainSplashInfo As Common6.UI.SplashScreen.SplashInfoClass = Common6.UI.SplashScreen.SplashInfoClass.GetFromVbAssembly(Info)
		MainSplashInfo.ProductColorLow = Color.FromRgb(45, 44, 82)
		MainSplashInfo.ProductColorHigh = Color.FromRgb(105, 105, 144)
		MainSplashInfo.ProduceHeadline = "Myriad 6"
		MainSplashInfo.ProductSubTitle = "Schedule"
		MainSplashInfo.ProductName = "Schedule"

		MainSplashInfo.UnderlayLogoImage = My.Application.FindResource("MyriadSchedule900Image")

		MainSplash = New Common6.UI.SplashScreen(MainSplashInfo)
		SplashIsTopMost = False
		MainSplash.ShowModernMyriadSplash()
		MainSplash.TopMost = SplashIsTopMost
		' Blocks until the splash has faded in before startup work continues.
		MainSplash.Dialog.WaitForFadeInToComplete()

		' If Upgrade throws, UpgradeRequired is never cleared, so the upgrade is tried again on
		' the next launch.
		If My.Settings.UpgradeRequired Then
			Try
				My.Settings.Upgrade()
				My.Settings.UpgradeRequired = False
				My.Settings.Save()
			Catch ex As Exception
			End Try
		End If

		ThisIsBRStationID = GetStringSection2(Environment.CommandLine, "/AzureStation", "=", False, " ", True)
		If Environment.CommandLine.IndexOf("/CloudDiagnostic", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			AzureStorage.CloudDiagnosticMode = True
			' In cloud diagnostic mode the station id is asked for; cancelling (result 0) or
			' leaving it blank ends with code 101.
			If GoodInputbox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.WhatIsGaldeLioBrandIdNumberIncludingPrefixQuestionText, ThisIsBRStationID, ThisIsBRStationID, "Information Request", Nothing) = 0 Then
				Me.Shutdown(101)
				Exit Sub
			End If

			If String.IsNullOrWhiteSpace(ThisIsBRStationID) Then
				MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.MustEnterAValidBRStationIDText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
				Me.Shutdown(101)
				Exit Sub
			End If
		End If

		If CmdLineSilent Then
			SuppressApplicationMessageBoxes = True
		End If

		MainSplash.SetCurrentAction(Localisation.My.Resources.GeneralResources.SelectingProfileEllipsisText)
		StartupProfileName = GetStringSection2(Environment.CommandLine, "/Profile", "=", False, " ", True)

		' Outside diagnostic mode the id comes only from /AzureStation and may be empty; a
		' rejected key ends with code 13.
		If AzureStorage.SetStationKey(ThisIsBRStationID) = False Then
			MessageBox.Show(MyriadDatabaseCore6.My.Resources.DatabaseResources.ModeNotSupportedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
			Shutdown(13)
			Exit Sub
		End If
		Dim StandardSettings As StringResult

		Try
			Try
				' A failure reading the station secret is swallowed, leaving StandardSettings as
				' Nothing, so the null-conditional check below falls back to the general secret.
				StandardSettings = Await AzureStorage.ReadStationSecretAsync("PlayoutSettings")
			Catch ex As Exception
				'Continue
			End Try

			' If neither secret holds text, no settings are deserialised and startup continues.
			If String.IsNullOrWhiteSpace(StandardSettings?.Result) Then StandardSettings = Await AzureStorage.ReadSecretAsync("PlayoutSettings")

			If Not String.IsNullOrWhiteSpace(StandardSettings?.Result) Then
				DesktopAppShared.DeserialiseSettings(StandardSettings.Result)
			End If
		Catch ex As Exception
			' Only the fallback read or deserialisation reaches this handler, ending with code 11.
			MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.FailedAzurePlayoutsettingsDoesNotContainValidDataColonText, ex.Message), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
			Me.Shutdown(11)
			Exit Sub
		End Try

		'Get profile to startup with
		If StartupProfileName = vbNullString Then
			' With single profiles the name is fixed to "Profile1". Otherwise a selector opens
			' with the last used profile preselected, and the splash drops its top-most state so
			' the dialog is not hidden.
			If Profiles.IsMultiProfilesEnabled = False Then
				StartupProfileName = "Profile1"
			Else
				Dim Params As New SelectProfileParams With {
					.SelectedProfileName = PlayoutSettingsCore.GetLastProfile(SoftwareTypeEnum.Schedule)
				}

				MainSplash.TopMost = False
				StartupProfileName = SelectProfileWindow.Show(MainSplash.Dialog, Common6.ProfileDescription.LocationTypeFlags.ProfileImageFull, Nothing, Params)
				' Cancelling the profile selector ends with code 1.
				If StartupProfileName = vbNullString Then
					ExitMethod("No profile selected")
					MainSplash.Close()
					Shutdown(1)
					Exit Sub
				End If
				MainSplash.TopMost = SplashIsTopMost
			End If
		End If

		ProfileName = StartupProfileName

		ProfileDescription = Profiles.ReadProfile(StartupProfileName)

		'Ensure local files directory exists
		If CreateDirectory(MediaEngCoreShared.GetMyriadLocalFilesDirectory(StartupProfileName, MediaEngCoreShared.MyriadVersionEnum.MyriadPlayout6), CmdLineSilent) = False Then
			ExitMethod("No profile selected")
			ExitMethod("No profile selected")
			MainSplash.Close()
			Shutdown(1)
			Exit Sub
		End If

		With AllowedFeatures
			' On-air control starts off and is turned on only by /LiteLicense below.
			.OnAirControl = False

			' /LicenseFree skips licence checking but turns logging off, so the log check further
			' down always ends this path with code 97.
			If Environment.CommandLine.IndexOf("/LicenseFree", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
				.LicenseFreeMode = True
				.Security = False
				.LogPlayout = False
				.LogEnabled = False
				.SegueEditor = False
				.MaximumNumberQae = 0
				SetRaygunUserId(My.Computer.Name & ":LicenseFree")
			Else
				MainSplash.SetCurrentAction(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.CheckingLicenseEllipsisText)
				Dim StartupLicenseManager = New Licensing6.LicenseManager(
				LIDETAILS,
				"MyriadPlayout5",
				True,
				True
				)
				StartupLicenseManager.RequestFeaturesDelegate = AddressOf RequestFeaturesCodeFeaturesHandler

				StartupLicenseManager.SuppressSupportExpiredWarningUntilUtc = PlayoutSettingsCore.SuppressSupportExpiredWarningUntilUtc

				' A licence that cannot be validated ends with code 97.
				If Await StartupLicenseManager.GetValidLicenseAsync(
				LICENSE_PRODUCTID,
				My.Application.Info.AssemblyName,
				False,
				CmdLineSilent
				) = False Then
					MainSplash.Close()
					Shutdown(97)
					Exit Sub
				End If

				If String.IsNullOrEmpty(StartupLicenseManager.FeaturesCode) = False Then
					' A non-empty features code grants one Qae by default. Its first character
					' picks the licence type, with "S" treated like "A" and any other letter
					' giving Unlicensed.
					.MaximumNumberQae = 1

					Select Case Left(StartupLicenseManager.FeaturesCode, 1)
						Case "F"
							.LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Full
						Case "A"
							.LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Admin
						Case "L"
							.LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Lite
						Case "S"
							.LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Admin
						Case Else
							.LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Unlicensed
					End Select

					If Environment.CommandLine.IndexOf("/AdminLicense", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse Environment.CommandLine.IndexOf("/ScheduleLicense", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
						' These switches can only lower the type, comparing by the enum's numeric
						' order.
						If .LicenseType > AllowedFeaturesClass.LicenseTypeEnum.Admin Then .LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Admin
					End If
					If Environment.CommandLine.IndexOf("/LiteLicense", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
						If .LicenseType > AllowedFeaturesClass.LicenseTypeEnum.Lite Then .LicenseType = AllowedFeaturesClass.LicenseTypeEnum.Lite
					End If

					Select Case .LicenseType
						Case AllowedFeaturesClass.LicenseTypeEnum.Full
							' Only a Full licence reads counts from the comma-separated code. For
							' "F,qcount=4,scount=2" it sets MaximumNumberQae to 4 and
							' MaximumNumberSplits to 2. Substring(7) skips the seven-character
							' prefix, and an unparsable count becomes 0 because TryParse writes 0
							' on failure.
							Dim myFeatureCodeArray() As String = StartupLicenseManager.FeaturesCode.Split(","c)
							For Each myFeatureCodeItem As String In myFeatureCodeArray
								If myFeatureCodeItem.StartsWith("qcount=", StringComparison.InvariantCultureIgnoreCase) Then
									Int32.TryParse(myFeatureCodeItem.Substring(7), .MaximumNumberQae)
								ElseIf myFeatureCodeItem.StartsWith("scount=", StringComparison.InvariantCultureIgnoreCase) Then
									Int32.TryParse(myFeatureCodeItem.Substring(7), .MaximumNumberSplits)
								End If
							Next
						Case AllowedFeaturesClass.LicenseTypeEnum.Admin
							.LogPlayout = False
						Case AllowedFeaturesClass.LicenseTypeEnum.Lite
							.LogEnabled = False
							.LogPlayout = False
							.SegueEditor = False
						' Unlicensed turns logging off, so it is stopped by the log check below.
						Case Else
							.LogEnabled = False
							.LogPlayout = False
							.SegueEditor = False
							.SmartInfo = True
					End Select

				End If

				' Kept so background authentication can be started once startup is done.
				_LicenseManager = StartupLicenseManager

				If StartupLicenseManager.IsEvaluationLicense Then
					SetRaygunUserId(My.Computer.Name & ":IsEvaluationLicense")
				Else
					SetRaygunUserId(String.Concat(My.Computer.Name, ":", StartupLicenseManager.PSQUID, ":", StartupLicenseManager.LicenseName))
				End If
			End If

			' These switches apply whatever the features code says. /LiteLicense also turns
			' logging off, so it too ends at the log check with code 97.
			If Environment.CommandLine.IndexOf("/LiteLicense", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
				.LogEnabled = False
				.LogPlayout = False
				.SegueEditor = False
				.OnAirControl = True
			End If
			If Environment.CommandLine.IndexOf("/AdminLicense", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
				.LogPlayout = False
				.OnAirControl = False
			End If

			' The application cannot run without log features; this is the last exit before the
			' main windows are built.
			If .LogEnabled = False Then
				MessageBox.Show(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.LicenseDoesNotIncludeLogFeaturesRequiredToUseMyriadScheduleText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
				ExitMethod2(DebugMode.Error, "Log features not enabled")
				MainSplash.Close()
				Shutdown(97)
				Exit Sub
			End If

		End With

		' A zero result lets startup continue, and any non-zero code is passed to Shutdown as the
		' exit code.
		Dim result As ExitCodesEnum = Await StartApplicationAsync()
		If result Then
			MainSplash.Close()
			Shutdown(result)
			Exit Sub
		End If

		'***Create layout manager
		LayoutManager = New LayoutManager(Application.Current.Dispatcher, Nothing, If(ScheduleSettings.Startup.UseFirstScreen, ScheduleSettings.Startup.FirstScreen, 1), If(ScheduleSettings.Startup.UseNumberOfScreens, ScheduleSettings.Startup.NumberOfScreens, 99), MyriadDatabase, "MyriadSchedule")
		With LayoutManager
			' /layout names a layout that overrides the usual choice.
			.ForceLayoutName = GetStringSection2(Environment.CommandLine, "/layout", "=", False, " ", True)

			'***Create main window
			Dim SingleWindow = New MainWindow With {
			.MyriadDatabase = MyriadDatabase
		}
			' Screens are numbered from 1, ordered left to right and then top to bottom on ties. A
			' FirstScreenNumber larger than the number of attached screens uses the last screen in
			' the list.
			Dim SortedScreens = Forms.Screen.AllScreens.OrderBy(Function(w) w.Bounds.Left).ThenBy(Function(w) w.Bounds.Top).ToList
			Dim DisplayScreen = SortedScreens(Math.Min(.FirstScreenNumber, SortedScreens.Count) - 1).WorkingArea

			' The window is first sized to the chosen screen's working area in Normal state, so
			' the later maximise happens on that screen.
			SingleWindow.WindowState = WindowState.Normal
			SingleWindow.Left = DisplayScreen.Left
			SingleWindow.Top = DisplayScreen.Top
			SingleWindow.Width = DisplayScreen.Width
			SingleWindow.Height = DisplayScreen.Height

			' Every entry in AllMainWindows is set up, shown and maximised below; this window is
			' also both MainWindow and MainPlayoutWindow.
			AllMainWindows.Add(SingleWindow)
			MainWindow = SingleWindow
			MainPlayoutWindow = SingleWindow

		End With

		_AllMainWindows.ForEach(Sub(w) w.SetupWindow())
		' A one-shot 30-second timer, because AutoReset is off.
		_AppTimer = New Timers.Timer(30000)
		_AppTimer.AutoReset = False
		_AppTimer.Start()

		For Index = 0 To _AllMainWindows.Count - 1
			With CType(_AllMainWindows(Index), Window)
				.Show()
				.WindowState = WindowState.Maximized
			End With
		Next

		' A failure to focus the window is ignored so startup can carry on.
		Try
			MainPlayoutWindow.Focus()
		Catch ex As Exception

		End Try

		DesktopAppShared.InitialiseApplicationWideKeyHandler()

		' Just before leaving startup, deal with MainSplash
		With MainSplash
			.SetCurrentAction(Localisation.My.Resources.GeneralResources.ReadyFullStopText)
			.LoadComplete()
			.Close()
		End With
		' The splash reference is cleared once it is closed.
		MainSplash = Nothing

		' A station must be opened only when the login prompt returns True; refusing it ends with
		' code 43 and marks an exit in progress.
		If Await PromptForLoginAsync(LoginReasonEnum.Startup, Nothing, CmdLineSilent) Then
			If Await PromptOpenSingleStationAsync(LoginReasonEnum.Startup, CmdLineSilent) = False Then
				My.Application.ExitInProgress = True
				Shutdown(43)
				Exit Sub
			End If
		End If

		Await SetupUpdateHandlerAsync()

		' Started only after login, the station prompt and update setup have finished.
		_LicenseManager.StartBackgroundAuthentication()

		AppMetrics.ApplicationStartupFinished()

		' Application-loaded logging happens only when a directory database exists.
		If DirectoryDatabase IsNot Nothing Then
			Await DirectoryDatabase.LogApplicationLoadedAsync(My.Application.Info, True)
		End If

		ScriptingHelper2.CacheScriptObjectTypes(IO.Path.Combine(SharedSettings.FileLocations.Data, "commands_types.txt"))
		' IsStarting is cleared only after every startup step above has run.
		IsStarting = False
		Dim editMediaIdStr = GetArgStringSection(Environment.GetCommandLineArgs, "/editmediaid")
		' Val gives 0 for text that is not a number and reads leading digits, so "12abc" opens
		' item 12 read-only while an empty or non-numeric value opens nothing.
		If Val(editMediaIdStr) > 0 Then
			Await DesktopAppShared.EditMediaItemAsync(Me.MainWindow, CInt(Val(editMediaIdStr)), Nothing, EditMediaTypeEnum.ReadOnly, 0)
		End If
		ExitMethod()
	End Sub

#End Region

#End Region

End Class

' Runs whenever the setup wizard leaves a page, in two stages. Going forward, it first validates
' the current page: it asks questions, creates the data folder, installs or tests the database
' engine, checks the station name and tests a chosen Music1 file, setting args.Cancel to keep the
' user on the page. Only if nothing cancelled does the second stage set args.DestinationPage from
' the setup type, licence state, selected database and station enabler info. Going back skips
' validation and only picks the previous page. IsBusy is raised around slow checks and cleared
' between the two stages.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Microsoft.Win32

Partial Friend Class SetupWizard
	Inherits Window

	''' <summary>
	''' Handles leaving the current page, using args.IsForward for the direction. The result is
	''' carried back in args: Cancel keeps the wizard on the current page, and DestinationPage names
	''' the page to show next.
	''' </summary>
	Private Async Function OnLeavingPageAsync(args As WizardNavigationArgs) As Task
		If args.IsForward Then
			Select Case CurrentPage.PageType
				Case SetupWizardPageEnum.ChooseSetupStyle
					' Asks only while metrics are off. Cancel keeps the user here, Yes turns
					' metrics on, and No moves on with metrics still off.
					If Not IsMetricsEnabled Then
						Select Case MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.EnablingUsToCollectAnonymousUsageInfoQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
							Case MessageBoxResult.Cancel
								args.Cancel = True
							Case MessageBoxResult.Yes
								IsMetricsEnabled = True
						End Select
					End If
				Case SetupWizardPageEnum.ImportFromMyriad4
					' Asks for confirmation only when file locations are to be imported, with No
					' as the default answer. Because the If sits directly in this Case, Exit
					' Select leaves the whole page Select, so answering No also skips the settings
					' import below.
					If ImportFileLocations Then
						If MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.AreYouSureYouWantToImportMyriadV4sFileLocationsQuestionText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
							args.Cancel = True
							Exit Select
						End If
					End If
					Using wc = New WaitCursor
						' The page may be left only if the settings import reports success.
						args.Cancel = Not DoImportSettings()
					End Using
				Case SetupWizardPageEnum.DatabaseSaveLocation
					' With a manual location the typed DataLocation must not be blank; otherwise a
					' drive must have been picked. Either way DataLocation is the folder created
					' below.
					If QuickSetupUseManualLocation Then
						If String.IsNullOrWhiteSpace(DataLocation) Then
							MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.YouMustEnterTheFileLocationToStoreYourMyriadFilesInText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
							args.Cancel = True
							Exit Select
						End If
					Else
						If SelectedLocalDrive Is Nothing Then
							MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.YouMustChooseWhichDriveToStoreYourMyriadFilesOnText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
							args.Cancel = True
							Exit Select
						End If
					End If
					If Not CreateDirectory(DataLocation, False) Then
						args.Cancel = True
						Exit Select
					End If
					' Only the LocalDB option installs or tests an engine first; every database
					' type then runs DoDatabaseChecksAsync.
					Select Case QuickSetupDatabaseType
						Case QuickSetupDatabaseTypeEnum.InstallLocalDB
							IsBusy = True
							' The progress object is shown in its own window owned by and centred
							' over the wizard, so the user can follow the engine check.
							_Progress = New Common6.ProgressClass
							With _Progress
								.MultiLineCaption = MyriadDatabaseCore6.My.Resources.SetupWizardResources.MyriadDatabaseStorageText
								.MultiLine = True
								.ShowSuccess = True
								.AddAction(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CheckingForMicrosoftLocalDBEngineText)
							End With
							Dim pbw As New Common6.UI.ProgressBarWindow(_Progress) With {.Owner = Me}
							CenterOverElement(pbw, Me)
							pbw.Show()
							Try
								'Check if SQL LocalDB is installed, and doesn't provide an error with the inbuilt version - othwerwise install it
								Dim SqlLocalDbInstalled As Boolean = False
								' A 64-bit Windows uses the MSSQLLocalDB instance and a 32-bit one
								' uses the v11.0 instance. The connection settings chosen here are
								' the ones the test and the later checks use.
								If Environment.Is64BitOperatingSystem Then
									SQLConnectionSettings = New Common6.SqlConnectionSettings With {.ServerNameInstance = "(LocalDb)\MSSQLLocalDB"}
								Else
									SQLConnectionSettings = New Common6.SqlConnectionSettings With {.ServerNameInstance = "(LocalDb)\v11.0"}
								End If
								' Reports progress on the checking action added above, the last in
								' the list; a failed test is taken to mean LocalDB is missing.
								SqlLocalDbInstalled = Await TestDBConnectionWithProgressAsync(_Progress.Actions.LastOrDefault, 0.5, True)
								_Progress.CurrentActionProgress = 100
								' Marks the checking action as succeeded or failed so the
								' multi-line window shows the outcome before any install begins.
								_Progress.CurrentActionSuccess = IIf(SqlLocalDbInstalled, ProgressItem.SuccessEnum.Success, ProgressItem.SuccessEnum.Failed)
								If Not SqlLocalDbInstalled Then
									' If the install fails, the page is kept. Exit Select leaves
									' only the database-type Select, and Finally still closes the
									' progress window.
									If Not Await InstallLocalDbAsync() Then
										args.Cancel = True
										Exit Select
									End If
								End If
								' The window is closed before the database checks so it is not
								' left open while they run. Finally repeats this, but the IsNot
								' Nothing test stops a second Close.
								_Progress = Nothing
								If pbw IsNot Nothing Then
									pbw.Close()
									pbw = Nothing
								End If
								Dim DatabaseChecksOk = Await DoDatabaseChecksAsync()
								args.Cancel = Not DatabaseChecksOk
							Catch ex As Exception
								' Any exception from the test, install or checks is reported under
								' the LocalDB install message, and the user stays on the page.
								ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.DownloadingAndInstallingMicrosoftLocalDBErrorText, ex, False)
								args.Cancel = True
							Finally
								_Progress = Nothing
								If pbw IsNot Nothing Then
									pbw.Close()
									pbw = Nothing
								End If
							End Try
						Case Else
							IsBusy = True
							Try
								Dim DatabaseChecksOk = Await DoDatabaseChecksAsync()
								args.Cancel = Not DatabaseChecksOk
							Catch ex As Exception
								ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CarryingOutChecksOnTheDatabaseConfigurationErrorText, ex, False)
								args.Cancel = True
							End Try
					End Select

				Case SetupWizardPageEnum.DataLocation
					' The Custom and Import setups choose their folder here. It must not be blank;
					' it is then created and the same database checks run.
					If String.IsNullOrWhiteSpace(DataLocation) Then
						MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.YouMustChooseTheFileLocationForYourMyriadDataFilesText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
						args.Cancel = True
						Exit Select
					End If
					IsBusy = True
					Try
						If Not CreateDirectory(DataLocation, False) Then
							args.Cancel = True
							Exit Select
						End If
						IsBusy = True
						Dim DatabaseChecksOk = Await DoDatabaseChecksAsync()
						args.Cancel = Not DatabaseChecksOk
					Catch ex As Exception
						ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CheckingTheFileAndDatabaseLocationsErrorText, ex, False)
						args.Cancel = True
					End Try

				Case SetupWizardPageEnum.EnterNewStationToBeCreated
					If String.IsNullOrWhiteSpace(StationDatabaseName) Then
						MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.MustEnterANameForYourStationDatabaseText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
						args.Cancel = True
						Exit Select
					Else
						' The name is sanitised and its spaces removed before use, so an entry
						' that reduces to "Directory SQL" becomes "DirectorySQL" and hits the
						' reserved-name test, which ignores case.
						Dim TmpStationDatabaseName As String = SanitiseFilename(StationDatabaseName, "").Replace(" ", "").Trim
						If TmpStationDatabaseName.Equals("DirectorySQL", StringComparison.InvariantCultureIgnoreCase) Then
							MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.SetupWizardResources.CannotUseNameValueAsItIsReservedText, StationDatabaseName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
							args.Cancel = True
							Exit Select
						ElseIf String.IsNullOrWhiteSpace(TmpStationDatabaseName) Then
							MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.MustEnterSomeValidLettersForYourStationNameText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
							args.Cancel = True
							Exit Select
						Else
							IsBusy = True
							' Opening a connection to a database of this name is used as an
							' existence test: a non-Nothing connection means the name is taken, so
							' the user must change it.
							Using SqlConnection = Await SQLConnectionSettings.GetDatabaseConnectionAsync(TmpStationDatabaseName, True)
								If SqlConnection IsNot Nothing Then
									MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.SetupWizardResources.AlreadyADatabaseCalledValueNeedToAlterStationNameText, TmpStationDatabaseName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
									args.Cancel = True
								End If
							End Using
						End If
					End If

				Case SetupWizardPageEnum.StationExportSettings
					' If no export setting is chosen, it defaults to the first one of the
					' MyriadDatabaseStation type; this can still be Nothing when no such entry is
					' available.
					If SelectedStationExportSettings Is Nothing Then SelectedStationExportSettings = AvailableStationExportSettings.FirstOrDefault(Function(settings) settings.ExportType = StationExportTypeEnum.MyriadDatabaseStation)
					' Only an empty folder is rejected here; a folder of whitespace passes this
					' test.
					If String.IsNullOrEmpty(StationExportFolder) Then
						MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.YouMustEnterFolderToExportYourScheduledLogfilesToText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
						args.Cancel = True
					End If

				Case SetupWizardPageEnum.CategorisationSource
					Select Case CategorisationSource
						Case SetupWizardCategorisationSourceEnum.Music1Database
							Dim dlg As New OpenFileDialog With {.Title = "Select the Music1 (.m1) database file to import from", .Filter = "Music1 files (*.m1)|*.m1", .CheckFileExists = True, .CheckPathExists = True, .Multiselect = False}
							' Closing the file dialog without choosing a file keeps the user on
							' the page.
							If Not dlg.ShowDialog(Me) Then
								args.Cancel = True
								Exit Select
							End If
							' The categories are read only as a test and then discarded. The file
							' name is stored only when the read succeeds, and Finally cleans up
							' the database object on both paths.
							Dim music1Db As New MyriadDatabaseCore6.Music1Database(True) With {.OriginalDatabaseFile = dlg.FileName}
							'Test reading categories from the Music1 database
							Try
								Dim music1Categories = Await music1Db.ReadCategoriesAsync(Nothing)
								_Music1DatabaseFilename = dlg.FileName
							Catch ex As Exception
								ReportError(MyriadDatabaseCore6.My.Resources.SetupWizardResources.TestReadingInformationFromM1DatabsaeText, ex, False, False)
								args.Cancel = True
								' Returns at once, so the routing stage below never runs. Finally
								' still cleans up the Music1 object.
								Exit Function
							Finally
								music1Db.Cleanup()
								music1Db = Nothing
							End Try
						Case SetupWizardCategorisationSourceEnum.IxdeLinDatabase
							If Not Await BrowseForIxdeLinDatabaseAsync() Then
								args.Cancel = True
							End If
					End Select

			End Select
			IsBusy = False

			' If any check above cancelled, no destination page is set.
			If args.Cancel Then Exit Function

			Select Case CurrentPage.PageType
				Case SetupWizardPageEnum.Welcome
					' Without a licence the user is sent to the payment page before choosing a
					' setup style.
					args.DestinationPage = If(HasLicense, SetupWizardPageEnum.ChooseSetupStyle, SetupWizardPageEnum.PaymentForLicense)
				Case SetupWizardPageEnum.ChooseSetupStyle
					Select Case SetupType
						Case SetupWizardSetupTypeEnum.ImportFromMyriad4
							args.DestinationPage = SetupWizardPageEnum.ImportFromMyriad4
						Case SetupWizardSetupTypeEnum.Quick
							args.DestinationPage = SetupWizardPageEnum.DatabaseSaveLocation
						Case SetupWizardSetupTypeEnum.Custom
							args.DestinationPage = SetupWizardPageEnum.DataLocation
					End Select
				Case SetupWizardPageEnum.ImportFromMyriad4
					args.DestinationPage = SetupWizardPageEnum.DataLocation
				Case SetupWizardPageEnum.DatabaseSaveLocation
					' When an existing database is already selected the user goes to confirm it;
					' otherwise a new station is named.
					args.DestinationPage = If(SelectedDatabase Is Nothing, SetupWizardPageEnum.EnterNewStationToBeCreated, SetupWizardPageEnum.ChooseExistingDatabase)
				Case SetupWizardPageEnum.DataLocation
					args.DestinationPage = If(SelectedDatabase Is Nothing, SetupWizardPageEnum.EnterNewStationToBeCreated, SetupWizardPageEnum.ChooseExistingDatabase)
				Case SetupWizardPageEnum.ChooseExistingDatabase
					If HasLicense Then
						' A new database goes on to further setup with a licence, but must be
						' named without one; an existing database goes straight to the finish
						' page.
						args.DestinationPage = If(IsNewDatabase, SetupWizardPageEnum.AdditionalSetup, SetupWizardPageEnum.DatabaseFinishedExitSetup)
					Else
						args.DestinationPage = If(IsNewDatabase, SetupWizardPageEnum.EnterNewStationToBeCreated, SetupWizardPageEnum.DatabaseFinishedExitSetup)
					End If
				Case SetupWizardPageEnum.EnterNewStationToBeCreated
					args.DestinationPage = SetupWizardPageEnum.CreatingNewStation
				Case SetupWizardPageEnum.PaymentForLicense
					' In Myriad Schedule, moving on from the payment page needs an authenticated
					' licence; without one the user stays and is prompted to make contact.
					If IsCurrentAppMyriadSchedule AndAlso Not LicenseManager.HasAuthenticatedLicense Then
						args.Cancel = True
						PromptToContact()
					Else
						args.DestinationPage = SetupWizardPageEnum.ChooseSetupStyle
					End If
				Case SetupWizardPageEnum.AdditionalSetup
					If IsCurrentAppMyriadSchedule Then
						' Myriad Schedule needs the station enabler info before further setup;
						' without it the user stays and is prompted to make contact.
						If _StationEnablerCodeInfo Is Nothing Then
							args.Cancel = True
							PromptToContact()
						Else
							' The third-party scheduling question is shown only when both database
							' modes are available; otherwise the user goes straight to export
							' settings.
							args.DestinationPage = If(_StationEnablerCodeInfo.MyriadDatabaseModeThirdPartyAvailable AndAlso _StationEnablerCodeInfo.MyriadDatabaseModeMyriadAvailable, SetupWizardPageEnum.ScheduleWithThirdParty, SetupWizardPageEnum.StationExportSettings)
						End If
					Else
						args.DestinationPage = SetupWizardPageEnum.CategorisationSource
					End If
				Case SetupWizardPageEnum.ScheduleWithThirdParty
					If IsNewDatabase Then
						' For an existing database the scheduling answer ends setup. For a new
						' one, scheduling with Myriad Playout leads to categorisation, and any
						' other answer leads to export settings.
						args.DestinationPage = If(ScheduleWithMyriadPlayout, SetupWizardPageEnum.CategorisationSource, SetupWizardPageEnum.StationExportSettings)
					Else
						args.DestinationPage = SetupWizardPageEnum.DatabaseFinishedExitSetup
					End If
				Case SetupWizardPageEnum.StationExportSettings
					args.DestinationPage = SetupWizardPageEnum.CategorisationSource
				Case SetupWizardPageEnum.CategorisationSource
					args.DestinationPage = SetupWizardPageEnum.NotificationsHelp
				Case SetupWizardPageEnum.NotificationsHelp
					args.DestinationPage = SetupWizardPageEnum.DatabaseFinishedExitSetup
				Case SetupWizardPageEnum.DatabaseFinishedExitSetup
					IsBusy = True
					Using wc = New WaitCursor
						' Writes the final options. A True result leads to the registration page
						' for the current app, and a False result keeps the wizard on the finish
						' page.
						Dim UseWsus = Await WriteFinalOptionsAsync(args)
						If UseWsus Then
							If IsCurrentAppMyriadSchedule Then
								args.DestinationPage = SetupWizardPageEnum.RegisterWithWsus
							Else
								args.DestinationPage = SetupWizardPageEnum.RegisterWithAws
							End If
						Else
							args.Cancel = True
						End If
					End Using
					IsBusy = False

			End Select
		Else	'Backwards
			' Going back never validates; each page returns to the one that would have led to it
			' for the current setup type and selections.
			Select Case CurrentPage.PageType
				Case SetupWizardPageEnum.ChooseSetupStyle
					args.DestinationPage = SetupWizardPageEnum.PaymentForLicense
				Case SetupWizardPageEnum.ImportFromMyriad4
					args.DestinationPage = SetupWizardPageEnum.ChooseSetupStyle
				Case SetupWizardPageEnum.DatabaseSaveLocation
					args.DestinationPage = SetupWizardPageEnum.ChooseSetupStyle
				Case SetupWizardPageEnum.DataLocation
					args.DestinationPage = If(SetupType = SetupWizardSetupTypeEnum.ImportFromMyriad4, SetupWizardPageEnum.ImportFromMyriad4, SetupWizardPageEnum.ChooseSetupStyle)
				Case SetupWizardPageEnum.ChooseExistingDatabase
					Select Case SetupType
						Case SetupWizardSetupTypeEnum.ImportFromMyriad4
							args.DestinationPage = SetupWizardPageEnum.DataLocation
						Case SetupWizardSetupTypeEnum.Custom
							args.DestinationPage = SetupWizardPageEnum.DataLocation
						Case SetupWizardSetupTypeEnum.Quick
							args.DestinationPage = SetupWizardPageEnum.DatabaseSaveLocation
					End Select
				Case SetupWizardPageEnum.EnterNewStationToBeCreated
					' Returns along the same path the forward move took: the existing-database
					' page if one is selected, or else the location page for the chosen setup
					' type.
					args.DestinationPage = If(SelectedDatabase Is Nothing, If(SetupType = SetupWizardSetupTypeEnum.Quick, SetupWizardPageEnum.DatabaseSaveLocation, SetupWizardPageEnum.DataLocation), SetupWizardPageEnum.ChooseExistingDatabase)
				Case SetupWizardPageEnum.CreatingNewStation
					args.DestinationPage = SetupWizardPageEnum.ChooseExistingDatabase
				Case SetupWizardPageEnum.PaymentForLicense
					args.DestinationPage = SetupWizardPageEnum.Welcome
				Case SetupWizardPageEnum.AdditionalSetup
					args.DestinationPage = If(SelectedDatabase Is Nothing, If(SetupType = SetupWizardSetupTypeEnum.Quick, SetupWizardPageEnum.DatabaseSaveLocation, SetupWizardPageEnum.DataLocation), SetupWizardPageEnum.ChooseExistingDatabase)
				Case SetupWizardPageEnum.ScheduleWithThirdParty
					args.DestinationPage = SetupWizardPageEnum.AdditionalSetup
				Case SetupWizardPageEnum.CategorisationSource
					If IsCurrentAppMyriadSchedule Then
						' Follows the forward route in reverse: export settings if scheduling with
						' a third party, then the third-party question if both modes are
						' available, or else further setup.
						If ScheduleWithThirdParty Then
							args.DestinationPage = SetupWizardPageEnum.StationExportSettings
						ElseIf _StationEnablerCodeInfo.MyriadDatabaseModeThirdPartyAvailable AndAlso _StationEnablerCodeInfo.MyriadDatabaseModeMyriadAvailable Then
							args.DestinationPage = SetupWizardPageEnum.ScheduleWithThirdParty
						Else
							args.DestinationPage = SetupWizardPageEnum.AdditionalSetup
						End If
					Else
						args.DestinationPage = SetupWizardPageEnum.AdditionalSetup
					End If
				Case SetupWizardPageEnum.StationExportSettings
					args.DestinationPage = If(_StationEnablerCodeInfo.MyriadDatabaseModeThirdPartyAvailable AndAlso _StationEnablerCodeInfo.MyriadDatabaseModeMyriadAvailable, SetupWizardPageEnum.ScheduleWithThirdParty, SetupWizardPageEnum.AdditionalSetup)
				Case SetupWizardPageEnum.NotificationsHelp
					args.DestinationPage = SetupWizardPageEnum.CategorisationSource
				Case SetupWizardPageEnum.DatabaseFinishedExitSetup
					' A new database came through notifications help, and an existing one came
					' straight from the database choice page.
					If IsNewDatabase Then
						args.DestinationPage = SetupWizardPageEnum.NotificationsHelp
					Else
						args.DestinationPage = SetupWizardPageEnum.ChooseExistingDatabase
					End If
			End Select
		End If
	End Function

End Class

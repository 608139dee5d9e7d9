''' <summary>
''' Identifies setup wizard pages, numbered implicitly from 0 for Unknown through 17 for
''' LastPageSchedule. Each later name is an alias that equals one of those pages, so several names
''' share a value: Welcome is 1, and DatabaseFinishedExitSetup and Restart_Scheduler are both 15.
''' Converting a value to text returns just one of its names, so compare values, not names.
''' Inserting a page mid-list renumbers every page after it.
''' </summary>
Public Enum SetupWizardPageEnum
  Unknown
  EntryPage
  LicensePage
  SetupTypePage
  ImportSettingsPage
  QuickSetupPage
  NormalSetupPage
  NewStationInfoPage
  SetupInProgressPage
  ChooseDatabasePage
  StationEnablerPage
  ScheduleProPage
  ScheduleProStationExportsPage
  MediaOptionsPage
  CategorisationPage
  FinalOptionsPage
  LastPagePlayout
  LastPageSchedule
  ' Names the Schedule program's setup wizard uses for the same pages, in the order it routes
  ' through them (its view holds one panel per page above, named after it).
  Welcome = EntryPage
  PaymentForLicense = LicensePage
  Software_Licensing_Info = LicensePage
  ChooseSetupStyle = SetupTypePage
  DatabaseConnection = SetupTypePage
  ImportFromMyriad4 = ImportSettingsPage
  DatabaseSaveLocation = QuickSetupPage
  Optional_Setup_Information = QuickSetupPage
  DataLocation = NormalSetupPage
  EnterNewStationToBeCreated = NewStationInfoPage
  Credentials_Setup = NewStationInfoPage
  QS_Setup_Error = NewStationInfoPage
  CreatingNewStation = SetupInProgressPage
  Setup_User_Desktop_Database = SetupInProgressPage
  ChooseExistingDatabase = ChooseDatabasePage
  AdditionalSetup = StationEnablerPage
  Add_First_Station = StationEnablerPage
  ScheduleWithThirdParty = ScheduleProPage
  StationExportSettings = ScheduleProStationExportsPage
  CategorisationSource = CategorisationPage
  NotificationsHelp = MediaOptionsPage
  DatabaseFinishedExitSetup = FinalOptionsPage
  Restart_Scheduler = FinalOptionsPage
  RegisterWithAws = LastPagePlayout
  Completed = LastPagePlayout
  RegisterWithWsus = LastPageSchedule
  Finish_With_Export = LastPageSchedule
End Enum

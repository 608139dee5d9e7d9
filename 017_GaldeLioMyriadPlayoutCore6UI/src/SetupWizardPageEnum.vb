Public Enum SetupWizardPageEnum
  ''' <summary>
  ''' Unknown comes first, so it is 0, the value of an unassigned variable.
  ''' </summary>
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
End Enum

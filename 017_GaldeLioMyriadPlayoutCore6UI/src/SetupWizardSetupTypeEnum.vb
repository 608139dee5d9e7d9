Public Enum SetupWizardSetupTypeEnum
  ''' <summary>
  ''' ImportMyriadv4 is 0, so an unassigned variable holds this value.
  ''' </summary>
  ImportMyriadv4
  QuickSetup
  NormalSetup
End Enum

Public Enum SetupWizardSetupTypeEnum
  ''' <summary>
  ''' ImportMyriadv4 is 0, so an unassigned variable holds this value.
  ''' </summary>
  ImportMyriadv4
  QuickSetup
  NormalSetup
  ' Names the Schedule program's setup wizard uses.
  ImportFromMyriad4 = ImportMyriadv4
  Quick = QuickSetup
  Custom = NormalSetup
End Enum

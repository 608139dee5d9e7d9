''' <summary>
''' Standard Setup options use 0 and 1, while Quick Setup options start at 10, leaving gaps.
''' </summary>
Public Enum SetupWizardCategorisationSourceEnum

  ''' <summary>
  ''' Standard Setup option
  ''' </summary>
  ByRotation = 0

  ''' <summary>
  ''' Standard Setup option
  ''' </summary>
  ByGenre = 1

  ''' <summary>
  ''' Quick Setup option
  ''' </summary>
  ImportFromMusic1 = 10

  ''' <summary>
  ''' Quick Setup option
  ''' </summary>
  ImportFromIxdeLin = 20

  ' Names the Schedule program's setup wizard uses (the built-in sets it offers by rotation and
  ' by genre, then the imports).
  [ReadOnly] = ByRotation
  ReadWrite = ByGenre
  Music1Database = ImportFromMusic1
  IxdeLinDatabase = ImportFromIxdeLin
  IxdeLin = ImportFromIxdeLin

End Enum

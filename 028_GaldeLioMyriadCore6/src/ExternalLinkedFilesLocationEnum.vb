''' <summary>
''' LocationOptional is 0, the default. DurationOnly is 11, leaving 2 to 10 unassigned here.
''' </summary>
Public Enum ExternalLinkedFilesLocationEnum
    LocationOptional = 0
    LocationRequired = 1

    'The folder DURATION_SECONDS would hold small media files whose duration is contained in the file name
    DurationOnly = 11

    ' Members the callers use, numbered on from the ones above.
    Database = 12
    Disabled = 13
    LocalDatabaseMediaFolder = 14
    PromptForFilename = 15
    UseOriginalFiles = 16

End Enum

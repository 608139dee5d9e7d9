Public Enum DatabasePlayoutModeEnum

    ' Note: Since values 1025..4095 inclusive were already in use, 4096+ 
    'is the only available free set of numbers

    MyriadPlayout = 0

    ''' <summary>
    ''' ThirdParty is STREAMBASE (4096), the first value past the range the note reports as
    ''' taken.
    ''' </summary>
    ThirdParty = STREAMBASE

    ' Members the callers use, numbered on from the ones above.
    Disabled = 4097
    External = 4098
    FileBasedFirstThenVaultOrNonlinear = 4099
    HybridSmoothStream = 4100
    Live = 4101
    Normal = 4102
    OneContent = 4103
    VaultOrNonlinearOnly = 4104
    VerifyChecksumBeforePlayout = 4105
    UseFilesPlayDirect = 4106

End Enum

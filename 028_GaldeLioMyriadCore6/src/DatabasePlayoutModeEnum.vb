Public Enum DatabasePlayoutModeEnum

    ' Note: Since values 1025..4095 inclusive were already in use, 4096+ 
    'is the only available free set of numbers

    MyriadPlayout = 0

    ''' <summary>
    ''' ThirdParty is STREAMBASE (4096), the first value past the range the note reports as
    ''' taken.
    ''' </summary>
    ThirdParty = STREAMBASE


End Enum

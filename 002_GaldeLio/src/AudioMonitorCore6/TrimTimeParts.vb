' Flag values naming time parts; each single part is a power of two and each combined member is
' their sum, e.g. MinsSecs = Mins 4 + Secs 2 = 6.
Namespace AudioMonitorCore6

<Flags>
Public Enum TrimTimeParts
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    MinsSecs = 6
    MinsSecsHundredths = 7
    HoursMins = 12
    HoursMinsSecs = 14
    HoursMinsSecsHundredths = 15
    HoursMinsSecsMilliseconds = 30
    ''' <summary>
    ''' Each L member is the matching unprefixed combination plus this 4096 bit, e.g. LSecs = 4096 +
    ''' 2 = 4098.
    ''' </summary>
    LeadingZeroes = 4096
    LHundredths = 4097
    LSecs = 4098
    LMinsSecs = 4102
    LMinsSecsHundredths = 4103
    LHoursMins = 4108
    LHoursMinsSecs = 4110
    LHoursMinsSecsHundredths = 4111
    LHoursMinsSecsMilliseconds = 4126
End Enum

End Namespace

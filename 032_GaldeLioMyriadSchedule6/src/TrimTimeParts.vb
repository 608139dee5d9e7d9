''' <summary>
''' Bit flags selecting which time parts to keep, with each base part on its own bit: Hundredths 1,
''' Secs 2, Mins 4, Hours 8, Milliseconds 16 and LeadingZeroes 4096, and combined members OR those
''' bits together, for example LMinsSecs is 4096 + 4 + 2 = 4102.
''' </summary>
<Flags>
Public Enum TrimTimeParts
    Milliseconds = &B10000
    Hundredths = &B1
    Secs = &B10
    Mins = &B100
    Hours = &B1000
    MinsSecs = Mins Or Secs
    MinsSecsHundredths = Mins Or Secs Or Hundredths
    HoursMins = Hours Or Mins
    HoursMinsSecs = Hours Or Mins Or Secs
    HoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths
    HoursMinsSecsMilliseconds = Hours Or Mins Or Secs Or Milliseconds


    LeadingZeroes = &B1000000000000
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecsHundredths
    LHoursMins = LeadingZeroes Or HoursMins
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or HoursMinsSecsHundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes Or HoursMinsSecsMilliseconds
End Enum

''' <summary>
''' Bit flags, combined with Or, that choose which time parts to include: Hundredths 1, Secs 2, Mins
''' 4, Hours 8 and Milliseconds 16, with LeadingZeroes 4096 as a separate switch. For example,
''' HoursMinsSecs is 8 Or 4 Or 2 = 14, and LHoursMinsSecs adds 4096 to make 4110.
''' </summary>
<Flags()> Public Enum TrimTimeParts
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    MinsSecs = Mins Or Secs
    MinsSecsHundredths = Mins Or Secs Or Hundredths
    HoursMins = Hours Or Mins
    HoursMinsSecs = Hours Or Mins Or Secs
    HoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths
    HoursMinsSecsMilliseconds = Hours Or Mins Or Secs Or Milliseconds
    LeadingZeroes = 4096
    LHundredths = Hundredths Or LeadingZeroes
    LSecs = Secs Or LeadingZeroes
    LMinsSecs = Mins Or Secs Or LeadingZeroes
    LMinsSecsHundredths = Mins Or Secs Or Hundredths Or LeadingZeroes
    LHoursMins = Hours Or Mins Or LeadingZeroes
    LHoursMinsSecs = Hours Or Mins Or Secs Or LeadingZeroes
    LHoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths Or LeadingZeroes
    LHoursMinsSecsMilliseconds = Hours Or Mins Or Secs Or Milliseconds Or LeadingZeroes
End Enum

''' <summary>
''' Bit flags selecting which time fields to show, plus named combinations of them; LeadingZeroes is
''' a separate bit that can be ORed onto any combination.
''' </summary>
<Flags>
Public Enum TrimTimeParts As Integer
    ''' <summary>
    ''' Milliseconds takes bit 16, above Hours, so it and Hundredths are independent bits that can
    ''' both be set.
    ''' </summary>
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
    LeadingZeroes = 1 << 12
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecsHundredths
    LHoursMins = LeadingZeroes Or HoursMins
    ''' <summary>
    ''' For example, 4096 Or 8 Or 4 Or 2 gives 4110.
    ''' </summary>
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or HoursMinsSecsHundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes Or HoursMinsSecsMilliseconds
End Enum

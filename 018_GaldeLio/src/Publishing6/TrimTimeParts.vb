' Defines bit flags choosing which time parts (hours, minutes, seconds, hundredths, milliseconds)
' are included, plus a separate leading-zeroes bit, with named combinations built by Or.
Namespace Publishing6
<Flags>
Public Enum TrimTimeParts
    ''' <summary>
    ''' Milliseconds has its own bit (&amp;H10), apart from Hundredths (&amp;H1), so each can be
    ''' tested independently.
    ''' </summary>
    Milliseconds = &H10
    Hundredths = &H1
    Secs = &H2
    Mins = &H4
    Hours = &H8
    MinsSecs = Mins Or Secs
    MinsSecsHundredths = MinsSecs Or Hundredths
    HoursMins = Hours Or Mins
    HoursMinsSecs = HoursMins Or Secs
    HoursMinsSecsHundredths = HoursMinsSecs Or Hundredths
    HoursMinsSecsMilliseconds = HoursMinsSecs Or Milliseconds
    ''' <summary>
    ''' This bit lies far above the part bits, so adding it never overlaps them, e.g. LMinsSecs is
    ''' &amp;H1000 Or &amp;H4 Or &amp;H2 = &amp;H1006.
    ''' </summary>
    LeadingZeroes = &H1000
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecs Or Hundredths
    LHoursMins = LeadingZeroes Or HoursMins
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or HoursMinsSecs Or Hundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes Or HoursMinsSecs Or Milliseconds
End Enum
End Namespace

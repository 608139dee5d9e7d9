' Defines bit flags choosing which time units to keep, plus combined presets and a separate
' leading-zeroes bit.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic


<Flags()> _
Public Enum TrimTimeParts
    ''' <summary>
    ''' Milliseconds takes bit 16, distinct from Hundredths bit 1, so both can be set together.
    ''' </summary>
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    MinsSecs = Mins Or Secs
    MinsSecsHundredths = MinsSecs Or Hundredths
    HoursMins = Hours Or Mins
    HoursMinsSecs = Hours Or Mins Or Secs
    HoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths
    HoursMinsSecsMilliseconds = Hours Or Mins Or Secs Or Milliseconds
    ''' <summary>
    ''' Sits far above the unit bits, so LSecs is 4096 Or 2 = 4098.
    ''' </summary>
    LeadingZeroes = 4096
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecsHundredths
    LHoursMins = LeadingZeroes Or HoursMins
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or HoursMinsSecsHundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes Or HoursMinsSecsMilliseconds
End Enum

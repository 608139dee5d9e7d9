' Defines named date and time text layouts, and bit flags that name time parts. The flags can be
' combined into ready-made sets, with or without a leading-zeroes marker.
Option Strict On
Option Explicit On

''' <summary>
''' dfYYYYMMDD is 0, so an unassigned DateFormatEnum variable holds this layout.
''' </summary>
Public Enum DateFormatEnum
    dfYYYYMMDD = 0
    dfYYYYMMDDHHMMSS = 1
    dfYYYYMMDDHHMMSSFFF = 2
    dfHHMMSS = 3
    dfYYYYMMDDHHMM = 4
    dfHHMM = 5
    dfDDMMYYYYHHMMSS = 6
End Enum

''' <summary>
''' Each single time part has its own bit, so a combination is the sum of its bits. For example,
''' HoursMinsSecs = 8 Or 4 Or 2 = 14.
''' </summary>
<Flags()> Public Enum TrimTimeParts
    ''' <summary>
    ''' Milliseconds takes bit 16, so it does not overlap Hundredths (1) or the other parts.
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
    ' leading zeroes removed...
    LeadingZeroes = 4096
    ''' <summary>
    ''' The L members add bit 4096 to a part set and leave the lower bits unchanged. For example,
    ''' LSecs = 2 Or 4096 = 4098.
    ''' </summary>
    LHundredths = Hundredths Or LeadingZeroes
    LSecs = Secs Or LeadingZeroes
    LMinsSecs = Mins Or Secs Or LeadingZeroes
    LMinsSecsHundredths = Mins Or Secs Or Hundredths Or LeadingZeroes
    LHoursMins = Hours Or Mins Or LeadingZeroes
    LHoursMinsSecs = Hours Or Mins Or Secs Or LeadingZeroes
    LHoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths Or LeadingZeroes
    LHoursMinsSecsMilliseconds = Hours Or Mins Or Secs Or Milliseconds Or LeadingZeroes
End Enum

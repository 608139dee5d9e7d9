''' <summary>
''' Declares three enumerations: device kinds, bit flags for hour, minute, second and fraction
''' parts, and date layout choices.
''' </summary>
Public Enum MediaDeviceTypeEnum
    Audio
    smtNone
    Record
    Render
    Wasapi
End Enum

''' <summary>
''' Each base part is its own bit, so combinations such as HoursMinsSecs (8 Or 4 Or 2 = 14) can be
''' tested with And.
''' </summary>
<Flags>
Public Enum TrimTimeParts
    'Traditional:

    Milliseconds = 16

    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8

    'Combinations:
    MinsSecs = Secs Or Mins
    MinsSecsHundredths = Secs Or Mins Or Hundredths
    HoursMins = Hours Or Mins
    HoursMinsSecs = Hours Or Mins Or Secs
    HoursMinsSecsHundredths = Hours Or Mins Or Secs Or Hundredths
    HoursMinsSecsMilliseconds = Hours Or Mins Or Secs _
                                Or Milliseconds

    'With leading zeroes (retain same order for readability):
    LeadingZeroes = &H1000       ' 2 ^ 12  0x1000

    ''' <summary>
    ''' LeadingZeroes is bit 12, above all part bits, so LSecs = 4096 Or 2 = 4098.
    ''' </summary>
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecsHundredths

    LHoursMins = LeadingZeroes Or HoursMins
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes _
                            Or HoursMinsSecsHundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes _
                            Or HoursMinsSecsMilliseconds

End Enum

''' <summary>
''' Members count from 0 in declaration order, so reordering them changes their values.
''' </summary>
Public Enum DateFormatEnum
    dfYYYYMMDD
    dfYYYYMMDDHHMMSS
    dfYYYYMMDDHHMMSSFFF
    dfHHMMSS
    dfYYYYMMDDHHMM
    dfHHMM
    dfDDMMYYYYHHMMSS
End Enum

' EOF

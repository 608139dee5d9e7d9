' Declares enumerations naming kinds of string content, date-time text layouts, and time parts
' that combine as bit flags.
Imports System.Data.SqlClient
Public Enum CheckStringTypeEnum
    ''' <summary>
    ''' Starting at 1 numbers the rest 2 to 5, so no member of this enum equals zero.
    ''' </summary>
    Numbers = 1
    AlphaNumeric
    UCaseAlphabet
    AlphabetAndSpace
    NumbersAndSpace
End Enum
Public Enum DateFormatEnum
    dfYYYYMMDD
    dfYYYYMMDDHHMMSS
    dfYYYYMMDDHHMMSSFFF
    dfHHMMSS
End Enum

<Flags()>
Public Enum TrimTimeParts
    ''' <summary>
    ''' Milliseconds is bit 16, separate from Hundredths (1), so HoursMinsSecsMilliseconds is 30 and
    ''' excludes Hundredths.
    ''' </summary>
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    MinsSecs = 2 + 4
    MinsSecsHundredths = 1 + 2 + 4
    HoursMins = 4 + 8
    HoursMinsSecs = 2 + 4 + 8
    HoursMinsSecsHundredths = 1 + 2 + 4 + 8
    HoursMinsSecsMilliseconds = 16 + 8 + 4 + 2
    ''' <summary>
    ''' 2 ^ 12 gives 4096, well above the time bits, so each L member is its plain counterpart plus
    ''' 4096, e.g. LSecs is 4098.
    ''' </summary>
    LeadingZeroes = 2 ^ 12
    LHundredths = 1 + LeadingZeroes
    LSecs = 2 + LeadingZeroes
    LMinsSecs = 2 + 4 + LeadingZeroes
    LMinsSecsHundredths = 1 + 2 + 4 + LeadingZeroes
    LHoursMins = 4 + 8 + LeadingZeroes
    LHoursMinsSecs = 2 + 4 + 8 + LeadingZeroes
    LHoursMinsSecsHundredths = 1 + 2 + 4 + 8 + LeadingZeroes
    LHoursMinsSecsMilliseconds = 16 + 8 + 4 + 2 + LeadingZeroes
End Enum

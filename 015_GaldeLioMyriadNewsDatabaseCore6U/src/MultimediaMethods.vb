''' <summary>
''' Declares three option enums: string-check kinds, date layouts, and a Flags set of time parts
''' whose combined members are sums of single bits, e.g. HoursMinsSecs 14 = Hours 8 + Mins 4 + Secs
''' 2, while each L member adds LeadingZeroes 4096, so LHoursMinsSecs is 4110.
''' </summary>
Public Enum CheckStringTypeEnum As Integer
  Numbers = 1
  AlphaNumeric = 2
  UCaseAlphabet = 3
  AlphabetAndSpace = 4
  NumbersAndSpace = 5
End Enum

Public Enum DateFormatEnum As Integer
  dfYYYYMMDD = 0
  dfYYYYMMDDHHMMSS = 1
  dfYYYYMMDDHHMMSSFFF = 2
  dfHHMMSS = 3
  dfYYYYMMDDHHMM = 4
  dfHHMM = 5
End Enum

<Flags>
Public Enum TrimTimeParts As Integer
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

''' <summary>
''' Flag bits are Hundredths 1, Secs 2, Mins 4, Hours 8 and Milliseconds 16, and they combine by Or.
''' For example, HoursMinsSecsMilliseconds = 16+8+4+2 = 30.
''' </summary>
<Flags()> _
Public Enum TrimTimeParts
  Milliseconds = 16
  Hundredths = 1  '0
  Secs = 2        '1
  Mins = 4        '2
  Hours = 8       '3
  MinsSecs = 6                  'Mins + Secs
  MinsSecsHundredths = 7        'Mins + Secs + Hundredths
  HoursMins = 12                'Hours + Mins
  HoursMinsSecs = 14            'Hours + Mins + Secs
  HoursMinsSecsHundredths = 15  'Hours + Mins + Secs + Hundredths
  HoursMinsSecsMilliseconds = 30  'Hours + Mins + Secs + Milliseconds
  'Controls whether or not leading zeroes are always displayed on all options
  LeadingZeroes = 4096

  ''' <summary>
  ''' Each L value is the plain combination Or LeadingZeroes, for example LHoursMinsSecs = 4096 + 14
  ''' = 4110.
  ''' </summary>
  LHundredths = 4097
  LSecs = 4098
  LMinsSecs = 4102
  LMinsSecsHundredths = 4103
  LHoursMins = 4108
  LHoursMinsSecs = 4110
  LHoursMinsSecsHundredths = 4111
  LHoursMinsSecsMilliseconds = 4126
End Enum

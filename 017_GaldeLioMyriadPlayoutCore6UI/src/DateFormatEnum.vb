''' <summary>
''' Selects a date and time layout, named by its field order and precision.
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

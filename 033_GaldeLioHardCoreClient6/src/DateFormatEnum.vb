''' <summary>
''' Date and time layouts, numbered from 0 in declared order.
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

' Declares shared enumerations for console control signals, date and time text layouts, timing
' positions and time-part flags; all are plain values with no behaviour.
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports System.Drawing.Drawing2D
Imports System.Security.Permissions

Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Microsoft.Win32
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.SysCodes


Namespace Global.GaldeLio
Public Enum CtrlTypes As UInt32
    CtrlC = 0
    CtrlBreak
    UserClose
    ''' <summary>
    ''' Numbering jumps from 2 to 5 here, so SystemShutdown takes 6.
    ''' </summary>
    Logoff = 5
    SystemShutdown
End Enum
End Namespace

Public Enum DateFormatEnum
    dfYYYYMMDD = 0
    dfYYYYMMDDHHMMSS
    dfYYYYMMDDHHMMSSFFF
    dfHHMMSS
    dfYYYYMMDDHHMM
    dfHHMM
    dfDDMMYYYYHHMMSS
End Enum
Public Enum TimingParamEnum
    [Single] = 0
    Start = 1
    Middle = 2
    [End] = 3
End Enum

<Flags()>
Public Enum TrimTimeParts
    Milliseconds = 16
    Hundredths = 1
    Secs = 2
    Mins = 4
    Hours = 8
    ''' <summary>
    ''' Combined members are bitwise ORs of the single parts, e.g. MinsSecs = Mins 4 Or Secs 2 = 6,
    ''' and HoursMinsSecsMilliseconds = 8 Or 4 Or 2 Or 16 = 30.
    ''' </summary>
    MinsSecs = 6
    MinsSecsHundredths = 7
    HoursMins = 12
    HoursMinsSecs = 14
    HoursMinsSecsHundredths = 15
    HoursMinsSecsMilliseconds = 30
    ''' <summary>
    ''' Each L member adds this 4096 bit to its plain counterpart, e.g. LHundredths = 4096 Or 1 =
    ''' 4097.
    ''' </summary>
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

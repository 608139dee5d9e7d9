' Declares the trim-time format flags, plus three plain enums for a network resource's display
' type, scope and type. In the flags, each bit picks one time part, and one high bit asks for
' leading zeroes.
Option Explicit On
Option Strict On
Option Infer On

<Flags()>
Public Enum TrimTimeParts
    ''' <summary>
    ''' Milliseconds takes 16 rather than a bit next to Hours, so combinations are plain bit sums:
    ''' HoursMinsSecsHundredths = 8 + 4 + 2 + 1 = 15.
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

    ''' <summary>
    ''' Every L-prefixed member is its base combination plus 4096, for example LMinsSecs = 4096 + 6
    ''' = 4102.
    ''' </summary>
    LeadingZeroes = 4096
    LHundredths = LeadingZeroes Or Hundredths

    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs

    LMinsSecsHundredths = LeadingZeroes Or Hundredths Or MinsSecs
    LHoursMins = LeadingZeroes Or HoursMins
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or Hundredths Or HoursMinsSecs
    LHoursMinsSecsMilliseconds = LeadingZeroes Or Milliseconds Or HoursMinsSecs
End Enum

Public Enum ResourceDisplaytype
    Generic = 0
    Domain = 1
    Server = 2
    Share = 3
    File = 4
    Group = 5
    Network = 6
    Root = 7
    Shareadmin = 8
    Directory = 9
    Tree = 10
    Ndscontainer = 11
End Enum

Public Enum ResourceScope
    Connected = 1
    GlobalNetwork = 2
    Remembered = 3
    Recent = 4
    Context = 5
End Enum

Public Enum ResourceType
    Any = 0
    Disk = 1
    Print = 2
    Reserved = 8
End Enum

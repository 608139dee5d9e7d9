' Declares shared option and result enumerations: date layouts, bit flags choosing which time
' parts to show, copy result codes, playout modes and transport states. The ComponentModel import
' supplies the Description attribute that attaches a readable message to each copy result. The
' time-part flags combine with Or, so one value says both which parts appear and whether leading
' zeroes are kept.
Imports System.ComponentModel

Public Enum DateFormatEnum
    dfYYYYMMDD
    dfYYYYMMDDHHMMSS
    dfYYYYMMDDHHMMSSFFF
    dfHHMMSS
    dfYYYYMMDDHHMM
    dfHHMM
    dfDDMMYYYYHHMMSS
End Enum

''' <summary>
''' Each base part owns one bit (1, 2, 4, 8, 16), so the named combinations are sums; for example
''' HoursMinsSecs is 8 Or 4 Or 2 = 14.
''' </summary>
<Flags()> Public Enum TrimTimeParts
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

    'This can be Or'd with all the Or'd values above
    LeadingZeroes = 4096
    LHundredths = LeadingZeroes Or Hundredths
    LSecs = LeadingZeroes Or Secs
    LMinsSecs = LeadingZeroes Or MinsSecs
    LMinsSecsHundredths = LeadingZeroes Or MinsSecsHundredths
    LHoursMins = LeadingZeroes Or HoursMins
    ''' <summary>
    ''' 4096 Or 14 gives 4110, and masking with 4095 recovers plain HoursMinsSecs, because
    ''' LeadingZeroes sits above every part bit.
    ''' </summary>
    LHoursMinsSecs = LeadingZeroes Or HoursMinsSecs
    LHoursMinsSecsHundredths = LeadingZeroes Or HoursMinsSecsHundredths
    LHoursMinsSecsMilliseconds = LeadingZeroes Or HoursMinsSecsMilliseconds
End Enum

Public Enum CopyResultEnum
    ''' <summary>
    ''' Zero means success and every failure code is negative, so a caller can test for any failure
    ''' with a result below zero.
    ''' </summary>
    <Description("No problem")> OK = 0
    <Description("The source file was invalid")> InvalidSourceFile = -1
    <Description("The destination file was invalid")> InvalidDestFile = -2
    <Description("The sample rate was invalid")> InvalidSamplerate = -3
    <Description("The number of channels was invalid")> InvalidChannels = -4
    <Description("The source file could not be opened")> OpenSourceFileFail = -5
    <Description("The Start Position in the source file was invalid")> InvalidStartTime = -6
    <Description("The End Position in the source file was invalid")> InvalidEndTime = -7
    <Description("The Start Position was after the End Position")> StartLaterThanEnd = -8
    <Description("SmoothCompress could not load")> InitCompressionFail = -9
    <Description("The destination file could not be created")> OpenDestFileFail = -10
    <Description("No Destination Audio Format was supplied")> NoDestFileFormat = -11
    <Description("The Destination Audio Format Type was invalid")> InvalidDestinationFormat = -12
    <Description("The amount of audio to retain was invalid")> InvalidRetainTime = -13
    <Description("Operation cancelled")> Cancelled = -14
    <Description("The existing destination file could not be deleted")> DelExistingDestFileFail = -15
    <Description("The bits per sample was invalid")> InvalidBitsPerSample = -16
    <Description("Failed to add data to the internal buffer")> FailedToAddBuffer = -17
    ''' <summary>Other names the callers give OK.</summary>
    <Description("No problem")> Success = OK
    ''' <summary>
    ''' Success, Succeeded, Successful and None all equal OK, so converting 0 to text may yield any
    ''' of these names; compare values, not names.
    ''' </summary>
    <Description("No problem")> Succeeded = OK
    <Description("No problem")> Successful = OK
    <Description("No problem")> None = OK
End Enum

''' <summary>
''' How a database's audio is played out; AudioCartWavCartMode keeps files as cart-chunk WAV.
''' </summary>
Public Enum MultimediaPlayoutModeEnum
    Normal = 0
    AudioCartWavCartMode = 1
End Enum

''' <summary>
''' The state of a media player's transport.
''' </summary>
Public Enum MediaTransportStatusEnum
    Stopped = 0
    Playing = 1
End Enum

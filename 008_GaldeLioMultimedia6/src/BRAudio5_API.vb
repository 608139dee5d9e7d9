''' <summary>
''' Wraps the native BRAudio5.dll audio conversion library behind shared methods that make sure the
''' library's initialiser has run before any other call reaches it. Each public method first calls
''' CheckIsInitialised, then forwards its arguments unchanged to a matching private Declare entry
''' point and returns that native function's integer result. The initialised flag is the only state,
''' shared by all callers. GetDuration needs no convertor number; the others work on one.
''' </summary>
Public Class BRAudio5_API

    ''' <summary>
    ''' Starts False and is set only in CheckIsInitialised, after the native initialiser returns.
    ''' </summary>
    Private Shared Property IsInitialised As Boolean

    ''' <summary>
    ''' Zero is success and each failure is negative. The wrappers return plain Integers, so callers
    ''' cast to compare.
    ''' </summary>
    Public Enum enAACConvertorErrors
        BR_MFOK = 0
        BR_NO_CONVERTORS_AVAILABLE = -1
        BR_INVALID_CONVERTOR = -2
        BR_UNSUPPORTED_FORMAT = -3
        BR_UNSUPPORTED_FREQUENCY = -4
        BR_UNSUPPORTED_SAMPLERATE = -5
        BR_UNSUPPORTED_CHANNELS = -6
        BR_UNKNOWN_ERROR = -7
        BR_IO_ERROR = -8
    End Enum

    ''' <summary>
    ''' GetState hands its state back as an Integer, which callers can compare against these values.
    ''' </summary>
    Public Enum enAACConvertorState
        acsEmpty = 0
        acsConverting = 1
        acsError = 2
        acsConverted = 3
        acsClosed = 4
    End Enum

    'The functions are wrapped in this to ensure there is only one intialisation
    '(Doens't crash).

    Public Shared Function CreateConvertor() As Integer
        CheckIsInitialised()
        Return BRAUD5_CreateConvertor()
    End Function

    Public Shared Function ConvertFile(ConvertorNumber As Int16, InFilePath As String, OutFilePath As String, OutFormat As Int16, OutFreq As Int32, OutBitRate As Int16, OutChannels As Int16) As Integer
        CheckIsInitialised()
        Return BRAUD5_ConvertFile(ConvertorNumber, InFilePath, OutFilePath, OutFormat, OutFreq, OutBitRate, OutChannels)
    End Function


    Public Shared Function CloseConvertor(ConvertorNumber As Int16) As Integer
        CheckIsInitialised()
        Return BRAUD5_CloseConvertor(ConvertorNumber)
    End Function


    ''' <summary>
    ''' The native call writes Percent through the ByRef argument. The return value is a separate
    ''' status code.
    ''' </summary>
    Public Shared Function GetProgress(ConvertorNumber As Int16, ByRef Percent As Double) As Integer
        CheckIsInitialised()
        Return BRAUD5_GetProgress(ConvertorNumber, Percent)
    End Function


    Public Shared Function GetState(ConvertorNumber As Int16, ByRef State As Integer) As Integer
        CheckIsInitialised()
        Return BRAUD5_GetState(ConvertorNumber, State)
    End Function

    Public Shared Function GetDuration(Filepath As String, ByRef lengthSecs As Single) As Integer
        CheckIsInitialised()
        Return BRAUD5_GetDuration(Filepath, lengthSecs)
    End Function

    Private Shared Sub CheckIsInitialised()
        ' If InitialiseLibrary throws, the flag stays False and the next wrapper call tries again.
        If Not IsInitialised Then
            'Remove the possibility of double initialisation.
            BRAUD5_InitialiseLibrary()
            IsInitialised = True
        End If

    End Sub

    'Don't expose these directly, the public wrappers above
    'ensure a single initialisation
    Private Declare Unicode Function BRAUD5_InitialiseLibrary Lib "BRAudio5.dll" Alias "InitialiseLibrary" () As Integer
    ''' <summary>
    ''' Declare Unicode passes strings as UTF-16. The DLL is loaded on the first call, so a missing
    ''' DLL shows up as an exception at that point.
    ''' </summary>
    Private Declare Unicode Function BRAUD5_CreateConvertor Lib "BRAudio5.dll" Alias "CreateConvertor" () As Integer
    Private Declare Unicode Function BRAUD5_ConvertFile Lib "BRAudio5.dll" Alias "ConvertFile" (ByVal ConvertorNumber As Int16, ByVal InFilePath As String, ByVal OutFilePath As String, ByVal OutFormat As Int16, ByVal OutFreq As Int32, ByVal OutBitRate As Int16, ByVal OutChannels As Int16) As Integer
    Private Declare Unicode Function BRAUD5_CloseConvertor Lib "BRAudio5.dll" Alias "CloseConvertor" (ByVal ConvertorNumber As Int16) As Integer
    Private Declare Unicode Function BRAUD5_GetProgress Lib "BRAudio5.dll" Alias "GetProgress" (ByVal ConvertorNumber As Int16, ByRef Percent As Double) As Integer
    Private Declare Unicode Function BRAUD5_GetState Lib "BRAudio5.dll" Alias "GetState" (ByVal ConvertorNumber As Int16, ByRef State As Integer) As Integer

    ''' <summary>
    ''' The export is named GetAudioLength. The length comes back in seconds as a Single.
    ''' </summary>
    Private Declare Unicode Function BRAUD5_GetDuration Lib "BRAudio5.dll" Alias "GetAudioLength" (ByVal Filepath As String, ByRef lengthSecs As Single) As Integer

End Class

' Holds named Windows HRESULT codes for the audio client (WASAPI) and Media Foundation, so callers
' can compare a failure code against a readable constant instead of a raw hex number.
Namespace Wasapi
''' <summary>
''' Each audio-client code shares the high word 0x8889, the failure bit plus the audio-client
''' facility, and differs only in the low 16 bits.
''' </summary>
Public Class Errors
    ''' <summary>
    ''' A VB hex literal with the high bit set becomes a negative Integer here (-2004287487), which
    ''' matches the signed HResult of a COMException without any conversion.
    ''' </summary>
    Public Const AUDCLNT_E_NOT_INITIALIZED As Integer = &H88890001
    Public Const AUDCLNT_E_ALREADY_INITIALIZED As Integer = &H88890002
    Public Const AUDCLNT_E_WRONG_ENDPOINT_TYPE As Integer = &H88890003
    Public Const AUDCLNT_E_DEVICE_INVALIDATED As Integer = &H88890004
    Public Const AUDCLNT_E_NOT_STOPPED As Integer = &H88890005
    Public Const AUDCLNT_E_BUFFER_TOO_LARGE As Integer = &H88890006
    Public Const AUDCLNT_E_OUT_OF_ORDER As Integer = &H88890007
    Public Const AUDCLNT_E_UNSUPPORTED_FORMAT As Integer = &H88890008
    Public Const AUDCLNT_E_INVALID_SIZE As Integer = &H88890009
    Public Const AUDCLNT_E_DEVICE_IN_USE As Integer = &H8889000A
    Public Const AUDCLNT_E_BUFFER_OPERATION_PENDING As Integer = &H8889000B
    Public Const AUDCLNT_E_THREAD_NOT_REGISTERED As Integer = &H8889000C
    Public Const AUDCLNT_E_EXCLUSIVE_MODE_NOT_ALLOWED As Integer = &H8889000E
    Public Const AUDCLNT_E_ENDPOINT_CREATE_FAILED As Integer = &H8889000F
    Public Const AUDCLNT_E_SERVICE_NOT_RUNNING As Integer = &H88890010
    Public Const AUDCLNT_E_EVENTHANDLE_NOT_EXPECTED As Integer = &H88890011
    Public Const AUDCLNT_E_EXCLUSIVE_MODE_ONLY As Integer = &H88890012
    Public Const AUDCLNT_E_BUFDURATION_PERIOD_NOT_EQUAL As Integer = &H88890013
    Public Const AUDCLNT_E_EVENTHANDLE_NOT_SET As Integer = &H88890014
    Public Const AUDCLNT_E_INCORRECT_BUFFER_SIZE As Integer = &H88890015
    Public Const AUDCLNT_E_BUFFER_SIZE_ERROR As Integer = &H88890016
    Public Const AUDCLNT_E_CPUUSAGE_EXCEEDED As Integer = &H88890017
    Public Const AUDCLNT_E_BUFFER_ERROR As Integer = &H88890018
    Public Const AUDCLNT_E_BUFFER_SIZE_NOT_ALIGNED As Integer = &H88890019
    Public Const AUDCLNT_E_INVALID_DEVICE_PERIOD As Integer = &H88890020
    Public Const AUDCLNT_E_INVALID_STREAM_FLAG As Integer = &H88890021
    Public Const AUDCLNT_E_ENDPOINT_OFFLOAD_NOT_CAPABLE As Integer = &H88890022
    Public Const AUDCLNT_E_OUT_OF_OFFLOAD_RESOURCES As Integer = &H88890023
    Public Const AUDCLNT_E_OFFLOAD_MODE_ONLY As Integer = &H88890024
    Public Const AUDCLNT_E_NONOFFLOAD_MODE_ONLY As Integer = &H88890025
    Public Const AUDCLNT_E_RESOURCES_INVALIDATED As Integer = &H88890026
    Public Const AUDCLNT_E_RAW_MODE_UNSUPPORTED As Integer = &H88890027
    Public Const AUDCLNT_E_ENGINE_PERIODICITY_LOCKED As Integer = &H88890028
    Public Const AUDCLNT_E_ENGINE_FORMAT_LOCKED As Integer = &H88890029
End Class

''' <summary>
''' Media Foundation failure codes share the 0xC00D high word, so they cannot collide with the
''' 0x8889 audio-client codes above.
''' </summary>
Public Class MFErrors
    Public Const MF_E_NO_MORE_TYPES As Integer = &HC00D36B9
    ''' <summary>
    ''' The UI suffix keeps this as the unsigned value 3222105458; its signed Integer bit pattern is
    ''' -1072861838, so comparing it with an Integer HRESULT needs a bit-level conversion.
    ''' </summary>
    Public Const MF_E_TRANSFORM_NEED_MORE_INPUT As UInt32 = &HC00D6D72UI
    Public Const MF_E_AUDIO_RECORDING_DEVICE_INVALIDATED As Integer = &HC00D3EA1
End Class
End Namespace

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6.MultimediaApi
Imports NAudio.MediaFoundation
Imports NAudio.Wave

Public Module MultimediaMethods

    ''' <summary>
    ''' All Multimedia Subsystem functions return an error code. This constant represents NOERROR, meaning the call to the function succeeded.
    ''' </summary>
    Public Const S_OK As Integer = 0 'success

    ''' <summary>
    ''' This constant represents the first PSQ error response value
    ''' </summary>
    Public Const PSQ_ERROR_FIRST As Integer = &H80044000

#Region " mmio.h Constants "
    'mmioOpen() dwOpenFlags
    Friend Const MMIO_CREATE As Integer = &H1000
    ''' <summary>
    ''' CREATERIFF and FINDRIFF share the value &amp;H20. Which one it means depends on whether it
    ''' goes to mmioCreateChunk or mmioDescend.
    ''' </summary>
    Friend Const MMIO_CREATERIFF As Integer = &H20
    ''' <summary>
    ''' Read access has the value 0, so it is the default whenever no write flag is given.
    ''' </summary>
    Friend Const MMIO_READ As Integer = &H0
    Friend Const MMIO_WRITE As Integer = &H1
    Friend Const MMIO_READWRITE As Integer = &H2
    Friend Const MMIO_FINDLIST As Integer = &H40 ' mmioDescend: find a LIST chunk
    Friend Const MMIO_FINDPROC As Integer = &H40000 ' mmioInstallIOProc: find an installed IO procedure
    Friend Const MMIO_FINDRIFF As Integer = &H20 ' mmioDescend: find a RIFF chunk
    Public Const MMIO_FINDCHUNK As Integer = &H10 ' mmioDescend: find a chunk by ID

    ''' <summary>
    ''' Set in MMCKINFO.dwFlags before mmioAscend to make it rewrite the chunk size from the current
    ''' position.
    ''' </summary>
    Friend Const MMIO_DIRTY As Integer = &H10000000

    'mmioSeek() iOrigin
    Friend Const SEEK_CUR As Short = 1
    ''' <summary>
    ''' The code below passes the bare numbers 0, 1 and 2 to mmioSeek, and they mean these origins.
    ''' </summary>
    Friend Const SEEK_END As Short = 2
    Friend Const SEEK_SET As Short = 0
#End Region '' mmio.h Constants

#Region "MMIO.H Declarations"
    'Structures/Functions used by waveform-audio services.
    <DllImport("winmm.dll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> Friend Function mmioAscend(ByVal hmmio As Int32, ByRef lpck As MMCKINFO, ByVal uFlags As Int32) As Int32
    End Function

    ''' <summary>
    ''' The destination is passed by reference, so it can only be a buffer the size of WAVEFORMATEX.
    ''' </summary>
    <DllImport("msacm32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Function acmFormatSuggest(ByVal had As Integer, _
                               ByRef pwfxSrc As WAVEFORMATEX, _
                               ByRef pwfxDst As WAVEFORMATEX, _
                               ByVal cbwfxDst As Integer, _
                               ByVal fdwSuggest As Integer) As Integer
    End Function

    ''' <summary>
    ''' The same entry point, with the destination passed as a raw address. This lets a buffer
    ''' larger than WAVEFORMATEX receive a format with extra bytes, and cbwfxDst must give that
    ''' buffer's size.
    ''' </summary>
    <DllImport("msacm32", EntryPoint:="acmFormatSuggest", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Function acmFormatSuggestDestVal(ByVal had As Integer, _
                               ByRef pwfxSrc As WAVEFORMATEX, _
                               ByVal pwfxDst As Integer, _
                               ByVal cbwfxDst As Integer, _
                               ByVal fdwSuggest As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioClose(ByVal hmmio As Integer, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioCreateChunk(ByVal hmmio As Integer, ByRef lpck As MMCKINFO, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioDescend(ByVal hmmio As Integer, ByRef lpck As MMCKINFO, ByRef lpckParent As MMCKINFO, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioDescend(ByVal hmmio As Integer, ByRef lpck As MMCKINFO, ByVal lpckParent As Integer, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioGetInfo(ByVal hmmio As Integer, ByRef lpmmioinfo As MMIOINFO, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", EntryPoint:="mmioOpenA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioOpen(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szFileName As String, ByRef lpmmioinfo As MMIOINFO, ByVal dwOpenFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' In this variant the info pointer is passed as 0, so mmio uses its defaults and reports
    ''' failure only by a 0 handle.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="mmioOpenA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioOpenNoMMIOInf(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef szFileName As String, ByVal noMMIOInf As Integer, ByVal dwOpenFlags As Integer) As Integer
    End Function


    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioRead(ByVal hmmio As Integer, ByVal pch As Integer, ByVal cch As Integer) As Long
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioRead(ByVal hmmio As Integer, ByRef byteArray As Byte(), ByVal cch As Integer) As Long
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioRead(ByVal hmmio As Integer, ByRef cartChunk As CARTCHUNK, ByVal cch As Integer) As Long
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioRead(ByVal hmmio As Integer, ByRef scotChunk As ScotRIFFChunk, ByVal cch As Integer) As Long
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioRead(ByVal hmmio As Integer, ByRef bextChunk As BEXTCHUNK, ByVal cch As Integer) As Long
    End Function

    ''' <summary>
    ''' These aliases read straight into the given variable, so cch must not exceed its size in
    ''' bytes: 2 for Short, 4 for Integer.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="mmioRead", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioReadInteger16(ByVal hmmio As Integer, ByRef value As Short, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", EntryPoint:="mmioRead", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioReadInteger32(ByVal hmmio As Integer, ByRef value As Integer, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", EntryPoint:="mmioRead", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioReadString(ByVal hmmio As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef strString As String, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", EntryPoint:="mmioRead", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioReadHeader(ByVal hmmio As Integer, ByRef wavefmtx As WAVEFORMATEX, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioSeek(ByVal hmmio As Integer, ByVal lOffset As Integer, ByVal iOrigin As Integer) As Integer
    End Function

    ''' <summary>
    ''' Packs the first four characters into one Integer. With flags 0 the case is kept, so 'fmt '
    ''' needs its trailing space and 'cart' differs from 'CART'.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="mmioStringToFOURCCA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioStringToFOURCC(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef sz As String, ByVal uFlags As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioWrite(ByVal hmmio As Integer, ByVal pch As Integer, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioWrite(ByVal hmmio As Integer, ByVal pch As IntPtr, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioWrite(ByVal hmmio As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef strString As String, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioWrite(ByVal hmmio As Integer, ByRef cartChunk As CARTCHUNK, ByVal cch As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Function mmioWrite(ByVal hmmio As Integer, ByRef bextChunk As BEXTCHUNK, ByVal cch As Integer) As Integer
    End Function


#End Region '' MMIO.H Declarations


#Region "HasAvailableWaveDevices"

    Public Structure WaveDevice
        Sub New(deviceId As Integer, caption As String)
            Me.DeviceId = deviceId
            Me.Caption = caption
        End Sub

        Public Property DeviceId As Integer
        Public Property Caption As String
    End Structure

    ''' <summary>
    ''' A module's Sub New runs once, before the first use of any member, so Media Foundation is
    ''' started before any reader here needs it.
    ''' </summary>
    Sub New()
        'This starts the MediaFoundationApi and loads the Dlls at class start
        MediaFoundationApi.Startup()
    End Sub

    ''' <summary>
    ''' Always returns Nothing, so callers must not use the result.
    ''' </summary>
    <Obsolete("No longer available here, use SmoothStream6.GetAllPlaybackDevices instead")> _
    Public Function GetAllMediaDevices() As List(Of WaveDevice)
        Return Nothing
    End Function

    Public Function GetAllWaveOutDevices(includeMapper As Boolean) As List(Of WaveDevice)
        Dim waveDevices As New List(Of WaveDevice)

        ' Device ID -1 is the wave mapper, listed first when asked for. With no devices the list
        ' is empty, or holds only the mapper.
        Dim startDevice As Integer = If(includeMapper, -1, 0)
        For Device As Integer = startDevice To MultimediaApi.waveOutGetNumDevs - 1
            waveDevices.Add(New WaveDevice(Device, MultimediaApi.GetWaveOutDeviceName(Device)))
        Next

        Return waveDevices
    End Function

    Public Function GetAllWaveInDevices(includeMapper As Boolean) As List(Of WaveDevice)
        Dim waveDevices As New List(Of WaveDevice)

        ' As for output devices, -1 is the mapper.
        Dim startDevice As Integer = If(includeMapper, -1, 0)
        For Device As Integer = startDevice To MultimediaApi.waveInGetNumDevs - 1
            waveDevices.Add(New WaveDevice(Device, MultimediaApi.GetWaveInDeviceName(Device)))
        Next

        Return waveDevices
    End Function

#End Region 'HasAvailableWaveDevices

    ''' <summary>
    ''' Only these eight members pass. Any other value, including one cast from an unlisted number,
    ''' returns False.
    ''' </summary>
    Public Function CheckSampleRate(nSampleRate As AudioFormat.SamplerateEnum) As Boolean
        Select Case nSampleRate
            Case AudioFormat.SamplerateEnum.FQ_8_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_11_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_22_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_44_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_48_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_32_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_33_KHZ
                Return True
            Case AudioFormat.SamplerateEnum.FQ_96_KHZ
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Only mono and stereo are accepted.
    ''' </summary>
    Public Function CheckNumberChannels(nChannels As AudioFormat.ChannelsEnum) As Boolean
        Select Case nChannels
            Case AudioFormat.ChannelsEnum.Mono
                Return True
            Case AudioFormat.ChannelsEnum.Stereo
                Return True
            Case Else
                Return False
        End Select
    End Function

#Region "CartChunk"

    ''' <summary>
    ''' This structure represents the Timers within the CartChunk
    ''' </summary>
    ''' <remarks>
    ''' Alignment must be single byte as per XML format (pack=1)
    ''' </remarks>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi)>
    Public Structure CART_TIMER_TAG

        ''' <summary>
        ''' Initialize comes first because the Usage setter reads the length of the current char
        ''' array.
        ''' </summary>
        Public Sub New(newUsage As String, newValue As Integer)
            Me.Initialize()
            Me.Usage = newUsage
            Me.dwValue = newValue
        End Sub

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _UsageChars() As Char

        Public Property Usage() As String
            Get
                ' Only nulls are stripped here, while the setter pads with spaces, so 'AB' is
                ' stored as 'AB  ' and read back with the two spaces.
                Return New String(_UsageChars).Replace(Chr(0), "")
            End Get
            Set(Value As String)

                Dim countOfChars As Int16 = _UsageChars.Count
                Dim FixedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars)
                _UsageChars = FixedValue.ToCharArray
            End Set
        End Property
        ''' <summary>
        ''' With the 4 usage chars this makes each timer 8 bytes when packed.
        ''' </summary>
        Public dwValue As Integer

        Public Sub Initialize()
            ReDim Me._UsageChars(3)
        End Sub
    End Structure

    ''' <summary>
    ''' Unset is -1 so that it cannot clash with a timer number, which counts from 1 up.
    ''' </summary>
    Public Enum CartChunkTimerEnum As Integer
        Unset = -1
        HookStart = 1
        HookEnd = 2
        LoopStart = 3
        LoopEnd = 4
    End Enum

    ''' <summary>
    ''' This structure represents the CartChunk within a Broadcast Wave file
    ''' </summary>
    ''' <remarks>
    ''' Alignment must be single byte as per XML format (pack=1)
    ''' </remarks>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Public Structure CARTCHUNK

        ''' <summary>
        ''' Each text field is a fixed char array, one byte per char when marshalled as Ansi, and
        ''' the whole struct marshals to 2048 bytes: 4 + 7×64 + 10 + 8 + 10 + 8 + 3×64 + 4 + 8×8 +
        ''' 276 + 1024. Field order and sizes are the layout on disk, so moving or resizing a field
        ''' shifts every field after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Private _VersionChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the version of the CartChunk. PadRight(4, ChrW(0).  
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Version() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_VersionChars)
            End Get
            Set(Value As String)
                ' Longer values are cut to the field length and shorter ones padded with nulls:
                ' 'ABCD' fills all 4 chars with no terminator, and 'AB' becomes 'AB' plus two
                ' nulls. Every text setter below follows the same rule.
                Dim countOfChars As Int16 = _VersionChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _VersionChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _TitleChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk Title. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Title() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_TitleChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _TitleChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _TitleChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _ArtistChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk Artist. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Artist() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_ArtistChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _ArtistChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _ArtistChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _CutIDChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk CutID. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property CutID() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_CutIDChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _CutIDChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _CutIDChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _ClientIDChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk ClientID. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property ClientID() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_ClientIDChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _ClientIDChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _ClientIDChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _CategoryChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk Category. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Category() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_CategoryChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _CategoryChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _CategoryChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _ClassificationChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk Classification. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Classification() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_ClassificationChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _ClassificationChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _ClassificationChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _OutCueChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk OutCue. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property OutCue() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_OutCueChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _OutCueChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _OutCueChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _StartDateChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk StartDate. PadRight(10, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Format is YYYY-MM-DD. Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property StartDate() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_StartDateChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _StartDateChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _StartDateChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private _StartTimeChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk StartTime. PadRight(8, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Format is hh:mm:ss. Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property StartTime() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_StartTimeChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _StartTimeChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _StartTimeChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _EndDateChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk EndDate. PadRight(10, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Format is YYYY-MM-DD. Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property EndDate() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_EndDateChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _EndDateChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _EndDateChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private _EndTimeChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk EndTime. PadRight(8, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Format is hh:mm:ss. Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property EndTime() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_EndTimeChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _EndTimeChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _EndTimeChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _ProducerAppIDChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk ProducerAppID. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property ProducerAppID() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_ProducerAppIDChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _ProducerAppIDChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _ProducerAppIDChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _ProducerAppVersionChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk ProducerAppVersion. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property ProducerAppVersion() As String
            Get
                ' Unlike the other getters, this one removes every null instead of stopping at the
                ' first, so text after an embedded null is kept and joined on.
                Return (New String(_ProducerAppVersionChars)).Replace(Chr(0), "")
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _ProducerAppVersionChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _ProducerAppVersionChars = paddedValue.ToCharArray
            End Set
        End Property
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Private _UserDefChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk UserDef. PadRight(64, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property UserDef() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_UserDefChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _UserDefChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _UserDefChars = paddedValue.ToCharArray
            End Set
        End Property
        Public dwLevelReference As Integer
        ''' <summary>
        ''' Eight timers of 8 bytes each, 64 bytes in all.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Public PostTimer() As CART_TIMER_TAG
        ''' <summary>
        ''' ByValTStr keeps room for a terminating null, so at most 275 characters of this string
        ''' are carried.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=276)>
        Public Reserved As String
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1024)>
        Private _URLChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the CartChunk URL. PadRight(1024, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property URL() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_URLChars)
            End Get
            Set(Value As String)
                Dim countOfChars As Int16 = _URLChars.Count
                Dim paddedValue As String = Strings.Left(Value, countOfChars).PadRight(countOfChars, ChrW(0))
                _URLChars = paddedValue.ToCharArray
            End Set
        End Property

        ''' <summary>
        ''' Sizes every array to its marshalled length. The setters take the field length from the
        ''' current array, and on a default instance the arrays are Nothing, so a setter fails until
        ''' this has run.
        ''' </summary>
        Public Sub Initialize()
            ReDim Me._VersionChars(3)
            ReDim Me._TitleChars(63)
            ReDim Me._ArtistChars(63)
            ReDim Me._CutIDChars(63)
            ReDim Me._ClientIDChars(63)
            ReDim Me._CategoryChars(63)
            ReDim Me._ClassificationChars(63)
            ReDim Me._OutCueChars(63)
            ReDim Me._StartDateChars(9)
            ReDim Me._StartTimeChars(7)
            ReDim Me._EndDateChars(9)
            ReDim Me._EndTimeChars(7)
            ReDim Me._ProducerAppIDChars(63)
            ReDim Me._ProducerAppVersionChars(63)
            ReDim Me._UserDefChars(63)
            ReDim Me._URLChars(1023)

            ReDim PostTimer(7) 'MM Subsystem cartHdr.Timer is 1 based when it should be 0 based

            ' Each timer's Usage array is sized as well, because the timers are structures whose
            ' arrays start as Nothing.
            For timerIndex As Integer = 0 To PostTimer.Length - 1
                PostTimer(timerIndex).Initialize()
            Next
        End Sub

    End Structure

    ''' <summary>
    ''' The chunk header and data as one block. ckID and ckSize add 8 bytes, so it marshals to 2056
    ''' bytes. Initialize only sizes the data arrays, and ckID and ckSize stay 0 until set.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Public Structure CARTCHUNK_TAG
        Public ckID As Integer
        Public ckSize As Integer
        Public ckData As CARTCHUNK

        Public Sub Initialize()
            Me.ckData.Initialize()
        End Sub

    End Structure


#End Region

#Region "BEXTChunk"

    ''' <summary>
    ''' Marshals to 602 bytes with Pack 1: 256 + 32 + 32 + 10 + 8 text chars, 4 + 4 + 2 for the two
    ''' time reference halves and Version, 64 UMID bytes and 190 reserved. Unlike CARTCHUNK, the
    ''' setters here use fixed lengths, so they work before Initialize. SMPTEUMID is only sized by
    ''' Initialize.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)>
    Public Structure BEXTCHUNK

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)>
        Private _DescriptionChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the description. PadRight(256, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Description() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_DescriptionChars)
            End Get
            Set(Value As String)
                Value = Strings.Left(Value, 256).PadRight(256, ChrW(0))
                _DescriptionChars = Value.ToCharArray
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
        Private _OriginatorChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the originator. PadRight(32, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property Originator() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_OriginatorChars)
            End Get
            Set(Value As String)
                Value = Strings.Left(Value, 32).PadRight(32, ChrW(0))
                _OriginatorChars = Value.ToCharArray
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
        Private _OriginatorReferenceChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the originator reference. PadRight(32, ChrW(0). 
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property OriginatorReference() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_OriginatorReferenceChars)
            End Get
            Set(Value As String)
                Value = Strings.Left(Value, 32).PadRight(32, ChrW(0))
                _OriginatorReferenceChars = Value.ToCharArray
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Private _OriginationDateChars() As Char
        ''' <summary>
        ''' A NULL terminated string containing the origination date. PadRight(10, ChrW(0). yyyy-mm-dd
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property OriginationDate() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_OriginationDateChars)
            End Get
            Set(Value As String)
                Value = Strings.Left(Value, 10).PadRight(10, ChrW(0))
                _OriginationDateChars = Value.ToCharArray
            End Set
        End Property

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Private _OriginationTimeChars() As Char
        ''' <summary>
        ''' A string containing the origination time. hh-mm-ss
        ''' </summary>
        ''' <value>  </value>
        ''' <returns>  </returns>
        ''' <remarks>Characters stored as ASCII in MM Subsystem. </remarks>
        Public Property OriginationTime() As String
            Get
                Return GetStringFromNullTerminatedCharArray(_OriginationTimeChars)
            End Get
            Set(Value As String)
                ' This setter pads with spaces, not nulls, and the getter only stops at a null, so
                ' a short time reads back with trailing spaces.
                Value = Strings.Left(Value, 8).PadRight(8)
                _OriginationTimeChars = Value.ToCharArray
            End Set
        End Property

        ''' <summary>
        ''' Low is stored before High. Together they are the two 32-bit halves of one 64-bit value.
        ''' </summary>
        Public TimeReferenceLow As Integer
        Public TimeReferenceHigh As Integer
        Public Version As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64, ArraySubType:=UnmanagedType.U1)>
        Public SMPTEUMID As Byte()
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=190)>
        Private Reserved As String

        Public Sub Initialize()
            ReDim _DescriptionChars(255)
            ReDim _OriginatorChars(31)
            ReDim _OriginatorReferenceChars(31)
            ReDim _OriginationDateChars(9)
            ReDim _OriginationTimeChars(8)

            ReDim SMPTEUMID(63)
        End Sub

    End Structure

#End Region

#Region "WAVE File IO"

    ''' <summary>
    ''' Every pointer and handle field is Int32, so this layout only matches the native structure in
    ''' a 32-bit process. Initialize must run before the structure is passed, so that adwInfo has
    ''' the 4 elements the layout reserves.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Friend Structure MMIOINFO
        Public dwFlags As Int32
        Public fccIOProc As Int32
        Public pIOProc As Int32
        Public wErrorRet As Int32
        Public htask As Int32
        Public cchBuffer As Int32
        Public pchBuffer As Int32
        Public pchNext As Int32
        Public pchEndRead As Int32
        Public pchEndWrite As Int32
        Public lBufOffset As Int32
        Public lDiskOffset As Int32

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        <VBFixedArray(3)> _
        Public adwInfo() As Integer                     'VB.NET does not like the original C++ declaration
        Public dwReserved1 As Int32
        Public dwReserved2 As Int32
        Public hmmio As Int32

        Public Sub Initialize()
            ReDim Me.adwInfo(3)
        End Sub
    End Structure

    ''' <summary>
    ''' ckID names the chunk, and fccType is the form type, used only for RIFF and LIST chunks.
    ''' mmioDescend and mmioCreateChunk fill dwDataOffset, which mmioAscend later uses to work out
    ''' the chunk size.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Friend Structure MMCKINFO
        Public ckID As Int32
        Public ckSize As Int32
        Public fccType As Int32
        Public dwDataOffset As Int32
        Public dwFlags As Int32
    End Structure

    ''' <summary>
    ''' Codes start at PSQ_ERROR_FIRST and rise by one, with gaps between groups. They are negative
    ''' as Integer because the top bit is set.
    ''' </summary>
    Public Enum PsqAudioErrorEnum As Integer
        PSQ_ERROR_UNEXPECTED = &H80044000
        PSQ_ERROR_BUSY = &H80044001
        PSQ_ERROR_OUTOFMEMORY = &H80044002
        PSQ_ERROR_FORMATFILE = &H80044003
        PSQ_ERROR_FORMATNOTSUPPORT = &H80044004
        PSQ_ERROR_OUTDRIVER = &H80044005
        PSQ_ERROR_INPDRIVER = &H80044006
        PSQ_ERROR_MIXERDRIVER = &H80044007
        PSQ_ERROR_ACMDRIVER = &H80044008
        PSQ_ERROR_FILEACCESS = &H80044009
        PSQ_ERROR_INVALIDOPERATION = &H8004400A
        PSQ_ERROR_INVALIDPARAM = &H8004400B
        PSQ_ERROR_ASPIDRIVER = &H8004400C
        PSQ_ERROR_CONTROLNOTINSTALLED = &H8004400D
        PSQ_ERROR_INDEXOUTOFRANGE = &H8004400E
        PSQ_ERROR_STREAM = &H8004400F
        PSQ_ERROR_INITFAILED = &H80044021
        PSQ_ERROR_OPERATIONFAILED = &H80044022
        PSQ_ERROR_NODRIVES = &H80044023
        PSQ_ERROR_DRIVENOTSUPPORTED = &H80044024
        PSQ_ERROR_BADMEDIUM = &H80044027
        PSQ_ERROR_TIMEOUT = &H80044028
        PSQ_ERROR_FILEWRITE = &H8004402A
        PSQ_ERROR_TRACKOPEN = &H80044030
        PSQ_ERROR_AUDIOFILE2MISSING = &H80044031
    End Enum

    'format type
    Private Const ACMFORMATDETAILS_FORMAT_CHARS As Integer = 128
    Private Const ACM_FORMATTAGDETAILSF_FORMATTAG As Integer = &H1

    ''' <summary>
    ''' Flags OR'd into fdwSuggest. Each one tells acmFormatSuggest to keep that field of the
    ''' destination as given and choose the rest.
    ''' </summary>
    Private Enum FormatSuggestMasks
        ACM_FORMATSUGGESTF_WFORMATTAG = &H10000
        ACM_FORMATSUGGESTF_NCHANNELS = &H20000
        ACM_FORMATSUGGESTF_NSAMPLESPERSEC = &H40000
        ACM_FORMATSUGGESTF_WBITSPERSAMPLE = &H80000
        ACM_FORMATSUGGESTF_TYPEMASK = &HFF0000
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure ACMFORMATDETAILS
        Public cbStruct As Integer
        Public dwFormatIndex As Integer
        Public dwFormatTag As Integer
        Public fdwSupport As Integer
        Public pWfx As Integer 'pointer to wfx
        Public cbwfx As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ACMFORMATDETAILS_FORMAT_CHARS)> _
        <VBFixedString(ACMFORMATDETAILS_FORMAT_CHARS)> _
        Public szFormat As String
    End Structure

    ''' <summary>
    ''' This has no StructLayout attribute, and a VB structure is laid out sequentially by default.
    ''' cbStruct must be set to the marshalled size before the call.
    ''' </summary>
    Private Structure ACMFORMATTAGDETAILS
        Public cbStruct As Integer
        Public dwFormatTagIndex As Integer
        Public dwFormatTag As Integer
        Public cbFormatSize As Integer
        Public fdwSupport As Integer
        Public cStandardFormats As Integer

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ACMFORMATDETAILS_FORMAT_CHARS)> _
        <VBFixedString(ACMFORMATDETAILS_FORMAT_CHARS)> _
        Public szFormatTAG As Byte()

        Public Sub Initialize()
            ReDim Me.szFormatTAG(ACMFORMATDETAILS_FORMAT_CHARS - 1)
        End Sub

    End Structure

    ''' <summary>
    ''' With ACM_FORMATTAGDETAILSF_FORMATTAG the lookup is by dwFormatTag, and cbFormatSize comes
    ''' back as the largest format structure any format of that tag needs.
    ''' </summary>
    <DllImport("MSACM32.dll", EntryPoint:="acmFormatTagDetailsA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Function acmFormatTagDetailsFN(ByVal had As Integer, ByRef paftd As ACMFORMATTAGDETAILS, ByVal fdwDetails As Integer) As Integer
        'usage acmFormatTagDetailsFN(IntPtr.Zero, pafd, ACM_FORMATTAGDETAILSF_FORMATTAG)
    End Function


    ''' <summary>
    ''' Returns the extension without its dot, and "" for None, MfCompatible or any value not
    ''' listed.
    ''' </summary>
    Public Function GetAudioFileExtension(formatType As AudioFormat.FormatTypeEnum) As String
        Select Case formatType
            Case AudioFormat.FormatTypeEnum.Wav
                Return "wav"
            Case AudioFormat.FormatTypeEnum.Ogg
                Return "ogg"
            Case AudioFormat.FormatTypeEnum.Mp2
                Return "mp2"
            Case AudioFormat.FormatTypeEnum.Mp3
                Return "mp3"
            Case AudioFormat.FormatTypeEnum.Flac
                Return "flac"
            Case AudioFormat.FormatTypeEnum.Snd
                Return "snd"
            Case AudioFormat.FormatTypeEnum.Opus
                Return "opus"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Accepts a path, a file name or a bare extension, with or without the dot. 'C:\x\Song.MP3'
    ''' gives '.MP3' and then '.mp3', 'wav' gives '.wav', and '.Flac' is left as it is because its
    ''' dot is at index 0. A null filename throws at IndexOf.
    ''' </summary>
    Public Function GetAudioFormatTypeFromFileExtension(filename As String) As AudioFormat.FormatTypeEnum

        ' An ArgumentException from GetExtension, thrown for invalid path characters, leaves the
        ' whole string to be matched as it is.
        If filename.IndexOf(".") > 0 Then
            Try
                filename = Path.GetExtension(filename)
            Catch argEx As ArgumentException
                'Ignore this, I know format is right
            Catch ex As Exception
                Throw
            End Try
        End If

        ' A name whose only dots are in its folder part gives an empty extension, which becomes
        ' just '.' and falls to Case Else.
        If Not Strings.Left(filename, 1) = "." Then
            filename = "." & filename
        End If

        Dim lwcasename = filename.ToLower

        Select Case lwcasename
            Case ".wav"
                Return AudioFormat.FormatTypeEnum.Wav
            Case ".ogg"
                Return AudioFormat.FormatTypeEnum.Ogg
            Case ".mp2"
                Return AudioFormat.FormatTypeEnum.Mp2
            Case ".mp3"
                Return AudioFormat.FormatTypeEnum.Mp3
            Case ".flac"
                Return AudioFormat.FormatTypeEnum.Flac
            Case ".snd"
                Return AudioFormat.FormatTypeEnum.Snd
            Case ".opus"
                Return AudioFormat.FormatTypeEnum.Opus
            Case Else
                ' At this point filename holds only the extension with its dot, and that is what
                ' is passed on.
                If MultimediaApi.DoesAudioFileNeedMfConversion(filename) Then
                    Return AudioFormat.FormatTypeEnum.MfCompatible
                End If
                Return AudioFormat.FormatTypeEnum.None
        End Select
    End Function

    ''' <summary>
    ''' Marked as an error, so any call fails to compile and the empty body is never reached.
    ''' </summary>
    <Obsolete("Function renamed to ReadAudioFileLength", True)>
    Public Function GetAudioFileLength(filename As String) As TimeSpan

    End Function

    'Single audiofiles don't contain lots of data (unlike multi-chunk iso files that could be days long)
    'So just doing calculations here rather than going through the messages.

    ''' <summary>
    ''' This function attempts to read the audiofile length data.
    ''' The audiofile is opened through the Multimedia Subsystem. This works for most audioformats.
    ''' </summary>
    ''' <param name="filename">The name of the file.</param>
    ''' <returns>A Result. If successful, the length of the file is given as a TimeSpan.</returns>
    ''' <remarks>If the AudioFileLength could not be read the result 'Succeeded' will be False.</remarks>
    Public Function ReadAudioFileLength(filename As String) As TimeSpanResult

        'Check whether the file exists
        'This also takes into account any file that cannot be found over the network
        If ___BRGeneral.GetFileLength(filename) <= 0 Then
            ' A TimeSpan of -1 second is the not-succeeded result throughout. A missing file and
            ' one whose reported length is zero both end here.
            Return New TimeSpanResult(TimeSpan.FromSeconds(-1)) ' Not Succeeded
        End If

        'Otherwise it exists and is fully syncronised on the network
        Dim ext = ".wav"
        ' If the extension cannot be read, the default '.wav' sends the file to the BRAudio5
        ' branch.
        Try
            ext = Path.GetExtension(filename).ToLower
        Catch ex As Exception

        End Try

        Select Case ext
            Case ".opus"
                Try
                    ' The result is built before Close so that TotalTime is read from an open
                    ' reader.
                    Using reader As New OpusWaveReader(filename)
                        Dim result As New TimeSpanResult(reader.TotalTime)
                        reader.Close()
                        Return result
                    End Using
                Catch ex As Exception
                    Dim debugText As String = ___BRDebug.ReportError($"reading the duration from the opus file '{filename}'", ex, True)
                    Return New TimeSpanResult(TimeSpan.FromSeconds(-1), debugText, ex) ' Not Succeeded
                End Try

            Case ".snd" 'SND uses MediaFoundationReader which doesn't work with Multimedia Subsystem
                Try
                    Using reader As New MediaFoundationReader(filename, New MediaFoundationReader.MediaFoundationReaderSettings With {.RequestFloatOutput = False})
                        Return New TimeSpanResult(reader.TotalTime)
                    End Using
                Catch ex As Exception
                    Dim debugText As String = ___BRDebug.ReportError($"reading the duration from the snd file '{filename}'", ex, True)
                    Return New TimeSpanResult(TimeSpan.FromSeconds(-1), debugText, ex) ' Not Succeeded
                End Try

            Case Else
                Try
                    Dim duration As Single = 0
                    ' GetDuration returns 0 on success, with the duration in seconds. Any other
                    ' return, or an exception other than a missing DLL, falls through to the
                    ' general failure below with no error text.
                    If BRAudio5_API.GetDuration(filename, duration) = 0 Then
                        Return New TimeSpanResult(TimeSpan.FromSeconds(duration))
                    End If 'Else fall through (audio file type unknown)

                Catch ex As DllNotFoundException 'This exception gets thrown when the BRAudio5 dll has not been installed
                    Dim debugText As String = ___BRDebug.ReportError($"using a function from the BRAudio5 library, it may not have been installed correctly", ex, True)
                    Return New TimeSpanResult(TimeSpan.FromSeconds(-1), debugText, ex) ' Not Succeeded

                Catch
                    'Fall through
                End Try

        End Select

        'No valid AudioFileLength could be found
        Return New TimeSpanResult(TimeSpan.FromSeconds(-1)) ' Not Succeeded
    End Function

    ''' <summary>
    ''' This function attempts to read the audiofile format from the given file. 
    ''' The audiofile is opened through the Multimedia Subsystem. This works for some audiofile types.
    ''' </summary>
    ''' <param name="audioFilename">The path/filename of the file.</param>
    ''' <returns>An AudioFormat.</returns>
    ''' <remarks>If the AudioFormat could not be read the result on keeping with C++ semantics is null. This means no error was detected yet the data was not read.</remarks>
    Public Function ReadAudioFormatFromAudioFile(audioFilename As String) As AudioFormat

        ' Returns Nothing, not an error, for a missing file and for any failure below.
        If Not File.Exists(audioFilename) Then Return Nothing

        Dim formatType = GetAudioFormatTypeFromFileExtension(audioFilename)

        ' Opus is read with its own reader and always reported as 48 kHz. Only the channel count
        ' comes from the stream.
        If formatType = AudioFormat.FormatTypeEnum.Opus Then
            Try
                Using reader As New OpusWaveReader(audioFilename)
                    With reader
                        Dim opusFormat As New AudioFormat(
                                AudioFormat.FormatTypeEnum.Opus,
                                AudioFormat.SamplerateEnum.FQ_48_KHZ,
                                .WaveFormat.Channels)

                        Dim bitRate = reader.BitRateKbps
                        ' The measured average bit rate is snapped to a nominal rate within these
                        ' inclusive bands: 50 gives 48, 100 gives 96, 260 gives 256. Values in the
                        ' gaps, such as 56 or 200, are kept as measured.
                        If bitRate >= 40 AndAlso bitRate <= 54 Then
                            opusFormat.BitRate = 48
                        ElseIf bitRate >= 58 AndAlso bitRate <= 70 Then
                            opusFormat.BitRate = 64
                        ElseIf bitRate >= 90 AndAlso bitRate <= 104 Then
                            opusFormat.BitRate = 96
                        ElseIf bitRate >= 120 AndAlso bitRate <= 140 Then
                            opusFormat.BitRate = 128
                        ElseIf bitRate >= 240 AndAlso bitRate <= 270 Then
                            opusFormat.BitRate = 256
                        ElseIf bitRate >= 310 AndAlso bitRate <= 330 Then
                            opusFormat.BitRate = 320
                        Else
                            opusFormat.BitRate = .BitRateKbps
                        End If

                        .Close()
                        Return opusFormat
                    End With
                End Using
            Catch
                Return Nothing
            End Try

        End If

        Dim audioFmt As AudioFormat = Nothing

        Dim sourceReader As IMFSourceReader = Nothing
        Dim nativeMediaType As IMFMediaType = Nothing
        Dim mt As MediaType = Nothing

        Try
            ' Deselecting all streams and then selecting the first audio stream leaves only that
            ' one active. GetCurrentMediaType then returns its native type, since no output type
            ' has been set.
            MediaFoundationInterop.MFCreateSourceReaderFromURL(audioFilename, Nothing, sourceReader)
            sourceReader.SetStreamSelection(MediaFoundationInterop.MF_SOURCE_READER_ALL_STREAMS, False)
            sourceReader.SetStreamSelection(MediaFoundationInterop.MF_SOURCE_READER_FIRST_AUDIO_STREAM, True)
            sourceReader.GetCurrentMediaType(MediaFoundationInterop.MF_SOURCE_READER_FIRST_AUDIO_STREAM, nativeMediaType)
            mt = New MediaType(nativeMediaType)

            ' The format type starts from the extension and is only replaced below for subtypes
            ' that say otherwise.
            audioFmt = New AudioFormat(GetAudioFormatTypeFromFileExtension(audioFilename), mt.SampleRate, mt.ChannelCount)

            ' Average bytes per second are turned into kbps, rounded by CInt: 16-bit stereo at
            ' 44100 Hz is 176400 bytes per second, which is 1411.2 and is stored as 1411.
            audioFmt.BitRate = CInt(mt.AverageBytesPerSecond * 8 / 1000)

            Try
                ' Compressed types may have no bits-per-sample value, so a failure here only
                ' leaves BitsPerSample unset.
                audioFmt.BitsPerSample = mt.BitsPerSample
            Catch ex As Exception
                'Unavailable, continue without error
            End Try

            Select Case mt.SubType
                ' PCM keeps the type taken from the extension.
                Case AudioSubtypes.MFAudioFormat_PCM
                    'This is the default WaveFormat
                Case AudioSubtypes.MFAudioFormat_MPEG
                    audioFmt.FormatType = AudioFormat.FormatTypeEnum.Mp2
                Case AudioSubtypes.MFAudioFormat_MP3
                    audioFmt.FormatType = AudioFormat.FormatTypeEnum.Mp3
                ' IMA ADPCM keeps the type taken from the extension and only records the WAV
                ' format tag.
                Case AudioSubtypes.ImaAdpcm
                    audioFmt.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                Case Guid.Parse("{0000f1ac-0000-0010-8000-00aa00389b71}")
                    audioFmt.FormatType = AudioFormat.FormatTypeEnum.Flac
                ' Any subtype not listed marks the file MfCompatible, whatever its extension.
                Case Else
                    audioFmt.FormatType = AudioFormat.FormatTypeEnum.MfCompatible

            End Select

        Catch ex As Exception
            audioFmt = Nothing
        Finally
            ' The COM objects are released in Finally, so a failure part way through still frees
            ' them. The native media type is released through the MediaType wrapper only once that
            ' wrapper exists.
            If sourceReader IsNot Nothing Then
                Marshal.ReleaseComObject(sourceReader)
                sourceReader = Nothing
            End If
            If mt?.MediaFoundationObject IsNot Nothing Then
                Marshal.ReleaseComObject(mt.MediaFoundationObject)
            End If
        End Try

        Return audioFmt
    End Function

    ''' <summary>
    ''' This function attempts to read the audiofile sample count.
    ''' </summary>
    ''' <param name="filename">The name of the file.</param>
    ''' <param name="silentMode">A Boolean that indicates whether errors will be reported in a Message Box or just written to the Debug Log.</param>
    ''' <returns>If successful, the length of the file in samples will be given as an unsigned 64-bit integer (ULong).</returns>
    ''' <remarks>If the AudioFileLength could not be read, this function returns zero.</remarks>
    Public Function ReadAudioFileSampleCount(filename As String, silentMode As Boolean) As ULong
        'Check that the file exists before trying to read it
        'If the file has a network path, then here we can check
        'if it has been downloaded correctly to the local network
        'before attempting to use it.
        If ___BRGeneral.GetFileLength(filename) <= 0 Then
            ' Nothing for a ULong is 0, the same value returned on any failure below.
            Return Nothing
        End If

        'Otherwise it exists and is fully syncronised on the network
        Try
            If filename.ToLower.EndsWith(".opus") Then
                Using reader As New OpusWaveReader(filename)
                    Return reader.SampleCount
                End Using
            End If

            Using reader As New MediaFoundationReader(filename, New MediaFoundationReader.MediaFoundationReaderSettings With {
                .RequestFloatOutput = False
            })
                ' Decoded byte length divided by bytes per frame gives frames, that is samples per
                ' channel: 176400 bytes of 16-bit stereo, with BlockAlign 4, is 44100. For
                ' compressed files this counts decoded PCM frames.
                Return CULng(reader.Length / reader.WaveFormat.BlockAlign)
            End Using

        Catch ex As Exception
            ' silentMode only decides how the error is shown. The return is 0 either way.
            ___BRDebug.ReportError($"reading the sample count from the file {filename}", ex, silentMode)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Stops at the first null. An array with no null, such as a field filled to its full length,
    ''' is returned whole, and a Nothing array, as on an instance never initialized, gives "".
    ''' </summary>
    Private Function GetStringFromNullTerminatedCharArray(sourceChars() As Char) As String
        Try
            Dim s = (New String(sourceChars))
            Dim index = s.IndexOf(ChrW(0), 0)

            If index >= 0 Then
                Return s.Substring(0, index)
            End If
            Return s
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' This procedure writes a given CartChunk to an audio file.
    ''' </summary>
    ''' <param name="filename">The full pathname to the file.</param>
    ''' <param name="cartchunk">The Cartchunk to Write</param>
    ''' <param name="tagText">The Tags to Write</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteCartChunk(filename As String,
                                   cartchunk As CARTCHUNK,
                                   tagText As String,
           silentMode As Boolean) As Boolean


        If Not File.Exists(filename) Then
            ___BRDebug.ReportError($"writing CartChunk to the file '{filename}' because the file does not exist", "", silentMode)
            Return False
        ElseIf (File.GetAttributes(filename) And FileAttributes.ReadOnly) > 0 Then
            ___BRDebug.ReportError($"writing CartChunk to the file '{filename}' because the file is marked as readonly", "", silentMode)
            Return False
        End If

        Dim result As MMSYSERREnum

        ' Passing 0 for the info structure opens the file with default settings, so a 0 handle is
        ' the only sign of failure. Err.LastDllError is read at once, before another platform call
        ' can replace it.
        Dim hmmio = MultimediaMethods.mmioOpenNoMMIOInf(filename, 0, MultimediaMethods.MMIO_READWRITE)
        If hmmio = 0 Then
            Dim w32ex As New Win32Exception(Err.LastDllError)
            ___BRDebug.ReportError($"opening the file '{filename}' to write CartChunk to:{vbLf}{vbLf}{w32ex.Message}.", "", silentMode)
            Return False

        End If

        'check to see it is an audio file
        Dim WaveChunk As New MultimediaMethods.MMCKINFO()
        ' Descending with no parent, from the start of the file, MMIO_FINDRIFF looks for a RIFF
        ' chunk whose form type is WAVE. Any other file stops here before anything is written.
        WaveChunk.fccType = MultimediaMethods.mmioStringToFOURCC("WAVE", 0)
        result = MultimediaMethods.mmioDescend(hmmio, WaveChunk, 0, MultimediaMethods.MMIO_FINDRIFF)
        If result <> 0 Then
            Dim w32ex As New Win32Exception(Err.LastDllError)
            MultimediaMethods.mmioClose(hmmio, 0)
            ___BRDebug.ReportError($"searching the file '{filename}' for the WAVE header whilst attempting to write the CartChunk:{vbLf}{vbLf}{w32ex.Message}.",
               "Multimedia Subsystem error code " & result.ToString, silentMode)
            Return False
        End If

        Dim cartChunkInfo As New MultimediaMethods.MMCKINFO()
        Dim CartExists As Boolean

        cartChunkInfo.ckID = MultimediaMethods.mmioStringToFOURCC("cart", 0)
        ' Descending from the WAVE chunk finds the first 'cart' chunk inside it. On success the
        ' position is at the start of that chunk's data, so the struct overwrites the old data in
        ' place.
        If MultimediaMethods.mmioDescend(hmmio, cartChunkInfo, WaveChunk, MultimediaMethods.MMIO_FINDCHUNK) <> 0 Then
            'CartChunk doesn't exist, so create it
            MultimediaMethods.mmioSeek(hmmio, 0, 2) 'SEEK_END = 2
            ' The seek to end of file just above puts the new chunk after every existing chunk,
            ' the data chunk included. The header is written with size 0, and the real size is
            ' filled in when the chunk is ascended.
            cartChunkInfo.ckID = MultimediaMethods.mmioStringToFOURCC("cart", 0)
            cartChunkInfo.ckSize = 0
            cartChunkInfo.dwFlags = 0
            cartChunkInfo.dwDataOffset = 0
            cartChunkInfo.fccType = 0
            result = mmioCreateChunk(hmmio, cartChunkInfo, 0)

            If result <> 0 Then
                Dim w32ex As New Win32Exception(Err.LastDllError)
                MultimediaMethods.mmioAscend(hmmio, WaveChunk, 0)
                MultimediaMethods.mmioClose(hmmio, 0)

                ___BRDebug.ReportError($"attempting to create the CartChunk in the file '{filename}':{vbLf}{vbLf}{w32ex.Message}.",
                   "Multimedia Subsystem error code " & result.ToString, silentMode)
                Return False
            End If
        Else
            CartExists = True
        End If

        'If here then either a CartChunk exists or a new one was successfully created
        Dim writelen As Integer
        ' A new chunk has ckSize 0, so the whole marshalled struct of 2048 bytes is written. An
        ' existing chunk only gets as many struct bytes as it already holds, so the write stays
        ' inside it: an existing 1500-byte chunk takes the first 1500 bytes of the struct.
        writelen = Marshal.SizeOf(cartchunk)
        If cartChunkInfo.ckSize > 0 Then
            writelen = Math.Min(cartChunkInfo.ckSize, Marshal.SizeOf(cartchunk))
        End If

        Dim written = mmioWrite(hmmio, cartchunk, writelen)

        ' mmioWrite returns -1 on failure. On this and every later exit the chunks are ascended
        ' innermost first, in the reverse order of descent, before the handle is closed.
        If written = -1 Then
            mmioAscend(hmmio, cartChunkInfo, 0)
            mmioAscend(hmmio, WaveChunk, 0)
            mmioClose(hmmio, 0)
            ___BRDebug.ReportError($"writing CartChunk to the file '{filename}' because nothing was written to the file", "", silentMode)
            Return False
        End If

        'if cartchunk existed then any old data needs 
        'to be overwritten else append it
        If CartExists Then
            'cartChunk existed...append pad the string to the remaining CartChunk size
            writelen = cartChunkInfo.ckSize - written
        Else
            'create CartChunk...calc space neeed for string 5x requested size)
            'Literally only 30kb
            writelen = Math.Max(30 * 1024, (CInt(tagText.Length * 5)))
        End If

        ' Bytes still to fill after the struct. For an existing chunk this is its old size minus
        ' what was written, so the tag text is cut or space-padded to end exactly where the old
        ' chunk ended and the size does not change: an old size of 4096 with 2048 written leaves
        ' 2048 characters. For a new chunk it is 30 KB, or five times the text length when that is
        ' larger: 10,000 characters give 50,000 bytes of text followed by spaces. When this is
        ' zero or less, as when an existing chunk is no longer than the struct, no text is
        ' written.
        If writelen > 0 Then
            'Chars contained in CartChunk
            tagText = Strings.Left(tagText, writelen).PadRight(writelen)

            If tagText > "" Then
                If mmioWrite(hmmio, tagText, tagText.Count) = -1 Then
                    mmioAscend(hmmio, cartChunkInfo, 0)
                    mmioAscend(hmmio, WaveChunk, 0)
                    mmioClose(hmmio, 0)
                    Return False
                End If
            End If
        End If
        'RIFF Chunk so all done
        cartChunkInfo.dwFlags = cartChunkInfo.dwFlags Or MultimediaMethods.MMIO_DIRTY
        ' MMIO_DIRTY makes mmioAscend take the current position as the end of the chunk data and
        ' rewrite ckSize if it changed, adding a pad byte when the size is odd.
        mmioAscend(hmmio, cartChunkInfo, 0)

        ' The WAVE size must cover the whole file, including a cart chunk just appended at the
        ' end, so the position is moved to end of file before the RIFF chunk is ascended as dirty.
        mmioSeek(hmmio, 0, 2)
        WaveChunk.dwFlags = WaveChunk.dwFlags Or MultimediaMethods.MMIO_DIRTY
        mmioAscend(hmmio, WaveChunk, 0)

        mmioClose(hmmio, 0)
        hmmio = 0
        Return True


    End Function

    ''' <summary>
    ''' This procedure writes a given BEXTChunk to an audio file.
    ''' </summary>
    ''' <param name="filename">The full pathname to the file.</param>
    ''' <param name="bextChunk">The BEXTChunk to write.</param>
    ''' <returns>True if the BEXTChunk was OK - it is either already existed so it was updated, or one has been successfully created</returns>
    ''' <remarks></remarks>
    Public Function WriteBEXTChunk(filename As String,
                                   bextChunk As BEXTCHUNK,
           silentMode As Boolean) As Boolean


        If Not File.Exists(filename) Then
            ___BRDebug.ReportError($"writing Broadcast Wave information to the file '{filename}' because the file does not exist", "", silentMode)
            Return False
        ElseIf (File.GetAttributes(filename) And FileAttributes.ReadOnly) > 0 Then
            ___BRDebug.ReportError($"writing Broadcast Wave information to the file '{filename}' because the file is marked as readonly", "", silentMode)
            Return False
        End If

        Dim result As MMSYSERREnum

        Dim hmmio = MultimediaMethods.mmioOpenNoMMIOInf(filename, 0, MultimediaMethods.MMIO_READWRITE)
        If hmmio = 0 Then
            ___BRDebug.ReportError($"opening the file '{filename}' to write Broadcast Wave information to.", "", silentMode)
            Return False
        End If

        'check to see it is an audio file
        Dim WaveChunk As New MMCKINFO()
        WaveChunk.fccType = MultimediaMethods.mmioStringToFOURCC("WAVE", 0)
        result = MultimediaMethods.mmioDescend(hmmio, WaveChunk, 0, MultimediaMethods.MMIO_FINDRIFF)
        If result <> 0 Then
            MultimediaMethods.mmioClose(hmmio, 0)
            ___BRDebug.ReportError($"searching the file '{filename}' for the WAVE header whilst attempting to write the Broadcast Wave information.",
               "Multimedia Subsystem error code " & result.ToString, silentMode)
            Return False
        End If

        Dim BEXTchunkInf As New MMCKINFO()
        Dim bextExists As Boolean

        BEXTchunkInf.ckID = MultimediaMethods.mmioStringToFOURCC("bext", 0)
        If MultimediaMethods.mmioDescend(hmmio, BEXTchunkInf, WaveChunk, MultimediaMethods.MMIO_FINDCHUNK) <> 0 Then
            'BEXTchunk doesn't exist, so create it
            MultimediaMethods.mmioSeek(hmmio, 0, 2) 'SEEK_END = 2
            BEXTchunkInf.ckID = MultimediaMethods.mmioStringToFOURCC("bext", 0)
            BEXTchunkInf.ckSize = 0
            BEXTchunkInf.dwFlags = 0
            BEXTchunkInf.dwDataOffset = 0
            BEXTchunkInf.fccType = 0
            result = mmioCreateChunk(hmmio, BEXTchunkInf, 0)

            If result <> 0 Then
                MultimediaMethods.mmioAscend(hmmio, WaveChunk, 0)
                MultimediaMethods.mmioClose(hmmio, 0)
                ___BRDebug.ReportError($"attempting to create the Broadcast Wave information in the file '{filename}'", "Multimedia Subsystem error code " & result.ToString, silentMode)
                Return False
            End If
        Else
            bextExists = True
        End If

        'If here then either a BEXTchunk exists or a new one was successfully created
        Dim writelen As Integer
        ' The marshalled struct is 602 bytes. An existing chunk gets at most its own size of it,
        ' and a new one gets all 602.
        writelen = Marshal.SizeOf(bextChunk)
        If BEXTchunkInf.ckSize > 0 Then
            writelen = Math.Min(BEXTchunkInf.ckSize, Marshal.SizeOf(bextChunk))
        End If

        Dim written = mmioWrite(hmmio, bextChunk, writelen)

        If written = -1 Then
            MultimediaMethods.mmioAscend(hmmio, BEXTchunkInf, 0)
            MultimediaMethods.mmioAscend(hmmio, WaveChunk, 0)
            MultimediaMethods.mmioClose(hmmio, 0)
            ___BRDebug.ReportError($"writing Broadcast Wave information to the file '{filename}' because nothing was written to the file", "", silentMode)
            Return False
        End If

        'if bextChunk existed then any old data needs 
        'to be overwritten else append
        If bextExists AndAlso (written < BEXTchunkInf.ckSize) Then mmioSeek(hmmio, BEXTchunkInf.ckSize - written, 1)

        'BEXTchunk done
        BEXTchunkInf.dwFlags = BEXTchunkInf.dwFlags Or MultimediaMethods.MMIO_DIRTY
        ' The forward seek just above skips any unwritten tail of an existing chunk, so the
        ' position sits at its old end. This ascend therefore keeps the old size and leaves those
        ' bytes as they were: with an existing 700 bytes and 602 written, the seek moves 98 bytes
        ' on.
        MultimediaMethods.mmioAscend(hmmio, BEXTchunkInf, 0)

        ' As for the cart chunk, the RIFF size is rewritten from the end-of-file position.
        MultimediaMethods.mmioSeek(hmmio, 0, 2)
        WaveChunk.dwFlags = WaveChunk.dwFlags Or MultimediaMethods.MMIO_DIRTY
        MultimediaMethods.mmioAscend(hmmio, WaveChunk, 0)

        MultimediaMethods.mmioClose(hmmio, 0)
        hmmio = 0
        Return True
    End Function

    'TagLib# Reading Tags
    'These methods use TagLib#, a dedicated audio file tags library
    Public Function ReadMetadataWithTagLib(path As String) As ObjectResult(Of MetadataTag)
        ' EnterMethod2 is paired with ExitMethod2 in Finally, so every return and exception path
        ' closes it.
        ___BRDebug.EnterMethod2()

        Try
            Using tlFile As TagLib.File = TagLib.File.Create(path)
                Dim metaData As New MetadataTag

                With tlFile.Tag
                    metaData.Album = .Album
                    metaData.Comment = .Comment
                    ' List fields are only appended when the file has values, and the MetadataTag
                    ' lists are added to, not replaced.
                    If .Composers.Any() Then
                        metaData.Composers.Value.AddRange(.Composers)
                    End If
                    metaData.Copyright = .Copyright
                    If .Genres.Any() Then
                        metaData.Genres.Value.AddRange(.Genres)
                    End If
                    metaData.ISRC = .ISRC

                    ' Only an Ogg file's tag is a GroupedComment. For other formats this is
                    ' Nothing and the Xiph fields are skipped.
                    Dim xiphTag = TryCast(tlFile.Tag, TagLib.Ogg.GroupedComment)
                    If xiphTag IsNot Nothing Then
                        Dim firstXiphComment = xiphTag.Comments.FirstOrDefault
                        If firstXiphComment IsNot Nothing Then
                            'Get the old ISRC
                            If String.IsNullOrWhiteSpace(metaData.ISRC) Then
                                ' The ISRC in the first Xiph comment is used only when the general
                                ' tag gave none. MEDIA_ITEM_XML stays Nothing when the field is
                                ' absent.
                                metaData.ISRC = firstXiphComment.ISRC
                            End If
                            'Get the Media Item XML
                            metaData.MediaItemXml = firstXiphComment.GetField("MEDIA_ITEM_XML").FirstOrDefault
                        End If
                    End If

                    If .Performers.Any() Then
                        metaData.Performers.Value.AddRange(.Performers)
                    End If
                    metaData.Publisher = .Publisher
                    metaData.Subtitle = .Subtitle
                    metaData.Title = .Title
                    metaData.Year = .Year
                End With

                Return New ObjectResult(Of MetadataTag)(metaData)
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of MetadataTag)(ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try
    End Function

    'TagLib# Writing MetaTags
    'These methods use TagLib#, a dedicated audio file tags library
    Public Function WriteMetadataWithTagLib(path As String, tag As MetadataTag) As BooleanResult
        ___BRDebug.EnterMethod2()

        Try
            Using tlFile As TagLib.File = TagLib.File.Create(path)

                With tlFile.Tag
                    ' Every field is overwritten, so empty values in tag clear what the file held.
                    .Title = tag.Title
                    .Performers = tag.Performers.Value.ToArray
                    .Subtitle = tag.Subtitle
                    .Album = tag.Album
                    .Publisher = tag.Publisher
                    .Composers = tag.Composers.Value.ToArray
                    .Copyright = tag.Copyright
                    .ISRC = tag.ISRC
                    .Genres = tag.Genres.Value.ToArray
                    .Year = tag.Year
                    .Comment = tag.Comment

                    ' Media Item XML is only written for .ogg and .opus files, chosen by
                    ' extension.
                    Dim formatType = GetAudioFormatTypeFromFileExtension(path)

                    'Write Media Item XML
                    If formatType = AudioFormat.FormatTypeEnum.Ogg OrElse
                                    formatType = AudioFormat.FormatTypeEnum.Opus Then
                        Dim xiphTag = TryCast(tlFile.Tag, TagLib.Ogg.GroupedComment)
                        If xiphTag IsNot Nothing Then
                            Dim firstXiphComment = xiphTag.Comments.FirstOrDefault
                            ' A missing MediaItemXml is written as an empty field rather than left
                            ' out.
                            If firstXiphComment IsNot Nothing Then
                                'Set the Media Item XML
                                firstXiphComment.SetField("MEDIA_ITEM_XML", {If(tag.MediaItemXml, "")})
                                'Set the old ISRC
                                If String.IsNullOrWhiteSpace(tlFile.Tag.ISRC) Then
                                    firstXiphComment.ISRC = tag.ISRC
                                End If
                            End If
                        End If
                    End If

                End With

                ' Nothing reaches the file until Save, so an exception while setting fields leaves
                ' it unchanged.
                tlFile.Save()
            End Using

            Return BooleanResult.TrueResult
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New BooleanResult(ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

#End Region 'WAVE File IO

#Region "File Utilities"

    ''' <summary>
    ''' This function attempts to create a new, blank Wav file of specified format and with no data.
    ''' This is achieved by the the Multimedia Subsystem.
    ''' Synchonise seconds scripts use CopyAudioFileToAudioFileNAudio to create and leave encoding files to the transcoding end.
    ''' </summary>
    ''' <param name="filename">The path/filename of the file.</param>
    ''' <param name="sampleRate">Audio sample rate.</param>
    ''' <param name="channels">Number of audio channels.</param>
    ''' <param name="formatTag">Audio Format Tag.</param>
    ''' <returns>A Boolean: Succeeded.</returns>
    ''' <remarks></remarks>
    Public Function CreateWavFile(filename As String, 'path & name of file to create
           sampleRate As AudioFormat.SamplerateEnum, 'sample rate of format
           channels As AudioFormat.ChannelsEnum, 'stereo or mono
           formatTag As AudioFormat.WavFormatTagsEnum) As Boolean


        ___BRDebug.EnterMethod()

        Dim result As MMSYSERREnum

        ' Each precondition returns False before any ACM or file work. sampleRate and channels are
        ' only checked for 0 here, not against the supported lists.
        If filename = "" Then
            ___BRDebug.ExitMethod("No filename")
            Return False
        End If

        If sampleRate = 0 Then
            ___BRDebug.ExitMethod("No Sample Rate")
            Return False
        End If

        If channels = 0 Then
            ___BRDebug.ExitMethod("No channels")
            Return False
        End If

        'establish our required format e.g. 44.1khz, 2 channels, MS_ADPCM
        'and ask windows to offer the closest compatable format we can have

        'create the requested format and the suggested format
        Dim reqwfx As New WAVEFORMATEX() 'Our requested format
        Dim sugwfx As New WAVEFORMATEX() 'The suggested compatable format

        'Setup our required format
        reqwfx.wFormatTag = WaveFormats.PCM
        reqwfx.nChannels = CType(channels, UShort)
        reqwfx.nSamplesPerSec = CType(sampleRate, UInteger)
        ' The request is 16-bit PCM: 44100 Hz stereo gives 176400 bytes per second and a block
        ' align of 4.
        reqwfx.nAvgBytesPerSec = CType(CInt(sampleRate) * CInt(channels) * 2, UInteger)
        reqwfx.nBlockAlign = CType(CInt(channels) * 2, UShort)
        reqwfx.wBitsPerSample = 16 'probably safe for PCM
        reqwfx.cbSize = 0 'PCM
        reqwfx.SetAutoParams()

        'setup the suggested format with our required parameters
        sugwfx.wFormatTag = WaveFormats.PCM
        ' Only tag, channels and rate are fixed. The zeroed fields are left for acmFormatSuggest
        ' to fill.
        sugwfx.nChannels = reqwfx.nChannels
        sugwfx.nSamplesPerSec = reqwfx.nSamplesPerSec
        sugwfx.nAvgBytesPerSec = 0
        sugwfx.nBlockAlign = 0
        sugwfx.wBitsPerSample = 0
        sugwfx.cbSize = 0
        sugwfx.SetAutoParams()

        ' The first suggestion is a PCM format that ACM supports at the requested rate and
        ' channels. It becomes the source for the second suggestion below.
        result = MultimediaMethods.acmFormatSuggest(Nothing, reqwfx, sugwfx, Marshal.SizeOf(sugwfx), FormatSuggestMasks.ACM_FORMATSUGGESTF_WFORMATTAG _
         Or FormatSuggestMasks.ACM_FORMATSUGGESTF_NCHANNELS Or FormatSuggestMasks.ACM_FORMATSUGGESTF_NSAMPLESPERSEC)

        If result <> MMSYSERREnum.MMSYSERR_NOERROR Then
            ___BRDebug.ExitMethod("acmForatSuggestFailed result=" & result.ToString)
            Return False
        End If

        'find out the format type
        'could ask it for a certain format but I only suppport a limited amount of formats
        'so i'll search through those looking for a match. I start with no format.
        Dim formatDetails = New ACMFORMATTAGDETAILS()
        ' Sizes the name buffer to its marshalled length before the struct is passed.
        formatDetails.Initialize()
        formatDetails.dwFormatTag = formatTag
        formatDetails.cbFormatSize = 0
        formatDetails.cStandardFormats = 0
        formatDetails.dwFormatTagIndex = 0
        formatDetails.fdwSupport = 0
        formatDetails.cbStruct = Marshal.SizeOf(formatDetails)

        ' A failure here means no installed ACM driver knows formatTag. Nothing has been allocated
        ' or created yet.
        result = MultimediaMethods.acmFormatTagDetailsFN(Nothing, formatDetails, ACM_FORMATTAGDETAILSF_FORMATTAG)
        If result <> MMSYSERREnum.MMSYSERR_NOERROR Then
            ___BRDebug.ExitMethod("acmFormatTagDetails failed - result=" & result.ToString)
            Return False
        End If

        'format exists 
        'and we know how much space is needed for format info 
        'this is required as adpcm has an extended header with optional info
        'see http://support.microsoft.com/kb/257866
        Dim cbFormatSize As Integer = formatDetails.cbFormatSize


        ' Allocate big enough for structure and any extension. 
        Dim allocSize As Integer = cbFormatSize

        'ADPCM's extended header needs 2 more bytes than the base structure
        If allocSize < Marshal.SizeOf(reqwfx) Then allocSize = Marshal.SizeOf(reqwfx)

        'Allocate enough storage for the waveformatex
        Dim pwfx As IntPtr = Marshal.AllocHGlobal(allocSize)

        'Setup the format
        reqwfx.wFormatTag = formatDetails.dwFormatTag
        ' The destination is fixed to the requested tag with the suggested channels and rate.
        ' Block align, byte rate and bits are zeroed for ACM to choose. The buffer is at least the
        ' marshalled WAVEFORMATEX size, so copying the struct into it fits even when the tag's own
        ' format size is smaller.
        reqwfx.nChannels = sugwfx.nChannels
        reqwfx.nSamplesPerSec = sugwfx.nSamplesPerSec
        reqwfx.nAvgBytesPerSec = 0
        reqwfx.nBlockAlign = 0
        reqwfx.wBitsPerSample = 0
        reqwfx.cbSize = 0

        'Copy our WaveFormatFx structure into allocated memory
        Marshal.StructureToPtr(reqwfx, pwfx, True)

        'send the suggest format and the pointer to its space
        result = MultimediaMethods.acmFormatSuggestDestVal(Nothing, sugwfx, pwfx.ToInt32(), cbFormatSize, FormatSuggestMasks.ACM_FORMATSUGGESTF_WFORMATTAG _
         Or FormatSuggestMasks.ACM_FORMATSUGGESTF_NCHANNELS Or FormatSuggestMasks.ACM_FORMATSUGGESTF_NSAMPLESPERSEC)

        Dim fileCreated As Boolean = False

        ' On success pwfx holds a format of the requested tag, cbFormatSize bytes long, that ACM
        ' can convert to from the PCM suggestion.
        If result = MMSYSERREnum.MMSYSERR_NOERROR Then
            'We now have a pointer pwfx that points to a format that is suitable to write the file in
            'if we change lib to the bios we can iterrate through suggestions, not necessary here as
            'I only support a few wav types which i've already selected.

            Dim mi As MMIOINFO = New MultimediaMethods.MMIOINFO()
            mi.Initialize()

            ' MMIO_CREATE creates the file, or empties one that already exists, before the chunks
            ' are written.
            Dim hmmio As Integer = MultimediaMethods.mmioOpen(filename, mi, MultimediaMethods.MMIO_CREATE Or MultimediaMethods.MMIO_READWRITE)
            If hmmio <> 0 Then
                'worked okay so set file position to 0
                MultimediaMethods.mmioSeek(hmmio, 0, 0)

                Dim ck As MultimediaMethods.MMCKINFO = New MultimediaMethods.MMCKINFO()
                ' The RIFF form type is WAVE, with size 0. The real size is set when ck is
                ' ascended last.
                ck.fccType = MultimediaMethods.mmioStringToFOURCC("WAVE", 0)
                ck.ckSize = 0

                'no datakeeping...creates a wave chunk??
                result = MultimediaMethods.mmioCreateChunk(hmmio, ck, MultimediaMethods.MMIO_CREATERIFF)

                If result = MMSYSERREnum.MMSYSERR_NOERROR Then

                    Dim fmtCk As MultimediaMethods.MMCKINFO = New MultimediaMethods.MMCKINFO()
                    ' The fmt chunk must come before the data chunk, so it is created, written and
                    ' ascended first.
                    fmtCk.ckID = MultimediaMethods.mmioStringToFOURCC("fmt ", 0)
                    fmtCk.ckSize = 0

                    'no data keeping...creates the format chunk??
                    result = MultimediaMethods.mmioCreateChunk(hmmio, fmtCk, 0)

                    If result = MMSYSERREnum.MMSYSERR_NOERROR Then
                        'while writing to the file, avoid midway error handling

                        'need to determine useful size of our format
                        'so I query the acm for it's general ability
                        'and work out how much support hoops i need to jump through...
                        result = MultimediaMethods.mmioWrite(hmmio, pwfx, cbFormatSize)

                        ' Ascending a chunk made by mmioCreateChunk writes its true size, so fmt
                        ' ends up cbFormatSize bytes, plus a pad byte if that is odd.
                        result = MultimediaMethods.mmioAscend(hmmio, fmtCk, 0)
                        If result = MMSYSERREnum.MMSYSERR_NOERROR Then
                            Dim dataCk As MultimediaMethods.MMCKINFO = New MultimediaMethods.MMCKINFO()
                            dataCk.ckID = MultimediaMethods.mmioStringToFOURCC("data", 0)
                            dataCk.ckSize = 0
                            ' An empty data chunk. Ascended straight away, it keeps size 0, so the
                            ' file holds a header and no audio.
                            result = MultimediaMethods.mmioCreateChunk(hmmio, dataCk, 0)
                            If result = MMSYSERREnum.MMSYSERR_NOERROR Then
                                result = MultimediaMethods.mmioGetInfo(hmmio, mi, 0)
                                If result = MMSYSERREnum.MMSYSERR_NOERROR Then
                                    result = MultimediaMethods.mmioAscend(hmmio, dataCk, 0)
                                    If result = MMSYSERREnum.MMSYSERR_NOERROR Then
                                        ' The RIFF chunk is ascended last so that its size covers
                                        ' fmt and data.
                                        result = MultimediaMethods.mmioAscend(hmmio, ck, 0)
                                        fileCreated = (result = MMSYSERREnum.MMSYSERR_NOERROR)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                MultimediaMethods.mmioClose(hmmio, 0)
                hmmio = 0
            End If
        End If

        ' Freed after the file is closed, on every path that allocated it.
        Marshal.FreeHGlobal(pwfx)
        ___BRDebug.ExitMethod()

        'True only when a Wav file exists with the specified parameters...
        Return fileCreated
    End Function

    Public Function CreateAudioFile(filename As String, audioFormat As AudioFormat, SilentMode As Boolean) As Boolean

        ___BRDebug.EnterMethod()

        ' A missing audio format is reported and refused before any file is touched.
        If audioFormat Is Nothing Then
            ___BRDebug.ReportError("creating the file '" & filename & "'",
                                 "No Audio Format has been specified",
                                 SilentMode
                                 )
            ___BRDebug.ExitMethod("No audioformat")
            Return False
        End If

        Dim success As Boolean
        Try
            ' An existing file is deleted first, and if that fails nothing is created. This also
            ' means the IMA ADPCM branch, which opens with OpenOrCreate and does not truncate,
            ' always starts from an empty file.
            If File.Exists(filename) Then
                GeneralEx.DFSDelete(filename)
            End If
        Catch ex As Exception
            ___BRDebug.ReportError($"deleting the old file '{filename}'",
                                 ex,
                                 SilentMode,
             False)
            ___BRDebug.ExitMethod("Failed to delete old file")
            Return False
        End Try


        'Create new files
        Try
            Select Case audioFormat.FormatType

                Case AudioFormat.FormatTypeEnum.Wav
                    Select Case audioFormat.WavFormatTag
                        Case AudioFormat.WavFormatTagsEnum.PCM
                            Dim pcmFormat As New WaveFormat(audioFormat.SampleRate, audioFormat.Channels)

                            Using wavWriter As New WaveFileWriter(filename, pcmFormat)

                                ' One frame of silence is written so the data chunk is not empty:
                                ' 2 bytes for mono, 4 for stereo.
                                If audioFormat.Channels = AudioFormat.ChannelsEnum.Mono Then
                                    wavWriter.WriteSample(0.0F)
                                Else
                                    wavWriter.WriteSamples({0.0F, 0.0F}, 0, 2)
                                End If

                                ' Leaving a Using block by GoTo still disposes the writer, so the
                                ' file is finished and closed before success is set.
                                GoTo Case_FileSuccess
                            End Using

                        Case AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                            ' IMA ADPCM cannot be written directly, so silence in a default PCM
                            ' format is converted to imaFormat and copied into the writer.
                            Dim imaFormat As WaveFormat = CopyAudioFileNAudio.GetImaAdpcmWaveFormat(audioFormat)

                            Using outputStream As New IO.FileStream(filename, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, FileShare.None)

                                'NAudio can only use the imaWaveFormat by copying from one stream to another
                                'it's not possible to open a silence file direct in imaADPCM format
                                Using src As New WaveFormatConversionStream(imaFormat, New LimitedSilenceWaveProviderStream(New WaveFormat(), CUInt(100 * audioFormat.Channels))),
                                      wavWriter As New WaveFileWriter(outputStream, imaFormat)

                                    src.CopyTo(wavWriter)
                                End Using

                                GoTo Case_FileSuccess
                            End Using

                    End Select
                Case AudioFormat.FormatTypeEnum.Mp3
                    Dim mp3Format As New WaveFormat(audioFormat.SampleRate, 16, audioFormat.Channels)

                    Using mp3FileWriter As New NAudio.Lame.LameMP3FileWriter(filename, mp3Format, audioFormat.BitRate)

                        ' 576 zero bytes are 288 16-bit samples, which is 144 frames in stereo.
                        ' They pass through the encoder as silence.
                        mp3FileWriter.Write(Array.CreateInstance(GetType(Byte), 576), 0, 576)

                        GoTo Case_FileSuccess
                    End Using

            End Select

            ' Reached for any format type not handled above, such as Ogg or Flac. A Return inside
            ' Try still runs Finally, which logs the failure.
            ___BRDebug.ReportError("creating the new audio file " & filename, "Unsupported format", SilentMode)

            Return False

' Every successful branch jumps here, so success only becomes True after that branch's writer has
' been disposed.
Case_FileSuccess:
            success = True

        Catch ex As Exception
            ___BRDebug.ReportError("creating the new audio file " & filename, ex, SilentMode)
        Finally
            ' An exception leaves success False, so the method returns False after reporting it.
            If success Then
                ___BRDebug.Append("Close the audio file")
                ___BRDebug.ExitMethod("Finished OK")
            Else
                ___BRDebug.ExitMethod("Failed to create file")
            End If
        End Try

        Return success
    End Function

#End Region 'File Utilities

End Module

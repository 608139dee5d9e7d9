#Region "Option Statements"

Option Explicit On
Option Infer On

#End Region

#Region "Imports"

Imports System.Runtime.InteropServices

#End Region

''' <summary>
''' Provides methods to access the windows multimedia API, and similar references
''' </summary>
Public Module MultimediaApi

    ''' <summary>
    ''' Passed as a device ID, -1 selects the system wave mapper instead of a numbered device.
    ''' </summary>
    Public Const WAVE_MAPPER As Integer = -1

    ' * constants used with waveOutGetDevCaps and WAVEOUTCAPS structure
    Public Enum WaveFormatsEnum
        WAVE_INVALIDFORMAT = &H0 '       /* invalid format */
        WAVE_FORMAT_1M16 = &H4 '         /* 11.025kHz, Mono, 16-bit  */
        WAVE_FORMAT_1S16 = &H8 '         /* 11.025kHz, Stereo, 16-bit */
        WAVE_FORMAT_2M16 = &H40 '        /* 22.05kHz, Mono, 16-bit  */
        WAVE_FORMAT_2S16 = &H80 '        /* 22.05kHz, Stereo, 16-bit */
        WAVE_FORMAT_4M16 = &H400 '       /* 44.1kHz, Mono, 16-bit  */
        WAVE_FORMAT_4S16 = &H800 '       /* 44.1kHz, Stereo, 16-bit */
        WAVE_FORMAT_96M16 = &H40000     '  /* 96kHz, Mono, 16-bit */
        WAVE_FORMAT_96S16 = &H80000     '  /* 96kHz, Stereo, 16-bit */
        WAVE_FORMAT_48M16 = &H4000     '  /* 48kHz, Mono, 16-bit */
        WAVE_FORMAT_48S16 = &H8000     '  /* 48kHz, Stereo, 16-bit */
    End Enum

    ''' <summary>
    ''' Format tags written to WAVEFORMATEX.wFormatTag.
    ''' </summary>
    Public Enum WaveFormats
        PCM = 1 ' WAVE_FORMAT_PCM
    End Enum

    Public Enum MMSYSERREnum

        ' general error return values */
        MMSYSERR_BASE = 0
        ''' <summary>
        ''' This equals MMSYSERR_BASE, and the API calls in this module compare their results
        ''' against it.
        ''' </summary>
        MMSYSERR_NOERROR = 0 '/* no error */
        MMSYSERR_ERROR = (MMSYSERR_BASE + 1) '/* unspecified error */
        MMSYSERR_BADDEVICEID = (MMSYSERR_BASE + 2) '/* device ID out of range */
        MMSYSERR_NOTENABLED = (MMSYSERR_BASE + 3) '/* driver failed enable */
        MMSYSERR_ALLOCATED = (MMSYSERR_BASE + 4) '/* device already allocated */
        MMSYSERR_INVALHANDLE = (MMSYSERR_BASE + 5) '/* device handle is invalid */
        MMSYSERR_NODRIVER = (MMSYSERR_BASE + 6) '/* no device driver present */
        MMSYSERR_NOMEM = (MMSYSERR_BASE + 7) '/* memory allocation error */
        MMSYSERR_NOTSUPPORTED = (MMSYSERR_BASE + 8) '/* function isn't supported */
        MMSYSERR_BADERRNUM = (MMSYSERR_BASE + 9) '/* error value out of range */
        MMSYSERR_INVALFLAG = (MMSYSERR_BASE + 10) '/* invalid flag passed */
        MMSYSERR_INVALPARAM = (MMSYSERR_BASE + 11) '/* invalid parameter passed */
        MMSYSERR_HANDLEBUSY = (MMSYSERR_BASE + 12) '/* handle being used */
        '/* simultaneously on another */
        '/* thread (eg callback) */
        MMSYSERR_INVALIDALIAS = (MMSYSERR_BASE + 13) '/* specified alias not found */
        ''' <summary>
        ''' This shares the value 13 with MMSYSERR_INVALIDALIAS, so turning 13 back into a name may
        ''' give either one.
        ''' </summary>
        MMSYSERR_LASTERROR = (MMSYSERR_BASE + 13) '/* last error in range */
    End Enum

    Public Enum MediaTypeEnum
        Unknown = 0
        AudioFile = 1
        VideoFile = 2
        Audio = AudioFile
        Video = VideoFile
    End Enum

#Region " WaveFormat Functions/types "

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure WAVEFORMATEX
        Public wFormatTag As UShort
        Public nChannels As UShort
        Public nSamplesPerSec As UInteger
        Public nAvgBytesPerSec As UInteger
        Public nBlockAlign As UShort
        Public wBitsPerSample As UShort
        Public cbSize As UShort

#Disable Warning IDE1006 ' Naming Styles
        ''' <summary>
        ''' Set nChannels, wBitsPerSample and nSamplesPerSec first. For example, 2 channels at 16
        ''' bits gives nBlockAlign 4, and at 44100 Hz that gives nAvgBytesPerSec 176400.
        ''' </summary>
        Public Sub SetAutoParams()
#Enable Warning IDE1006 ' Naming Styles
            nBlockAlign = nChannels * (wBitsPerSample \ 8)
            nAvgBytesPerSec = nBlockAlign * nSamplesPerSec
            cbSize = 0
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure WAVEOUTCAPS
        Public wMid As Short
        Public wPid As Short
        Public vDriverVersion As Integer
        ''' <summary>
        ''' This is a fixed buffer of 32 characters, and the native size passed in uSize depends on
        ''' it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
        Public szPname As String
        Public dwFormats As Integer
        Public wChannels As Short
        Public wReserved As Short
        Public dwSupport As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure WAVEINCAPS
        Public wMid As Short
        Public wPid As Short
        Public vDriverVersion As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
        Public szPname As String
        Public dwFormats As Integer
        Public wChannels As Short
        Public wReserved As Short
    End Structure

    Public Function GetWaveOutDeviceName(iDevice As Integer) As String
        Dim caps As WAVEOUTCAPS = New WAVEOUTCAPS()
        ' Any failure, including a device index that is out of range, returns "" rather than
        ' throwing.
        If waveOutGetDevCaps(iDevice, caps, CInt(Marshal.SizeOf(caps))) = MMSYSERREnum.MMSYSERR_NOERROR Then
            Return caps.szPname
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns a count of all suitable output devices that match the parameters specified
    ''' </summary>
    ''' <param name="minimumSampleRate">The minimum sample rate required</param>
    ''' <param name="minimumChannels">The minimum number of channels required</param>
    ''' <param name="returnLastDeviceIndex">The last suitable device index counted</param>
    ''' <returns>The number of suitable devices, or negative value on error</returns>
    Public Function GetNumberSuitableWaveOutDevices(minimumSampleRate As AudioFormat.SamplerateEnum, minimumChannels As AudioFormat.ChannelsEnum, ByRef returnLastDeviceIndex As Integer) As Integer
        Dim testFormat As UInt32 = 0
        Select Case CType(minimumSampleRate, Integer)
            Case 96000 : testFormat = 256 * 1024
            Case 48000 : testFormat = 16 * 1024
            Case 44100 : testFormat = 1024
            Case 22050 : testFormat = 64
            Case 11025 : testFormat = 4
            Case Else : Return -1
        End Select
        ' The rate bit is multiplied by the numeric value of the channel enum. Only the five rates
        ' listed above are accepted; any other rate returns -1 and leaves returnLastDeviceIndex
        ' unchanged.
        testFormat *= CInt(minimumChannels)
        Dim d As WAVEOUTCAPS
        Dim foundDeviceIndex As Integer = -1
        Dim foundDevices As Integer = 0
        ' When no devices exist the loop does not run, so the result is 0 with index -1.
        For i As Integer = 0 To waveOutGetNumDevs() - 1
            d = New WAVEOUTCAPS()
            ' A device counts if dwFormats shares any bit with testFormat. Devices whose caps
            ' query fails are skipped. returnLastDeviceIndex ends as the highest matching index,
            ' or -1 when none match.
            If (waveOutGetDevCaps(i, d, CInt(Marshal.SizeOf(d))) = MMSYSERREnum.MMSYSERR_NOERROR) AndAlso ((d.dwFormats And testFormat) > 0) Then
                foundDeviceIndex = i
                foundDevices += 1
            End If
        Next
        returnLastDeviceIndex = foundDeviceIndex
        Return foundDevices
    End Function

    Public Function GetWaveInDeviceName(iDevice As Integer) As String
        Dim caps As WAVEINCAPS = New WAVEINCAPS()
        ' Any failure, including a device index that is out of range, returns "" rather than
        ' throwing.
        If waveInGetDevCaps(iDevice, caps, CInt(Marshal.SizeOf(caps))) = MMSYSERREnum.MMSYSERR_NOERROR Then
            Return caps.szPname
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns a count of all suitable input devices that match the parameters specified
    ''' </summary>
    ''' <param name="minimumSampleRate">The minimum sample rate required</param>
    ''' <param name="minimumChannels">The minimum number of channels required</param>
    ''' <param name="returnLastDeviceIndex">The last suitable device index counted</param>
    ''' <returns>The number of suitable devices, or negative value on error</returns>
    Public Function GetNumberSuitableWaveInDevices(minimumSampleRate As AudioFormat.SamplerateEnum, minimumChannels As AudioFormat.ChannelsEnum, ByRef returnLastDeviceIndex As Integer) As Integer
        Dim testFormat As UInt32 = 0
        Select Case Val(minimumSampleRate)
            Case 96000 : testFormat = 256 * 1024
            Case 48000 : testFormat = 16 * 1024
            Case 44100 : testFormat = 1024
            Case 22050 : testFormat = 64
            Case 11025 : testFormat = 4
            Case Else : Return -1
        End Select
        testFormat *= CInt(minimumChannels)
        Dim d As WAVEINCAPS
        Dim foundDeviceIndex As Integer = -1
        Dim foundDevices As Integer = 0
        ' When no devices exist the loop does not run, so the result is 0 with index -1.
        For i As Integer = 0 To waveInGetNumDevs() - 1
            d= New WAVEINCAPS()
            If (waveInGetDevCaps(i, d, CInt(Marshal.SizeOf(d))) = MMSYSERREnum.MMSYSERR_NOERROR) AndAlso ((d.dwFormats And testFormat) > 0) Then
                foundDeviceIndex = i
                foundDevices += 1
            End If
        Next
        returnLastDeviceIndex = foundDeviceIndex
        Return foundDevices
    End Function

#End Region

#Region " DLL Imports "

    ''' <summary>
    ''' CharSet.Auto selects the wide entry point on current Windows. The WAVEOUTCAPS structure also
    ''' uses Auto, so the 32-character name buffer is marshalled with the same width.
    ''' </summary>
    <DllImport("winmm.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function waveOutGetDevCaps(uDeviceID As Integer, ByRef lpCaps As WAVEOUTCAPS, uSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' This function has no A/W variants, so the exact name is looked up.
    ''' </summary>
    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Public Function waveOutGetNumDevs() As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function waveInGetDevCaps(uDeviceID As Integer, ByRef lpCaps As WAVEINCAPS, uSize As Integer) As Integer
    End Function

    <DllImport("winmm.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Public Function waveInGetNumDevs() As Integer
    End Function

#End Region

    ''' <summary>
    ''' Gets the media type from the file extension (.WAV, .MP3 == audio, .MP4, .MOV == video)
    ''' </summary>
    ''' <param name="filename"> </param>
    ''' <returns> </returns>
    ''' <remarks>
    ''' Admittedly pretty pathetic at the minute - needs some work...
    ''' </remarks>
    Public Function GetMediaTypeFromFileExtension(filename As String) As MediaTypeEnum

        ' The extension is taken only when a dot appears after the first character. A bare "mp3"
        ' or ".mp3" is kept whole, and the next line adds a leading dot if one is missing. A name
        ' with no extension ends up as "." and returns Unknown.
        If filename.IndexOf(".") > 0 Then filename = IO.Path.GetExtension(filename)
        If Left(filename, 1) <> "." Then filename = "." & filename

        Select Case filename.ToLower
            Case ".wav", ".mp3", ".mp2", ".ogg", ".wma", ".opus", ".flac", ".snd" : Return MediaTypeEnum.AudioFile
            Case ".avi", ".mpg", ".mp4" : Return MediaTypeEnum.VideoFile
            Case Else
                ' Only the extensions that always need MF can make this true here. Every extension
                ' in that function's other branch already matched the audio list above, and this
                ' call receives only the extension, not a real file path.
                If DoesAudioFileNeedMfConversion(filename) Then Return MediaTypeEnum.AudioFile
                Return MediaTypeEnum.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Gets whether an audio file requires Windows Media Foundation to decode, 
    ''' Do not use this to determine whether the format is NOT supported by MF
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    Public Function DoesAudioFileNeedMfConversion(filename As String) As Boolean
        Dim ext As String = Nothing
        Try
            ' A Nothing filename makes ToLower throw, and that exception is caught here, so the
            ' result is False rather than an exception.
            ext = IO.Path.GetExtension(filename).ToLower
        Catch ex As Exception
            Return False
        End Try

        Select Case ext

            Case ".3g2", ".3gp", ".3gp2", ".3gpp", ".aac", ".adts", ".m4a", ".m4v", ".mp4", ".sami", ".smi", ".wma", ".asf"
                ' MP4 and Windows media formats require MF to decode
                Return True

            Case ".wav", ".mp3", ".mp2", ".ogg", ".snd"
                ' File names that cannot be converted to ASCII require MF
                If Not StringWillConvertToASCII(filename) Then Return True

                If ext.Equals(".mp3") Then
                    ' MP3 format requires pre-convert at redirector
                    If Not BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\SmoothStream5", "UseMP3PreConvert", 1) = 0 Then
                        Return True
                    End If
                End If

                ' If we can read the format the file is supported
                Try

                    Dim af = MultimediaMethods.ReadAudioFormatFromAudioFile(filename)
                    ' A header that cannot be read sends the file to MF, and so does an exception
                    ' thrown while reading.
                    If af Is Nothing Then Return True

                    ' MF can't read MP3 with low sample rate
                    If af.FormatType = AudioFormat.FormatTypeEnum.Mp3 AndAlso af.SampleRate < 44100 Then Return True

                Catch ex As Exception
                    Return True
                End Try
                Return False
            Case ".opus"
                ' Opus never goes through MF, not even with a name that will not convert to ASCII,
                ' because that check exists only in the branch above.
                Return False
            Case Else
                ' Format is not recognised, so will probably not work
                Return False

        End Select

    End Function

#Region " File Format Informatino / Names "



    ''' <summary>
    ''' Gets the name of the specified file format
    ''' </summary>
    ''' <param name="formatType">The format to get the name of</param>
    ''' <param name="includeExtension">When true returns the format name with trailing file extension name, when false, returns only the name</param>
    ''' <returns>The name of the format with/without extension, or "" on error</returns>
    Public Function GetAudioFormatName(formatType As AudioFormat.FormatTypeEnum, includeExtension As Boolean) As String
        Select Case formatType
            Case AudioFormat.FormatTypeEnum.Wav : Return "Windows WAV" & If(includeExtension, " (WAV)", "")
            Case AudioFormat.FormatTypeEnum.Mp2 : Return "MPEG Layer 2" & If(includeExtension, " (mp2)", "")
            Case AudioFormat.FormatTypeEnum.Mp3 : Return "MPEG Layer 3" & If(includeExtension, " (mp3)", "")
            Case AudioFormat.FormatTypeEnum.Opus : Return "Opus Audio" & If(includeExtension, " (opus)", "")
            Case AudioFormat.FormatTypeEnum.Flac : Return "Flac Audio" & If(includeExtension, " (flac)", "")
            Case AudioFormat.FormatTypeEnum.Snd : Return "Snd Audio" & If(includeExtension, " (snd)", "")
            Case AudioFormat.FormatTypeEnum.Ogg : Return "Ogg Vorbis" & If(includeExtension, " (Ogg)", "")
        End Select
        Return ""
    End Function


    ''' <summary>
    ''' Returns the file format filter for saving/reading audio 
    ''' </summary>
    ''' <param name="formatType">The format type to return the filter for. For multiple types just call the function multiple times and concatenate the value, or use AudioFormat.FormatTypeEnum.All to concatenate all values</param>
    ''' <returns>Returns the filter string for using in file dialog or empty string on error e.g. "Windows WAV (*.wav)|*.wav"</returns>
    <Obsolete("Use GetImportFormatFilter or GetExportFormatFilter as appropriate", True)>
    Public Function GetFormatFilter(formatType As AudioFormat.FormatTypeEnum, Optional sepChar As String = "|") As String
        Select Case formatType
            Case AudioFormat.FormatTypeEnum.None : Return ""
            Case AudioFormat.FormatTypeEnum.All
                Dim val = ""
                ' All is skipped so the recursion cannot loop. Formats with no name, such as None,
                ' add nothing. Each part is followed by sepChar, so the result has the form "Name
                ' (*.ext)|*.ext|Name (*.ext)|*.ext|" and ends with a separator.
                For Each av As AudioFormat.FormatTypeEnum In [Enum].GetValues(GetType(AudioFormat.FormatTypeEnum)).Cast(Of AudioFormat.FormatTypeEnum).Distinct
                    If av <> AudioFormat.FormatTypeEnum.All Then
                        Dim part = GetFormatFilter(av, sepChar)
                        If part <> "" Then val &= part & sepChar
                    End If
                Next
                Return val
            Case Else
                Dim ct = GetAudioFormatName(formatType, False)
                ' Formats that GetAudioFormatName does not list return "" here. Because False is
                ' passed, the parenthesised suffixes from that function never appear in a filter.
                If ct > "" Then Return ct & " (*." & MultimediaMethods.GetAudioFileExtension(formatType) & ")" & sepChar & "*." & MultimediaMethods.GetAudioFileExtension(formatType)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns the file format filter for saving/reading audio 
    ''' </summary>
    ''' <param name="formatType">The format type to return the filter for. For multiple types just call the function multiple times and concatenate the value, or use AudioFormat.FormatTypeEnum.All to concatenate all values</param>
    ''' <returns>Returns the filter string for using in file dialog or empty string on error e.g. "Windows WAV (*.wav)|*.wav"</returns>    
    Public Function GetImportFormatFilter(formatType As AudioFormat.FormatTypeEnum, Optional sepChar As String = "|") As String
        Select Case formatType
            Case AudioFormat.FormatTypeEnum.None : Return ""
            Case AudioFormat.FormatTypeEnum.All
                Dim val = ""
                ' All is skipped so the recursion cannot loop. Formats with no name add nothing,
                ' and every part is followed by sepChar, so the result ends with a trailing
                ' separator.
                For Each av As AudioFormat.FormatTypeEnum In [Enum].GetValues(GetType(AudioFormat.FormatTypeEnum)).Cast(Of AudioFormat.FormatTypeEnum).Distinct
                    If av <> AudioFormat.FormatTypeEnum.All Then
                        Dim part = GetImportFormatFilter(av, sepChar)
                        If part <> "" Then val &= part & sepChar
                    End If
                Next
                Return val
            Case Else
                Dim ct = GetAudioFormatName(formatType, False)
                ' Formats that GetAudioFormatName does not list return "" here, so they drop out
                ' of the All list.
                If ct > "" Then Return ct & " (*." & MultimediaMethods.GetAudioFileExtension(formatType) & ")" & sepChar & "*." & MultimediaMethods.GetAudioFileExtension(formatType)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Returns ONLY formats that can be exported to
    ''' </summary>
    ''' <param name="formatType">The format type to return the filter for. For multiple types just call the function multiple times and concatenate the value, or use AudioFormat.FormatTypeEnum.All to concatenate all values</param>
    ''' <returns>Returns the filter string for using in file dialog or empty string on error e.g. "Windows WAV (*.wav)|*.wav"</returns>    
    Public Function GetExportFormatFilter(formatType As AudioFormat.FormatTypeEnum, Optional sepChar As String = "|") As String
        Select Case formatType
            Case AudioFormat.FormatTypeEnum.None : Return ""
            Case AudioFormat.FormatTypeEnum.All
                Dim val = ""
                For Each av As AudioFormat.FormatTypeEnum In [Enum].GetValues(GetType(AudioFormat.FormatTypeEnum)).Cast(Of AudioFormat.FormatTypeEnum).Distinct
                    Select Case av
                        ' Skipping these formats applies only when All is requested. A direct call
                        ' with Mp2, Ogg or Flac still returns a filter.
                        Case AudioFormat.FormatTypeEnum.All : Continue For
                        Case AudioFormat.FormatTypeEnum.Mp2 : Continue For
                        Case AudioFormat.FormatTypeEnum.Ogg : Continue For
                        Case AudioFormat.FormatTypeEnum.Flac : Continue For
                        Case AudioFormat.FormatTypeEnum.MfCompatible : Continue For
                    End Select
                    Dim part = GetExportFormatFilter(av, sepChar)
                    If part <> "" Then val &= part & sepChar
                Next
                Return val
            Case Else
                Dim ct = GetAudioFormatName(formatType, False)
                ' Formats that GetAudioFormatName does not list return "" here, so they drop out
                ' of the All list.
                If ct > "" Then Return ct & " (*." & MultimediaMethods.GetAudioFileExtension(formatType) & ")" & sepChar & "*." & MultimediaMethods.GetAudioFileExtension(formatType)
        End Select
        Return ""
    End Function

#End Region


    ''' <summary>
    ''' Calculates the percentages of curr/total
    ''' </summary>
    ''' <param name="curr"> </param>
    ''' <param name="total"> </param>
    ''' <returns>The percentage, or 100 for a division by zero</returns>
    Public Function Percentage(curr As Double, total As Double) As Double
        If total.Equals(0) Then Return 100
        ' For example, 25 of 200 gives 12.5. The ratio goes through ToRange with the bounds 0 and
        ' 100.
        Return ToRange(curr / total * 100, 0, 100)
    End Function

    ''' <summary>
    ''' Converts the supplied linear level 0-100 to db
    ''' </summary>
    ''' <param name="percentage"></param>
    ''' <param name="decimalPlaces"></param>
    ''' <returns></returns>
    Public Function ConvertPercentageToDecibels(percentage As Double, decimalPlaces As Integer) As Double
        Return Math.Round(ConvertPercentageToDecibels(percentage), decimalPlaces)
    End Function

    ''' <summary>
    ''' Converts the supplied linear level 0-100 to db
    ''' </summary>
    ''' <param name="percentage"></param>
    ''' <returns></returns>
    Public Function ConvertPercentageToDecibels(percentage As Double) As Double
        ' A level of zero or below is clamped to 1e-10 so that the log stays finite. That gives a
        ' floor of 20 * log10(1e-12) = -240 dB. For example, 100 gives 0 dB, 50 gives about -6.02
        ' dB, and values above 100 give positive dB.
        If percentage <= 0 Then percentage = 1.0E-10
        Return 20 * (Math.Log(percentage / 100) / Math.Log(10))
    End Function

    ''' <summary>
    ''' Converts the supplied linear level 0-100  to db ( float )
    ''' </summary>
    ''' <param name="percentage"></param>
    ''' <param name="decimalPlaces"></param>
    ''' <returns></returns>
    Public Function ConvertPercentageToDecibelsSng(percentage As Single, decimalPlaces As Integer) As Single
        Return CSng(Math.Round(ConvertPercentageToDecibelsSng(percentage), decimalPlaces))
    End Function

    ''' <summary>
    ''' Converts the supplied linear level 0-100 to db ( float )
    ''' </summary>
    ''' <param name="percentage"></param>
    ''' <returns></returns>
    Public Function ConvertPercentageToDecibelsSng(percentage As Single) As Single
        ' This uses the same floor as the Double version, about -240 dB for a level of zero or
        ' below.
        If percentage <= 0 Then percentage = 1.0E-10F
        Return CSng(20 * (Math.Log(percentage / 100) / Math.Log(10)))
    End Function

    ''' <summary>
    ''' Converts the supplied db value to a linear percentage 0-100
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="decimalPlaces"></param>
    ''' <returns></returns>
    Public Function ConvertDecibelsToPercentage(db As Double, decimalPlaces As Integer) As Double
        Return Math.Round(ConvertDecibelsToPercentage(db), decimalPlaces)
    End Function

    ''' <summary>
    ''' Converts the supplied db value to a linear percentage 0-100
    ''' </summary>
    ''' <param name="db"></param>
    ''' <returns></returns>
    Public Function ConvertDecibelsToPercentage(db As Double) As Double
        ' This is the inverse of ConvertPercentageToDecibels and is not clamped. For example, 0 dB
        ' gives 100, -6.02 dB gives about 50, -240 dB gives 1e-10, and positive dB gives more than
        ' 100.
        Return 100 * 10 ^ (db / 20)
    End Function

    ''' <summary>
    ''' Converts the supplied db value to a linear percentage 0-100 ( float )
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="decimalPlaces"></param>
    ''' <returns></returns>
    Public Function ConvertDecibelsToPercentageSng(db As Single, decimalPlaces As Integer) As Single
        Return CSng(Math.Round(ConvertDecibelsToPercentageSng(db), decimalPlaces))
    End Function

    ''' <summary>
    ''' Converts the supplied db value to a linear percentage 0-100 ( float )
    ''' </summary>
    ''' <param name="db"></param>
    ''' <returns></returns>
    Public Function ConvertDecibelsToPercentageSng(db As Single) As Single
        Return CSng(100 * 10 ^ (db / 20))
    End Function

    ''' <summary>
    ''' Converts the supplied value to log
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Function ConvertToLog(value As Double) As Double
        If value > 0 Then
            ' This is log base 100 scaled by 100. For example, 100 gives 100, 10 gives 50 and 1
            ' gives 0. Inputs between 0 and 1 give negative values, which the next line raises to
            ' 0, and inputs above 100 give more than 100.
            value = Math.Log(value) / Math.Log(100) * 100
        End If
        If value < 0 Then value = 0
        Return value
    End Function


    ''' <summary>
    ''' Gets the maximum level for both channels, plus the sample indices. 
    ''' </summary>
    ''' <param name="buffer"></param>
    ''' <param name="BufLen"></param>
    ''' <param name="NumberChannels"></param>
    ''' <param name="MaxLeftLevel"></param>
    ''' <param name="MaxRightLevel"></param>
    ''' <param name="volStep">To optimise, this the step, in bytes. Only modulo of 4 will allow stereo checking</param>
    ''' <param name="autoTopThresholdFloat"> </param>
    ''' <param name="autoTopSampleIndex"> </param>
    ''' <returns>A value depcting the highest of MaxLeft/Right or -1 on error</returns>
    ''' <remarks>
    ''' </remarks>
    ''' 
    Public Function ScanBufferForMaxLevel(buffer() As Single, BufLen As Integer, NumberChannels As Short, ByRef MaxLeftLevel As Single, ByRef MaxRightLevel As Single, volStep As Short, autoTopThresholdFloat As Single, ByRef autoTopSampleIndex As Integer?) As Single
        ' Both maxima start at 0 and are set before the step checks, so on any error return or an
        ' empty scan they stay at 0.
        MaxLeftLevel = 0
        MaxRightLevel = 0
        If volStep <= 0 Then Return -1
        ' This returns -2, which is separate from the -1 above, so callers can tell a zero or
        ' negative step from one that is not a multiple of 4.
        If (volStep Mod 4) <> 0 Then Return -2

        Dim mxL, mxR As Double
        Dim autoTopThresholdOK As Boolean
        ' BufLen must be at least NumberChannels, because the unsigned conversion of a negative
        ' difference throws an OverflowException. The loop runs while i <= end1, so for stereo the
        ' right-channel read at i + 1 always stays inside BufLen.
        Dim end1 As UInt32 = CUInt(BufLen - NumberChannels)
        ' volStep is in bytes and step1 is in samples. Because volStep is a multiple of 4, step1
        ' is always even, so for interleaved stereo i always lands on a left sample. For example,
        ' volStep 4 gives step1 2, and with BufLen 8 the loop reads pairs at 0, 2, 4 and 6. For
        ' mono the same step skips every other sample.
        Dim step1 As UInt32 = CUInt(volStep / 2)

        Dim i As UInt32 = 0
        While i <= end1

            'Copy the left channel
            mxL = Math.Abs(buffer(CInt(i))) 'Get the left channel

            ' Only the first sample that is strictly above the threshold is recorded, and the left
            ' channel is checked before the right one at the same position. If no sample crosses
            ' it, autoTopSampleIndex keeps whatever the caller passed in.
            If autoTopThresholdOK = False AndAlso mxL > autoTopThresholdFloat Then
                autoTopSampleIndex = CInt(i) : autoTopThresholdOK = True
            End If

            If mxL > MaxLeftLevel Then MaxLeftLevel = CSng(mxL)
            If NumberChannels >= 2 Then
                mxR = Math.Abs(buffer(CInt(i + 1))) 'Get the right channel

                If autoTopThresholdOK = False AndAlso mxR > autoTopThresholdFloat Then
                    autoTopSampleIndex = CInt(i + 1) : autoTopThresholdOK = True
                End If

                If mxR > MaxRightLevel Then MaxRightLevel = CSng(mxR)
            Else
                ' For mono the right level mirrors the left one, so both outputs and the return
                ' value agree.
                MaxRightLevel = MaxLeftLevel

            End If
            i += step1
        End While

        Return Math.Max(MaxLeftLevel, MaxRightLevel)
    End Function


    Public Function GetValidBitrates(format As AudioFormat) As IEnumerable(Of AudioFormat.BitRateEnum)
        Select Case format.FormatType
            Case AudioFormat.FormatTypeEnum.Mp2 : Return {AudioFormat.BitRateEnum.Br48Kbps, AudioFormat.BitRateEnum.Br64Kbps, AudioFormat.BitRateEnum.Br96Kbps, AudioFormat.BitRateEnum.Br128Kbps}
            Case AudioFormat.FormatTypeEnum.Mp3 : Return {AudioFormat.BitRateEnum.Br48Kbps, AudioFormat.BitRateEnum.Br64Kbps, AudioFormat.BitRateEnum.Br96Kbps, AudioFormat.BitRateEnum.Br128Kbps, AudioFormat.BitRateEnum.Br256Kbps, AudioFormat.BitRateEnum.Br320Kbps}
            Case AudioFormat.FormatTypeEnum.Ogg : Return {AudioFormat.BitRateEnum.Br48Kbps, AudioFormat.BitRateEnum.Br64Kbps, AudioFormat.BitRateEnum.Br96Kbps, AudioFormat.BitRateEnum.Br128Kbps}
            Case AudioFormat.FormatTypeEnum.Opus
                ' Channel counts other than mono or stereo get no Opus bitrates.
                If format.Channels = AudioFormat.ChannelsEnum.Mono Then
                    Return {AudioFormat.BitRateEnum.Br48Kbps, AudioFormat.BitRateEnum.Br64Kbps, AudioFormat.BitRateEnum.Br96Kbps, AudioFormat.BitRateEnum.Br128Kbps, AudioFormat.BitRateEnum.Br256Kbps}
                ElseIf format.Channels = AudioFormat.ChannelsEnum.Stereo Then
                    Return {AudioFormat.BitRateEnum.Br48Kbps, AudioFormat.BitRateEnum.Br64Kbps, AudioFormat.BitRateEnum.Br96Kbps, AudioFormat.BitRateEnum.Br128Kbps, AudioFormat.BitRateEnum.Br256Kbps, AudioFormat.BitRateEnum.Br320Kbps}
                Else
                    Return Array.Empty(Of AudioFormat.BitRateEnum)()
                End If
            ' An empty array rather than Nothing lets callers enumerate the result without a null
            ' check, which means no bitrate choice applies.
            Case AudioFormat.FormatTypeEnum.Wav : Return Array.Empty(Of AudioFormat.BitRateEnum)()
            Case Else : Return Array.Empty(Of AudioFormat.BitRateEnum)()
        End Select
    End Function

    Public Function GetValidSampleRates(format As AudioFormat) As IEnumerable(Of AudioFormat.SamplerateEnum)
        Select Case format.FormatType

            ' Opus offers only 48 kHz.
            Case AudioFormat.FormatTypeEnum.Opus : Return {AudioFormat.SamplerateEnum.FQ_48_KHZ}
            Case AudioFormat.FormatTypeEnum.Wav And format.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM : Return {AudioFormat.SamplerateEnum.FQ_22_KHZ, AudioFormat.SamplerateEnum.FQ_44_KHZ, AudioFormat.SamplerateEnum.FQ_48_KHZ}
            Case AudioFormat.FormatTypeEnum.Mp2 : Return {AudioFormat.SamplerateEnum.FQ_22_KHZ, CType(32000, AudioFormat.SamplerateEnum), AudioFormat.SamplerateEnum.FQ_44_KHZ, AudioFormat.SamplerateEnum.FQ_48_KHZ}
            Case Else : Return {AudioFormat.SamplerateEnum.FQ_8_KHZ, AudioFormat.SamplerateEnum.FQ_11_KHZ, AudioFormat.SamplerateEnum.FQ_22_KHZ, AudioFormat.SamplerateEnum.FQ_44_KHZ, AudioFormat.SamplerateEnum.FQ_48_KHZ}
        End Select
    End Function

    Public Function GetValidBitsPerSamples(format As AudioFormat) As IEnumerable(Of Integer)
        Select Case format.FormatType
            Case AudioFormat.FormatTypeEnum.Mp2 : Return {16, 24, 32}
            Case AudioFormat.FormatTypeEnum.Mp3 : Return {16, 24, 32}
            Case AudioFormat.FormatTypeEnum.Opus : Return {16}
            Case AudioFormat.FormatTypeEnum.Flac : Return {16}
            Case AudioFormat.FormatTypeEnum.Wav And format.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM : Return {16}
            Case AudioFormat.FormatTypeEnum.Wav : Return {16, 24, 32}
            Case AudioFormat.FormatTypeEnum.Ogg : Return {16, 24, 32}
            Case Else : Return Array.Empty(Of Integer)()
        End Select
    End Function

End Module

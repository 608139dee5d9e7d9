Imports System.Runtime.InteropServices

''' <summary>
''' Types and constants shared by the engine: the wave formats it hands to WASAPI, the sample and
''' peak values it works with, loops, and the enumerations of sources and end reasons.
''' </summary>
Public NotInheritable Class SmxTypes

  Public Const S_OK As Integer = 0
  ''' <summary>
  ''' One second in 100-ns reference-time units (TimeSpan ticks).
  ''' </summary>
  Public Const ONE_REFERENCE_TIME_IN_SECS As Long = 10000000
  Public Const WAVE_FORMAT_PCM As UShort = 1
  Public Const WAVE_FORMAT_EXTENSIBLE As UShort = &HFFFEUS
  Public Const KSAUDIO_SPEAKER_FRONT_LEFT As UInteger = &H1UI
  Public Const KSAUDIO_SPEAKER_FRONT_RIGHT As UInteger = &H2UI

  ''' <summary>
  ''' None is no source. FileUrl and MFStream are the names the player wrapper gives to AudioFile
  ''' and AudioStream.
  ''' </summary>
  Public Enum AudioSourceTypeEnum As Integer
    None = 0
    AudioFile = 1
    AudioStream = 2
    LineIn = 3
    FileUrl = AudioFile
    MFStream = AudioStream
  End Enum

  Public Enum AudioDeviceType As Integer
    RenderDevice = Smx.DeviceTypeEnum.Render
    CaptureDevice = Smx.DeviceTypeEnum.Capture
  End Enum

  ''' <summary>
  ''' A pair of device channels: pair n is channels 2n+1 and 2n+2.
  ''' </summary>
  Public Enum SmxChannelsEnum As Integer
    Channels1And2 = 0
    Channels3And4 = 1
    Channels5And6 = 2
    Channels7And8 = 3
  End Enum

  ''' <summary>
  ''' Why the audio ended. EndOfFileReached is the name the player wrapper gives to the natural
  ''' end of the source, which the engine calls EndOfSource.
  ''' </summary>
  Public Enum AudioEndReachedReasonEnum As Integer
    None = 0
    EndOfSource = 1
    EndOfFileReached = EndOfSource
    FromCloseMethod = 2
    SourceError = 3
    ReadTimeout = 4
    MaxConnectAttemptsReached = 5
    RenderDeviceError = 6
    CaptureDeviceError = 7
    DeviceRemoved = 8
    SessionDeviceRemoval = 9
    SessionServerShutdown = 10
    SessionFormatChanged = 11
    SessionSessionLogoff = 12
    SessionSessionDisconnected = 13
    SessionExclusiveModeOverride = 14
    MaxDurationReached = 15
    EndTimeReached = 16
  End Enum

  <StructLayout(LayoutKind.Sequential, Pack:=2)>
  Public Structure WAVEFORMATEX
    Public wFormatTag As UShort
    Public nChannels As UShort
    Public nSamplesPerSec As UInteger
    Public nAvgBytesPerSec As UInteger
    Public nBlockAlign As UShort
    Public wBitsPerSample As UShort
    Public cbSize As UShort
  End Structure

  <StructLayout(LayoutKind.Sequential, Pack:=2)>
  Public Structure WAVEFORMATEXTENSIBLE
    Public Format As WAVEFORMATEX
    Public wValidBitsPerSample As UShort
    Public dwChannelMask As UInteger
    Public SubFormat As Guid
  End Structure

  ''' <summary>
  ''' DSPROPERTY_DIRECTSOUNDDEVICE_DESCRIPTION_DATA (dsound.h), which carries the wave device id of
  ''' an endpoint.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
  Public Structure DSPROPERTY_DIRECTSOUNDDEVICE_DESCRIPTION_DATA
    Public Type As Integer
    Public DataFlow As Integer
    Public DeviceId As Guid
    Public Description As IntPtr
    Public [Module] As IntPtr
    Public [Interface] As IntPtr
    Public WaveDeviceId As UInteger
  End Structure

  ''' <summary>
  ''' One 16-bit stereo frame, read as a whole Int32 or as its left and right samples.
  ''' </summary>
  <StructLayout(LayoutKind.Explicit)>
  Public Structure Sample32
    <FieldOffset(0)> Public Sample As Integer
    <FieldOffset(0)> Public Left As Short
    <FieldOffset(2)> Public Right As Short

    Public Sub New(sample As Integer)
      Me.Sample = sample
    End Sub
  End Structure

  ''' <summary>
  ''' The highest left and right sample levels at a point of the audio. LoopIndex is the loop the
  ''' audio was read in, or -1.
  ''' </summary>
  Public Structure SmxPeakValue
    Public ReadOnly Timestamp As TimeSpan
    Public ReadOnly PeakLeft As Short
    Public ReadOnly PeakRight As Short
    Public ReadOnly LoopIndex As Integer

    Public Sub New(timestamp As TimeSpan, peakLeft As Short, peakRight As Short, loopIndex As Integer)
      Me.Timestamp = timestamp
      Me.PeakLeft = peakLeft
      Me.PeakRight = peakRight
      Me.LoopIndex = loopIndex
    End Sub
  End Structure

  ''' <summary>
  ''' A loop of the audio between Start and End, played RepeatCount times.
  ''' </summary>
  Public Class SmxLoop
    Public Property Reference As Integer
    Public Property Start As TimeSpan
    Public Property [End] As TimeSpan
    Public Property RepeatCount As UInteger
    Public Property IsEnabled As Boolean
    ''' <summary>Passes of the loop end that have been played.</summary>
    Public Property RepeatsDone As UInteger
    ''' <summary>Passes of the loop end that have been read from the source.</summary>
    Public Property RepeatsRead As UInteger
    ''' <summary>Repeats counted as done without being played, after an early exit.</summary>
    Public Property RepeatsAdditional As UInteger
    Public Property CurrentIteration As UInteger
    Public Property ExitedType As Smx.LoopExitedType
    Public Property HavePeaks As Boolean
  End Class

End Class

Imports System.Runtime.InteropServices

' Declarations of the WASAPI interfaces and enumerations the engine calls, as the Windows SDK
' defines them (audioclient.h, audiopolicy.h, mmdeviceapi.h). Methods before the last one the
' engine calls are declared so that each keeps its place in the interface's table.
' A method whose HRESULT the engine reads returns it; any other raises a failure as an exception.

Namespace Wasapi

  Public Enum AUDCLNT_SHAREMODE As Integer
    AUDCLNT_SHAREMODE_SHARED = 0
    AUDCLNT_SHAREMODE_EXCLUSIVE = 1
  End Enum

  <Flags>
  Public Enum AudioClientStreamFlags As UInteger
    None = 0
    CrossProcess = &H10000UI
    Loopback = &H20000UI
    EventCallback = &H40000UI
    NoPersist = &H80000UI
    RateAdjust = &H100000UI
    SrcDefaultQuality = &H8000000UI
    AutoConvertPcm = &H80000000UI
  End Enum

  <Flags>
  Public Enum AudioClientBufferFlags As Integer
    None = 0
    AUDCLNT_BUFFERFLAGS_DATA_DISCONTINUITY = 1
    AUDCLNT_BUFFERFLAGS_SILENT = 2
    AUDCLNT_BUFFERFLAGS_TIMESTAMP_ERROR = 4
  End Enum

  Public Enum AudioSessionState As Integer
    AudioSessionStateInactive = 0
    AudioSessionStateActive = 1
    AudioSessionStateExpired = 2
  End Enum

  Public Enum AudioSessionDisconnectReason As Integer
    DeviceRemoval = 0
    ServerShutdown = 1
    FormatChanged = 2
    SessionLogoff = 3
    SessionDisconnected = 4
    ExclusiveModeOverride = 5
  End Enum

  <Flags>
  Public Enum DeviceState As Integer
    DEVICE_STATE_ACTIVE = 1
    DEVICE_STATE_DISABLED = 2
    DEVICE_STATE_NOTPRESENT = 4
    DEVICE_STATE_UNPLUGGED = 8
    DEVICE_STATEMASK_ALL = &HF
  End Enum

  <ComImport, Guid("1CB9AD4C-DBFA-4c32-B178-C2F568A703B2"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioClient
    <PreserveSig> Function Initialize(shareMode As AUDCLNT_SHAREMODE, streamFlags As UInteger, hnsBufferDuration As Long, hnsPeriodicity As Long,
                                      <[In]> ByRef pFormat As SmxTypes.WAVEFORMATEX, <[In]> ByRef audioSessionGuid As Guid) As Integer
    <PreserveSig> Function GetBufferSize(ByRef bufferFrames As UInteger) As Integer
    <PreserveSig> Function GetStreamLatency(ByRef latency As Long) As Integer
    <PreserveSig> Function GetCurrentPadding(ByRef paddingFrames As UInteger) As Integer
    <PreserveSig> Function IsFormatSupported(shareMode As AUDCLNT_SHAREMODE, <[In]> ByRef pFormat As SmxTypes.WAVEFORMATEX, ByRef closestMatch As IntPtr) As Integer
    Sub GetMixFormat(ByRef deviceFormat As IntPtr)
    <PreserveSig> Function GetDevicePeriod(ByRef defaultPeriod As Long, ByRef minimumPeriod As Long) As Integer
    <PreserveSig> Function Start() As Integer
    Sub [Stop]()
    Sub Reset()
    <PreserveSig> Function SetEventHandle(eventHandle As IntPtr) As Integer
    Sub GetService(<[In]> ByRef interfaceId As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef interfacePointer As Object)
  End Interface

  <ComImport, Guid("F294ACFC-3146-4483-A7BF-ADDCA7C260E2"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioRenderClient
    <PreserveSig> Function GetBuffer(numFramesRequested As UInteger, ByRef dataBufferPointer As IntPtr) As Integer
    Sub ReleaseBuffer(numFramesWritten As UInteger, bufferFlags As AudioClientBufferFlags)
  End Interface

  <ComImport, Guid("CD63314F-3FBA-4a1b-812C-EF96358728E7"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioClock
    Sub GetFrequency(ByRef frequency As ULong)
    Sub GetPosition(ByRef devicePosition As ULong, ByRef qpcPosition As ULong)
    <PreserveSig> Function GetCharacteristics(ByRef characteristics As UInteger) As Integer
  End Interface

  <ComImport, Guid("93014887-242D-4068-8A15-CF5E93B90FE3"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioStreamVolume
    <PreserveSig> Function GetChannelCount(ByRef count As UInteger) As Integer
    <PreserveSig> Function SetChannelVolume(index As UInteger, level As Single) As Integer
  End Interface

  <ComImport, Guid("24918ACC-64B3-37C1-8CA9-74A66E9957A8"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioSessionEvents
    Sub OnDisplayNameChanged(<[In], MarshalAs(UnmanagedType.LPWStr)> displayName As String, <[In]> ByRef eventContext As Guid)
    Sub OnIconPathChanged(<[In], MarshalAs(UnmanagedType.LPWStr)> iconPath As String, <[In]> ByRef eventContext As Guid)
    Sub OnSimpleVolumeChanged(<[In]> volume As Single, <[In], MarshalAs(UnmanagedType.Bool)> isMuted As Boolean, <[In]> ByRef eventContext As Guid)
    Sub OnChannelVolumeChanged(<[In]> channelCount As UInteger, <[In]> newVolumes As IntPtr, <[In]> channelIndex As UInteger, <[In]> ByRef eventContext As Guid)
    Sub OnGroupingParamChanged(<[In]> ByRef groupingId As Guid, <[In]> ByRef eventContext As Guid)
    Sub OnStateChanged(<[In]> state As AudioSessionState)
    Sub OnSessionDisconnected(<[In]> disconnectReason As AudioSessionDisconnectReason)
  End Interface

  <ComImport, Guid("F4B1A599-7266-4319-A8CA-E70ACB11E8CD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IAudioSessionControl
    <PreserveSig> Function GetState(ByRef state As AudioSessionState) As Integer
    <PreserveSig> Function GetDisplayName(ByRef displayName As IntPtr) As Integer
    <PreserveSig> Function SetDisplayName(<MarshalAs(UnmanagedType.LPWStr)> displayName As String, <[In]> ByRef eventContext As Guid) As Integer
    <PreserveSig> Function GetIconPath(ByRef iconPath As IntPtr) As Integer
    <PreserveSig> Function SetIconPath(<MarshalAs(UnmanagedType.LPWStr)> iconPath As String, <[In]> ByRef eventContext As Guid) As Integer
    <PreserveSig> Function GetGroupingParam(ByRef groupingId As Guid) As Integer
    <PreserveSig> Function SetGroupingParam(<[In]> ByRef groupingId As Guid, <[In]> ByRef eventContext As Guid) As Integer
    Sub RegisterAudioSessionNotification(client As IAudioSessionEvents)
    Sub UnregisterAudioSessionNotification(client As IAudioSessionEvents)
  End Interface

End Namespace

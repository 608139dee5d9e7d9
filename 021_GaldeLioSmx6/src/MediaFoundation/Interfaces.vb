Imports System.Runtime.InteropServices
Imports GaldeLio.Smx6.COM

' Declarations of the Media Foundation and MMDevice interfaces the engine calls, as the Windows
' SDK defines them (mfidl.h, mfobjects.h, mfreadwrite.h, mmdeviceapi.h). Methods before the last
' one the engine calls are declared so that each keeps its place in the interface's table; an
' interface derived from IMFAttributes repeats its methods, as COM interop needs.
' A method whose HRESULT the engine reads returns it; any other raises a failure as an exception.

Namespace MediaFoundation

  Public Enum DataFlow As Integer
    Render = 0
    Capture = 1
    All = 2
  End Enum

  Public Enum Role As Integer
    Console = 0
    Multimedia = 1
    Communications = 2
  End Enum

  <Flags>
  Public Enum MF_SOURCE_READER_FLAG As Integer
    None = 0
    MF_SOURCE_READERF_ERROR = &H1
    MF_SOURCE_READERF_ENDOFSTREAM = &H2
    MF_SOURCE_READERF_NEWSTREAM = &H4
    MF_SOURCE_READERF_NATIVEMEDIATYPECHANGED = &H10
    MF_SOURCE_READERF_CURRENTMEDIATYPECHANGED = &H20
    MF_SOURCE_READERF_STREAMTICK = &H100
    MF_SOURCE_READERF_ALLEFFECTSREMOVED = &H200
  End Enum

  Public Enum MediaEventType As Integer
    MEUnknown = 0
    MEError = 1
    MEExtendedType = 2
    MENonFatalError = 3
    MEBufferingStarted = 122
    MEBufferingStopped = 123
    MEConnectStart = 124
    MEConnectEnd = 125
    MEReconnectStart = 126
    MEReconnectEnd = 127
    MESourceUnknown = 200
    MESourceStarted = 201
    MEStreamStarted = 202
    MESourceSeeked = 203
    MEStreamSeeked = 204
    MENewStream = 205
    MEUpdatedStream = 206
    MESourceStopped = 207
    MEStreamStopped = 208
    MESourcePaused = 209
    MEStreamPaused = 210
    MEEndOfPresentation = 211
    MEEndOfStream = 212
    MESourceMetadataChanged = 221
  End Enum

  Public NotInheritable Class ErrorCodes
    Public Const S_OK As Integer = 0
    Public Const E_NOTIMPL As Integer = &H80004001
  End Class

  ''' <summary>
  ''' Counters of a network source (MFNETSOURCE_STATISTICS). The totals carry the counts of
  ''' earlier connections.
  ''' </summary>
  Public Class NetworkSourceStatistics
    Public Property ReceivedPackets As Integer
    Public Property LostPackets As Integer
    Public Property AverageBandwidth As Integer
    Public Property BytesReceived As ULong
    Public Property BufferProgress As Integer
    Public Property ReceivedPacketsTotal As Long
    Public Property LostPacketsTotal As ULong
    Public Property BytesReceivedTotal As ULong
  End Class

  <ComImport, Guid("BCDE0395-E52F-467C-8E3D-C4579291692E")>
  Public Class MMDeviceEnumerator
  End Class

  <ComImport, Guid("A95664D2-9614-4F35-A746-DE8DB63617E6"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMMDeviceEnumerator
    Sub EnumAudioEndpoints(dataFlow As DataFlow, stateMask As Wasapi.DeviceState, ByRef devices As IMMDeviceCollection)
    Sub GetDefaultAudioEndpoint(dataFlow As DataFlow, role As Role, ByRef endpoint As IMMDevice)
    Sub GetDevice(<MarshalAs(UnmanagedType.LPWStr)> id As String, ByRef device As IMMDevice)
    <PreserveSig> Function RegisterEndpointNotificationCallback(client As IMMNotificationClient) As Integer
    Sub UnregisterEndpointNotificationCallback(client As IMMNotificationClient)
  End Interface

  <ComImport, Guid("0BD7A1BE-7A1A-44DB-8397-CC5392387B5E"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMMDeviceCollection
    Sub GetCount(ByRef numDevices As Integer)
    Sub Item(deviceNumber As Integer, ByRef device As IMMDevice)
  End Interface

  <ComImport, Guid("D666063F-1587-4E43-81F1-B948E807363F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMMDevice
    Sub Activate(<[In]> ByRef id As Guid, clsCtx As CLS_CTX, activationParams As IntPtr, <MarshalAs(UnmanagedType.IUnknown)> ByRef interfacePointer As Object)
    Sub OpenPropertyStore(stgmAccess As StorageAccessMode, ByRef properties As IPropertyStore)
    Sub GetId(ByRef id As IntPtr)
    <PreserveSig> Function GetState(ByRef state As Wasapi.DeviceState) As Integer
  End Interface

  <ComImport, Guid("7991EEC9-7E89-4D85-8390-6C703CEC60C0"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMMNotificationClient
    Sub OnDeviceStateChanged(<MarshalAs(UnmanagedType.LPWStr)> deviceId As String, newState As Wasapi.DeviceState)
    Sub OnDeviceAdded(<MarshalAs(UnmanagedType.LPWStr)> pwstrDeviceId As String)
    Sub OnDeviceRemoved(<MarshalAs(UnmanagedType.LPWStr)> deviceId As String)
    Sub OnDefaultDeviceChanged(flow As DataFlow, role As Role, <MarshalAs(UnmanagedType.LPWStr)> defaultDeviceId As String)
    Sub OnPropertyValueChanged(<MarshalAs(UnmanagedType.LPWStr)> pwstrDeviceId As String, key As PropertyKey)
  End Interface

  <ComImport, Guid("2cd2d921-c447-44a7-a13c-4adabfc247e3"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFAttributes
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    Sub GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger)
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    Sub SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer)
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    Sub SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid)
    Sub SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String)
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    Sub SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr)
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
  End Interface

  <ComImport, Guid("44ae0fa8-ea31-4109-8d2e-4cae4997c555"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMediaType
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    Sub GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger)
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    Sub SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer)
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    Sub SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid)
    Sub SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String)
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    Sub SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr)
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
  End Interface

  <ComImport, Guid("045FA593-8799-42b8-BC8D-8968C6453507"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMediaBuffer
    Sub Lock(ByRef buffer As IntPtr, ByRef maxLength As Integer, ByRef currentLength As Integer)
    Sub Unlock()
    <PreserveSig> Function GetCurrentLength(ByRef currentLength As Integer) As Integer
    Sub SetCurrentLength(currentLength As Integer)
  End Interface

  <ComImport, Guid("c40a00f2-b93a-4d80-ae8c-5a1c634f58e4"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFSample
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    <PreserveSig> Function GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger) As Integer
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    <PreserveSig> Function SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer) As Integer
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    <PreserveSig> Function SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid) As Integer
    <PreserveSig> Function SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String) As Integer
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    <PreserveSig> Function SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr) As Integer
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
    <PreserveSig> Function GetSampleFlags(ByRef sampleFlags As Integer) As Integer
    <PreserveSig> Function SetSampleFlags(sampleFlags As Integer) As Integer
    <PreserveSig> Function GetSampleTime(ByRef sampleTime As Long) As Integer
    Sub SetSampleTime(sampleTime As Long)
    Sub GetSampleDuration(ByRef sampleDuration As Long)
    Sub SetSampleDuration(sampleDuration As Long)
    <PreserveSig> Function GetBufferCount(ByRef bufferCount As Integer) As Integer
    <PreserveSig> Function GetBufferByIndex(index As Integer, ByRef buffer As IMFMediaBuffer) As Integer
    Sub ConvertToContiguousBuffer(ByRef buffer As IMFMediaBuffer)
    Sub AddBuffer(buffer As IMFMediaBuffer)
  End Interface

  <ComImport, Guid("DF598932-F10C-4E39-BBA2-C308F101DAA3"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMediaEvent
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    <PreserveSig> Function GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger) As Integer
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    <PreserveSig> Function SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer) As Integer
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    <PreserveSig> Function SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid) As Integer
    <PreserveSig> Function SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String) As Integer
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    <PreserveSig> Function SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr) As Integer
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
    Shadows Sub [GetType](ByRef eventType As MediaEventType)
    <PreserveSig> Function GetExtendedType(ByRef extendedType As Guid) As Integer
    Sub GetStatus(ByRef status As Integer)
  End Interface

  <ComImport, Guid("56c03d9c-9dbb-45f5-ab4b-d80f47c05938"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFStreamDescriptor
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    <PreserveSig> Function GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger) As Integer
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    <PreserveSig> Function SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer) As Integer
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    <PreserveSig> Function SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid) As Integer
    <PreserveSig> Function SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String) As Integer
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    <PreserveSig> Function SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr) As Integer
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
    Sub GetStreamIdentifier(ByRef streamIdentifier As UInteger)
  End Interface

  <ComImport, Guid("03cb2711-24d7-4db6-a17f-f3a7a479a536"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFPresentationDescriptor
    <PreserveSig> Function GetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function GetItemType(<[In]> ByRef guidKey As Guid, ByRef type As Integer) As Integer
    <PreserveSig> Function CompareItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr, ByRef result As Boolean) As Integer
    <PreserveSig> Function Compare(theirs As IMFAttributes, matchType As Integer, ByRef result As Boolean) As Integer
    <PreserveSig> Function GetUINT32(<[In]> ByRef guidKey As Guid, ByRef value As UInteger) As Integer
    <PreserveSig> Function GetUINT64(<[In]> ByRef guidKey As Guid, ByRef value As ULong) As Integer
    <PreserveSig> Function GetDouble(<[In]> ByRef guidKey As Guid, ByRef value As Double) As Integer
    <PreserveSig> Function GetGUID(<[In]> ByRef guidKey As Guid, ByRef value As Guid) As Integer
    <PreserveSig> Function GetStringLength(<[In]> ByRef guidKey As Guid, ByRef length As Integer) As Integer
    <PreserveSig> Function GetString(<[In]> ByRef guidKey As Guid, value As IntPtr, size As Integer, ByRef length As Integer) As Integer
    <PreserveSig> Function GetAllocatedString(<[In]> ByRef guidKey As Guid, ByRef value As IntPtr, ByRef length As Integer) As Integer
    <PreserveSig> Function GetBlobSize(<[In]> ByRef guidKey As Guid, ByRef size As Integer) As Integer
    <PreserveSig> Function GetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer, ByRef blobSize As Integer) As Integer
    <PreserveSig> Function GetAllocatedBlob(<[In]> ByRef guidKey As Guid, ByRef buffer As IntPtr, ByRef size As Integer) As Integer
    <PreserveSig> Function GetUnknown(<[In]> ByRef guidKey As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef value As Object) As Integer
    <PreserveSig> Function SetItem(<[In]> ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function DeleteItem(<[In]> ByRef guidKey As Guid) As Integer
    <PreserveSig> Function DeleteAllItems() As Integer
    <PreserveSig> Function SetUINT32(<[In]> ByRef guidKey As Guid, value As Integer) As Integer
    <PreserveSig> Function SetUINT64(<[In]> ByRef guidKey As Guid, value As Long) As Integer
    <PreserveSig> Function SetDouble(<[In]> ByRef guidKey As Guid, value As Double) As Integer
    <PreserveSig> Function SetGUID(<[In]> ByRef guidKey As Guid, <[In]> ByRef value As Guid) As Integer
    <PreserveSig> Function SetString(<[In]> ByRef guidKey As Guid, <MarshalAs(UnmanagedType.LPWStr)> value As String) As Integer
    <PreserveSig> Function SetBlob(<[In]> ByRef guidKey As Guid, buffer As IntPtr, size As Integer) As Integer
    <PreserveSig> Function SetUnknown(<[In]> ByRef guidKey As Guid, unknown As IntPtr) As Integer
    <PreserveSig> Function LockStore() As Integer
    <PreserveSig> Function UnlockStore() As Integer
    <PreserveSig> Function GetCount(ByRef items As Integer) As Integer
    <PreserveSig> Function GetItemByIndex(index As Integer, ByRef guidKey As Guid, valuePtr As IntPtr) As Integer
    <PreserveSig> Function CopyAllItems(destination As IMFAttributes) As Integer
    <PreserveSig> Function GetStreamDescriptorCount(ByRef descriptorCount As UInteger) As Integer
    Sub GetStreamDescriptorByIndex(index As UInteger, <MarshalAs(UnmanagedType.Bool)> ByRef selected As Boolean, ByRef descriptor As IMFStreamDescriptor)
  End Interface

  <ComImport, Guid("279a808d-aec7-40c8-9c6b-a6b492c78a66"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMediaSource
    <PreserveSig> Function GetEvent(flags As Integer, ByRef mediaEvent As IMFMediaEvent) As Integer
    <PreserveSig> Function BeginGetEvent(callback As IntPtr, <MarshalAs(UnmanagedType.IUnknown)> state As Object) As Integer
    <PreserveSig> Function EndGetEvent(result As IMFAsyncResult, ByRef mediaEvent As IMFMediaEvent) As Integer
    <PreserveSig> Function QueueEvent(eventType As MediaEventType, <[In]> ByRef extendedType As Guid, status As Integer, value As IntPtr) As Integer
    <PreserveSig> Function GetCharacteristics(ByRef characteristics As Integer) As Integer
    Sub CreatePresentationDescriptor(ByRef presentationDescriptor As IMFPresentationDescriptor)
    <PreserveSig> Function Start(presentationDescriptor As IMFPresentationDescriptor, <[In]> ByRef timeFormat As Guid, startPosition As IntPtr) As Integer
    <PreserveSig> Function [Stop]() As Integer
    <PreserveSig> Function Pause() As Integer
    Sub Shutdown()
  End Interface

  <ComImport, Guid("F88CFB8C-EF16-4991-B450-CB8C69E51704"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMetadata
    <PreserveSig> Function SetLanguage(<MarshalAs(UnmanagedType.LPWStr)> rfc1766 As String) As Integer
    <PreserveSig> Function GetLanguage(ByRef rfc1766 As IntPtr) As Integer
    <PreserveSig> Function GetAllLanguages(ByRef languages As PropVariant) As Integer
    <PreserveSig> Function SetProperty(<MarshalAs(UnmanagedType.LPWStr)> name As String, ByRef value As PropVariant) As Integer
    Sub GetProperty(<MarshalAs(UnmanagedType.LPWStr)> name As String, ByRef value As PropVariant)
    <PreserveSig> Function DeleteProperty(<MarshalAs(UnmanagedType.LPWStr)> name As String) As Integer
    Sub GetAllPropertyNames(ByRef names As PropVariant)
  End Interface

  <ComImport, Guid("56181D2D-E221-4adb-B1C8-3CEE6A53F76F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFMetadataProvider
    Sub GetMFMetadata(presentationDescriptor As IMFPresentationDescriptor, streamIdentifier As UInteger, flags As UInteger, ByRef metadata As IMFMetadata)
  End Interface

  <ComImport, Guid("ac6b7889-0740-4d51-8619-905994a55cc6"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFAsyncResult
    <PreserveSig> Function GetState(<MarshalAs(UnmanagedType.IUnknown)> ByRef state As Object) As Integer
    <PreserveSig> Function GetStatus() As Integer
  End Interface

  <ComImport, Guid("a27003cf-2354-4f2a-8d6a-ab7cff15437e"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFAsyncCallback
    <PreserveSig> Function GetParameters(ByRef flags As UIntPtr, ByRef queue As UIntPtr) As Integer
    Sub Invoke(asyncResult As IMFAsyncResult)
  End Interface

  <ComImport, Guid("FBE5A32D-A497-4b61-BB85-97B1A848A6E3"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFSourceResolver
    <PreserveSig> Function CreateObjectFromURL(<MarshalAs(UnmanagedType.LPWStr)> url As String, flags As UInteger, props As IPropertyStore, ByRef objectType As Integer, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
    <PreserveSig> Function CreateObjectFromByteStream(byteStream As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> url As String, flags As UInteger, props As IPropertyStore, ByRef objectType As Integer, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
    Sub BeginCreateObjectFromURL(<MarshalAs(UnmanagedType.LPWStr)> url As String, flags As UInteger, props As IPropertyStore, <MarshalAs(UnmanagedType.IUnknown)> ByRef cancelCookie As Object, callback As IntPtr, state As IntPtr)
    <PreserveSig> Function EndCreateObjectFromURL(result As IMFAsyncResult, ByRef objectType As Integer, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
    <PreserveSig> Function BeginCreateObjectFromByteStream(byteStream As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> url As String, flags As UInteger, props As IPropertyStore, <MarshalAs(UnmanagedType.IUnknown)> ByRef cancelCookie As Object, callback As IntPtr, state As IntPtr) As Integer
    <PreserveSig> Function EndCreateObjectFromByteStream(result As IMFAsyncResult, ByRef objectType As Integer, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
    Sub CancelObjectCreation(<MarshalAs(UnmanagedType.IUnknown)> cancelCookie As Object)
  End Interface

  <ComImport, Guid("70ae66f2-c809-4e4f-8915-bdcb406b7993"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFSourceReader
    <PreserveSig> Function GetStreamSelection(streamIndex As UInteger, <MarshalAs(UnmanagedType.Bool)> ByRef selected As Boolean) As Integer
    Sub SetStreamSelection(streamIndex As UInteger, <MarshalAs(UnmanagedType.Bool)> selected As Boolean)
    <PreserveSig> Function GetNativeMediaType(streamIndex As UInteger, mediaTypeIndex As UInteger, ByRef mediaType As IMFMediaType) As Integer
    Sub GetCurrentMediaType(streamIndex As UInteger, ByRef mediaType As IMFMediaType)
    Sub SetCurrentMediaType(streamIndex As UInteger, reserved As IntPtr, mediaType As IMFMediaType)
    Sub SetCurrentPosition(<[In]> ByRef timeFormat As Guid, position As IntPtr)
    Sub ReadSample(streamIndex As UInteger, controlFlags As UInteger, actualStreamIndex As IntPtr, streamFlags As IntPtr, timestamp As IntPtr, sample As IntPtr)
    Sub Flush(streamIndex As UInteger)
    <PreserveSig> Function GetServiceForStream(streamIndex As UInteger, <[In]> ByRef guidService As Guid, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
    <PreserveSig> Function GetPresentationAttribute(streamIndex As UInteger, <[In]> ByRef guidAttribute As Guid, ByRef attribute As PropVariant) As Integer
  End Interface

  <ComImport, Guid("deec8d99-fa1d-4d82-84c2-2c8969944867"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFSourceReaderCallback
    Sub OnReadSample(hrStatus As Integer, dwStreamIndex As UInteger, dwStreamFlags As MF_SOURCE_READER_FLAG, llTimestamp As Long, pSample As IMFSample)
    Sub OnFlush(dwStreamIndex As UInteger)
    Sub OnEvent(dwStreamIndex As UInteger, pEvent As IMFMediaEvent)
  End Interface

  <ComImport, Guid("CF839FE6-8C2A-4DD2-B6EA-C22D6961AF05"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IMFSourceReaderCallback2
    Sub OnReadSample(hrStatus As Integer, dwStreamIndex As UInteger, dwStreamFlags As MF_SOURCE_READER_FLAG, llTimestamp As Long, pSample As IMFSample)
    Sub OnFlush(dwStreamIndex As UInteger)
    Sub OnEvent(dwStreamIndex As UInteger, pEvent As IMFMediaEvent)
    Sub OnTransformChange()
    Sub OnStreamError(dwStreamIndex As UInteger, hrStatus As Integer)
  End Interface

End Namespace

Imports System.Runtime.InteropServices
Imports GaldeLio.Smx6.MediaFoundation

''' <summary>
''' Platform calls the engine makes into Media Foundation, the property system, MMCSS and the
''' loader, declared as the Windows SDK defines them.
''' </summary>
Friend NotInheritable Class NativeMethods

  <DllImport("mfplat.dll")>
  Friend Shared Function MFStartup(version As Integer, flags As UInteger) As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFShutdown() As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFCreateAttributes(ByRef attributes As IMFAttributes, initialSize As Integer) As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFCreateMediaType(ByRef mediaType As IMFMediaType) As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFCreateSourceResolver(ByRef sourceResolver As IMFSourceResolver) As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFCreateSample(ByRef sample As IMFSample) As Integer
  End Function

  <DllImport("mfplat.dll")>
  Friend Shared Function MFCreateMemoryBuffer(maxLength As UInteger, ByRef buffer As IMFMediaBuffer) As Integer
  End Function

  <DllImport("mf.dll")>
  Friend Shared Function MFCreateDeviceSource(attributes As IMFAttributes, ByRef source As IMFMediaSource) As Integer
  End Function

  <DllImport("mf.dll")>
  Friend Shared Function MFGetService(<MarshalAs(UnmanagedType.IUnknown)> obj As Object, <[In]> ByRef guidService As Guid, <[In]> ByRef riid As Guid,
                                      <MarshalAs(UnmanagedType.IUnknown)> ByRef serviceObject As Object) As Integer
  End Function

  <DllImport("mfreadwrite.dll")>
  Friend Shared Function MFCreateSourceReaderFromMediaSource(mediaSource As IMFMediaSource, attributes As IMFAttributes, ByRef sourceReader As IMFSourceReader) As Integer
  End Function

  <DllImport("propsys.dll")>
  Friend Shared Function PSCreateMemoryPropertyStore(<[In]> ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
  End Function

  <DllImport("avrt.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
  Friend Shared Function AvSetMmThreadCharacteristics(taskName As String, ByRef taskIndex As UInteger) As IntPtr
  End Function

  <DllImport("avrt.dll", SetLastError:=True)>
  Friend Shared Function AvRevertMmThreadCharacteristics(avrtHandle As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
  End Function

  <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
  Friend Shared Function LoadLibraryW(fileName As String) As IntPtr
  End Function

  <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
  Friend Shared Function GetProcAddress(hModule As IntPtr, procName As String) As IntPtr
  End Function

  <DllImport("kernel32.dll", SetLastError:=True)>
  Friend Shared Function FreeLibrary(hModule As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
  End Function

End Class

''' <summary>
''' The COM class factory (unknwn.h), used to reach the DirectSound private property set.
''' </summary>
<ComImport, Guid("00000001-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IClassFactory
  <PreserveSig> Function CreateInstance(<MarshalAs(UnmanagedType.IUnknown)> outer As Object, <[In]> ByRef riid As Guid, <MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer
  <PreserveSig> Function LockServer(<MarshalAs(UnmanagedType.Bool)> lock As Boolean) As Integer
End Interface

''' <summary>
''' The kernel-streaming property set (dsound.h), read for the wave device id of an endpoint.
''' </summary>
<ComImport, Guid("31EFAC30-515C-11d0-A9AA-00AA0061BE93"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IKsPropertySet
  <PreserveSig> Function [Set](<[In]> ByRef propertySet As Guid, propertyId As Integer, instanceData As IntPtr, instanceLength As Integer, propertyData As IntPtr, dataLength As Integer) As Integer
  <PreserveSig> Function [Get](<[In]> ByRef propertySet As Guid, propertyId As Integer, instanceData As IntPtr, instanceLength As Integer, propertyData As IntPtr, dataLength As Integer, ByRef bytesReturned As Integer) As Integer
  <PreserveSig> Function QuerySupport(<[In]> ByRef propertySet As Guid, propertyId As Integer, ByRef typeSupport As Integer) As Integer
End Interface

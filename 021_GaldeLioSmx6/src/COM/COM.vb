Imports System.Runtime.InteropServices

' Declarations of the COM property-store types the engine calls, as the Windows SDK defines them
' (propidl.h, propsys.h, wtypes.h). Only the members the engine uses are given; the property
' store raises a failed HRESULT as an exception.
Namespace COM

  <Flags>
  Public Enum CLS_CTX As UInteger
    INPROC_SERVER = &H1
    INPROC_HANDLER = &H2
    LOCAL_SERVER = &H4
    ALL = INPROC_SERVER Or INPROC_HANDLER Or LOCAL_SERVER
  End Enum

  Public Enum StorageAccessMode As Integer
    STGM_READ = 0
    STGM_WRITE = 1
    STGM_READWRITE = 2
  End Enum

  <StructLayout(LayoutKind.Sequential)>
  Public Structure PropertyKey
    Public formatId As Guid
    Public propertyId As Integer

    Public Sub New(formatId As Guid, propertyId As Integer)
      Me.formatId = formatId
      Me.propertyId = propertyId
    End Sub
  End Structure

  <StructLayout(LayoutKind.Sequential)>
  Public Structure Blob
    Public Length As Integer
    Public Data As IntPtr
  End Structure

  ''' <summary>
  ''' The PROPVARIANT union: the value fields all start at offset 8.
  ''' </summary>
  <StructLayout(LayoutKind.Explicit)>
  Public Structure PropVariant
    <FieldOffset(0)> Public vt As Short
    <FieldOffset(2)> Public wReserved1 As Short
    <FieldOffset(4)> Public wReserved2 As Short
    <FieldOffset(6)> Public wReserved3 As Short
    <FieldOffset(8)> Public intVal As Integer
    <FieldOffset(8)> Public ulVal As UInteger
    <FieldOffset(8)> Public hVal As Long
    <FieldOffset(8)> Public uhVal As ULong
    <FieldOffset(8)> Public boolVal As Short
    <FieldOffset(8)> Public pointerValue As IntPtr
    <FieldOffset(8)> Public blobVal As Blob

    Public Shared Function FromLong(value As Long) As PropVariant
      Return New PropVariant With {.vt = CShort(VarEnum.VT_I8), .hVal = value}
    End Function

    ''' <summary>
    ''' The value held, read according to its variant type.
    ''' </summary>
    Public ReadOnly Property Value As Object
      Get
        Select Case CType(vt, VarEnum)
          Case VarEnum.VT_EMPTY
            Return Nothing
          Case VarEnum.VT_I4, VarEnum.VT_INT
            Return intVal
          Case VarEnum.VT_UI4, VarEnum.VT_UINT
            Return ulVal
          Case VarEnum.VT_I8
            Return hVal
          Case VarEnum.VT_UI8
            Return uhVal
          Case VarEnum.VT_BOOL
            Return boolVal <> 0
          Case VarEnum.VT_LPWSTR
            Return Marshal.PtrToStringUni(pointerValue)
          Case VarEnum.VT_LPSTR
            Return Marshal.PtrToStringAnsi(pointerValue)
          Case Else
            Throw New NotSupportedException($"PropVariant type {vt} is not supported.")
        End Select
      End Get
    End Property
  End Structure

  Public NotInheritable Class PropertyKeys
    Public Shared ReadOnly PKEY_Device_FriendlyName As New Guid("a45c254e-df1c-4efd-8020-67d146a850e0")
    Public Shared ReadOnly PKEY_AudioEngine_DeviceFormat As New Guid("f19f064d-082c-4e27-bc73-6882a1bb8e4c")
  End Class

  <ComImport, Guid("886d8eeb-8cf2-4446-8d02-cdba1dbdcf99"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
  Public Interface IPropertyStore
    <PreserveSig> Function GetCount(ByRef count As Integer) As Integer
    <PreserveSig> Function GetAt(index As Integer, ByRef key As PropertyKey) As Integer
    Sub GetValue(ByRef key As PropertyKey, ByRef value As PropVariant)
    Sub SetValue(ByRef key As PropertyKey, ByRef value As PropVariant)
    <PreserveSig> Function Commit() As Integer
  End Interface

  Friend NotInheritable Class NativeMethods
    <DllImport("ole32.dll")>
    Friend Shared Function PropVariantClear(ByRef pvar As PropVariant) As Integer
    End Function
  End Class

End Namespace

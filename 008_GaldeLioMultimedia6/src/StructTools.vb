Imports System.Runtime.InteropServices

''' <summary>
''' Copies a structure to and from its raw bytes, laid out as its StructLayout and MarshalAs
''' attributes give.
''' </summary>
Friend Module StructTools
    Public Function RawSerialize(Of T As Structure)(value As T) As Byte()
        Dim size = Marshal.SizeOf(GetType(T))
        Dim bytes(size - 1) As Byte
        Dim handle = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        Try
            Marshal.StructureToPtr(value, handle.AddrOfPinnedObject, False)
        Finally
            handle.Free()
        End Try
        Return bytes
    End Function

    Public Function RawDeserialize(Of T As Structure)(bytes As Byte(), offset As Integer) As T
        Dim handle = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        Try
            Return Marshal.PtrToStructure(Of T)(handle.AddrOfPinnedObject + offset)
        Finally
            handle.Free()
        End Try
    End Function
End Module

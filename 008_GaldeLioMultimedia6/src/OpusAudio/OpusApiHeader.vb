' Mirrors a native Opus header with explicit byte offsets for marshalling to unmanaged code.
Imports System.Runtime.InteropServices

Namespace OpusAudio
    <StructLayout(LayoutKind.Explicit, Pack:=8, Size:=287)>
    Public Structure OpusApiHeader
        <FieldOffset(0)> Public Version As Int32
        <FieldOffset(4)> Public ChannelCount As Int32
        <FieldOffset(8)> Public PreSkip As UInt32
        <FieldOffset(12)> Public InputSampleRate As UInt32
        <FieldOffset(16)> Public OutputGain As Int32
        <FieldOffset(20)> Public MappingFamily As Int32
        <FieldOffset(24)> Public StreamCount As Int32
        <FieldOffset(28)> Public CoupledCount As Int32
        ''' <summary>
        ''' 255 inline bytes from offset 32 end exactly at the declared size: 32 + 255 = 287.
        ''' </summary>
        <FieldOffset(32), MarshalAs(UnmanagedType.ByValArray, SizeConst:=255)> Public Mapping() As Byte
    End Structure
End Namespace

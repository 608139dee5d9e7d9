Imports System.Runtime.InteropServices

Namespace OpusAudio
    ''' <summary>
    ''' Four fields at 4-byte steps fill the declared 16 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit, Pack:=8, Size:=16)>
    Public Structure OpusApiTags
        <FieldOffset(0)> Public UserComments As String
        <FieldOffset(4)> Public CommentLengths As Int32
        <FieldOffset(8)> Public Comments As Int32
        <FieldOffset(12)> Public Vendor As String
    End Structure
End Namespace

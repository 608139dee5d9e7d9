Imports System.Runtime.InteropServices

Namespace OpusAudio
    ''' <summary>
    ''' Four fields laid out in order; they fill 16 bytes in a 32-bit process.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, Size:=16)>
    Public Structure OpusApiTags
        Public UserComments As String
        Public CommentLengths As Int32
        Public Comments As Int32
        Public Vendor As String
    End Structure
End Namespace

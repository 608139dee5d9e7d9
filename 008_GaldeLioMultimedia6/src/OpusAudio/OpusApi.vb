Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace OpusAudio
    ''' <summary>
    ''' Declarations of the native Opus file reader (a wrapper round libopusfile, OpusApi.dll). Each
    ''' reader is a handle from CreateApi: a positive number, or an error code at zero or below. Sample
    ''' positions and counts are at 48000 Hz, as libopusfile gives them.
    ''' </summary>
    Public Module OpusApi
        Private Const OpusApiDll As String = "OpusApi.dll"

        ''' <summary>
        ''' The error codes of libopusfile (OK is zero, every failure is negative).
        ''' </summary>
        Public Enum OpusErrorCodeEnum As Integer
            <Description("No error")> OK = 0
            <Description("A request did not succeed")> [False] = -1
            <Description("End of file")> EOF = -2
            <Description("There was a hole in the page sequence numbers")> Hole = -3
            <Description("An underlying read, seek or tell operation failed")> Read = -128
            <Description("A NULL pointer was passed where one was unexpected, or an internal library error was encountered")> Fault = -129
            <Description("The stream used a feature that is not implemented")> Implemented = -130
            <Description("One or more parameters to a function were invalid")> Invalid = -131
            <Description("This is not a valid Ogg Opus stream")> NotFormat = -132
            <Description("A required header packet was not properly formatted")> BadHeader = -133
            <Description("The ID header contained an unrecognized version number")> Version = -134
            <Description("The stream is not audio")> NotAudio = -135
            <Description("An audio packet failed to decode properly")> BadPacket = -136
            <Description("We failed to find data we had seen before, or the bitstream structure was sufficiently malformed that seeking to the target destination was impossible")> BadLink = -137
            <Description("An operation that requires seeking was requested on an unseekable stream")> NoSeek = -138
            <Description("The first or last granule position of a link failed basic validity checks")> BadTimestamp = -139
        End Enum

        ''' <summary>
        ''' Returns the description of an error code, or the number itself when it is not one of
        ''' OpusErrorCodeEnum.
        ''' </summary>
        Public Function GetErrorDescription(errorCode As Integer) As String
            Dim code = CType(errorCode, OpusErrorCodeEnum)
            If Not [Enum].IsDefined(GetType(OpusErrorCodeEnum), code) Then Return $"Unknown error {errorCode}"
            Dim attr = GetType(OpusErrorCodeEnum).GetField(code.ToString).GetCustomAttributes(GetType(DescriptionAttribute), False)
            Return DirectCast(attr(0), DescriptionAttribute).Description
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function CreateApi() As Integer
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Sub DestroyApi(api As Integer)
        End Sub

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl, CharSet:=CharSet.Unicode)>
        Public Function OpenFile(api As Integer, filename As String) As OpusErrorCodeEnum
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function CloseFile(api As Integer) As OpusErrorCodeEnum
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function GetHeader(api As Integer, ByRef header As OpusApiHeader) As OpusErrorCodeEnum
        End Function

        ''' <summary>
        ''' The length in samples per channel.
        ''' </summary>
        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function GetSampleCount(api As Integer, ByRef sampleCount As Int64) As OpusErrorCodeEnum
        End Function

        ''' <summary>
        ''' The average bit rate in bits per second.
        ''' </summary>
        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function GetBitRate(api As Integer, ByRef bitRate As Integer) As OpusErrorCodeEnum
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function GetFilePosition(api As Integer, ByRef position As Int64) As OpusErrorCodeEnum
        End Function

        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function SeekFile(api As Integer, samplePosition As Int64) As OpusErrorCodeEnum
        End Function

        ''' <summary>
        ''' Decodes interleaved 16-bit samples into buffer, at most count values. Returns the number
        ''' of values written, zero at the end of the file or a negative OpusErrorCodeEnum;
        ''' channels receives the channel count of the audio read.
        ''' </summary>
        <DllImport(OpusApiDll, CallingConvention:=CallingConvention.Cdecl)>
        Public Function ReadFileEx(api As Integer, <Out> buffer() As Int16, count As Integer, ByRef channels As Integer) As Integer
        End Function
    End Module
End Namespace

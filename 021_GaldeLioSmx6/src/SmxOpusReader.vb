Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6.MediaFoundation
Imports GaldeLio.Common6

Friend Class SmxOpusReader
    Implements IDisposable
    Private _OpusApi As Integer
    Private _header As OpusAudio.OpusApiHeader
    Private _sampleCount As Long
    Private _channels As SmxDeviceInfo.ChannelsEnum
    Private _duration As TimeSpan
    Private _currentTime As TimeSpan
    Private _waveFormat As SmxTypes.WAVEFORMATEX

    Public ReadOnly Property WaveFormat As SmxTypes.WAVEFORMATEX
        Get
            Return _waveFormat
        End Get
    End Property

    Public ReadOnly Property Duration As TimeSpan
        Get
            Return _duration
        End Get
    End Property

    ''' <summary>
    ''' The constructor is private, so instances come only from CreateFromUrlAsync.
    ''' </summary>
    Private Sub New()
        _OpusApi = OpusAudio.OpusApi.CreateApi()
    End Sub
#Region "Public Methods"

    Private Sub OnFileOpened()
        ___BRDebug.EnterMethod()
        Try
            OpusAudio.OpusApi.GetHeader(_OpusApi, _header)
            OpusAudio.OpusApi.GetSampleCount(_OpusApi, _sampleCount)
            ' The count is divided by 48 kHz, so 480000 samples give 10 seconds.
            _duration = TimeSpan.FromSeconds(_sampleCount / 48000)
            _waveFormat.nChannels = 2
            _waveFormat.nSamplesPerSec = 48000
            ' Two channels of 2 bytes each give 4 bytes per frame and 48000 * 4 = 192000 bytes per
            ' second.
            _waveFormat.nBlockAlign = 4
            _waveFormat.nAvgBytesPerSec = 48000 * 4
            _waveFormat.wBitsPerSample = 16

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        Finally
            ___BRDebug.ExitMethod()
        End Try
    End Sub

    Public Function Seek(varPosition As TimeSpan) As OpusAudio.OpusApi.OpusErrorCodeEnum
        ___BRDebug.EnterMethod()
        ' If the call throws, this initial code is returned and the current time is unchanged.
        Dim Result As OpusAudio.OpusApi.OpusErrorCodeEnum = CType(-138, OpusAudio.OpusApi.OpusErrorCodeEnum)
        Try
            ' The position is converted to 48 kHz samples, so 1.5 s becomes 72000.
            Result = OpusAudio.OpusApi.SeekFile(_OpusApi, CLng(varPosition.TotalSeconds * 48000))
            If (Result = 0) Then
                'This is OK, because we alway start sampled playing at the breginning, so
                'we can number them using our internal clock
                _currentTime = TimeSpan.FromSeconds(varPosition.TotalSeconds)
            Else
                ___BRDebug.Append2(DebugMode.Media, $"Seek failed, error code {Result}")
            End If

        Catch ex As Exception
            'Ignore exception
        Finally
            ___BRDebug.ExitMethod()
        End Try
        Return Result
    End Function

    Public Function GetSample() As SmxSampleInfo
        ___BRDebug.EnterMethod(DebugMode.Media)
        Dim Result As Integer
        Dim ResultMessage As UInt32
        Dim sample As IMFSample = Nothing
        Dim mediaBuffer As IMFMediaBuffer = Nothing
        Dim rtStart As TimeSpan
        Dim duration As TimeSpan
        Dim NumOutputChannels As Integer

        Try
            Dim samplesRead As Integer = -1
            Dim decodedSamples(4999) As Short
            Dim bufferData As New List(Of Short)
            Dim sampleDuration As TimeSpan
            'Read enough audio samples to fill at least 100ms 
            Do

                'Decode the samples
                Array.Clear(decodedSamples, 0, decodedSamples.Length)
                samplesRead = OpusAudio.OpusApi.ReadFileEx(_OpusApi, decodedSamples, decodedSamples.Length, NumOutputChannels)

                ' A negative count is an error (message 1) and zero is end of file (message 2).
                ' Exit Function still runs the Finally block, so the caller gets a result with no
                ' sample.
                If samplesRead < 0 Then
                    Result = samplesRead
                    ResultMessage = 1
                    Exit Function
                ElseIf samplesRead = 0 Then
                    If bufferData.Count > 0 Then Exit Do
                    Result = samplesRead
                    ResultMessage = 2
                    Exit Function
                End If

                For n = 0 To samplesRead - 1
                    bufferData.Add(decodedSamples(n))
                    ' Mono output is written twice so the buffer is always interleaved stereo,
                    ' matching the fixed two-channel format.
                    If NumOutputChannels = 1 Then
                        bufferData.Add(decodedSamples(n))
                    End If
                Next
            Loop While (bufferData.Count < 2400 * 4)

            Result = NativeMethods.MFCreateSample(sample)
            Marshal.ThrowExceptionForHR(Result)

            'Make sure the duration is the same as the number or samples retreived
            sampleDuration = TimeSpan.FromSeconds(bufferData.Count / 48000 / 2)
            sample.SetSampleDuration(sampleDuration.Ticks)

            sample.SetSampleTime(_currentTime.Ticks)

            'Create a memory buffer for the decoded audio
            Result = NativeMethods.MFCreateMemoryBuffer(CUInt(bufferData.Count * 2), mediaBuffer)
            Marshal.ThrowExceptionForHR(Result)

            'Set the length of the MFT "chunk" 
            mediaBuffer.SetCurrentLength(bufferData.Count * 2)

            'Fill the data in side the memory buffer
            'While the memory buffer is locked, no other thread can access the buffer
            Dim ptr As IntPtr
            Dim curLen As Integer
            Dim maxLen As Integer
            mediaBuffer.Lock(ptr, curLen, maxLen)
            ' curLen is in bytes as set above, so curLen / 2 copies every short in the buffer.
            Marshal.Copy(bufferData.ToArray, 0, ptr, CInt(curLen / 2))
            mediaBuffer.Unlock()

            'Add the media buffer into the MFT sample
            sample.AddBuffer(mediaBuffer)
            rtStart = _currentTime
            duration = sampleDuration

            Result = 0
            ' Moving the clock forward makes the next sample start where this one ends.
            _currentTime += sampleDuration

        Catch ex As Exception
            Result = ex.HResult
            ResultMessage = 1
            ' The sample is cleared so the returned info never carries a released object.
            FinalReleaseComObject(sample, NameOf(sample))
            sample = Nothing
            FinalReleaseComObject(mediaBuffer, NameOf(mediaBuffer))
            ___BRDebug.AppendException(DebugMode.Media, ex)
        Finally
            ' This runs on every path, including the early exits, so GetSample always returns an
            ' SmxSampleInfo.
            GetSample = New SmxSampleInfo(Result, ResultMessage, sample, rtStart, duration)
            ___BRDebug.ExitMethod(DebugMode.Media)
        End Try
        Return GetSample
    End Function


#Region "IDisposable Support"
    Dim disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The handle is closed and destroyed only once, and later calls do nothing.
        If Not Me.disposedValue Then
            OpusAudio.OpusApi.CloseFile(_OpusApi)
            OpusAudio.OpusApi.DestroyApi(_OpusApi)
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
#End Region

    Public Shared Async Function CreateFromUrlAsync(url As String, openTimeout As TimeSpan) As Task(Of SmxOpusReader)
        ___BRDebug.EnterMethod()
        ' A zero or negative timeout falls back to Smx.OpenTimeout.
        If openTimeout <= TimeSpan.Zero Then openTimeout = Smx.OpenTimeout

        Dim opusReader As SmxOpusReader = Nothing
        Try
            opusReader = New SmxOpusReader
            Await opusReader.OpenFileAsync(url, openTimeout)
        Catch ex As TaskCanceledException
            opusReader = Nothing
            ' A cancelled open is reported to the caller as a TimeoutException.
            Throw New TimeoutException($"A timeout occurred ({openTimeout}) attempting to open the Media 'url'")
        Catch ex As Exception
            ' A timed out open releases its own handle once the native call returns.
            If TypeOf ex IsNot TimeoutException Then opusReader?.Dispose()
            opusReader = Nothing
            Throw
        Finally
            ___BRDebug.ExitMethod()
        End Try

        'The thread is now opened and ready to play the desired file.
        'Starting play back is left to the application programmer
        Return opusReader
    End Function



    ''' <summary>
    ''' Asychronously opens the Media file
    ''' </summary>
    ''' <param name="path">
    ''' The path/url/id of the Media file to be opened
    ''' </param>
    ''' <param name="openTimeout"></param>
    ''' <remarks></remarks>
    Private Async Function OpenFileAsync(path As String, openTimeout As TimeSpan) As Task
        If openTimeout <= TimeSpan.Zero Then openTimeout = Smx.OpenTimeout

        Try
            Using openCancellation = New CancellationTokenSource(openTimeout) 'Throw a timeout exception after opentimeout
                Dim openTask As Task = Task.Run(
                    Sub()
                        Dim Result As OpusAudio.OpusApi.OpusErrorCodeEnum = OpusAudio.OpusApi.OpenFile(_OpusApi, path)
                        If Result <> 0 Then 'Not open
                            Throw New IOException($"Could not open the Media '{path}', error code {Result}.")
                        Else 'Open
                            ' This runs on the worker thread, and its exceptions are logged, not
                            ' thrown.
                            OnFileOpened()
                        End If
                    End Sub, openCancellation.Token)
                If Await Task.WhenAny(openTask, Task.Delay(openTimeout)) IsNot openTask Then
                    ' The native open cannot be interrupted, so the handle is released once it returns.
                    openTask.ContinueWith(Sub(t) Dispose())
                    Throw New TimeoutException($"A timeout occurred ({openTimeout}) attempting to open the Media 'url'")
                End If
                Await openTask
            End Using

        Catch ex As TaskCanceledException
            Dispose()
            Throw New TimeoutException($"A timeout occurred ({openTimeout}) attempting to open the Media 'url'")

        Catch ex As Exception
            Throw
        End Try

    End Function
End Class

Imports GaldeLio.Smx6
Imports Xunit

Namespace Smx6
    ''' <summary>
    ''' The player's queue, fed with one second of a 16-bit stereo tone, as the reader thread feeds
    ''' it, and emptied without a render device.
    ''' </summary>
    Public Class BufferQueueTests

        Private Shared Function Format(rate As UInteger) As SmxTypes.WAVEFORMATEX
            Return New SmxTypes.WAVEFORMATEX With {.wFormatTag = 1, .nChannels = 2, .nSamplesPerSec = rate, .nBlockAlign = 4,
                                                   .wBitsPerSample = 16, .nAvgBytesPerSec = rate * 4UI}
        End Function

        Private Shared Function OneSecondOfTone(rate As Integer) As AudioBuffer
            Dim frames(rate - 1) As Integer
            For i As Integer = 0 To rate - 1
                Dim value = CShort(Math.Round(10000 * Math.Sin(2 * Math.PI * 441 * i / rate)))
                Dim frame As New SmxTypes.Sample32(0)
                frame.Left = value
                frame.Right = value
                frames(i) = frame.Sample
            Next
            Return New AudioBuffer(TimeSpan.FromSeconds(1), TimeSpan.Zero, 1.0F, -1, -1, frames, rate, False, Date.UtcNow)
        End Function

        Private Shared Function QueuedFrames(queue As SmxBufferQueue) As Integer
            Dim total As Integer = 0
            Dim buffer = queue.PeekNext()
            While buffer IsNot Nothing
                total += buffer.DataLength
                queue.RemoveFront()
                buffer = queue.PeekNext()
            End While
            Return total
        End Function

        <Fact>
        Public Sub AtNormalRate_BuffersPassStraightThrough()
            Dim queue As New SmxBufferQueue(Nothing, New SoundTouchProfile(True, True, 1.0F), TimeSpan.FromSeconds(1), Format(44100), Format(44100))
            queue.Add(OneSecondOfTone(44100))

            Assert.Equal(TimeSpan.FromSeconds(1), queue.Queued)
            Assert.Equal(0L, queue.UnprocessedSamples)
            Assert.Equal(44100, QueuedFrames(queue))
            Assert.Equal(0L, queue.AvailableSamples)
        End Sub

        <Theory>
        <InlineData(True)>
        <InlineData(False)>
        Public Sub AtDoubleRate_HalfTheFramesArePlayed(preservePitch As Boolean)
            Dim queue As New SmxBufferQueue(Nothing, New SoundTouchProfile(preservePitch, True, 2.0F), TimeSpan.FromSeconds(1), Format(44100), Format(44100))
            queue.Add(OneSecondOfTone(44100))
            Assert.Equal(44100L, queue.UnprocessedSamples)

            queue.PushAndPopNextStretchedBuffers()
            queue.Flush()

            Assert.InRange(QueuedFrames(queue), 21000, 23100)
        End Sub

        <Fact>
        Public Sub ASourceAtAnotherSampleRate_IsResampledToTheOutput()
            Dim queue As New SmxBufferQueue(Nothing, New SoundTouchProfile(True, True, 1.0F), TimeSpan.FromSeconds(1), Format(48000), Format(44100))
            queue.Add(OneSecondOfTone(48000))

            queue.PushAndPopNextStretchedBuffers()
            queue.Flush()

            Assert.InRange(QueuedFrames(queue), 44000, 44100)
        End Sub

        <Fact>
        Public Sub DumpLoop_DropsOnlyLaterPassesOfThatLoop()
            Dim queue As New SmxBufferQueue(Nothing, New SoundTouchProfile(True, True, 1.0F), TimeSpan.FromSeconds(1), Format(44100), Format(44100))
            For iteration As Integer = 1 To 3
                queue.Add(New AudioBuffer(TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(10), 1.0F, iteration, 0, New Integer(9) {}, 10, False, Date.UtcNow))
            Next
            queue.Add(New AudioBuffer(TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(30), 1.0F, 2, 1, New Integer(9) {}, 10, False, Date.UtcNow))

            queue.DumpLoop(0, 1UI)

            Dim last As AudioBuffer = Nothing
            queue.GetBack(last)
            Assert.Equal(TimeSpan.FromSeconds(2), queue.Queued)
            Assert.Equal(1, last.LoopIndex)
            Assert.Equal(1, queue.PeekNext().LoopIteration)
        End Sub

    End Class
End Namespace

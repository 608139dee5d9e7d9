Public Class ToneGenerator
    ''' <summary>
    ''' Generates an array of tones as 16-bit PCM integers (non-compressed).
    ''' </summary>
    ''' <param name="duration">Tone Duration</param>
    ''' <param name="amplitude">Amplitude (usually ranging 0 to 1)</param>
    ''' <param name="sineFrequency">The sinus frequency. Usually it may be good to provide sine frequencies which do not exceed the Nyquist Limit, i.e. roughly equal/less than outputFrequency/2 </param>
    ''' <param name="outputFrequency">The frequency in which the output will play back.</param>
    ''' <param name="channel">The channel to play back/</param>
    ''' <returns>Interleaved short pcm array</returns>
    Public Shared Function Generate(duration As TimeSpan, amplitude As Single, sineFrequency As Short, outputFrequency As AudioFormat.SamplerateEnum, channel As ChannelEnum) As List(Of Short)
        ' Amplitude is capped at 1 so the scaled sample stays within the 16-bit range of ±32767.
        If amplitude < 0 OrElse amplitude > 1 Then
            Throw New ArgumentOutOfRangeException("amplitude")
        End If
        If duration <= TimeSpan.Zero Then
            Throw New ArgumentOutOfRangeException("duration")
        End If
        If outputFrequency <= 0 Then
            Throw New ArgumentOutOfRangeException("outputFrequency")
        End If
        ' Frame count is the rate times the seconds, converted to Long; for example, 44100 Hz for
        ' 0.5 s gives 22050 frames.
        Dim numSamples As Long = outputFrequency * duration.TotalSeconds
        Dim sampledValue As Integer
        Dim T As Double = 1.0 / outputFrequency
        Dim t1 As Double = 0.0
        Dim retBuffer As New List(Of Short)

        ' Each pass adds one frame of two values, left then right, so the list length is twice the
        ' frame count.
        Do While retBuffer.Count < numSamples * 2
            sampledValue = amplitude * Math.Sin(2 * Math.PI * sineFrequency * t1) * Short.MaxValue
            Select Case channel
                Case ChannelEnum.LeftOnly
                    retBuffer.AddRange({sampledValue, 0})
                Case ChannelEnum.RightOnly
                    retBuffer.AddRange({0, sampledValue})
                Case ChannelEnum.Both
                    retBuffer.AddRange({sampledValue, sampledValue})
                ' Any unlisted channel value is written to both channels.
                Case Else
                    retBuffer.AddRange({sampledValue, sampledValue})
            End Select
            t1 += T
        Loop
        Return retBuffer
    End Function
    Public Enum ChannelEnum

        LeftOnly
        RightOnly
        Both
    End Enum

End Class

Imports GaldeLio.Multimedia6
Imports Xunit

Namespace Multimedia6
    Public Class LevelTests

        Public Sub New()
            InitDebugForTests()
        End Sub

        <Fact>
        Public Sub ToneGenerator_MakesInterleavedSineOnTheChosenChannel()
            ' 1 kHz at 8 kHz: every eighth sample starts a period, the third one is the crest.
            Dim tone = ToneGenerator.Generate(TimeSpan.FromMilliseconds(10), 0.5F, 1000, AudioFormat.SamplerateEnum.FQ_8_KHZ, ToneGenerator.ChannelEnum.LeftOnly)

            Assert.Equal(160, tone.Count)
            Assert.InRange(tone(4), 16383S, 16384S)
            Assert.All(Enumerable.Range(0, 80), Sub(f) Assert.Equal(0S, tone(f * 2 + 1)))

            Assert.Throws(Of ArgumentOutOfRangeException)(Function() ToneGenerator.Generate(TimeSpan.FromSeconds(1), 1.5F, 1000, AudioFormat.SamplerateEnum.FQ_8_KHZ, ToneGenerator.ChannelEnum.Both))
            Assert.Throws(Of ArgumentOutOfRangeException)(Function() ToneGenerator.Generate(TimeSpan.Zero, 0.5F, 1000, AudioFormat.SamplerateEnum.FQ_8_KHZ, ToneGenerator.ChannelEnum.Both))
        End Sub

        <Fact>
        Public Sub LevelMaths_ConvertsBetweenPercentDecibelsAndLogScale()
            Assert.Equal(-6.02, MultimediaApi.ConvertPercentageToDecibels(50, 2))
            Assert.Equal(0, MultimediaApi.ConvertPercentageToDecibels(100))
            ' Zero is floored at 1e-10 percent, so it stays finite.
            Assert.Equal(-240, MultimediaApi.ConvertPercentageToDecibels(0), 6)
            Assert.Equal(50, MultimediaApi.ConvertDecibelsToPercentage(MultimediaApi.ConvertPercentageToDecibels(50)), 6)

            Assert.Equal(50, MultimediaApi.ConvertToLog(10), 6)
            Assert.Equal(0, MultimediaApi.ConvertToLog(0.5))
            Assert.Equal(10, LevelsStructure.ConvertFromLog(LevelsStructure.ConvertToLog(10)), 6)
        End Sub

        <Fact>
        Public Sub ScanBufferForMaxLevel_FindsChannelMaximaAndFirstSampleOverThreshold()
            Dim buffer As Single() = {0, 0, 0.05F, -0.02F, 0.3F, -0.6F, 0.1F, 0.2F}
            Dim left, right As Single
            Dim index As Integer?

            Dim peak = MultimediaApi.ScanBufferForMaxLevel(buffer, buffer.Length, 2, left, right, 4, 0.25F, index)

            Assert.Equal(0.6F, peak)
            Assert.Equal(0.3F, left)
            Assert.Equal(0.6F, right)
            Assert.Equal(4, index)

            ' The step is in bytes and must be a positive multiple of 4.
            Assert.Equal(-1, MultimediaApi.ScanBufferForMaxLevel(buffer, buffer.Length, 2, left, right, 0, 0.25F, index))
            Assert.Equal(-2, MultimediaApi.ScanBufferForMaxLevel(buffer, buffer.Length, 2, left, right, 6, 0.25F, index))
        End Sub

        <Fact>
        Public Sub PeakCalculator_GivesScaleFactorMaxDecibelsAndFirstAudibleTime()
            ' A quarter second of silence at 8 kHz stereo, then half a second at half scale.
            Dim source As New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(2000, 4000, 0.5F))
            Dim calculator As New PeakCalculator(source, 1.0F, 6000 * 4, Nothing, -20)

            calculator.Scan()

            Assert.Equal(2.0F, calculator.ScaleFactor, 3)
            Assert.Equal(-6.02F, calculator.MaxLeftdB, 2)
            Assert.Equal(-6.02F, calculator.MaxRightdB, 2)
            Assert.InRange(calculator.FirstAudioTime.Value.TotalSeconds, 0.25, 0.252)
        End Sub

        <Fact>
        Public Sub PeakCalculator_CancelledScanKeepsUnityGain()
            Dim source As New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(0, 8000, 0.5F))
            Dim calculator As New PeakCalculator(source, 1.0F, 8000 * 4, Nothing, -20)
            AddHandler calculator.ScanAudioProgressEvent, Sub(sender, e) e.Cancel = True

            calculator.Scan()

            Assert.Equal(1.0F, calculator.ScaleFactor)
            Assert.Equal(0.0F, calculator.MaxLeftdB)
        End Sub

        <Fact>
        Public Sub RMSCalculator_MeasuresSineRmsAndLimitsGainByThePeak()
            ' 1 kHz sine at half scale after a quarter second of silence: RMS is 0.5/sqrt(2), -9.03 dB.
            Dim source As New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.Sine(8000, 6000, 1000, 0.5F, 2000))
            Dim calculator As New RMSCalculator(source, 0.5F, 8000 * 2 * 2, Nothing, -20)

            calculator.Scan()

            Assert.InRange(calculator.MaxLeftRMSdB, -10.0F, -8.0F)
            Assert.InRange(calculator.MaxRightRMSdB, -10.0F, -8.0F)
            Assert.Equal(-6.02F, calculator.MaxLeftdB, 2)
            ' Gain brings the louder channel's RMS (about 35-40% after the high-pass filter) up to 50%,
            ' below the 2.0 the peak allows.
            Assert.InRange(calculator.ScaleFactor, 1.2F, 1.55F)
            Assert.InRange(calculator.FirstAudioTime.Value.TotalSeconds, 0.25, 0.252)

            ' A target the peak can't reach without clipping is held at full scale.
            Dim loud As New RMSCalculator(New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.Sine(8000, 6000, 1000, 0.5F)), 1.5F, 8000 * 2 * 2, Nothing, -20)
            loud.Scan()
            Assert.Equal(2.0F, loud.ScaleFactor, 3)
        End Sub

        <Fact>
        Public Sub PeakCalculator_SilentSourceKeepsUnityGain()
            Dim calculator As New PeakCalculator(New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(4000, 0, 0)), 1.0F, 8000 * 4, Nothing, -20)

            calculator.Scan()

            Assert.Equal(1.0F, calculator.ScaleFactor)
        End Sub

    End Class
End Namespace

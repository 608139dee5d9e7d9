Imports GaldeLio.Multimedia6
Imports Xunit

Namespace Multimedia6
    Public Class SampleProviderTests

        Public Sub New()
            InitDebugForTests()
        End Sub

        Private Shared Function ReadAll(provider As NAudio.Wave.ISampleProvider, chunk As Integer) As List(Of Single)
            Dim result As New List(Of Single)
            Dim buffer(chunk - 1) As Single
            Do
                Dim n = provider.Read(buffer, 0, chunk)
                If n = 0 Then Exit Do
                result.AddRange(buffer.Take(n))
            Loop
            Return result
        End Function

        <Fact>
        Public Sub AutoTopSampleProvider_DropsTheQuietLeadIn()
            ' Half a second of silence at 8 kHz stereo, then a quarter second at 0.5.
            Dim source As New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(4000, 2000, 0.5F))
            Dim autoTop As New AutoTopSampleProvider(source, 0.1F)

            Dim output = ReadAll(autoTop, 1600)

            Assert.Equal(4000, output.Count)
            Assert.All(output, Sub(v) Assert.Equal(0.5F, v))
            Assert.Equal(0.5, autoTop.AutoTopTimeDiscarded.TotalSeconds, 6)
        End Sub

        <Fact>
        Public Sub AutoTopSampleProvider_SilentSourceIsAllDiscarded()
            Dim source As New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(800, 0, 0))
            Dim autoTop As New AutoTopSampleProvider(source, 0.1F)

            Assert.Empty(ReadAll(autoTop, 400))
            Assert.Equal(0.1, autoTop.AutoTopTimeDiscarded.TotalSeconds, 6)
        End Sub

        <Fact>
        Public Sub RetainAndMixProvider_MixesTheRetainedTailIntoTheNextFile()
            ' File one: one second at 0.2, its last quarter second held back.
            Dim mixer As New RetainAndMixProvider With {.MixVolume = 1.0F}
            mixer.SourceProvider = New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(0, 8000, 0.2F))
            mixer.BeginFile(TimeSpan.Zero, TimeSpan.FromSeconds(0.75))
            Dim first = ReadAll(mixer, 2000)

            Assert.Equal(12000, first.Count)
            Assert.Equal(0.25, mixer.RetainedTime.TotalSeconds, 6)

            ' File two: half a second at 0.5; its start carries file one's tail mixed in.
            mixer.SourceProvider = New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(0, 4000, 0.5F))
            mixer.BeginFile(TimeSpan.Zero, Nothing)
            Dim second = ReadAll(mixer, 2000)

            Assert.Equal(8000, second.Count)
            Assert.All(second.Take(4000), Sub(v) Assert.Equal(0.7F, v, 5))
            Assert.All(second.Skip(4000), Sub(v) Assert.Equal(0.5F, v))
        End Sub

        <Fact>
        Public Sub RetainAndMixProvider_FinishHandsOnWhatIsStillHeld()
            Dim mixer As New RetainAndMixProvider With {.MixVolume = 1.0F}
            mixer.SourceProvider = New FloatArraySampleProvider(8000, 2, FloatArraySampleProvider.QuietThenLoud(0, 8000, 0.2F))
            mixer.BeginFile(TimeSpan.Zero, TimeSpan.FromSeconds(0.75))
            ReadAll(mixer, 2000)

            mixer.Finish()
            Dim tail = ReadAll(mixer, 1500)

            Assert.Equal(4000, tail.Count)
            Assert.All(tail, Sub(v) Assert.Equal(0.2F, v))
        End Sub

        <Fact>
        Public Sub LimitedSilenceWaveProviderStream_EndsAfterItsLength()
            Dim silence As New LimitedSilenceWaveProviderStream(New NAudio.Wave.WaveFormat(), 100)
            Dim buffer(999) As Byte

            Assert.Equal(10, silence.Read(buffer, 0, 10))
            Assert.Equal(90, silence.Read(buffer, 0, 1000))
            Assert.Equal(0, silence.Read(buffer, 0, 1000))
        End Sub

    End Class
End Namespace

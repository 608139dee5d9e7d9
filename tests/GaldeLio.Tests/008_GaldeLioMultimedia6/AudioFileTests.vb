Imports System.IO
Imports GaldeLio.Multimedia6
Imports NAudio.Wave
Imports Xunit

Namespace Multimedia6
    Public Class AudioFileTests
        Implements IDisposable

        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "mm6-" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            InitDebugForTests()
            Directory.CreateDirectory(_folder)
        End Sub

        ''' <summary>
        ''' A short silent 44.1 kHz stereo wave, standing for a recording.
        ''' </summary>
        Private Function MakeWave(name As String) As String
            Dim filename = Path.Combine(_folder, name)
            Using writer As New WaveFileWriter(filename, New WaveFormat(44100, 16, 2))
                writer.Write(New Byte(3999) {}, 0, 4000)
            End Using
            Return filename
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Directory.Delete(_folder, True)
            Catch
            End Try
        End Sub

        <Fact>
        Public Sub CopyAudioFileNAudio_WritesAddedSamplesToAWave()
            Dim filename = Path.Combine(_folder, "added.wav")
            Dim tone = ToneGenerator.Generate(TimeSpan.FromSeconds(0.5), 0.5F, 440, AudioFormat.SamplerateEnum.FQ_44_KHZ, ToneGenerator.ChannelEnum.Both).ToArray

            Using copier As New CopyAudioFileNAudio()
                Assert.Equal(CopyResultEnum.OK, copier.CreateDestinationFile(filename, New CopyAudioFileDestFileParams With {.DestinationFormat = New AudioFormat()}, True))
                copier.BeginAddSamples(New WaveFormat(44100, 16, 2), Nothing, Nothing)
                Assert.Equal(CopyResultEnum.OK, copier.AddSamples(tone.Take(20000).ToArray))
                Assert.Equal(CopyResultEnum.OK, copier.AddSamples(tone.Skip(20000).ToArray))
                copier.EndAddSamples()
                copier.FinishDestAudioFile()
            End Using

            Using reader As New WaveFileReader(filename)
                Assert.Equal(44100, reader.WaveFormat.SampleRate)
                Assert.Equal(2, reader.WaveFormat.Channels)
                Assert.Equal(tone.Length * 2, reader.Length)
                Dim bytes(CInt(reader.Length) - 1) As Byte
                reader.Read(bytes, 0, bytes.Length)
                Dim written(tone.Length - 1) As Short
                Buffer.BlockCopy(bytes, 0, written, 0, bytes.Length)
                For i = 0 To tone.Length - 1
                    Assert.InRange(written(i) - tone(i), -1, 1)
                Next
            End Using
        End Sub

        <Fact>
        Public Sub CopyAudioFileNAudio_RefusesBadDestinationsAndSamplesBeforeBegin()
            Using copier As New CopyAudioFileNAudio()
                Dim filename = Path.Combine(_folder, "bad.wav")
                Assert.Equal(CopyResultEnum.NoDestFileFormat, copier.CreateDestinationFile(filename, New CopyAudioFileDestFileParams, True))
                Dim noType As New AudioFormat() With {.FormatType = AudioFormat.FormatTypeEnum.None}
                Assert.Equal(CopyResultEnum.InvalidDestinationFormat, copier.CreateDestinationFile(filename, New CopyAudioFileDestFileParams With {.DestinationFormat = noType}, True))
                Dim oddRate As New AudioFormat() With {.SampleRate = CType(12345, AudioFormat.SamplerateEnum)}
                Assert.Equal(CopyResultEnum.InvalidSamplerate, copier.CreateDestinationFile(filename, New CopyAudioFileDestFileParams With {.DestinationFormat = oddRate}, True))

                Assert.Throws(Of InvalidOperationException)(Function() copier.AddSamples(New Short() {1, 2}))
            End Using
        End Sub

        <Fact>
        Public Sub AudioFormat_LegacySerialisationRoundTrips()
            Dim mp3 As New AudioFormat(AudioFormat.FormatTypeEnum.Mp3, AudioFormat.SamplerateEnum.FQ_48_KHZ, AudioFormat.ChannelsEnum.Mono, AudioFormat.BitRateEnum.Br128Kbps)
            Dim copy As New AudioFormat() With {.LegacySerialisation = mp3.LegacySerialisation}
            Assert.Equal(AudioFormat.FormatTypeEnum.Mp3, copy.FormatType)
            Assert.Equal(AudioFormat.SamplerateEnum.FQ_48_KHZ, copy.SampleRate)
            Assert.Equal(AudioFormat.ChannelsEnum.Mono, copy.Channels)
            Assert.Equal(128, copy.BitRate)

            Dim adpcm As New AudioFormat() With {.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM, .SampleRate = AudioFormat.SamplerateEnum.FQ_22_KHZ}
            Dim wavCopy As New AudioFormat(AudioFormat.FormatTypeEnum.Mp3, AudioFormat.SamplerateEnum.FQ_48_KHZ, AudioFormat.ChannelsEnum.Mono) With {.LegacySerialisation = adpcm.LegacySerialisation}
            Assert.Equal(AudioFormat.FormatTypeEnum.Wav, wavCopy.FormatType)
            Assert.Equal(AudioFormat.WavFormatTagsEnum.IMA_ADPCM, wavCopy.WavFormatTag)
            Assert.Equal(AudioFormat.SamplerateEnum.FQ_22_KHZ, wavCopy.SampleRate)
            Assert.Equal(AudioFormat.ChannelsEnum.Stereo, wavCopy.Channels)

            ' An unknown type name leaves no format type.
            Dim unknown As New AudioFormat() With {.LegacySerialisation = "FormatType=""XYZ"" SampleRate=""8000"""}
            Assert.Equal(AudioFormat.FormatTypeEnum.None, unknown.FormatType)
            Assert.Equal(AudioFormat.SamplerateEnum.FQ_8_KHZ, unknown.SampleRate)
        End Sub

        <Fact>
        Public Sub AudioFormat_BytesPerSecondFollowsBitsPerSample()
            Dim wav24 As New AudioFormat(AudioFormat.FormatTypeEnum.Wav, AudioFormat.SamplerateEnum.FQ_48_KHZ, AudioFormat.ChannelsEnum.Stereo) With {.BitsPerSample = 24}
            Assert.Equal(288000, wav24.BytesPerSecond)
        End Sub

        <Fact>
        Public Sub PeakFile_WrittenInRealTimeReadsBackItsLevelsAndHeader()
            Dim audioFile = MakeWave("take.wav")

            ' Frame k carries k on the left and -2k on the right; a level is kept every 500 frames.
            Dim frames = Function(first As Integer, count As Integer) Enumerable.Range(first, count).SelectMany(Function(k) {CShort(k), CShort(-2 * k)}).ToArray
            Dim writer As New PeakFile()
            Dim peakFilename As String = ""
            Assert.Equal(PeakFile.PeakFileErrorEnum.Ok, writer.CreateRealtimePeakFile(audioFile, New AudioFormat(), peakFilename))
            Assert.True(writer.WriteRealtimePeakFile(frames(0, 1200)))
            ' The 200 frames left over wait for the next write.
            Assert.True(writer.WriteRealtimePeakFile(frames(1200, 400)))
            Assert.Equal(PeakFile.PeakFileErrorEnum.Ok, writer.CloseRealTimePeakFile(Nothing))

            Assert.Equal(PeakFile.GetPeakFilename(audioFile), peakFilename)
            Assert.True(PeakFile.CheckPeakFileValid(audioFile))

            Dim reader As New PeakFile()
            Assert.Equal(PeakFile.PeakFileErrorEnum.Ok, reader.ReadAudioPeakFile(audioFile, False))
            With reader.CurrentHeader
                Assert.Equal(2S, .AudioChannels)
                Assert.Equal(44100, .AudioSampleRate)
                Assert.Equal(500, .SamplingInterval)
                Assert.Equal(1600, .AudioNumberSamples)
                Assert.Equal(1000S, .MaxLeftLevel)
                Assert.Equal(2000S, .MaxRightLevel)
            End With
            Dim levels() As Short = Nothing
            Assert.True(reader.GetSamples(0, 1600, levels))
            Assert.Equal(New Short() {0, 0, 500, 1000, 1000, 2000}, levels)
            Assert.False(reader.GetSamples(5000, 100, levels))
        End Sub

        <Fact>
        Public Sub PeakFile_StaleOrMissingPeakFileIsNotValid()
            Dim audioFile = MakeWave("other.wav")
            Assert.False(PeakFile.CheckPeakFileValid(audioFile))

            Dim writer As New PeakFile()
            writer.CreateRealtimePeakFile(audioFile, New AudioFormat())
            writer.WriteRealtimePeakFile(New Short(1999) {})
            writer.CloseRealTimePeakFile(Nothing)
            Assert.True(PeakFile.CheckPeakFileValid(audioFile))

            ' The audio grows after its peak file was made.
            File.AppendAllText(audioFile, "more")
            Assert.False(PeakFile.CheckPeakFileValid(audioFile))
            Assert.Equal(PeakFile.PeakFileErrorEnum.InvalidPeakFile, New PeakFile().ReadAudioPeakFile(audioFile, False))
        End Sub

        <Fact>
        Public Sub PeakFile_RealtimeHeaderCountsStereoRecordsOnce()
            Dim writer As New PeakFile()
            Assert.Equal(PeakFile.PeakFileErrorEnum.Ok, writer.CreateRealtimePeakFile(MakeWave("count.wav"), New AudioFormat()))
            Assert.True(writer.WriteRealtimePeakFile(New Short(2999) {}))
            writer.CloseRealTimePeakFile(Nothing)

            ' 1500 stereo frames at one level per 500 frames make three records.
            Assert.Equal(3.0, writer.CurrentHeader.NumberPeakSamples)
        End Sub

    End Class
End Namespace

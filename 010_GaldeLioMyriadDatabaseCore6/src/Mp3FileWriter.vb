' Encodes any NAudio sample provider to an MP3 file by streaming it through CopyAudioFileNAudio.
' The destination is created first with an MP3 format built from the source's sample rate and
' channel count and the requested bit rate. The source is then converted to 16-bit PCM and pushed
' in chunks of Short samples until a read returns nothing. FinishDestAudioFile completes the file
' before the Using block disposes the encoder.
Imports GaldeLio.Multimedia6
Imports NAudio.Wave

''' <summary>
''' Creates an MP3 File
''' </summary>
Public Class Mp3FileWriter


    Public Shared Sub CreateMp3File(ByVal filename As String, ByVal sourceProvider As ISampleProvider, kbps As Integer)

        If String.IsNullOrWhiteSpace(filename) Then Throw New ArgumentNullException(NameOf(filename))
        If sourceProvider Is Nothing Then Throw New ArgumentNullException(NameOf(sourceProvider))

        Using MediaClass As New CopyAudioFileNAudio(True)

            ' Copy Params
            MediaClass.AutoTop = False
            MediaClass.MixVolume = 1.0
            MediaClass.Normalise = False

            ' Dest Params
            Dim DestinationParams As New CopyAudioFileDestFileParams
            ' Sample rate, channels and kbps are cast straight from their numeric values to the
            ' AudioFormat enums.
            DestinationParams.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.Mp3, CType(sourceProvider.WaveFormat.SampleRate, AudioFormat.SamplerateEnum), CType(sourceProvider.WaveFormat.Channels, AudioFormat.ChannelsEnum), CType(kbps, AudioFormat.BitRateEnum))
            MediaClass.CreateDestinationFile(filename, DestinationParams, False)

            ' Open Provider with Audio to Mix in
            Dim SourceProvider16 As IWaveProvider = sourceProvider.ToWaveProvider16

            'Mix In 
            MediaClass.BeginAddSamples(SourceProvider16.WaveFormat, Nothing, Nothing)

            ' Each read asks for as many bytes as the source format's AverageBytesPerSecond, and
            ' the same buffer is reused for every read.
            Dim bytesToRead As Integer = sourceProvider.WaveFormat.AverageBytesPerSecond
            Dim bytes1(0 To bytesToRead - 1) As Byte
            Dim bytesRead As Integer

            ' Keep processing until CopySource Finished
            Do
                bytesRead = SourceProvider16.Read(bytes1, 0, bytesToRead)

                ' A zero-byte read is the only signal that ends the loop.
                If bytesRead = 0 Then
                    ' End of source file
                    Exit Do
                End If

                ' Convert bytes to samples
                Dim Samples As Short() = CType(Array.CreateInstance(GetType(Short), CInt(bytesRead / 2)), Short())
                ' BlockCopy moves the raw bytes into the Short array, so each pair of bytes
                ' becomes one 16-bit sample; for example, 4410 bytes read give 2205 samples.
                Buffer.BlockCopy(bytes1, 0, Samples, 0, bytesRead)

                MediaClass.AddSamples(Samples)

            Loop

            ' Runs after the last AddSamples and before the Using block disposes the encoder, so
            ' the destination file is completed.
            MediaClass.FinishDestAudioFile()

        End Using


    End Sub

End Class

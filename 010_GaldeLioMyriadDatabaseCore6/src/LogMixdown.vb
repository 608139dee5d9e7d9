' Mixes a list of multitrack tracks into one Wav, Mp3 or Opus file as an
' IMultiTrackExportProvider. The AudioFormat property chooses the output format and rejects any
' other, and the per-format byte limits set in the constructor cap how long a mix may be.
' CreateOutputFile checks its arguments and finds where the last track ends. It then refuses mixes
' that would go past the format's byte limit and otherwise feeds the tracks through a
' MultiTrackSampleProvider into the matching writer. Output goes to a temporary file that is
' copied to the target name, and the temporary file and mixer are cleaned up whatever happens.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports NAudio.Wave

Public Class LogMixdown
    Implements IMultiTrackExportProvider

    Private _audioFormat As New AudioFormat
    ''' <summary>
    ''' Holds the byte limit for each output format; a format with no entry reads as 0 through
    ''' MaxLengthBytes.
    ''' </summary>
    Private _maxLengthBytes As Dictionary(Of AudioFormat.FormatTypeEnum, Long) = New Dictionary(Of AudioFormat.FormatTypeEnum, Long)
    Private _Exporter As MultiTrackExport
    Private _Progress As ProgressClass
    Private _SessionTitle As String

    Public Sub New()

        ' Only the three formats that the AudioFormat setter accepts get limits, and the Wav limit
        ' is smaller than the Mp3 and Opus limits.
        MaxLengthBytes(AudioFormat.FormatTypeEnum.Wav) = 2147482623
        MaxLengthBytes(AudioFormat.FormatTypeEnum.Mp3) = 2147483647
        MaxLengthBytes(AudioFormat.FormatTypeEnum.Opus) = 2147483647

    End Sub


    ''' <summary>
    ''' Reading an unknown format returns 0 rather than throwing, which makes the size check in
    ''' CreateOutputFile reject any mix that has a duration; the private setter adds the entry or
    ''' replaces it.
    ''' </summary>
    Public Property MaxLengthBytes(ByVal formatType As NAudio.Wave.WaveFormatEncoding) As Long
        Get
            If _maxLengthBytes.ContainsKey(formatType) Then
                Return _maxLengthBytes(formatType)
            Else
                Return 0
            End If
        End Get
        Private Set(ByVal value As Long)
            If _maxLengthBytes.ContainsKey(formatType) Then
                _maxLengthBytes(formatType) = value
            Else
                _maxLengthBytes.Add(formatType, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the AudioFormat to be used by this mixdown
    ''' </summary>
    Public Property AudioFormat() As AudioFormat
        Get
            Return _audioFormat
        End Get
        Set(ByVal value As AudioFormat)
            ' Rejects Nothing and any format other than Wav, Mp3 or Opus, so one of the three
            ' writer branches in CreateOutputFile always applies.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            Select Case value.FormatType
                Case AudioFormat.FormatTypeEnum.Wav, AudioFormat.FormatTypeEnum.Mp3, AudioFormat.FormatTypeEnum.Opus
                    _audioFormat = value
                Case Else
                    Throw New NotSupportedException(String.Format(My.Resources.DatabaseResources.RequestedFormatValueNotSupportedText, value.FormatType))
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns a description of the mixdown
    ''' </summary>
    Public ReadOnly Property Description As String Implements IMultiTrackExportProvider.Description
        Get
            Return "Log Mixdown"
        End Get
    End Property

    Public Property Exporter As MultiTrackExport Implements IMultiTrackExportProvider.Exporter
        Set(value As MultiTrackExport)
            _Exporter = value
        End Set
        Get
            Return _Exporter
        End Get
    End Property

    Public Property Progress As ProgressClass Implements IMultiTrackExportProvider.Progress
        Set(value As ProgressClass)
            _Progress = value
        End Set
        Get
            Return _Progress
        End Get
    End Property

    Public Property SessionTitle As String Implements IMultiTrackExportProvider.SessionTitle
        Set(value As String)
            _SessionTitle = value
        End Set
        Get
            Return _SessionTitle
        End Get
    End Property

    ''' <summary>
    ''' Accepts a track only when the extension of its AudioPath maps to Wav, Mp3 or Opus; otherwise
    ''' it throws with the track's media id and format.
    ''' </summary>
    Public Sub ValidateAudioFormat(track As MultitrackItem) Implements IMultiTrackExportProvider.ValidateAudioFormat

        Select Case MultimediaMethods.GetAudioFormatTypeFromFileExtension(track?.AudioPath)
            Case AudioFormat.FormatTypeEnum.Wav, AudioFormat.FormatTypeEnum.Mp3, AudioFormat.FormatTypeEnum.Opus
            Case Else
                Throw New ArgumentException(String.Format(My.Resources.DatabaseResources.AudioForMediaItemInFormatThatNotSupportedByThisMultitrackSessionText, track.MediaItem.MediaId, track.AudioFormat.FormatType))
        End Select

    End Sub

    Public Sub CreateOutputFile(filename As String, tracks As List(Of MultiTrackTrack)) Implements IMultiTrackExportProvider.CreateOutputFile
        If String.IsNullOrWhiteSpace(filename) Then
            Throw New ArgumentNullException(NameOf(filename))
        End If
        If tracks Is Nothing Then
            Throw New ArgumentNullException(NameOf(tracks))
        End If
        If Not tracks.Any Then
            Throw New ArgumentException(My.Resources.DatabaseResources.MustHaveAtLeastOneTrackText)
        End If

        ___BRDebug.EnterMethod2(DebugMode.Super, filename, "CreateOutputFile")

        ' Takes the latest end time over the non-null tracks, where a track ends at
        ' StartTimeInSegue plus AudioDuration: tracks at 0s lasting 30s and at 20s lasting 15s end
        ' at 30s and 35s, so 35s is chosen. With no non-null tracks, FirstOrDefault gives
        ' TimeSpan.Zero.
        Dim silenceIntoFinalSegue As TimeSpan = (From t In tracks Where t IsNot Nothing Select ts = t.StartTimeInSegue + t.AudioDuration Order By ts.Ticks Descending).FirstOrDefault

        ' A zero or negative end time means there is nothing to mix, so no file is produced.
        If silenceIntoFinalSegue <= TimeSpan.Zero Then
            Throw New InvalidOperationException(My.Resources.DatabaseResources.SuppliedLogItemsWouldNotResultInAnythingToMixNoTracksHaveAnyDurationText)
        End If

        ' Estimates the output size as BytesPerSecond times the mix duration, rounded up; at
        ' 176400 bytes per second, 35s comes to 6174000 bytes, which is checked against the limit
        ' for the format. The error reports the longest allowed duration, which is the limit
        ' divided by BytesPerSecond.
        If Math.Ceiling(AudioFormat.BytesPerSecond * silenceIntoFinalSegue.TotalSeconds) > MaxLengthBytes(AudioFormat.FormatType) Then
            Dim duration As TimeSpan = TimeSpan.FromSeconds(MaxLengthBytes(AudioFormat.FormatType) / AudioFormat.BytesPerSecond)
            Throw New InvalidOperationException(String.Format(My.Resources.DatabaseResources.MixedFileWouldExceedMaximumSupportedDurationForFormatText, duration, AudioFormat.FormatType))
        End If

        ' The mixer is built at the output sample rate and channel count, and it gets the tracks
        ' and the shared Progress object before any writer pulls samples from it.
        Dim mtsp As New MultiTrackSampleProvider(AudioFormat.SampleRate, AudioFormat.Channels)
        mtsp.Init(tracks)
        mtsp.Progress = Progress

        ' create temp output file
        Dim tempOutFile As String = Nothing
        ' The temporary file takes the extension of the output format, and exactly one of these
        ' three lines matches because the setter allows no other format.
        If AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Wav Then tempOutFile = ___BRGeneral.GetTempFilename(".wav")
        If AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Mp3 Then tempOutFile = ___BRGeneral.GetTempFilename(".mp3")
        If AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Opus Then tempOutFile = ___BRGeneral.GetTempFilename(".opus")

        ' Each object collected here is disposed in the Finally block if it implements
        ' IDisposable.
        Dim disposables As New List(Of Object)
        disposables.Add(mtsp)
        Try

        Select Case AudioFormat.FormatType
            Case AudioFormat.FormatTypeEnum.Wav

                WaveFileWriter.CreateWaveFile16(tempOutFile, mtsp)

            Case AudioFormat.FormatTypeEnum.Mp3
                Mp3FileWriter.CreateMp3File(tempOutFile, mtsp, AudioFormat.BitRate)

            Case AudioFormat.FormatTypeEnum.Opus
                Dim opusParams As New OpusFileWriter.OpusEncoderParams
                opusParams.Kbps = AudioFormat.BitRate
                ' Opus is written with a sample rate argument of 48000 and with AudioFormat's bit
                ' rate as Kbps, whatever the mixer's own rate is.
                OpusFileWriter.CreateOpusFile(tempOutFile, mtsp, 48000, AudioFormat.Channels, opusParams)

        End Select


        ' An existing target is deleted first because IO.File.Copy without an overwrite flag
        ' throws when the destination exists; if writing fails, this point is never reached and
        ' the old target stays as it was.
        If IO.File.Exists(filename) Then Call GeneralEx.DFSDelete(filename)
            IO.File.Copy(tempOutFile, filename)
        Finally
            ' Errors from deleting the temporary file are swallowed so they cannot replace an
            ' exception from the mixing or copy step.
            Try
                'Delete temp file
                Call GeneralEx.DFSDelete(tempOutFile)
            Catch ex As Exception
                'Eat it
            End Try

            For Each d In disposables
                If TypeOf d Is IDisposable Then CType(d, IDisposable).Dispose()
            Next
            ' Close is called on the mixer after it has also been disposed through the disposables
            ' list.
            mtsp.Close()

            ___BRDebug.ExitMethod2(DebugMode.Super, "", "CreateOutputFile")
        End Try

    End Sub

End Class

' Copies, trims, joins and converts audio files with NAudio, writing WAV (PCM, 24-bit, float or
' IMA ADPCM), MP3 or Opus output. A destination is opened by CreateDestinationFile or
' CopyAudioFile, and audio is then appended either from files through AddFile and AddFromFile, or
' from raw 16-bit samples between BeginAddSamples and EndAddSamples. FinishDestAudioFile or
' AbandonDestAudioFile closes the destination. Each source is wrapped in a chain of sample
' providers built by AppendConversionProviders, and the chain's output is pumped in fixed-size
' buffers into the destination writer. Optional normalisation scans the source first, sometimes
' through a temporary WAV, to set a gain for that file. Destination state, the shared progress
' arguments, the retainer and the temp file list are held in fields and kept across calls until
' Dispose.
Imports System.Buffers
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports NAudio.Lame
Imports NAudio.Wave
Imports NAudio.Wave.Compression
Imports NAudio.Wave.SampleProviders


''' <summary>
''' Holds one destination at a time in _tyDestination, which every append method writes to. Callers
''' must open a destination before AddFile, BeginAddSamples or AddSamples can write.
''' </summary>
Public Class CopyAudioFileNAudio
    Inherits CopyAudioFileBase
    Implements IDisposable

    ''' <summary>
    ''' Folder for the temporary normalisation WAV files. AddFromFile falls back to the system temp
    ''' path when it is blank or cannot be created.
    ''' </summary>
    Private _WorkingDirectory As String
    Public Property WorkingDirectory() As String
        Get
            Return _WorkingDirectory
        End Get
        Set(ByVal value As String)
            _WorkingDirectory = value
        End Set
    End Property

#Region "Private classes"

    ''' <summary>
    ''' Working record for one open file. As a source it carries the reader and its length. As the
    ''' destination it carries the writer, its wave format, the accumulated length, the current
    ''' provider chain and the objects to dispose on close.
    ''' </summary>
    Private Class CopyFile
        Public Filename As String
        Public Source As WaveStream
        Public Destination As IO.Stream
        Public DestinationWaveFormat As WaveFormat
        Public AudioFormat As AudioFormat
        Public Length As TimeSpan
        Public TotalSamples As Integer
        Public OutputWaveProvider As IWaveProvider
        ''' <summary>
        ''' Objects such as the resampler that are created while building a chain and are disposed
        ''' only when the destination closes.
        ''' </summary>
        Public Disposables As New List(Of IDisposable)
    End Class


    ''' <summary>
    ''' Inputs for GetNormalisationScale. OutputFile is set only when the scan must also write a
    ''' temporary WAV, and UseOffset decides whether StartOffset and EndOffset trim the scanned
    ''' audio.
    ''' </summary>
    Private Class NormalisationParams
        Public Source As CopyFile
        Public NormMode As NormaliseModeEnum
        Public NormValue As Single
        Public OutputFile As String
        Public StartOffset As TimeSpan?
        Public EndOffset As TimeSpan?
        Public UseOffset As Boolean
    End Class

#End Region

    ''' <summary>
    ''' The only destination, created once and reused, so its Length adds up over every AddFile
    ''' until CloseDestinationFile resets it.
    ''' </summary>
    Private _tyDestination As New CopyFile()
    ''' <summary>
    ''' A single instance reused by every copy loop, so a handler that sets Cancel on it stops the
    ''' loop that raised the event.
    ''' </summary>
    Private _progressArgs As New ProgressCancelEventArgs(0.0F)
    ''' <summary>
    ''' Created on first need and then kept, so audio it holds back from one file can be mixed into
    ''' the next file's chain.
    ''' </summary>
    Private _retainer As RetainAndMixProvider
    Private _autoTopProvider As AutoTopSampleProvider

    ''' <summary>
    ''' The current source. AddFile and CopyAudioFile replace it, and CloseSourceFile releases its
    ''' reader.
    ''' </summary>
    Private _tySource As CopyFile
    ''' <summary>
    ''' Lazy, so the list exists only if a temp file was made; Dispose deletes each path in it.
    ''' </summary>
    Private _tempFiles As New Lazy(Of List(Of String))()

    Private _mixingEnabled As Boolean
    Private _copyParams As CopyAudioFileParams
    Private _QFactor As Single

    ''' <summary>
    ''' Guards the sample-push session: BeginAddSamples sets it and EndAddSamples clears it, and
    ''' AddSamples throws while it is False.
    ''' </summary>
    Private _hasBegunAddSamples As Boolean
    Private _AddSamplesConversionProviders As List(Of ISampleProvider)
    Private _AddSamplesDisposables As List(Of IDisposable)
    Private _AddSamplesBufferProvider As BufferedWaveProvider
    Private _AddSamplesOutputProvider As IWaveProvider
    Private _AddSamplesDurationHint As TimeSpan?
    Private _AddSamplesAddedDuration As TimeSpan

    Public Overrides ReadOnly Property DestinationLength As TimeSpan
        Get
            Return _tyDestination.Length
        End Get
    End Property
    ''' <summary>
    ''' Mixing is on by default; use New(False) to stop retained tails being mixed into the next
    ''' file.
    ''' </summary>
    Public Sub New()
        WorkingDirectory = System.IO.Path.GetTempPath()
        QFactor = 3.9F
        _mixingEnabled = True
    End Sub

    Public Property QFactor As Single
        Get
            Return _QFactor
        End Get
        Set(value As Single)
            _QFactor = value
        End Set
    End Property


    Public Sub New(enableMixing As Boolean)
        WorkingDirectory = System.IO.Path.GetTempPath()
        QFactor = 3.9F
        _mixingEnabled = enableMixing
    End Sub

    ''' <summary>
    ''' Checks the destination format in a fixed order: the first failing check sets _LastErrorCode
    ''' and skips the rest. A BitsPerSample of 0 is changed to 16 before the bit-depth check. When
    ''' all checks pass, the format is stored on tyFile and the writer is opened. The result is both
    ''' stored in _LastErrorCode and returned.
    ''' </summary>
    Private Function CreateDstFile(ByVal fileName As String, ByVal params As CopyAudioFileDestFileParams, ByRef tyFile As CopyFile, ByVal silentMode As Boolean) As CopyResultEnum

        ___BRDebug.EnterMethod2(DebugMode.All)

        If fileName = "" Then
            _LastErrorCode = CopyResultEnum.InvalidDestFile
        ElseIf params Is Nothing Then
            _LastErrorCode = CopyResultEnum.InvalidDestFile
        Else
            With params
                If params.DestinationFormat Is Nothing Then
                    _LastErrorCode = CopyResultEnum.NoDestFileFormat
                Else

                    With .DestinationFormat
                        ' Format type values at or below Unknown are rejected before any
                        ' per-format check runs.
                        If .FormatType <= AudioFormat.FormatTypeEnum.Unknown Then
                            _LastErrorCode = CopyResultEnum.InvalidDestinationFormat
                        ElseIf Not SampleRateIsValid(params.DestinationFormat) Then
                            _LastErrorCode = CopyResultEnum.InvalidSamplerate
                        ElseIf Not ChannelsIsValid(.Channels) Then
                            _LastErrorCode = CopyResultEnum.InvalidChannels
                        Else
                            If .BitsPerSample = 0 Then .BitsPerSample = 16

                            If Not BitsPerSampleIsValid(params.DestinationFormat) Then
                                _LastErrorCode = CopyResultEnum.InvalidBitsPerSample
                            Else


                                ' OpenDstAudioFile reads the format from tyFile, so it must be
                                ' assigned before that call.
                                tyFile.AudioFormat = params.DestinationFormat

                                ' Open dest file
                                Select Case OpenDstAudioFile(fileName, tyFile, params.DestFileAttributes, silentMode)

                                    Case CopyResultEnum.DelExistingDestFileFail
                                        _LastErrorCode = CopyResultEnum.DelExistingDestFileFail
                                    Case CopyResultEnum.OK
                                        CurrentDestinationFilename = fileName
                                        _LastErrorCode = CopyResultEnum.OK
                                    Case Else
                                        ' Copy failed
                                        _LastErrorCode = CopyResultEnum.OpenDestFileFail
                                End Select
                            End If
                        End If
                    End With
                End If
            End With
        End If

        ___BRDebug.ExitMethod2(DebugMode.All, "Finish CreateDstFile:" & _LastErrorCode.ToString)
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Opens a destination for AddFile or AddSamples to append to; it stays open until
    ''' FinishDestAudioFile or AbandonDestAudioFile.
    ''' </summary>
    Public Overrides Function CreateDestinationFile(ByVal destFileName As String, params As CopyAudioFileDestFileParams, Optional ByVal silentMode As Boolean = False) As CopyResultEnum
        Return CreateDstFile(destFileName, params, _tyDestination, silentMode)
    End Function


    ''' <summary>
    ''' Appends one opened source to the destination. It clamps the time range, optionally
    ''' normalises or scans levels, builds the provider chain, then reads and writes 4-second
    ''' buffers until the chain is drained or a progress handler cancels. Any exception is logged
    ''' and its HResult becomes the returned code. Providers and the pooled buffer are always
    ''' released, and cancelled reports whether the loop was stopped by a handler.
    ''' </summary>
    Private Function AddFromFile(ByRef tySource As CopyFile, startTime As TimeSpan, endTime As TimeSpan, retainLastTime As TimeSpan, ByRef cancelled As Boolean) As CopyResultEnum

        ___BRDebug.EnterMethod2(DebugMode.All, $"Adding {tySource.Filename} {startTime} to {endTime} retaining {retainLastTime}")

        Dim totalTimeAdded As TimeSpan
        Dim offsetProcessing As Boolean
        ' Retaining is requested by a positive retainLastTime, or by TimeSpan.MinValue as a
        ' special value passed straight to BeginFile; it happens only when mixing is enabled.
        Dim halfMixing As Boolean = _mixingEnabled AndAlso (retainLastTime > TimeSpan.Zero OrElse retainLastTime = TimeSpan.MinValue)
        Dim buffer() As Byte = Nothing

        Dim globalProviders As New List(Of ISampleProvider)

        ' Cleared before any check so that a failed or cancelled add never reports the figure from
        ' a previous file.
        AutoTopTimeDiscarded = TimeSpan.Zero

        Try
            ' Valid Source file
            If tySource.Source Is Nothing Then
                _LastErrorCode = CopyResultEnum.InvalidSourceFile

            ElseIf _tyDestination Is Nothing Then
                ' Valid dest file
                _LastErrorCode = CopyResultEnum.InvalidDestFile

            Else

                ' Check times
                startTime = ModGeneral.Max(startTime, TimeSpan.Zero)

                If startTime > tySource.Length Then
                    _LastErrorCode = CopyResultEnum.InvalidStartTime
                    Exit Try
                Else
                    offsetProcessing = startTime > TimeSpan.Zero

                    endTime = ModGeneral.Min(endTime, tySource.Length)
                    offsetProcessing = offsetProcessing OrElse (endTime > TimeSpan.Zero AndAlso endTime < tySource.Length)

                    If endTime <= TimeSpan.Zero Then
                        endTime = tySource.Length
                    End If

                    If startTime > endTime Then
                        _LastErrorCode = CopyResultEnum.StartLaterThanEnd
                        Exit Try

                    Else
                        Dim audioLen As TimeSpan = endTime - startTime

                        ' A zero-length range is rejected only when the source has length, so an
                        ' empty source with an empty range still goes through and writes nothing.
                        If tySource.Length > TimeSpan.Zero AndAlso audioLen <= TimeSpan.Zero Then
                            _LastErrorCode = CopyResultEnum.InvalidStartTime
                            Exit Try

                        Else
                            CurrentSourceFilename = tySource.Filename

                            ' Normalisation 
                            If Normalise Then


                                ' Any source that is not WAV is rescanned into a temporary WAV,
                                ' and that WAV then replaces the source.
                                Dim isCompressedSourceTypeOrCustomProcessing As Boolean = tySource.AudioFormat.FormatType <> AudioFormat.FormatTypeEnum.Wav
                                Dim tmpFile As String = ""
                                Dim normParams As New NormalisationParams
                                normParams.NormMode = NormalisationMode
                                ' The percentage becomes a factor, for example 90 gives 0.9.
                                normParams.NormValue = NormalisePercentage / 100.0!
                                normParams.Source = tySource
                                normParams.StartOffset = startTime
                                normParams.EndOffset = endTime
                                normParams.UseOffset = offsetProcessing

                                If isCompressedSourceTypeOrCustomProcessing Then
                                    If String.IsNullOrWhiteSpace(WorkingDirectory) Then
                                        WorkingDirectory = System.IO.Path.GetTempPath()
                                    End If
                                    If Not IO.Directory.Exists(WorkingDirectory) Then
                                        Try
                                            IO.Directory.CreateDirectory(WorkingDirectory)
                                        Catch ex As Exception
                                            WorkingDirectory = System.IO.Path.GetTempPath()
                                        End Try
                                    End If
                                    ' The temp name ends in the destination's extension plus
                                    ' ".wav", for example ".mp3.wav". It is recorded in _tempFiles
                                    ' so that Dispose can delete it.
                                    tmpFile = ___BRGeneral.GetTempFilename(WorkingDirectory, IO.Path.GetExtension(_tyDestination.Filename) & ".wav")
                                    _tempFiles.Value.Add(tmpFile)
                                    normParams.OutputFile = tmpFile
                                End If

                                ' Sets _CurrentItemScaleFactor and can set _LastErrorCode to
                                ' Cancelled. When OutputFile is set, it also writes the scanned
                                ' audio to the temp file.
                                GetNormalisationScale(normParams)
                                If isCompressedSourceTypeOrCustomProcessing Then CloseSourceFile()
                                ' Need to close source file in case the same file is being written to


                                If _LastErrorCode = CopyResultEnum.Cancelled Then Exit Try

                                If isCompressedSourceTypeOrCustomProcessing Then
                                    tySource.Filename = tmpFile
                                    ' Open normalised file
                                    If Not OpenAudioFileRead(tySource, CInt(_tyDestination.AudioFormat.SampleRate), CInt(_tyDestination.AudioFormat.Channels)) Then Exit Try
                                End If

                                ' The range is reset to the whole of tySource, so the chain below
                                ' gets no offset provider.
                                startTime = TimeSpan.Zero
                                endTime = tySource.Length
                                offsetProcessing = False

                            ElseIf ScanForLevelSummary Then
                                Dim scanner As New ScanFileForLevels
                                ' The threshold percentage is converted to decibels before the
                                ' scan, and the results feed FirstAudioTime and the level summary.
                                scanner.ScanFile(tySource.Filename, MultimediaApi.ConvertPercentageToDecibels(AutoTopThreshold), Nothing, Nothing)
                                FirstAudioTime = scanner.FirstAudioTime
                                UpdateLevelsSummary(scanner.Levels.LeftMaxdB, scanner.Levels.RightMaxdB, scanner.Levels.LeftRMSClassic, scanner.Levels.RightRMSClassic)
                            End If

                            ' Readers that already produce float samples are used as they are; any
                            ' other reader is wrapped by ToSampleProvider.
                            Dim sampleProvider As ISampleProvider = TryCast(tySource.Source, ISampleProvider)
                            If sampleProvider Is Nothing Then sampleProvider = tySource.Source.ToSampleProvider
                            globalProviders.Add(sampleProvider)

                            ' Add per file volume provider if using peak normalisation or compressed file
                            If (Normalise AndAlso _CurrentItemScaleFactor <> 1.0!) OrElse _CurrentItemScaleFactor <> 1.0! Then
                                ' Applies the per-file gain from normalisation, or any leftover
                                ' non-unity factor, on top of the raw samples.
                                globalProviders.Add(New VolumeSampleProvider(globalProviders.Last()) With {.Volume = _CurrentItemScaleFactor})
                            End If

                            ' Destroy previous destination provider - ready to create a new one
                            TryCast(_tyDestination.OutputWaveProvider, IDisposable)?.Dispose()

                            ' The chain is built on _tyDestination.Disposables, so a resampler
                            ' made here lives until the destination closes, not just until this
                            ' file ends.
                            _tyDestination.OutputWaveProvider =
                                AppendConversionProviders(globalProviders, _tyDestination.Disposables, offsetProcessing, startTime, endTime, halfMixing)

                            If halfMixing Then
                                ' Begin file
                                If retainLastTime = TimeSpan.MinValue Then
                                    _retainer.BeginFile(startTime, retainLastTime)
                                Else
                                    ' The second argument is the end time minus the retained span.
                                    ' For example, an end of 180 s with 5 s retained gives 175 s.
                                    _retainer.BeginFile(startTime, endTime - retainLastTime)
                                End If
                            Else
                                ' An existing retainer stays in the chain even when this file
                                ' retains nothing; it is restarted with zero and Nothing.
                                If _retainer IsNot Nothing Then _retainer.BeginFile(TimeSpan.Zero, Nothing)
                            End If

                            Const BUFFER_READ_BYTES As Integer = 4 ' secs
                            ' Four seconds of output. For example, 44.1 kHz stereo 16-bit is
                            ' 176,400 bytes per second, giving 705,600 bytes. The array Rent
                            ' returns may be larger, but each Read is limited to bufferSize.
                            Dim bufferSize As Integer = BUFFER_READ_BYTES * _tyDestination.OutputWaveProvider.WaveFormat.AverageBytesPerSecond
                            buffer = ArrayPool(Of Byte).Shared.Rent(bufferSize)
                            ' Cleared so that a cancellation left over from an earlier loop on the
                            ' shared args does not stop this one at once.
                            _progressArgs.Cancel = False

                            Dim i As Integer
                            Do
                                ' The chain applies every stage on demand. A return of 0 means the
                                ' source, with any offset limit applied, is drained.
                                i = _tyDestination.OutputWaveProvider.Read(buffer, 0, bufferSize)

                                If i = 0 Then Exit Do

                                _tyDestination.Destination.Write(buffer, 0, i)
                                totalTimeAdded += MultimediaNAudioApi.TimeFrom(_tyDestination.OutputWaveProvider.WaveFormat, i)

                                ' On return, look here for these values
                                _progressArgs.ProgressPercentage = CSng(MultimediaApi.Percentage(totalTimeAdded.TotalSeconds, audioLen.TotalSeconds))
                                TriggerAddAudioProgressEvent(_progressArgs)
                            Loop While Not _progressArgs.Cancel

                            ' Added to the running destination length, so joined files add up.
                            _tyDestination.Length += totalTimeAdded

                            cancelled = _progressArgs.Cancel

                            If cancelled Then
                                _LastErrorCode = CopyResultEnum.Cancelled
                            Else
                                _LastErrorCode = CopyResultEnum.OK

                                ' The auto-top provider reports how much audio it skipped. Outside
                                ' auto-top mode the value is forced to zero.
                                If AutoTop AndAlso AutoTopThreshold > 0 Then AutoTopTimeDiscarded = _autoTopProvider.AutoTopTimeDiscarded Else AutoTopTimeDiscarded = TimeSpan.Zero

                                TriggerAddAudioProgressEvent(New ProgressCancelEventArgs(100))

                                TriggerAddAudioEndEvent(EventArgs.Empty)

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            ' The exception's HResult is cast directly into the result code.
            _LastErrorCode = CType(ex.HResult, CopyResultEnum)

        Finally
            ' Disposes every provider built on this file's reader, including the wrapped source
            ' sample provider.
            For Each prov In globalProviders
                TryCast(prov, IDisposable)?.Dispose()
            Next

            ' ArrayPool.Return throws for Nothing, which happens when an early Exit Try skipped
            ' the Rent. The empty Catch absorbs that.
            Try
                ArrayPool(Of Byte).Shared.Return(buffer)
            Catch ex As Exception
            End Try

            CurrentSourceFilename = ""

        End Try

        ___BRDebug.ExitMethod2(DebugMode.All, "Result: " & _LastErrorCode.ToString)
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Drains audio the retainer still holds after the last file, once Finish has been called on
    ''' it, and writes it through the current output chain. It runs only when mixing is on and there
    ''' is retained audio. Progress is measured against the retained time, and the destination
    ''' length is recalculated from the writer's byte length after each write.
    ''' </summary>
    Private Sub WriteRetainedRemainder()

        If _mixingEnabled AndAlso _retainer IsNot Nothing AndAlso _retainer.RetainedTime > TimeSpan.Zero AndAlso _tyDestination.OutputWaveProvider IsNot Nothing Then
            Dim totalTimeStart As TimeSpan = _retainer.RetainedTime
            Dim totalTimeAdded As TimeSpan
            Const BUFFER_READ_BYTES As Integer = 4 ' secs
            Dim bufferSize As Integer = BUFFER_READ_BYTES * _tyDestination.OutputWaveProvider.WaveFormat.AverageBytesPerSecond
            Dim buffer() As Byte = ArrayPool(Of Byte).Shared.Rent(bufferSize)
            Dim i As Integer
            _retainer.Finish()
            Do
                i = _tyDestination.OutputWaveProvider.Read(buffer, 0, bufferSize)
                If i = 0 Then Exit Do

                _tyDestination.Destination.Write(buffer, 0, i)
                totalTimeAdded += MultimediaNAudioApi.TimeFrom(_tyDestination.OutputWaveProvider.WaveFormat, i)
                ' Length comes from bytes written over the destination's bytes per second, for
                ' example 1,764,000 bytes at 176,400 bytes per second gives 10 s.
                _tyDestination.Length = TimeSpan.FromSeconds(CDbl(_tyDestination.Destination.Length) / _tyDestination.DestinationWaveFormat.AverageBytesPerSecond)

                ' On return, look here for these values
                _progressArgs.ProgressPercentage = CSng(MultimediaApi.Percentage(totalTimeAdded.TotalSeconds, totalTimeStart.TotalSeconds))
                TriggerAddAudioProgressEvent(_progressArgs)
            Loop While Not _progressArgs.Cancel
            ArrayPool(Of Byte).Shared.Return(buffer)
        End If
    End Sub

    ''' <summary>
    ''' Builds the chain by adding providers to the end of the list, each one reading from the one
    ''' before, in a fixed order: channel mapping, offset, auto-top, retainer, resample, then output
    ''' sample format. The last list entry is always the current chain end. Channel mapping comes
    ''' first so that later stages, and the resampler's target format, see the destination's channel
    ''' count. The returned wave provider is what callers read from, and it is Nothing when no
    ''' bit-depth branch matches.
    ''' </summary>
    Private Function AppendConversionProviders(ByRef providers As List(Of ISampleProvider),
                                               ByRef disposables As List(Of IDisposable),
                                               ByVal useOffset As Boolean,
                                               ByVal startTime As TimeSpan?,
                                               ByVal endTime As TimeSpan?,
                                               ByVal useRetainer As Boolean) As IWaveProvider

        Dim conversionProvider As IWaveProvider = Nothing

        ' Monauralise ==============================
        If _tyDestination.AudioFormat.Channels <> providers.Last.WaveFormat.Channels Then
            If _tyDestination.AudioFormat.Channels = AudioFormat.ChannelsEnum.Mono AndAlso providers.Last.WaveFormat.Channels = 2 Then
                providers.Add(New StereoToMonoSampleProvider(providers.Last))

            ElseIf _tyDestination.AudioFormat.Channels = AudioFormat.ChannelsEnum.Stereo AndAlso providers.Last.WaveFormat.Channels = 1 Then
                providers.Add(New MonoToStereoSampleProvider(providers.Last))
            End If
        End If

        ' Apply offset ==============================
        If useOffset Then
            Dim Offset As New OffsetSampleProvider(providers.Last)
            If startTime.HasValue Then Offset.SkipOver = startTime.Value
            ' Take is the range length; a start of 10 s and an end of 60 s skip 10 s and take 50
            ' s.
            If endTime.HasValue Then Offset.Take = (endTime - startTime).Value
            providers.Add(Offset)
        End If

        ' AutoTop ====================
        If AutoTop AndAlso AutoTopThreshold > 0 Then
            ' One auto-top provider is reused for every file; only its source and threshold
            ' change, for example a threshold of 20 becomes 0.2.
            If _autoTopProvider Is Nothing Then _autoTopProvider = New AutoTopSampleProvider()

            _autoTopProvider.SourceProvider = providers.Last
            _autoTopProvider.Threshold = AutoTopThreshold / 100.0!
            providers.Add(_autoTopProvider)
        End If


        ' Mixing retainer ==============================
        If useRetainer OrElse _retainer IsNot Nothing Then
            If _retainer Is Nothing Then _retainer = New RetainAndMixProvider

            _retainer.MixVolume = MixVolume
            _retainer.SourceProvider = providers.Last
            providers.Add(_retainer)
        End If

        ' Resample ====================
        If _tyDestination.AudioFormat.SampleRate <> providers.Last.WaveFormat.SampleRate Then
            ' Resampling goes through Media Foundation to the destination rate and channel count.
            ' The resampler is added to disposables because it outlives this method.
            Dim resampler As New MediaFoundationResampler(providers.Last.ToWaveProvider, New WaveFormat(CInt(_tyDestination.AudioFormat.SampleRate), CInt(_tyDestination.AudioFormat.Channels)))
            If resampler IsNot Nothing Then disposables.Add(resampler)

            providers.Add(resampler.ToSampleProvider)
        End If

        ' Flatten to 16/24 bps =============================================
        If _tyDestination.AudioFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM Then
            conversionProvider = New WaveFormatConversionProvider(_tyDestination.DestinationWaveFormat, New SampleToWaveProvider16(providers.Last))

        ElseIf _tyDestination.AudioFormat.BitsPerSample = 16 OrElse _tyDestination.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Mp3 Then
            conversionProvider = New SampleToWaveProvider16(providers.Last)

        ElseIf _tyDestination.AudioFormat.BitsPerSample = 24 Then
            conversionProvider = New SampleToWaveProvider24(providers.Last)

        ElseIf _tyDestination.AudioFormat.BitsPerSample = 32 Then
            ' The 32-bit case produces IEEE float, matching the float WAV format that
            ' OpenDstAudioFile creates for 32 bits.
            conversionProvider = New Wave16ToFloatProvider(New WaveFloatTo16Provider(providers.Last.ToWaveProvider))
        End If

        ' The Opus writer is set up on the first chain only; IsInitialised stops later files from
        ' setting it up again. Any other destination stream type here is treated as an internal
        ' error.
        If _tyDestination.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Opus Then
            Dim opusDest = TryCast(_tyDestination.Destination, OpusFileWriter)
            If opusDest Is Nothing Then
                _LastErrorCode = CopyResultEnum.InvalidDestinationFormat
                Throw New IO.IOException("Internal error")
            ElseIf opusDest.IsInitialised = False Then
                Dim opusParams As New OpusFileWriter.OpusEncoderParams
                opusParams.Kbps = Me._tyDestination.AudioFormat.BitRate
                opusDest.Initialise(CInt(Me._tyDestination.AudioFormat.SampleRate), CInt(Me._tyDestination.AudioFormat.Channels), opusParams)
            End If
        End If

        Return conversionProvider
    End Function

    ''' <summary>
    ''' Asks the IMA ADPCM ACM driver for formats with the requested rate and channel count and 4
    ''' bits per sample, and returns the one with the smallest BlockAlign. Any failure is logged and
    ''' gives Nothing, which OpenDstAudioFile turns into InvalidDestinationFormat.
    ''' </summary>
    Public Shared Function GetImaAdpcmWaveFormat(ByVal outFormat As AudioFormat) As WaveFormat

        ___BRDebug.EnterMethod2(DebugMode.All)

        Dim driver As AcmDriver = Nothing
        Dim result As WaveFormat = Nothing
        Dim validFormats As New List(Of WaveFormat)

        Try
            driver = AcmDriver.FindByShortName("Microsoft IMA ADPCM")
            driver.Open()

            For Each formatTag In driver.FormatTags.Where(Function(t) t.FormatTag = WaveFormatEncoding.ImaAdpcm)
                For Each f In driver.GetFormats(formatTag)
                    If f.WaveFormat.SampleRate = outFormat.SampleRate AndAlso
                        f.WaveFormat.Channels = outFormat.Channels AndAlso
                        f.WaveFormat.BitsPerSample = 4 Then
                        validFormats.Add(f.WaveFormat)
                    End If
                Next
            Next

            result = validFormats.OrderBy(Function(f) f.BlockAlign).FirstOrDefault()

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)

        Finally
            ' The driver is closed even after an error, but only if it was found.
            If driver IsNot Nothing Then driver.Close()
        End Try

        ___BRDebug.ExitMethod2(DebugMode.All)
        Return result
    End Function

    ''' <summary>
    ''' Appends a whole file or a time range to a destination that is already open. The source is
    ''' opened, copied through AddFromFile and closed each time, so separate calls join files end to
    ''' end.
    ''' </summary>
    Public Overrides Function AddFile(ByVal filename As String, startTime As TimeSpan, endTime As TimeSpan, retainLastSecs As TimeSpan) As CopyResultEnum

        ___BRDebug.EnterMethod2(DebugMode.All)

        Dim tyAddFile As CopyResultEnum


        If ___BRGeneral.CheckFileExists(filename) = False Then
            _LastErrorCode = CopyResultEnum.InvalidSourceFile

        ElseIf _tyDestination.Destination Is Nothing Then
            _LastErrorCode = CopyResultEnum.InvalidDestFile
            ___BRDebug.Append2(DebugMode.All, "AddFile: Destination is nothing")

        Else
            ' Open source file
            _tySource = New CopyFile With {.Filename = filename}

            ' The destination's rate and channel count are passed as the requested output form.
            If Not OpenAudioFileRead(_tySource, CInt(_tyDestination.AudioFormat.SampleRate), CInt(_tyDestination.AudioFormat.Channels)) Then
                _LastErrorCode = CopyResultEnum.OpenSourceFileFail

            Else
                ' Start the file copy process 
                Dim cancelled As Boolean
                tyAddFile = AddFromFile(_tySource, startTime, endTime, retainLastSecs, cancelled)
                CloseSourceFile()
                If tyAddFile <> CopyResultEnum.OK Then
                    _LastErrorCode = tyAddFile
                Else
                    CurrentSourceFilename = ""
                    _LastErrorCode = CopyResultEnum.OK
                End If
            End If
        End If

        ___BRDebug.ExitMethod2(DebugMode.All, "Result:" & _LastErrorCode.ToString)
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Starts a push session. Incoming 16-bit samples go into a BufferedWaveProvider, whose output
    ''' runs through its own conversion chain to the open destination. A second call before
    ''' EndAddSamples does nothing. With no format given, the NAudio default of 44.1 kHz 16-bit
    ''' stereo is used.
    ''' </summary>
    Public Overrides Sub BeginAddSamples(ByVal sampleWaveFormat As WaveFormat, ByVal expectedBufferDuration As TimeSpan?, ByVal durationToAddHint As TimeSpan?)

        If _hasBegunAddSamples Then Return
        If sampleWaveFormat Is Nothing Then
            sampleWaveFormat = New WaveFormat()
        End If

        _AddSamplesDisposables = New List(Of IDisposable)()
        _AddSamplesConversionProviders = New List(Of ISampleProvider)()

        ' ReadFully False makes Read return 0 once the buffer is empty, which ends the drain loop
        ' in AddSamples.
        _AddSamplesBufferProvider = New BufferedWaveProvider(sampleWaveFormat) With {.ReadFully = False}

        If expectedBufferDuration.HasValue Then
            ' The buffer holds four times the expected chunk. For example, 0.5 s chunks give a 2 s
            ' buffer.
            _AddSamplesBufferProvider.BufferDuration = TimeSpan.FromSeconds(expectedBufferDuration.Value.TotalSeconds * 4)
        End If

        _AddSamplesConversionProviders.Add(_AddSamplesBufferProvider.ToSampleProvider)
        ' No offset and no retainer are requested; an existing retainer is still added by
        ' AppendConversionProviders.
        _AddSamplesOutputProvider = AppendConversionProviders(_AddSamplesConversionProviders, _AddSamplesDisposables, False, Nothing, Nothing, False)

        ' Only a positive hint is kept. Without a hint, AddSamples raises no progress events.
        _AddSamplesDurationHint = If(durationToAddHint.HasValue AndAlso durationToAddHint.Value > TimeSpan.Zero, durationToAddHint.Value, CType(Nothing, TimeSpan?))
        _AddSamplesAddedDuration = TimeSpan.Zero

        Dim arg = New CancelEventArgs()
        TriggerAddAudioStartEvent(arg)


        _hasBegunAddSamples = True
    End Sub

    ''' <summary>
    ''' Ends the push session by disposing its providers and the objects its chain created, then
    ''' raises the end event. The destination stays open for more audio or for FinishDestAudioFile.
    ''' </summary>
    Public Overrides Sub EndAddSamples()

        If Not _hasBegunAddSamples Then
            Return
        End If

        For Each prov In _AddSamplesConversionProviders
            TryCast(prov, IDisposable)?.Dispose()
        Next

        For Each disp In _AddSamplesDisposables
            disp.Dispose()
        Next
        _AddSamplesDisposables.Clear()
        _AddSamplesConversionProviders.Clear()
        _AddSamplesConversionProviders = Nothing

        _AddSamplesBufferProvider = Nothing

        TryCast(_AddSamplesOutputProvider, IDisposable)?.Dispose()
        _AddSamplesOutputProvider = Nothing

        TriggerAddAudioEndEvent(EventArgs.Empty)

        _hasBegunAddSamples = False
    End Sub

    ''' <summary>
    ''' Pushes one block of 16-bit samples into the buffered provider and drains the converted
    ''' output into the destination at once, so nothing is left buffered between calls. The
    ''' destination length is recalculated from the writer's byte count, and Cancelled is returned
    ''' when a progress handler cancels.
    ''' </summary>
    Public Overrides Function AddSamples(ByVal samplesArray() As Short) As CopyResultEnum

        If Not _hasBegunAddSamples Then Throw New InvalidOperationException("Must call BeginAddSamples first")

        If samplesArray Is Nothing OrElse samplesArray.Length = 0 Then Return CopyResultEnum.OK
        With _tyDestination

            If .Destination Is Nothing Then Return CopyResultEnum.InvalidDestFile

            ' Two bytes per Short, so 1,024 samples give 2,048 bytes.
            Dim bufferSize As Integer = samplesArray.Count * 2

            Dim buffer() As Byte = ArrayPool(Of Byte).Shared.Rent(bufferSize)

            ' The Short array's raw bytes in machine order, copied: the buffered provider keeps them.
            Dim rawSamples(bufferSize - 1) As Byte
            System.Buffer.BlockCopy(samplesArray, 0, rawSamples, 0, bufferSize)

            Try
                _AddSamplesBufferProvider.AddSamples(rawSamples, 0, rawSamples.Length)
            Catch ex As Exception
                ' An overfull or failing buffer is reported as a result code; nothing is written
                ' for this block.
                Return CopyResultEnum.FailedToAddBuffer
            End Try

            Dim i As Integer
            _progressArgs.Cancel = False
            Do
                ' The read size equals the input size. When resampling changes the output size,
                ' the loop keeps reading until the buffered provider is empty.
                i = _AddSamplesOutputProvider.Read(buffer, 0, bufferSize)

                If i = 0 Then Exit Do

                .Destination.Write(buffer, 0, i)
                _AddSamplesAddedDuration += TimeSpan.FromSeconds(CDbl(i) / _AddSamplesOutputProvider.WaveFormat.AverageBytesPerSecond)

                If _AddSamplesDurationHint.HasValue Then
                    ' On return, look here for these values
                    _progressArgs.ProgressPercentage = CSng(ModGeneral.ToRange(CDbl(_AddSamplesAddedDuration.TotalSeconds / _AddSamplesDurationHint.Value.TotalSeconds) * 100.0R, 0.0R, 100.0R))
                    TriggerAddAudioProgressEvent(_progressArgs)
                End If

            Loop While Not _progressArgs.Cancel

            .TotalSamples += samplesArray.Length

            ArrayPool(Of Byte).Shared.Return(buffer)

            ' Uses the destination format's bytes per second, so the value covers every block
            ' written so far, not just this one.
            .Length = TimeSpan.FromSeconds(CDbl(.Destination.Length) / .AudioFormat.BytesPerSecond)

            If _progressArgs.Cancel Then Return CopyResultEnum.Cancelled
            Return CopyResultEnum.OK
        End With
    End Function


    ''' <summary>
    ''' Reads the source file again with a fresh reader, trimmed to the requested range when asked,
    ''' and lets an RMS or peak calculator find the gain. When an output file is given, the scanned
    ''' audio is also written to it as 16-bit WAV. The result goes to _CurrentItemScaleFactor: 1.0
    ''' on cancel, the set level in GainOnly mode, otherwise the calculator's factor.
    ''' </summary>
    Private Sub GetNormalisationScale(ByVal params As NormalisationParams)

        Dim cancelled As Boolean

        ' Add Reader
        Dim providers As New List(Of ISampleProvider)
        Dim source As WaveStream

        ' Having decided to not load the entire file into memory, and after trialling 
        ' an appended stream provider to allow reading beyond the the end of the source
        ' file, it has now become necessary, yet again, to re-read half the file to
        ' realise that the normalisation scale is virtually identical to the previous
        ' scan. In-efficatious, but better than loading mp3 files into memory.
        ' Because of this, we cannot modify the file if it is also the source file
        ' without some re-factoring.
        ' At present, we always create a new file.

        Dim audioExtension As String = System.IO.Path.GetExtension(params.Source.Filename).ToLower
        Select Case audioExtension

            Case ".opus"
                ' Opus and Ogg need their own readers because Media Foundation is used for every
                ' other extension.
                source = New OpusWaveReader(params.Source.Filename)

            Case ".ogg"
                source = New OggWaveReader(params.Source.Filename)

            Case Else
                source = New MediaFoundationReader(params.Source.Filename)

        End Select

        providers.Add(source.ToSampleProvider)

        If params.UseOffset Then
            Dim offsetProvider As New OffsetSampleProvider(providers.Last())
            If params.StartOffset.HasValue Then
                offsetProvider.SkipOver = params.StartOffset.Value
            End If
            If params.EndOffset.HasValue Then
                ' Take is end minus start, so StartOffset must have a value whenever EndOffset
                ' does.
                offsetProvider.Take = params.EndOffset.Value - params.StartOffset.Value
            End If
            providers.Add(offsetProvider)
        End If

        ' Add calculator
        Dim calculator As INormalisationCalculator
        Dim cancelArgs As New CancelEventArgs
        Dim waveWriter As WaveFileWriter = Nothing

        ' STAGE 1 ========================================================

        TriggerScanAudioStartEvent(cancelArgs)
        ' A start handler can cancel before any reading, leaving the scale factor as it was.
        If cancelArgs.Cancel Then
            _LastErrorCode = CopyResultEnum.Cancelled
            source.Dispose()
            Exit Sub
        End If

        Dim handler = Sub(sender As Object, e As ProgressCancelEventArgs)
                          TriggerScanAudioProgressEvent(e)
                          ' Pass it back to the calc. 
                          ' If something goes wrong in the outside handler and Cancel is
                          ' called, we need to know.
                          If e.Cancel Then cancelled = True
                      End Sub

        If params.OutputFile IsNot Nothing Then
            ' The temp WAV uses the scanned audio's rate and channels at 16 bits.
            waveWriter = New WaveFileWriter(params.OutputFile, New WaveFormat(providers.Last().WaveFormat.SampleRate, providers.Last().WaveFormat.Channels))
        End If

        If NormalisationMode = NormaliseModeEnum.RMS Then
            ' The source's byte length is passed as an Integer, and the auto-top threshold is
            ' passed in decibels.
            calculator = New RMSCalculator(providers.Last(), params.NormValue, CInt(source.Length), waveWriter, CSng(MultimediaApi.ConvertPercentageToDecibels(AutoTopThreshold))) With {.QFactor = QFactor}
        Else
            calculator = New PeakCalculator(providers.Last(), params.NormValue, CInt(source.Length), waveWriter, CSng(MultimediaApi.ConvertPercentageToDecibels(AutoTopThreshold)))
        End If

        AddHandler calculator.ScanAudioProgressEvent, handler
        Try
            calculator.Scan()
        Catch
            ' The handler, writer and reader are released before the exception is rethrown to
            ' AddFromFile, which turns it into a result code.
            RemoveHandler calculator.ScanAudioProgressEvent, handler
            waveWriter?.Dispose()
            source.Dispose()
            Throw
        End Try

        If NormalisationMode = NormaliseModeEnum.RMS Then
            With CType(calculator, RMSCalculator)
                UpdateLevelsSummary(.MaxLeftdB, .MaxRightdB, .MaxLeftRMSdB, .MaxRightRMSdB)
            End With
        End If

        FirstAudioTime = calculator.FirstAudioTime

        ' Disposing the writer completes the temp file before AddFromFile reopens it as the
        ' source.
        waveWriter?.Dispose()
        waveWriter = Nothing

        If cancelled Then
            ' Cancelled by event handler
            _LastErrorCode = CopyResultEnum.Cancelled
            _CurrentItemScaleFactor = 1.0!
        Else
            _CurrentItemScaleFactor = calculator.ScaleFactor
            ' GainOnly still scans (for the temp file and first audio time) but applies the set level as it is.
            If NormalisationMode = NormaliseModeEnum.GainOnly Then _CurrentItemScaleFactor = params.NormValue
        End If

        RemoveHandler calculator.ScanAudioProgressEvent, handler

        TriggerScanAudioEndEvent(EventArgs.Empty)

        source?.Dispose()
        source = Nothing
    End Sub

    ''' <summary>
    ''' Writes any retained tail, then closes the writer and its chain. This must run for the
    ''' destination file to be complete.
    ''' </summary>
    Public Overrides Sub FinishDestAudioFile()
        ' Add Remaining Time window
        WriteRetainedRemainder()

        ' This line should be redundant
        _retainer?.Clear() ' remove audio still in the buffer
        CloseDestinationFile()
        CurrentDestinationFilename = ""
    End Sub

    ''' <summary>
    ''' Closes the destination the normal way, then deletes the file. The name is saved first
    ''' because FinishDestAudioFile clears it.
    ''' </summary>
    Public Overrides Sub AbandonDestAudioFile()

        If _CurrentDestinationFilename = "" Then Exit Sub

        Dim destFile As String = _CurrentDestinationFilename
        FinishDestAudioFile()

        If ___BRGeneral.CheckFileExists(destFile) Then
            Try
                GeneralEx.DFSDelete(destFile)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' One-shot copy from a single source to a new destination. With no destination format, the
    ''' source's format is copied, and any zero channel count, rate, tag or bit rate is filled from
    ''' the source. On success the destination is closed; on failure it is abandoned, which deletes
    ''' it.
    ''' </summary>
    Public Overrides Function CopyAudioFile(ByVal sourceFilename As String,
                                            ByVal destFilename As String,
                                            Optional ByVal params As CopyAudioFileParams = Nothing,
                                            Optional ByVal silentMode As Boolean = False) As CopyResultEnum

        ___BRDebug.EnterMethod2(DebugMode.All, String.Format("{0}: {1}-{2} {3}", sourceFilename, params?.StartTime, params?.EndTime, params?.DestinationFormat?.FormatType))

        Dim outSampleRate As Integer?
        Dim outChannels As Integer?

        If ___BRGeneral.CheckFileExists(sourceFilename) = False Then
            _LastErrorCode = CopyResultEnum.InvalidSourceFile
        Else
            If params Is Nothing Then
                params = New CopyAudioFileParams
            End If

            _copyParams = params

            With params

                ' WMA is rejected as a destination before anything is opened.
                If .DestinationFormat IsNot Nothing AndAlso .DestinationFormat.FormatType = AudioFormat.FormatTypeEnum.Wma Then
                    _LastErrorCode = CopyResultEnum.InvalidDestinationFormat
                    ___BRDebug.Append2(DebugMode.All, "WMA not supported")

                Else

                    ' Open source file
                    _tySource = New CopyFile With {.Filename = sourceFilename}

                    If .DestinationFormat IsNot Nothing Then
                        outSampleRate = CInt(.DestinationFormat.SampleRate)
                        outChannels = CInt(.DestinationFormat.Channels)
                    End If

                    If Not OpenAudioFileRead(_tySource, outSampleRate, outChannels) Then
                        ___BRDebug.Append2(DebugMode.All, $"Result:{_LastErrorCode}")
                    Else
                        If .DestinationFormat Is Nothing Then
                            ' A WMA source with no destination format would need a WMA
                            ' destination, so it is rejected and the source is closed.
                            If _tySource.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Wma Then
                                _LastErrorCode = CopyResultEnum.InvalidDestinationFormat
                                CloseSourceFile()
                                CurrentSourceFilename = ""
                                ___BRDebug.Append2(DebugMode.All, "WMA to WMA Copy not supported")
                                ___BRDebug.ExitMethod2(DebugMode.All, $"Result: {_LastErrorCode}")
                                Return _LastErrorCode
                            Else
                                .DestinationFormat = _tySource.AudioFormat.GetCopy
                            End If
                        End If

                        With .DestinationFormat
                            If .Channels <= 0 Then .Channels = _tySource.AudioFormat.Channels
                            If .SampleRate <= 0 Then .SampleRate = _tySource.AudioFormat.SampleRate

                            If .FormatType = AudioFormat.FormatTypeEnum.Wav Then
                                If .WavFormatTag <= 0 Then
                                    .WavFormatTag = _tySource.AudioFormat.WavFormatTag
                                End If

                            Else
                                ' Compressed targets take the source's bit rate when none is set.
                                If .BitRate = 0 Then .BitRate = _tySource.AudioFormat.BitRate
                            End If
                        End With

                        ___BRDebug.Append2(DebugMode.All, "Creating dest file")

                        Dim tyNewDestinationParams As New CopyAudioFileDestFileParams()
                        tyNewDestinationParams.DestinationFormat = .DestinationFormat
                        tyNewDestinationParams.DestFileAttributes = .DestFileAttributes

                        ' CreateDstFile sets the destination file name
                        If CreateDstFile(destFilename, tyNewDestinationParams, _tyDestination, silentMode) <> CopyResultEnum.OK Then
                            CloseSourceFile()
                            CurrentSourceFilename = ""
                        Else
                            _tyDestination.Filename = destFilename
                            ' Start the file copy process 
                            Dim cancelled As Boolean
                            ' TimeSpan.Zero means nothing is retained, so this copy never mixes
                            ' into a following file.
                            Dim result As CopyResultEnum = AddFromFile(_tySource, .StartTime, .EndTime, TimeSpan.Zero, cancelled)

                            CloseSourceFile()
                            If result <> CopyResultEnum.OK Then
                                CurrentSourceFilename = ""
                                AbandonDestAudioFile()
                            Else
                                CloseDestinationFile()

                                CurrentSourceFilename = ""
                                CurrentDestinationFilename = ""
                                _LastErrorCode = CopyResultEnum.OK
                            End If
                        End If
                    End If
                End If
            End With
        End If

        ___BRDebug.ExitMethod2(DebugMode.All, $"Result: {_LastErrorCode}")
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Picks a reader by extension and fills tyFile.AudioFormat from the decoded stream. Ogg is
    ''' reported as 32-bit WAV, Opus as Opus with the stream's bit rate, and the Media Foundation
    ''' types as integer PCM with a byte-rate estimate. Any other extension throws
    ''' NotSupportedException, which OpenAudioFileRead turns into InvalidSourceFile.
    ''' </summary>
    Private Sub CreateAudioFileReader(tyFile As CopyFile, outSampleRate As Integer?, outChannels As Integer?)

        Dim extension As String = System.IO.Path.GetExtension(tyFile.Filename).ToLower

        Dim source As WaveStream
        Select Case extension

            Case ".ogg"
                source = New OggWaveReader(tyFile.Filename)
                tyFile.AudioFormat = New AudioFormat(
                        AudioFormat.FormatTypeEnum.Wav,
                        CType(source.WaveFormat.SampleRate, AudioFormat.SamplerateEnum),
                        CType(source.WaveFormat.Channels, AudioFormat.ChannelsEnum))
                tyFile.AudioFormat.BitsPerSample = 32

            Case ".opus"
                Dim opusSource As New OpusWaveReader(tyFile.Filename)
                source = opusSource
                tyFile.AudioFormat = New AudioFormat(
                        AudioFormat.FormatTypeEnum.Opus,
                        CType(source.WaveFormat.SampleRate, AudioFormat.SamplerateEnum),
                        CType(source.WaveFormat.Channels, AudioFormat.ChannelsEnum))
                tyFile.AudioFormat.BitRate = opusSource.BitRateKbps

            Case ".wav",
                 ".mp2",
                 ".mp3",
                 ".aac",
                 ".m4a",
                 ".flac",
                 ".snd"

                Dim settings As New MediaFoundationReader.MediaFoundationReaderSettings
                ' Integer PCM output is requested, so BitsPerSample below reports the decoded
                ' depth.
                settings.RequestFloatOutput = False
                settings.SingleReaderObject = True
                source = New MediaFoundationReader(tyFile.Filename, settings)

                tyFile.AudioFormat = New AudioFormat
                tyFile.AudioFormat.Channels = CType(source.WaveFormat.Channels, AudioFormat.ChannelsEnum)
                tyFile.AudioFormat.SampleRate = CType(source.WaveFormat.SampleRate, AudioFormat.SamplerateEnum)
                tyFile.AudioFormat.BitsPerSample = source.WaveFormat.BitsPerSample
                ' Bytes per second divided by 1000, for example 176,400 gives 176.
                tyFile.AudioFormat.BitRate = CInt(source.WaveFormat.AverageBytesPerSecond / 1000)

                Select Case extension

                    Case ".mp2"
                        tyFile.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Mp2

                    Case ".mp3"
                        tyFile.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Mp3

                End Select

            Case Else
                Throw New NotSupportedException("The format of the file is not supported")
        End Select

        tyFile.Source = source

    End Sub

    ''' <summary>
    ''' Opens tyFile for reading and sets its length and per-channel sample count. Failures set
    ''' _LastErrorCode and return False instead of throwing, and success sets the current source
    ''' name and OK.
    ''' </summary>
    Private Function OpenAudioFileRead(ByRef tyFile As CopyFile, outSampleRate As Integer?, outChannels As Integer?) As Boolean

        ___BRDebug.EnterMethod2(DebugMode.All)

        If Not ___BRGeneral.CheckFileExists(tyFile.Filename) Then
            _LastErrorCode = CopyResultEnum.InvalidSourceFile
            CurrentSourceFilename = ""
            ___BRDebug.ExitMethod2(DebugMode.All, "Result: " & _LastErrorCode.ToString)
            Return False
        End If

        Try
            CreateAudioFileReader(tyFile, outSampleRate, outChannels)

        Catch ex As Exception
            _LastErrorCode = CopyResultEnum.InvalidSourceFile
            CurrentSourceFilename = ""
            ___BRDebug.ExitMethod2(DebugMode.All, "Result: " & _LastErrorCode.ToString)
            Return False
        End Try

        If tyFile.Source IsNot Nothing Then
            tyFile.Length = tyFile.Source.TotalTime
            ' Seconds times sample rate, for example 180 s at 44.1 kHz gives 7,938,000. The cast
            ' raises OverflowException when the product passes Integer.MaxValue, roughly 13.5
            ' hours at 44.1 kHz.
            tyFile.TotalSamples = CType(tyFile.Source.TotalTime.TotalSeconds * tyFile.Source.WaveFormat.SampleRate, Integer)
            ' The destination record also points at the source reader.
            _tyDestination.Source = tyFile.Source

        Else
            tyFile.Length = TimeSpan.Zero
            tyFile.TotalSamples = 0
        End If

        CurrentSourceFilename = tyFile.Filename
        _LastErrorCode = CopyResultEnum.OK

        ___BRDebug.ExitMethod2(DebugMode.All)
        Return True
    End Function

    ''' <summary>
    ''' Deletes any existing file, creates an empty one so its attributes can be set, then opens the
    ''' writer that fits the format: WaveFileWriter, LAME MP3 or Opus. It records the writer's wave
    ''' format on the destination and resets the destination's length and sample count. An
    ''' unsupported format or bit depth returns InvalidDestinationFormat.
    ''' </summary>
    Private Function OpenDstAudioFile(ByVal filename As String, ByRef destinationFile As CopyFile, ByRef DestFileAttributes As IO.FileAttributes, ByRef SilentMode As Boolean) As CopyResultEnum

        ' A non-negative length is taken to mean the file exists.
        If ___BRGeneral.GetFileLength(filename) >= 0 Then
            Try
                GeneralEx.DFSDelete(filename)

            Catch ex As Exception
                ___BRDebug.ReportError("deleting the destination file" & filename, ex, SilentMode)
                ___BRDebug.ExitMethod("Failed")
                Return CopyResultEnum.DelExistingDestFileFail
            End Try
        End If

        If destinationFile.AudioFormat.FormatType = AudioFormat.FormatTypeEnum.Wma Then
            ___BRDebug.Append2(DebugMode.All, "Finish OpenDstAudioFile:WMA File not supported")
            Return CopyResultEnum.InvalidDestinationFormat
        End If

        'Create (or overwrite) the file name, CLOSE it, and open as a new file
        Try
            Using IO.File.Create(filename)
            End Using
        Catch ex As Exception
            ___BRDebug.Append2(DebugMode.All, $"Finish OpenDstAudioFile: {ex.Message}")
            Return CopyResultEnum.OpenDestFileFail
        End Try


        'Set dest file attributes
        If DestFileAttributes <> IO.FileAttributes.Normal Then
            Try
                IO.File.SetAttributes(filename, DestFileAttributes)
            Catch ex As Exception
            End Try
        End If

        ' Create destination file stream 
        Dim dstStream As IO.Stream

        Select Case destinationFile.AudioFormat.FormatType

            Case AudioFormat.FormatTypeEnum.Wav
                Dim dstFormat As WaveFormat = Nothing

                If destinationFile.AudioFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM Then
                    _tyDestination.DestinationWaveFormat = GetImaAdpcmWaveFormat(_tyDestination.AudioFormat)
                    dstFormat = _tyDestination.DestinationWaveFormat

                Else

                    Select Case destinationFile.AudioFormat.BitsPerSample

                        Case 16
                            dstFormat = New WaveFormat(CInt(destinationFile.AudioFormat.SampleRate), CInt(destinationFile.AudioFormat.Channels))

                        Case 24
                            ' Three bytes per sample per channel. For example, stereo at 48 kHz
                            ' gives a BlockAlign of 6 and 288,000 bytes per second.
                            Dim BlockAlign As Integer = 3 * CInt(destinationFile.AudioFormat.Channels)
                            Dim avgBytesPerSecond As Integer = BlockAlign * CInt(destinationFile.AudioFormat.SampleRate)
                            ' 1 = PCM
                            dstFormat = WaveFormat.CreateCustomFormat(WaveFormatEncoding.Pcm, CInt(destinationFile.AudioFormat.SampleRate), CInt(destinationFile.AudioFormat.Channels), avgBytesPerSecond, BlockAlign, 24)

                        Case 32
                            dstFormat = WaveFormat.CreateIeeeFloatWaveFormat(CInt(destinationFile.AudioFormat.SampleRate), CInt(destinationFile.AudioFormat.Channels))

                    End Select
                    _tyDestination.DestinationWaveFormat = dstFormat
                End If

                ' Reached when the ACM lookup found no format or the bit depth is not 16, 24 or
                ' 32.
                If dstFormat Is Nothing Then Return CopyResultEnum.InvalidDestinationFormat

                ' FileShare.None keeps other writers and readers out while the file is being
                ' written.
                dstStream = New WaveFileWriter(New IO.FileStream(filename, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.None), dstFormat)

            Case AudioFormat.FormatTypeEnum.Mp3
                Dim dstFormat As WaveFormat = Nothing
                dstFormat = New WaveFormat(CInt(destinationFile.AudioFormat.SampleRate), 16, CInt(destinationFile.AudioFormat.Channels))

                dstStream = New LameMP3FileWriter(filename, dstFormat, CInt(destinationFile.AudioFormat.BitRate), Nothing)
                _tyDestination.DestinationWaveFormat = dstFormat

            Case AudioFormat.FormatTypeEnum.Opus
                dstStream = New OpusFileWriter(filename)
                _tyDestination.DestinationWaveFormat = New OpusWaveFormat(CInt(destinationFile.AudioFormat.SampleRate), CInt(destinationFile.AudioFormat.Channels), destinationFile.AudioFormat.BitRate)

            Case Else
                Return CopyResultEnum.InvalidDestinationFormat
        End Select

        _tyDestination.Destination = dstStream

        destinationFile.Length = TimeSpan.Zero
        destinationFile.TotalSamples = 0

        Return CopyResultEnum.OK
    End Function

    ''' <summary>
    ''' Releases the current source reader. Close and Dispose each run inside their own Try, so a
    ''' failure in one does not stop the reset.
    ''' </summary>
    Private Sub CloseSourceFile()

        If _tySource Is Nothing Then
            Exit Sub
        End If

        If _tySource.Source IsNot Nothing Then
            Try
                _tySource.Source.Close()
            Catch ex As Exception
            End Try
        End If

        _tySource.Length = TimeSpan.Zero
        _tySource.TotalSamples = 0

        Try
            _tySource?.Source?.Dispose()
        Catch ex As Exception
        End Try

        _tySource.Source = Nothing
    End Sub

    ''' <summary>
    ''' Tears down the destination in order: the output chain, then the writer (flush, close,
    ''' dispose), then the stored disposables such as the resampler. Each step has its own Try so
    ''' one failure cannot stop the rest, and Destination is cleared whatever happens.
    ''' </summary>
    Private Sub CloseDestinationFile()

        If _tyDestination Is Nothing Then Exit Sub

        With _tyDestination

            .Length = TimeSpan.Zero
            .TotalSamples = 0

            TryCast(.OutputWaveProvider, IDisposable)?.Dispose()

            .OutputWaveProvider = Nothing

            If .Destination IsNot Nothing Then

                Try
                    .Destination.Flush()
                Catch ex As Exception
                End Try

                Try
                    .Destination.Close()
                Catch ex As Exception
                End Try

                Try
                    TryCast(.Destination, IDisposable)?.Dispose()
                Catch ex As Exception
                Finally
                    .Destination = Nothing
                End Try
            End If

            For Each d In .Disposables
                Try
                    d.Dispose()
                Catch ex As Exception
                End Try
            Next
            .Disposables.Clear()
        End With
    End Sub

    ''' <summary>
    ''' Releases every part of the given record — reader, output chain and destination stream — and
    ''' resets its length.
    ''' </summary>
    Private Sub CloseAudioFileX(ByRef tyFile As CopyFile)

        If tyFile Is Nothing Then
            Exit Sub
        End If

        With tyFile

            .Length = TimeSpan.Zero
            .TotalSamples = 0

            tyFile?.Source?.Dispose()
            .Source = Nothing

            TryCast(.OutputWaveProvider, IDisposable)?.Dispose()

            .OutputWaveProvider = Nothing

            If .Destination IsNot Nothing Then

                Try
                    .Destination.Flush()
                Catch ex As Exception
                End Try

                TryCast(.Destination, IDisposable)?.Dispose()
                .Destination = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Scans a file backwards from findBackwardsFrom for the point where the level crosses the
    ''' threshold. The percentage is divided by 100, so 5 gives 0.05. returnExtroPosition is changed
    ''' only when a position is found, any scan exception gives OpenSourceFileFail, and a cancel
    ''' seen in the last progress event overrides the result.
    ''' </summary>
    Public Overrides Function AutoFindExtro(filename As String, findBackwardsFrom As TimeSpan, extroThresholdPerc As Double, customGainScaleFactor As Double?, ByRef returnExtroPosition As TimeSpan) As CopyResultEnum
        Dim cancelled As Boolean

        TriggerScanAudioStartEvent(_progressArgs)

        Dim extroCalc As New AutoExtroCalculator(filename, extroThresholdPerc / 100.0R, customGainScaleFactor, findBackwardsFrom)

        Dim handler = Sub(sender As Object, e As ProgressCancelEventArgs)
                          TriggerScanAudioProgressEvent(e)
                          cancelled = e.Cancel
                      End Sub

        AddHandler extroCalc.ScanAudioProgressEvent, handler

        Dim result As CopyResultEnum
        Try
            extroCalc.Scan()
            If extroCalc.ThresholdPosition.HasValue Then
                returnExtroPosition = extroCalc.ThresholdPosition.Value
            End If
            result = CopyResultEnum.OK

        Catch ex As Exception
            result = CopyResultEnum.OpenSourceFileFail
        End Try

        If cancelled Then
            result = CopyResultEnum.Cancelled
        End If

        RemoveHandler extroCalc.ScanAudioProgressEvent, handler
        extroCalc.Dispose()

        TriggerScanAudioEndEvent(EventArgs.Empty)

        Return result
    End Function


#Region "Private Methods"


    ''' <summary>
    ''' Opus accepts only 48 kHz; the last case checks the rate against a fixed list, and any rate
    ''' not in it fails.
    ''' </summary>
    Private Function SampleRateIsValid(ByVal destinationFormat As AudioFormat) As Boolean

        Dim result As Boolean

        Select Case destinationFormat.FormatType

            Case AudioFormat.FormatTypeEnum.Opus
                result = (destinationFormat.SampleRate = AudioFormat.SamplerateEnum.FQ_48_KHZ)

            Case AudioFormat.FormatTypeEnum.Wav And destinationFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                result = {22050, 44100, 48000}.Contains(destinationFormat.SampleRate)

            Case Else 'Wav, Mp3, M4a
                result = {8000, 11025, 22050, 32000, 33075, 44100, 48000}.Contains(destinationFormat.SampleRate)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Only mono and stereo are supported by the chain and writers.
    ''' </summary>
    Private Function ChannelsIsValid(ByVal channels As Integer) As Boolean
        Return channels = 1 OrElse channels = 2
    End Function

    ''' <summary>
    ''' A format type not matched here leaves result at False, so it fails. CreateDstFile has
    ''' already turned a zero bit depth into 16.
    ''' </summary>
    Private Function BitsPerSampleIsValid(ByVal destinationFormat As AudioFormat) As Boolean

        Dim result As Boolean

        Select Case destinationFormat.FormatType

            Case AudioFormat.FormatTypeEnum.Mp3
                result = {16, 24, 32}.Contains(destinationFormat.BitsPerSample)

            Case AudioFormat.FormatTypeEnum.Opus
                result = (destinationFormat.BitsPerSample = 16)

            Case AudioFormat.FormatTypeEnum.Wav And destinationFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.IMA_ADPCM
                result = (destinationFormat.BitsPerSample = 16)

            Case AudioFormat.FormatTypeEnum.Wav
                result = {16, 24, 32}.Contains(destinationFormat.BitsPerSample)

        End Select

        Return result
    End Function

#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposing closes the destination according to the last result: OK finishes it, and
        ' anything else abandons and deletes it. It then ends an open sample session and deletes
        ' the temp files.
        If Not disposedValue Then
            If disposing Then

                If _LastErrorCode = CopyResultEnum.OK Then
                    FinishDestAudioFile()
                Else
                    AbandonDestAudioFile()
                End If

                If _hasBegunAddSamples Then
                    EndAddSamples()
                End If

                ' The temp list is read only if it was ever created, so the Lazy never builds an
                ' empty list here.
                If _tempFiles.IsValueCreated Then
                    For Each tmpFile In _tempFiles.Value
                        Try
                            IO.File.Delete(tmpFile)
                        Catch ex As Exception
                        End Try
                    Next
                End If
            End If

            disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class

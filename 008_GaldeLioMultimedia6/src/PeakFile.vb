' Builds, validates and loads downsampled peak-level files for audio, which hold a 256-byte header
' followed by interleaved Short magnitudes, one record per SamplingInterval frames. A scan runs
' ScanAudioFile, OpenAudioFileRead, OpenPeakFileWrite, the decode loop and CloseFileConnection,
' which rewrites the header and moves the .ppk.tmp file into place; ReadPeakFile then loads the
' result. A realtime session writes the same format with CreateRealtimePeakFile, repeated
' WriteRealtimePeakFile calls and CloseRealTimePeakFile, and grows the in-memory data as it goes.
' Both paths leave their data in _PeakSamples and _CurrentHeader, which GetSamples and the index
' conversions read. CheckPeakFileValidInternal compares a stored header with the audio file's size
' and timestamps to decide whether a rescan is needed, and outcomes are kept in _LastErrorCode.
Imports System.Buffers
Imports System.IO
Imports System.Runtime.InteropServices
Imports GaldeLio.Common6
Imports NAudio.Wave
Imports System.ComponentModel
Imports NAudio.Wave.SampleProviders

''' <summary>
''' An instance holds one set of loaded peak data at a time: each successful read or realtime
''' session replaces _PeakSamples and _CurrentHeader, and Scanning and ProgressDescription are
''' published through INotifyPropertyChanged.
''' </summary>
Public Class PeakFile
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Tolerance in seconds used by CheckPeakFileValidInternal when it compares the audio file's
    ''' write time with the header's LastUpdatedUtc.
    ''' </summary>
    Private Const MODIFIED_THRESHOLD_SECS As Short = 30
    ''' <summary>
    ''' Default number of audio frames summarized by one peak record; at 44100 Hz this gives 88.2
    ''' records per second.
    ''' </summary>
    Private Const DEFSAMPLEINTERVAL As Integer = 500    'samples
    ''' <summary>
    ''' Stored in every new header; CheckPeakFileValidInternal rejects any file whose stored version
    ''' is lower, so raising this value forces every older peak file to be rebuilt.
    ''' </summary>
    Private Const PEAKFILEHDR_VERSION As Single = 1.000002

    ''' <summary>
    ''' With Pack:=1 the marshalled layout has no padding: 4+8+4+8+4+2+8+4+2+2+202+8 = 256 bytes.
    ''' That is exactly the 256-byte buffer every header reader deserializes from, so the field
    ''' order and sizes here define the on-disk format.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure PeakFileHeaderFileStruct
        Public HeaderVersion As Single 'User-readble peakfile version. Quasi-checked on loading/saving a peakfile.
        Private AudioLastModifiedUtcAsInt As Long 'And Audio file's Last-Modified (TimeStamp) UTC-Normalized DateTime. Also saved as an integer in order to guarantee a consistent physical size of the record.

        'And Audio file's filesize (checked via ByteCount). Checked to see if the peakfile should be recreated.
        Public AudioFileSize As Integer
        Public AudioNumberSamples As Double 'Number of audio samples in the file. Compute time based on the sample rate.
        Public AudioSampleRate As Integer
        Public AudioChannels As Short  '1 mono, 2 stereo etc..

        Public NumberPeakSamples As Double 'Number of peak records actually found in the peak sample sections.
        Public SamplingInterval As Integer 'Number of audio-samples represnted by one peak record(=AudioChannels peak-samples).

        Public MaxLeftLevel As Short  'Value of the maximum sample found in the left channel
        Public MaxRightLevel As Short  'Value of the maximum sample found in the right channel

        'Dedicated to future use (when version number becomes > 1.000000)
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=202, ArraySubType:=UnmanagedType.U1)>
        <VBFixedArray(201)>
        Public Spare() As Byte

        ''' <summary>
        ''' Holds the bit pattern of an OLE Automation date Double, like AudioLastModifiedUtcAsInt,
        ''' so the field stays a plain 8-byte integer in the file.
        ''' </summary>
        Private LastUpdatedUtcAsInt As Long
        ''' <summary>
        ''' Converts through Date.ToOADate and the raw bits of the resulting Double, so the round
        ''' trip restores the date only to the resolution of the OA date format.
        ''' </summary>
        Public Property AudioLastModifiedUtc As Date
            Get
                Return Date.FromOADate(BitConverter.Int64BitsToDouble(AudioLastModifiedUtcAsInt))
            End Get
            Set(value As Date)
                Dim asFloat As Double = value.ToOADate()
                AudioLastModifiedUtcAsInt = BitConverter.DoubleToInt64Bits(asFloat)
            End Set
        End Property
        ''' <summary>
        ''' Stamped when the header is filled; CheckPeakFileValidInternal accepts the file when the
        ''' audio's write time lies within MODIFIED_THRESHOLD_SECS of it.
        ''' </summary>
        Public Property LastUpdatedUtc As Date
            Get
                Return Date.FromOADate(BitConverter.Int64BitsToDouble(LastUpdatedUtcAsInt))
            End Get
            Set(value As Date)
                Dim asFloat As Double = value.ToOADate()
                LastUpdatedUtcAsInt = BitConverter.DoubleToInt64Bits(asFloat)
            End Set
        End Property
        ''' <summary>
        ''' A new structure has Spare = Nothing. This allocates the 202 reserved bytes the
        ''' marshalled layout expects and sets the default interval and current version, so it must
        ''' run before a header is serialized.
        ''' </summary>
        Public Sub Initialize()
            ReDim Spare(0 To 201)
            SamplingInterval = DEFSAMPLEINTERVAL
            HeaderVersion = PEAKFILEHDR_VERSION
        End Sub
        ''' <summary>
        ''' Re-stamps the header with the audio file's current size and write time and the present
        ''' time as LastUpdatedUtc, leaving the peak data fields alone; returns InvalidAudioFile for
        ''' a blank name, a non-positive length or a failed timestamp read.
        ''' </summary>
        Friend Function UpdateFromAudioFile(audioFilename As String) As PeakFileErrorEnum
            If String.IsNullOrWhiteSpace(audioFilename) Then Return PeakFileErrorEnum.InvalidAudioFile

            Dim audioFilelength As Long = GetFileLength(audioFilename)
            If audioFilelength <= 0 Then Return PeakFileErrorEnum.InvalidAudioFile

            Try
                Dim audioLastModifiedUTC As Date = File.GetLastWriteTimeUtc(audioFilename)
                AudioLastModifiedUtc = audioLastModifiedUTC
                ' Passed through ToRange with bounds 0 and 2147483646 because the field is an
                ' Integer; CheckPeakFileValidInternal applies the same bounds before comparing, so
                ' both sides go through the same conversion.
                AudioFileSize = ToRange(audioFilelength, 0, 2147483646)

                Dim lastUpdated As Date = Now
                LastUpdatedUtc = lastUpdated.ToUniversalTime
            Catch ex As Exception
                Return PeakFileErrorEnum.InvalidAudioFile
            End Try

            Return PeakFileErrorEnum.Ok
        End Function


    End Structure

    ''' <summary>
    ''' Set only while a realtime peak file is open, between CreateRealtimePeakFile and
    ''' CloseRealTimePeakFile; WriteRealtimePeakFile returns False while it is Nothing.
    ''' </summary>
    Private _RealtimeFileConnection As PeakFileConnectionClass

    ''' <summary>
    ''' Public copy of the header, exposed through CurrentHeader. AudioNumberSamples is an Integer
    ''' here while the file stores a Double, so UpdateCurrentHeader converts it.
    ''' </summary>
    Public Structure PeakFileHeaderStructure
        Public HeaderVersion As Single
        Public AudioLastModifiedUtc As Date
        Public AudioFileSize As Integer
        Public AudioNumberSamples As Integer
        Public AudioSampleRate As Integer
        Public AudioChannels As Short  '1 mono, 2 stereo etc..
        Public NumberPeakSamples As Double
        Public SamplingInterval As Integer
        Public MaxLeftLevel As Short
        Public MaxRightLevel As Short
    End Structure

    ''' <summary>
    ''' Bundles what one operation needs: the decoder, the file names, the header being built or
    ''' read, and the binary reader or writer. Each public operation creates its own instance and
    ''' passes it through the Open and Close helpers.
    ''' </summary>
    Private Class PeakFileConnectionClass
        Enum ScanFileModeEnum
            Read
            Write
        End Enum
        Private _IsOpus As Boolean
        Friend Property IsOpus As Boolean
            Get
                Return _IsOpus
            End Get
            Set(value As Boolean)
                _IsOpus = value
            End Set
        End Property

        Public AudioFileName As String = "" 'Audio file's filename
        Public PeakFileName As String = "" 'Peak file's filename
        Public TempWriteFileName As String = "" 'Name of temporary write datafilename used when a PeakFile is active.
        Public Reader As WaveStream
        Public Header As PeakFileHeaderFileStruct
        Public FileBinaryWriter As BinaryWriter 'Binary handles used when the peakfile is being updated
        Public FileBinaryReader As BinaryReader

        ''' <summary>
        ''' Tells CloseFileConnection whether the header must be rewritten at offset 0 before the
        ''' writer closes.
        ''' </summary>
        Public PeakFileOpenMode As ScanFileModeEnum

        Public Function GetSamplesPerSecond() As Integer
            If Reader Is Nothing Then Return 0
            Return Reader.WaveFormat.SampleRate
        End Function

        ''' <summary>
        ''' Fills outArray with up to numberSamples interleaved 16-bit samples and returns how many
        ''' were read, counting each channel's sample separately. Pooled arrays can be longer than
        ''' requested, so callers must rely on the return value, not on the array length.
        ''' </summary>
        Public Function ReadSamples(numberSamples As Integer, ByRef outArray() As Short) As ULong
            If Reader Is Nothing Then Return 0

            If Me.IsOpus Then
                Return DirectCast(Reader, OpusWaveReader).ReadShorts(outArray, numberSamples)
            Else
                ' Non-Opus readers return raw bytes, so the request is doubled into bytes (2 per
                ' Short) and the copied byte count is halved back into samples; for example, 1000
                ' samples ask for 2000 bytes.
                Dim bytesOffset As Integer = numberSamples * 2
                Dim audioBytes() As Byte = ArrayPool(Of Byte).Shared.Rent(bytesOffset)
                Dim bytesRead As ULong = Reader.Read(audioBytes, 0, bytesOffset)
                Buffer.BlockCopy(audioBytes, 0, outArray, 0, bytesRead)
                ArrayPool(Of Byte).Shared.Return(audioBytes)

                Return bytesRead / 2
            End If
        End Function

        ''' <summary>
        ''' Private so that every connection goes through the public constructor, which runs
        ''' Header.Initialize and gives the header its Spare array, interval and version.
        ''' </summary>
        Private Sub New()
            Header.Initialize()
        End Sub
        Public Sub New(audioFileName As String, peakFileName As String)
            Me.New()
            Me.AudioFileName = audioFileName
            Me.PeakFileName = peakFileName
        End Sub
    End Class

    ''' <summary>
    ''' Opens a decoder for the audio and fills the header's audio fields. Returns 0 on success and
    ''' -1 when the file length is not positive or no reader could be created; the peak counters
    ''' stay at zero.
    ''' </summary>
    Private Function OpenAudioFileRead(ByRef fileConnection As PeakFileConnectionClass) As Integer
        With fileConnection
            Dim audioFilesize As Long = GetFileLength(.AudioFileName)
            If audioFilesize <= 0 Then Return -1
            Try
                ' Only the .opus extension selects OpusWaveReader. Everything else goes through
                ' Media Foundation with integer rather than float output, which ReadSamples'
                ' byte-to-Short copy relies on.
                If .AudioFileName.ToLower.EndsWith(".opus") Then
                    .Reader = New OpusWaveReader(.AudioFileName)
                    .IsOpus = True
                Else
                    .Reader = New MediaFoundationReader(.AudioFileName, New MediaFoundationReader.MediaFoundationReaderSettings With {.RequestFloatOutput = False})
                    .IsOpus = False
                End If

            Catch ex As Exception
                .Reader = Nothing
                Return -1
            End Try

            .Header.AudioLastModifiedUtc = File.GetLastWriteTimeUtc(.AudioFileName)
            .Header.AudioFileSize = ToRange(GetFileLength(.AudioFileName), 0, 2147483646)
            .Header.LastUpdatedUtc = Now.ToUniversalTime
            ' Channels and sample rate come from the decoder's output format, the same format
            ' ReadSamples delivers.
            .Header.AudioChannels = .Reader.WaveFormat.Channels
            .Header.AudioSampleRate = .Reader.WaveFormat.SampleRate

            If .IsOpus Then
                .Header.AudioNumberSamples = DirectCast(.Reader, OpusWaveReader).SampleCount
            Else
                ' Counts frames per channel as duration in seconds times sample rate. For 16-bit
                ' stereo at 44100 Hz, AverageBytesPerSecond is 176400, so a 1,764,000-byte stream
                ' gives 10 s and 441000 samples.
                .Header.AudioNumberSamples = Math.Ceiling((.Reader.Length / .Reader.WaveFormat.AverageBytesPerSecond) * .Reader.WaveFormat.SampleRate)
            End If
        End With
        Return 0
    End Function

    ''' <summary>
    ''' Prepares the write target. It removes any old peak file and any old temp file, creates the
    ''' working file, and writes a provisional header that CloseFileConnection later overwrites with
    ''' the final counts and levels.
    ''' </summary>
    Private Function OpenPeakFileWrite(ByRef tyFile As PeakFileConnectionClass) As PeakFileErrorEnum
        With tyFile
            ' The temp name is used when set; ScanAudioFile and CreateRealtimePeakFile both set
            ' one.
            Dim workFilename As String = IIf(.TempWriteFileName > "", .TempWriteFileName, .PeakFileName)
            If workFilename = "" Then Return PeakFileErrorEnum.InvalidPeakFile

            ' Removing the final peak file here also lets File.Move in CloseFileConnection later
            ' place the temp file under that name, since that Move overload does not overwrite an
            ' existing file.
            If GetFileLength(.PeakFileName) >= 0 Then
                Try
                    DFSDelete(.PeakFileName)
                Catch ex As Exception
                    Return PeakFileErrorEnum.OpenDestFileFail
                End Try
            End If

            If GetFileLength(.TempWriteFileName) >= 0 Then
                Try
                    DFSDelete(.TempWriteFileName)
                Catch ex As Exception
                    Return PeakFileErrorEnum.OpenDestFileFail
                End Try
            End If

            .PeakFileOpenMode = PeakFileConnectionClass.ScanFileModeEnum.Write

            Try
                Dim fileStream As FileStream = File.Open(workFilename, FileMode.Create)
                .FileBinaryWriter = New BinaryWriter(fileStream)
                SetTemporaryFileAttribute(workFilename)
            Catch ex As Exception
                Return PeakFileErrorEnum.OpenDestFileFail
            End Try

            Try
                ' This header still has zero records and zero maximum levels. It reserves the 256
                ' bytes so that peak records start at the right offset.
                Dim tempArray As Byte() = StructTools.RawSerialize(tyFile.Header)
                .FileBinaryWriter.Write(tempArray)
            Catch ex As Exception
                ___BRDebug.ReportError($"opening the PeakFile '{workFilename}' to write peak values to ", ex, False)
                .FileBinaryWriter.Close()
                .FileBinaryWriter = Nothing
                Return PeakFileErrorEnum.OpenDestFileFail
            End Try
        End With
        Return PeakFileErrorEnum.Ok
    End Function

    ''' <summary>
    ''' Reads the 256-byte header and leaves the stream right after it, which is where
    ''' ReadPeakFileInternal starts reading peak records.
    ''' </summary>
    Private Function OpenPeakFileRead(ByRef fileConnection As PeakFileConnectionClass) As PeakFileErrorEnum
        With fileConnection
            If .PeakFileName = "" Then Return PeakFileErrorEnum.InvalidPeakFile
            Dim peakFilesize As Long = GetFileLength(.PeakFileName)
            If peakFilesize <= 0 Then Return PeakFileErrorEnum.InvalidPeakFile

            Try
                Dim fileStream As FileStream = File.OpenRead(.PeakFileName)
                .FileBinaryReader = New BinaryReader(fileStream)
                ' Sized to the 256-byte marshalled header.
                Dim bytesArray(0 To 255) As Byte
                .FileBinaryReader.Read(bytesArray, 0, bytesArray.Length)
                .Header = StructTools.RawDeserialize(Of PeakFileHeaderFileStruct)(bytesArray, 0)
            Catch ex As Exception
                Return PeakFileErrorEnum.InvalidPeakFile
            End Try

            UpdateCurrentHeader(fileConnection.Header)

            .PeakFileOpenMode = PeakFileConnectionClass.ScanFileModeEnum.Read
        End With

        Return PeakFileErrorEnum.Ok
    End Function

    ''' <summary>
    ''' Releases everything a connection holds. With keepPeakFile, a write connection's header is
    ''' rewritten at offset 0 and a temp file is moved to the final name unless that header write
    ''' failed. Without it, the writer is closed and the working file is passed to DFSDelete.
    ''' Failures set _LastErrorCode instead of propagating.
    ''' </summary>
    Private Sub CloseFileConnection(fileConnection As PeakFileConnectionClass, keepPeakFile As Boolean)
        With fileConnection
            Dim tempFileName As String = IIf(.TempWriteFileName > "", .TempWriteFileName, .PeakFileName)

            If Not .Reader Is Nothing Then
                Try
                    .Reader.Dispose()
                Catch ex As Exception
                End Try
                fileConnection.Reader = Nothing
            End If

            If keepPeakFile Then
                Dim headerWriteFailed As Boolean = False
                If Not .FileBinaryWriter Is Nothing Then
                    Try
                        If .PeakFileOpenMode = PeakFileConnectionClass.ScanFileModeEnum.Write Then
                            ' Seeking back overwrites the provisional header with the counts and
                            ' maximum levels gathered while writing; the records after it stay as
                            ' written.
                            .FileBinaryWriter.Seek(0, SeekOrigin.Begin)
                            Dim tempArray As Byte() = StructTools.RawSerialize(fileConnection.Header)
                            .FileBinaryWriter.Write(tempArray)
                        End If
                        .FileBinaryWriter.Flush()
                        .FileBinaryWriter.Dispose()
                    Catch ex As Exception
                        headerWriteFailed = True
                        _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
                    Finally
                        .FileBinaryWriter = Nothing
                    End Try
                End If

                If .TempWriteFileName > "" AndAlso Not headerWriteFailed Then  'If we wrote to a temp file, move it to the final destination
                    Try
                        File.Move(fileConnection.TempWriteFileName, .PeakFileName)
                    Catch ex As Exception
                        _LastErrorCode = PeakFileErrorEnum.InvalidPeakFile
                    End Try
                End If
            Else
                ' For read connections there is no temp name, so this passes the peak file's own
                ' name to DFSDelete, which is what happens when ReadPeakFileInternal fails to open
                ' a file.
                If tempFileName > "" Then
                    If Not .FileBinaryWriter Is Nothing Then
                        Try
                            .FileBinaryWriter.Flush()
                            .FileBinaryWriter.Dispose()
                        Catch ex As Exception
                        Finally
                            .FileBinaryWriter = Nothing
                        End Try
                    End If

                    Try
                        DFSDelete(tempFileName)
                    Catch ex As Exception
                    End Try
                End If
            End If

            If Not .FileBinaryReader Is Nothing Then
                Try
                    .FileBinaryReader.Dispose()
                Catch ex As Exception
                Finally
                    .FileBinaryReader = Nothing
                End Try
            End If
        End With
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Called by the Scanning and ProgressDescription setters only when their value actually
    ''' changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Ok is zero and every failure is negative, which is why callers compare open results with
    ''' &lt;&gt; 0; FileNoError and None are aliases of Ok.
    ''' </summary>
    Enum PeakFileErrorEnum
        Ok = 0
        InvalidAudioFile = -1
        InvalidPeakFile = -2
        OpenAudioFileFail = -5
        OpenDestFileFail = -10
        Cancelled = -255
        FileNoError = Ok
        None = Ok
    End Enum

    Private _LastErrorCode As PeakFileErrorEnum

    Public ReadOnly Property LastErrorCode As PeakFileErrorEnum
        Get
            Return _LastErrorCode
        End Get
    End Property

    ''' <summary>
    ''' Maps the last code to a localized text. Any value outside the enum reaches Case Else, which
    ''' appends the numeric code to the unknown-problem text.
    ''' </summary>
    Public ReadOnly Property LastErrorDescription As String
        Get
            Select Case _LastErrorCode
                Case PeakFileErrorEnum.Cancelled
                    Return My.Resources.MultimediaStringResources.PeakProcessCancelledText
                Case PeakFileErrorEnum.InvalidAudioFile
                    Return My.Resources.MultimediaStringResources.PeakProcessInvalidAudioFileText
                Case PeakFileErrorEnum.InvalidPeakFile
                    Return My.Resources.MultimediaStringResources.PeakProcessInvalidPeakFileText
                Case PeakFileErrorEnum.Ok
                    Return ""
                Case PeakFileErrorEnum.OpenDestFileFail
                    Return My.Resources.MultimediaStringResources.PeakProcessOpenDestFileFailText
                Case PeakFileErrorEnum.OpenAudioFileFail
                    Return My.Resources.MultimediaStringResources.PeakProcessOpenAudioFileFailedText
                Case Else
                    Return My.Resources.MultimediaStringResources.PeakProcessUnknownProblemText & CInt(_LastErrorCode)
            End Select
        End Get
    End Property


    ''' <summary>
    ''' True from the start of a scan or realtime session until it ends; every early return in
    ''' ScanAudioFile resets it.
    ''' </summary>
    Private _Scanning As Boolean
    Public Property Scanning As Boolean
        Get
            Return _Scanning
        End Get
        Set(value As Boolean)
            If Not _Scanning.Equals(value) Then
                _Scanning = value
                NotifyPropertyChanged("Scanning")
            End If
        End Set
    End Property


    Private _CurrentHeader As PeakFileHeaderStructure

    ''' <summary>
    ''' Copies the file header into the public snapshot. AudioNumberSamples goes through ToRange
    ''' with Int32 bounds because the stored Double is wider than an Integer.
    ''' </summary>
    Private Sub UpdateCurrentHeader(header As PeakFileHeaderFileStruct)
        _CurrentHeader = New PeakFileHeaderStructure

        With _CurrentHeader
            .AudioChannels = header.AudioChannels
            .AudioFileSize = header.AudioFileSize
            .AudioLastModifiedUtc = header.AudioLastModifiedUtc
            .AudioNumberSamples = ToRange(header.AudioNumberSamples, System.Int32.MinValue, System.Int32.MaxValue)
            .AudioSampleRate = header.AudioSampleRate
            .HeaderVersion = header.HeaderVersion
            .MaxLeftLevel = header.MaxLeftLevel
            .MaxRightLevel = header.MaxRightLevel
            .NumberPeakSamples = header.NumberPeakSamples
            .SamplingInterval = header.SamplingInterval
        End With
    End Sub

    Public ReadOnly Property CurrentHeader As PeakFileHeaderStructure
        Get
            Return _CurrentHeader
        End Get
    End Property

    Private _ProgressDescription As String
    Public Property ProgressDescription As String
        Get
            Return _ProgressDescription
        End Get
        Set(value As String)
            ' A current value of Nothing always takes the new value and raises the event, since
            ' Equals cannot be called on Nothing.
            If _ProgressDescription Is Nothing OrElse Not _ProgressDescription.Equals(value) Then
                _ProgressDescription = value

                NotifyPropertyChanged("ProgressDescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the peak file for one audio file and then loads it. When no peak name is given, it
    ''' derives one and returns it through the ByRef argument, then makes sure the folder exists. If
    ''' an existing file still validates and forceScan is False, it returns Ok at once. Otherwise it
    ''' decodes the whole audio into a .ppk.tmp file, moves that into place and reads it back
    ''' through ReadPeakFile. Progress and cancellation go through progressInfo and iProgress.
    ''' </summary>
    Public Function ScanAudioFile(audioFilename As String, Optional ByRef peakFilename As String = "", Optional forceScan As Boolean = False, Optional iProgress As IProgress(Of ProgressReason) = Nothing) As PeakFileErrorEnum
        ___BRDebug.EnterMethod2(DebugMode.Verbose, $"audioFilename '{audioFilename}', peakFileName '{peakFilename}', forceScan {forceScan.ToString}")
        Me.Scanning = True
        Dim progressInfo As New ProgressClass
        If GetFileLength(audioFilename) <= 0 Then
            _LastErrorCode = PeakFileErrorEnum.InvalidAudioFile
            Me.Scanning = False
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "audiofile missing/empty", "ScanAudioFile")
            Return _LastErrorCode
        End If

        If peakFilename = "" Then
            peakFilename = GetPeakFilename(audioFilename)
            If peakFilename = "" Then
                _LastErrorCode = PeakFileErrorEnum.InvalidAudioFile
                Me.Scanning = False
                ___BRDebug.ExitMethod2(DebugMode.Verbose, "couldn't get a peakfile name", "ScanAudioFile")
                Return _LastErrorCode
            End If
        End If

        Try
            Directory.CreateDirectory(Path.GetDirectoryName(peakFilename))
        Catch ex As Exception
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            Me.Scanning = False
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "couldn't create Peakfiles directory", "ScanAudioFile")
            Return _LastErrorCode
        End Try

        ' Music\Peakfiles\song.ppk gets the working name Music\Peakfiles\song.ppk.tmp. A scan
        ' writes only to that name, and the final name appears only when CloseFileConnection moves
        ' it.
        Dim tempWriteFilename As String = Path.ChangeExtension(peakFilename, ".ppk.tmp")

        Dim newFileConnection As New PeakFileConnectionClass(audioFilename, peakFilename)
        newFileConnection.TempWriteFileName = tempWriteFilename

        ' Skipped when forceScan is True, so the peak file is rebuilt even if its header still
        ' matches the audio.
        If Not forceScan Then
            'Determine if peak file is valid
            If CheckPeakFileValidInternal(newFileConnection) Then
                _LastErrorCode = PeakFileErrorEnum.Ok
                Me.Scanning = False
                ___BRDebug.ExitMethod2(DebugMode.Verbose, "failed CheckPeakFileValid", "ScanAudioFile")
                Return _LastErrorCode
            End If
        End If

        'Read audio & create peak file
        If OpenAudioFileRead(newFileConnection) <> 0 Then
            _LastErrorCode = PeakFileErrorEnum.OpenAudioFileFail
            Me.Scanning = False
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "failed to OpenAudioFileRead", "ScanAudioFile")
            Return _LastErrorCode
        End If

        ' From here on a working file exists, so each failure path calls CloseFileConnection to
        ' dispose the reader and delete the partial file.
        If OpenPeakFileWrite(newFileConnection) <> 0 Then
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            CloseFileConnection(newFileConnection, False)
            Me.Scanning = False
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "failed to OpenPeakFileWrite", "ScanAudioFile")
            Return _LastErrorCode
        End If

        With newFileConnection
            Dim numChannels As Short = .Header.AudioChannels
            ' Counted in frames (per-channel samples), the same unit as totalAudioRead.
            Dim numAudioSamplesTotal As Long = .Header.AudioNumberSamples
            Dim totalAudioRead As Long

            Dim oldProgressPercent As Double

            Dim skipAudio As Boolean
            Dim audioToBeRead As Integer
            Dim arrReadSamples() As Short

            ___BRDebug.Append("Setting ScanStarted", DebugMode.Verbose, DebugIndent.None)
            progressInfo.SetStarted()

            If iProgress IsNot Nothing Then iProgress.Report(New ProgressReason(progressInfo, ProgressReason.ReasonEnum.StatusChanged))

            totalAudioRead = 0
            skipAudio = False
            ' Chunk size in interleaved samples, rounded up to the next multiple of
            ' SamplingInterval times channels so that records start at the same offset in each
            ' read. At 44100 Hz stereo with interval 500: 352800 \ 1000 = 352, plus 1 is 353,
            ' times 1000 gives 353000 samples, about 4 s. Mono gives 353000 samples as well, about
            ' 8 s.
            audioToBeRead = (.GetSamplesPerSecond() * 2 * 4 \ (.Header.SamplingInterval * numChannels) + 1) * .Header.SamplingInterval * numChannels
            'Must be a multiple of the sampling interval.

            Try
                Do While totalAudioRead < numAudioSamplesTotal
                    If progressInfo.Cancel Then Exit Do

                    ' Trims the last read to the frames that remain. Example with 441000 stereo
                    ' frames: after two full reads 353000 frames are done, and 353000 + 176500
                    ' exceeds 441000, so the request becomes 88000 * 2 = 176000 samples.
                    If (totalAudioRead + audioToBeRead \ numChannels) > numAudioSamplesTotal Then audioToBeRead = (numAudioSamplesTotal - totalAudioRead) * numChannels
                    If audioToBeRead <= 0 Then Exit Do
                    ' ArrayPool can hand back a longer array; only the first samplesRead entries
                    ' are meaningful.
                    arrReadSamples = ArrayPool(Of Short).Shared.Rent(audioToBeRead)
                    Dim samplesRead As ULong = .ReadSamples(audioToBeRead, arrReadSamples)

                    If samplesRead <= 0 Then Exit Do

                    Dim framesRead As Integer = samplesRead / numChannels
                    Dim lastSampleIndex As Decimal
                    Dim sampleInterval As Decimal

                    sampleInterval = .Header.SamplingInterval * numChannels
                    lastSampleIndex = samplesRead - numChannels
                    ' Steps one record (SamplingInterval frames) at a time and reads only the
                    ' first frame of each interval. Setting lastSampleIndex to samplesRead -
                    ' numChannels lets a partial last interval still produce a record: with 1200
                    ' stereo samples and a step of 1000, idx takes 0 and 1000.
                    For idx As Decimal = 0 To lastSampleIndex Step sampleInterval
                        ' Math.Abs of -32768 overflows a Short, so that value is mapped to 32767
                        ' first; each stored level is therefore in 0..32767.
                        Dim leftLevel As Short = If(arrReadSamples(idx) = Short.MinValue, Short.MaxValue, Math.Abs(arrReadSamples(idx)))
                        If leftLevel > .Header.MaxLeftLevel Then .Header.MaxLeftLevel = leftLevel
                        .FileBinaryWriter.Write(leftLevel)
                        If numChannels > 1 Then
                            Dim rightLevel As Short = If(arrReadSamples(idx + 1) = Short.MinValue, Short.MaxValue, Math.Abs(arrReadSamples(idx + 1)))
                            If rightLevel > .Header.MaxRightLevel Then .Header.MaxRightLevel = rightLevel
                            .FileBinaryWriter.Write(rightLevel)
                        End If
                        ' Counts records, not Short values: a stereo record writes two Shorts but
                        ' adds 1 here.
                        .Header.NumberPeakSamples = (.Header.NumberPeakSamples + 1)
                    Next

                    totalAudioRead += framesRead
                    ArrayPool(Of Short).Shared.Return(arrReadSamples)
                    arrReadSamples = Nothing

                    ' Percentage of frames processed. Progress is reported again only when
                    ' IsNumberNear with tolerance 0.5 rejects the new value against the last
                    ' reported one.
                    Dim newProgressPercent As Double = 100 * (totalAudioRead / numAudioSamplesTotal)
                    If Not IsNumberNear(newProgressPercent, oldProgressPercent, 0.5) Then
                        oldProgressPercent = newProgressPercent
                        progressInfo.CurrentActionProgress = newProgressPercent
                        If iProgress IsNot Nothing Then iProgress.Report(New ProgressReason(progressInfo, ProgressReason.ReasonEnum.ProgressUpdated))

                        If progressInfo.Cancel Then Exit Do
                    End If
                Loop

                ' A cancelled scan closes with keepPeakFile False, so the temp file is deleted and
                ' no peak file remains; otherwise the header is rewritten and the temp file is
                ' moved.
                If progressInfo.Cancel Then
                    _LastErrorCode = PeakFileErrorEnum.Cancelled
                Else
                    _LastErrorCode = PeakFileErrorEnum.Ok
                    progressInfo.CurrentActionProgress = 100
                    If iProgress IsNot Nothing Then iProgress.Report(New ProgressReason(progressInfo, ProgressReason.ReasonEnum.ProgressUpdated))
                End If
                CloseFileConnection(newFileConnection, Not progressInfo.Cancel)
            Catch ex As Exception
                ' Marks the failure so that the peak file is not read back below.
                skipAudio = True
                ___BRDebug.ReportError("creating the Peak file", ex, True)
                _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
                CloseFileConnection(newFileConnection, False)
            Finally
                ' Covers a buffer still rented when the loop exits early, for instance on a read
                ' that returns no samples, or when it throws; after a normal return the variable
                ' is Nothing.
                If Not arrReadSamples Is Nothing Then ArrayPool(Of Short).Shared.Return(arrReadSamples)
            End Try

            ' Reading the new file refreshes _PeakSamples and CurrentHeader for this instance.
            If Not progressInfo.Cancel And Not skipAudio Then
                ReadPeakFile(.PeakFileName)
            End If
            progressInfo.SetFinished()

            If iProgress IsNot Nothing Then iProgress.Report(New ProgressReason(progressInfo, ProgressReason.ReasonEnum.Completed))
        End With

        Me.Scanning = False
        ___BRDebug.ExitMethod2(DebugMode.Verbose, "result:" & _LastErrorCode.ToString, "ScanAudioFile")
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Loads the peak data for an audio file. If no valid peak file exists, it returns
    ''' InvalidPeakFile, or with autoCreate it runs a forced scan first; it then reads the file into
    ''' _PeakSamples and CurrentHeader.
    ''' </summary>
    Public Function ReadAudioPeakFile(audioFilename As String, autoCreate As Boolean) As PeakFileErrorEnum
        If GetFileLength(audioFilename) <= 0 Then
            _LastErrorCode = PeakFileErrorEnum.InvalidAudioFile
            Return _LastErrorCode
        End If

        Dim newFileConnection As New PeakFileConnectionClass(audioFilename, GetPeakFilename(audioFilename))
        With newFileConnection
            If Not CheckPeakFileValidInternal(newFileConnection) Then
                If Not autoCreate Then Return PeakFileErrorEnum.InvalidPeakFile

                ' forceScan is True because validity was just checked and failed. The scan itself
                ' reads the file back, and ReadPeakFileInternal below reads it once more.
                Dim result As PeakFileErrorEnum = ScanAudioFile(.AudioFileName, .PeakFileName, True)
                If result <> PeakFileErrorEnum.Ok Then
                    _LastErrorCode = result
                    Return result
                End If
            End If
        End With

        _LastErrorCode = ReadPeakFileInternal(newFileConnection)

        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Loads any peak file by name alone; nothing is compared against audio here.
    ''' </summary>
    Public Function ReadPeakFile(peakFilename As String) As PeakFileErrorEnum
        Dim newFileConnection As New PeakFileConnectionClass("", peakFilename)
        Dim readPeakFileInternalResult As PeakFileErrorEnum = ReadPeakFileInternal(newFileConnection)

        If readPeakFileInternalResult = PeakFileErrorEnum.Ok Then
            Return PeakFileErrorEnum.Ok
        Else
            Return readPeakFileInternalResult
        End If
    End Function

    ''' <summary>
    ''' Opens the file, reads the header, then takes every remaining byte as interleaved Short
    ''' records. A failed open is reported as OpenDestFileFail.
    ''' </summary>
    Private Function ReadPeakFileInternal(fileConnection As PeakFileConnectionClass) As PeakFileErrorEnum
        If fileConnection Is Nothing Then Return PeakFileErrorEnum.InvalidPeakFile

        If OpenPeakFileRead(fileConnection) <> 0 Then
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            CloseFileConnection(fileConnection, False)
            Return _LastErrorCode
        End If

        'Refresh the pack
        With fileConnection
            If Not .FileBinaryReader Is Nothing Then
                Dim numberOfBytes As Long = .FileBinaryReader.BaseStream.Length - .FileBinaryReader.BaseStream.Position
                Dim audioSubSet As Byte() = .FileBinaryReader.ReadBytes(numberOfBytes)

                ' 4000 bytes after the header become 2000 Shorts, that is 1000 stereo or 2000 mono
                ' records; an empty body yields an empty array.
                ReDim _PeakSamples(0 To (audioSubSet.Length / 2) - 1)
                Buffer.BlockCopy(audioSubSet, 0, _PeakSamples, 0, audioSubSet.Count)
            End If

            UpdateCurrentHeader(.Header)

        End With

        ' This connection has no writer and no temp name, so keeping the file only disposes the
        ' reader.
        CloseFileConnection(fileConnection, True)
        _LastErrorCode = PeakFileErrorEnum.Ok
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Integer division truncates: with interval 500, audio sample 1234 maps to peak record 2.
    ''' Returns 0 while no header with a positive interval is loaded.
    ''' </summary>
    Public Function ConvertAudioSampleIndexToPeakSampleIndex(audioSampleIndex As Long) As Long
        With Me._CurrentHeader
            If .SamplingInterval <= 0 Then Return 0
            Return (audioSampleIndex \ .SamplingInterval)
        End With
    End Function

    ''' <summary>
    ''' Inverse of the above up to the truncation: record 2 maps back to audio sample 1000, not
    ''' 1234.
    ''' </summary>
    Public Function ConvertPeakSampleIndexToAudioSampleIndex(peakSampleIndex As Long) As Long
        With Me._CurrentHeader
            If .SamplingInterval <= 0 Then Return 0
            Return (peakSampleIndex * .SamplingInterval)
        End With
    End Function

    ''' <summary>
    ''' Rounds down to an interval boundary, so 1234 becomes 1000 with interval 500.
    ''' </summary>
    Public Function RoundAudioSampleIndexToPeakIndexBoundary(audioSampleIndex As Long) As Long
        With Me._CurrentHeader
            If .SamplingInterval <= 0 Then Return 0
            Return (audioSampleIndex \ .SamplingInterval) * .SamplingInterval
        End With
    End Function

    ''' <summary>
    ''' Interleaved peak levels of the loaded or recording file; for stereo, index 2n is the left
    ''' and 2n+1 the right level of record n.
    ''' </summary>
    Dim _PeakSamples() As Short
    ''' <summary>
    ''' Copies the levels covering numberSamples audio frames from startSample into a new arrSamples
    ''' array: at least two records, cut off at the end of the data. Stereo with interval 500, start
    ''' 10000 and count 5000 gives record 20 (index 40) and 10 records (20 Shorts), so indices
    ''' 40..59. Returns False when no channel count is known or nothing is left to copy.
    ''' </summary>
    Public Function GetSamples(startSample As Long, numberSamples As Long, ByRef arrSamples() As Short) As Boolean
        With Me._CurrentHeader
            If .AudioChannels = 0 Then Return False

            Dim fromPeakSampleIdx As Long = ConvertAudioSampleIndexToPeakSampleIndex(startSample)
            fromPeakSampleIdx = fromPeakSampleIdx * .AudioChannels

            Dim numPeakSamples As Long = ConvertAudioSampleIndexToPeakSampleIndex(numberSamples)
            numPeakSamples = Max(numPeakSamples, 2)
            numPeakSamples = numPeakSamples * .AudioChannels
            If (fromPeakSampleIdx + numPeakSamples) > (_PeakSamples.Count) Then numPeakSamples = _PeakSamples.Count - fromPeakSampleIdx
            If numPeakSamples <= 0 Then Return False

            ReDim arrSamples(0 To (numPeakSamples - 1))
            Array.Copy(_PeakSamples, fromPeakSampleIdx, arrSamples, 0, numPeakSamples)
            Return True
        End With
    End Function


    ''' <summary>
    ''' The count carried here is the number of Short values in _PeakSamples, which is records times
    ''' channels.
    ''' </summary>
    Public Class RealtimePeakFileSamplesWrittenEventArgs
        Inherits EventArgs
        Public TotalNumberPeakSamples As Integer
        Public Sub New(totalNumberSamples As Integer)
            TotalNumberPeakSamples = totalNumberSamples
        End Sub
    End Class

    ''' <summary>
    ''' The defaults keep the file and clear its temporary attribute; the Boolean constructor sets
    ''' only DeletePeakFile.
    ''' </summary>
    Public Class CloseRealTimePeakFileParams
        Public ClearTemporaryAttribute As Boolean = True
        Public DeletePeakFile As Boolean = False
        Public Sub New()
        End Sub
        Public Sub New(deleteFile As Boolean)
            DeletePeakFile = deleteFile
        End Sub
    End Class

    Public Event RealtimePeakFileCreated(sender As PeakFile, e As EventArgs)
    Public Event RealtimePeakFileSamplesWritten(sender As PeakFile, e As RealtimePeakFileSamplesWrittenEventArgs)
    Public Event RealtimePeakFileClosed(sender As PeakFile, e As EventArgs)


    Public Function CreateRealtimePeakFile(audioFilename As String, audioFormat As AudioFormat) As PeakFileErrorEnum
        Return CreateRealtimePeakFile(audioFilename, audioFormat, "", "")
    End Function
    Public Function CreateRealtimePeakFile(audioFilename As String, audioFormat As AudioFormat, ByRef peakFilename As String) As PeakFileErrorEnum
        Return CreateRealtimePeakFile(audioFilename, audioFormat, peakFilename, "")
    End Function
    ''' <summary>
    ''' Starts a realtime session. It clears earlier peak data, derives blank peak and temp names,
    ''' fills the header from audioFormat and opens the temp file for writing. Scanning stays True
    ''' and the connection stays open until CloseRealTimePeakFile; audio arrives through
    ''' WriteRealtimePeakFile.
    ''' </summary>
    Public Function CreateRealtimePeakFile(audioFilename As String, audioFormat As AudioFormat, ByRef peakFilename As String, temporaryFilename As String) As PeakFileErrorEnum
        If String.IsNullOrWhiteSpace(audioFilename) Then Return PeakFileErrorEnum.InvalidAudioFile

        ' Starting with an empty array lets WriteRealtimePeakFile append with ReDim Preserve and
        ' lets GetSamples read while recording goes on.
        _PeakSamples = {}
        _RealTimeAudioCacheList = Nothing
        Me.Scanning = True

        'Determine peakfile Filename (if not given) + directory
        If String.IsNullOrWhiteSpace(peakFilename) Then peakFilename = GetPeakFilename(audioFilename)
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(peakFilename))
        Catch ex As Exception
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            Me.Scanning = False
            Return _LastErrorCode
        End Try


        'Determine temporary peakfile Filename (if not given) + ensure directory exists
        If String.IsNullOrWhiteSpace(temporaryFilename) Then temporaryFilename = Path.ChangeExtension(peakFilename, ".ppk.tmp")
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(temporaryFilename))
        Catch ex As Exception
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            Me.Scanning = False
            Return _LastErrorCode
        End Try


        Dim newFileConnection As New PeakFileConnectionClass(audioFilename, peakFilename)
        With newFileConnection
            .TempWriteFileName = temporaryFilename
            With .Header
                .AudioChannels = audioFormat.Channels
                .AudioSampleRate = audioFormat.SampleRate
                .SamplingInterval = DEFSAMPLEINTERVAL
                .HeaderVersion = PEAKFILEHDR_VERSION
            End With
        End With
        If OpenPeakFileWrite(newFileConnection) <> 0 Then
            _LastErrorCode = PeakFileErrorEnum.OpenDestFileFail
            CloseFileConnection(newFileConnection, False)

            Me.Scanning = False
            Return _LastErrorCode
        End If

        ' Storing the connection is what enables WriteRealtimePeakFile and CloseRealTimePeakFile.
        _RealtimeFileConnection = newFileConnection
        UpdateCurrentHeader(newFileConnection.Header)
        RaiseEvent RealtimePeakFileCreated(Me, New EventArgs())

        Return PeakFileErrorEnum.Ok
    End Function

    ''' <summary>
    ''' Keeps the interleaved samples that have not yet filled a whole interval between
    ''' WriteRealtimePeakFile calls.
    ''' </summary>
    Private _RealTimeAudioCacheList As List(Of Short)

    ''' <summary>
    ''' Appends interleaved PCM, writes one record for each full SamplingInterval frames, and keeps
    ''' the remainder cached for the next call. Returns False when no realtime file is open or the
    ''' array is empty.
    ''' </summary>
    Public Function WriteRealtimePeakFile(pcmArray() As Short) As Boolean
        If _RealtimeFileConnection Is Nothing Then Return False
        If pcmArray.GetUpperBound(0) < 0 Then Return False

        With _RealtimeFileConnection
            Dim samplingInterval As Integer = .Header.SamplingInterval
            Dim numChannels As Short = .Header.AudioChannels

            If _RealTimeAudioCacheList Is Nothing Then _RealTimeAudioCacheList = New List(Of Short)
            ' Counts frames, so 1000 stereo Shorts add 500.
            .Header.AudioNumberSamples += pcmArray.Length / numChannels
            _CurrentHeader.AudioNumberSamples = .Header.AudioNumberSamples
            _RealTimeAudioCacheList.AddRange(pcmArray)

            ' Compares a count of Shorts with an interval in frames. For stereo, a cache of 500 to
            ' 999 Shorts passes this test while holding under one interval; samplesToWrite is then
            ' 0, nothing is written, and the event still fires with the unchanged count.
            If _RealTimeAudioCacheList.Count < samplingInterval Then Return True
            Dim writtenPeakSamples As New List(Of Short)
            ' Number of complete intervals cached. Stereo with interval 500 and 2300 cached Shorts
            ' gives 1150 frames and 2 records; 2000 Shorts are consumed and 300 stay cached.
            Dim samplesToWrite As Integer = (_RealTimeAudioCacheList.Count / numChannels) \ samplingInterval

            For sampleIdx As Integer = 0 To samplesToWrite - 1
                Dim pcmIndex As Integer = sampleIdx * (samplingInterval * numChannels)
                Dim leftLevel As Short

                ' Widening to Integer before Math.Abs avoids the Short overflow on -32768; the
                ' result goes through ToRange with bounds 0 and 32767 before it is stored.
                leftLevel = ToRange(Math.Abs(CInt(_RealTimeAudioCacheList(pcmIndex))), 0, 32767)
                If leftLevel > .Header.MaxLeftLevel Then .Header.MaxLeftLevel = leftLevel
                .FileBinaryWriter.Write(leftLevel)
                writtenPeakSamples.Add(leftLevel)

                If numChannels > 1 Then
                    Dim rightLevel As Short
                    rightLevel = ToRange(Math.Abs(CInt(_RealTimeAudioCacheList(pcmIndex + 1))), 0, 32767)
                    If rightLevel > .Header.MaxRightLevel Then .Header.MaxRightLevel = rightLevel
                    .FileBinaryWriter.Write(rightLevel)
                    writtenPeakSamples.Add(rightLevel)
                End If
                .Header.NumberPeakSamples = (.Header.NumberPeakSamples + 1)
            Next

            ' Mirrors the running totals into the public snapshot so that CurrentHeader follows
            ' the recording as it grows.
            _CurrentHeader.NumberPeakSamples = .Header.NumberPeakSamples
            _CurrentHeader.MaxLeftLevel = .Header.MaxLeftLevel
            _CurrentHeader.MaxRightLevel = .Header.MaxRightLevel

            _RealTimeAudioCacheList.RemoveRange(0, samplesToWrite * (samplingInterval * numChannels))
            If _PeakSamples Is Nothing Then _PeakSamples = {}

            Dim origCount As Integer = _PeakSamples.Count
            Dim newCount As Integer = origCount + writtenPeakSamples.Count
            ReDim Preserve _PeakSamples(0 To newCount - 1)
            Array.Copy(writtenPeakSamples.ToArray, 0, _PeakSamples, origCount, writtenPeakSamples.Count)

            ' CreateRealtimePeakFile empties _PeakSamples, so the Short count divided by the
            ' channel count equals the records written in this session.
            _RealtimeFileConnection.Header.NumberPeakSamples = newCount \ numChannels

            RaiseEvent RealtimePeakFileSamplesWritten(Me, New RealtimePeakFileSamplesWrittenEventArgs(newCount))

            Return True
        End With
    End Function

    ''' <summary>
    ''' Ends the realtime session. Unless DeletePeakFile is set, the header is stamped with the
    ''' audio file's size and time so that CheckPeakFileValidInternal can later accept it, and
    ''' CloseFileConnection rewrites the header and moves the temp file into place. With
    ''' DeletePeakFile the working file is deleted and Cancelled is returned; when nothing is open,
    ''' Ok is returned.
    ''' </summary>
    Public Function CloseRealTimePeakFile(params As CloseRealTimePeakFileParams) As PeakFileErrorEnum
        If _RealtimeFileConnection Is Nothing Then Return PeakFileErrorEnum.Ok

        If params Is Nothing Then params = New CloseRealTimePeakFileParams

        ' Set before closing so that any failure code written by CloseFileConnection replaces it
        ' and is what gets returned.
        If params.DeletePeakFile Then
            _LastErrorCode = PeakFileErrorEnum.Cancelled
        Else
            _LastErrorCode = PeakFileErrorEnum.Ok
        End If
        With _RealtimeFileConnection
            If Not params.DeletePeakFile Then .Header.UpdateFromAudioFile(.AudioFileName) 'Update the rudimentary info such as filesize, LastModified & Created 
        End With

        CloseFileConnection(_RealtimeFileConnection, Not params.DeletePeakFile)
        If params.ClearTemporaryAttribute Then ClearTemporaryFileAttribute(_RealtimeFileConnection.PeakFileName)
        ' The snapshot keeps the final counts after closing, and _PeakSamples keeps the recorded
        ' levels.
        UpdateCurrentHeader(_RealtimeFileConnection.Header)
        _RealtimeFileConnection = Nothing

        RaiseEvent RealtimePeakFileClosed(Me, New EventArgs)
        Me.Scanning = False
        Return _LastErrorCode
    End Function

    ''' <summary>
    ''' Rewrites only the header of an existing peak file so that it matches the audio's current
    ''' size and write time, leaving the peak records untouched; the file must be at least the
    ''' 256-byte header size.
    ''' </summary>
    Public Shared Function UpdatePeakFileHeader(audioFilename As String, Optional peakFilename As String = "") As PeakFileErrorEnum
        If String.IsNullOrWhiteSpace(audioFilename) Then Return PeakFileErrorEnum.InvalidAudioFile
        If peakFilename = "" Then peakFilename = GetPeakFilename(audioFilename)
        If audioFilename = "" Then Return PeakFileErrorEnum.InvalidAudioFile
        If peakFilename = "" Then Return PeakFileErrorEnum.InvalidPeakFile

        Dim tyHdr As New PeakFileHeaderFileStruct
        tyHdr.Initialize()
        If GetFileLength(peakFilename) < Marshal.SizeOf(tyHdr) Then Return PeakFileErrorEnum.InvalidPeakFile

        Dim result As PeakFileErrorEnum

        Try
            Using peakFileStream As FileStream = File.Open(peakFilename, FileMode.Open, FileAccess.ReadWrite)
                Dim bytesArray(0 To 255) As Byte
                peakFileStream.Read(bytesArray, 0, bytesArray.Length)
                tyHdr = StructTools.RawDeserialize(Of PeakFileHeaderFileStruct)(bytesArray, 0)

                result = tyHdr.UpdateFromAudioFile(audioFilename)
                If result = PeakFileErrorEnum.Ok Then
                    peakFileStream.Seek(0, SeekOrigin.Begin)
                    Dim tempArray As Byte() = StructTools.RawSerialize(tyHdr)
                    peakFileStream.Write(tempArray, 0, tempArray.Length)
                End If

                peakFileStream.Flush()
                peakFileStream.Close()
            End Using
        Catch ex As Exception
            Return PeakFileErrorEnum.OpenDestFileFail
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Peak files live in a Peakfiles subfolder next to the audio with the extension .ppk, so
    ''' Music\song.mp3 gives Music\Peakfiles\song.ppk and audio names differing only in extension
    ''' map to one peak file. Blank input, or a path that Path throws on, yields an empty string.
    ''' </summary>
    Public Shared Function GetPeakFilename(audiofilename As String) As String
        If String.IsNullOrWhiteSpace(audiofilename) Then
            Return ""
        Else
            Try
                Return Path.Combine(Path.GetDirectoryName(audiofilename),
                                                          "Peakfiles",
                                                          Path.GetFileNameWithoutExtension(audiofilename) & ".ppk")
            Catch ex As Exception
                Return ""
            End Try
        End If
    End Function

    ''' <summary>
    ''' Derives the peak name when none is given and returns it through the ByRef argument.
    ''' </summary>
    Public Shared Function CheckPeakFileValid(audioFilename As String, Optional ByRef peakFilename As String = "") As Boolean
        If peakFilename = "" Then
            peakFilename = GetPeakFilename(audioFilename)
            If peakFilename = "" Then Return False
        End If

        Dim newFileConnection As New PeakFileConnectionClass(audioFilename, peakFilename)
        Return CheckPeakFileValidInternal(newFileConnection)
    End Function

    ''' <summary>
    ''' The file passes when both names are set, the audio and peak files have a positive length,
    ''' and the header reads. Its version must also be no lower than PEAKFILEHDR_VERSION and its
    ''' stored size must equal the audio size. Last, either the stored audio write time is within 5
    ''' s of the real one, or the real one is within MODIFIED_THRESHOLD_SECS of LastUpdatedUtc.
    ''' </summary>
    Private Shared Function CheckPeakFileValidInternal(ByRef fileConnection As PeakFileConnectionClass) As Boolean
        If fileConnection Is Nothing Then Return False

        With fileConnection
            If .AudioFileName = "" Or .PeakFileName = "" Then Return False
            Dim audioFilesize As Long = ToRange(GetFileLength(.AudioFileName), 0, 2147483646)
            If audioFilesize <= 0 Then Return False

            Dim audioLastModifiedUTC As Date = File.GetLastWriteTimeUtc(.AudioFileName)

            If GetFileLength(.PeakFileName) <= 0 Then Return False

            Dim peakFile As New PeakFileHeaderFileStruct
            peakFile.Initialize()

            Try
                ' FileShare.ReadWrite lets the header be read while another handle still has the
                ' file open for writing.
                Using fileStream As FileStream = File.Open(.PeakFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim bytesArray(0 To 255) As Byte
                    fileStream.Read(bytesArray, 0, bytesArray.Length)
                    peakFile = StructTools.RawDeserialize(Of PeakFileHeaderFileStruct)(bytesArray, 0)

                    fileStream.Close()
                End Using
            Catch ex As Exception
                Return False
            End Try

            'Check if the peakfile version is older than the current peakfile version
            If peakFile.HeaderVersion < PEAKFILEHDR_VERSION Then Return False
            If peakFile.AudioFileSize <> audioFilesize Then Return False

            ' An audio write 10 s after the stored time fails this test, but if the header was
            ' stamped 15 s after that write, the 30 s threshold below still accepts the file.
            If Math.Abs((audioLastModifiedUTC - peakFile.AudioLastModifiedUtc).TotalSeconds()) <= 5 Then Return True

            'Quasi-final test: if AudiolastwriteUTC minus LastUpdatedUTC < threshold, then assume is valid?
            If Math.Abs((audioLastModifiedUTC - peakFile.LastUpdatedUtc).TotalSeconds()) <= MODIFIED_THRESHOLD_SECS Then Return True

            Return False
        End With
    End Function

End Class

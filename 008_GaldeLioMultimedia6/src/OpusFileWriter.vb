' Encodes audio to an Ogg Opus file with Concentus in one of two ways. As a write-only Stream, it
' is created with a file name, set up by Initialise, fed 16-bit PCM through Write, finished by
' Flush and closed by Dispose; Initialise must run before Write. CreateOpusFile instead pulls
' float samples from an ISampleProvider until it runs dry and finishes the file in one call. Both
' paths configure the encoder from OpusEncoderParams in the same way.
Imports System.IO
Imports Concentus.Enums
Imports Concentus.Oggfile
Imports NAudio.Wave

Public Class OpusFileWriter
    Inherits Stream

    Public Sub New(file As String)
        Me._filename = file
    End Sub

    ''' <summary>
    ''' Only the first call takes effect, so later calls keep the first encoder settings and file.
    ''' </summary>
    Public Sub Initialise(sampleRate As Integer, channels As Integer, params As OpusEncoderParams)
        If Not _isInitialised Then
            ' Without an Application set, the encoder is created for general audio.
            Dim enc = Concentus.OpusCodecFactory.CreateEncoder(sampleRate, channels, If(params.Application, OpusApplication.OPUS_APPLICATION_AUDIO), Nothing)
            ' Kbps becomes bits per second, so 96 becomes 96000. Bandwidth, Complexity and
            ' ForceMode stay at the encoder defaults when left as Nothing.
            enc.Bitrate = params.Kbps * 1000
            If params.Bandwidth IsNot Nothing Then
                enc.Bandwidth = params.Bandwidth.Value
            End If
            If params.Complexity IsNot Nothing Then
                enc.Complexity = params.Complexity.Value
            End If
            If params.ForceMode IsNot Nothing Then
                enc.ForceMode = params.ForceMode.Value
            End If

            Me._destinationStream = New FileStream(_filename, FileMode.Create, FileAccess.Write, FileShare.None)
            _opusStream = New OpusOggWriteStream(enc, _destinationStream, Nothing, 0, 5, False)
            _isInitialised = True
        End If

    End Sub

    Public ReadOnly Property IsInitialised As Boolean
        Get
            Return _isInitialised
        End Get
    End Property

    Public Shared Sub CreateOpusFile(filename As String,
                                     sourceProvider As ISampleProvider,
                                     sampleRate As Integer,
                                     channels As Integer, params As OpusEncoderParams)
        If String.IsNullOrWhiteSpace(filename) Then Throw New ArgumentNullException(NameOf(filename))
        If sourceProvider Is Nothing Then Throw New ArgumentNullException(NameOf(sourceProvider))

        Dim opusEnc = Concentus.OpusCodecFactory.CreateEncoder(sampleRate, channels, If(params.Application, OpusApplication.OPUS_APPLICATION_AUDIO), Nothing)

        opusEnc.Bitrate = params.Kbps * 1000

        If params.Bandwidth IsNot Nothing Then
            opusEnc.Bandwidth = params.Bandwidth.Value
        End If

        If params.Complexity IsNot Nothing Then
            opusEnc.Complexity = params.Complexity.Value
        End If

        If params.ForceMode IsNot Nothing Then
            opusEnc.ForceMode = params.ForceMode.Value
        End If

        Using fs = New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.None)

            Dim oggOut = New OpusOggWriteStream(opusEnc, fs, Nothing, 0, 5, False)
            Dim read As Integer
            ' The buffer holds sampleRate * channels * 4 floats, for example 384000 for 48 kHz
            ' stereo. Each pass writes only the count that Read returned.
            Dim buff(0 To sampleRate * channels * 4 - 1) As Single

            Do
                read = sourceProvider.Read(buff, 0, buff.Length)
                If read = 0 Then
                    Exit Do
                End If

                oggOut.WriteSamples(buff, 0, read)
            Loop

            ' Runs before the Using block closes fs, so anything the writer emits on finishing
            ' still reaches the file.
            oggOut.Finish()
        End Using
    End Sub

    Private _destinationStream As Stream
    Private _opusStream As OpusOggWriteStream
    Private _filename As String
    Private _isInitialised As Boolean


    ' To detect redundant calls
    Private disposedValue As Boolean
    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Length and Position report the encoded file's size and position, not the PCM input. They
    ''' need Initialise to have run first.
    ''' </summary>
    Public Overrides ReadOnly Property Length As Long
        Get
            Return _destinationStream.Length
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Return _destinationStream.Position
        End Get
        Set(value As Long)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' Flush finishes the Ogg stream rather than only pushing out pending data, so it belongs after
    ''' the last Write.
    ''' </summary>
    Public Overrides Sub Flush()
        _opusStream?.Finish()
        _destinationStream?.Flush()
    End Sub

    Public Overrides Sub SetLength(value As Long)
        Throw New NotImplementedException()
    End Sub

    Public Overrides Sub Write(buffer() As Byte,
                               offset As Integer,
                               count As Integer)
        ' Each pair of bytes becomes one Int16 in the machine's byte order, so 4096 bytes give
        ' 2048 samples; count is taken to be even.
        Dim shorts(0 To (count / 2) - 1) As Int16

        System.Buffer.BlockCopy(buffer, offset, shorts, 0, count)
        _opusStream.WriteSamples(shorts, 0, shorts.Length)

    End Sub

    Public Overrides Function [Seek](offset As Long,
                                     origin As SeekOrigin) As Long
        Throw New NotImplementedException()
    End Function

    Public Overrides Function Read(buffer() As Byte,
                                   offset As Integer,
                                   count As Integer) As Integer
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Dispose closes the file but never calls Finish; only Flush does that.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' TryCast disposes the Opus stream only if its type implements IDisposable.
                TryCast(_opusStream, IDisposable)?.Dispose()
                _opusStream = Nothing

                _destinationStream?.Dispose()
                _destinationStream = Nothing
                _isInitialised = False
            End If
            Me.disposedValue = True
        End If
    End Sub

    ''' <summary>
    ''' Settings shared by Initialise and CreateOpusFile. Kbps is always used, while the Nullable
    ''' fields are optional.
    ''' </summary>
    Public Class OpusEncoderParams
        Public Kbps As Integer
        Public Bandwidth As OpusBandwidth?
        Public Complexity As Integer?
        Public Application As OpusApplication?
        Public ForceMode As OpusMode?

        Public Sub New()
        End Sub
    End Class
End Class

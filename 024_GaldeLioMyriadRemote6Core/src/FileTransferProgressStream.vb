''' <summary>
''' Provides a stream to download or upload a file from/to the server
''' </summary>
Public Class FileTransferProgressStream
    Inherits System.IO.Stream
    Implements IDisposable

#Region " Events "

    ''' <summary>
    ''' Occurs when the read progress changes
    ''' </summary>
    Public Event ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)

#End Region

    ''' <summary>
    ''' The underlying file is owned by this stream and released in Dispose.
    ''' </summary>
    Private _FileStream As System.IO.FileStream

    Private _Length As Int64
    Private _BytesRead As Int64

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="sourceFile">A fully-qualified path to a local file</param>
    Public Sub New(sourceFile As String)
        ' FileMode.Open throws if the file does not exist. With read access and no share mode
        ' given, other readers are allowed while this stream is open.
        _FileStream = New IO.FileStream(sourceFile, IO.FileMode.Open, IO.FileAccess.Read)
        ' The length is cached so that Length and the progress calculation never query the file
        ' again. The file is expected to keep its size during the transfer.
        _Length = _FileStream.Length
    End Sub

#Region " Properties "

    ''' <summary>
    ''' When overridden in a derived class, gets a value indicating whether the current stream
    ''' supports reading; true because this stream supports read
    ''' </summary>
    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' When overridden in a derived class, gets a value indicating whether the current stream
    ''' supports seeking; false because this stream does not support seek
    ''' </summary>
    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            ' Consumers must read sequentially from the start, because Position, Seek and
            ' SetLength all throw.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' When overridden in a derived class, gets a value indicating whether the current stream
    ''' supports writing; false because this stream does not support write
    ''' </summary>
    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' When overridden in a derived class, gets the length in bytes of the stream
    ''' </summary>
    Public Overrides ReadOnly Property Length As Long
        Get
            Return _Length
        End Get
    End Property

    ''' <summary>
    ''' When overridden in a derived class, gets or sets the position within the current stream
    ''' Not implemented, Getting or Setting will throw a <see cref="NotImplementedException">NotImplementedException</see>
    ''' <seealso cref="Seek(Long, SeekOrigin)">Seek method</seealso>
    ''' </summary>
    Public Overrides Property Position As Long
        Get
            Throw New NotImplementedException
        End Get
        Set(value As Long)
            Throw New NotImplementedException
        End Set
    End Property

#End Region

    ''' <summary>
    ''' When overridden in a derived class, clears all buffers for this stream and causes any
    ''' buffered data to be written to the underlying device
    ''' </summary>
    Public Overrides Sub Flush()
    End Sub

    ''' <summary>
    ''' When overridden in a derived class, sets the length of the current stream
    ''' Not implemented, will throw a <see cref="NotImplementedException">NotImplementedException</see>
    ''' </summary>
    ''' <param name="value">The desired length of the current stream in bytes</param>
    Public Overrides Sub SetLength(value As Long)
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' When overridden in a derived class, writes a sequence of bytes to the current stream
    ''' and advances the current position within this stream by the number of bytes written
    ''' Not implemented, will throw a <see cref="NotImplementedException">NotImplementedException</see>
    ''' </summary>
    ''' <param name="buffer">An array of bytes. This method copies <paramref name="count">count</paramref>
    ''' bytes from <paramref name="buffer">buffer</paramref> to the current stream</param>
    ''' <param name="offset">The zero-based byte offset in <paramref name="buffer">buffer</paramref>
    ''' at which to begin copying bytes to the current stream</param>
    ''' <param name="count">The number of bytes to be written to the current stream</param>
    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        Throw New NotImplementedException
    End Sub

    ''' <summary>
    ''' When overridden in a derived class, sets the position within the current stream
    ''' Not implemented, will throw a <see cref="NotImplementedException">NotImplementedException</see>
    ''' </summary>
    ''' <param name="offset">A byte offset relative to the <paramref name="origin">origin</paramref>
    ''' parameter</param>
    ''' <param name="origin">A value of type <see cref="SeekOrigin">SeekOrigin</see> indicating
    ''' the reference point used to obtain the new position</param>
    ''' <returns>The new position within the current stream</returns>
    Public Overrides Function Seek(offset As Long, origin As IO.SeekOrigin) As Long
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' When overridden in a derived class, reads a sequence of bytes from the current stream
    ''' and advances the position within the stream by the number of bytes read
    ''' </summary>
    ''' <param name="buffer">An array of bytes. When this method returns, the <paramref name="buffer">buffer</paramref>
    ''' contains the specified byte array with the values between <paramref name="offset">offset</paramref>
    ''' and (<paramref name="offset">offset</paramref> + <paramref name="count">count</paramref> - 1) replaced
    ''' by the bytes read from the current source</param>
    ''' <param name="offset">The zero-based byte offset in <paramref name="buffer">buffer</paramref>
    ''' at which to begin storing the data read from the current stream</param>
    ''' <param name="count">The maximum number of bytes to be read from the current stream</param>
    ''' <returns>The total number of bytes read into the buffer. This can be less than the number
    ''' of bytes requested if that many bytes are not currently available, or zero (0) if the end
    ''' of the stream has been reached</returns>
    ''' <exception cref="ArgumentException">The sum of <paramref name="offset">offset</paramref>
    ''' and <paramref name="count">count</paramref> is larger than the buffer length</exception>
    ''' <exception cref="ArgumentNullException">buffer is null</exception>
    ''' <exception cref="ArgumentOutOfRangeException">offset or count is negative</exception>
    ''' <exception cref="IO.IOException">An I/O error occurs</exception>
    ''' <exception cref="NotSupportedException">The stream does not support reading</exception>
    ''' <exception cref="ObjectDisposedException">Methods were called after the stream was closed</exception>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Dim BytesRead As Integer = _FileStream.Read(buffer, offset, count)
        ' This running total is never reset. It counts every byte returned since construction.
        _BytesRead += BytesRead

        ' The check skips the event at end of stream, when zero bytes are read. It also avoids
        ' dividing by zero, so an empty file never reports progress.
        If BytesRead > 0 AndAlso Me.Length > 0 Then
            ' The percentage is computed with floating-point division, and CInt rounds to the
            ' nearest even number. For example, 2,500 of 10,000 bytes gives 25, and 125 of 1,000
            ' bytes gives 12.5, which becomes 12.
            RaiseEvent ProgressChanged(Me, New System.ComponentModel.ProgressChangedEventArgs(CInt((_BytesRead / Me.Length) * 100), Nothing))
        End If

        Return BytesRead
    End Function

#Region " IDisposable "

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' This guard keeps a repeat call from disposing the file handle again.
        If Not Me.disposedValue Then
            If disposing Then
                If _FileStream IsNot Nothing Then _FileStream.Dispose()
            End If
        End If
        Me.disposedValue = True
        ' The base Dispose runs on every call, including repeats, and only after the file handle
        ' is released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Both this method and the inherited Close end in Dispose(True). The disposedValue flag keeps
    ''' the file from being released twice.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class

Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Passes every Stream call to the wrapped stream and raises percentage progress events for reads
''' and writes.
''' </summary>
Public Class ReadWriteProgressStream
  Inherits Stream

  Public Event ReadProgress(sender As Object, args As ProgressChangedEventArgs)
  Public Event WriteProgress(sender As Object, args As ProgressChangedEventArgs)
  Public Event Disposed(sender As Object, args As EventArgs)

  Private _baseStream As Stream
  Private _hasLength As Boolean
  Private _readPosition As Long
  Private _writePosition As Long
    Private _writeLength As ULong
    Private _forWriting As Boolean

  Public Sub New(baseStream As Stream)

    MyBase.New()
    _baseStream = baseStream
    ' Test if we have a Length                    
    Try
      ' Length throws on streams that cannot seek. Progress events are enabled only if this probe
      ' succeeds.
      Dim length As Long = _baseStream.Length
      '' Yes we have                                 
      _hasLength = True
    Catch ex As Exception
    End Try 'Pokemon handling for the exception that might be thrown

  End Sub

    ''' <summary>
    ''' In this constructor _hasLength is True when writing, or when reading and the probe finds a
    ''' Length.
    ''' </summary>
    Public Sub New(baseStream As Stream, forWriting As Boolean, sourceLength As Integer)

        MyBase.New()
        _baseStream = baseStream
        _forWriting = forWriting

        If forWriting Then
            ' Write progress is measured against the caller's sourceLength, not the base stream's
            ' Length.
            _writeLength = sourceLength
            _hasLength = True
        Else
            ' Test if we have a Length                    
            Try
                Dim length As Long = _baseStream.Length
                _hasLength = True
                '' Yes we have                                 
            Catch ex As Exception
            End Try 'Pokemon handling for the exception that might be thrown
        End If

    End Sub

  Public Overrides ReadOnly Property CanRead As Boolean
    Get
      Return _baseStream.CanRead
    End Get
  End Property
  Public Overrides ReadOnly Property CanSeek As Boolean
    Get
      Return _baseStream.CanSeek
    End Get
  End Property
  Public Overrides ReadOnly Property CanWrite As Boolean
    Get
      Return _baseStream.CanWrite
    End Get
  End Property
  ' This property (from Stream) must be implemented 
  Public Overrides ReadOnly Property Length As Long
    Get
      Return _baseStream.Length
    End Get
  End Property
  ' This property (from Stream) must be implemented 
  Public Overrides Property Position As Long
    Get
      Return _baseStream.Position
    End Get
    Set(value As Long)
      _baseStream.Position = value
      ' Moves the read counter along with the position, so later percentages count from the new
      ' place.
      _readPosition = _baseStream.Position
    End Set
  End Property
  ' This function (from Stream) must be implemented 
  Public Overrides Sub Flush()
    _baseStream.Flush()
  End Sub
  ' This function (from Stream) must be implemented 
  Public Overrides Sub SetLength(value As Long)
    _baseStream.SetLength(value)
    ' Shortening the stream below the counted read position clamps the counter to the new length.
    If _readPosition > value Then
      _readPosition = value
    End If
  End Sub
  ' This function (from Stream) must be implemented 
  Public Overrides Sub Write(buffer As Byte(), offset As Integer, count As Integer)

    _baseStream.Write(buffer, offset, count)
    _writePosition += count

    If _hasLength Then
      If count > 0 AndAlso _writeLength > 0 Then
            ' Percent is bytes written so far over the expected length, e.g. 512 of 2048 gives 25.
            RaiseEvent WriteProgress(Me, New ProgressChangedEventArgs(CInt(CDbl(_writePosition) / CDbl(_writeLength) * 100), Nothing))
        ElseIf _writePosition = _writeLength Then
            Dispose()
      End If
    End If
  End Sub
  ' This function (from Stream) must be implemented 
  Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
    Dim length As Long = _baseStream.Seek(offset, origin)
    _readPosition = length
    Return length
  End Function
  ' This function (from Stream) must be implemented 
  Public Overrides Function Read(buffer As Byte(), offset As Integer, count As Integer) As Integer

    Dim length As Integer = _baseStream.Read(buffer, offset, count)
    _readPosition += length

    If _hasLength Then
      If length > 0 Then
        ' Percent is bytes read so far over Length, e.g. 300 of 1200 gives 25.
        RaiseEvent ReadProgress(Me, New ProgressChangedEventArgs(CInt(CDbl(_readPosition) / CDbl(Me.Length) * 100), Nothing))
      ElseIf _readPosition = Me.Length Then
        Dispose()
      End If
    End If
    Return length
  End Function

  Public Overloads Sub Dispose()
    MyBase.Dispose()

    ' Raised on every call, after the base stream has been disposed.
    RaiseEvent Disposed(Me, EventArgs.Empty)
  End Sub

  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposing AndAlso _baseStream IsNot Nothing Then
      _baseStream.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Public Overrides Property ReadTimeout As Integer
    Get
      ' Always reports one day in milliseconds (86,400,000), independent of the base stream.
      Return CInt(TimeSpan.FromDays(1).TotalMilliseconds)
    End Get
    Set(value As Integer)

    End Set
  End Property

End Class

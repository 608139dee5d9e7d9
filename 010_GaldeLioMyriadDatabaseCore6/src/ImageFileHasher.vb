' Derives a content-based version 5 UUID for an image file and caches it in a side file whose
' last-write time mirrors the media item's modification time. The constructor opens the image
' file. The caller then sets MediaId, MediaItemLastModifiedDateTime, SourceFile and HashFile and
' calls GetFileHashAsync. With create set, WriteFileHashAsync shrinks the image when either side
' exceeds the limit, hashes those bytes through CreateUuidv5Async and writes the result. The open
' file stream and any resized MemoryStream are shared state that GetImageByteArray and the
' returned ImageDataStream read from, so both are only usable before Dispose.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Security.Cryptography
Imports GaldeLio.MyriadMediaEngineCore6
Public Class ImageFileHasher
    Implements IDisposable

    ''' <summary>
    ''' Only NameSpace_URL feeds the hash, where it is written before the image bytes.
    ''' </summary>
    Public Shared ReadOnly NameSpace_DNS As Guid = Guid.Parse("6ba7b810-9dad-11d1-80b4-00c04fd430c8")

    Public Shared ReadOnly NameSpace_URL As Guid = Guid.Parse("6ba7b811-9dad-11d1-80b4-00c04fd430c8")

    Public Shared ReadOnly NameSpace_OID As Guid = Guid.Parse("6ba7b812-9dad-11d1-80b4-00c04fd430c8")

    Public Shared ReadOnly NameSpace_X500 As Guid = Guid.Parse("6ba7b814-9dad-11d1-80b4-00c04fd430c8")

    Public Const HASH_EXT As String = ".imghash"
    Public Const MAX_IMG_SIZE As UShort = 1024

    Private _mediaImage As MediaImage
    Private _ImageFileStream As FileStream
    Private _ResizedImageStream As MemoryStream

    Private _maxWidthOrHeight As Integer

    ''' <summary>
    ''' Set once WriteFileHashAsync re-encodes a smaller copy, which makes GetImageByteArray return
    ''' that copy instead of the original file.
    ''' </summary>
    Private _didResize As Boolean

    Public Sub New(ByVal image As MediaImage, maxWidthOrHeight As Integer)
        _mediaImage = image
        ' Opening the file here means a missing or locked file fails at construction, and
        ' FileShare.Read lets other readers open it while this instance holds it.
        _ImageFileStream = New FileStream(_mediaImage.Location, FileMode.Open, FileAccess.Read, FileShare.Read)
        _maxWidthOrHeight = maxWidthOrHeight
    End Sub

    Public Property MediaId As Integer
    Public Property MediaItemLastModifiedDateTime As DateTime?
    Public Property SourceFile As String
    Public Property HashFile As String

    ''' <summary>
    ''' Rewinds whichever stream was hashed and copies all of it, so before WriteFileHashAsync runs,
    ''' or when no resize was needed, the result is the raw file content.
    ''' </summary>
    Public Function GetImageByteArray() As Byte()

        Dim sourceStream As Stream = If(_didResize, _ResizedImageStream, _ImageFileStream)

        sourceStream.Seek(0, SeekOrigin.Begin)
        Using BS As New MemoryStream(sourceStream.Length)
            sourceStream.CopyTo(BS)
            GetImageByteArray = BS.ToArray
        End Using

    End Function

    ''' <summary>
    ''' Reverses bytes 0 to 3 and swaps 4 with 5 and 6 with 7; the operation is its own inverse, so
    ''' applying it twice restores the array.
    ''' </summary>
    Private Sub SwapByteOrder(bytes As Byte())
        ' Microsoft's System.Guid class resolves to little endian byte order
        ' While RFC4122 dictates UUIDs should be interpreted as big endian
        ' Swap the order of bytes to allow proper interpretation as big endian
        Dim temp As Byte = bytes(0)
        bytes(0) = bytes(3)
        bytes(3) = temp

        temp = bytes(1)
        bytes(1) = bytes(2)
        bytes(2) = temp

        temp = bytes(4)
        bytes(4) = bytes(5)
        bytes(5) = temp

        temp = bytes(6)
        bytes(6) = bytes(7)
        bytes(7) = temp
    End Sub

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Releases both streams, including any ImageDataStream already handed out; repeated calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                _ResizedImageStream?.Dispose()
                _ImageFileStream?.Dispose()
            End If
            disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' ImageDataStream is only filled when the hash was freshly computed, not when the hash is read
    ''' back from disk.
    ''' </summary>
    Public Class FileHash

        Property HashFileLastWriteUtc As DateTime
        Property HashGuid As Guid
        Property ImageDataStream As Stream

        Public Sub New()

        End Sub

        Public Sub New(ByVal lastModifiedUtc As DateTime, ByVal hashGuid As Guid)
            Me.HashFileLastWriteUtc = lastModifiedUtc
            Me.HashGuid = hashGuid
        End Sub

    End Class

    ''' <summary>
    ''' Returns a cached Guid only when create is False, the hash file exists, its UTC last-write
    ''' time equals the media item's modification time and its text parses to a non-empty Guid.
    ''' Otherwise a stale hash file is deleted, ignoring delete failures, and Nothing comes back;
    ''' with create True the hash is always recomputed and rewritten.
    ''' </summary>
    Public Async Function GetFileHashAsync(create As Boolean) As Task(Of FileHash)
        If Me.MediaId <= 0 OrElse Not Me.MediaItemLastModifiedDateTime.HasValue Then
            Throw New ArgumentException(My.Resources.DatabaseResources.MediaitemMustHaveValidMediaidLastmodifieddatetimeText)
        End If

        If String.IsNullOrWhiteSpace(Me.SourceFile) Then
            Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.FiletohashMustBeValidPathText)
        End If

        If String.IsNullOrWhiteSpace(Me.HashFile) Then
            Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.HashfileMustBeValidPathText)
        End If

        'Try to read the hash file
        If Not create Then
            Dim hf As New FileInfo(Me.HashFile)
            If hf.Exists Then
                Dim result As Guid
                If hf.LastWriteTimeUtc = MediaItemLastModifiedDateTime.Value.ToUniversalTime AndAlso Guid.TryParse(IO.File.ReadAllText(Me.HashFile), result) AndAlso Not result.Equals(Guid.Empty) Then
                    Return New FileHash() With {.HashGuid = result, .HashFileLastWriteUtc = hf.LastWriteTimeUtc}
                End If
                Try
                    hf.Delete()
                Catch ex As Exception

                End Try
            End If
        End If

        If create Then
            Return Await Me.WriteFileHashAsync
        End If

        Return Nothing
    End Function

    Private Async Function WriteFileHashAsync() As Task(Of FileHash)
        Dim fh As FileHash = Nothing
        Dim streamToHash As Stream = Nothing

        ' Image.FromStream reads from the current position, so the stream must be rewound in case
        ' it was read before.
        _ImageFileStream.Seek(0, SeekOrigin.Begin)

        'Create a thumbnail
        Using IMG As Image = Image.FromStream(_ImageFileStream)

            If IMG.Width > _maxWidthOrHeight OrElse IMG.Height > _maxWidthOrHeight Then
                ' Scaling by the longer side makes that side land exactly on the limit: a
                ' 4000x3000 image with a limit of 1024 gives a scale of 0.256 and a 1024x768 copy.
                Dim scale As Double = If(IMG.Width > IMG.Height, _maxWidthOrHeight / IMG.Width, _maxWidthOrHeight / IMG.Height)

                Using newImage As Bitmap = New Bitmap(CInt(Math.Floor(IMG.Width * scale)), CInt(Math.Floor(IMG.Height * scale)))
                    Using g As Graphics = Graphics.FromImage(newImage)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.DrawImage(IMG, 0, 0, newImage.Width, newImage.Height)
                    End Using

                    _ResizedImageStream = New MemoryStream

                    Dim saveFormat As ImageFormat = Nothing

                    ' The re-encode format follows the file extension, case-insensitively, and
                    ' anything unrecognised, such as .gif, becomes PNG.
                    Select Case Path.GetExtension(_mediaImage.Location).ToLower
                        Case ".jpg", ".jpeg"
                            saveFormat = ImageFormat.Jpeg
                        Case ".png"
                            saveFormat = ImageFormat.Png
                        Case ".bmp"
                            saveFormat = ImageFormat.Bmp
                        Case Else
                            saveFormat = ImageFormat.Png
                    End Select

                    newImage.Save(_ResizedImageStream, saveFormat)
                    streamToHash = _ResizedImageStream
                    _didResize = True
                End Using
            Else
                ' Images within the limit are hashed from the original file bytes without
                ' re-encoding.
                streamToHash = _ImageFileStream
            End If

        End Using

        Dim hash As Guid = Await CreateUuidv5Async(streamToHash)
        fh = New FileHash(MediaItemLastModifiedDateTime.Value.ToUniversalTime, hash)

        'Write the hash out to disk
        IO.File.WriteAllText(Me.HashFile, hash.ToString)

        'Set the last write time of the hash file
        Dim hf As New FileInfo(Me.HashFile)
        ' Stamping the hash file with the media item's modified time is what lets GetFileHashAsync
        ' later spot a stale hash by comparing the two.
        hf.LastWriteTimeUtc = fh.HashFileLastWriteUtc

        streamToHash.Seek(0, SeekOrigin.Begin)

        ' The stream stays owned by this instance and is disposed with it, so callers must read it
        ' before Dispose.
        fh.ImageDataStream = streamToHash

        Return fh

    End Function

    Private Async Function CreateUuidv5Async(streamToHash As Stream) As Task(Of Guid)

        ' The namespace Guid goes first, in plain byte order, followed by the image bytes, and
        ' that whole sequence is hashed with SHA-1.
        Dim encodedName As Byte() = NameSpace_URL.ToByteArray
        SwapByteOrder(encodedName)

        streamToHash.Seek(0, SeekOrigin.Begin)

        Dim hash As Byte()
        Using hashStream As New MemoryStream(encodedName.Length + streamToHash.Length)

            Await hashStream.WriteAsync(encodedName, 0, encodedName.Length)
            Await streamToHash.CopyToAsync(hashStream)
            hashStream.Seek(0, SeekOrigin.Begin)

            Using hasher = New SHA1Managed()
                hash = hasher.ComputeHash(hashStream)
            End Using
        End Using

        ' Puts version 5 into the high nibble of byte 6 and the variant bits 10 into the top of
        ' byte 8. Because And binds tighter than Or, &HA7 becomes &H57 and &HF2 becomes &HB2.
        hash(6) = hash(6) And &HF Or &H50
        hash(8) = hash(8) And &H3F Or &H80

        ' Swapping back means the Guid constructor, which reads its first three fields in reverse
        ' byte order, yields a Guid whose text shows the first 16 hash bytes in order.
        SwapByteOrder(hash)

        Dim newGuid As Array = Array.CreateInstance(GetType(Byte), 16)
        Buffer.BlockCopy(hash, 0, newGuid, 0, 16)
        Return New Guid(newGuid)

    End Function

End Class

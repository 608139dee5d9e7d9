Imports System.IO
Imports GaldeLio.MyriadRemote6.Core
Imports Xunit

Public Class FileTransferTests
    Implements IDisposable

    Private ReadOnly _File As String = Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(_File) Then File.Delete(_File)
    End Sub

    <Fact>
    Public Sub FileChecksum_IsLowercaseSha256OfTheFile()
        File.WriteAllText(_File, "abc")
        Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", FileChecksum.Create(_File))
    End Sub

    <Fact>
    Public Sub FileChecksum_MissingFileThrows()
        Assert.Throws(Of FileNotFoundException)(Function() FileChecksum.Create(_File & ".missing"))
    End Sub

    <Fact>
    Public Sub UploadStream_ReportsProgressAsItIsRead()
        File.WriteAllBytes(_File, New Byte(9999) {})
        Dim percents As New List(Of Integer)
        Using upload As New StagingFileUpload(_File)
            Assert.Equal(10000L, upload.FileStreamLength)
            Dim stream = DirectCast(upload.FileStream, FileTransferProgressStream)
            AddHandler stream.ProgressChanged, Sub(sender, e) percents.Add(e.ProgressPercentage)
            Dim buffer(2499) As Byte
            While stream.Read(buffer, 0, buffer.Length) > 0
            End While
        End Using
        Assert.Equal({25, 50, 75, 100}, percents.ToArray())
    End Sub

    <Fact>
    Public Sub ProgressStream_EmptyFileReportsNothing_AndCannotSeekOrWrite()
        File.WriteAllBytes(_File, New Byte() {})
        Dim events As Integer = 0
        Using stream As New FileTransferProgressStream(_File)
            AddHandler stream.ProgressChanged, Sub(sender, e) events += 1
            Assert.Equal(0, stream.Read(New Byte(9) {}, 0, 10))
            Assert.False(stream.CanSeek)
            Assert.Throws(Of NotImplementedException)(Function() stream.Seek(0, SeekOrigin.Begin))
            Assert.Throws(Of NotImplementedException)(Sub() stream.Write(New Byte(0) {}, 0, 1))
        End Using
        Assert.Equal(0, events)
    End Sub

    <Fact>
    Public Sub Download_DisposesItsStreamOnceAndSaysSo()
        File.WriteAllText(_File, "data")
        Dim disposedCount As Integer = 0
        Dim stream As New FileTransferProgressStream(_File)
        Dim download As New MediaFileDownload With {.FileStream = stream}
        AddHandler download.Disposed, Sub(sender, e) disposedCount += 1
        download.Dispose()
        download.Dispose()
        Assert.Equal(1, disposedCount)
        Assert.Throws(Of ObjectDisposedException)(Function() stream.Read(New Byte(0) {}, 0, 1))
        ' Downloads come from the local cache: the file stays.
        Assert.True(File.Exists(_File))
    End Sub

End Class

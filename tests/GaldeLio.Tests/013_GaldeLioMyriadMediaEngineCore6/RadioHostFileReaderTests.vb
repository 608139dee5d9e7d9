Imports System.IO
Imports System.Text
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

<Collection("Common6 debug log")>
Public Class RadioHostFileReaderTests
    Implements IDisposable

    Private ReadOnly _File As String = Path.Combine(Path.GetTempPath(), "GaldeLioRadioHost" & Guid.NewGuid().ToString("N") & ".mp3")

    Public Sub New()
        InitDebugForTests()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(_File) Then File.Delete(_File)
    End Sub

    ''' <summary>
    ''' Audio bytes, then a 1024-byte trailer: HEAD, the overlay end (UInt16, 20ths of a second)
    ''' at +8, the extro (Int16) at +20, then the cue block after 128128.
    ''' </summary>
    Private Sub WriteFileWithTrailer(cueText As String)
        Dim trailer(1023) As Byte
        Dim head = 100
        Encoding.ASCII.GetBytes("HEAD").CopyTo(trailer, head)
        BitConverter.GetBytes(CUShort(1200)).CopyTo(trailer, head + 8)
        BitConverter.GetBytes(CShort(200)).CopyTo(trailer, head + 20)
        Encoding.ASCII.GetBytes(cueText & "TCH").CopyTo(trailer, head + 30)
        Using fs As New FileStream(_File, FileMode.Create)
            fs.Write(New Byte(2047) {}, 0, 2048)
            fs.Write(trailer, 0, trailer.Length)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsEndExtroAndCuePointsFromTheTrailer()
        WriteFileWithTrailer("128128002" & "xxxxxx0001041" & "xxxxxx0002201")
        Dim reader As New RadioHostFileReader()

        Assert.True(reader.ReadFromFile(_File))

        Assert.Equal(TimeSpan.FromSeconds(60), reader.Info.End)
        Assert.Equal(TimeSpan.FromSeconds(-10), reader.Info.ExtroOffset)
        Assert.Equal(2, reader.Info.CuePoints.Count)
        Assert.Equal(RadioHostFileReader.CuePoint.CuePointTypeEnum.TalkTimeStart, reader.Info.CuePoints(0).Type)
        Assert.Equal(TimeSpan.FromSeconds(2), reader.Info.CuePoints(0).CueTime)
        Assert.Equal(RadioHostFileReader.CuePoint.CuePointTypeEnum.TalkTimeEnd, reader.Info.CuePoints(1).Type)
        Assert.Equal(TimeSpan.FromSeconds(10), reader.Info.CuePoints(1).CueTime)
    End Sub

    <Fact>
    Public Sub FileWithoutMarkerIsRejectedAndShortFileThrows()
        File.WriteAllBytes(_File, New Byte(2047) {})
        Dim reader As New RadioHostFileReader()
        Assert.False(reader.ReadFromFile(_File))
        Assert.Null(reader.Info)

        File.WriteAllBytes(_File, New Byte(99) {})
        Assert.ThrowsAny(Of IOException)(Sub() reader.ReadFromFile(_File))
    End Sub

End Class

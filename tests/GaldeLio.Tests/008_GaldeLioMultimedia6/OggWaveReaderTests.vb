Imports System.IO
Imports System.Text
Imports GaldeLio.Multimedia6
Imports NAudio.Wave
Imports Xunit

Namespace Multimedia6
    Public Class OggWaveReaderTests
        Implements IDisposable

        Private ReadOnly _filename As String = Path.Combine(Path.GetTempPath(), "mm6-" & Guid.NewGuid.ToString("N") & ".ogg")

        Public Sub Dispose() Implements IDisposable.Dispose
            File.Delete(_filename)
        End Sub

        <Fact>
        Public Sub OggWaveReader_DecodesAnOggVorbisFileToFloats()
            ' 101 short blocks of 256 give 100 * 128 = 12800 samples: 1.6 s at 8 kHz.
            File.WriteAllBytes(_filename, SilentOggVorbis.Make(8000, 2, 101))

            Using reader As New OggWaveReader(_filename)
                Assert.Equal(WaveFormatEncoding.IeeeFloat, reader.WaveFormat.Encoding)
                Assert.Equal(8000, reader.WaveFormat.SampleRate)
                Assert.Equal(2, reader.WaveFormat.Channels)
                Assert.Equal(1.6, reader.TotalTime.TotalSeconds, 3)

                Dim buffer(4095) As Byte
                Dim total As Integer
                Do
                    Dim n = reader.Read(buffer, 0, buffer.Length)
                    If n = 0 Then Exit Do
                    Assert.All(buffer.Take(n), Sub(b) Assert.Equal(0, b))
                    total += n
                Loop
                Assert.Equal(12800 * 2 * 4, total)
            End Using
        End Sub

        ''' <summary>
        ''' Writes the smallest Ogg Vorbis stream: one codebook, floor 1, residue 0, one short-block
        ''' mode, and audio packets whose floors are all unused, so they decode to silence.
        ''' </summary>
        Private NotInheritable Class SilentOggVorbis
            Private ReadOnly _bytes As New List(Of Byte)
            Private _current, _bitCount As Integer

            Private Sub Bits(value As Long, count As Integer)
                For i = 0 To count - 1
                    If ((value >> i) And 1) = 1 Then _current = _current Or (1 << _bitCount)
                    _bitCount += 1
                    If _bitCount = 8 Then Flush()
                Next
            End Sub

            Private Sub Flush()
                _bytes.Add(CByte(_current))
                _current = 0 : _bitCount = 0
            End Sub

            Private Function Packet() As Byte()
                If _bitCount > 0 Then Flush()
                Dim result = _bytes.ToArray
                _bytes.Clear()
                Return result
            End Function

            Private Sub Header(type As Integer)
                Bits(type, 8)
                For Each c In Encoding.ASCII.GetBytes("vorbis")
                    Bits(c, 8)
                Next
            End Sub

            Public Shared Function Make(sampleRate As Integer, channels As Integer, audioPackets As Integer) As Byte()
                Dim w As New SilentOggVorbis
                w.Header(1)
                w.Bits(0, 32) : w.Bits(channels, 8) : w.Bits(sampleRate, 32)
                w.Bits(0, 32) : w.Bits(0, 32) : w.Bits(0, 32)
                w.Bits(8, 4) : w.Bits(11, 4) : w.Bits(1, 8)
                Dim identification = w.Packet()

                w.Header(3)
                w.Bits(4, 32)
                For Each c In Encoding.ASCII.GetBytes("test")
                    w.Bits(c, 8)
                Next
                w.Bits(0, 32) : w.Bits(1, 8)
                Dim comment = w.Packet()

                w.Header(5)
                w.Bits(0, 8)                                        ' one codebook
                w.Bits(&H564342, 24) : w.Bits(1, 16) : w.Bits(2, 24) ' dimension 1, two entries
                w.Bits(0, 1) : w.Bits(0, 1) : w.Bits(0, 5) : w.Bits(0, 5) : w.Bits(0, 4)
                w.Bits(0, 6) : w.Bits(0, 16)                        ' time domain
                w.Bits(0, 6) : w.Bits(1, 16)                        ' floor type 1
                w.Bits(0, 5) : w.Bits(0, 2) : w.Bits(8, 4)          ' no partitions, range 256
                w.Bits(0, 6) : w.Bits(0, 16)                        ' residue type 0
                w.Bits(0, 24) : w.Bits(0, 24) : w.Bits(0, 24) : w.Bits(0, 6) : w.Bits(0, 8)
                w.Bits(0, 3) : w.Bits(0, 1)
                w.Bits(0, 6) : w.Bits(0, 16) : w.Bits(0, 1) : w.Bits(0, 1) : w.Bits(0, 2)  ' mapping 0
                w.Bits(0, 8) : w.Bits(0, 8) : w.Bits(0, 8)
                w.Bits(0, 6) : w.Bits(0, 1) : w.Bits(0, 16) : w.Bits(0, 16) : w.Bits(0, 8) ' short-block mode
                w.Bits(1, 1)
                Dim setup = w.Packet()

                Dim audio As New List(Of Byte())
                For p = 1 To audioPackets
                    w.Bits(0, 1)                                    ' audio packet, mode 0
                    For c = 1 To channels
                        w.Bits(0, 1)                                ' floor unused
                    Next
                    audio.Add(w.Packet())
                Next

                Dim serial = 1234
                Dim stream As New MemoryStream
                WritePage(stream, {identification}, 2, 0, serial, 0)
                WritePage(stream, {comment, setup}, 0, 0, serial, 1)
                WritePage(stream, audio, 4, (audioPackets - 1) * 128, serial, 2)
                Return stream.ToArray
            End Function

            Private Shared Sub WritePage(stream As Stream, packets As IEnumerable(Of Byte()), flags As Byte, granule As Long, serial As Integer, sequence As Integer)
                Dim segments As New List(Of Byte)
                Dim data As New List(Of Byte)
                For Each p In packets
                    Dim left = p.Length
                    Do While left >= 255
                        segments.Add(255) : left -= 255
                    Loop
                    segments.Add(CByte(left))
                    data.AddRange(p)
                Next
                Dim page As New List(Of Byte)
                page.AddRange(Encoding.ASCII.GetBytes("OggS"))
                page.Add(0) : page.Add(flags)
                page.AddRange(BitConverter.GetBytes(granule))
                page.AddRange(BitConverter.GetBytes(serial))
                page.AddRange(BitConverter.GetBytes(sequence))
                page.AddRange({0, 0, 0, 0})
                page.Add(CByte(segments.Count))
                page.AddRange(segments)
                page.AddRange(data)
                Dim bytes = page.ToArray
                BitConverter.GetBytes(Crc(bytes)).CopyTo(bytes, 22)
                stream.Write(bytes, 0, bytes.Length)
            End Sub

            Private Shared Function Crc(bytes As Byte()) As UInteger
                Dim value As UInteger = 0
                For Each b In bytes
                    value = value Xor (CUInt(b) << 24)
                    For i = 1 To 8
                        value = If((value And &H80000000UI) <> 0, (value << 1) Xor &H4C11DB7UI, value << 1)
                    Next
                Next
                Return value
            End Function
        End Class

    End Class
End Namespace

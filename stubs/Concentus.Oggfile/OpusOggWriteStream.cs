// Stands in for OpusOggWriteStream of Concentus.Oggfile, which the package registry does not serve
// (the served Concentus packages hold only the codec). It encodes PCM with the given Concentus encoder
// in 20 ms frames and writes a real Ogg Opus stream (RFC 7845): an OpusHead page, an OpusTags page,
// then the audio packets, the last page marked end-of-stream with the exact sample count.
using System;
using System.IO;
using System.Text;
using Concentus;

namespace Concentus.Oggfile
{
    public class OpusOggWriteStream : IDisposable
    {
        private const int MaxSegmentsPerPage = 255;
        private const int PacketsPerPage = 50;

        private readonly IOpusEncoder _encoder;
        private readonly Stream _output;
        private readonly bool _leaveOpen;
        private readonly int _channels;
        private readonly int _frameSize;
        private readonly int _granuleFactor;
        private readonly int _preSkip;
        private readonly int _serial = new Random().Next();
        private readonly float[] _frame;
        private readonly byte[] _packetBuffer = new byte[4000];
        private int _frameFill;
        private long _inputSamples;
        private long _granule;
        private int _pageSequence;
        private bool _finished;

        private readonly MemoryStream _pageData = new MemoryStream();
        private readonly MemoryStream _pageSegments = new MemoryStream();
        private int _pagePackets;

        /// <param name="fileTags">Tags to write; none are written beyond the vendor string.</param>
        /// <param name="inputSampleRate">0, or the encoder's own rate: this writer does not resample.</param>
        public OpusOggWriteStream(IOpusEncoder encoder, Stream outputStream, object fileTags = null, int inputSampleRate = 0, int resamplerQuality = 5, bool leaveOpen = false)
        {
            _encoder = encoder ?? throw new ArgumentNullException(nameof(encoder));
            _output = outputStream ?? throw new ArgumentNullException(nameof(outputStream));
            if (inputSampleRate != 0 && inputSampleRate != encoder.SampleRate)
                throw new NotSupportedException("Input must be at the encoder's sample rate.");
            _leaveOpen = leaveOpen;
            _channels = encoder.NumChannels;
            _frameSize = encoder.SampleRate / 50;
            _granuleFactor = 48000 / encoder.SampleRate;
            _preSkip = encoder.Lookahead * _granuleFactor;
            _frame = new float[_frameSize * _channels];

            WriteHeaders(encoder.SampleRate);
        }

        /// <summary>Takes interleaved 16-bit samples; count is the number of values, all channels together.</summary>
        public void WriteSamples(short[] data, int offset, int count)
        {
            for (int i = 0; i < count; i++) AddSample(data[offset + i] / 32768f);
        }

        /// <summary>Takes interleaved samples from -1 to 1; count is the number of values, all channels together.</summary>
        public void WriteSamples(float[] data, int offset, int count)
        {
            for (int i = 0; i < count; i++) AddSample(data[offset + i]);
        }

        /// <summary>
        /// Encodes what is left, padded with silence, and writes the last page. Later writes are ignored.
        /// </summary>
        public void Finish()
        {
            if (_finished) return;
            // Silence is encoded until the encoder's delay (the pre-skip) has been pushed out too.
            long end = _preSkip + _inputSamples * _granuleFactor;
            while (_frameFill > 0 || _granule < end || _granule == 0)
            {
                Array.Clear(_frame, _frameFill, _frame.Length - _frameFill);
                EncodeFrame();
            }
            // The last page's granule counts only real samples, so players trim the padding.
            _granule = end;
            FlushPage(0x04);
            _output.Flush();
            _finished = true;
        }

        public void Dispose()
        {
            Finish();
            if (!_leaveOpen) _output.Dispose();
        }

        private void AddSample(float value)
        {
            if (_finished) return;
            _frame[_frameFill++] = value;
            if (_frameFill % _channels == 0) _inputSamples++;
            if (_frameFill == _frame.Length) EncodeFrame();
        }

        private void EncodeFrame()
        {
            int length = _encoder.Encode(new ReadOnlySpan<float>(_frame), _frameSize, new Span<byte>(_packetBuffer), _packetBuffer.Length);
            if (length < 0) throw new IOException("Opus encoding failed with error " + length);
            _frameFill = 0;

            int segments = length / 255 + 1;
            if (_pageSegments.Length + segments > MaxSegmentsPerPage || _pagePackets >= PacketsPerPage) FlushPage(0);
            AddPacket(_packetBuffer, length);
            _granule += _frameSize * _granuleFactor;
        }

        private void WriteHeaders(int sampleRate)
        {
            var head = new MemoryStream();
            var w = new BinaryWriter(head);
            w.Write(Encoding.ASCII.GetBytes("OpusHead"));
            w.Write((byte)1);
            w.Write((byte)_channels);
            w.Write((ushort)_preSkip);
            w.Write((uint)sampleRate);
            w.Write((short)0);
            w.Write((byte)0);
            AddPacket(head.ToArray(), (int)head.Length);
            FlushPage(0x02);

            var tags = new MemoryStream();
            w = new BinaryWriter(tags);
            byte[] vendor = Encoding.UTF8.GetBytes("Concentus " + _encoder.GetVersionString());
            w.Write(Encoding.ASCII.GetBytes("OpusTags"));
            w.Write((uint)vendor.Length);
            w.Write(vendor);
            w.Write((uint)0);
            AddPacket(tags.ToArray(), (int)tags.Length);
            FlushPage(0);
        }

        private void AddPacket(byte[] packet, int length)
        {
            _pageData.Write(packet, 0, length);
            int left = length;
            while (left >= 255)
            {
                _pageSegments.WriteByte(255);
                left -= 255;
            }
            _pageSegments.WriteByte((byte)left);
            _pagePackets++;
        }

        private void FlushPage(byte headerType)
        {
            byte[] segments = _pageSegments.ToArray();
            byte[] data = _pageData.ToArray();
            byte[] page = new byte[27 + segments.Length + data.Length];
            Encoding.ASCII.GetBytes("OggS").CopyTo(page, 0);
            page[4] = 0;
            page[5] = headerType;
            BitConverter.GetBytes(_granule).CopyTo(page, 6);
            BitConverter.GetBytes(_serial).CopyTo(page, 14);
            BitConverter.GetBytes(_pageSequence++).CopyTo(page, 18);
            page[26] = (byte)segments.Length;
            segments.CopyTo(page, 27);
            data.CopyTo(page, 27 + segments.Length);
            BitConverter.GetBytes(Crc(page)).CopyTo(page, 22);
            _output.Write(page, 0, page.Length);

            _pageSegments.SetLength(0);
            _pageData.SetLength(0);
            _pagePackets = 0;
        }

        private static readonly uint[] CrcTable = BuildCrcTable();

        private static uint[] BuildCrcTable()
        {
            var table = new uint[256];
            for (uint i = 0; i < 256; i++)
            {
                uint r = i << 24;
                for (int j = 0; j < 8; j++) r = (r & 0x80000000) != 0 ? (r << 1) ^ 0x04C11DB7 : r << 1;
                table[i] = r;
            }
            return table;
        }

        private static uint Crc(byte[] page)
        {
            uint crc = 0;
            foreach (byte b in page) crc = (crc << 8) ^ CrcTable[((crc >> 24) & 0xFF) ^ b];
            return crc;
        }
    }
}

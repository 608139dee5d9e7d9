// Stands in for NAudio.Lame's LameMP3FileWriter, which the package registry does not serve and whose
// work is a whole MP3 encoder (LAME). This build has no MP3 encoder: the writer refuses MP3 output with
// a clear error when it is created, before any file is touched.
using System;
using System.IO;
using NAudio.Wave;

namespace NAudio.Lame
{
    public class LameMP3FileWriter : Stream
    {
        public LameMP3FileWriter(string outFileName, WaveFormat format, int bitRate, object id3 = null)
        {
            throw new NotSupportedException("MP3 output is not available: this build has no MP3 (LAME) encoder.");
        }

        public override bool CanRead => false;
        public override bool CanSeek => false;
        public override bool CanWrite => false;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
        public override void Flush() { }
        public override int Read(byte[] buffer, int offset, int count) => throw new NotSupportedException();
        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
        public override void SetLength(long value) => throw new NotSupportedException();
        public override void Write(byte[] buffer, int offset, int count) => throw new NotSupportedException();
    }
}

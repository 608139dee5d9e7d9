// Stand-in for the DbfDataReader library (not served as a package here): a reader of dBASE and
// FoxPro .dbf table files, written from the file format. A .dbf file holds a 32-byte header
// (version, last update, record count, header length, record length, language driver), a 32-byte
// descriptor for each field (name, type letter, length, decimal count) ended by 0x0D, then the
// records, each a deletion flag byte followed by the fields' fixed-width values; 0x1A ends the
// file. Memo fields point at blocks of a .dbt (dBASE) or .fpt (FoxPro) file beside the table.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Text;

namespace DbfDataReader
{
    /// <summary>A field's type, by the letter that stands for it in the field descriptor.</summary>
    public enum DbfColumnType
    {
        Character = 'C',
        VarChar = 'V',
        Number = 'N',
        Float = 'F',
        Date = 'D',
        DateTime = 'T',
        Boolean = 'L',
        Memo = 'M',
        General = 'G',
        Picture = 'P',
        SignedLong = 'I',
        AutoIncrement = '+',
        Currency = 'Y',
        Double = 'B',
        DoubleO = 'O',
        NullFlags = '0'
    }

    public class DbfHeader
    {
        internal DbfHeader(BinaryReader reader)
        {
            var bytes = reader.ReadBytes(32);
            if (bytes.Length < 32) throw new InvalidDataException("The file is too short to be a dBASE table.");
            Version = bytes[0];
            int year = bytes[1];
            year += year < 80 ? 2000 : 1900;
            if (bytes[2] >= 1 && bytes[2] <= 12 && bytes[3] >= 1 && bytes[3] <= DateTime.DaysInMonth(year, bytes[2]))
                LastUpdated = new DateTime(year, bytes[2], bytes[3]);
            RecordCount = BitConverter.ToUInt32(bytes, 4);
            HeaderLength = BitConverter.ToUInt16(bytes, 8);
            RecordLength = BitConverter.ToUInt16(bytes, 10);
            LanguageDriver = bytes[29];
            if (HeaderLength < 33 || RecordLength < 1) throw new InvalidDataException("The file is not a dBASE table.");
        }

        public byte Version { get; }

        public DateTime? LastUpdated { get; }

        public uint RecordCount { get; }

        public ushort HeaderLength { get; }

        public ushort RecordLength { get; }

        public byte LanguageDriver { get; }

        /// <summary>Visual FoxPro tables (versions 0x30 to 0x32) store 'B' fields as doubles.</summary>
        public bool IsVisualFoxPro => Version >= 0x30 && Version <= 0x32;
    }

    public class DbfColumn
    {
        internal DbfColumn(byte[] descriptor, int ordinal, int offset)
        {
            int nameLength = Array.IndexOf(descriptor, (byte)0, 0, 11);
            if (nameLength < 0) nameLength = 11;
            ColumnName = Encoding.ASCII.GetString(descriptor, 0, nameLength).Trim();
            ColumnType = (DbfColumnType)descriptor[11];
            Length = descriptor[16];
            DecimalCount = descriptor[17];
            // Character fields longer than 255 bytes keep the high byte of their length in the
            // decimal count.
            if (ColumnType == DbfColumnType.Character && DecimalCount > 0)
            {
                Length += DecimalCount * 256;
                DecimalCount = 0;
            }
            ColumnOrdinal = ordinal;
            Offset = offset;
        }

        public int ColumnOrdinal { get; }

        public string ColumnName { get; }

        public DbfColumnType ColumnType { get; }

        public int Length { get; }

        public int DecimalCount { get; }

        /// <summary>Where the field starts in a record, counting the deletion flag.</summary>
        internal int Offset { get; }
    }

    public class DbfTable : IDisposable
    {
        private readonly Stream _stream;
        private readonly BinaryReader _reader;
        private DbfMemo _memo;
        private uint _recordsRead;

        public DbfTable(string path, Encoding encoding = null)
        {
            Path = path;
            _stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read);
            try
            {
                _reader = new BinaryReader(_stream);
                Header = new DbfHeader(_reader);
                Encoding = encoding ?? EncodingOfLanguageDriver(Header.LanguageDriver);

                var columns = new List<DbfColumn>();
                int offset = 1;
                while (_stream.Position + 32 <= Header.HeaderLength)
                {
                    var descriptor = _reader.ReadBytes(32);
                    if (descriptor.Length == 0 || descriptor[0] == 0x0D) break;
                    var column = new DbfColumn(descriptor, columns.Count, offset);
                    offset += column.Length;
                    // Visual FoxPro's hidden _NullFlags field is not a column of the table.
                    if (column.ColumnType != DbfColumnType.NullFlags) columns.Add(column);
                }
                Columns = new ReadOnlyCollection<DbfColumn>(columns);

                foreach (var column in columns)
                {
                    if (IsMemoColumn(column))
                    {
                        _memo = DbfMemo.Open(path);
                        break;
                    }
                }

                _stream.Seek(Header.HeaderLength, SeekOrigin.Begin);
            }
            catch
            {
                _stream.Dispose();
                throw;
            }
        }

        public string Path { get; }

        public DbfHeader Header { get; }

        public Encoding Encoding { get; }

        public ReadOnlyCollection<DbfColumn> Columns { get; }

        private bool IsMemoColumn(DbfColumn column)
        {
            switch (column.ColumnType)
            {
                case DbfColumnType.Memo:
                case DbfColumnType.General:
                case DbfColumnType.Picture:
                    return true;
                case DbfColumnType.Double:
                    return !(Header.IsVisualFoxPro && column.Length == 8);
                default:
                    return false;
            }
        }

        /// <summary>
        /// Reads the next record into values (one per column, DBNull for an empty value). Returns
        /// False at the end of the table.
        /// </summary>
        internal bool ReadRecord(object[] values, out bool deleted)
        {
            deleted = false;
            if (_recordsRead >= Header.RecordCount) return false;
            var record = _reader.ReadBytes(Header.RecordLength);
            if (record.Length < Header.RecordLength || record[0] == 0x1A) return false;
            _recordsRead++;
            deleted = record[0] == (byte)'*';
            foreach (var column in Columns)
                values[column.ColumnOrdinal] = ReadValue(column, record);
            return true;
        }

        private object ReadValue(DbfColumn column, byte[] record)
        {
            int start = column.Offset;
            int length = Math.Min(column.Length, record.Length - start);
            if (length <= 0) return DBNull.Value;

            switch (column.ColumnType)
            {
                case DbfColumnType.Character:
                case DbfColumnType.VarChar:
                    // Text is padded with spaces (or nulls) to the field's width.
                    return Encoding.GetString(record, start, length).TrimEnd(' ', '\0');

                case DbfColumnType.Number:
                case DbfColumnType.Float:
                    {
                        var text = Encoding.ASCII.GetString(record, start, length).Trim(' ', '\0');
                        if (text.Length == 0 || text.Trim('*').Length == 0) return DBNull.Value;
                        decimal number;
                        if (decimal.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out number))
                            return number;
                        return DBNull.Value;
                    }

                case DbfColumnType.Date:
                    {
                        var text = Encoding.ASCII.GetString(record, start, length).Trim(' ', '\0');
                        DateTime date;
                        if (text.Length == 8 && DateTime.TryParseExact(text, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out date))
                            return date;
                        return DBNull.Value;
                    }

                case DbfColumnType.Boolean:
                    switch ((char)record[start])
                    {
                        case 'T': case 't': case 'Y': case 'y': return true;
                        case 'F': case 'f': case 'N': case 'n': return false;
                        default: return DBNull.Value;
                    }

                case DbfColumnType.SignedLong:
                case DbfColumnType.AutoIncrement:
                    return length >= 4 ? (object)BitConverter.ToInt32(record, start) : DBNull.Value;

                case DbfColumnType.Currency:
                    return length >= 8 ? (object)(BitConverter.ToInt64(record, start) / 10000m) : DBNull.Value;

                case DbfColumnType.DoubleO:
                    return length >= 8 ? (object)BitConverter.ToDouble(record, start) : DBNull.Value;

                case DbfColumnType.DateTime:
                    {
                        if (length < 8) return DBNull.Value;
                        // A Julian day number and the milliseconds since midnight.
                        int julianDay = BitConverter.ToInt32(record, start);
                        int milliseconds = BitConverter.ToInt32(record, start + 4);
                        if (julianDay <= 0) return DBNull.Value;
                        return new DateTime(1970, 1, 1).AddDays(julianDay - 2440588).AddMilliseconds(milliseconds);
                    }

                case DbfColumnType.Double:
                    if (!IsMemoColumn(column)) return BitConverter.ToDouble(record, start);
                    return ReadMemo(column, record, start, length);

                case DbfColumnType.Memo:
                case DbfColumnType.General:
                case DbfColumnType.Picture:
                    return ReadMemo(column, record, start, length);

                default:
                    var raw = new byte[length];
                    Buffer.BlockCopy(record, start, raw, 0, length);
                    return raw;
            }
        }

        private object ReadMemo(DbfColumn column, byte[] record, int start, int length)
        {
            long block;
            if (length == 4)
            {
                // Visual FoxPro keeps the block number as a binary integer.
                block = BitConverter.ToInt32(record, start);
            }
            else
            {
                var text = Encoding.ASCII.GetString(record, start, length).Trim(' ', '\0');
                if (!long.TryParse(text, out block)) return DBNull.Value;
            }
            if (block <= 0 || _memo == null) return DBNull.Value;
            var bytes = _memo.ReadBlock(block);
            if (bytes == null) return DBNull.Value;
            if (column.ColumnType == DbfColumnType.Memo) return Encoding.GetString(bytes);
            return bytes;
        }

        private static Encoding EncodingOfLanguageDriver(byte languageDriver)
        {
            int codePage;
            switch (languageDriver)
            {
                case 0x01: codePage = 437; break;
                case 0x02: codePage = 850; break;
                case 0x64: codePage = 852; break;
                case 0x65: codePage = 866; break;
                case 0xC8: codePage = 1250; break;
                case 0xC9: codePage = 1251; break;
                case 0xCA: codePage = 1254; break;
                case 0xCB: codePage = 1253; break;
                default: codePage = 1252; break;
            }
            try
            {
                return Encoding.GetEncoding(codePage);
            }
            catch (Exception)
            {
                return Encoding.GetEncoding(28591);
            }
        }

        public void Dispose()
        {
            _memo?.Dispose();
            _memo = null;
            _reader.Dispose();
        }
    }

    /// <summary>The memo file beside a table: .dbt (dBASE) or .fpt (FoxPro).</summary>
    internal sealed class DbfMemo : IDisposable
    {
        private readonly Stream _stream;
        private readonly bool _isFoxPro;
        private readonly int _blockSize;

        private DbfMemo(Stream stream, bool isFoxPro)
        {
            _stream = stream;
            _isFoxPro = isFoxPro;
            var header = new byte[512];
            int read = stream.Read(header, 0, header.Length);
            if (isFoxPro)
                _blockSize = read >= 8 ? (header[6] << 8) | header[7] : 0;
            else
                _blockSize = read >= 22 ? BitConverter.ToUInt16(header, 20) : 0;
            if (_blockSize <= 0) _blockSize = 512;
        }

        /// <summary>Opens the memo file with the table's name, whatever the case of its extension.</summary>
        internal static DbfMemo Open(string tablePath)
        {
            var directory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(tablePath));
            var name = System.IO.Path.GetFileNameWithoutExtension(tablePath);
            foreach (var file in Directory.EnumerateFiles(directory, "*"))
            {
                if (!string.Equals(System.IO.Path.GetFileNameWithoutExtension(file), name, StringComparison.OrdinalIgnoreCase)) continue;
                var extension = System.IO.Path.GetExtension(file);
                bool isFoxPro = string.Equals(extension, ".fpt", StringComparison.OrdinalIgnoreCase);
                if (isFoxPro || string.Equals(extension, ".dbt", StringComparison.OrdinalIgnoreCase))
                    return new DbfMemo(new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read), isFoxPro);
            }
            return null;
        }

        internal byte[] ReadBlock(long block)
        {
            long position = block * _blockSize;
            if (position >= _stream.Length) return null;
            _stream.Seek(position, SeekOrigin.Begin);
            var head = new byte[8];
            int read = _stream.Read(head, 0, head.Length);

            if (_isFoxPro)
            {
                if (read < 8) return null;
                // Big-endian block type, then big-endian length of the data that follows.
                int dataLength = (head[4] << 24) | (head[5] << 16) | (head[6] << 8) | head[7];
                return ReadExactly(Math.Max(0, Math.Min(dataLength, (int)(_stream.Length - _stream.Position))));
            }

            if (read == 8 && head[0] == 0xFF && head[1] == 0xFF && head[2] == 0x08 && head[3] == 0x00)
            {
                // dBASE IV: the length counts the 8 bytes of the block's own header.
                int dataLength = BitConverter.ToInt32(head, 4) - 8;
                return ReadExactly(Math.Max(0, Math.Min(dataLength, (int)(_stream.Length - _stream.Position))));
            }

            // dBASE III: the text runs to the first 0x1A.
            _stream.Seek(position, SeekOrigin.Begin);
            var text = new MemoryStream();
            int b;
            while ((b = _stream.ReadByte()) >= 0 && b != 0x1A)
                text.WriteByte((byte)b);
            return text.ToArray();
        }

        private byte[] ReadExactly(int count)
        {
            var data = new byte[count];
            int total = 0;
            while (total < count)
            {
                int n = _stream.Read(data, total, count - total);
                if (n <= 0) break;
                total += n;
            }
            if (total < count) Array.Resize(ref data, total);
            return data;
        }

        public void Dispose() => _stream.Dispose();
    }
}

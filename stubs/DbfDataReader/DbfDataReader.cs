// Stand-in for the DbfDataReader library (not served as a package here): a forward-only ADO.NET
// data reader over a dBASE .dbf table (read by DbfTable), with the options the suite sets. Values
// come back as string (character and memo fields), decimal (numeric), DateTime (date),
// Boolean (logical), Int32, Double or byte[]; an empty numeric, date or logical field is DBNull.
using System;
using System.Collections;
using System.Data.Common;
using System.Text;

namespace DbfDataReader
{
    public class DbfDataReaderOptions
    {
        /// <summary>Leave out the records marked as deleted.</summary>
        public bool SkipDeletedRecords { get; set; }

        /// <summary>The text encoding of the table; when Nothing, the header's language driver decides.</summary>
        public Encoding Encoding { get; set; }
    }

    public class DbfDataReader : DbDataReader
    {
        private readonly DbfDataReaderOptions _options;
        private object[] _values;
        private bool _isClosed;

        public DbfDataReader(string path, DbfDataReaderOptions options)
        {
            _options = options ?? new DbfDataReaderOptions();
            DbfTable = new DbfTable(path, _options.Encoding);
        }

        public DbfTable DbfTable { get; }

        public override bool Read()
        {
            if (_isClosed) throw new InvalidOperationException("The reader is closed.");
            var values = new object[DbfTable.Columns.Count];
            bool deleted;
            while (DbfTable.ReadRecord(values, out deleted))
            {
                if (deleted && _options.SkipDeletedRecords) continue;
                _values = values;
                return true;
            }
            _values = null;
            return false;
        }

        private object[] Current
        {
            get
            {
                if (_values == null) throw new InvalidOperationException("There is no current record: call Read first.");
                return _values;
            }
        }

        public override int FieldCount => DbfTable.Columns.Count;

        public override string GetName(int ordinal) => DbfTable.Columns[ordinal].ColumnName;

        public override int GetOrdinal(string name)
        {
            foreach (var column in DbfTable.Columns)
                if (string.Equals(column.ColumnName, name, StringComparison.OrdinalIgnoreCase)) return column.ColumnOrdinal;
            throw new IndexOutOfRangeException($"The table has no column '{name}'.");
        }

        public override object GetValue(int ordinal) => Current[ordinal];

        public override bool IsDBNull(int ordinal) => Current[ordinal] is DBNull;

        public override string GetString(int ordinal) => (string)Current[ordinal];

        public override object this[int ordinal] => GetValue(ordinal);

        public override object this[string name] => GetValue(GetOrdinal(name));

        public override int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            Array.Copy(Current, values, count);
            return count;
        }

        public override Type GetFieldType(int ordinal)
        {
            switch (DbfTable.Columns[ordinal].ColumnType)
            {
                case DbfColumnType.Character:
                case DbfColumnType.VarChar:
                case DbfColumnType.Memo:
                    return typeof(string);
                case DbfColumnType.Number:
                case DbfColumnType.Float:
                case DbfColumnType.Currency:
                    return typeof(decimal);
                case DbfColumnType.Date:
                case DbfColumnType.DateTime:
                    return typeof(DateTime);
                case DbfColumnType.Boolean:
                    return typeof(bool);
                case DbfColumnType.SignedLong:
                case DbfColumnType.AutoIncrement:
                    return typeof(int);
                case DbfColumnType.DoubleO:
                    return typeof(double);
                case DbfColumnType.Double:
                    return DbfTable.Header.IsVisualFoxPro && DbfTable.Columns[ordinal].Length == 8 ? typeof(double) : typeof(byte[]);
                default:
                    return typeof(byte[]);
            }
        }

        public override string GetDataTypeName(int ordinal) => DbfTable.Columns[ordinal].ColumnType.ToString();

        public override bool GetBoolean(int ordinal) => (bool)Current[ordinal];

        public override byte GetByte(int ordinal) => Convert.ToByte(Current[ordinal]);

        public override char GetChar(int ordinal) => GetString(ordinal)[0];

        public override DateTime GetDateTime(int ordinal) => (DateTime)Current[ordinal];

        public override decimal GetDecimal(int ordinal) => Convert.ToDecimal(Current[ordinal]);

        public override double GetDouble(int ordinal) => Convert.ToDouble(Current[ordinal]);

        public override float GetFloat(int ordinal) => Convert.ToSingle(Current[ordinal]);

        public override Guid GetGuid(int ordinal) => new Guid(GetString(ordinal));

        public override short GetInt16(int ordinal) => Convert.ToInt16(Current[ordinal]);

        public override int GetInt32(int ordinal) => Convert.ToInt32(Current[ordinal]);

        public override long GetInt64(int ordinal) => Convert.ToInt64(Current[ordinal]);

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            var bytes = (byte[])Current[ordinal];
            if (buffer == null) return bytes.Length;
            int count = (int)Math.Max(0, Math.Min(length, bytes.Length - dataOffset));
            Array.Copy(bytes, dataOffset, buffer, bufferOffset, count);
            return count;
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            var text = GetString(ordinal);
            if (buffer == null) return text.Length;
            int count = (int)Math.Max(0, Math.Min(length, text.Length - dataOffset));
            text.CopyTo((int)dataOffset, buffer, bufferOffset, count);
            return count;
        }

        public override IEnumerator GetEnumerator() => new DbEnumerator(this);

        public override bool HasRows => DbfTable.Header.RecordCount > 0;

        public override bool IsClosed => _isClosed;

        public override int RecordsAffected => -1;

        public override int Depth => 0;

        public override bool NextResult() => false;

        public override void Close()
        {
            if (_isClosed) return;
            _isClosed = true;
            DbfTable.Dispose();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }
    }
}

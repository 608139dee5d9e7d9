// Stand-in for ExcelDataReader.DataSet, which is not served as a package here: reads every
// worksheet of an ExcelDataReader into a DataSet, one DataTable a sheet, the first row optionally
// giving the column names.
using System;
using System.Data;

namespace ExcelDataReader
{
    /// <summary>How each worksheet becomes a table.</summary>
    public class ExcelDataTableConfiguration
    {
        /// <summary>The first row names the columns rather than being data.</summary>
        public bool UseHeaderRow { get; set; }
    }

    /// <summary>How a workbook becomes a DataSet.</summary>
    public class ExcelDataSetConfiguration
    {
        /// <summary>The configuration of each sheet's table; none reads every row as data.</summary>
        public Func<IExcelDataReader, ExcelDataTableConfiguration> ConfigureDataTable { get; set; }
    }

    public static class ExcelDataReaderExtensions
    {
        public static DataSet AsDataSet(this IExcelDataReader reader, ExcelDataSetConfiguration configuration = null)
        {
            var dataSet = new DataSet();
            do
            {
                var tableConfiguration = configuration?.ConfigureDataTable?.Invoke(reader) ?? new ExcelDataTableConfiguration();
                var table = new DataTable(reader.Name);
                bool first = true;
                while (reader.Read())
                {
                    if (first)
                    {
                        first = false;
                        for (int i = 0; i < reader.FieldCount; i++)
                        {
                            string name = tableConfiguration.UseHeaderRow ? Convert.ToString(reader.GetValue(i)) : null;
                            if (string.IsNullOrEmpty(name)) name = "Column" + i;
                            while (table.Columns.Contains(name)) name += "_" + i;
                            table.Columns.Add(name, typeof(object));
                        }
                        if (tableConfiguration.UseHeaderRow) continue;
                    }
                    var values = new object[table.Columns.Count];
                    for (int i = 0; i < values.Length && i < reader.FieldCount; i++) values[i] = reader.GetValue(i) ?? DBNull.Value;
                    table.Rows.Add(values);
                }
                dataSet.Tables.Add(table);
            } while (reader.NextResult());
            return dataSet;
        }
    }
}

// Stand-in for EGIS.ShapeFileLib's DbfReader: the dBASE (.dbf) table of a shape file as field names and
// records of text, read through NetTopologySuite.IO.Esri.Shapefile's own dBASE reader.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace EGIS.ShapeFileLib
{
    /// <summary>Counts of a dBASE table.</summary>
    public class DbfFileHeader
    {
        public int RecordCount { get; internal set; }
        public int FieldCount { get; internal set; }
    }

    /// <summary>Reads a whole .dbf file; records are then fetched by their number.</summary>
    public class DbfReader : IDisposable
    {
        private readonly string[] fieldNames;
        private readonly List<string[]> records = new List<string[]>();

        public DbfReader(string path)
        {
            using (var dbf = new NetTopologySuite.IO.Esri.Dbf.DbfReader(path))
            {
                fieldNames = dbf.Fields.Select(f => f.Name).ToArray();
                foreach (var row in dbf)
                    records.Add(fieldNames.Select(n => Text(row[n])).ToArray());
            }
            DbfRecordHeader = new DbfFileHeader { RecordCount = records.Count, FieldCount = fieldNames.Length };
        }

        public DbfFileHeader DbfRecordHeader { get; }

        public string[] GetFieldNames() { return (string[])fieldNames.Clone(); }

        /// <summary>The values of record <paramref name="recordNumber"/> (from 0) as text, in field order.</summary>
        public string[] GetFields(int recordNumber) { return (string[])records[recordNumber].Clone(); }

        private static string Text(object value)
        {
            if (value == null) return "";
            if (value is DateTime d) return d.ToString("dd.MM.yyyy", CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        public void Dispose() { }
    }
}

// Stand-in for the Windows-only Visual FoxPro OLE DB provider: a folder of free tables and the few
// commands the programs send (SET NULL/DELETED, SELECT * FROM, CREATE TABLE, INSERT INTO with ? parameters).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text.RegularExpressions;

namespace FoxPro
{
    public class Database
    {
        const string Name = @"(`[^`]+`|""[^""]+""|[^\s(`""]+)";
        public readonly string Folder;
        public bool Deleted;
        public bool IsOpen;

        /// <summary>Takes a provider connection string ("provider=vfpoledb.1;Data Source=folder;...") or a folder.</summary>
        public Database(string connectionString)
        {
            DbConnectionStringBuilder b = new DbConnectionStringBuilder();
            if (connectionString.Contains("=")) b.ConnectionString = connectionString;
            else b["data source"] = connectionString;
            Folder = b.ContainsKey("data source") ? (string)b["data source"] : "";
        }

        public void Open()
        {
            // A missing folder throws DirectoryNotFoundException here, where the real
            // OleDbConnection.Open raises an OleDbException.
            if (!Directory.Exists(Files.Local(Folder))) throw new DirectoryNotFoundException("Invalid path or file name: " + Folder);
            IsOpen = true;
        }

        public void Close() { IsOpen = false; }

        /// <summary>The .dbf file of a table named by name or path, with or without .dbf, in any case.</summary>
        public string TablePath(string name)
        {
            name = name.Trim().Trim('`', '"');
            if (Path.GetExtension(name) == "") name += ".dbf";
            string p = Path.DirectorySeparatorChar == '/' ? name.Replace('\\', '/') : name;
            return Files.Local(Path.IsPathRooted(p) ? p : Path.Combine(Files.Local(Folder), p));
        }

        void CheckOpen()
        {
            if (!IsOpen) throw new InvalidOperationException("The connection is not open.");
        }

        /// <summary>SET NULL|DELETED ON|OFF; CREATE TABLE name [FREE] (field specs); INSERT INTO name [(fields)] VALUES (?, ...).</summary>
        public int Execute(string sql, IList<object> parameters)
        {
            CheckOpen();
            // SET NULL is accepted but ignored here; in Visual FoxPro it decides whether fields
            // made by CREATE TABLE and INSERT accept null values.
            Match m = Regex.Match(sql, @"^\s*SET\s+(NULL|DELETED)\s+(ON|OFF)\s*$", RegexOptions.IgnoreCase);
            if (m.Success)
            {
                bool on = m.Groups[2].Value.ToUpperInvariant() == "ON";
                if (m.Groups[1].Value.ToUpperInvariant() == "DELETED") Deleted = on;
                return 0;
            }
            m = Regex.Match(sql, @"^\s*CREATE\s+TABLE\s+" + Name + @"\s*(?:FREE\s*)?\((.*)\)\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (m.Success)
            {
                List<string> specs = new List<string>(Regex.Split(m.Groups[2].Value, @",(?![^(]*\))"));
                Table.Create(TablePath(m.Groups[1].Value), specs.ConvertAll(Field.Parse)).Dispose();
                return 0;
            }
            m = Regex.Match(sql, @"^\s*INSERT\s+INTO\s+" + Name + @"\s*(?:\(([^)]*)\))?\s*VALUES\s*\((.*)\)\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (m.Success)
            {
                using (Table t = Table.Open(TablePath(m.Groups[1].Value)))
                {
                    // Only ? placeholders are accepted as values, split at every comma; Visual
                    // FoxPro also accepts literals and expressions in VALUES.
                    string[] values = m.Groups[3].Value.Split(',');
                    string[] names = m.Groups[2].Success ? m.Groups[2].Value.Split(',') : null;
                    object[] row = new object[t.Fields.Count];
                    for (int i = 0; i < values.Length; i++)
                    {
                        if (values[i].Trim() != "?" || i >= parameters.Count) throw new NotSupportedException("Only ? parameters are taken as values: " + sql);
                        int f = names == null ? i : t.Fields.FindIndex(x => string.Equals(x.Name, names[i].Trim().Trim('`', '"'), StringComparison.OrdinalIgnoreCase));
                        if (f < 0 || f >= row.Length) throw new ArgumentException("Field not found: " + (names == null ? "#" + i : names[i]));
                        row[f] = parameters[i];
                    }
                    t.Append(row);
                }
                return 1;
            }
            throw new NotSupportedException("Command not handled by the FoxPro stand-in: " + sql);
        }

        /// <summary>SELECT * FROM name; with SET DELETED ON, deleted rows are left out.</summary>
        public Reader Select(string sql)
        {
            CheckOpen();
            // Only SELECT * FROM a single table is understood, unlike the provider, which runs
            // full SELECT statements.
            Match m = Regex.Match(sql, @"^\s*SELECT\s+\*\s+FROM\s+" + Name + @"\s*$", RegexOptions.IgnoreCase);
            if (!m.Success) throw new NotSupportedException("Query not handled by the FoxPro stand-in: " + sql);
            string p = TablePath(m.Groups[1].Value);
            if (!File.Exists(p)) throw new FileNotFoundException("File '" + m.Groups[1].Value.Trim('`', '"') + "' does not exist.", p);
            return new Reader(Table.Open(p), Deleted);
        }

        /// <summary>Fills a table as a DataAdapter does: columns matched by name in any case, others added; returns the row count.</summary>
        public int Fill(DataTable table, string sql)
        {
            using (Reader r = Select(sql))
            {
                int[] map = new int[r.FieldCount];
                for (int i = 0; i < map.Length; i++)
                {
                    string n = r.GetName(i);
                    map[i] = (table.Columns.Contains(n) ? table.Columns[n] : table.Columns.Add(n, r.GetFieldType(i))).Ordinal;
                }
                int rows = 0;
                table.BeginLoadData();
                while (r.Read())
                {
                    object[] v = new object[table.Columns.Count];
                    for (int i = 0; i < map.Length; i++) v[map[i]] = r[i];
                    table.LoadDataRow(v, true);
                    rows++;
                }
                table.EndLoadData();
                return rows;
            }
        }

        /// <summary>Fills the DataSet's table of that name (any case), adding it when missing.</summary>
        public int Fill(DataSet dataSet, string tableName, string sql)
        {
            DataTable t = dataSet.Tables.Contains(tableName) ? dataSet.Tables[tableName] : dataSet.Tables.Add(tableName);
            return Fill(t, sql);
        }
    }

    /// <summary>Forward-only rows of one table; column names are lower case, looked up in any case.</summary>
    public class Reader : IDisposable
    {
        readonly Table table;
        readonly bool skipDeleted;
        int recno = -1, count;
        object[] row;

        internal Reader(Table t, bool skipDeleted)
        {
            table = t; this.skipDeleted = skipDeleted; count = t.RecordCount;
        }

        public int FieldCount { get { return table.Fields.Count; } }
        public string GetName(int i) { return table.Fields[i].Name; }
        public Type GetFieldType(int i) { return table.Fields[i].ClrType; }

        public int GetOrdinal(string name)
        {
            int i = table.Fields.FindIndex(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new IndexOutOfRangeException(name);
            return i;
        }

        public bool Read()
        {
            row = null;
            while (++recno < count)
            {
                byte[] r = table.Record(recno);
                if (skipDeleted && r[0] == '*') continue;
                row = table.Decode(r);
                return true;
            }
            return false;
        }

        public object this[int i] { get { return row[i]; } }
        public object this[string name] { get { return row[GetOrdinal(name)]; } }
        public void Close() { table.Dispose(); }
        public void Dispose() { Close(); }
    }
}

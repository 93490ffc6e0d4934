// Stand-in for the Windows-only Visual FoxPro OLE DB provider (System.Data.OleDb under Mono throws
// NotImplementedException): only the members ArchiveImporter calls, handing the work to the FoxPro engine.
// Compiled as source into ArchiveImporter so that these types win over System.Data's.
using System.Collections.Generic;
using System.Data;

namespace System.Data.OleDb
{
    public class OleDbConnection
    {
        internal readonly FoxPro.Database Db;
        public OleDbConnection(string connectionString) { Db = new FoxPro.Database(connectionString); }
        public void Open() { Db.Open(); }
    }

    public class OleDbParameter
    {
        public string ParameterName;
        public object Value;
    }

    public class OleDbParameterCollection : List<OleDbParameter>
    {
        public OleDbParameter AddWithValue(string parameterName, object value)
        {
            OleDbParameter p = new OleDbParameter { ParameterName = parameterName, Value = value };
            Add(p);
            return p;
        }
    }

    public class OleDbCommand
    {
        readonly string sql;
        readonly OleDbConnection conn;
        public readonly OleDbParameterCollection Parameters = new OleDbParameterCollection();
        public OleDbCommand(string cmdText, OleDbConnection connection) { sql = cmdText; conn = connection; }
        public int ExecuteNonQuery() { return conn.Db.Execute(sql, Parameters.ConvertAll(p => p.Value)); }
    }

    public class OleDbDataAdapter
    {
        readonly string sql;
        readonly OleDbConnection conn;
        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection) { sql = selectCommandText; conn = selectConnection; }
        public int Fill(DataTable dataTable) { return conn.Db.Fill(dataTable, sql); }
    }
}

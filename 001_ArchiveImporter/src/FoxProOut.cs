/*
 * Collects sales rows in memory and writes each batch as a new FoxPro free table through an OLE DB
 * connection. Open_Foxpro must succeed first, because it creates the output folder and the m_conn
 * that Write_New_File uses. Start_New_File clears the batch, and either Append method adds a row
 * to it. Write_New_File then names a table after the branch, terminal and time it is given, takes
 * its columns from the first row's table, and sizes the fields from the batch's values. Exceptions
 * raised while opening or while creating and filling the table are caught and reported as false.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Globalization;
using System.IO;

namespace Archive_Importer
{
    class FoxProOut
    {
        #region Class Variables

        /// <summary>
        /// Stays null until Open_Foxpro runs; without it, the commands in Write_New_File throw
        /// inside their try and the method returns false.
        /// </summary>
        public OleDbConnection m_conn;
        // Every batch is written as a new table in this folder, created when missing.
        public String sFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ObriMex", "BeltarixPosArchive");
        /// <summary>
        /// Holds references to the source rows rather than copies, so their values are read only
        /// when Write_New_File runs.
        /// </summary>
        List<DataSet1.salesRow> lBatch = new List<DataSet1.salesRow>();
        #endregion
        #region Public Functions
        public bool Open_Foxpro()
        {
            try
            {
                // CreateDirectory does nothing when the folder already exists, and it must run
                // before Open because the Data Source names this folder.
                Directory.CreateDirectory(sFolder);
                m_conn = new OleDbConnection("provider=vfpoledb.1;Data Source=\"" + sFolder + "\";Password=\"\"; Collating Sequence=MACHINE");
                m_conn.Open();
                // Sent once per connection, so SET NULL OFF applies to every table created
                // afterwards on it.
                OleDbCommand cmd = new OleDbCommand("SET NULL OFF", m_conn);
                cmd.ExecuteNonQuery();
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        public void Start_New_File()
        {
            // Write_New_File does not empty the list, so without this call between batches the
            // next file would repeat the earlier rows.
            lBatch = new List<DataSet1.salesRow>();
        }
        public void Append_Row_Archive(DataSet1.salesRow row)
        {
            lBatch.Add(row);
        }
        public void Append_Row_Sales(DataSet1.salesRow row)
        {
            // Behaves the same as Append_Row_Archive; both feed the one batch.
            lBatch.Add(row);
        }
        /// <summary>
        /// Writes the batch as a new table named from branch, terminal and DTFinal, e.g.
        /// 1_2_20140301_221500.dbf, with the source table's columns.
        /// </summary>
        public bool Write_New_File(int Branch, int Terminal, DateTime DTFinal)
        {
            // An empty batch gives false, the same as a failure, because the column list comes
            // from lBatch[0].
            if (lBatch.Count == 0) return false;
            // The name goes down to the second, so two batches with the same branch and terminal
            // that end in the same second get the same table name.
            String sTable = "`" + Branch + "_" + Terminal + "_" + DTFinal.ToString("yyyyMMdd_HHmmss") + "`";
            // The whole batch uses the first row's columns, so every row must come from a table
            // with the same columns.
            DataColumnCollection cols = lBatch[0].Table.Columns;
            String sFields = "", sNames = "", sMarks = "";
            foreach (DataColumn col in cols)
            {
                // sFields is empty only before the first column, and that decides the separator
                // for all three lists; for example, First plus a Branch of 1 in every row gives
                // "First L, Branch N(1,0)", "First, Branch" and "?, ?".
                String sep = sFields == "" ? "" : ", ";
                sFields += sep + col.ColumnName + " " + Field_Type(col);
                sNames += sep + col.ColumnName;
                sMarks += sep + "?";
            }
            try
            {
                // The CREATE and every INSERT share one try, so a failure partway leaves a table
                // that holds the rows inserted so far.
                OleDbCommand cmd = new OleDbCommand("CREATE TABLE " + sTable + " FREE (" + sFields + ")", m_conn);
                cmd.ExecuteNonQuery();
                foreach (DataSet1.salesRow row in lBatch)
                {
                    cmd = new OleDbCommand("INSERT INTO " + sTable + " (" + sNames + ") VALUES (" + sMarks + ")", m_conn);
                    // OLE DB binds ? markers by position, so the parameters are added in the same
                    // column order as sNames; a DBNull value is passed through as is.
                    foreach (DataColumn col in cols) cmd.Parameters.AddWithValue(col.ColumnName, row[col]);
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        #endregion
        /// <summary>
        /// The FoxPro field type for a column, sized to hold every value of the batch.
        /// </summary>
        private String Field_Type(DataColumn col)
        {
            if (col.DataType == typeof(bool)) return "L";
            if (col.DataType == typeof(DateTime)) return "T";
            if (col.DataType == typeof(int)) return "I";
            if (col.DataType == typeof(double)) return "B";
            // iWidth starts at 1, so a column whose values are all DBNull still gets a width of
            // one.
            int iDec = 0, iWidth = 1;
            foreach (DataSet1.salesRow row in lBatch)
            {
                if (row[col] is decimal)
                {
                    String s = ((decimal)row[col]).ToString(CultureInfo.InvariantCulture);
                    // A decimal keeps its scale, so 2.00m counts two places; values 1.5 and 2.25
                    // give iDec 2.
                    if (s.Contains(".")) iDec = Math.Max(iDec, s.Length - s.IndexOf('.') - 1);
                }
            }
            foreach (DataSet1.salesRow row in lBatch)
            {
                // This second pass needs the final iDec: with iDec 2, the value 123.5 formats as
                // "123.50", which has width 6, giving N(6,2); a minus sign counts toward the
                // width.
                if (row[col] is decimal) iWidth = Math.Max(iWidth, ((decimal)row[col]).ToString("F" + iDec, CultureInfo.InvariantCulture).Length);
                else if (!(row[col] is DBNull)) iWidth = Math.Max(iWidth, row[col].ToString().Length);
            }
            if (col.DataType == typeof(decimal)) return "N(" + iWidth + "," + iDec + ")";
            // A C field holds at most 254 characters, so wider strings become memo fields; a
            // widest PLU of 16 characters gives C(16).
            return iWidth > 254 ? "M" : "C(" + iWidth + ")";
        }
    }
}

/*
 * Reads Visual FoxPro tables through OLE DB into a typed sales table. Open_Foxpro connects to a
 * folder, and Load_File, which needs that connection, fills dtSales from one table in it.
 */
using System;
using System.Windows.Forms;
using System.Data.OleDb;

namespace Archive_Importer
{
    class FoxProIn
    {
        #region Class Variables

        public OleDbConnection m_conn;
        public DataSet1.salesDataTable dtSales;
        #endregion
        #region Public Functions
        public bool Open_Foxpro(String path)
        {
            try
            {

                // The folder is the data source, so a table is selected by its file path. SET
                // DELETED ON keeps records marked deleted out of later queries.
                m_conn = new OleDbConnection("provider=vfpoledb.1;Data Source=\"" + path + "\";Password=\"\"; Collating Sequence=MACHINE");
                m_conn.Open();
                OleDbCommand cmd = new OleDbCommand("SET NULL OFF", m_conn);
                cmd.ExecuteNonQuery();
                cmd = new OleDbCommand("SET DELETED ON", m_conn);
                cmd.ExecuteNonQuery();
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        public bool Load_File(String Filename)
        {
            // dtSales is replaced before the query, so a failed load leaves it empty instead of
            // holding the previous file.
            dtSales = new DataSet1.salesDataTable();
            try
            {

                OleDbDataAdapter sda_sales = new OleDbDataAdapter("SELECT * FROM `" + Filename + "`", m_conn);
                sda_sales.Fill(dtSales);
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
        #endregion
    }
}

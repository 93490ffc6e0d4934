/*
 * Lets the user pick a folder of archive .dbf tables, choose which ones to import, and write their
 * rows out again through FoxProOut as separate output files. Refresh_Available fills the checklist
 * from the folder. It shows the AllSales and Sales options only when those tables exist in the
 * sibling Data folder. butNext_Click opens one shared FoxProOut, loads each chosen table into
 * cFoxProIn.dtSales and hands it to Import_File_Archive or Import_File_Sales. Both methods split
 * the rows into groups wherever a row's First flag is set, and write each group with the Branch,
 * Terminal and DTFinal of its first row.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.IO;

namespace Archive_Importer
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// butNext_Click opens a new one for each source folder; the import methods read its
        /// dtSales after Load_File.
        /// </summary>
        FoxProIn cFoxProIn;
        /// <summary>
        /// Created once per import run and shared by every file imported in that run, so all groups
        /// go through the same output connection.
        /// </summary>
        FoxProOut cFoxProOut;

        public Form1()
        {
            InitializeComponent();
            // The default path is set before Refresh_Available so the checklist and sales options
            // are filled on first display.
            editPath.Text = "c:\\Touch\\Data";
            Refresh_Available();
            this.Text = "Beltarix Pos Archive Import";
            System.Reflection.Assembly asm = System.Reflection.Assembly.GetExecutingAssembly();
            System.Reflection.AssemblyName assemblyName = asm.GetName();
            // Get the Version property of the AssemblyName object.
            String V1, V2, V3, V4;
            V1 = assemblyName.Version.Major.ToString();
            V2 = assemblyName.Version.Minor.ToString();
            // Only the first character of Build and Revision is shown, e.g. build 4521 displays as
            // "4".
            V3 = assemblyName.Version.Build.ToString().Substring(0,1);
            V4 = assemblyName.Version.Revision.ToString().Substring(0,1);
            
                lblVersion.Text = "Version " + V1 + "." + V2 + "." + V3 + "." + V4 + "  (C) ObriMex 2012-2014";
        }

        private void Update_Controls()
        {
          // Import is enabled only when the path is non-empty and names an existing directory.
          butNext.Enabled = false;
          groupArchives.Visible = false;
          if(editPath.Text != "")
          {
            if(Directory.Exists(editPath.Text))
            {
              butNext.Enabled = true;
            }
          }
        }
      
        private void Refresh_Available()
        {
          listArchives.Items.Clear();
          String Data;

          // A missing folder leaves the checklist empty, but the sales options are still decided
          // below.
          if (Directory.Exists(editPath.Text))
          {
              DirectoryInfo di = new DirectoryInfo(editPath.Text);
              FileInfo[] fiArray = di.GetFiles("*.dbf");
              foreach (FileInfo fiFile in fiArray)
              {
                  Data = fiFile.Name;
                  listArchives.Items.Add(Data, false);
              }
          }
          // Replaces the last path segment with Data, e.g. c:\Touch\Archive gives c:\Touch\Data. A
          // path with no backslash after its first character skips this block and leaves both
          // checkboxes as they were.
          Data = editPath.Text.Trim();
          if (Data.LastIndexOf("\\") > 0)
          {
              Data = Data.Substring(0, Data.LastIndexOf("\\"));
              Data += "\\Data";
              if (File.Exists(Data + "\\AllSales.dbf"))
              {
                  chkAllSales.Visible = true;
              }
              else
              {
                  chkAllSales.Visible = false;
              }
              if (File.Exists(Data + "\\Sales.dbf"))
              {
                  chkSales.Visible = true;
              }
              else
              {
                  chkSales.Visible = false;
              }
          }
        }

        private void butAll_Click(object sender, EventArgs e)
        {
          for(int ii = 0; ii < listArchives.Items.Count; ii++)
          {
            listArchives.SetItemCheckState(ii,CheckState.Checked);
          }
        }

        private void butNone_Click(object sender, EventArgs e)
        {
          for (int ii = 0; ii < listArchives.Items.Count; ii++)
          {
            listArchives.SetItemCheckState(ii, CheckState.Unchecked);
          }
        }

        /// <summary>
        /// Trims the text before listing so Directory.Exists sees the cleaned path; this runs when
        /// focus leaves the box.
        /// </summary>
        private void editPath_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
          editPath.Text = editPath.Text.Trim();
          Refresh_Available();
        }

        private void butBrowse_Click(object sender, EventArgs e)
        {
          FolderBrowserDialog1.SelectedPath = editPath.Text;
          if (FolderBrowserDialog1.ShowDialog() == DialogResult.OK)
          {
            // Forward slashes become backslashes because the later path handling splits on the
            // last backslash.
            editPath.Text = FolderBrowserDialog1.SelectedPath.Replace('/', '\\');
          }
          Refresh_Available();
        }

        private void butExit_Click(object sender, EventArgs e)
        {
          Close();
        }

        private void butNext_Click(object sender, EventArgs e)
        {
          String sPath = editPath.Text;
          String Filename;
          // iCount only decides whether anything was chosen and counts a checked sales box even
          // when it is hidden; the Process flags below also require the box to be visible.
          int iCount = listArchives.CheckedItems.Count;
          if (chkAllSales.Checked == true) iCount++;
          if (chkSales.Checked == true) iCount++;
          if (iCount == 0)
          {
              MessageBox.Show("You have NOT selected and sales files to import.", "Invalid Operation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
          }
          else
          {
              bool ProcessAllSales = false;
              if (chkAllSales.Visible == true && chkAllSales.Checked == true) ProcessAllSales = true;
              bool ProcessSales = false;
              if (chkSales.Visible == true && chkSales.Checked == true) ProcessSales = true;
              // The main form stays hidden until cFormStatus.Finish returns, because Finish shows
              // the status window modally and waits for FINISHED.
              this.Hide();
              FormStatus cFormStatus = new FormStatus();
              cFormStatus.Show();

              cFoxProOut = new FoxProOut();
              cFoxProOut.Open_Foxpro();

              if (listArchives.CheckedItems.Count > 0)
              {

                  cFoxProIn = new FoxProIn();
                  // Every checked archive comes from editPath, so one connection serves all of
                  // them.
                  cFoxProIn.Open_Foxpro(editPath.Text);

                  cFormStatus.Add_Item("Importing (" + listArchives.CheckedItems.Count.ToString() + ") Archive Files");

                  for (int ctr = 0; ctr < listArchives.CheckedItems.Count; ctr++)
                  {
                      Filename = listArchives.CheckedItems[ctr].ToString();
                      cFormStatus.Add_Item("(" + (ctr + 1).ToString() + ") - " + Filename + " ....");
                      Import_File_Archive(sPath, Filename);
                      cFormStatus.Update_Item(" ", "Complete");
                  }
              }

              Filename = editPath.Text;
              // Keeps everything up to and including the last backslash and appends Data, e.g.
              // c:\Touch\Archive gives c:\Touch\Data. With no backslash the result is just "Data".
              Filename = Filename.Substring(0, Filename.LastIndexOf("\\") + 1);
              Filename += "Data";
              if (ProcessAllSales == true)
              {
                  // Each sales table gets a fresh FoxProIn on the Data folder. AllSales goes
                  // through the archive row handling, and Sales goes through the PLU-trimming
                  // path.
                  cFoxProIn = new FoxProIn();
                  cFoxProIn.Open_Foxpro(Filename);

                  cFormStatus.Add_Item("Importing AllSales File .... ");
                  Import_File_Archive(Filename, "AllSales.dbf");
                  cFormStatus.Update_Item(" ", "Complete");
              }
              if (ProcessSales == true)
              {
                  cFoxProIn = new FoxProIn();
                  cFoxProIn.Open_Foxpro(Filename);

                  cFormStatus.Add_Item("Importing Sales File .... ");
                  Import_File_Sales(Filename, "Sales.dbf");
                  cFormStatus.Update_Item(" ", "Complete");
              }


              cFormStatus.Finish();
              cFormStatus.Dispose();
              this.Show();
              this.BringToFront();
          }
        }

        /// <summary>
        /// Splits the table into groups, each starting at a row whose First is true or at the
        /// table's first row. Example: flags F,F,T,F give rows 0–1, written when row 2 is reached,
        /// then rows 2–3, written after the loop.
        /// </summary>
        private void Import_File_Archive(string path, string filename)
        {
            bool First = false;
            decimal dBranch = 0;
            decimal dTerminal = 0;
            DateTime DTFinal = DateTime.Now;
            cFoxProIn.Load_File(path + "\\" + filename);
            for (int ii = 0; ii < cFoxProIn.dtSales.Rows.Count; ii++)
            {
                if ((bool)cFoxProIn.dtSales.Rows[ii]["First"] == false)
                {
                    if (First == false)
                    {
                        cFoxProOut.Start_New_File();
                        // These values come from the group's first row and are used only when the
                        // group is written.
                        dBranch = (decimal)cFoxProIn.dtSales.Rows[ii]["Branch"];
                        dTerminal = (decimal)cFoxProIn.dtSales.Rows[ii]["Terminal"];
                        DTFinal = (DateTime)cFoxProIn.dtSales.Rows[ii]["DTFinal"];
                        First = true;
                    }
                    cFoxProOut.Append_Row_Archive((DataSet1.salesRow)cFoxProIn.dtSales.Rows[ii]);
                }
                else
                {
                    if (First == true)
                    {
                        // Writes the previous group before this First row starts a new one.
                        cFoxProOut.Write_New_File((int)dBranch, (int)dTerminal, DTFinal);
                    }
                    cFoxProOut.Start_New_File();
                    dBranch = (decimal)cFoxProIn.dtSales.Rows[ii]["Branch"];
                    dTerminal = (decimal)cFoxProIn.dtSales.Rows[ii]["Terminal"];
                    DTFinal = (DateTime)cFoxProIn.dtSales.Rows[ii]["DTFinal"];
                    cFoxProOut.Append_Row_Archive((DataSet1.salesRow)cFoxProIn.dtSales.Rows[ii]);
                    First = true;
                }
                // Lets the status window repaint while long tables are processed.
                Application.DoEvents();
            }
            // Writes the last open group; an empty table writes nothing.
            if (First == true)
            {
                cFoxProOut.Write_New_File((int)dBranch, (int)dTerminal, DTFinal);
            }
        }

        /// <summary>
        /// Uses the same grouping and writing order as Import_File_Archive, but rows are appended
        /// through Append_Row_Sales.
        /// </summary>
        private void Import_File_Sales(string path, string filename)
        {
            bool First = false;
            decimal dBranch = 0;
            decimal dTerminal = 0;
            DateTime DTFinal = DateTime.Now;
            cFoxProIn.Load_File(path + "\\" + filename);
            for (int ii = 0; ii < cFoxProIn.dtSales.Rows.Count; ii++)
            {
                DataRow dr = cFoxProIn.dtSales.Rows[ii];
                // PLU is cut to its first 14 characters in the loaded table before appending.
                // Every PLU value must have at least 14 characters, because Substring throws on
                // shorter ones.
                dr["PLU"] = dr["PLU"].ToString().Substring(0, 14);
                if ((bool)dr["First"] == false)
                {
                    if (First == false)
                    {
                        cFoxProOut.Start_New_File();
                        dBranch = (decimal)dr["Branch"];
                        dTerminal = (decimal)dr["Terminal"];
                        DTFinal = (DateTime)dr["DTFinal"];
                        First = true;
                    }
                    cFoxProOut.Append_Row_Sales((DataSet1.salesRow)dr);
                }
                else
                {
                    if (First == true)
                    {
                        cFoxProOut.Write_New_File((int)dBranch, (int)dTerminal, DTFinal);
                    }
                    cFoxProOut.Start_New_File();
                    dBranch = (decimal)dr["Branch"];
                    dTerminal = (decimal)dr["Terminal"];
                    DTFinal = (DateTime)dr["DTFinal"];
                    cFoxProOut.Append_Row_Sales((DataSet1.salesRow)dr);
                    First = true;
                }
            }
            if (First == true)
            {
                cFoxProOut.Write_New_File((int)dBranch, (int)dTerminal, DTFinal);
            }
        }

    }
}

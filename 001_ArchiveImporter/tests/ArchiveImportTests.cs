/*
 * Runs the importer against FoxPro tables built in a temporary folder for each test. Two archive
 * tables go through Form1's private Import_File_Archive, current sales go through the whole
 * butNext_Click path, and FoxProIn.Load_File is checked for the column types and nulls it returns.
 * Form1's private members are reached by reflection. Output is read back with the same FoxProIn
 * the program uses, via Rows, so source and output rows can be compared as strings.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Archive_Importer;
using FoxPro;
using Xunit;

public class ArchiveImportTests : IDisposable
{
    /// <summary>
    /// xUnit creates the class once per test, so each test gets its own folder, and Dispose removes
    /// that folder with everything in it.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "archive_tests_" + Guid.NewGuid().ToString("N"));
    /// <summary>
    /// VALUE is a column beyond DataSet1's five; since the assertions compare whole rows, the
    /// output files must carry every column of the loaded table.
    /// </summary>
    static readonly string[] Specs = { "FIRST L", "BRANCH N(3)", "TERMINAL N(3)", "DTFINAL T", "PLU C(16)", "VALUE N(8,2)" };

    public ArchiveImportTests() { Directory.CreateDirectory(dir); }
    public void Dispose() { Directory.Delete(dir, true); }

    /// <summary>
    /// Only the hour varies, so At(2) sets the time part of an output name to 020000.
    /// </summary>
    static DateTime At(int hour) { return new DateTime(2014, 3, 1, hour, 0, 0); }

    // Rows as FoxProIn loads them, one "v|v|..." string per row.
    static string[] Rows(string folder, string table)
    {
        // Reads the table the same way the importer does, then joins each row's values as
        // invariant text.
        FoxProIn fin = new FoxProIn();
        Assert.True(fin.Open_Foxpro(folder));
        Assert.True(fin.Load_File(table));
        return fin.dtSales.Rows.Cast<DataRow>()
            .Select(r => string.Join("|", r.ItemArray.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture)))).ToArray();
    }

    [Fact]
    public void Import_writes_one_file_per_batch_starting_at_First_rows()
    {
        string arch = Path.Combine(dir, "Archive"), outDir = Path.Combine(dir, "Out");
        Directory.CreateDirectory(arch);
        using (Table t = Table.Create(Path.Combine(arch, "A"), Specs))
        {
            // The table's first row opens a batch even though its First value is false.
            t.Append(false, 1m, 1m, At(1), "P1", 1.5m);
            t.Append(true, 1m, 2m, At(2), "P2", 2m);
            // This row has First false and Branch 9, so it must join the batch begun by the row
            // above, which is named 1_2 after that batch's first row.
            t.Append(false, 9m, 9m, At(9), "P3", 3m);
            t.Append(true, 1m, 3m, At(3), "P4", 4m);
        }
        using (Table t = Table.Create(Path.Combine(arch, "b"), Specs))
        {
            // The lower-case table name here is imported below as B.DBF, which checks that table
            // names match in any case.
            t.Append(true, 2m, 1m, At(4), "P5", 5m);
            t.Append(false, 2m, 1m, At(5), "P6", 6m);
            t.Append(true, 2m, 2m, At(6), "P7", 7m);
            // Record numbers count from 0, so this marks the third row, the First row for terminal
            // 2.
            t.Delete(2); // a deleted row must not start a fifth file
        }
        string[] a = Rows(arch, "A.dbf"), b = Rows(arch, "b");
        // Booleans and decimals appear in invariant text, the decimal keeping its N(8,2) scale as
        // 1.50, and PLU stays padded to its C(16) width.
        Assert.Equal("False|1|1|03/01/2014 01:00:00|P1              |1.50", a[0]);

        Form1 form = new Form1();
        FoxProIn fin = new FoxProIn();
        // Writes into the test folder instead of the shared application-data folder.
        FoxProOut fout = new FoxProOut { sFolder = outDir };
        Assert.True(fin.Open_Foxpro(arch));
        Assert.True(fout.Open_Foxpro());
        BindingFlags nonPublic = BindingFlags.NonPublic | BindingFlags.Instance;
        // Injects the opened connections so Import_File_Archive uses them rather than the form's
        // own.
        typeof(Form1).GetField("cFoxProIn", nonPublic).SetValue(form, fin);
        typeof(Form1).GetField("cFoxProOut", nonPublic).SetValue(form, fout);
        MethodInfo import = typeof(Form1).GetMethod("Import_File_Archive", nonPublic);
        import.Invoke(form, new object[] { arch, "A.dbf" });
        import.Invoke(form, new object[] { arch, "B.DBF" });
        form.Dispose();

        // Three batches come from A and one from b.
        Assert.Equal(4, Directory.GetFiles(outDir, "*.dbf").Length);
        Assert.Equal(new[] { a[0] }, Rows(outDir, "1_1_20140301_010000"));
        Assert.Equal(new[] { a[1], a[2] }, Rows(outDir, "1_2_20140301_020000"));
        Assert.Equal(new[] { a[3] }, Rows(outDir, "1_3_20140301_030000"));
        Assert.Equal(new[] { b[0], b[1] }, Rows(outDir, "2_1_20140301_040000"));
    }

    [Fact]
    public void Current_Sales_go_through_the_sales_import_which_cuts_PLU_to_14()
    {
        string arch = Path.Combine(dir, "Archive"), data = Path.Combine(dir, "Data");
        Directory.CreateDirectory(arch);
        Directory.CreateDirectory(data);
        // The table is placed in Data, beside the Archive folder that editPath names, and its
        // 16-digit PLU should come back cut to 14.
        using (Table t = Table.Create(Path.Combine(data, "Sales"), Specs))
            t.Append(true, 7m, 1m, At(8), "1234567890123456", 1m);
        BindingFlags nonPublic = BindingFlags.NonPublic | BindingFlags.Instance;
        Form1 form = new Form1();
        form.Show();
        ((Control)typeof(Form1).GetField("editPath", nonPublic).GetValue(form)).Text = arch.Replace('/', '\\');
        typeof(Form1).GetMethod("Refresh_Available", nonPublic).Invoke(form, null);
        ((CheckBox)typeof(Form1).GetField("chkSales", nonPublic).GetValue(form)).Checked = true;
        // FINISHED, once the status window waits for it
        Timer finish = new Timer { Interval = 100 };
        finish.Tick += (s, e) => Application.OpenForms.OfType<FormStatus>().FirstOrDefault(f => f.Modal)?.Close();
        finish.Start();
        typeof(Form1).GetMethod("butNext_Click", nonPublic).Invoke(form, new object[] { null, EventArgs.Empty });
        finish.Dispose();
        // The form's own FoxProIn still holds the loaded sales after the import.
        FoxProIn fin = (FoxProIn)typeof(Form1).GetField("cFoxProIn", nonPublic).GetValue(form);
        form.Dispose();
        Assert.Equal("12345678901234", fin.dtSales.Rows[0]["PLU"]);
        // This run writes to the real application-data folder, so the file named from branch 7,
        // terminal 1 and hour 8 is removed afterwards.
        string output = Path.Combine(new FoxProOut().sFolder, "7_1_20140301_080000.dbf");
        if (File.Exists(output)) File.Delete(output);
    }

    [Fact]
    public void Load_File_returns_the_provider_types_and_blank_dates_as_null()
    {
        // One field of each supported type, so the types Load_File reports can be checked.
        using (Table t = Table.Create(Path.Combine(dir, "Types"), "FIRST L", "BRANCH N(5,1)", "TERMINAL F(6,2)", "DTFINAL T",
            "PLU C(4)", "SOLD D", "QTY I", "PRICE Y", "RATE B", "NOTE M"))
        {
            t.Append(true, 12.5m, 3.25m, At(7), "AB", new DateTime(2014, 2, 3), 42, 1.2345m, 0.5, "memo text");
            // Only First is given and the other fields stay blank, which tests how empty D and T
            // fields read back.
            t.Append(false);
        }
        FoxProIn fin = new FoxProIn();
        Assert.True(fin.Open_Foxpro(dir));
        // The path is in upper case with a backslash and no extension, and must still resolve to
        // types.dbf.
        Assert.True(fin.Load_File(dir + "\\TYPES"));
        DataTable d = fin.dtSales;
        Assert.Equal(new[] { typeof(bool), typeof(decimal), typeof(decimal), typeof(DateTime), typeof(string), typeof(DateTime),
            typeof(int), typeof(decimal), typeof(double), typeof(string) }, d.Columns.Cast<DataColumn>().Select(c => c.DataType));
        // The currency field keeps four places (1.2345), and C(4) keeps its padding ("AB  ").
        Assert.Equal(new object[] { true, 12.5m, 3.25m, At(7), "AB  ", new DateTime(2014, 2, 3), 42, 1.2345m, 0.5, "memo text" },
            d.Rows[0].ItemArray);
        Assert.Equal(DBNull.Value, d.Rows[1]["DTFinal"]);
        // Column lookup in a DataTable ignores case, so "sold" finds the SOLD field.
        Assert.Equal(DBNull.Value, d.Rows[1]["sold"]);

        // A missing table and a missing folder must both give false instead of throwing.
        Assert.False(fin.Load_File("missing"));
        Assert.False(new FoxProIn().Open_Foxpro(Path.Combine(dir, "none")));
    }
}

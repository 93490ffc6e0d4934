Imports System.IO

' Module state (dstouch, m_conn, the log, the SQL connection) is shared by every test class, so classes run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The FoxPro side (module Touch) on a made-up Touch folder whose tables are made through the engine.
''' </summary>
Public Class TouchTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own empty folder under the temp path, removed again in Dispose.
    ''' </summary>
    Private ReadOnly sFolder As String = Path.Combine(Path.GetTempPath(), "touch-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(sFolder)
        Open_Log()
        ' The folder's version file starts at 8.8.066, exactly the version Verify_Version is asked
        ' for below.
        Make_Table("version", {"CVERSION C(10)"}, {"8.8.066"})
        Using t = FoxPro.Table.Create(Path.Combine(sFolder, "Groups"), "ID C(10)", "DESC C(30)")
            t.Append("G1", "Drinks")
            t.Append("G2", "Food")
            t.Append("G3", "Gone")
            ' The third record, G3, is deleted. Delete counts from zero here: the loader test
            ' finds G1 and G2 left, with "Food" second.
            t.Delete(2)
        End Using
        Make_Table("questions", {"NUMBER N(5)", "TITLE C(20)"}, {1D, "Size"})
        Make_Table("QuestionChoice", {"CQUESTID C(10)", "CCHOICE C(20)"}, {"Q1", "Large"}, {"Q1", "Small"})
        ' "Shop  " with trailing blanks and "SHOP" in capitals both count as Shop for
        ' Load_Stocks_Data, and "Store" does not.
        Make_Table("stocklevels", {"CUNIQUEID C(10)", "CLOCATION C(20)", "NLEVEL N(10,2)"}, {"S1", "Shop  ", 5D}, {"S1", "Store", 7D}, {"S2", "SHOP", 2D})
        Init_Touch(sFolder)
        ' dstouch is module state, so each test starts from an empty DataSet rather than one a
        ' previous test filled.
        dstouch = New DataSet
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The engine and the log are closed before the folder is deleted, so nothing still holds
        ' its files.
        Close_Foxpro()
        Close_Log()
        Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>
    ''' Make_Table is called again with the same name for version and tenders, so the tests rely on
    ''' Create replacing an existing table.
    ''' </summary>
    Private Sub Make_Table(sName As String, sFields() As String, ParamArray oRows()() As Object)
        Using t = FoxPro.Table.Create(Path.Combine(sFolder, sName), sFields)
            For Each oRow In oRows
                t.Append(oRow)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Open_Foxpro_Opens_The_Folder_And_Sets_The_Price_Level_Flags()
        Assert.True(Open_Foxpro())
        Assert.False(TouchPriceLevelTableFound)
        Assert.False(IODPriceLevelTableFound)
        Make_Table("PriceLevels", {"PLU C(14)", "NPRICELVL N(2)", "NPRICE N(10,2)"})
        Make_Table("stock", {"PLU C(14)", "PRICE1 N(10,2)", "PRICE2 N(10,2)"})
        Assert.True(Open_Foxpro())
        Assert.True(TouchPriceLevelTableFound)
        Assert.True(IODPriceLevelTableFound)
        ' Pointing the module at a folder that does not exist makes Open_Foxpro return False
        ' instead of throwing.
        Init_Touch(Path.Combine(sFolder, "missing"))
        Assert.False(Open_Foxpro())
    End Sub

    <Fact>
    Public Sub Verify_Version_Takes_This_Version_Or_Later_Only()
        Assert.True(Open_Foxpro())
        Assert.True(Verify_Version(sFolder, "8.8.066"))
        Make_Table("version", {"CVERSION C(10)"}, {"8.10.001"})
        ' "8.10.001" is accepted as later than "8.8.066", so the parts are compared as numbers: 10
        ' > 8, where text order would put "8.10" first.
        Assert.True(Verify_Version(sFolder, "8.8.066"))
        Make_Table("version", {"CVERSION C(10)"}, {"8.8.065"})
        Assert.False(Verify_Version(sFolder, "8.8.066"))
        ' With no version table at all, the check fails.
        File.Delete(Path.Combine(sFolder, "version.dbf"))
        Assert.False(Verify_Version(sFolder, "8.8.066"))
    End Sub

    <Fact>
    Public Sub Loaders_Fill_Dstouch_By_Name_Without_Deleted_Or_Repeated_Rows()
        Assert.True(Open_Foxpro())
        Load_Group_Data()
        ' Loading twice still gives two rows, so a reload replaces the table's contents rather
        ' than appending, and deleted G3 never appears.
        Load_Group_Data()
        Assert.Equal(2, dstouch.Tables("GROUPS").Rows.Count)
        ' The table is found as "GROUPS" and as "groups"; DataSet lookup ignores case when only
        ' one table matches.
        Assert.Equal("Food", dstouch.Tables("groups").Rows(1)("desc").Trim)
        Load_Question_Data()
        Assert.Equal(1, dstouch.Tables("questions").Rows.Count)
        Assert.Equal(2, dstouch.Tables("QuestionChoice").Rows.Count)
        ' A table the folder does not hold is left empty rather than missing.
        Load_Postsale_Data()
        Assert.Equal(0, dstouch.Tables("post_comments").Rows.Count)
    End Sub

    ''' <summary>
    ''' Only the presence of the LSPLITBILL column decides between tender versions 8 and 9.
    ''' </summary>
    <Fact>
    Public Sub Load_Tender_Data_Sets_The_Tender_Version_From_The_Columns()
        Assert.True(Open_Foxpro())
        Make_Table("tenders", {"TENDER C(20)"}, {"Cash"})
        Load_Tender_Data()
        Assert.Equal(8, IODTenderVersion)
        Make_Table("tenders", {"TENDER C(20)", "LSPLITBILL L"}, {"Cash", True})
        Load_Tender_Data()
        Assert.Equal(9, IODTenderVersion)
    End Sub

    <Fact>
    Public Sub Load_Chalkboard_Reads_The_Folder_Text()
        ' There is no chalkboard.rtf yet, so the load reports False.
        Assert.False(Load_Chalkboard(sFolder))
        File.WriteAllText(Path.Combine(sFolder, "chalkboard.rtf"), "{\rtf1 Soup of the day}")
        Assert.True(Load_Chalkboard(sFolder))
        ' rtftext holds the file's text exactly as written, RTF markup included.
        Assert.Equal("{\rtf1 Soup of the day}", rtftext)
    End Sub

    <Fact>
    Public Sub Load_Stocks_Data_Keeps_Only_The_Location()
        Assert.True(Open_Foxpro())
        Load_Stocks_Data("Shop")
        Assert.Equal(2, dstouch.Tables("StockLevels").Rows.Count)
        ' Rows keep file order, so the second kept row is S2's SHOP level of 2, after S1's "Shop
        ' " row.
        Assert.Equal(2D, CDec(dstouch.Tables("StockLevels").Rows(1)("nlevel")))
    End Sub

End Class

''' <summary>
''' IMPORT's Post Sale Comments stage, through Import.vb, from a made-up Touch folder into the SQL Server stand-in.
''' </summary>
<Collection("SqlServer")>
Public Class TouchImportRunTests
    Inherits CategoryTestBase

    Public Sub New(fixture As SqlServerFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Import_Postsale_Adds_The_Comments_Once()
        ' Two comments go in; after two imports each must appear once.
        Make("Post_Comments", "COMMENT C(40)", {"Thank you"}, {"See you soon"})
        ' The default instance Import.vb writes to.
        Dim frmStatus = Global.TouchImport.My.MyProject.Forms.Status
        frmStatus.Init()
        Import_Postsale()
        ' The status lines are captured after the first import only, so the assertion checks the
        ' "2 loaded" report of that run.
        Dim sLines() As String = CType(frmStatus.Controls("ListBox1"), Windows.Forms.ListBox).Items.Cast(Of String).ToArray
        Import_Postsale()
        frmStatus.Dispose()
        Assert.Equal({"Importing Beltarix Pos", "Loading Post Sale Comments .. 2 loaded", "Importing Post Sale Comments....Complete"}, sLines)
        Using c As New SqlClient.SqlConnection(db.ConnectionString)
            c.Open()
            ' Comments ending in " C7" are left out, and the rest are sorted so the order is
            ' fixed.
            Dim dr = New SqlClient.SqlCommand("SELECT Comment FROM Touch_PostSale WHERE Comment NOT LIKE '% C7' ORDER BY Comment", c).ExecuteReader
            Dim sComments As New List(Of String)
            While dr.Read
                sComments.Add(dr.GetString(0))
            End While
            Assert.Equal({"See you soon", "Thank you"}, sComments)
        End Using
    End Sub

End Class

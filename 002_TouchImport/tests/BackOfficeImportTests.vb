Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' A made-up Touch folder and the program's SQL connection to the stand-in, shared by the category tests.
''' Rows are read back with Q.
''' </summary>
Public MustInherit Class CategoryTestBase
    Implements IDisposable
    Protected ReadOnly db As SqlServerFixture
    ''' <summary>
    ''' A new GUID-named folder is made for each test-class instance, and Dispose deletes it with
    ''' its tables, so Make never finds tables left by another instance.
    ''' </summary>
    Protected ReadOnly sFolder As String = Path.Combine(Path.GetTempPath(), "cat-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The order matters. Init_Touch must set the path before Open_Foxpro opens it. dstouch must
    ''' exist before any Load_Table call, which reads dstouch.Tables. The folder is still empty
    ''' here, so Table_Found fails for pricelevels and stock and both price-level flags come out
    ''' False.
    ''' </summary>
    Protected Sub New(fixture As SqlServerFixture)
        db = fixture
        Directory.CreateDirectory(sFolder)
        Open_Log()
        Init_Touch(sFolder)
        dstouch = New DataSet
        Assert.True(Open_Foxpro())
        Init_Sql(db.Server, False, SqlServerFixture.User, SqlServerFixture.Password, SqlServerFixture.Database)
        Assert.True(Open_Sql())
    End Sub

    ''' <summary>
    ''' Teardown runs in the reverse order of setup, and the folder is deleted only after the FoxPro
    ''' connection to it is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close_Sql()
        Close_Foxpro()
        Close_Log()
        Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>Writes table sName with the fields (";"-separated specs) and rows.</summary>
    Protected Sub Make(sName As String, sFields As String, ParamArray oRows()() As Object)
        ' sFields is split on ';' only, so a spec such as "N(6,2)" keeps its comma. Each row gives
        ' the field values in order.
        Using t = FoxPro.Table.Create(Path.Combine(sFolder, sName), sFields.Split(";"c))
            For Each oRow In oRows
                t.Append(oRow)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Results come back as Object, so the tests below use CDec or CInt where a numeric column must
    ''' match a typed value.
    ''' </summary>
    Protected Function Q(sql As String, ParamArray values() As Object) As Object
        Return db.Q(sql, values)
    End Function
End Class

''' <summary>Tax rates, VAT shifts, groups, departments, suppliers, units and locations.</summary>
<Collection("SqlServer")>
Public Class BackOfficeImportTests
    Inherits CategoryTestBase

    Public Sub New(fixture As SqlServerFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Tax_Rates_And_VAT_Shifts_Import_Then_Update()
        ' There are two passes over the same Number values. The first inserts; the second must
        ' update, so Rate ends at 17.5 and the count stays at 2.
        For Each nRate As Decimal In {20D, 17.5D}
            ' nRate also feeds row 72's title ("Eat in 20", then "Eat in 17.5"). The title assert
            ' therefore shows that the row without a Cuniqueid was updated too.
            Make("vatrates", "NUMBER N(2);DESC C(20);RATE N(6,2);CUNIQUEID C(10)", {71D, "Standard", nRate, "TX1"}, {72D, "Zero", 0D, ""})
            Make("taxshiftprofiles", "NUMBER N(2);TITLE C(20);NFROMVAT N(2);NTOVAT N(2);CUNIQUEID C(10)",
                 {71D, "Take away", 71D, 72D, "VS1"}, {72D, "Eat in " & nRate, 72D, 71D, ""})
            Import_Tax()
        Next
        ' The second run finds the row with a Cuniqueid by it and the one without by Number.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Tax WHERE Number IN (71, 72)"))
        Assert.Equal(17.5D, CDec(Q("SELECT Rate FROM Touch_Tax WHERE Number=71")))
        Assert.Equal("Zero", Q("SELECT Description FROM Touch_Tax WHERE Number=72"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_VATShift"))
        Assert.Equal("Eat in 17.5", Q("SELECT Title FROM Touch_VATShift WHERE Number=72"))
        Assert.Equal(72, CInt(Q("SELECT Ntovat FROM Touch_VATShift WHERE Cuniqueid='VS1'")))
    End Sub

    <Fact>
    Public Sub Groups_Departments_And_Units_Fill_Both_Tables_Once()
        ' The second pass flips LNOSOSTK and LNOREFUND to True, raises C8BEER's HALO from 40 to 50
        ' and the C8CASE rate from 6 to 24. The asserts expect these later values, which shows
        ' that the update path ran.
        For Each bFlag As Boolean In {False, True}
            Make("groups", "ID C(10);CUNIQUEID C(10);EXPCODE C(10);LNOSOSTK L;LNOREFUND L;LDEFAULT L;DTLASTEDIT T",
                 {"C8DRINK", "CG1", "E1", bFlag, bFlag, True, New Date(2024, 5, 1)}, {"C8FOOD", "", "E2", False})
            Make("depart", "ID C(10);CUNIQUEID C(10);GROUP C(10);LALO N(8,2);HALO N(8,2);MAXDISC N(6,2);EXPCODE C(10);CTHEME C(10);ISAGEDEPT N(2);IMAINSTAY N(2);" &
                 "LWAVESOFT L;NWSBCOLOUR N(10);NWSFCOLOUR N(10);NSEQUENCE N(4);LWSCOSOL L;NTHBCOLOUR N(10);NTHFCOLOUR N(10);NLABWAREDP N(4);NLOYALTY N(4);LDEFAULT L",
                 {"C8BEER", "CD1", "C8DRINK", 0D, If(bFlag, 50D, 40D)}, {"C8CAKE", "", "C8FOOD"})
            Make("unitofsale", "ID C(10);PREFIX C(5);RATE N(3);CUNIQUEID C(10);LDFLTSELL L", {"C8PINT", "P", 1D, "CU1", True}, {"C8CASE", "C", If(bFlag, 24D, 6D), ""})
            ' Groups are imported before departments. Each department's GROUP names a group ID,
            ' and the asserts below resolve it to that group's GroupIdx.
            Import_Group()
            Import_Department()
            Import_Unit()
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Group WHERE ID LIKE 'C8%'"))
        Assert.Equal(True, Q("SELECT Lnosostk FROM Touch_Group WHERE ID='C8DRINK'"))
        Assert.Equal(True, Q("SELECT Lnorefund FROM Touch_Group WHERE ID='C8DRINK'"))
        ' The GUID key taken from Touch_Group must reappear in Prog_Group and as the parent of
        ' C8BEER in Prog_Department.
        Dim drinks As Guid = Q("SELECT GroupIdx FROM Touch_Group WHERE ID='C8DRINK'")
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Group WHERE ID_CODE LIKE 'C8%'"))
        Assert.Equal(drinks, Q("SELECT GroupIdx FROM Prog_Group WHERE ID_CODE='C8DRINK'"))
        ' Each department lies under its Touch group, under the same key in both tables.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Department WHERE ID LIKE 'C8%'"))
        Assert.Equal(50D, CDec(Q("SELECT Halo FROM Touch_Department WHERE ID='C8BEER'")))
        Assert.Equal(drinks, Q("SELECT GroupIdx FROM Prog_Department WHERE ID_CODE='C8BEER'"))
        Assert.Equal(Q("SELECT DepartmentIdx FROM Touch_Department WHERE ID='C8CAKE'"), Q("SELECT DepartmentIdx FROM Prog_Department WHERE ID_CODE='C8CAKE'"))
        Assert.Equal(Q("SELECT GroupIdx FROM Touch_Group WHERE ID='C8FOOD'"), Q("SELECT GroupIdx FROM Prog_Department WHERE ID_CODE='C8CAKE'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Unit WHERE ID LIKE 'C8%'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Unit WHERE ID_CODE LIKE 'C8%'"))
        Assert.Equal(24D, CDec(Q("SELECT Quantity FROM Prog_Unit WHERE ID_CODE='C8CASE'")))
    End Sub

    <Fact>
    Public Sub A_Blank_Group_Is_Skipped_And_The_Others_Import()
        ' Import_Group shows a message box for the blank row, so its loader and row importer run here directly.
        Make("groups", "ID C(10);CUNIQUEID C(10);EXPCODE C(10);LNOSOSTK L;LNOREFUND L;LDEFAULT L;DTLASTEDIT T",
             {"G8BLANK1", "BG1"}, {"  ", "BG2"}, {"G8BLANK2", "BG3"})
        Load_Group_Data()
        ' bBlankFound is module state that an earlier import may have set, so it is cleared before
        ' the rows run.
        bBlankFound = False
        ' Import_Touch_Group runs once per row in file order. The middle row, whose ID is only
        ' spaces, is expected to return False and set bBlankFound.
        Dim results = dstouch.Tables("groups").Rows.Cast(Of DataRow).Select(Function(r) Import_Touch_Group(r)).ToList()
        Assert.Equal({True, False, True}, results)
        Assert.True(bBlankFound)
        ' The blank row must leave no Touch_Group row behind (BG2), while both neighbours reach
        ' Prog_Group.
        Assert.Equal(0, Q("SELECT COUNT(*) FROM Touch_Group WHERE Cuniqueid='BG2'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Group WHERE ID_CODE LIKE 'G8BLANK%'"))
    End Sub

    <Fact>
    Public Sub Supplier_Address_Fields_Go_Where_Supplier_Options_Say()
        Make("supplier", "ID C(10);CUNIQUEID C(10);CONTACT C(20);CMAILBOX C(20);COMMENT C(20);LDEFAULT L;ADDR1 C(20);ADDR2 C(20);ADDR3 C(20);ADDR4 C(20);TELEPHONE C(15);FAX C(15);EMAIL C(30);URL C(30)",
             {"C8ACME", "CS1", "Bob", "", "", False, "1 High St", "Leeds Rd", "York", "YO1 1AA", "0123"}, {"C8BEST", "", "Ann", "", "", False, "2 Low St", "", "Hull", "HU1 1AA"})
        Dim sAddress As String = "SELECT Address1+'|'+Address2+'|'+Town+'|'+County+'|'+Postcode+'|'+Country FROM Prog_Supplier WHERE ID_CODE='C8ACME'"
        ' SupplierImport is shared module state. It is saved here and restored in Finally, so a
        ' failing assert cannot leave a changed mapping for later tests.
        Dim saved() As Integer = SupplierImport
        Try
            Import_Supplier()
            ' Under the starting mapping, ADDR1 to ADDR3 land in Address1, Address2 and Town and
            ' ADDR4 lands in Postcode. County and Country stay empty.
            Assert.Equal("1 High St|Leeds Rd|York||YO1 1AA|", Q(sAddress))
            ' Supplier Options reopens a field saved without a choice as none, and saves a typed text as -1.
            SupplierImport = {5, 3, 1, -1}
            Using dlg As New SupplierOptions
                Assert.Equal(-1, dlg.comboAddressField4.SelectedIndex)
                dlg.comboAddressField4.Text = "Head Office"
                ' The Next handler is private, so it is invoked through reflection to run the
                ' dialog's save without showing the form.
                GetType(SupplierOptions).GetMethod("butNext_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, {Nothing, Nothing})
            End Using
            Assert.Equal({5, 3, 1, -1}, SupplierImport)
            ' The second import overwrites C8ACME's address columns, emptying those no longer
            ' mapped. The count of two below shows that no duplicate row was added.
            Import_Supplier()
            Assert.Equal("|York||Leeds Rd||1 High St", Q(sAddress))
        Finally
            SupplierImport = saved
        End Try
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Supplier WHERE ID_CODE LIKE 'C8%'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Supplier WHERE ID LIKE 'C8%'"))
        ' C8BEST has no Cuniqueid, yet it must still carry one SupplierIdx in both tables.
        Assert.Equal(Q("SELECT SupplierIdx FROM Touch_Supplier WHERE ID='C8BEST'"), Q("SELECT SupplierIdx FROM Prog_Supplier WHERE ID_CODE='C8BEST'"))
    End Sub

    <Fact>
    Public Sub Locations_Fill_Touch_And_Organisation_Under_One_Key()
        ' The engineer password dialog stays in Form1; the import behind it is called directly.
        For Each sDesc As String In {"Shop", "Shop floor"}
            ' Only CDESC changes between the two passes, so the second pass must update C8SHOP in
            ' place.
            Make("stocklocations", "CUNIQUEID C(10);CTYPE C(5);CBRANCHID C(10);CCODE C(10);CDESC C(30);LDEFAULT L;NBRANCH N(3)",
                 {"CL1", "S", "B1", "C8SHOP", sDesc, True, 1D}, {"CL2", "W", "B1", "C8STORE", "Store", False, 1D})
            Import_Location()
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Location WHERE CCODE LIKE 'C8%'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Organisation_Location WHERE ID_CODE LIKE 'C8%'"))
        ' "Shop floor" is the second pass's description, so Organisation_Location was updated, not
        ' just filled once.
        Assert.Equal("Shop floor", Q("SELECT DESCRIPTION FROM Organisation_Location WHERE ID_CODE='C8SHOP'"))
        ' CL2 shows that a Touch location and its organisation row share one LocationIdx.
        Assert.Equal(Q("SELECT LocationIdx FROM Touch_Location WHERE CUNIQUEID='CL2'"), Q("SELECT LocationIdx FROM Organisation_Location WHERE ID_CODE='C8STORE'"))
    End Sub
End Class

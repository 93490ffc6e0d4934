''' <summary>
''' Stock items through Import_Stock (pricelevels.dbf present) and Import_Stock_Old (absent), each on a
''' fresh database, run twice: the second run updates. Item 1001 finds its supplier, department, tax, case unit and
''' level unit; item 1002 finds none and gets Default_Guid.
''' </summary>
<Collection("SqlServer")>
Public Class StockTests
    Inherits CategoryTestBase
    Implements IDisposable

    ''' <summary>
    ''' The item with PLU 1001 names SUP1, DRINKS and VAT code 1, so it should link to these three;
    ''' the item with PLU 1002 names none that exist.
    ''' </summary>
    Private ReadOnly gSup As Guid = Guid.NewGuid, gDept As Guid = Guid.NewGuid, gTax As Guid = Guid.NewGuid
    ''' <summary>
    ''' gCase is the only Prog_Unit row, with Quantity 12, the same as that item's CASEQTY; gEach is
    ''' the Touch_Unit named by its qtydes1 and qtydes2.
    ''' </summary>
    Private ReadOnly gEach As Guid = Guid.NewGuid, gCase As Guid = Guid.NewGuid

    Public Sub New(fixture As SqlServerFixture)
        ' MyBase.New must come first, so the reset runs inside its argument, before the base reads
        ' Server and ConnectionString, which a reset changes.
        MyBase.New(Fresh(fixture))
        Q("INSERT INTO Touch_Supplier (SupplierIdx, ID) VALUES (@g, 'SUP1')", "@g", gSup)
        Q("INSERT INTO Touch_Department (DepartmentIdx, ID) VALUES (@g, 'DRINKS')", "@g", gDept)
        Q("INSERT INTO Touch_Tax (TaxIdx, Number) VALUES (@g, 1)", "@g", gTax)
        Q("INSERT INTO Touch_Unit (UnitIdx, ID) VALUES (@g, 'EACH')", "@g", gEach)
        Q("INSERT INTO Prog_Unit (UnitIdx, Quantity) VALUES (@g, 12)", "@g", gCase)
        ' The fourth alternate has an empty ALTSKU and is expected to be left out, leaving three.
        Make("stockalt", "PLU C(14);ALTSKU C(20);PRILEV N(2);CUNIQUEID C(10)",
             {"1001", "ALT1", 1D, "A1"}, {"1001", "ALT2", 2D, "A2"}, {"1002", "ALT3", 1D, "A3"}, {"1002", "", 1D, "A4"})
    End Sub

    Private Shared Function Fresh(fixture As SqlServerFixture) As SqlServerFixture
        fixture.Reset()
        Return fixture
    End Function

    ' The rows made here would change other classes' counts, so a fresh database is left behind.
    Private Sub Dispose_Fresh() Implements IDisposable.Dispose
        MyBase.Dispose()
        ' The base is disposed before the reset so it is done with the old server.
        db.Reset()
    End Sub

    Private Shared Function Fields(sType As String, sNames As String) As String
        ' For example, Fields("D", "lastsold lastrece") gives "lastsold D;lastrece D".
        Return String.Join(";", sNames.Split(" "c).Select(Function(s) s & " " & sType))
    End Function

    ''' <summary>stock.dbf with every column the two row importers read; the keyed ones first.</summary>
    Private Sub Make_Stock(sDesc As String, nPrice1 As Decimal, sRef As String)
        ' Values fill fields in order: for the item with PLU 1001, price1 is nPrice1, price2 3,
        ' qty2 6, and qtydes1 and qtydes2 "EACH". The item with PLU 1002 gives VAT code 9 and
        ' unknown supplier and department codes.
        Make("stock", "PLU C(14);DESC C(30);SUPP C(10);DEPT C(10);SUPPCODE C(15);VATCODE N(2);CASEQTY N(6,2);COST N(10,2);" &
             Fields("N(10,2)", "price1 price2 price3 price4 price5 price6 qty2 qty3 qty4 qty5 qty6") & ";" &
             Fields("C(10)", "qtydes1 qtydes2 qtydes3 qtydes4 qtydes5 qtydes6 cuovlabel followon comment1 comment2 comment3 location opcomment photo remtext1 remtext2 saleslabel labelprn cwmgroup cwmplu cgroupid cuniqueid cmasterplu cdefloc ctheme mrcpinst") & ";" &
             Fields("N(10,2)", "pshift1 pshift2 pshift3 pshift4 pshift5 pshift6 question1 question2 question3 condiment1 condiment2 condiment3 stock min max stop mixmatch bonus kitchen opalert prnalert serialmin serialmax opening stockin stockout avgcost maxdisc loypoints custpts sales_qty casecost nuovqty nweight nonorder nghostsell nghostmsel nrepmargin nwsfcolour nwsbcolour nwsseq nrcpremote nthfcolour ifrequency ilabwareid nthbcolour nonorderu") & ";" &
             Fields("D", "lastsold lastrece lastorder lasttake") & ";" &
             Fields("L", "comprece compstock postsale takeout nonstock loyex redonrem shelf_lab prod_lab lweighable lghost lmodifier letopup lrecipe lonfly luncexport ltracking ndcstubs lrepair ldcmeasure lwsexclude lsageexcl lusepict lnontax ltrainee lnoreturn lwsconsol lascondi lusedmm lrcpdispla lrcpdtrain lvoucher lvchaccnt lvchticket lvchserial lfreqplu ldelivery lpackage linsurance leodprint lwghtbcode"),
             {"1001", sDesc, "SUP1", "DRINKS", sRef, 1D, 12D, 0.8D, nPrice1, 3D, 0D, 0D, 0D, 0D, 6D, 0D, 0D, 0D, 0D, "EACH", "EACH"},
             {"1002", "Crisps", "NOSUP", "NODEPT", "REF-B", 9D, 0D, 0.3D, 1D})
    End Sub

    ''' <summary>A value of item 1001's selling line, which the SQL names @s.</summary>
    Private Function Of1001(sql As String) As Object
        ' The inner Q finds the selling line of the item with barcode 1001, and its Guid becomes
        ' @s for the outer query.
        Return Q(sql, "@s", Q("SELECT StockSellIdx FROM Prog_Stock_Sell WHERE BARCODE='1001'"))
    End Function

    ''' <summary>What both paths leave after two runs: two items, each once, with their lookups and links.</summary>
    Private Sub Assert_Stock(nPrice1 As Decimal, iLevels As Integer)
        ' Two items after two runs, so the second run updated and did not add.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Stock"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Stock_Sell"))
        Assert.Equal("Cola Large", Q("SELECT Description FROM Prog_Stock WHERE ID_Code='1001'"))
        ' Trim allows for padding in the stored Alpha.
        Assert.Equal("Cola Large", Q("SELECT Alpha FROM Prog_Stock_Sell WHERE BARCODE='1001'").Trim)
        Assert.Equal(nPrice1, CDec(Q("SELECT Sell_Price FROM Prog_Stock_Sell WHERE BARCODE='1001'")))
        Assert.Equal(New Object() {gDept, gSup, gTax, gCase}, New Object() {Q("SELECT DepartmentIdx FROM Prog_Stock WHERE ID_Code='1001'"),
            Q("SELECT SupplierIdx FROM Prog_Stock WHERE ID_Code='1001'"), Q("SELECT TaxIdx FROM Prog_Stock WHERE ID_Code='1001'"),
            Q("SELECT PurchaseUnitIdx FROM Prog_Stock WHERE ID_Code='1001'")})
        Assert.Equal(New Object() {Default_Guid, Default_Guid, Default_Guid}, New Object() {Q("SELECT DepartmentIdx FROM Prog_Stock WHERE ID_Code='1002'"),
            Q("SELECT SupplierIdx FROM Prog_Stock WHERE ID_Code='1002'"), Q("SELECT TaxIdx FROM Prog_Stock WHERE ID_Code='1002'")})
        ' iLevels is 3 with the price-level file (its three rows) and 12 without, which fits six
        ' levels for each of the two items.
        Assert.Equal(iLevels, Q("SELECT COUNT(*) FROM Touch_PriceLevels"))
        Assert.Equal(nPrice1, CDec(Of1001("SELECT nPrice FROM Touch_PriceLevels WHERE nPriceLvl=1 AND StockSellIdx=@s")))
        Assert.Equal(gEach, Of1001("SELECT SellUnitIdx FROM Touch_PriceLevels WHERE nPriceLvl=2 AND StockSellIdx=@s"))
        ' Alternate codes once each; the blank one is left out.
        Assert.Equal(3, Q("SELECT COUNT(*) FROM Touch_SellAlt"))
        Assert.Equal(2, Of1001("SELECT COUNT(*) FROM Touch_SellAlt WHERE StockSellId=@s"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Prog_Stock_Supplier"))
        ' The supplier link takes the second run's reference code and the case unit.
        Assert.Equal("REF-A2", Q("SELECT Ref_Code FROM Prog_Stock_Supplier WHERE SupplierIdx=@g AND Last_PurchaseUnitIdx=@u", "@g", gSup, "@u", gCase))
        Assert.Equal(0.8D, CDec(Q("SELECT Current_Cost FROM Prog_Stock_Supplier WHERE SupplierIdx=@g", "@g", gSup)))
    End Sub

    <Fact>
    Public Sub Import_Stock_With_Price_Levels_Then_Updates()
        ' A number already in use is skipped: the items get the next free ones.
        Dim plu As New PLUControl(db.ConnectionString)
        ' This takes PLU number 1 first.
        plu.Blank_Record(Guid.NewGuid, 1)
        Make("pricelevels", "PLU C(14);NPRICELVL N(2);NPRICE N(10,2);SELLUNIT C(10);CUNIQUEID C(10);QTY N(6,2)",
             {"1001", 1D, 2.5D, "EACH", "P1"}, {"1001", 2D, 3D, "EACH", "", 2D}, {"1002", 1D, 1D, "", "P3"})
        Make_Stock("Cola", 2.5D, "REF-A")
        Assert.True(Open_Foxpro())
        ' The flag is checked after Open_Foxpro and must be True when pricelevels.dbf exists; the
        ' Import_Stock_Old test expects False.
        Assert.True(TouchPriceLevelTableFound)
        Import_Stock()
        Make("pricelevels", "PLU C(14);NPRICELVL N(2);NPRICE N(10,2);SELLUNIT C(10);CUNIQUEID C(10);QTY N(6,2)",
             {"1001", 1D, 2.75D, "EACH", "P1"}, {"1001", 2D, 3.25D, "EACH", "", 2D}, {"1002", 1D, 1D, "", "P3"})
        ' price1 is 9 here, yet the asserts expect 2.75, so with the file present the price-level
        ' row sets the sell price.
        Make_Stock("Cola Large", 9D, "REF-A2")
        Import_Stock()

        Assert_Stock(2.75D, 3)
        Assert.Equal(2.75D, CDec(Q("SELECT Sell_Price FROM Prog_Stock WHERE ID_Code='1001'")))
        Assert.Equal(gEach, Q("SELECT SellUnitIdx FROM Prog_Stock_Sell WHERE BARCODE='1001'"))
        Assert.Equal(3, Q("SELECT COUNT(*) FROM Touch_Sell"))
        Assert.Equal(New Object() {3.25D, 2D, gEach}, New Object() {CDec(Of1001("SELECT price2 FROM Touch_Sell WHERE StockSellIdx=@s")),
            CDec(Of1001("SELECT qty2 FROM Touch_Sell WHERE StockSellIdx=@s")), Of1001("SELECT unitidx2 FROM Touch_Sell WHERE StockSellIdx=@s")})
        Assert.Equal(2, Of1001("SELECT PLU_Number FROM Touch_Sell WHERE StockSellIdx=@s"))
        Assert.Equal(3, Q("SELECT PLU_Number FROM Touch_Sell t INNER JOIN Prog_Stock_Sell p ON t.StockSellIdx=p.StockSellIdx WHERE p.BARCODE='1002'"))
        ' Numbers 1 to 3 are taken, so between 1 and 10 the next free is 4; up to 3 none is free,
        ' giving -1.
        Assert.Equal(4L, plu.Get_Next_Plu(1, 10))
        Assert.Equal(-1L, plu.Get_Next_Plu(1, 3))
    End Sub

    <Fact>
    Public Sub Import_Stock_Old_Takes_Prices_1_To_6_From_The_Row_Then_Updates()
        Make_Stock("Cola", 2.5D, "REF-A")
        Assert.True(Open_Foxpro())
        Assert.False(TouchPriceLevelTableFound)
        Import_Stock_Old()
        Make_Stock("Cola Large", 2.75D, "REF-A2")
        Import_Stock_Old()

        Assert_Stock(2.75D, 12)
        ' price2 comes from the row's 3, and unitidx2 from qtydes2 "EACH".
        Assert.Equal(3D, CDec(Of1001("SELECT price2 FROM Touch_Sell WHERE StockSellIdx=@s")))
        Assert.Equal(gEach, Of1001("SELECT unitidx2 FROM Touch_Sell WHERE StockSellIdx=@s"))
        ' Two distinct numbers show each item kept one PLU across both runs.
        Assert.Equal(2, Q("SELECT COUNT(DISTINCT PLU_Number) FROM Touch_Sell"))
    End Sub

End Class

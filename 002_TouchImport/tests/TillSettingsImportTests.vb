''' <summary>
''' Operators, mix and match, hotcodes, reasons, exchange, commission, loyalty, customer display, tenders,
''' receipts and stock levels.
''' </summary>
<Collection("SqlServer")>
Public Class TillSettingsImportTests
    Inherits CategoryTestBase

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own till key and rows
    ''' filtered by TillIdx belong to that test alone.
    ''' </summary>
    Private ReadOnly till As Guid = Guid.NewGuid()

    ''' <summary>
    ''' xUnit injects the fixture shared by the "SqlServer" collection, and the base class keeps it.
    ''' </summary>
    Public Sub New(fixture As SqlServerFixture)
        MyBase.New(fixture)
    End Sub

    <Fact>
    Public Sub Operators_And_Mix_And_Match_Import_For_The_Till_Then_Update()
        ' Two passes over the same keys. The first pass inserts and the second must update in
        ' place, so the counts stay at 2 and the second pass's values win: Ann's password ends as
        ' 222, not 111.
        For Each sPassword As String In {"111", "222"}
            ' Rows may give fewer values than there are fields; Bob supplies only ID and PASSWORD.
            Make("operator", "ID C(10);PASSWORD C(10);HOTCODE C(10);ACTIVE L;REPORT L;BACKOFFICE L;TRAINING L;SIGNON C(10);CASH_DRW N(3);LSCHANGES L;" &
                 "MSMALLOWED M;NDEFSCREEN N(3);MTERMINALS M;CTITLE C(10);CQUAL C(10);LUNCEXPORT L;NSALEITEMS N(5);NSALETOTAL N(10,2);NTERMINAL N(3);" &
                 "CWSEMPID C(10);CWSGRPID C(10);MPICTURE M;LCASHIER L;LTRAINEE L;LDISABLE L;CGROUP C(10);CFOLLOWON C(10);NSALESLINE N(5);LWAVESOFT L",
                 {"Ann", sPassword, "H1", True}, {"Bob", "333"})
            Make("mixandmatchoffers", "CUNIQUEID C(10);NTYPE N(2);CDESC C(30);NFIXEDAM N(8,2);NAMOFF N(8,2);NAMDISC N(3);LFREE L;NUNIQUE N(2);DSTARTDATE D;DENDDATE D;" &
                 "CSTARTTIME C(5);CENDTIME C(5);LONSTOP L;MGROUP1 M;MGROUP2 M;MGROUP3 M;MGROUP4 M;MGROUP5 M;NQTY1 N(3);NQTY2 N(3);NQTY3 N(3);NQTY4 N(3);NQTY5 N(3);" &
                 "LUNIQUE1 L;LUNIQUE2 L;LUNIQUE3 L;LUNIQUE4 L;LUNIQUE5 L;LMONDAY L;LTUESDAY L;LWEDNESDAY L;LTHURSDAY L;LFRIDAY L;LSATURDAY L;LSUNDAY L;NPRIORITY N(3)",
                 {"MM1", 1D, "3 for 2 " & sPassword, 0D, 0D, 0D, True, 0D, New Date(2024, 1, 1), New Date(2024, 12, 31), "09:00", "17:30"}, {"MM2", 2D, "Meal deal"})
            ' Both imports take the till, which is why the assertions below filter on TillIdx.
            Import_Operator(till)
            Import_MixMatch(till)
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Operator WHERE TillIdx=@t", "@t", till))
        Assert.Equal("222", Q("SELECT Password FROM Touch_Operator WHERE TillIdx=@t AND ID='Ann'", "@t", till))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_MixMatch WHERE TillIdx=@t", "@t", till))
        ' The description carries the pass's password, so "3 for 2 222" proves the second pass
        ' rewrote MM1 rather than adding a row beside it.
        Assert.Equal("3 for 2 222", Q("SELECT cdesc FROM Touch_MixMatch WHERE TillIdx=@t AND cuniqueid='MM1'", "@t", till))
        ' The C(5) text "17:30" reads back as a SQL time value, which the reader returns as a
        ' TimeSpan.
        Assert.Equal(New TimeSpan(17, 30, 0), Q("SELECT cendtime FROM Touch_MixMatch WHERE TillIdx=@t AND cuniqueid='MM1'", "@t", till))
    End Sub

    <Fact>
    Public Sub Hotcodes_Reasons_Exchange_Commission_Loyalty_And_Display_Import_Then_Update()
        ' A till whose reason texts the reason titles replace.
        Q("INSERT INTO Till_ECR (TillIdx, TillName, ECR_Type) VALUES (@t, 'C9 till', 7) INSERT INTO Touch_Texts (TillIdx, TextType, SubItemNumber, ECR_Alpha) VALUES (@t, 3, 1, 'old')", "@t", till)
        ' As with operators, the "one" pass inserts and the "two" pass must overwrite, so every
        ' changed value is tagged with its pass.
        For Each sText As String In {"one", "two"}
            Make("hotcodes", "HOTCODE C(10);ACTION C(40)", {"F1", "Open drawer " & sText}, {"F2", "Void"})
            ' The header holds TITLE and REASON1 to REASON24. The second row's blank title tests a
            ' line that has no title of its own.
            Make("reasons", "TITLE C(20);" & String.Join(";", Enumerable.Range(1, 24).Select(Function(i) "REASON" & i & " C(20)")), {"Voids", "Wrong item " & sText}, {"", "Spilt"})
            ' EUR's rate moves from 1.1 to 1.2 between passes; USD's stays, so only EUR shows
            ' whether updates land.
            Make("exchange", "CURRENCY C(10);RATE N(8,4);MINDENOM N(8,2);ALLOWCHG L", {"EUR", If(sText = "one", 1.1D, 1.2D), 0.01D, True}, {"USD", 1.3D})
            Make("comm_names", "COMM_NAME C(20);EXP_CODE C(10)", {"Waiters", "W" & sText}, {"Bar", "B"})
            ' Only the second rate line changes (7 then 8), and it is checked by LineNumber=2
            ' below.
            Make("comm_rates", "FROM_AMT N(10,2);TO_AMT N(10,2);RATE N(6,2)", {0D, 100D, 5D}, {100D, 1000D, If(sText = "one", 7D, 8D)})
            Make("loyaltypointsprofiles", "CUNIQUEID C(10);CNAME C(20);LMONDAY L;LTUESDAY L;LWEDNESDAY L;LTHURSDAY L;LFRIDAY L;LSATURDAY L;LSUNDAY L;" &
                 "CMOSTIME C(5);CMOENDTIME C(5);CTUSTIME C(5);CTUENDTIME C(5);CWESTIME C(5);CWEENDTIME C(5);CTHSTIME C(5);CTHENDTIME C(5);CFRSTIME C(5);" &
                 "CFRENDTIME C(5);CSASTIME C(5);CSAENDTIME C(5);CSUSTIME C(5);CSUENDTIME C(5);MGROUPS M;NMULTIPLY N(3);LONSTOP L;NPRIORITY N(3);NMINSALET N(8,2);MGRPDEPT M",
                 {"LP1", "Double " & sText, True}, {"LP2", "Weekend"})
            Make("custdisp", "MESSAGE C(40)", {"Welcome " & sText}, {"Thank you"})
            ' These imports take no till, so their results are checked across whole tables rather
            ' than by TillIdx.
            Import_Hotcode()
            Import_Reason()
            Import_Exchange()
            Import_Commission()
            Import_Loyalty()
            Import_CustDisp()
        Next
        ' Each table must hold exactly two rows after two passes of two rows; four would mean the
        ' second pass appended.
        For Each sTable As String In {"Touch_Hotcode", "Touch_Reason", "Touch_Exchange", "Touch_CommName", "Touch_CommRate", "Touch_LoyaltyPointProfiles", "Touch_CustDisp"}
            Assert.Equal(2, Q("SELECT COUNT(*) FROM " & sTable))
        Next
        Assert.Equal("Open drawer two", Q("SELECT Action FROM Touch_Hotcode WHERE Hotcode='F1'"))
        ' Reasons, commission rates and display lines are numbered by their position; the blank title is line 2.
        Assert.Equal("Wrong item two", Q("SELECT Reason1 FROM Touch_Reason WHERE LineNumber=1"))
        Assert.Equal("Spilt", Q("SELECT Reason1 FROM Touch_Reason WHERE LineNumber=2"))
        ' The 'old' text inserted above for this till (type 3, item 1) now holds the first reason
        ' row's title.
        Assert.Equal("Voids", Q("SELECT ECR_Alpha FROM Touch_Texts WHERE TillIdx=@t", "@t", till))
        Assert.Equal(1.2D, CDec(Q("SELECT Rate FROM Touch_Exchange WHERE Currency='EUR'")))
        Assert.Equal("Wtwo", Q("SELECT EXP_Code FROM Touch_CommName WHERE Comm_Name='Waiters'"))
        Assert.Equal(8D, CDec(Q("SELECT Rate FROM Touch_CommRate WHERE LineNumber=2")))
        Assert.Equal("Double two", Q("SELECT CNAME FROM Touch_LoyaltyPointProfiles WHERE CUNIQUEID='LP1'"))
        Assert.Equal("Welcome two", Q("SELECT Message FROM Touch_CustDisp WHERE LineNumber=1"))
    End Sub

    <Fact>
    Public Sub Old_And_Version_9_Tenders_Import_With_Their_Own_Commands()
        ' These are the 24 fields of the older tender layout, without the six added at the end of
        ' the second file.
        Const sOld As String = "TENDER C(20);LOWAMOUNT N(10,2);HIGHAMOUNT N(10,2);CHANGE N(10,2);MANAGER N(10,2);COMPULSORY N(10,2);DRAWER L;REFUNDS L;ACTIVE L;" &
            "NDECLARE N(2);TOTAL_TYPE N(2);COMP_RECE N(2);CBANKACC C(10);CALTTEXT C(20);LMONEYHELD L;MTERMINALS M;LCOMPCUST L;LCASHDRWLT L;NCASHDRWLT N(10,2);" &
            "LISSUECRED L;MCASHDRWTX M;LWAVESOFT L;NWSID N(3);LACCOUNT L"
        ' Only Cash gives any amounts; Card gives just its name.
        Make("tenders", sOld, {"Cash", 0D, 500D}, {"Card"})
        Import_Tender()
        ' With the older field list, the import reports tender version 8.
        Assert.Equal(8, IODTenderVersion)
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Tender"))
        ' The Cheque row fills all 30 fields, so its last value, True, lands in LSPLITBILL.
        Make("tenders", sOld & ";LIMOVO L;LRESPRO L;LYOYO L;NFCOLOUR N(8);NBCOLOUR N(8);LSPLITBILL L", {"Cash", 0D, 900D}, {"Cheque", 0D, 0D, 0D, 0D, 0D, False, False, False, 0D, 0D, 0D, "", "", False, "", False, False, 0D, False, "", False, 0D, False, False, False, False, 0D, 0D, True})
        Import_Tender()
        ' Adding the six trailing fields moves the version to 9.
        Assert.Equal(9, IODTenderVersion)
        ' Still two rows although the second row changed from Card to Cheque, so the second file's
        ' rows replace the first's instead of joining them.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Tender"))
        ' Cash's high amount moves from 500 to 900 on the first line.
        Assert.Equal(900D, CDec(Q("SELECT Highamount FROM Touch_Tender WHERE LineNumber=1")))
        Assert.Equal(True, Q("SELECT Lsplitbill FROM Touch_Tender WHERE Tender='Cheque'"))
    End Sub

    <Fact>
    Public Sub Receipt_Lines_Import_For_The_Till_Then_Update()
        ' "Thanks" is overwritten by "Thank you" on the second pass, while the second, blank line
        ' repeats unchanged.
        For Each sText As String In {"Thanks", "Thank you"}
            Make("receipt", "RECEIPTTEX C(40);LINESIZE L;NSIZE N(2)", {sText, True, 2D}, {"", False, 1D})
            Import_Receipt(till)
        Next
        ' The blank second line is found again by its line number, not by its text.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Receipt WHERE TillIdx=@t", "@t", till))
        Assert.Equal("Thank you", Q("SELECT ReceiptText FROM Touch_Receipt WHERE TillIdx=@t AND LineNumber=1", "@t", till))
    End Sub

    <Fact>
    Public Sub Stock_Levels_Overwrite_Then_Add_At_The_Tills_Location()
        ' Fresh keys for the till's location, the stock item and its sell row, so the levels
        ' checked below are only this test's.
        Dim location As Guid = Guid.NewGuid(), stock As Guid = Guid.NewGuid(), sell As Guid = Guid.NewGuid()
        ' The till sits at the location, and the sell row ties stock item @k to PLU 99001 and
        ' cuniqueid C9SL1, the key the level rows use.
        Q("INSERT INTO Till_ECR (TillIdx, TillName, ECR_Type, LocationIdx) VALUES (@t, 'C9 stock till', 1, @l) " &
          "INSERT INTO Prog_Stock_Sell (StockSellIdx, StockIdx) VALUES (@s, @k) INSERT INTO Touch_Sell (StockSellIdx, PLU_Number, cuniqueid) VALUES (@s, 99001, 'C9SL1')",
          "@t", till, "@l", location, "@s", sell, "@k", stock)
        Make("stocklocations", "CUNIQUEID C(10);CCODE C(10);CDESC C(30);LDEFAULT L", {"CL1", "STORE", "Store", False}, {"CL2", "SHOP", "Shop", True})
        ' C9SL1 has a SHOP level of 5 and a STORE level of 9. C9NONE has no sell row, so no stock
        ' item matches it.
        Make("stocklevels", "CUNIQUEID C(10);CLOCATION C(20);NLEVEL N(10,2)", {"C9SL1", "SHOP", 5D}, {"C9SL1", "STORE", 9D}, {"C9NONE", "SHOP", 4D})
        Import_Stocks(till, False)
        ' Importing twice without adding still leaves 5, not 10: with False the level is
        ' overwritten.
        Import_Stocks(till, False)
        Assert.Equal(5D, CDec(Q("SELECT CurrentStockLevel FROM Status_Current_Stock_By_Location WHERE LocationIdx=@l AND StockIdx=@k", "@l", location, "@k", stock)))
        ' With True the imported 5 is added to the 5 already there, giving 10.
        Import_Stocks(till, True)
        Assert.Equal(10D, CDec(Q("SELECT CurrentStockLevel FROM Status_Current_Stock_By_Location WHERE LocationIdx=@l AND StockIdx=@k", "@l", location, "@k", stock)))
        ' One movement row per imported level of a known item, each with its own MovementIdx.
        Assert.Equal(3, Q("SELECT COUNT(DISTINCT MovementIdx) FROM Transaction_Movement WHERE Destination_LocationIdx=@l AND StockIdx=@k AND Quantity=5", "@l", location, "@k", stock))
    End Sub
End Class

Imports System.IO

''' <summary>
''' Questions, price shifts, condiments, screens, open prices, customers, customer groups, chalkboard,
''' post sale comments, menus, enquiry display and charge sheets, each imported twice from a made-up Touch table
''' through Import.vb; the second run must update the rows the first one wrote.
''' </summary>
<Collection("SqlServer")>
Public Class ScreenAndCustomerImportTests
    Inherits CategoryTestBase
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own till Guid and the
    ''' TillIdx filters count only that test's rows.
    ''' </summary>
    Private ReadOnly till As Guid = Guid.NewGuid()

    Public Sub New(fixture As SqlServerFixture)
        MyBase.New(fixture)
    End Sub

    ''' <summary>Specs "NAME1 spec;NAME2 spec;..." for sName1..sNameN (e.g. OPTION1..OPTION16).</summary>
    Private Shared Function Numbered(sName As String, sSpec As String, n As Integer) As String
        ' For example, Numbered("OPTION", "C(20)", 3) gives "OPTION1 C(20);OPTION2 C(20);OPTION3
        ' C(20)".
        Return String.Join(";", Enumerable.Range(1, n).Select(Function(i) sName & i & " " & sSpec))
    End Function

    Private Shared Function Specs(sSpec As String, sNames As String) As String
        ' For example, Specs("L", "SUNDAY MONDAY") gives "SUNDAY L;MONDAY L"; names are split on
        ' single spaces, so a double space would yield an empty field name.
        Return String.Join(";", sNames.Split(" "c).Select(Function(s) s & " " & sSpec))
    End Function

    <Fact>
    Public Sub Questions_Import_Then_Update_With_Min_And_Max_In_Place()
        ' Each pass changes only the text, so the first pass inserts and the second must update
        ' those same rows: counts stay at 2 and the text ends as the second value.
        For Each sText In {"Size", "Sizes"}
            ' The second row gives fewer values than there are fields and a blank CUNIQUEID, so it
            ' can only be matched by its number.
            Make("questions", "CUNIQUEID C(4);NUMBER N(4);TITLE C(20);QUESTION C(30);FREETEXT N(1);TYPE N(1);MIN N(3);MAX N(3);UNIQUE L;LDONOTPRNT L;LSURVEY L;NMINAGE N(3)",
                 {"C7Q1", 71D, sText, "How big?", 0D, 1D, 1D, 3D}, {"", 72D, "Side", "Which side?"})
            Make("questionchoice", "CQUESTID C(4);CUNIQUEID C(4);CCHOICE C(20)", {"C7Q1", "C7C1", "Large " & sText}, {"C7Q1", "C7C2", "Small"})
            Import_Question()
            ' Min and max are checked inside the loop, so they must be 1 and 3 after the insert
            ' and again after the update.
            Assert.Equal({1, 3}, {CInt(Q("SELECT [min] FROM Touch_Question WHERE QuestionNumber = 71")), CInt(Q("SELECT [max] FROM Touch_Question WHERE QuestionNumber = 71"))})
        Next
        ' The question without a Cuniqueid is found again by its number.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Question WHERE QuestionNumber IN (71, 72)"))
        Assert.Equal("Sizes", Q("SELECT Title FROM Touch_Question WHERE QuestionNumber = 71"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_QuestionChoice WHERE CQUESTID = 'C7Q1'"))
        ' The choice is matched by its CUNIQUEID, so C7C1 keeps one row and takes the second
        ' pass's text.
        Assert.Equal("Large Sizes", Q("SELECT CCHOICE FROM Touch_QuestionChoice WHERE CUNIQUEID = 'C7C1'"))
    End Sub

    <Fact>
    Public Sub Price_Shifts_Condiments_And_Open_Prices_Import_Then_Update()
        For Each sText In {"Happy", "Happier"}
            Make("priceshift", "CUNIQUEID C(4);NUMBER N(4);TITLE C(20);PLEVEL N(2);STARTDATE D;ENDDATE D;STARTTIME C(8);ENDTIME C(8);" &
                 Specs("L", "SUNDAY MONDAY TUESDAY WEDNESDAY THURSDAY FRIDAY SATURDAY LONSTOP") & ";MPLU C(10)",
                 {"C7S1", 71D, sText, 2D, #1/1/2020#, #12/31/2030#, "17:00:00", "19:00:00", True}, {"", 72D, "Late", 3D, Nothing, Nothing, "22:00:00", "23:00:00"})
            ' Only OPTION1 is filled in each condiment row; the other fifteen options are left out
            ' of the values.
            Make("condi", "NUMBER N(4);TITLE C(20);" & Numbered("OPTION", "C(20)", 16) & ";COMPULSORY L", {71D, sText, "Ketchup"}, {72D, "Dips", "Mayo"})
            ' The prefix-27 length goes from 4 to 5 between passes; the prefix-28 row has a blank
            ' CUNIQUEID.
            Make("open_price", "CUNIQUEID C(4);PREFIX C(4);PRI_LEN N(2)", {"C7O1", "27", If(sText = "Happy", 4D, 5D)}, {"", "28", 4D})
            ' The three importers run one after another on each pass, each reading its own table
            ' made above.
            Import_Shift()
            Import_Condiment()
            Import_Open()
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Shift WHERE ShiftNumber IN (71, 72)"))
        Assert.Equal("Happier", Q("SELECT Title FROM Touch_Shift WHERE ShiftNumber = 71"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Condiment WHERE CondimentNumber IN (71, 72)"))
        Assert.Equal("Happier", Q("SELECT Title FROM Touch_Condiment WHERE CondimentNumber = 71"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_OpenPrice WHERE Prefix IN ('27', '28')"))
        ' Reading 5 here, with only two prefix rows in total, proves the first open-price row was
        ' updated rather than added again.
        Assert.Equal(5, CInt(Q("SELECT pri_len FROM Touch_OpenPrice WHERE Prefix = '27'")))
    End Sub

    <Fact>
    Public Sub Screens_Import_For_The_Till_Then_Update()
        ' Charge-sheet and department buttons share this one field list.
        Dim sButtons As String = "NBUTTONNO N(4);CUNIQUEID C(4);CACTION C(20);FORECOLOUR N(8);BACKCOLOUR N(8);CCAPTION C(20);CFONT C(20);NFONTSIZE N(3);LBOLD L;LITALIC L;LVISIBLE L;CPASSWORD C(10);DUPDATED T;NWIDTH N(4);CTHEME C(10)"
        For Each sText In {"Beer", "Beers"}
            ' Only the leading fields are given in each row; LINE1 carries the changing text.
            Make("button", "NBUTTONNO N(4);NPAGENO N(4);INFO C(20);FORECOLOUR N(8);BACKCOLOUR N(8);LINE1 C(20);LINE2 C(20);LINE3 C(20);FONT C(20);SIZE N(3);BOLD L;ITALIC L;HEIGHT N(4);WIDTH N(4);VISIBLE L;PASSWORD C(10);NBUTTONW N(4);NBUTTONH N(4);MTERMINALS C(20);LACTIVE L;DUPDATED T;CTHEME C(10);NTYPE N(2)",
                 {1D, 1D, "PLU 1", 0D, 255D, sText}, {2D, 1D, "PLU 2", 0D, 255D, "Wine"})
            Make("chargesheetbuttons", sButtons, {1D, "C7B1", "Sheet 1", 0D, 0D, sText}, {2D, "C7B2", "Sheet 2"})
            Make("departmentbuttons", sButtons, {1D, "C7D1", "Dept 1", 0D, 0D, sText}, {2D, "C7D2", "Dept 2"})
            ' Each screen title row is a page; the assert below expects the first row to land as
            ' PageNo 0.
            Make("screen_titles", "TITLE C(20);NNOBUTTONS N(3);LACTIVE L", {sText, 20D, True}, {"Food", 20D, True})
            ' The till Guid is passed in, and every assert on these four tables filters by it.
            Import_Screen(till)
        Next
        For Each sTable In {"Touch_Button", "Touch_ChargeSheetButtons", "Touch_DepartmentButtons", "Touch_ScreenTitles"}
            Assert.Equal(2, Q("SELECT COUNT(*) FROM " & sTable & " WHERE TillIdx = @t", "@t", till))
        Next
        Assert.Equal("Beers", Q("SELECT Line1 FROM Touch_Button WHERE TillIdx = @t AND Nbuttonno = 1", "@t", till))
        Assert.Equal("Beers", Q("SELECT Ccaption FROM Touch_DepartmentButtons WHERE TillIdx = @t AND Nbuttonno = 1", "@t", till))
        Assert.Equal("Beers", Q("SELECT Title FROM Touch_ScreenTitles WHERE TillIdx = @t AND PageNo = 0", "@t", till))
    End Sub

    Private Sub Make_Customers(sName As String, ParamArray oRows()() As Object)
        ' Two fixed customers are always built, C7K1 named sName and C7K2 named Bob; extra rows
        ' from oRows are appended after them by Concat. That is why the blank-id test's extra row
        ' is third.
        Make("customer", "ID C(4);CUNIQUEID C(4);" & Specs("C(10)", "NAME ADDR1 ADDR2 TOWN COUNTY POSTCODE TEL FOLLOWON COMMENTS FAX EMAIL PHOTO CARD_INFO TEL2 CCUSTGRP CMOBILE " &
             "CCENSUS CADDR3 CCOUNTRY CSTATEPC CTITLE CFNAME CMNAME CLNAME CKNOWNAS CSALUTATIO CPARTNER CPNUMBER CINTERESTS CCONTACTBY CUDF1 CUDF2 CUDF3 CUDFMS1 " &
             "CPHONECTY CPHONEAREA CPHONECTY2 CPHONEARE2 CFAXCTY CFAXAREA CMOBCTY CMOBAREA CGENDER CFINGER CUDF4 CUDFMS2 CHISBDAYD CHISBDAYM CHISBDAYY CHERBDAYD " &
             "CHERBDAYM CHERBDAYY CWEDDAYD CWEDDAYM CWEDDAYY CADDRESSID CCOMPANY CDELPLUID") & ";" &
             Specs("D", "FIRSTDATE EXPIRYDATE LASTSALE DHISBDAY DHERBDAY DWEDDING DHISREF DHERREF DLASTPAY") & ";" & Specs("T", "DSIGNEDIN DLASTEDIT") & ";" &
             Specs("L", "STOP LMAILFLAG LEXPORTED LNEWCUST LACCOUNT LUNCEXPORT LEXEMPT LTEXTMSG LEMAILMSG LINSCOMP LNODELNOTE LVOUCHER LEMAILSTMT") & ";" &
             Specs("N(10,2)", "SALESVALUE SALESCOUNT LOYPOINTS POINTSTOD REDEEMTOD REDEEMVAL SUNPTS SUNTOD MONPTS MONTOD TUEPTS TUETOD WEDPTS WEDTOD THRPTS THRTOD " &
             "FRIPTS FRITOD SATPTS SATTOD WEEKMAX POFFSET NDISCOUNT NHISAGE NHERAGE NMONEYHELD NAGERANGE NGENDER NCREDITLMT NPAYCOUNT NPAYVALUE NOVERRIDE NPAYCRED " &
             "NMINPAY NSTATUS NDAILYCHGE"), New Object()() {New Object() {"C7A", "C7K1", sName}, New Object() {"C7B", "C7K2", "Bob"}}.Concat(oRows).ToArray())
        ' Each card and address points to its customer through CUSTOMERCUNIQUEID.
        Make("customercards", "CUNIQUEID C(4);CUSTOMERCUNIQUEID C(4);CNUMBER C(20);CNAME C(20);CPHOTO C(20)", {"C7R1", "C7K1", "1001", sName}, {"C7R2", "C7K2", "1002", "Bob"})
        Make("customeraddresses", "CUSTOMERCUNIQUEID C(4);CUNIQUEID C(4);" & Specs("C(20)", "CADDRESS1 CADDRESS2 CADDRESS3 CTOWN CCOUNTY CCOUNTRY CPOSTCODE CMOBILE CTEL " &
             "CTEL2 CFAX TEL TEL2 FAX EMAIL CPHONEAREA CMOBAREA CPHONEARE2 CFAXAREA CPHONECTY CPHONECTY2 CMOBCTY CFAXCTY"), {"C7K1", "C7H1", sName & " Street"}, {"C7K2", "C7H2", "High St"})
    End Sub

    <Fact>
    Public Sub Customers_With_Cards_And_Addresses_Import_Then_Update()
        For Each sText In {"Ann", "Anne"}
            Make_Customers(sText)
            Import_Customer()
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Customer WHERE cuniqueid IN ('C7K1', 'C7K2')"))
        Assert.Equal("Anne", Q("SELECT Name FROM Touch_Customer WHERE cuniqueid = 'C7K1'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Customer_Card WHERE CUSTOMERCUNIQUEID IN ('C7K1', 'C7K2')"))
        Assert.Equal("Anne", Q("SELECT CNAME FROM Touch_Customer_Card WHERE CUNIQUEID = 'C7R1'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Customer_Address WHERE CUSTOMERCUNIQUEID IN ('C7K1', 'C7K2')"))
        Assert.Equal("Anne Street", Q("SELECT CADDRESS1 FROM Touch_Customer_Address WHERE CUNIQUEID = 'C7H1'"))
    End Sub

    <Fact>
    Public Sub A_Customer_With_A_Blank_Id_Is_Skipped_And_The_Others_Imported()
        ' Import_Customer shows a message box for the blank row, so its loader and row importer run here directly.
        Make_Customers("Cy", {"", "C7K3", "Nobody"})
        Load_Customer_Data()
        ' Resetting the flag first means the assert below can only pass if this run set it.
        bBlankFound = False
        ' ToList forces every row through Import_Touch_Customer in table order, giving one result
        ' per row: the two named customers, then the blank one.
        Dim results = dstouch.Tables("customer").Rows.Cast(Of DataRow).Select(Function(r) Import_Touch_Customer(r)).ToList()
        Assert.Equal({True, True, False}, results)
        Assert.True(bBlankFound)
        Assert.Equal(0, Q("SELECT COUNT(*) FROM Touch_Customer WHERE cuniqueid = 'C7K3'"))
    End Sub

    <Fact>
    Public Sub Customer_Groups_Post_Sale_Comments_Menus_And_Enquiry_Display_Import_Then_Update()
        For Each sText In {"Staff", "Staffs"}
            Make("customergroups", "CGROUPID C(10);CUNIQUEID C(4);CDESC C(20);LACCOUNT L;NCREDITLMT N(10,2);NDISCOUNT N(5,2);NPAYCRED N(3);NMINPAY N(10,2);NOFFSET N(3);NOVERRIDE N(3);MPLLIST M;MCPLLIST M;DTLASTEDIT T;LCLUB L;LAUTODISC L",
                 {"G1", "C7G1", sText}, {"G2", "C7G2", "Club"})
            ' The comments have no key, yet the count after two passes must stay at 2, so
            ' rerunning must not duplicate them.
            Make("post_comments", "COMMENT C(30)", {"Thanks C7"}, {"Come again C7"})
            ' Sixteen OPTIONn/DESn pairs; the rows fill only OPTION1 and DES1.
            Make("menus", "MENUNO N(4);TITLE C(20);" & String.Join(";", Enumerable.Range(1, 16).Select(Function(i) "OPTION" & i & " C(10);DES" & i & " C(20)")),
                 {71D, sText, "1", "Starter"}, {72D, "Sweet", "1", "Cake"})
            Make("enquiry", "DISPLAY L", {sText = "Staffs"}, {True})
            Import_CustomerGroup()
            Import_Postsale()
            Import_Menu()
            Import_Enquiry()
        Next
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Customer_Group WHERE CUNIQUEID IN ('C7G1', 'C7G2')"))
        Assert.Equal("Staffs", Q("SELECT CDESC FROM Touch_Customer_Group WHERE CUNIQUEID = 'C7G1'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_PostSale WHERE Comment LIKE '% C7'"))
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Menu WHERE MenuNumber IN (71, 72)"))
        ' Trim allows for trailing spaces in the stored title.
        Assert.Equal("Staffs", Q("SELECT Title FROM Touch_Menu WHERE MenuNumber = 71").ToString.Trim)
        ' The whole table is counted with no filter, so after both passes it must hold only the
        ' two imported lines.
        Assert.Equal(2, Q("SELECT COUNT(*) FROM Touch_Enquiry_Display"))
        Assert.Equal(True, Q("SELECT Display FROM Touch_Enquiry_Display WHERE LineNumber = 1"))
    End Sub

    <Fact>
    Public Sub Chalkboard_And_Charge_Sheets_Import_For_The_Till_Then_Update()
        For Each sText In {"Soup", "Soups"}
            ' The file is written into the folder that Import_Chalkboard reads, and it is
            ' overwritten with new text on each pass.
            File.WriteAllText(Path.Combine(sFolder, "chalkboard.rtf"), "{\rtf1 " & sText & "}")
            Make("charges", "NCHARGENO N(4);TITLE C(20);COUNT N(4);REFLINES N(4);" & Specs("L", "FINALREC RECONENTRY SIGNATURE ENDOFDAY COVERS AUTODEL") & ";" &
                 Specs("C(20)", "COMMENT1 COMMENT2 COMMENT3") & ";BOOKING L;HOURSDAY L;" & Specs("N(4)", "BLOCKS STARTTIME ENDTIME") & ";A4RECEIPT L;DURATION N(4);DEFGRID N(4);" &
                 Numbered("PROMPT", "C(20)", 9) & ";CUSTDATA L;DEPOSIT L;BOOK_RECE N(4);COMPREFS N(4);A4CONFIRM L;LCOMPCHG L;CPLU C(14);LDAILYCHG L;CDAILYPLU C(14);" &
                 "LCOMPCUST L;LUSESEATS L;NMAXSEATS N(4);LDRYCLEAN L;LWAVESOFT L", {1D, sText}, {2D, "Rooms"})
            Make("chargesheet_titles", "NCHARGE N(4);NSHEET N(4);CTITLE C(20);IDURATION N(4);CTSUFFIX C(4);CUNIQUEID C(4)", {1D, 1D, sText, 60D, "", "C7T1"}, {1D, 2D, "Pm", 60D, "", "C7T2"})
            ' NTO goes from 5 to 6; the final assert reads 6 for C7W1.
            Make("chargesheetwavesoftremotes", "NCHARGE N(4);CUNIQUEID C(4);NFROM N(4);NTO N(4);NREMOTE N(4)", {1D, "C7W1", 1D, If(sText = "Soup", 5D, 6D), 1D}, {1D, "C7W2", 7D, 9D, 2D})
            Import_Chalkboard(sFolder, till)
            Import_ChargeSheets(till)
        Next
        ' One chalkboard row per till: the second pass replaces the text instead of adding a row.
        Assert.Equal(1, Q("SELECT COUNT(*) FROM Touch_Chalkboard WHERE TillIdx = @t", "@t", till))
        Assert.Equal("{\rtf1 Soups}", Q("SELECT Chalkboard FROM Touch_Chalkboard WHERE TillIdx = @t", "@t", till))
        For Each sTable In {"Touch_Charges", "Touch_ChargeSheetTitles", "Touch_ChargeWavesoft"}
            Assert.Equal(2, Q("SELECT COUNT(*) FROM " & sTable & " WHERE TillIdx = @t", "@t", till))
        Next
        Assert.Equal("Soups", Q("SELECT Title FROM Touch_Charges WHERE TillIdx = @t AND NCHARGENO = 1", "@t", till))
        Assert.Equal("Soups", Q("SELECT CTITLE FROM Touch_ChargeSheetTitles WHERE TillIdx = @t AND NSHEET = 1", "@t", till))
        Assert.Equal(6, CInt(Q("SELECT NTO FROM Touch_ChargeWavesoft WHERE TillIdx = @t AND CUNIQUEID = 'C7W1'", "@t", till)))
    End Sub
End Class

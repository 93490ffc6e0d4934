' Builds the parameterised SQL commands that write imported touch data into SQL Server tables:
' customer groups, locations, chalkboards, enquiry display lines, post-sale comments and menus.
' Each Init_ sub creates one group of module-level SqlCommand objects bound to cnnSql. A group is
' usually an Insert, an Update keyed on the same column, and a Find that returns little more than
' that key, so a row's presence can be tested. Each SqlCommand keeps the connection object it was
' constructed with, so the Init_ subs must run after cnnSql is assigned and before any command
' executes; until then the fields are Nothing. No values are set here, so every parameter must be
' filled before each execution.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Module SQL

    'Define the SQL Commands
    Private cmdTouchCustomerGroupInsert As SqlCommand
    ''' <summary>
    ''' Update and Find use CUNIQUEID as the key, the same column the Insert writes first, so all
    ''' three address the same row by that one value.
    ''' </summary>
    Private cmdTouchCustomerGroupUpdate As SqlCommand
    Private cmdTouchCustomerGroupFind As SqlCommand

    'Location SQL
    Private cmdTouchLocationInsert As SqlCommand
    ''' <summary>
    ''' Touch_Location rows are looked up by CUNIQUEID but carry a LocationIdx GUID, which is the
    ''' key the Organisation_Location commands below work with.
    ''' </summary>
    Private cmdTouchLocationUpdate As SqlCommand
    Private cmdTouchLocationFind As SqlCommand
    ''' <summary>
    ''' These three work on Organisation_Location: the Find matches ID_CODE while the Update matches
    ''' LocationIdx, so going from a lookup to an update needs both values.
    ''' </summary>
    Private cmdBeltarixLocationInsert As SqlCommand
    Private cmdBeltarixLocationUpdate As SqlCommand
    Private cmdBeltarixLocationFind As SqlCommand

    'Chalkboard SQL
    Private cmdTouchChalkboardInsert As SqlCommand
    ''' <summary>
    ''' Chalkboard commands address one row per till by its GUID, TillIdx.
    ''' </summary>
    Private cmdTouchChalkboardUpdate As SqlCommand
    Private cmdTouchChalkboardFind As SqlCommand

    'Enquiry Display SQL
    Private cmdTouchEnquiryInsert As SqlCommand
    ''' <summary>
    ''' Enquiry display rows are identified by an integer LineNumber rather than a GUID.
    ''' </summary>
    Private cmdTouchEnquiryUpdate As SqlCommand
    Private cmdTouchEnquiryFind As SqlCommand

    'Post Sale comments
    Private cmdTouchPostSaleInsert As SqlCommand
    ''' <summary>
    ''' Post-sale comments have only Insert and Find, so no command here changes a stored comment.
    ''' </summary>
    Private cmdTouchPostSaleFind As SqlCommand

    'Menu
    Private cmdTouchMenuInsert As SqlCommand
    ''' <summary>
    ''' Menu commands are keyed by the integer MenuNumber.
    ''' </summary>
    Private cmdTouchMenuUpdate As SqlCommand
    Private cmdTouchMenuFind As SqlCommand

    ''' <summary>
    ''' Uses the long SqlParameter constructor, so each parameter also records its precision, scale
    ''' and source column name; every value still starts as Nothing and must be set before
    ''' execution.
    ''' </summary>
    Private Sub Init_CustomerGroup_Commands()

        ' The INSERT gives no column list, so its fifteen values are matched to
        ' Touch_Customer_Group by position; adding, removing or reordering table columns makes the
        ' statement fail or shifts data into the wrong columns.
        cmdTouchCustomerGroupInsert = New SqlCommand("INSERT INTO [Touch_Customer_Group] " & _
            "Values(@CUNIQUEID, @CGROUPID, @CDESC, @LACCOUNT, " & _
            "@NCREDITLMT, @NDISCOUNT, @NPAYCRED, @NMINPAY, @NOFFSET, " & _
            "@NOVERRIDE, @MPLLIST, @MCPLLIST, @DTLASTEDIT, @LCLUB, @LAUTODISC)", cnnSql)

        ' The arguments after the type are: size 0 (taken from the value), input direction,
        ' precision and scale (used only by the Decimal parameters), source column, current row
        ' version, no null mapping, no initial value, and no XML schema collection.
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@CUNIQUEID", SqlDbType.Char, 0, ParameterDirection.Input, 0, 0, "CUNIQUEID", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@CGROUPID", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "CGROUPID", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@CDESC", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "CDESC", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@LACCOUNT", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LACCOUNT", DataRowVersion.Current, False, Nothing, "", "", ""))
        ' Precision 12 with scale 2 leaves ten digits before the point, so the largest credit
        ' limit that fits is 9999999999.99; a larger value fails when the command runs.
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NCREDITLMT", SqlDbType.Decimal, 0, ParameterDirection.Input, 12, 2, "NCREDITLMT", DataRowVersion.Current, False, Nothing, "", "", ""))
        ' Precision 5 with scale 2 caps the discount at 999.99.
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NDISCOUNT", SqlDbType.Decimal, 0, ParameterDirection.Input, 5, 2, "NDISCOUNT", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NPAYCRED", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NPAYCRED", DataRowVersion.Current, False, Nothing, "", "", ""))
        ' Precision 10 with scale 2 caps the minimum payment at 99999999.99.
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NMINPAY", SqlDbType.Decimal, 0, ParameterDirection.Input, 10, 2, "NMINPAY", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NOFFSET", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NOFFSET", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@NOVERRIDE", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NOVERRIDE", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@MPLLIST", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "MPLLIST", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@MCPLLIST", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "MCPLLIST", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@dtLastEdit", SqlDbType.DateTime, 0, ParameterDirection.Input, 0, 0, "dtLastEdit", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@LCLUB", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LCLUB", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupInsert.Parameters.Add(New SqlParameter("@LAUTODISC", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LAUTODISC", DataRowVersion.Current, False, Nothing, "", "", ""))

        ' The UPDATE rewrites all fourteen non-key columns, so every value parameter must be set,
        ' not only the changed ones. Otherwise the values left on these reused parameters from the
        ' previous execution are written back.
        cmdTouchCustomerGroupUpdate = New SqlCommand("UPDATE [Touch_Customer_Group] SET " & _
            "[CGROUPID]=@CGROUPID, " & _
            "[CDESC]=@CDESC, " & _
            "[LACCOUNT]=@LACCOUNT, " & _
            "[NCREDITLMT]=@NCREDITLMT, " & _
            "[NDISCOUNT]=@NDISCOUNT, " & _
            "[NPAYCRED]=@NPAYCRED, " & _
            "[NMINPAY]=@NMINPAY, " & _
            "[NOFFSET]=@NOFFSET, " & _
            "[NOVERRIDE]=@NOVERRIDE, " & _
            "[NPLIST]=@MPLLIST, " & _
            "[NCPLIST]=@MCPLLIST, " & _
            "[DTLASTEDIT]=@DTLASTEDIT, " & _
            "[LCLUB]=@LCLUB, " & _
            "[LAUTODISC]=@LAUTODISC " & _
            "WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)

        ' This parameter list matches the Insert's one for one, so values can be assigned to
        ' either command under the same names.
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@CUNIQUEID", SqlDbType.Char, 0, ParameterDirection.Input, 0, 0, "CUNIQUEID", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@CGROUPID", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "CGROUPID", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@CDESC", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "CDESC", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@LACCOUNT", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LACCOUNT", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NCREDITLMT", SqlDbType.Decimal, 0, ParameterDirection.Input, 12, 2, "NCREDITLMT", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NDISCOUNT", SqlDbType.Decimal, 0, ParameterDirection.Input, 5, 2, "NDISCOUNT", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NPAYCRED", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NPAYCRED", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NMINPAY", SqlDbType.Decimal, 0, ParameterDirection.Input, 10, 2, "NMINPAY", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NOFFSET", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NOFFSET", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@NOVERRIDE", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "NOVERRIDE", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@MPLLIST", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "MPLLIST", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@MCPLLIST", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "MCPLLIST", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@dtLastEdit", SqlDbType.DateTime, 0, ParameterDirection.Input, 0, 0, "dtLastEdit", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@LCLUB", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LCLUB", DataRowVersion.Current, False, Nothing, "", "", ""))
        cmdTouchCustomerGroupUpdate.Parameters.Add(New SqlParameter("@LAUTODISC", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "LAUTODISC", DataRowVersion.Current, False, Nothing, "", "", ""))


        ' Selecting only CUNIQUEID makes the result a presence test: a returned row means the
        ' group is stored, no row means it is not.
        cmdTouchCustomerGroupFind = New SqlCommand("SELECT CUNIQUEID FROM TOUCH_Customer_Group WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)
        ' Unlike the Insert and Update, this parameter carries no precision, scale or source
        ' column, only a name and a VarChar type.
        cmdTouchCustomerGroupFind.Parameters.Add("@cuniqueid", SqlDbType.VarChar)

    End Sub

    ''' <summary>
    ''' Creates the commands for two linked tables: Touch_Location, keyed by CUNIQUEID, and
    ''' Organisation_Location, keyed by LocationIdx.
    ''' </summary>
    Private Sub Init_Location_Commands()

        'Touch Location
        cmdTouchLocationInsert = New SqlCommand("INSERT INTO [Touch_Location] " & _
            "Values(@LocationIdx,@CUNIQUEID,@CTYPE,@CBRANCHID,@CCODE,@CDESC,@LDEFAULT,@NBRANCH)", cnnSql)
        ' LocationIdx is a GUID passed in rather than generated by the statement, so the same
        ' value can be written to both tables. As with the customer groups, the INSERT has no
        ' column list, so its eight values must follow the table's column order.
        cmdTouchLocationInsert.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        cmdTouchLocationInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchLocationInsert.Parameters.Add("@CTYPE", SqlDbType.VarChar)
        cmdTouchLocationInsert.Parameters.Add("@CBRANCHID", SqlDbType.VarChar)
        cmdTouchLocationInsert.Parameters.Add("@CCODE", SqlDbType.VarChar)
        cmdTouchLocationInsert.Parameters.Add("@CDESC", SqlDbType.VarChar)
        cmdTouchLocationInsert.Parameters.Add("@LDEFAULT", SqlDbType.Bit)
        cmdTouchLocationInsert.Parameters.Add("@NBRANCH", SqlDbType.Int)

        ' The update changes only the descriptive columns and never LocationIdx, so a location
        ' keeps the GUID it was inserted with.
        cmdTouchLocationUpdate = New SqlCommand("UPDATE [Touch_Location] Set " & _
            "[CTYPE]=@CTYPE, " & _
            "[CBRANCHID]=@CBRANCHID, " & _
            "[CCODE]=@CCODE, " & _
            "[CDESC]=@CDESC, " & _
            "[LDEFAULT]=@LDEFAULT, " & _
            "[NBRANCH]=@NBRANCH " & _
            "WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)

        cmdTouchLocationUpdate.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        cmdTouchLocationUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchLocationUpdate.Parameters.Add("@CTYPE", SqlDbType.VarChar)
        cmdTouchLocationUpdate.Parameters.Add("@CBRANCHID", SqlDbType.VarChar)
        cmdTouchLocationUpdate.Parameters.Add("@CCODE", SqlDbType.VarChar)
        cmdTouchLocationUpdate.Parameters.Add("@CDESC", SqlDbType.VarChar)
        cmdTouchLocationUpdate.Parameters.Add("@LDEFAULT", SqlDbType.Bit)
        cmdTouchLocationUpdate.Parameters.Add("@NBRANCH", SqlDbType.Int)

        ' Returns LocationIdx rather than the key, so one lookup both confirms the row and yields
        ' the GUID that the Organisation_Location commands take.
        cmdTouchLocationFind = New SqlCommand("SELECT LocationIdx FROM TOUCH_LOCATION WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)
        cmdTouchLocationFind.Parameters.Add("@cuniqueid", SqlDbType.VarChar)

        'Beltarix Location
        cmdBeltarixLocationInsert = New SqlCommand("INSERT INTO [Organisation_Location] Values('00000001-0001-0001-0001-000000000001',@LocationIdx,@ID_CODE,@DESCRIPTION,'','','','','','','','','')", cnnSql)
        ' Only LocationIdx, ID_CODE and DESCRIPTION come from parameters. The first column and the
        ' nine trailing columns are constants written into the statement, and with no column list
        ' all thirteen values must line up with the table's column order.
        cmdBeltarixLocationInsert.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixLocationInsert.Parameters.Add("@ID_CODE", SqlDbType.VarChar)
        cmdBeltarixLocationInsert.Parameters.Add("@DESCRIPTION", SqlDbType.VarChar)

        ' Keyed by LocationIdx and limited to ID_CODE and DESCRIPTION, so the constant columns
        ' written by the insert are left as they were.
        cmdBeltarixLocationUpdate = New SqlCommand("Update [Organisation_Location] SET " & _
            "[ID_CODE]=@ID_CODE," & _
            "[DESCRIPTION]=@DESCRIPTION " & _
            "WHERE [LocationIdx]=@LocationIdx", cnnSql)
        cmdBeltarixLocationUpdate.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixLocationUpdate.Parameters.Add("@ID_CODE", SqlDbType.VarChar)
        cmdBeltarixLocationUpdate.Parameters.Add("@DESCRIPTION", SqlDbType.VarChar)

        ' Matches on ID_CODE, not LocationIdx, so it reports whether a code is already present
        ' whichever location holds it.
        cmdBeltarixLocationFind = New SqlCommand("SELECT ID_CODE FROM Organisation_Location WHERE [ID_CODE]=@ID_CODE", cnnSql)
        cmdBeltarixLocationFind.Parameters.Add("@ID_CODE", SqlDbType.VarChar)

    End Sub

    ''' <summary>
    ''' Creates the chalkboard commands; here the Find returns the stored text itself rather than
    ''' just the key.
    ''' </summary>
    Private Sub Init_Chalkboard_Commands()

        'Chalkboard
        cmdTouchChalkboardInsert = New SqlCommand("INSERT INTO [Touch_Chalkboard] " & _
            "Values(@TilLIdx,@Chalkboard)", cnnSql)
        ' With no column list, the insert fills Touch_Chalkboard's columns by position: the till
        ' GUID first, then the text.
        cmdTouchChalkboardInsert.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChalkboardInsert.Parameters.Add("@Chalkboard", SqlDbType.VarChar)

        ' Replaces the whole chalkboard text for one till; no command here appends to it.
        cmdTouchChalkboardUpdate = New SqlCommand("UPDATE [Touch_Chalkboard] Set " & _
            "[Chalkboard]=@Chalkboard " & _
            "WHERE [TillIdx]=@TillIdx", cnnSql)
        cmdTouchChalkboardUpdate.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChalkboardUpdate.Parameters.Add("@Chalkboard", SqlDbType.VarChar)

        ' Because the stored text is returned, one query both tests presence and gives the current
        ' value to compare against.
        cmdTouchChalkboardFind = New SqlCommand("SELECT Chalkboard FROM TOUCH_Chalkboard WHERE [TillIdx]=@TillIdx", cnnSql)
        cmdTouchChalkboardFind.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)

    End Sub

    ''' <summary>
    ''' Enquiry display rows pair a line number with a single on/off flag.
    ''' </summary>
    Private Sub Init_Enquiry_Commands()

        'Enquiry Display
        cmdTouchEnquiryInsert = New SqlCommand("INSERT INTO [Touch_Enquiry_Display] (LineNumber, Display) " & _
            "Values(@LineNumber,@Display)", cnnSql)
        ' The insert names its two columns, so any other columns in Touch_Enquiry_Display take
        ' their defaults.
        cmdTouchEnquiryInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchEnquiryInsert.Parameters.Add("@Display", SqlDbType.Bit)

        ' Parameters are matched by name, so adding @Display before @LineNumber, the reverse of
        ' their order in the SQL text, makes no difference.
        cmdTouchEnquiryUpdate = New SqlCommand("UPDATE [Touch_Enquiry_Display] SET Display=@Display " & _
            "WHERE LineNumber=@LineNumber", cnnSql)
        cmdTouchEnquiryUpdate.Parameters.Add("@Display", SqlDbType.Bit)
        cmdTouchEnquiryUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)

        ' Selecting LineNumber gives a presence test: one row back if that line is stored, none
        ' otherwise.
        cmdTouchEnquiryFind = New SqlCommand("SELECT LineNumber FROM TOUCH_Enquiry_Display WHERE LineNumber=@LineNumber", cnnSql)
        cmdTouchEnquiryFind.Parameters.Add("@LineNumber", SqlDbType.Int)

    End Sub

    ''' <summary>
    ''' Post-sale comments can be added and looked up, but no command here updates them.
    ''' </summary>
    Private Sub Init_PostSale_Commands()

        ' CommentIdx is a GUID passed in; the statement does not create it.
        cmdTouchPostSaleInsert = New SqlCommand("INSERT INTO [Touch_PostSale] (CommentIdx, Comment) Values(@CommentIdx, @Comment)", cnnSql)
        cmdTouchPostSaleInsert.Parameters.Add("@CommentIdx", SqlDbType.UniqueIdentifier)
        cmdTouchPostSaleInsert.Parameters.Add("@Comment", SqlDbType.VarChar)

        ' Searches by the comment text itself rather than by CommentIdx, so it answers whether the
        ' same text is already stored.
        cmdTouchPostSaleFind = New SqlCommand("SELECT Comment FROM TOUCH_PostSale WHERE Comment=@Comment", cnnSql)
        cmdTouchPostSaleFind.Parameters.Add("@Comment", SqlDbType.VarChar)

    End Sub

    ''' <summary>
    ''' Builds the menu commands; each menu is a number, a title and sixteen option and description
    ''' pairs held in numbered columns.
    ''' </summary>
    Private Sub Init_Menu_Commands()
        ' The column list is spelled out, so the statement does not depend on the table's column
        ' order. The thirty-four values map one to one onto the named columns, and any unnamed
        ' columns take their defaults.
        cmdTouchMenuInsert = New SqlCommand("INSERT INTO [Touch_Menu] " & _
            "(MenuNumber, " & _
            "Title, " & _
            "MenuOption1, " & _
            "MenuDes1, " & _
            "MenuOption2, " & _
            "MenuDes2, " & _
            "MenuOption3, " & _
            "MenuDes3, " & _
            "MenuOption4, " & _
            "MenuDes4, " & _
            "MenuOption5, " & _
            "MenuDes5, " & _
            "MenuOption6, " & _
            "MenuDes6, " & _
            "MenuOption7, " & _
            "MenuDes7, " & _
            "MenuOption8, " & _
            "MenuDes8, " & _
            "MenuOption9, " & _
            "MenuDes9, " & _
            "MenuOption10, " & _
            "MenuDes10, " & _
            "MenuOption11, " & _
            "MenuDes11, " & _
            "MenuOption12, " & _
            "MenuDes12, " & _
            "MenuOption13, " & _
            "MenuDes13, " & _
            "MenuOption14, " & _
            "MenuDes14, " & _
            "MenuOption15, " & _
            "MenuDes15, " & _
            "MenuOption16, " & _
            "MenuDes16) " & _
                "VALUES " & _
                "(@MenuNumber, " & _
                "@Title, " & _
                "@MenuOption1, " & _
                "@MenuDes1, " & _
                "@MenuOption2, " & _
                "@MenuDes2, " & _
                "@MenuOption3, " & _
                "@MenuDes3, " & _
                "@MenuOption4, " & _
                "@MenuDes4, " & _
                "@MenuOption5, " & _
                "@MenuDes5, " & _
                "@MenuOption6, " & _
                "@MenuDes6, " & _
                "@MenuOption7, " & _
                "@MenuDes7, " & _
                "@MenuOption8, " & _
                "@MenuDes8, " & _
                "@MenuOption9, " & _
                "@MenuDes9, " & _
                "@MenuOption10, " & _
                "@MenuDes10, " & _
                "@MenuOption11, " & _
                "@MenuDes11, " & _
                "@MenuOption12, " & _
                "@MenuDes12, " & _
                "@MenuOption13, " & _
                "@MenuDes13, " & _
                "@MenuOption14, " & _
                "@MenuDes14, " & _
                "@MenuOption15, " & _
                "@MenuDes15, " & _
                "@MenuOption16, " & _
                "@MenuDes16)", cnnSql)

        ' Every option and description is VarChar with no size given, so the length sent is taken
        ' from each value when the command runs.
        cmdTouchMenuInsert.Parameters.Add("@MenuNumber", SqlDbType.Int)
        cmdTouchMenuInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption1", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes1", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption2", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes2", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption3", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes3", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption4", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes4", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption5", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes5", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption6", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes6", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption7", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes7", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption8", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes8", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption9", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes9", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption10", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes10", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption11", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes11", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption12", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes12", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption13", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes13", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption14", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes14", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption15", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes15", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuOption16", SqlDbType.VarChar)
        cmdTouchMenuInsert.Parameters.Add("@MenuDes16", SqlDbType.VarChar)

        ' Sets the title and all sixteen pairs in one statement. Updating a menu that has fewer
        ' options still overwrites the higher-numbered pairs with whatever values their parameters
        ' hold at that moment.
        cmdTouchMenuUpdate = New SqlCommand("UPDATE [Touch_Menu] Set " & _
             "Title=@Title, " & _
             "MenuOption1=@MenuOption1, " & _
             "MenuDes1=@MenuDes1, " & _
             "MenuOption2=@MenuOption2, " & _
             "MenuDes2=@MenuDes2, " & _
             "MenuOption3=@MenuOption3, " & _
             "MenuDes3=@MenuDes3, " & _
             "MenuOption4=@MenuOption4, " & _
             "MenuDes4=@MenuDes4, " & _
             "MenuOption5=@MenuOption5, " & _
             "MenuDes5=@MenuDes5, " & _
             "MenuOption6=@MenuOption6, " & _
             "MenuDes6=@MenuDes6, " & _
             "MenuOption7=@MenuOption7, " & _
             "MenuDes7=@MenuDes7, " & _
             "MenuOption8=@MenuOption8, " & _
             "MenuDes8=@MenuDes8, " & _
             "MenuOption9=@MenuOption9, " & _
             "MenuDes9=@MenuDes9, " & _
             "MenuOption10=@MenuOption10, " & _
             "MenuDes10=@MenuDes10, " & _
             "MenuOption11=@MenuOption11, " & _
             "MenuDes11=@MenuDes11, " & _
             "MenuOption12=@MenuOption12, " & _
             "MenuDes12=@MenuDes12, " & _
             "MenuOption13=@MenuOption13, " & _
             "MenuDes13=@MenuDes13, " & _
             "MenuOption14=@MenuOption14, " & _
             "MenuDes14=@MenuDes14, " & _
             "MenuOption15=@MenuOption15, " & _
             "MenuDes15=@MenuDes15, " & _
             "MenuOption16=@MenuOption16, " & _
             "MenuDes16=@MenuDes16 " & _
                "WHERE MenuNumber=@MenuNumber", cnnSql)

        ' These are the same thirty-four parameters as the insert, so a menu's values can be set
        ' identically on either command.
        cmdTouchMenuUpdate.Parameters.Add("@MenuNumber", SqlDbType.Int)
        cmdTouchMenuUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption1", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes1", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption2", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes2", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption3", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes3", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption4", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes4", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption5", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes5", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption6", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes6", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption7", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes7", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption8", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes8", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption9", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes9", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption10", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes10", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption11", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes11", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption12", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes12", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption13", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes13", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption14", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes14", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption15", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes15", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuOption16", SqlDbType.VarChar)
        cmdTouchMenuUpdate.Parameters.Add("@MenuDes16", SqlDbType.VarChar)

        ' Returns only MenuNumber, giving a presence test keyed on the same number the Update
        ' uses.
        cmdTouchMenuFind = New SqlCommand("Select MenuNumber FROM TOUCH_Menu WHERE MenuNumber=@MenuNumber", cnnSql)
        cmdTouchMenuFind.Parameters.Add("@MenuNumber", SqlDbType.Int)
    End Sub

End Module

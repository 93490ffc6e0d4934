' Builds the parameterized SQL commands that write customers, customer cards and customer
' addresses into the Touch_Customer, Touch_Customer_Card and Touch_Customer_Address tables. For
' each table one routine creates an insert, an update and a lookup that selects only the key
' column. All of them are bound to the module's shared connection cnnSql and stored in the
' module's command fields. Parameters are declared with a name, a type and sometimes a size, but
' no value, so a caller must set every Value before executing a command. The routine must run
' after cnnSql has been assigned and before any of these commands is used. Option Strict Off lets
' this file rely on implicit narrowing conversions and late binding.
Option Strict Off
Imports System.Data
Imports System.Data.SqlClient

Partial Module SQL
    ''' <summary>
    ''' Assigns a new SqlCommand to each of the nine command fields, so calling it again throws away
    ''' the earlier objects along with any parameter values already set on them. Each command keeps
    ''' the connection object that cnnSql pointed to at the moment of this call. If cnnSql is later
    ''' replaced by a different SqlConnection, these commands still hold the old one until this
    ''' routine runs again.
    ''' </summary>
    Private Sub Init_Customer_Commands()


        ' Inserts one card row, taking both key values, CUNIQUEID and CUSTOMERCUNIQUEID, from the
        ' caller. SqlClient matches placeholders to parameters by name, not by position, so the
        ' order of the Add calls below does not have to follow the column list.
        cmdTouchCustomerCardInsert = New SqlClient.SqlCommand("INSERT INTO Touch_Customer_Card ([CUNIQUEID], [CUSTOMERCUNIQUEID], [CNUMBER], [CNAME], [CPHOTO]) VALUES (@CUNIQUEID,@CUSTOMERCUNIQUEID, @CNUMBER, @CNAME, @CPHOTO)", cnnSql)
        ' NChar parameters carry fixed-length Unicode text, and SqlClient cuts a longer value down
        ' to the declared size. For example, a 12-character card id sent through this size-10
        ' parameter arrives as its first 10 characters.
        cmdTouchCustomerCardInsert.Parameters.Add("@CUNIQUEID", SqlDbType.NChar, 10)
        cmdTouchCustomerCardInsert.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.NChar, 20)
        cmdTouchCustomerCardInsert.Parameters.Add("@CNUMBER", SqlDbType.NChar, 30)
        ' The same cut applies to the name: a 35-character card name reaches the row as its first
        ' 30 characters, with no error raised.
        cmdTouchCustomerCardInsert.Parameters.Add("@CNAME", SqlDbType.NChar, 30)
        cmdTouchCustomerCardInsert.Parameters.Add("@CPHOTO", SqlDbType.NChar, 30)
        ' Rewrites the number, name and photo of an existing card, finding the row by the pair
        ' CUNIQUEID and CUSTOMERCUNIQUEID. The same card id under a different customer is
        ' therefore a separate row and stays untouched. If no row matches, the statement simply
        ' affects zero rows, so the count returned by ExecuteNonQuery is the only sign that
        ' nothing changed.
        cmdTouchCustomerCardUpdate = New SqlClient.SqlCommand("Update Touch_Customer_Card SET [CNUMBER]=@CNumber, [CNAME]=@CNAME, [CPHOTO]=@CPHOTO WHERE [CUNIQUEID]=@CUNIQUEID AND [CUSTOMERCUNIQUEID]=@CUSTOMERCUNIQUEID", cnnSql)
        ' The two key parameters appear only in the WHERE clause, so this command can never change
        ' a card's id or move the card to another customer.
        cmdTouchCustomerCardUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.NChar, 10)
        cmdTouchCustomerCardUpdate.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.NChar, 20)
        cmdTouchCustomerCardUpdate.Parameters.Add("@CNUMBER", SqlDbType.NChar, 30)
        cmdTouchCustomerCardUpdate.Parameters.Add("@CNAME", SqlDbType.NChar, 30)
        cmdTouchCustomerCardUpdate.Parameters.Add("@CPHOTO", SqlDbType.NChar, 30)
        ' Selects the key of the card matching both columns. Run with ExecuteScalar, it yields the
        ' key when the card exists and Nothing when no row matches, which separates the insert
        ' case from the update case.
        cmdTouchCustomerCardFind = New SqlClient.SqlCommand("SELECT CUNIQUEID FROM TOUCH_Customer_Card WHERE [CUNIQUEID]=@CUNIQUEID AND [CUSTOMERCUNIQUEID]=@CUSTOMERCUNIQUEID", cnnSql)
        ' VarChar parameters added without a size take their length from the value at execution
        ' time, so nothing is cut here. Card ids written through the fixed-length NChar parameters
        ' may be stored with trailing spaces. SQL Server ignores trailing spaces when comparing
        ' with =, so this lookup still matches them.
        cmdTouchCustomerCardFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerCardFind.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.VarChar)

        ' Inserts one address row for a customer, identified by the pair CUSTOMERCUNIQUEID and
        ' CUNIQUEID, the same pair the address update and find use. Every listed column has a
        ' placeholder, so every parameter below needs a value. A parameter left at Nothing makes
        ' SqlClient fail with a missing-parameter error, so DBNull.Value must be used to store SQL
        ' NULL.
        cmdTouchCustomerAddressInsert = New SqlClient.SqlCommand("INSERT INTO Touch_Customer_Address ([CUSTOMERCUNIQUEID], [CUNIQUEID], [CADDRESS1], [CADDRESS2], [CADDRESS3], [CTOWN], [CCOUNTY], [CCOUNTRY], [CPOSTCODE], [CMOBILE], [CTEL], [CTEL2], [CFAX], [TEL], [TEL2], [FAX], [EMAIL], [CPHONEAREA], [CMOBAREA], [CPHONEARE2], [CFAXAREA], [CPHONECTY], [CPHONECTY2], [CMOBCTY], [CFAXCTY]) VALUES  (@CUSTOMERCUNIQUEID, @CUNIQUEID, @CADDRESS1, @CADDRESS2, @CADDRESS3, @CTOWN, @CCOUNTY, @CCOUNTRY, @CPOSTCODE, @CMOBILE, @CTEL, @CTEL2, @CFAX, @TEL, @TEL2, @FAX, @EMAIL, @CPHONEAREA, @CMOBAREA, @CPHONEARE2, @CFAXAREA, @CPHONECTY, @CPHONECTY2, @CMOBCTY, @CFAXCTY) ", cnnSql)
        ' None of the address parameters has a size, so each string is sent at its own length. Any
        ' length limit is left to the table's column definitions rather than applied on the
        ' client.
        cmdTouchCustomerAddressInsert.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CADDRESS1", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CADDRESS2", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CADDRESS3", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CTOWN", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CCOUNTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CCOUNTRY", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CPOSTCODE", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CMOBILE", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CTEL", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CTEL2", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CFAX", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@TEL", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@TEL2", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@FAX", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@EMAIL", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CPHONEAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CMOBAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CPHONEARE2", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CFAXAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CPHONECTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CPHONECTY2", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CMOBCTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressInsert.Parameters.Add("@CFAXCTY", SqlDbType.VarChar)


        ' Rewrites every address field except the two key columns. The whole row is replaced on
        ' each call, so a field the caller leaves as an empty string overwrites whatever the row
        ' held before. A missing address gives zero affected rows, not an error.
        cmdTouchCustomerAddressUpdate = New SqlClient.SqlCommand("Update Touch_Customer_Address SET [CADDRESS1]=@CADDRESS1, [CADDRESS2]=@CADDRESS2, [CADDRESS3]=@CADDRESS3, [CTOWN]=@CTOWN, [CCOUNTY]=@CCOUNTY, [CCOUNTRY]=@CCOUNTRY, [CPOSTCODE]=@CPOSTCODE, [CMOBILE]=@CMOBILE, [CTEL]=@CTEL, [CTEL2]=@CTEL2, [CFAX]=@CFAX, [TEL]=@TEL, [TEL2]=@TEL2, [FAX]=@FAX, [EMAIL]=@EMAIL, [CPHONEAREA]=@CPHONEAREA, [CMOBAREA]=@CMOBAREA, [CPHONEARE2]=@CPHONEARE2, [CFAXAREA]=@CFAXAREA, [CPHONECTY]=@CPHONECTY, [CPHONECTY2]=@CPHONECTY2, [CMOBCTY]=@CMOBCTY, [CFAXCTY]=@CFAXCTY WHERE [CUSTOMERCUNIQUEID]=@CUSTOMERCUNIQUEID AND [CUNIQUEID]=@CUNIQUEID", cnnSql)
        ' As with the card update, the key parameters only select the row. An address cannot be
        ' moved to another customer or given a new id through this command.
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CADDRESS1", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CADDRESS2", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CADDRESS3", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CTOWN", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CCOUNTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CCOUNTRY", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CPOSTCODE", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CMOBILE", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CTEL", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CTEL2", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CFAX", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@TEL", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@TEL2", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@FAX", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@EMAIL", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CPHONEAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CMOBAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CPHONEARE2", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CFAXAREA", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CPHONECTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CPHONECTY2", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CMOBCTY", SqlDbType.VarChar)
        cmdTouchCustomerAddressUpdate.Parameters.Add("@CFAXCTY", SqlDbType.VarChar)


        ' Uses the same two-column test as the card lookup, against the address table. An address
        ' id that exists only under another customer does not count as a match.
        cmdTouchCustomerAddressFind = New SqlClient.SqlCommand("SELECT CUNIQUEID FROM TOUCH_Customer_Address WHERE [CUNIQUEID]=@CUNIQUEID AND [CUSTOMERCUNIQUEID]=@CUSTOMERCUNIQUEID", cnnSql)
        cmdTouchCustomerAddressFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchCustomerAddressFind.Parameters.Add("@CUSTOMERCUNIQUEID", SqlDbType.VarChar)

        ' Inserts a complete customer row, taking the key cuniqueid from the caller; it is the
        ' same key the customer update and find search on. Every listed column has a placeholder.
        ' A Value, or DBNull.Value for SQL NULL, must therefore be set on every parameter declared
        ' below before the command executes.
        cmdTouchCustomerInsert = New SqlClient.SqlCommand("INSERT INTO Touch_Customer ([cuniqueid], [ID], [Name], [Addr1], [Addr2], [Town], [County], [Postcode], [Telephone], [FirstDate], [ExpiryDate],[lastsale], [salesvalue], [salescount], [stop], [followon], [comments], [loypoints], [pointstod], [redeemtod], [redeemval], [fax], [email],  [sunpts], [suntod],  [monpts], [montod],  [tuepts], [tuetod], [wedpts], [wedtod], [thrpts], [thrtod], [fripts], [fritod], [satpts], [sattod], [photo], [weekmax], [poffset], [card_info], [ndiscount], [Tel2], [lmailflag], [dhisbday], [dherbday], [dwedding], [CustomerGroupCuniqueid], [lexported],[lnewcust], [laccount], [dsignedin], [luncexport], [cmobile], [ccensus], [caddr3], [ccountry], [cstatepc], [ctitle], [cfname], [cmname], [clname], [cknownas], [csalutaio], [nhisage], [nherage], [cpartner], [cpnumber], [cinterests], [ccontactby], [cudf1], [cduf2], [cduf3], [cudfms1], [cphonecty], [cphonearea], [cphonecty2], [cphonearea2],[cfaxcty], [cfaxarea], [cmobcty], [cmobarea], [cgender], [cfinger], [dhisref], [dherref], [dlastedit], [lexmpt], [cudf4], [cudfms2], [nmoneyheld], [chisbdayd], [chisbdaym], [chisbdayy], [cherbdayd], [cherbdaym],[cherbdayy], [ltextmsg], [nagerange], [ngender], [lemailmsg], [caddressid], [ncreditlmt], [ccompany], [linscomp], [lnodelnote], [npaycount], [npayvalue], [dlastpay], [noverride], [npaycred], [nminpay], [lvoucher], [lemailstmt], [cdelpluid], [nstatus], [ndailychge], [cweddayd], [cweddaym], [cweddayy]) VALUES (@cuniqueid, @ID, @Name, @Addr1, @Addr2, @Town, @County, @Postcode, @Telephone, @FirstDate, @ExpiryDate,@lastsale, @salesvalue, @salescount, @stop, @followon, @comments, @loypoints, @pointstod, @redeemtod, @redeemval, @fax, @email,  @sunpts, @suntod,  @monpts, @montod,  @tuepts, @tuetod, @wedpts, @wedtod, @thrpts, @thrtod, @fripts, @fritod, @satpts, @sattod, @photo, @weekmax, @poffset, @card_info, @ndiscount, @Tel2, @lmailflag, @dhisbday, @dherbday, @dwedding, @CustomerGroupCuniqueid, @lexported,@lnewcust, @laccount, @dsignedin, @luncexport, @cmobile, @ccensus, @caddr3, @ccountry, @cstatepc, @ctitle, @cfname, @cmname, @clname, @cknownas, @csalutaio, @nhisage, @nherage, @cpartner, @cpnumber, @cinterests, @ccontactby, @cudf1, @cudf2, @cudf3, @cudfms1, @cphonecty, @cphonearea, @cphonecty2, @cphonearea2,@cfaxcty, @cfaxarea, @cmobcty, @cmobarea, @cgender, @cfinger, @dhisref, @dherref, @dlastedit, @lexmpt, @cudf4, @cudfms2, @nmoneyheld, @chisbdayd, @chisbdaym, @chisbdayy, @cherbdayd, @cherbdaym,@cherbdayy, @ltextmsg, @nagerange, @ngender, @lemailmsg, @caddressid, @ncreditlmt, @ccompany, @linscomp, @lnodelnote, @npaycount, @npayvalue, @dlastpay, @noverride,@npaycred, @nminpay, @lvoucher, @lemailstmt, @cdelpluid, @nstatus, @ndailychge, @cweddayd, @cweddaym, @cweddayy)", cnnSql)
        ' Sizes on these VarChar parameters cap what SqlClient sends. A longer value is cut to
        ' that many characters, while a shorter one goes at its own length without padding.
        cmdTouchCustomerInsert.Parameters.Add("@cuniqueid", SqlDbType.VarChar, 10)
        cmdTouchCustomerInsert.Parameters.Add("@ID", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@Name", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@Addr1", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@Addr2", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@Town", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@County", SqlDbType.VarChar, 30)
        ' For example, a 15-character postcode sent through this size-12 parameter reaches the
        ' table as its first 12 characters.
        cmdTouchCustomerInsert.Parameters.Add("@Postcode", SqlDbType.VarChar, 12)
        cmdTouchCustomerInsert.Parameters.Add("@Telephone", SqlDbType.VarChar, 20)
        ' SqlDbType.Date carries only the calendar day, so any time of day in a DateTime value
        ' placed here is dropped.
        cmdTouchCustomerInsert.Parameters.Add("@FirstDate", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@ExpiryDate", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@lastsale", SqlDbType.Date)

        cmdTouchCustomerInsert.Parameters.Add("@salesvalue", SqlDbType.Decimal, 12, 2)
        ' BigInt carries a 64-bit integer, so a Long count passes through without narrowing.
        cmdTouchCustomerInsert.Parameters.Add("@salescount", SqlDbType.BigInt)
        ' Bit parameters take Boolean values, sent as 1 for True and 0 for False. The other flag
        ' parameters declared as Bit below follow the same rule.
        cmdTouchCustomerInsert.Parameters.Add("@stop", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@followon", SqlDbType.VarChar, 20)
        ' No size is given for the comments, so text of any length is sent whole. The column
        ' definition alone decides how much it can hold.
        cmdTouchCustomerInsert.Parameters.Add("@comments", SqlDbType.VarChar)
        cmdTouchCustomerInsert.Parameters.Add("@loypoints", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@pointstod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@redeemtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@redeemval", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerInsert.Parameters.Add("@fax", SqlDbType.VarChar, 20)
        ' An e-mail address longer than 56 characters is cut at 56, which leaves a partial address
        ' stored without any error.
        cmdTouchCustomerInsert.Parameters.Add("@email", SqlDbType.VarChar, 56)
        cmdTouchCustomerInsert.Parameters.Add("@sunpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@suntod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@monpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@montod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@tuepts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@tuetod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@wedpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@wedtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@thrpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@thrtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@fripts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@fritod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@satpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@sattod", SqlDbType.Decimal, 6, 0)

        cmdTouchCustomerInsert.Parameters.Add("@photo", SqlDbType.VarChar, 64)
        cmdTouchCustomerInsert.Parameters.Add("@weekmax", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerInsert.Parameters.Add("@poffset", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerInsert.Parameters.Add("@card_info", SqlDbType.VarChar, 56)
        cmdTouchCustomerInsert.Parameters.Add("@ndiscount", SqlDbType.Decimal, 6, 2)
        cmdTouchCustomerInsert.Parameters.Add("@Tel2", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@lmailflag", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@dhisbday", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@dherbday", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@dwedding", SqlDbType.Date)
        ' Char sends the group id as non-Unicode text of at most 10 characters, so a longer id is
        ' cut to its first 10.
        cmdTouchCustomerInsert.Parameters.Add("@CustomerGroupCuniqueid", SqlDbType.Char, 10)
        cmdTouchCustomerInsert.Parameters.Add("@lexported", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@lnewcust", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@laccount", SqlDbType.Bit)
        ' DateTime keeps the time of day as well as the date, so a sign-in at 14:30 keeps its
        ' time, whereas the Date parameters above store only the day.
        cmdTouchCustomerInsert.Parameters.Add("@dsignedin", SqlDbType.DateTime)
        cmdTouchCustomerInsert.Parameters.Add("@luncexport", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@cmobile", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@ccensus", SqlDbType.VarChar, 4)
        cmdTouchCustomerInsert.Parameters.Add("@caddr3", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@ccountry", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@cstatepc", SqlDbType.VarChar, 5)
        cmdTouchCustomerInsert.Parameters.Add("@ctitle", SqlDbType.VarChar, 15)
        cmdTouchCustomerInsert.Parameters.Add("@cfname", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cmname", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@clname", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cknownas", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@csalutaio", SqlDbType.VarChar, 10)
        cmdTouchCustomerInsert.Parameters.Add("@nhisage", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerInsert.Parameters.Add("@nherage", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerInsert.Parameters.Add("@cpartner", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@cpnumber", SqlDbType.VarChar, 15)
        cmdTouchCustomerInsert.Parameters.Add("@cinterests", SqlDbType.VarChar, 40)
        cmdTouchCustomerInsert.Parameters.Add("@ccontactby", SqlDbType.VarChar, 15)
        cmdTouchCustomerInsert.Parameters.Add("@cudf1", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cudf2", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cudf3", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cudfms1", SqlDbType.VarChar, 40)
        ' Country and area codes for the phone, second phone, fax and mobile each travel as
        ' separate short strings of up to 6 and 8 characters, apart from the numbers themselves.
        cmdTouchCustomerInsert.Parameters.Add("@cphonecty", SqlDbType.VarChar, 6)
        cmdTouchCustomerInsert.Parameters.Add("@cphonearea", SqlDbType.VarChar, 8)
        cmdTouchCustomerInsert.Parameters.Add("@cphonecty2", SqlDbType.VarChar, 6)
        cmdTouchCustomerInsert.Parameters.Add("@cphonearea2", SqlDbType.VarChar, 8)
        cmdTouchCustomerInsert.Parameters.Add("@cfaxcty", SqlDbType.VarChar, 6)
        cmdTouchCustomerInsert.Parameters.Add("@cfaxarea", SqlDbType.VarChar, 8)
        cmdTouchCustomerInsert.Parameters.Add("@cmobcty", SqlDbType.VarChar, 6)
        cmdTouchCustomerInsert.Parameters.Add("@cmobarea", SqlDbType.VarChar, 8)
        ' With size 1, only the first character of the gender text is sent, so a value of "Male"
        ' arrives as "M".
        cmdTouchCustomerInsert.Parameters.Add("@cgender", SqlDbType.VarChar, 1)
        cmdTouchCustomerInsert.Parameters.Add("@cfinger", SqlDbType.VarChar, 10)
        cmdTouchCustomerInsert.Parameters.Add("@dhisref", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@dherref", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@dlastedit", SqlDbType.DateTime)
        cmdTouchCustomerInsert.Parameters.Add("@lexmpt", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@cudf4", SqlDbType.VarChar, 20)
        cmdTouchCustomerInsert.Parameters.Add("@cudfms2", SqlDbType.VarChar, 40)
        cmdTouchCustomerInsert.Parameters.Add("@nmoneyheld", SqlDbType.Decimal, 12, 2)
        ' Day and month are two-character strings and the year a four-character one, held
        ' alongside the Date value in @dhisbday. This command sets the two forms independently, so
        ' the caller must fill both.
        cmdTouchCustomerInsert.Parameters.Add("@chisbdayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@chisbdaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@chisbdayy", SqlDbType.VarChar, 4)
        cmdTouchCustomerInsert.Parameters.Add("@cherbdayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@cherbdaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@cherbdayy", SqlDbType.VarChar, 4)
        cmdTouchCustomerInsert.Parameters.Add("@ltextmsg", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@nagerange", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerInsert.Parameters.Add("@ngender", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerInsert.Parameters.Add("@lemailmsg", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@caddressid", SqlDbType.VarChar, 10)
        cmdTouchCustomerInsert.Parameters.Add("@ncreditlmt", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerInsert.Parameters.Add("@ccompany", SqlDbType.VarChar, 30)
        cmdTouchCustomerInsert.Parameters.Add("@linscomp", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@lnodelnote", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@npaycount", SqlDbType.Decimal, 18, 0)
        cmdTouchCustomerInsert.Parameters.Add("@npayvalue", SqlDbType.Decimal, 12, 3)
        cmdTouchCustomerInsert.Parameters.Add("@dlastpay", SqlDbType.Date)
        cmdTouchCustomerInsert.Parameters.Add("@noverride", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerInsert.Parameters.Add("@npaycred", SqlDbType.Decimal, 2, 0)
        cmdTouchCustomerInsert.Parameters.Add("@nminpay", SqlDbType.Decimal, 10, 2)
        cmdTouchCustomerInsert.Parameters.Add("@lvoucher", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@lemailstmt", SqlDbType.Bit)
        cmdTouchCustomerInsert.Parameters.Add("@cdelpluid", SqlDbType.VarChar, 15)
        cmdTouchCustomerInsert.Parameters.Add("@nstatus", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerInsert.Parameters.Add("@ndailychge", SqlDbType.Decimal, 12, 2)
        ' Wedding day, month and year use the same split into two, two and four characters as the
        ' birthday parts, next to the Date value in @dwedding.
        cmdTouchCustomerInsert.Parameters.Add("@cweddayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@cweddaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerInsert.Parameters.Add("@cweddayy", SqlDbType.VarChar, 4)


        ' Overwrites every column of an existing customer except its key, finding the row by
        ' CUNIQUEID alone; unlike the card and address updates, no second column narrows the
        ' match. A customer that does not exist gives zero affected rows rather than an error.
        ' Every parameter needs a value, just as for the insert.
        cmdTouchCustomerUpdate = New SqlClient.SqlCommand("UPDATE Touch_Customer SET [ID]=@ID, [Name]=@Name, [Addr1]=@Addr1, [Addr2]=@Addr2, [Town]=@Town, [County]=@County, [Postcode]=@Postcode, [Telephone]=@Telephone, [FirstDate]=@FirstDate, [ExpiryDate]=@ExpiryDate,[lastsale]=@lastsale,[salesvalue]=@salesvalue, [salescount]=@salescount, [stop]=@stop, [followon]=@followon, [comments]=@comments, [loypoints]=@loypoints, [pointstod]=@pointstod, [redeemtod]=@redeemtod, [redeemval]=@redeemval, [fax]=@fax, [email]=@email,  [sunpts]=@sunpts, [suntod]=@suntod,  [monpts]=@monpts, [montod]=@montod,  [tuepts]=@tuepts, [tuetod]=@tuetod, [wedpts]=@wedpts, [wedtod]=@wedtod, [thrpts]=@thrpts, [thrtod]=@thrtod, [fripts]=@fripts, [fritod]=@fritod, [satpts]=@satpts, [sattod]=@sattod, [photo]=@photo, [weekmax]=@weekmax, [poffset]=@poffset, [card_info]=@card_info, [ndiscount]=@ndiscount, [Tel2]=@tel2, [lmailflag]=@lmailflag, [dhisbday]=@dhisbday, [dherbday]=@dherbday, [dwedding]=@dwedding, [CustomerGroupCuniqueid]=@customergroupcuniqueid, [lexported]=@lexported, [lnewcust]=@lnewcust, [laccount]=@laccount, [dsignedin]=@dsignedin, [luncexport]=@luncexport, [cmobile]=@cmobile, [ccensus]=@ccensus, [caddr3]=@caddr3, [ccountry]=@ccountry, [cstatepc]=@cstatepc, [ctitle]=@ctitle, [cfname]=@cfname, [cmname]=@cmname, [clname]=@clname, [cknownas]=@cknownas, [csalutaio]=@csalutaio, [nhisage]=@nhisage, [nherage]=@nherage, [cpartner]=@cpartner, [cpnumber]=@cpnumber, [cinterests]=@cinterests, [ccontactby]=@ccontactby, [cudf1]=@cudf1, [cduf2]=@cudf2, [cduf3]=@cudf3, [cudfms1]=@cudfms1, [cphonecty]=@cphonecty, [cphonearea]=@cphonearea, [cphonecty2]=@cphonecty2, [cphonearea2]=@cphonearea2,[cfaxcty]=@cfaxcty, [cfaxarea]=@cfaxarea, [cmobcty]=@cmobcty, [cmobarea]=@cmobarea, [cgender]=@cgender, [cfinger]=@cfinger, [dhisref]=@dhisref, [dherref]=@dherref, [dlastedit]=@dlastedit, [lexmpt]=@lexmpt, [cudf4]=@cudf4, [cudfms2]=@cudfms2, [nmoneyheld]=@nmoneyheld, [chisbdayd]=@chisbdayd, [chisbdaym]=@chisbdaym, [chisbdayy]=@chisbdayy, [cherbdayd]=@cherbdayd, [cherbdaym]=@cherbdaym,[cherbdayy]=@cherbdayy, [ltextmsg]=@ltextmsg, [nagerange]=@nagerange, [ngender]=@ngender, [lemailmsg]=@lemailmsg, [caddressid]=@caddressid, [ncreditlmt]=@ncreditlmt, [ccompany]=@ccompany, [linscomp]=@linscomp, [lnodelnote]=@lnodelnote, [npaycount]=@npaycount, [npayvalue]=@npayvalue, [dlastpay]=@dlastpay, [noverride]=@noverride, [npaycred]=@npaycred, [nminpay]=@nminpay, [lvoucher]=@lvoucher, [lemailstmt]=@lemailstmt, [cdelpluid]=@cdelpluid, [nstatus]=@nstatus, [ndailychge]=@ndailychge, [cweddayd]=@cweddayd, [cweddaym]=@cweddaym, [cweddayy]=@cweddayy WHERE [CUNIQUEID]=@cuniqueid", cnnSql)
        ' Declared first but used only in the WHERE clause, so this command never changes a
        ' customer's key. Setting a different id simply targets a different row.
        cmdTouchCustomerUpdate.Parameters.Add("@cuniqueid", SqlDbType.VarChar, 10)
        cmdTouchCustomerUpdate.Parameters.Add("@ID", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@Name", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@Addr1", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@Addr2", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@Town", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@County", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@Postcode", SqlDbType.VarChar, 12)
        cmdTouchCustomerUpdate.Parameters.Add("@Telephone", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@FirstDate", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@ExpiryDate", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@lastsale", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@salesvalue", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@salescount", SqlDbType.BigInt)
        cmdTouchCustomerUpdate.Parameters.Add("@stop", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@followon", SqlDbType.VarChar, 20)
        ' The comments parameter again has no size, so the update sends the full text, as the
        ' insert does.
        cmdTouchCustomerUpdate.Parameters.Add("@comments", SqlDbType.VarChar)
        cmdTouchCustomerUpdate.Parameters.Add("@loypoints", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@pointstod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@redeemtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@redeemval", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@fax", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@email", SqlDbType.VarChar, 56)
        cmdTouchCustomerUpdate.Parameters.Add("@sunpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@suntod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@monpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@montod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@tuepts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@tuetod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@wedpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@wedtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@thrpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@thrtod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@fripts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@fritod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@satpts", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@sattod", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@photo", SqlDbType.VarChar, 64)
        cmdTouchCustomerUpdate.Parameters.Add("@weekmax", SqlDbType.Decimal, 6, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@poffset", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@card_info", SqlDbType.VarChar, 56)
        cmdTouchCustomerUpdate.Parameters.Add("@ndiscount", SqlDbType.Decimal, 6, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@Tel2", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@lmailflag", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@dhisbday", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@dherbday", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@dwedding", SqlDbType.Date)
        ' The group id is again sent as non-Unicode Char text cut to 10 characters, matching the
        ' insert, so both commands store the same value for the same input.
        cmdTouchCustomerUpdate.Parameters.Add("@CustomerGroupCuniqueid", SqlDbType.Char, 10)
        cmdTouchCustomerUpdate.Parameters.Add("@lexported", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@lnewcust", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@laccount", SqlDbType.Bit)
        ' @dsignedin and @dlastedit are the only DateTime parameters in this command. Every other
        ' date parameter is Date and loses the time of day.
        cmdTouchCustomerUpdate.Parameters.Add("@dsignedin", SqlDbType.DateTime)
        cmdTouchCustomerUpdate.Parameters.Add("@luncexport", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@cmobile", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@ccensus", SqlDbType.VarChar, 4)
        cmdTouchCustomerUpdate.Parameters.Add("@caddr3", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@ccountry", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@cstatepc", SqlDbType.VarChar, 5)
        cmdTouchCustomerUpdate.Parameters.Add("@ctitle", SqlDbType.VarChar, 15)
        cmdTouchCustomerUpdate.Parameters.Add("@cfname", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cmname", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@clname", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cknownas", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@csalutaio", SqlDbType.VarChar, 10)
        cmdTouchCustomerUpdate.Parameters.Add("@nhisage", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@nherage", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@cpartner", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@cpnumber", SqlDbType.VarChar, 15)
        cmdTouchCustomerUpdate.Parameters.Add("@cinterests", SqlDbType.VarChar, 40)
        cmdTouchCustomerUpdate.Parameters.Add("@ccontactby", SqlDbType.VarChar, 15)
        cmdTouchCustomerUpdate.Parameters.Add("@cudf1", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cudf2", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cudf3", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cudfms1", SqlDbType.VarChar, 40)
        cmdTouchCustomerUpdate.Parameters.Add("@cphonecty", SqlDbType.VarChar, 6)
        cmdTouchCustomerUpdate.Parameters.Add("@cphonearea", SqlDbType.VarChar, 8)
        cmdTouchCustomerUpdate.Parameters.Add("@cphonecty2", SqlDbType.VarChar, 6)
        cmdTouchCustomerUpdate.Parameters.Add("@cphonearea2", SqlDbType.VarChar, 8)
        cmdTouchCustomerUpdate.Parameters.Add("@cfaxcty", SqlDbType.VarChar, 6)
        cmdTouchCustomerUpdate.Parameters.Add("@cfaxarea", SqlDbType.VarChar, 8)
        cmdTouchCustomerUpdate.Parameters.Add("@cmobcty", SqlDbType.VarChar, 6)
        cmdTouchCustomerUpdate.Parameters.Add("@cmobarea", SqlDbType.VarChar, 8)
        cmdTouchCustomerUpdate.Parameters.Add("@cgender", SqlDbType.VarChar, 1)
        cmdTouchCustomerUpdate.Parameters.Add("@cfinger", SqlDbType.VarChar, 10)
        cmdTouchCustomerUpdate.Parameters.Add("@dhisref", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@dherref", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@dlastedit", SqlDbType.DateTime)
        cmdTouchCustomerUpdate.Parameters.Add("@lexmpt", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@cudf4", SqlDbType.VarChar, 20)
        cmdTouchCustomerUpdate.Parameters.Add("@cudfms2", SqlDbType.VarChar, 40)
        cmdTouchCustomerUpdate.Parameters.Add("@nmoneyheld", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@chisbdayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@chisbdaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@chisbdayy", SqlDbType.VarChar, 4)
        cmdTouchCustomerUpdate.Parameters.Add("@cherbdayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@cherbdaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@cherbdayy", SqlDbType.VarChar, 4)
        cmdTouchCustomerUpdate.Parameters.Add("@ltextmsg", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@nagerange", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@ngender", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@lemailmsg", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@caddressid", SqlDbType.VarChar, 10)
        cmdTouchCustomerUpdate.Parameters.Add("@ncreditlmt", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@ccompany", SqlDbType.VarChar, 30)
        cmdTouchCustomerUpdate.Parameters.Add("@linscomp", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@lnodelnote", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@npaycount", SqlDbType.Decimal, 18, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@npayvalue", SqlDbType.Decimal, 12, 3)
        cmdTouchCustomerUpdate.Parameters.Add("@dlastpay", SqlDbType.Date)
        cmdTouchCustomerUpdate.Parameters.Add("@noverride", SqlDbType.Decimal, 3, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@npaycred", SqlDbType.Decimal, 2, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@nminpay", SqlDbType.Decimal, 10, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@lvoucher", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@lemailstmt", SqlDbType.Bit)
        cmdTouchCustomerUpdate.Parameters.Add("@cdelpluid", SqlDbType.VarChar, 15)
        cmdTouchCustomerUpdate.Parameters.Add("@nstatus", SqlDbType.Decimal, 1, 0)
        cmdTouchCustomerUpdate.Parameters.Add("@ndailychge", SqlDbType.Decimal, 12, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@cweddayd", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@cweddaym", SqlDbType.VarChar, 2)
        cmdTouchCustomerUpdate.Parameters.Add("@cweddayy", SqlDbType.VarChar, 4)


        ' Looks a customer up by CUNIQUEID only, returning the key when the row exists and no row
        ' otherwise. The card and address lookups need two key columns, but this one needs just
        ' one.
        cmdTouchCustomerFind = New SqlClient.SqlCommand("SELECT CUNIQUEID FROM TOUCH_Customer WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)
        ' No size is set, so the id is sent at its own length. Trailing spaces in either the
        ' stored or the supplied id do not affect the = comparison.
        cmdTouchCustomerFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)

    End Sub

End Module

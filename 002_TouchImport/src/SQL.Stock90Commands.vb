' Builds the parameterised SQL commands that write stock sell rows, price levels and hotcodes, and
' keeps each one in a field of the partial module SQL so its other parts can reuse it. Two
' initialisers create the commands on the shared connection cnnSql and register typed parameters
' without values. Each value must therefore be assigned before a command is executed. Each command
' keeps the connection object it was built with, so the initialisers must run after cnnSql holds
' the connection that will be used. The price-level group and the hotcode group each pair a lookup
' with an insert and an update that match on the same key.
Imports System.Data.SqlClient
Partial Module SQL

#Region "DB Definitions"

    ''' <summary>
    ''' Built once by Init_Stock_Commands_90 and reused for every row. Parameter values therefore
    ''' carry over between executions: any field not reassigned for the next row is written again
    ''' with the previous row's value.
    ''' </summary>
    Dim cmdTouchSellUpdate90 As SqlCommand
    Dim cmdTouchPriceLevelFind As SqlCommand
    Dim cmdTouchPriceLevelInsert As SqlCommand
    Dim cmdTouchPriceLevelUpdate As SqlCommand
    Dim cmdBeltarixSellPrice1Update As SqlCommand
    Dim cmdBeltarixSellPrice2Update As SqlCommand
    Dim cmdBeltarixSellPrice3Update As SqlCommand
    Dim cmdBeltarixSellPrice4Update As SqlCommand
    Dim cmdBeltarixSellPrice5Update As SqlCommand
    Dim cmdBeltarixSellPrice6Update As SqlCommand
    ''' <summary>
    ''' Must run before any of the stock commands below is used; until then the fields are Nothing.
    ''' Calling it again replaces every command object, so references held elsewhere would still
    ''' point at the old ones.
    ''' </summary>
    Private Sub Init_Stock_Commands_90()

        ' Rewrites every listed column of one Touch_Sell row, identified by StockSellIdx, in a
        ' single statement. Every parameter must hold a value on each run. A column that should be
        ' empty needs DBNull.Value, because SqlClient does not send a parameter whose Value is
        ' Nothing and the statement then fails. If no row has that StockSellIdx, nothing changes
        ' and ExecuteNonQuery returns 0 rather than raising an error.
        cmdTouchSellUpdate90 = New SqlCommand("UPDATE [Touch_Sell] Set [stock]=@stock,[caseqty]=@caseqty,[min]=@min,[max]=@max,[Stop]=@Stop,[mixmatch]=@mixmatch,[pshift1]=@pshift1,[pshift2]=@pshift2,[pshift3]=@pshift3,[pshift4]=@pshift4,[pshift5]=@pshift5,[pshift6]=@pshift6,[followon]=@followon,[bonus]=@bonus,[kitchen]=@kitchen,[opalert]=@opalert,[prnalert]=@prnalert,[comment1]=@comment1,[comment2]=@comment2,[comment3]=@comment3,[location]=@location,[condiment1]=@condiment1,[condiment2]=@condiment2,[condiment3]=@condiment3,[lastsold]=@lastsold,[lastrece]=@lastrece,[lastorder]=@lastorder,[serialmin]=@serialmin,[serialmax]=@serialmax,[opcomment]=@opcomment,[question1]=@question1,[question2]=@question2,[question3]=@question3,[comprece]=@comprece,[opening]=@opening,[stockin]=@stockin,[stockout]=@stockout,[avgcost]=@avgcost,[lasttake]=@lasttake,[maxdisc]=@maxdisc,[loypoints]=@loypoints,[compstock]=@compstock,[postsale]=@postsale,[takeout]=@takeout,[nonstock]=@nonstock,[custpts]=@custpts,[photo]=@photo,[remtext1]=@remtext1,[remtext2]=@remtext2,[loyex]=@loyex,[redonrem]=@redonrem,[shelf_lab]=@shelf_lab,[prod_lab]=@prod_lab,[sales_qty]=@sales_qty,[casecost]=@casecost,[saleslabel]=@saleslabel,[labelprn]=@labelprn,[cwmgroup]=@cwmgroup,[cwmplu]=@cwmplu,[nuovqty]=@nuovqty,[cuovlabel]=@cuovlabel,[nweight]=@nweight,[lweighable]=@lweighable,[cgroupid]=@cgroupid,[cuniqueid]=@cuniqueid,[nonorder]=@nonorder,[lghost]=@lghost,[nghostsell]=@nghostsell,[nghostmsel]=@nghostmsel,[cmasterplu]=@cmasterplu,[lmodifier]=@lmodifier,[cdefloc]=@cdefloc,[letopup]=@letopup,[lrecipe]=@lrecipe,[lonfly]=@lonfly,[luncexport]=@luncexport,[ltracking]=@ltracking,[ndcstubs]=@ndcstubs,[lrepair]=@lrepair,[nrepmargin]=@nrepmargin,[ldcmeasure]=@ldcmeasure,[nwsfcolour]=@nwsfcolour,[nwsbcolour]=@nwsbcolour,[lwsexclude]=@lwsexclude,[lsageexcl]=@lsageexcl,[nwsseq]=@nwsseq,[lusepict]=@lusepict,[lnontax]=@lnontax,[ltrainee]=@ltrainee,[lnoreturn]=@lnoreturn,[lwsconsol]=@lwsconsol,[lascondi]=@lascondi,[lusedmm]=@lusedmm,[ctheme]=@ctheme,[nrcpremote]=@nrcpremote,[mrcpinst]=@mrcpinst,[lrcpdispla]=@lrcpdispla,[lrcpdtrain]=@lrcpdtrain,[nthfcolour]=@nthfcolour,[lvoucher]=@lvoucher,[lvchaccnt]=@lvchaccnt,[lvchticket]=@lvchticket,[lvchserial]=@lvchserial,[lfreqplu]=@lfreqplu,[ifrequency]=@ifrequency,[ldelivery]=@ldelivery,[ilabwareid]=@ilabwareid,[lpackage]=@lpackage,[nthbcolour]=@nthbcolour,[linsurance]=@linsurance,[nonorderu]=@nonorderu,[leodprint]=@leodprint,[lwghtbcode]=@lwghtbcode WHERE [StockSellIdx]=@StockSellIdx", cnnSql)
        ' SqlClient binds these parameters by name, so the order of the Add calls need not follow
        ' the SET list. Decimal parameters get no precision or scale here, so SqlClient takes both
        ' from each assigned value.
        cmdTouchSellUpdate90.Parameters.Add("stock", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("caseqty", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("min", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("max", SqlDbType.BigInt)
        ' TinyInt accepts 0 to 255, so a Byte-sized value is expected. A larger number fails when
        ' the value is converted.
        cmdTouchSellUpdate90.Parameters.Add("Stop", SqlDbType.TinyInt)
        cmdTouchSellUpdate90.Parameters.Add("mixmatch", SqlDbType.Int)
        ' UniqueIdentifier parameters take Guid values. An unlinked reference has to be written as
        ' DBNull.Value, not as an empty string.
        cmdTouchSellUpdate90.Parameters.Add("pshift1", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("pshift2", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("pshift3", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("pshift4", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("pshift5", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("pshift6", SqlDbType.UniqueIdentifier)
        ' VarChar parameters are given no size, so SqlClient sizes each one from the string
        ' assigned. The column's own width still limits what the server will accept.
        cmdTouchSellUpdate90.Parameters.Add("followon", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("bonus", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("kitchen", SqlDbType.Int)
        cmdTouchSellUpdate90.Parameters.Add("opalert", SqlDbType.TinyInt)
        cmdTouchSellUpdate90.Parameters.Add("prnalert", SqlDbType.TinyInt)

        cmdTouchSellUpdate90.Parameters.Add("comment1", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("comment2", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("comment3", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("location", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("condiment1", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("condiment2", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("condiment3", SqlDbType.UniqueIdentifier)
        ' SqlDbType.Date carries only the calendar day, so any time of day in the assigned
        ' DateTime is not stored.
        cmdTouchSellUpdate90.Parameters.Add("lastsold", SqlDbType.Date)
        cmdTouchSellUpdate90.Parameters.Add("lastrece", SqlDbType.Date)
        cmdTouchSellUpdate90.Parameters.Add("lastorder", SqlDbType.Date)
        cmdTouchSellUpdate90.Parameters.Add("serialmin", SqlDbType.SmallInt)
        cmdTouchSellUpdate90.Parameters.Add("serialmax", SqlDbType.SmallInt)
        cmdTouchSellUpdate90.Parameters.Add("opcomment", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("question1", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("question2", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("question3", SqlDbType.UniqueIdentifier)
        ' Bit parameters take Boolean values: True is stored as 1 and False as 0.
        cmdTouchSellUpdate90.Parameters.Add("comprece", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("opening", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("stockin", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("stockout", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("avgcost", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("lasttake", SqlDbType.Date)
        cmdTouchSellUpdate90.Parameters.Add("maxdisc", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("loypoints", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("compstock", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("postsale", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("takeout", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nonstock", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("custpts", SqlDbType.Int)
        cmdTouchSellUpdate90.Parameters.Add("photo", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("remtext1", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("remtext2", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("loyex", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("redonrem", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("shelf_lab", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("prod_lab", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("sales_qty", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("casecost", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("saleslabel", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("labelprn", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("cwmgroup", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("cwmplu", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("nuovqty", SqlDbType.Decimal)
        ' Unlike the neighbouring text fields, cuovlabel is typed as a Guid reference.
        cmdTouchSellUpdate90.Parameters.Add("cuovlabel", SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate90.Parameters.Add("nweight", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("lweighable", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("cgroupid", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("cuniqueid", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("nonorder", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("lghost", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nghostsell", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("nghostmsel", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("cmasterplu", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("lmodifier", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("cdefloc", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("letopup", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lrecipe", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lonfly", SqlDbType.Bit)

        ' The n-prefixed name ndcstubs is typed here as Bit, so it takes a Boolean like the
        ' l-prefixed flags around it.
        cmdTouchSellUpdate90.Parameters.Add("luncexport", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ltracking", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ndcstubs", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lrepair", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nrepmargin", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("ldcmeasure", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nwsfcolour", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("nwsbcolour", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("lwsexclude", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lsageexcl", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nwsseq", SqlDbType.Int)
        cmdTouchSellUpdate90.Parameters.Add("lusepict", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lnontax", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ltrainee", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lnoreturn", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lwsconsol", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lascondi", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lusedmm", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ctheme", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("nrcpremote", SqlDbType.TinyInt)
        cmdTouchSellUpdate90.Parameters.Add("mrcpinst", SqlDbType.VarChar)
        cmdTouchSellUpdate90.Parameters.Add("lrcpdispla", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lrcpdtrain", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nthfcolour", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("lvoucher", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lvchaccnt", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lvchticket", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lvchserial", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lfreqplu", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ifrequency", SqlDbType.Int)
        cmdTouchSellUpdate90.Parameters.Add("ldelivery", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("ilabwareid", SqlDbType.Int)
        cmdTouchSellUpdate90.Parameters.Add("lpackage", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nthbcolour", SqlDbType.BigInt)
        cmdTouchSellUpdate90.Parameters.Add("linsurance", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("nonorderu", SqlDbType.Decimal)
        cmdTouchSellUpdate90.Parameters.Add("leodprint", SqlDbType.Bit)
        cmdTouchSellUpdate90.Parameters.Add("lwghtbcode", SqlDbType.Bit)
        ' This is the WHERE key and the only parameter not in the SET list. It is registered last,
        ' but matching is by name, not position.
        cmdTouchSellUpdate90.Parameters.Add("StockSellIdx", SqlDbType.UniqueIdentifier)

        ' Returns the cuniqueid of the price level stored for one stock sell row and level number.
        ' ExecuteScalar yields Nothing when no such level exists, which tells the caller whether
        ' the insert or the update command applies.
        cmdTouchPriceLevelFind = New SqlCommand("SELECT cuniqueid FROM TOUCH_PriceLevels WHERE StockSellIdx=@StockSellIdx AND nPriceLvl=@NPriceLvl", cnnSql)
        cmdTouchPriceLevelFind.Parameters.Add("@StockSellIdx", SqlDbType.UniqueIdentifier)
        cmdTouchPriceLevelFind.Parameters.Add("@NPricelvl", SqlDbType.Int)

        ' Adds a new price-level row. Only the insert sets CuniqueId, so an existing level keeps
        ' its cuniqueid when its price is later updated.
        cmdTouchPriceLevelInsert = New SqlCommand("INSERT INTO TOUCH_PriceLevels (StockSellIdx,CuniqueId,nPriceLvl,nPrice,SellUnitIdx) values(@StockSellIdx, @cuniqueid, @nPriceLvl, @nPrice, @SellUnitIdx)", cnnSql)
        cmdTouchPriceLevelInsert.Parameters.Add("@StockSellidx", SqlDbType.UniqueIdentifier)
        ' The size is fixed at 10 characters for this parameter. SqlClient truncates a longer
        ' input value to that length before sending it.
        cmdTouchPriceLevelInsert.Parameters.Add("@cuniqueid", SqlDbType.NVarChar, 10)
        cmdTouchPriceLevelInsert.Parameters.Add("@nPriceLvl", SqlDbType.Int)
        ' Money is stored with four decimal places. For example, a price of 2.5 is held as 2.5000.
        cmdTouchPriceLevelInsert.Parameters.Add("@nPrice", SqlDbType.Money)
        cmdTouchPriceLevelInsert.Parameters.Add("@SellUnitIdx", SqlDbType.UniqueIdentifier)

        ' Changes only the price and sell unit of an existing level, matching on the same
        ' StockSellIdx and nPriceLvl pair the find command uses. It affects zero rows if that
        ' level has not been inserted yet.
        cmdTouchPriceLevelUpdate = New SqlCommand("UPDATE Touch_PriceLevels Set nPrice=@nPrice, SellUnitIdx=@SellUnitIdx where StockSellIdx=@StockSellIdx AND nPriceLvl=@nPriceLvl", cnnSql)
        cmdTouchPriceLevelUpdate.Parameters.Add("@StockSellidx", SqlDbType.UniqueIdentifier)
        cmdTouchPriceLevelUpdate.Parameters.Add("@nPriceLvl", SqlDbType.Int)
        cmdTouchPriceLevelUpdate.Parameters.Add("@nPrice", SqlDbType.Money)
        cmdTouchPriceLevelUpdate.Parameters.Add("@SellUnitIdx", SqlDbType.UniqueIdentifier)

        ' Price 1 is written to sell_price and sellunitidx in Prog_Stock_Sell rather than to
        ' Touch_Sell. It has no quantity parameter, unlike numbers 2 to 6.
        cmdBeltarixSellPrice1Update = New SqlCommand("UPDATE Prog_Stock_Sell Set sell_price=@price, sellunitidx=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice1Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice1Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice1Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)

        ' Numbers 2 to 6 each update one numbered slot of Touch_Sell: qtyN, priceN and unitidxN.
        ' The slot number is fixed in the SQL text, so choosing the slot means choosing the
        ' command.
        cmdBeltarixSellPrice2Update = New SqlCommand("UPDATE Touch_Sell Set qty2=@qty, price2=@price, unitidx2=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice2Update.Parameters.Add("@qty", SqlDbType.Decimal)
        cmdBeltarixSellPrice2Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice2Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice2Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)
        ' Same shape as the slot-2 command, writing qty3, price3 and unitidx3.
        cmdBeltarixSellPrice3Update = New SqlCommand("UPDATE Touch_Sell Set qty3=@qty, price3=@price, unitidx3=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice3Update.Parameters.Add("@qty", SqlDbType.Decimal)
        cmdBeltarixSellPrice3Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice3Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice3Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice4Update = New SqlCommand("UPDATE Touch_Sell Set qty4=@qty, price4=@price, unitidx4=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice4Update.Parameters.Add("@qty", SqlDbType.Decimal)
        cmdBeltarixSellPrice4Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice4Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice4Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice5Update = New SqlCommand("UPDATE Touch_Sell Set qty5=@qty, price5=@price, unitidx5=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice5Update.Parameters.Add("@qty", SqlDbType.Decimal)
        cmdBeltarixSellPrice5Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice5Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice5Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice6Update = New SqlCommand("UPDATE Touch_Sell Set qty6=@qty, price6=@price, unitidx6=@unitidx WHERE StockSellIdx=@StockSellIdx", cnnSql)
        cmdBeltarixSellPrice6Update.Parameters.Add("@qty", SqlDbType.Decimal)
        cmdBeltarixSellPrice6Update.Parameters.Add("@price", SqlDbType.Decimal)
        cmdBeltarixSellPrice6Update.Parameters.Add("@unitidx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSellPrice6Update.Parameters.Add("@stocksellidx", SqlDbType.UniqueIdentifier)

    End Sub
    ''' <summary>
    ''' Created by Init_Hotcode_Commands and shared like the stock commands. They are Nothing until
    ''' that method has run against the open connection.
    ''' </summary>
    Dim cmdTouchHotcodeInsert As SqlCommand
    Dim cmdTouchHotcodeUpdate As SqlCommand
    Dim cmdTouchHotcodeFind As SqlCommand
    ''' <summary>
    ''' Builds the lookup, insert and update for Touch_Hotcode, all keyed on the Hotcode value. It
    ''' is independent of Init_Stock_Commands_90, so the two can run in either order.
    ''' </summary>
    Private Sub Init_Hotcode_Commands()
        ' The INSERT has no column list, so the two values fill the table's columns in their
        ' declared order. It works only while Touch_Hotcode has Hotcode and Action in that order
        ' and no other column needing a value.
        cmdTouchHotcodeInsert = New SqlCommand("INSERT INTO [Touch_Hotcode] Values(@Hotcode,@Action)", cnnSql)
        cmdTouchHotcodeInsert.Parameters.Add("@Hotcode", SqlDbType.VarChar)
        cmdTouchHotcodeInsert.Parameters.Add("@Action", SqlDbType.VarChar)

        ' Replaces only the Action of an existing hotcode. If the code is not present, zero rows
        ' change and no row is created.
        cmdTouchHotcodeUpdate = New SqlCommand("UPDATE [Touch_Hotcode] Set [Action]=@Action WHERE [Hotcode]=@Hotcode", cnnSql)
        cmdTouchHotcodeUpdate.Parameters.Add("@Hotcode", SqlDbType.VarChar)
        cmdTouchHotcodeUpdate.Parameters.Add("@Action", SqlDbType.VarChar)

        ' Returns the hotcode itself when it exists, or Nothing from ExecuteScalar when it does
        ' not. That result lets a caller choose between the insert and the update above.
        cmdTouchHotcodeFind = New SqlCommand("SELECT Hotcode FROM TOUCH_Hotcode WHERE Hotcode=@Hotcode", cnnSql)
        cmdTouchHotcodeFind.Parameters.Add("@Hotcode", SqlDbType.VarChar)

    End Sub
#End Region

End Module

Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' Builds every stock-related command once on cnnSql. It does not open the connection or
    ''' execute anything; callers fill in the parameter values and run the commands. Each command
    ''' keeps the connection object that cnnSql holds at this point, so cnnSql must be assigned
    ''' before this runs. Pointing cnnSql at a new connection later leaves these commands on the old
    ''' one.
    ''' </summary>
    Private Sub Init_Stock_Commands()


        ' There is no column list, so the nine values go into Prog_Stock_Sell in the table's own
        ' column order. Adding, removing or reordering a column there makes this insert fail or
        ' puts values into the wrong columns. Apart from the parameters, every new selling line
        ' gets 1 in the fifth column, the fixed identifier shown in the seventh column, and 0 in
        ' the last two.
        cmdBeltarixSellInsert = New SqlCommand("INSERT INTO [Prog_Stock_Sell] Values(@StockSellIdx,@StockIdx,@Alpha,@Barcode,1,@Price,'00000001-0001-0001-0001-000000000001',0,0)",cnnSql)
        ' Only five of the nine inserted values come from parameters, one for each placeholder.
        ' Add leaves each Value unset, so the caller must give all five a value, or DBNull.Value
        ' for NULL, before running the insert. The @StockSellIdx given here becomes the key that
        ' cmdBeltarixSellUpdate, cmdBeltarixSellUpdateOld and cmdBeltarixSellStockFind match on.
        cmdBeltarixSellInsert.Parameters.Add("@StockSellIdx",SqlDbType.UniqueIdentifier)
        ' @StockIdx ties the selling line to a stock item. cmdBeltarixSellStockFind reads this
        ' value back from a StockSellIdx, and cmdBeltarixStockFind checks whether a Prog_Stock row
        ' with that key exists.
        cmdBeltarixSellInsert.Parameters.Add("@StockIdx",SqlDbType.UniqueIdentifier)
        ' @Alpha and @Barcode have no Size, so SqlClient sizes them from each value's length when
        ' the command runs. As VarChar they are sent as non-Unicode text. The barcode stored here
        ' is the value cmdBeltarixSellIdxFind searches on.
        cmdBeltarixSellInsert.Parameters.Add("@Alpha",SqlDbType.VarChar)
        cmdBeltarixSellInsert.Parameters.Add("@Barcode",SqlDbType.VarChar)
        ' @Price is Decimal here with no Precision or Scale set, so SqlClient takes both from the
        ' value it is given. cmdBeltarixSellUpdateOld sends its price as Money instead, which
        ' keeps at most four decimal places.
        cmdBeltarixSellInsert.Parameters.Add("@Price",SqlDbType.Decimal)

        ' Changes only the description text and leaves Sell_Price as it is. The command below also
        ' overwrites the price.
        cmdBeltarixSellUpdate = New SqlCommand("UPDATE [Prog_Stock_Sell] Set Alpha=@Alpha WHERE StockSellIdx=@StockSellIdx", cnnSql)
        ' Parameters bind by name, so adding @Alpha before @StockSellIdx does not have to follow
        ' their order in the statement.
        cmdBeltarixSellUpdate.Parameters.Add("@Alpha", SqlDbType.VarChar)
        ' A StockSellIdx that matches no row makes this update affect zero rows without an error.
        ' ExecuteNonQuery then returns 0, and that is the only sign that nothing changed.
        cmdBeltarixSellUpdate.Parameters.Add("@StockSellIdx", SqlDbType.UniqueIdentifier)


        ' Same as the command above, except Sell_Price is also set from @Price.
        cmdBeltarixSellUpdateOld = New SqlCommand("UPDATE [Prog_Stock_Sell] Set Alpha=@Alpha, Sell_Price=@Price WHERE StockSellIdx=@StockSellIdx", cnnSql)
        ' This command's parameters are the two of cmdBeltarixSellUpdate plus @Price. Which of the
        ' two commands is run decides whether the stored price is kept or overwritten.
        cmdBeltarixSellUpdateOld.Parameters.Add("@Alpha", SqlDbType.VarChar)
        cmdBeltarixSellUpdateOld.Parameters.Add("@StockSellIdx", SqlDbType.UniqueIdentifier)
        ' Money keeps at most four decimal places, while the insert above sends its price as
        ' Decimal.
        cmdBeltarixSellUpdateOld.Parameters.Add("@Price",SqlDbType.Money)

        ' Nothing limits this to one row. A barcode held by several selling lines returns several
        ' StockSellIdx values, and an unknown barcode returns no row.
        cmdBeltarixSellIdxFind = new SqlCommand("SELECT StockSellIdx FROM PROG_Stock_Sell WHERE BARCODE=@Barcode",cnnSql)
        ' The barcode is matched as VarChar text, so a barcode that was stored with leading zeros
        ' has to be searched with the same zeros.
        cmdBeltarixSellIdxFind.Parameters.Add("@Barcode",SqlDbType.VarChar)


        ' Maps a selling line back to the stock item it belongs to. An unknown StockSellIdx
        ' returns no row.
        cmdBeltarixSellStockFind = new SqlCommand("SELECT StockIdx FROM PROG_Stock_Sell WHERE stockSellIdx=@StockSellIdx",cnnSql)
        cmdBeltarixSellStockFind.Parameters.Add("@StockSellIdx",SqlDbType.UniqueIdentifier)

        ' Finds a stock item by its text code. Nothing here limits the match to one row, and an
        ' unknown code gives no row. cmdBeltarixStockUpdate never writes ID_Code, so updates made
        ' through it do not change what this lookup finds.
        cmdBeltarixStockFindCode = new SqlCommand("SELECT StockIdx FROM PROG_Stock WHERE ID_Code=@Code",cnnSql)
        ' @Code is VarChar with no Size, so its length comes from each value. It has the same type
        ' as the @Code parameter of cmdBeltarixStockInsert.
        cmdBeltarixStockFindCode.Parameters.Add("@Code",SqlDbType.VarChar)

        ' Unlike the Prog_ inserts, this one names its columns, so Touch_Sell's column order does
        ' not matter here. Each listed column still needs a matching placeholder, and each
        ' placeholder needs a parameter with a value. SqlClient raises an error for a parameter
        ' whose Value is Nothing, so NULL has to be sent as DBNull.Value.
        cmdTouchSellInsert = New SqlCommand("INSERT INTO [Touch_Sell] ( StockSellIdx, PLU_Number, qty2, price2, qty3, price3, qty4, price4, qty5, price5, qty6, price6, stock, caseqty, min, max, Stop, mixmatch, pshift1, pshift2, pshift3, pshift4, pshift5, pshift6, followon, bonus, kitchen, opalert, prnalert, comment1, comment2, comment3, location, condiment1, condiment2, condiment3, unitidx2, unitidx3, unitidx4, unitidx5, unitidx6, lastsold, lastrece, lastorder, serialmin, serialmax, opcomment, question1, question2, question3, comprece, opening, stockin, stockout, avgcost, lasttake, maxdisc, loypoints, compstock, postsale, takeout, nonstock, custpts, photo, remtext1, remtext2, loyex, redonrem, shelf_lab, prod_lab, sales_qty, casecost, saleslabel, labelprn, cwmgroup, cwmplu, nuovqty, cuovlabel, nweight, lweighable, cgroupid, cuniqueid, nonorder, lghost, nghostsell, nghostmsel, cmasterplu, lmodifier, cdefloc, letopup, lrecipe, lonfly, luncexport, ltracking, ndcstubs, lrepair, nrepmargin, ldcmeasure, nwsfcolour, nwsbcolour, lwsexclude, lsageexcl, nwsseq, lusepict, lnontax, ltrainee, lnoreturn, lwsconsol, lascondi, lusedmm, ctheme, nrcpremote, mrcpinst, lrcpdispla, lrcpdtrain, nthfcolour, lvoucher, lvchaccnt, lvchticket, lvchserial, lfreqplu, ifrequency, ldelivery, ilabwareid, lpackage, nthbcolour, linsurance, nonorderu, leodprint, lwghtbcode) " & _
            "VALUES (@StockSellIdx,@PLU_Number,@qty2,@price2,@qty3,@price3,@qty4,@price4,@qty5,@price5,@qty6,@price6,@stock,@caseqty,@min,@max,@Stop,@mixmatch,@pshift1,@pshift2,@pshift3,@pshift4,@pshift5,@pshift6,@followon,@bonus,@kitchen,@opalert,@prnalert,@comment1,@comment2,@comment3,@location,@condiment1,@condiment2,@condiment3,@unitidx2,@unitidx3,@unitidx4,@unitidx5,@unitidx6,@lastsold,@lastrece,@lastorder,@serialmin,@serialmax,@opcomment,@question1,@question2,@question3,@comprece,@opening,@stockin,@stockout,@avgcost,@lasttake,@maxdisc,@loypoints,@compstock,@postsale,@takeout,@nonstock,@custpts,@photo,@remtext1,@remtext2,@loyex,@redonrem,@shelf_lab,@prod_lab,@sales_qty,@casecost,@saleslabel,@labelprn,@cwmgroup,@cwmplu,@nuovqty,@cuovlabel,@nweight,@lweighable,@cgroupid,@cuniqueid,@nonorder,@lghost,@nghostsell,@nghostmsel,@cmasterplu,@lmodifier,@cdefloc,@letopup,@lrecipe,@lonfly,@luncexport,@ltracking,@ndcstubs,@lrepair,@nrepmargin,@ldcmeasure,@nwsfcolour,@nwsbcolour,@lwsexclude,@lsageexcl,@nwsseq,@lusepict,@lnontax,@ltrainee,@lnoreturn,@lwsconsol,@lascondi,@lusedmm,@ctheme,@nrcpremote,@mrcpinst,@lrcpdispla,@lrcpdtrain,@nthfcolour,@lvoucher,@lvchaccnt,@lvchticket,@lvchserial,@lfreqplu,@ifrequency,@ldelivery,@ilabwareid,@lpackage,@nthbcolour,@linsurance,@nonorderu,@leodprint,@lwghtbcode)", cnnSql)

        ' These names are added without the leading @ used by the other commands in this file.
        ' SqlClient binds parameters by name, so the order of these Add calls does not have to
        ' follow the column list.
        cmdTouchSellInsert.Parameters.Add("StockSellIdx",                      SqlDbType.UniqueIdentifier)
        ' PLU_Number is the only parameter of this insert that cmdTouchSellUpdate lacks, so this
        ' command is the only one here that can set it. As Int it accepts -2,147,483,648 to
        ' 2,147,483,647.
        cmdTouchSellInsert.Parameters.Add("PLU_Number",                        SqlDbType.Int)
        ' The ten qty and price parameters come in pairs numbered 2 to 6. They are Decimal with no
        ' Precision or Scale set, so SqlClient takes both from each value, and a value wider than
        ' its Touch_Sell column raises an error when the command runs.
        cmdTouchSellInsert.Parameters.Add("qty2",                              SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("price2",                            SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("qty3",                              SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("price3",                            SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("qty4",                              SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("price4",                            SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("qty5",                              SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("price5",                            SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("qty6",                              SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("price6",                            SqlDbType.Decimal)
        ' stock, opening, stockin and stockout are Decimal as well, so a fractional quantity such
        ' as 2.5 can be sent.
        cmdTouchSellInsert.Parameters.Add("stock",                             SqlDbType.Decimal)
        ' caseqty, min and max are BigInt, 64-bit whole numbers. cmdBeltarixStockInsert sends its
        ' @Min and @Max as 32-bit Int, so a level above 2,147,483,647 fits here but not there.
        cmdTouchSellInsert.Parameters.Add("caseqty",                           SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("min",                               SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("max",                               SqlDbType.BigInt)
        ' Stop, opalert and prnalert are TinyInt, so only values from 0 to 255 can be sent.
        cmdTouchSellInsert.Parameters.Add("Stop",                              SqlDbType.TinyInt)
        ' mixmatch, kitchen, custpts, nwsseq, ifrequency and ilabwareid are the Int parameters of
        ' this insert, limited to the 32-bit range.
        cmdTouchSellInsert.Parameters.Add("mixmatch",                          SqlDbType.Int)
        ' pshift1 to pshift6 take Guid keys. cmdBeltarixIdentifyShift, further down, is the lookup
        ' in this file that reads ShiftIdx values from Touch_Shift by shift number.
        cmdTouchSellInsert.Parameters.Add("pshift1",                           SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("pshift2",                           SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("pshift3",                           SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("pshift4",                           SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("pshift5",                           SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("pshift6",                           SqlDbType.UniqueIdentifier)
        ' followon and the other VarChar parameters have no Size, so SqlClient sizes each one from
        ' its value's length and sends the text as non-Unicode. With default connection settings,
        ' a value longer than its column raises a truncation error rather than being cut short.
        cmdTouchSellInsert.Parameters.Add("followon",                          SqlDbType.VarChar)
        ' bonus, loypoints and nonorder are BigInt, like caseqty.
        cmdTouchSellInsert.Parameters.Add("bonus",                             SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("kitchen",                           SqlDbType.Int)
        cmdTouchSellInsert.Parameters.Add("opalert",                           SqlDbType.TinyInt)
        cmdTouchSellInsert.Parameters.Add("prnalert",                          SqlDbType.TinyInt)
        ' comment1 to comment3 are three separate text columns, and each needs its own value,
        ' DBNull.Value included, before the insert runs.
        cmdTouchSellInsert.Parameters.Add("comment1",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("comment2",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("comment3",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("location",                          SqlDbType.VarChar)
        ' condiment1 to condiment3 take Guid keys. cmdBeltarixIdentifyCondiment reads CondimentIdx
        ' values from Touch_Condiment by condiment number.
        cmdTouchSellInsert.Parameters.Add("condiment1",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("condiment2",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("condiment3",                        SqlDbType.UniqueIdentifier)
        ' unitidx2 to unitidx6 carry five Guid keys. The file's two unit lookups,
        ' cmdBeltarixIdentifyUnit and cmdBeltarixIdentifyUnitQty, are the commands here that read
        ' UnitIdx values.
        cmdTouchSellInsert.Parameters.Add("unitidx2",                          SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("unitidx3",                          SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("unitidx4",                          SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("unitidx5",                          SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("unitidx6",                          SqlDbType.UniqueIdentifier)
        ' Date parameters carry only the date, and any time of day in the value is dropped. The
        ' same applies to lasttake.
        cmdTouchSellInsert.Parameters.Add("lastsold",                          SqlDbType.Date)
        ' lastrece and lastorder follow the same Date rule as lastsold, so a DateTime holding
        ' 14:30 on some day reaches the row as that day only.
        cmdTouchSellInsert.Parameters.Add("lastrece",                          SqlDbType.Date)
        cmdTouchSellInsert.Parameters.Add("lastorder",                         SqlDbType.Date)
        ' serialmin and serialmax are SmallInt, so only values from -32,768 to 32,767 can be sent.
        cmdTouchSellInsert.Parameters.Add("serialmin",                         SqlDbType.SmallInt)
        cmdTouchSellInsert.Parameters.Add("serialmax",                         SqlDbType.SmallInt)
        cmdTouchSellInsert.Parameters.Add("opcomment",                         SqlDbType.VarChar)
        ' question1 to question3 take Guid keys. cmdBeltarixIdentifyQuestion reads QuestionIdx
        ' values from Touch_Question by question number.
        cmdTouchSellInsert.Parameters.Add("question1",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("question2",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("question3",                         SqlDbType.UniqueIdentifier)
        ' comprece and the other Bit parameters take Boolean values, sent as 1 for True and 0 for
        ' False. DBNull.Value sends NULL instead of either.
        cmdTouchSellInsert.Parameters.Add("comprece",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("opening",                           SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("stockin",                           SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("stockout",                          SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("avgcost",                           SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("lasttake",                          SqlDbType.Date)
        ' maxdisc, like avgcost, sales_qty and casecost, is Decimal with its precision taken from
        ' each value.
        cmdTouchSellInsert.Parameters.Add("maxdisc",                           SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("loypoints",                         SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("compstock",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("postsale",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("takeout",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nonstock",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("custpts",                           SqlDbType.Int)
        cmdTouchSellInsert.Parameters.Add("photo",                             SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("remtext1",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("remtext2",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("loyex",                             SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("redonrem",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("shelf_lab",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("prod_lab",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("sales_qty",                         SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("casecost",                          SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("saleslabel",                        SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("labelprn",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("cwmgroup",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("cwmplu",                            SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("nuovqty",                           SqlDbType.Decimal)
        ' cuovlabel is a Guid key even though it sits among Decimal and text parameters, so it
        ' needs a Guid value or DBNull.Value.
        cmdTouchSellInsert.Parameters.Add("cuovlabel",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellInsert.Parameters.Add("nweight",                           SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("lweighable",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("cgroupid",                          SqlDbType.VarChar)
        ' cuniqueid is text here, the same type as the CUNIQUEID value that cmdStockAltInsert
        ' writes into Touch_SellAlt.
        cmdTouchSellInsert.Parameters.Add("cuniqueid",                         SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("nonorder",                          SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("lghost",                            SqlDbType.Bit)
        ' nghostsell and nghostmsel are Decimal, while nghostsell's neighbour lghost is a Bit
        ' flag.
        cmdTouchSellInsert.Parameters.Add("nghostsell",                        SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("nghostmsel",                        SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("cmasterplu",                        SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("lmodifier",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("cdefloc",                           SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("letopup",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lrecipe",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lonfly",                            SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("luncexport",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ltracking",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ndcstubs",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lrepair",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nrepmargin",                        SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("ldcmeasure",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nwsfcolour",                        SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("nwsbcolour",                        SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("lwsexclude",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lsageexcl",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nwsseq",                            SqlDbType.Int)
        cmdTouchSellInsert.Parameters.Add("lusepict",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lnontax",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ltrainee",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lnoreturn",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lwsconsol",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lascondi",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lusedmm",                           SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ctheme",                            SqlDbType.VarChar)
        ' nrcpremote is TinyInt too, so only 0 to 255 can be sent.
        cmdTouchSellInsert.Parameters.Add("nrcpremote",                        SqlDbType.TinyInt)
        cmdTouchSellInsert.Parameters.Add("mrcpinst",                          SqlDbType.VarChar)
        cmdTouchSellInsert.Parameters.Add("lrcpdispla",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lrcpdtrain",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nthfcolour",                        SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("lvoucher",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lvchaccnt",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lvchticket",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lvchserial",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("lfreqplu",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ifrequency",                        SqlDbType.Int)
        cmdTouchSellInsert.Parameters.Add("ldelivery",                         SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("ilabwareid",                        SqlDbType.Int)
        cmdTouchSellInsert.Parameters.Add("lpackage",                          SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nthbcolour",                        SqlDbType.BigInt)
        cmdTouchSellInsert.Parameters.Add("linsurance",                        SqlDbType.Bit)
        cmdTouchSellInsert.Parameters.Add("nonorderu",                         SqlDbType.Decimal)
        cmdTouchSellInsert.Parameters.Add("leodprint",                         SqlDbType.Bit)
        ' lwghtbcode is the last column of the insert list and its last placeholder. A column
        ' added to the insert needs a column name, a placeholder and an Add call like this one;
        ' without the placeholder or the parameter, the command fails when run.
        cmdTouchSellInsert.Parameters.Add("lwghtbcode",                        SqlDbType.Bit)

        ' This overwrites every Touch_Sell column listed in the insert except StockSellIdx,
        ' PLU_Number and stock, so an update keeps the stored PLU number and stock figure. A
        ' column whose parameter the caller sets to DBNull.Value becomes NULL; it does not keep
        ' its old value.
        cmdTouchSellUpdate = New SqlCommand("UPDATE [Touch_Sell] Set [qty2]=@qty2,[price2]=@price2,[qty3]=@qty3,[price3]=@price3,[qty4]=@qty4,[price4]=@price4,[qty5]=@qty5,[price5]=@price5,[qty6]=@qty6,[price6]=@price6,[caseqty]=@caseqty,[min]=@min,[max]=@max,[Stop]=@Stop,[mixmatch]=@mixmatch,[pshift1]=@pshift1,[pshift2]=@pshift2,[pshift3]=@pshift3,[pshift4]=@pshift4,[pshift5]=@pshift5,[pshift6]=@pshift6,[followon]=@followon,[bonus]=@bonus,[kitchen]=@kitchen,[opalert]=@opalert,[prnalert]=@prnalert,[comment1]=@comment1,[comment2]=@comment2,[comment3]=@comment3,[location]=@location,[condiment1]=@condiment1,[condiment2]=@condiment2,[condiment3]=@condiment3,[unitidx2]=@unitidx2,[unitidx3]=@unitidx3,[unitidx4]=@unitidx4,[unitidx5]=@unitidx5,[unitidx6]=@unitidx6,[lastsold]=@lastsold,[lastrece]=@lastrece,[lastorder]=@lastorder,[serialmin]=@serialmin,[serialmax]=@serialmax,[opcomment]=@opcomment,[question1]=@question1,[question2]=@question2,[question3]=@question3,[comprece]=@comprece,[opening]=@opening,[stockin]=@stockin,[stockout]=@stockout,[avgcost]=@avgcost,[lasttake]=@lasttake,[maxdisc]=@maxdisc,[loypoints]=@loypoints,[compstock]=@compstock,[postsale]=@postsale,[takeout]=@takeout,[nonstock]=@nonstock,[custpts]=@custpts,[photo]=@photo,[remtext1]=@remtext1,[remtext2]=@remtext2,[loyex]=@loyex,[redonrem]=@redonrem,[shelf_lab]=@shelf_lab,[prod_lab]=@prod_lab,[sales_qty]=@sales_qty,[casecost]=@casecost,[saleslabel]=@saleslabel,[labelprn]=@labelprn,[cwmgroup]=@cwmgroup,[cwmplu]=@cwmplu,[nuovqty]=@nuovqty,[cuovlabel]=@cuovlabel,[nweight]=@nweight,[lweighable]=@lweighable,[cgroupid]=@cgroupid,[cuniqueid]=@cuniqueid,[nonorder]=@nonorder,[lghost]=@lghost,[nghostsell]=@nghostsell,[nghostmsel]=@nghostmsel,[cmasterplu]=@cmasterplu,[lmodifier]=@lmodifier,[cdefloc]=@cdefloc,[letopup]=@letopup,[lrecipe]=@lrecipe,[lonfly]=@lonfly,[luncexport]=@luncexport,[ltracking]=@ltracking,[ndcstubs]=@ndcstubs,[lrepair]=@lrepair,[nrepmargin]=@nrepmargin,[ldcmeasure]=@ldcmeasure,[nwsfcolour]=@nwsfcolour,[nwsbcolour]=@nwsbcolour,[lwsexclude]=@lwsexclude,[lsageexcl]=@lsageexcl,[nwsseq]=@nwsseq,[lusepict]=@lusepict,[lnontax]=@lnontax,[ltrainee]=@ltrainee,[lnoreturn]=@lnoreturn,[lwsconsol]=@lwsconsol,[lascondi]=@lascondi,[lusedmm]=@lusedmm,[ctheme]=@ctheme,[nrcpremote]=@nrcpremote,[mrcpinst]=@mrcpinst,[lrcpdispla]=@lrcpdispla,[lrcpdtrain]=@lrcpdtrain,[nthfcolour]=@nthfcolour,[lvoucher]=@lvoucher,[lvchaccnt]=@lvchaccnt,[lvchticket]=@lvchticket,[lvchserial]=@lvchserial,[lfreqplu]=@lfreqplu,[ifrequency]=@ifrequency,[ldelivery]=@ldelivery,[ilabwareid]=@ilabwareid,[lpackage]=@lpackage,[nthbcolour]=@nthbcolour,[linsurance]=@linsurance,[nonorderu]=@nonorderu,[leodprint]=@leodprint,[lwghtbcode]=@lwghtbcode WHERE [StockSellIdx]=@StockSellIdx",cnnSql)

        ' The update's parameters carry the same names and types as the insert's, apart from the
        ' missing PLU_Number, so both commands can be filled by name from one set of values.
        cmdTouchSellUpdate.Parameters.Add("qty2",                            SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("price2",                          SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("qty3",                            SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("price3",                          SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("qty4",                            SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("price4",                          SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("qty5",                            SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("price5",                          SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("qty6",                            SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("price6",                          SqlDbType.Decimal)
        ' stock is added although the SET list has no @stock, so whatever value it holds never
        ' reaches the row.
        cmdTouchSellUpdate.Parameters.Add("stock",                           SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("caseqty",                         SqlDbType.BigInt)
        ' min and max are BigInt here as in the insert, wider than the Int @Min and @Max of the
        ' Prog_Stock commands.
        cmdTouchSellUpdate.Parameters.Add("min",                             SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("max",                             SqlDbType.BigInt)
        ' The same ranges as the insert apply: Stop, opalert, prnalert and nrcpremote take 0 to
        ' 255, and serialmin and serialmax take -32,768 to 32,767.
        cmdTouchSellUpdate.Parameters.Add("Stop",                            SqlDbType.TinyInt)
        cmdTouchSellUpdate.Parameters.Add("mixmatch",                        SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("pshift1",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("pshift2",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("pshift3",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("pshift4",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("pshift5",                         SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("pshift6",                         SqlDbType.UniqueIdentifier)
        ' followon and the other VarChar parameters are sized from each value here too. Setting
        ' one to DBNull.Value writes NULL over the stored text.
        cmdTouchSellUpdate.Parameters.Add("followon",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("bonus",                           SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("kitchen",                         SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("opalert",                         SqlDbType.TinyInt)
        cmdTouchSellUpdate.Parameters.Add("prnalert",                        SqlDbType.TinyInt)
        cmdTouchSellUpdate.Parameters.Add("comment1",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("comment2",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("comment3",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("location",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("condiment1",                      SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("condiment2",                      SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("condiment3",                      SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("unitidx2",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("unitidx3",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("unitidx4",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("unitidx5",                        SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("unitidx6",                        SqlDbType.UniqueIdentifier)
        ' The Date parameters drop any time of day, as in the insert.
        cmdTouchSellUpdate.Parameters.Add("lastsold",                        SqlDbType.Date)
        cmdTouchSellUpdate.Parameters.Add("lastrece",                        SqlDbType.Date)
        cmdTouchSellUpdate.Parameters.Add("lastorder",                       SqlDbType.Date)
        cmdTouchSellUpdate.Parameters.Add("serialmin",                       SqlDbType.SmallInt)
        cmdTouchSellUpdate.Parameters.Add("serialmax",                       SqlDbType.SmallInt)
        cmdTouchSellUpdate.Parameters.Add("opcomment",                       SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("question1",                       SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("question2",                       SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("question3",                       SqlDbType.UniqueIdentifier)
        ' A Bit parameter set to DBNull.Value writes NULL over the stored flag rather than keeping
        ' it.
        cmdTouchSellUpdate.Parameters.Add("comprece",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("opening",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("stockin",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("stockout",                        SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("avgcost",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("lasttake",                        SqlDbType.Date)
        cmdTouchSellUpdate.Parameters.Add("maxdisc",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("loypoints",                       SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("compstock",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("postsale",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("takeout",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nonstock",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("custpts",                         SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("photo",                           SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("remtext1",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("remtext2",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("loyex",                           SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("redonrem",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("shelf_lab",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("prod_lab",                        SqlDbType.Bit)
        ' sales_qty and casecost are Decimal, with precision and scale taken from each value.
        cmdTouchSellUpdate.Parameters.Add("sales_qty",                       SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("casecost",                        SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("saleslabel",                      SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("labelprn",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("cwmgroup",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("cwmplu",                          SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("nuovqty",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("cuovlabel",                       SqlDbType.UniqueIdentifier)
        cmdTouchSellUpdate.Parameters.Add("nweight",                         SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("lweighable",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("cgroupid",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("cuniqueid",                       SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("nonorder",                        SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("lghost",                          SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nghostsell",                      SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("nghostmsel",                      SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("cmasterplu",                      SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("lmodifier",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("cdefloc",                         SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("letopup",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lrecipe",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lonfly",                          SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("luncexport",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ltracking",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ndcstubs",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lrepair",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nrepmargin",                      SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("ldcmeasure",                      SqlDbType.Bit)
        ' nwsfcolour and nwsbcolour are BigInt, as in the insert.
        cmdTouchSellUpdate.Parameters.Add("nwsfcolour",                      SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("nwsbcolour",                      SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("lwsexclude",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lsageexcl",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nwsseq",                          SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("lusepict",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lnontax",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ltrainee",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lnoreturn",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lwsconsol",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lascondi",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lusedmm",                         SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ctheme",                          SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("nrcpremote",                      SqlDbType.TinyInt)
        cmdTouchSellUpdate.Parameters.Add("mrcpinst",                        SqlDbType.VarChar)
        cmdTouchSellUpdate.Parameters.Add("lrcpdispla",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lrcpdtrain",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nthfcolour",                      SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("lvoucher",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lvchaccnt",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lvchticket",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lvchserial",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("lfreqplu",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ifrequency",                      SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("ldelivery",                       SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("ilabwareid",                      SqlDbType.Int)
        cmdTouchSellUpdate.Parameters.Add("lpackage",                        SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nthbcolour",                      SqlDbType.BigInt)
        cmdTouchSellUpdate.Parameters.Add("linsurance",                      SqlDbType.Bit)
        cmdTouchSellUpdate.Parameters.Add("nonorderu",                       SqlDbType.Decimal)
        cmdTouchSellUpdate.Parameters.Add("leodprint",                       SqlDbType.Bit)
        ' lwghtbcode is the last column in the SET list. The StockSellIdx added next is the only
        ' parameter used in the WHERE clause.
        cmdTouchSellUpdate.Parameters.Add("lwghtbcode",                      SqlDbType.Bit)
        ' This is added last but fills the WHERE clause. A key that matches no row makes the
        ' update affect zero rows, and no error is raised.
        cmdTouchSellUpdate.Parameters.Add("StockSellIdx",                    SqlDbType.UniqueIdentifier)


        ' Returns the key it was given when a Touch_Sell row exists and no row otherwise, so a
        ' result shows whether the till settings for this selling line are already stored.
        cmdTouchSellFind = New SqlCommand("SELECT StockSellIdx FROM TOUCH_SELL WHERE StockSellIdx=@StockSellIdx",cnnSql)
        ' ExecuteScalar gives the key back when the row exists and Nothing when it does not. That
        ' lets a caller decide between cmdTouchSellInsert for a missing row and cmdTouchSellUpdate
        ' for an existing one.
        cmdTouchSellFind.Parameters.Add("@StockSellIdx",SqlDbType.UniqueIdentifier)


        ' Returns the key it was given when the Prog_Stock row exists and no row otherwise.
        cmdBeltarixStockFind = new SqlCommand("SELECT StockIdx FROM PROG_Stock WHERE stockIdx=@StockIdx",cnnSql)
        ' Like cmdTouchSellFind, this only tests existence, since the selected value is the same
        ' key that was passed in.
        cmdBeltarixStockFind.Parameters.Add("@StockIdx",SqlDbType.UniqueIdentifier)


        ' There is no column list here either, so the 23 values must line up with Prog_Stock's
        ' column order. Only the 13 parameters come from the caller. The other values are fixed: 0
        ' in the tenth and last two columns, NULL in the thirteenth and sixteenth, and empty
        ' strings in the seventeenth to twenty-first.
        cmdBeltarixStockInsert = New SQLCommand("INSERT INTO [Prog_Stock] Values(@Idx,@Code,@Desc,@Department,@Supplier,@Tax,@Purch,@Cost,@Sell,0,@Min,@Max,NULL,@Active,@Deleted,NULL,'','','','','',0,0)",cnnSql)
        ' @Idx is the new stock item's key, the value the update's WHERE clause later matches on.
        ' All 13 parameters need a value before the insert runs, and the ten fixed values in the
        ' statement cannot be changed through parameters.
        cmdBeltarixStockInsert.Parameters.Add("@Idx", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockInsert.Parameters.Add("@Code", SqlDbType.VarChar)
        cmdBeltarixStockInsert.Parameters.Add("@Desc", SqlDbType.VarChar)
        ' @Department, @Supplier and @Tax take Guid keys. cmdBeltarixIdentifyDepartment,
        ' cmdBeltarixIdentifySupplier and cmdBeltarixIdentifyTax below read DepartmentIdx,
        ' SupplierIdx and TaxIdx values from the Touch_ tables.
        cmdBeltarixStockInsert.Parameters.Add("@Department", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockInsert.Parameters.Add("@Supplier", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockInsert.Parameters.Add("@Tax", SqlDbType.UniqueIdentifier)
        ' @Purch is a Guid as well; the update writes it to PurchaseUnitIdx.
        cmdBeltarixStockInsert.Parameters.Add("@Purch", SqlDbType.UniqueIdentifier)
        ' @Cost and @Sell are Money, at most four decimal places, like the price of
        ' cmdBeltarixSellUpdateOld.
        cmdBeltarixStockInsert.Parameters.Add("@Cost", SqlDbType.Money)
        cmdBeltarixStockInsert.Parameters.Add("@Sell", SqlDbType.Money)
        ' @Min and @Max are Int, a narrower range than the BigInt min and max sent to Touch_Sell.
        cmdBeltarixStockInsert.Parameters.Add("@Min", SqlDbType.Int)
        cmdBeltarixStockInsert.Parameters.Add("@Max", SqlDbType.Int)
        ' @Active and @Deleted take Boolean values, sent as 1 or 0.
        cmdBeltarixStockInsert.Parameters.Add("@Active", SqlDbType.Bit)
        cmdBeltarixStockInsert.Parameters.Add("@Deleted", SqlDbType.Bit)

        ' ID_Code, Active and Deleted are not in the SET list, so a stock item keeps the code and
        ' flags it was inserted with.
        cmdBeltarixStockUpdate = New SQLCommand("UPDATE [Prog_Stock] Set Description=@Desc, DepartmentIdx=@Department, SupplierIdx=@Supplier, TaxIdx=@Tax, PurchaseUnitIdx=@Purch, Cost_Price=@Cost,Sell_Price=@Sell,Min_Level=@Min, Max_Level=@Max  WHERE StockIdx=@Idx",cnnSql)
        ' @Idx is added first though it is only used in the WHERE clause; binding by name makes
        ' the order irrelevant. An unknown key updates no row and raises no error. These ten
        ' parameters are the insert's thirteen without @Code, @Active and @Deleted.
        cmdBeltarixStockUpdate.Parameters.Add("@Idx", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixStockUpdate.Parameters.Add("@Department", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockUpdate.Parameters.Add("@Supplier", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockUpdate.Parameters.Add("@Tax", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockUpdate.Parameters.Add("@Purch", SqlDbType.UniqueIdentifier)
        cmdBeltarixStockUpdate.Parameters.Add("@Cost", SqlDbType.Money)
        cmdBeltarixStockUpdate.Parameters.Add("@Sell", SqlDbType.Money)
        cmdBeltarixStockUpdate.Parameters.Add("@Min", SqlDbType.Int)
        cmdBeltarixStockUpdate.Parameters.Add("@Max", SqlDbType.Int)

        ' Resolves a supplier's text ID to its SupplierIdx key. With ExecuteScalar an unknown ID
        ' gives Nothing, and if several rows share the ID only the first one returned is used.
        cmdBeltarixIdentifySupplier = new SqlCommand("SELECT SupplierIdx FROM Touch_Supplier WHERE ID=@Value",cnnSql)
        ' The ID is compared as VarChar text, so it must be passed exactly as stored.
        cmdBeltarixIdentifySupplier.Parameters.Add("@Value", SqlDbType.VarChar)

        ' Works like the supplier lookup: a text ID goes in, DepartmentIdx comes out, and
        ' ExecuteScalar gives Nothing when the ID is unknown.
        cmdBeltarixIdentifyDepartment = new SqlCommand("SELECT DepartmentIdx FROM Touch_Department WHERE ID=@Value",cnnSql)
        cmdBeltarixIdentifyDepartment.Parameters.Add("@Value", SqlDbType.VarChar)

        ' Resolves a tax number to its TaxIdx. An unknown number gives no row.
        cmdBeltarixIdentifyTax = new SqlCommand("SELECT TaxIdx FROM Touch_Tax WHERE Number=@Value",cnnSql)
        ' Tax numbers are sent as SmallInt, so only -32,768 to 32,767 can be looked up. The other
        ' lookups in this group pass their key as VarChar text.
        cmdBeltarixIdentifyTax.Parameters.Add("@Value", SqlDbType.SmallInt)

        ' Resolves a question number, passed as text, to its QuestionIdx, with no row for an
        ' unknown number.
        cmdBeltarixIdentifyQuestion  = new SqlCommand("SELECT QuestionIdx FROM Touch_Question WHERE QuestionNumber=@Value",cnnSql)
        cmdBeltarixIdentifyQuestion.Parameters.Add("@Value", SqlDbType.VarChar)

        ' Resolves a condiment number, passed as text, to its CondimentIdx, with no row for an
        ' unknown number.
        cmdBeltarixIdentifyCondiment = new SqlCommand("SELECT CondimentIdx FROM Touch_Condiment WHERE CondimentNumber=@Value",cnnSql)
        cmdBeltarixIdentifyCondiment.Parameters.Add("@Value", SqlDbType.VarChar)

        ' Resolves a shift number, passed as text, to its ShiftIdx, with no row for an unknown
        ' number.
        cmdBeltarixIdentifyShift = new SqlCommand("SELECT ShiftIdx FROM Touch_Shift WHERE ShiftNumber=@Value",cnnSql)
        cmdBeltarixIdentifyShift.Parameters.Add("@Value", SqlDbType.VarChar)

        ' Resolves a unit's text ID in Touch_Unit to its UnitIdx, with no row for an unknown ID.
        cmdBeltarixIdentifyUnit = new SqlCommand("SELECT UnitIdx FROM Touch_Unit WHERE ID=@Value",cnnSql)
        cmdBeltarixIdentifyUnit.Parameters.Add("@Value", SqlDbType.VarChar)

        ' top(1) has no ORDER BY. When several Prog_Unit rows share the quantity, which one comes
        ' back is not fixed and can differ between runs. Unlike the lookup above, this reads
        ' Prog_Unit by quantity, not Touch_Unit by ID.
        cmdBeltarixIdentifyUnitQty = new SqlCommand("SELECT top(1) UnitIdx FROM Prog_Unit WHERE Quantity=@Value",cnnSql)
        ' The quantity is passed as VarChar text and compared with Quantity on the server, so SQL
        ' Server's own conversion rules decide how a text such as '12' matches the stored value.
        cmdBeltarixIdentifyUnitQty.Parameters.Add("@Value", SqlDbType.VarChar)


        ' The selling-line column here is StockSellId, not StockSellIdx as in the other tables.
        cmdStockAltInsert = New SqlCommand("INSERT INTO [Touch_SellAlt] (StockSellId, ALTSKU, PRILEV, CUNIQUEID) Values(@StockSellId,@ALTSKU,@PRILEV,@CUNIQUEID)", cnnSql)
        ' Each of the four parameters needs a value before the insert runs. Nothing in this
        ' statement checks for an existing pair of selling line and alternate code, so
        ' cmdStockAltFind can be run first to see whether the pair is already stored.
        cmdStockAltInsert.Parameters.Add("@StockSellId", SqlDbType.UniqueIdentifier)
        cmdStockAltInsert.Parameters.Add("@ALTSKU", SqlDbType.VarChar)
        ' @PRILEV is Int, the only numeric value of this insert.
        cmdStockAltInsert.Parameters.Add("@PRILEV", SqlDbType.Int)
        cmdStockAltInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        ' Matches on both the selling line and the alternate code, so the same code attached to a
        ' different selling line is not found.
        cmdStockAltFind = New SqlCommand("SELECT ALTSKU FROM Touch_SellAlt WHERE StockSellId=@StockSellId AND ALTSKU=@Altsku", cnnSql)
        ' ExecuteScalar returns the ALTSKU when the pair exists and Nothing when it does not.
        cmdStockAltFind.Parameters.Add("@StockSellId", SqlDbType.UniqueIdentifier)
        cmdStockAltFind.Parameters.Add("@ALTSKU", SqlDbType.VarChar)

        ' This runs as one statement on the server. If a row already exists for this stock item,
        ' supplier and purchase unit, only its Ref_Code changes and its stored prices stay as they
        ' are. Otherwise a row is added with Last_Date fixed at 1980-01-01 and @price written to
        ' both Last_Price and Current_Cost, so @price only matters for new rows. For example, with
        ' price 2.50 the first call inserts Last_Price 2.50 and Current_Cost 2.50. A second call
        ' for the same three keys with 3.00 leaves both at 2.50 and only rewrites Ref_Code.
        cmdStockSupplierUpdateAdd = New SqlCommand("if (Select COUNT(*) FROM Prog_Stock_Supplier WHERE StockIdx=@stockidx AND SupplierIdx=@supplieridx and Last_PurchaseUnitIdx=@unitidx) > 0 " & _
                                              " begin Update Prog_Stock_Supplier set Ref_Code=@supref WHERE StockIdx=@stockidx AND SupplierIdx=@supplieridx and Last_PurchaseUnitIdx=@unitidx End " & _
                                              " else " & _
                                              " begin insert into Prog_Stock_Supplier (StockIdx, SupplierIdx,Last_Date,Last_Price,Last_PurchaseUnitIdx,Current_Cost,Ref_Code) values (@stockidx,@supplieridx,'1980-01-01',@price,@unitidx,@price,@supref) End", cnnSql)
        ' The parameters bind by name to the placeholders used in both branches. The stock,
        ' supplier and unit keys appear in the IF test, the UPDATE's WHERE clause and the INSERT,
        ' so one set of values drives whichever branch runs.
        cmdStockSupplierUpdateAdd.Parameters.Add("@StockIdx", SqlDbType.UniqueIdentifier)
        cmdStockSupplierUpdateAdd.Parameters.Add("@SupplierIdx", SqlDbType.UniqueIdentifier)
        cmdStockSupplierUpdateAdd.Parameters.Add("@UnitIdx", SqlDbType.UniqueIdentifier)
        ' @supref is the only value the update branch writes, so Ref_Code is the one field a
        ' repeat call for the same three keys can change.
        cmdStockSupplierUpdateAdd.Parameters.Add("@supref", SqlDbType.VarChar)
        ' @price is Money, at most four decimal places, and is read only by the insert branch.
        cmdStockSupplierUpdateAdd.Parameters.Add("@price", SqlDbType.Money)

    End Sub

End Module

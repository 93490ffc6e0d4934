' Imports one source stock row into two sets of records: a Touch sell row plus a Beltarix sell
' record, and a Beltarix stock record that the sell record points to. Lookup columns are first
' resolved to Guids with the Identify_Item_Blank and Identify_Item_Default helpers. A barcode
' search for an existing sell record then chooses between the insert path and the update path.
' Both paths then import price levels, compute a sell price, insert or update the stock record,
' and finish with alternate codes and supplier links. Every command is a module-level object whose
' parameters are overwritten on each call, so calls must not overlap. Writes made before a failing
' step are not undone here.
Option Compare Text

Imports TouchImport.Constants
Imports System.Data.OleDb


Partial Module SQL


    ''' <summary>
    ''' Reads the current row of dr and writes it out, so the caller must already have moved the
    ''' reader onto a row; the reader is only read, never advanced or reassigned. Returns False as
    ''' soon as any Execute_Command reports failure, and True once the stock record is written and
    ''' the two trailing imports have run; their results are not checked.
    ''' </summary>
    Public Function Import_Touch_Stock_90(ByRef dr As OleDb.OleDbDataReader) As Boolean

        ' The shift lookups are resolved once, before branching, so the insert and update paths
        ' bind the same six values. Each comes back as a Guid, and that Guid is stored in place of
        ' the raw column value.
        Dim pshift1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift1"))
        Dim pshift2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift2"))
        Dim pshift3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift3"))
        Dim pshift4 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift4"))
        Dim pshift5 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift5"))
        Dim pshift6 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr("pshift6"))

        ' Question and condiment columns are turned into Guids the same way, through their own
        ' identify commands, and the resulting Guids are bound to both Touch commands.
        Dim Question1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr("Question1"))
        Dim Question2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr("Question2"))
        Dim Question3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr("Question3"))

        Dim Condiment1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr("Condiment1"))
        Dim Condiment2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr("Condiment2"))
        Dim Condiment3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr("Condiment3"))

        ' The unit label text becomes a Guid here, and it is that Guid, not the text, that is
        ' later bound to the cuovlabel parameter.
        Dim Unit As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr("CUOVLABEL"))
        ' These four use Identify_Item_Default rather than Identify_Item_Blank. Purch is looked up
        ' from the case quantity through the unit-quantity command, so the stock record stores a
        ' reference rather than the number itself.
        Dim Supplier As Guid = Identify_Item_Default(cmdBeltarixIdentifySupplier, dr("Supp"))
        Dim Department As Guid = Identify_Item_Default(cmdBeltarixIdentifyDepartment, dr("Dept"))
        Dim Tax As Guid = Identify_Item_Default(cmdBeltarixIdentifyTax, dr("vatcode"))
        Dim Purch As Guid = Identify_Item_Default(cmdBeltarixIdentifyUnitQty, dr("caseqty"))

        ' StockSellIdx is set on both paths. StockIdx starts as Blank_Guid and is replaced either
        ' by a code search and new Guid (insert path) or by the sell record's link (update path);
        ' whatever it ends up as becomes the stock key used below.
        Dim StockSellIdx As Guid
        Dim StockIdx As Guid = Blank_Guid
        Dim SellPrice As Decimal


        ' The source Plu is the barcode, and a Blank_Guid result from this search is taken as "no
        ' sell record yet", which selects the insert path.
        cmdBeltarixSellIdxFind.Parameters("@Barcode").Value = dr("Plu")
        StockSellIdx = Find_Command(cmdBeltarixSellIdxFind)
        If StockSellIdx = Blank_Guid Then

            ' The sell id is generated here rather than by the database, so the same key can be
            ' given to the Touch sell row, the Beltarix sell record and the price-level import.
            StockSellIdx = Guid.NewGuid

            ' Before creating a stock id, the code searches for a stock record whose code equals
            ' the Plu. If one exists, the new sell record is attached to it instead of creating a
            ' duplicate stock item.
            cmdBeltarixStockFindCode.Parameters("@Code").Value = dr("Plu")
            StockIdx = Find_Command(cmdBeltarixStockFindCode)

            If StockIdx = Blank_Guid Then
                ' The stock row for a new id is only inserted further down, when cmdBeltarixStockFind
                ' finds nothing for StockIdx.
                StockIdx = Guid.NewGuid
            End If

            cmdTouchSellInsert.Parameters("StockSellIdx").Value = StockSellIdx
            ' A Plu number is drawn from myPluControl only when a sell row is created; the update
            ' path never changes it.
            cmdTouchSellInsert.Parameters("Plu_Number").Value = myPluControl.Get_Next_Plu(1, 1000000)
            ' Quantity and price levels two to six, and the unit ids further down, are only set on
            ' insert. The update command has no such parameters, so existing rows keep their
            ' stored values.
            cmdTouchSellInsert.Parameters("qty2").Value = 0
            cmdTouchSellInsert.Parameters("price2").Value = 0
            cmdTouchSellInsert.Parameters("qty3").Value = 0
            cmdTouchSellInsert.Parameters("price3").Value = 0
            cmdTouchSellInsert.Parameters("qty4").Value = 0
            cmdTouchSellInsert.Parameters("price4").Value = 0
            cmdTouchSellInsert.Parameters("qty5").Value = 0
            cmdTouchSellInsert.Parameters("price5").Value = 0
            cmdTouchSellInsert.Parameters("qty6").Value = 0
            cmdTouchSellInsert.Parameters("price6").Value = 0
            cmdTouchSellInsert.Parameters("stock").Value = dr("stock")
            cmdTouchSellInsert.Parameters("caseqty").Value = dr("caseqty")
            cmdTouchSellInsert.Parameters("min").Value = dr("min")
            cmdTouchSellInsert.Parameters("max").Value = dr("max")
            cmdTouchSellInsert.Parameters("Stop").Value = dr("Stop")
            cmdTouchSellInsert.Parameters("mixmatch").Value = dr("mixmatch")
            cmdTouchSellInsert.Parameters("pshift1").Value = pshift1
            cmdTouchSellInsert.Parameters("pshift2").Value = pshift2
            cmdTouchSellInsert.Parameters("pshift3").Value = pshift3
            cmdTouchSellInsert.Parameters("pshift4").Value = pshift4
            cmdTouchSellInsert.Parameters("pshift5").Value = pshift5
            cmdTouchSellInsert.Parameters("pshift6").Value = pshift6
            ' The column is trimmed through late binding on the returned Object. A DBNull value
            ' has no Trim member, so it would raise an exception that is not caught in this
            ' function. The same holds for every other trimmed column.
            cmdTouchSellInsert.Parameters("followon").Value = dr("followon").trim
            cmdTouchSellInsert.Parameters("bonus").Value = dr("bonus")
            cmdTouchSellInsert.Parameters("kitchen").Value = dr("kitchen")
            cmdTouchSellInsert.Parameters("opalert").Value = dr("opalert")
            cmdTouchSellInsert.Parameters("prnalert").Value = dr("prnalert")
            cmdTouchSellInsert.Parameters("comment1").Value = dr("comment1").trim
            cmdTouchSellInsert.Parameters("comment2").Value = dr("comment2").trim
            cmdTouchSellInsert.Parameters("comment3").Value = dr("comment3").trim
            cmdTouchSellInsert.Parameters("location").Value = dr("location").trim
            cmdTouchSellInsert.Parameters("condiment1").Value = Condiment1
            cmdTouchSellInsert.Parameters("condiment2").Value = Condiment2
            cmdTouchSellInsert.Parameters("condiment3").Value = Condiment3
            ' Extra unit ids start at Default_Guid rather than Blank_Guid.
            cmdTouchSellInsert.Parameters("unitidx2").Value = Default_Guid
            cmdTouchSellInsert.Parameters("unitidx3").Value = Default_Guid
            cmdTouchSellInsert.Parameters("unitidx4").Value = Default_Guid
            cmdTouchSellInsert.Parameters("unitidx5").Value = Default_Guid
            cmdTouchSellInsert.Parameters("unitidx6").Value = Default_Guid
            cmdTouchSellInsert.Parameters("lastsold").Value = dr("lastsold")
            cmdTouchSellInsert.Parameters("lastrece").Value = dr("lastrece")
            cmdTouchSellInsert.Parameters("lastorder").Value = dr("lastorder")
            cmdTouchSellInsert.Parameters("serialmin").Value = dr("serialmin")
            cmdTouchSellInsert.Parameters("serialmax").Value = dr("serialmax")
            cmdTouchSellInsert.Parameters("opcomment").Value = dr("opcomment")
            cmdTouchSellInsert.Parameters("question1").Value = Question1
            cmdTouchSellInsert.Parameters("question2").Value = Question2
            cmdTouchSellInsert.Parameters("question3").Value = Question3
            cmdTouchSellInsert.Parameters("comprece").Value = dr("comprece")
            cmdTouchSellInsert.Parameters("opening").Value = dr("opening")
            cmdTouchSellInsert.Parameters("stockin").Value = dr("stockin")
            cmdTouchSellInsert.Parameters("stockout").Value = dr("stockout")
            cmdTouchSellInsert.Parameters("avgcost").Value = dr("avgcost")
            cmdTouchSellInsert.Parameters("lasttake").Value = dr("lasttake")
            ' If reading the column throws, for example because the source table has no maxdisc
            ' column, the parameter falls back to 100.0, so one import can handle source tables
            ' with and without it.
            Try
                cmdTouchSellInsert.Parameters("maxdisc").Value = dr("maxdisc")
            Catch ex As Exception
                cmdTouchSellInsert.Parameters("maxdisc").Value = 100.0
            End Try
            cmdTouchSellInsert.Parameters("loypoints").Value = dr("loypoints")
            cmdTouchSellInsert.Parameters("compstock").Value = dr("compstock")
            cmdTouchSellInsert.Parameters("postsale").Value = dr("postsale")
            cmdTouchSellInsert.Parameters("takeout").Value = dr("takeout")
            cmdTouchSellInsert.Parameters("nonstock").Value = dr("nonstock")
            cmdTouchSellInsert.Parameters("custpts").Value = dr("custpts")
            cmdTouchSellInsert.Parameters("photo").Value = dr("photo")
            cmdTouchSellInsert.Parameters("remtext1").Value = dr("remtext1").trim
            cmdTouchSellInsert.Parameters("remtext2").Value = dr("remtext2").trim
            cmdTouchSellInsert.Parameters("loyex").Value = dr("loyex")
            cmdTouchSellInsert.Parameters("redonrem").Value = dr("redonrem")
            cmdTouchSellInsert.Parameters("shelf_lab").Value = dr("shelf_lab")
            cmdTouchSellInsert.Parameters("prod_lab").Value = dr("prod_lab")
            cmdTouchSellInsert.Parameters("sales_qty").Value = dr("sales_qty")
            cmdTouchSellInsert.Parameters("casecost").Value = dr("casecost")
            cmdTouchSellInsert.Parameters("saleslabel").Value = dr("saleslabel")
            cmdTouchSellInsert.Parameters("labelprn").Value = dr("labelprn")
            cmdTouchSellInsert.Parameters("cwmgroup").Value = dr("cwmgroup")
            cmdTouchSellInsert.Parameters("cwmplu").Value = dr("cwmplu")
            cmdTouchSellInsert.Parameters("nuovqty").Value = dr("nuovqty")
            ' Binds the resolved unit Guid from the CUOVLABEL lookup, not the label text in the
            ' row.
            cmdTouchSellInsert.Parameters("cuovlabel").Value = Unit
            cmdTouchSellInsert.Parameters("nweight").Value = dr("nweight")
            cmdTouchSellInsert.Parameters("lweighable").Value = dr("lweighable")
            cmdTouchSellInsert.Parameters("cgroupid").Value = dr("cgroupid")
            cmdTouchSellInsert.Parameters("cuniqueid").Value = dr("cuniqueid")
            cmdTouchSellInsert.Parameters("nonorder").Value = dr("nonorder")
            cmdTouchSellInsert.Parameters("lghost").Value = dr("lghost")
            cmdTouchSellInsert.Parameters("nghostsell").Value = dr("nghostsell")
            cmdTouchSellInsert.Parameters("nghostmsel").Value = dr("nghostmsel")
            cmdTouchSellInsert.Parameters("cmasterplu").Value = dr("cmasterplu")
            cmdTouchSellInsert.Parameters("lmodifier").Value = dr("lmodifier")
            cmdTouchSellInsert.Parameters("cdefloc").Value = dr("cdefloc")
            cmdTouchSellInsert.Parameters("letopup").Value = dr("letopup")
            cmdTouchSellInsert.Parameters("lrecipe").Value = dr("lrecipe")
            cmdTouchSellInsert.Parameters("lonfly").Value = dr("lonfly")
            cmdTouchSellInsert.Parameters("luncexport").Value = dr("luncexport")
            cmdTouchSellInsert.Parameters("ltracking").Value = dr("ltracking")
            cmdTouchSellInsert.Parameters("ndcstubs").Value = dr("ndcstubs")
            cmdTouchSellInsert.Parameters("lrepair").Value = dr("lrepair")
            cmdTouchSellInsert.Parameters("nrepmargin").Value = dr("nrepmargin")
            cmdTouchSellInsert.Parameters("ldcmeasure").Value = dr("ldcmeasure")
            cmdTouchSellInsert.Parameters("nwsfcolour").Value = dr("nwsfcolour")
            cmdTouchSellInsert.Parameters("nwsbcolour").Value = dr("nwsbcolour")
            cmdTouchSellInsert.Parameters("lwsexclude").Value = dr("lwsexclude")
            cmdTouchSellInsert.Parameters("lsageexcl").Value = dr("lsageexcl")
            cmdTouchSellInsert.Parameters("nwsseq").Value = dr("nwsseq")
            cmdTouchSellInsert.Parameters("lusepict").Value = dr("lusepict")
            cmdTouchSellInsert.Parameters("lnontax").Value = dr("lnontax")
            cmdTouchSellInsert.Parameters("ltrainee").Value = dr("ltrainee")
            cmdTouchSellInsert.Parameters("lnoreturn").Value = dr("lnoreturn")
            cmdTouchSellInsert.Parameters("lwsconsol").Value = dr("lwsconsol")
            cmdTouchSellInsert.Parameters("lascondi").Value = dr("lascondi")
            cmdTouchSellInsert.Parameters("lusedmm").Value = dr("lusedmm")
            cmdTouchSellInsert.Parameters("ctheme").Value = dr("ctheme")
            cmdTouchSellInsert.Parameters("nrcpremote").Value = dr("nrcpremote")
            cmdTouchSellInsert.Parameters("mrcpinst").Value = dr("mrcpinst")
            cmdTouchSellInsert.Parameters("lrcpdispla").Value = dr("lrcpdispla")
            cmdTouchSellInsert.Parameters("lrcpdtrain").Value = dr("lrcpdtrain")
            cmdTouchSellInsert.Parameters("nthfcolour").Value = dr("nthfcolour")
            cmdTouchSellInsert.Parameters("lvoucher").Value = dr("lvoucher")
            cmdTouchSellInsert.Parameters("lvchaccnt").Value = dr("lvchaccnt")
            cmdTouchSellInsert.Parameters("lvchticket").Value = dr("lvchticket")
            cmdTouchSellInsert.Parameters("lvchserial").Value = dr("lvchserial")
            cmdTouchSellInsert.Parameters("lfreqplu").Value = dr("lfreqplu")
            cmdTouchSellInsert.Parameters("ifrequency").Value = dr("ifrequency")
            cmdTouchSellInsert.Parameters("ldelivery").Value = dr("ldelivery")
            cmdTouchSellInsert.Parameters("ilabwareid").Value = dr("ilabwareid")
            cmdTouchSellInsert.Parameters("lpackage").Value = dr("lpackage")
            cmdTouchSellInsert.Parameters("nthbcolour").Value = dr("nthbcolour")
            cmdTouchSellInsert.Parameters("linsurance").Value = dr("linsurance")
            cmdTouchSellInsert.Parameters("nonorderu").Value = dr("nonorderu")
            cmdTouchSellInsert.Parameters("leodprint").Value = dr("leodprint")
            ' Same fallback pattern as maxdisc: when the column cannot be read, the flag defaults
            ' to False.
            Try
                cmdTouchSellInsert.Parameters("lwghtbcode").Value = dr("lwghtbcode")
            Catch
                cmdTouchSellInsert.Parameters("lwghtbcode").Value = False
            End Try

            ' The Touch row is written before the Beltarix sell record. If a later step fails, the
            ' Touch row stays in place and the function just returns False.
            If Not Execute_Command(cmdTouchSellInsert, "Insert Touch Sell") Then Return False

            cmdBeltarixSellInsert.Parameters("@StockSellIdx").Value = StockSellIdx
            ' Links the new sell record to the stock id found by code or newly generated above.
            ' That stock record may not exist yet; it is created near the end of this function.
            cmdBeltarixSellInsert.Parameters("@StockIdx").Value = StockIdx
            ' The description goes in untrimmed here, while the stock record below receives a
            ' trimmed copy.
            cmdBeltarixSellInsert.Parameters("@Alpha").Value = dr("Desc")
            cmdBeltarixSellInsert.Parameters("@Barcode").Value = dr("Plu")
            ' The sell record starts at price 0. The price computed by Get_Beltarix_Price is written
            ' to the stock record's @Sell, not here.
            cmdBeltarixSellInsert.Parameters("@Price").Value = 0

            If Not Execute_Command(cmdBeltarixSellInsert, "Insert Beltarix Sell") Then Return False
            ' Price levels are imported only after both sell records exist, keyed by the same
            ' StockSellIdx.
            If Import_Touch_Price_Levels(dr, StockSellIdx) = False Then Return False

        Else


            ' Update path: binds the same source columns as the insert path, except the Plu
            ' number, levels two to six and the extra unit ids.
            cmdTouchSellUpdate90.Parameters("stock").Value = dr("stock")
            cmdTouchSellUpdate90.Parameters("caseqty").Value = dr("caseqty")
            cmdTouchSellUpdate90.Parameters("min").Value = dr("min")
            cmdTouchSellUpdate90.Parameters("max").Value = dr("max")
            cmdTouchSellUpdate90.Parameters("Stop").Value = dr("Stop")
            cmdTouchSellUpdate90.Parameters("mixmatch").Value = dr("mixmatch")
            cmdTouchSellUpdate90.Parameters("pshift1").Value = pshift1
            cmdTouchSellUpdate90.Parameters("pshift2").Value = pshift2
            cmdTouchSellUpdate90.Parameters("pshift3").Value = pshift3
            cmdTouchSellUpdate90.Parameters("pshift4").Value = pshift4
            cmdTouchSellUpdate90.Parameters("pshift5").Value = pshift5
            cmdTouchSellUpdate90.Parameters("pshift6").Value = pshift6
            cmdTouchSellUpdate90.Parameters("followon").Value = dr("followon").trim
            cmdTouchSellUpdate90.Parameters("bonus").Value = dr("bonus")
            cmdTouchSellUpdate90.Parameters("kitchen").Value = dr("kitchen")
            cmdTouchSellUpdate90.Parameters("opalert").Value = dr("opalert")
            cmdTouchSellUpdate90.Parameters("prnalert").Value = dr("prnalert")
            cmdTouchSellUpdate90.Parameters("comment1").Value = dr("comment1").trim
            cmdTouchSellUpdate90.Parameters("comment2").Value = dr("comment2").trim
            cmdTouchSellUpdate90.Parameters("comment3").Value = dr("comment3").trim
            cmdTouchSellUpdate90.Parameters("location").Value = dr("location").trim
            cmdTouchSellUpdate90.Parameters("condiment1").Value = Condiment1
            cmdTouchSellUpdate90.Parameters("condiment2").Value = Condiment2
            cmdTouchSellUpdate90.Parameters("condiment3").Value = Condiment3
            cmdTouchSellUpdate90.Parameters("lastsold").Value = dr("lastsold")
            cmdTouchSellUpdate90.Parameters("lastrece").Value = dr("lastrece")
            cmdTouchSellUpdate90.Parameters("lastorder").Value = dr("lastorder")
            cmdTouchSellUpdate90.Parameters("serialmin").Value = dr("serialmin")
            cmdTouchSellUpdate90.Parameters("serialmax").Value = dr("serialmax")
            cmdTouchSellUpdate90.Parameters("opcomment").Value = dr("opcomment")
            cmdTouchSellUpdate90.Parameters("question1").Value = Question1
            cmdTouchSellUpdate90.Parameters("question2").Value = Question2
            cmdTouchSellUpdate90.Parameters("question3").Value = Question3
            cmdTouchSellUpdate90.Parameters("comprece").Value = dr("comprece")
            cmdTouchSellUpdate90.Parameters("opening").Value = dr("opening")
            cmdTouchSellUpdate90.Parameters("stockin").Value = dr("stockin")
            cmdTouchSellUpdate90.Parameters("stockout").Value = dr("stockout")
            cmdTouchSellUpdate90.Parameters("avgcost").Value = dr("avgcost")
            cmdTouchSellUpdate90.Parameters("lasttake").Value = dr("lasttake")
            Try
                cmdTouchSellUpdate90.Parameters("maxdisc").Value = dr("maxdisc")
            Catch ex As Exception
                cmdTouchSellUpdate90.Parameters("maxdisc").Value = 100.0
            End Try
            cmdTouchSellUpdate90.Parameters("loypoints").Value = dr("loypoints")
            cmdTouchSellUpdate90.Parameters("compstock").Value = dr("compstock")
            cmdTouchSellUpdate90.Parameters("postsale").Value = dr("postsale")
            cmdTouchSellUpdate90.Parameters("takeout").Value = dr("takeout")
            cmdTouchSellUpdate90.Parameters("nonstock").Value = dr("nonstock")
            cmdTouchSellUpdate90.Parameters("custpts").Value = dr("custpts")
            cmdTouchSellUpdate90.Parameters("photo").Value = dr("photo")
            cmdTouchSellUpdate90.Parameters("remtext1").Value = dr("remtext1").trim
            cmdTouchSellUpdate90.Parameters("remtext2").Value = dr("remtext2").trim
            cmdTouchSellUpdate90.Parameters("loyex").Value = dr("loyex")
            cmdTouchSellUpdate90.Parameters("redonrem").Value = dr("redonrem")
            cmdTouchSellUpdate90.Parameters("shelf_lab").Value = dr("shelf_lab")
            cmdTouchSellUpdate90.Parameters("prod_lab").Value = dr("prod_lab")
            cmdTouchSellUpdate90.Parameters("sales_qty").Value = dr("sales_qty")
            cmdTouchSellUpdate90.Parameters("casecost").Value = dr("casecost")
            cmdTouchSellUpdate90.Parameters("saleslabel").Value = dr("saleslabel")
            cmdTouchSellUpdate90.Parameters("labelprn").Value = dr("labelprn")
            cmdTouchSellUpdate90.Parameters("cwmgroup").Value = dr("cwmgroup")
            cmdTouchSellUpdate90.Parameters("cwmplu").Value = dr("cwmplu")
            cmdTouchSellUpdate90.Parameters("nuovqty").Value = dr("nuovqty")
            cmdTouchSellUpdate90.Parameters("cuovlabel").Value = Unit
            cmdTouchSellUpdate90.Parameters("nweight").Value = dr("nweight")
            cmdTouchSellUpdate90.Parameters("lweighable").Value = dr("lweighable")
            cmdTouchSellUpdate90.Parameters("cgroupid").Value = dr("cgroupid")
            cmdTouchSellUpdate90.Parameters("cuniqueid").Value = dr("cuniqueid")
            cmdTouchSellUpdate90.Parameters("nonorder").Value = dr("nonorder")
            cmdTouchSellUpdate90.Parameters("lghost").Value = dr("lghost")
            cmdTouchSellUpdate90.Parameters("nghostsell").Value = dr("nghostsell")
            cmdTouchSellUpdate90.Parameters("nghostmsel").Value = dr("nghostmsel")
            cmdTouchSellUpdate90.Parameters("cmasterplu").Value = dr("cmasterplu")
            cmdTouchSellUpdate90.Parameters("lmodifier").Value = dr("lmodifier")
            cmdTouchSellUpdate90.Parameters("cdefloc").Value = dr("cdefloc")
            cmdTouchSellUpdate90.Parameters("letopup").Value = dr("letopup")
            cmdTouchSellUpdate90.Parameters("lrecipe").Value = dr("lrecipe")
            cmdTouchSellUpdate90.Parameters("lonfly").Value = dr("lonfly")
            cmdTouchSellUpdate90.Parameters("luncexport").Value = dr("luncexport")
            cmdTouchSellUpdate90.Parameters("ltracking").Value = dr("ltracking")
            cmdTouchSellUpdate90.Parameters("ndcstubs").Value = dr("ndcstubs")
            cmdTouchSellUpdate90.Parameters("lrepair").Value = dr("lrepair")
            cmdTouchSellUpdate90.Parameters("nrepmargin").Value = dr("nrepmargin")
            cmdTouchSellUpdate90.Parameters("ldcmeasure").Value = dr("ldcmeasure")
            cmdTouchSellUpdate90.Parameters("nwsfcolour").Value = dr("nwsfcolour")
            cmdTouchSellUpdate90.Parameters("nwsbcolour").Value = dr("nwsbcolour")
            cmdTouchSellUpdate90.Parameters("lwsexclude").Value = dr("lwsexclude")
            cmdTouchSellUpdate90.Parameters("lsageexcl").Value = dr("lsageexcl")
            cmdTouchSellUpdate90.Parameters("nwsseq").Value = dr("nwsseq")
            cmdTouchSellUpdate90.Parameters("lusepict").Value = dr("lusepict")
            cmdTouchSellUpdate90.Parameters("lnontax").Value = dr("lnontax")
            cmdTouchSellUpdate90.Parameters("ltrainee").Value = dr("ltrainee")
            cmdTouchSellUpdate90.Parameters("lnoreturn").Value = dr("lnoreturn")
            cmdTouchSellUpdate90.Parameters("lwsconsol").Value = dr("lwsconsol")
            cmdTouchSellUpdate90.Parameters("lascondi").Value = dr("lascondi")
            cmdTouchSellUpdate90.Parameters("lusedmm").Value = dr("lusedmm")
            cmdTouchSellUpdate90.Parameters("ctheme").Value = dr("ctheme")
            cmdTouchSellUpdate90.Parameters("nrcpremote").Value = dr("nrcpremote")
            cmdTouchSellUpdate90.Parameters("mrcpinst").Value = dr("mrcpinst")
            cmdTouchSellUpdate90.Parameters("lrcpdispla").Value = dr("lrcpdispla")
            cmdTouchSellUpdate90.Parameters("lrcpdtrain").Value = dr("lrcpdtrain")
            cmdTouchSellUpdate90.Parameters("nthfcolour").Value = dr("nthfcolour")
            cmdTouchSellUpdate90.Parameters("lvoucher").Value = dr("lvoucher")
            cmdTouchSellUpdate90.Parameters("lvchaccnt").Value = dr("lvchaccnt")
            cmdTouchSellUpdate90.Parameters("lvchticket").Value = dr("lvchticket")
            cmdTouchSellUpdate90.Parameters("lvchserial").Value = dr("lvchserial")
            cmdTouchSellUpdate90.Parameters("lfreqplu").Value = dr("lfreqplu")
            cmdTouchSellUpdate90.Parameters("ifrequency").Value = dr("ifrequency")
            cmdTouchSellUpdate90.Parameters("ldelivery").Value = dr("ldelivery")
            cmdTouchSellUpdate90.Parameters("ilabwareid").Value = dr("ilabwareid")
            cmdTouchSellUpdate90.Parameters("lpackage").Value = dr("lpackage")
            cmdTouchSellUpdate90.Parameters("nthbcolour").Value = dr("nthbcolour")
            cmdTouchSellUpdate90.Parameters("linsurance").Value = dr("linsurance")
            cmdTouchSellUpdate90.Parameters("nonorderu").Value = dr("nonorderu")
            cmdTouchSellUpdate90.Parameters("leodprint").Value = dr("leodprint")
            Try
                cmdTouchSellUpdate90.Parameters("lwghtbcode").Value = dr("lwghtbcode")
            Catch ex As Exception
                cmdTouchSellUpdate90.Parameters("lwghtbcode").Value = False
            End Try
            ' Parameters bind by name, so the key can be assigned last.
            cmdTouchSellUpdate90.Parameters("StockSellIdx").Value = StockSellIdx

            If Not Execute_Command(cmdTouchSellUpdate90, "Update Touch Sell") Then Return False

            ' Only the description of the existing Beltarix sell record is refreshed. Its barcode,
            ' price and stock link are left as stored.
            cmdBeltarixSellUpdate.Parameters("@StockSellIdx").Value = StockSellIdx
            cmdBeltarixSellUpdate.Parameters("@Alpha").Value = dr("Desc")
            If Not Execute_Command(cmdBeltarixSellUpdate, "Update Beltarix Sell") Then Return False

            ' On this path the stock id comes from the sell record's own link, not from a search
            ' by Plu code, so a stock item whose code differs from the barcode is still found.
            cmdBeltarixSellStockFind.Parameters("@StockSellIdx").Value = StockSellIdx
            StockIdx = Find_Command(cmdBeltarixSellStockFind)

            ' Price levels are re-imported on every update, just as on insert, before the sell
            ' price is computed.
            If Import_Touch_Price_Levels(dr, StockSellIdx) = False Then Return False

        End If

        ' Runs once per row, after either path has finished its price-level import. The result
        ' goes only to the stock record's @Sell.
        SellPrice = Get_Beltarix_Price(dr, StockSellIdx)


        ' Looks up the stock record by id. For a freshly generated StockIdx this finds nothing,
        ' which routes the row to the insert below.
        cmdBeltarixStockFind.Parameters("@StockIdx").Value = StockIdx
        Dim FoundStockIdx As Guid = Find_Command(cmdBeltarixStockFind)

        ' A Blank_Guid result means no stock record has that id yet.
        If FoundStockIdx = Blank_Guid Then

            cmdBeltarixStockInsert.Parameters("@Idx").Value = StockIdx
            cmdBeltarixStockInsert.Parameters("@Code").Value = dr("Plu")
            cmdBeltarixStockInsert.Parameters("@Desc").Value = dr("Desc").trim
            ' IIf evaluates both branches and returns Object, and here only swaps Blank_Guid for
            ' Default_Guid. For example, a department lookup that yields Blank_Guid stores
            ' Default_Guid. Purch has no such mapping and is bound as returned.
            cmdBeltarixStockInsert.Parameters("@Department").Value = IIf(Department = Blank_Guid, Default_Guid, Department)
            cmdBeltarixStockInsert.Parameters("@Supplier").Value = IIf(Supplier = Blank_Guid, Default_Guid, Supplier)
            cmdBeltarixStockInsert.Parameters("@Tax").Value = IIf(Tax = Blank_Guid, Default_Guid, Tax)
            cmdBeltarixStockInsert.Parameters("@Purch").Value = Purch
            cmdBeltarixStockInsert.Parameters("@Cost").Value = dr("Cost")
            cmdBeltarixStockInsert.Parameters("@Sell").Value = SellPrice
            ' CLng rounds halves to even, so a Min of 2.5 is stored as 2 and 3.5 as 4. A DBNull
            ' value raises an InvalidCastException that is not caught here.
            cmdBeltarixStockInsert.Parameters("@Min").Value = CLng(dr("Min"))
            cmdBeltarixStockInsert.Parameters("@Max").Value = CLng(dr("Max"))
            ' New stock records always start active and not deleted. The update command below sets
            ' neither flag, so existing values are kept.
            cmdBeltarixStockInsert.Parameters("@Active").Value = True
            cmdBeltarixStockInsert.Parameters("@Deleted").Value = False

            If Not Execute_Command(cmdBeltarixStockInsert, "Insert Beltarix Stock") Then Return False

        Else

            ' The update leaves the stock code alone, so a record keeps the code it was first
            ' inserted with even if the sell barcode changes.
            cmdBeltarixStockUpdate.Parameters("@Desc").Value = dr("Desc").trim
            cmdBeltarixStockUpdate.Parameters("@Department").Value = IIf(Department = Blank_Guid, Default_Guid, Department)
            cmdBeltarixStockUpdate.Parameters("@Supplier").Value = IIf(Supplier = Blank_Guid, Default_Guid, Supplier)
            cmdBeltarixStockUpdate.Parameters("@Tax").Value = IIf(Tax = Blank_Guid, Default_Guid, Tax)
            cmdBeltarixStockUpdate.Parameters("@Purch").Value = Purch
            cmdBeltarixStockUpdate.Parameters("@Cost").Value = dr("Cost")
            cmdBeltarixStockUpdate.Parameters("@Sell").Value = SellPrice
            cmdBeltarixStockUpdate.Parameters("@Min").Value = CLng(dr("Min"))
            cmdBeltarixStockUpdate.Parameters("@Max").Value = CLng(dr("Max"))
            ' The key is bound last. This works because parameters are looked up by name rather
            ' than by position in this code.
            cmdBeltarixStockUpdate.Parameters("@Idx").Value = StockIdx

            If Not Execute_Command(cmdBeltarixStockUpdate, "Update Beltarix Stock") Then Return False

        End If

        ' Alternate codes are attached by sell id, supplier data by stock id. Neither call's
        ' result is checked, so a problem in either still lets the function return True.
        Import_Stock_Alt(StockSellIdx, dr("Plu"))
        Import_Stock_Supplier(StockIdx, Supplier, Purch, dr("SuppCode"), dr("Cost"))

        ' Reached only when every checked command has succeeded on either branch.
        Return True

    End Function

End Module

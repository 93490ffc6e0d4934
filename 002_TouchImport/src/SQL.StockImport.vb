' Imports one stock row from an OleDb reader into two sets of records: a Touch sell row holding
' the extended till fields, and a Beltarix sell row with its linked Beltarix stock row. First
' every code in the row that refers to another table is turned into a Guid. Then the method
' branches on whether a sell record already carries the row's Plu barcode, inserting or updating
' the sell rows. A second branch on whether the linked stock record exists inserts or updates it,
' and follow-on imports for alternates, supplier details and, when IODPriceLevelTableFound is
' True, price levels come last. The same command objects are reused for every row, so one row's
' parameter values stay in place until the next call overwrites them.
Partial Module SQL

    ''' <summary>
    ''' Returns True when every checked write succeeds and False as soon as any Execute_Command
    ''' reports failure. Writes already executed before that failure are not undone by this method.
    ''' dr must be positioned on a row and expose every column read here; only maxdisc and
    ''' lwghtbcode have fallbacks when they can't be read.
    ''' </summary>
    Public Function Import_Touch_Stock(ByRef dr As OleDb.OleDbDataReader) As Boolean

        ' All reference lookups are resolved before any write, so the insert and update branches
        ' below bind the same Guids. Each kind of code goes through the identify command for its
        ' own kind.
        Dim iShift1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift1"))
        Dim iShift2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift2"))
        Dim iShift3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift3"))
        Dim iShift4 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift4"))
        Dim iShift5 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift5"))
        Dim iShift6 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyShift, dr.Item("pshift6"))

        ' Question codes resolve through the question command and later fill question1 to
        ' question3 on the Touch sell row.
        Dim iQuestion1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr.Item("Question1"))
        Dim iQuestion2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr.Item("Question2"))
        Dim iQuestion3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyQuestion, dr.Item("Question3"))

        ' Condiment codes resolve the same way and fill condiment1 to condiment3.
        Dim iCondiment1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr.Item("Condiment1"))
        Dim iCondiment2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr.Item("Condiment2"))
        Dim iCondiment3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyCondiment, dr.Item("Condiment3"))

        ' caseqty goes through Identify_Item_Default rather than the Blank variant. The resulting
        ' Guid lands in the stock row's @Purch parameter and is passed to Import_Stock_Supplier,
        ' while the raw caseqty value is copied separately into the Touch sell row.
        Dim iCaseQty As Guid = Identify_Item_Default(cmdBeltarixIdentifyUnitQty, dr.Item("caseqty"))
        ' Qtydes2 to Qtydes6 feed unitidx2 to unitidx6, pairing with the qty and price tiers of
        ' the same number.
        Dim iQtyDes1 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes1"))
        Dim iQtyDes2 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes2"))
        Dim iQtyDes3 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes3"))
        Dim iQtyDes4 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes4"))
        Dim iQtyDes5 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes5"))
        Dim iQtyDes6 As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("Qtydes6"))
        ' CUOVLABEL resolves through the same unit command as the Qtydes columns and is written to
        ' cuovlabel on both Touch paths.
        Dim iCuovLabel As Guid = Identify_Item_Blank(cmdBeltarixIdentifyUnit, dr.Item("CUOVLABEL"))

        ' Supplier, department and tax also use Identify_Item_Default. The stock insert and update
        ' still map a Blank_Guid result to Default_Guid, so either outcome is written as a usable
        ' reference.
        Dim iSupplier As Guid = Identify_Item_Default(cmdBeltarixIdentifySupplier, dr.Item("Supp"))
        Dim iDepartment As Guid = Identify_Item_Default(cmdBeltarixIdentifyDepartment, dr.Item("Dept"))
        Dim iTax As Guid = Identify_Item_Default(cmdBeltarixIdentifyTax, dr.Item("vatcode"))

        Dim iSellIdx As Guid
        ' iStockIdx gets its real value from one of the two branches below. On the new-sell path
        ' it comes from a code lookup or a fresh Guid. On the existing-sell path it comes from the
        ' stock link stored on the sell.
        Dim iStockIdx As Guid = Blank_Guid

        ' Plu serves as the barcode key for finding the sell record and, on the insert path, as
        ' the stock code.
        cmdBeltarixSellIdxFind.Parameters("@Barcode").Value = dr.Item("Plu")
        ' The code treats a Blank_Guid result from Find_Command as "no match" throughout this
        ' method.
        iSellIdx = Find_Command(cmdBeltarixSellIdxFind)

        ' Insert path: no sell record carries this barcode yet.
        If iSellIdx = Blank_Guid Then

            ' The new sell Guid keys both the Touch and the Beltarix sell rows, which keeps the
            ' two tables joined one to one.
            iSellIdx = Guid.NewGuid()

            ' An existing stock record whose code equals Plu is reused so the new sell links to it
            ' rather than creating a duplicate. Example: Plu already present as a stock code means
            ' iStockIdx becomes that record's Idx, and the stock row is updated further down.
            cmdBeltarixStockFindCode.Parameters("@Code").Value = dr.Item("Plu")
            iStockIdx = Find_Command(cmdBeltarixStockFindCode)

            ' Only when no stock code matches is a fresh Guid made. The stock lookup by Idx below
            ' then finds nothing, sending control to the stock insert.
            If iStockIdx = Blank_Guid Then
                iStockIdx = Guid.NewGuid()
            End If

            ' StockSellIdx is the key the update path later uses to address this Touch row.
            cmdTouchSellInsert.Parameters("StockSellIdx").Value = iSellIdx
            ' A PLU number is assigned only here on insert. The update path never rebinds
            ' Plu_Number, so an existing row keeps the number it was given.
            cmdTouchSellInsert.Parameters("Plu_Number").Value = myPluControl.Get_Next_Plu(1, 1000000)
            ' Tiers 2 to 6 go to the Touch sell row. The tier-1 price, price1, goes to the
            ' Beltarix sell and stock rows instead.
            cmdTouchSellInsert.Parameters("qty2").Value = dr.Item("qty2")
            cmdTouchSellInsert.Parameters("price2").Value = dr.Item("price2")
            cmdTouchSellInsert.Parameters("qty3").Value = dr.Item("qty3")
            cmdTouchSellInsert.Parameters("price3").Value = dr.Item("price3")
            cmdTouchSellInsert.Parameters("qty4").Value = dr.Item("qty4")
            cmdTouchSellInsert.Parameters("price4").Value = dr.Item("price4")
            cmdTouchSellInsert.Parameters("qty5").Value = dr.Item("qty5")
            cmdTouchSellInsert.Parameters("price5").Value = dr.Item("price5")
            cmdTouchSellInsert.Parameters("qty6").Value = dr.Item("qty6")
            cmdTouchSellInsert.Parameters("price6").Value = dr.Item("price6")
            ' Most remaining columns are copied as read, with no conversion, so the parameter
            ' types decide how each value is stored.
            cmdTouchSellInsert.Parameters("stock").Value = dr.Item("stock")
            cmdTouchSellInsert.Parameters("caseqty").Value = dr.Item("caseqty")
            cmdTouchSellInsert.Parameters("min").Value = dr.Item("min")
            cmdTouchSellInsert.Parameters("max").Value = dr.Item("max")
            cmdTouchSellInsert.Parameters("Stop").Value = dr.Item("Stop")
            cmdTouchSellInsert.Parameters("mixmatch").Value = dr.Item("mixmatch")
            ' Shift, condiment, question, unit and cuovlabel parameters receive the Guids resolved
            ' at the top of the method, not the raw codes from the reader.
            cmdTouchSellInsert.Parameters("pshift1").Value = iShift1
            cmdTouchSellInsert.Parameters("pshift2").Value = iShift2
            cmdTouchSellInsert.Parameters("pshift3").Value = iShift3
            cmdTouchSellInsert.Parameters("pshift4").Value = iShift4
            cmdTouchSellInsert.Parameters("pshift5").Value = iShift5
            cmdTouchSellInsert.Parameters("pshift6").Value = iShift6
            ' .trim is a late-bound call on the Object returned by dr.Item, so every trimmed
            ' column must hold a string at run time. A DBNull value has no Trim member and raises
            ' an exception, aborting the row before any write.
            cmdTouchSellInsert.Parameters("followon").Value = dr.Item("followon").trim
            cmdTouchSellInsert.Parameters("bonus").Value = dr.Item("bonus")
            cmdTouchSellInsert.Parameters("kitchen").Value = dr.Item("kitchen")
            cmdTouchSellInsert.Parameters("opalert").Value = dr.Item("opalert")
            cmdTouchSellInsert.Parameters("prnalert").Value = dr.Item("prnalert")
            cmdTouchSellInsert.Parameters("comment1").Value = dr.Item("comment1").trim
            cmdTouchSellInsert.Parameters("comment2").Value = dr.Item("comment2").trim
            cmdTouchSellInsert.Parameters("comment3").Value = dr.Item("comment3").trim
            cmdTouchSellInsert.Parameters("location").Value = dr.Item("location").trim
            cmdTouchSellInsert.Parameters("condiment1").Value = iCondiment1
            cmdTouchSellInsert.Parameters("condiment2").Value = iCondiment2
            cmdTouchSellInsert.Parameters("condiment3").Value = iCondiment3
            cmdTouchSellInsert.Parameters("unitidx2").Value = iQtyDes2
            cmdTouchSellInsert.Parameters("unitidx3").Value = iQtyDes3
            cmdTouchSellInsert.Parameters("unitidx4").Value = iQtyDes4
            cmdTouchSellInsert.Parameters("unitidx5").Value = iQtyDes5
            cmdTouchSellInsert.Parameters("unitidx6").Value = iQtyDes6
            cmdTouchSellInsert.Parameters("lastsold").Value = dr.Item("lastsold")
            cmdTouchSellInsert.Parameters("lastrece").Value = dr.Item("lastrece")
            cmdTouchSellInsert.Parameters("lastorder").Value = dr.Item("lastorder")
            cmdTouchSellInsert.Parameters("serialmin").Value = dr.Item("serialmin")
            cmdTouchSellInsert.Parameters("serialmax").Value = dr.Item("serialmax")
            cmdTouchSellInsert.Parameters("opcomment").Value = dr.Item("opcomment")
            cmdTouchSellInsert.Parameters("question1").Value = iQuestion1
            cmdTouchSellInsert.Parameters("question2").Value = iQuestion2
            cmdTouchSellInsert.Parameters("question3").Value = iQuestion3
            cmdTouchSellInsert.Parameters("comprece").Value = dr.Item("comprece")
            cmdTouchSellInsert.Parameters("opening").Value = dr.Item("opening")
            cmdTouchSellInsert.Parameters("stockin").Value = dr.Item("stockin")
            cmdTouchSellInsert.Parameters("stockout").Value = dr.Item("stockout")
            cmdTouchSellInsert.Parameters("avgcost").Value = dr.Item("avgcost")
            cmdTouchSellInsert.Parameters("lasttake").Value = dr.Item("lasttake")
            ' Reading a column name the reader doesn't have raises IndexOutOfRangeException. So
            ' when the source table has no maxdisc column, the parameter falls back to 100.0
            ' instead of aborting the row. Any other exception raised while reading it lands here
            ' too.
            Try
                cmdTouchSellInsert.Parameters("maxdisc").Value = dr.Item("maxdisc")
            Catch ex As Exception
                cmdTouchSellInsert.Parameters("maxdisc").Value = 100.0
            End Try
            cmdTouchSellInsert.Parameters("loypoints").Value = dr.Item("loypoints")
            cmdTouchSellInsert.Parameters("compstock").Value = dr.Item("compstock")
            cmdTouchSellInsert.Parameters("postsale").Value = dr.Item("postsale")
            cmdTouchSellInsert.Parameters("takeout").Value = dr.Item("takeout")
            cmdTouchSellInsert.Parameters("nonstock").Value = dr.Item("nonstock")
            cmdTouchSellInsert.Parameters("custpts").Value = dr.Item("custpts")
            cmdTouchSellInsert.Parameters("photo").Value = dr.Item("photo")
            cmdTouchSellInsert.Parameters("remtext1").Value = dr.Item("remtext1").trim
            cmdTouchSellInsert.Parameters("remtext2").Value = dr.Item("remtext2").trim
            cmdTouchSellInsert.Parameters("loyex").Value = dr.Item("loyex")
            cmdTouchSellInsert.Parameters("redonrem").Value = dr.Item("redonrem")
            cmdTouchSellInsert.Parameters("shelf_lab").Value = dr.Item("shelf_lab")
            cmdTouchSellInsert.Parameters("prod_lab").Value = dr.Item("prod_lab")
            cmdTouchSellInsert.Parameters("sales_qty").Value = dr.Item("sales_qty")
            cmdTouchSellInsert.Parameters("casecost").Value = dr.Item("casecost")
            cmdTouchSellInsert.Parameters("saleslabel").Value = dr.Item("saleslabel")
            cmdTouchSellInsert.Parameters("labelprn").Value = dr.Item("labelprn")
            cmdTouchSellInsert.Parameters("cwmgroup").Value = dr.Item("cwmgroup")
            cmdTouchSellInsert.Parameters("cwmplu").Value = dr.Item("cwmplu")
            cmdTouchSellInsert.Parameters("nuovqty").Value = dr.Item("nuovqty")
            cmdTouchSellInsert.Parameters("cuovlabel").Value = iCuovLabel
            cmdTouchSellInsert.Parameters("nweight").Value = dr.Item("nweight")
            cmdTouchSellInsert.Parameters("lweighable").Value = dr.Item("lweighable")
            cmdTouchSellInsert.Parameters("cgroupid").Value = dr.Item("cgroupid")
            cmdTouchSellInsert.Parameters("cuniqueid").Value = dr.Item("cuniqueid")
            cmdTouchSellInsert.Parameters("nonorder").Value = dr.Item("nonorder")
            cmdTouchSellInsert.Parameters("lghost").Value = dr.Item("lghost")
            cmdTouchSellInsert.Parameters("nghostsell").Value = dr.Item("nghostsell")
            cmdTouchSellInsert.Parameters("nghostmsel").Value = dr.Item("nghostmsel")
            cmdTouchSellInsert.Parameters("cmasterplu").Value = dr.Item("cmasterplu")
            cmdTouchSellInsert.Parameters("lmodifier").Value = dr.Item("lmodifier")
            cmdTouchSellInsert.Parameters("cdefloc").Value = dr.Item("cdefloc")
            cmdTouchSellInsert.Parameters("letopup").Value = dr.Item("letopup")
            cmdTouchSellInsert.Parameters("lrecipe").Value = dr.Item("lrecipe")
            cmdTouchSellInsert.Parameters("lonfly").Value = dr.Item("lonfly")
            cmdTouchSellInsert.Parameters("luncexport").Value = dr.Item("luncexport")
            cmdTouchSellInsert.Parameters("ltracking").Value = dr.Item("ltracking")
            cmdTouchSellInsert.Parameters("ndcstubs").Value = dr.Item("ndcstubs")
            cmdTouchSellInsert.Parameters("lrepair").Value = dr.Item("lrepair")
            cmdTouchSellInsert.Parameters("nrepmargin").Value = dr.Item("nrepmargin")
            cmdTouchSellInsert.Parameters("ldcmeasure").Value = dr.Item("ldcmeasure")
            cmdTouchSellInsert.Parameters("nwsfcolour").Value = dr.Item("nwsfcolour")
            cmdTouchSellInsert.Parameters("nwsbcolour").Value = dr.Item("nwsbcolour")
            cmdTouchSellInsert.Parameters("lwsexclude").Value = dr.Item("lwsexclude")
            cmdTouchSellInsert.Parameters("lsageexcl").Value = dr.Item("lsageexcl")
            cmdTouchSellInsert.Parameters("nwsseq").Value = dr.Item("nwsseq")
            cmdTouchSellInsert.Parameters("lusepict").Value = dr.Item("lusepict")
            cmdTouchSellInsert.Parameters("lnontax").Value = dr.Item("lnontax")
            cmdTouchSellInsert.Parameters("ltrainee").Value = dr.Item("ltrainee")
            cmdTouchSellInsert.Parameters("lnoreturn").Value = dr.Item("lnoreturn")
            cmdTouchSellInsert.Parameters("lwsconsol").Value = dr.Item("lwsconsol")
            cmdTouchSellInsert.Parameters("lascondi").Value = dr.Item("lascondi")
            cmdTouchSellInsert.Parameters("lusedmm").Value = dr.Item("lusedmm")
            cmdTouchSellInsert.Parameters("ctheme").Value = dr.Item("ctheme")
            cmdTouchSellInsert.Parameters("nrcpremote").Value = dr.Item("nrcpremote")
            cmdTouchSellInsert.Parameters("mrcpinst").Value = dr.Item("mrcpinst")
            cmdTouchSellInsert.Parameters("lrcpdispla").Value = dr.Item("lrcpdispla")
            cmdTouchSellInsert.Parameters("lrcpdtrain").Value = dr.Item("lrcpdtrain")
            cmdTouchSellInsert.Parameters("nthfcolour").Value = dr.Item("nthfcolour")
            cmdTouchSellInsert.Parameters("lvoucher").Value = dr.Item("lvoucher")
            cmdTouchSellInsert.Parameters("lvchaccnt").Value = dr.Item("lvchaccnt")
            cmdTouchSellInsert.Parameters("lvchticket").Value = dr.Item("lvchticket")
            cmdTouchSellInsert.Parameters("lvchserial").Value = dr.Item("lvchserial")
            cmdTouchSellInsert.Parameters("lfreqplu").Value = dr.Item("lfreqplu")
            cmdTouchSellInsert.Parameters("ifrequency").Value = dr.Item("ifrequency")
            cmdTouchSellInsert.Parameters("ldelivery").Value = dr.Item("ldelivery")
            cmdTouchSellInsert.Parameters("ilabwareid").Value = dr.Item("ilabwareid")
            cmdTouchSellInsert.Parameters("lpackage").Value = dr.Item("lpackage")
            cmdTouchSellInsert.Parameters("nthbcolour").Value = dr.Item("nthbcolour")
            cmdTouchSellInsert.Parameters("linsurance").Value = dr.Item("linsurance")
            cmdTouchSellInsert.Parameters("nonorderu").Value = dr.Item("nonorderu")
            cmdTouchSellInsert.Parameters("leodprint").Value = dr.Item("leodprint")
            ' Same fallback for lwghtbcode, which becomes False when the column can't be read.
            Try
                cmdTouchSellInsert.Parameters("lwghtbcode").Value = dr.Item("lwghtbcode")
            Catch
                cmdTouchSellInsert.Parameters("lwghtbcode").Value = False
            End Try

            ' The Touch row is written before the Beltarix sell row. If the Beltarix insert then
            ' fails, the Touch row stays in place and False is returned.
            If Execute_Command(cmdTouchSellInsert, "Insert Touch Sell") = False Then
                Return False
            End If

            ' The Beltarix sell row stores the link to iStockIdx, which is how the update path
            ' later recovers the stock record through cmdBeltarixSellStockFind.
            cmdBeltarixSellInsert.Parameters("@StockSellIdx").Value = iSellIdx
            cmdBeltarixSellInsert.Parameters("@StockIdx").Value = iStockIdx
            ' Desc is written untrimmed here, while the stock insert and update both trim it.
            cmdBeltarixSellInsert.Parameters("@Alpha").Value = dr.Item("Desc")
            cmdBeltarixSellInsert.Parameters("@Barcode").Value = dr.Item("Plu")
            ' price1 becomes the Beltarix sell price and is also written as the stock row's @Sell
            ' below.
            cmdBeltarixSellInsert.Parameters("@Price").Value = dr.Item("price1")

            ' A failure here leaves the Touch sell row already inserted.
            If Execute_Command(cmdBeltarixSellInsert, "Insert Beltarix Sell") = False Then
                Return False
            End If

        Else

            ' Update path: the Touch sell row gets the same field set as on insert, except
            ' Plu_Number, with the key bound last.
            cmdTouchSellUpdate.Parameters("qty2").Value = dr.Item("qty2")
            cmdTouchSellUpdate.Parameters("price2").Value = dr.Item("price2")
            cmdTouchSellUpdate.Parameters("qty3").Value = dr.Item("qty3")
            cmdTouchSellUpdate.Parameters("price3").Value = dr.Item("price3")
            cmdTouchSellUpdate.Parameters("qty4").Value = dr.Item("qty4")
            cmdTouchSellUpdate.Parameters("price4").Value = dr.Item("price4")
            cmdTouchSellUpdate.Parameters("qty5").Value = dr.Item("qty5")
            cmdTouchSellUpdate.Parameters("price5").Value = dr.Item("price5")
            cmdTouchSellUpdate.Parameters("qty6").Value = dr.Item("qty6")
            cmdTouchSellUpdate.Parameters("price6").Value = dr.Item("price6")
            cmdTouchSellUpdate.Parameters("stock").Value = dr.Item("stock")
            cmdTouchSellUpdate.Parameters("caseqty").Value = dr.Item("caseqty")
            cmdTouchSellUpdate.Parameters("min").Value = dr.Item("min")
            cmdTouchSellUpdate.Parameters("max").Value = dr.Item("max")
            cmdTouchSellUpdate.Parameters("Stop").Value = dr.Item("Stop")
            cmdTouchSellUpdate.Parameters("mixmatch").Value = dr.Item("mixmatch")
            cmdTouchSellUpdate.Parameters("pshift1").Value = iShift1
            cmdTouchSellUpdate.Parameters("pshift2").Value = iShift2
            cmdTouchSellUpdate.Parameters("pshift3").Value = iShift3
            cmdTouchSellUpdate.Parameters("pshift4").Value = iShift4
            cmdTouchSellUpdate.Parameters("pshift5").Value = iShift5
            cmdTouchSellUpdate.Parameters("pshift6").Value = iShift6
            ' Trimmed text fields follow the same string-only rule as on the insert path.
            cmdTouchSellUpdate.Parameters("followon").Value = dr.Item("followon").trim
            cmdTouchSellUpdate.Parameters("bonus").Value = dr.Item("bonus")
            cmdTouchSellUpdate.Parameters("kitchen").Value = dr.Item("kitchen")
            cmdTouchSellUpdate.Parameters("opalert").Value = dr.Item("opalert")
            cmdTouchSellUpdate.Parameters("prnalert").Value = dr.Item("prnalert")
            cmdTouchSellUpdate.Parameters("comment1").Value = dr.Item("comment1").trim
            cmdTouchSellUpdate.Parameters("comment2").Value = dr.Item("comment2").trim
            cmdTouchSellUpdate.Parameters("comment3").Value = dr.Item("comment3").trim
            cmdTouchSellUpdate.Parameters("location").Value = dr.Item("location").trim
            cmdTouchSellUpdate.Parameters("condiment1").Value = iCondiment1
            cmdTouchSellUpdate.Parameters("condiment2").Value = iCondiment2
            cmdTouchSellUpdate.Parameters("condiment3").Value = iCondiment3
            cmdTouchSellUpdate.Parameters("unitidx2").Value = iQtyDes2
            cmdTouchSellUpdate.Parameters("unitidx3").Value = iQtyDes3
            cmdTouchSellUpdate.Parameters("unitidx4").Value = iQtyDes4
            cmdTouchSellUpdate.Parameters("unitidx5").Value = iQtyDes5
            cmdTouchSellUpdate.Parameters("unitidx6").Value = iQtyDes6
            cmdTouchSellUpdate.Parameters("lastsold").Value = dr.Item("lastsold")
            cmdTouchSellUpdate.Parameters("lastrece").Value = dr.Item("lastrece")
            cmdTouchSellUpdate.Parameters("lastorder").Value = dr.Item("lastorder")
            cmdTouchSellUpdate.Parameters("serialmin").Value = dr.Item("serialmin")
            cmdTouchSellUpdate.Parameters("serialmax").Value = dr.Item("serialmax")
            cmdTouchSellUpdate.Parameters("opcomment").Value = dr.Item("opcomment")
            cmdTouchSellUpdate.Parameters("question1").Value = iQuestion1
            cmdTouchSellUpdate.Parameters("question2").Value = iQuestion2
            cmdTouchSellUpdate.Parameters("question3").Value = iQuestion3
            cmdTouchSellUpdate.Parameters("comprece").Value = dr.Item("comprece")
            cmdTouchSellUpdate.Parameters("opening").Value = dr.Item("opening")
            cmdTouchSellUpdate.Parameters("stockin").Value = dr.Item("stockin")
            cmdTouchSellUpdate.Parameters("stockout").Value = dr.Item("stockout")
            cmdTouchSellUpdate.Parameters("avgcost").Value = dr.Item("avgcost")
            cmdTouchSellUpdate.Parameters("lasttake").Value = dr.Item("lasttake")
            ' maxdisc falls back to 100.0 here as on insert, so both paths treat a missing column
            ' alike.
            Try
                cmdTouchSellUpdate.Parameters("maxdisc").Value = dr.Item("maxdisc")
            Catch ex As Exception
                cmdTouchSellUpdate.Parameters("maxdisc").Value = 100.0
            End Try
            cmdTouchSellUpdate.Parameters("loypoints").Value = dr.Item("loypoints")
            cmdTouchSellUpdate.Parameters("compstock").Value = dr.Item("compstock")
            cmdTouchSellUpdate.Parameters("postsale").Value = dr.Item("postsale")
            cmdTouchSellUpdate.Parameters("takeout").Value = dr.Item("takeout")
            cmdTouchSellUpdate.Parameters("nonstock").Value = dr.Item("nonstock")
            cmdTouchSellUpdate.Parameters("custpts").Value = dr.Item("custpts")
            cmdTouchSellUpdate.Parameters("photo").Value = dr.Item("photo")
            cmdTouchSellUpdate.Parameters("remtext1").Value = dr.Item("remtext1").trim
            cmdTouchSellUpdate.Parameters("remtext2").Value = dr.Item("remtext2").trim
            cmdTouchSellUpdate.Parameters("loyex").Value = dr.Item("loyex")
            cmdTouchSellUpdate.Parameters("redonrem").Value = dr.Item("redonrem")
            cmdTouchSellUpdate.Parameters("shelf_lab").Value = dr.Item("shelf_lab")
            cmdTouchSellUpdate.Parameters("prod_lab").Value = dr.Item("prod_lab")
            cmdTouchSellUpdate.Parameters("sales_qty").Value = dr.Item("sales_qty")
            cmdTouchSellUpdate.Parameters("casecost").Value = dr.Item("casecost")
            cmdTouchSellUpdate.Parameters("saleslabel").Value = dr.Item("saleslabel")
            cmdTouchSellUpdate.Parameters("labelprn").Value = dr.Item("labelprn")
            cmdTouchSellUpdate.Parameters("cwmgroup").Value = dr.Item("cwmgroup")
            cmdTouchSellUpdate.Parameters("cwmplu").Value = dr.Item("cwmplu")
            cmdTouchSellUpdate.Parameters("nuovqty").Value = dr.Item("nuovqty")
            cmdTouchSellUpdate.Parameters("cuovlabel").Value = iCuovLabel
            cmdTouchSellUpdate.Parameters("nweight").Value = dr.Item("nweight")
            cmdTouchSellUpdate.Parameters("lweighable").Value = dr.Item("lweighable")
            cmdTouchSellUpdate.Parameters("cgroupid").Value = dr.Item("cgroupid")
            cmdTouchSellUpdate.Parameters("cuniqueid").Value = dr.Item("cuniqueid")
            cmdTouchSellUpdate.Parameters("nonorder").Value = dr.Item("nonorder")
            cmdTouchSellUpdate.Parameters("lghost").Value = dr.Item("lghost")
            cmdTouchSellUpdate.Parameters("nghostsell").Value = dr.Item("nghostsell")
            cmdTouchSellUpdate.Parameters("nghostmsel").Value = dr.Item("nghostmsel")
            cmdTouchSellUpdate.Parameters("cmasterplu").Value = dr.Item("cmasterplu")
            cmdTouchSellUpdate.Parameters("lmodifier").Value = dr.Item("lmodifier")
            cmdTouchSellUpdate.Parameters("cdefloc").Value = dr.Item("cdefloc")
            cmdTouchSellUpdate.Parameters("letopup").Value = dr.Item("letopup")
            cmdTouchSellUpdate.Parameters("lrecipe").Value = dr.Item("lrecipe")
            cmdTouchSellUpdate.Parameters("lonfly").Value = dr.Item("lonfly")
            cmdTouchSellUpdate.Parameters("luncexport").Value = dr.Item("luncexport")
            cmdTouchSellUpdate.Parameters("ltracking").Value = dr.Item("ltracking")
            cmdTouchSellUpdate.Parameters("ndcstubs").Value = dr.Item("ndcstubs")
            cmdTouchSellUpdate.Parameters("lrepair").Value = dr.Item("lrepair")
            cmdTouchSellUpdate.Parameters("nrepmargin").Value = dr.Item("nrepmargin")
            cmdTouchSellUpdate.Parameters("ldcmeasure").Value = dr.Item("ldcmeasure")
            cmdTouchSellUpdate.Parameters("nwsfcolour").Value = dr.Item("nwsfcolour")
            cmdTouchSellUpdate.Parameters("nwsbcolour").Value = dr.Item("nwsbcolour")
            cmdTouchSellUpdate.Parameters("lwsexclude").Value = dr.Item("lwsexclude")
            cmdTouchSellUpdate.Parameters("lsageexcl").Value = dr.Item("lsageexcl")
            cmdTouchSellUpdate.Parameters("nwsseq").Value = dr.Item("nwsseq")
            cmdTouchSellUpdate.Parameters("lusepict").Value = dr.Item("lusepict")
            cmdTouchSellUpdate.Parameters("lnontax").Value = dr.Item("lnontax")
            cmdTouchSellUpdate.Parameters("ltrainee").Value = dr.Item("ltrainee")
            cmdTouchSellUpdate.Parameters("lnoreturn").Value = dr.Item("lnoreturn")
            cmdTouchSellUpdate.Parameters("lwsconsol").Value = dr.Item("lwsconsol")
            cmdTouchSellUpdate.Parameters("lascondi").Value = dr.Item("lascondi")
            cmdTouchSellUpdate.Parameters("lusedmm").Value = dr.Item("lusedmm")
            cmdTouchSellUpdate.Parameters("ctheme").Value = dr.Item("ctheme")
            cmdTouchSellUpdate.Parameters("nrcpremote").Value = dr.Item("nrcpremote")
            cmdTouchSellUpdate.Parameters("mrcpinst").Value = dr.Item("mrcpinst")
            cmdTouchSellUpdate.Parameters("lrcpdispla").Value = dr.Item("lrcpdispla")
            cmdTouchSellUpdate.Parameters("lrcpdtrain").Value = dr.Item("lrcpdtrain")
            cmdTouchSellUpdate.Parameters("nthfcolour").Value = dr.Item("nthfcolour")
            cmdTouchSellUpdate.Parameters("lvoucher").Value = dr.Item("lvoucher")
            cmdTouchSellUpdate.Parameters("lvchaccnt").Value = dr.Item("lvchaccnt")
            cmdTouchSellUpdate.Parameters("lvchticket").Value = dr.Item("lvchticket")
            cmdTouchSellUpdate.Parameters("lvchserial").Value = dr.Item("lvchserial")
            cmdTouchSellUpdate.Parameters("lfreqplu").Value = dr.Item("lfreqplu")
            cmdTouchSellUpdate.Parameters("ifrequency").Value = dr.Item("ifrequency")
            cmdTouchSellUpdate.Parameters("ldelivery").Value = dr.Item("ldelivery")
            cmdTouchSellUpdate.Parameters("ilabwareid").Value = dr.Item("ilabwareid")
            cmdTouchSellUpdate.Parameters("lpackage").Value = dr.Item("lpackage")
            cmdTouchSellUpdate.Parameters("nthbcolour").Value = dr.Item("nthbcolour")
            cmdTouchSellUpdate.Parameters("linsurance").Value = dr.Item("linsurance")
            cmdTouchSellUpdate.Parameters("nonorderu").Value = dr.Item("nonorderu")
            cmdTouchSellUpdate.Parameters("leodprint").Value = dr.Item("leodprint")
            ' lwghtbcode falls back to False, matching the insert path.
            Try
                cmdTouchSellUpdate.Parameters("lwghtbcode").Value = dr.Item("lwghtbcode")
            Catch ex As Exception
                cmdTouchSellUpdate.Parameters("lwghtbcode").Value = False
            End Try
            ' The key is the existing sell Guid found by barcode, so the update touches only the
            ' row that matched.
            cmdTouchSellUpdate.Parameters("StockSellIdx").Value = iSellIdx

            ' A failed Touch update returns before the Beltarix sell or stock is changed.
            If Execute_Command(cmdTouchSellUpdate, "Update Touch Sell") = False Then
                Return False
            End If

            ' Only the description and tier-1 price are refreshed on the Beltarix sell. Its
            ' barcode and stock link are left as stored.
            cmdBeltarixSellUpdateOld.Parameters("@StockSellIdx").Value = iSellIdx
            cmdBeltarixSellUpdateOld.Parameters("@Alpha").Value = dr.Item("Desc")
            cmdBeltarixSellUpdateOld.Parameters("@Price").Value = dr.Item("price1")

            ' If this fails, the Touch row has already been updated and False is returned.
            If Execute_Command(cmdBeltarixSellUpdateOld, "Update Beltarix Sell") = False Then
                Return False
            End If

            ' The stock Guid comes from the link stored on the existing sell, not from a code
            ' lookup. So a sell keeps pointing at the stock record it was created with, even if
            ' another stock record has a code equal to Plu.
            cmdBeltarixSellStockFind.Parameters("@StockSellIdx").Value = iSellIdx
            iStockIdx = Find_Command(cmdBeltarixSellStockFind)

        End If

        Dim iFoundStockIdx As Guid

        ' This second lookup, by Idx, decides insert versus update on both paths. Example: with a
        ' freshly generated iStockIdx it returns Blank_Guid and the stock row is inserted; with a
        ' reused Idx it returns that Idx and the row is updated.
        cmdBeltarixStockFind.Parameters("@StockIdx").Value = iStockIdx
        iFoundStockIdx = Find_Command(cmdBeltarixStockFind)

        ' Stock insert: the Idx chosen above becomes the record's key, matching the link already
        ' written on the Beltarix sell.
        If iFoundStockIdx = Blank_Guid Then

            cmdBeltarixStockInsert.Parameters("@Idx").Value = iStockIdx
            ' Code and Idx are set only on insert. The update branch leaves the stored code
            ' unchanged, even if Plu differs.
            cmdBeltarixStockInsert.Parameters("@Code").Value = dr.Item("Plu")
            cmdBeltarixStockInsert.Parameters("@Desc").Value = dr.Item("Desc").trim
            ' IIf evaluates both of its arguments and returns Object. A reference code that
            ' resolved to Blank_Guid is written as Default_Guid; for example, an unmatched Dept
            ' gives @Department = Default_Guid.
            cmdBeltarixStockInsert.Parameters("@Department").Value = IIf(iDepartment = Blank_Guid, Default_Guid, iDepartment)
            cmdBeltarixStockInsert.Parameters("@Supplier").Value = IIf(iSupplier = Blank_Guid, Default_Guid, iSupplier)
            cmdBeltarixStockInsert.Parameters("@Tax").Value = IIf(iTax = Blank_Guid, Default_Guid, iTax)
            ' @Purch takes the case-quantity Guid, not the raw caseqty number.
            cmdBeltarixStockInsert.Parameters("@Purch").Value = iCaseQty
            cmdBeltarixStockInsert.Parameters("@Cost").Value = dr.Item("Cost")
            cmdBeltarixStockInsert.Parameters("@Sell").Value = dr.Item("Price1")
            ' CLng rounds halves to even, so a Min of 2.5 is stored as 2 and 3.5 as 4. A DBNull or
            ' non-numeric value makes CLng throw.
            cmdBeltarixStockInsert.Parameters("@Min").Value = CLng(dr.Item("Min"))
            cmdBeltarixStockInsert.Parameters("@Max").Value = CLng(dr.Item("Max"))
            ' New stock rows start active and not deleted. The update branch leaves both flags as
            ' stored.
            cmdBeltarixStockInsert.Parameters("@Active").Value = True
            cmdBeltarixStockInsert.Parameters("@Deleted").Value = False

            ' A failed stock insert returns False with the sell rows already written.
            If Execute_Command(cmdBeltarixStockInsert, "Insert Beltarix Stock") = False Then
                Return False
            End If
        Else

            ' Stock update rewrites description, references, cost, sell price and limits with the
            ' same defaulting and rounding as the insert.
            cmdBeltarixStockUpdate.Parameters("@Desc").Value = dr.Item("Desc").trim
            cmdBeltarixStockUpdate.Parameters("@Department").Value = IIf(iDepartment = Blank_Guid, Default_Guid, iDepartment)
            cmdBeltarixStockUpdate.Parameters("@Supplier").Value = IIf(iSupplier = Blank_Guid, Default_Guid, iSupplier)
            cmdBeltarixStockUpdate.Parameters("@Tax").Value = IIf(iTax = Blank_Guid, Default_Guid, iTax)
            cmdBeltarixStockUpdate.Parameters("@Purch").Value = iCaseQty
            cmdBeltarixStockUpdate.Parameters("@Cost").Value = dr.Item("Cost")
            cmdBeltarixStockUpdate.Parameters("@Sell").Value = dr.Item("Price1")
            cmdBeltarixStockUpdate.Parameters("@Min").Value = CLng(dr.Item("Min"))
            cmdBeltarixStockUpdate.Parameters("@Max").Value = CLng(dr.Item("Max"))
            ' The key is bound last; it is the Idx confirmed by the lookup above.
            cmdBeltarixStockUpdate.Parameters("@Idx").Value = iStockIdx

            ' A failed stock update returns False after both sell rows have been changed.
            If Execute_Command(cmdBeltarixStockUpdate, "Update Beltarix Stock") = False Then
                Return False
            End If

        End If

        ' These follow-on imports run on both paths once stock is in place. Their results are not
        ' checked, so they do not change the value this method returns. Alternates are keyed on
        ' the sell Guid and the Plu code.
        Import_Stock_Alt(iSellIdx, dr.Item("Plu"))
        ' Supplier details are keyed on the stock Guid with the resolved supplier and
        ' case-quantity Guids. CDec converts Cost here, after all sell and stock writes are done.
        Import_Stock_Supplier(iStockIdx, iSupplier, iCaseQty, dr.Item("SuppCode"), CDec(dr.Item("Cost")))

        ' IODPriceLevelTableFound is set outside this method. Price levels are imported only when
        ' it is True, keyed on the sell Guid and read from the same reader row.
        If IODPriceLevelTableFound = True Then
            Import_Touch_Price_Levels_Old(dr, iSellIdx)
        End If

        ' Reached only when every checked Execute_Command has succeeded.
        Return True

    End Function

End Module

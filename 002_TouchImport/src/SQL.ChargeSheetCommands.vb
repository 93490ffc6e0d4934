' Prepares parameterised SQL Server commands on the shared connection cnnSql for importing till
' charge sheets, their per-sheet titles, Wavesoft remote ranges and stock levels, and closes that
' connection at the end. Each charge-related table gets an insert, an update and a find command,
' all keyed on the same columns, so a caller can look a row up and then choose between insert and
' update. Each stock command runs as one batch: it resolves a barcode to a stock item, writes that
' item's level at a location and logs a movement row. cnnSql must be assigned before the Init
' routines run, because each command captures the connection when it is constructed.
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Module SQL

#Region "Database struct"


    ''' <summary>
    ''' Commands for Touch_Charges, where a row is identified by the till GUID together with the
    ''' charge number; the update and find commands both filter on that pair.
    ''' </summary>
    Dim cmdTouchChargeSheetInsert As SqlCommand
    Dim cmdTouchChargeSheetUpdate As SqlCommand
    Dim cmdTouchChargeSheetFind As SqlCommand

    ''' <summary>
    ''' Commands for Touch_ChargeSheetTitles, keyed one level deeper than charges by till GUID,
    ''' charge number and sheet number, so one charge can own several title rows.
    ''' </summary>
    Dim cmdTouchChargeSheetTitleInsert As SqlCommand
    Dim cmdTouchChargeSheetTitleUpdate As SqlCommand
    Dim cmdTouchChargeSheetTitleFind As SqlCommand

    ''' <summary>
    ''' Commands for Touch_ChargeWavesoft, keyed by till GUID, charge number and CUNIQUEID; because
    ''' CUNIQUEID is part of the key, the update can change only NFROM, NTO and NREMOTE.
    ''' </summary>
    Dim cmdTouchChargeSheetWavesoftInsert As SqlCommand
    Dim cmdTouchChargeSheetWavesoftUpdate As SqlCommand
    Dim cmdTouchChargeSheetWavesoftFind As SqlCommand

    ''' <summary>
    ''' Stock level batches built by Init_Stocks_Commands; the first overwrites the location's stock
    ''' level, the second adds to it, and both log a movement row.
    ''' </summary>
    Dim cmdCurrentStockUpdate As SqlCommand
    Dim cmdCurrentStockUpdateAdd As SqlCommand

    ''' <summary>
    ''' Builds the charge sheet, sheet title and Wavesoft remote commands. These are built once and
    ''' reused, and only their parameter values change between rows.
    ''' </summary>
    Private Sub Init_ChargeSheet_Commands()
        ' The column list and the VALUES list must stay in the same order, and every @name in the
        ' text needs a matching parameter below. Adding a column means editing the SQL and adding
        ' one Parameters.Add line; there are 45 of each at present. Flag columns are sent as Bit,
        ' so Boolean values arrive as 0 or 1.
        cmdTouchChargeSheetInsert = New SqlCommand("INSERT INTO [Touch_Charges] (TILLIDX, NCHARGENO, TITLE, COUNT, REFLINES, FINALREC, RECONENTRY, Signature, ENDOFDAY, COVERS, AUTODEL, COMMENT1, COMMENT2, COMMENT3, BOOKING, HOURSDAY, BLOCKS, STARTTIME, ENDTIME, A4RECEIPT, DURATION, DEFGRID, PROMPT1, PROMPT2, PROMPT3, PROMPT4, PROMPT5, PROMPT6, PROMPT7, PROMPT8, PROMPT9, CUSTDATA, DEPOSIT, BOOK_RECE, COMPREFS, A4CONFIRM, LCOMPCHG, CPLU, LDAILYCHG, CDAILYPLU, LCOMPCUST, LUSESEATS, NMAXSEATS, LDRYCLEAN, LWAVESOFT) VALUES (@TILLIDX, @NCHARGENO, @TITLE, @COUNT, @REFLINES, @FINALREC, @RECONENTRY, @SIGNATURE, @ENDOFDAY, @COVERS, @AUTODEL, @COMMENT1, @COMMENT2, @COMMENT3, @BOOKING, @HOURSDAY, @BLOCKS, @STARTTIME, @ENDTIME, @A4RECEIPT, @DURATION, @DEFGRID, @PROMPT1, @PROMPT2, @PROMPT3, @PROMPT4, @PROMPT5, @PROMPT6, @PROMPT7, @PROMPT8, @PROMPT9, @CUSTDATA, @DEPOSIT, @BOOK_RECE, @COMPREFS, @A4CONFIRM, @LCOMPCHG, @CPLU, @LDAILYCHG, @CDAILYPLU, @LCOMPCUST, @LUSESEATS, @NMAXSEATS, @LDRYCLEAN, @LWAVESOFT)", cnnSql)
        cmdTouchChargeSheetInsert.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetInsert.Parameters.Add("@NCHARGENO", SqlDbType.Int)
        ' The VarChar parameters here and in the other commands are added without a size, so
        ' SqlClient infers each length from the value at execution time.
        cmdTouchChargeSheetInsert.Parameters.Add("@TITLE", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@COUNT", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@REFLINES", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@FINALREC", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@RECONENTRY", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@SIGNATURE", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@ENDOFDAY", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@COVERS", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@AUTODEL", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@COMMENT1", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@COMMENT2", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@COMMENT3", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@BOOKING", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@HOURSDAY", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@BLOCKS", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@STARTTIME", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@ENDTIME", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@A4RECEIPT", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@DURATION", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@DEFGRID", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT1", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT2", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT3", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT4", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT5", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT6", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT7", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT8", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@PROMPT9", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@CUSTDATA", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@DEPOSIT", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@BOOK_RECE", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@COMPREFS", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@A4CONFIRM", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@LCOMPCHG", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@CPLU", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@LDAILYCHG", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@CDAILYPLU", SqlDbType.VarChar)
        cmdTouchChargeSheetInsert.Parameters.Add("@LCOMPCUST", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@LUSESEATS", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@NMAXSEATS", SqlDbType.Int)
        cmdTouchChargeSheetInsert.Parameters.Add("@LDRYCLEAN", SqlDbType.Bit)
        cmdTouchChargeSheetInsert.Parameters.Add("@LWAVESOFT", SqlDbType.Bit)


        ' Overwrites every non-key column of one charge row. TILLIDX and NCHARGENO appear only in
        ' the WHERE clause, so this command never moves a row to another key. If no row matches,
        ' the statement affects zero rows and raises no error.
        cmdTouchChargeSheetUpdate = New SqlCommand("UPDATE [Touch_Charges] Set [TITLE]=@TITLE,[COUNT]=@COUNT,[REFLINES]=@REFLINES,[FINALREC]=@FINALREC, [RECONENTRY]=@RECONENTRY,[SIGNATURE]=@SIGNATURE,[ENDOFDAY]=@ENDOFDAY,[COVERS]=@COVERS,[AUTODEL]=@AUTODEL,[COMMENT1]=@COMMENT1,[COMMENT2]=@COMMENT2,[COMMENT3]=@COMMENT3,[BOOKING]=@BOOKING,[HOURSDAY]=@HOURSDAY,[BLOCKS]=@BLOCKS,[STARTTIME]=@STARTTIME,[ENDTIME]=@ENDTIME,[A4RECEIPT]=@A4RECEIPT,[DURATION]=@DURATION,[DEFGRID]=@DEFGRID,[PROMPT1]=@PROMPT1,[PROMPT2]=@PROMPT2,[PROMPT3]=@PROMPT3,[PROMPT4]=@PROMPT4,[PROMPT5]=@PROMPT5,[PROMPT6]=@PROMPT6,[PROMPT7]=@PROMPT7,[PROMPT8]=@PROMPT8,[PROMPT9]=@PROMPT9,[CUSTDATA]=@CUSTDATA,[DEPOSIT]=@DEPOSIT,[BOOK_RECE]=@BOOK_RECE,[COMPREFS]=@COMPREFS,[A4CONFIRM]=@A4CONFIRM,[LCOMPCHG]=@LCOMPCHG,[CPLU]=@CPLU,[LDAILYCHG]=@LDAILYCHG,[CDAILYPLU]=@CDAILYPLU,[LCOMPCUST]=@LCOMPCUST,[LUSESEATS]=@LUSESEATS,[NMAXSEATS]=@NMAXSEATS,[LDRYCLEAN]=@LDRYCLEAN,[LWAVESOFT]=@LWAVESOFT WHERE [TILLIDX]=@TillIDX And [NCHARGENO]=@NCHARGENO", cnnSql)
        cmdTouchChargeSheetUpdate.Parameters.Add("@TITLE", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COUNT", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@REFLINES", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@FINALREC", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@RECONENTRY", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@SIGNATURE", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@ENDOFDAY", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COVERS", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@AUTODEL", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COMMENT1", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COMMENT2", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COMMENT3", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@BOOKING", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@HOURSDAY", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@BLOCKS", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@STARTTIME", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@ENDTIME", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@A4RECEIPT", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@DURATION", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@DEFGRID", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT1", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT2", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT3", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT4", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT5", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT6", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT7", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT8", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@PROMPT9", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@CUSTDATA", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@DEPOSIT", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@BOOK_RECE", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@COMPREFS", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@A4CONFIRM", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LCOMPCHG", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@CPLU", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LDAILYCHG", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@CDAILYPLU", SqlDbType.VarChar)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LCOMPCUST", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LUSESEATS", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@NMAXSEATS", SqlDbType.Int)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LDRYCLEAN", SqlDbType.Bit)
        cmdTouchChargeSheetUpdate.Parameters.Add("@LWAVESOFT", SqlDbType.Bit)
        ' SqlClient binds parameters by name, not by position, so placing the key parameters last
        ' has no effect on binding; only the names have to match those in the text.
        cmdTouchChargeSheetUpdate.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetUpdate.Parameters.Add("@NCHARGENO", SqlDbType.Int)

        ' Fetches only the Title for the till and charge pair. That is enough to tell whether the
        ' charge row already exists, because a missing row yields no result rather than an error.
        cmdTouchChargeSheetFind = New SqlCommand("Select Title FROM TOUCH_Charges WHERE [TillIdx]=@TillIdx And [NCHARGENO]=@NCHARGENO", cnnSql)
        cmdTouchChargeSheetFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetFind.Parameters.Add("@NCHARGENO", SqlDbType.Int)

        ' Unlike the Wavesoft table, CUNIQUEID here is ordinary data. The update below may
        ' therefore change it while the row keeps its till, charge and sheet key.
        cmdTouchChargeSheetTitleInsert = New SqlCommand("INSERT INTO [Touch_ChargeSheetTitles] (TILLIDX, NCHARGE, NSHEET, CTITLE, IDURATION, CTSUFFIX, CUNIQUEID) VALUES (@TILLIDX, @NCHARGE, @NSHEET, @CTITLE, @IDURATION, @CTSUFFIX, @CUNIQUEID)", cnnSql)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@NCHARGE", SqlDbType.Int)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@NSHEET", SqlDbType.Int)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@CTITLE", SqlDbType.VarChar)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@IDURATION", SqlDbType.Int)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@CTSUFFIX", SqlDbType.VarChar)
        cmdTouchChargeSheetTitleInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)

        ' Matches on all three key columns, so updating a sheet that has no title row changes
        ' nothing; the Find command below is what detects that case.
        cmdTouchChargeSheetTitleUpdate = New SqlCommand("UPDATE [Touch_ChargeSheetTitles] Set [CTITLE]=@CTITLE, [IDURATION]=@IDURATION, [CTSUFFIX]=@CTSUFFIX, [CUNIQUEID]=@CUNIQUEID WHERE [TILLIDX]=@TILLIDX And [NCHARGE]=@NCHARGE And [NSHEET]=@NSHEET", cnnSql)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@NCHARGE", SqlDbType.Int)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@NSHEET", SqlDbType.Int)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@CTITLE", SqlDbType.VarChar)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@IDURATION", SqlDbType.Int)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@CTSUFFIX", SqlDbType.VarChar)
        cmdTouchChargeSheetTitleUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)

        ' Uses the same key as the title update and returns CTITLE, so its result shows whether
        ' the row exists before insert or update is chosen.
        cmdTouchChargeSheetTitleFind = New SqlCommand("Select [CTITLE] FROM [Touch_ChargeSheetTitles] WHERE [TILLIDX]=@TILLIDX And [NCHARGE]=@NCHARGE And [NSHEET]=@NSHEET", cnnSql)
        cmdTouchChargeSheetTitleFind.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetTitleFind.Parameters.Add("@NCHARGE", SqlDbType.Int)
        cmdTouchChargeSheetTitleFind.Parameters.Add("@NSHEET", SqlDbType.Int)

        ' Stores one row per till, charge and unique id, holding an NFROM to NTO range and an
        ' NREMOTE value, all as plain Int.
        cmdTouchChargeSheetWavesoftInsert = New SqlCommand("INSERT INTO [Touch_ChargeWavesoft] (TILLIDX, NCHARGENO, CUNIQUEID, NFROM, NTO, NREMOTE) VALUES (@TILLIDX, @NCHARGENO, @CUNIQUEID, @NFROM, @NTO, @NREMOTE)", cnnSql)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@NCHARGENO", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@NFROM", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@NTO", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftInsert.Parameters.Add("@NREMOTE", SqlDbType.Int)

        ' Only the range and remote values change here. A different CUNIQUEID addresses a
        ' different row, so a changed id is seen as a separate row and not as an update.
        cmdTouchChargeSheetWavesoftUpdate = New SqlCommand("UPDATE [Touch_ChargeWavesoft] Set [NFROM]=@NFROM, [NTO]=@NTO, [NREMOTE]=@NREMOTE WHERE [TILLIDX]=@TILLIDX And [NCHARGENO]=@NCHARGENO And [CUNIQUEID]=@CUNIQUEID", cnnSql)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@NCHARGENO", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@NFROM", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@NTO", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftUpdate.Parameters.Add("@NREMOTE", SqlDbType.Int)

        ' Selects back CUNIQUEID, which is the value already passed in, so the result only signals
        ' whether the keyed row exists.
        cmdTouchChargeSheetWavesoftFind = New SqlCommand("Select [CUNIQUEID] FROM [Touch_ChargeWavesoft] WHERE [TILLIDX]=@TILLIDX And [NCHARGENO]=@NCHARGENO And [CUNIQUEID]=@CUNIQUEID", cnnSql)
        cmdTouchChargeSheetWavesoftFind.Parameters.Add("@TILLIDX", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetWavesoftFind.Parameters.Add("@NCHARGENO", SqlDbType.Int)
        cmdTouchChargeSheetWavesoftFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)

    End Sub

    ''' <summary>
    ''' Builds the two barcode-driven stock batches. They share parameter names and types, so values
    ''' are filled in the same way for either command.
    ''' </summary>
    Private Sub Init_Stocks_Commands()
        ' Runs as a single batch. It first resolves @Barcode to a StockIdx by joining Touch_Sell
        ' to Prog_Stock_Sell on StockSellIdx. If no sell row matches, @StockIdx stays NULL and
        ' nothing at all is written, not even the movement row. If more than one row matches, the
        ' scalar subquery raises an error. Otherwise the batch inserts or overwrites the
        ' location's CurrentStockLevel with @Level, then logs a Transaction_Movement row whose
        ' quantities are @Level.
        cmdCurrentStockUpdate = New SqlCommand("Declare @StockIdx uniqueidentifier Set @stockidx = (Select StockIdx FROM Prog_Stock_Sell Inner Join Touch_Sell On Prog_Stock_Sell.StockSellIdx = Touch_Sell.StockSellIdx WHERE Touch_Sell.cuniqueid=@Barcode) If @Stockidx Is Not NULL begin   If Not exists (Select * from Status_Current_Stock_By_Location where LocationIdx=@LocationIdx And StockIdx=@StockIdx)   begin     Insert Into Status_Current_Stock_By_Location (LocationIdx, StockIdx, CurrentStockLevel, LastActivity) VALUES (@LocationIdx, @StockIdx, @Level,GetDate())   End Else   begin    Update Status_Current_Stock_By_Location Set CurrentStockLevel=@Level, LastActivity=GetDate() WHERE LocationIdx=@LocationIdx And StockIdx=@StockIdx   End  " & vbTab & "INSERT INTO Transaction_Movement (HistoryDate,Transaction_Record_Type,MovementIdx,Movement_Type,Description,Source_LocationIdx,Destination_LocationIdx,SupplierIdx,CreatedDate,Created_UserIdx,ActivityDate,Activity_UserIdx,HeaderStatus,Reference_Code,StockIdx,PQtyBase,SQtyBase,PQtyThis,SQtyThis,PQtyTotal,SQtyTotal,OldCostPrice,OldSupplierCostPrice,NewCostPrice,Quantity,Value,Comment,UnitIdx,TaxIdx) VALUES   (@HistDate,10,@MovementIdx,10,'Imported Stock level','00000001-0001-0001-0001-000000000001',@Locationidx,'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',0,'IMPORT',@stockidx,0,@Level,0,@Level,0,0,0,0,0,@Level,0,'Imported','00000001-0001-0001-0001-000000000001','00000001-0001-0001-0001-000000000001') end", cnnSql)
        ' @LocationIdx serves as both the stock row's location and the movement's destination.
        ' Source, supplier, both user columns, unit and tax all receive one fixed GUID literal
        ' written in the SQL text. @HistDate fills HistoryDate, whereas CreatedDate and
        ' ActivityDate come from the server's GETDATE().
        cmdCurrentStockUpdate.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        ' @Barcode is compared with Touch_Sell.cuniqueid. It is a Char parameter added without a
        ' size, so its length is taken from the value.
        cmdCurrentStockUpdate.Parameters.Add("@Barcode", SqlDbType.Char)
        ' @Level is a Decimal with no precision or scale set, so those are also inferred from the
        ' assigned value.
        cmdCurrentStockUpdate.Parameters.Add("@Level", SqlDbType.Decimal)
        cmdCurrentStockUpdate.Parameters.Add("@HistDate", SqlDbType.DateTime)
        ' The batch writes @MovementIdx into the new movement row exactly as given, so each
        ' execution needs its own value if its movements are to be told apart.
        cmdCurrentStockUpdate.Parameters.Add("@MovementIdx", SqlDbType.UniqueIdentifier)

        ' Identical to cmdCurrentStockUpdate except for the update branch, which adds @Level to
        ' the stored level instead of replacing it. Worked example: with a stored level of 5 and
        ' @Level 3, cmdCurrentStockUpdate leaves 3 while this command leaves 8. When no row exists
        ' for that location and stock item, both commands insert 3. The movement row records 3 in
        ' either case, so it holds the change here but the new absolute level in the other
        ' command. A negative @Level lowers the stored level.
        cmdCurrentStockUpdateAdd = New SqlCommand("Declare @StockIdx uniqueidentifier set @stockidx = (SELECT StockIdx FROM Prog_Stock_Sell Inner Join Touch_Sell On Prog_Stock_Sell.StockSellIdx = Touch_Sell.StockSellIdx WHERE Touch_Sell.cuniqueid=@Barcode) if @Stockidx IS NOT NULL begin   if not exists (select * from Status_Current_Stock_By_Location where LocationIdx=@LocationIdx AND StockIdx=@StockIdx)   begin     Insert Into Status_Current_Stock_By_Location (LocationIdx, StockIdx, CurrentStockLevel, LastActivity) VALUES (@LocationIdx, @StockIdx, @Level,GetDate())   end else   begin    Update Status_Current_Stock_By_Location Set CurrentStockLevel=CurrentStockLevel+@Level, LastActivity=GetDate() WHERE LocationIdx=@LocationIdx AND StockIdx=@StockIdx   end  " & vbTab & "INSERT INTO Transaction_Movement (HistoryDate,Transaction_Record_Type,MovementIdx,Movement_Type,Description,Source_LocationIdx,Destination_LocationIdx,SupplierIdx,CreatedDate,Created_UserIdx,ActivityDate,Activity_UserIdx,HeaderStatus,Reference_Code,StockIdx,PQtyBase,SQtyBase,PQtyThis,SQtyThis,PQtyTotal,SQtyTotal,OldCostPrice,OldSupplierCostPrice,NewCostPrice,Quantity,Value,Comment,UnitIdx,TaxIdx) VALUES   (@HistDate,10,@MovementIdx,10,'Imported Stock level','00000001-0001-0001-0001-000000000001',@Locationidx,'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',GETDATE(),'00000001-0001-0001-0001-000000000001',0,'IMPORT',@stockidx,0,@Level,0,@Level,0,0,0,0,0,@Level,0,'Imported','00000001-0001-0001-0001-000000000001','00000001-0001-0001-0001-000000000001') end", cnnSql)
        cmdCurrentStockUpdateAdd.Parameters.Add("@LocationIdx", SqlDbType.UniqueIdentifier)
        cmdCurrentStockUpdateAdd.Parameters.Add("@Barcode", SqlDbType.Char)
        cmdCurrentStockUpdateAdd.Parameters.Add("@Level", SqlDbType.Decimal)
        cmdCurrentStockUpdateAdd.Parameters.Add("@HistDate", SqlDbType.DateTime)
        cmdCurrentStockUpdateAdd.Parameters.Add("@MovementIdx", SqlDbType.UniqueIdentifier)
    End Sub

    ''' <summary>
    ''' Closes the shared connection that every command above was built on. The command objects stay
    ''' assigned, but executing one on the closed connection throws until cnnSql is opened again.
    ''' </summary>
    Public Sub Close_Sql()
        cnnSql.Close()
    End Sub

#End Region

End Module

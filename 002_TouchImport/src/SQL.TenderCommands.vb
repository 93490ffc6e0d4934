' Builds the parameterized SqlCommand objects that write and look up rows in the Touch_Tender and
' Touch_Receipt tables, all bound to the module's shared connection cnnSql. Init_Tender_Commands
' and Init_Receipt_Commands only create the commands and declare typed parameters; no values are
' set and nothing is executed here, so callers must fill every parameter's Value before running a
' command. The module-level fields keep the commands for reuse, so an init routine has to run
' before any of them is used, and each command holds whatever connection object cnnSql referred to
' when it was created. Tender rows have two command sets: one for a 25-column table layout and a
' V9 set for a 31-column layout.
Imports System.Data.SqlClient : Imports System.IO : Imports System.Xml : Imports System.Text
Partial Module SQL


#Region "Touch Tender"
  Private cmdTouchTenderInsert, cmdTouchTenderUpdate As SqlCommand
  ''' <summary>
  ''' V9 counterparts that also carry six more columns, Limovo through Lsplitbill; they only work
  ''' against a table that has those columns.
  ''' </summary>
  Private cmdTouchTenderInsertV9, cmdTouchTenderUpdateV9 As SqlCommand
  ''' <summary>
  ''' Lookup that returns the LineNumber of an existing tender row, or no row when that line number
  ''' is absent.
  ''' </summary>
  Private cmdTouchTenderFind As SqlCommand
#End Region

#Region "Touch Receipt"
  ''' <summary>
  ''' Receipt commands share a composite key of till identifier plus line number.
  ''' </summary>
  Private cmdTouchReceiptInsert, cmdTouchReceiptUpdate, cmdTouchReceiptFind As SqlCommand
#End Region

#Region "Initalise Commands"

  ''' <summary>
  ''' Creates all five tender commands; running it again replaces the field references with new
  ''' command objects, so parameter values set on the old ones are lost.
  ''' </summary>
  Private Sub Init_Tender_Commands()
    ' The INSERT names no columns, so its 25 values bind by position to the table's column order;
    ' the table must have exactly these columns in this order, or the statement fails or puts
    ' values into the wrong columns.
    cmdTouchTenderInsert = New SqlCommand("INSERT INTO [Touch_Tender] Values(@LineNumber,@Tender,@Lowamount,@Highamount,@Change,@Manager,@Compulsory,@Drawer,@Refunds,@Active,@NDeclare,@Total_Type,@Comp_Rece,@CBankacc,@Calttext,@LMoneyHeld,@MTerminals,@LCompCust,@LCashDrwLt,@NCashdrwlt,@LIssueCred,@MCashdrwtx,@LWavesoft,@Nwsid,@Laccount)", cnnSql)
    ' Each Add sets only a name and a type; SqlClient treats a parameter whose Value is Nothing as
    ' not supplied, so DBNull.Value is needed to store a database NULL.
    cmdTouchTenderInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
    ' No size is given, so the length sent for a VarChar is taken from each string value assigned.
    cmdTouchTenderInsert.Parameters.Add("@Tender", SqlDbType.VarChar)
    ' Decimal parameters carry no precision or scale here, so SqlClient derives them from each
    ' assigned value.
    cmdTouchTenderInsert.Parameters.Add("@Lowamount", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Highamount", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Change", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Manager", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Compulsory", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Drawer", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@Refunds", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@Active", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@NDeclare", SqlDbType.Int)
    cmdTouchTenderInsert.Parameters.Add("@Total_Type", SqlDbType.Int)
    cmdTouchTenderInsert.Parameters.Add("@Comp_Rece", SqlDbType.Int)
    cmdTouchTenderInsert.Parameters.Add("@CBankacc", SqlDbType.VarChar)
    cmdTouchTenderInsert.Parameters.Add("@CAlttext", SqlDbType.VarChar)
    cmdTouchTenderInsert.Parameters.Add("@LMoneyHeld", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@MTerminals", SqlDbType.VarChar)
    cmdTouchTenderInsert.Parameters.Add("@LCompCust", SqlDbType.VarChar)
    cmdTouchTenderInsert.Parameters.Add("@LCashDrwlt", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@NCashdrwlt", SqlDbType.Decimal)
    cmdTouchTenderInsert.Parameters.Add("@Lissuecred", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@MCashdrwtx", SqlDbType.VarChar)
    cmdTouchTenderInsert.Parameters.Add("@LWavesoft", SqlDbType.Bit)
    cmdTouchTenderInsert.Parameters.Add("@Nwsid", SqlDbType.Int)
    cmdTouchTenderInsert.Parameters.Add("@LAccount", SqlDbType.Bit)

    ' Rewrites every non-key column of the row whose LineNumber matches, and never changes
    ' LineNumber itself. If no row matches, the statement affects zero rows and raises no error,
    ' so the returned row count is the only sign of a miss.
    cmdTouchTenderUpdate = New SqlCommand("UPDATE [Touch_Tender] SET [Tender]=@Tender,[Lowamount]=@Lowamount,[Highamount]=@Highamount,[Change]=@Change,[Manager]=@Manager,[Compulsory]=@Compulsory,[Drawer]=@Drawer,[Refunds]=@Refunds,[Active]=@Active,[NDeclare]=@NDeclare,[Total_Type]=@Total_Type,[Comp_Rece]=@Comp_Rece,[CBankacc]=@CBankacc,[Calttext]=@Calttext,[LMoneyHeld]=@LMoneyHeld,[MTerminals]=@MTerminals,[LCompCust]=@LCompCust,[LCashDrwLt]=@LCashDrwLt,[NCashdrwlt]=@NCashdrwlt,[LIssueCred]=@LIssueCred,[MCashdrwtx]=@MCashdrwtx,[LWavesoft]=@LWavesoft,[Nwsid]=@Nwsid,[Laccount]=@Laccount WHERE [LineNumber]=@LineNumber", cnnSql)
    cmdTouchTenderUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)
    cmdTouchTenderUpdate.Parameters.Add("@Tender", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@Lowamount", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Highamount", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Change", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Manager", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Compulsory", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Drawer", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@Refunds", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@Active", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@NDeclare", SqlDbType.Int)
    cmdTouchTenderUpdate.Parameters.Add("@Total_Type", SqlDbType.Int)
    cmdTouchTenderUpdate.Parameters.Add("@Comp_Rece", SqlDbType.Int)
    cmdTouchTenderUpdate.Parameters.Add("@CBankacc", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@CAlttext", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@LMoneyHeld", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@MTerminals", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@LCompCust", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@LCashDrwlt", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@NCashdrwlt", SqlDbType.Decimal)
    cmdTouchTenderUpdate.Parameters.Add("@Lissuecred", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@MCashdrwtx", SqlDbType.VarChar)
    cmdTouchTenderUpdate.Parameters.Add("@LWavesoft", SqlDbType.Bit)
    cmdTouchTenderUpdate.Parameters.Add("@Nwsid", SqlDbType.Int)
    cmdTouchTenderUpdate.Parameters.Add("@LAccount", SqlDbType.Bit)

    ' Parameters bind by name, so the order of the Add calls does not matter, but each name in
    ' the SQL text needs its Add.
    cmdTouchTenderFind = New SqlCommand("SELECT LineNumber FROM TOUCH_Tender WHERE LineNumber=@LineNumber", cnnSql)
    ' Read with ExecuteScalar, this yields the line number when the row exists and Nothing when it
    ' does not, which separates the insert case from the update case.
    cmdTouchTenderFind.Parameters.Add("@LineNumber", SqlDbType.Int)

    ' Same positional INSERT with 31 values: the 25 base columns followed by the six extra ones,
    ' so the table's columns must end with Limovo, lrespro, Lyoyo, Nfcolour, Nbcolour and
    ' Lsplitbill in that order.
    cmdTouchTenderInsertV9 = New SqlCommand("INSERT INTO [Touch_Tender] Values(@LineNumber,@Tender,@Lowamount,@Highamount,@Change,@Manager,@Compulsory,@Drawer,@Refunds,@Active,@NDeclare,@Total_Type,@Comp_Rece,@CBankacc,@Calttext,@LMoneyHeld,@MTerminals,@LCompCust,@LCashDrwLt,@NCashdrwlt,@LIssueCred,@MCashdrwtx,@LWavesoft,@Nwsid,@Laccount, @Limovo, @lrespro, @Lyoyo, @Nfcolour, @Nbcolour, @Lsplitbill)", cnnSql)
    cmdTouchTenderInsertV9.Parameters.Add("@LineNumber", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@Tender", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@Lowamount", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Highamount", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Change", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Manager", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Compulsory", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Drawer", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@Refunds", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@Active", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@NDeclare", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@Total_Type", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@Comp_Rece", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@CBankacc", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@CAlttext", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@LMoneyHeld", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@MTerminals", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@LCompCust", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@LCashDrwlt", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@NCashdrwlt", SqlDbType.Decimal)
    cmdTouchTenderInsertV9.Parameters.Add("@Lissuecred", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@MCashdrwtx", SqlDbType.VarChar)
    cmdTouchTenderInsertV9.Parameters.Add("@LWavesoft", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@Nwsid", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@LAccount", SqlDbType.Bit)
    ' These six also need values before execution; the V9 insert only runs with all 31 parameters
    ' filled.
    cmdTouchTenderInsertV9.Parameters.Add("@Limovo", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@lrespro", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@Lyoyo", SqlDbType.Bit)
    cmdTouchTenderInsertV9.Parameters.Add("@Nfcolour", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@Nbcolour", SqlDbType.Int)
    cmdTouchTenderInsertV9.Parameters.Add("@Lsplitbill", SqlDbType.Bit)

    ' Unlike the 25-column update, this also writes the six extra columns. Running it against a
    ' table without them fails.
    cmdTouchTenderUpdateV9 = New SqlCommand("UPDATE [Touch_Tender] SET [Tender]=@Tender,[Lowamount]=@Lowamount,[Highamount]=@Highamount,[Change]=@Change,[Manager]=@Manager,[Compulsory]=@Compulsory,[Drawer]=@Drawer,[Refunds]=@Refunds,[Active]=@Active,[NDeclare]=@NDeclare,[Total_Type]=@Total_Type,[Comp_Rece]=@Comp_Rece,[CBankacc]=@CBankacc,[Calttext]=@Calttext,[LMoneyHeld]=@LMoneyHeld,[MTerminals]=@MTerminals,[LCompCust]=@LCompCust,[LCashDrwLt]=@LCashDrwLt,[NCashdrwlt]=@NCashdrwlt,[LIssueCred]=@LIssueCred,[MCashdrwtx]=@MCashdrwtx,[LWavesoft]=@LWavesoft,[Nwsid]=@Nwsid,[Laccount]=@Laccount,[Limovo]=@Limovo,[lrespro]=@lrespro,[Lyoyo]=@Lyoyo,[Nfcolour]=@Nfcolour,[Nbcolour]=@Nbcolour,[Lsplitbill]=@Lsplitbill WHERE [LineNumber]=@LineNumber", cnnSql)
    cmdTouchTenderUpdateV9.Parameters.Add("@LineNumber", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@Tender", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@Lowamount", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Highamount", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Change", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Manager", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Compulsory", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Drawer", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Refunds", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Active", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@NDeclare", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@Total_Type", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@Comp_Rece", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@CBankacc", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@CAlttext", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@LMoneyHeld", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@MTerminals", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@LCompCust", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@LCashDrwlt", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@NCashdrwlt", SqlDbType.Decimal)
    cmdTouchTenderUpdateV9.Parameters.Add("@Lissuecred", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@MCashdrwtx", SqlDbType.VarChar)
    cmdTouchTenderUpdateV9.Parameters.Add("@LWavesoft", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Nwsid", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@LAccount", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Limovo", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@lrespro", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Lyoyo", SqlDbType.Bit)
    cmdTouchTenderUpdateV9.Parameters.Add("@Nfcolour", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@Nbcolour", SqlDbType.Int)
    cmdTouchTenderUpdateV9.Parameters.Add("@Lsplitbill", SqlDbType.Bit)

  End Sub

  ''' <summary>
  ''' Creates the three receipt commands on the same shared connection; it touches none of the
  ''' tender fields, so it can run before or after Init_Tender_Commands.
  ''' </summary>
  Private Sub Init_Receipt_Commands()
    ' Positional INSERT of five values, so Touch_Receipt must have exactly these columns in this
    ' order: till identifier, line number, text, a bit and an int.
    cmdTouchReceiptInsert = New SqlCommand("INSERT INTO [Touch_Receipt] Values(@TilLIdx,@LineNumber,@ReceiptText,@LineSize,@NSize)", cnnSql)
    ' The till identifier is a UniqueIdentifier, so its Value must be a Guid or DBNull.Value.
    cmdTouchReceiptInsert.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)
    cmdTouchReceiptInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
    cmdTouchReceiptInsert.Parameters.Add("@Receipttext", SqlDbType.VarChar)
    ' LineSize goes to the database as a bit flag, while NSize carries the integer size.
    cmdTouchReceiptInsert.Parameters.Add("@Linesize", SqlDbType.Bit)
    cmdTouchReceiptInsert.Parameters.Add("@NSize", SqlDbType.Int)

    ' Only the text and the two size fields change. A row is matched on both till and line number,
    ' so the same line number under another till is left alone, and a missing pair updates zero
    ' rows without error.
    cmdTouchReceiptUpdate = New SqlCommand("UPDATE [Touch_Receipt] Set [ReceiptText]=@ReceiptText,[LineSize]=@LineSize,[NSize]=@NSize WHERE [TillIdx]=@TillIdx AND [LineNumber]=@LineNumber", cnnSql)
    cmdTouchReceiptUpdate.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)
    cmdTouchReceiptUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)
    cmdTouchReceiptUpdate.Parameters.Add("@Receipttext", SqlDbType.VarChar)
    cmdTouchReceiptUpdate.Parameters.Add("@Linesize", SqlDbType.Bit)
    cmdTouchReceiptUpdate.Parameters.Add("@NSize", SqlDbType.Int)

    ' Returns the stored receipt text for one till and line. An empty result means the pair has no
    ' row yet, while a row whose text is NULL returns DBNull, so the two cases look different to a
    ' scalar read.
    cmdTouchReceiptFind = New SqlCommand("SELECT RECEIPTTEXT FROM TOUCH_Receipt WHERE [TillIdx]=@TillIdx AND [LineNumber]=@LineNumber", cnnSql)
    ' Both key parameters must be set; leaving either without a value makes the lookup fail rather
    ' than match all rows.
    cmdTouchReceiptFind.Parameters.Add("@TilLIdx", SqlDbType.UniqueIdentifier)
    cmdTouchReceiptFind.Parameters.Add("@LineNumber", SqlDbType.Int)

  End Sub
#End Region


End Module

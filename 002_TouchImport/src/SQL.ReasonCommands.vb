' Builds the prepared SQL Server commands that the import writes and checks reason, exchange,
' commission, loyalty-profile and customer-display rows with. Each region declares module-level
' SqlCommand fields and a private init sub that creates them on the module's cnnSql connection.
' Most regions get an insert, an update keyed on one column, and a find that selects by that same
' key. Parameters are declared with a type but no value, so callers must assign every Value before
' executing. Each init sub must run after cnnSql is set and before any of its commands is used.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Module SQL

#Region "Reasons"
    ''' <summary>
    ''' Positional insert of a full Touch_Reason row: the line number, the title and 24 reason
    ''' texts.
    ''' </summary>
    Dim cmdTouchReasonInsert As SqlCommand
    ''' <summary>
    ''' Rewrites the title and all 24 reason columns of the row whose LineNumber matches; the line
    ''' number itself is never changed.
    ''' </summary>
    Dim cmdTouchReasonUpdate As SqlCommand
    ''' <summary>
    ''' Selects only Title for one LineNumber, so any returned row shows that the line already
    ''' exists.
    ''' </summary>
    Dim cmdTouchReasonFind As SqlCommand
    ''' <summary>
    ''' Sets ECR_Alpha on Touch_Texts rows for a given SubItemNumber, limited by fixed TextType and
    ''' ECR_Type filters through a join on TillIdx.
    ''' </summary>
    Dim cmdTouchTextsUpdate As SqlCommand

    ''' <summary>
    ''' Creates the four reason and text commands. Each command keeps the connection object cnnSql
    ''' refers to at this moment, so this must run after cnnSql is assigned; a later reassignment of
    ''' cnnSql does not reach these commands.
    ''' </summary>
    Private Sub Init_Reason_Commands()
        ' The INSERT has no column list, so its 26 values fill Touch_Reason's columns in table
        ' order (LineNumber, Title, then Reason1 to Reason24). Adding, removing or reordering a
        ' table column breaks or shifts this insert.
        cmdTouchReasonInsert = New SqlCommand("INSERT INTO [Touch_Reason] Values(@LineNumber,@Title,@Reason1,@Reason2,@Reason3,@Reason4,@Reason5,@Reason6,@Reason7,@Reason8,@Reason9,@Reason10,@Reason11,@Reason12,@Reason13,@Reason14,@Reason15,@Reason16,@Reason17,@Reason18,@Reason19,@Reason20,@Reason21,@Reason22,@Reason23,@Reason24)", cnnSql)
        ' SqlClient binds text-command parameters by name, so the order of these Add calls does
        ' not matter. Each VarChar has no declared size, so its size is taken from the value
        ' assigned at execution.
        cmdTouchReasonInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchReasonInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason1", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason2", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason3", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason4", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason5", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason6", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason7", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason8", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason9", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason10", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason11", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason12", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason13", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason14", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason15", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason16", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason17", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason18", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason19", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason20", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason21", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason22", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason23", SqlDbType.VarChar)
        cmdTouchReasonInsert.Parameters.Add("@Reason24", SqlDbType.VarChar)

        ' The WHERE on LineNumber limits the update to that one line; if no row has that number,
        ' nothing is changed and no error is raised.
        cmdTouchReasonUpdate = New SqlCommand("UPDATE [Touch_Reason] Set [Title]=@Title,[Reason1]=@Reason1,[Reason2]=@Reason2,[Reason3]=@Reason3,[Reason4]=@Reason4,[Reason5]=@Reason5,[Reason6]=@Reason6,[Reason7]=@Reason7,[Reason8]=@Reason8,[Reason9]=@Reason9,[Reason10]=@Reason10, [Reason11]=@Reason11,[Reason12]=@Reason12,[Reason13]=@Reason13,[Reason14]=@Reason14,[Reason15]=@Reason15,[Reason16]=@Reason16,[Reason17]=@Reason17,[Reason18]=@Reason18,[Reason19]=@Reason19,[Reason20]=@Reason20,[Reason21]=@Reason21,[Reason22]=@Reason22,[Reason23]=@Reason23,[Reason24]=@Reason24 WHERE [LineNumber]=@LineNumber", cnnSql)
        ' Every parameter of this command, including all 24 reasons, must have a value before
        ' executing, or the call fails.
        cmdTouchReasonUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchReasonUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason1", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason2", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason3", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason4", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason5", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason6", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason7", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason8", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason9", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason10", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason11", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason12", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason13", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason14", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason15", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason16", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason17", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason18", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason19", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason20", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason21", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason22", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason23", SqlDbType.VarChar)
        cmdTouchReasonUpdate.Parameters.Add("@Reason24", SqlDbType.VarChar)

        ' Find command
        cmdTouchReasonFind = New SqlCommand("SELECT Title FROM TOUCH_Reason WHERE LineNumber=@LineNumber", cnnSql)
        ' The caller sets this to the line number being looked up before each run.
        cmdTouchReasonFind.Parameters.Add("@LineNumber", SqlDbType.Int)

        ' update text
        cmdTouchTextsUpdate = New SqlCommand("update Touch_Texts set Touch_Texts.ECR_Alpha = @value FROM Touch_Texts INNER JOIN Till_ECR ON Touch_Texts.TillIdx = Till_ECR.TillIdx WHERE Touch_Texts.SubItemNumber = @Number And Touch_Texts.TextType = 3 And Till_ECR.ECR_Type = 7", cnnSql)
        ' The new text written to ECR_Alpha; its VarChar size follows the assigned value.
        cmdTouchTextsUpdate.Parameters.Add("@value", SqlDbType.VarChar)
        ' Matched against Touch_Texts.SubItemNumber. Because of the join, every Touch_Texts row
        ' for this number whose till meets the ECR_Type filter is updated, so one call can change
        ' several rows.
        cmdTouchTextsUpdate.Parameters.Add("@Number", SqlDbType.Int)

    End Sub

#End Region


#Region "Exchanges"
    ''' <summary>
    ''' Positional insert of a Touch_Exchange row: currency, rate, minimum denomination and the
    ''' allow-change flag.
    ''' </summary>
    Dim cmdTouchExchangeInsert As SqlCommand
    ''' <summary>
    ''' Updates rate, minimum denomination and allow-change for the row whose Currency matches; the
    ''' currency key itself is never rewritten.
    ''' </summary>
    Dim cmdTouchExchangeUpdate As SqlCommand
    ''' <summary>
    ''' Returns Currency for one currency key; a returned row shows that the currency is already
    ''' stored.
    ''' </summary>
    Dim cmdTouchExchangeFind As SqlCommand

    ''' <summary>
    ''' Creates the exchange commands on cnnSql; the same ordering rule as the reason commands
    ''' applies.
    ''' </summary>
    Private Sub Init_Exchange_Commands()
        ' No column list is given, so the four values must match the column order of
        ' Touch_Exchange.
        cmdTouchExchangeInsert = New SqlCommand("INSERT INTO [Touch_Exchange] Values(@Currency,@Rate,@MinDenom,@allowChg)", cnnSql)
        cmdTouchExchangeInsert.Parameters.Add("@Currency", SqlDbType.VarChar)
        ' Decimal parameters with no precision or scale get them from the value assigned at
        ' execution.
        cmdTouchExchangeInsert.Parameters.Add("@Rate", SqlDbType.Decimal)
        cmdTouchExchangeInsert.Parameters.Add("@minDenom", SqlDbType.Decimal)
        ' A Bit parameter, so the caller's Boolean or 0/1 value is stored as the allow-change
        ' flag.
        cmdTouchExchangeInsert.Parameters.Add("@AllowChg", SqlDbType.Bit)

        ' Currency is the key here, so an update never moves a rate to a different currency.
        cmdTouchExchangeUpdate = New SqlCommand("UPDATE [Touch_Exchange] Set [Rate]=@Rate, [MiNDenom]=@MinDenom, [AllowChg]=@AllowChg WHERE [Currency]=@Currency", cnnSql)

        cmdTouchExchangeUpdate.Parameters.Add("@Currency", SqlDbType.VarChar)
        cmdTouchExchangeUpdate.Parameters.Add("@Rate", SqlDbType.Decimal)
        cmdTouchExchangeUpdate.Parameters.Add("@minDenom", SqlDbType.Decimal)
        cmdTouchExchangeUpdate.Parameters.Add("@AllowChg", SqlDbType.Bit)

        ' Find command
        cmdTouchExchangeFind = New SqlCommand("SELECT Currency FROM TOUCH_Exchange WHERE Currency=@Currency", cnnSql)
        cmdTouchExchangeFind.Parameters.Add("@Currency", SqlDbType.VarChar)

    End Sub

#End Region

#Region "Commissions"
    ''' <summary>
    ''' Inserts a commission name together with its EXP_Code.
    ''' </summary>
    Dim cmdTouchCommNameInsert As SqlCommand
    ''' <summary>
    ''' Changes only EXP_Code for a matching Comm_Name; the name is the key.
    ''' </summary>
    Dim cmdTouchCommNameUpdate As SqlCommand
    ''' <summary>
    ''' Returns Comm_Name when that name already exists.
    ''' </summary>
    Dim cmdTouchCommNameFind As SqlCommand


    ''' <summary>
    ''' Inserts a commission rate band: line number, from amount, to amount and rate.
    ''' </summary>
    Dim cmdTouchCommRateInsert As SqlCommand
    ''' <summary>
    ''' Rewrites a band's amounts and rate, keyed by LineNumber.
    ''' </summary>
    Dim cmdTouchCommRateUpdate As SqlCommand
    ''' <summary>
    ''' Returns LineNumber when that band row exists.
    ''' </summary>
    Dim cmdTouchCommRateFind As SqlCommand

    ''' <summary>
    ''' Creates both commission command sets. Names are keyed by Comm_Name and rates by LineNumber,
    ''' and no command here links the two tables.
    ''' </summary>
    Private Sub Init_Commission_Commands()

        ' Names commands
        cmdTouchCommNameInsert = New SqlCommand("INSERT INTO [Touch_CommName] Values(@Comm_Name,@EXP_Code)", cnnSql)
        cmdTouchCommNameInsert.Parameters.Add("@Comm_Name", SqlDbType.VarChar)
        cmdTouchCommNameInsert.Parameters.Add("@EXP_Code", SqlDbType.VarChar)

        cmdTouchCommNameUpdate = New SqlCommand("UPDATE [Touch_CommName] Set [EXP_Code]=@EXP_Code WHERE [Comm_Name]=@Comm_Name", cnnSql)
        cmdTouchCommNameUpdate.Parameters.Add("@Comm_Name", SqlDbType.VarChar)
        cmdTouchCommNameUpdate.Parameters.Add("@EXP_Code", SqlDbType.VarChar)

        ' Find command
        cmdTouchCommNameFind = New SqlCommand("SELECT Comm_Name FROM TOUCH_CommName WHERE Comm_Name=@Comm_Name", cnnSql)
        cmdTouchCommNameFind.Parameters.Add("@Comm_Name", SqlDbType.VarChar)

        ' Rates commands
        cmdTouchCommRateInsert = New SqlCommand("INSERT INTO [Touch_CommRate] Values(@LineNumber,@From_Amt,@To_Amt,@Rate)", cnnSql)
        ' The band row's key; the find and update commands match on this same value.
        cmdTouchCommRateInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchCommRateInsert.Parameters.Add("@From_Amt", SqlDbType.Decimal)
        cmdTouchCommRateInsert.Parameters.Add("@To_Amt", SqlDbType.Decimal)
        cmdTouchCommRateInsert.Parameters.Add("@Rate", SqlDbType.Decimal)

        cmdTouchCommRateUpdate = New SqlCommand("UPDATE [Touch_CommRate] Set [From_Amt]=@From_Amt, [To_Amt]=@To_Amt, [Rate]=@Rate WHERE [LineNumber]=@LineNumber", cnnSql)
        cmdTouchCommRateUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchCommRateUpdate.Parameters.Add("@From_Amt", SqlDbType.Decimal)
        cmdTouchCommRateUpdate.Parameters.Add("@To_Amt", SqlDbType.Decimal)
        cmdTouchCommRateUpdate.Parameters.Add("@Rate", SqlDbType.Decimal)

        ' Only the key is selected, enough to decide between calling the insert or the update
        ' command.
        cmdTouchCommRateFind = New SqlCommand("SELECT LineNumber FROM TOUCH_CommRate WHERE LineNumber=@LineNumber", cnnSql)
        cmdTouchCommRateFind.Parameters.Add("@LineNumber", SqlDbType.Int)

    End Sub

#End Region

#Region "Loyalty Points"
    ''' <summary>
    ''' Positional insert of a full loyalty-point profile row with 29 values.
    ''' </summary>
    Dim cmdTouchLoyaltyInsert As SqlCommand
    ''' <summary>
    ''' Updates every profile column except CUNIQUEID, the key it matches on.
    ''' </summary>
    Dim cmdTouchLoyaltyUpdate As SqlCommand
    ''' <summary>
    ''' Returns CUNIQUEID when a profile with that id already exists.
    ''' </summary>
    Dim cmdTouchLoyaltyFind As SqlCommand


    ''' <summary>
    ''' Creates the loyalty-profile commands on cnnSql. Each day has a Bit enable flag and a pair of
    ''' VarChar start and end times.
    ''' </summary>
    Private Sub Init_Loyalty_Commands()

        ' The VALUES order (id, name, seven day flags, fourteen start/end times, groups,
        ' multiplier, stop flag, priority, minimum sale, group/department text) has to match the
        ' table's column order exactly, because no column list is given.
        cmdTouchLoyaltyInsert = New SqlCommand("INSERT INTO [Touch_LoyaltyPointProfiles] Values(@CUNIQUEID,@CNAME,@LMONDAY,@LTUESDAY,@LWEDNESDAY,@LTHURSDAY,@LFRIDAY,@LSATURDAY,@LSUNDAY,@CMostime,@CMoendtime,@CTustime,@CTuendtime,@CWestime,@CWeendtime,@CThstime,@CThendtime,@CFrstime,@CFrendtime,@CSastime,@CSaendtime,@CSustime,@CSuendtime,@MGroups,@NMultiply,@LOnstop,@NPriority,@NMinsalet,@MGrpDept)", cnnSql)

        cmdTouchLoyaltyInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CNAME", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@LMONDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LTUESDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LWEDNESDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LTHURSDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LFRIDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LSATURDAY", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@LSUNDAY", SqlDbType.Bit)
        ' Start and end times are passed as text, so no time parsing or checking happens in this
        ' command.
        cmdTouchLoyaltyInsert.Parameters.Add("@CMostime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CMoendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CTustime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CTuendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CWestime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CWeendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CThstime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CThendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CFrstime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CFrendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CSastime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CSaendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CSustime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@CSuendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@MGroups", SqlDbType.VarChar)
        cmdTouchLoyaltyInsert.Parameters.Add("@NMUltiply", SqlDbType.Int)
        cmdTouchLoyaltyInsert.Parameters.Add("@Lonstop", SqlDbType.Bit)
        cmdTouchLoyaltyInsert.Parameters.Add("@NPriority", SqlDbType.Int)
        ' A Decimal whose precision and scale come from the assigned value, as with the other
        ' Decimal parameters.
        cmdTouchLoyaltyInsert.Parameters.Add("@NMinsalet", SqlDbType.Decimal)
        cmdTouchLoyaltyInsert.Parameters.Add("@MGrpDept", SqlDbType.VarChar)

        ' Sets 28 columns and keys on CUNIQUEID. A profile that does not exist is left unchanged
        ' rather than created.
        cmdTouchLoyaltyUpdate = New SqlCommand("Update [Touch_LoyaltyPointProfiles] SET [CNAME]=@CNAME,[LMONDAY]=@LMONDAY,[LTUESDAY]=@LTUESDAY,[LWEDNESDAY]=@LWEDNESDAY,[LTHURSDAY]=@LTHURSDAY,[LFRIDAY]=@LFRIDAY,[LSATURDAY]=@LSATURDAY,[LSUNDAY]=@LSUNDAY,[CMostime]=@CMostime,[CMoendtime]=@CMoendtime,[CTustime]=@CTustime,[CTuendtime]=@CTuendtime,[CWestime]=@CWestime,[CWeendtime]=@CWeendtime,[CThstime]=@CThstime,[Cthendtime]=@CThendtime,[CFrstime]=@CFrstime,[CFrendtime]=@CFrendtime,[CSastime]=@CSastime,[CSaendtime]=@CSaendtime,[CSustime]=@CSustime,[CSuendtime]=@CSuendtime,[MGROUPS]=@MGroups,[NMULTIPLY]=@NMultiply,[LONSTOP]=@LOnstop,[NPRIORITY]=@NPriority,[NMINSALET]=@NMinsalet,[MGRPDEPT]=@MGrpDept WHERE [CUNIQUEID]=@CUNIQUEID", cnnSql)

        cmdTouchLoyaltyUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CNAME", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LMONDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LTUESDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LWEDNESDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LTHURSDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LFRIDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LSATURDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@LSUNDAY", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CMostime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CMoendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CTustime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CTuendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CWestime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CWeendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CThstime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CThendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CFrstime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CFrendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CSastime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CSaendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CSustime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@CSuendtime", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@MGroups", SqlDbType.VarChar)
        cmdTouchLoyaltyUpdate.Parameters.Add("@NMUltiply", SqlDbType.Int)
        cmdTouchLoyaltyUpdate.Parameters.Add("@Lonstop", SqlDbType.Bit)
        cmdTouchLoyaltyUpdate.Parameters.Add("@NPriority", SqlDbType.Int)
        cmdTouchLoyaltyUpdate.Parameters.Add("@NMinsalet", SqlDbType.Decimal)
        cmdTouchLoyaltyUpdate.Parameters.Add("@MGrpDept", SqlDbType.VarChar)

        ' Only the key is selected, so a returned row just confirms that the profile exists.
        cmdTouchLoyaltyFind = New SqlCommand("SELECT CUNIQUEID FROM TOUCH_LoyaltyPointProfiles WHERE CUNIQUEID=@CUNIQUEID", cnnSql)
        cmdTouchLoyaltyFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)

    End Sub

#End Region

#Region "CustDisp"
    ''' <summary>
    ''' Inserts one customer-display message line: its line number and text.
    ''' </summary>
    Dim cmdTouchCustDispInsert As SqlCommand
    ''' <summary>
    ''' Replaces the Message of the line with the matching LineNumber.
    ''' </summary>
    Dim cmdTouchCustDispUpdate As SqlCommand
    ''' <summary>
    ''' Returns LineNumber when that display line exists.
    ''' </summary>
    Dim cmdTouchCustDispFind As SqlCommand

    ''' <summary>
    ''' Creates the customer-display commands on cnnSql, following the same insert, update and find
    ''' pattern keyed by LineNumber.
    ''' </summary>
    Private Sub Init_CustDisp_Commands()

        ' The two positional values must line up with Touch_CustDisp's column order.
        cmdTouchCustDispInsert = New SqlCommand("INSERT INTO [Touch_CustDisp] Values(@LineNumber,@Message)", cnnSql)
        cmdTouchCustDispInsert.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchCustDispInsert.Parameters.Add("@Message", SqlDbType.VarChar)

        cmdTouchCustDispUpdate = New SqlCommand("UPDATE [Touch_CustDisp] Set [Message]=@Message WHERE [LineNumber]=@LineNumber", cnnSql)
        cmdTouchCustDispUpdate.Parameters.Add("@LineNumber", SqlDbType.Int)
        cmdTouchCustDispUpdate.Parameters.Add("@Message", SqlDbType.VarChar)

        ' Run before choosing between the insert and the update command for a line number.
        cmdTouchCustDispFind = New SqlCommand("SELECT LineNumber FROM TOUCH_custdisp WHERE LineNumber=@LineNumber", cnnSql)
        cmdTouchCustDispFind.Parameters.Add("@LineNumber", SqlDbType.Int)

    End Sub
#End Region

End Module

' Builds the parameterised SqlCommand objects that write groups, departments, suppliers and
' questions into two families of tables. The Prog_* tables are looked up by ID_CODE, and the
' Touch_* tables by Cuniqueid or by id. Each Init_* subroutine creates its commands once, binds
' them to the cnnSql connection object that exists at that moment, and declares parameters without
' values, so each caller sets the values before every execution. Find commands return a row's GUID
' Idx, which is the same key the update commands match in their WHERE clauses. The commands are
' module-level fields, reused for every record instead of being rebuilt.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Module SQL

    ''' <summary>
    ''' Group commands. The Beltarix ones target Prog_Group and the Touch ones target Touch_Group,
    ''' and both tables are keyed by a GroupIdx GUID. cmdTouchGroupFind matches on Cuniqueid, while
    ''' cmdTouchGroupFind85 matches on the id column.
    ''' </summary>
    Private cmdBeltarixGroupInsert As SqlCommand
    Private cmdBeltarixGroupUpdate As SqlCommand
    Private cmdBeltarixGroupFind As SqlCommand
    Private cmdTouchGroupInsert As SqlCommand
    Private cmdTouchGroupUpdate As SqlCommand
    Private cmdTouchGroupFind As SqlCommand
    Private cmdTouchGroupFind85 As SqlCommand

    ''' <summary>
    ''' Department commands. Besides the Cuniqueid and ID_CODE lookups, there are id-column lookups,
    ''' and a group lookup that turns a Touch group ID into a GroupIdx.
    ''' </summary>
    Private cmdBeltarixDepartmentInsert As SqlCommand
    Private cmdBeltarixDepartmentUpdate As SqlCommand
    Private cmdBeltarixDepartmentFind As SqlCommand
    Private cmdBeltarixDepartmentFindId As SqlCommand
    Private cmdTouchDepartmentInsert As SqlCommand
    Private cmdTouchDepartmentUpdate As SqlCommand
    Private cmdTouchDepartmentFind As SqlCommand
    Private cmdTouchDepartmentIdFind As SqlCommand
    Private cmdTouchDepartmentFind85 As SqlCommand
    Private cmdTouchDepartmentGroupFind As SqlCommand

    Private cmdBeltarixSupplierInsert As SqlCommand
    Private cmdBeltarixSupplierUpdate As SqlCommand
    Private cmdBeltarixSupplierFind As SqlCommand
    Private cmdBeltarixSupplierFindID As SqlCommand
    Private cmdTouchSupplierInsert As SqlCommand
    Private cmdTouchSupplierUpdate As SqlCommand
    Private cmdTouchSupplierFind As SqlCommand
    Private cmdTouchSupplierFind85 As SqlCommand

    ''' <summary>
    ''' Each command keeps a reference to the connection cnnSql holds when this runs. If cnnSql is
    ''' later set to a new connection object, these commands stay on the old one until this sub is
    ''' called again.
    ''' </summary>
    Private Sub Init_Group_Commands()
        '-- Insert BELTARIX Group SQL command
        cmdBeltarixGroupInsert = New SqlCommand("INSERT INTO [Prog_Group] Values(@GroupIdx,@IdCode,@Desc,'','','','','','',0)", cnnSql)
        ' The INSERT names no columns, so its placeholders must follow the physical column order
        ' of Prog_Group: GroupIdx, id code, description, six empty strings and a trailing 0.
        ' Adding or reordering a column in that table breaks this statement.
        cmdBeltarixGroupInsert.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)
        ' SqlClient binds parameters by name, so the order of these Add calls does not have to
        ' match the placeholder order. No Size is set, so the length sent for each VarChar comes
        ' from the value assigned at execution.
        cmdBeltarixGroupInsert.Parameters.Add("@IdCode", SqlDbType.VarChar)
        cmdBeltarixGroupInsert.Parameters.Add("@Desc", SqlDbType.VarChar)

        '-- Update BELTARIX Group SQL command
        cmdBeltarixGroupUpdate = New SqlCommand("UPDATE [Prog_Group] Set Description=@Desc WHERE GroupIdx=@GroupIdx", cnnSql)
        ' Only Description is changed, so the id code and the trailing columns keep their inserted
        ' values. A GroupIdx that matches no row updates nothing and raises no error.
        cmdBeltarixGroupUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixGroupUpdate.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)

        '-- Find BELTARIX Group SQL command
        cmdBeltarixGroupFind = New SqlCommand("SELECT GroupIdx FROM PROG_Group WHERE ID_CODE=@IdCode", cnnSql)
        ' The query returns the GroupIdx column of rows whose ID_CODE equals the value. An empty
        ' result means no Prog_Group row carries that code yet.
        cmdBeltarixGroupFind.Parameters.Add("@IdCode", SqlDbType.VarChar)

        '-- Insert TOUCH Group SQL command
        cmdTouchGroupInsert = New SqlCommand("INSERT INTO [Touch_Group] Values(@GroupIdx,@ID,@ExpCode,@Lnosostk,@Lnorefund,@Ldefault,@Cuniqueid,@Dtlastedit)", cnnSql)
        ' Eight positional values in Touch_Group column order, with GroupIdx first and Dtlastedit
        ' last. The Cuniqueid stored here is the key that cmdTouchGroupFind later matches on.
        cmdTouchGroupInsert.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)
        cmdTouchGroupInsert.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchGroupInsert.Parameters.Add("@EXPCode", SqlDbType.VarChar)
        ' The three Bit parameters take Boolean values: True is sent as 1 and False as 0.
        cmdTouchGroupInsert.Parameters.Add("@Lnosostk", SqlDbType.Bit)
        cmdTouchGroupInsert.Parameters.Add("@Lnorefund", SqlDbType.Bit)
        cmdTouchGroupInsert.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchGroupInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        ' SQL Server's datetime type has a lower bound far above the Visual Basic Date minimum, so
        ' an unset Date value assigned here fails when the command executes.
        cmdTouchGroupInsert.Parameters.Add("@Dtlastedit", SqlDbType.DateTime)

        '-- Update TOUCH Group SQL command
        cmdTouchGroupUpdate = New SqlCommand("UPDATE [Touch_Group] Set [ID]=@ID, [Exp_Code]=@ExpCode, [Lnosostk]=@Lnosostk, [Lnorefund]=@Lnorefund, [Ldefault]=@Ldefault,[Dtlastedit]=@Dtlastedit WHERE [GroupIdx]=@GroupIdx", cnnSql)
        ' Every Touch_Group field except Cuniqueid is rewritten, so a group keeps the Cuniqueid it
        ' was inserted with while its ID, Exp_Code, flags and edit time change.
        cmdTouchGroupUpdate.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchGroupUpdate.Parameters.Add("@EXPCode", SqlDbType.VarChar)
        cmdTouchGroupUpdate.Parameters.Add("@Lnosostk", SqlDbType.Bit)
        cmdTouchGroupUpdate.Parameters.Add("@Lnorefund", SqlDbType.Bit)
        cmdTouchGroupUpdate.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchGroupUpdate.Parameters.Add("@Dtlastedit", SqlDbType.DateTime)
        cmdTouchGroupUpdate.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)

        '-- Find TOUCH Group SQL command
        cmdTouchGroupFind = New SqlCommand("SELECT GroupIdx FROM TOUCH_Group WHERE Cuniqueid=@Cuniqueid", cnnSql)
        ' Cuniqueid is never changed by the update above, so this lookup still finds a group after
        ' its ID has been edited.
        cmdTouchGroupFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        cmdTouchGroupFind85 = New SqlCommand("SELECT GroupIdx FROM TOUCH_Group WHERE id=@id", cnnSql)
        ' The same table is looked up by its id column. cmdTouchDepartmentGroupFind in
        ' Init_Department_Commands runs the same query under the parameter name @ID, and after a
        ' change of ID only the new value matches.
        cmdTouchGroupFind85.Parameters.Add("@id", SqlDbType.VarChar)
    End Sub

    ''' <summary>
    ''' Prog_Department rows refer to their group through GroupIdx. That is why this sub also builds
    ''' cmdTouchDepartmentGroupFind, which turns a group ID in Touch_Group into a GroupIdx.
    ''' </summary>
    Private Sub Init_Department_Commands()
        '-- Insert BELTARIX Department SQL command
        cmdBeltarixDepartmentInsert = New SqlCommand("INSERT INTO [Prog_Department] Values(@DepartmentIdx,@IdCode,@Desc,@GroupIdx,'','','','','','',0)", cnnSql)
        ' Positional insert: DepartmentIdx, id code, description, @GroupIdx in the fourth column,
        ' then six empty strings and a trailing 0. @GroupIdx is added here before @IdCode, which
        ' has no effect because binding is by name.
        cmdBeltarixDepartmentInsert.Parameters.Add("@DepartmentIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixDepartmentInsert.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixDepartmentInsert.Parameters.Add("@IdCode", SqlDbType.VarChar)
        cmdBeltarixDepartmentInsert.Parameters.Add("@Desc", SqlDbType.VarChar)

        '-- Update BELTARIX Department SQL command
        cmdBeltarixDepartmentUpdate = New SqlCommand("UPDATE [Prog_Department] Set Description=@Desc,GroupIdx=@GroupIdx WHERE DepartmentIdx=@DepartmentIdx", cnnSql)
        ' Unlike the group update, this command also rewrites GroupIdx, so moving a department to
        ' another group goes through it. The WHERE key is DepartmentIdx alone.
        cmdBeltarixDepartmentUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixDepartmentUpdate.Parameters.Add("@GroupIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixDepartmentUpdate.Parameters.Add("@DepartmentIdx", SqlDbType.UniqueIdentifier)

        '-- Find BELTARIX Department SQL command
        cmdBeltarixDepartmentFind = New SqlCommand("SELECT DepartmentIdx FROM PROG_DEPARTMENT WHERE ID_CODE=@IdCode", cnnSql)
        ' The query returns DepartmentIdx for rows whose ID_CODE equals @IdCode. An empty result
        ' means no Prog_Department row has that code.
        cmdBeltarixDepartmentFind.Parameters.Add("@IdCode", SqlDbType.VarChar)

        '-- Insert TOUCH Department SQL command
        cmdTouchDepartmentInsert = New SqlCommand("INSERT INTO [Touch_Department] Values(@DepartmentIdx,@ID, @Lalo, @Halo, @Maxdisc, @ExpCode, @Isagedept, @Imainstay, @Lwavesoft, @Nwsbcolour, @Nwsfcolour, @Nsequence,@Lwscosol, @Ctheme, @Nthbcolour, @Nthfcolour, @Nlabwaredp, @Nloyalty, @Ldefault, @Cuniqueid)", cnnSql)
        ' Twenty positional values in Touch_Department column order. The placeholder order, for
        ' example @Lwavesoft before @Nwsbcolour, differs from the Add order below, and only the
        ' placeholder order has to match the table.
        cmdTouchDepartmentInsert.Parameters.Add("@DepartmentIdx", SqlDbType.UniqueIdentifier)
        cmdTouchDepartmentInsert.Parameters.Add("@ID", SqlDbType.VarChar)
        ' Lalo, Halo and Maxdisc are Decimal parameters with no precision or scale set, so both
        ' are inferred from the Decimal value assigned before execution.
        cmdTouchDepartmentInsert.Parameters.Add("@Lalo", SqlDbType.Decimal)
        cmdTouchDepartmentInsert.Parameters.Add("@Halo", SqlDbType.Decimal)
        cmdTouchDepartmentInsert.Parameters.Add("@Maxdisc", SqlDbType.Decimal)
        cmdTouchDepartmentInsert.Parameters.Add("@EXPCode", SqlDbType.VarChar)
        cmdTouchDepartmentInsert.Parameters.Add("@Isagedept", SqlDbType.Int)
        cmdTouchDepartmentInsert.Parameters.Add("@Imainstay", SqlDbType.Int)
        ' The four colour parameters are BigInt, which corresponds to Long in Visual Basic.
        cmdTouchDepartmentInsert.Parameters.Add("@Nwsbcolour", SqlDbType.BigInt)
        cmdTouchDepartmentInsert.Parameters.Add("@Nwsfcolour", SqlDbType.BigInt)
        cmdTouchDepartmentInsert.Parameters.Add("@Nsequence", SqlDbType.Int)
        cmdTouchDepartmentInsert.Parameters.Add("@Lwscosol", SqlDbType.Bit)
        cmdTouchDepartmentInsert.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchDepartmentInsert.Parameters.Add("@Lwavesoft", SqlDbType.Bit)
        cmdTouchDepartmentInsert.Parameters.Add("@Nthbcolour", SqlDbType.BigInt)
        cmdTouchDepartmentInsert.Parameters.Add("@Nthfcolour", SqlDbType.BigInt)
        ' @Nlabwaredp is SmallInt, so its value must fit between -32768 and 32767, or execution
        ' fails.
        cmdTouchDepartmentInsert.Parameters.Add("@Nlabwaredp", SqlDbType.SmallInt)
        cmdTouchDepartmentInsert.Parameters.Add("@Nloyalty", SqlDbType.Int)
        cmdTouchDepartmentInsert.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchDepartmentInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        '--update TOUCH Department SQL command
        cmdTouchDepartmentUpdate = New SqlCommand("UPDATE [Touch_Department] Set [Lalo]=@Lalo, Halo=@Halo, MaxDisc=@Maxdisc, [Isagedept]=@Isagedept, [Imainstay]=@Imainstay, [Lwavesoft]=@Lwavesoft, [Nwsbcolour]=@Nwsbcolour, [Nwsfcolour]=@Nwsfcolour, [Nsequence]=@Nsequence,[Lwscosol]=@Lwscosol, [Nthbcolour]=@Nthbcolour, [Nthfcolour]=@Nthfcolour, [Nlabwaredp]=@Nlabwaredp, [Nloyalty]=@Nloyalty, [Ldefault]=@Ldefault, [ID]=@ID, [Exp_Code]=@ExpCode, [Ctheme]=@Ctheme, [CUNIQUEID]=@Cuniqueid WHERE [DepartmentIdx]=@DepartmentIdx", cnnSql)
        ' Every Touch_Department column is rewritten, including ID and CUNIQUEID, keyed only by
        ' DepartmentIdx. After an update that changes Cuniqueid, cmdTouchDepartmentFind finds the
        ' row only under the new value.
        cmdTouchDepartmentUpdate.Parameters.Add("@Lalo", SqlDbType.Decimal)
        cmdTouchDepartmentUpdate.Parameters.Add("@Halo", SqlDbType.Decimal)
        cmdTouchDepartmentUpdate.Parameters.Add("@Maxdisc", SqlDbType.Decimal)
        cmdTouchDepartmentUpdate.Parameters.Add("@Isagedept", SqlDbType.Int)
        cmdTouchDepartmentUpdate.Parameters.Add("@Imainstay", SqlDbType.Int)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nwsbcolour", SqlDbType.BigInt)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nwsfcolour", SqlDbType.BigInt)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nsequence", SqlDbType.Int)
        cmdTouchDepartmentUpdate.Parameters.Add("@Lwscosol", SqlDbType.Bit)
        cmdTouchDepartmentUpdate.Parameters.Add("@Lwavesoft", SqlDbType.Bit)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nthbcolour", SqlDbType.BigInt)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nthfcolour", SqlDbType.BigInt)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nlabwaredp", SqlDbType.SmallInt)
        cmdTouchDepartmentUpdate.Parameters.Add("@Nloyalty", SqlDbType.Int)
        cmdTouchDepartmentUpdate.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchDepartmentUpdate.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchDepartmentUpdate.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchDepartmentUpdate.Parameters.Add("@EXPCode", SqlDbType.VarChar)
        cmdTouchDepartmentUpdate.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchDepartmentUpdate.Parameters.Add("@DepartmentIdx", SqlDbType.UniqueIdentifier)

        '-- Find TOUCH Department SQL command
        cmdTouchDepartmentFind = New SqlCommand("SELECT DepartmentIdx FROM TOUCH_DEPARTMENT WHERE Cuniqueid=@Cuniqueid", cnnSql)
        ' The query returns DepartmentIdx for the row whose Cuniqueid matches, and an empty result
        ' when none does.
        cmdTouchDepartmentFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        '-- Find TOUCH Department by ID SQL command
        cmdTouchDepartmentIdFind = New SqlCommand("SELECT DepartmentIdx FROM TOUCH_DEPARTMENT WHERE id=@id", cnnSql)
        ' cmdTouchDepartmentIdFind and cmdTouchDepartmentFind85 run the same lookup on the id
        ' column with an @id parameter, so they return the same DepartmentIdx for the same value.
        cmdTouchDepartmentIdFind.Parameters.Add("@id", SqlDbType.VarChar)

        '-- Find TOUCH Department Group SQL command
        cmdTouchDepartmentGroupFind = New SqlCommand("SELECT GroupIdx FROM TOUCH_Group WHERE ID=@ID", cnnSql)
        ' The query resolves a group ID in Touch_Group to its GroupIdx. That is the kind of value
        ' the @GroupIdx parameter of the Prog_Department insert and update takes.
        cmdTouchDepartmentGroupFind.Parameters.Add("@ID", SqlDbType.VarChar)

        '-- Find TOUCH Department SQL command
        cmdTouchDepartmentFind85 = New SqlCommand("SELECT DepartmentIdx FROM TOUCH_Department WHERE id=@id", cnnSql)
        ' This lookup is keyed on the department's id column, not Cuniqueid, so it follows edits
        ' made through cmdTouchDepartmentUpdate to ID.
        cmdTouchDepartmentFind85.Parameters.Add("@id", SqlDbType.VarChar)

        '-- Find BELTARIX Department by ID SQL command
        cmdBeltarixDepartmentFindId = New SqlCommand("SELECT DepartmentIdx FROM Prog_Department WHERE id_code=@id", cnnSql)
        ' This matches Prog_Department.id_code, the same column cmdBeltarixDepartmentFind uses, only
        ' under the parameter name @id.
        cmdBeltarixDepartmentFindId.Parameters.Add("@id", SqlDbType.VarChar)
    End Sub

    ''' <summary>
    ''' Builds the eight supplier commands. The Prog_Supplier insert and update carry the address
    ''' and contact fields, while the Touch_Supplier rows carry contact, mailbox and comment.
    ''' </summary>
    Private Sub Init_Supplier_Commands()
        '-- Insert BELTARIX Supplier SQL command
        cmdBeltarixSupplierInsert = New SqlCommand("INSERT INTO [Prog_Supplier] Values(@SupplierIdx,@IdCode,@Desc,@Adr1,@Adr2,@Town,@County,@Postcode,@Country,@Telephone,@Fax,@Email,@Url,'','','','','',0)", cnnSql)
        ' Positional insert: SupplierIdx, id code, description, the ten address and contact fields
        ' from @Adr1 to @Url, then five empty strings and a trailing 0. This must stay in step
        ' with Prog_Supplier's column order.
        cmdBeltarixSupplierInsert.Parameters.Add("@SupplierIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixSupplierInsert.Parameters.Add("@IdCode", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Adr1", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Adr2", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Town", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@County", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Postcode", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Country", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Telephone", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Fax", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Email", SqlDbType.VarChar)
        cmdBeltarixSupplierInsert.Parameters.Add("@Url", SqlDbType.VarChar)

        '-- Update BELTARIX Supplier SQL command
        cmdBeltarixSupplierUpdate = New SqlCommand("UPDATE [Prog_Supplier] Set Description=@Desc, Address1=@Adr1, Address2=@Adr2, Town=@Town, County=@County, Postcode=@Postcode, Country=@Country, Telephone=@Telephone, Fax=@Fax, Email=@Email, URL=@Url WHERE SupplierIdx=@SupplierIdx", cnnSql)
        ' Description and the ten contact fields are rewritten, but ID_CODE is not, so
        ' cmdBeltarixSupplierFind keeps matching a supplier after it has been updated.
        cmdBeltarixSupplierUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Adr1", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Adr2", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Town", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@County", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Postcode", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Country", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Telephone", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Fax", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Email", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@Url", SqlDbType.VarChar)
        cmdBeltarixSupplierUpdate.Parameters.Add("@SupplierIdx", SqlDbType.UniqueIdentifier)

        '-- Find BELTARIX Supplier SQL command
        cmdBeltarixSupplierFind = New SqlCommand("SELECT SupplierIdx FROM PROG_Supplier WHERE ID_CODE=@IdCode", cnnSql)
        ' The query returns SupplierIdx for rows whose ID_CODE equals @IdCode. An empty result
        ' means the supplier is not in Prog_Supplier yet.
        cmdBeltarixSupplierFind.Parameters.Add("@IdCode", SqlDbType.VarChar)

        '-- Insert TOUCH Supplier SQL command
        cmdTouchSupplierInsert = New SqlCommand("INSERT INTO [Touch_Supplier] Values(@SupplierIdx,@ID,@Contact,@Cmailbox,@Comment,@Ldefault,@Cuniqueid)", cnnSql)
        ' Seven positional values for Touch_Supplier, with SupplierIdx first and Cuniqueid last.
        ' Ldefault is the only Bit field.
        cmdTouchSupplierInsert.Parameters.Add("@SupplierIdx", SqlDbType.UniqueIdentifier)
        cmdTouchSupplierInsert.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchSupplierInsert.Parameters.Add("@Contact", SqlDbType.VarChar)
        cmdTouchSupplierInsert.Parameters.Add("@Cmailbox", SqlDbType.VarChar)
        cmdTouchSupplierInsert.Parameters.Add("@Comment", SqlDbType.VarChar)
        cmdTouchSupplierInsert.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchSupplierInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        '-- Update TOUCH Supplier SQL command
        cmdTouchSupplierUpdate = New SqlCommand("UPDATE [Touch_Supplier] Set [ID]=@ID, [Contact]=@Contact, [Cmailbox]=@Cmailbox, [Comment]=@Comment, [Ldefault]=@Ldefault, [CUNIQUEID]=@Cuniqueid WHERE [SupplierIdx]=@SupplierIdx", cnnSql)
        ' ID and CUNIQUEID are both rewritten here, so after an update cmdTouchSupplierFind and
        ' cmdTouchSupplierFind85 find the row only under the new values.
        cmdTouchSupplierUpdate.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchSupplierUpdate.Parameters.Add("@Contact", SqlDbType.VarChar)
        cmdTouchSupplierUpdate.Parameters.Add("@Cmailbox", SqlDbType.VarChar)
        cmdTouchSupplierUpdate.Parameters.Add("@Comment", SqlDbType.VarChar)
        cmdTouchSupplierUpdate.Parameters.Add("@Ldefault", SqlDbType.Bit)
        cmdTouchSupplierUpdate.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchSupplierUpdate.Parameters.Add("@SupplierIdx", SqlDbType.UniqueIdentifier)

        '-- Find TOUCH Supplier SQL command
        cmdTouchSupplierFind = New SqlCommand("SELECT SupplierIdx FROM TOUCH_Supplier WHERE Cuniqueid=@Cuniqueid", cnnSql)
        ' The query matches on Cuniqueid and returns SupplierIdx, or an empty result when no
        ' supplier has that value.
        cmdTouchSupplierFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        '-- Find TOUCH Supplier SQL command
        cmdTouchSupplierFind85 = New SqlCommand("SELECT SupplierIdx FROM TOUCH_Supplier WHERE id=@id", cnnSql)
        ' This lookup uses the id column instead of Cuniqueid, mirroring cmdTouchGroupFind85 and
        ' cmdTouchDepartmentFind85.
        cmdTouchSupplierFind85.Parameters.Add("@id", SqlDbType.VarChar)

        '-- Find BELTARIX Supplier by ID SQL command
        cmdBeltarixSupplierFindID = New SqlCommand("SELECT SupplierIdx FROM Prog_Supplier WHERE id_code=@id", cnnSql)
        ' This matches the same id_code column as cmdBeltarixSupplierFind, under the parameter name
        ' @id.
        cmdBeltarixSupplierFindID.Parameters.Add("@id", SqlDbType.VarChar)
    End Sub

    ''' <summary>
    ''' Builds the Touch_Question and Touch_QuestionChoice commands, which have no Prog_*
    ''' counterparts. A question can be looked up by Cuniqueid or by QuestionNumber.
    ''' </summary>
    Private Sub Init_Question_Commands()
        '-- Insert TOUCH Question SQL command
        cmdTouchQuestionInsert = New SqlCommand("INSERT INTO [Touch_Question] Values(@QuestionIdx,@Number,@Title,@Question,@Freetext,@Type,@Min,@Max,@Unique,@Ldonotprnt,@Lsurvey,@Cuniqueid,@Nminage)", cnnSql)
        ' Thirteen positional values in Touch_Question column order, with @Cuniqueid twelfth and
        ' @Nminage last.
        cmdTouchQuestionInsert.Parameters.Add("@QuestionIdx", SqlDbType.UniqueIdentifier)
        cmdTouchQuestionInsert.Parameters.Add("@Number", SqlDbType.BigInt)
        cmdTouchQuestionInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchQuestionInsert.Parameters.Add("@Question", SqlDbType.VarChar)
        ' @Freetext and @Type are TinyInt, so they accept only 0 to 255. @Min, @Max and @Nminage
        ' are SmallInt.
        cmdTouchQuestionInsert.Parameters.Add("@Freetext", SqlDbType.TinyInt)
        cmdTouchQuestionInsert.Parameters.Add("@Type", SqlDbType.TinyInt)
        cmdTouchQuestionInsert.Parameters.Add("@Min", SqlDbType.SmallInt)
        cmdTouchQuestionInsert.Parameters.Add("@Max", SqlDbType.SmallInt)
        cmdTouchQuestionInsert.Parameters.Add("@Unique", SqlDbType.Bit)
        cmdTouchQuestionInsert.Parameters.Add("@Ldonotprnt", SqlDbType.Bit)
        cmdTouchQuestionInsert.Parameters.Add("@Lsurvey", SqlDbType.Bit)
        cmdTouchQuestionInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchQuestionInsert.Parameters.Add("@Nminage", SqlDbType.SmallInt)

        '-- Update TOUCH Question SQL command
        cmdTouchQuestionUpdate = New SqlCommand("UPDATE [Touch_Question] Set [QuestionNumber]=@Number, [Title]=@Title, [Question]=@Question, [Freetextentry]=@Freetext, [QuestionType]=@Type, [min]=@Min, [max]=@max, [Lunique]=@Unique, [Ldonotprnt]=@Ldonotprnt, [Lsurvey]=@Lsurvey, [nminage]=@nminage WHERE [QuestionIdx]=@QuestionIdx", cnnSql)
        ' Every column except Cuniqueid is rewritten. A change to QuestionNumber changes what
        ' cmdTouchQuestionFind85 matches, but cmdTouchQuestionFind still finds the row.
        cmdTouchQuestionUpdate.Parameters.Add("@Number", SqlDbType.BigInt)
        cmdTouchQuestionUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchQuestionUpdate.Parameters.Add("@Question", SqlDbType.VarChar)
        cmdTouchQuestionUpdate.Parameters.Add("@Freetext", SqlDbType.TinyInt)
        cmdTouchQuestionUpdate.Parameters.Add("@Type", SqlDbType.TinyInt)
        cmdTouchQuestionUpdate.Parameters.Add("@Min", SqlDbType.SmallInt)
        cmdTouchQuestionUpdate.Parameters.Add("@Max", SqlDbType.SmallInt)
        cmdTouchQuestionUpdate.Parameters.Add("@Unique", SqlDbType.Bit)
        cmdTouchQuestionUpdate.Parameters.Add("@Ldonotprnt", SqlDbType.Bit)
        cmdTouchQuestionUpdate.Parameters.Add("@Lsurvey", SqlDbType.Bit)
        cmdTouchQuestionUpdate.Parameters.Add("@Nminage", SqlDbType.SmallInt)
        cmdTouchQuestionUpdate.Parameters.Add("@QuestionIdx", SqlDbType.UniqueIdentifier)

        '-- Find TOUCH Question SQL command
        cmdTouchQuestionFind = New SqlCommand("SELECT QuestionIdx FROM TOUCH_Question WHERE Cuniqueid=@Cuniqueid", cnnSql)
        ' The query matches a question by Cuniqueid and returns its QuestionIdx, or an empty
        ' result when there is no such question.
        cmdTouchQuestionFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        ' This matches the QuestionNumber column with a BigInt value, as the shift lookup by number does.
        cmdTouchQuestionFind85 = New SqlCommand("SELECT QuestionIdx FROM TOUCH_Question WHERE QuestionNumber=@Number", cnnSql)
        cmdTouchQuestionFind85.Parameters.Add("@Number", SqlDbType.BigInt)

        '-- Insert TOUCH Question Choice SQL command
        cmdTouchQuestionChoiceInsert = New SqlCommand("INSERT INTO [Touch_QuestionChoice] (CUNIQUEID, CQUESTID, CCHOICE) Values(@CUNIQUEID,@CQUESTID,@CCHOICE)", cnnSql)
        ' This is the only insert here with an explicit column list, so it does not depend on
        ' Touch_QuestionChoice's column order. A choice row is identified by the pair CUNIQUEID
        ' and CQUESTID.
        cmdTouchQuestionChoiceInsert.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchQuestionChoiceInsert.Parameters.Add("@CQUESTID", SqlDbType.VarChar)
        cmdTouchQuestionChoiceInsert.Parameters.Add("@CCHOICE", SqlDbType.VarChar)

        '-- Update TOUCH Question Choice SQL command
        cmdTouchQuestionChoiceUpdate = New SqlCommand("UPDATE [Touch_QuestionChoice] Set [CCHOICE]=@CCHOICE WHERE [CUNIQUEID]=@CUNIQUEID AND [CQUESTID]=@CQUESTID", cnnSql)
        ' Only the choice text of the row matching both keys is changed. A pair with no row
        ' updates nothing.
        cmdTouchQuestionChoiceUpdate.Parameters.Add("@CCHOICE", SqlDbType.VarChar)
        cmdTouchQuestionChoiceUpdate.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchQuestionChoiceUpdate.Parameters.Add("@CQUESTID", SqlDbType.VarChar)

        '-- Find TOUCH Question Choice SQL command
        cmdTouchQuestionChoiceFind = New SqlCommand("SELECT CQUESTID FROM TOUCH_QuestionChoice WHERE [CUNIQUEID]=@CUNIQUEID AND [CQUESTID]=@CQUESTID", cnnSql)
        ' The query returns CQUESTID, which equals the value passed in whenever a row is found.
        ' Its result therefore only tells whether the pair already exists.
        cmdTouchQuestionChoiceFind.Parameters.Add("@CUNIQUEID", SqlDbType.VarChar)
        cmdTouchQuestionChoiceFind.Parameters.Add("@CQUESTID", SqlDbType.VarChar)
    End Sub
End Module

' Prepares and keeps parameterised SQL Server commands for importing touch-screen till data:
' screen titles, open prices, units and operators, plus mix-and-match rows and a Prog_Unit table.
' Each table gets three kinds of command. A Find selects the row key by an identifying column, an
' Update rewrites the row located by its key, and an Insert adds a full row positionally. The
' Init_* routines only create the commands and declare typed parameters with no values, so they
' must run before any command is used, and callers must fill each parameter's Value before
' executing. All commands are bound to cnnSql, which Open_Sql opens and which must be open when
' they execute.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' Filled by Open_Sql from Get_Database_Version after the connection opens, and left unset when
    ''' opening fails, so it has no value before a successful Open_Sql.
    ''' </summary>
    Public Database_Version As String

    ''' <summary>
    ''' Screen-title commands locate a row by the pair TillIdx plus page number rather than by a
    ''' single generated key.
    ''' </summary>
    Private cmdTouchScreenTitleInsert As SqlCommand
    Private cmdTouchScreenTitleUpdate As SqlCommand
    Private cmdTouchScreenTitleFind As SqlCommand

    ''' <summary>
    ''' Open-price commands locate rows by Cuniqueid or Prefix, but update by OpenPriceIdx, so a
    ''' lookup must run before an update to obtain the key.
    ''' </summary>
    Private cmdTouchOpenInsert As SqlCommand
    Private cmdTouchOpenUpdate As SqlCommand
    Private cmdTouchOpenFind As SqlCommand
    ''' <summary>
    ''' Alternative lookup that matches on Prefix instead of Cuniqueid, returning the same
    ''' OpenPriceIdx column.
    ''' </summary>
    Private cmdTouchOpenFind85 As SqlCommand

    ''' <summary>
    ''' Commands for the Prog_Unit table, which is looked up by ID_CODE and written with several
    ''' fixed literal columns.
    ''' </summary>
    Private cmdBeltarixUnitInsert As SqlCommand
    Private cmdBeltarixUnitUpdate As SqlCommand
    Private cmdBeltarixUnitFind As SqlCommand

    ''' <summary>
    ''' Touch_Unit commands mirror the open-price set: Find by Cuniqueid, Find85 by id, Update by
    ''' UnitIdx.
    ''' </summary>
    Private cmdTouchUnitInsert As SqlCommand
    Private cmdTouchUnitUpdate As SqlCommand
    Private cmdTouchUnitFind As SqlCommand
    ''' <summary>
    ''' Looks up by the id column instead of Cuniqueid, returning UnitIdx the same way as
    ''' cmdTouchUnitFind.
    ''' </summary>
    Private cmdTouchUnitFind85 As SqlCommand

    ''' <summary>
    ''' Operator commands are scoped per till: both lookup and update include TillIdx, so the same
    ''' operator id can exist on several tills.
    ''' </summary>
    Private cmdTouchOperatorInsert As SqlCommand
    Private cmdTouchOperatorUpdate As SqlCommand
    Private cmdTouchOperatorFind As SqlCommand


    ''' <summary>
    ''' Mix-and-match commands are scoped per till and look up by cuniqueid within that till.
    ''' </summary>
    Private cmdTouchMixMatchInsert As SqlCommand
    Private cmdTouchMixMatchUpdate As SqlCommand
    Private cmdTouchMixMatchFind As SqlCommand

    ''' <summary>
    ''' Builds the three screen-title commands against cnnSql. Only the command objects and
    ''' parameter types are created here; nothing is sent to the server until a caller sets values
    ''' and executes.
    ''' </summary>
    Private Sub Init_ScreenTitle_Commands()
        ' This INSERT has no column list, so its values fill the table's columns in their physical
        ' order. Adding, dropping or reordering a column in Touch_ScreenTitles breaks or misplaces
        ' the insert. Every insert in this module without a column list follows the same rule.
        cmdTouchScreenTitleInsert = New SqlCommand("INSERT INTO [Touch_ScreenTitles] Values(@TillIdx,@PageNo,@Title,@NNobuttons,@Lactive)", cnnSql)
        ' Parameters bind by name, not by position in this collection, so the order of these Add
        ' calls does not need to follow the VALUES list.
        cmdTouchScreenTitleInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchScreenTitleInsert.Parameters.Add("@Pageno", SqlDbType.Int)
        cmdTouchScreenTitleInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchScreenTitleInsert.Parameters.Add("@Nnobuttons", SqlDbType.Int)
        cmdTouchScreenTitleInsert.Parameters.Add("@Lactive", SqlDbType.Bit)

        ' Only Title, Nnobuttons and Lactive change; TillIdx and pageno identify the row and are
        ' never altered by this update.
        cmdTouchScreenTitleUpdate = New SqlCommand("UPDATE [Touch_ScreenTitles] Set [Title]=@Title,[Nnobuttons]=@NNobuttons,[Lactive]=@Lactive WHERE [TillIdx]=@TillIdx AND pageno=@pageno", cnnSql)
        cmdTouchScreenTitleUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchScreenTitleUpdate.Parameters.Add("@Nnobuttons", SqlDbType.Int)
        cmdTouchScreenTitleUpdate.Parameters.Add("@Lactive", SqlDbType.Bit)
        cmdTouchScreenTitleUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchScreenTitleUpdate.Parameters.Add("@Pageno", SqlDbType.Int)

        ' Returns just TillIdx, which the caller already supplied, so the result is only useful
        ' for telling whether the TillIdx and page pair exists.
        cmdTouchScreenTitleFind = New SqlCommand("SELECT TillIdx FROM TOUCH_ScreenTitles WHERE TillIdx=@TillIdx AND pageno=@pageno", cnnSql)
        cmdTouchScreenTitleFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchScreenTitleFind.Parameters.Add("@Pageno", SqlDbType.Int)
    End Sub

    ''' <summary>
    ''' Builds the open-price commands. The insert writes four positional values and the update
    ''' rewrites only Prefix and pri_len, leaving Cuniqueid as first inserted.
    ''' </summary>
    Private Sub Init_Open_Commands()

        ' @prilen feeds the column that the update below calls pri_len; with no column list, the
        ' match relies on its fourth position in Touch_OpenPrice.
        cmdTouchOpenInsert = New SqlCommand("INSERT INTO [Touch_OpenPrice] Values(@OpenPriceIdx,@Cuniqueid,@Prefix,@prilen)", cnnSql)
        cmdTouchOpenInsert.Parameters.Add("@OpenPriceIdx", SqlDbType.UniqueIdentifier)
        cmdTouchOpenInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchOpenInsert.Parameters.Add("@Prefix", SqlDbType.VarChar)
        cmdTouchOpenInsert.Parameters.Add("@prilen", SqlDbType.Int)

        ' Keyed by OpenPriceIdx alone, unlike the till-scoped tables, so an open-price row is
        ' shared and not tied to a TillIdx.
        cmdTouchOpenUpdate = New SqlCommand("UPDATE [Touch_OpenPrice] Set [Prefix]=@Prefix, [pri_len]=@prilen WHERE [OpenPriceIdx]=@OpenPriceIdx", cnnSql)
        cmdTouchOpenUpdate.Parameters.Add("@Prefix", SqlDbType.VarChar)
        cmdTouchOpenUpdate.Parameters.Add("@prilen", SqlDbType.Int)
        cmdTouchOpenUpdate.Parameters.Add("@OpenPriceIdx", SqlDbType.UniqueIdentifier)


        ' VarChar parameters here and elsewhere have no declared Size, so SqlClient sizes each one
        ' from the string value assigned at execution time.
        cmdTouchOpenFind = New SqlCommand("SELECT OpenPriceIdx FROM TOUCH_OpenPrice WHERE Cuniqueid=@Cuniqueid", cnnSql)
        cmdTouchOpenFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        ' Matching on Prefix can return several rows if prefixes repeat; a caller reading a single
        ' value only sees the first row returned.
        cmdTouchOpenFind85 = New SqlCommand("SELECT OpenPriceIdx FROM TOUCH_OpenPrice WHERE Prefix=@Prefix", cnnSql)
        cmdTouchOpenFind85.Parameters.Add("@Prefix", SqlDbType.VarChar)
    End Sub


    ''' <summary>
    ''' Builds the operator commands. The insert carries 31 positional values; the update rewrites
    ''' most settings but leaves ID, nsaleitems, nsaletotal and nsaleslines as stored.
    ''' </summary>
    Private Sub Init_Operator_Commands()
        ' Thirty-one values with no column list, so Touch_Operator must present exactly these
        ' columns in this order for the insert to succeed.
        cmdTouchOperatorInsert = New SqlCommand("INSERT INTO [Touch_Operator] Values(@TillIdx,@OperatorIdx,@ID,@Password,@Hotcode,@Active,@report,@Backoffice,@Training,@signon,@Cash_drw,@lschanges,@msmallowed,@ndefscreen,@mterminals,@ctitle,@cqual,@luncexport,@nsaleitems,@nsaletotal,@nterminal,@cwsempid,@cwsgrpid,@mpicture,@lcashier,@ltrainee,@ldisable,@cgroup,@cfollowon,@nsaleslines,@lwavesoft)", cnnSql)
        cmdTouchOperatorInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchOperatorInsert.Parameters.Add("@OperatorIdx", SqlDbType.UniqueIdentifier)
        cmdTouchOperatorInsert.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@Password", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@Hotcode", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@Active", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@report", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@Backoffice", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@Training", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@signon", SqlDbType.VarChar)
        ' TinyInt accepts 0 to 255; a value outside that range fails when the command executes,
        ' not when it is assigned.
        cmdTouchOperatorInsert.Parameters.Add("@Cash_drw", SqlDbType.TinyInt)
        cmdTouchOperatorInsert.Parameters.Add("@lschanges", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@msmallowed", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@ndefscreen", SqlDbType.SmallInt)
        cmdTouchOperatorInsert.Parameters.Add("@mterminals", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@ctitle", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@cqual", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@luncexport", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@nsaleitems", SqlDbType.Int)
        ' Decimal with no Precision or Scale set, so SqlClient derives them from the value
        ' supplied, and the column's own scale decides final rounding.
        cmdTouchOperatorInsert.Parameters.Add("@nsaletotal", SqlDbType.Decimal)
        cmdTouchOperatorInsert.Parameters.Add("@nterminal", SqlDbType.Int)
        cmdTouchOperatorInsert.Parameters.Add("@cwsempid", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@cwsgrpid", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@mpicture", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@lcashier", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@ltrainee", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@ldisable", SqlDbType.Bit)
        cmdTouchOperatorInsert.Parameters.Add("@cgroup", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@cfollowon", SqlDbType.VarChar)
        cmdTouchOperatorInsert.Parameters.Add("@nsaleslines", SqlDbType.Int)
        cmdTouchOperatorInsert.Parameters.Add("@lwavesoft", SqlDbType.Bit)
        ' Omits ID, which cmdTouchOperatorFind matches on, and the nsaleitems, nsaletotal and
        ' nsaleslines columns, so repeating an import never resets those values on an existing
        ' operator.
        cmdTouchOperatorUpdate = New SqlCommand("UPDATE [Touch_Operator] Set [Password]=@Password, [Hotcode]=@Hotcode,[Active]=@Active,[report]=@report,[backoffice]=@Backoffice,[training]=@Training,[signon]=@signon,[cash_drw]=@Cash_drw,[lschanges]=@lschanges,[msmallowed]=@msmallowed,[ndefscreen]=@ndefscreen,[mterminals]=@mterminals,[ctitle]=@ctitle,[cqual]=@cqual,[luncexport]=@luncexport,[nterminal]=@nterminal,[cwsempid]=@cwsempid,[cwsgrpid]=@cwsgrpid,[mpicture]=@mpicture,[lcashier]=@lcashier,[ltrainee]=@ltrainee,[ldisable]=@ldisable,[cgroup]=@cgroup,[cfollowon]=@cfollowon,[lwavesoft]=@lwavesoft WHERE [TillIdx]=@tillIdx AND [OperatorIdx]=@OperatorIdx", cnnSql)
        cmdTouchOperatorUpdate.Parameters.Add("@Password", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@Hotcode", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@Active", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@report", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@Backoffice", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@Training", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@signon", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@Cash_drw", SqlDbType.TinyInt)
        cmdTouchOperatorUpdate.Parameters.Add("@lschanges", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@msmallowed", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@ndefscreen", SqlDbType.SmallInt)
        cmdTouchOperatorUpdate.Parameters.Add("@mterminals", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@ctitle", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@cqual", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@luncexport", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@nterminal", SqlDbType.Int)
        cmdTouchOperatorUpdate.Parameters.Add("@cwsempid", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@cwsgrpid", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@mpicture", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@lcashier", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@ltrainee", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@ldisable", SqlDbType.Bit)
        cmdTouchOperatorUpdate.Parameters.Add("@cgroup", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@cfollowon", SqlDbType.VarChar)
        cmdTouchOperatorUpdate.Parameters.Add("@lwavesoft", SqlDbType.Bit)
        ' The two key parameters come last here, but because binding is by name they could appear
        ' anywhere in the collection.
        cmdTouchOperatorUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchOperatorUpdate.Parameters.Add("@OperatorIdx", SqlDbType.UniqueIdentifier)
        ' Looks up by TillIdx plus id and returns OperatorIdx, the key the update needs alongside
        ' TillIdx.
        cmdTouchOperatorFind = New SqlCommand("SELECT OperatorIdx FROM TOUCH_Operator WHERE [TillIdx]=@TillIdx AND id=@id", cnnSql)
        cmdTouchOperatorFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchOperatorFind.Parameters.Add("@id", SqlDbType.VarChar)

    End Sub
    ''' <summary>
    ''' Builds the mix-and-match commands, keyed per till by MixMatchIdx and looked up per till by
    ''' cuniqueid.
    ''' </summary>
    Private Sub Init_MixMatch_Commands()
        ' Thirty-eight positional values, covering five group, quantity and unique-flag slots,
        ' seven weekday flags and a priority.
        cmdTouchMixMatchInsert = New SqlCommand("INSERT INTO [Touch_MixMatch] Values(@TillIdx,@MixMatchIdx,@cuniqueid,@ntype,@cdesc,@nfixedam,@namoff,@namdisc,@lfree,@nunique,@dstartdate,@denddate,@cstarttime,@cendtime,@lonstop,@mgroup1,@mgroup2,@mgroup3,@mgroup4,@mgroup5,@nqty1,@nqty2,@nqty3,@nqty4,@nqty5,@lunique1,@lunique2,@lunique3,@lunique4,@lunique5,@lmonday,@ltuesday,@lwednesday,@lthursday,@lfriday,@lsaturday,@lsunday,@npriority)", cnnSql)
        cmdTouchMixMatchInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchMixMatchInsert.Parameters.Add("@MixMatchIdx", SqlDbType.UniqueIdentifier)
        cmdTouchMixMatchInsert.Parameters.Add("@cuniqueid", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@ntype", SqlDbType.Int)
        cmdTouchMixMatchInsert.Parameters.Add("@cdesc", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@nfixedam", SqlDbType.Decimal)
        cmdTouchMixMatchInsert.Parameters.Add("@namoff", SqlDbType.Decimal)
        ' SmallInt holds -32768 to 32767, while the neighbouring amount parameters are Decimal, so
        ' fractional values assigned here do not survive as fractions.
        cmdTouchMixMatchInsert.Parameters.Add("@namdisc", SqlDbType.SmallInt)
        cmdTouchMixMatchInsert.Parameters.Add("@lfree", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@nunique", SqlDbType.TinyInt)
        ' SqlDbType.Date keeps only the date part of a DateTime value; any time of day assigned
        ' here is discarded.
        cmdTouchMixMatchInsert.Parameters.Add("@dstartdate", SqlDbType.Date)
        cmdTouchMixMatchInsert.Parameters.Add("@denddate", SqlDbType.Date)
        ' SqlDbType.Time expects a TimeSpan value, so callers must supply one rather than a
        ' DateTime or string.
        cmdTouchMixMatchInsert.Parameters.Add("@cstarttime", SqlDbType.Time)
        cmdTouchMixMatchInsert.Parameters.Add("@cendtime", SqlDbType.Time)
        cmdTouchMixMatchInsert.Parameters.Add("@lonstop", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@mgroup1", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@mgroup2", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@mgroup3", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@mgroup4", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@mgroup5", SqlDbType.VarChar)
        cmdTouchMixMatchInsert.Parameters.Add("@nqty1", SqlDbType.Int)
        cmdTouchMixMatchInsert.Parameters.Add("@nqty2", SqlDbType.Int)
        cmdTouchMixMatchInsert.Parameters.Add("@nqty3", SqlDbType.Int)
        cmdTouchMixMatchInsert.Parameters.Add("@nqty4", SqlDbType.Int)
        cmdTouchMixMatchInsert.Parameters.Add("@nqty5", SqlDbType.Int)

        cmdTouchMixMatchInsert.Parameters.Add("@lunique1", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lunique2", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lunique3", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lunique4", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lunique5", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lmonday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@ltuesday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lwednesday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lthursday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lfriday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lsaturday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@lsunday", SqlDbType.Bit)
        cmdTouchMixMatchInsert.Parameters.Add("@npriority", SqlDbType.SmallInt)

        ' Rewrites every mix-and-match column except TillIdx, MixMatchIdx and cuniqueid, so a
        ' row's lookup identity stays fixed across repeated imports.
        cmdTouchMixMatchUpdate = New SqlCommand("UPDATE [Touch_MixMatch] Set [ntype]=@ntype,[cdesc]=@cdesc,[nfixedam]=@nfixedam,[namoff]=@namoff,[namdisc]=@namdisc,[lfree]=@lfree,[nunique]=@nunique,[dstartdate]=@dstartdate,[denddate]=@denddate,[cstarttime]=@cstarttime,[cendtime]=@cendtime,[lonstop]=@lonstop,[mgroup1]=@mgroup1,[mgroup2]=@mgroup2,[mgroup3]=@mgroup3,[mgroup4]=@mgroup4,[mgroup5]=@mgroup5,[nqty1]=@nqty1,[nqty2]=@nqty2,[nqty3]=@nqty3,[nqty4]=@nqty4,[nqty5]=@nqty5,[lunique1]=@lunique1,[lunique2]=@lunique2,[lunique3]=@lunique3,[lunique4]=@lunique4,[lunique5]=@lunique5,[lmonday]=@lmonday,[ltuesday]=@ltuesday,[lwednesday]=@lwednesday,[lthursday]=@lthursday,[lfriday]=@lfriday,[lsaturday]=@lsaturday,[lsunday]=@lsunday,[npriority]=@npriority WHERE [TillIdx]=@TillIdx AND [MixMatchIdx]=@MixMatchIdx", cnnSql)
        cmdTouchMixMatchUpdate.Parameters.Add("@ntype", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@cdesc", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@nfixedam", SqlDbType.Decimal)
        cmdTouchMixMatchUpdate.Parameters.Add("@namoff", SqlDbType.Decimal)
        cmdTouchMixMatchUpdate.Parameters.Add("@namdisc", SqlDbType.SmallInt)
        cmdTouchMixMatchUpdate.Parameters.Add("@lfree", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@nunique", SqlDbType.TinyInt)
        cmdTouchMixMatchUpdate.Parameters.Add("@dstartdate", SqlDbType.Date)
        cmdTouchMixMatchUpdate.Parameters.Add("@denddate", SqlDbType.Date)
        cmdTouchMixMatchUpdate.Parameters.Add("@cstarttime", SqlDbType.Time)
        cmdTouchMixMatchUpdate.Parameters.Add("@cendtime", SqlDbType.Time)
        cmdTouchMixMatchUpdate.Parameters.Add("@lonstop", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@mgroup1", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@mgroup2", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@mgroup3", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@mgroup4", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@mgroup5", SqlDbType.VarChar)
        cmdTouchMixMatchUpdate.Parameters.Add("@nqty1", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@nqty2", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@nqty3", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@nqty4", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@nqty5", SqlDbType.Int)
        cmdTouchMixMatchUpdate.Parameters.Add("@lunique1", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lunique2", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lunique3", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lunique4", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lunique5", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lmonday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@ltuesday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lwednesday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lthursday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lfriday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lsaturday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@lsunday", SqlDbType.Bit)
        cmdTouchMixMatchUpdate.Parameters.Add("@npriority", SqlDbType.SmallInt)


        ' TillIdx and MixMatchIdx both appear in the WHERE clause, so an update with a correct
        ' MixMatchIdx but the wrong TillIdx affects no rows.
        cmdTouchMixMatchUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchMixMatchUpdate.Parameters.Add("@MixMatchIdx", SqlDbType.UniqueIdentifier)
        ' Returns MixMatchIdx for a till and cuniqueid pair, which together with TillIdx supplies
        ' both keys cmdTouchMixMatchUpdate needs.
        cmdTouchMixMatchFind = New SqlCommand("SELECT MixMatchIdx FROM TOUCH_MixMatch WHERE [TillIdx]=@TillIdx AND cuniqueid=@cuniqueid", cnnSql)
        cmdTouchMixMatchFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchMixMatchFind.Parameters.Add("@cuniqueid", SqlDbType.VarChar)

    End Sub



    ''' <summary>
    ''' Returns True only when both the open and the version read succeed. Any exception is logged
    ''' and the function falls through to its default result of False.
    ''' </summary>
    Public Function Open_Sql() As Boolean
        Try
            cnnSql.Open()
            ' If this call throws, the Catch below still runs, so the connection can be left open
            ' even though the function reports False.
            Database_Version = Get_Database_Version()
            Open_Sql = True

        Catch ex As Exception
            ' Only the exception message is written to the log; the stack trace and inner
            ' exception are not recorded.
            Log.Write_Log_File("Unable open sql connection error=" & ex.Message)
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Builds Prog_Unit and Touch_Unit commands. The Prog_Unit insert supplies only UnitIdx,
    ''' IdCode, Desc and Quantity; its remaining positions are filled with fixed literals written in
    ''' the SQL text, so each new row gets the same constant values in those columns.
    ''' </summary>
    Private Sub Init_Unit_Commands()

        'Units
        cmdBeltarixUnitInsert = New SqlCommand("INSERT INTO [Prog_Unit] Values(@UnitIdx,@IdCode,@Desc,'EACH',@Quantity,2,1,'','','','','',0)", cnnSql)
        cmdBeltarixUnitInsert.Parameters.Add("@UnitIdx", SqlDbType.UniqueIdentifier)
        cmdBeltarixUnitInsert.Parameters.Add("@IdCode", SqlDbType.VarChar)
        cmdBeltarixUnitInsert.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixUnitInsert.Parameters.Add("@Quantity", SqlDbType.Decimal)

        ' Changes only Description and Quantity; ID_CODE and the literal columns set on insert are
        ' never rewritten by this command.
        cmdBeltarixUnitUpdate = New SqlCommand("UPDATE [Prog_Unit] Set Description=@Desc,Quantity=@Quantity WHERE UnitIdx=@UnitIdx", cnnSql)
        cmdBeltarixUnitUpdate.Parameters.Add("@Desc", SqlDbType.VarChar)
        cmdBeltarixUnitUpdate.Parameters.Add("@UnitIdx", SqlDbType.UniqueIdentifier)
        ' Quantity is declared last here although it sits between Desc and UnitIdx in the SQL
        ' text, which is harmless because parameters bind by name.
        cmdBeltarixUnitUpdate.Parameters.Add("@Quantity", SqlDbType.Decimal)

        ' Finds by ID_CODE, the same value passed as @IdCode to the insert, so a unit inserted
        ' once is found on the next import.
        cmdBeltarixUnitFind = New SqlCommand("SELECT UnitIdx FROM PROG_Unit WHERE ID_CODE=@IdCode", cnnSql)
        cmdBeltarixUnitFind.Parameters.Add("@IdCode", SqlDbType.VarChar)


        'Touch Unit
        cmdTouchUnitInsert = New SqlCommand("INSERT INTO [Touch_Unit] Values(@UnitIdx,@ID,@prefix,@rate,@Cuniqueid,@ldfltsell)", cnnSql)
        ' Six positional values map to Touch_Unit's columns in table order, as with the other
        ' inserts.
        cmdTouchUnitInsert.Parameters.Add("@UnitIdx", SqlDbType.UniqueIdentifier)
        cmdTouchUnitInsert.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchUnitInsert.Parameters.Add("@prefix", SqlDbType.VarChar)
        ' Rate is TinyInt here and in the update, limiting it to whole numbers from 0 to 255.
        cmdTouchUnitInsert.Parameters.Add("@rate", SqlDbType.TinyInt)
        cmdTouchUnitInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchUnitInsert.Parameters.Add("@ldfltsell", SqlDbType.Bit)

        ' Rewrites ID, prefix, rate and Ldfltsell but not Cuniqueid, so cmdTouchUnitFind keeps
        ' locating the same row after an update.
        cmdTouchUnitUpdate = New SqlCommand("UPDATE [Touch_Unit] Set [ID]=@ID, [prefix]=@prefix, [rate]=@rate, [Ldfltsell]=@Ldfltsell WHERE [UnitIdx]=@UnitIdx", cnnSql)
        cmdTouchUnitUpdate.Parameters.Add("@ID", SqlDbType.VarChar)
        cmdTouchUnitUpdate.Parameters.Add("@prefix", SqlDbType.VarChar)
        cmdTouchUnitUpdate.Parameters.Add("@rate", SqlDbType.TinyInt)
        cmdTouchUnitUpdate.Parameters.Add("@ldfltsell", SqlDbType.Bit)
        cmdTouchUnitUpdate.Parameters.Add("@UnitIdx", SqlDbType.UniqueIdentifier)

        ' Returns UnitIdx for a Cuniqueid, which is the key cmdTouchUnitUpdate needs.
        cmdTouchUnitFind = New SqlCommand("SELECT UnitIdx FROM TOUCH_Unit WHERE Cuniqueid=@Cuniqueid", cnnSql)
        cmdTouchUnitFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        ' Matches on the id column, which cmdTouchUnitUpdate can change, so a row found this way
        ' may no longer match after its ID is rewritten.
        cmdTouchUnitFind85 = New SqlCommand("SELECT UnitIdx FROM TOUCH_Unit WHERE id=@id", cnnSql)
        cmdTouchUnitFind85.Parameters.Add("@id", SqlDbType.VarChar)

    End Sub


End Module

' Builds the parameterised SQL Server commands that write imported till setup into five Touch_*
' tables: shifts, condiment groups, screen buttons, department buttons and charge-sheet buttons.
' Each table gets an Insert, an Update keyed on its GUID column or columns, and one or more Find
' queries that return that GUID from another key. The Find result is the value the matching Update
' needs in its WHERE clause. The Init subs only create the command objects and declare parameter
' names and types, so every value must be set before each execution. All commands are bound to
' cnnSql, so it must be assigned before any Init sub runs.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module SQL

    ''' <summary>
    ''' Connection handed to every command below. Each SqlCommand keeps the reference it is given
    ''' when constructed. If a new SqlConnection is later assigned here, the existing commands still
    ''' point at the old one until the Init subs run again. Nothing in this file opens it, so it
    ''' must already be open when a command executes.
    ''' </summary>
    Private cnnSql As SqlConnection

    ''' <summary>
    ''' Shift commands. The insert writes all 18 columns. The update rewrites all but the key and
    ''' Cuniqueid. The two Find queries map either Cuniqueid or the shift number to ShiftIdx.
    ''' </summary>
    Private cmdTouchShiftInsert As SqlCommand
    Private cmdTouchShiftUpdate As SqlCommand
    Private cmdTouchShiftFind As SqlCommand
    ''' <summary>
    ''' Second lookup for shifts, matching on ShiftNumber instead of Cuniqueid. It returns the same
    ''' ShiftIdx column as cmdTouchShiftFind.
    ''' </summary>
    Private cmdTouchShiftFind85 As SqlCommand

    ''' <summary>
    ''' Condiment commands: an insert of key, number, title, sixteen option strings and a compulsory
    ''' flag, an update keyed on CondimentIdx, and a lookup from CondimentNumber to CondimentIdx.
    ''' </summary>
    Private cmdTouchCondimentInsert As SqlCommand
    Private cmdTouchCondimentUpdate As SqlCommand
    Private cmdTouchCondimentFind As SqlCommand

    ''' <summary>
    ''' Screen-button commands. A button is found by till, page and button number, and updated by
    ''' TillIdx plus ButtonIdx.
    ''' </summary>
    Private cmdTouchButtonInsert As SqlCommand
    Private cmdTouchButtonUpdate As SqlCommand
    Private cmdTouchButtonFind As SqlCommand

    ''' <summary>
    ''' Department-button commands. These are found by till and button number alone, with no page.
    ''' </summary>
    Private cmdTouchDepartmentButtonInsert As SqlCommand
    Private cmdTouchDepartmentButtonUpdate As SqlCommand
    Private cmdTouchDepartmentButtonFind As SqlCommand

    ''' <summary>
    ''' Charge-sheet button commands. They use the same column layout and SQL shape as the
    ''' department-button commands, with only the table name changed.
    ''' </summary>
    Private cmdTouchChargeSheetButtonInsert As SqlCommand
    Private cmdTouchChargeSheetButtonUpdate As SqlCommand
    Private cmdTouchChargeSheetButtonFind As SqlCommand

    ''' <summary>
    ''' Call only after cnnSql is set. Parameter values persist on the objects between executions,
    ''' so a parameter skipped for one row sends whatever the previous row left. A parameter whose
    ''' Value is Nothing is treated as not supplied and makes the command fail, so SQL NULL needs
    ''' DBNull.Value.
    ''' </summary>
    Private Sub Init_Shift_Commands()
        ' VALUES has no column list, so placeholders go to Touch_Shift columns by position. The
        ' table must have exactly these 18 columns in this order. SqlClient binds parameters by
        ' name, so the order of the Add calls below does not matter as long as every placeholder
        ' has one.
        cmdTouchShiftInsert = New SqlCommand("INSERT INTO [Touch_Shift] Values(@ShiftIdx,@Number,@Title,@plevel,@startdate,@enddate,@starttime,@endtime,@sunday,@monday,@tuesday,@wednesday,@thursday,@friday,@Saturday,@Lonstop,@Cuniqueid,@Mplu)", cnnSql)
        cmdTouchShiftInsert.Parameters.Add("@ShiftIdx", SqlDbType.UniqueIdentifier)
        ' BigInt takes a .NET Long. The lookup in cmdTouchShiftFind85 declares the same type, so a
        ' number written here compares exactly there.
        cmdTouchShiftInsert.Parameters.Add("@Number", SqlDbType.BigInt)
        cmdTouchShiftInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        ' SmallInt limits plevel to -32768 through 32767. A value outside that range fails when
        ' the command executes, not when it is assigned.
        cmdTouchShiftInsert.Parameters.Add("@plevel", SqlDbType.SmallInt)
        ' The Date parameters carry only the day part. The Time parameters that follow carry only
        ' a time of day.
        cmdTouchShiftInsert.Parameters.Add("@startdate", SqlDbType.Date)
        cmdTouchShiftInsert.Parameters.Add("@enddate", SqlDbType.Date)
        cmdTouchShiftInsert.Parameters.Add("@starttime", SqlDbType.Time)
        cmdTouchShiftInsert.Parameters.Add("@endtime", SqlDbType.Time)
        cmdTouchShiftInsert.Parameters.Add("@sunday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@monday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@tuesday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@wednesday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@thursday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@friday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@saturday", SqlDbType.Bit)
        cmdTouchShiftInsert.Parameters.Add("@Lonstop", SqlDbType.Bit)
        ' Cuniqueid is written only by this insert, because the update below never sets it. It
        ' therefore stays the fixed text key that cmdTouchShiftFind searches on.
        cmdTouchShiftInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchShiftInsert.Parameters.Add("@Mplu", SqlDbType.VarChar)

        ' The WHERE clause takes the ShiftIdx returned by either Find command. If no row has that
        ' GUID, nothing changes and no error is raised; ExecuteNonQuery simply returns 0.
        cmdTouchShiftUpdate = New SqlCommand("UPDATE [Touch_Shift] Set [ShiftNumber]=@Number, [Title]=@Title, [plevel]=@plevel, [startdate]=@startdate, [enddate]=@enddate, [starttime]=@starttime, [endtime]=@endtime, [sunday]=@sunday, [monday]=@monday, [tuesday]=@tuesday, [wednesday]=@wednesday, [thursday]=@thursday, [friday]=@friday, [saturday]=@saturday, [Lonstop]=@Lonstop, [mplu]=@Mplu WHERE [ShiftIdx]=@ShiftIdx", cnnSql)
        cmdTouchShiftUpdate.Parameters.Add("@Number", SqlDbType.BigInt)
        cmdTouchShiftUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchShiftUpdate.Parameters.Add("@plevel", SqlDbType.SmallInt)
        cmdTouchShiftUpdate.Parameters.Add("@startdate", SqlDbType.Date)
        cmdTouchShiftUpdate.Parameters.Add("@enddate", SqlDbType.Date)
        cmdTouchShiftUpdate.Parameters.Add("@starttime", SqlDbType.Time)
        cmdTouchShiftUpdate.Parameters.Add("@endtime", SqlDbType.Time)
        cmdTouchShiftUpdate.Parameters.Add("@sunday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@monday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@tuesday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@wednesday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@thursday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@friday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@saturday", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@Lonstop", SqlDbType.Bit)
        cmdTouchShiftUpdate.Parameters.Add("@Mplu", SqlDbType.VarChar)
        ' The key is declared last, but name binding still places it in the WHERE clause.
        cmdTouchShiftUpdate.Parameters.Add("@ShiftIdx", SqlDbType.UniqueIdentifier)

        ' Returns ShiftIdx for rows with a matching Cuniqueid. Run through ExecuteScalar, it gives
        ' the first row's value, or Nothing when no row matches.
        cmdTouchShiftFind = New SqlCommand("SELECT ShiftIdx FROM TOUCH_Shift WHERE Cuniqueid=@Cuniqueid", cnnSql)
        cmdTouchShiftFind.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)

        ' Same result column as the query above, keyed on the number stored by the insert's
        ' @Number.
        cmdTouchShiftFind85 = New SqlCommand("SELECT ShiftIdx FROM TOUCH_Shift WHERE shiftNumber=@Number", cnnSql)
        cmdTouchShiftFind85.Parameters.Add("@Number", SqlDbType.BigInt)
    End Sub


    ''' <summary>
    ''' Condiment setup. It needs cnnSql assigned first, like the shift setup.
    ''' </summary>
    Private Sub Init_Condiment_Commands()
        ' This is a positional insert again. Touch_Condiment must hold exactly 20 columns in this
        ' order: key, number, title, Option1 to Option16, then compulsory.
        cmdTouchCondimentInsert = New SqlCommand("INSERT INTO [Touch_Condiment] Values(@CondimentIdx,@Number,@Title,@Option1,@Option2,@Option3,@Option4,@Option5,@Option6,@Option7,@Option8,@Option9,@Option10,@Option11,@Option12,@Option13,@Option14,@Option15,@Option16,@compulsory)", cnnSql)
        cmdTouchCondimentInsert.Parameters.Add("@CondimentIdx", SqlDbType.UniqueIdentifier)
        cmdTouchCondimentInsert.Parameters.Add("@Number", SqlDbType.BigInt)
        cmdTouchCondimentInsert.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option1", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option2", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option3", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option4", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option5", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option6", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option7", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option8", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option9", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option10", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option11", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option12", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option13", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option14", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option15", SqlDbType.VarChar)
        cmdTouchCondimentInsert.Parameters.Add("@Option16", SqlDbType.VarChar)
        ' Each option slot is its own VarChar parameter, so an unused slot still needs a value,
        ' such as an empty string or DBNull.Value, for the command to run.
        cmdTouchCondimentInsert.Parameters.Add("@compulsory", SqlDbType.Bit)

        ' CondimentNumber is not in the SET list, so an update never renumbers a condiment and
        ' cmdTouchCondimentFind can still find it. All sixteen options and the compulsory flag are
        ' overwritten on every update.
        cmdTouchCondimentUpdate = New SqlCommand("UPDATE [Touch_Condiment] Set [Title]=@Title, [Option1]=@Option1, [Option2]=@Option2, [Option3]=@Option3, [Option4]=@Option4, [Option5]=@Option5, [Option6]=@Option6, [Option7]=@Option7, [Option8]=@Option8, [Option9]=@Option9, [Option10]=@Option10, [Option11]=@Option11, [Option12]=@Option12, [Option13]=@Option13, [Option14]=@Option14, [Option15]=@Option15, [Option16]=@Option16,[compulsory]=@Compulsory WHERE [CondimentIdx]=@CondimentIdx", cnnSql)
        cmdTouchCondimentUpdate.Parameters.Add("@Title", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option1", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option2", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option3", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option4", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option5", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option6", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option7", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option8", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option9", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option10", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option11", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option12", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option13", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option14", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option15", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@Option16", SqlDbType.VarChar)
        cmdTouchCondimentUpdate.Parameters.Add("@compulsory", SqlDbType.Bit)
        cmdTouchCondimentUpdate.Parameters.Add("@CondimentIdx", SqlDbType.UniqueIdentifier)

        ' Lookup from number to key. It is declared BigInt to match the insert's @Number.
        cmdTouchCondimentFind = New SqlCommand("SELECT CondimentIdx FROM TOUCH_Condiment WHERE CondimentNumber=@Number", cnnSql)
        cmdTouchCondimentFind.Parameters.Add("@Number", SqlDbType.BigInt)
    End Sub

    ''' <summary>
    ''' Button setup. It depends on cnnSql like the other setups.
    ''' </summary>
    Private Sub Init_Button_Commands()
        ' This positional insert fills 26 columns of Touch_Button from 25 parameters. The literal
        ' '' puts an empty string in the sixteenth column, between visible and Password, on every
        ' insert, and the update never touches that column. ButtonIdx comes from the caller, not
        ' from the database.
        cmdTouchButtonInsert = New SqlCommand("INSERT INTO [Touch_Button] Values(@TillIdx,@ButtonIdx,@Info,@Forecolour,@Backcolour,@Line1,@Line2,@Line3,@Font,@Size,@Bold,@Italic,@Height,@Width,@visible,'',@Password,@Nbuttonno,@Npageno,@Nbuttonw,@Nbuttonh,@Mterminals,@Lactive,@Dupdated,@Ctheme,@Ntype)", cnnSql)
        cmdTouchButtonInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchButtonInsert.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)
        cmdTouchButtonInsert.Parameters.Add("@Info", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Line1", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Line2", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Line3", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Font", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Size", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Bold", SqlDbType.Bit)
        cmdTouchButtonInsert.Parameters.Add("@Italic", SqlDbType.Bit)
        cmdTouchButtonInsert.Parameters.Add("@Height", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Width", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Visible", SqlDbType.Bit)
        cmdTouchButtonInsert.Parameters.Add("@Password", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Nbuttonno", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Npageno", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Nbuttonw", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Nbuttonh", SqlDbType.Int)
        cmdTouchButtonInsert.Parameters.Add("@Mterminals", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Lactive", SqlDbType.Bit)
        ' SQL datetime has a narrower range than .NET DateTime, so DateTime.MinValue is rejected
        ' when the command executes.
        cmdTouchButtonInsert.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchButtonInsert.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchButtonInsert.Parameters.Add("@Ntype", SqlDbType.Int)

        ' Nbuttonno and Npageno are not in the SET list, so a button keeps its page and slot once
        ' inserted and the Find below keeps locating it. Every other column except the
        ' empty-string one is overwritten.
        cmdTouchButtonUpdate = New SqlCommand("UPDATE [Touch_Button] Set [Info]=@Info,[forecolour]=@Forecolour,[backcolour]=@Backcolour,[Line1]=@Line1,[Line2]=@Line2,[Line3]=@Line3,[font]=@Font,[Size]=@Size,[Bold]=@Bold,[Italic]=@Italic,[Height]=@Height,[Width]=@Width,[visible]=@visible,[Password]=@Password,[nbuttonw]=@Nbuttonw,[nbuttonh]=@Nbuttonh,[mterminals]=@Mterminals,[Lactive]=@Lactive,[Dupdated]=@Dupdated,[Ctheme]=@Ctheme,[ntype]=@Ntype WHERE [TillIdx]=@TillIdx AND [ButtonIdx]=@ButtonIdx", cnnSql)
        cmdTouchButtonUpdate.Parameters.Add("@Info", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Line1", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Line2", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Line3", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Font", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Size", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Bold", SqlDbType.Bit)
        cmdTouchButtonUpdate.Parameters.Add("@Italic", SqlDbType.Bit)
        cmdTouchButtonUpdate.Parameters.Add("@Height", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Width", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Visible", SqlDbType.Bit)
        cmdTouchButtonUpdate.Parameters.Add("@Password", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Nbuttonw", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Nbuttonh", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@Mterminals", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Lactive", SqlDbType.Bit)
        cmdTouchButtonUpdate.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchButtonUpdate.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchButtonUpdate.Parameters.Add("@Ntype", SqlDbType.Int)
        cmdTouchButtonUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        ' The update matches both halves of the key, so the row must belong to the till in
        ' @TillIdx as well as carry the ButtonIdx.
        cmdTouchButtonUpdate.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)

        ' Returns ButtonIdx for one slot of one till. For example, a given TillIdx with page 2 and
        ' button 5 finds the row inserted with those three values. It returns nothing if that slot
        ' was never inserted for that till.
        cmdTouchButtonFind = New SqlCommand("SELECT ButtonIdx FROM TOUCH_Button WHERE TillIdx=@TillIdx AND Nbuttonno=@Nbuttonno AND Npageno=@Npageno", cnnSql)
        cmdTouchButtonFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchButtonFind.Parameters.Add("@Nbuttonno", SqlDbType.Int)
        cmdTouchButtonFind.Parameters.Add("@Npageno", SqlDbType.Int)
    End Sub


    ''' <summary>
    ''' Department-button setup. It needs cnnSql assigned first.
    ''' </summary>
    Private Sub Init_DepartmentButton_Commands()
        ' 18 positional values: 17 parameters plus a literal '' as the thirteenth column, between
        ' Lvisible and Cpassword. That column is always empty on insert and is not touched by the
        ' update.
        cmdTouchDepartmentButtonInsert = New SqlCommand("INSERT INTO [Touch_DepartmentButtons] Values(@TillIdx,@ButtonIdx,@Cuniqueid,@Caction,@Forecolour,@Backcolour,@Ccaption,@CFont,@Nfontsize,@LBold,@LItalic,@Lvisible,'',@Cpassword,@Nbuttonno,@Dupdated,@Nwidth,@Ctheme)", cnnSql)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Caction", SqlDbType.VarChar)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Ccaption", SqlDbType.VarChar)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Cfont", SqlDbType.VarChar)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Nfontsize", SqlDbType.Int)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Lbold", SqlDbType.Bit)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Litalic", SqlDbType.Bit)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@LVisible", SqlDbType.Bit)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Cpassword", SqlDbType.VarChar)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Nbuttonno", SqlDbType.Int)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Nwidth", SqlDbType.Int)
        cmdTouchDepartmentButtonInsert.Parameters.Add("@Ctheme", SqlDbType.VarChar)

        ' Unlike the shift update, this one does rewrite Cuniqueid. Nbuttonno is left out, so the
        ' slot number the Find below matches on stays fixed.
        cmdTouchDepartmentButtonUpdate = New SqlCommand("UPDATE [Touch_DepartmentButtons] Set [Cuniqueid]=@Cuniqueid, [Caction]=@Caction,[forecolour]=@Forecolour,[backcolour]=@Backcolour,[Ccaption]=@Ccaption,[Cfont]=@CFont,[Nfontsize]=@Nfontsize,[LBold]=@LBold,[LItalic]=@LItalic,[Lvisible]=@Lvisible,[Cpassword]=@Cpassword,[Dupdated]=@Dupdated,[Nwidth]=@Nwidth,[Ctheme]=@Ctheme WHERE [TillIdx]=@TillIdx AND [ButtonIdx]=@ButtonIdx", cnnSql)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Caction", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Ccaption", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Cfont", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Nfontsize", SqlDbType.Int)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Lbold", SqlDbType.Bit)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Litalic", SqlDbType.Bit)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@LVisible", SqlDbType.Bit)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Cpassword", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Nwidth", SqlDbType.Int)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchDepartmentButtonUpdate.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)

        ' Lookup by till and slot only, with no page. For example, button 3 of a till maps to
        ' whatever rows carry that TillIdx and Nbuttonno 3.
        cmdTouchDepartmentButtonFind = New SqlCommand("SELECT ButtonIdx FROM TOUCH_DepartmentButtons WHERE TillIdx=@TillIdx AND Nbuttonno=@Nbuttonno", cnnSql)
        cmdTouchDepartmentButtonFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchDepartmentButtonFind.Parameters.Add("@Nbuttonno", SqlDbType.Int)
    End Sub

    ''' <summary>
    ''' Charge-sheet setup. It mirrors the department-button setup step for step.
    ''' </summary>
    Private Sub Init_ChargeSheetButton_Commands()
        ' Same 18-column positional layout as Touch_DepartmentButtons, including the empty-string
        ' thirteenth column. Both tables must keep that column order for these inserts to succeed.
        cmdTouchChargeSheetButtonInsert = New SqlCommand("INSERT INTO [Touch_ChargeSheetButtons] Values(@TillIdx,@ButtonIdx,@Cuniqueid,@Caction,@Forecolour,@Backcolour,@Ccaption,@CFont,@Nfontsize,@LBold,@LItalic,@Lvisible,'',@Cpassword,@Nbuttonno,@Dupdated,@Nwidth,@Ctheme)", cnnSql)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Caction", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Ccaption", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Cfont", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Nfontsize", SqlDbType.Int)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Lbold", SqlDbType.Bit)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Litalic", SqlDbType.Bit)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@LVisible", SqlDbType.Bit)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Cpassword", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Nbuttonno", SqlDbType.Int)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Nwidth", SqlDbType.Int)
        cmdTouchChargeSheetButtonInsert.Parameters.Add("@Ctheme", SqlDbType.VarChar)

        ' Same SET list and composite key as the department-button update. Nbuttonno again stays
        ' unchanged.
        cmdTouchChargeSheetButtonUpdate = New SqlCommand("UPDATE [Touch_ChargeSheetButtons] Set [Cuniqueid]=@Cuniqueid, [Caction]=@Caction,[forecolour]=@Forecolour,[backcolour]=@Backcolour,[Ccaption]=@Ccaption,[Cfont]=@CFont,[Nfontsize]=@Nfontsize,[LBold]=@LBold,[LItalic]=@LItalic,[Lvisible]=@Lvisible,[Cpassword]=@Cpassword,[Dupdated]=@Dupdated,[Nwidth]=@Nwidth,[Ctheme]=@Ctheme WHERE [TillIdx]=@TillIdx AND [ButtonIdx]=@ButtonIdx", cnnSql)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Cuniqueid", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Caction", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Forecolour", SqlDbType.Int)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Backcolour", SqlDbType.Int)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Ccaption", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Cfont", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Nfontsize", SqlDbType.Int)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Lbold", SqlDbType.Bit)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Litalic", SqlDbType.Bit)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@LVisible", SqlDbType.Bit)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Cpassword", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Dupdated", SqlDbType.DateTime)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Nwidth", SqlDbType.Int)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@Ctheme", SqlDbType.VarChar)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetButtonUpdate.Parameters.Add("@ButtonIdx", SqlDbType.UniqueIdentifier)

        ' Maps till and Nbuttonno to ButtonIdx. That value, together with the same TillIdx, is
        ' what the update's WHERE clause needs.
        cmdTouchChargeSheetButtonFind = New SqlCommand("SELECT ButtonIdx FROM TOUCH_ChargeSheetButtons WHERE TillIdx=@TillIdx AND Nbuttonno=@Nbuttonno", cnnSql)
        cmdTouchChargeSheetButtonFind.Parameters.Add("@TillIdx", SqlDbType.UniqueIdentifier)
        cmdTouchChargeSheetButtonFind.Parameters.Add("@Nbuttonno", SqlDbType.Int)
    End Sub

End Module
